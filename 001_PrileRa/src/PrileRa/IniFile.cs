/*
 * Reads and writes key/value pairs in an INI file through the Win32 profile functions in kernel32,
 * with the full file path fixed when the object is built. Every typed Read goes through
 * privateRead, which writes the caller's default back into the file when the key is missing or
 * empty, so reading an absent key also creates it. A null section falls back to the executing
 * assembly's name. Deletes are plain writes with a null value or a null key, which the Win32 API
 * treats as removal.
 */
using System;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;

namespace PrileRa
{
    public class IniFile
    {
        /// <summary>
        /// Absolute path resolved once in the constructor; every later call targets this file.
        /// </summary>
        string Path;
        [DllImport("kernel32")]
        private static extern long WritePrivateProfileString(string Section, string Key, string Value, string FilePath);
        [DllImport("kernel32")]
        private static extern int GetPrivateProfileString(string Section, string Key, string Default, StringBuilder RetVal, int Size, string FilePath);
        [DllImport("kernel32")]
        private static extern Int32 GetPrivateProfileSectionNames(Byte[] pszReturnBuffer, Int32 nSize, string lpFileName);
        /// <summary>
        /// Assembly name: the file stem when no path is given, and the section used whenever a
        /// caller passes null.
        /// </summary>
        string EXE = Assembly.GetExecutingAssembly().GetName().Name;

        public IniFile(string IniPath = null)
        {
            // A relative path resolves against the current working directory, not the executable's
            // folder; with no argument the file is "<assembly name>.ini".
            Path = new FileInfo(IniPath ?? EXE + ".ini").FullName;
        }

        string privateRead(string Section, string Key, string DefVal)
        {
            // Room for 255 characters; longer stored values come back truncated by the API.
            StringBuilder RetVal = new StringBuilder(255);
            GetPrivateProfileString(Section ?? EXE, Key, "", RetVal, 255, Path);
            // An empty stored value counts as missing, so the default overwrites it in the file as
            // well as being returned.
            if (RetVal.ToString().Length == 0)
            {
                Write(Section, Key, DefVal);
                RetVal.Clear(); RetVal.Append(DefVal);
            }

            return RetVal.ToString();
        }
        /// <summary>
        /// Convert.ToInt32 throws FormatException if the stored text is not a whole number.
        /// </summary>
        public int Read(string Section, string Key, int DefVal) { return Convert.ToInt32(privateRead(Section, Key, DefVal.ToString())); }
        public string Read(string Section, string Key, string DefVal) { return privateRead(Section, Key, DefVal.ToString()); }
        /// <summary>
        /// bool.ToString writes "True"/"False", which Convert.ToBoolean parses without regard to
        /// case; any other stored text throws FormatException.
        /// </summary>
        public bool Read(string Section, string Key, bool DefVal) { return Convert.ToBoolean(privateRead(Section, Key, DefVal.ToString())); }
        public void Write(string Section, string Key, string Value) { WritePrivateProfileString(Section ?? EXE, Key, Value, Path); }
        public void DeleteKey(string Section, string Key) { Write(Section ?? EXE, Key, null); }
        public void DeleteSection(string Section) { Write(Section ?? EXE, null, null); }
        /// <summary>
        /// Checking a missing key stores it with an empty value as a side effect, and the result is
        /// still false.
        /// </summary>
        public bool KeyExists(string Key, string Section = null) { return privateRead(Section, Key, "").Length > 0; }
        public string[] GetSectionNames()
        {
            Byte[] buffer = new Byte[1024];
            GetPrivateProfileSectionNames(buffer, buffer.Length, Path);
            // The API returns names separated by NUL characters; the unused zero bytes of the
            // buffer split into empty strings, which the loop skips.
            string[] tmp = Encoding.Default.GetString(buffer).Split('\0');
            // Stays null when the file has no sections, so callers get null rather than an empty
            // array.
            string[] result = null;
            int iCnt = 0;
            foreach (string entry in tmp)
            {
                if (!string.IsNullOrEmpty(entry))
                {
                    Array.Resize(ref result, iCnt + 1);
                    result[iCnt] = entry;
                    iCnt++;
                }
            }
            return result;
        }

    }

}

/*
 * Binds a single setting to a variable by reference, using an INI file. A key that is missing or
 * empty gets the variable's current value written into it. Otherwise the stored value overwrites
 * the variable, which is then echoed to the console.
 */
using System;
using System.IO;

namespace PrileRa
{
    public class iniSettings
    {
        private string _iniPath = string.Empty;
        /// <summary>
        /// The default "Settings.ini" is relative and resolves against the working directory; only
        /// an explicit null picks the file in the application folder.
        /// </summary>
        public iniSettings(string iniPath = "Settings.ini")
        {
            if (iniPath is null)
            {
                _iniPath = Path.Combine(myFile.App_Path(false), "Settings.ini"); // Default name
            }
            else
            {
                _iniPath = iniPath;
            }
        }

        public void Action(ref string Promena, string Section, string INIKey)
        {
            try
            {
                var ini = new IniFile(_iniPath);

                // Read writes an empty default when the key is absent, and the following Write
                // replaces it with Promena's current value. For example, Promena = "5" with no key
                // stores "5"; a stored "7" changes Promena to "7".
                if (string.IsNullOrEmpty(ini.Read(Section, INIKey, ""))) ini.Write(Section, INIKey, Promena); else Promena = ini.Read(Section, INIKey, "");

                Console.WriteLine(" {0}: {1}", INIKey, Promena);
            }
            catch (Exception ex)
            {
                logWrite.Add(EnumlogWriteType.error, ex.Message);
            }

        }

    }
}

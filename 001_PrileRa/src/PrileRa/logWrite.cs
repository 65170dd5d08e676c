/*
 * Writes timestamped log lines to per-type files in a "logs" folder under the application path.
 * Error and noNotify entries also go into the shared HasError list and set its flag. Error lines
 * carry the chain of calling methods. noNotify lines are marked and written to the error file.
 * Debug lines are written only when a debug.log file already exists. Each file grows until it
 * passes 5 MiB, and is then moved or appended into a .bak file, which is itself reset once it
 * passes 100 MiB.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using PrileRa.Extensions;


namespace PrileRa
{
    public class logWrite
    {
        private static HasError hasError = new HasError();
        private static string filePrefix;
        public static HasError HasError { get => hasError; set => hasError = value; }
        /// <summary>
        /// The setter appends a hyphen, so "job" produces files such as "job-error.log"; while
        /// unset the prefix is null and the name is just "error.log".
        /// </summary>
        public static string FilePrefix { get => filePrefix; set => filePrefix = value + "-"; }
        public static string InfoSec { get; set; }
        /// <summary>
        /// NoInlining keeps this method in its own stack frame, so frame 1 is always its caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetCurrentMethod()
        {
            StackTrace st = new StackTrace();
            StackFrame sf = st.GetFrame(1);

            return sf.GetMethod().Name;
        }
        public static void Add(EnumlogWriteType type, System.Exception pex, params object[] parArr)
        {
            // The exception type and message become the first logged value, e.g.
            // "{System.IO.IOException} disk full", followed by the extra parameters.
            string[] exText = new string[] { "{" + pex.GetType().FullName + "} " + pex.Message };
            Add(type, exText.Concat(parArr).ToArray());
        }

        public static void Add(EnumlogWriteType type, params object[] parArr)
        {

            string time = "", callers = "", infoSecText = "", text = "", line = "";
            string logPath = Path.Combine(myFile.App_Path(false), "logs");
            if (type == EnumlogWriteType.debug)
            {
                // Debug logging is switched on by creating debug.log in the logs folder and off by
                // deleting it.
                if (!File.Exists(Path.Combine(logPath, "debug.log"))) return;
            }

            try
            {
                time = "[" + DateTime.Now.ToString("dd.MM.yyyy HH:mm:ss.fff") + "] ";
                if (!String.IsNullOrEmpty(InfoSec)) infoSecText = "{" + InfoSec + "} ";

                StackTrace stackTrace = new StackTrace();

                switch (type)
                {
                    case EnumlogWriteType.error:
                        // Frames run from innermost to outermost, and each kept frame is put in
                        // front, so the result reads outermost first, e.g. "Program:Main >
                        // Worker:Run".
                        string methods = ""; foreach (StackFrame unFrame in stackTrace.GetFrames())
                        {
                            MethodBase checkName = unFrame.GetMethod(); string[] exclusionList = new string[] { "System.", "Microsoft.VisualBasic." };
                            if (checkName.DeclaringType != null)
                            {
                                // Framework frames and the logger's own frames are dropped,
                                // leaving only application methods.
                                if (!checkName.DeclaringType.FullName.ContainsAny(exclusionList))
                                {
                                    if (!checkName.ReflectedType.Name.Contains("logWrite"))
                                    {
                                        string nazevme = checkName.Name;
                                        if (checkName.IsConstructor)
                                        {
                                            // Constructors report as ".ctor", so the type name is
                                            // prepended to give "Worker.ctor".
                                            nazevme = checkName.ReflectedType.Name + checkName.Name;
                                        }
                                        methods = checkName.DeclaringType.Name + ":" + nazevme + (methods == "" ? "" : " > ") + methods;

                                    }
                                }
                            }
                        }
                        callers = "(" + methods + ") ";
                        break;
                    default:
                        break;
                }

                text = string.Join(" | ", parArr);
                if (type == EnumlogWriteType.noNotify) line = time + infoSecText + ">> noNotify << " + callers + text; else line = time + infoSecText + callers + text;
                // Both error and noNotify entries are kept in memory with their full line, and the
                // flag is raised.
                switch (type) { case EnumlogWriteType.error: case EnumlogWriteType.noNotify: HasError.HasErrorMsgList.Add(new HasError.HasErrorMsgStuct() { Type = type, Text = line }); HasError.flagHasError = true; break; }
                // Once recorded, noNotify is treated as error, so it lands in the error file under
                // the noNotify marker.
                if (type == EnumlogWriteType.noNotify) type = EnumlogWriteType.error;

                string TypeEnd = Enum.GetName(typeof(EnumlogWriteType), type); TypeEnd = FilePrefix + TypeEnd + ".log";
                myFile.CreateDeepFolder(logPath);
                string logNamePath = Path.Combine(logPath, TypeEnd);

                // The quotient exceeds 1 once the size is above 5×1024×1024.
                if (myFile.FileSize(logNamePath) / 1024.0 / 1024.0 / 5 > 1.0)
                {
                    if (File.Exists(logNamePath.Replace(".log", ".bak")))
                    {
                        // Once the .bak passes 100×1024×1024 it is deleted and the current log
                        // becomes the new .bak. Otherwise the log is appended to the .bak and
                        // removed.
                        if (myFile.FileSize(logNamePath.Replace(".log", ".bak")) / 1024.0 / 1024.0 / 100 > 1.0)
                        {
                            myFile.FileDelete(logNamePath.Replace(".log", ".bak"));
                            myFile.FileRename(logNamePath, logNamePath.Replace(".log", ".bak"));
                        }
                        else
                        {
                            using (Stream source = File.OpenRead(logNamePath))
                            {
                                using (Stream destination = new FileStream(logNamePath.Replace(".log", ".bak"), FileMode.Append, FileAccess.Write, FileShare.None))
                                {
                                    source.CopyTo(destination);
                                }
                            }
                            myFile.FileDelete(logNamePath);
                        }
                    }
                    else
                    {
                        // No .bak exists yet, so the log is simply renamed to become it.
                        myFile.FileRename(logNamePath, logNamePath.Replace(".log", ".bak"));
                    }
                }

                // Append mode creates the file if rotation just moved it away.
                using (FileStream sw = new FileStream(logNamePath, FileMode.Append, FileAccess.Write, FileShare.Write))
                {
                    using (StreamWriter sr = new StreamWriter(sw))
                    {
                        sr.WriteLine(line);
                    }
                }

            }
            catch (Exception ex)
            {
                Console.WriteLine("logwrite failed: {0}.", ex.Message);
                // Fallback log file. line is empty if the failure happened before it was built,
                // and a failure here escapes to the caller.
                File.AppendAllLines(Path.Combine(logPath, "logwrite-error.log"), new string[] { line, ">>> " + ex.Message });
            }
        }
    }


}

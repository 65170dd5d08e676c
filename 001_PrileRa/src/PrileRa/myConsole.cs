/*
 * Console output helpers that also pass what they print to logWrite. Each one catches its own
 * exceptions and logs them as errors instead of throwing. WriteLineWithBorder uses fixpartext to
 * indent the lines and measure the widest one, then draws dashed rules of that width above and
 * below. WriteLineWithTime prefixes each line with seconds taken from one shared stopwatch.
 */
using System;
using System.Diagnostics;
using System.Linq;

namespace PrileRa
{
    public static class myConsole
    {
        private const int space = 2;
        /// <summary>
        /// Shared by every WriteLineWithTime call. It starts on the first such call and is never
        /// reset, so later lines show seconds since that first call.
        /// </summary>
        static Stopwatch sw = new Stopwatch();
        public static void WriteLineWithBorder(params string[] partext)
        {
            try
            {
                int maxLine = 0;

                // fixpartext indents the entries of the caller's own array in place and sets
                // maxLine to the rule width.
                fixpartext(ref maxLine, ref partext);
                Console.WriteLine("\n{0}\n{1}\n{2}",
                    new string('-', maxLine),
                    string.Join(Environment.NewLine, partext),
                    new string('-', maxLine));
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e.Message); }
        }
        public static void WriteLine(params object[] partext)
        {
            try
            {
                // Arguments are joined with " | " for the console, but the unjoined array is what
                // goes to the log.
                Console.WriteLine(string.Join(" | ", partext));
                logWrite.Add(EnumlogWriteType.operative, partext);
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e.Message); }
        }
        public static void WriteLineFormat(string pFormat, params object[] parArr)
        {
            try
            {
                Console.WriteLine(pFormat, parArr);
                logWrite.Add(EnumlogWriteType.operative, string.Format(pFormat, parArr));
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e.Message); }
        }
        private static void fixpartext(ref int maxLine, ref string[] partext)
        {
            try
            {
                for (int i = 0; i < partext.Length; i++)
                {
                    // Each entry gets `space` leading blanks: "ab" becomes "  ab".
                    partext[i] = string.Format("{0}{1}",
                    new string(' ', space),
                    partext[i]);

                    if (maxLine < partext[i].Length) maxLine = partext[i].Length;
                }
                // Pads the rule past the longest line. For "ab" and "abcd", the lines become 4 and
                // 6 long, so maxLine is 6 + 2 = 8 dashes.
                maxLine = maxLine + space;
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e.Message); }

        }
        public static void WriteLineWithTime(params string[] partext)
        {
            try
            {
                if (!sw.IsRunning) sw.Start();
                
                // The time prints with two decimals, for example "    3.57 - a | b".
                string line = string.Format("    {0:F2} - {1}",sw.Elapsed.TotalSeconds, string.Join(" | ", partext));
                Console.WriteLine(line);
                logWrite.Add(EnumlogWriteType.time, partext);
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e.Message); }
        }
        /// <summary>
        /// Version 1 prints a one-line banner and version 2 a boxed one. Any other value prints
        /// only an empty line.
        /// </summary>
        public static void WriteLineBRADATO(int version = 1)
        {
            string header = string.Empty;
            switch (version)
            {
            case 1:
                header = @"
 == NORTHWIND TOOLS ==
";
                break;
            case 2:
                header = @"
 ==========================
 ===   NORTHWIND TOOLS  ===
 ==========================
";
                break;
            default:
                break;
            }
            Console.WriteLine(header);
        }
    }
}

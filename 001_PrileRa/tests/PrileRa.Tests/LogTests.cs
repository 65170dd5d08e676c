/*
 * Checks logWrite, which keeps static state (a file prefix, an InfoSec text, the HasError flag and
 * its message list) and writes one file per EnumlogWriteType under the app folder's logs
 * directory. xUnit builds a new instance for each test, so the constructor resets that state and
 * deletes the folder before every test.
 */
using System.IO;
using System.Linq;
using PrileRa;
using Xunit;

namespace PrileRa.Tests
{
    public class LogTests
    {
        static readonly string LogPath = Path.Combine(myFile.App_Path(), "logs");

        public LogTests()
        {
            myFile.DirDelete(LogPath);
            logWrite.HasError.flagHasError = false;
            logWrite.FilePrefix = "t";
            logWrite.InfoSec = null;
        }

        [Fact]
        public void WritesOneFilePerTypeWithPrefixAndCallerChain()
        {
            logWrite.InfoSec = "sec";
            logWrite.Add(EnumlogWriteType.operative, "a", 1);
            logWrite.Add(EnumlogWriteType.error, "bad");
            Assert.Contains("{sec} a | 1", File.ReadAllText(Path.Combine(LogPath, "t-operative.log")));
            string err = File.ReadAllText(Path.Combine(LogPath, "t-error.log"));
            // Error lines name the calling class and method as Class:Method, followed by ')' and
            // the text.
            Assert.Contains("LogTests:WritesOneFilePerTypeWithPrefixAndCallerChain) bad", err);
            Assert.True(logWrite.HasError.flagHasError);
        }

        [Fact]
        public void DebugOnlyWhileDebugLogExists()
        {
            logWrite.Add(EnumlogWriteType.debug, "hidden");
            Assert.False(File.Exists(Path.Combine(LogPath, "t-debug.log")));
            Directory.CreateDirectory(LogPath);
            // The switch file is debug.log without the prefix; while it exists, debug entries go
            // to t-debug.log.
            File.WriteAllText(Path.Combine(LogPath, "debug.log"), "");
            logWrite.Add(EnumlogWriteType.debug, "shown");
            Assert.Contains("shown", File.ReadAllText(Path.Combine(LogPath, "t-debug.log")));
        }

        [Fact]
        public void NoNotifyGoesToErrorListAndErrorFile()
        {
            logWrite.Add(EnumlogWriteType.noNotify, "quiet");
            Assert.Equal(EnumlogWriteType.noNotify, logWrite.HasError.HasErrorMsgList.Single().Type);
            Assert.Contains(">> noNotify << ", File.ReadAllText(Path.Combine(LogPath, "t-error.log")));
            // Clearing the flag also empties the message list.
            logWrite.HasError.flagHasError = false;
            Assert.Empty(logWrite.HasError.HasErrorMsgList);
        }

        [Fact]
        public void RotatesPastFiveMegabytes()
        {
            Directory.CreateDirectory(LogPath);
            string log = Path.Combine(LogPath, "t-time.log");
            File.WriteAllBytes(log, new byte[6 * 1024 * 1024]);
            logWrite.Add(EnumlogWriteType.time, "new");
            // 6 MB is past the 5 MB limit, so the old file moves to t-time.bak and the new entry
            // starts a fresh log.
            Assert.Equal(6 * 1024 * 1024, new FileInfo(Path.Combine(LogPath, "t-time.bak")).Length);
            Assert.Contains("new", File.ReadAllText(log));
            File.WriteAllBytes(log, new byte[6 * 1024 * 1024]);
            logWrite.Add(EnumlogWriteType.time, "again");
            // A second rotation appends to the .bak instead of replacing it: 6 + 6 = 12 MB.
            Assert.Equal(12 * 1024 * 1024, new FileInfo(Path.Combine(LogPath, "t-time.bak")).Length);
        }
    }
}

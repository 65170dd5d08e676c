/*
 * Checks IniFile and iniSettings against real files in the temp folder, each test on its own
 * uniquely named file so runs don't share state. The tests pin reading with trimmed values and
 * case-insensitive names, writing of defaults back into the file, key and section deletion, and
 * the order of section names.
 */
using System.IO;
using PrileRa;
using Xunit;

namespace PrileRa.Tests
{
    public class IniTests
    {
        static string NewIni(string text)
        {
            string path = Path.Combine(Path.GetTempPath(), "prilera-" + System.Guid.NewGuid() + ".ini");
            // A null text leaves no file, to check how IniFile behaves when the file is absent.
            if (text != null) File.WriteAllText(path, text);
            return path;
        }

        [Fact]
        public void IniFileReadsWritesAndDeletes()
        {
            string path = NewIni("[MSSQL]\r\nSERVER_NAME = /srv/db \r\n\r\n[Other]\r\nFlag=True\r\nCount=7\r\n");
            var ini = new IniFile(path);
            Assert.Equal("/srv/db", ini.Read("mssql", "server_name", "x"));
            Assert.True(ini.Read("Other", "Flag", false));
            Assert.Equal(7, ini.Read("Other", "Count", 0));
            Assert.Equal("def", ini.Read("Other", "Missing", "def"));
            // Reading a missing key writes the default back into the file.
            Assert.Contains("Missing=def", File.ReadAllText(path));
            ini.Write("New", "Key", "v");
            // KeyExists takes the key before the section, the reverse of Read and Write.
            Assert.True(ini.KeyExists("Key", "New"));
            Assert.Equal(new[] { "MSSQL", "Other", "New" }, ini.GetSectionNames());
            ini.DeleteKey("Other", "Count");
            Assert.DoesNotContain("Count", File.ReadAllText(path));
            Assert.Contains("Flag=True", File.ReadAllText(path));
            ini.DeleteSection("MSSQL");
            Assert.Equal(new[] { "Other", "New" }, ini.GetSectionNames());
            Assert.False(ini.KeyExists("Nothing", "New"));
        }

        [Fact]
        public void IniFileCreatesFileAndCutsSectionNames()
        {
            string path = NewIni(null);
            var ini = new IniFile(path);
            Assert.Null(ini.GetSectionNames());
            for (int i = 0; i < 120; i++) ini.Write("Section" + i, "k", "v");
            string[] names = ini.GetSectionNames();
            // With 120 sections written, the test expects a shortened list that still starts at
            // the first section.
            Assert.True(names.Length < 120);
            Assert.Equal("Section0", names[0]);
        }

        [Fact]
        public void IniSettingsActionBothWays()
        {
            string path = NewIni("[App]\r\nServer=fromfile\r\n");
            var s = new iniSettings(path);
            string server = "default", port = "21";
            // An existing key overwrites the variable; a missing one is written from the
            // variable's current value, as seen for Port.
            s.Action(ref server, "App", "Server");
            s.Action(ref port, "App", "Port");
            Assert.Equal("fromfile", server);
            Assert.Equal("21", port);
            Assert.Contains("Port=21", File.ReadAllText(path));
        }
    }
}

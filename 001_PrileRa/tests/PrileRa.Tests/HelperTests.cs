/*
 * Exercises the PrileRa helpers one at a time: file and folder helpers, console writers and
 * argument reading, XML lookup and serialization, reflection-based creation, assembly version
 * listing, data-reader getters, the string extensions and the WHERE builder. Each test builds its
 * own input, calls the helpers directly and pins the exact output, so a change in a format or in a
 * fallback value (0, -1 or null) shows up here. Console output and input are static state, so they
 * are swapped in and restored in finally blocks.
 */
using System;
using System.Data;
using System.IO;
using System.Text;
using System.Xml;
using PrileRa;
using PrileRa.Extensions;
using Xunit;

namespace PrileRa.Tests
{
    public class HelperTests
    {
        [Fact]
        public void MyFileHelpers()
        {
            string root = Path.Combine(Path.GetTempPath(), "prilera-myfile");
            myFile.DirDelete(root);
            // The last segment holds a dot, and the test expects it to be taken as a file name:
            // only "a" is created, not "v1.2".
            Assert.True(myFile.CreateDeepFolder(Path.Combine(root, "a", "v1.2")));
            Assert.True(Directory.Exists(Path.Combine(root, "a")));
            Assert.False(Directory.Exists(Path.Combine(root, "a", "v1.2")));
            string f = Path.Combine(root, "a", "x.txt");
            File.WriteAllText(f, "12345");
            Assert.Equal(5, myFile.FileSize(f));
            Assert.True(myFile.FileMove(f, Path.Combine(root, "y.txt")));
            // The source is already gone after the first move, yet the test expects true again,
            // and the missing file then reports size 0.
            Assert.True(myFile.FileMove(f, Path.Combine(root, "z.txt")));
            Assert.True(myFile.FileExist(Path.Combine(root, "y.txt")));
            Assert.Equal(0, myFile.FileSize(f));
            Assert.True(myFile.FileDeleteAllInFolder(root));
            Assert.False(myFile.FileExist(Path.Combine(root, "y.txt")));
            Assert.True(myFile.DirDelete(root));
            // The test expects App_Path(true) to throw a plain Exception.
            Assert.Throws<Exception>(() => myFile.App_Path(true));
        }

        [Fact]
        public void MyConsoleWriters()
        {
            // The old writer is kept so the finally block can put it back even when a writer
            // throws.
            var old = Console.Out;
            var sw = new StringWriter();
            Console.SetOut(sw);
            try
            {
                myConsole.WriteLineWithBorder("0123456789");
                myConsole.WriteLine("a", 2);
                myConsole.WriteLineFormat("{0}-{1}", "x", "y");
                myConsole.WriteLineWithTime("t");
            }
            finally { Console.SetOut(old); }
            string text = sw.ToString();
            // For a 10-character text the expected border is 14 dashes on the lines above and
            // below, with the text indented by two spaces.
            Assert.Contains(new string('-', 14) + Environment.NewLine + "  0123456789" + Environment.NewLine + new string('-', 14), text);
            Assert.Contains("a | 2", text);
            Assert.Contains("x-y", text);
            // The time line starts with four spaces and a number with exactly two decimals, then "
            // - " and the text.
            Assert.Matches(@"    \d+\.\d\d - t", text);
        }

        [Fact]
        public void MyConsoleArgs()
        {
            // isIN compares case-insensitively ("IMAP" was passed, "imap" matches), and with
            // several names one match is enough.
            var args = new myConsoleArgs(new[] { "IMAP" });
            Assert.True(args.isIN("imap"));
            Assert.False(args.isIN("outlook", "x"));
            args.Add("x");
            Assert.True(args.isIN("outlook", "x"));
            var old = Console.In;
            try
            {
                Console.SetIn(new StringReader("42\n-1\n\n99999999999\n\u0661\u0662\n"));
                Assert.Equal(42, args.ReadLineToInt());
                Assert.Equal(-1, args.ReadLineToInt());
                // An empty line gives -1, the same result as the typed -1 before it, so callers
                // can't tell the two apart.
                Assert.Equal(-1, args.ReadLineToInt());
                // Past the int range, and digits of another script.
                Assert.Equal(-1, args.ReadLineToInt());
                Assert.Equal(-1, args.ReadLineToInt());
            }
            finally { Console.SetIn(old); }
        }

        public class Item { public string Name { get; set; } = "n"; }

        [Fact]
        public void XmlHelperFindAndSerialize()
        {
            var doc = new XmlDocument();
            doc.LoadXml("<r><a x=\"7\">5</a><l><i/><i/></l></r>");
            var h = new xmlHelper();
            // Element text is converted to the asked type; a missing node gives the type's
            // default, 0 for int and null for string.
            Assert.Equal(5, h.findNodeValue<int>(doc.DocumentElement, "a"));
            Assert.Equal(0, h.findNodeValue<int>(doc.DocumentElement, "missing"));
            Assert.Null(h.findNodeValue<string>(doc.DocumentElement, "missing"));
            Assert.Equal(7, h.findAttribute<int>(doc.DocumentElement, "a", "x"));
            Assert.Equal(0, h.findAttribute<int>(doc.DocumentElement, "missing", "x"));
            Assert.Equal(2, h.findNodeItem(doc.DocumentElement, "l").Count);
            // Node names match case-sensitively: "A" finds nothing, and the result is null rather
            // than an empty list.
            Assert.Null(h.findNodeItem(doc.DocumentElement, "A"));
            Assert.Equal("<Item><Name>n</Name></Item>", xmlHelper.XmlSerializeWithoutRoot(new Item()));
        }

        public class WithConn
        {
            public mssqlConn Conn;
            public string Name { get; set; }
            public WithConn() { }
            public WithConn(mssqlConn conn) { Conn = conn; }
        }

        [Fact]
        public void DynamicClassCreatesAndSetsProperties()
        {
            string name = typeof(WithConn).AssemblyQualifiedName;
            var a = DynamicClass.CreateInstance<WithConn>(name);
            var conn = new mssqlConn();
            Assert.Same(conn, DynamicClass.CreateInstance<WithConn>(name, conn).Conn);
            // A type that exists but isn't a WithConn gives null, as does a name that can't be
            // resolved.
            Assert.Null(DynamicClass.CreateInstance<WithConn>(typeof(Item).AssemblyQualifiedName));
            Assert.Null(DynamicClass.CreateInstance<WithConn>("No.Such.Type"));
            DynamicClass.SetProperty(a, "Name", "x");
            // Setting an unknown property is expected to pass without an exception, and reading
            // one gives null.
            DynamicClass.SetProperty(a, "Missing", "y");
            Assert.Equal("x", DynamicClass.GetProperty(a, "Name"));
            Assert.Null(DynamicClass.GetProperty(a, "Missing"));
        }

        [Fact]
        public void VersionInfoListsMatchingAssemblies()
        {
            // Only assemblies matching the given names are listed, each as file name, a space and
            // "v" plus the version; with false the entry is the bare version.
            var list = new VersionInfo().GetList(new[] { "mscorlib" });
            Assert.Contains("mscorlib.dll v4.0.0.0", list);
            Assert.Contains("4.0.0.0", new VersionInfo().GetList(new[] { "mscorlib" }, false));
        }

        [Fact]
        public void DataReaderExtensions()
        {
            var t = new DataTable();
            t.Columns.Add("S", typeof(string));
            t.Columns.Add("I", typeof(int));
            t.Columns.Add("D", typeof(DateTime));
            t.Rows.Add("a", 3, new DateTime(2024, 1, 2));
            t.Rows.Add(DBNull.Value, DBNull.Value, DBNull.Value);
            IDataReader r = t.CreateDataReader();
            r.Read();
            Assert.Equal("a", r.Get_Value<string>("S"));
            Assert.Equal(3, r.Get_Value<int>("I"));
            // An int column read as long is expected to give 0 rather than a converted 3, so the
            // type argument must match the column type.
            Assert.Equal(0L, r.Get_Value<long>("I"));
            Assert.Equal(new DateTime(2024, 1, 2), r.TryGetDateTime(2));
            r.Read();
            Assert.Null(r.Get_Value<string>("S"));
            Assert.Null(r.TryGetDateTime(2));
        }

        [Fact]
        public void StringExtensions()
        {
            Assert.True("aGVsbG8=".IsBase64String());
            Assert.False("32-3F".IsBase64String());
            Assert.False(((string)null).IsBase64String());
            Assert.Equal("žluť", "žluť".Base64Encode().Base64Decode());
            // Each hex pair is XOR-ed with 0x5A: 0x32 ^ 0x5A = 0x68, which is 'h'.
            Assert.Equal("hello", "32-3F-36-36-35".myDecrypt());
            Assert.Equal("plain", "plain".myDecrypt());
            Assert.Equal("Jan.Novak", "Jan<.>|Novak".RemoveBadChar());
            Assert.Equal("abc", "a/b\\c:".RemoveBadChar());
            Assert.True("System.Linq".ContainsAny("Microsoft.", "System."));
            Assert.False("PrileRa".ContainsAny("Microsoft.", "System."));
        }

        [Fact]
        public void AppendWhereAndAppendWhereIf()
        {
            var sql = new StringBuilder("SELECT * FROM [T]" + Environment.NewLine);
            sql.AppendWhereIf(false, "[A] = 1");
            Assert.DoesNotContain("WHERE", sql.ToString());
            sql.AppendWhere("[B] = 2");
            sql.AppendWhereIf(true, "[C] = 3");
            // The second condition becomes AND because the builder text now holds the whole word
            // WHERE; each condition ends with a new line.
            Assert.Equal("SELECT * FROM [T]\nWHERE [B] = 2\nAND [C] = 3\n".Replace("\n", Environment.NewLine), sql.ToString());
        }
    }
}

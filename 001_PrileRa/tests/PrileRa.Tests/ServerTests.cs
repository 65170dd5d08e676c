/*
 * Starts two python3 servers as child processes for every test, an FTP server on port 2121 with
 * one account and an HTTP server on 18080 that records each request as a line in api.jsonl, and
 * stops both in Dispose. Each test gets a fresh temp root, so files from one run don't leak into
 * the next. The FTP test walks one file through upload, listing, rename, download and delete, then
 * checks the failure results.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using PrileRa;
using Xunit;

namespace PrileRa.Tests
{
    /// <summary>
    /// ftpSimple and callmebot against local servers started here on loopback: Debian's pyftpdlib
    /// and the WhatsApp API stand-in (stubs/whatsapp), which the request reaches as its HTTP proxy.
    /// </summary>
    public class ServerTests : IDisposable
    {
        const int FtpPort = 2121, ApiPort = 18080;
        /// <summary>
        /// Eight hex characters of a new GUID keep each test's root apart.
        /// </summary>
        readonly string root = Path.Combine(Path.GetTempPath(), "prilera-srv-" + Guid.NewGuid().ToString("N").Substring(0, 8));
        readonly Process ftp, api;

        static string Stubs()
        {
            var dir = new DirectoryInfo(AppContext.BaseDirectory);
            while (!Directory.Exists(Path.Combine(dir.FullName, "stubs"))) dir = dir.Parent;
            return Path.Combine(dir.FullName, "stubs");
        }

        static Process Start(string args, int port)
        {
            var p = Process.Start(new ProcessStartInfo("/usr/bin/python3", args) { UseShellExecute = false, RedirectStandardError = true });
            // Polls the port with a TCP connect up to 100 times, 100 ms apart (about 10 seconds),
            // before giving up.
            for (int i = 0; i < 100; i++)
            {
                try { using (new TcpClient("127.0.0.1", port)) return p; }
                catch (SocketException) { Thread.Sleep(100); }
            }
            throw new Exception("server did not start: " + args);
        }

        public ServerTests()
        {
            Directory.CreateDirectory(Path.Combine(root, "ftp", "in"));
            Directory.CreateDirectory(Path.Combine(root, "local"));
            // -w grants write access, -d sets the served folder, and -u/-P set the one account the
            // FTP test logs in with.
            ftp = Start($"-m pyftpdlib -i 127.0.0.1 -p {FtpPort} -w -d {root}/ftp -u user -P heslo", FtpPort);
            api = Start($"{Stubs()}/whatsapp/whatsapp_api.py {ApiPort} {root}/api.jsonl", ApiPort);
        }

        public void Dispose()
        {
            // The next test starts servers on the same ports: these must be gone first.
            foreach (var p in new[] { ftp, api }) { p.Kill(); p.WaitForExit(); }
        }

        [Fact]
        public void FtpUploadListRenameDownloadDelete()
        {
            string server = "127.0.0.1:" + FtpPort, local = Path.Combine(root, "local");
            File.WriteAllText(Path.Combine(local, "a.txt"), "obsah");
            Assert.True(ftpSimple.UploadFtpFile(server, "in", "user", "heslo", local, "a.txt"));
            Assert.Equal("obsah", File.ReadAllText(Path.Combine(root, "ftp", "in", "a.txt")));
            Assert.Equal(new[] { "a.txt" }, ftpSimple.FilesListFtp(server, "in", "user", "heslo"));
            Assert.True(ftpSimple.RenameFtpFile(server, "in", "user", "heslo", "a.txt", "b.txt"));
            File.Delete(Path.Combine(local, "a.txt"));
            Assert.True(ftpSimple.DownloadFtpFile(server, "in", "user", "heslo", local, "b.txt"));
            Assert.Equal("obsah", File.ReadAllText(Path.Combine(local, "b.txt")));
            Assert.True(ftpSimple.DeleteFtpFile(server, "in", "user", "heslo", "b.txt"));
            Assert.Empty(ftpSimple.FilesListFtp(server, "in", "user", "heslo"));
            // A wrong password gives null from the listing and false from upload, not an
            // exception.
            Assert.Null(ftpSimple.FilesListFtp(server, "in", "user", "spatne"));
            Assert.False(ftpSimple.UploadFtpFile(server, "in", "user", "spatne", local, "b.txt"));
            // Deleting a file that isn't there returns false.
            Assert.False(ftpSimple.DeleteFtpFile(server, "in", "user", "heslo", "none.txt"));
            // A folder written with a leading slash.
            Assert.True(ftpSimple.UploadFtpFile(server, "/in", "user", "heslo", local, "b.txt"));
            Assert.Equal(new[] { "b.txt" }, ftpSimple.FilesListFtp(server, "/in", "user", "heslo"));
            Assert.Equal("in/x.csv", ftpSimple.CombineFtpPath("in", "x.csv"));
        }

        [Fact]
        public void WhatsappMessageArrivesDecodedAndAnErrorStatusFails()
        {
            var old = WebRequest.DefaultWebProxy;
            // DefaultWebProxy is static, so it is put back in finally for the other tests.
            WebRequest.DefaultWebProxy = new WebProxy("http://127.0.0.1:" + ApiPort);
            try
            {
                Assert.True(new callmebot("key1", "420123").sendWhatsapp("Objednávka 5 & více"));
                // The recorded text equals the input, so the accented letters and the ampersand
                // arrive decoded.
                Assert.Equal("{\"phone\": \"420123\", \"apikey\": \"key1\", \"text\": \"Objednávka 5 & více\"}", File.ReadAllText(Path.Combine(root, "api.jsonl")).Trim());
                // An empty API key is expected to make the server answer with an error status, and
                // sendWhatsapp to return false.
                Assert.False(new callmebot("", "420123").sendWhatsapp("x"));
            }
            finally { WebRequest.DefaultWebProxy = old; }
        }
    }
}

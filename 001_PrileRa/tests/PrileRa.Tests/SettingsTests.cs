/*
 * Checks Settings<T> against XML files in the app folder named Settings-<suffix>.xml: first-run
 * defaults and the daily backup copy, Save and Load round trips for each settings class, saving on
 * finalize, and the properties that read Base64 or legacy passwords. The assembly attribute turns
 * off parallel runs for the whole test assembly, since tests share the app folder, the logWrite
 * statics, Console and the default web proxy, and the server tests use fixed ports.
 */
using System;
using System.IO;
using PrileRa;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace PrileRa.Tests
{
    public class SettingsTests
    {
        static string AppFile(string name) => Path.Combine(myFile.App_Path(), name);

        [Fact]
        public void FirstRunWritesDefaultsWithSuffixAndDailyBackup()
        {
            // Deleting the file first makes this a first run, so defaults get written.
            File.Delete(AppFile("Settings-first.xml"));
            var s = new Settings<Settings_Mail_Icon.XmlSettings>(false, "first");
            Assert.Equal(AppFile("Settings-first.xml"), s.getFileName());
            Assert.Contains("<AutoLoginTime>5</AutoLoginTime>", File.ReadAllText(s.getFileName()));
            // The backup lands in SettingsBakup, with the day in yyMMdd form appended to the file
            // name.
            Assert.True(File.Exists(Path.Combine(myFile.App_Path(), "SettingsBakup", "Settings-first.xml." + DateTime.Now.ToString("yyMMdd"))));
            Assert.Equal(-99, s.xml.BRADATO.Path.Inx);
        }

        [Fact]
        public void SaveAndLoadRoundTripMailIcon()
        {
            var s = new Settings<Settings_Mail_Icon.XmlSettings>(false, "round");
            s.xml.IMAP.server = "imap.example";
            // passDecrypt takes plain text; the round trip shows the stored form reads back as the
            // same text.
            s.xml.IMAP.passDecrypt = "tajne";
            s.xml.BRADATO.Path.item.Clear();
            s.xml.BRADATO.Path.item.Add(@"C:\data");
            s.xml.BRADATO.Path.Inx = 0;
            s.Save();
            // A fresh object before Load makes the asserts read values from the file, not from
            // memory.
            s.xml = new Settings_Mail_Icon.XmlSettings();
            s.Load();
            Assert.Equal("imap.example", s.xml.IMAP.server);
            Assert.Equal("tajne", s.xml.IMAP.passDecrypt);
            Assert.Equal(new[] { @"C:\data" }, s.xml.BRADATO.Path.item);
            Assert.Equal(0, s.xmlS.BRADATO.Path.Inx);
        }

        /// <summary>
        /// Creating the object inside its own method leaves no live reference after return, so the
        /// GC calls below can finalize it.
        /// </summary>
        static void MakeAndDrop(int time)
        {
            var s = new Settings<Settings_Alvovik.root>(true, "final");
            s.xml.timeOutMinutes = time;
        }

        [Fact]
        public void SavesOnFinalizeOnlyWhenChanged()
        {
            string file = AppFile("Settings-final.xml");
            File.Delete(file);
            MakeAndDrop(6);
            GC.Collect(); GC.WaitForPendingFinalizers();
            // An old timestamp marks the file: it stays only if the next finalize skips saving an
            // unchanged value.
            File.SetLastWriteTimeUtc(file, new DateTime(2000, 1, 1));
            MakeAndDrop(6);
            GC.Collect(); GC.WaitForPendingFinalizers();
            Assert.Equal(new DateTime(2000, 1, 1), File.GetLastWriteTimeUtc(file));
            // A changed value must reach the file on finalize.
            MakeAndDrop(42);
            GC.Collect(); GC.WaitForPendingFinalizers();
            Assert.Contains("<timeOutMinutes>42</timeOutMinutes>", File.ReadAllText(file));
        }

        [Fact]
        public void UnreadableFileIsNotOverwrittenOnFinalize()
        {
            string file = AppFile("Settings-broken.xml");
            File.WriteAllText(file, "<root><timeOutMinutes>7");
            var s = new Settings<Settings_Alvovik.root>(true, "broken");
            // Finalize is invoked by reflection to run it at a known point, and SuppressFinalize
            // stops the GC from running it a second time.
            typeof(Settings<Settings_Alvovik.root>).GetMethod("Finalize", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(s, null);
            GC.SuppressFinalize(s);
            Assert.Equal("<root><timeOutMinutes>7", File.ReadAllText(file));
        }

        [Fact]
        public void ShoptetCDataRoundTrip()
        {
            File.Delete(AppFile("Settings-shoptet.xml"));
            var s = new Settings<Settings_Shoptet.XmlSettings>(false, "shoptet");
            var lang = new Settings_Shoptet.XmlLangClass();
            // A CData section made from a throwaway document keeps & and < as written, inside
            // CDATA in the file.
            lang.ShoptetToBRADATO.ExportOrderShoptetXML = new System.Xml.XmlDocument().CreateCDataSection("http://x/?a=1&b=<2>");
            s.xml.Langs.Add(lang);
            s.Save();
            Assert.Contains("<![CDATA[http://x/?a=1&b=<2>]]>", File.ReadAllText(s.getFileName()));
            // This CDATA value is in the file although the test never set it, so it comes from the
            // defaults.
            Assert.Contains("<![CDATA[[SKLAD ID] = 'S1']]>", File.ReadAllText(s.getFileName()));
            s.Load();
            Assert.Equal("http://x/?a=1&b=<2>", s.xml.Langs[0].ShoptetToBRADATO.ExportOrderShoptetXML.Value);
        }

        static void RoundTrip<T>(Action<T> change, Func<T, object> read, object expected) where T : new()
        {
            // Nested type names hold '+', replaced by '.' so each class gets its own settings
            // file.
            string suffix = typeof(T).FullName.Replace("+", ".");
            File.Delete(AppFile("Settings-" + suffix + ".xml"));
            var s = new Settings<T>(false, suffix);
            change(s.xml);
            s.Save();
            // Load on the same instance replaces xml with what was read from the file.
            s.Load();
            Assert.Equal(expected, read(s.xml));
        }

        [Fact]
        public void OtherSettingsClassesRoundTrip()
        {
            RoundTrip<Settings_BaseLinker.root>(x => x.Order_Source = new[] { new Settings_BaseLinker.Order_Source { Name = "eshop" } }, x => x.Order_Source[0].Name, "eshop");
            RoundTrip<Settings_DCIx.root>(x => x.DCIx_System = "prod", x => x.DCIx_System, "prod");
            RoundTrip<Settings_Ixranix.root>(x => x.PLM.MSSQLuser = "plm", x => x.PLM.MSSQLuser, "plm");
            RoundTrip<Settings_Alvovik.root>(x => x.timeOutMinutes = 9, x => x.timeOutMinutes, 9);
            RoundTrip<Settings_PeltaRo>(x => x.ProacUsers = new[] { "a", "b" }, x => string.Join(",", x.ProacUsers), "a,b");
            // modeData isn't set, so the expected text includes its default value.
            RoundTrip<Settings_DisplayView.XmlSettings>(x => x.modeDataList.Add(new Settings_DisplayView.modeDataListItem { value = "M1" }), x => x.modeDataList[0].value + x.modeDataList[0].modeData, "M1MACHINE ID");
            RoundTrip<Settings_Attis.XmlSettings>(x => x.MSSQLdatabaseAttis = "att", x => x.MSSQLdatabaseAttis, "att");
            RoundTrip<Settings_Quanozo.root>(x => x.Matrix.TypSrv = new[] { "T" }, x => x.Matrix.TypSrv[0], "T");
        }

        [Fact]
        public void DecryptPropertiesReadBase64OrLegacyAndWriteBase64()
        {
            // UserName holds Base64 and Password the legacy hex form; both Decrypt properties read
            // either form, and setting one writes Base64.
            var b = new Settings_Mail_Icon.BRADATO { UserName = "am9zZWY=", Password = "32-3F-36-36-35" };
            Assert.Equal("josef", b.UserNameDecrypt);
            Assert.Equal("hello", b.PasswordDecrypt);
            b.PasswordDecrypt = "hello";
            Assert.Equal("aGVsbG8=", b.Password);
        }
    }
}

/*
 * Pins the text layouts that PohybKey, Sklad and Serial build and parse, and the defaults of a new
 * PohybPol.
 */
using PrileRa.TelmeVia;
using TelmeVia;
using Xunit;

namespace PrileRa.Tests
{
    public class TelmeViaTests
    {
        [Fact]
        public void PohybKeyEncodeDecodeAndText()
        {
            string key = PohybKey.PohybKey_Encode(true, "S1", 2024, "000123");
            // Layout: 'P' for true, SkladID padded to five characters, the four-digit year, then
            // the ID.
            Assert.Equal("PS1   2024000123", key);
            // Surrounding spaces are trimmed before decoding.
            var p = PohybKey.PohybKey_Decode("  " + key + " ");
            Assert.Equal(1, p.SmerPohyb);
            Assert.Equal('P', p.SmerPohybChar);
            Assert.Equal("S1", p.SkladID);
            Assert.Equal(2024, p.RokPohyb);
            Assert.Equal("000123", p.PohybID);
            p.SmerPohybChar = 'V';
            Assert.Equal("VS1   2024000123", p.PohybKeyFull);
            // An empty key rebuilds as just 'V'.
            Assert.Equal("V", new PohybKey().PohybKeyFull);
        }

        [Fact]
        public void PohybKeyStrictAndLoosePatternAndWhere()
        {
            var p = PohybKey.PohybKey_Decode("VS1   202412");
            Assert.True(p.isPohyb());
            // The short ID passes the loose pattern but not the strict one.
            Assert.False(p.isPohyb(true));
            Assert.Equal("12", p.PohybID);
            var bad = PohybKey.PohybKey_Decode("X123");
            Assert.False(bad.isPohyb());
            Assert.Null(bad.SkladID);
            p.SkladID = "O'K";
            // 'V' maps to 0, and the quote in SkladID is doubled.
            Assert.Equal("[SMER POHYB] = 0 AND [SKLAD ID] = 'O''K' AND [ROK POHYB] = 2024 AND [POHYB ID] = '12'", p.PohybWhere);
        }

        [Fact]
        public void SkladSerialAndPohybPol()
        {
            Assert.Equal("S1   M9", new Sklad { SkladID = "S1", MatID = "M9" }.IDSklad);
            // SkladID is padded or cut to five characters, and null gives five spaces.
            Assert.Equal("ABCDEM9", new Sklad { SkladID = "ABCDEFG", MatID = "M9" }.IDSklad);
            Assert.Equal("     M9", new Sklad { MatID = "M9" }.IDSklad);
            string id = new Serial().IDSerial("M", "S");
            Assert.Equal(64, id.Length);
            Assert.Equal('!', id[32]);
            Assert.Null(new Serial().IDSerial(null, "S"));
            var pol = new PohybPol();
            Assert.NotNull(pol.Cenik);
            Assert.Empty(pol.Serials);
        }
    }
}

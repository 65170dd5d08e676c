/*
 * Converts between a fixed-layout key string and its parts: a direction letter, a five-character
 * SkladID, a four-digit RokPohyb and a trailing PohybID. Setting PohybKeyFull splits the string
 * into the fields, while reading it rebuilds the string from them, so the fields hold the real
 * state. PohybWhere turns the same fields into an SQL condition.
 */
using System;
using PrileRa;

namespace TelmeVia
{
    public class PohybKey
    {
        public const char Vydej = 'V';
        public const char Prijem = 'P';
        public const int VydejInt = 0;
        public const int PrijemInt = 1;

        private string? _PohybKeyFull { get; set; } = null;
        private int _SmerPohyb = 0;
        private string? _SkladID = null;
        private int _RokPohyb = 0;
        private string? _PohybID = null;
        public string? PohybKeyFull
        {
            get
            {
                PohybJoin();
                return _PohybKeyFull;
            }
            set
            {
                // A string that fails isPohyb leaves the fields unchanged, so the next read of
                // PohybKeyFull returns the rebuilt earlier key, not this value.
                _PohybKeyFull = value.Trim();
                PohybSplit();
            }
        }
        public string? PohybWhere
        {
            get
            {
                return PohybWhereMake();
            }
        }

        public int SmerPohyb
        {
            get
            {
                var pohyb = _SmerPohyb;
                // Returns the absolute value, so a stored -1 reads as 1 and shows as 'P' in
                // SmerPohybChar.
                if (pohyb < 0)
                    pohyb = pohyb * -1;
                return pohyb;
            }
            set { _SmerPohyb = value; }
        }
        public char SmerPohybChar
        {
            get
            {
                return SmerPohyb switch
                {
                    VydejInt => Vydej,
                    PrijemInt => Prijem,
                    _ => '/'
                };
            }
            set
            {
                // Only the exact uppercase letters change the direction; any other character keeps
                // the current value.
                _SmerPohyb = value switch
                {
                    Vydej => VydejInt,
                    Prijem => PrijemInt,
                    _ => _SmerPohyb
                };
            }
        }
        public string? SkladID { get { return _SkladID; } set { _SkladID = value; } }
        public int RokPohyb { get { return _RokPohyb; } set { _RokPohyb = value; } }
        public string? PohybID { get { return _PohybID; } set { _PohybID = value; } }
        private void PohybSplit()
        {
            try
            {
                // Example: "PAB   1234Q9" gives direction 1, SkladID "AB", RokPohyb 1234 and
                // PohybID "Q9"; a leading V in either case gives VydejInt, any other letter
                // PrijemInt.
                if (isPohyb())
                    if (!String.IsNullOrEmpty(_PohybKeyFull))
                    {
                        // je výdejka
                        _SmerPohyb = _PohybKeyFull.StartsWith(Vydej.ToString(), StringComparison.OrdinalIgnoreCase) ? VydejInt : PrijemInt;
                        // id skladu
                        _SkladID = _PohybKeyFull.Substring(1, 5).Trim();
                        // rok pohybu
                        _RokPohyb = Convert.ToInt16(_PohybKeyFull.Substring(6, 4));
                        // id pohybu
                        _PohybID = _PohybKeyFull.Substring(10);
                    }
            }
            catch (Exception ex)
            {
                logWrite.Add(EnumlogWriteType.error, ex.Message);
            }
        }
        private string? PohybWhereMake()
        {
            // Numbers go in unquoted, and string values are wrapped in single quotes with embedded
            // quotes doubled; a null SkladID or PohybID becomes an empty quoted string.
            return string.Format("[SMER POHYB] = {0} AND [SKLAD ID] = '{1}' AND [ROK POHYB] = {2} AND [POHYB ID] = '{3}'",
                SmerPohyb,
                SkladID?.Replace("'", "''"),
                RokPohyb,
                PohybID?.Replace("'", "''")
                );
        }
        private void PohybJoin()
        {
            try
            {
                // Only a raw value of 0 yields 'V'; every other value, negatives included, yields
                // 'P'. Without a SkladID the key is just this letter.
                _PohybKeyFull = (_SmerPohyb == VydejInt ? Vydej : Prijem).ToString();
                if (!String.IsNullOrEmpty(_SkladID))
                {
                    _PohybKeyFull += _SkladID.PadRight(5, ' ');
                    // The year is appended without padding, so only four-digit values keep PohybID
                    // at offset 10, where PohybSplit reads it.
                    _PohybKeyFull += _RokPohyb.ToString();
                    _PohybKeyFull += _PohybID;
                }
            }
            catch (Exception ex)
            {
                logWrite.Add(EnumlogWriteType.error, ex.Message);
            }
        }
        public bool isPohyb(bool strict = false)
        {
            if (string.IsNullOrEmpty(_PohybKeyFull))
                return false;

            // The match is not anchored; the lenient pattern accepts up to six characters after
            // the year or none, the strict one needs six.
            var pattern = strict ? @"[VP].{5}\d{4}.{6}" : @"[VP].{5}\d{4}.{0,6}";
            var result = System.Text.RegularExpressions.Regex.Match(_PohybKeyFull, pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            return result.Success;
        }
        public PohybKey()
        {

        }
        public static string? PohybKey_Encode(bool SmerPohyb, string SkladID, short RokPohyb, string PohybID)
        {
            string PohybKey;
            PohybKey = (SmerPohyb ? Prijem : Vydej).ToString();
            PohybKey += SkladID.PadRight(5, ' ');
            PohybKey += RokPohyb.ToString();
            PohybKey += PohybID;
            return PohybKey;
        }
        public static PohybKey? PohybKey_Decode(string IdPohyb)
        {
            PohybKey PohybKey = new PohybKey();
            // Assigning the key runs PohybSplit, so the returned object already holds the parsed
            // fields.
            PohybKey.PohybKeyFull = IdPohyb;
            return PohybKey;
        }
    }
}

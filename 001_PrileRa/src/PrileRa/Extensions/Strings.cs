using System;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace PrileRa.Extensions
{
    /// <summary>
    /// String helpers. Stored passwords and settings values are Base64 (UTF-8); the legacy form
    /// read by myDecrypt is the UTF-8 bytes each XOR-ed with 0x5A and written as hyphen-separated
    /// hex pairs, e.g. "32-3F-36-36-35" for "hello".
    /// </summary>
    public static class Strings
    {
        private const byte LegacyKey = 0x5A;

        public static bool IsBase64String(this string text)
        {
            if (text == null) return false;
            text = text.Trim();
            return text.Length % 4 == 0 && Regex.IsMatch(text, @"^[a-zA-Z0-9\+/]*={0,2}$");
        }

        public static string Base64Encode(this string text)
        {
            return text == null ? null : Convert.ToBase64String(Encoding.UTF8.GetBytes(text));
        }

        public static string Base64Decode(this string text)
        {
            return text == null ? null : Encoding.UTF8.GetString(Convert.FromBase64String(text.Trim()));
        }

        /// <summary>
        /// Reads the legacy form; a text not in that form comes back unchanged.
        /// </summary>
        public static string myDecrypt(this string text)
        {
            if (string.IsNullOrEmpty(text) || !Regex.IsMatch(text, "^[0-9A-Fa-f]{2}(-[0-9A-Fa-f]{2})*$")) return text;
            byte[] bytes = text.Split('-').Select(h => (byte)(Convert.ToByte(h, 16) ^ LegacyKey)).ToArray();
            return Encoding.UTF8.GetString(bytes);
        }

        /// <summary>
        /// Removes the characters a Windows file name may not hold.
        /// </summary>
        public static string RemoveBadChar(this string text)
        {
            if (text == null) return null;
            char[] bad = "<>:\"/\\|?*".ToCharArray();
            return new string(text.Where(c => !char.IsControl(c) && !bad.Contains(c)).ToArray());
        }

        public static bool ContainsAny(this string text, params string[] list)
        {
            return text != null && list.Any(one => text.Contains(one));
        }
    }
}

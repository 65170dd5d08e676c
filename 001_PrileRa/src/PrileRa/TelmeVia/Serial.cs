/*
 * Holds one serial-numbered record and builds a fixed-width key from a material ID and a serial
 * ID.
 */
using System;

namespace PrileRa.TelmeVia
{
    public class Serial
    {
        public string MatID { get; set; }
        public string SerialID { get; set; }
        public string TEMPID { get; set; }
        public string POZ { get; set; }
        public double TEMPMN { get; set; }
        public DateTime DatZARUKA { get; set; }

        /// <summary>
        /// Uses its parameters, not the properties: "A","7" gives "A" padded to 32, "!", then "7"
        /// padded to 31, 64 characters in all.
        /// </summary>
        public string IDSerial(string MatID, string SerialID)
        {
            if (MatID == null || SerialID == null) return null;
            else return MatID.PadRight(32) + "!" + SerialID.PadRight(31);
        }

    }
}

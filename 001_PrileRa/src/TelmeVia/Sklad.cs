/*
 * Holds numeric values for a SkladID and MatID pair; IDSklad pads or cuts SkladID to exactly five
 * characters before MatID, so "AB" and "M1" give "AB   M1".
 */
using PrileRa;

namespace TelmeVia
{
    public class Sklad
    {
        public string IDSklad
        {
            get { return (SkladID + "     ").Substring(0, 5) + MatID; }
        }
        public string? SkladID { get; set; }
        public string? MatID { get; set; }
        public double CenaSklad { get; set; }
        public double Mnozstvi { get; set; }
        public double CenaAvg { get; set; }
        public double ForceMnozstvi { get; set; }
    }
}

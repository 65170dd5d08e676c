/*
 * Holds the values of one PohybPol line, such as MatID, Mnozstvi and related ids; Cenik and
 * Serials start as new empty objects, so they are never null unless a caller assigns null.
 */
using System.Collections.Generic;
using PrileRa;

namespace TelmeVia
{
    public class PohybPol
    {
        public string? PozicePohybPol { get; set; }
        public string? MatID { get; set; }
        public double? Mnozstvi { get; set; }
        public string? ZakazkaID { get; set; }
        public string? StrediskoID { get; set; }
        public string? ObjID { get; set; }
        public string? LOKACE2ID { get; set; }
        public Cenik Cenik { get; set; } = new Cenik();
        public List<PrileRa.TelmeVia.Serial> Serials { get; set; } = new List<PrileRa.TelmeVia.Serial>();
    }
}

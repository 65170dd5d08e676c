/*
 * Holds database names and a timeout in minutes as an XmlSerializer root element named XML,
 * starting from placeholder values that a deserialized file replaces.
 */
namespace PrileRa
{
    public class Settings_Alvovik
    {
        public Settings_Alvovik.root Xml = new Settings_Alvovik.root();

        [System.Xml.Serialization.XmlRoot("XML", IsNullable = false)]
        public class root
        {
            public string MSSQLserver = "xx";
            public string MSSQLdatabase = "xx";
            public string MSSQLdatabaseAlvovik = "xx";
            public int timeOutMinutes { get; set; } = 6;
        }
    }
}

/*
 * Holds XmlSerializer settings for two SQL Server connections: the main server and database, and a
 * nested PLM block that also carries a user and password.
 */
namespace PrileRa
{
    public class Settings_Ixranix
    {
        public Settings_Ixranix.root Xml = new Settings_Ixranix.root();

        [System.Xml.Serialization.XmlRoot("XML", IsNullable = false)]
        public class root
        {
            public string MSSQLserver = "xx";
            public string MSSQLdatabase = "xx";
            /// <summary>
            /// Always constructed, so the PLM element is written even when the file never set it.
            /// </summary>
            public PLM PLM = new PLM();
        }
        public class PLM
        {
            public string MSSQLserver = "xx";
            public string MSSQLuser = "xx";
            public string MSSQLpass = "xx";
            public string MSSQLdatabase = "xx";
        }
    }
}

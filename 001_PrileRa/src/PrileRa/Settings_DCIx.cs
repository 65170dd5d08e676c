/*
 * Settings for XmlSerializer holding database names, a REST base URL and system name, an
 * inventory-transfer flag, and a list of REST client credentials.
 */
namespace PrileRa
{
    public class Settings_DCIx
    {
        public Settings_DCIx.root Xml = new Settings_DCIx.root();

        [System.Xml.Serialization.XmlRoot("XML", IsNullable = false)]
        public class root
        {

            [System.Xml.Serialization.XmlArrayItem("Item")]
            public restClient[] restClient;
            public string MSSQLserver = "xx";
            public string MSSQLdatabase = "xx";
            public string DCIx_System { get; set; } = "BRADATO_test";
            public string DCIx_UrlBase { get; set; } = "https://";
            public bool InventuraPrenos { get; set; } = true;
        }

        public class restClient
        {
            public string UserName = "xx";
            public string password = "xx";
        }
    }




}

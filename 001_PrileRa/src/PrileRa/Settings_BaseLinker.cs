/*
 * Describes BaseLinker settings for XmlSerializer: database and API connection values plus a list
 * of order sources. Each source carries its naming and order-ID rules as attributes, along with a
 * stock block, a default area mapping and further area mappings.
 */
namespace PrileRa
{
    public class Settings_BaseLinker
    {
        public Settings_BaseLinker.root Xml = new Settings_BaseLinker.root();

        [System.Xml.Serialization.XmlRoot("XML", IsNullable = false)]
        public class root
        {

            [System.Xml.Serialization.XmlArrayItem("Item")]
            public Order_Source[] Order_Source;
            public string MSSQLserver = "_";
            public string MSSQLdatabase = "_";
            public string ApiUrl = "_";
            public string ApiKey = "_";
        }
        public class Order_Source
        {

            [System.Xml.Serialization.XmlAttribute]
            public string Name = "_";

            [System.Xml.Serialization.XmlAttribute]
            public string OrdrIDPrefix = "_";

            /// <summary>
            /// Suffix length defaults to 5 when the attribute is absent.
            /// </summary>
            [System.Xml.Serialization.XmlAttribute]
            public int OrdrIDSuffixLen = 5;

            [System.Xml.Serialization.XmlAttribute]
            public bool Rezervace = false;

            /// <summary>
            /// Stock sync data; the defaults leave it disabled, with empty IDs and an inventory ID
            /// of zero.
            /// </summary>
            public Stock Stock = new Stock();

            /// <summary>
            /// A single Oblast element of the same type that the OblastOther list holds.
            /// </summary>
            public Order_Source_OblastOther Oblast = new Order_Source_OblastOther();

            /// <summary>
            /// Serialized as an OblastOther wrapper element containing repeated Oblast elements,
            /// each with three attributes.
            /// </summary>
            [System.Xml.Serialization.XmlArray("OblastOther")]
            [System.Xml.Serialization.XmlArrayItem("Oblast")]
            public System.Collections.Generic.List<Order_Source_OblastOther> OblastOther = new System.Collections.Generic.List<Order_Source_OblastOther>();

        }

        public class Order_Source_OblastOther
        {
            [System.Xml.Serialization.XmlAttribute]
            public string OblastID = "_";
            [System.Xml.Serialization.XmlAttribute]
            public string TypPohybOrdr = "_";
            [System.Xml.Serialization.XmlAttribute]
            public string SkladID = "_";
        }

        public class Stock
        {
            [System.Xml.Serialization.XmlAttribute]
            public bool Enabled = false;
            [System.Xml.Serialization.XmlAttribute]
            public string SkladID = "";
            [System.Xml.Serialization.XmlAttribute]
            public int InventoryID = 0;
            [System.Xml.Serialization.XmlAttribute]
            public string Warehouse = "";
        }

    }
}

/*
 * Describes mail add-in settings for XmlSerializer: behaviour flags and timers, BRADATO login data
 * with two path lists, and an IMAP connection block. User names and passwords are stored as XML
 * attributes. Each is paired with an XmlIgnore "Decrypt" property that the application reads and
 * writes instead. Those setters always store Base64 text. The getters also accept values that are
 * not Base64 by passing them to myDecrypt.
 */
namespace PrileRa
{
    public class Settings_Mail_Icon
    {

        public Settings_Mail_Icon.XmlSettings xml = new Settings_Mail_Icon.XmlSettings();

        [System.Xml.Serialization.XmlRoot("XML", IsNullable = false)]
        public class XmlSettings
        {

            /// <summary>
            /// No initializer, so the value is false until loaded.
            /// </summary>
            public bool SaveUserAndPass { get; set; }
            public BRADATO BRADATO  = new BRADATO();
            public bool AutoLogin { get; set; } = false;
            public int AutoLoginTime { get; set; } = 5;
            public bool AutoUncheckEmbeddedAttach { get; set; } = false;
            public bool DefaultValueFLAGREAD { get; set; } = false;
            public bool ComboZakazkaSourceHotovo { get; set; } = false;
            public bool MsgboxKonDoplneniEmail { get; set; } = false;
            public int oMailItemOutOrIn { get; set; } = 3;
            public bool FindKontaktPlatnost { get; set; } = false;

            public IMAP IMAP = new IMAP();
        }

        public class IMAP
        {

            [System.Xml.Serialization.XmlAttributeAttribute()]
            public string server { get; set; }

            [System.Xml.Serialization.XmlAttribute]
            public string user { get; set; }
            [System.Xml.Serialization.XmlIgnore]
            public string userDecrypt
            {
                // Text that IsBase64String accepts is Base64-decoded; anything else goes through
                // myDecrypt.
                get => (Extensions.Strings.IsBase64String(user) ? Extensions.Strings.Base64Decode(user) : Extensions.Strings.myDecrypt(user));
                // Stores Base64 text, so after any assignment the getter takes the Base64 branch.
                set => user = Extensions.Strings.Base64Encode(value);
            }

            [System.Xml.Serialization.XmlAttribute]
            public string pass { get; set; }
            [System.Xml.Serialization.XmlIgnore]
            public string passDecrypt
            {
                get => (Extensions.Strings.IsBase64String(pass) ? Extensions.Strings.Base64Decode(pass) : Extensions.Strings.myDecrypt(pass));
                set => pass = Extensions.Strings.Base64Encode(value);
            }

            [System.Xml.Serialization.XmlAttribute]
            public string folder { get; set; }
            [System.Xml.Serialization.XmlAttribute]
            public string folderOut { get; set; }
            /// <summary>
            /// Has no XmlAttribute, so unlike the other IMAP members it is serialized as a child
            /// element.
            /// </summary>
            public string addressOut{ get; set; }
            [System.Xml.Serialization.XmlAttribute]
            public int port { get; set; } = 993;
            [System.Xml.Serialization.XmlAttribute]
            public bool Logger { get; set; } = false;
            [System.Xml.Serialization.XmlAttribute]
            public bool SelectOpen { get; set; } = false;
        }
        public class BRADATO
        {
            [System.Xml.Serialization.XmlAttribute]
            public string UserName { get; set; }
            [System.Xml.Serialization.XmlIgnore]
            public string UserNameDecrypt
            {
                // Same decode rule as the IMAP user: Base64 when it parses as Base64, myDecrypt
                // otherwise.
                get => (Extensions.Strings.IsBase64String(UserName) ? Extensions.Strings.Base64Decode(UserName) : Extensions.Strings.myDecrypt(UserName));
                set => UserName = Extensions.Strings.Base64Encode(value);
            }

            [System.Xml.Serialization.XmlAttribute]
            public string Password { get; set; }
            [System.Xml.Serialization.XmlIgnore]
            public string PasswordDecrypt
            {
                get => (Extensions.Strings.IsBase64String(Password) ? Extensions.Strings.Base64Decode(Password) : Extensions.Strings.myDecrypt(Password));
                set => Password = Extensions.Strings.Base64Encode(value);
            }
            /// <summary>
            /// Path and AttachPaths share one type, so each is written as its own element holding
            /// item children plus an Inx attribute.
            /// </summary>
            public XMLS4SPath Path = new XMLS4SPath();
            public XMLS4SPath AttachPaths = new XMLS4SPath();
        }

        [System.Serializable]
        public class XMLS4SPath
        {
            [System.Xml.Serialization.XmlElement("item")]
            public System.Collections.Generic.List<string> item = new System.Collections.Generic.List<string>();

            [System.Xml.Serialization.XmlAttribute()]
            public int Inx = -99;
        }
    }
}

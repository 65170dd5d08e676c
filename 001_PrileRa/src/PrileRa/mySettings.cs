/*
 * Persists a settings object of type T as XML in the application's base directory, and defines the
 * settings shapes such an object can take. Settings<T> writes defaults from new T() when the file
 * is missing. It then loads the file twice, into xml for callers to use and xmlS as an untouched
 * baseline, and copies the file to a SettingsBakup folder once per calendar day. With
 * flagSaveOnEnd set, its finalizer compares the two copies as JSON and saves xml only when they
 * differ. The remaining classes are XmlSerializer shapes whose field initializers fill a newly
 * created file.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.IO;
using System.Text;
using System.Security.Cryptography;
using System.Security;

namespace PrileRa
{
    /// <summary>
    /// T needs a parameterless constructor because the defaults come from new T() and XmlSerializer
    /// must be able to create it.
    /// </summary>
    public class Settings<T> where T : new()
    {
        private string _FullPathFile;
        /// <summary>
        /// Working copy that callers read and change. Save writes exactly this object.
        /// </summary>
        public T xml;
        /// <summary>
        /// A second object graph read from the same file, used only as the baseline for change
        /// detection in the finalizer.
        /// </summary>
        public T xmlS;

        /// <summary>
        /// Load clears this when reading fails, which turns off saving in the finalizer.
        /// </summary>
        private bool _flagSaveOnEnd;
        /// <summary>
        /// A suffix "Shop" gives "Settings-Shop.xml", while null or empty gives "Settings.xml". The
        /// order matters: the path must be set before Save or Load, and Save must run first so Load
        /// finds a file on the first run.
        /// </summary>
        public Settings(bool flagSaveOnEnd=false, string FileNameSuffix=null)
        {
            try
            {
                xml = new T();
                _flagSaveOnEnd = flagSaveOnEnd;
                if (!string.IsNullOrEmpty(FileNameSuffix)){
                    FileNameSuffix = "-"+FileNameSuffix;
                }
                else
                {
                    FileNameSuffix = "";
                }
                string _FileName = $"Settings{FileNameSuffix}.xml";
                _FullPathFile = Path.Combine(myFile.App_Path(), _FileName);

                if (!File.Exists(_FullPathFile))
                {
                    Save();
                }
                Load();

                #region ZALOHA
                //Zaloha //dailyBackup                
                var dts = DateTime.Now;
                // The yyMMdd suffix makes one backup name per calendar day, so the copy below runs
                // at most once a day per settings file.
                string _FullPathFileBackup = Path.Combine(myFile.App_Path(), "SettingsBakup", _FileName) + "." + dts.ToString("yyMMdd");
                if (!File.Exists(_FullPathFileBackup))
                {
                    // CreateDeepFolder sees the "." in the backup file name and creates only its
                    // directory, SettingsBakup.
                    myFile.CreateDeepFolder(_FullPathFileBackup);
                    File.Copy(_FullPathFile, _FullPathFileBackup, true);
                }
                #endregion
            }
            catch (Exception e)
            {
                // Any failure, including one in the backup step, is only logged. The instance
                // keeps whatever xml and xmlS held at that point.
                logWrite.Add(EnumlogWriteType.error, e.Message);
            }
        }
        /// <summary>
        /// Runs only when the garbage collector finalizes the instance, so callers do not control
        /// when, or on which thread, the save happens.
        /// </summary>
        ~Settings()
        {
            if (_flagSaveOnEnd)
            {
                // Saves only when xml no longer matches the copy loaded from disk, so unchanged
                // settings leave the file untouched.
                if (!JsonCompare(xml, xmlS))
                {
                    Save();
                }
            }
        }
        /// <summary>
        /// funcke porovna jsout li objekty stejne
        /// </summary>
        /// <param name="obj">objekr1 cist vzdy pres .xml</param>
        /// <param name="another">objekt2</param>
        /// <returns></returns>
        private bool JsonCompare(object obj, object another)
        {
            // Identical references, including two nulls, are equal without serializing.
            if (obj == another) return true;
            if ((obj == null) || (another == null)) return false;
            // Objects of different runtime types never compare equal. For the same type, matching
            // JSON text means matching public data.
            if (obj.GetType() != another.GetType()) return false;

            var objJson = JsonConvert.SerializeObject(obj);
            var anotherJson = JsonConvert.SerializeObject(another);

            return objJson == anotherJson;
        }

        /// <summary>
        /// Overwrites the whole file (append is false) as UTF-8 without a byte-order mark. Errors
        /// are logged and not thrown, so a caller cannot tell whether the save succeeded.
        /// </summary>
        public void Save() 
        {
            try
            {   
                // The serializer uses the runtime type of xml, so xml must not be null when Save
                // runs.
                var ser = new XmlSerializer(xml.GetType());
                using (var writer = new StreamWriter(_FullPathFile, false, new UTF8Encoding(false)))
                {
                    ser.Serialize(writer, xml);

                    writer.Flush();
                    writer.Close();
                }

            }
            catch (Exception e)
            {
                logWrite.Add(EnumlogWriteType.error, e.Message);
            }

        }
        /// <summary>
        /// The file is deserialized twice instead of copying xml, so xml and xmlS share no objects
        /// and edits to xml never reach the baseline.
        /// </summary>
        public void Load()
        {
            try
            {
                var ser = new XmlSerializer(xml.GetType());
                using (StreamReader reader = readFile(_FullPathFile))
                    xml = (T)ser.Deserialize(reader);

                using (StreamReader reader = readFile(_FullPathFile))
                    xmlS = (T)ser.Deserialize(reader);

            }
            catch (Exception e)
            {
                logWrite.Add(EnumlogWriteType.error, e.Message);
                // A file that cannot be read is not overwritten with the defaults on finalize.
                _flagSaveOnEnd = false;
            }
        }

        private StreamReader readFile(string _FullPathFile)
        {
            // The encoding is UTF-8 without a BOM, but this StreamReader constructor still detects
            // a byte-order mark if the file has one.
            return new StreamReader(_FullPathFile, new UTF8Encoding(false));
        }
        /// <summary>
        /// Logs and prints the same message, then blocks the calling thread for five seconds.
        /// </summary>
        public void notCorrectLogAndDelay()
        {
            logWrite.Add(EnumlogWriteType.operative, "není vyplněna konfigurace BRADATO" );

            Console.WriteLine("není vyplněna konfigurace BRADATO");
            System.Threading.Thread.Sleep(5000);
        }
        /// <summary>
        /// Returns the full path built in the constructor.
        /// </summary>
        public string getFileName()
        {
            return _FullPathFile;
        }
    }
    #region Shoptet
    /// <summary>
    /// Settings shape whose data lives in the nested Xml object.
    /// </summary>
    public class Settings_Shoptet
    {
        public XmlSettings Xml = new XmlSettings();
        public Settings_Shoptet()
        {
        }

        /// <summary>
        /// XmlRoot names the element "XML" only when XmlSettings itself is the serialized root
        /// type.
        /// </summary>
        [XmlRoot("XML", IsNullable = false)]
        public class XmlSettings
        {
            public string MSSQLserver { get; set; } = "x";
            public string MSSQLdatabase { get; set; } = "x";


            /// <summary>
            /// Written as &lt;Langs&gt;&lt;Lang …/&gt;&lt;/Langs&gt;. A newly created file has this
            /// element empty.
            /// </summary>
            [XmlArray("Langs")]
            [XmlArrayItem("Lang")]
            public List<XmlLangClass> Langs = new List<XmlLangClass>();            
        }
        /// <summary>
        /// One entry per language, named by the name attribute, holding a section for each
        /// direction.
        /// </summary>
        public class XmlLangClass
        {
            [XmlAttribute("name")]
            public string Name { get; set; } = "CZ";

            public XmlLangShoptetToBRADATOClass ShoptetToBRADATO = new XmlLangShoptetToBRADATOClass();
            public XmlLangBRADATOToShoptetClass BRADATOToShoptet = new XmlLangBRADATOToShoptetClass();
        }

        public class XmlLangShoptetToBRADATOClass
        {
            /// <summary>
            /// Each read wraps the backing string in a new CDATA section, so the value is written
            /// verbatim instead of escaped. On load, the setter keeps only the section's text.
            /// </summary>
            public System.Xml.XmlCDataSection ExportOrderShoptetXML
            {
                get
                {
                    return new System.Xml.XmlDocument().CreateCDataSection(_ExportOrderShoptetXML);
                }
                set
                {
                    _ExportOrderShoptetXML = value.Value;
                }
            }
            /// <summary>
            /// Written as an attribute of the section element, not as a child element.
            /// </summary>
            [XmlAttribute]
            public bool Enabled = false;
            [XmlIgnore]
            private string _ExportOrderShoptetXML { get; set; } = "http://aaa..a.aa";
            [XmlAttribute]
            public int XMLdateFromDay { get; set; } = 4;
            [XmlAttribute]
            public string OrdrIDPrefix { get; set; } = "O..";
            [XmlAttribute]
            public int OrdrIDSuffixLen { get; set; } = 5;
            [XmlAttribute]
            public bool OrdrFromShoptetCODE { get; set; } = false;

            /// <summary>
            /// A single default Oblast element, plus any number of further Oblast entries inside
            /// OblastOther using the same shape.
            /// </summary>
            public XmlLangShoptetToBRADATOClass_Oblast Oblast = new XmlLangShoptetToBRADATOClass_Oblast();

            [XmlArray("OblastOther")]
            [XmlArrayItem("Oblast")]
            public List<XmlLangShoptetToBRADATOClass_Oblast> OblastOther = new List<XmlLangShoptetToBRADATOClass_Oblast>();

            public XmlLangShoptetToBRADATOClass_Stav Stav = new XmlLangShoptetToBRADATOClass_Stav();
        }
        public class XmlLangShoptetToBRADATOClass_Oblast
        {
            /// <summary>
            /// obl dok= OrdrInType OrdrOutType
            /// </summary>
            [XmlAttribute]
            public string OblastID { get; set; } = "";
            /// <summary>
            /// typ pohybu 1 prijem / 2 vydej
            /// </summary>
            [XmlAttribute]
            public string TypPohybOrdr { get; set; } = "";

            [XmlAttribute]
            public string SkladID { get; set; } = "";
        }

        public class XmlLangShoptetToBRADATOClass_Stav
        {
            //stav objednavky sklad
            [XmlAttribute]
            public string StavID { get; set; } = "";
        }

        public class XmlLangBRADATOToShoptetClass
        {
            /// <summary>
            /// Same CDATA pattern as ExportOrderShoptetXML. Because _XmlWhere is marked XmlIgnore,
            /// the where-fragment appears in the file only as this CDATA element.
            /// </summary>
            public System.Xml.XmlCDataSection XmlWhere
            {
                get
                {
                    return new System.Xml.XmlDocument().CreateCDataSection(_XmlWhere);
                }
                set
                {
                    _XmlWhere = value.Value;
                }
            }
            [XmlAttribute(AttributeName = "Enabled")]
            public bool Enabled { get; set; } = false;
            [XmlIgnore]
            public string _XmlWhere { get; set; } = "[SKLAD ID] = 'S1'";

            /// <summary>
            /// ftpServer, ftpPath, ftpUser and ftpPass are written as attributes of the section
            /// element.
            /// </summary>
            [XmlAttribute]
            public string ftpServer = "ftp.xxxxxxx.com";
            [XmlAttribute]
            public string ftpPath = "/";
            [XmlAttribute]
            public string ftpUser = "xxx";
            [XmlAttribute]
            public string ftpPass = "xxx";
            /// <summary>
            /// XmlIgnore keeps this field out of the file, so after a load it holds its initializer
            /// value unless code sets it.
            /// </summary>
            [XmlIgnore]
            public string ftpPassEncode = "xxx";
        }

    }
    #endregion

    #region Display_v2
    /// <summary>
    /// Settings shape for a display view, with its data in the nested xml object.
    /// </summary>
    public class Settings_DisplayView
    {
        public XmlSettings xml = new XmlSettings();
        public Settings_DisplayView()
        {
            
        }

        [XmlRoot("XML", IsNullable = false)]
        public class XmlSettings
        {
            public string MSSQLserver = "";
            public string MSSQLdatabase = "";
            /// <summary>
            /// Each list entry is written as an "item" element whose text is value and whose
            /// attributes are view, modeData and info.
            /// </summary>
            [XmlArrayItem(typeof(modeDataListItem), ElementName = "item")]
            public List<modeDataListItem> modeDataList = new List<modeDataListItem>();
            public int panelCount = 4;
            public int panelRefrestInterval = 30;
            public int OnMonitor = -1;

            public panelDesignDetail panelDesignDetail = new panelDesignDetail();
        }

        public class modeDataListItem
        {
            [XmlText()]
            public string value { get; set; }
            [XmlAttribute("view")]
            public string view = EnumView.Detail;

            [XmlAttribute("modeData")]
            public string modeData = EnumModeData.MachineID;
            [XmlAttribute("info")]
            public string info = "";
        }

        public class panelDesignDetail
        {
            /// <summary>
            /// An int array marked as an attribute is written as one space-separated attribute,
            /// widthFields="180 180".
            /// </summary>
            [XmlAttribute("widthFields")]
            public int[] widthFields = new int[] { 180,180 };
            [XmlAttribute("RowShowTimeOP")]
            public bool RowShowTimeOP = true;
            [XmlAttribute("RowShowProcNorma")]
            public bool RowShowProcNorma = true;
        }

        /// <summary>
        /// String constants rather than an enum, so the values can be assigned to the string fields
        /// above and written as plain text.
        /// </summary>
        public static class EnumModeData
        {
            public const string MachineID = "MACHINE ID";
            public const string ZamID = "ZAM ID";
        }
        public static class EnumView
        {
            public const string Detail = "detail";
            public const string Demo = "demo";
            public const string Error = "error";
        }

    }
    #endregion

    #region Attis
    /// <summary>
    /// Settings shape holding a server name and two database names.
    /// </summary>
    public class Settings_Attis
    {
        public XmlSettings xml = new XmlSettings();
        public Settings_Attis()
        {

        }


        [XmlRoot("XML", IsNullable = false)]
        public class XmlSettings
        {
            public string MSSQLserver = "";
            public string MSSQLdatabase = "";
            public string MSSQLdatabaseAttis = "";
        }

        

    }
    #endregion

    #region Quanozo
    /// <summary>
    /// Settings shape whose root object groups connection data and one nested element per service
    /// section.
    /// </summary>
    public class Settings_Quanozo
    {
        public root Xml = new root();
        public Settings_Quanozo()
        {
            
        }
        [XmlRoot("XML", IsNullable = false)]
        public class root
        {
            public string MSSQLserver { get; set; } = "_";
            public string MSSQLdatabase { get; set; } = "_";
            /// <summary>
            /// cesta objektu pro soubory Prijem, VydejZ/R
            /// </summary>
            public string ObjectRoot { get; set; } = "_";
            /// <summary>
            /// cesta objektu (sitova) pro soubory Prijem, VydejZ/R
            /// </summary>
            public string ObjectRootRemote { get; set; } = "";
            /// <summary>
            /// The Zaslat, Alza, ObjDLS and Matrix sections are always created with defaults, so a
            /// new file contains all four elements.
            /// </summary>
            public Zaslat Zaslat = new Zaslat();
            public Alza Alza = new Alza();
            public ObjDLS ObjDLS = new ObjDLS();
            public Matrix Matrix = new Matrix();            
        }
        public class Zaslat
        {
            public string APIurl = " ";
            public string APIkey = " ";
            [XmlAttribute]
            public string proacToUser = "";            
        }
        public class Alza
        {
            public string csvPath = " ";
        }
        public class ObjDLS
        {
            [XmlAttribute]
            public string APIurl = "_";
            [XmlAttribute]
            public string APIkey = "_";
        }
        public class Matrix
        {
            [XmlAttribute]
            public string APIurl { get; set; } = "_";
            [XmlAttribute]
            public string APIuser { get; set; } = "_";
            [XmlAttribute]
            public string APIpass { get; set; } = "_";

            [XmlAttribute]
            public string proacToUser = "";

            /// <summary>
            /// Written as &lt;resultCode&gt;&lt;item
            /// key="…"&gt;value&lt;/item&gt;&lt;/resultCode&gt;, one item per Matrix_KeyValue.
            /// </summary>
            [XmlArray("resultCode")]
            [XmlArrayItem("item")]
            public List<Matrix_KeyValue> resultCode { get; set; } = new List<Matrix_KeyValue>();

            /// <summary>
            /// Has no initializer, so it is null in a new file and stays null after a load when the
            /// element is absent. Callers must allow for null.
            /// </summary>
            [XmlArray("TypSrv")]
            [XmlArrayItem("item")]
            public string[] TypSrv { get; set; }
        }
        /// <summary>
        /// One key/value pair: the key goes in an attribute and the value in the element text.
        /// </summary>
        public class Matrix_KeyValue
        {
            [XmlAttribute]
            public string key { get; set; }
            [XmlText()]
            public string value { get; set; }
        }

    }
    #endregion


}

/*
 * Unlike the sibling settings classes, this class is itself the XML root, holding SQL Server
 * names, input and output folders, and a list of user names.
 */
namespace PrileRa
{
    [System.Xml.Serialization.XmlRoot("XML", IsNullable = false)]
    public class Settings_PeltaRo
    {
        public string MSSQLserver { get; set; } = " ";
        public string MSSQLdatabase { get; set; } = " ";
        public string FolderIn { get; set; } = " ";
        public string FolderOut { get; set; } = " ";

        [System.Xml.Serialization.XmlArrayItem("User")]
        public string[] ProacUsers { get; set; } = new string[] { " " };
    }
}

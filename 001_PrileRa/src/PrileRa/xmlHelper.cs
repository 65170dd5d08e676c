/*
 * Looks up named direct children of an XML node and converts their text or attributes to a
 * requested type. It also serializes objects to XML text with no declaration and no namespace
 * attributes. The three find methods all use findNode, which returns the first matching child or
 * null.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace PrileRa
{
    public class xmlHelper
    {


        public System.Xml.XmlNodeList findNodeItem(System.Xml.XmlNode Node, string Name)
        {
            System.Xml.XmlNode child = findNode(Node, Name);
            if (child != null) { return child.ChildNodes; } else { return null; }
        }

        public T findNodeValue<T>(System.Xml.XmlNode Node, string Name)
        {
            System.Xml.XmlNode child = findNode(Node, Name);
            // Convert.ChangeType uses the current culture, so numbers and dates must be in its
            // format; a missing child yields default(T), e.g. 0 for int.
            if (child != null) { return (T)Convert.ChangeType(child.InnerText, typeof(T)); } else { return default(T); }
        }

        public T findAttribute<T>(System.Xml.XmlNode Node, string Name, string attributeName)
        {
            System.Xml.XmlNode child = findNode(Node, Name);
            // The child must carry the attribute; if it does not, the indexer returns null and
            // reading Value throws.
            if (child != null) { return (T)Convert.ChangeType(child.Attributes[attributeName].Value, typeof(T)); } else { return default(T); }
        }

        public System.Xml.XmlNode findNode(System.Xml.XmlNode node, string Name)
        {
            // Matching is exact and case-sensitive, on direct children only; nested elements are
            // not searched.
            foreach (System.Xml.XmlNode child in node.ChildNodes) if (child.Name == Name) { return child; }
            return null;
        }

        /// <summary>
        /// The root element is kept; only the XML declaration and the xmlns attributes are left
        /// out.
        /// </summary>
        public static string XmlSerializeWithoutRoot<T>(T entity) where T : class
        {
            try
            {
                XmlWriterSettings settings = new XmlWriterSettings();
                settings.OmitXmlDeclaration = true;
                XmlSerializer serializer = new XmlSerializer(typeof(T));
                using (StringWriter textWriter = new StringWriter())
                {
                    using (XmlWriter xmlWriter = XmlWriter.Create(textWriter, settings))
                    {
                        XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
                        // An empty prefix mapped to an empty namespace stops XmlSerializer from
                        // adding its default xsi/xsd declarations.
                        ns.Add(string.Empty, string.Empty);

                        serializer.Serialize(xmlWriter, entity, ns);
                        return textWriter.ToString();
                    }
                }
            }
            catch (Exception ex)
            {
                logWrite.Add(EnumlogWriteType.error, ex.Message);
                // Serialization errors are logged and reported as null rather than thrown.
                return null;
            }
        }

    }
}

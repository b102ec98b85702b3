/*
 * Parses an XML manifest, given as raw bytes or a file path, into version strings, a description
 * and a list of componet entries. Both constructors load an XmlDocument and pass it to
 * AnalyseOBManifist, which reads fields by element name from the root and trims each value. Any
 * element that is missing leaves its property null. OBConstants lists the same element and
 * attribute names, plus the manifest file name.
 */
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace Pritatro.Common.Communication.CommonUtil
{
    public class OBManifest
    {
        #region Property
        public string schemaVersion { get; private set; }

        public string manifestVersion { get; private set; }

        public string packageVersion { get; private set; }

        public string packageDescription { get; private set; }

        public List<componet> components { get; private set; }

        #endregion


        /// <summary>
        /// analyse the OBManifist file 
        /// </summary>
        /// <param name="manifestFile"></param>
        public OBManifest(byte[] manifestFile)
        {
            // XmlDocument.Load throws on malformed XML, and MemoryStream throws on a null array,
            // so a bad manifest fails here rather than yielding an empty object.
            XmlDocument doc = new XmlDocument();
            using (MemoryStream ms = new MemoryStream(manifestFile))
            {
                doc.Load(ms);
                this.AnalyseOBManifist(doc);
                ms.Close();
            }
        }

        public OBManifest(string manifestFile)
        {
            // When the path does not exist, nothing is parsed and no exception is raised. Every
            // property, components included, stays null, so callers must check for that.
            if (File.Exists(manifestFile))
            {
                XmlDocument doc = new XmlDocument();
                doc.Load(manifestFile);
                this.AnalyseOBManifist(doc);
            }
        }

        /// <summary>
        /// analyse the content of OBManifist
        /// </summary>
        /// <param name="doc">The Analyse OBManifist Document Object</param>
        private void AnalyseOBManifist(XmlDocument doc)
        {
            // schemaVersion is read as an attribute of the root element, unlike the other fields,
            // which are child elements. GetNamedItem returns null when the attribute is absent.
            XmlNode node = doc.DocumentElement.Attributes.GetNamedItem("schemaVersion");
            if (node != null)
                this.schemaVersion = node.Value.Trim();

            // A bare element name selects only direct children of the root. If the element appears
            // more than once, the first match is used.
            node = doc.DocumentElement.SelectSingleNode("manifestVersion");
            if (null != node)
                this.manifestVersion = node.InnerText.Trim();

            node = doc.DocumentElement.SelectSingleNode("packageVersion");
            if (node != null)
                this.packageVersion = node.InnerText.Trim();

            node = doc.DocumentElement.SelectSingleNode("packageDescription");
            if (null != node)
                this.packageDescription = node.InnerText.Trim();

            // Each direct child component element, taken in document order, becomes one list
            // entry. Duplicates are kept.
            XmlNodeList components = doc.DocumentElement.SelectNodes("component");

            // Once a document has been parsed, components is an empty list rather than null when
            // the manifest has no component elements.
            this.components = new List<componet>();
            this.components.Clear();

            if (null != components)
            {
                foreach (XmlNode com in components)
                {
                    // An entry is added even when some or all of its child elements are missing;
                    // those fields stay null.
                    componet c = new componet();
                    node = com.SelectSingleNode("sourceFilename");
                    if (node != null)
                        c.sourceFilename = node.InnerText.Trim();

                    node = com.SelectSingleNode("fileType");
                    if (node != null)
                        c.fileType = node.InnerText.Trim();

                    node = com.SelectSingleNode("fileName");
                    if (node != null)
                        c.fileName = node.InnerText.Trim();

                    node = com.SelectSingleNode("targetDir");
                    if (node != null)
                        c.targetDir = node.InnerText.Trim();

                    node = com.SelectSingleNode("fileDescrip");
                    if (node != null)
                        c.fileDescrip = node.InnerText.Trim();
                    this.components.Add(c);
                }
            }
        }
    }

    /// <summary>
    /// Holds one component entry from the manifest as five trimmed strings, each null when its
    /// element was absent.
    /// </summary>
    public class componet
    {
        /// <summary>
        /// sourceFilename
        /// </summary>
        public string sourceFilename { get; set; }

        /// <summary>
        /// fileType
        /// </summary>
        public string fileType { get; set; }

        /// <summary>
        /// fileName
        /// </summary>
        public string fileName { get; set; }

        /// <summary>
        /// targetDir
        /// </summary>
        public string targetDir { get; set; }

        /// <summary>
        /// fileDescrip
        /// </summary>
        public string fileDescrip { get; set; }
    }

    public class OBConstants
    {
        /// <summary>
        /// These values match the names that AnalyseOBManifist looks up.
        /// </summary>
        public const string schemaVersion = "schemaVersion";
        public const string manifestVersion = "manifestVersion";
        public const string packageVersion = "packageVersion";
        public const string packageDescription = "packageDescription";

        public const string component = "component";
        public const string sourceFilename = "sourceFilename";
        public const string fileType = "fileType";
        public const string fileName = "fileName";
        public const string targetDir = "targetDir";
        public const string fileDescrip = "fileDescrip";
        /// <summary>
        /// Manifest.xml is the file name of the manifest itself, not an element name.
        /// </summary>
        public const string MANIFESTFILENAME = "Manifest.xml";
    }
}

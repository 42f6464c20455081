using System;
using System.Drawing;
using System.Xml;
using System.IO;
using System.Resources;
using System.Reflection;

namespace x9View
{
    /// <summary>
    /// C# class for access to the branding information from the XML file used fot that purpose.
    /// </summary>
    public class BrandInfo
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public BrandInfo()
        {
            // Resource lookups use the "x9View.Strings" base name in this assembly; text missing
            // from the brand file falls back to these resources.
            objResourceMgr = new ResourceManager("x9View.Strings", GetType().Assembly);
            Init();
        }

        /// <summary>
        /// Load and initialize the BrandInfo XML file
        /// </summary>
        private void Init()
        {
            // The brand file name is read from app settings and taken relative to the program
            // directory; a missing setting yields just the directory path, which is not a file.
            string path = AppSettings.GetAppPath()
                          + "\\" + AppSettings.GetAppSetting("Brand.File");

            try {
                FileInfo fi = new FileInfo(path);
                // When the file is absent, objXmlDoc stays null and every lookup falls back to
                // resources or defaults.
                if (fi.Exists) {
                    objXmlDoc = new XmlDocument();
                    // A null resolver stops the load from fetching external DTDs or entities that
                    // the file refers to.
                    objXmlDoc.XmlResolver = null;
                    objXmlDoc.Load(path);
                }
            } catch (Exception) {
                // A file that cannot be parsed is treated the same as an absent one.
                objXmlDoc = null;
            }
        }

        /// <summary>
        /// Get the value for the specified key from the XML file
        /// </summary>
        private string getBrandValue(string key)
        {
            string sVal = null;

            if (key != null   &&   key.Length > 0) {
                // Keys are XPath expressions evaluated under the brand/brandinfo element, e.g.
                // "title" reads brand/brandinfo/title.
                XmlNode node = (objXmlDoc != null ? objXmlDoc.SelectSingleNode("brand/brandinfo") : null);
                if (node != null) {
                    XmlNode nodeVal = node.SelectSingleNode(key);
                    if (nodeVal != null) {
                        sVal = nodeVal.InnerText;
                    }
                }
            }

            return sVal;
        }

        /// <summary>
        /// Get the string value for the specified key from the BrandInfo XML file
        /// </summary>
        public string GetBrandSetting(string key)
        {
            string sVal = getBrandValue(key);
            // ResourceManager.GetString returns null when the resource also lacks the key.
            return sVal == null ? objResourceMgr.GetString(key) : sVal;
        }

        /// <summary>
        /// Get the string value for the specified key from the BrandInfo XML file.
        /// Returns the specified default value if not found.
        /// </summary>
        public string GetBrandSetting(string key, string DefaultValue)
        {
            string sVal = getBrandValue(key);
            // An element that exists but is empty returns an empty string, not the default.
            return sVal == null ? DefaultValue : sVal;
        }

        /// <summary>
        /// Get the value image for the specified key from the BrandInfo XML file.
        /// Returns the specified default value if not found.
        /// </summary>
        public Image GetBrandSetting(string key, Image DefaultValue)
        {
            Image retImage = DefaultValue;
            string sVal = getBrandValue(key);
            if (sVal != null) {
                try {
                    // Image values are file names relative to the program directory; a file that
                    // fails to load leaves the default image in place.
                    string path = Path.Combine(AppSettings.GetAppPath(), sVal);
                    retImage = Image.FromFile(path);
                } catch (Exception) {
                }
            }
            return retImage;
        }

        /// <summary>
        /// Member data
        /// </summary>
        private XmlDocument objXmlDoc;
        private System.Resources.ResourceManager objResourceMgr;
    }
}

using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;
using System.Xml.XPath;
using System.Xml.Schema;
using System.Text;

namespace SelveZa
{
    class XMLSettingsLoader
    {

        public List<KeyValuePair<string, string>> settings;
        XmlDocument doc;

        XmlNamespaceManager nsmgr;

        string filename;

        public string Filename
        {
            get { return filename; }
        }

        static string xmns = "urn:settings-schema";

        /// <summary>
        /// Load settings xml file.
        /// </summary>
        /// <param name="filename">Path to file.</param>
        public XMLSettingsLoader(string filename)
        {
            this.filename = filename;
            doc = new XmlDocument();
            // With no resolver, external DTDs and entities are not fetched while loading.
            doc.XmlResolver = null;
            doc.Load(filename);

            nsmgr = new XmlNamespaceManager(doc.NameTable);
            nsmgr.AddNamespace("s", xmns);
            settings = new List<KeyValuePair<string, string>>();
            // SelectSingleNode returns null when the root is not "settings" in the
            // "urn:settings-schema" namespace, and the foreach then throws.
            var settingsRoot = doc.SelectSingleNode("/s:settings", nsmgr);
            // Each child of the root that has attributes becomes a pair of its first attribute's
            // value and its inner text; a child with no attributes at all would make Item(0)
            // return null. Comments and text nodes have null Attributes and are skipped. Duplicate
            // names are all kept in order.
            foreach (XmlNode node in settingsRoot)
            {
                if (node.Attributes != null)
                    settings.Add(new KeyValuePair<string, string>(node.Attributes.Item(0).Value, node.InnerText));
            }
            Console.WriteLine("- icsettingfile succesfull read");

        }

        /// <summary>
        /// Get setting from settings list.
        /// </summary>
        /// <param name="setting">Name of the setting.</param>
        /// <returns>The value of the setting or null.</returns>
        public string Fetch(string setting)
        {
            string sReturn = null;
            foreach (KeyValuePair<string, string> pair in settings)
            {
                if (pair.Key == setting)
                {
                    sReturn = pair.Value;
                    return sReturn;
                }
            }
            if (string.IsNullOrEmpty(sReturn))
                Console.WriteLine(string.Format(System.Globalization.CultureInfo.CurrentCulture, "- Setting: [{0}] not found", setting));
            return sReturn;
        }

        /// <summary>
        /// Check only prints a message; its return leaves the caller running, so Add and Edit still
        /// go on when the document is missing.
        /// </summary>
        private void Check()
        {
            if (doc == null || nsmgr == null)
            {
                Console.WriteLine("Unable to edit: No document or namespace loaded.");
                return;
            }
        }
        /// <summary>
        /// Add setting to settings file.
        /// </summary>
        /// <param name="name">Name of the setting.</param>
        /// <param name="value">The value of the setting.</param>
        public void Add(string name, string value)
        {
            Check();
            
            KeyValuePair<string, string> pair = new KeyValuePair<string, string>(name, value);
            // The pair is added to the list before being saved, so a failed save leaves the list
            // ahead of the file.
            settings.Add(pair);
            Save(pair);
            
        }

        /// <summary>
        /// Edit existing setting in settings file.
        /// </summary>
        /// <param name="setting">Name of the setting.</param>
        /// <param name="value">Value of the setting.</param>
        public void Edit(string setting, string value)
        {
            Check();
            try
            {
                XmlNode node = null;
                // The in-memory settings list is updated along with the node, so Fetch returns the
                // new value.
                foreach (XmlNode candidate in doc.SelectNodes("/s:settings/s:setting", nsmgr))
                {
                    // Unlike the constructor, this matches the "name" attribute by name rather
                    // than by position.
                    XmlAttribute nameAttr = candidate.Attributes == null ? null : candidate.Attributes["name"];
                    if (nameAttr != null && nameAttr.Value == setting)
                    {
                        node = candidate;
                        break;
                    }
                }
                // An unknown name changes nothing, yet the file is still rewritten and the success
                // message is still printed.
                if (node != null)
                {
                    node.InnerText = value;
                    for (int i = 0; i < settings.Count; i++)
                        if (settings[i].Key == setting)
                            settings[i] = new KeyValuePair<string, string>(setting, value);
                }

                // Writes InnerXml, so the file gets no indentation.
                File.WriteAllText(filename,doc.InnerXml,Encoding.UTF8 );
            }
            catch (Exception ex)
            {
                // The failure is printed and the success message is skipped.
                Console.WriteLine(ex);
                return;
            }
            Console.WriteLine("- icsettings deployed version succesfull set to [" + value + "]");
        }
        /// <summary>
        /// Save to settings file.
        /// </summary>
        /// <param name="setting">Key/Value pair of setting</param>
        private void Save(KeyValuePair<string, string> setting)
        {
            // The element must be created in the settings namespace, or the "s:" XPath queries
            // used by Edit would never find it.
            XmlNode settingElement = doc.CreateNode(XmlNodeType.Element, "setting", xmns);
            XmlAttribute nameAttr = doc.CreateAttribute("name");
            nameAttr.Value = setting.Key;
            settingElement.Attributes.Append(nameAttr);
            settingElement.InnerText = setting.Value;

            doc.SelectSingleNode("/s:settings", nsmgr).AppendChild(settingElement);

            doc.Save(filename);
            Console.WriteLine("\t" + doc.InnerXml);
        }

        /// <summary>
        /// Save the parsed XDocument to the XML file.
        /// </summary>
        /// <param name="docToWrite"></param>
        /// <param name="filepath"></param>
        internal static void SaveChangesToXml(XDocument docToWrite, string filepath)
        {
            try
            {
                XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
                xmlWriterSettings.OmitXmlDeclaration = true;
                xmlWriterSettings.Indent = true;
                // CheckCharacters off lets characters that are invalid in XML be written out
                // rather than throwing.
                xmlWriterSettings.CheckCharacters = false;
                xmlWriterSettings.NewLineChars = "\n";
                xmlWriterSettings.Encoding = Encoding.UTF8;
                using (XmlWriter xmlWriter = XmlWriter.Create(filepath, xmlWriterSettings))
                {
                    docToWrite.Save(xmlWriter);
                }

            }
            catch (System.Exception ex)
            {
                System.Console.WriteLine(ex);

            }
        }

    }
}

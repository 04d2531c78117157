// Stand-in for DSOFile.OleDocumentPropertiesClass, the COM component that reads and writes the
// custom document properties of a file. Callers create it by reflection and use it late-bound:
// Open(path, readOnly, options), CustomProperties (For Each: Type, Name, Value, Remove(); Add(name,
// value)), Save(), Close(). The properties of a file are kept in a sidecar XML file beside it,
// "<file>.dsoprops", so they survive between runs and travel with the file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Xml;

namespace DSOFile
{
    /// <summary>Kinds of property value, as the callers test them (Type 0 = no usable value).</summary>
    public enum dsoFilePropertyType
    {
        dsoPropertyTypeUnknown = 0,
        dsoPropertyTypeString = 1,
        dsoPropertyTypeLong = 2,
        dsoPropertyTypeDouble = 3,
        dsoPropertyTypeBool = 4,
        dsoPropertyTypeDate = 5
    }

    public class OleDocumentPropertiesClass
    {
        private string m_strFile;
        private bool m_bReadOnly;
        private CustomProperties m_cCustom;

        /// <summary>Opens the properties of an existing file; the options argument is accepted as the callers pass it.</summary>
        public void Open(string sfilename, bool ReadOnly = false, int Options = 0)
        {
            if (m_strFile != null) throw new InvalidOperationException("A document is already open.");
            // Options has no effect in this stub. In the real component the argument carries open
            // flags, such as opening read-only when write access is denied or not creating a
            // missing property set.
            string strPath = LocalPath(sfilename);
            if (!File.Exists(strPath)) throw new FileNotFoundException("File not found.", sfilename);
            m_strFile = strPath;
            m_bReadOnly = ReadOnly;
            m_cCustom = new CustomProperties();
            // Properties come only from the sidecar here. The real component reads the property
            // set stored in the document itself, so properties already written into a file by
            // other programs are not seen.
            string strSidecar = SidecarPath(strPath);
            if (File.Exists(strSidecar)) m_cCustom.Load(strSidecar);
        }

        public CustomProperties CustomProperties
        {
            get
            {
                CheckOpen();
                return m_cCustom;
            }
        }

        /// <summary>Writes the properties to the sidecar file.</summary>
        public void Save()
        {
            CheckOpen();
            if (m_bReadOnly) throw new UnauthorizedAccessException("The document was opened read-only.");
            // Only the sidecar is written and the document file is left as it was. The real
            // component writes the properties into the document.
            m_cCustom.Store(SidecarPath(m_strFile));
        }

        public void Close(bool SaveBeforeClose = false)
        {
            if (m_strFile == null) return;
            if (SaveBeforeClose && !m_bReadOnly && m_cCustom.Dirty) Save();
            m_strFile = null;
            m_cCustom = null;
        }

        private void CheckOpen()
        {
            if (m_strFile == null) throw new InvalidOperationException("No document is open.");
        }

        internal static string SidecarPath(string strFile)
        {
            return strFile + ".dsoprops";
        }

        // Callers build paths with backslashes; on a system where that is no separator, use '/'.
        private static string LocalPath(string strPath)
        {
            if (Path.DirectorySeparatorChar != '\\' && strPath != null) strPath = strPath.Replace('\\', Path.DirectorySeparatorChar);
            return strPath;
        }
    }

    public class CustomProperties : IEnumerable
    {
        private readonly List<CustomProperty> m_cList = new List<CustomProperty>();
        internal bool Dirty;

        internal CustomProperties()
        {
        }

        public int Count { get { return m_cList.Count; } }

        /// <summary>By name or by 1-based index.</summary>
        public CustomProperty this[object Index]
        {
            get
            {
                if (Index is string strName)
                {
                    CustomProperty cProp = m_cList.Find(p => string.Equals(p.Name, strName, StringComparison.OrdinalIgnoreCase));
                    if (cProp == null) throw new ArgumentException("Property not found: " + strName);
                    return cProp;
                }
                return m_cList[Convert.ToInt32(Index, CultureInfo.InvariantCulture) - 1];
            }
        }

        /// <summary>Adds a property; a name already present is an error, as in the original component.</summary>
        public CustomProperty Add(string sPropName, object Value)
        {
            if (string.IsNullOrEmpty(sPropName)) throw new ArgumentException("A property needs a name.");
            if (m_cList.Exists(p => string.Equals(p.Name, sPropName, StringComparison.OrdinalIgnoreCase)))
                throw new ArgumentException("Property already exists: " + sPropName);
            CustomProperty cProp = new CustomProperty(this, sPropName, Value);
            m_cList.Add(cProp);
            Dirty = true;
            return cProp;
        }

        internal void Remove(CustomProperty cProp)
        {
            if (m_cList.Remove(cProp)) Dirty = true;
        }

        // A copy, so callers may Remove() properties while they walk the collection.
        public IEnumerator GetEnumerator()
        {
            return m_cList.ToArray().GetEnumerator();
        }

        internal void Load(string strFile)
        {
            XmlDocument cDoc = new XmlDocument();
            cDoc.Load(strFile);
            foreach (XmlElement cNode in cDoc.SelectNodes("/properties/property"))
            {
                dsoFilePropertyType eType = (dsoFilePropertyType)int.Parse(cNode.GetAttribute("type"), CultureInfo.InvariantCulture);
                m_cList.Add(new CustomProperty(this, cNode.GetAttribute("name"), CustomProperty.Parse(eType, cNode.InnerText)));
            }
            Dirty = false;
        }

        internal void Store(string strFile)
        {
            XmlDocument cDoc = new XmlDocument();
            XmlElement cRoot = cDoc.CreateElement("properties");
            cDoc.AppendChild(cRoot);
            foreach (CustomProperty cProp in m_cList)
            {
                XmlElement cNode = cDoc.CreateElement("property");
                cNode.SetAttribute("name", cProp.Name);
                cNode.SetAttribute("type", ((int)cProp.Type).ToString(CultureInfo.InvariantCulture));
                cNode.InnerText = CustomProperty.Format(cProp.Value);
                cRoot.AppendChild(cNode);
            }
            cDoc.Save(strFile);
            Dirty = false;
        }
    }

    public class CustomProperty
    {
        private readonly CustomProperties m_cOwner;
        private object m_oValue;

        internal CustomProperty(CustomProperties cOwner, string strName, object oValue)
        {
            m_cOwner = cOwner;
            Name = strName;
            m_oValue = oValue;
        }

        public string Name { get; private set; }

        public object Value
        {
            get { return m_oValue; }
            set { m_oValue = value; m_cOwner.Dirty = true; }
        }

        public dsoFilePropertyType Type
        {
            get
            {
                if (m_oValue == null) return dsoFilePropertyType.dsoPropertyTypeUnknown;
                if (m_oValue is string) return dsoFilePropertyType.dsoPropertyTypeString;
                if (m_oValue is bool) return dsoFilePropertyType.dsoPropertyTypeBool;
                if (m_oValue is DateTime) return dsoFilePropertyType.dsoPropertyTypeDate;
                if (m_oValue is double || m_oValue is float || m_oValue is decimal) return dsoFilePropertyType.dsoPropertyTypeDouble;
                if (m_oValue is int || m_oValue is long || m_oValue is short || m_oValue is byte) return dsoFilePropertyType.dsoPropertyTypeLong;
                return dsoFilePropertyType.dsoPropertyTypeString;
            }
        }

        public void Remove()
        {
            m_cOwner.Remove(this);
        }

        internal static string Format(object oValue)
        {
            if (oValue == null) return "";
            if (oValue is DateTime dt) return dt.ToString("o", CultureInfo.InvariantCulture);
            return Convert.ToString(oValue, CultureInfo.InvariantCulture);
        }

        internal static object Parse(dsoFilePropertyType eType, string strText)
        {
            switch (eType)
            {
                case dsoFilePropertyType.dsoPropertyTypeUnknown: return null;
                case dsoFilePropertyType.dsoPropertyTypeLong: return int.Parse(strText, CultureInfo.InvariantCulture);
                case dsoFilePropertyType.dsoPropertyTypeDouble: return double.Parse(strText, CultureInfo.InvariantCulture);
                case dsoFilePropertyType.dsoPropertyTypeBool: return bool.Parse(strText);
                case dsoFilePropertyType.dsoPropertyTypeDate: return DateTime.Parse(strText, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
                default: return strText;
            }
        }
    }
}

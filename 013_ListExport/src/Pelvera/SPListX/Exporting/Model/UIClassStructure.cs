/*
 * Defines the serializable template store for per-column formats. TemplateManager holds a list of
 * MetadataFormats, and each entry pairs a column name and type with a custom format and a default
 * format.
 */
using System;
using System.Collections.Generic;

namespace Pelvera.SPListX.Exporting.Model
{

    [Serializable]
    [System.Xml.Serialization.XmlType("Templates")]
    public class TemplateManager
    {
        /// <summary>
        /// XmlArray wraps the list in one element named after the field, and XmlArrayItem with no
        /// name writes each entry under its type's XmlType name.
        /// </summary>
        [System.Xml.Serialization.XmlArrayItem]
        [System.Xml.Serialization.XmlArray()]
        public List<MetadataFormats> MetadataTypeCustomization = new List<MetadataFormats>();
    }

    [Serializable]
    [System.Xml.Serialization.XmlType("MetadataCustomization")]
    public class MetadataFormats
    {

        [System.Xml.Serialization.XmlElement]
        public String columnName;

        [System.Xml.Serialization.XmlElement]
        public String columnType;

        [System.Xml.Serialization.XmlElement]
        public String customFormat;

        [System.Xml.Serialization.XmlElement]
        public String defaultFormat;
    }

    
}

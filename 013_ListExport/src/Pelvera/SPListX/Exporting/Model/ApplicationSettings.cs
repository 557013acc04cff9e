/*
 * Defines the XML-serializable shape of stored directory credential profiles. ADSettings holds a
 * list of ADCredentialsInformaitons entries. Each entry is written as one element, and its
 * properties become attributes. The container type and the entry type declare different XML
 * namespaces.
 */
using System;
using System.Collections.Generic;
using System.Xml;

namespace Pelvera.SPListX.Exporting.Model
{
    [Serializable]
    [System.Xml.Serialization.XmlType("ActiveDirectoryProfiles", Namespace = "http://schemas.pelvera.com/SPListX/ActiveDirectoryProfiles")]
    public class ADSettings
    {
        /// <summary>
        /// XmlElement on the list writes each entry as a repeated element directly under the root,
        /// with no wrapping element.
        /// </summary>
        [System.Xml.Serialization.XmlElement]
        public List<ADCredentialsInformaitons> ActiveDirectoryCredential = new List<ADCredentialsInformaitons>();
    }

    [Serializable]
    [System.Xml.Serialization.XmlType("ActiveDirectoryCredential", Namespace = "http://schemas.pelvera.com/SPListX/ActiveDirectoryCredentials")]
    public class ADCredentialsInformaitons
    {
        [System.Xml.Serialization.XmlAttribute("DomainName")]
        public String DomainName { get; set; }

        /// <summary>The domain under the name the list exporter's user lookups match it by.</summary>
        [System.Xml.Serialization.XmlIgnore]
        public String ADGroupName { get { return DomainName; } set { DomainName = value; } }

        [System.Xml.Serialization.XmlAttribute("ServerName")]
        public String ServerName { get; set; }

        [System.Xml.Serialization.XmlAttribute("ProfileName")]
        public String ProfileName { get; set; }

        /// <summary>
        /// Serialized as the SSLOption attribute with the value true or false.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute("SSLOption")]
        public Boolean SSLValue { get; set; }
    }

}

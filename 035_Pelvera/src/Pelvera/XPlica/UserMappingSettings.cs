/*
 * Loads, saves, deletes and checks mapping templates whose users, domains and permissions are kept
 * as XML files, with file paths built by MappingBase helpers from the template name. A template
 * has up to three files: user, domain and permission. Each method picks one by the first true flag
 * in that order, and the permission file is the fallback. Only PermissionsMapping and its three
 * lists are serialized; the serializer ignores the three single mapping fields. CreateInstance
 * records the isO365Template flag, and Save later copies it to the shared
 * TaskManagerBase.IsO365Template.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using Pelvera.Windows.Application.Logging;
using System.IO;
using System.Xml;

namespace Pelvera.XPlica
{
    [Serializable]
    [XmlType("UserMappingSettings", Namespace = "http://schemas.pelvera.com/xplica2010/usermappingsettings/")]
    public partial class UserMappingSettings : MappingBase
    {
        [XmlIgnore]
        public MappingDomains MappingDomains = new MappingDomains();
        [XmlIgnore]
        public MappingUsers MappingUsers = new MappingUsers();
        [XmlIgnore]
        public MappingPermissions MappingPermissions = new MappingPermissions();

        [XmlElement]
        public PermissionsMapping PermissionsMapping = new PermissionsMapping();

        /// <summary>
        /// Set only by CreateInstance. It is private, so XmlSerializer neither writes nor reads it;
        /// a deserialized object receives it afterwards. It is null on instances made any other
        /// way.
        /// </summary>
        private bool? loadedIsO365Template;

        /// <summary>
        /// Public parameterless constructor for XmlSerializer; it passes an empty template name to
        /// MappingBase.
        /// </summary>
        public UserMappingSettings() : base("")
        {
        }

        internal UserMappingSettings(string templateName)
            : base(templateName)
        {
        }

        public static UserMappingSettings CreateInstance(string templateName, bool _isUserMapping, bool _isDomainFile, bool _isPermissionFile, bool isO365Template)
        {
            // An empty name skips all file lookups and returns a blank instance for that name.
            if (templateName != "")
            {
                UserMappingSettings xMgrSix = null;
                // Flags are tried in the order user, domain, permission, and a true flag whose
                // file is missing falls through to the next. With user and domain both true and
                // only the domain file present, the domain file is loaded. No match gives a new
                // empty instance.
                if (_isUserMapping && File.Exists(MappingBase.GetUsersMappingSettingsFile(templateName,isO365Template)))
                {
                    xMgrSix = XmlSerializationManager<UserMappingSettings>.Deserialize(MappingBase.GetUsersMappingSettingsFile(templateName,isO365Template));
                }
                else if (_isDomainFile && File.Exists(MappingBase.GetDomainMappingSettingsFile(templateName,isO365Template)))
                {
                    xMgrSix = XmlSerializationManager<UserMappingSettings>.Deserialize(MappingBase.GetDomainMappingSettingsFile(templateName,isO365Template));
                }
                else if (_isPermissionFile && File.Exists(MappingBase.GetPermissionMappingSettingsFile(templateName,isO365Template)))
                {
                    xMgrSix = XmlSerializationManager<UserMappingSettings>.Deserialize(MappingBase.GetPermissionMappingSettingsFile(templateName,isO365Template));
                }
                else
                {
                    xMgrSix = new UserMappingSettings(templateName);
                }
                if (xMgrSix != null)
                    xMgrSix.loadedIsO365Template = isO365Template;
                return xMgrSix;
            }
            return new UserMappingSettings(templateName) { loadedIsO365Template = isO365Template };
        }

        public void Save(bool _isUserFile, bool _isDomainFile, bool _isPermission)
        {
            // The shared static flag is overwritten before a target path is taken from the base
            // class, so code that reads TaskManagerBase.IsO365Template from here on sees the value
            // this instance was loaded with. With no recorded value, the flag is left as it is.
            if (loadedIsO365Template.HasValue)
                TaskManagerBase.IsO365Template = loadedIsO365Template.Value;
            // The user flag wins over the domain flag, and with both false the permission file is
            // written. Serializer errors are not caught in this method.
            if (_isUserFile)
                XmlSerializationManager<UserMappingSettings>.Serialize(this, base.UsersMappingSettingsFile);
            else if (_isDomainFile)
                XmlSerializationManager<UserMappingSettings>.Serialize(this, base.DomainMappingSettingsFile);
            else
                XmlSerializationManager<UserMappingSettings>.Serialize(this, base.PermissionMappingSettingsFile);
        }

        /// <summary>
        /// Deletes one template file, chosen with the same precedence as Save, after
        /// IsTemplateExists confirms it exists. Returns true only when File.Delete completes
        /// without an exception; on failure it logs and returns false. It uses only its arguments,
        /// not this instance's state.
        /// </summary>
        public bool DeleteTemplate(string templateName, bool _isUserFile, bool _isDomainFile, bool _isPermissionFile,bool isO365Template)
        {
            bool isTemplateDeleted = false;
            try
            {
                if (IsTemplateExists(templateName, _isUserFile, _isDomainFile, _isPermissionFile,isO365Template))
                {
                    if (_isUserFile)
                    {
                        File.Delete(MappingBase.GetUsersMappingSettingsFile(templateName,isO365Template));
                        isTemplateDeleted = true;
                    }
                    else if (_isDomainFile)
                    {
                        File.Delete(MappingBase.GetDomainMappingSettingsFile(templateName,isO365Template));
                        isTemplateDeleted = true;
                    }
                    else
                    {
                        File.Delete(MappingBase.GetPermissionMappingSettingsFile(templateName, isO365Template));
                        isTemplateDeleted = true;
                    }
                }
            }
            catch (Exception exSix)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("MappingBase", "DeleteTemplateName", new object[] { templateName, exSix.Message });
            }
            return isTemplateDeleted;
        }

        /// <summary>
        /// Same precedence as Save. With all three flags false, it checks the permission file.
        /// </summary>
        public static bool IsTemplateExists(string templateName, bool _isUserFile, bool _isDomainFile, bool _isPermissionFile, bool isO365Template)
        {
            if (_isUserFile)
                return System.IO.File.Exists(MappingBase.GetUsersMappingSettingsFile(templateName, isO365Template));
            else if (_isDomainFile)
                return System.IO.File.Exists(MappingBase.GetDomainMappingSettingsFile(templateName, isO365Template));
            else
                return System.IO.File.Exists(MappingBase.GetPermissionMappingSettingsFile(templateName, isO365Template));
        }

    }

    [XmlType("PermissionsMapping", Namespace = "http://schemas.pelvera.com/xplica2010/permissionsmapping/")]
    public class PermissionsMapping 
    {


        /// <summary>
        /// The array and item names are the same, so the XML nests as
        /// &lt;MappingDomains&gt;&lt;MappingDomains Destination=...
        /// Source=.../&gt;&lt;/MappingDomains&gt;. Renaming either one changes the file format and
        /// stops existing templates from loading.
        /// </summary>
        [XmlArray("MappingDomains")]
        [XmlArrayItem("MappingDomains")]
        public List<MappingDomains> DomainsList = new List<MappingDomains>();

        [XmlArray("MappingUsers")]
        [XmlArrayItem("MappingUsers")]
        public List<MappingUsers> UsersList = new List<MappingUsers>();

        [XmlArray("MappingPermissions")]
        [XmlArrayItem("MappingPermissions")]
        public List<MappingPermissions> PermissionsList = new List<MappingPermissions>(); 
    }


    /// <summary>
    /// A domain pair stored as two XML attributes, both defaulting to empty strings.
    /// </summary>
    [XmlType("MappingDomains", Namespace = "http://schemas.pelvera.com/xplica2010/MappingDomains/")]
    public class MappingDomains 
    {
        [XmlAttribute]
        public string Destination = "";
        [XmlAttribute]
        public string Source = "";

        public MappingDomains()
        {
            this.Destination = "";
            this.Source = "";
        }

        public MappingDomains(string destination, string source)
        {
            Destination = destination;
            Source = source;
        }
    }

    [XmlType("MappingUsers", Namespace = "http://schemas.pelvera.com/xplica2010/MappingUsers/")]
    public class MappingUsers 
    {
        [XmlAttribute]
        public string Destination = "";
        [XmlAttribute]
        public string Source = "";

        public MappingUsers()
        {
            this.Destination = "";
            this.Source = "";
        }

        public MappingUsers(string destination, string source)
        {
            Destination = destination;
            Source = source;
        }
    }

    [XmlType("MappingPermissions", Namespace = "http://schemas.pelvera.com/xplica/MappingPermissions/")]
    public class MappingPermissions 
    {
        [XmlAttribute]
        public string Destination = "";
        [XmlAttribute]
        public string Source = "";

        public MappingPermissions()
        {
        }

        /// <summary>
        /// Takes source first, while the MappingDomains and MappingUsers constructors take
        /// destination first, so callers must pass arguments in this order.
        /// </summary>
        public MappingPermissions(string source, string destination)
        {
            Source = source;
            Destination = destination;
        }
    }
}

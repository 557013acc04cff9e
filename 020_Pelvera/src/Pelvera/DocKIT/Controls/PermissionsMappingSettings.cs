using System;
using System.IO;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Xml;
using Pelvera.DocKIT;

namespace Pelvera.DocKIT.Controls {
    #region PermissionsMappingSettings

  /// <summary>
  /// Only PermissionsMapping and the base attributes are written; the three single entry fields are
  /// working objects marked XmlIgnore.
  /// </summary>
  [Serializable()]
  [System.Xml.Serialization.XmlType("PermissionsMappingSettings", Namespace = "http://schemas.pelvera.com/DocKIT2010/permissionsmappingsettings/")]
  public partial class PermissionsMappingSettings : MappingBase {

    #region Fields

    [XmlIgnore()]
    public MappingDomains MappingDomains = new MappingDomains();
    [XmlIgnore()]
    public MappingUsers MappingUsers = new MappingUsers();
    [XmlIgnore()]
    public MappingPermissions MappingPermissions = new MappingPermissions();
    [XmlElement()]
    public PermissionsMapping PermissionsMapping = new PermissionsMapping();

    #endregion

    public PermissionsMappingSettings() : base("") {
      
    }

    internal PermissionsMappingSettings(string templateName) : base(templateName) {
    }

    /// <summary>
    /// The flags choose the file in order: user, then domain, then permission. An empty name or a
    /// missing file gives a new, empty template.
    /// </summary>
    public static PermissionsMappingSettings Load(string templateName, bool userMapping, bool domainMapping) {
      if (templateName != "") {
        if (userMapping == true && System.IO.File.Exists(MappingBase.GetUserMappingFile(templateName))) {
          // Whatever the store returns is passed on unchanged, including null.
          return Pelvera.Windows.Application.Data.XmlSerializationManager<PermissionsMappingSettings>.Deserialize(MappingBase.GetUserMappingFile(templateName));
        }
        else if (domainMapping == true && System.IO.File.Exists(MappingBase.GetDomainMappingFile(templateName))) {
          return Pelvera.Windows.Application.Data.XmlSerializationManager<PermissionsMappingSettings>.Deserialize(MappingBase.GetDomainMappingFile(templateName));
        }
        else if (System.IO.File.Exists(MappingBase.GetPermissionMappingFile(templateName))) {
          return Pelvera.Windows.Application.Data.XmlSerializationManager<PermissionsMappingSettings>.Deserialize(MappingBase.GetPermissionMappingFile(templateName));
        }
        else {
          return new PermissionsMappingSettings(templateName);
        }
      }
      else {
        return new PermissionsMappingSettings(templateName);
      }
    }

    /// <summary>
    /// Uses the same precedence as Load, so user wins over domain when both flags are set.
    /// </summary>
    public void Save(bool userMapping, bool domainmapping) {
      if (userMapping == true) {
        Pelvera.Windows.Application.Data.XmlSerializationManager<PermissionsMappingSettings>.Serialize(this, UsersMappingSettingsFile);
      }
      else if (domainmapping == true) {
        Pelvera.Windows.Application.Data.XmlSerializationManager<PermissionsMappingSettings>.Serialize(this, DomainMappingSettingsFile);
      }
      else {
        Pelvera.Windows.Application.Data.XmlSerializationManager<PermissionsMappingSettings>.Serialize(this, PermissionsMappingSettingsFile);
      }
    }

    /// <summary>
    /// Returns true only when the chosen file existed and deletion did not throw; errors are logged
    /// and give false.
    /// </summary>
    public bool DeleteTemplate(string templateName, bool userMapping, bool domainMapping) {
      bool deleted = false;
      try {
        if (TemplateExists(templateName, userMapping, domainMapping) == true) {
          if (userMapping == true) {
            File.Delete(MappingBase.GetUserMappingFile(templateName));
            deleted = true;
          }
          else if (domainMapping == true) {
            File.Delete(MappingBase.GetDomainMappingFile(templateName));
            deleted = true;
          }
          else {
            File.Delete(MappingBase.GetPermissionMappingFile(templateName));
            deleted = true;
          }
        }
      }
      catch (Exception ex) {
        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("MappingBase", "DeleteTemplateName", new object[] { templateName, ex.Message });
      }
      return deleted;
    }

    public static bool TemplateExists(string templateName, bool userMapping, bool domainMapping) {
      if (userMapping == true) {
        return System.IO.File.Exists(MappingBase.GetUserMappingFile(templateName));
      }
      else if (domainMapping == true) {
        return System.IO.File.Exists(MappingBase.GetDomainMappingFile(templateName));
      }
      else {
        return System.IO.File.Exists(MappingBase.GetPermissionMappingFile(templateName));
      }
    }
  }
  #endregion

  #region PermissionsMapping
  /// <summary>
  /// Holds the three lists that are saved; XmlArray and XmlArrayItem share one name, so each list
  /// is written as wrapper elements of that name around items of the same name.
  /// </summary>
  [XmlType("PermissionsMapping", Namespace = "http://schemas.pelvera.com/DocKIT2010/permissionsmapping/")]
  public class PermissionsMapping {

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
  #endregion 
}

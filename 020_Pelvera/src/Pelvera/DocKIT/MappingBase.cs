using System;
using System.IO;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Xml;

namespace Pelvera.DocKIT {
  [Serializable()]
  [System.Xml.Serialization.XmlType("MappingBase")]
  public partial class MappingBase {
    #region Fields
    [XmlIgnore]
    private string _templateName = "";
    [XmlIgnore]
    private bool _mapDependents = false;
    #endregion

    #region Constructor
    /// <summary>
    /// The template name is used directly in folder and file paths, so it must be a valid file
    /// name.
    /// </summary>
    public MappingBase(string templateName) {
      _templateName = templateName;
    }
    #endregion

    #region Properties
    [XmlAttribute]
    public string TemplateName {
      get {
        return _templateName;
      }
      set {
        _templateName = value;
      }
    }
    [XmlAttribute]
    public bool MapDependents {
      get {
        return _mapDependents;
      }
      set {
        _mapDependents = value;
      }
    }
    [XmlIgnore]
    public string MappingSettingsFile {
      get {
        // Reading any of these path properties creates the folders as a side effect.
        if (System.IO.Directory.Exists(DocumentTools.AppStorage.SettingsFolder + "\\ColumnMappingTemplates") == false) {
          System.IO.Directory.CreateDirectory(DocumentTools.AppStorage.SettingsFolder + "\\ColumnMappingTemplates");
        }

        // Column templates each get their own folder named after the template, holding
        // TemplateName.XML.
        System.IO.Directory.CreateDirectory(DocumentTools.AppStorage.SettingsFolder + "\\ColumnMappingTemplates\\" + TemplateName);
        return DocumentTools.AppStorage.SettingsFolder + "\\ColumnMappingTemplates\\" + TemplateName + "\\" + TemplateName + ".XML";
      }
    }
    [XmlIgnore]
    public string PermissionsMappingSettingsFile {
      get {
        if (System.IO.Directory.Exists(DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates") == false) {
          System.IO.Directory.CreateDirectory(DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates");
        }
        System.IO.Directory.CreateDirectory(DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates\\PermissionMapping");

        // Permission, user and domain templates share one folder per kind, with one file per
        // template.
        return DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates\\PermissionMapping\\" + TemplateName + ".XML";
      }
    }

    [XmlIgnore]
    public string UsersMappingSettingsFile {
      get {
        if (System.IO.Directory.Exists(DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates") == false) {
          System.IO.Directory.CreateDirectory(DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates");
        }
        System.IO.Directory.CreateDirectory(DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates\\UserMapping");

        return DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates\\UserMapping\\" + TemplateName + ".XML";
      }
    }

    [XmlIgnore]
    public string DomainMappingSettingsFile {
      get {
        if (System.IO.Directory.Exists(DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates") == false) {
          System.IO.Directory.CreateDirectory(DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates");
        }
        System.IO.Directory.CreateDirectory(DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates\\DomainMapping");

        return DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates\\DomainMapping\\" + TemplateName + ".XML";
      }
    }
    #endregion

    /// <summary>
    /// These static helpers build the same paths without creating folders; they use the ".XML" of the
    /// files written above.
    /// </summary>
    public static string GetTemplateFolder(string templateName) {
      return DocumentTools.AppStorage.SettingsFolder + "\\ColumnMappingTemplates\\" + templateName;
    }

    public static string GetTemplateFile(string templateName) {
      return GetTemplateFolder(templateName) + "\\" + templateName + ".XML";
    }

    public static string GetFunctionFile(string templateName) {
      return GetTemplateFolder(templateName) + "\\function.XML";
    }

    public static string GetPermissionMappingFile(string templateName) {
      // The doubled separator gives two backslashes in the path, which Windows file APIs treat as
      // one.
      return DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates\\\\PermissionMapping\\" + templateName + ".XML";
    }

    public static string GetUserMappingFile(string templateName) {
      return DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates\\\\UserMapping\\" + templateName + ".XML";
    }

    public static string GetDomainMappingFile(string templateName) {
      return DocumentTools.AppStorage.SettingsFolder + "\\PermissionsMappingTemplates\\\\DomainMapping\\" + templateName + ".XML";
    }
  }
}

using System;
using System.Data;    //Required namespace
using System.IO;      //Required namespace
using System.Runtime.Serialization.Formatters.Soap;
using System.Xml.Serialization;
using Pelvera.DocKIT;
using System.Xml;

namespace Pelvera.DocKIT {
  [Serializable()]
  [System.Xml.Serialization.XmlType("ProductGlobalSettings", Namespace = "http://schemas.pelvera.com/DocKIT2010/productglobalsettings/")]
  public class ProductGlobalSettings {
    [XmlAttribute]
    public BufferingOptions BufferingOption = BufferingOptions.Default;
    [XmlAttribute]
    public long BufferingSize = 1;

    public ProductGlobalSettings() {
    }

    /// <summary>
    /// Values start at 1, so the stored attribute names map to these numbers; keep existing numbers
    /// when adding members.
    /// </summary>
    public enum BufferingOptions {
      Default = 1,
      Disabled = 2,
      Enabled = 3,
      ConditionalEnabled = 4
    }

    /// <summary>
    /// Falls back to defaults when the file is missing or the store returns null, so callers never
    /// get null from here.
    /// </summary>
    public static ProductGlobalSettings Load() {
      if (File.Exists(DocumentTools.AppStorage.GlobalSettingsFile)) {
        ProductGlobalSettings settings = Pelvera.Windows.Application.Data.XmlSerializationManager<ProductGlobalSettings>.Deserialize(DocumentTools.AppStorage.GlobalSettingsFile);
        if (settings == null) {
          settings = new ProductGlobalSettings();
        }
        return settings;
      }
      return new ProductGlobalSettings();
    }

    /// <summary>
    /// Creates the settings and data folders before writing the global settings file.
    /// </summary>
    public void Save() {
      if (Directory.Exists(DocumentTools.AppStorage.SettingsFolder) == false) {
        Directory.CreateDirectory(DocumentTools.AppStorage.SettingsFolder);
      }

      if (Directory.Exists(DocumentTools.AppStorage.DataFolder) == false) {
        Directory.CreateDirectory(DocumentTools.AppStorage.DataFolder);
      }
      Pelvera.Windows.Application.Data.XmlSerializationManager<ProductGlobalSettings>.Serialize(this, DocumentTools.AppStorage.GlobalSettingsFile);
    }
  }
}

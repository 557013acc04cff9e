using System.Windows.Forms;
using System.Xml.Serialization;

namespace Pelvera.DocKIT.Controls {
  #region MappingDomains
  /// <summary>
  /// One pair of source and destination names; both default to empty, and each entry type has its
  /// own XML namespace.
  /// </summary>
  [System.Xml.Serialization.XmlType("MappingDomains", Namespace = "http://schemas.pelvera.com/DocKIT2010/MappingDomains/")]
  public class MappingDomains {
    [XmlAttribute()]
    public string Destination = "";
    [XmlAttribute()]
    public string Source = "";
    
    /// <summary>
    /// The parameterless constructor is required by XmlSerializer when reading a template.
    /// </summary>
    public MappingDomains() {
      Destination = "";
      Source = "";
    }

    /// <summary>
    /// Arguments come destination first and source second.
    /// </summary>
    public MappingDomains(string dest, string sour) {
      Destination = dest;
      Source = sour;
    }
  }
  #endregion

  #region MappingUsers
  /// <summary>
  /// User mapping pair, with the same shape and argument order as MappingDomains.
  /// </summary>
  [XmlType("MappingUsers", Namespace = "http://schemas.pelvera.com/DocKIT2010/MappingUsers/")]
  public class MappingUsers {
    [XmlAttribute()]
    public string Destination = "";
    [XmlAttribute()]
    public string Source = "";

    public MappingUsers() {
      Destination = "";
      Source = "";
    }

    public MappingUsers(string dest, string sour) {
      Destination = dest;
      Source = sour;
    }
  }
  #endregion

  #region MappingPermissions
  /// <summary>
  /// Permission mapping pair, with the same shape and argument order as MappingDomains.
  /// </summary>
  [XmlType("MappingPermissions", Namespace = "http://schemas.pelvera.com/DocKIT2010/MappingPermissions/")]
  public class MappingPermissions {
    [XmlAttribute()]
    public string Destination = "";
    [XmlAttribute()]
    public string Source = "";

    public MappingPermissions() {
      Destination = "";
      Source = "";
    }

    public MappingPermissions(string dest, string sour) {
      Destination = dest;
      Source = sour;
    }
  }
  #endregion
}

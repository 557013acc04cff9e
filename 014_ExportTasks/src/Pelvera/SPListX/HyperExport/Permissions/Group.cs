using System.Xml.Serialization;
using System.Collections.Generic;

namespace Pelvera.SPListX.HyperExport.Permissions
{

  /// <summary>
  /// XML-serialized as a Group element inside the membership document; attributes carry the group's
  /// identity and a Members array holds its user entries.
  /// </summary>
  [System.Serializable]  
/// <summary>
/// An object representation of the Group node from the membership XML.
/// </summary>
public class Group
{
/// <summary>
/// Gets or sets the name property
/// Serialized to the Name attribute of the Group node
/// </summary>
[XmlAttribute]
  public string Name 
{ get; 
  set; 
}


/// <summary>
/// Gets or sets the type property
/// Serialized to the Type attribute of the Group node
/// </summary>
[XmlAttribute]
  public string Type 
{ get; 
  set; 
}

/// <summary>
/// A List of Member objects
/// </summary>
[XmlArray("Members")]
  [XmlArrayItem("Member")]
public List<Member> MemberCollection =new List<Member>();


/// <summary>
/// Gets or sets the Id property
/// Serialized to the ID attribute of the Group node
/// </summary>
[XmlAttribute]
  public string ID 
{ get; 
  set; 
}


/// <summary>
/// Gets or sets the OwnerTitle property
/// Serialized to the OwnerTitle attribute of the Group node
/// </summary>
[XmlAttribute]
  public string OwnerTitle 
{ get; 
  set; 
}
}


}

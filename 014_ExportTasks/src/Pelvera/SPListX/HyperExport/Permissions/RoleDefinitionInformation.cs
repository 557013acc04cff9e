using System.Xml.Serialization;
using System.Threading.Tasks;
using System.Collections.Generic;
using PermissionExport;

namespace Pelvera.SPListX.HyperExport.Permissions
{


 /// <summary>
 /// Root object for the role-definition file, serialized through XmlFileStore; the file path is
 /// excluded from the XML.
 /// </summary>
 [System.Serializable]  
/// <summary>
/// An object representation of the RoleInformation node from the roleDefinition XML.
/// </summary>
public class RoleDefinitionInformation
{

    /// <summary>
    /// The file path of the role definition xml
    /// </summary>
      [XmlIgnore]
    public string roleInfoFilePath { get; set; }


  /// <summary>
    /// The common user data folder path
    /// </summary>
    public static string CommonUserDataFolderPath { get; internal set; }


         /// <summary>
    /// A List of RoleDefinition objects
    /// </summary> 
    [XmlArray("RoleDefinitions")]
    [XmlArrayItem("RoleDefinition")]
    public List<RoleDefinition> RoleDefinitonCollection = new List<RoleDefinition>();

    /// <summary>
    /// Saves this role definition information as xml
    /// to the given file
    /// </summary>
    /// <param name="strRoleDefinitionPath">Role definition xml path</param>
    public Task SaveToFileAsync(string strRoleDefinitionPath)
    {
        // Writes the current state of the collection, so an empty collection still produces a file
        // with an empty RoleDefinitions element.
        return XmlFileStore<RoleDefinitionInformation>.SaveXmlAsync(this, strRoleDefinitionPath);
    }
}


/// <summary>
/// One role definition, written with its name as an attribute and its permission kind names as
/// child elements.
/// </summary>
[System.Serializable]
public class RoleDefinition
{
    /// <summary>
    /// Gets or sets the Name property
    /// Serialized to the Name attribute of the RoleDefinition node
    /// </summary>
    [XmlAttribute]
    public string Name { get; set; }
  
      /// <summary>
    /// A List of permission kind names
    /// </summary> 
    [XmlArray("PermissionKinds")]
    [XmlArrayItem("PermissionKind")]
    public List<string> PermissionKindCollection = new List<string>();
  
}
    


}

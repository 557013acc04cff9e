using System.Xml.Serialization;
using System.Threading.Tasks;
using System.Collections.Generic;
using PermissionExport;


namespace Pelvera.SPListX.HyperExport.Permissions
{


 /// <summary>
 /// Root object for the membership file; holds top-level members and every group added while
 /// loading, and writes itself through XmlFileStore.
 /// </summary>
 [System.Serializable]  
/// <summary>
/// An object representation of the Membership node from the membership XML.
/// </summary>
public class MembershipInformation
{

    /// <summary>
    /// The file path of the membership xml
    /// </summary>
      [XmlIgnore]
    public string MemberFilePath { get; set; }


    /// <summary>
    /// The common user data folder path
    /// </summary>
    public static string CommonUserDataFolderPath { get; internal set; }

    /// <summary>
    /// A List of Member objects
    /// </summary> 
    [XmlArray("Members")]
    [XmlArrayItem("Member")]
    public List<Member> MemberCollection = new List<Member>();


    /// <summary>
    /// A List of Group objects
    /// </summary> 
    [XmlArray("Group")]
    public List<Group> GroupCollection = new List<Group>();


    /// <summary>
    /// Saves this membership information as xml
    /// to the given file
    /// </summary>
    /// <param name="strMemberFilePath">Membership.xml path</param>
    public Task SaveToFileAsync(string strMemberFilePath)
    {
        // Serializes the whole object, including every group added so far, so call it only after
        // all groups are loaded.
        return XmlFileStore<MembershipInformation>.SaveXmlAsync(this, strMemberFilePath);
    }
}


/// <summary>
/// One user or principal entry, written as a Member element with its fields as attributes.
/// </summary>
[System.Serializable]  
/// <summary>
/// An object representation of the Member node from the membership XML.
/// </summary>
public class Member
{
            /// <summary>
    /// Gets or sets the name property
    /// Serialized to the Name attribute of the Member node
    /// </summary>
    [XmlAttribute]
    public string Name { get; set; }


            /// <summary>
    /// Gets or sets the Id property
    /// Serialized to the Id attribute of the Member node
    /// </summary>
    [XmlAttribute]
    public int Id { get; set; }


        
        /// <summary>
    /// Gets or sets the Title property
    /// Serialized to the Title attribute of the Member node
    /// </summary>
    [XmlAttribute]
    public string Title { get; set; }


    /// <summary>
    /// Gets or sets the Type property
    /// Serialized to the Type attribute of the Member node
    /// </summary>
    [XmlAttribute]
    public string Type { get; set; }
}

}

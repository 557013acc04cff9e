// The content type batch of the server-service client (missing from the first commit): TaskRunnerCore.CreateContentTypes hands the
// source content type chain of an SP2010 destination, flattened into ContentTypeDetails (name, parent, description,
// group, column names), to CreateContentType, which the service's CreateContentTypes (part 036) creates on its web; it
// answers its notes and the errors of the types that failed.
using System;
using System.Xml.Serialization;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.XPlica.Exporting.XPlicaListManagement12
{
    /// <summary>A content type to create, as the service's data contract describes it (part 036).</summary>
    [Serializable]
    [XmlType(TypeName = "ContentTypeDetails", Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
    public class ContentTypeDetails
    {
        [XmlAttribute] public string Parent;
        [XmlAttribute] public string Name;
        [XmlAttribute] public string[] fieldNames;
        [XmlAttribute] public string Description;
        [XmlAttribute] public string Group;
    }
}

namespace Pelvera.XPlica.Exporting.SOM
{
    public partial class SPMetadataRemoteUpdater
    {
        /// <summary>Creates the content types on the service's web, each under its parent (the System type where it has none).</summary>
        public string[] CreateContentType(ContentTypeDetails[] contentTypes)
        {
            return Updater().CreateContentTypes(contentTypes);
        }
    }
}

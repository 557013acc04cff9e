using Pelvera.SharePoint.Remoting.RequestManagement;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    
    /// <summary>
    /// Saved profiles are matched by this namespace and type name. Renaming the class leaves the
    /// XML unchanged, but changing these values does not.
    /// </summary>
    [XmlTypeAttribute(Namespace = "http://schemas.vendor.example/xplica2010/metadatasettings/", TypeName = "MetadataSettings")]
    public partial class MetadataSettings
    {
        /// <summary>
        /// Members are written to the XML by name, so renaming one breaks existing profiles.
        /// viewOption defaults to DontOverwrite because it is the zero member.
        /// </summary>
        public enum ExistingViewSettingsOptions
        {
            DontOverwrite,
            Overwrite,
            // Existing views keep their settings and take the source's values in addition (018's runner .ListViews).
            AppendSourceValuesToTheExistingValues,
            // The names that 039's task wizard pages use (Askme: the choice is left to the run).
            Ignore = DontOverwrite,
            Askme = AppendSourceValuesToTheExistingValues + 1,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            SkipIfExists = DontOverwrite
        }

        /// <summary>
        /// Indicates the SystemUserIDQueryType.  The values for SystemUserIDQueryType are 
        /// defined in Pelvera.SharePoint.Remoting.RequestManagement namespace.        
        /// </summary>
        [XmlAttribute]
        public UserIDQueryType SystemUserIDQueryType = UserIDQueryType.WhenNeeded;

        /// <summary>
        /// Fail safe option type
        /// </summary>
        [XmlAttribute]
        public FailSafeActionType SystemUserFailSafeOptions = FailSafeActionType.UseDefault;

        /// <summary>
        /// Do not allow metadata promotion
        /// </summary>
        [XmlAttribute]
        public bool DoNotAllowMetadataPromotion;

        /// <summary>
        /// Allow to override SharePoint attachments
        /// </summary>
        [XmlAttribute]
        public bool OverrideSharePointAttachments;

        /// <summary>
        /// Metadata export options
        /// </summary>
        [XmlAttribute]
        public ExportSharePointColumnsOptions ExportSharePointColumns = ExportSharePointColumnsOptions.ExportAllUserDefined;

        /// <summary>
        /// ShareProint Views export options
        /// </summary>
        [XmlAttribute]
        public ExportSharePointViewsOptions ExportSharePointViews = ExportSharePointViewsOptions.ExportAll;

        /// <summary>
        /// Specifies whether sharepoint columns are overridden.  Valid only if .XIM is transformed to .XSM.
        /// </summary>
        [XmlAttribute]
        public bool OverrideSharePointColumns = true;

        /// <summary>
        /// SharePoint column names.
        /// </summary>

        [XmlArray("SharePointColumns"), XmlArrayItem("SharePointColumn")]
        public List<string> Columns = new List<string>();

        /// <summary>
        /// SharePoint view names.
        /// </summary>

        [XmlArray("SharePointViews"), XmlArrayItem("SharePointView")]
        public List<string> Views = new List<string>();


        /// <summary>
        /// The field has the same name as its type, which C# allows. The attribute name in the XML
        /// is the field name.
        /// </summary>
        [XmlAttribute]
        public FillInFieldAppendType FillInFieldAppendType = FillInFieldAppendType.AlwaysAddNewValues;

        

        /// <summary>
        /// Lowercase field names are used as XML attribute names exactly as written, so renaming
        /// one changes the saved attribute.
        /// </summary>
        [XmlAttribute]
        public bool doesExcludeViews =true;

        [XmlAttribute]
        public bool doesExcludeColumns =true;


        /// <summary>
        /// Exporting Existing View Settings
        /// </summary>
        [XmlAttribute]
        public ExistingViewSettingsOptions viewOption;


        /// <summary>
        /// Does continue on metadata warnings.
        /// </summary>
        [XmlAttribute]
        public bool DoesContinueWithWarnings;

        /// <summary>
        /// The default is false.
        /// </summary>
        [XmlAttribute]
        public bool AllowSP2010ListItemLastVersionSuppressUpdate;
    }
}

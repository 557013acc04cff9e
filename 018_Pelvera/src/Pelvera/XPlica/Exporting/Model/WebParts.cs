using System;
using System.Collections.Generic;

using System.Xml;
using System.Xml.Serialization ;

using Pelvera.Windows.Application.Text;


namespace Pelvera.XPlica.Exporting.Model
{
	[XmlType("WebParts", Namespace="http://schemas.pelvera.com/xplica2010/WebParts/")]
	public class WebParts
	{
        /// <summary>
        /// Whether web parts are included in the migration. 
        /// </summary>
        public enum WebpartOptions
		{
			/// <summary>
			/// Migrate the content management webparts .
			/// </summary>
			Migrate,
			/// <summary>
            /// Do not include the content management webparts..
			/// </summary>
			DoNotMigrate,
		    // The names that 039's task wizard pages use.
		    MigrateWebparts = Migrate,
		    DontMigrateWebparts = DoNotMigrate,
		    // The names that 039's publish wizard SharePoint options page uses (conflict choices matched by its radios Keep,
		    // Replace and Skip; a name with no meaning here is a value of its own).
		    Add = Migrate,
		    DoNothing = DoNotMigrate
		}

        /// <summary>
        /// Whether we need to migrate the webparts from the page or the list. 
        /// </summary>
        public enum WebpartOptionsType
        {
            /// <summary>
            /// Once we tick the option , We will check for the web page and include the page webpart. inside the forms/dispform etc. 
            /// </summary>
            Site,

            /// <summary>
            /// Once we tick the option , we will check for the content management webparts. 
            /// </summary>
            List,

            /// <summary>
            /// Once we tick the option =, We will check the web pages and the content management. 
            /// </summary>
            Both,

            /// <summary>
            /// User with out specifing what type of webpart has to be migrated. 
            /// </summary>
            None,
            // The names that 039's task wizard pages use.
            SiteOption = Site,
            ListOption = List,
            AllWebpart = Both,
            NoOption = None
        }
        /// <summary>
        /// This enum is used to differentate what are the actuions to be performed when the same page is retained. 
        /// </summary>
        public enum ExistingWebpartSettings
        {
            /// <summary>
            /// User chooses to close the webpart. 
            /// </summary>
            Close,

            /// <summary>
            /// User Chooses to replace the webpart. 
            /// </summary>
            Replace,

            /// <summary>
            /// User chooses to retain the webpart with retaining and dragging it to zone. 
            /// </summary>
            Retain,
            // The names that 039's task wizard pages use (Askme: the choice is left to the run).
            AskMe,
            // The names that 039's publish wizard SharePoint options page uses (conflict choices matched by its radios Keep,
            // Replace and Skip; a name with no meaning here is a value of its own).
            DoNothing = Retain,
            Update = Replace,
            Override = Close,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            Overwrite_existing_webparts = Replace,
            Skip_existing_webparts = Retain
        }
		/// <summary>
		/// Unlike the fields below, the WebpartOptions fields have no initializer and take the
		/// first member, Migrate, when the attribute is missing.
		/// </summary>
		[XmlAttribute()]
		public WebpartOptions option ;

        [XmlAttribute()]
        public WebpartOptionsType optionType = WebpartOptionsType.Both;

        [XmlAttribute()]
        public ExistingWebpartSettings webPartAction = ExistingWebpartSettings.Retain;

        [XmlAttribute()]
        public WebpartOptions landingPage ;

        [XmlAttribute()]
        public WebpartOptions pageWebparts ;

        [XmlAttribute()]
        public WebpartOptions listViewWebparts ;

        [XmlAttribute()]
        public WebpartOptions formWebparts ;
    }
       
	
	[XmlType("BulkWebParts", Namespace="http://schemas.pelvera.com/xplica2010/BulkWebParts/")]
	public class BulkWebParts
	{
		public enum WebPartOption
		{
			Include,
			Ignore,
			// The names that the export wizard's web parts page uses.
			IncludeAll = Include,
			Exclude = Ignore,
		    // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
		    // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
		    All = Include,
		    None = Ignore,
			// The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
			// an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
			SkipMigrateWebParts = Ignore,
			MigrateWebParts = Include
		}

		[XmlAttribute()]
		public WebPartOption option ;
	}
	
	[XmlType("SiteDetails", Namespace="http://schemas.pelvera.com/xplica2010/sitedetails/")]
	public partial class SiteDetails
	{
		[ XmlAttribute() ]
		public string URL = "" ;

		[ XmlAttribute() ]
		public Pelvera.SharePoint.Remoting.RequestManagement.StsProvider Provider ; 
		
		/// <summary>
		/// Defaults to true, so a file without this attribute connects as the logged-on user.
		/// </summary>
		[ XmlAttribute() ]
		public bool UseCurrentlyLoggedOnUser = true ;

		/// <summary>
		/// Derived from UserContextType and UserContextName on each read and marked XmlIgnore, so
		/// it is never written to or read from the settings file.
		/// </summary>
		[ XmlIgnore() ]
		public string UserContextString
		{
			get
			{
				// A blank credential returns Constants.substil whatever UserContextName holds;
				// only other credential types build the quoted name form.
				if( UserContextType == SiteCredentialType.BlankCredential )
					return Constants.substil ;
				else
				{
					string userContextName = this.UserContextName ;
					// An empty name yields an empty string rather than a quoted empty name, so
					// callers can test for "" to skip the user context.
					if( userContextName != "" )
						return Constants.substi + StringFormat.Quotes( userContextName ) + Constants.subsch ;
					else
						return "" ;
				}
			}
		}

		[ XmlAttribute() ]
		public SiteCredentialType UserContextType = SiteCredentialType.UseCredential ;

		[ XmlAttribute() ]
		public string UserContextName = "" ;

		[ XmlAttribute() ]
		public bool SaveCredential ;

		/// <summary>
		/// Marked XmlIgnore, so this flag is lost on a save and load round trip and must be set
		/// again at run time.
		/// </summary>
		[ XmlIgnore() ]
		public bool HasSharedCredentials ;

		[XmlAttribute()]
		public Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode AuthenticationMode ;
	}
	
	[XmlType("FieldNameCollection", Namespace="http://schemas.pelvera.com/xplica2010/fieldnamecollection/")]
	public class FieldNameCollection
	{
		[ XmlAttribute() ]
		public string DisplayName;			// display name

        [XmlAttribute()]
		public string FieldType;			// field type
		
		/// <summary>
		/// The parameterless constructor is needed by XmlSerializer; it sets empty strings so unset
		/// attributes read back as "" rather than null.
		/// </summary>
		public FieldNameCollection() 
		{
			this.DisplayName = ""; 
			this.FieldType = "";
		}
		public FieldNameCollection(string dipName, string fieldType) 
		{
			this.DisplayName = dipName; 
            this.FieldType = fieldType;
		}
	}

	[XmlType("ItemRuleSettings", Namespace="http://schemas.pelvera.com/xplica2010/metadatarulesettings/")]
	public class ItemRuleSettings : MigrationRuleSettings
	{
		[ XmlAttribute() ]
		public bool ApplyMigrationCondition;

        [XmlAttribute()]
		public bool MigrateIfRuleSatisfied;

        [XmlAttribute()]
		public string FilterQuery = String.Empty;
	}
	
	[XmlType("FolderRuleSettings", Namespace="http://schemas.pelvera.com/xplica2010/metadatarulesettings/")]
	public class FolderRuleSettings : MigrationRuleSettings
	{
		[ XmlAttribute() ]
		public bool ApplyMigrationCondition;

		[ XmlAttribute() ]
		public bool MigrateIfRuleSatisfied;

		[ XmlAttribute() ]
		public string FilterQuery = String.Empty;
	}

	/// <summary>
	/// ListRuleSettings and WebRuleSettings share one XML namespace, as ItemRuleSettings and
	/// FolderRuleSettings share another; the XmlType names keep them apart.
	/// </summary>
	[XmlType("ListRuleSettings", Namespace="http://schemas.pelvera.com/xplica2010/listrulesettings/")]
	public class ListRuleSettings : MigrationRuleSettings
	{
		[ XmlAttribute() ]
		public bool ApplyMigrationCondition;

		[ XmlAttribute() ]
		public bool MigrateIfRuleSatisfied;

		[ XmlAttribute() ]
		public string FilterQuery = String.Empty;
	}

	[XmlType("WebRuleSettings", Namespace="http://schemas.pelvera.com/xplica2010/listrulesettings/")]
	public class WebRuleSettings : MigrationRuleSettings
	{
		[ XmlAttribute() ]
		public bool ApplyMigrationCondition;

		[ XmlAttribute() ]
		public bool MigrateIfRuleSatisfied;

		[ XmlAttribute() ]
		public string FilterQuery = String.Empty;
	}

    /// <summary>
    /// The XML type name MetadataRule differs from the class name, so renaming the class leaves
    /// saved files readable but changing the XmlType name does not.
    /// </summary>
    [XmlType("MetadataRule", Namespace = "http://schemas.pelvera.com/xplica2010/rule/")]
    public class MigrationRules
	{
		[ XmlAttribute() ]
		public string DisplayRule;

		[ XmlAttribute() ]
		public string InternalRule;

		/// <summary>
		/// A single element, so each rule holds at most one sub-rule; null when none is set, since
		/// neither constructor creates it.
		/// </summary>
		[ XmlElement() ]
        public MetadataSubRules SubRules;

        public MigrationRules()
		{
			this.DisplayRule = "" ; 
			this.InternalRule = "" ;
		}

        public MigrationRules(string dipName, string intName)
		{
			this.DisplayRule = dipName ; 
			this.InternalRule = intName ;
		}
	}

    [XmlType("MetadataSubRule", Namespace = "http://schemas.pelvera.com/xplica2010/subrule/")]
    public class MetadataSubRules
    {
        [XmlAttribute()]
        public string DisplayName;			// display name

        [XmlAttribute()]
        public string InternalName;			// internal name 	

        [XmlAttribute()]
        public string Operator;			// Comparison 

        [XmlAttribute()]
        public string Value;				// Custom value 

        [XmlAttribute()]
        public string Type;                // Field Type

        /// <summary>
        /// Relation links this sub-rule to the rule values before it.
        /// </summary>
        [XmlAttribute()]
        public string Relation;				 // Relation between previous rule values 


        /// <summary>
        /// Fields start as empty strings so a sub-rule missing attributes in the file holds ""
        /// instead of null.
        /// </summary>
        public MetadataSubRules()
        {
            this.DisplayName = "";
            this.InternalName = "";
            this.Operator = "";	// Comparison 
            this.Value = "";				// Custom value 
            this.Type = "";
            this.Relation = "";				 // Relation between previous rule values 
        }

        public MetadataSubRules(string dipName, string intName, string op, string val, string type, string relation)
        {
            this.DisplayName = dipName;
            this.InternalName = intName;
            this.Operator = op;	// Comparison 
            this.Value = val;				// Custom value 
            this.Type = type;
            this.Relation = relation;				 // Relation between previous rule values 
        }
    }

}

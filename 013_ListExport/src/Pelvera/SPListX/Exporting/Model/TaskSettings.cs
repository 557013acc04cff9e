using System.Collections.Generic;
using Pelvera.SharePoint.Remoting.UI;
using System.Xml.Serialization;
using ExportHostModel;
using System.Data;

namespace Pelvera.SPListX.Exporting.Model
{
    /// <summary>
    /// Represents the SPFileX Export task settings.
    /// </summary>
    [XmlType("TaskSettings", Namespace = "http://schemas.pelvera.com/SPListX/tasksettings/")]
    [System.Serializable()]
    public partial class TaskSettings : TaskBase
    {
        /// <summary>
        /// Represents the category name of the task.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute()]
        public string Category = string.Empty;

        /// <summary>
        /// Represents the description of the task.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute()]
        public string Description = string.Empty;

        /// <summary>
        /// Represents the file options.
        /// </summary>
        [XmlElement()]
        public Pelvera.SPListX.Exporting.Model.FileOptions FileOptions = new FileOptions();


        /// <summary>
        /// Represents the ViewOptions
        /// </summary>
        [XmlElement()]
        public Pelvera.SPListX.Exporting.Model.ViewOptions ViewOptions = new ViewOptions();

        /// <summary>
        /// Represents the Metadata options
        /// </summary>
        [XmlElement()]
        public Pelvera.SPListX.Exporting.Model.MetadataOptions Metadata = new MetadataOptions();


        /// <summary>
        /// Represents the Source SharePoint site.
        /// </summary>
        [XmlElement()]
        public SiteDetails SourceSite = new SiteDetails();


        /// <summary>
        /// Represents the destination folder options,
        /// </summary>
        [XmlElement()]
        public Pelvera.SPListX.Exporting.Model.FolderOptions FolderOptions = new FolderOptions();

        /// <summary>
        /// Represents the batch file options.
        /// </summary>
        [XmlElement()]
        public Pelvera.SPListX.Exporting.Model.BatchFileOptions BatchOptions =
            new BatchFileOptions();


        /// <summary>
        /// Represents the PermissionOptions
        /// </summary>
        [XmlElement()]
        public Pelvera.SPListX.Exporting.Model.PermissionSettings PermissionOptions =
          new PermissionSettings();


        /// <summary>
        /// Represents the compression options.
        /// </summary>
        [XmlElement()]
        public Pelvera.SPListX.Exporting.Model.CompressionSettings CompressionSettings =
            new CompressionSettings();


        /// <summary>
        /// Represents the list rule options
        /// </summary>
        [XmlElement()]
        public Pelvera.SPListX.Exporting.Model.MetadataRuleSettings ListRuleSettings =
            new Pelvera.SPListX.Exporting.Model.MetadataRuleSettings();


        /// <summary>
        /// Represents the Folder rule options
        /// </summary>
        [XmlElement()]
        public Pelvera.SPListX.Exporting.Model.FolderRuleSettings FolderRuleSettings =
            new Pelvera.SPListX.Exporting.Model.FolderRuleSettings();

        /// <summary>
        /// Represents the Item rule options
        /// </summary>
        [XmlElement()]
        public Pelvera.SPListX.Exporting.Model.ItemRuleSettings ItemRuleSettings =
            new Pelvera.SPListX.Exporting.Model.ItemRuleSettings();


        /// <summary>
        /// Represents the folder metadata rule collection
        /// </summary>
        [XmlArrayItem("FolderMetadataRule")]
        [XmlArray("FolderMetadataRules")]
        public List<Pelvera.SPListX.Exporting.Model.ExportRules> FolderMetadataRules =
            new List<Pelvera.SPListX.Exporting.Model.ExportRules>();


        /// <summary>
        /// Represent the item metadata rule collection
        /// </summary>
        [XmlArrayItem("ItemMetadataRule")]
        [XmlArray("ItemMetadataRules")]
        public List<Pelvera.SPListX.Exporting.Model.ExportRules> ItemMetadataRules
            = new List<Pelvera.SPListX.Exporting.Model.ExportRules>();

        /// <summary>
        /// Represent the metadata rule collection
        /// </summary>
        [XmlArrayItem("MetadataRule")]
        [XmlArray("MetadataRules")]
        public List<Pelvera.SPListX.Exporting.Model.ExportRules> MetadataRules =
            new List<Pelvera.SPListX.Exporting.Model.ExportRules>();

        /// <summary>
        /// Represents the collection of all the column fields through which data needs
        /// needs to be exported.
        /// </summary>
        [XmlArrayItem("FieldName")]
        [XmlArray("FieldNameCollection")]
        public List<Pelvera.SPListX.Exporting.Model.FieldNameCollection> FieldNameCollection =
            new List<Pelvera.SPListX.Exporting.Model.FieldNameCollection>();


        [XmlArray("AlternateHeaders")]
        [XmlArrayItem("AlternateHeader")]
        public List<Pelvera.SPListX.Exporting.Model.AlternateHeader> AlternateHeaders =
            new List<Pelvera.SPListX.Exporting.Model.AlternateHeader>();

        /// <summary>
        /// Gets or sets the value of SearchOptions.
        /// </summary>
        [XmlElement()]
        public Pelvera.SPListX.Exporting.Model.SearchOptions SearchOptions =
            new SearchOptions();

        /// <summary>
        /// Gets or sets the Collection of properties to be exported from the
        /// document explorer.
        /// </summary>
        [XmlArray("MetadataPropertyCollections")]
        [XmlArrayItem("MetadataProperty")]
        public List<Pelvera.SPListX.Exporting.Model.MetadataPropertyCollection>
            MetadataPropertyCollection =
            new List<Pelvera.SPListX.Exporting.Model.MetadataPropertyCollection>();

        /// <summary>
        /// Represents the Remote Search Rules.
        /// </summary>
        [XmlElement()]
        public Pelvera.SharePoint.Remoting.UI.SearchRules SearchRuleSettings =
            new Pelvera.SharePoint.Remoting.UI.SearchRules();

        /// <summary>
        /// Gets or sets the value of is this search is using basic filter?
        /// </summary>
        [XmlElement()]
        public bool isBasicFilterType = true;

        /// <summary>
        /// Initializes a new instance of the TaskSettings class.
        /// </summary>
        public TaskSettings()
            : base("", "")
        {
            _exportItems = null;
        }

        /// <summary>
        /// Initializes a new instance of the TaskSettings class.
        /// </summary>
        /// <param name="taskName">Task name.</param>
        /// <param name="taskDescription">Task description.</param>
        internal TaskSettings(string taskName, string taskDescription)
            : base(taskName, taskDescription)
        {
            _exportItems = null;
        }

        /// <summary>
        /// Initializes a new instance of the TaskSettings class.
        /// </summary>
        /// <param name="taskName">Task name.</param>
        /// <param name="taskDescription">Task description.</param>
        /// <param name="taskLocation">Task location.</param>
        internal TaskSettings(string taskName, string taskDescription, string taskLocation)
            : base(taskName, taskDescription)
        {
            _exportItems = null;
            this.SetTaskLocation(taskLocation);

        }


        /// <summary>
        /// Represents the ExportItems.
        /// </summary>
        [XmlIgnore()]
        private App.ExportFilters.ItemSource _exportItems;


        /// <summary>
        /// Represents the SearchItems.
        /// </summary>
        [XmlIgnore()]
        private App.ExportFilters.ItemSource _searchItems;



        /// <summary>
        /// Gets or sets the value of Paginate.
        /// </summary>
        [XmlIgnore()]
        private bool _paginate = false;


        /// <summary>
        /// Gets the TaskSettings.
        /// </summary>
        /// <param name="categoryName">Category name.</param>
        /// <param name="taskName">Task name.</param>
        /// <returns></returns>
        public static TaskSettings Load(string categoryName, string taskName)
        {
            // An empty category skips disk and returns new settings. A non-empty one may return
            // null when deserialization fails.
            if (categoryName != "")
            {
                TaskSettings taskBase =
                    ServiceLocator<TaskSettings>.Deserialize(TaskBase.BuildSettingsPath(categoryName));
                if (taskBase != null)
                {
                    // Read runs only on a successfully deserialized object.
                    taskBase.Read();
                }
                return taskBase;
            }
            else
            {


                return new TaskSettings(categoryName, taskName);
            }
        }

        public static TaskSettings Load(string categoryName, string taskName, string taskLocation)
        {
            if (categoryName != "")
            {
                TaskSettings taskBase =
                    ServiceLocator<TaskSettings>.Deserialize(BuildSettingsPath(categoryName, taskLocation));
                if (taskBase != null)
                {
                    // The location is set before Read so that Read and later item-file paths use
                    // the requested location.
                    taskBase.SetTaskLocation(taskLocation);
                    taskBase.Read();
                }
                return taskBase;
            }
            else
            {


                return new TaskSettings(categoryName, taskName, taskLocation);
            }
        }


        /// <summary>
        /// Save the task to the file system.
        /// </summary>
        /// <returns></returns>
        override public bool Save()
        {

            if (base.Save())
            {

                // The settings file is written only after the base save succeeds. A false result
                // from the base skips every item-file step.
                ServiceLocator<TaskSettings>.Serialize(this,
                    base.GetSettingsPath());

                // Item lists are kept next to the settings. In the main export mode the export
                // items are written, in search browse mode the search items are written, and in
                // any other mode a leftover items file is deleted.
                if (base.GetExportMode() == ListExport.StringTable.ReadStringAt2820Len8())
                {
                    this.ExportItems.FilePath = this.GetItemsFilePath();
                    this.ExportItems.Write();

                }

                else if ((base.GetExportMode() == ListExport.StringTable.ReadStringAt758Len8()) &&
                    (this.SearchOptions.SearchBy ==
                    Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType.BrowseMode))
                {

                    this.SearchItems.FilePath = this.GetItemsFilePath();
                    this.SearchItems.Write();

                }
                else
                {
                    if (System.IO.File.Exists(this.GetItemsFilePath()))
                    {
                        System.IO.File.Delete(this.GetItemsFilePath());
                        // This reads SearchItems, which can run InitializeItems as a side effect.
                        // It happens only when an items file was found and deleted.
                        App.ExportFilters.ItemSource searchItems = this.SearchItems;
                        if (searchItems != null)
                            searchItems.Items = null;
                    }
                }
                return true;
            }

            return false;
        }


        /// <summary>
        /// Builds the item sources for the current export mode. When a needed path is empty it
        /// returns early, before any Read, and leaves the sources empty.
        /// </summary>
        private void InitializeItems()
        {
            // _exportItems is always created first. ExportItems therefore calls this method only
            // once, even on the early-return paths.
            _exportItems = new App.ExportFilters.ItemSource(base.GetExportMode(), this);
            string exportMode = base.GetExportMode();
            if (exportMode == ListExport.StringTable.ReadStringAt2820Len8())
            {
                if (base.GetTaskLocation() == "")
                    return;
                this._exportItems.FilePath = this.GetItemsFilePath();
            }
            else if (exportMode == ListExport.StringTable.ReadStringAt2470Len8())
            {
                if (this.BatchOptions.BatchFileName == "")
                    return;
                Diagnostics.LogProvider.GetInstance().WriteToLog(ListExport.StringTable.ReadStringAt22176Len24(), ListExport.StringTable.ReadStringAt42718Len36(), this.BatchOptions.BatchFileName);
                this._exportItems.FilePath = this.BatchOptions.BatchFileName;
                this._exportItems.SheetName = this.BatchOptions.BatchSheetName;
            }
            else if (exportMode == ListExport.StringTable.ReadStringAt758Len8())
            {
                if (this.SearchOptions.SearchBy ==
                    Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType.BrowseFolder)
                {
                    if (this.BatchOptions.BatchFileName == "")
                        return;
                    Diagnostics.LogProvider.GetInstance().WriteToLog(ListExport.StringTable.ReadStringAt22176Len24(), ListExport.StringTable.ReadStringAt42718Len36(), this.BatchOptions.BatchFileName);
                    this._exportItems.FilePath = this.BatchOptions.BatchFileName;
                    this._exportItems.SheetName = this.BatchOptions.BatchSheetName;
                }
                else
                {
                    // In search modes other than browse folder, the search items get their own
                    // source that reads from the task's items file.
                    _searchItems = new App.ExportFilters.ItemSource(base.GetExportMode(), this);
                    if (base.GetTaskLocation() == "")
                        return;
                    this._searchItems.FilePath = this.GetItemsFilePath();
                }
            }
            // With pagination on, nothing is read here, and the caller is left to load the items.
            if (!this.Paginate)
            {
                if ((base.GetExportMode() == ListExport.StringTable.ReadStringAt758Len8()) &&
                    (this.SearchOptions.SearchBy ==
                     Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType.BrowseMode))
                {
                    this._searchItems.Read();

                }
                else
                {
                    this._exportItems.Read();
                }
            }

        }

        /// <summary>
        /// Gets or sets the value of Paginate.
        /// </summary>
        [XmlIgnore()]
        public bool Paginate
        {
            get { return _paginate; }
            set { _paginate = value; }
        }
        /// <summary>
        /// Gets or sets the ExportItems.
        /// </summary>
        [XmlIgnore()]
        public App.ExportFilters.ItemSource ExportItems
        {
            get
            {
                if (this._exportItems == null)
                {
                    // Created lazily on first access. The mode and location must already be set by
                    // then, or the source is built against the wrong mode or path.
                    InitializeItems();


                }
                return _exportItems;
            }
            set
            {
                _exportItems = value;
            }
        }

        /// <summary>
        /// Gets or sets the SearchItems.
        /// </summary>
        [XmlIgnore()]
        public App.ExportFilters.ItemSource SearchItems
        {
            get
            {
                if (this._searchItems == null)
                {
                    // In modes where InitializeItems never creates _searchItems, this getter keeps
                    // returning null and runs initialization again on every call.
                    InitializeItems();

                }
                return _searchItems;
            }
            set
            {
                _searchItems = value;
            }
        }

        /// <summary>
        /// Kept only at runtime. DataTable is not an XML-serializable field type here, and it is
        /// not marked for inclusion.
        /// </summary>
        System.Data.DataTable _exportedItems;

        [XmlIgnore()]
        public System.Data.DataTable ExportedItems
        {
            get { return _exportedItems; }
            set { _exportedItems = value; }
        }

        /// <summary>
        /// Public fields without XmlIgnore are serialized. This flag and the one below are saved
        /// with the task.
        /// </summary>
        public bool isQualifiedForLastExport;

        [System.Xml.Serialization.XmlElement]
        public bool appendCustomCamlQuery;
    }
}

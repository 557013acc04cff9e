using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    [XmlType("FileOptions", Namespace = "http://schemas.pelvera.com/xplica2010/itemoptions/")]
    public partial class ItemOptions
    {
        /// <summary>
        /// Existing items get a new version unless a saved file says otherwise.
        /// </summary>
        [XmlAttribute]
        public ExistingItemSettingsOptions Option = ExistingItemSettingsOptions.CreateNewVersion;
        [XmlAttribute]
        public ItemActionOptions ItemAction;
        [XmlAttribute]
        public ReferenceColumnOption ReferenceColumnOption = ReferenceColumnOption.UseDefaultTemplate;
        [XmlAttribute]
        public string ReferenceTemplateName = "";
        [XmlAttribute]
        public string AlternateFileNameTag = "";
        [XmlAttribute]
        public bool UseCsomApi = true;
        [XmlAttribute]
        public bool AddAttachmentRegardlesOfVersion = false;

        /// <summary>
        /// XmlSerializer stores these by name, so renaming a member makes older files fail to load.
        /// </summary>
        public enum ExistingItemSettingsOptions
        {
            Skip = 0,
            Overwrite = 1,
            CreateNewVersion = 2,
            CreateNew = 3,
            // The names that 039's task wizard pages use.
            Overwrite_Change = Overwrite,
            Begin = CreateNew,
            // The names that 039's task summary viewer uses (a settings vocabulary of another version): where a name has a
            // meaning here it is an alias, else it is a value of its own that no setting of this model takes.
            CopyafterName = 4,
            // The names that 039's item selection page (ItemsExportView) uses.
            CreateVersion = CreateNewVersion,
            Replace = Overwrite,
            Ignore = Skip,
            // The names that 039's publish wizard item options page (ExportWizard.ItemOptionsPage) uses.
            AllowCreateAsNewItem = CreateNew,
            UpdateExistingOnly = Overwrite,
            CreateAsNewOnlyIfItemExistsInSource = CreateNewVersion,
            DoNotOverrideExistingItem = Skip,
            // The names that 039's migration item page (App\Export\Ui\MigrationItemPage) uses: replace everything, or
            // update the item (a new version) keeping its read-only fields.
            OverrideEverything = Overwrite,
            DontOverwriteReadOnlyField = CreateNewVersion,
            // The names that 039's task report builder (ActivityLogExport.TaskReportBuilder, another version's vocabulary) uses:
            // an alias where the name has a meaning here, else a value of its own that no setting of this model takes.
            MergeItems = CreateNewVersion,
            OverwriteItems = Overwrite
        }

        public ItemOptions()
        {
        }
    }
}

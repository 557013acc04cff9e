using System.Xml.Serialization;

namespace Pelvera.DocKIT.AllList
{
    /// <summary>
    /// The names under which 022's other-version metadata pages read the task (declared in no file). Both pages ask, as
    /// their twin Wizards/UpdateViews/MappingOptions.LoadBatchPanel does, whether an unnamed task of the batch task type
    /// is being made (then the lookup's metadata file, else the batch file, is shown): MetadataImportView reads the task
    /// name, MetadataLookupView the task's source folder, and both the task type as source type. TaskTypeOption is the action type (MetadataImportView, where the twin reads
    /// ActionType).
    /// </summary>
    public abstract partial class TaskBase
    {
        /// <summary>
        /// The folder on disk whose files a folder task (CopyAndMove, CopyAndUpdate, Synchronize) copies into the
        /// library; empty for a task whose rows come from its batch file (AllListUpdatingWizard/MetadataLookupView).
        /// </summary>
        [XmlAttribute]
        public string SourcePath = string.Empty;

        /// <summary>AllListUpdatingWizard/MetadataLookupView: the task's source folder.</summary>
        public string GetSourcePath()
        {
            return SourcePath;
        }

        /// <summary>AllListUpdatingWizard/MetadataLookupView: the task type.</summary>
        public string GetSourceType()
        {
            return TaskType;
        }

        /// <summary>AllListUpdatingWizard/MetadataImportView: the task name.</summary>
        [XmlIgnore]
        public string BatchFileName
        {
            get { return TaskName; }
        }

        /// <summary>AllListUpdatingWizard/MetadataImportView: the task type.</summary>
        [XmlIgnore]
        public string BatchTypeName
        {
            get { return TaskType; }
        }

        /// <summary>AllListUpdatingWizard/MetadataImportView: the action type.</summary>
        [XmlIgnore]
        public BaseActionType TaskTypeOption
        {
            get { return ActionType; }
            set { ActionType = value; }
        }

        /// <summary>AllListUpdatingWizard/ExportTaskSettingsView: a task may not carry the product's name (short name)
        /// nor its full name.</summary>
        public static string ProductName
        {
            get { return Pelvera.Windows.Application.Usage.Product.ShortName; }
        }

        /// <summary>AllListUpdatingWizard/ExportTaskSettingsView: the product's full name (see ProductName).</summary>
        public static string ProductLegacyTaskName
        {
            get { return Pelvera.Windows.Application.Usage.Product.Name; }
        }

        /// <summary>AllListUpdatingWizard/ExportTaskSettingsView: the task name.</summary>
        [XmlIgnore]
        public string Name
        {
            get { return TaskName; }
        }
    }
}

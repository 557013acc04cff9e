using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SharePoint.Remoting.UI;

namespace Pelvera.SPListX.Exporting.Model
{
    /// <summary>
    /// Represents the file export options.
    /// </summary>
    [XmlType("FileOptions", Namespace = "http://schemas.pelvera.com/SPListX/fileoptions/")]
    public class FileOptions
    {
        /// <summary>
        /// The serializer needs a public parameterless constructor.
        /// </summary>
        public FileOptions()
        {

        }
        /// <summary>
        /// Represents the MaxAllowedFileNameLength.
        /// </summary>
        [XmlAttribute()]
        public int MaxAllowedFileNameLength;

        /// <summary>Saves web pages (and pages attached to items) as one MHTML file with their resources.</summary>
        [XmlAttribute()]
        public bool SaveAsMHT;

        /// <summary>
        /// Represents the version type.
        /// </summary>
        [XmlAttribute()]
        public Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType VersionType;

        /// <summary>
        /// Represents the major version of the export document.
        /// </summary>
        [XmlAttribute()]
        public double MajorVersion;

        /// <summary>
        /// Represents the minor version of the export document.
        /// </summary>
        [XmlAttribute()]
        public double MinorVersion;

        /// <summary>
        /// Represents the custom versison start range in the ExportVersion.
        /// </summary>
        [XmlAttribute()]
        public string VersionStartRange = ListExport.StringTable.ReadStringAt35338Len6();

        /// <summary>
        ///  Represents the custom version end range in the ExportVersions.
        /// </summary>
        [XmlAttribute()]
        public string VersionEndRange = ListExport.StringTable.ReadStringAt35338Len6();

        /// <summary>
        /// The defaults are the UTC time at construction. Settings loaded from disk replace them
        /// with the saved values.
        /// </summary>
        [XmlAttribute()]
        public DateTime VersionStartDate = DateTime.UtcNow;

        [XmlAttribute()]
        public DateTime VersionEndDate = DateTime.UtcNow;

        /// <summary>
        /// Gets or sets the value of VersionFileOption.
        /// </summary>
        [XmlAttribute()]
        public bool VersionFileOption;

        /// <summary>
        /// Represents the name of the version folder where to export the SharePoint  
        /// document versions.
        /// </summary>
        [XmlAttribute()]
        public string VersionFolderName = "";

        /// <summary>
        /// Used together with the version file option. Empty means no custom name is set.
        /// </summary>
        [XmlAttribute()]
        public string VersionFileName = "";


        /// <summary>
        /// Represents the VersionFolderOption.
        /// </summary>
        [XmlAttribute()]
        public bool VersionFolderOption = true;


        /// <summary>
        /// Off by default. The latest version folder name below applies only when this is set.
        /// </summary>
        [XmlAttribute()]
        public bool CreateLatestVersionFolder;

        /// <summary>
        /// Represents the latestversion folder name.
        /// </summary>
        [XmlAttribute()]
        public string LatestVersionFolderName = "";

        /// <summary>
        /// Represents the attachment folder name.
        /// </summary>
        [XmlAttribute()]
        public string AttachmentFolderName = "";


        /// <summary>
        /// Gets or sets the value of RetainCreatedDate.
        /// </summary>
        [XmlAttribute()]
        public bool RetainCreatedDate;

        /// <summary>
        /// Gets or sets the value of RetainModifiedDate.
        /// </summary>
        [XmlAttribute()]
        public bool RetainModifiedDate;

        /// <summary>
        /// Gets or sets the value of ExportVersionWithEndDate.
        /// </summary>
        [XmlAttribute()]
        public bool ExportVersionWithEndDate;

        /// <summary>
        /// Gets or sets the value of ExportPhysicalFile.
        /// </summary>
        [XmlAttribute()]
        public bool ExportPhysicalFile = true;

        /// <summary>
        /// Gets or sets the value of FileOverWriteOption.
        /// </summary>
        [XmlAttribute()]
        public bool FileOverWriteOption;

        /// <summary>
        /// Gets or sets the value of AlternateFileName
        /// </summary>
        [XmlAttribute()]
        public string AlternateFileName = "";

        /// <summary>
        /// Gets or sets the value of FileDoNotOverWriteOption
        /// </summary>
        [XmlAttribute()]
        public bool FileDoNotOverWriteOption = true;


        /// <summary>
        /// Gets or sets the value of FileMaskingOption.
        /// </summary>
        [XmlAttribute()]
        public bool FileMaskingOption;

        /// <summary>
        /// The serializer stores these by member name, so renaming a member breaks settings files
        /// that were already saved. Values added at the end keep the existing ones valid.
        /// </summary>
        public enum ExportVersionType
        {
            /// <summary>
            /// Export all versions from the SharePoint library.
            /// </summary>
            AllVersions,

            /// <summary>
            /// Export specific versions of the document.
            /// </summary>
            SpecificVersions,

            /// <summary>
            ///  Export specific date versions.
            /// </summary>
            SpecificDateVersions,

            /// <summary>
            /// Export major versions of the document.
            /// </summary>
            MajorVersions,

            /// <summary>
            /// Export minor versions of the document.
            /// </summary>
            MinorVersions,

            /// <summary>
            /// Export Latest versions of the document.
            /// </summary>
            LatestVersion,
            // The same members under the names the export pages use.
            All = AllVersions,
            Latest = LatestVersion,
            // The engine ListExporter's name for the first member: its IsVersionIncluded (ListExporter.ItemFilters) takes the branch
            // that the same method of the other copy (ListExporter.OtherVersion.ItemFilters.cs) takes for AllVersions, and has its own
            // LatestVersion branch after the others.
            ExportLatestVersionOnly = AllVersions,
            // 014's names: a version range, a date range, major versions only (version id a multiple
            // of 512), and the current version.
            RangeOfVersion = SpecificVersions,
            RangeBasedOnMajorVersion = SpecificVersions,
            RangeOfDate = SpecificDateVersions,
            RangeBasedOnModifiedDate = SpecificDateVersions,
            // 015's task report (App/ImportOptions/ExportReport): a date range, and no versions (a kind of its own).
            Date = SpecificDateVersions,
            None = 9,
            RangeBasedOnMinorVersion = MajorVersions,
            CurrentVersionOnly = LatestVersion,
            OnlyLatestVersion = LatestVersion,
            ExportLatestVersion = LatestVersion,
            // 015's file options page (App/Export/Forms/ExportOptionsPage): its version range, and three types it
            // passes over; those have no meaning in this model, so each is a value of its own that no setting takes.
            Range = SpecificVersions,
            CustomFolderName = 6,
            Custom = 7,
            Manual = 8,
            // 015's version options page (App/Export/Forms/VersionOptionsPage).
            AllVersion = AllVersions,
            VersionRange = SpecificVersions,
            VersionDateRange = SpecificDateVersions,
            MajorVersion = MajorVersions
        }
    }

    /// <summary>
    /// Provide the folder options.
    /// </summary>
    [XmlType("FolderOptions", Namespace = "http://schemas.pelvera.com/SPListX/folderoptions/")]
    public partial class FolderOptions
    {
        /// <summary>
        /// Gets or sets the value of MaxAllowedFolderNameLength.
        /// </summary>
        [XmlAttribute()]
        public int MaxAllowedFolderNameLength;

        /// <summary>
        /// Off by default. When set, exports go under a time-stamped folder in the target location.
        /// </summary>
        [XmlAttribute()]
        public bool CreateTimeStampUnderTargetLocation;

        /// <summary>
        /// Gets or sets the value of CreateUnavailableFolder.
        /// </summary>
        [XmlAttribute()]
        public bool CreateUnavailableFolder = true;

        /// <summary>
        /// Gets or sets the value of CreateRootFolder.
        /// </summary>
        [XmlAttribute()]
        public bool CreateRootFolder = true;

        /// <summary>
        /// Gets or sets the value of ImportTopLevelOnly.
        /// </summary>
        [XmlAttribute()]
        public bool ImportTopLevelOnly;

        /// <summary>
        /// Gets or sets the value of ImportWithFolderStructure.
        /// </summary>
        [XmlAttribute()]
        public bool ImportWithFolderStructure = true;

        /// <summary>
        /// Gets or sets the value of CreateFolderForAttachments.
        /// </summary>
        [XmlAttribute()]
        public bool CreateFolderForAttachments = true;

        /// <summary>
        /// Represents the folder-only option.
        /// </summary>
        [XmlAttribute()]
        public bool ImportFolderStructureOnly;

        /// <summary>
        /// Represents the default folder option.
        /// </summary>
        [XmlAttribute()]
        public bool DoNotImportAnyContent;

        /// <summary>
        /// Represents the CreateTopLevelFolderForEmptyListItems option.
        /// </summary>
        [XmlAttribute()]
        public bool CreateTopLevelFolderForEmptyListItems = true;

        /// <summary>
        /// Represents the SearchFolderName option.
        /// </summary>
        [XmlAttribute()]
        public string SearchFolderName = "";
    }

    /// <summary>
    /// The view settings that are saved with a task.
    /// </summary>
    [XmlType("ViewOptions", Namespace = "http://schemas.pelvera.com/SPListX/ViewsSettings/")]
    public class ViewOptions
    {
        /// <summary>
        /// Gets or sets the value of ViewOptionType.
        /// </summary>

        [XmlAttribute()]
        public ExportViewOption ViewOptionType;

        /// <summary>
        /// Used when ViewOptionType is ExportSelectedViews. Its order is kept when serialized.
        /// </summary>
        [XmlArray("SharePointViews")]
        [XmlArrayItem("SharePointView")]
        public List<string> ViewNames = new List<string>();

        /// <summary>
        /// Chooses which view's columns are exported, separately from the view definitions
        /// themselves. It defaults to the default view.
        /// </summary>
        [XmlAttribute()]
        public ExportViewOption ViewColumnOptionType = ExportViewOption.ExportDefaultView;

        [XmlAttribute()]
        public bool IsViewOnly = true;

        /// <summary>
        /// Serialized by member name, so existing names must stay the same for saved tasks to load.
        /// </summary>
        public enum ExportViewOption
        {
            /// <summary>
            /// Represents the DoNotExportView.
            /// </summary>
            DoNotExportView,
            /// <summary>
            /// Represents the ExportDefaultView
            /// </summary>
            ExportDefaultView,
            /// <summary>
            /// Represents the ExportAllViews.
            /// </summary>
            ExportAllViews,
            /// <summary>
            /// Represents the ExportSelectedViews.
            /// </summary>
            ExportSelectedViews,
            // 015's task report names the view column choices so (kinds of their own).
            AllViewColumns = 4,
            AllViewColumnsCustomColumns = 5,
            CustomColumns = 6,
            SelectedView = 7,
            // The same members under the names the export pages use.
            NoViewOption = DoNotExportView,
            DefaultView = ExportDefaultView,
            AllViews = ExportAllViews,
            AllView = ExportAllViews,
            All = ExportAllViews,
            SpecifyViews = ExportSelectedViews,
            SpecifiedView = ExportSelectedViews,
            Selected = ExportSelectedViews,
            SpecificViews = ExportSelectedViews,
            // 015's activity report: no view exported.
            None = DoNotExportView
        }
    }
}

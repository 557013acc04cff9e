// Members that 014's SharePointListExporter calls on the saved task under the names of its version (missing from
// the first commit). Where the model holds the value under another name, the member hands on to it; the site
// rules, the multi-core choice and the site folder name mask are settings of their own, saved with the task.
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Pelvera.SPListX.Exporting.Model
{
    public partial class TaskSettings
    {
        /// <summary>Whether and how sites are filtered by the site rules.</summary>
        [XmlElement()]
        public SiteRuleSettings SiteRuleSettings = new SiteRuleSettings();

        /// <summary>The rules a site must meet to be exported.</summary>
        [XmlArrayItem("SiteMetadataRule")]
        [XmlArray("SiteMetadataRules")]
        public List<ExportRules> SiteMetadataRules = new List<ExportRules>();

        /// <summary>Run two export workers per processor instead of one.</summary>
        [XmlElement()]
        public bool UseMultiCore;

        /// <summary>The source sheet of the task: its export items.</summary>
        public App.ExportFilters.ItemSource GetSourceFile() => ExportItems;

        /// <summary>The source of a search task's results.</summary>
        public App.ExportFilters.ItemSource GetSearchSource() => SearchItems;
    }

    public partial class FolderOptions
    {
        /// <summary>The name mask of a site's folder; empty uses the site's title.</summary>
        [XmlAttribute()]
        public string SiteFolderNameTag = "";
    }
}

namespace Pelvera.SPListX
{
    public partial class TaskBase
    {
        /// <summary>The task's kind: its export mode.</summary>
        public string GetTaskType() => GetExportMode();

        public string GetSettingsFilePath() => GetSettingsPath();

        /// <summary>The task's own items file.</summary>
        public string GetSourceFilePath() => GetItemsFilePath();
    }
}

// One issue of an issue-tracking list whose related issues are linked after the items are migrated (missing from the
// first commit). The runner records one per migrated issue (TaskRunnerCore.WriteListItem, .ExportControllers's ItemExportHandler through
// SetNonCurrentItems, .PrepareExport) and, at the end of the run, writes into each target issue the titles of the other issues
// that share its related id (.ProcessList, .ExportProcess). With it, the two lists the runner keeps them in.
using System.Collections.Generic;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public class RelatedIssueHandler
    {
        public string SourceItemID { get; set; }
        public string SourceIssueID { get; set; }
        public string SourceRelatedID { get; set; }
        public string TargetItemID { get; set; }
        public string TitleValue { get; set; }
    }

    public partial class TaskRunnerCore
    {
        private List<RelatedIssueHandler> _nonCurrentItemHandler;
        private List<RelatedIssueHandler> _issueListHandler;
    }
}

// Members of the migrator's task settings that 039's ActivityLogExport.UrlSelectionDialog reads and that the model does
// not declare: the task kind it compares the task's name with, and the task action's list table (one row per list, in a
// LISTNAME column) from which the dialog offers the lists of a site-collection export.
using System.Data;
using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    public partial class TaskSettings
    {
        /// <summary>Task kinds that the list selection compares a task's name with.</summary>
        public static class Tasks
        {
            public const string ExportSharePointSiteCollection = nameof(ExportSharePointSiteCollection);
        }

        /// <summary>The lists the task's action covers.</summary>
        [XmlIgnore]
        public ActionInfo ActionInfo = new ActionInfo();
    }

    /// <summary>The lists a task's action covers, one row per list.</summary>
    public class ActionInfo
    {
        public DataTable List = new DataTable("List") { Columns = { "LISTNAME" } };
    }
}

/*
 * Holds one list's export state, which ExportJob copies into a summary row and a list result row.
 * ListRow and SettingsRow keep those rows, so a repeated run with the same instance overwrites
 * them instead of adding new ones.
 */
using System.Collections.Generic;
using System.Data;
using Pelvera.SPListX.Exporting.Model;
namespace ExportTasks
{
	internal partial class ExportContext2
	{
		internal enum ExportResult
		{
			Incomplete = 0,
			Complete = 1,
			InCompleteByEvalLimit = 2,
			InCompleteByCancellation = 3,
			CouldntContinue = 4
		}
		internal int SessionId;
		internal bool IsIncluded;
		internal string Title = string.Empty;
		internal string Description = string.Empty;
		internal string Owner = string.Empty;
		internal int ListIndex;
		internal string ListUrl = string.Empty;
		internal string ListTitle = string.Empty;
		internal string ListName = string.Empty;
		internal string ListType = string.Empty;
		internal List<ListViewInformation> ListViews = new List<ListViewInformation>();
		internal long CreatedTicks;
		internal long EndedTicks;
		internal int ViewCount;
		internal int FieldCount;
		internal int ItemTotal;
		internal int RowCount;
		internal int PageCount;
		internal int ErrorCount;
		internal int SkippedCount;
		internal int ColumnCount;
		internal int FolderCount;
		internal int DepthLevel;
		internal int ExportOrder;
		internal string SavedListName;
		internal string Summary = string.Empty;
		internal string OutputName;
		internal int Revision;
		internal string Notes = string.Empty;
		/// <summary>
		/// Defaults to Complete, so a context that is written before any outcome is set is recorded
		/// as complete.
		/// </summary>
		internal ExportResult Result = ExportResult.Complete;
		internal string Comment = string.Empty;
		internal string SourceUrl = string.Empty;
		/// <summary>
		/// Null until ExportJob adds the row; after that, its ItemArray is replaced in place.
		/// </summary>
		internal DataRow ListRow;
		internal DataRow SettingsRow;
		internal ExportContext2()
		{
		}
		internal ExportContext2(string sourceUrl)
		{
			SourceUrl = sourceUrl;
		}
	}
}

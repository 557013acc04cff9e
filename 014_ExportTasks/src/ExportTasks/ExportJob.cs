/*
 * Records one list's export state and saves it to disk. Execute stores the context in State,
 * awaits a thread-pool update of its SummaryTable row, then adds or refreshes its ListResultRows
 * row, and last writes the exporter's ResultSet as XML to a file under the activity folder. The
 * steps run in this order so the file holds both updated rows. Each step catches and logs its own
 * exceptions, so a failed row update still lets the file be written.
 */
using System;
using System.IO;
using System.Threading.Tasks;
using App.Resources;
using Diagnostics2;
namespace ExportTasks
{
	internal partial class ExportJob
	{
		internal ExportContext2 State;
		internal ExportJob(SharePointListExporter exporter)
		{
			owningExporter = exporter;
		}
		internal async Task Execute(ExportContext2 context)
		{
			State = context;
			await UpdateSettingsRowAsync();
			UpdateListRow();
			WriteDataSetToFile();
		}
		private Task UpdateSettingsRowAsync()
		{
			// Runs on the thread pool; Execute awaits it, so UpdateListRow never starts before
			// this row is stored.
			return Task.Run(delegate
			{
				try
				{
					if (State.SettingsRow == null)
					{
						// Rows.Add returns the new row, which is kept so later runs with this
						// context overwrite it instead of adding a duplicate.
						State.SettingsRow = owningExporter.SummaryTable.Rows.Add(State.SessionId, State.IsIncluded, owningExporter.AccountDomain, StringTable.Χ(), State.Owner);
					}
					else
					{
						State.SettingsRow.ItemArray = new object[5]
						{
							State.SessionId,
							State.IsIncluded,
							owningExporter.AccountDomain,
							StringTable.Χ(),
							State.Owner
						};
					}
					owningExporter.SummaryTable.AcceptChanges();
				}
				catch (Exception ex)
				{
					DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.ReadTextAt13072Length58(), StringTable.ReadTextAt9674Length46(), ex.Message);
				}
			});
		}
		private void UpdateListRow()
		{
			try
			{
				// Both ListUrl and ListName are replaced by SourceUrl on every run; for example, a
				// SourceUrl of Sites/Lists/Tasks ends up in both, and the row stores
				// sites/lists/tasks.
				State.ListName = State.ListUrl = State.SourceUrl;
				if (State.ListRow == null)
				{
					State.ListRow = owningExporter.ListResultRows.Rows.Add(State.ListIndex, State.ListUrl.ToLower(), State.ListTitle, State.ListName, State.ListType, State.ListViews, State.CreatedTicks, State.EndedTicks, State.ViewCount, State.FieldCount, State.RowCount, State.ItemTotal, State.PageCount, State.ErrorCount, State.SkippedCount, State.ColumnCount, State.FolderCount, State.DepthLevel, State.Revision, State.ExportOrder, State.Summary, State.Notes, State.Result, State.Comment);
					// Set only when the row is first added, so later runs keep these first values.
					State.SavedListName = State.ListName;
					State.OutputName = State.ListTitle;
				}
				else
				{
					State.ListRow.ItemArray = new object[24]
					{
						State.ListIndex,
						State.ListUrl.ToLower(),
						State.ListTitle,
						State.ListName,
						State.ListType,
						State.ListViews,
						State.CreatedTicks,
						State.EndedTicks,
						State.ViewCount,
						State.FieldCount,
						State.RowCount,
						State.ItemTotal,
						State.PageCount,
						State.ErrorCount,
						State.SkippedCount,
						State.ColumnCount,
						State.FolderCount,
						State.DepthLevel,
						State.Revision,
						State.ExportOrder,
						State.Summary,
						State.Notes,
						State.Result,
						State.Comment
					};
				}
				owningExporter.ListResultRows.AcceptChanges();
				// ResultSet is accepted as well because WriteDataSetToFile serialises ResultSet.
				owningExporter.ResultSet.AcceptChanges();
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.ReadTextAt13072Length58(), StringTable.ReadTextAt12034Length50(), State.ListName, ex.Message, ex.StackTrace);
			}
		}
		internal void WriteDataSetToFile()
		{
			try
			{
				string path = SharePointListExporter.ActivityFolderPath + StringTable.DecodeAt10786Len50();
				// Truncate on an existing file and Create otherwise, so each run replaces the
				// whole file.
				using (FileStream fileStream = new FileStream(path, File.Exists(path) ? FileMode.Truncate : FileMode.Create, FileAccess.Write))
				{
					owningExporter.ResultSet.WriteXml(fileStream);
				}
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.ReadTextAt13072Length58(), StringTable.DecodeAt232Len10(), State.SourceUrl, ex.Message);
			}
		}
	}
}

/*
 * Gathers one list's metadata into the exporter's MetadataSet tables and saves the set as XML.
 * ExportAsync first runs LoadMetadataAsync, which builds the list's absolute decoded URL and
 * fetches its fields. Keyed by that URL, it either adds a ListTable row together with its column,
 * view and missing-field rows, or refreshes only the existing ListTable row. WriteXmlAsync then
 * writes the whole MetadataSet to a file under the activity folder; load failures are logged and
 * swallowed, so the file is still written. BufferedExportHandler runs ExportAsync for each queued
 * MetadataExporter and logs any exception it throws instead of rethrowing it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using System.Xml;
using Pelvera.SPListX.Exporting.Model;
using static Pelvera.SPListX.Exporting.Model.MetadataOptions;
using App.Resources;
using Diagnostics2;
namespace ExportTasks
{
	internal partial class MetadataExporter
	{
		internal MetadataExporter(SharePointListExporter exporter, ExportApi.ExportOptions options)
		{
			parentExporter = exporter;
			currentList = options;
		}
		internal async Task ExportAsync()
		{
			await LoadMetadataAsync();
			await WriteXmlAsync();
		}
		private async Task LoadMetadataAsync()
		{
			try
			{
				string str = await currentList.GetServerRelativePath();
				Uri baseUri = new Uri(currentList.GetWeb().GetObjectUrl());
				// A leading slash in the path replaces the base URL's path, so only its scheme and
				// host are kept; decoding then turns, for example, My%20List into My List in the
				// stored key.
				Uri uri = new Uri(baseUri, str);
				string text3 = HttpUtility.UrlDecode(uri.AbsoluteUri);
				IList<ExportApi.ExportContext2> list = await currentList.GetListFields();
				// Find looks up the decoded URL by ListTable's primary key.
				DataRow dataRow = parentExporter.ListTable.Rows.Find(text3);
				// Column, field and missing-field rows are added only the first time a URL is
				// seen. Later runs refresh only the ListTable row, so detail rows are never duplicated.
				if (dataRow == null)
				{
					// Nine values are added here, while the refresh below supplies only the first
					// seven.
					parentExporter.ListTable.Rows.Add(text3, currentList.IsVersioningEnabled(), currentList.__ne8c9393ff2519c6b3e0ef511(), currentList.IsModerated(), currentList.RequiresCheckout(), true, string.Empty, currentList.__n44743630dc4ac83e8f128480(), currentList.IsListHidden());
					// With None, no ColumnTable rows are added, but ViewTable still gets a row for every
					// field.
					if (SharePointListExporter.TaskSettings.Metadata.ExportMetadataColumns != ExportMetadataColumnsOptions.None)
					{
						ExportMetadataColumnsOptions exportMetadataColumns = SharePointListExporter.TaskSettings.Metadata.ExportMetadataColumns;
						switch (exportMetadataColumns)
						{
						// Any value not matched by a case below adds every field, hidden or not.
						default:
							foreach (ExportApi.ExportContext2 item5 in list)
							{
								parentExporter.ColumnTable.Rows.Add(text3, item5.GetDisplayName(), item5.GetFieldTypeName(), true);
							}
							break;
						case ExportMetadataColumnsOptions.SelectedColumns:
							// A field qualifies when its display name is in MetadataColumns and it
							// is not hidden. Because && binds tighter than ||, it also qualifies
							// when its internal name equals ReadText299, whatever its hidden state
							// or selection.
							foreach (ExportApi.ExportContext2 item6 in from x in list
							where SharePointListExporter.TaskSettings.Metadata.MetadataColumns.Contains(x.GetDisplayName()) && !x.IsFieldHidden() || x.GetInternalName() == StringTable.ReadText299()
							select x)
							{
								if (item6 is null)
								{
									parentExporter.ColumnTable.Rows.Add(text3, item6.GetInternalName(), StringTable.ReadText289(), false);
								}
								else
								{
									parentExporter.ColumnTable.Rows.Add(text3, item6.GetDisplayName(), item6.GetFieldTypeName(), true);
								}
							}
							break;
						case ExportMetadataColumnsOptions.VisibleColumns:
							// Keeps unhidden fields, plus the ReadText299 field even when it is
							// hidden.
							foreach (ExportApi.ExportContext2 item7 in from x in list
							where !x.IsFieldHidden() || x.GetInternalName() == StringTable.ReadText299()
							select x)
							{
								parentExporter.ColumnTable.Rows.Add(text3, item7.GetDisplayName(), item7.GetFieldTypeName(), true);
							}
							break;
						case ExportMetadataColumnsOptions.CustomColumns:
							foreach (ExportApi.ExportContext2 item8 in list)
							{
								// !(a != b) is a == b, so a field whose column is not hidden
								// qualifies if its type name equals ReadText290 or it is not from
								// the base type.
								if (!item8.IsColumnHidden() && (!(item8.GetFieldTypeName() != StringTable.ReadText290()) || !item8.IsFromBaseType()))
								{
									parentExporter.ColumnTable.Rows.Add(text3, item8.GetDisplayName(), item8.GetFieldTypeName(), true);
								}
								else if (string.Equals(item8.GetInternalName(), StringTable.ReadText291(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item8.GetInternalName(), StringTable.ReadText292(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item8.GetInternalName(), StringTable.ReadText293(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item8.GetInternalName(), StringTable.ReadText003(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item8.GetInternalName(), StringTable.ReadText006(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item8.GetInternalName(), StringTable.ReadText294(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item8.GetInternalName(), StringTable.ReadText295(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(item8.GetInternalName(), StringTable.ReadText296(), StringComparison.InvariantCultureIgnoreCase))
								{
									parentExporter.ColumnTable.Rows.Add(text3, item8.GetDisplayName(), item8.GetFieldTypeName(), true);
								}
							}
							break;
						}
					}
					foreach (ExportApi.ExportContext2 item9 in list)
					{
						parentExporter.ViewTable.Rows.Add(text3, item9.GetDisplayName(), item9.GetFieldTypeName());
					}
					// Each configured filter field with no list field of the same display name
					// (ignoring case) is recorded in ExtraTable.
					if (SharePointListExporter.TaskSettings.ListRuleSettings.ApplyExportCondition)
					{
						foreach (FieldNameCollection current2 in SharePointListExporter.TaskSettings.FieldNameCollection)
						{
							bool flag = false;
							// The scan does not stop at the first match, but one match is enough
							// to suppress the ExtraTable row; for example, a filter field Status
							// matches a list field STATUS.
							foreach (ExportApi.ExportContext2 item10 in list)
							{
								if (string.Equals(item10.GetDisplayName(), current2.DisplayName, StringComparison.InvariantCultureIgnoreCase))
								{
									flag = true;
								}
							}
							if (!flag)
							{
								parentExporter.ExtraTable.Rows.Add(text3, current2.DisplayName, current2.FieldType, StringTable.ReadText297());
							}
						}
					}
					// Accepting changes marks the new rows unchanged; FlagTable is accepted too,
					// though nothing here adds to it.
					parentExporter.ListTable.AcceptChanges();
					parentExporter.ColumnTable.AcceptChanges();
					parentExporter.FlagTable.AcceptChanges();
					parentExporter.ViewTable.AcceptChanges();
					parentExporter.ExtraTable.AcceptChanges();
				}
				else
				{
					// Uses the same first seven values as on add, recomputed from the list's
					// current settings.
					dataRow.ItemArray = new object[7]
					{
						text3,
						currentList.IsVersioningEnabled(),
						currentList.__ne8c9393ff2519c6b3e0ef511(),
						currentList.IsModerated(),
						currentList.RequiresCheckout(),
						true,
						string.Empty
					};
					parentExporter.ListTable.AcceptChanges();
				}
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.ReadText287(), StringTable.ReadText298(), ex.Message);
			}
		}
		private async Task WriteXmlAsync()
		{
			await currentList.GetServerRelativePath();
			string path = SharePointListExporter.ActivityFolderPath + StringTable.ReadText286();
			try
			{
				// Truncate or Create means the file is replaced whole on each run.
				using (FileStream stream = new FileStream(path, File.Exists(path) ? FileMode.Truncate : FileMode.Create, FileAccess.Write))
				{
					// Encoding.Unicode makes the XML UTF-16 little-endian.
					XmlWriter w = new XmlTextWriter(stream, Encoding.Unicode);
					parentExporter.MetadataSet.WriteXml(w);
				}
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.ReadText287(), StringTable.ReadText288(), ex.Message);
			}
		}
	}
	internal sealed class BufferedExportHandler : BufferedProcessor<MetadataExporter>
	{
		internal BufferedExportHandler(string name)
			: base(name)
		{
		}
		internal BufferedExportHandler(string name, int dop, int boundedCapacity)
			: base(name, dop, dop, boundedCapacity)
		{
		}
		/// <summary>
		/// Exceptions are logged and not rethrown, so none reaches the base processor.
		/// </summary>
		protected override async Task OnBufferedExecution(MetadataExporter data)
		{
			try
			{
				await data.ExportAsync();
			}
			catch (Exception ex)
			{
				DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.ReadText285(), StringTable.ReadText246(), ex.Message);
			}
		}
	}
}

/*
 * Loads one sheet or table of a data file through OLE DB into a DataTable held by the instance,
 * checks it, and keeps it for later reads. IsValidMetadataTable must run first.
 * ExtractedMetadataTable then returns the filled table, or null if validation failed or has not
 * run.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.IO;
using Pelvera.Windows.Application.Logging;
using System.Text;
using System.Web;

namespace Pelvera.DocKIT.Controls
{
	/// <summary>
	/// Summary description for ExtractMetadata.
	/// </summary>
	public class ExtractMetadata
	{
		/// <summary>
		/// Filled by IsValidMetadataTable and set back to null when it fails.
		/// </summary>
		private DataTable m_ExtractedMetadataTable = null;

		/// <summary>
		/// This method checkes wheather the given external metadata is valid or not.
		/// </summary>
		public bool IsValidMetadataTable(string MetadataFile, string SheetName, bool isMetadataFile)
		{
			// On every failure the method throws, so a call that returns always returns true.
			OleDbDataAdapter dataAdapter = null;
			bool hasError = false;
			string error = "";
			if(!File.Exists(MetadataFile))
			{
				error = "Unable to locate / access the metadata file";
				hasError = true;
			}
			else
			{
				// SheetName is passed by ref, so the helper can change the name used in the query
				// below.
				StringBuilder sbConnectionString = new StringBuilder(FileInfoFetcher.GenerateConnectionString(MetadataFile, ref SheetName));

				try
				{
					// A null sheet name becomes empty, and each "]" is doubled so the name stays
					// inside its bracket quoting.
					dataAdapter = new OleDbDataAdapter(string.Format("Select * from [{0}]", (SheetName ?? "").Replace("]", "]]")),sbConnectionString.ToString());
					this.m_ExtractedMetadataTable = new DataTable();
					dataAdapter.Fill(this.m_ExtractedMetadataTable);
					if(isMetadataFile)
					{
						// A one-column sheet is rejected only when the file is used as external
						// metadata.
						if(m_ExtractedMetadataTable.Columns.Count == 1)
						{
							error = "External metadata file should contain more than one column.";
							hasError = true;
						}
					}
					if(!hasError)
					{
						foreach(DataColumn column in this.m_ExtractedMetadataTable.Columns)
						{
							// Header names are HTML-decoded, so "&amp;" becomes "&".
							column.ColumnName = HttpUtility.HtmlDecode(column.ColumnName);
						}
					}
				}
				catch(Exception ex)
				{
					hasError = true;
					// The driver message is appended after any earlier text, separated by a
					// newline.
					error += "\n" + ex.Message;
				}
				finally
				{
					if(dataAdapter != null)
					{
						dataAdapter.Dispose();
						dataAdapter = null;
					}
				}
			}

			if(hasError)
			{
				// The table is cleared before throwing, so ExtractedMetadataTable returns null
				// after a failure.
				this.m_ExtractedMetadataTable = null;
				throw new Exception(error);
			}
			
			return !hasError;
		}

		public DataTable ExtractedMetadataTable()
		{
			return this.m_ExtractedMetadataTable;
		}

	}
}

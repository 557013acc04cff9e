/*
 * Fills or counts the rows of a spreadsheet source and chooses a reader by file extension. Files
 * that end in the Strings.bzz() extension go to WorkbookReader, and all other files go to
 * TableFileReader with the list delimiter from ReaderOptions. The result is written into the
 * source's ContentTable. Most paths log reader exceptions and then throw a new Exception that
 * carries the collected message, so callers see a failure as a throw rather than as a false
 * return.
 */
namespace SheetReading {
	internal static class SheetReader {

		/// <summary>
		/// Populate the content to table (File type .xls)
		/// </summary>
		/// <param name="fieldContent">An object which gives the details to readthe content</param>
		/// <returns>true if it is sucessfullypopulated othewise false</returns>
		internal static bool LoadContentTable(ISpreadsheetSource fieldContent) {
			// isError becomes true only after a successful load, and this value is what the method
			// returns.
			bool isError = false;
			string strMessage = "";

			// A missing file is the only case that returns false instead of throwing.
			if(!System.IO.File.Exists(fieldContent.FileName)) {
				strMessage = string.Format(App.Migration.Strings.bii(), fieldContent.FileName);
				return false;
			}

			string sheetName = fieldContent.SheetName;
			try {
				// This extension check ignores case. The checks in ReadPage and CountRows also
				// ignore case.
				if(!fieldContent.FileName.EndsWith(App.Migration.Strings.bzz(), System.StringComparison.InvariantCultureIgnoreCase)) {
					// For delimited text, a missing table is created fresh. If an existing table
					// has the Strings.ªњ() column, that column is set to auto-increment while rows
					// are read and is reset afterwards.
					if(fieldContent.ContentTable == null) {
						fieldContent.ContentTable = new System.Data.DataTable();
					} else if(fieldContent.ContentTable.Columns.Contains(App.Migration.Strings.ªњ())) {
						fieldContent.ContentTable.Columns[App.Migration.Strings.ªњ()].AutoIncrement = true;
					}
					System.Data.DataTable tempDataTable = fieldContent.ContentTable;
					Contracts.ReaderOptions reader = new Contracts.ReaderOptions();
					// The table is passed by ref, so the reader can fill it or replace it, and the
					// result is written back to ContentTable.
					SheetReaders.TableFileReader.GetCSVMetadataTable(fieldContent.FileName, reader.GetListDelimiter(), ref tempDataTable, ref strMessage);
					fieldContent.ContentTable = tempDataTable;
					// AcceptChanges marks the loaded rows as unchanged, so they count as original
					// content and not as pending additions.
					fieldContent.ContentTable.AcceptChanges();
					if(fieldContent.ContentTable.Columns.Contains(App.Migration.Strings.ªњ())) {
						fieldContent.ContentTable.Columns[App.Migration.Strings.ªњ()].AutoIncrement = false;
					}
				} else {
					// Workbook files get a new table from WorkbookReader, which replaces whatever
					// ContentTable held before.
					fieldContent.ContentTable = SheetReaders.WorkbookReader.GetExtractedMetadataTable(fieldContent.FileName, sheetName, ref strMessage);
				}
				isError = true;
			} catch(System.Exception exp) {
				// The exception text is added after any message the readers already put in
				// strMessage. The table is then set to null and the combined text is thrown below.
				strMessage = strMessage + App.Migration.Strings.bcq() + exp.Message;
				Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªґ(), App.Migration.Strings.ªҗ(), exp.Message);
			}
			if(!isError) {
				fieldContent.ContentTable = null;
				throw new System.Exception(strMessage);
			}
			return isError;
		}
		/// <summary>
		/// Populate the content to table (File type .xls)
		/// </summary>
		/// <param name="fieldContent">Object which helps to identify the reader </param>
		/// <param name="startIndex">Start index</param>
		/// <param name="count">Record Count</param>
		/// <returns>true if it is sucessfull otherwise false</returns>
		internal static bool ReadPage(IPagedSheetReader fieldContent, int startIndex, int count) {
			string strMessage = "";
			bool isError = false;

			Contracts.ReaderOptions reader = new Contracts.ReaderOptions();

			if(!System.IO.File.Exists(fieldContent.FileName)) {
				strMessage = string.Format(App.Migration.Strings.bii(), fieldContent.FileName);
				isError = true;
			} else if(System.IO.Path.GetExtension(fieldContent.FileName).Equals(App.Migration.Strings.bzz(), System.StringComparison.InvariantCultureIgnoreCase)) {
				try {
					// Callers use a zero-based startIndex, while the readers receive startIndex +
					// 1, and on the first page count grows by one. For example, Open passes
					// startIndex 0 and count 1, so WorkbookReader is asked for 2 rows starting at
					// position 1.
					if(startIndex == 0) {
						count++;
					}
					fieldContent.ContentTable = SheetReaders.WorkbookReader.GetExtractedMetadataTable(fieldContent.FileName, fieldContent.SheetName, startIndex + 1, count, ref strMessage);
				} catch(System.Exception exp) {
					Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªґ(), App.Migration.Strings.ªҒ(), exp.Message);
					isError = true;
				}
			} else {
				try {
					string fileNameTemp = fieldContent.FileName;
                    // Any file without the workbook extension is read as delimited text with the
                    // configured list delimiter.
                    fieldContent.ContentTable = SheetReaders.TableFileReader.GetCSVMetadataTable(fileNameTemp, reader.GetListDelimiter(), startIndex + 1, count, ref strMessage);
				} catch(System.Exception exp) {
					Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªґ(), App.Migration.Strings.ªҖ(), exp.Message);
					isError = true;
				}
			}
			// Failures are logged and rethrown with strMessage, so this method never returns
			// false.
			if(isError) {
				throw new System.Exception(strMessage);
			}
			return !isError;
		}
		/// <summary>
		/// Populate the paging content to table for specified page
		/// </summary>
		/// <param name="fieldContent">supports method all for the content</param>
		/// <param name="startIndex">StartIndex</param>
		/// <returns>true if it is sucessfull otherwise false</returns>
		internal static bool ReadPage(IPagedSheetReader fieldContent, int startIndex) {
			string strMessage = "";
			bool isError = false;

			Contracts.ReaderOptions reader = new Contracts.ReaderOptions();
			// Only the first page, startIndex 0, checks the file and loads the table through the
			// source's own reader objects, with argument 1 or 0. Later pages go straight to the
			// block below.
			if(startIndex == 0) {
				if(!System.IO.File.Exists(fieldContent.FileName)) {
					strMessage = string.Format(App.Migration.Strings.bii(), fieldContent.FileName);
					isError = true;
				} else if(System.IO.Path.GetExtension(fieldContent.FileName).Equals(App.Migration.Strings.bzz(), System.StringComparison.InvariantCultureIgnoreCase)) {
					try {
						fieldContent.ContentTable = fieldContent.OpenXMLReader.GetExtractedMetadataTable(1);
					} catch(System.Exception exp) {
						Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªґ(), App.Migration.Strings.ªҒ(), exp.Message);
						isError = true;
					}
				} else {
					try {
						string fileNameTemp = fieldContent.FileName;
						fieldContent.ContentTable = fieldContent.Reader.GetCSVMetadataTable(fileNameTemp,reader.GetListDelimiter(), 0, ref strMessage);
					} catch(System.Exception exp) {
						Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªґ(), App.Migration.Strings.ªҖ(), exp.Message);
						isError = true;
					}
				}
			}
			// This block runs on every call, including right after the first-page load.
			// ContentTable must already exist, because its rows are cleared before the table is
			// replaced by the page at startIndex + 1.
			if(fieldContent.FileName.EndsWith(App.Migration.Strings.bzz(), System.StringComparison.InvariantCultureIgnoreCase)) {
				fieldContent.ContentTable.Rows.Clear();
				fieldContent.ContentTable = fieldContent.OpenXMLReader.GetExtractedMetadataTable(startIndex + 1);
			} else {
				fieldContent.ContentTable.Rows.Clear();
				fieldContent.ContentTable = fieldContent.Reader.GetCSVMetadataTable(fieldContent.FileName,reader.GetListDelimiter(), startIndex + 1, ref strMessage);
			}
			if(isError) {
				throw new System.Exception(strMessage);
			}
			return !isError;
		}
		/// <summary>
		/// Get the row count from excel file
		/// </summary>
		/// <param name="fieldContent">Object which support this method</param>
		/// <returns>count as long value</returns>
		internal static long CountRows(ISpreadsheetSource fieldContent) {
			bool isError = false;
			string strMessage = "";
			long count = 0;

			if(!System.IO.File.Exists(fieldContent.FileName)) {
				strMessage = string.Format(App.Migration.Strings.bii(), fieldContent.FileName);
				isError = true;
			} else if(System.IO.Path.GetExtension(fieldContent.FileName).Equals(App.Migration.Strings.bzz(), System.StringComparison.InvariantCultureIgnoreCase)) {
				try {
                    // Workbook files are counted for the named sheet, and other files are counted
                    // by line with GetFileLinesCount.
                    count = SheetReaders.WorkbookReader.GetRowCount(fieldContent.FileName, fieldContent.SheetName, ref strMessage);
				} catch(System.Exception exp) {
					Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªґ(), App.Migration.Strings.ªҒ(), exp.Message);
					isError = true;
				}
			} else {
				try {
					count = SheetReaders.TableFileReader.GetFileLinesCount(fieldContent.FileName, ref strMessage);
				} catch(System.Exception exp) {
					Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªґ(), App.Migration.Strings.ªғ(), exp.Message);
					isError = true;
				}
			}
			if(isError) {
				throw new System.Exception(strMessage);
			}
			return count;
		}
		/// <summary>
		/// Get the row count from excel file using OLE db object
		/// </summary>
		/// <param name="fieldContent">Object which support this method</param>
		/// <param name="tableName">Object which contains table name</param>
		/// <returns>count as long value</returns>
		internal static long CountRows(IPagedSheetReader fieldContent, string tableName) {

			bool isError = false;
			string strMessage = "";
			long count = 0;
			// Uses the source's existing Connection, which must already be open, and this method
			// neither opens nor closes it.
			System.Data.OleDb.OleDbCommand excelCommand = null;
			try {
				excelCommand = new System.Data.OleDb.OleDbCommand();
				excelCommand.Connection = fieldContent.Connection;
				// The query comes from the Strings.ªҐ() format, with tableName as argument 0 and
				// SheetName as argument 1.
				excelCommand.CommandText = string.Format(App.Migration.Strings.ªҐ(), tableName, fieldContent.SheetName);
				// ExecuteScalar returns the first column of the first row, and Convert.ToInt64
				// turns it into the count. A DBNull or non-numeric result throws and is reported
				// like any other error.
				count = System.Convert.ToInt64(excelCommand.ExecuteScalar());
			} catch(System.Exception exp) {
				isError = true;
				strMessage = exp.Message;
			} finally {
				if(excelCommand != null) {
					excelCommand.Dispose();
					excelCommand = null;
				}
			}
			if(isError) {
				throw new System.Exception(strMessage);
			}
			return count;
		}
	}
}

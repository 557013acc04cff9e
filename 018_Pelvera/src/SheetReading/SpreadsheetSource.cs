namespace SheetReading {

	/// <summary>
	/// Holds field-to-column mappings keyed by field and sheet, and reads the source file whole or
	/// page by page. The mapping methods need the schema that only the constructor builds.
	/// </summary>
	public class SpreadsheetSource : IPagedSheetReader, ISpreadsheetSource {

		public enum MoveItemOptions {
			MoveFirst = 0,
			MovePrevious = 1,
			MoveNext = 2,
			MoveLast = 3
		}

		private string sourceFileName;
		private string sourceSheetName;
		private string columnType;
		private System.Data.DataTable contentTable;
		private bool isLoaded;
		private System.Data.OleDb.OleDbConnection connection;
		private System.Data.OleDb.OleDbDataAdapter dataAdapter;
		private SheetReaders.TableFileReader reader;
		private SheetReaders.WorkbookReader openXmlReader;


		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="columnType">Column type</param>
		internal SpreadsheetSource(string columnType) {
			this.columnType = columnType;
			isLoaded = false;
			// Only this column type gets a schema. For other types the table stays null until Open
			// or Read fills it.
			if(this.columnType == App.Migration.Strings.bhy()) {
                contentTable = new System.Data.DataTable();
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªњ(), typeof(double), "", System.Data.MappingType.Hidden));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.bmt()));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªя()));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.bmu()));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.btw()));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªё()));
				// Hidden mapping only affects XML output. Save writes these columns to the
				// delimited file anyway.
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.Ц(), typeof(int), "", System.Data.MappingType.Hidden));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªђ(), typeof(bool)));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªѓ(), typeof(string), "", System.Data.MappingType.Hidden));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.bui(), typeof(bool)));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.buj(), typeof(bool)));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.btx(), typeof(bool)));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.bty()));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªє()));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªѕ()));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªі()));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªї()));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªј()));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªљ()));
				contentTable.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.btz()));


				// Column 0 is the sequence column. The key is field plus sheet, so one field can
				// be mapped once per sheet.
				contentTable.Columns[0].AutoIncrement = true;
				contentTable.PrimaryKey = new System.Data.DataColumn[] { contentTable.Columns[App.Migration.Strings.bmt()], contentTable.Columns[App.Migration.Strings.bmu()] };
			}
		}
			
			/// <summary>
			/// Getsorsets Sheetname of the file
			/// </summary>
		public string SheetName {
			/// <summary>
			/// Gets the name
			/// </summary>
			get { return sourceSheetName; }
			/// <summary>
			/// Sets theSheet name
			/// </summary>
			set { sourceSheetName = value; }
		}
		/// <summary>
		/// Read the file and populate it in content table
		/// </summary>
		/// <returns>True if it is populated successfully otherwise false</returns>
		public bool Read() {
			// Read returns the result that LoadContentTable reports.
			if(isLoaded) {
				return true;
			}
			isLoaded = SheetReader.LoadContentTable(this);
			return isLoaded;
		}

		/// <summary>
		/// Insert item to list
		/// </summary>
		/// <param name="fieldNameHex">The internal name of the field (Hex)</param>
		/// <param name="sheetNameHex">The worksheet internal name (Hex)</param>
		/// <param name="fieldNameDisplay">The display name of the field</param>
		/// <param name="columnAddress">The column starting address on the worksheet </param>
		/// <param name="worksheetNameDisplay">The display name of the worksheet</param>
		/// <param name="fieldType">The field type (ex. Text, Counter, Number, etc.)</param>
		/// <param name="columnCount">The column total</param>
		/// <param name="titled">Found the title</param>
		/// <param name="stdField">The field is a standard field</param>
		/// <param name="reqField">The field is a required</param>
		/// <param name="singleValueField">True if it is allowed only one value</param>
		/// <param name="cPartN">The external navigation field technical name</param>
		/// <param name="attributeValue1">Additional column value</param>
		/// <param name="attributeValue2">Additional column value</param>
		/// <param name="attributeValue3">Additional column value</param>
		/// <param name="attributeValue4">Additional column value</param>
		/// <param name="attributeValue5">Additional column value</param>
		/// <param name="attributeValue6">Additional column value</param>
		/// <returns>True if the item was added otherwise false</returns>
		public bool AddRow(string fieldNameHex, string sheetNameHex, string fieldNameDisplay,
									string columnAddress, string worksheetNameDisplay, string fieldType,
									int columnCount,
									bool titled, bool stdField, bool reqField, bool singleValueField,
									string cPartN,
									string attributeValue1, string attributeValue2, string attributeValue3,
									string attributeValue4, string attributeValue5, string attributeValue6) {
			System.Data.DataRow dr = contentTable.Rows.Find(new object[] { fieldNameHex, sheetNameHex });

			// Sequence numbering works as in XmlTableStore. It is the last row's value plus one, 1
			// for an empty table, and uses the original value when the last row is deleted.
			double iMaxValue = contentTable.Rows.Count;
			if(iMaxValue == 0) {
				iMaxValue = 1;
			} else {
				System.Data.DataRow Temp = contentTable.Rows[contentTable.Rows.Count - 1];
				if(Temp.RowState == System.Data.DataRowState.Deleted) {
					iMaxValue = System.Convert.ToDouble(Temp[App.Migration.Strings.ªњ(), System.Data.DataRowVersion.Original]) + 1;
				} else {
					iMaxValue = System.Convert.ToDouble(Temp[App.Migration.Strings.ªњ(), System.Data.DataRowVersion.Default]) + 1;
				}
			}

			// An existing field and sheet pair adds nothing and returns false.
			if(dr == null) {
				dr = contentTable.NewRow();
				dr[App.Migration.Strings.ªњ()] = iMaxValue;
				dr[App.Migration.Strings.bmt()] = fieldNameHex;
				dr[App.Migration.Strings.ªя()] = fieldNameDisplay;
				dr[App.Migration.Strings.bmu()] = sheetNameHex;
				dr[App.Migration.Strings.ªѓ()] = columnAddress;
				dr[App.Migration.Strings.btw()] = worksheetNameDisplay;
				dr[App.Migration.Strings.ªё()] = fieldType;
				dr[App.Migration.Strings.Ц()] = columnCount;
				dr[App.Migration.Strings.ªђ()] = titled;
				dr[App.Migration.Strings.bui()] = stdField;
				dr[App.Migration.Strings.buj()] = reqField;
				dr[App.Migration.Strings.btx()] = singleValueField;
				dr[App.Migration.Strings.bty()] = cPartN;
				// This column always receives the fixed value from Strings.bsd(), whatever the
				// caller passes.
				dr[App.Migration.Strings.btz()] = App.Migration.Strings.bsd();
				dr[App.Migration.Strings.ªє()] = attributeValue1;
				dr[App.Migration.Strings.ªѕ()] = attributeValue2;
				dr[App.Migration.Strings.ªі()] = attributeValue3;
				dr[App.Migration.Strings.ªї()] = attributeValue4;
				dr[App.Migration.Strings.ªј()] = attributeValue5;
				dr[App.Migration.Strings.ªљ()] = attributeValue6;
				
				contentTable.Rows.Add(dr);
				return true;
			}
			return false;
		}
		
			/// <summary>
			/// Remove all items from the list
			/// </summary>
		public void ClearRows() {
			contentTable.Clear();
		}
		
		/// <summary>
		/// Remove list item
		/// </summary>
		/// <param name="fieldNameHex">The internal name of the field (Hex)</param>
		/// <param name="sheetNameHex">The worksheet internal name (Hex)</param>
		public void RemoveRow(string fieldNameHex, string sheetNameHex) {
			System.Data.DataRow dr = contentTable.Rows.Find(new object[] { fieldNameHex, sheetNameHex });
			if(dr != null) {
				// A deleted row stays in the collection with state Deleted until changes are
				// accepted. Save skips it because Select returns only current rows.
				dr.Delete();
			}
		}
			
		/// <summary>
		/// Save the content
		/// </summary>
		public void Save() {

			try {
				if(columnType != App.Migration.Strings.bhy()) {
					return;
				}
				// An empty delimiter setting falls back to Strings.bia().
				string h1 = __na4e095aa78f13ad9dfa25156.DelimiterSettings.GetListDelimiter();
				if(h1 == string.Empty) {
					h1 = App.Migration.Strings.bia();
				}

				// FileMode.Create overwrites an existing file, and the text is written as UTF-16.
				using(System.IO.FileStream fs = new System.IO.FileStream(sourceFileName, System.IO.FileMode.Create)) {
					using(System.IO.StreamWriter sw = new System.IO.StreamWriter(fs, System.Text.Encoding.Unicode)) {

						// The header lists nineteen column names joined by the delimiter, so the
						// format string takes 37 arguments. The sequence column is not written; it
						// only sets row order.
						sw.WriteLine(System.String.Format(App.Migration.Strings.ªю(), App.Migration.Strings.bmt(), h1
							, App.Migration.Strings.ªя(), h1
							, App.Migration.Strings.bmu(), h1
							, App.Migration.Strings.btw(), h1
							, App.Migration.Strings.ªё(), h1
							, App.Migration.Strings.Ц(), h1
							, App.Migration.Strings.ªђ(), h1
							, App.Migration.Strings.ªѓ(), h1
							, App.Migration.Strings.bui(), h1
							, App.Migration.Strings.buj(), h1
							, App.Migration.Strings.btx(), h1
							, App.Migration.Strings.bty(), h1
							, App.Migration.Strings.ªє(), h1
							, App.Migration.Strings.ªѕ(), h1
							, App.Migration.Strings.ªі(), h1
							, App.Migration.Strings.ªї(), h1
							, App.Migration.Strings.ªј(), h1
							, App.Migration.Strings.ªљ(), h1
							, App.Migration.Strings.btz()));

						// Rows are sorted ascending by the sequence column, so the file keeps
						// insertion order.
						foreach(System.Data.DataRow dr in contentTable.Select("", App.Migration.Strings.ªњ())) {
							// Only the display name is rewritten, replacing Strings.ªћ() with
							// Strings.ªќ(). Every other value is written as its ToString() text.
							sw.WriteLine(string.Format(App.Migration.Strings.ªю(), dr[App.Migration.Strings.bmt()].ToString(), h1
								, dr[App.Migration.Strings.ªя()].ToString().Replace(App.Migration.Strings.ªћ(), App.Migration.Strings.ªќ()), h1
								, dr[App.Migration.Strings.bmu()].ToString(), h1
								, dr[App.Migration.Strings.btw()].ToString(), h1
								, dr[App.Migration.Strings.ªё()].ToString(), h1
								, dr[App.Migration.Strings.Ц()].ToString(), h1
								, dr[App.Migration.Strings.ªђ()].ToString(), h1
								, dr[App.Migration.Strings.ªѓ()].ToString(), h1
								, dr[App.Migration.Strings.bui()].ToString(), h1
								, dr[App.Migration.Strings.buj()].ToString(), h1
								, dr[App.Migration.Strings.btx()].ToString(), h1
								, dr[App.Migration.Strings.bty()].ToString(), h1
								, dr[App.Migration.Strings.ªє()].ToString(), h1
								, dr[App.Migration.Strings.ªѕ()].ToString(), h1
								, dr[App.Migration.Strings.ªі()].ToString(), h1
								, dr[App.Migration.Strings.ªї()].ToString(), h1
								, dr[App.Migration.Strings.ªј()].ToString(), h1
								, dr[App.Migration.Strings.ªљ()].ToString(), h1
								, dr[App.Migration.Strings.btz()].ToString()));
						}
						sw.Flush();
						sw.Close();
					}
					fs.Close();
				}
			} catch(System.Exception exp) {
				Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªў(), App.Migration.Strings.ªџ(), exp.Message);
			}
		}
		
		/// <summary>
		/// Populate the file content to table for specified page
		/// </summary>
		/// <param name="startIndex">StartIndex</param>
		/// <param name="count">RecordCount</param>
		public void ReadPage(int startIndex, int count) {
			SheetReader.ReadPage(this, startIndex, count);
		}
		/// <summary>
		/// Populate the file content to table for specified page
		/// </summary>
		/// <param name="startIndex">StartIndex</param>
		public void ReadPage(int startIndex){
            SheetReader.ReadPage(this, startIndex);
		}
		/// <summary>
		/// The fields are nulled after disposal, so later calls do nothing.
		/// </summary>
		public void CloseConnection() {
			if(connection != null) {
				connection.Close();
				connection.Dispose();
				connection = null;
			}
			if(dataAdapter != null) {
				dataAdapter.Dispose();
				dataAdapter = null;
			}
		}
		/// <summary>
		/// Read the specified file by specified page size
		/// </summary>
		/// <param name="fileName">File name</param>
		/// <param name="sheetName">Sheet name</param>
		/// <param name="pageCount">Total row count</param>
		/// <returns>true if it is populated successfully</returns>
		public bool Open(string fileName, string sheetName, out long pageCount) {
			bool isError = false;
			string strError = string.Empty;
			pageCount = 0;
			try {
				sourceFileName = fileName;
				sourceSheetName = sheetName;
				// The constructor's schema and key are dropped here. After a successful Open the
				// table has the columns the reader supplies.
				if(contentTable != null) {
					contentTable.Dispose();
					contentTable = null;
				}
				contentTable = new System.Data.DataTable();
				// startIndex 0 with count 1 asks the workbook reader for two rows from position 1.
				if(SheetReader.ReadPage(this, 0, 1)) {
					if(contentTable.Columns.IndexOf(App.Migration.Strings.bmt()) == -1) {
						strError = App.Migration.Strings.dzv() + TokenEncoder.FormatHelper.Quotes(sourceFileName);
						isError = true;
					} else if(contentTable.Columns.IndexOf(App.Migration.Strings.bmu()) == -1) {
						strError = App.Migration.Strings.ªэ() + TokenEncoder.FormatHelper.Quotes(sourceFileName);
						isError = true;
					}
					// This check runs even after an earlier one failed, so when both fail the
					// thrown message is this one.
					if(columnType.Contains(App.Migration.Strings.bki())) {
						if(fileName.EndsWith(App.Migration.Strings.ªщ())) {
							if(contentTable.Columns.IndexOf(App.Migration.Strings.bmv()) == -1) {
								strError = App.Migration.Strings.ªъ() + TokenEncoder.FormatHelper.Quotes(sourceFileName);
								isError = true;
							}
						}
					}
					if(!isError) {
						foreach(System.Data.DataColumn dc in contentTable.Columns) {

							// Names are decoded only after the checks, so the checks match the
							// undecoded names. For example, "&amp;" becomes "&".
							dc.ColumnName = System.Web.HttpUtility.HtmlDecode(dc.ColumnName);
						}
					}
					pageCount = SheetReader.CountRows((ISpreadsheetSource)this);
				}
			} catch(System.Exception exp) {
				isError = true;
				strError = exp.Message;
				Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªы(), App.Migration.Strings.ªь(), exp.Message);
			} finally {
				// The connection is closed on every path, success or failure.
				this.CloseConnection();
			}
			// Any failure leaves ContentTable null and throws, so true is the only value returned.
			if(isError) {
				contentTable = null;
				throw new System.Exception(strError);
			}
			return true;
		}

		/// <summary>
		/// Read the specified file
		/// </summary>
		/// <param name="fileName">File name</param>
		/// <param name="sheetName">Sheet name</param>
		/// <returns>true if it is populated successfully</returns>
		public bool Open(string fileName, string sheetName) {
			bool isError = false;
			string strError = string.Empty;
			try {
				sourceFileName = fileName;
				sourceSheetName = sheetName;
				// The whole file is loaded. For delimited files the current table, with its schema
				// and key if the constructor built them, is handed to the reader to fill.
				if(SheetReader.LoadContentTable(this)) {
					if(contentTable.Columns.IndexOf(App.Migration.Strings.bmt()) == -1) {
						strError = App.Migration.Strings.dzv() + TokenEncoder.FormatHelper.Quotes(sourceFileName);
						isError = true;
					} else if(contentTable.Columns.IndexOf(App.Migration.Strings.bmu()) == -1) {
						// The missing-sheet message here comes from Strings.ªш(), not the
						// Strings.ªэ() used in the paged Open.
						strError = App.Migration.Strings.ªш() + TokenEncoder.FormatHelper.Quotes(sourceFileName);
						isError = true;
					}
					if(columnType.Contains(App.Migration.Strings.bki())) {
						if(fileName.EndsWith(App.Migration.Strings.ªщ())) {
							if(contentTable.Columns.IndexOf(App.Migration.Strings.bmv()) == -1) {
								strError = App.Migration.Strings.ªъ() + TokenEncoder.FormatHelper.Quotes(sourceFileName);
								isError = true;
							}
						}
					}
					if(!isError) {
						foreach(System.Data.DataColumn dc in contentTable.Columns) {

							dc.ColumnName = System.Web.HttpUtility.HtmlDecode(dc.ColumnName);
						}
					}
				}
			} catch(System.Exception exp) {
				isError = true;
				strError = exp.Message;
				Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªы(), App.Migration.Strings.ªь(), exp.Message);
			}
			if(isError) {
				contentTable = null;
				throw new System.Exception(strError);
			}
			return true; 
		}
		
		/// <summary>
		/// Gets or sets theirexcelView Path
		/// </summary>
		public string FileName {
			/// <summary>
			/// Gets the path
			/// </summary>
			get { return sourceFileName; }
			/// <summary>
			/// Sets their path
			/// </summary>
			set { sourceFileName = value; }
		}
		
		/// <summary>
		/// Gets excelView data table
		/// </summary>
		public System.Data.DataTable ContentTable {
			get { return contentTable; }
			set { contentTable = value; }
		}
		/// <summary>
		/// Get the row count from excel file
		/// </summary>
		/// <returns>count as long value</returns>
		public long GetTotalRowCount() {
			return SheetReader.CountRows((ISpreadsheetSource)this);
		}

		/// <summary>
		///Gets or sets their Oledb connection object
		/// </summary>
		public System.Data.OleDb.OleDbConnection Connection
		{
			/// <summary>
			///Gets their Oledb connection object
			/// </summary>
			get { return connection; }
			/// <summary>
			/// Sets their  Oledb connection object
			/// </summary>
			set { connection = value; }
		}
		/// <summary>
		/// Gets or sets their Data adapter object
		/// </summary>
		public System.Data.OleDb.OleDbDataAdapter DataAdapter
		{
			/// <summary>
			/// Gets their Data adapter object
			/// </summary>
			get { return dataAdapter; }
			/// <summary>
			/// Sets their  Data adapter object
			/// </summary>
			set { dataAdapter = value; }
		}
		/// <summary>
		/// ReadPage(int) reads delimited files through this instance, so it must be set before
		/// paging.
		/// </summary>
		public SheetReaders.TableFileReader Reader
		{
			get { return reader; }
			set { reader = value; }
		}
		public SheetReaders.WorkbookReader OpenXmlReader {
			get { return openXmlReader; }
			set { openXmlReader = value; }
		}
	}
}

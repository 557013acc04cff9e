namespace SheetReading {
	public class XmlTableStore {
		private string filePath;
		private string columnType;
		private System.Data.DataTable table;
		private System.Data.DataSet dataSet;
		private bool isLoaded;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="columnType">Column type</param>
		internal XmlTableStore(string columnType) {
			this.columnType = columnType;
			isLoaded = false;
			dataSet = new System.Data.DataSet(App.Migration.Strings.ªұ());
			table = new System.Data.DataTable(App.Migration.Strings.ªҲ());
			table.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªњ(), typeof(double), "", System.Data.MappingType.Hidden));
			table.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªү(), typeof(string), "", System.Data.MappingType.Attribute));
			table.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.ªҰ(), typeof(string), "", System.Data.MappingType.Attribute));
			table.Columns.Add(new System.Data.DataColumn(App.Migration.Strings.Ц(), typeof(int), "", System.Data.MappingType.Attribute));
			// Only this column type gets the primary key that Rows.Find in AddRow and RemoveRow
			// relies on.
			if(this.columnType == App.Migration.Strings.bhy()) {
				table.Columns[App.Migration.Strings.ªњ()].AutoIncrement = true;
				table.PrimaryKey = new System.Data.DataColumn[] { table.Columns[App.Migration.Strings.ªү()] };
			}
			dataSet.Tables.Add(table);
		}
		
		/// <summary>
		/// Insert items to the list
		/// </summary>
		/// <param name="fieldNameHex">The internal name of the field (Hex)</param>
		/// <param name="selectedValue">Column value</param>
		/// <param name="columnCount">Column count</param>
		/// <returns>True if the item was added otherwise false</returns>
		public bool AddRow(string fieldNameHex, string selectedValue, int columnCount) {
			System.Data.DataRow dr = table.Rows.Find(new object[] { fieldNameHex });

			// The new sequence value is the last row's value plus one: a last row holding 4 gives
			// 5, and an empty table starts at 1. A deleted last row has no current version, so its
			// original value is read instead.
			double iMaxValue = table.Rows.Count;
			if(iMaxValue == 0) {
				iMaxValue = 1;
			} else {
				System.Data.DataRow Temp = table.Rows[table.Rows.Count - 1];
				if(Temp.RowState == System.Data.DataRowState.Deleted) {
					iMaxValue = System.Convert.ToDouble(Temp[App.Migration.Strings.ªњ(), System.Data.DataRowVersion.Original]) + 1;
				} else {
					iMaxValue = System.Convert.ToDouble(Temp[App.Migration.Strings.ªњ(), System.Data.DataRowVersion.Default]) + 1;
				}
			}

			// A key that is already present adds nothing and returns false.
			if(dr == null) {
				dr = table.NewRow();
				dr[App.Migration.Strings.ªњ()] = iMaxValue;
				dr[App.Migration.Strings.ªү()] = fieldNameHex;
				dr[App.Migration.Strings.ªҰ()] = selectedValue;
				dr[App.Migration.Strings.Ц()] = columnCount;
				table.Rows.Add(dr);
				return true;
			}
			return false;
		}
		
		/// <summary>
		/// Remove list item
		/// </summary>
		/// <param name="fieldNameHex">The internal name of the field (Hex)</param>
		public void RemoveRow(string fieldNameHex) {
			System.Data.DataRow dr = table.Rows.Find(new object[] { fieldNameHex });

			if(dr != null) {
				dr.Delete();
			}
		}
		
		/// <summary>
		/// Remove all items from the list
		/// </summary>
		public void ClearRows() {
			table.Clear();
		}
		public bool Load() {
			if(isLoaded) {
				return true;
			}
			if(System.IO.File.Exists(filePath)) {
				// The hidden sequence column is not stored in the XML, so AutoIncrement is
				// switched on while reading to number each loaded row, then off again so AddRow
				// can assign its own values.
				table.Columns[App.Migration.Strings.ªњ()].AutoIncrement = true;
				dataSet.ReadXml(filePath);
				// The table field now refers to the data set's first table. If the file does not
				// exist, the table is left as it was.
				table = dataSet.Tables[0];
				table.Columns[App.Migration.Strings.ªњ()].AutoIncrement = false;
				isLoaded = true;
			}
			return true;
		}
		
		/// <summary>
		/// Save the content of the list
		/// </summary>
		public void Save() {
			try {
				// Other column types are never written; the call returns without doing anything.
				if(columnType != App.Migration.Strings.bhy()) {
					return;
				}
				System.Xml.XmlTextWriter textWriter = null;
				try {
					// The file is rewritten as UTF-16. Write failures are logged, not thrown.
					textWriter = new System.Xml.XmlTextWriter(filePath, System.Text.Encoding.Unicode);
					dataSet.WriteXml(textWriter);
				} catch(System.Exception exp) {
					Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªҮ(), App.Migration.Strings.ªџ(), exp.Message);
				} finally {
					if(textWriter != null) {
						textWriter.Flush();
						textWriter.Close();
						textWriter = null;
					}
				}
			} catch(System.Exception exp) {
				Logging.ExportLogger.GetErrorLogWriter().WriteToLog(App.Migration.Strings.ªў(), App.Migration.Strings.ªџ(), exp.Message);
			}
		}
		
		/// <summary>
		/// Getsorsets path of the file
		/// </summary>
		public string FilePath {
			/// <summary>
			/// Getsthepath
			/// </summary>
			get { return filePath; }
			/// <summary>
			/// Sets the path
			/// </summary>
			set { filePath = value; }
		}
		
		/// <summary>
		/// Gets excelView data table
		/// </summary>
		public System.Data.DataTable Table {
			get { return table; }
			set { table = value; }
		}
	}
}

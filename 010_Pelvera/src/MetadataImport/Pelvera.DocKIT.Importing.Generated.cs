/*
 * Loads a metadata source file through OLE DB into a DataTable, checks that the columns each task
 * type needs are present, logs every check, and saves the task's settings, exporter, output files
 * and archive. The constructors read saved settings into the DataSet whose tables
 * GenerateStructure registers. The exporter, file locator, output writer and archive are built
 * lazily on first property access. LoadMetadata or LoadMetadataWithCount validates the source and
 * creates the metadata table. FillFromDatabase then pages rows into that same table over a
 * connection it keeps open between calls until told to release it. MoveRuleTable wraps a one-row
 * settings table whose getters fall back to defaults when the row or a value is missing.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Security;




namespace MetadataImport
{
	public partial class ExportJob : Evaluation.ImportProjectBase, IImportSource
	{
		/// <summary>
		/// Assigned only in GenerateStructure, as are the connection, options, settings, profile,
		/// path, mapping, field and move-rule objects below; their inner tables make up the
		/// settings DataSet.
		/// </summary>
		private DataTableSchema m_objMainTable;
		private Pelvera.DocKIT.Controls.ColumnMapping m_objColumnMapping;
		private ImportOptions2 m_objSettings;
		private ConnectionTableSchema m_objConnectionTable;
		private ImportOptions m_objOptionsTable;
		/// <summary>
		/// This field, m_objOutputWriter and m_objArchive are created on the first read of
		/// Exporter, OutputWriter and Archive and are never rebuilt, so anything read at creation
		/// time, such as the task type or CopyFilesOnSave, must be in place before that first read.
		/// </summary>
		private JobExporter m_objExporter;
		/// <summary>
		/// Created on the first read of Locator; CreateLocator gives it a folder only when a saved
		/// settings file exists.
		/// </summary>
		private a.FileLocator m_objLocator;
		private a.ProfileSchema m_objProfile;
		/// <summary>
		/// Read by Save, both to decide whether a save is requested and whether the writer and
		/// archive files are refreshed.
		/// </summary>
		private bool m_blnHasChanges;
		private bool m_blnCopyFilesOnSave;
		private ExportFileHandler m_objOutputWriter;
		private DataWriter m_objArchive;
		private QueryContext m_objMappings;
		private FlagRecord m_objFields;
		private MoveRuleTable m_objMoveRules;
		private DestinationTable m_objPathSettings;
		/// <summary>
		/// Holds the metadata read from the source file. Each load replaces it, a failed load sets
		/// it to null, and FillFromDatabase refills it page by page but never creates it.
		/// </summary>
		private DataTable m_objMetadataTable;
		private string m_strMetadataFilePath;
		private string m_strConnectionString;
		/// <summary>
		/// The connection and adapter are kept across FillFromDatabase calls so later pages reuse
		/// them; CloseConnections or a call with p_disposeConnection set releases them.
		/// </summary>
		private System.Data.OleDb.OleDbConnection m_objConnection;
		private System.Data.OleDb.OleDbDataAdapter m_objDataAdapter;
		/// <summary>
		/// Set by FillFromDatabase; CreateExporter skips LoadFromFile while it is true.
		/// </summary>
		private bool m_blnIsDataLoaded;

		public DataTableSchema MainTable					
		{
			get	
			{
				return m_objMainTable;
			}
		}
		public Pelvera.DocKIT.Controls.ColumnMapping ColumnMap			
		{
			get	
			{
				return m_objColumnMapping;
			}
			set
			{
				m_objColumnMapping = value;
			}
		}
		public ImportOptions2 Settings			
		{
			get	
			{
				return m_objSettings;
			}
			set
			{
				m_objSettings = value;
			}
		}
		public ConnectionTableSchema ConnectionTable					
		{
			get	
			{
				return m_objConnectionTable;
			}
		}
		public ImportOptions OptionsTable					
		{
			get	
			{
				return m_objOptionsTable;
			}
		}
		/// <summary>
		/// The first read runs CreateExporter, which may load the exporter's file; later reads
		/// return the same object.
		/// </summary>
		public JobExporter Exporter					
		{
			get	
			{
				if(m_objExporter == null)
				{
					CreateExporter();
				}
				return m_objExporter;
			}
		}
		public a.FileLocator Locator					
		{
			get	
			{
				if(m_objLocator == null)
				{
					CreateLocator();
				}
				return m_objLocator;
			}
		}
		public a.ProfileSchema Profile			
		{
			get	
			{
				return m_objProfile;
			}
		}
		public bool HasChanges
		{
			get	
			{
				return m_blnHasChanges;
			}
			set
			{
				m_blnHasChanges = value;
			}
		}
		/// <summary>
		/// Besides turning on the copy of report files into the task folder, this makes Save
		/// request a save even when HasChanges is false.
		/// </summary>
		public bool CopyFilesOnSave
		{
			get	
			{
				return m_blnCopyFilesOnSave;
			}
			set
			{
				m_blnCopyFilesOnSave = value;
			}
		}
		/// <summary>
		/// CreateFileWriter reads CopyFilesOnSave only once, at creation, so changing that flag
		/// afterwards does not change how this writer was set up.
		/// </summary>
		public ExportFileHandler OutputWriter		
		{
			get	
			{
				if(m_objOutputWriter == null)
				{
					CreateFileWriter();
				}
				return m_objOutputWriter;
			}
		}
		/// <summary>
		/// Built once by CreateDataWriter, which reads CopyFilesOnSave at that moment, like
		/// OutputWriter.
		/// </summary>
		public DataWriter Archive				
		{
			get	
			{
				if(m_objArchive == null)
				{
					CreateDataWriter();
				}
				return m_objArchive;
			}
		}
		public QueryContext Mappings					
		{
			get	
			{
				return m_objMappings;
			}
		}
		public FlagRecord Fields		
		{
			get	
			{
				return m_objFields;
			}
		}
		public MoveRuleTable MoveRules					
		{
			get	
			{
				return m_objMoveRules;
			}
		}
		public DestinationTable PathSettings				
		{
			get	
			{
				return m_objPathSettings;
			}
			set
			{
				m_objPathSettings = value;
			}
		}
		/// <summary>
		/// The lazy objects start null so their getters build them on demand. Saved settings are
		/// read only when GetSavedSettingsFile returns a non-empty name.
		/// </summary>
		public ExportJob(string p_projectName,string p_structureXML) : base(p_projectName,p_structureXML)
		{
			m_objExporter = null;
			m_objOutputWriter	= null;
			m_objArchive		= null;			

			if(GetSavedSettingsFile() != "")
			{
				Read();
				// Marks the rows just read as unchanged, so loading does not count as an edit in
				// the settings DataSet.
				GetSettingsDataSet().AcceptChanges();
				ReadTaskDetails();
			}

			// Settings, OptionsTable and Profile return fields that only GenerateStructure
			// assigns, so it must have run by this point or these reads throw.
			if(!Settings.IsEnabled)
			{
				Settings.IsEnabled = false;
			}
			if(!OptionsTable.IsPathRequired)
			{
				OptionsTable.IsPathRequired = false;
			}
			if(OptionsTable.AttachmentPathFormat == 30720)
			{
				OptionsTable.AttachmentPathFormat = 30720;
			}
			// After construction Profile.S3WTtZ is always true, whether or not saved settings were
			// read.
			if(!Profile.S3WTtZ)
			{
				Profile.S3WTtZ = true;
			}
		}
		/// <summary>
		/// Same as the first constructor, except that SetCustomFilePath runs first, before the
		/// saved-settings check and Read.
		/// </summary>
		public ExportJob(string p_projectName,string p_structureXML,string p_fileName)
			: base (p_projectName, p_structureXML)
		{
			m_objExporter = null;
			m_objOutputWriter	= null;
			m_objArchive = null;

			SetCustomFilePath(p_fileName);

			if(GetSavedSettingsFile() != "")
			{
				Read();
				GetSettingsDataSet().AcceptChanges();
				ReadTaskDetails();
			}

			if(!Settings.IsEnabled)
			{
				Settings.IsEnabled = false;
			}
			if(!OptionsTable.IsPathRequired)
			{
				OptionsTable.IsPathRequired = false;
			}
			if(OptionsTable.AttachmentPathFormat == 30720)
			{
				OptionsTable.AttachmentPathFormat = 30720;
			}
			if(!Profile.S3WTtZ)
			{
				Profile.S3WTtZ = true;
			}
		}
		/// <summary>
		/// Reads the column layout plus one sample row, validates the required columns for the task
		/// type, then counts the rows with a separate scalar query. It never returns false: every
		/// failure, including a missing file, clears the metadata table and throws an Exception
		/// carrying the collected message, so callers go by the exception, not the return value.
		/// </summary>
		public bool LoadMetadataWithCount(string p_strMetadataFile,string p_strWorkbookName, out long p_lngMetadataCount)
		{
			System.Data.OleDb.OleDbConnection objConnection		= null;
			System.Data.OleDb.OleDbDataAdapter objAdapter		= null;
			System.Data.OleDb.OleDbCommand objCommand			= null;
			System.Text.StringBuilder strBuilder				= null;
			bool blnHasErrorOccured								= false;
			string strError										= "";
			// The out parameter has to be set on every path, including the missing-file one that
			// never reaches the count query.
			p_lngMetadataCount									= 0;

			// A missing file sets the error and logs ayo under DoesMetadataFileExist; no
			// connection is opened.
			if(!System.IO.File.Exists(p_strMetadataFile))
			{
				strError			= ResourceStrings.azz();
				blnHasErrorOccured	= true;
				DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DoesMetadataFileExist,ResourceStrings.ayo());
			}
			else
			{
				// GenerateConnectionString may rewrite p_strWorkbookName through ref, so the adapter text below must
				// use the value as it stands after this call.
				strBuilder = new System.Text.StringBuilder(Evaluation.ConnectionStringBuilder.GenerateConnectionString(p_strMetadataFile, ref p_strWorkbookName));
				
				try
				{
					objConnection = new System.Data.OleDb.OleDbConnection(strBuilder.ToString());
					objConnection.Open();
					objAdapter				= new System.Data.OleDb.OleDbDataAdapter(string.Format(ResourceStrings.ayp(),p_strWorkbookName),objConnection);

					// An earlier table is disposed and dropped rather than cleared, so code still
					// holding the old reference does not see the new data.
					if(m_objMetadataTable != null)
					{
						m_objMetadataTable.Dispose();
						m_objMetadataTable	= null;
					}

					m_objMetadataTable			= new System.Data.DataTable();
					// Fill with startRecord 1 and maxRecords 1 builds the columns from the source
					// schema and keeps at most one row, the one at zero-based position 1; the full
					// count comes from the query further down.
					objAdapter.Fill(1, 1, m_objMetadataTable);
					// Every type except ª needs the aqi column. Without it, the error is baa only
					// for azn with checkDestinationPath set, and bab otherwise.
					if(GetTaskType() != ResourceStrings.ª() && m_objMetadataTable.Columns.IndexOf(ResourceStrings.aqi()) == -1)
					{
						if(GetTaskType() == ResourceStrings.azn())
						{
							if(checkDestinationPath)
							{
								strError			= ResourceStrings.baa();
								blnHasErrorOccured	= true;
							}
							else
							{
								strError			= ResourceStrings.bab();
								blnHasErrorOccured	= true;
							}
						}
						else
						{
							strError			= ResourceStrings.bab();
							blnHasErrorOccured	= true;
						}
						LogMetadataChecks();
					}
					else
					{
						DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.PathFieldCheck,ResourceStrings.azp());
						string strSourceType = GetTaskType();
						if(strSourceType == ResourceStrings.ayu())
						{
							// Here aqi is present, so a single column means it is the only one,
							// and ayu and azn reject that with bac.
							if(m_objMetadataTable.Columns.Count == 1)
							{
								strError			= ResourceStrings.bac();
								blnHasErrorOccured	= true;	
							}
						}
						else if(strSourceType == ResourceStrings.azn())
						{
							if(m_objMetadataTable.Columns.Count == 1)
							{
								strError			= ResourceStrings.bac();
								blnHasErrorOccured	= true;
							}
							// Unlike LoadMetadata, which tests checkDestinationPath at this point,
							// this method asks for aqj only when importMode equals bai. Each
							// failing check assigns strError rather than appending to it, so when
							// both the one-column check and this one fail the message is baj.
							if(importMode == ResourceStrings.bai())
							{
									if(m_objMetadataTable.Columns.IndexOf(ResourceStrings.aqj()) == -1)
									{
										strError			= ResourceStrings.baj();
										blnHasErrorOccured	= true;
										DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck,ResourceStrings.baf());
									}
									else
									{
										DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck,ResourceStrings.azs());
									}
							}
						}
						else if(strSourceType == ResourceStrings.ª())
						{
								// For ª, aqj is the only required column; its presence or absence
								// is logged under DestinationPathFieldCheck either way.
								if(m_objMetadataTable.Columns.IndexOf(ResourceStrings.aqj()) == -1)
								{
									strError			= ResourceStrings.bag();
									blnHasErrorOccured	= true;
									DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck,ResourceStrings.bah());
								}
								else
								{
									DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck,ResourceStrings.azs());
								}
						}
						LogMetadataChecks();
					}
					// Column names are HTML-decoded only when validation passed, and before the
					// count query below uses the first column's name.
					if(!blnHasErrorOccured)
					{
						foreach(System.Data.DataColumn objDataColumn in m_objMetadataTable.Columns)
						{
							objDataColumn.ColumnName = System.Web.HttpUtility.HtmlDecode(objDataColumn.ColumnName);
						}
					}
					// The count query runs whatever the validation result. bak is formatted with
					// the first column's name and the workbook name, and the single value from
					// ExecuteScalar is converted to long.
					p_lngMetadataCount		= 0;
					objCommand				= new System.Data.OleDb.OleDbCommand();
					objCommand.Connection	= objConnection;
					objCommand.CommandText	= string.Format(ResourceStrings.bak(),m_objMetadataTable.Columns[0].ColumnName,p_strWorkbookName);
					p_lngMetadataCount		= System.Convert.ToInt64(objCommand.ExecuteScalar());
					objCommand.Dispose();
					objCommand				= null;
				}
				catch(Exception exp)
				{
					// The exception text is appended after any validation message, joined by ϋ, so
					// a validation error followed by a query failure reports both.
					blnHasErrorOccured		= true;
					strError				= strError + ResourceStrings.ϋ() + exp.Message;
				}
				finally
				{
					// The connection is closed here on every path; nothing from this method stays
					// open for FillFromDatabase, which opens its own.
					if(objConnection != null)
					{
						objConnection.Close();
						objConnection.Dispose();
						objConnection = null;
					}
					if(objAdapter != null)
					{
						objAdapter.Dispose();
						objAdapter = null;
					}
				}
			}
			if(blnHasErrorOccured)
			{				
				m_objMetadataTable	= null;
				throw new System.Exception(strError);
			}
			return true;
		}
		/// <summary>
		/// Runs the same validation as LoadMetadataWithCount, but the adapter opens its own
		/// connection from the connection string and Fill reads every row into the table. No row
		/// count is taken, and the previous table is replaced without being disposed. Returns true
		/// or throws, never false.
		/// </summary>
		public bool LoadMetadata(string p_strMetadataFile,string p_strWorkbookName)
		{
			System.Data.OleDb.OleDbDataAdapter objAdapter = null;
			System.Text.StringBuilder strBuilder		= null;
			bool blnHasErrorOccured					= false;
			string strError							= "";
			if(!System.IO.File.Exists(p_strMetadataFile))
			{
				strError			= ResourceStrings.azz();
				blnHasErrorOccured	= true;
				DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DoesMetadataFileExist,ResourceStrings.ayo());
			}
			else
			{
				strBuilder = new System.Text.StringBuilder(Evaluation.ConnectionStringBuilder.GenerateConnectionString(p_strMetadataFile, ref p_strWorkbookName));
				try
				{
					objAdapter						= new System.Data.OleDb.OleDbDataAdapter(string.Format(ResourceStrings.ayp(),p_strWorkbookName),strBuilder.ToString());
					m_objMetadataTable				= new System.Data.DataTable();
					objAdapter.Fill(m_objMetadataTable);
					
					if(GetTaskType() != ResourceStrings.ª() && m_objMetadataTable.Columns.IndexOf(ResourceStrings.aqi()) == -1)
					{
						if(GetTaskType() == ResourceStrings.azn())
						{
							if(checkDestinationPath)
							{
								strError			= ResourceStrings.baa();
								blnHasErrorOccured	= true;
							}
							else
							{
								strError			= ResourceStrings.bab();
								blnHasErrorOccured	= true;
							}
						}
						else
						{
							strError			= ResourceStrings.bab();
							blnHasErrorOccured	= true;
						}
						LogMetadataChecks();
					}
					else
					{
						string strSourceType = GetTaskType();
						if(strSourceType == ResourceStrings.ayu())
						{
								if(m_objMetadataTable.Columns.Count == 1)
								{
									strError			= ResourceStrings.bac();
									blnHasErrorOccured	= true;
								}
						}
						else if(strSourceType == ResourceStrings.azn())
						{
								// For azn, this method reports bad for a one-column table, and
								// asks for aqj only when checkDestinationPath is set, with bae as
								// its message.
								if(m_objMetadataTable.Columns.Count == 1)
								{
									strError			= ResourceStrings.bad();
									blnHasErrorOccured	= true;
								}
								if(checkDestinationPath)
								{
									if(m_objMetadataTable.Columns.IndexOf(ResourceStrings.aqj()) == -1)
									{
										strError			= ResourceStrings.bae();
										blnHasErrorOccured	= true;
										DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck,ResourceStrings.baf());
									}
									else
									{
										DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck,ResourceStrings.azs());
									}									
								}
						}
						else if(strSourceType == ResourceStrings.ª())
						{
								// Unlike LoadMetadataWithCount, a present aqj column is not logged
								// here for ª; LogMetadataChecks below still logs it as azs.
								if(m_objMetadataTable.Columns.IndexOf(ResourceStrings.aqj()) == -1)
								{
									strError			= ResourceStrings.bag();
									blnHasErrorOccured	= true;
									DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck,ResourceStrings.bah());
								}
						}
						LogMetadataChecks(); 
					}
					if(!blnHasErrorOccured)
					{
						foreach(System.Data.DataColumn objDataColumn in m_objMetadataTable.Columns)
						{
							objDataColumn.ColumnName = System.Web.HttpUtility.HtmlDecode(objDataColumn.ColumnName);
						}
					}
				}
				catch(Exception exp)
				{
					blnHasErrorOccured		= true;
					strError				= strError + ResourceStrings.ϋ() + exp.Message;
				}
				finally
				{
					if(objAdapter != null)
					{
						objAdapter.Dispose();
						objAdapter	= null;
					}
				}
			}
			if(blnHasErrorOccured == true)
			{
				m_objMetadataTable = null;
				throw new System.Exception(strError);
			}
			return (!blnHasErrorOccured);
		}
		/// <summary>
		/// Returns the same table as MetadataTable; it is null before any load and after a failed
		/// one.
		/// </summary>
		public DataTable GetDataTable()
		{
			return m_objMetadataTable;
		}
		/// <summary>
		/// Creates each settings wrapper and adds its table to the settings DataSet. Mappings
		/// contributes two tables, its own and its Details table, and MoveRules adds the table
		/// built in its constructor.
		/// </summary>
		public override void GenerateStructure()
		{
			m_objMainTable			= new DataTableSchema();
			m_objConnectionTable	= new ConnectionTableSchema();
			m_objOptionsTable		= new ImportOptions();
			m_objSettings			= new ImportOptions2();
			m_objPathSettings		= new DestinationTable();
			m_objMappings			= new QueryContext();
			m_objFields				= new FlagRecord();
			m_objMoveRules			= new MoveRuleTable();
			m_objProfile			= new a.ProfileSchema();
			this.GetSettingsDataSet().Tables.Add(m_objMainTable.InnerTable);
			this.GetSettingsDataSet().Tables.Add(m_objConnectionTable.InnerTable);
			this.GetSettingsDataSet().Tables.Add(m_objOptionsTable.InnerTable);
			this.GetSettingsDataSet().Tables.Add(m_objProfile.InnerTable);
			this.GetSettingsDataSet().Tables.Add(m_objPathSettings.InnerTable);
			this.GetSettingsDataSet().Tables.Add(m_objSettings.SchemaTable);
			this.GetSettingsDataSet().Tables.Add(m_objMappings.InnerTable);
			this.GetSettingsDataSet().Tables.Add(m_objMappings.Details.InnerTable);
			this.GetSettingsDataSet().Tables.Add(m_objFields.Table);
			this.GetSettingsDataSet().Tables.Add(m_objMoveRules.Schema);
		}
		/// <summary>
		/// SetSaveRequested receives the OR of the two flags before base.Save, so the base sees a
		/// save request when either is set. A false result from base.Save stops everything before
		/// the exporter or writers are touched.
		/// </summary>
		public override bool Save()
		{
			SetSaveRequested(CopyFilesOnSave || HasChanges);
			if (!base.Save()) 
			{
				return false;
			}
			// For ayu, the exporter is given the task name as SourcePath and saved; reading
			// Exporter may first create it and load its file.
			if(GetTaskType() == ResourceStrings.ayu())
			{
				this.Exporter.SourcePath		= GetTaskName();
				this.Exporter.Save();
			}
			if(HasChanges)
			{
				// DestinationSite and SourceSitePhysicalPath are set here because CreateFileWriter and CreateDataWriter leave
				// them unset when CopyFilesOnSave is on.
				OutputWriter.DestinationSite		= GetTaskSettingsCSVFile(); 
				OutputWriter.SetDescription();

				Archive.SourceSitePhysicalPath	= GetTaskSettingsProcessedItemsFile();
				Archive.SetDescription();

				if(CopyFilesOnSave)
				{
					// The confirm report is copied to the task folder under azx, overwriting any
					// earlier copy, and is skipped when the report file does not exist.
					if(System.IO.File.Exists(OutputWriter.ConfirmReportPath))
					{
						System.IO.File.Copy(OutputWriter.ConfirmReportPath,GetTaskFolderPath() + ResourceStrings.azx(),true);
					}
					// ReportPathForManualUse is preferred over ErrorPath. Both go to the same target name, so only one of
					// them is copied.
					if(System.IO.File.Exists(OutputWriter.ReportPathForManualUse))
					{
						System.IO.File.Copy(OutputWriter.ReportPathForManualUse,GetTaskFolderPath() + ResourceStrings.azy(),true);
					}
					else if(System.IO.File.Exists(OutputWriter.ErrorPath))
					{
						System.IO.File.Copy(OutputWriter.ErrorPath,GetTaskFolderPath() + ResourceStrings.azy(),true);
					}	
				}
			}
			return true;
		}
		/// <summary>
		/// Builds four messages, an exists part and a validate part for each of the columns aqi and
		/// aqj, then logs them together with a field-count entry. It reads m_objMetadataTable, so
		/// it may run only after a fill has created it. Any validate message that stays empty is
		/// logged as azv, and an exists message that stays empty is logged as an empty string.
		/// </summary>
		private void LogMetadataChecks()
		{
			string strPath1Exists					= "";
			string strPath1Validate					= "";
			string strDestinationPath1Exists		= "";
			string strDestinationPath1Validate		= "";

			if(m_objMetadataTable.Columns.IndexOf(ResourceStrings.aqi()) != -1)
			{
				if(GetTaskType() == ResourceStrings.ayu() || GetTaskType() == ResourceStrings.azn())
				{
					strPath1Exists		= ResourceStrings.azp();
					
					// A present column must also be typed string; any other DataType adds azq.
					if(m_objMetadataTable.Columns[ResourceStrings.aqi()].DataType != typeof(string))
					{
						strPath1Validate	= strPath1Validate + ResourceStrings.azq();
					}
				}
			}
			else
			{
				// A missing aqi is reported only for ayu and azn; for ª the path messages stay
				// empty.
				if(GetTaskType() == ResourceStrings.ayu() || GetTaskType() == ResourceStrings.azn())
				{
					strPath1Exists		= ResourceStrings.azr();						
					strPath1Validate	= strPath1Validate + ResourceStrings.Ө();
				}
			}
			if(m_objMetadataTable.Columns.IndexOf(ResourceStrings.aqj()) != -1)
			{
				if(GetTaskType() == ResourceStrings.azn() || GetTaskType() == ResourceStrings.ª())
				{
					strDestinationPath1Exists				= strDestinationPath1Exists + (strDestinationPath1Exists.Trim() != "" ? ResourceStrings.ϋ() : "");
					strDestinationPath1Exists		= strDestinationPath1Exists	+ ResourceStrings.azs();
					if(m_objMetadataTable.Columns[ResourceStrings.aqj()].DataType != typeof(string))
					{
						strDestinationPath1Validate	= strDestinationPath1Validate		+ (strDestinationPath1Validate.Trim() != "" ? ResourceStrings.ϋ() : "");
						strDestinationPath1Validate	= strDestinationPath1Validate		+ ResourceStrings.azt();
					}
				}
			}
			else
			{
				// A missing aqj is reported only for ª; azn without that column logs an empty
				// exists message and azv for validate.
				if(GetTaskType() == ResourceStrings.ª())
				{
					strDestinationPath1Exists				= strDestinationPath1Exists + (strDestinationPath1Exists.Trim() != "" ? ResourceStrings.ϋ() : "");
					strDestinationPath1Exists		= strDestinationPath1Exists	+ ResourceStrings.azu();						
					strDestinationPath1Validate	= strDestinationPath1Validate		+ ResourceStrings.Ө();
				}
			}
			
			/* Log Metadata source file path-related activities. */
			DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.PathFieldCheck,strPath1Exists);
			DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.PathFieldValidate,strPath1Validate == ""?ResourceStrings.azv() : strPath1Validate); 

			/* Log Destination path-related activities. */
			DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldCheck,strDestinationPath1Exists); 
			DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DestinationPathFieldValidate,strDestinationPath1Validate == ""?ResourceStrings.azv() : strDestinationPath1Validate); 
			
			/* Field existence check. */
			if(m_objMetadataTable.Columns.Count == 1)
			{
				// Column count is 1 which means only Path is available in metadata source file.
				DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.ReadMetadataFields,ResourceStrings.azw());
			}
			else
			{
				DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.ReadMetadataFields,ResourceStrings.azv());
			}
		}
		/// <summary>
		/// The new JobExporter is stored before any check, so even after an early return Exporter
		/// yields this object and its getter does not call CreateExporter again.
		/// </summary>
		public void CreateExporter()
		{
			// Each branch returns early when its key value is empty, which leaves SourcePath unset and
			// skips LoadFromFile.
			m_objExporter		= new JobExporter(GetTaskType());

			string strSourceType = GetTaskType();
			if(strSourceType == ResourceStrings.ayu())
			{
					if(GetSavedSettingsFile() == "")
						return;

					m_objExporter.SourcePath			= GetTaskName();
			}
			else if(strSourceType == ResourceStrings.azn())
			{
					if(m_objPathSettings.z86OZ == "")
						return;

					m_objExporter.SourcePath		= m_objPathSettings.z86OZ;
					m_objExporter.SourceTitle		= m_objPathSettings.dae;
					// Reset here so LoadFromFile below always runs for this source type, even after
					// FillFromDatabase has set the flag.
					IsDataLoaded				= false;
			}
			else if(strSourceType == ResourceStrings.ª())
			{
					// ElementName is logged before it is tested, so an empty value still leaves a
					// log entry.
					Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.azk(),ResourceStrings.azo(),m_objSettings.ElementName);
					if(m_objSettings.ElementName == "")
						return;

					m_objExporter.SourcePath		= m_objSettings.ElementName;
					m_objExporter.SourceTitle		= m_objSettings.ElementText;
			}
			// Loading happens only when IsDataLoaded is false, so for ayu and ª an earlier
			// FillFromDatabase call suppresses it.
			if(!IsDataLoaded)
				m_objExporter.LoadFromFile();
		}
		/// <summary>
		/// daf gets the task folder only when a saved settings file exists; otherwise it is left
		/// unassigned here.
		/// </summary>
		public void CreateLocator()
		{
			m_objLocator	= new a.FileLocator();
			if(!string.IsNullOrEmpty(GetSavedSettingsFile()))
			{
				m_objLocator.daf	= GetTaskFolderPath();
			}
		}
		public void CreateFileWriter()
		{
			m_objOutputWriter = new ExportFileHandler(GetTaskType());

			// With CopyFilesOnSave on, DestinationSite stays unset and LoadFromFile is not called. Save sets DestinationSite
			// itself before calling SetDescription.
			if(!CopyFilesOnSave)
			{
				// This branch also logs the CSV path under azm and loads the writer's existing
				// content from it.
				m_objOutputWriter.DestinationSite = GetTaskSettingsCSVFile();
				Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.azk(),ResourceStrings.azm(),GetTaskSettingsCSVFile());
				m_objOutputWriter.LoadFromFile();
			}
		}
		public void CreateDataWriter()
		{
			m_objArchive = new DataWriter(GetTaskType());

			// With CopyFilesOnSave on, SourceSitePhysicalPath stays unset and LoadFromFile is not called. Save sets it
			// itself before calling SetDescription.
			if(!CopyFilesOnSave)
			{
				m_objArchive.SourceSitePhysicalPath	= GetTaskSettingsProcessedItemsFile();
				Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.azk(),ResourceStrings.azl(),GetTaskSettingsProcessedItemsFile());
				m_objArchive.LoadFromFile();
			}
		}
		/// <summary>
		/// FillFromDatabase opens this file on its first page, so it must be set before a call with
		/// row index 0.
		/// </summary>
		public string MetadataFilePath
		{
			get 
			{ 
				return m_strMetadataFilePath; 
			}
			set 
			{ 
				m_strMetadataFilePath = value; 
			}
		}
		/// <summary>
		/// Holds the workbook name that FillFromDatabase uses, and is rewritten on each first-page
		/// call.
		/// </summary>
		public string ConnectionString
		{
			get 
			{ 
				return m_strConnectionString; 
			}
			set 
			{ 
				m_strConnectionString = value; 
			}
		}
		/// <summary>
		/// Pages rows into the metadata table. Only a call with p_iSourceRowIndex 0 opens the
		/// connection and builds the adapter; later calls reuse them, so paging must start at 0
		/// with p_disposeConnection false until the last page. For example, calls with
		/// (0,100,false), (100,100,false) and (200,100,true) fill zero-based records 0–99, 100–199
		/// and 200–299 in turn, then release the connection.
		/// </summary>
		public void FillFromDatabase(int p_iSourceRowIndex,int p_iMaxRows,bool p_disposeConnection)
		{
			string		strError				= "";
			bool		blnHasErrorOccured		= false;
			// Set before loading, so CreateExporter skips LoadFromFile for every source type except the
			// azn branch, which resets the flag.
			IsDataLoaded						= true;
			
			if(p_iSourceRowIndex == 0)
			{
				// A missing file records ayn with the path and logs it; the throw happens only
				// after the fill and dispose steps below.
				if(!System.IO.File.Exists(MetadataFilePath))
				{
					strError			= string.Format(ResourceStrings.ayn(),MetadataFilePath);
					blnHasErrorOccured	= true;
					DocumentImport.ProcessHost.ActivityLog.UpdateTaskActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskActivityType.DoesMetadataFileExist,ResourceStrings.ayo());
				}
				else
				{
					// ConnectionString goes in as the workbook name and is replaced by whatever
					// GenerateConnectionString hands back through ref. That returned value is what the select text
					// below uses.
					string strSourceWorkbookNameA	= ConnectionString;
					System.Text.StringBuilder strBuilder = 
						new System.Text.StringBuilder(Evaluation.ConnectionStringBuilder.GenerateConnectionString(MetadataFilePath, ref strSourceWorkbookNameA));
					ConnectionString = strSourceWorkbookNameA;
					
					try
					{					
						m_objConnection = new System.Data.OleDb.OleDbConnection(strBuilder.ToString());
						m_objConnection.Open();
						m_objDataAdapter				= new System.Data.OleDb.OleDbDataAdapter(string.Format(ResourceStrings.ayp(),ConnectionString),m_objConnection);
						
					}
					catch(Exception x)
					{
						// An open failure is logged with its message, but strError stays empty, so
						// the exception thrown at the end carries no text.
						Logging.LogManager.GetLogWriter().WriteToLog(ResourceStrings.ayq(),ResourceStrings.ayr(),x.Message);
						blnHasErrorOccured				= true;
					}
				}
			}
			// The table must already exist from LoadMetadata or LoadMetadataWithCount. When the
			// connection, adapter or table is missing, the table is left as it was.
			if (m_objConnection != null && m_objDataAdapter != null && m_objMetadataTable != null)
			{
				// Rows and columns are cleared so each call holds just one page. Fill rebuilds the
				// columns from the source schema, so names here are not HTML-decoded as they are
				// in the load methods.
				m_objMetadataTable.Rows.Clear();
				m_objMetadataTable.Columns.Clear();
				m_objDataAdapter.Fill(p_iSourceRowIndex, p_iMaxRows, m_objMetadataTable); 
			}
			// After this release, a following call with a nonzero index finds no connection and
			// fills nothing.
			if(p_disposeConnection)
			{
				if(m_objConnection != null)
				{
					m_objConnection.Close();
					m_objConnection.Dispose();
					m_objConnection				= null;
				}
				if(m_objDataAdapter != null)
				{
					m_objDataAdapter.Dispose();
					m_objDataAdapter			= null;
				}
			}
			if(blnHasErrorOccured == true)
				throw new System.Exception(strError);
		}
		/// <summary>
		/// Releases what FillFromDatabase keeps open, for callers that ended paging without
		/// p_disposeConnection; the fields are nulled, so a second call does nothing.
		/// </summary>
		public void CloseConnections()
		{
			if(m_objConnection != null)
			{
				m_objConnection.Close();
				m_objConnection.Dispose();
				m_objConnection				= null;
			}
			if(m_objDataAdapter != null)
			{
				m_objDataAdapter.Dispose();
				m_objDataAdapter			= null;
			}
		}
		public System.Data.DataTable MetadataTable	
		{
			get 
			{ 
				return m_objMetadataTable; 
			} 
		}
		/// <summary>
		/// Set to true by FillFromDatabase; CreateExporter reads it, and resets it for azn before
		/// testing it.
		/// </summary>
		public bool IsDataLoaded
		{
			get 
			{ 
				return m_blnIsDataLoaded; 
			} 
			set 
			{ 
				m_blnIsDataLoaded = value; 
			} 
		}
		/// <summary>
		/// Always 0; this class tracks no offset.
		/// </summary>
		public long GetRecordOffset()
		{
			return 0;
		}
	}

	public partial class MoveRuleTable : Evaluation.RecordBase
	{
		/// <summary>
		/// Each property below reads its column through CurrentColumn, which is set right before each
		/// lookup, so the assignment and the lookup must stay together.
		/// </summary>
		internal MoveRuleTable()		
		{			
			// Builds five attribute-mapped columns: the rule name as string, a MoveOptions value
			// and three bools. Attribute mapping writes each value as an XML attribute when the
			// settings DataSet is saved as XML.
			SettingsTable = new	DataTable(ResourceStrings.azj());			
			SettingsTable.Columns.Add(new DataColumn(ResourceStrings.azi(), typeof(string), "", MappingType.Attribute));			
			SettingsTable.Columns.Add(new DataColumn(ResourceStrings.azh(), typeof(MoveRuleTable.MoveOptions), "", MappingType.Attribute));			
			SettingsTable.Columns.Add(new DataColumn(ResourceStrings.azg(), typeof(bool), "", MappingType.Attribute));			
			SettingsTable.Columns.Add(new DataColumn(ResourceStrings.azf(), typeof(bool), "", MappingType.Attribute));			
			SettingsTable.Columns.Add(new DataColumn(ResourceStrings.aze(), typeof(bool), "", MappingType.Attribute));			
		}		
		/// <summary>
		/// This is the table GenerateStructure adds to the settings DataSet.
		/// </summary>
		public DataTable Schema			
		{			
			get			
			{				
				return SettingsTable;			
			}		
		}		
		
		/// <summary>
		/// Getters never create a row: with no row the name is empty, and a DBNull value yields
		/// FileInspector.GetMoveRuleDefault. The setter creates the row and stores an empty string
		/// as DBNull, so assigning "" reads back as the default name, not as "".
		/// </summary>
		public string RuleName		
		{			
			get			
			{				
				if(!HasRow())					
					return "";				
				CurrentColumn = ResourceStrings.azi();				
				if(System.DBNull.Value.Equals(Row[CurrentColumn]))					
					return Evaluation.FileInspector.GetMoveRuleDefault();
				return Row[CurrentColumn].ToString();			
			}			
			set			
			{				
				EnsureRow();				
				CurrentColumn = ResourceStrings.azi();				
				if(value == "")					
					Row[CurrentColumn] = System.DBNull.Value;				
				else					
					Row[CurrentColumn] = value;			
			}		
		}		
		/// <summary>
		/// DoNotMove is stored as DBNull and DBNull reads back as DoNotMove, so the default
		/// round-trips; other values are stored as the enum and cast back on read.
		/// </summary>
		public MoveRuleTable.MoveOptions MoveOption		
		{			
			get			
			{				
				if(!HasRow())					
					return MoveRuleTable.MoveOptions.DoNotMove;				
				CurrentColumn = ResourceStrings.azh();				
				if(System.DBNull.Value.Equals(Row[CurrentColumn]))					
					return MoveRuleTable.MoveOptions.DoNotMove;				
				return (MoveRuleTable.MoveOptions) Row[CurrentColumn];			
			}			
			set			
			{				
				EnsureRow();				
				CurrentColumn = ResourceStrings.azh();				
				if(value == MoveOptions.DoNotMove)					
					Row[CurrentColumn] = System.DBNull.Value;				
				else					
					Row[CurrentColumn] = value;			
			}		
		}		
		/// <summary>
		/// Defaults to true when there is no row or the value is DBNull. Unlike RuleName and
		/// MoveOption, the setter stores false as a real value, which is needed because DBNull
		/// would read back as true.
		/// </summary>
		public bool IncludeSubfolders		
		{			
			get			
			{				
				if(!HasRow())					
					return true;								
				CurrentColumn = ResourceStrings.azg();				
				if(System.DBNull.Value.Equals(Row[CurrentColumn]))					
					return true;				
				return (bool) Row[CurrentColumn];			
			}			
			set			
			{				
				EnsureRow();				
				CurrentColumn = ResourceStrings.azg();				
				if(value == false)					
					Row[CurrentColumn] = value;				
				else					
					Row[CurrentColumn] = value;			
			}		
		}		
		/// <summary>
		/// Same true default and the same storage of both values as IncludeSubfolders.
		/// </summary>
		public bool SkipEmpty		
		{			
			get			
			{				
				if(!HasRow())					
					return true;								
				CurrentColumn = ResourceStrings.azf();				
				if(System.DBNull.Value.Equals(Row[CurrentColumn]))					
					return true;				
				return (bool) Row[CurrentColumn];			
			}			
			set			
			{				
				EnsureRow();				
				CurrentColumn = ResourceStrings.azf();				
				if(value == false)					
					Row[CurrentColumn] = value;				
				else					
					Row[CurrentColumn] = value;			
			}		
		}		
		/// <summary>
		/// Same true default and the same storage as IncludeSubfolders, so a rule counts as enabled
		/// until false is assigned.
		/// </summary>
		public bool EnableRule		
		{			
			get			
			{				
				if(!HasRow())					
					return true;								
				CurrentColumn = ResourceStrings.aze();				
				if(System.DBNull.Value.Equals(Row[CurrentColumn]))					
					return true;				
				return (bool) Row[CurrentColumn];			
			}			
			set			
			{				
				EnsureRow();				
				CurrentColumn = ResourceStrings.aze();				
				if(value == false)					
					Row[CurrentColumn] = value;				
				else					
					Row[CurrentColumn] = value;			
			}		
		}
	}
}

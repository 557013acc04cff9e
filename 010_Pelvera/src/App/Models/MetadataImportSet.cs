/*
 * Keeps the saved settings of one metadata import task and checks the metadata source it reads
 * through OLE DB. GenerateStructure creates the setting records and adds their tables, with two
 * nested relations, to the base settings DataSet; the typed properties then read and write those
 * tables. ReadRowCount and LoadMetadata open the source file and check its columns against the
 * task type. They log each field status through ReportFieldChecks and throw with a combined
 * message on failure, and their result stays in the metadata field that GetMetadataTable returns.
 * Job is created lazily by InitializeJob and written back by Save for the bks task type.
 */
using ExportContracts;
using Resources;
using System;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Text;
using System.Web;
using Pelvera.Dockit.Importing.ProcessManagement;
using Messages = Resources.Messages;

namespace App.Models
{
	public class MetadataImportSet : ImportTaskBase
	{
		/// <summary>
		/// Compared with Messages.cxq() in ReadRowCount to decide whether a bke source must have
		/// the bsp column.
		/// </summary>
		private string destinationMode;
		private SourceTable sourceTable;
		private global::Export.Data.MetadataWriter job;
		private SettingsRow targetTable;
		private ImportOptions settingsTable;
		private ContentTypeMapping connectionTable;
		private ConfigOptions fields;
		/// <summary>
		/// Holds the columns, and any rows, read by ReadRowCount or LoadMetadata; either method
		/// sets it to null when it fails.
		/// </summary>
		private DataTable metadata;
		private ImportOptionsTable options;
		private MetadataWriter report;
		private HistoryView history;
		private MoveSettings validations;
		private SettingEntry storage;
		/// <summary>
		/// Combined with isNewMetadata in Save to decide whether a save is requested.
		/// </summary>
		private bool isModified;
		/// <summary>
		/// In LoadMetadata, turns on the bsp column check for bke; in both readers, picks cwc over
		/// cvo when a bke source lacks bkv.
		/// </summary>
		private bool checkDestinationPath;
		private bool isNewMetadata;
		/// <summary>
		/// When true, InitializeJob sets the job's source values but skips LoadFromFile.
		/// </summary>
		private bool skipJobStart;

		public SourceTable SourceTable
		{
			get
			{
				return this.sourceTable;
			}
		}
		public SettingsRow TargetTable
		{
			get
			{
				return this.targetTable;
			}
		}
		public ImportOptions SettingsTable
		{
			get
			{
				return this.settingsTable;
			}
		}
		public ContentTypeMapping ConnectionTable
		{
			get
			{
				return this.connectionTable;
			}
		}
		/// <summary>
		/// InitializeJob assigns job before any of its early returns, so after the first read this
		/// is not null, though the job may have no Credentials set.
		/// </summary>
		public global::Export.Data.MetadataWriter Job
		{
			get
			{
				if (this.job == null)
				{
					this.InitializeJob();
				}
				return this.job;
			}
		}
		public bool IsNewMetadata
		{
			get
			{
				return this.isNewMetadata;
			}
			set
			{
				this.isNewMetadata = value;
			}
		}
		public bool IsModified
		{
			get
			{
				return this.isModified;
			}
			set
			{
				this.isModified = value;
			}
		}
		public MetadataWriter Report
		{
			get
			{
				if (this.report == null)
				{
					this.LoadReport();
				}
				return this.report;
			}
		}
		public HistoryView History
		{
			get
			{
				if (this.history == null)
				{
					this.LoadHistory();
				}
				return this.history;
			}
		}
		public ConfigOptions Fields
		{
			get
			{
				return this.fields;
			}
		}
		public ImportOptionsTable Options
		{
			get
			{
				return this.options;
			}
		}
		public MoveSettings Validations
		{
			get
			{
				return this.validations;
			}
		}
		public SettingEntry Storage
		{
			get
			{
				return this.storage;
			}
		}
		/// <summary>
		/// Settings are read only when base.GetSavedSettingsFile() is non-empty. AcceptChanges right after Read
		/// marks the loaded rows unchanged, so loading alone leaves no pending changes.
		/// </summary>
		public MetadataImportSet(string e, string h) : base(e, h)
		{
			this.job = null;
			this.report = null;
			this.history = null;
			if (base.GetSavedSettingsFile() != "")
			{
				this.Read();
				base.GetSettingsDataSet().AcceptChanges();
				base.ReadTaskDetails();
			}
			if (!this.ConnectionTable.IsMetadataOverwriteEnabled)
			{
				this.ConnectionTable.IsMetadataOverwriteEnabled = false;
			}
			if (this.SettingsTable.MaxFileSize == 1L)
			{
				this.SettingsTable.MaxFileSize = 1L;
			}
			// Storage is seeded from the connection table's metadata XML element and root only for
			// the bke and bkg task types, and only when no key was loaded, so a saved key is kept.
			if ((!(h == Messages.bke()) && !(h == Messages.bkg())) || !string.IsNullOrEmpty(this.Storage.Key))
			{
				return;
			}
			// With no XML element to copy, Storage keeps an empty key.
			if (string.IsNullOrEmpty(this.ConnectionTable.MetadataXmlElement))
			{
				return;
			}
			this.Storage.Key = this.ConnectionTable.MetadataXmlElement;
			this.Storage.Value = this.ConnectionTable.MetadataXmlRoot;
		}
		/// <summary>
		/// Same as the two-argument constructor, except that m goes to base.SetCustomFilePath before GetSavedSettingsFile is
		/// checked and the settings are read.
		/// </summary>
		public MetadataImportSet(string e, string h, string m) : base(e, h)
		{
			this.job = null;
			this.report = null;
			this.history = null;
			base.SetCustomFilePath(m);
			if (base.GetSavedSettingsFile() != "")
			{
				this.Read();
				base.GetSettingsDataSet().AcceptChanges();
				base.ReadTaskDetails();
			}
			if (!this.ConnectionTable.IsMetadataOverwriteEnabled)
			{
				this.ConnectionTable.IsMetadataOverwriteEnabled = false;
			}
			if (this.SettingsTable.MaxFileSize == 1L)
			{
				this.SettingsTable.MaxFileSize = 1L;
			}
			if ((!(h == Messages.bke()) && !(h == Messages.bkg())) || !string.IsNullOrEmpty(this.Storage.Key))
			{
				return;
			}
			if (string.IsNullOrEmpty(this.ConnectionTable.MetadataXmlElement))
			{
				return;
			}
			this.Storage.Key = this.ConnectionTable.MetadataXmlElement;
			this.Storage.Value = this.ConnectionTable.MetadataXmlRoot;
		}
		/// <summary>
		/// Checks source file e and table h, then counts its rows into m. FileConnectionBuilder may
		/// change h through ref, and the changed name is used in both queries. Returns true on
		/// success; every failure, including a missing file, throws an Exception whose message
		/// collects the check messages, and clears metadata.
		/// </summary>
		public bool ReadRowCount(string e, string h, out long m)
		{
			OleDbConnection oleDbConnection = null;
			OleDbDataAdapter oleDbDataAdapter = null;
			OleDbCommand oleDbCommand = null;
			bool flag = false;
			string str = "";
			m = 0L;
			// A missing file is logged and the OLE DB block is skipped; the exception is raised at
			// the end.
			if (!File.Exists(e))
			{
				str = Messages.cxn();
				flag = true;
				DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, Messages.cum());
			}
			else
			{
				StringBuilder stringBuilder = new StringBuilder(FileConnectionBuilder.GenerateConnectionString(e, ref h));
				try
				{
					oleDbConnection = new OleDbConnection(stringBuilder.ToString());
					oleDbConnection.Open();
					oleDbDataAdapter = new OleDbDataAdapter(string.Format(Messages.bld(), h), oleDbConnection);
					// Each call rebuilds metadata, so the previous table is disposed first.
					if (this.metadata != null)
					{
						this.metadata.Dispose();
						this.metadata = null;
					}
					this.metadata = new DataTable();
					// startRecord 1 and maxRecords 1 skip the first record and load at most one;
					// the column checks below need only the schema that Fill adds.
					oleDbDataAdapter.Fill(1, 1, new DataTable[]
					{
						this.metadata
					});
					// A missing bkv column fails every task type but bfo.
					if (base.GetTaskType() != Messages.bfo() && this.metadata.Columns.IndexOf(Messages.bkv()) == -1)
					{
						if (base.GetTaskType() != Messages.bke())
						{
							str = Messages.cvo();
							flag = true;
						}
						else if (this.checkDestinationPath)
						{
							str = Messages.cwc();
							flag = true;
						}
						else
						{
							str = Messages.cvo();
							flag = true;
						}
					}
					else
					{
						DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.PathFieldCheck, Messages.cvp());
						string text;
						// One-column sources fail for bks and bke. A missing bsp column fails bfo,
						// and also fails bke when destinationMode equals cxq; both cases are
						// logged under DestinationPathFieldCheck.
						if ((text = base.GetTaskType()) != null)
						{
							if (text == Messages.bks())
							{
								if (this.metadata.Columns.Count == 1)
								{
									str = Messages.cvq();
									flag = true;
								}
							}
							else if (text == Messages.bke())
							{
								if (this.metadata.Columns.Count == 1)
								{
									str = Messages.cvq();
									flag = true;
								}
								if (this.destinationMode == Messages.cxq())
								{
									if (this.metadata.Columns.IndexOf(Messages.bsp()) == -1)
									{
										str = Messages.cxo();
										flag = true;
										DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cwg());
									}
									else
									{
										DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cvt());
									}
								}
							}
							else if (text == Messages.bfo())
							{
								if (this.metadata.Columns.IndexOf(Messages.bsp()) == -1)
								{
									str = Messages.cxr();
									flag = true;
									DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cvs());
								}
								else
								{
									DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cvt());
								}
							}
						}
					}
					// Runs whether or not a check above failed, so the field statuses reach the
					// activity log before any throw.
					this.ReportFieldChecks();
					if (!flag)
					{
						// Names are HTML-decoded only when every check passed.
						foreach (DataColumn dataColumn in this.metadata.Columns)
						{
							dataColumn.ColumnName = HttpUtility.HtmlDecode(dataColumn.ColumnName);
						}
					}
					m = 0L;
					oleDbCommand = new OleDbCommand();
					oleDbCommand.Connection = oleDbConnection;
					// The count query runs even after a failed check and uses the first column's
					// name. If it throws, the catch appends that error to the check message.
					oleDbCommand.CommandText = string.Format(Messages.cxs(), this.metadata.Columns[0].ColumnName, h);
					m = Convert.ToInt64(oleDbCommand.ExecuteScalar());
					oleDbCommand.Dispose();
					oleDbCommand = null;
				}
				catch (Exception ex)
				{
					flag = true;
					str = str + Messages.bou() + ex.Message;
				}
				finally
				{
					if (oleDbConnection != null)
					{
						oleDbConnection.Close();
						oleDbConnection.Dispose();
						oleDbConnection = null;
					}
					if (oleDbDataAdapter != null)
					{
						oleDbDataAdapter.Dispose();
						oleDbDataAdapter = null;
					}
				}
			}
			// flag is set on every failure path, so this method returns true or throws.
			if (flag)
			{
				this.metadata = null;
				throw new Exception(str);
			}
			return true;
		}
		/// <summary>
		/// Like ReadRowCount, but fills every row into metadata and counts nothing. A one-column
		/// bke source fails with cwe, the bke bsp check follows checkDestinationPath, and a missing
		/// bsp for bfo fails with cxp. No cvp entry is logged before the type checks, and no
		/// success entry for bfo. Returns true or throws, and clears metadata on failure.
		/// </summary>
		public bool LoadMetadata(string e, string h)
		{
			OleDbDataAdapter oleDbDataAdapter = null;
			bool flag = false;
			string text = "";
			if (!File.Exists(e))
			{
				text = Messages.cxn();
				flag = true;
				DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DoesMetadataFileExist, Messages.cum());
			}
			else
			{
				StringBuilder stringBuilder = new StringBuilder(FileConnectionBuilder.GenerateConnectionString(e, ref h));
				try
				{
					// Built from the connection string, the adapter opens and closes its own
					// connection inside Fill.
					oleDbDataAdapter = new OleDbDataAdapter(string.Format(Messages.bld(), h), stringBuilder.ToString());
					this.metadata = new DataTable();
					oleDbDataAdapter.Fill(this.metadata);
					if (base.GetTaskType() != Messages.bfo() && this.metadata.Columns.IndexOf(Messages.bkv()) == -1)
					{
						if (base.GetTaskType() != Messages.bke())
						{
							text = Messages.cvo();
							flag = true;
						}
						else if (this.checkDestinationPath)
						{
							text = Messages.cwc();
							flag = true;
						}
						else
						{
							text = Messages.cvo();
							flag = true;
						}
					}
					else
					{
						string text2;
						if ((text2 = base.GetTaskType()) != null)
						{
							if (text2 == Messages.bks())
							{
								if (this.metadata.Columns.Count == 1)
								{
									text = Messages.cvq();
									flag = true;
								}
							}
							else if (text2 == Messages.bke())
							{
								if (this.metadata.Columns.Count == 1)
								{
									text = Messages.cwe();
									flag = true;
								}
								if (this.checkDestinationPath)
								{
									if (this.metadata.Columns.IndexOf(Messages.bsp()) == -1)
									{
										text = Messages.cxo();
										flag = true;
										DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cwg());
									}
									else
									{
										DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cvt());
									}
								}
							}
							else if (text2 == Messages.bfo())
							{
								if (this.metadata.Columns.IndexOf(Messages.bsp()) == -1)
								{
									text = Messages.cxp();
									flag = true;
									DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, Messages.cvs());
								}
							}
						}
					}
					this.ReportFieldChecks();
					if (!flag)
					{
						foreach (DataColumn dataColumn in this.metadata.Columns)
						{
							dataColumn.ColumnName = HttpUtility.HtmlDecode(dataColumn.ColumnName);
						}
					}
				}
				catch (Exception ex)
				{
					flag = true;
					text = text + Messages.bou() + ex.Message;
				}
				finally
				{
					if (oleDbDataAdapter != null)
					{
						oleDbDataAdapter.Dispose();
						oleDbDataAdapter = null;
					}
				}
			}
			if (flag)
			{
				this.metadata = null;
				throw new Exception(text);
			}
			return !flag;
		}
		/// <summary>
		/// Null before any successful load and after a failed one.
		/// </summary>
		public DataTable GetMetadataTable()
		{
			return this.metadata;
		}
		/// <summary>
		/// Creates a fresh set of setting records, registers their tables with the base DataSet,
		/// and links the connection table's schema table to its Lookup and Options tables on the
		/// column named by cxk. The table names come from Messages, so a second call on the same
		/// DataSet adds duplicate names, which DataTableCollection rejects.
		/// </summary>
		public override void GenerateStructure()
		{
			string text = Messages.cxk();
			this.sourceTable = new SourceTable();
			this.targetTable = new SettingsRow();
			this.settingsTable = new ImportOptions();
			this.connectionTable = new ContentTypeMapping();
			this.storage = new SettingEntry();
			this.fields = new ConfigOptions();
			this.options = new ImportOptionsTable();
			this.validations = new MoveSettings();
			base.GetSettingsDataSet().Tables.Add(this.sourceTable.Table);
			base.GetSettingsDataSet().Tables.Add(this.targetTable.Table);
			base.GetSettingsDataSet().Tables.Add(this.settingsTable.Table);
			base.GetSettingsDataSet().Tables.Add(this.connectionTable.SchemaTable);
			base.GetSettingsDataSet().Tables.Add(this.storage.Table);
			base.GetSettingsDataSet().Tables.Add(this.connectionTable.Lookup.Table);
			base.GetSettingsDataSet().Tables.Add(this.connectionTable.Options.Table);
			base.GetSettingsDataSet().Tables.Add(this.fields.Table);
			base.GetSettingsDataSet().Tables.Add(this.fields.Extras.Table);
			base.GetSettingsDataSet().Tables.Add(this.options.Table);
			base.GetSettingsDataSet().Tables.Add(this.validations.Table);
			// The final true adds a unique constraint on the parent column and foreign keys on the
			// child columns, so child rows need a matching parent key.
			DataRelation dataRelation = new DataRelation(Messages.cxl(), this.connectionTable.SchemaTable.Columns[text], this.connectionTable.Lookup.Table.Columns[text], true);
			DataRelation dataRelation2 = new DataRelation(Messages.cxm(), this.connectionTable.SchemaTable.Columns[text], this.connectionTable.Options.Table.Columns[text], true);
			base.GetSettingsDataSet().Relations.Add(dataRelation);
			// Nested relations make WriteXml place Lookup and Options rows inside their parent
			// schema row's element.
			dataRelation.Nested = true;
			base.GetSettingsDataSet().Relations.Add(dataRelation2);
			dataRelation2.Nested = true;
		}
		/// <summary>
		/// SetSaveRequested gets whether anything changed or the metadata is new, before the base save. The
		/// job is updated only in bks mode and only after the base save succeeds. Reading Job here
		/// may create and start it.
		/// </summary>
		public override bool Save()
		{
			this.SetSaveRequested(this.IsModified || this.IsNewMetadata);
			if (!base.Save())
			{
				bool result = false;
				return result;
			}
			if (base.GetTaskType() == Messages.bks())
			{
				this.Job.Credentials = base.GetTaskName();
				this.Job.Save();
			}
			return true;
		}
		/// <summary>
		/// Needs metadata to be filled; both callers do this first. Logs the bkv status for bks and
		/// bke: cvp when present, with cxf if it is not string-typed, or cxg and bgg when absent.
		/// Logs the bsp status for bke, bfo and bfw the same way, but reports absence only for bfo.
		/// Empty validation texts are logged as cvu, and a one-column table logs cxj under
		/// ReadMetadataFields.
		/// </summary>
		private void ReportFieldChecks()
		{
			string str = "";
			string str2 = "";
			string str3 = "";
			string str4 = "";
			if (this.metadata.Columns.IndexOf(Messages.bkv()) != -1)
			{
				if (base.GetTaskType() == Messages.bks() || base.GetTaskType() == Messages.bke())
				{
					str = Messages.cvp();
					if (this.metadata.Columns[Messages.bkv()].DataType != typeof(string))
					{
						str2 += Messages.cxf();
					}
				}
			}
			else if (base.GetTaskType() == Messages.bks() || base.GetTaskType() == Messages.bke())
			{
				str = Messages.cxg();
				str2 += Messages.bgg();
			}
			if (this.metadata.Columns.IndexOf(Messages.bsp()) != -1)
			{
				if (base.GetTaskType() == Messages.bke() || base.GetTaskType() == Messages.bfo() || base.GetTaskType() == Messages.bfw())
				{
					str3 += ((str3.Trim() != "") ? Messages.bou() : "");
					str3 += Messages.cvt();
					if (this.metadata.Columns[Messages.bsp()].DataType != typeof(string))
					{
						str4 += ((str4.Trim() != "") ? Messages.bou() : "");
						str4 += Messages.cxh();
					}
				}
			}
			else if (base.GetTaskType() == Messages.bfo())
			{
				str3 += ((str3.Trim() != "") ? Messages.bou() : "");
				str3 += Messages.cxi();
				str4 += Messages.bgg();
			}
			DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.PathFieldCheck, str);
			DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.PathFieldValidate, (str2 == "") ? Messages.cvu() : str2);
			DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldCheck, str3);
			DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.DestinationPathFieldValidate, (str4 == "") ? Messages.cvu() : str4);
			if (this.metadata.Columns.Count == 1)
			{
				DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.ReadMetadataFields, Messages.cxj());
				return;
			}
			DocumentImport.AppContext.ActivityLog.UpdateTaskActivity(TaskActivityType.ReadMetadataFields, Messages.cvu());
		}
		/// <summary>
		/// Sets the new job's source values by task type. bks uses the task name, but only once a
		/// saved settings file exists. bke uses Storage.Key and Value and clears SkipJobStart. bfo
		/// logs MetadataXmlElement and then uses it and MetadataXmlRoot. An empty source value
		/// returns before LoadFromFile, leaving an unloaded job in the field. Other task types go
		/// straight to loading unless SkipJobStart is set.
		/// </summary>
		public void InitializeJob()
		{
			this.job = new global::Export.Data.MetadataWriter(base.GetTaskType());
			string text;
			if ((text = base.GetTaskType()) != null)
			{
				if (!(text == Messages.bks()))
				{
					if (!(text == Messages.bke()))
					{
						if (text == Messages.bfo())
						{
							Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.cem(), Messages.cxe(), this.connectionTable.MetadataXmlElement);
							if (this.connectionTable.MetadataXmlElement == "")
							{
								return;
							}
							this.job.Credentials = this.connectionTable.MetadataXmlElement;
							this.job.SourceTitle = this.connectionTable.MetadataXmlRoot;
						}
					}
					else
					{
						if (this.storage.Key == "")
						{
							return;
						}
						this.job.Credentials = this.storage.Key;
						this.job.SourceTitle = this.storage.Value;
						// A bke job with a storage key therefore always loads from file.
						this.SkipJobStart = false;
					}
				}
				else
				{
					if (base.GetSavedSettingsFile() == "")
					{
						return;
					}
					this.job.Credentials = base.GetTaskName();
				}
			}
			if (!this.SkipJobStart)
			{
				this.job.LoadFromFile();
			}
		}
		public void LoadReport()
		{
		}
		public void LoadHistory()
		{
		}
		/// <summary>
		/// InitializeJob reads this once, so it must be set before the first read of Job.
		/// </summary>
		public bool SkipJobStart
		{
			get
			{
				return this.skipJobStart;
			}
			set
			{
				this.skipJobStart = value;
			}
		}
	}
}

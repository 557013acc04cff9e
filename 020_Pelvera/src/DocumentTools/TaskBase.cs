/*
 * Defines the abstract base for a persisted task. The constructor prepares schedule settings and a
 * TaskSettings DataSet with one TaskInfo table, then calls the derived GenerateStructure. Save
 * copies the task fields into a single TaskInfo row, writes the whole DataSet to Details.XML in
 * TaskFolder, and then writes or deletes the schedule details file. Read loads the schedule
 * settings and reads Details.XML back into the same DataSet, and LoadFromTaskInfo copies that row
 * into the fields. A separate TaskHistory DataSet is built lazily by refresh and written by
 * SaveHistory, and the statistic properties read through ProductStatisticsManager and log any
 * failure.
 */
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Schedule;
using Pelvera.Windows.Application.Usage;
using System.Xml.Serialization;
using System.Xml;
using Pelvera.Windows.Application.Logging;

namespace DocumentTools
{
	public abstract class TaskBase
	{
		#region Vars
		private string _tn;
		private string _tt;
        [System.Xml.Serialization.XmlIgnore]
		private string _tstsp;
        [System.Xml.Serialization.XmlIgnore]
        private string _stn;
        [System.Xml.Serialization.XmlIgnore]
        private bool _crtrf;
		protected string displayName;
		private DataSet _tdst;
		/// <summary>
		/// TaskInfo table inside _tdst; Save and LoadFromTaskInfo only ever use its first row.
		/// </summary>
		private DataTable _tdtblT;
		/// <summary>
		/// Target file for SaveHistory, chosen by refresh from HistoryFolder or AppStorage.abo.
		/// </summary>
		private string _tf;
		private DataSet _ths;
		private DataTable _thi;
		private ScheduleTaskSettings _ts;
		protected DataRow currentRow;
		/// <summary>
		/// Custom root set through RootFolder; null means the default AppStorage.abn location.
		/// </summary>
		private string _lmtn;
		#endregion
		//abstract methods
		public abstract void GenerateStructure();
		#region Properties
		public string TaskName
		{
			get
			{
				return _tn;
			}
			set
			{
				_tn=value;
			}
		}
		public string TaskType
		{
			get
			{
				return _tt;
			}
			set
			{
				_tt=value;
			}
		}
        /// <summary>
        /// Written as an XML attribute when the object goes through XmlSerializer; Save also stores
        /// it in the fourth TaskInfo column.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public bool CreatedThroughReimportFeature
        {
            get
            {
                return _crtrf;    
            }
            set
            {
                _crtrf = value;    
            }
        }
        /// <summary>
        /// Starts as New from the constructor and is persisted in the third TaskInfo column.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute]
        public string SourceTaskName
        {
            get
            {
                return _stn;    
            }
            set
            {
                _stn = value;    
            }
        }
        /// <summary>
        /// Setting this calls refresh, which discards any history tables already built and creates
        /// empty ones aimed at this folder, so set it before adding rows to HistoryTable.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
		public string HistoryFolder
		{
			get
			{
				return _tstsp;
			}
			set
			{
				_tstsp=value;
				refresh();
			}
		}
        /// <summary>
        /// Reads the creation time of the path from GetDetailsPath using RootFolder, formatted with
        /// the current culture; any exception is logged and the text Nil is returned instead.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
		public string CreatedOn
		{
			get
			{
                string createdon;
				try
				{
					createdon = Directory.GetCreationTime(GetDetailsPath(_tn, RootFolder)).ToString();
				}
				catch(Exception exp)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase","CreatedOn",exp.Message);
					return "Nil";
				}
				return createdon;
			}
		}
        /// <summary>
        /// Same lookup as CreatedOn but for the last write time, with the same Nil fallback.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
        public string LastModified
        {
            get
            {
                string lastmodifieddate;
                try
                {
                    lastmodifieddate = Directory.GetLastWriteTime(GetDetailsPath(_tn, RootFolder)).ToString();
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "LastModified", exp.Message);
                    return "Nil";
                }
                return lastmodifieddate;
            }
        }
        /// <summary>
        /// Calls ProductStatisticsManager.Read with the task name and the CreatedOn text, which can
        /// be Nil, before taking the total; a failure is logged and an empty string returned.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
		public string TotalDataTransferred
		{
			get
			{
                try
                {
                    ProductStatisticsManager.Read(_tn, CreatedOn);                   
                    return ProductStatisticsManager.TotalDataTransferred;
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "TotalDataTransferred", exp.Message);
                }
                return "";
			}			
		}
        [System.Xml.Serialization.XmlIgnore]
		public string TotalItemsProcessed
		{
			get
			{
                try
                {
                    ProductStatisticsManager.Read(_tn, CreatedOn);
                    return ProductStatisticsManager.TotalItemProcessed;                   
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "TotalItemsProceed", exp.Message);
                }
                return "";
			}
		}
        /// <summary>
        /// Unlike the two properties above, this does not call ProductStatisticsManager.Read, so it
        /// returns whatever the last Read left; read TotalDataTransferred or TotalItemsProcessed
        /// first to get this task's figures.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
		public string TotalFilesProcessed
		{
			get
			{
                try
                {
                    return ProductStatisticsManager.TotalFilesProcessed;
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "TotalFilesProcessed", exp.Message);
                }
                return "";
			}
		}
        [System.Xml.Serialization.XmlIgnore]
		public string TotalFoldersProcessed
		{
			get
			{
                try
                {
                    return ProductStatisticsManager.TotalFoldersProcessed;
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "TotalFoldersProcessed", exp.Message);
                }
                return "";
			}
		}
        /// <summary>
        /// The Product totals likewise skip Read and report the manager's current values; a failure
        /// gives an empty string.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
		public string ProductTotalDataTransferred
		{
			get
			{
                try
                {
                    return ProductStatisticsManager.ProductTotalDataTransferred;
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "ProductTotalDataTransferred", exp.Message);
                }
                return "";
			}			
		}
        [System.Xml.Serialization.XmlIgnore]
		public string ProductTotalItemsProcessed
		{
			get
			{
                try
                {
                    return ProductStatisticsManager.ProductTotalItemsProceeded;
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "ProductTotalItemsProcessed", exp.Message);
                }
                return "";
			}
		}
        [System.Xml.Serialization.XmlIgnore]
		public string ProductTotalFilesProcessed
		{
			get
			{
                try
                {
                    return ProductStatisticsManager.ProductTotalFilesProcessed;
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "ProductTotalFilesProcessed", exp.Message);
                }
                return "";
			}
		}
        [System.Xml.Serialization.XmlIgnore]
        public string ProductTotalFoldersProcessed
		{
			get
			{
                try
                {
                    return ProductStatisticsManager.ProductTotalFoldersProceeded;
                }
                catch (Exception exp)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase", "ProductTotalFoldersProcessed", exp.Message);
                }
                return "";
			}
		}
        /// <summary>
        /// Both history getters call refresh when either table is missing; refresh creates empty
        /// tables and reads no file, so rows appear only when callers add them.
        /// </summary>
        [System.Xml.Serialization.XmlIgnore]
		public DataSet HistoryDataSet
		{
			get
			{
				if(((this._ths==null))|| (_thi==null))
				{
					refresh();
				}
				return _ths;
			}
		}
        [System.Xml.Serialization.XmlIgnore]
		public DataTable HistoryTable
		{
			get
			{
				if(((this._ths==null))|| (_thi==null))
				{
					refresh();
				}
				return _thi;
			}
		}		
		/// <summary>
		/// Returns the live DataSet that Save writes and Read fills, not a copy.
		/// </summary>
		public DataSet SettingsDataSet
		{
			get
			{
				return _tdst;
			}
		}
		public ScheduleTaskSettings ScheduleSettings
		{
			get
			{
				return _ts;
			}
		}
		/// <summary>
		/// GenerateStructure runs at the end of this base constructor, before the derived
		/// constructor body, so anything that body assigns is not yet set; _tdst and _tdtblT
		/// already exist by then.
		/// </summary>
		public TaskBase(string taskName, string taskType)
		{
			_tn=taskName;
			_tt=taskType;
            _stn = "New";
			_ts=new ScheduleTaskSettings(taskName);
			_ts.ScheduleTaskDescription="DocKIT Task Wizard";
			// These static settings are shared by all ScheduleTaskSettings and are set again on
			// every construction.
			ScheduleTaskSettings.AssociateProductScheduleHandle(AppStorage.abv,AppStorage.abw);
			ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath=System.Windows.Forms.Application.StartupPath+"\\DocKITTaskRunner.exe";
			_tdst=new DataSet("TaskSettings");
			_tdtblT=new DataTable("TaskInfo");                        
			// Columns are mapped as attributes of each TaskInfo element; their order matters
			// because Save fills the row by index 0 to 3.
			_tdtblT.Columns.Add(new DataColumn("TaskName",typeof(string),"",MappingType.Attribute));
			_tdtblT.Columns.Add(new DataColumn("TaskType",typeof(string),"",MappingType.Attribute));
            _tdtblT.Columns.Add(new DataColumn("SourceTaskName", typeof(string), "", MappingType.Attribute));
            _tdtblT.Columns.Add(new DataColumn("CreatedThroughReimportFeature", typeof(bool), "", MappingType.Attribute));            
			_tdst.Tables.Add(_tdtblT);						
			GenerateStructure();
		}
        public string RootFolder
        {
            get
            {
                if (_lmtn != null)
                {
                    return _lmtn;
                }
                return AppStorage.abn;
            }
            set
            {
                _lmtn = value;
            }
        }
		/// <summary>
		/// A custom root is itself the task folder, and only the default root gets the task name
		/// appended. With RootFolder left null and TaskName T1 the result is AppStorage.abn
		/// followed by \T1, while RootFolder set to D:\Work gives D:\Work unchanged. The comparison
		/// is an ordinal, case-sensitive string check.
		/// </summary>
		public string TaskFolder
		{
			get
			{
                if (AppStorage.abn != this.RootFolder)
                {
                    return this.RootFolder;
                }
                return this.RootFolder + "\\" + this._tn;
			}
		}
		public string DetailsFilePath
		{
			get
			{
				return TaskFolder +"\\"+"Details.XML";
			}
		}
        public string PermissionsMappingFilePath
        {
            get
            {
                return TaskFolder + "\\" + "PermissionsMapping.XML";
            }
        }
		public string ScheduleDetailsFilePath
		{
			get
			{
                return TaskFolder + "\\" + "ScheduleDetails.XML";
			}
		}
		public string ItemsToImportPath
		{
			get
			{
                return TaskFolder + "\\" + "ItemsToImport.CSV";
			}
		}
		public string ItemsToReimportPath
		{
			get
			{
                return TaskFolder + "\\" + "ItemsToReimport.CSV";
			}
		}
		public string ErrorItemsToFixPath
		{
			get
			{
                return TaskFolder + "\\" + "ErrorItemsToFixOnReimport.CSV";
			}
		}
        /// <summary>
        /// Resolves to the same ItemsToReimport.CSV file as ItemsToReimportPath.
        /// </summary>
        public string ReimportListPath
        {
            get
            {
                return TaskFolder + "\\" + "ItemsToReimport.CSV";
            }
        }
		public string ActivityLogPath
        {
            get
            {
                return TaskFolder + "\\" + "ActivityLog.txt";                
            }
			
		}
		public string ProcessedItemsPath
		{
			get
			{
                return TaskFolder + "\\" + "ProcessedItems.TXT";				
			}
		}

		#endregion
		/// <summary>
		/// Exceptions from loading schedule settings or parsing Details.XML are not caught and
		/// reach the caller, so true comes back only when both succeed. ReadXml merges into the
		/// existing tables, and the task fields stay unchanged until LoadFromTaskInfo runs.
		/// </summary>
		public virtual bool Read()
		{
			_ts.ScheduleTaskName = _tn;
			_ts.LoadScheduleSettings();
			_tdst.ReadXml(DetailsFilePath);
			return true;
		}
		/// <summary>
		/// Logs and returns false when any step fails, using two catch layers: the outer one covers
		/// schedule settings and folder creation, and the inner one covers writing Details.XML.
		/// </summary>
		public virtual bool Save()
		{	
			try
			{
				_ts.ScheduleTaskName = _tn;
				_ts.SaveScheduleSettings();
				if(_tdtblT!=null)
				{
					// Clearing first keeps TaskInfo at exactly one row, which is the row
					// LoadFromTaskInfo later reads.
					_tdtblT.Rows.Clear();
					DataRow _dr=_tdtblT.NewRow();
					_dr[0]=_tn;
					_dr[1]=_tt;
                    _dr[2] = SourceTaskName;
                    _dr[3] = CreatedThroughReimportFeature;
					_tdtblT.Rows.Add(_dr);
					_tdtblT.AcceptChanges();
				}	
				_tdst.AcceptChanges();
				if(!Directory.Exists(TaskFolder))
				{
					Directory.CreateDirectory(TaskFolder);
				}
				XmlTextWriter _wr=null;
				try
				{
					// Encoding.Unicode writes Details.XML as UTF-16, and each save replaces the
					// file.
					_wr=new XmlTextWriter(DetailsFilePath,System.Text.Encoding.Unicode);
					_tdst.WriteXml(_wr);
					// Failures inside SaveScheduleDetails are logged there and do not make Save
					// return false.
					SaveScheduleDetails(ScheduleDetailsFilePath);
				}
				catch(Exception exp)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase","Save",exp.Message);
					return false;
				}
				finally
				{
					// Runs on the early return false path too, so the file handle is always
					// released.
					if(_wr!=null)
					{
						_wr.Flush();
						_wr.Close();
						_wr=null;
					}
				}
			}
			catch(Exception exp)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase","Save",exp.Message);
				return false;
			}			
			// Errors are logged and reported to callers as false.
			return true;
		}
		/// <summary>
		/// Reads only the first TaskInfo row and leaves the fields untouched when the table is
		/// empty. TaskName is not read back, so _tn keeps its constructor value, and text other
		/// than a boolean in the reimport column makes bool.Parse throw to the caller.
		/// </summary>
		protected void LoadFromTaskInfo()
		{
			if(_tdtblT!=null)
			{
				DataRow TaskInfo=null;
				if(_tdtblT.Rows.Count>0)
				{
					TaskInfo=_tdtblT.Rows[0];
				}
                if (TaskInfo != null)
                {
                    _tt = TaskInfo["TaskType"].ToString();
                    _stn = TaskInfo["SourceTaskName"].ToString();
                    // A Details.XML lacking this attribute yields DBNull, which is read as false.
                    _crtrf = TaskInfo.IsNull("CreatedThroughReimportFeature") ? false : bool.Parse(TaskInfo["CreatedThroughReimportFeature"].ToString());                    
                }
			}
		}
		/// <summary>
		/// With scheduling enabled, the settings object is serialized with XmlSerializer,
		/// truncating an existing file or creating a new one. With scheduling disabled, any
		/// existing file is deleted, so the file exists only for enabled schedules. Errors in
		/// either branch are only logged.
		/// </summary>
		protected void SaveScheduleDetails(string FPath)
		{
			if(_ts.EnableSchedule)
			{
				try
				{
					//Serialize the schedule details to the XML file
					using (FileStream fs = new FileStream(FPath,File.Exists(FPath)?FileMode.Truncate:FileMode.Create))
					{
						XmlSerializer sr =new XmlSerializer(typeof(ScheduleTaskSettings));
						sr.Serialize(fs,_ts);
						fs.Close();
					}
				}
				catch(Exception exp)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase","SerializeScheduleTaskSettings",new object[]{"Creating schedule details",exp.Message});
				}
			}
			else
			{
				//Task should not be scheduled
				try
				{
					if(File.Exists(FPath))
					{
						File.Delete(FPath);
					}
				}
				catch(Exception exp)
				{
					ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase","SerializeScheduleTaskSettings",new object[]{"Deleting schedule details",exp.Message});
				}				
			}
		}
		//static methods
		public static string GetDetailsPath(string tskname)
		{
			// Always looks under AppStorage.abn, never under a task's RootFolder.
			return Path.Combine(AppStorage.abn,tskname)+"\\Details.XML";
		}
        /// <summary>
        /// Mirrors TaskFolder: a custom location holds Details.XML directly, while the default
        /// location defers to the one-argument overload, which adds the task name.
        /// </summary>
        public static string GetDetailsPath(string tskname, string atblocation)
        {
            if (AppStorage.abn != atblocation)
            {
                return Path.Combine(atblocation, "Details.XML");
            }
            return GetDetailsPath(tskname);
        }
		/// <summary>
		/// Builds a per-task path under AppStorage.abo, whereas refresh places TaskHistory.xml
		/// directly in AppStorage.abo or in HistoryFolder.
		/// </summary>
		public static string GetHistoryPath(string tskname)
		{
            return Path.Combine(AppStorage.abo, tskname) + "\\TaskHistory.XML";
		}
		/// <summary>
		/// Recreates both history objects from scratch, so rows in the previous tables are lost; no
		/// file is read here.
		/// </summary>
		private void refresh()
		{
			_ths=new DataSet("TaskHistory");
			_thi=new DataTable("TaskHistory");
			_thi.Columns.Add(new DataColumn("TaskName",typeof(string),"",MappingType.Attribute));
            _thi.Columns.Add(new DataColumn("TaskType", typeof(string), "", MappingType.Attribute));
			_thi.Columns.Add(new DataColumn("StartTime",typeof(DateTime),"",MappingType.Attribute));
			_thi.Columns.Add(new DataColumn("EndTime",typeof(DateTime),"",MappingType.Attribute));
			_thi.Columns.Add(new DataColumn("Remarks",typeof(string),"",MappingType.Attribute));
			_thi.Columns.Add(new DataColumn("DestinationDomainUserName",typeof(string),"",MappingType.Attribute));
			_thi.Columns.Add(new DataColumn("Unlock",typeof(bool),"",MappingType.Attribute));
            _thi.Columns.Add(new DataColumn("Unread", typeof(bool), "", MappingType.Attribute));
			_thi.Columns.Add(new DataColumn("ActivityLogPath",typeof(string),"",MappingType.Attribute));
			// TaskName plus StartTime forms the key, so adding a second row with the same pair
			// throws a ConstraintException.
			_thi.PrimaryKey= new DataColumn[]{_thi.Columns["TaskName"],_thi.Columns["StartTime"]};
            _ths.Tables.Add(_thi);
            // A null or empty HistoryFolder selects AppStorage.abo as the folder for the history
            // file.
            if (string.IsNullOrEmpty(this.HistoryFolder))
            {
                _tf = Path.Combine(AppStorage.abo, @"TaskHistory.xml");
            }
            else
            {
                _tf = Path.Combine(this.HistoryFolder, @"TaskHistory.xml");
            }
		}
		/// <summary>
		/// Needs refresh to have run first, through HistoryFolder or one of the history getters;
		/// otherwise _ths is null and the first line throws. The folder created is AppStorage.abo
		/// plus the task name, while the file is written to _tf, and write errors are logged rather
		/// than reported to the caller.
		/// </summary>
		public void SaveHistory()
		{
			_ths.AcceptChanges();
			if(!Directory.Exists(Path.Combine(AppStorage.abo,this._tn)))
			{
                Directory.CreateDirectory(Path.Combine(AppStorage.abo, this._tn));
			}
			XmlTextWriter _wr=null;
			try
			{
				_wr=new XmlTextWriter(_tf,System.Text.Encoding.Unicode);
				_ths.WriteXml(_wr);
			}
			catch(Exception exp)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskBase","SaveHistory",exp.Message);
			}
			finally
			{
				if(_wr!=null)
				{
					_wr.Flush();
					_wr.Close();
					_wr=null;
				}								
			}
		}
	}
}

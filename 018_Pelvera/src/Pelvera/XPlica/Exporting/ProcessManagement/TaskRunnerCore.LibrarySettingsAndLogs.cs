using System;
using System.IO;
using System.Xml;
using System.Net;
using System.Data;
using System.Text;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Web;

using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.Schema;
using Pelvera.XPlica.Exporting.ListManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	#region [ TaskRunnerCore ]

	/// <summary>
	/// A TaskRunnerCore class is to export a list/library from one location to another.
	/// </summary>
	public partial class TaskRunnerCore : Pelvera.XPlica.Exporting.ProcessManagement.TaskRunnerBase, ITaskRunner
	{
		#region [ Public Property ]
		
		/// <summary>
		/// Gets TaskRunnerEventSource.
		/// </summary>
		public Pelvera.XPlica.Exporting.ProcessManagement.ITaskRunnerEventSource TaskRunnerEventSource
		{
			get
			{
				return this.taskRunnerEventSource;
			}
		}


		/// <summary>
		/// Gets ListItemProcessCountSet.
		/// </summary>
		public Pelvera.XPlica.Exporting.Schema.ExportProcessResult ListItemProcessCountSet
		{
			get
			{
				return this.exportProcessResult;
			}
		}

		#endregion
		
		// The main version's copies of these members are TaskRunnerCore.ActivityTracking's (over its own log writers and fields); when .ActivityTracking is
		// built (MAIN_TASKRUNNERCORE defined in the project), these stay out.
#if !MAIN_TASKRUNNERCORE
		#region [ Internal Method ]

		/// <summary>
		/// Creates the export process log.
		/// </summary>
		/// <param name="activityLogPath">The export process log destination path.</param>
		/// Object returns true if task activity persistance was created, false otherwise.
		public bool CreateTaskActivityPersistance(string activityLogPath)
		{
			// Returns false instead of throwing when any folder or log file cannot be created; the
			// cause goes to the application log only.
			bool createTaskActivityPersistance = false;

			try
			{
				this.activityLogPath = activityLogPath;
				// The log and settings folders sit under the given path. Only the log folder is
				// created here, so the settings folder must already exist before the XML files can
				// be saved.
				this.logFolderPath = activityLogPath + ResourceStrings.azw();
				this.settingsFolderPath = activityLogPath + ResourceStrings.azx();

				if (Directory.Exists(this.logFolderPath) == false)
					Directory.CreateDirectory(this.logFolderPath);

				// An empty configured separator falls back to the built-in default, the same rule
				// every log writer applies.
				string separator = TaskRunnerConfiguration.GetFieldSeparator();
				if (separator == string.Empty)
					separator = ResourceStrings.б();

				// Opened with append set to false, so an existing process log from an earlier run
				// is overwritten. The header columns match, in order, the fields written by
				// WriteProcessLog.
				this.processLogWriter = new StreamWriter(this.logFolderPath + ResourceStrings.azy(), false, Encoding.Unicode);
				this.processLogWriter.WriteLine(ResourceStrings.azz().ToLogField() + separator + ResourceStrings.bfb().ToLogField() + separator +
					ResourceStrings.baa().ToLogField() + separator + ResourceStrings.bab().ToLogField() + separator + ResourceStrings.bac().ToLogField() + separator +
					ResourceStrings.bad().ToLogField() + separator + ResourceStrings.bae().ToLogField() + separator +
					ResourceStrings.baf().ToLogField() + separator + ResourceStrings.bag().ToLogField() + separator +
					ResourceStrings.bah().ToLogField() + separator + ResourceStrings.bai().ToLogField() + separator +
					ResourceStrings.baj().ToLogField() + separator + ResourceStrings.vr().ToLogField() + separator + ResourceStrings.bak().ToLogField());
				this.processLogWriter.Flush();

				// The status log gets the same header as the process log because WriteStatusLog
				// writes the same fields. It receives only the error rows.
				this.statusLogWriter = new StreamWriter(this.logFolderPath + ResourceStrings.bal(), false, Encoding.Unicode);
				this.statusLogWriter.WriteLine(ResourceStrings.azz().ToLogField() + separator + ResourceStrings.bfb().ToLogField() + separator +
					ResourceStrings.baa().ToLogField() + separator + ResourceStrings.bab().ToLogField() + separator + ResourceStrings.bac().ToLogField() + separator +
					ResourceStrings.bad().ToLogField() + separator + ResourceStrings.bae().ToLogField() + separator +
					ResourceStrings.baf().ToLogField() + separator + ResourceStrings.bag().ToLogField() + separator +
					ResourceStrings.bah().ToLogField() + separator + ResourceStrings.bai().ToLogField() + separator +
					ResourceStrings.baj().ToLogField() + separator + ResourceStrings.vr().ToLogField() + separator + ResourceStrings.bak().ToLogField());
				this.statusLogWriter.Flush();
				
				this.listItemLogWriter = new StreamWriter(this.logFolderPath + ResourceStrings.bam(), false, Encoding.Unicode);
				// The item log header is deferred because its columns come from the first exported
				// row's table, which is not known yet.
				this.isListItemLogHeaderPending = true;
				this.listItemLogWriter.Flush();


				createTaskActivityPersistance = true;
			}
			catch(Exception exp)
			{
				createTaskActivityPersistance = false;
				LogManager.GetLogger().WriteToLog(ResourceStrings.ban(), ResourceStrings.bao(), exp.Message);
			}

			return createTaskActivityPersistance;
		}

		/// <summary>
		/// Close the export process log.
		/// </summary>
		/// Object returns true if task activity persistance was closed, false otherwise.
		public bool CloseTaskActivityPersistance()
		{
			// Precondition: CreateTaskActivityPersistance and InitializeExportResult must both
			// have run. Every writer and table is dereferenced without a null check, so calling
			// this twice throws.
			this.processLogWriter.Flush();
			this.processLogWriter.Close();
			this.processLogWriter.Dispose();
			this.processLogWriter = null;

			this.statusLogWriter.Flush();
			this.statusLogWriter.Close();
			this.statusLogWriter.Dispose();
			this.statusLogWriter = null;

			this.listItemLogWriter.Flush();
			this.listItemLogWriter.Close();
			this.listItemLogWriter.Dispose();
			this.listItemLogWriter = null;

			this.listProcessStatisticsRow = null;

			this.listProcessStatistics.Dispose();
			this.listProcessStatistics = null;

			this.exportProcessResult.Dispose();
			this.exportProcessResult = null;
			
			return true;
		}

		/// <summary>
		/// Returns boolean value that indicate whether continued export can happen or not
		/// </summary>
		public bool CanContinueExport
		{
			get
			{
				// Export stops only after a long run of identical errors.
				// CalculateContinueExportCount sets the count to 0 on the first occurrence of a
				// code, so false is first returned on the 1001st consecutive occurrence of the
				// same code.
				if((this.continueExportErrorCode == this.errorNo))
				{
					if(this.continueExportCount >= 1000)
					{
						return false;
					}
					else
					{
						return true;
					}
					
				}
				else
					return true;
			}
		}

		/// <summary>
		/// Increments continue export count
		/// </summary>
		public void CalculateContinueExportCount()
		{
			// Only -700, -702, -703 and -704 can accumulate a repeat count. Any other code,
			// including -701 and the -5 used for field events, restarts the count at 0 under that
			// code, so it never stops the export.
			switch(this.errorNo)
			{
				case -704:
				case -703:
				case -702:
				case -700:
					if((this.continueExportErrorCode == this.errorNo))
					{
						this.continueExportCount += 1;
					}
					else
					{
						this.continueExportCount = 0;
						this.continueExportErrorCode = this.errorNo;
					}
				break;
				
				case -701:
				default:
					this.continueExportCount = 0;
					this.continueExportErrorCode = this.errorNo;
				break;
			}
		}

		/// <summary>
		/// Gets whether the task was cancelled.
		/// </summary>
		public bool IsTaskCancelled
		{
			get
			{
				return this.isTaskCancelled;
			}
		}

		/// <summary>
		/// Gets or sets the maximum process index.
		/// </summary>
		public double ProcessIndexMax
		{
			get
			{
				return this.processIndexMax;
			}
			set
			{
				this.processIndexMax = value;
			}
		}

		/// <summary>
		/// Gets or sets the process index and updates the current progress percentage.
		/// </summary>
		public double ProcessIndex
		{
			get
			{
				return this.processIndex;
			}
			set
			{
				// The raw index is stored even when it is out of range; only the percentage is
				// clamped.
				this.processIndex = value;
				try
				{
					// A zero maximum, a negative index or an index past the maximum reports 100
					// rather than dividing by zero or going over 100.
					if(this.ProcessIndex >= 0 && this.ProcessIndex <= this.ProcessIndexMax && this.ProcessIndexMax > 0)
					{
						// Rounded to two decimals before scaling, so the percentage moves in whole
						// steps. Example: 37 of 120 gives 0.3083, rounded to 0.31, which becomes
						// 31.
						this.currentProgress = (int)(Math.Round(this.ProcessIndex / this.ProcessIndexMax, 2) * 100);
					}
					else
					{
						this.currentProgress = 100;
					}
				}
				catch(Exception)
				{
					// Any failure while computing falls back to 0 so the setter never throws.
					this.currentProgress = 0;
				}
			}
		}
		
		#endregion
#endif

		#region [ Private Method ]

		#region [ Persistence ]

		/// <summary>
		/// Writes into the export process log.
		/// </summary>
		private void WriteProcessLog()
		{
			try
			{
				string separator = TaskRunnerConfiguration.GetFieldSeparator();
				if(separator == string.Empty)
					separator = ResourceStrings.б();
				
				if(this.processLogWriter != null)
				{
					this.processLogWriter.WriteLine(ResourceStrings.azt(), new object[] { separator, this.eventTime.ToLogField(), this.taskStartTime.ToLogField(),
						this.sourceUrl.ToLogField(), this.sourceTitle.ToLogField(), this.sourceItemUrl.ToLogField(), this.sourceItemTitle.ToLogField(),
						this.destinationUrl.ToLogField(), this.destinationTitle.ToLogField(), this.destinationItemUrl.ToLogField(), this.destinationItemTitle.ToLogField(),
						this.activityType.ToLogField(), this.errorNo.ToLogField(), this.errorMessage.ToLogField(), this.remarks.ToLogField() });
					this.processLogWriter.Flush();

					// An entry counts as an error if its number is negative or it carries a
					// message. Such an entry is also copied to the status log, updates the task
					// details and advances the repeat-error count used by CanContinueExport.
					if(this.errorNo < 0 || this.errorMessage != string.Empty)
					{
						this.errorCount++;
						this.taskErrorCount++;
						this.WriteStatusLog();
						this.UpdateTaskProcessDetails();
						this.CalculateContinueExportCount();
					}

					// Every process log entry also rewrites the statistics and their XML file,
					// with the result kept at Incomplete while work is in progress.
					this.exportResult = ExportResult.Incomplete;
					this.remarks = ResourceStrings.auc();
					this.UpdateListProcessStatistics();
					// The remarks and message are cleared after being written so they do not carry
					// over into the next entry, which may set only some of the fields.
					this.remarks = string.Empty;
					this.errorMessage = string.Empty;
				}
			}
			catch(Exception exp)
			{
				LogManager.GetLogger().WriteToLog(ResourceStrings.ayp(), ResourceStrings.azv(), exp.Message);
			}
		}

		/// <summary>
		/// Writes into the export status log.
		/// </summary>
		private void WriteStatusLog()
		{
			try
			{
				string separator = TaskRunnerConfiguration.GetFieldSeparator();
				if(separator == string.Empty)
					separator = ResourceStrings.б();
				
				if(this.statusLogWriter != null)
				{
					this.statusLogWriter.WriteLine(ResourceStrings.azt(), new object[] { separator, this.eventTime.ToLogField(), this.taskStartTime.ToLogField(),
						this.sourceUrl.ToLogField(), this.sourceTitle.ToLogField(), this.sourceItemUrl.ToLogField(), this.sourceItemTitle.ToLogField(),
						this.destinationUrl.ToLogField(), this.destinationTitle.ToLogField(), this.destinationItemUrl.ToLogField(), this.destinationItemTitle.ToLogField(),
						this.activityType.ToLogField(), this.errorNo.ToLogField(), this.errorMessage.ToLogField(), this.remarks.ToLogField() });
					
					this.statusLogWriter.Flush();
				}
			}
			catch(Exception exp)
			{
				LogManager.GetLogger().WriteToLog(ResourceStrings.ayp(), ResourceStrings.azu(), exp.Message);
			}
		}

		
		/// <summary>
		/// Writes into the list items export log.
		/// </summary>
		private void WriteListItemLog(DataRow row, string eventName)
		{
			try
			{
				string separator = TaskRunnerConfiguration.GetFieldSeparator();
				if(separator == string.Empty)
					separator = ResourceStrings.б();

				if(this.listItemLogWriter != null && row != null)
				{
					// The header is taken from the columns of the first row logged. Later rows are
					// written column by column from their own table, so rows from a table with a
					// different layout will not line up with the header.
					if(this.isListItemLogHeaderPending == true)
					{
						foreach(DataColumn dataColumn in row.Table.Columns)
						{
							this.listItemLogWriter.Write(dataColumn.ColumnName.ToLogField() + separator);
						}
						this.listItemLogWriter.WriteLine(ResourceStrings.vr().ToLogField());

						this.isListItemLogHeaderPending = false;
					}

					foreach(DataColumn dataColumn in row.Table.Columns)
					{
						this.listItemLogWriter.Write(row[dataColumn].ToLogField() + separator);
					}
					// The event name is written as the last column, matching the extra header
					// column written after the data columns.
					this.listItemLogWriter.WriteLine(eventName.ToLogField());

					this.listItemLogWriter.Flush();
				}
			}
			catch(Exception exp)
			{
				LogManager.GetLogger().WriteToLog(ResourceStrings.ayp(), ResourceStrings.azs(), exp.Message);
			}
		}
		#endregion

		/// <summary>
		/// Initializes activity flow status and message.
		/// </summary>
		private void InitializeActivityStatus()
		{
			this.listsToBeExportedCount = 0;
			this.listItemsToBeExportedCount = 0;
			this.exportedListCount = 0;
			this.exportedItemCount = 0;

			this.exportedFolderCount = 0;
			this.exportedFileCount = 0;

			this.skippedItemCount = 0;
			this.failedItemCount = 0;

			this.warningCount = 0;
			this.listInaccessibleCount = 0;

			this.errorCount = 0;
			this.exceptionCount = 0;

			this.exportResult = ExportResult.Incomplete;

			errorMessage = "";
			remarks = "";
			eventTime = DateTime.Now;
		}

		/// <summary>
		/// Sends progress change notification.
		/// </summary>
		private void ReportProgress()
		{
			string message="";
			try
			{
				if(this.isNeedCompoundProgress == true)
				{
					// Combines finished lists with the share of the current list. Example: with a
					// ratio of 25 per list, 1 list done and the current list at 50% of 4 lists, 25
					// + 50/4 = 37.5, which is reported as 37.
					this.compoundProgress = (this.completedListCount * this.listProgressRatio) + (currentProgress / (double)this.totalListCount);
				}

				// The message sent to listeners is the source URL; the destination URL is passed
				// separately.
				message = this.sourceUrl;

				this.taskRunnerEventSource.OnTaskRunnerProgressChange(this.taskName, message, this.destinationUrl, this.currentProgress, (int)this.compoundProgress);
				
			}
			catch(Exception se)
			{
				LogManager.GetLogger().WriteToLog(ResourceStrings.aaq(), ResourceStrings.azr(), se.Message);
			}
		}
		#endregion

		#region [ Library Settings ]

		/// <summary>
		/// Gets the Library settings.
		/// </summary>
		public Pelvera.XPlica.Exporting.Schema.LibrarySettings LibrarySettingsSet
		{
			get
			{
				return this.librarySettings;
			}
		}

		/// <summary>
		/// Initializes the Library settings.
		/// </summary>
		private void InitializeLibrarySettings()
		{
			// The table fields cache the tables of this new settings set, so they must be
			// refreshed whenever the settings object is replaced.
			this.librarySettings = new LibrarySettings();
			this.exportLibraryPair = this.librarySettings.ExportLibraryPair;
			this.library = this.librarySettings.Library;
			this.associatedField = this.librarySettings.AssociatedField;
			this.contentType = this.librarySettings.ContentType;
			this.libraryColumn = this.librarySettings.LibraryColumn;
			this.externalContentType = this.librarySettings.ExternalContentType;
		}

		/// <summary>
		/// Adds the exported choice values to the choice fields of the destination list.
		/// </summary>
		/// <param name="inpTaskSettings">Task settings holding the destination list and its choice fields</param>
		/// <param name="inpCredential">Destination site credential</param>
		private void UpdateChoiceFields(TaskSettings inpTaskSettings, ICredentials inpCredential)
		{
			Lists choiceFieldUpdate = null;
			XmlDocument xmlDoc = null;
			XmlNode node = null;

			try
			{
				// No web service call is made when no choice fields were collected.
				if(inpTaskSettings.ChoiceFields.Keys.Count > 0)
				{
					choiceFieldUpdate = new Pelvera.XPlica.Exporting.ListManagement.Lists();
					choiceFieldUpdate.Url = inpTaskSettings.DestinationList.GetSite().GetUrl() +
						ResourceStrings.azc();
					choiceFieldUpdate.Credentials = inpCredential;

					xmlDoc = new XmlDocument();
					node = xmlDoc.CreateNode(XmlNodeType.Element,ResourceStrings.azd(),"");

					StringBuilder sbChoiceFields = new StringBuilder();

					int num = 1;
					System.Xml.XmlElement currentField;
					System.Xml.XmlElement defaultElement;
					
					foreach(ListField listField in inpTaskSettings.ChoiceFields.Keys)
					{
						// Keys that are not choice fields are skipped, so the list update is sent
						// only if at least one choice field produced markup.
						if(listField.IsChoiceField())
						{
							StringCollection choiceValueCollection = inpTaskSettings.ChoiceFields[listField];

							// Each field gets its own sequentially numbered entry, starting at 1,
							// within the single batch sent below.
							sbChoiceFields.Append(ResourceStrings.aze() + num++ + ResourceStrings.azf());

							currentField = listField.GetSchemaXml();

							sbChoiceFields.Append(ResourceStrings.azg());
							// All attributes of the field's current schema are copied so the
							// update redefines the field with its existing settings plus the
							// exported choices.
							foreach(XmlAttribute attr in currentField.Attributes)
							{
								sbChoiceFields.Append(attr.Name + ResourceStrings.ajt() + attr.Value.ToXmlAttributeValue() + ResourceStrings.acx());
							}
							sbChoiceFields.Append(ResourceStrings.ajv());

							sbChoiceFields.Append(ResourceStrings.azh());
							foreach(string choiceValue in choiceValueCollection)
							{
								// Choice values and the default are HTML-encoded because they are
								// placed inside XML markup built as a string.
								sbChoiceFields.Append(ResourceStrings.azi() + HttpUtility.HtmlEncode(choiceValue) + ResourceStrings.azj());
							}
							sbChoiceFields.Append(ResourceStrings.azk());
							
							//default choice
							defaultElement = currentField[ResourceStrings.azl()];
						
							// A default choice is written only when the existing schema has one.
							if(defaultElement != null)
							{
								sbChoiceFields.Append(ResourceStrings.azm() + HttpUtility.HtmlEncode(defaultElement.InnerText) + ResourceStrings.azn());
							}	

							sbChoiceFields.Append(ResourceStrings.azo());
							sbChoiceFields.Append(ResourceStrings.azp());
						}
					}

					if(sbChoiceFields.Length > 0)
					{
						node.InnerXml = sbChoiceFields.ToString();
						// The list version is passed along with the list ID so the update targets
						// the version that was read.
						choiceFieldUpdate.UpdateList(inpTaskSettings.DestinationList.GetId().ToString(),null,null,node,null,inpTaskSettings.DestinationList.GetVersion().ToString());
					}
				}
			}

			catch(System.Web.Services.Protocols.SoapException objSoapException)
			{
				// For SOAP faults the detail node's text is logged, since it carries the server's
				// error text. Failures are logged and never rethrown, so the export continues
				// without the choice values.
				LogManager.GetLogger().WriteToLog(ResourceStrings.aaq(), ResourceStrings.azq(), objSoapException.Detail != null ? objSoapException.Detail.InnerText : objSoapException.Message);
			}
			catch(Exception objException)
			{
				LogManager.GetLogger().WriteToLog(ResourceStrings.aaq(), ResourceStrings.azq(), objException.Message);
			}
			finally
			{
				if(choiceFieldUpdate != null)
				{
					choiceFieldUpdate.Dispose();
					choiceFieldUpdate = null;
				}
				xmlDoc = null;
				node = null;
			}
		}

		/// <summary>
		/// Logs a field event between the source and the destination.
		/// </summary>
		private void LogFieldEvent(string sourceUrl, string destinationUrl, string fieldName, string eventMessage)
		{
			// -5 is negative, so WriteProcessLog always counts a field event as an error and also
			// writes it to the status log.
			this.errorNo = -5;
			this.eventTime = DateTime.Now;
			this.activityType = ResourceStrings.ach();
			this.sourceUrl = sourceUrl;
			this.sourceTitle = sourceUrl;
			this.sourceItemUrl = "";
			this.sourceItemTitle = "";

			this.destinationUrl = destinationUrl;
			this.destinationTitle = destinationUrl;
			this.destinationItemUrl = "";
			this.destinationItemTitle = "";

			this.errorMessage = "";
			// An empty message means the default field text is used, filled with the field name.
			if(eventMessage == string.Empty)
			{
				this.remarks = string.Format(ResourceStrings.azb(), fieldName);
			}
			else
			{
				this.remarks = eventMessage;
			}
			this.WriteProcessLog();
		}

		/// <summary>
		/// Inserts data in library settings.
		/// </summary>
		private void PersistLibraryPair(SharePointList inpSourceLibrary, SharePointList inpDestinationList)
		{
			Pelvera.XPlica.Exporting.Schema.LibrarySettings.ExportLibraryPairRow exportLibraryPairRow = null;
			try
			{
				// Looks up by the composite key of source URL and destination URL, so the field
				// mapping for a pair is recorded only the first time the pair is seen.
				exportLibraryPairRow = this.exportLibraryPair.Rows.Find(new object[]{inpSourceLibrary.GetUrl(), inpDestinationList.GetUrl()}) as Pelvera.XPlica.Exporting.Schema.LibrarySettings.ExportLibraryPairRow;
				if(exportLibraryPairRow == null)
				{
					exportLibraryPairRow = this.exportLibraryPair.AddExportLibraryPairRow(inpSourceLibrary.GetUrl(),inpDestinationList.GetUrl(),this.remarks);
					this.AddLibrary(inpSourceLibrary);
					this.AddLibrary(inpDestinationList);
							
					//Associated fields
					foreach(ListField inpSourceField in this.insertedListItems.SourceLibraryMetadataColumns.Keys)
					{
						try
						{
							LibraryMetadataColumn inpDestinationField = this.insertedListItems.SourceLibraryMetadataColumns[inpSourceField];
							// A source field without a destination column is still recorded, but
							// as unmapped with empty internal name and type, after logging a field
							// event.
							if(inpSourceField != null)
							{
								this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow,inpDestinationField.DisplayName,inpDestinationField.ColumnType,inpSourceField.GetInternalName(),inpSourceField.GetFieldType(),true,inpSourceField.IsRequired(),0);
							}
							else
							{
								this.LogFieldEvent(inpSourceLibrary.GetUrl(),inpDestinationList.GetUrl(),inpDestinationField.DisplayName,"");
								this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow,inpDestinationField.DisplayName,inpDestinationField.ColumnType,"","",false,false,0);
							}
							
						}
						catch(Exception objException)
						{
							LogManager.GetLogger().WriteToLog(ResourceStrings.aaq(), ResourceStrings.ayu(), ResourceStrings.bfa(), objException.Message);
						}
						finally
						{
							// Changes are committed even after a failed row so one bad field does
							// not leave the table with pending changes.
							this.associatedField.AcceptChanges();
						}
					}
					
					foreach(KeyValuePair<ListField,ListField> entryColumn in this.insertedListItems.SourceListAssociatedFields)
					{					
						// Only unmatched source fields are recorded here; matched ones are not
						// recorded in this loop.
						if(entryColumn.Value == null)
						{
							if(entryColumn.Key != null)
							{
								this.LogFieldEvent(inpSourceLibrary.GetUrl(),inpDestinationList.GetUrl(),entryColumn.Key.GetDisplayName(),"");

								this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow,entryColumn.Key.GetDisplayName(),entryColumn.Key.GetFieldType(),"","",false,false,0);
							}
						}
					}
					 
					foreach(string fieldName in this.insertedListItems.SourceListUnavailableFields)
					{
						this.LogFieldEvent(inpSourceLibrary.GetUrl(),inpDestinationList.GetUrl(),fieldName,string.Format(ResourceStrings.ayv(),fieldName));
						this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow,fieldName,ResourceStrings.ayw(),"","",false,false,0);
					}

					foreach(string fieldName in this.insertedListItems.SourceListSystemFields)
					{
						this.LogFieldEvent(inpSourceLibrary.GetUrl(),inpDestinationList.GetUrl(),fieldName,string.Format(ResourceStrings.ayx(),fieldName));
						this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow,fieldName,ResourceStrings.ayy(),"","",false,false,0);
					}
					
					if(this.insertedListItems.SourceListUnavailableViews.Count > 0)
					{
						foreach(string viewId in this.insertedListItems.SourceListUnavailableViews)
						{
							this.LogFieldEvent(inpSourceLibrary.GetUrl(),inpDestinationList.GetUrl(),viewId,string.Format(ResourceStrings.ayz(),viewId));
						}
					}

					foreach(DataColumn externalCT in this.insertedListItems.ExternalSourceAssociatedFields.Keys)
					{
						ListField externalField = null;
						try
						{
							externalField = this.insertedListItems.ExternalSourceAssociatedFields[externalCT];
							if(externalField != null)
							{
								// The last argument marks the row as coming from an external
								// source (1) rather than a list field (0).
								this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow,externalCT.ColumnName,ResourceStrings.aza(),externalField.GetInternalName(),externalField.GetFieldType(),true,externalField.IsRequired(),1);
							}
							else
							{
								// These three column names are skipped without a log entry or a
								// mapping row; the comparison ignores case.
								if((string.Compare(ResourceStrings.acz(),externalCT.ColumnName,true,System.Globalization.CultureInfo.InvariantCulture) == 0) ||						
									(string.Compare(ResourceStrings.ada(),externalCT.ColumnName,true,System.Globalization.CultureInfo.InvariantCulture) == 0) || 
									(string.Compare(ResourceStrings.adb(),externalCT.ColumnName,true,System.Globalization.CultureInfo.InvariantCulture) == 0))
								{
									continue;
								}

								// Columns already listed as associated external columns are
								// recorded without also logging a field event.
								if(!this.insertedListItems.ExternalSourceAssociatedColumns.Contains(externalCT))
								{
									this.LogFieldEvent(inpSourceLibrary.GetUrl(),inpDestinationList.GetUrl(),externalCT.ColumnName,"");
								}
								
								this.associatedField.AddAssociatedFieldRow(exportLibraryPairRow,externalCT.ColumnName,ResourceStrings.aza(),"","",false,false,1);
							}							
						}
						catch(Exception objException)
						{
							LogManager.GetLogger().WriteToLog(ResourceStrings.aaq(), ResourceStrings.ayu(), objException.Message);
						}
						finally
						{
							this.associatedField.AcceptChanges();
						}
					}
				}

				//Export status
				if(exportLibraryPairRow != null)
				{
					// The remarks are refreshed on every call, even for a pair that already
					// exists.
					exportLibraryPairRow.Remarks = this.remarks;
					exportLibraryPairRow.AcceptChanges();
					
					//UsedContentTypes
					foreach(KeyValuePair<string,ContentTypeSource> entry in this.insertedListItems.UsedContentTypes)
					{
						// Content type rows are added on every call for this pair, not only the
						// first time.
						this.externalContentType.AddExternalContentTypeRow(exportLibraryPairRow,entry.Key,(int)entry.Value);
					}
					this.externalContentType.AcceptChanges();
				}
			}
			catch(Exception exp)
			{
				LogManager.GetLogger().WriteToLog(ResourceStrings.aaq(), ResourceStrings.ayu(), exp.Message);
			}
			finally
			{
				// Runs even after a failure so the pair table never keeps uncommitted rows.
				this.exportLibraryPair.AcceptChanges();
				exportLibraryPairRow = null;
			}
		}

		/// <summary>
		/// Inserts data in library settings.
		/// </summary>
		private void AddLibrary(SharePointList inpLibrary)
		{
			Pelvera.XPlica.Exporting.Schema.LibrarySettings.LibraryRow libraryRow = null;
			try
			{
				// Each library is stored once per URL; a repeated URL keeps its first description.
				libraryRow = this.library.Rows.Find(new object[]{inpLibrary.GetUrl()}) as Pelvera.XPlica.Exporting.Schema.LibrarySettings.LibraryRow;
				if(libraryRow == null)
				{
					libraryRow = this.library.AddLibraryRow(inpLibrary.GetUrl(),inpLibrary.GetTitle(),inpLibrary.GetListType(),inpLibrary.GetBaseType(),inpLibrary.GetTemplate(),"");
					//contentTypes
					bool isDefaultContentType = true;
					foreach(ListContentType ct in inpLibrary.GetContentTypes())
					{
						this.contentType.AddContentTypeRow(libraryRow,ct.Name,isDefaultContentType);
						isDefaultContentType =false;
					}
					//Metadata
					foreach(ListField metadataColumn in inpLibrary.GetFields())
					{
						// Only custom fields are stored as library columns.
						if(metadataColumn.IsCustomField())
						{
							this.libraryColumn.AddLibraryColumnRow(libraryRow,
								metadataColumn.GetInternalName(),
								metadataColumn.GetFieldType(),
								true,
								metadataColumn.IsRequired()
								);
						}
					}

				}
			}
			catch(Exception exp)
			{
				LogManager.GetLogger().WriteToLog(ResourceStrings.aaq(), ResourceStrings.ayu(), inpLibrary.GetUrl(), exp.Message);
			}
			finally
			{
				this.library.AcceptChanges();
				this.contentType.AcceptChanges();
				libraryRow = null;
			}
		}

		/// <summary>
		/// Persist the library settings.
		/// </summary>
		private void SaveLibrarySettings()
		{
			XmlTextWriter xmlTxtWriter = null ;
			try
			{
				// Overwrites the settings XML with the whole data set each time; the settings
				// folder must already exist.
				xmlTxtWriter = new XmlTextWriter(this.settingsFolderPath + ResourceStrings.ays(), Encoding.Unicode);			
				this.librarySettings.WriteXml(xmlTxtWriter);
			}
			catch(Exception exp)
			{
				LogManager.GetLogger().WriteToLog(ResourceStrings.ayp(), ResourceStrings.ayt(), exp.Message);
			}
			finally
			{
				if(xmlTxtWriter != null)
				{
					xmlTxtWriter.Flush();
					xmlTxtWriter.Close();
					xmlTxtWriter = null;
				}
			}
		}

		#endregion

		#region [ Export Result ]
		/// <summary>
		/// Initializes Export Result.
		/// </summary>
		private void InitializeExportResult()
		{
			this.exportProcessResult = new Pelvera.XPlica.Exporting.Schema.ExportProcessResult();
			this.taskProcessDetails = this.exportProcessResult.TaskProcessDetails;
			this.listProcessStatistics = this.exportProcessResult.ListProcessStatistics;
		}

		/// <summary>
		/// Inserts data in activity status detail table.
		/// </summary>
		private void UpdateTaskProcessDetails()
		{
			try
			{	
				// A single task details row is kept and overwritten in place after the first call.
				if(this.taskProcessDetailsRow == null)
				{
					this.taskProcessDetailsRow = this.taskProcessDetails.AddTaskProcessDetailsRow(this.taskProcessTime,this.taskProcessMessage,this.processedItemCount,this.taskErrorCount,this.taskTargetName,this.taskStatusMessage);
				}
				else
				{
					this.taskProcessDetailsRow.ItemArray = new object[] {this.taskProcessTime,this.taskProcessMessage,this.processedItemCount,this.taskErrorCount,this.taskTargetName,this.taskStatusMessage};
				}

				this.taskProcessDetails.AcceptChanges();
			}
			catch(Exception exp)
			{
				LogManager.GetLogger().WriteToLog(ResourceStrings.abz(), ResourceStrings.ayr(), exp.Message);
			}
		}

		/// <summary>
		/// Inserts data in list process statistics table and persists the export result.
		/// </summary>
		private void UpdateListProcessStatistics()
		{
			string sourceList = string.Empty;
			

			try
			{
				if(this.externalSourceListSettings != null)
				{
					sourceList = this.externalSourceListSettings.GetUrl();
				}
				else
				{
					sourceList = "";
				}
				
				// A new statistics row starts whenever the source list URL changes, compared
				// without regard to case; otherwise the current row is overwritten. Returning to
				// an earlier list therefore adds another row.
				if(	(this.listProcessStatisticsRow == null) ||
					(string.Compare(sourceList,this.previousSourceList,true) != 0)
					)
				{
					// The start time is stored as text when the row is created; the counts stored
					// as doubles are cast to int here.
					this.listProcessStatisticsRow = this.listProcessStatistics.AddListProcessStatisticsRow(this.taskStartTime.ToString(),this.sourceUrl,this.destinationUrl,sourceList,(int)this.listsToBeExportedCount,(int)this.listItemsToBeExportedCount,this.exportedListCount,this.exportedItemCount,this.exportedFolderCount,this.exportedFileCount,this.skippedItemCount,this.failedItemCount,this.listInaccessibleCount,this.warningCount,this.exceptionCount,this.versionCount,this.attachmentCount,this.noExceptionCount,this.errorCount,this.exportStatus,this.remarks,(int)this.exportResult);
					this.previousSourceUrl = this.sourceUrl;
					this.previousSourceList = sourceList;
				}
				else
				{
					this.listProcessStatisticsRow.ItemArray = new object[] {this.taskStartTime,this.sourceUrl,this.destinationUrl,sourceList,this.listsToBeExportedCount,this.listItemsToBeExportedCount,this.exportedListCount,this.exportedItemCount,this.exportedFolderCount,this.exportedFileCount,this.skippedItemCount,this.failedItemCount,this.listInaccessibleCount,this.warningCount,this.exceptionCount,this.versionCount,this.attachmentCount,this.noExceptionCount,this.errorCount,this.exportStatus,this.remarks,this.exportResult};
				}


				this.listProcessStatistics.AcceptChanges();
				
				System.Xml.XmlTextWriter xmlTxtWriter = null ;

				try
				{
					// The whole export result is rewritten to XML after every update, so the file
					// always reflects the latest counts. A write failure is logged without undoing
					// the statistics change.
					xmlTxtWriter = new XmlTextWriter(this.settingsFolderPath + ResourceStrings.ayo(), Encoding.Unicode);			
					this.exportProcessResult.WriteXml(xmlTxtWriter);
				}
				catch(Exception exp)
				{
					LogManager.GetLogger().WriteToLog(ResourceStrings.ayp(), ResourceStrings.ayq(), exp.Message);
				}
				finally
				{
					if(xmlTxtWriter != null)
					{
						xmlTxtWriter.Flush();
						xmlTxtWriter.Close();
						xmlTxtWriter = null;
					}
				}				
			}
			catch(Exception exp)
			{
				LogManager.GetLogger().WriteToLog(ResourceStrings.abz(), ResourceStrings.ayq(), exp.Message);
			} 
		}
		#endregion
	}
	#endregion
}//end namespace

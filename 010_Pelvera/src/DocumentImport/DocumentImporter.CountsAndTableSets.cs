/*
 * Records the progress and results of an import run and saves them as files. Four writers each
 * format one delimited line of quoted values, and each picks a delimiter the same way: the one
 * from importOptions, or a resource default when that is empty. The constructor builds two
 * DataSets. logDataSet holds libraries, their column matches and their options, linked by nested
 * relations. eo holds one summary row and per-library tracking rows. ExecuteImport resets the
 * counters, writes and saves those rows, and then starts the logs. Almost every method catches its
 * own exceptions and logs them, so one failure does not stop the run.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using System.Text;
using System.Web;
using System.Web.Services.Protocols;
using System.Xml;
using Pelvera.Dockit.Importing.ListManagement;
using Pelvera.Dockit.Importing.ProcessManagement;
using BdcFields;
using Logging;
using Evaluation;

namespace DocumentImport
{
	public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
		#region    Methods
		
		#region    Private Methods

		/// <summary>
		/// Writes one data row to ec: each column value quoted by sfiqp and followed by the
		/// separator, with the quoted remarks as the last field on the line. Nothing is written
		/// when ec or row is null. The flush after each row writes the line out at once, so the
		/// file is current even if the run stops. An exception is logged, and part of a line may
		/// already be written.
		/// </summary>
		private void WriteRowToCsv(DataRow row, string remarks)
		{
			try
			{
				// The same fallback appears in all four writers, so an empty delimiter setting
				// never joins the fields with nothing between them.
				string separator = importOptions.GetListDelimiter();
				if (separator == string.Empty)
				{
					separator = Resources.ResourceStrings.ayv();
				}
				if (ec != null && row != null)
				{
					// The header comes from the row's own table columns and is written once.
					// Clearing en means later rows, even from other tables, get no new header.
					if (en)
					{
						foreach (DataColumn column in row.Table.Columns)
						{							
							ec.Write(ListValueSplitter.CsvFormatter.sfiqp(column.ColumnName) + separator);					        
						}
						ec.WriteLine(ListValueSplitter.CsvFormatter.sfiqp(Resources.ResourceStrings.aqm()));
						en = false;
					}
					foreach (DataColumn column in row.Table.Columns)
					{
						ec.Write(ListValueSplitter.CsvFormatter.sfiqp(row[column]) + separator);
					}
					ec.WriteLine(ListValueSplitter.CsvFormatter.sfiqp(remarks));
					ec.Flush();
				}
			}
			catch (Exception ex)
			{                
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.cfb(), Resources.ResourceStrings.chm(), ex.Message);
			}
		}

		/// <summary>
		/// Writes one line to ee when it is set. The separator and six quoted values are passed as
		/// format arguments to the resource format string. The value fe is written unchanged here,
		/// unlike in WriteSummaryLog.
		/// </summary>
		private void WriteLogEntry(string item, string remarks)
		{
			try
			{
				string separator = importOptions.GetListDelimiter();
				if (separator == string.Empty)
				{
					separator = Resources.ResourceStrings.ayv();
				}
				if (ee != null)
				{
					ee.WriteLine(Resources.ResourceStrings.chg(), separator, ListValueSplitter.CsvFormatter.sfiqp(fc), ListValueSplitter.CsvFormatter.sfiqp(eu), ListValueSplitter.CsvFormatter.sfiqp(item), ListValueSplitter.CsvFormatter.sfiqp(remarks), ListValueSplitter.CsvFormatter.sfiqp(fe), ListValueSplitter.CsvFormatter.sfiqp(OOkLy));
					ee.Flush();
				}
			}
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.cfb(), Resources.ResourceStrings.chl(), ex.Message);
			}
		}

		/// <summary>
		/// Writes one line to ed with the separator and nine quoted values. fe has every occurrence
		/// of the chj resource string removed first. If fe is null, Replace throws, and the
		/// exception is logged with no line written.
		/// </summary>
		private void WriteSummaryLog()
		{
			try
			{
				string separator = importOptions.GetListDelimiter();
				if (separator == string.Empty)
				{
					separator = Resources.ResourceStrings.ayv();
				}
				if (ed != null)
				{
					ed.WriteLine(Resources.ResourceStrings.chi(), separator, ListValueSplitter.CsvFormatter.sfiqp(fc), ListValueSplitter.CsvFormatter.sfiqp(eu), ListValueSplitter.CsvFormatter.sfiqp(XPmaEZ), ListValueSplitter.CsvFormatter.sfiqp(currentPath) ,ListValueSplitter.CsvFormatter.sfiqp(fe.Replace(Resources.ResourceStrings.chj(),"")), ListValueSplitter.CsvFormatter.sfiqp(fd), ListValueSplitter.CsvFormatter.sfiqp(ResultNumber), ListValueSplitter.CsvFormatter.sfiqp(ResultRemarks), ListValueSplitter.CsvFormatter.sfiqp(fb));
					ed.Flush();
				}
			}
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.cfb(), Resources.ResourceStrings.chk(), ex.Message);
			}
		}

		/// <summary>
		/// Uses the same format string as WriteLogEntry, with a different set of six values, and
		/// writes to ef.
		/// </summary>
		private void WriteProgressLog()
		{
			try
			{
				string separator = importOptions.GetListDelimiter();
				if (separator == string.Empty)
				{
					separator = Resources.ResourceStrings.ayv();
				}
				if (ef != null)
				{
					ef.WriteLine(Resources.ResourceStrings.chg(), separator, ListValueSplitter.CsvFormatter.sfiqp(fc), ListValueSplitter.CsvFormatter.sfiqp(eu), ListValueSplitter.CsvFormatter.sfiqp(XPmaEZ), ListValueSplitter.CsvFormatter.sfiqp(currentPath),ListValueSplitter.CsvFormatter.sfiqp(ff), ListValueSplitter.CsvFormatter.sfiqp(OluFdZ));
					ef.Flush();
				}
			}
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.cfb(), Resources.ResourceStrings.chh(), ex.Message);
			}
		}

		/// <summary>
		/// Zeroes the size totals and item counters, sets fo back to Incomplete and clears both
		/// remark strings. ExecuteImport calls it before saving any rows, so the first saved state
		/// holds zeros. fc gets the current local time, and the log writers later put it out as
		/// their first value.
		/// </summary>
		private void ResetCounters()
		{
			totalSize = 0.0;
			fh = 0.0;
			lastLoggedSize = 0.0;
			handledItemCount = 0;
			fi = 0;
			fj = 0;
			NNjy9 = 0;
			fk = 0;
			fl = 0;
			fm = 0;
			overwrittenCount = 0;
			failedCount = 0;
			fo = ExportResult.Incomplete;

			ResultRemarks = "";
			fb = "";
            
			fc = DateTime.Now;
		}

		/// <summary>
		/// Sends a status update through _eventSource. Its last argument is the computed value
		/// truncated to int, so 8.5 in the existing example becomes 8. Failures are logged and
		/// never reach the caller.
		/// </summary>
		private void RecordElapsedTime()
		{
			double elapsed = 0.0;            
            
			try
			{
                // Both operands are converted to double so the division keeps its fraction, e.g.
                // percentPerStep=2, fp=3, currentStepPercent=5, fq=2 gives 6 + 2.5 = 8.5. With fq at zero, double
                // division yields infinity or NaN instead of throwing.
                elapsed = percentPerStep * fp + System.Convert.ToDouble(currentStepPercent) / System.Convert.ToDouble(fq);

				string dateFormat;
				// Unless ZLQ3L equals the resource string, the second argument passed on is
				// XPmaEZ; otherwise it is the configured AppConfig2.DateFormats.dbf value.
				if (ZLQ3L != Resources.ResourceStrings.ª())
				{
					dateFormat = XPmaEZ;
				}
				else
				{
					dateFormat = AppConfig2.DateFormats.dbf;
				}
				_eventSource.OnTaskRunnerStatusUpdate(ez, dateFormat, currentPath, currentStepPercent, (int)elapsed);
			}
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.chf(), ex.Message);
			}
		}
		#endregion

		#endregion
		
		#region    Properties
		
		#region    Public Properties

		/// <summary>
		/// Returns the live logDataSet instance built by CreateDataTables, so callers also see rows
		/// that AddLibraryEntry adds later.
		/// </summary>
		public DataSet ResultSet
		{
			get
			{
				return logDataSet;
			}
		}
		#endregion

		#endregion

		/// <summary>
		/// Builds three tables: libraries keyed on one name column, column matches and options.
		/// Both child tables link to the library key through a Hidden column. Attribute mapping
		/// makes WriteXml write values as XML attributes, and the nested relations put child rows
		/// inside their library element. A Hidden column is left out of the XML, because the
		/// nesting already shows the link.
		/// </summary>
		private void CreateDataTables()
		{
			logDataSet = new DataSet(Resources.ResourceStrings.cgs());
			libraryTable = new DataTable(Resources.ResourceStrings.cgt());
			libraryTable.Columns.Add(new DataColumn(Resources.ResourceStrings.avu(), typeof(string), "", MappingType.Attribute));
			libraryTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cgu(), typeof(bool), "", MappingType.Attribute));
			libraryTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cgv(), typeof(bool), "", MappingType.Attribute));
			libraryTable.Columns.Add(new DataColumn(Resources.ResourceStrings.awk(), typeof(bool), "", MappingType.Attribute));
			libraryTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cgw(), typeof(bool), "", MappingType.Attribute));
			libraryTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cgx(), typeof(string), "", MappingType.Attribute));
			libraryTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cgy(), typeof(string), "", MappingType.Attribute));
			logColumnTable = new DataTable(Resources.ResourceStrings.cgz());
			logColumnTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cha(), typeof(string), "", MappingType.Hidden));
			logColumnTable.Columns.Add(new DataColumn(Resources.ResourceStrings.avu(), typeof(string), "", MappingType.Attribute));
			logColumnTable.Columns.Add(new DataColumn(Resources.ResourceStrings.aza(), typeof(string), "", MappingType.Attribute));
			logColumnTable.Columns.Add(new DataColumn(Resources.ResourceStrings.chb(), typeof(bool), "", MappingType.Attribute));
			logColumnTable.Columns.Add(new DataColumn(Resources.ResourceStrings.bmy(), typeof(bool), "", MappingType.Attribute));
			lOsF0Z = new DataTable(Resources.ResourceStrings.bes());
			lOsF0Z.Columns.Add(new DataColumn(Resources.ResourceStrings.cha(), typeof(string), "", MappingType.Hidden));
			lOsF0Z.Columns.Add(new DataColumn(Resources.ResourceStrings.avu(), typeof(string), "", MappingType.Attribute));
			lOsF0Z.Columns.Add(new DataColumn(Resources.ResourceStrings.chc(), typeof(bool), "", MappingType.Attribute));

			// The tables must be in the DataSet before relations between them are added;
			// Relations.Add throws for tables outside the set.
			logDataSet.Tables.Add(libraryTable);
			logDataSet.Tables.Add(logColumnTable);
			logDataSet.Tables.Add(lOsF0Z);

			// Rows.Find in AddLibraryEntry depends on this key; without a primary key, Find
			// throws.
			libraryTable.PrimaryKey = new DataColumn[] { libraryTable.Columns[Resources.ResourceStrings.avu()] };
			// Passing true creates constraints, so each child row's hidden key must match an
			// existing library row. That is why AddLibraryEntry adds the library row before its
			// children.
			DataRelation dr1 = new DataRelation(Resources.ResourceStrings.chd(), libraryTable.Columns[Resources.ResourceStrings.avu()], logColumnTable.Columns[Resources.ResourceStrings.cha()], true);
			dr1.Nested = true;
			DataRelation dr2 = new DataRelation(Resources.ResourceStrings.che(), libraryTable.Columns[Resources.ResourceStrings.avu()], lOsF0Z.Columns[Resources.ResourceStrings.cha()], true);
			dr2.Nested = true;
			logDataSet.Relations.Add(dr1);
			logDataSet.Relations.Add(dr2);
		}

		/// <summary>
		/// Sends one UpdateList call to the Lists SOAP service with the values collected in
		/// ColumnRegistry.dbw. The call is made only for fields that append new values. Errors from
		/// the service are logged with the SOAP detail text when there is one. The finally block
		/// disposes the client in every case, including when no call was made.
		/// </summary>
		private void PushListUpdates()
		{
			Lists listsService = null;
            XmlDocument document = null;
            XmlNode updatesNode = null;

			try
			{
				if (ColumnRegistry.dbw.Count > 0)
				{
					listsService = new Lists();
					// The service URL is the site URL plus a fixed resource suffix, and the site's
					// authenticator then applies its credentials to the SOAP client on top of bo.
					listsService.Url = ColumnRegistry.GxUdFZ.Site.SiteUrl + Resources.ResourceStrings.ғ();
					listsService.Credentials = bo;
					ColumnRegistry.GxUdFZ.Site.Authenticator.ApplyAuthToSoapClient(listsService);
					document = new XmlDocument();
					updatesNode = document.CreateNode(XmlNodeType.Element, Resources.ResourceStrings.avv(), "");                     
					StringBuilder builder = new StringBuilder();
					int methodId = 1;
					// Each appending field adds one fragment with its own number. It copies the
					// attributes of the field's element as quoted values, lists each collected
					// value, and adds the description text when the element has one.
					foreach (BdcField field in ColumnRegistry.dbw.Keys)
					{
						if (field.AppendsNewValues)
						{                            
							StringCollection values = ColumnRegistry.dbw[field];
							// methodId goes up only for appending fields. With fields A (appends),
							// B (does not) and C (appends), A gets 1 and C gets 2.
							builder.Append(String.Concat(Resources.ResourceStrings.cgg(), methodId++, Resources.ResourceStrings.cgh()));
							XmlElement element = field.Element;
							builder.Append(Resources.ResourceStrings.cgi());

							foreach (XmlAttribute attribute in element.Attributes)
							{
								builder.Append(String.Concat(attribute.Name, Resources.ResourceStrings.Є(), ListValueSplitter.CsvFormatter.Quotes(attribute.Value), Resources.ResourceStrings.Ө()));
							}

							builder.Append(Resources.ResourceStrings.bnu());
							builder.Append(Resources.ResourceStrings.cgj());
							foreach (string value in values)
							{
								// HtmlEncode escapes markup characters in values such as "a<b", so
								// they stay text when the builder contents are parsed as InnerXml.
								builder.Append(String.Concat(Resources.ResourceStrings.cgk(), HttpUtility.HtmlEncode(value), Resources.ResourceStrings.cgl()));
							}

							builder.Append(Resources.ResourceStrings.cgm());
							XmlNode descriptionNode = element[Resources.ResourceStrings.bpf()];
							if (descriptionNode != null)
							{
								builder.Append(String.Concat(Resources.ResourceStrings.cgn(), HttpUtility.HtmlEncode(descriptionNode.InnerText), Resources.ResourceStrings.cgo()));
							}
							builder.Append(Resources.ResourceStrings.cgp());
							builder.Append(Resources.ResourceStrings.cgq());
						}						
					}
					// An empty builder means no field appended values, so no request is sent. If
					// the built text is not well-formed, setting InnerXml throws, and the general
					// catch logs it.
					if (builder.Length > 0)
                    {
                        updatesNode.InnerXml = builder.ToString();
						listsService.UpdateList(ColumnRegistry.GxUdFZ.deq, null, null, updatesNode, null, ColumnRegistry.GxUdFZ.VCnvV);
                    }
				}
			}
			catch (SoapException soapEx)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cgr(), soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message);
			}
			catch (Exception ex)
			{
                LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cgr(), ex.Message);
			}
            finally
            {
                if (listsService != null)
                {
                    listsService.Dispose();
                    listsService = null;                    
                }                
                document = null;
                updatesNode = null;
            }
        }

		/// <summary>
		/// Adds a library and its details only the first time a ListTitle is seen; later calls with
		/// the same title change nothing. Each column in ColumnRegistry.dbv gets one row. A matched
		/// field stores its Kind, true and IsEnabled. A null field stores an empty kind and two
		/// false flags, and it also logs an unmatched-column activity.
		/// </summary>
		private void AddLibraryEntry(LibraryInfo library)
		{
			try
			{
				DataRow existingRow = libraryTable.Rows.Find(library.ListTitle);
                if (existingRow == null)
                {
                    // Values are positional and must follow the column order set in
                    // CreateDataTables: title, four bools, then two strings.
                    libraryTable.Rows.Add(library.ListTitle, library.Fs2nrZ, library.qCZj4Z, library.des, library.mocWeZ, ColumnRegistry.dby, ColumnRegistry.dbz);

                    foreach (DataColumn column in ColumnRegistry.dbv.Keys)
                    {
                        BdcField field=null;
                        // A failure on one column is logged here, so the rest of the columns are
                        // still recorded.
                        try
                        {
                            field = ColumnRegistry.dbv[column];
                            if (field != null)
                            {
                                logColumnTable.Rows.Add(library.ListTitle, column.ColumnName, field.Kind, true, field.IsEnabled);
                            }
                            else
                            {
                                logColumnTable.Rows.Add(library.ListTitle, column.ColumnName, "", false, false);
                                LogLibraryActivity(TaskLibraryActivityType.LibraryColumnUnMatch, library.ListTitle, column.ColumnName);
                            }
                        }
                        catch (Exception ex)
                        {
                            LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cgf(), ex.Message);
                        }
                    }

                    bool isFirst = true;

                    // Only the first option is flagged. Options A, B and C get true, false and
                    // false.
                    foreach (FieldOption option in library.cGsf7Z)
                    {
                        lOsF0Z.Rows.Add(library.ListTitle, option.Name, isFirst);
                        isFirst = false;
                    }

                    // AcceptChanges marks the new rows Unchanged, so they hold no pending changes.
                    libraryTable.AcceptChanges();
                    logColumnTable.AcceptChanges();
                    lOsF0Z.AcceptChanges();

					existingRow = null;
				}
			}
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cgf(), ex.Message);
			}
		}

		/// <summary>
		/// Writes logDataSet as UTF-16 XML to bm plus a resource suffix. The finally block flushes
		/// and closes the writer even if WriteXml fails. SaveDataSet runs afterwards whether or not
		/// the XML write succeeded.
		/// </summary>
		private void SaveResultXml()
		{
			XmlTextWriter writer = null;
			try
			{
				writer = new XmlTextWriter(bm + Resources.ResourceStrings.cgd(), System.Text.Encoding.Unicode);
				logDataSet.WriteXml(writer);
			}
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.cfb(), Resources.ResourceStrings.cge(), ex.Message);
			}
			finally
			{
				if (writer != null)
				{
					writer.Flush();
					writer.Close();
					writer = null;
				}
			}
			SaveDataSet();
		}

        /// <summary>
        /// Counts files under folderPath by adding to the field ew rather than to a local value,
        /// and returns the running total. The recursive calls ignore their return values because
        /// they add to ew directly. ew is never reset here, so repeated calls keep adding to the
        /// earlier total. A soft cancel returns the total reached so far.
        /// </summary>
        int CountFilesRecursively(string folderPath, bool isSubfolder)
        {
            string[] files = null;
			string[] directories = null;
			if (IsTaskSoftCancelSignaled)
            {
                return ew;
            }
			try
			{
				// If the listing fails, files stays null and this folder adds nothing, but its
				// subfolders are still visited.
				files = Directory.GetFiles(folderPath);
			}
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cev(), ex.Message);
			}

			if (IsTaskSoftCancelSignaled)
            {
                return ew;
            }
			try
			{
				directories = Directory.GetDirectories(folderPath);
			}
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cew(), ex.Message);
			}

			// wlNm4Z ends the count before this folder is counted. Qoere skips this folder's files
			// but still allows recursion, and fARw7 stops before recursion.
			if (AppConfig2.ExportFlags.wlNm4Z)
            {
                return ew;                                           
            }
            else if (!AppConfig2.ExportFlags.Qoere)
            {
                if (files != null)
                {
					try
					{
						int skippedCount = 0;
						foreach (string file in files)
						{
							if (IsTaskSoftCancelSignaled)
							{
								break;
							}
							if (IsSystemFile(file))
							{
								skippedCount++;
							}
						}
						// Ten files with two system files among them add 8 to ew.
						ew += files.Length - skippedCount;
					}
					catch (Exception ex)
					{
						LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cex(), ex.Message);
					}
					finally
					{
						files = null;
					}
				}
            }
            
            if (AppConfig2.ExportFlags.fARw7)
            {
                return ew;
            }
			else if (directories != null)
			{
				try
				{
					// System directories are left out entirely. A failing subfolder is logged, and
					// the loop moves on to the next one.
					foreach (string directory in directories)
					{
						if (IsTaskSoftCancelSignaled)
						{
							break;
						}
						if (!IsSystemDirectory(directory))
						{
							try
							{
								CountFilesRecursively(directory, true);
							}
							catch (Exception ex)
							{
								LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cey(), ex.Message);
							}
						}
					}
				}
				catch (Exception ex)
				{
					LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cez(), ex.Message);
				}
				finally
				{
					directories = null;
				}
			}

            return ew;
        }

		/// <summary>
		/// Sets a large number of fields to their defaults. The string fields get empty text or
		/// resource defaults, and several of the DateTime fields get the current time or MinValue.
		/// u8iPj is first cleared and then set to extraValue. The table builders must run before
		/// any method that reads libraryTable, ep or trackTable. BuildDataSchema runs after them,
		/// and the fully built instance is then passed to ay.aoc.
		/// </summary>
		public DocumentImporter(string name, string source, string target, System.Net.ICredentials credentials, bool optionA, bool optionB, string extraValue) : base(name, source, target, credentials)
		{
			BdKAqZ = -1;

			cl = new DataSet();
			
			AMjZSZ = true;
			createdDate = DateTime.Now;
			da = DateTime.Now;
			FdfXU = DateTime.Now;
			qPBhn = DateTime.Now;
			db = DateTime.Now;
			gIw0WZ = DateTime.Now;
			createdDateUtc = DateTime.MinValue;
			dc = DateTime.MinValue;
			dd = DateTime.MinValue;
			de = DateTime.MinValue;
			df = Resources.ResourceStrings.Щ();
			dg = Resources.ResourceStrings.Щ();
			eKgRG = string.Empty;
			dh = string.Empty;
			y0wycZ = string.Empty;
			di = string.Empty;
			dj = Resources.ResourceStrings.Щ();
			dk = Resources.ResourceStrings.Щ();
			dl = string.Empty;
			modifiedByAccount = string.Empty;
			dm = string.Empty;
			dn = string.Empty;
			dp = "";
			MetadataValidationMessage = "";
			dq = "";
			dr = "";
			ds = "";
			du = Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType.Pending;
			dv = "";
			approvalStatusError = "";
			dw = string.Empty;
			dy = new DomainContext();

			_eventSource = new ImportTimer();
			TBRI1Z = string.Empty;
			et = string.Empty;
			
			fs = "";
			
			fieldsTable = new DataTable();
			fv = new DataTable();
			F0Iah = new DataTable();
			GX4LWZ = string.Empty;
			IivfM = string.Empty;
			fz = string.Empty;
			gd = new Dictionary<string, string>();
			gf = new List<DataColumn>();
			gg = new List<DataColumn>();
			gh = new List<DataColumn>();
			gi = new List<DataColumn>();
			databasePath = string.Empty;
            metadataFileStatus = "";
            go = "";
			da4So = Resources.ResourceStrings.byj();
			gp = Resources.ResourceStrings.byj();
			TU2Eb = MoveProcessResult.NotSpecified;
			gq = Resources.ResourceStrings.byj();
			gs = string.Empty;
			u8iPj = "";
			
			gv = 15;
			
			gx = 15;
			
			hf = "";
			hg = "";
			
			hj = FolderOption.UpdateTopFolderOnly;
			_isTaskValidationRun = optionA;
			bOaGt = optionB;
			u8iPj = extraValue;

            importOptions = new ImportOptions();
            
            CreateDataTables();
			CreateLogTables();
			
			BuildDataSchema();

			ay.aoc(this);
		}

		/// <summary>
		/// Overrides the base hook and does no work in it.
		/// </summary>
		internal override void OnBeforeRun()
		{
		}

		#region    Private Methods

		/// <summary>
		/// Resets taskErrorCount and the counters before UpsertSummaryRow and SaveStateRow, so the
		/// first saved summary and tracking rows hold zeros and the new fc time. The detail and
		/// warning logs then start in taskLogFolder, and the method always returns true.
		/// </summary>
		internal override bool ExecuteImport()
		{
			taskErrorCount = 0;

			ResetCounters();
			UpsertSummaryRow();
			SaveStateRow();
			
			cTivtZ(taskLogFolder);
			StartDetailLog(taskLogFolder);
			StartWarningLog(taskLogFolder);
			
			return true;
		}

		/// <summary>
		/// Builds eo with two tables: ep, an eight-column summary, and trackTable, a
		/// seventeen-column tracking table. UpsertSummaryRow and SaveStateRow fill them by
		/// position, so adding or moving a column here means changing their value lists too.
		/// </summary>
		private void CreateLogTables()
		{
			eo = new DataSet(Resources.ResourceStrings.cff());
			ep = new DataTable(Resources.ResourceStrings.cfg());
			ep.Columns.Add(new DataColumn(Resources.ResourceStrings.cfh(), typeof(bool), "", MappingType.Attribute));
			ep.Columns.Add(new DataColumn(Resources.ResourceStrings.cfi(), typeof(int), "", MappingType.Attribute));
			ep.Columns.Add(new DataColumn(Resources.ResourceStrings.cfj(), typeof(string), "", MappingType.Attribute));
			ep.Columns.Add(new DataColumn(Resources.ResourceStrings.cfk(), typeof(string), "", MappingType.Attribute));
			ep.Columns.Add(new DataColumn(Resources.ResourceStrings.cfl(), typeof(bool), "", MappingType.Attribute));
			ep.Columns.Add(new DataColumn(Resources.ResourceStrings.cfm(), typeof(string), "", MappingType.Attribute));
			ep.Columns.Add(new DataColumn(Resources.ResourceStrings.cfn(), typeof(string), "", MappingType.Attribute));
			ep.Columns.Add(new DataColumn(Resources.ResourceStrings.cfo(), typeof(MoveProcessResult), "", MappingType.Attribute));			
						
			trackTable = new DataTable(Resources.ResourceStrings.cfp());
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.aqh(), typeof(string), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.biy(), typeof(string), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.biz(), typeof(string), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cfq(), typeof(string), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cfr(), typeof(double), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cfs(), typeof(double), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cft(), typeof(int), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cfu(), typeof(int), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cfv(), typeof(int), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cfw(), typeof(int), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cfx(), typeof(int), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cfy(), typeof(int), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cfz(), typeof(int), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cga(), typeof(int), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cgb(), typeof(int), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.aqm(), typeof(string), "", MappingType.Attribute));
			trackTable.Columns.Add(new DataColumn(Resources.ResourceStrings.cgc(), typeof(int), "", MappingType.Attribute));
			eo.Tables.Add(ep);
			eo.Tables.Add(trackTable);
		}

		/// <summary>
		/// The first call adds the row and keeps it in eq. Later calls overwrite that row's
		/// ItemArray, so ep keeps a single row. The eight values must follow ep's column order; a
		/// type mismatch is logged, not thrown.
		/// </summary>
		private void UpsertSummaryRow()
		{
			try
			{
				if (eq == null)
				{
                    eq = ep.Rows.Add(gn, taskErrorCount, go, metadataFileStatus, m5nbDZ, da4So, gp, TU2Eb);
				}
				else
				{
					eq.ItemArray = new object[] { gn, taskErrorCount, go, metadataFileStatus, m5nbDZ, da4So, gp, TU2Eb };
				}

				ep.AcceptChanges();
			}
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cfe(), ex.Message);
			}
		}

		/// <summary>
		/// Adds a tracking row when none exists yet or when the library name changes, comparing
		/// without regard to case. Otherwise it overwrites the current row. Moving from library A
		/// to B adds a row, while a change from B to b only updates it. Every call then writes all
		/// of eo to bm plus a resource suffix.
		/// </summary>
		private void SaveStateRow()
		{
			string libraryName = string.Empty;
			try
			{
				// With no libraryIdentity, the empty name is compared against et, and that empty
				// name is what is stored.
				if (libraryIdentity != null)
				{
					libraryName = libraryIdentity.deu;
				}
				else
				{
					libraryName="";
				}

				if (ZKG82Z == null || string.Compare(libraryName, et, true) != 0)
				{
					// Seventeen values in the same order as the seventeen columns of trackTable. A
					// mismatch fails the add and is logged below.
					ZKG82Z = trackTable.Rows.Add(eu, XPmaEZ, currentPath, libraryName, totalSize, fh, handledItemCount, fi, fj, NNjy9, fk, fl, overwrittenCount, fm, failedCount, fb,fo);
					TBRI1Z = XPmaEZ;
					et = libraryName;
				}
				else
				{
                    ZKG82Z.ItemArray = new object[] { eu, XPmaEZ, currentPath, libraryName, totalSize, fh, handledItemCount, fi, fj, NNjy9, fk, fl, overwrittenCount, fm, failedCount, fb,fo};
				}

				trackTable.AcceptChanges();

				XmlTextWriter writer = null;
				try
				{
					writer = new XmlTextWriter(bm + Resources.ResourceStrings.cfa(), System.Text.Encoding.Unicode);
					eo.WriteXml(writer);
				}
				catch (Exception ex)
				{
					LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.cfb(), Resources.ResourceStrings.cfc(), ex.Message);
				}
				finally
				{
					if (writer != null)
					{
						writer.Flush();
						writer.Close();
						writer = null;
					}
				}
			}
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cfc(), ex.Message);
			}
		}

        /// <summary>
        /// Writes eo to the same file as SaveStateRow without changing any rows. The inner catch
        /// handles errors from creating the writer and from WriteXml, so the outer catch sees only
        /// exceptions thrown by Flush or Close in the finally block.
        /// </summary>
        private void SaveTableSet()
		{
			XmlTextWriter writer = null;
			try
            {
				try
				{
					writer = new XmlTextWriter(bm + Resources.ResourceStrings.cfa(), System.Text.Encoding.Unicode);
					eo.WriteXml(writer);
				}
				catch (Exception ex)
				{
					LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.cfb(), Resources.ResourceStrings.cfc(), ex.Message);
				}
				finally
				{
					if (writer != null)
					{
						writer.Flush();
						writer.Close();
						writer = null;
					}
				}
            }
			catch (Exception ex)
			{
				LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cfd(), ex.Message);
			}
		}
		#endregion
}
}

/*
 * Imports items into a remote site and records each outcome as an ItemInfo passed to
 * WriteEntryLine. ImportItem creates a document set or folder for a folder entry. ImportFile
 * places a file, first finding a free name when CreateNewFile is chosen. ImportFolder resolves a
 * path to a file or folder and hands it to ProcessEntry, which prepares the item and calls
 * FinishImport to apply metadata. ImportItem, ImportFile and ProcessEntry all pass a CallContext
 * to SaveFile first and import only when the returned request has ShowProgress set. When
 * _isTaskValidationRun is set they log and count instead of changing the target. Item metadata
 * comes from GetDataRowValues, and most failures are caught and written to the error log rather
 * than thrown.
 */
using System.ComponentModel;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System;
using Pelvera.DocKIT;
using Microsoft.SharePoint.Client;
using System.Linq;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.SharePoint.Remoting;
using Pelvera.Dockit.Importing.ProcessManagement;
namespace App.Importing
{
	public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, __nd696e69bc17857f94b8e2375.IImportStatus, IFolderImporter
	{
		/// <summary>
		/// Copies the response into a new CallContext and runs it through SaveFile. In a validation
		/// run it only counts and logs. Otherwise it creates a document set or folder when the
		/// target is missing, picks the log tag and priority, may apply NTFS permissions, calls jg
		/// and writes the entry. It returns isImported: false when SaveFile withholds ShowProgress
		/// or when creation fails, and true for every validation run that gets past SaveFile.
		/// </summary>
		private bool ImportItem(ResponseState response)
		{
			bool isImported = false;
			bool isCompleted = false;
			bool isProcessed = false;
			// Set only after a document set was created. Later it selects the bpi() tag and lets a
			// completed run write its log line.
			bool isUnderLimitLevel = false;
			// Taken from response.IsSuccess. When true, the folder is created at startImportPath
			// directly, skipping AddDefaultProperties and the content-type check.
			bool isFirstLevelAtEndReached = false;
			// Taken from response.HasBody. It must be true for the document-set branch and for
			// keeping a bpe() content type id as the folder path.
			bool isLimitExists = false;
			string startImportPath = string.Empty;
			string errorText = string.Empty;
			UIUpdateState updateStateAtStart = UIUpdateState.Migration;
			string rootName = string.Empty;
			string parentPath = string.Empty;
			string webRelativeUrl = string.Empty;
			SyncRequest retCtxObject = null;
			RemoteSiteModel.ContentTypeId fileSystemInfo = null;
			RemoteSiteModel.FileIdentity spIdentity = null;
			RemoteSiteModel.ContentItem spTargetItem = null;
			RemoteSiteModel.ContentItem spOptionsItem = null;
			ItemInfo logInfo = null;
			CallContext sPCtxObject = null;
			Dictionary<string, object> parentProps = null;
			int folderLibIDAsFlId = 0;
			try
			{
				// The response fields are copied onto a fresh context because SaveFile takes a
				// CallContext. The isAsync instance setting is carried over as well.
				sPCtxObject = new CallContext();
				parentPath = response.Title;
				webRelativeUrl = response.Message;
				parentProps = response.Headers;
				folderLibIDAsFlId = response.StatusCode;
				spIdentity = response.Body;
				spOptionsItem = response.Options;
				spTargetItem = response.Request;
				isCompleted = response.IsComplete;
				isLimitExists = response.HasBody;
				isFirstLevelAtEndReached = response.IsSuccess;
				sPCtxObject.Title = parentPath;
				sPCtxObject.Target = webRelativeUrl;
				sPCtxObject.Parameters = parentProps;
				sPCtxObject.Count = folderLibIDAsFlId;
				sPCtxObject.Request = spTargetItem;
				sPCtxObject.Options = spOptionsItem;
				sPCtxObject.IsAsync = isAsync;
				retCtxObject = SaveFile(sPCtxObject);
				logInfo = retCtxObject.Result;
				// Without ShowProgress nothing below runs and the method returns false. No log
				// line is written in that case.
				if (retCtxObject.ShowProgress)
				{
					// A validation run makes no remote change. An existing, not completed target
					// goes to ProcessFileItem and is logged at priority 20. A missing target is
					// counted through CountFailedItem and logged at priority 1. Either way
					// progress is reported and the method returns true.
					if (_isTaskValidationRun)
					{
						if (spTargetItem.ObjectExists())
						{
							if (!isCompleted)
							{
								ProcessFileItem(folderLibIDAsFlId, spIdentity.GetFullUrl(), "", "", "");
								logInfo.Tag = Export.Data.ImportMessages.cya();
								logInfo.Priority = 20;
								WriteEntryLine(logInfo);
							}
						}
						else
						{
							logInfo.Priority = 1;
							CountFailedItem(folderLibIDAsFlId, spIdentity.GetFullUrl(), isCompleted);
							WriteEntryLine(logInfo);
						}
						ReportProgress(Export.Data.ImportMessages.bpa(), folderLibIDAsFlId, Pelvera.Dockit.Importing.ProcessManagement.UIUpdateState.Migration);
						return true;
					}
					try
					{
						// The first source field is cast to ContentTypeId. An empty Sources array
						// or a value of another type throws, and the catch below turns that into
						// isImported false.
						fileSystemInfo = (RemoteSiteModel.ContentTypeId) retCtxObject.Sources[0].FieldValue;
						Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bpc(), Export.Data.ImportMessages.bpd());
						if (!spTargetItem.ObjectExists())
						{
							// A document set is attempted only when all of these hold: the content
							// type id starts with bpe(), eq is set with cwg true, and
							// isLimitExists is true. Every other case falls to folder creation.
							if (fileSystemInfo != null && fileSystemInfo.Id.StartsWith(Export.Data.ImportMessages.bpe(), StringComparison.InvariantCultureIgnoreCase) && eq != null && eq.cwg && isLimitExists != false)
							{
								try
								{
									// eq.aha is used only when eq.cwf is set and the server family
									// is Hosted. Any other server uses CreateRemoteDocumentSet
									// with the content type id.
									if (eq != null && eq.cwf && fa.GetObjectVersion().GetServerFamily() == SPVersionFamily.Hosted)
									{
										isImported = eq.aha(spTargetItem.__nd8854e557838932bfe799d76().RelativeUrl, fileSystemInfo.Id, spTargetItem.RpBinZ(), true);
									}
									else
									{
										isImported = spTargetItem.CreateRemoteDocumentSet(fileSystemInfo.Id);
									}
								}
								catch (Exception docSetError)
								{
									// A failed document set keeps its message in the log category.
									// isUnderLimitLevel stays false.
									isImported = false;
									logInfo.Category = docSetError.Message;
								}
								if (isImported)
								{
									isUnderLimitLevel = true;
								}
							}
							else
							{
								try
								{
									// Picks the folder path. An id starting with bpf() is used as
									// it stands, unless it also starts with bpe() while
									// isLimitExists is false; then bpf() is used. A null id, or
									// one without the bpf() prefix, also gets bpf(). Example: an
									// id with the bpf() but not the bpe() prefix gives
									// startImportPath equal to that id.
									if (fileSystemInfo != null && fileSystemInfo.Id.StartsWith(Export.Data.ImportMessages.bpf(), StringComparison.InvariantCultureIgnoreCase))
									{
										if (fileSystemInfo.Id.StartsWith(Export.Data.ImportMessages.bpe(), StringComparison.InvariantCultureIgnoreCase))
										{
											if (isLimitExists)
											{
												startImportPath = fileSystemInfo.Id;
											}
											else
											{
												startImportPath = Export.Data.ImportMessages.bpf();
											}
										}
										else
										{
											startImportPath = fileSystemInfo.Id;
										}
									}
									else
									{
										startImportPath = Export.Data.ImportMessages.bpf();
									}
									if (isFirstLevelAtEndReached)
									{
										try
										{
											isImported = spTargetItem.CreateRemoteFolder(startImportPath);
										}
										catch (Exception levelError)
										{
											isImported = false;
											logInfo.Category = levelError.Message;
										}
									}
									else
									{
										// AddDefaultProperties runs only when the web's
										// RequestManager.xFLKoZ() value, cast to int, is 2 or
										// more.
										if ((int) spIdentity.GetWeb().RequestManager.xFLKoZ() >= 2)
										{
											spTargetItem.AddDefaultProperties();
										}
										// startImportPath is used only for a known id without the
										// bpe() prefix. A null content type, or a bpe() one that
										// missed the document-set branch, is created with bpf()
										// instead.
										if (fileSystemInfo != null && !fileSystemInfo.Id.StartsWith(Export.Data.ImportMessages.bpe(), StringComparison.InvariantCultureIgnoreCase))
										{
											try
											{
												isImported = spTargetItem.CreateRemoteFolder(startImportPath);
												logInfo.Label = string.Empty;
												logInfo.Category = string.Empty;
											}
											catch (Exception pathError)
											{
												isImported = false;
												logInfo.Category = pathError.Message;
											}
										}
										else
										{
											try
											{
												isImported = spTargetItem.CreateRemoteFolder(Export.Data.ImportMessages.bpf());
												logInfo.Label = string.Empty;
												logInfo.Category = string.Empty;
											}
											catch (Exception rootError)
											{
												isImported = false;
												logInfo.Category = rootError.Message;
											}
										}
									}
									// Reached even when an inner CreateRemoteFolder call failed,
									// because those failures are caught inside. isProcessed can
									// then be true while isImported is false.
									isProcessed = true;
								}
								catch (Exception folderError)
								{
									isImported = false;
									Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bpc(), new object[]
									{
										Export.Data.ImportMessages.bpg(),
										folderError.Message
									});
								}
							}
							// Runs after a successful creation: the item is passed to
							// CountFailedItem and the folder count in the usage statistics is
							// raised and saved. A statistics failure is only logged and does not
							// undo the import.
							if (isImported)
							{
								CountFailedItem(folderLibIDAsFlId, spIdentity.GetFullUrl(), isCompleted);
								isProcessed = true;
								try
								{
									Pelvera.Windows.Application.Usage.ProductStatisticsManager.IncrementFolderCount(Address, Method, dh);
									Pelvera.Windows.Application.Usage.ProductStatisticsManager.Save();
								}
								catch (Exception statisticsError)
								{
									Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bpc(), new object[]
									{
										Export.Data.ImportMessages.bph(),
										statisticsError.Message
									});
								}
							}
							// _isNewFolderCreated becomes true if either flag is set. It is written before the
							// call to le and the progress report that follow.
							_isNewFolderCreated = isProcessed ? true : isUnderLimitLevel;
							le(spTargetItem.GetFullUrl(), parentPath, fv, fu);
							ReportProgress(Export.Data.ImportMessages.bpb(), 0L, updateStateAtStart);
						}
						else
						{
							// An existing target counts as imported without any creation, and
							// isProcessed and isUnderLimitLevel stay false. Example: an existing
							// target whose id lacks the bpe() prefix ends in the cya() tag at
							// priority 20.
							isImported = true;
							if (!isCompleted)
							{
								ProcessFileItem(folderLibIDAsFlId, spIdentity.GetFullUrl(), "", "", "");
							}
							ReportProgress(Export.Data.ImportMessages.bpb(), 0L, updateStateAtStart);
						}
					}
					catch (Exception importError)
					{
						// Any failure in this block, including the cast of the first source, lands
						// here. The message is kept in errorText so the failure branch below can
						// put it in the log category.
						isImported = false;
						errorText = importError.Message;
						Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bpc(), errorText);
					}
					if (isImported)
					{
						// Chooses the tag. A bpe() content type with isLimitExists gets bpi() at
						// priority 1 if a document set was created, otherwise bpj() at priority
						// 20. Else isProcessed gives bhh() at priority 1, and an untouched
						// existing target gives cya() at priority 20.
						if (fileSystemInfo != null && fileSystemInfo.Id.StartsWith(Export.Data.ImportMessages.bpe(), StringComparison.InvariantCultureIgnoreCase) && isLimitExists != false)
						{
							if (isUnderLimitLevel)
							{
								logInfo.Tag = Export.Data.ImportMessages.bpi();
								logInfo.Priority = 1;
							}
							else
							{
								logInfo.Tag = Export.Data.ImportMessages.bpj();
								logInfo.Category = string.Empty;
								logInfo.Label = string.Empty;
								logInfo.Priority = 20;
							}
						}
						else if (isProcessed)
						{
							logInfo.Tag = Export.Data.ImportMessages.bhh();
							logInfo.Priority = 1;
						}
						else
						{
							logInfo.Tag = Export.Data.ImportMessages.cya();
							logInfo.Category = string.Empty;
							logInfo.Label = string.Empty;
							logInfo.Priority = 20;
						}
						// Runs only under the AssignFromMapping option. When cv is set and the run
						// is not completed, RXeRw takes the target's relative URL for a redirect
						// response. The name returned by ApplyNtfsPermissions is then appended to
						// the label. When cv is not set, a fixed message around Path is appended
						// instead.
						if (DEYUb == Pelvera.DocKIT.NTFSMappingOptions.AssignFromMapping)
						{
							if (cv)
							{
								if (!isCompleted)
								{
									if (response.IsRedirect)
									{
										RXeRw = spTargetItem.RelativeUrl;
									}
									rootName = ApplyNtfsPermissions(spTargetItem, parentPath);
									if (!string.IsNullOrEmpty(rootName))
									{
										logInfo.Label = CombinePath(logInfo.Label, rootName);
									}
								}
							}
							else
							{
								logInfo.Label = CombinePath(logInfo.Label, Export.Data.ImportMessages.bpk() + Path + Export.Data.ImportMessages.cyc());
							}
						}
						// Every successful import, new or already present, ends with jg for the
						// identity, target and source fields.
						jg(spIdentity, spTargetItem, retCtxObject.Sources);
					}
					else
					{
						// A failure is logged at priority -1 with the bhi() tag. The error text is
						// combined with ResultRemarks only when an exception message was captured.
						// ProcessFolderItem gets the path, target URL and error only when the run
						// is not completed.
						logInfo.Priority = -1;
						logInfo.Tag = Export.Data.ImportMessages.bhi();
						if (errorText != string.Empty)
						{
							logInfo.Category = CombinePath(errorText, ResultRemarks);
						}
						if (isCompleted)
						{
							ProcessFolderItem(folderLibIDAsFlId, libraryIdentity.GetFullUrl(), "", "", "");
						}
						else
						{
							ProcessFolderItem(folderLibIDAsFlId, libraryIdentity.GetFullUrl(), parentPath, spTargetItem.GetFullUrl(), errorText);
						}
					}
					// In a completed run a successful item is logged only if something was
					// created, so an existing target stays silent. Failures, and every item in a
					// run that is not completed, are always logged.
					if (isCompleted)
					{
						if (isImported)
						{
							if (isProcessed || isUnderLimitLevel)
							{
								WriteEntryLine(logInfo);
							}
						}
						else
						{
							WriteEntryLine(logInfo);
						}
					}
					else
					{
						WriteEntryLine(logInfo);
					}
				}
			}
			catch (Exception generalError)
			{
				// Catches failures before the inner handling, such as SaveFile throwing, and
				// returns false without writing an item log line.
				isImported = false;
				Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bpc(), generalError.Message);
			}
			return isImported;
		}

		/// <summary>
		/// Imports one file described by the context. It first finds a free name if needed, then
		/// goes through SaveFile and either ProcessImportItem and RunItemImport, or validation
		/// logging. Progress is reported and webObj and identity are disposed at the end. The early
		/// return when CanImportFiles is false skips both the progress report and the disposal.
		/// </summary>
		private void ImportFile(CallContext context)
		{
			int folderLibIDAsFlId = 0;
			double timeUsed = 0;
			string spCtxFullPath = string.Empty;
			string spCtxValue = string.Empty;
			RemoteSiteModel.ContentFile webObj = null;
			RemoteSiteModel.FileIdentity identity = null;
			CallContext spCtxObject = null;
			ItemInfo errorLog = null;
			SyncRequest retCtxObject = null;
			RemoteConnection.DocumentItem currentMigObject = null;
			try
			{
				spCtxObject = context;
				folderLibIDAsFlId = spCtxObject.Count;
				currentMigObject = spCtxObject.Request;
				timeUsed = spCtxObject.Weight;
				spCtxFullPath = spCtxObject.Title;
				spCtxValue = spCtxObject.Mode;
				webObj = currentMigObject as RemoteSiteModel.ContentFile;
				identity = webObj.GetList();
				if (!CanImportFiles)
				{
					Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bou(), spCtxFullPath, folderLibIDAsFlId, Export.Data.ImportMessages.bov());
					return;
				}
				// Under CreateNewFile, Mode is split at its last bow() separator into the name and
				// the parent path. If the separator is missing, LastIndexOf gives -1, and
				// Substring(0, -1) throws into the catch below.
				if (ep == Export.Data.BufferingSettings.ExistingFileSettingsOptions.CreateNewFile)
				{
					string strExt = string.Empty;
					string subOldItemName = string.Empty;
					string completeItemName = string.Empty;
					string subParentPath = string.Empty;
					completeItemName = spCtxValue.Substring(spCtxValue.LastIndexOf(Export.Data.ImportMessages.bow()) + 1);
					subParentPath = spCtxValue.Substring(0, spCtxValue.LastIndexOf(Export.Data.ImportMessages.bow()));
					if (webObj.ObjectExists())
					{
						string nmAtnr = completeItemName;
						int cnt = 0;
						// The extension is split off at the last dot so numbering goes before it.
						// Example: "report.v2.docx" gives strExt ".docx" and base "report.v2".
						if (completeItemName.IndexOf('.') >= 0)
						{
							strExt = completeItemName.Substring(completeItemName.LastIndexOf('.'));
							completeItemName = completeItemName.Substring(0, completeItemName.LastIndexOf('.'));
							nmAtnr = completeItemName;
						}
						// Each pass builds a candidate name from nmAtnr with the box() format,
						// l984i and dd. If either contains bnk(), it is replaced by cnt, so the
						// passes try 1, 2, 3 in turn. Otherwise nmAtnr takes the new name and the
						// next pass wraps it again. The loop stops at the first candidate whose
						// object from r0cFN does not exist.
						do
						{
							completeItemName = nmAtnr;
							cnt++;
							if (l984i.Contains(Export.Data.ImportMessages.bnk()) || dd.Contains(Export.Data.ImportMessages.bnk()))
							{
								completeItemName = string.Format(Export.Data.ImportMessages.box(), l984i.Replace(Export.Data.ImportMessages.bnk(), cnt.ToString()), completeItemName, dd.Replace(Export.Data.ImportMessages.bnk(), cnt.ToString()));
							}
							else
							{
								completeItemName = string.Format(Export.Data.ImportMessages.box(), l984i, completeItemName, dd);
								nmAtnr = completeItemName;
							}
							// The formatted name is trimmed before the extension is added back, so
							// padding from the format never sits in front of the extension.
							completeItemName = completeItemName.Trim() + strExt;
							subOldItemName = subParentPath + Export.Data.ImportMessages.bow() + completeItemName;
							webObj = identity.r0cFN(completeItemName, subOldItemName);
						} while (webObj.ObjectExists());
					}
				}
				// The renamed object, or the original when no rename happened, replaces Request
				// before SaveFile so the save targets the chosen name.
				spCtxObject.Request = webObj;
				retCtxObject = SaveFile(spCtxObject);
				if (retCtxObject.ShowProgress)
				{
					// A real run passes the request through ProcessImportItem and gives its result
					// to RunItemImport. A validation run only logs the result and counts the file
					// with the context's Weight.
					if (!_isTaskValidationRun)
					{
						retCtxObject = ProcessImportItem(retCtxObject);
						RunItemImport(retCtxObject);
					}
					else
					{
						WriteEntryLine(retCtxObject.Result);
						CountMigratedItem(folderLibIDAsFlId, identity.GetFullUrl(), context.Weight);
					}
				}
			}
			catch (Exception importError)
			{
				Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bou(), importError.Message);
				// A failed file is logged at priority -10 with a tag that depends on the
				// validation run, and it is still counted. The Name and Description come from the
				// original context, not from any renamed object.
				errorLog = new ItemInfo();
				errorLog.Modified = DateTime.Now;
				errorLog.Name = context.Title;
				errorLog.Description = context.Source;
				errorLog.Priority = -10;
				if (_isTaskValidationRun)
				{
					errorLog.Tag = Export.Data.ImportMessages.boy();
				}
				else
				{
					errorLog.Tag = Export.Data.ImportMessages.boz();
				}
				errorLog.Category = importError.Message;
				WriteEntryLine(errorLog);
				// identity can still be null here if the failure happened before it was assigned.
				// In that case the file item is counted without a name.
				CountFileItem(folderLibIDAsFlId, identity != null ? identity.GetFullUrl() : null, timeUsed);
			}
			// Runs after both success and caught failure. A validation run reports with the
			// context's Count, and a real run reports with 0.
			if (_isTaskValidationRun)
			{
				ReportProgress(Export.Data.ImportMessages.bpa(), spCtxObject.Count, Pelvera.Dockit.Importing.ProcessManagement.UIUpdateState.Migration);
			}
			else
			{
				ReportProgress(Export.Data.ImportMessages.bpb(), 0, Pelvera.Dockit.Importing.ProcessManagement.UIUpdateState.Migration);
			}
			// webObj may be the renamed object from the loop, not the one the context arrived
			// with. Both it and the list identity are disposed once the work is done.
			if (webObj != null)
			{
				webObj.Dispose();
				webObj = null;
			}
			if (identity != null)
			{
				identity.Dispose();
				identity = null;
			}
		}

		/// <summary>
		/// Resolves query.Folder to a path relative to libraryIdentity and loads metadata for it.
		/// It tries that path as a file first and falls back to a folder from Ifpm9, passing either
		/// one to ProcessEntry with the query's MaxItems, prefix and folder mode. identity is the
		/// shared libraryIdentity and is left undisposed. The finally block disposes only wbObj and
		/// lstObj, even on the early return.
		/// </summary>
		private void ImportFolder(FolderQuery query)
		{
			string impResult = string.Empty;
			string exErrorMsg = string.Empty;
			string nwCurPath = string.Empty;
			RemoteSiteModel.ContentFile wbObj = null;
			RemoteSiteModel.ContentItem lstObj = null;
			RemoteSiteModel.FileIdentity identity = null;
			FolderQuery llCtxObj = null;
			Dictionary<string, object> llItemProps = null;
			try
			{
				llCtxObj = query;
				impResult = llCtxObj.Prefix;
				identity = libraryIdentity;
				exErrorMsg = llCtxObj.Folder;
				nwCurPath = GetRelativePath(identity, exErrorMsg);
				// The folder path is used as both lookup paths, with the root flag set, so
				// GetDataRowValues takes its root fallbacks.
				llItemProps = GetDataRowValues(exErrorMsg, exErrorMsg, llCtxObj.MaxItems, true);
				wbObj = identity.GetFile(nwCurPath);
				if (!wbObj.ObjectExists())
				{
					try
					{
						lstObj = identity.Ifpm9(nwCurPath);
						// The library root, compared ignoring case, under UpdateTopFolderOnly is
						// not processed. The method logs it with the boq() tag at priority 0,
						// records a LibraryFailedLocation activity, passes it to ProcessFolderItem
						// and returns.
						if (string.Equals(identity.GetRootFolder(), nwCurPath, StringComparison.InvariantCultureIgnoreCase) && llCtxObj.FolderMode == FolderOption.UpdateTopFolderOnly)
						{
							ItemInfo errorLog = new ItemInfo();
							errorLog.Modified = DateTime.Now;
							errorLog.Description = llCtxObj.Folder;
							errorLog.Size = llCtxObj.MaxItems;
							errorLog.Category = "";
							errorLog.Priority = 0;
							errorLog.Tag = Export.Data.ImportMessages.boq();
							UpdateTaskLibraryActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryFailedLocation, identity.GetFullUrl(), ex);
							WriteEntryLine(errorLog);
							ProcessFolderItem(query.MaxItems, identity.GetFullUrl(), "", lstObj.GetFullUrl(), "");
							return;
						}
						ProcessEntry(lstObj, llCtxObj.MaxItems, llItemProps, impResult, llCtxObj.FolderMode);
					}
					catch (Exception listError)
					{
						Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bor(), exErrorMsg, listError.Message);
					}
				}
				else
				{
					try
					{
						ProcessEntry(wbObj, llCtxObj.MaxItems, llItemProps, impResult, llCtxObj.FolderMode);
					}
					catch (Exception fileError)
					{
						Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bos(), exErrorMsg, fileError.Message);
					}
				}
			}
			catch (Exception folderError)
			{
				Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bot(), folderError.Message);
			}
			finally
			{
				if (wbObj != null)
				{
					wbObj.Dispose();
					wbObj = null;
				}
				if (lstObj != null)
				{
					lstObj.Dispose();
					lstObj = null;
				}
			}
		}

		/// <summary>
		/// Only works when CanImportFiles is set. The entry goes through SaveFile, then the branch
		/// is chosen by the exact runtime type, so a type derived from ContentFile or ContentItem
		/// matches neither branch. Files and folders are finished through FinishImport, or logged
		/// and counted in a validation run. Afterwards ga records whether the run can go on. It
		/// returns true on every path.
		/// </summary>
		private bool ProcessEntry(RemoteConnection.DocumentItem entry, int itemId, Dictionary<string, object> itemProps, string prefix, FolderOption folderOption)
		{
			RemoteSiteModel.ContentFile webObj = null;
			RemoteSiteModel.ContentItem lstObj = null;
			Dictionary<string, object> impLstProps = null;
			try
			{
				impLstProps = itemProps;
				if (CanImportFiles)
				{
					CallContext vlLstCtxObj = new CallContext();
					vlLstCtxObj.Count = itemId;
					vlLstCtxObj.Request = entry;
					vlLstCtxObj.Parameters = impLstProps;
					vlLstCtxObj.IsAsync = isAsync;
					SyncRequest retObj = SaveFile(vlLstCtxObj);
					if (typeof(RemoteSiteModel.ContentFile).Equals(entry.GetType()))
					{
						webObj = entry as RemoteSiteModel.ContentFile;
						if (retObj.ShowProgress && ProcessFile(webObj, string.Empty, "", itemId))
						{
							if (_isTaskValidationRun)
							{
								WriteEntryLine(retObj.Result);
								CountMigratedItem(itemId, webObj.GetList().GetFullUrl(), 0);
							}
							else
							{
								// SetDocumentName may replace webObj through ref using the prefix.
								// The resulting object is what FinishImport receives as the
								// Envelope.
								SetDocumentName(ref webObj, prefix);
								retObj.Envelope = webObj;
								FinishImport(retObj);
							}
						}
					}
					else if (typeof(RemoteSiteModel.ContentItem).Equals(entry.GetType()))
					{
						lstObj = entry as RemoteSiteModel.ContentItem;
						if (retObj.ShowProgress && ProcessFolderItem(lstObj, Export.Data.ImportMessages.beb(), "", itemId, true))
						{
							if (_isTaskValidationRun)
							{
								WriteEntryLine(retObj.Result);
								CountFailedItem(itemId, lstObj.GetList().GetFullUrl(), false);
							}
							else
							{
								FinishImport(retObj);
							}
						}
						// Folder queueing runs even when ShowProgress or ProcessFolderItem was
						// false. UpdateAllFilesAndFolders queues a move and then a copy,
						// UpdateTopFolderOnly queues only a copy, and any other option queues
						// nothing.
						if (folderOption == FolderOption.UpdateAllFilesAndFolders)
						{
							QueueFolderMove(lstObj, itemId, impLstProps, folderOption);
							QueueFolderCopy(lstObj, itemId, impLstProps, folderOption);
						}
						else if (folderOption == FolderOption.UpdateTopFolderOnly)
						{
							QueueFolderCopy(lstObj, itemId, impLstProps, folderOption);
						}
					}
					// Rewritten after each entry, so the last entry decides. Precedence runs:
					// CanContinue false, then a soft cancel, then the evaluation file limit, then
					// Complete.
					if (!CanContinue)
					{
						ga = ExportResult.CouldntContinue;
					}
					else if (IsTaskSoftCancelSignaled)
					{
						ga = ExportResult.InCompleteByCancellation;
					}
					else if (!Pelvera.Windows.Application.Usage.EvalRestrictor.CanAllowFileImport)
					{
						ga = ExportResult.InCompleteByEvalLimit;
					}
					else
					{
						ga = ExportResult.Complete;
					}
				}
			}
			catch (Exception entryError)
			{
				Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bem(), entryError.Message);
			}
			return true;
		}

		/// <summary>
		/// Finishes the item held in the request's Envelope and writes exactly one log line for it.
		/// Files get a check-out if needed, a status update, metadata and jg. Folders get
		/// SaveMetadata and jg. Priorities: file 11 or -11, folder 7, -7, -23 or -702, and -15 for
		/// a failure outside these. An Envelope of neither type is logged with the Result as it
		/// came in.
		/// </summary>
		private void FinishImport(SyncRequest request)
		{
			int itemPriority = 0;
			int count = 0;
			string startProStat = string.Empty;
			string strVl = string.Empty;
			string errMsg = string.Empty;
			string reportMsg = string.Empty;
			string clearMsg = string.Empty;
			SyncRequest migObj = null;
			RemoteSiteModel.ContentFile webObj = null;
			RemoteSiteModel.ContentItem lstObj = null;
			RemoteSiteModel.FileIdentity identity = null;
			ItemInfo errorLog = null;
			RemoteSiteModel.NamedField[] fbrTblRow = null;
			try
			{
				migObj = request;
				count = migObj.Retries;
				fbrTblRow = migObj.Sources;
				errorLog = migObj.Result;
				itemPriority = errorLog.Priority;
				reportMsg = errorLog.Tag;
				startProStat = errorLog.Category;
				if (typeof(RemoteSiteModel.ContentFile).Equals(migObj.Envelope.GetType()))
				{
					webObj = migObj.Envelope as RemoteSiteModel.ContentFile;
					identity = webObj.GetList();
					strVl = Export.Data.ImportMessages.bog();
					// The eighth source field is read as text. A shorter array or a null value
					// throws into the outer catch, which gives priority -15.
					errMsg = fbrTblRow[7].FieldValue.ToString();
					try
					{
						// && binds tighter than ||, so the document is checked out when it is not
						// already __n3a58cf484cbab43c1b6169c8 and either the list's
						// __n9adad7cd7c18e76640cc5020 is true or errMsg is non-empty. The check
						// below adds a third case, for an xFLKoZ value of at most 1 with
						// _versionSuppressRequired set. A check-out failure is only logged.
						if (identity.__n9adad7cd7c18e76640cc5020() && !webObj.__n3a58cf484cbab43c1b6169c8() || !string.IsNullOrEmpty(errMsg) && !webObj.__n3a58cf484cbab43c1b6169c8())
						{
							CheckOutDocument(webObj);
						}
						if ((int) identity.RequestManager.xFLKoZ() <= 1 && _versionSuppressRequired && !webObj.__n3a58cf484cbab43c1b6169c8())
						{
							CheckOutDocument(webObj);
						}
					}
					catch (Exception checkOutError)
					{
						Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bem(), Export.Data.ImportMessages.boh(), webObj.GetFullUrl(), checkOutError.Message);
					}
					try
					{
						// ResetStatus comes before the next __n3a58cf484cbab43c1b6169c8 check, so
						// that check follows the call above it. Success sets priority 11 and
						// counts the file as migrated, and any exception here sets priority -11
						// and counts it through CountFileItem.
						webObj.__nb1de322261b38d327e7f44a5(!_versionSuppressRequired, errMsg);
						webObj.ResetStatus();
						if (webObj.__n3a58cf484cbab43c1b6169c8())
						{
							if (_versionSuppressRequired)
							{
								// When _versionSuppressRequired is set, document fields are applied first.
								// SetDocumentMetadata follows only if that step returns a
								// non-empty message.
								clearMsg = ApplyDocumentFields(webObj, errMsg);
								if (clearMsg != string.Empty)
								{
									clearMsg = SetDocumentMetadata(webObj, errMsg);
								}
							}
							else
							{
								clearMsg = SetDocumentMetadata(webObj, errMsg);
							}
						}
						jg(identity, webObj, fbrTblRow);
						itemPriority = 11;
						reportMsg = Export.Data.ImportMessages.boi();
						CountMigratedItem(count, identity.GetFullUrl(), 0);
					}
					catch (Exception updateError)
					{
						itemPriority = -11;
						reportMsg = Export.Data.ImportMessages.boj();
						startProStat = updateError.Message;
						CountFileItem(count, identity.GetFullUrl(), 0);
					}
					// The metadata step is repeated after another ResetStatus using the same
					// selection as above. A failure here is only logged and leaves the priority
					// already chosen.
					try
					{
						webObj.ResetStatus();
						if (_versionSuppressRequired && webObj.__n3a58cf484cbab43c1b6169c8())
						{
							clearMsg = ApplyDocumentFields(webObj, errMsg);
							if (clearMsg != string.Empty)
							{
								clearMsg = SetDocumentMetadata(webObj, errMsg);
							}
						}
						else if (webObj.__n3a58cf484cbab43c1b6169c8())
						{
							clearMsg = SetDocumentMetadata(webObj, errMsg);
						}
					}
					catch (Exception metadataError)
					{
						Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bem(), Export.Data.ImportMessages.bok(), webObj.GetFullUrl(), metadataError.Message);
					}
					// Only the clearMsg from the last metadata step that ran is added to the
					// category.
					startProStat += clearMsg;
					webObj.ResetStatus();
					// The log weight is the object size converted by BytesToKilobytes, and the
					// status is the object's version text.
					errorLog.Weight = BytesToKilobytes(Convert.ToInt64(webObj.GetObjectSize()));
					errorLog.Status = webObj.GetObjectVersion().ToString();
					errorLog.Tag = reportMsg;
					errorLog.Category = startProStat;
					errorLog.Priority = itemPriority;
				}
				else if (typeof(RemoteSiteModel.ContentItem).Equals(migObj.Envelope.GetType()))
				{
					lstObj = migObj.Envelope as RemoteSiteModel.ContentItem;
					identity = lstObj.GetList();
					strVl = Export.Data.ImportMessages.bol();
					// A missing folder is logged at once at priority -702, marked as a
					// LibraryFailedLocation activity and passed to ProcessFolderItem. It is then
					// disposed and the method returns, so the final WriteEntryLine is not reached
					// and one line is written.
					if (!lstObj.ObjectExists())
					{
						errorLog.Priority = -702;
						errorLog.Category = Export.Data.ImportMessages.bom();
						errorLog.Tag = Export.Data.ImportMessages.bon();
						UpdateTaskLibraryActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryFailedLocation, identity.GetFullUrl(), ex);
						WriteEntryLine(errorLog);
						ProcessFolderItem(count, identity.GetFullUrl(), "", lstObj.GetFullUrl(), "");
						lstObj.Dispose();
						lstObj = null;
						return;
					}
					try
					{
						// SaveMetadata reports its message through the ref argument. That message is
						// logged as the category when the call returns false, which gives priority
						// -7.
						if (lstObj.SaveMetadata(ref clearMsg))
						{
							// A saved folder goes through jg and CountFailedItem and is logged at
							// priority 7 with the same boi() tag as a finished file.
							jg(identity, lstObj, fbrTblRow);
							CountFailedItem(count, identity.GetFullUrl(), false);
							errorLog.Priority = 7;
							errorLog.Tag = Export.Data.ImportMessages.boi();
						}
						else
						{
							errorLog.Priority = -7;
							errorLog.Category = clearMsg;
							errorLog.Tag = Export.Data.ImportMessages.boo();
							ProcessFolderItem(count, identity.GetFullUrl(), "", lstObj.GetFullUrl(), "");
						}
					}
					catch (Exception folderError)
					{
						// An exception during folder metadata gives priority -23, unlike the -7 of
						// a false SaveMetadata, and the folder still goes to ProcessFolderItem.
						errorLog.Priority = -23;
						errorLog.Tag = Export.Data.ImportMessages.boo();
						errorLog.Category = folderError.Message;
						ProcessFolderItem(count, identity.GetFullUrl(), "", lstObj.GetFullUrl(), "");
					}
				}
			}
			catch (Exception finishError)
			{
				// The tag prefix strVl is bog() for files and bol() for folders, and stays empty
				// when the failure came before the type check.
				errorLog.Priority = -15;
				errorLog.Tag = strVl + Export.Data.ImportMessages.bop();
				errorLog.Category = finishError.Message;
			}
			WriteEntryLine(errorLog);
		}

		/// <summary>
		/// Returns the first matching metadata row as a dictionary keyed by lower-cased column
		/// name. The dictionary is empty when Method is null, nothing matches or the lookup fails.
		/// Method selects the source: ImportedMetadataTable searched by path, or the first row of
		/// ee.cxa. maxItemLvl is not read here.
		/// </summary>
		private Dictionary<string, object> GetDataRowValues(string ulCurPath, string lstReturnPath, int maxItemLvl, bool isRootItem)
		{
			Dictionary<string, object> itemPropCol = new Dictionary<string, object>();
			string curPath = ulCurPath;
			string lstPath = lstReturnPath;
			DataRow itemDRow = null;
			DataRow[] itemsDRow = null;
			bool isRoot = isRootItem;
			try
			{
				string importMethod = Method;
				if (importMethod != null)
				{
					if (importMethod == Export.Data.ImportMessages.м() || importMethod == Export.Data.ImportMessages.ң())
					{
						if (ImportedMetadataTable != null)
						{
							// Fallback chain: curPath, then lstPath plus bob(). For a root item it
							// goes on to lstPath plus bng(), then to lstPath plus boc() when the
							// paths match, ignoring case. A non-root item goes straight to boc().
							// A step is tried only while the previous result is non-null and
							// empty, so a null result ends the chain.
							itemsDRow = SelectRowsForPath(curPath);
							if (itemsDRow != null && itemsDRow.Length == 0)
							{
								string url3 = lstPath + Export.Data.ImportMessages.bob();
								itemsDRow = SelectRowsForPath(url3);
								if (itemsDRow != null && itemsDRow.Length == 0)
								{
									if (isRoot)
									{
										string url2 = lstPath + Export.Data.ImportMessages.bng();
										itemsDRow = SelectRowsForPath(url2);
										if (itemsDRow != null && itemsDRow.Length == 0 && string.Equals(curPath, lstPath, StringComparison.InvariantCultureIgnoreCase))
										{
											string urlConcat = lstPath + Export.Data.ImportMessages.boc();
											itemsDRow = SelectRowsForPath(urlConcat);
										}
									}
									else if (string.Equals(lstPath, curPath, StringComparison.InvariantCultureIgnoreCase) || isRoot == false)
									{
										string url = lstPath + Export.Data.ImportMessages.boc();
										itemsDRow = SelectRowsForPath(url);
									}
								}
							}
						}
					}
					else if (importMethod == Export.Data.ImportMessages.ю() || importMethod == Export.Data.ImportMessages.boa())
					{
						// When cr is set, only the first row of ee.cxa is looked at. It is taken
						// when the paths match, or when its п() column equals lstPath plus bob(),
						// bng() for a root or boc() for a non-root item. Otherwise nothing is
						// taken.
						if (cr)
						{
							if (string.Equals(lstPath, curPath, StringComparison.InvariantCultureIgnoreCase))
							{
								itemsDRow = new DataRow[] {
									ee.cxa.Rows[0]
								};
							}
							else
							{
								DataRow dRow = ee.cxa.Rows[0];
								string relItemPath = dRow[Export.Data.ImportMessages.п()].ToString();
								if (string.Equals(relItemPath, lstPath + Export.Data.ImportMessages.bob(), StringComparison.InvariantCultureIgnoreCase))
								{
									itemsDRow = new DataRow[] {
										ee.cxa.Rows[0]
									};
								}
								else if (isRoot)
								{
									if (string.Equals(relItemPath, lstPath + Export.Data.ImportMessages.bng(), StringComparison.InvariantCultureIgnoreCase))
									{
										itemsDRow = new DataRow[] {
											ee.cxa.Rows[0]
										};
									}
									if (itemsDRow != null && itemsDRow.Length == 0 && string.Equals(curPath, lstPath, StringComparison.InvariantCultureIgnoreCase))
									{
										itemsDRow = new DataRow[] {
											ee.cxa.Rows[0]
										};
									}
								}
								else if (string.Equals(relItemPath, lstPath + Export.Data.ImportMessages.boc(), StringComparison.InvariantCultureIgnoreCase))
								{
									itemsDRow = new DataRow[] {
										ee.cxa.Rows[0]
									};
								}
							}
						}
						else if (ImportedMetadataTable != null)
						{
							// Without cr the same table search is used. For a root item, though,
							// it stops after the bng() suffix and never tries boc().
							itemsDRow = SelectRowsForPath(curPath);
							if (itemsDRow != null && itemsDRow.Length == 0)
							{
								string url3 = lstPath + Export.Data.ImportMessages.bob();
								itemsDRow = SelectRowsForPath(url3);
								if (itemsDRow != null && itemsDRow.Length == 0)
								{
									if (isRoot)
									{
										string url2 = lstPath + Export.Data.ImportMessages.bng();
										itemsDRow = SelectRowsForPath(url2);
									}
									else if (string.Equals(lstPath, curPath, StringComparison.InvariantCultureIgnoreCase) || isRoot == false)
									{
										string url = lstPath + Export.Data.ImportMessages.boc();
										itemsDRow = SelectRowsForPath(url);
									}
								}
							}
						}
					}
					else if (importMethod == Export.Data.ImportMessages.һ())
					{
						// This method takes the first row of ee.cxa unconditionally. An empty
						// table throws, and the outer catch returns an empty dictionary.
						itemsDRow = new DataRow[] {
							ee.cxa.Rows[0]
						};
					}
				}
				if (itemsDRow != null && itemsDRow.Length != 0)
				{
					itemDRow = itemsDRow[0];
					foreach (DataColumn dCol in itemDRow.Table.Columns)
					{
						try
						{
							string colName = dCol.ColumnName;
							object colValue = itemDRow[colName];
							// Keys are lower-cased, so two columns differing only in case clash.
							// Add throws for the second, that column alone is logged, and the
							// first value is kept.
							itemPropCol.Add(colName.ToLower(), colValue);
						}
						catch (Exception ex)
						{
							Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.cyb(), dCol.ColumnName, ex.Message);
						}
					}
				}
			}
			catch (Exception ex)
			{
				Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bod(), ex.Message);
			}
			return itemPropCol;
		}

		/// <summary>
		/// Builds a row with the ee.cxa schema from the values ee.GetEntityValues returns for
		/// entityText. NewRow only creates the row; it is not added to ee.cxa.Rows. columnValues is
		/// not read. After a failure the row comes back without the values, or null if NewRow
		/// itself failed.
		/// </summary>
		private DataRow CreateDataRow(string entityText, string[] columnValues)
		{
			DataRow ipDetRow = null;
			string[] getInfoVl = null;
			string ipStr = string.Empty;
			try
			{
				ipStr = entityText;
				ipDetRow = ee.cxa.NewRow();
				getInfoVl = ee.GetEntityValues(ipStr);
				// Surplus values are cut to the column count before assignment. Example: 12 values
				// for 10 columns keeps the first 10.
				if (getInfoVl.Count() > ee.cxa.Columns.Count)
				{
					getInfoVl = getInfoVl.Take(ee.cxa.Columns.Count).ToArray();
				}
				ipDetRow.ItemArray = getInfoVl;
			}
			catch (Exception ex)
			{
				Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Export.Data.ImportMessages.bgn(), Export.Data.ImportMessages.bof(), ex.Message);
			}
			return ipDetRow;
		}
	}
}

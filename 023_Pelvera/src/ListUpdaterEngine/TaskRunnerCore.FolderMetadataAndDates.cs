/*
 * Decides, for one library folder, whether its metadata update may go ahead, and records the
 * reason when it may not. mt calls mr, ng, ms and pXiaR first, then ApplyFolderMetadata, ko and
 * CheckRequiredAttributes, then evaluates the metadata rule and sets the result fields. It writes
 * a result row when the item is rejected. The methods pass state through instance fields rather
 * than return values: it holds the matched spreadsheet row, hi tells whether one matched, hh marks
 * a missing required value, and ubryP with MetadataValidationMessage collect validation text
 * across steps. ApplyFolderDateMetadata works out created and modified dates from settings, row
 * cells, the item or alternates in hd, and stages them on the item. mm writes one field value
 * through a setter chosen by the field's type name.
 */
using System;
using System.Collections;
using System.Data;
using System.Globalization;
using Pelvera.DocKIT.AllList.Updating.DocKITListManagement12;
using Pelvera.DocKIT.Controls;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;

namespace ListUpdaterEngine
{
	public partial class TaskRunnerCore : n, __nd696e69bc17857f94b8e2375.C0mct
	{
		/// <summary>
		/// Applies folder metadata for one item from its matching spreadsheet row: content type,
		/// row-driven values, created/modified dates, authors, approval status, then any mapped
		/// columns of two further types. Each step appends its errors to MetadataValidationMessage and raises ubryP,
		/// so errors from earlier steps are kept rather than replaced.
		/// </summary>
		private void ApplyFolderMetadata(RemoteSiteModel.LibraryFolder e)
		{
			DataRow[] array = null;
			// AfjeB looks up rows by the folder's full URL. Only the first row is ever used as it,
			// and array is kept for the approval-status lookups further down.
			array = AfjeB(e.GetFullUrl());
			// Both branches pick the row the same way; only this branch also passes the row to
			// CopySourceRow before kp runs.
			if (_taskType == b.y.aec())
			{
				// A match sets hi and keeps the first row. With no match but an imported table
				// present, hi is false and ubryP is raised, so mt later adds a no-match prefix.
				// With no table at all, neither flag changes here.
				if (array != null && array.Length != 0)
				{
					hi = true;
					it = array[0];
					CopySourceRow(it);
				}
				else if (ImportedMetadataTable != null)
				{
					hi = false;
					ubryP = true;
				}
				kp(itemCreatedDate, hu, 0.0, hv, Rvpqe, hx, "", itemAuthor, hw, listTemplateId, listBaseType, true);
			}
			else
			{
				if (array != null && array.Length != 0)
				{
					hi = true;
					it = array[0];
				}
				else if (ImportedMetadataTable != null)
				{
					hi = false;
					ubryP = true;
				}
				kp(itemCreatedDate, hu, 0.0, hv, Rvpqe, hx, "", itemAuthor, hw, listTemplateId, listBaseType, true);
			}
			// kq runs for every action; all the metadata steps below are skipped for Delete.
			kq(e);
			if (_action != ItemActionOptions.Delete)
			{
				// The same pattern repeats for content type, dates, authors and approval. For the
				// Ћ task type the settings already in _taskSettings are used. For other types they
				// are first copied from hd's MetadataSettings. Without hd the step is skipped
				// entirely.
				if (_taskSettings.GetTaskType() == b.y.Ћ())
				{
					Hd6Am(e);
				}
				else if (hd != null)
				{
					_taskSettings.Metadata.FolderContentTypeOption = hd.MetadataSettings.FolderContentTypeOption;
					_taskSettings.Metadata.FolderContentType = hd.MetadataSettings.FolderContentType;
					Hd6Am(e);
				}
				// Row-driven values need a matched row. ApplyLookupRow may set hh through its out
				// parameter, and its text is merged into the running message with lf.
				if (hi && it != null)
				{
					string value = string.Empty;
					value = ApplyLookupRow(e, it, out hh);
					MetadataValidationMessage = lf(MetadataValidationMessage, value);
					ubryP = (ubryP || MetadataValidationMessage != string.Empty);
				}
				if (_taskType == b.y.Ћ())
				{
					ApplyFolderDateMetadata(e);
				}
				else if (hd != null)
				{
					// Six settings are copied so that ApplyFolderDateMetadata, which reads only
					// _taskSettings.Metadata, sees hd's choices.
					_taskSettings.Metadata.ImportFolderCreatedDate = hd.MetadataSettings.ImportFolderCreatedDate;
					_taskSettings.Metadata.FolderCreatedDateOptions = hd.MetadataSettings.FolderCreatedDateOptions;
					_taskSettings.Metadata.FolderCreatedDate = hd.MetadataSettings.FolderCreatedDate;
					_taskSettings.Metadata.ImportFolderModifiedDate = hd.MetadataSettings.ImportFolderModifiedDate;
					_taskSettings.Metadata.FolderModifiedDateOptions = hd.MetadataSettings.FolderModifiedDateOptions;
					_taskSettings.Metadata.FolderModifiedDate = hd.MetadataSettings.FolderModifiedDate;
					ApplyFolderDateMetadata(e);
				}
				if (_taskType == b.y.Ћ())
				{
					mq(e);
				}
				else if (hd != null)
				{
					// The author settings are copied for the same reason, because mq reads them
					// from _taskSettings.Metadata.
					_taskSettings.Metadata.ImportFolderCreatedBy = hd.MetadataSettings.ImportFolderCreatedBy;
					_taskSettings.Metadata.FolderCreatedByOptions = hd.MetadataSettings.FolderCreatedByOptions;
					_taskSettings.Metadata.FolderCreatedBy = hd.MetadataSettings.FolderCreatedBy;
					// The folder modified-by import flag is taken from the folder setting
					// ImportFolderModifiedBy.
					_taskSettings.Metadata.ImportFolderModifiedBy = hd.MetadataSettings.ImportFolderModifiedBy;
					_taskSettings.Metadata.FolderModifiedByOptions = hd.MetadataSettings.FolderModifiedByOptions;
					_taskSettings.Metadata.FolderModifiedBy = hd.MetadataSettings.FolderModifiedBy;
					mq(e);
				}
				// Per-item approval state is reset here. hn marks a fallback message kept as plain
				// text, and qsvqbZ marks approvalStatusError as a warning for
				// SetErrorOrWarningMessage in mt.
				approvalStatusError = "";
				hn = false;
				qsvqbZ = false;
				if (_taskType == b.y.Ћ())
				{
					// Non-empty text from na skips the status switch below and goes straight to
					// the warning branch.
					approvalStatusError = na(true, _destinationList);
				}
				else if (hd != null)
				{
					// In this branch na runs before hd's approval settings are copied, so it sees
					// whatever settings were already in _taskSettings.
					approvalStatusError = na(true, _destinationList);
					_taskSettings.Metadata.FolderContentApprovalStatus = hd.MetadataSettings.FolderContentApprovalStatus;
					_taskSettings.Metadata.FolderContentApprovalStatusColumnName = hd.MetadataSettings.FolderContentApprovalStatusColumnName;
					_taskSettings.Metadata.FolderApproverCommentsOption = hd.MetadataSettings.FolderApproverCommentsOption;
					_taskSettings.Metadata.FolderContentApprovalStatusComment = hd.MetadataSettings.FolderContentApprovalStatusComment;
				}
				try
				{
					if (approvalStatusError == "")
					{
						switch (_taskSettings.Metadata.FolderContentApprovalStatus)
						{
						case MetadataContentApprovalStatusOptions.Pending:
							approvalStatusError = "";
							iu = SPContentApprovalStatusType.Pending;
							iv = "";
							break;
						// When the status comes from a row column and there is no matching row,
						// approvalStatusError stays empty and iu keeps whatever value it already had.
						case MetadataContentApprovalStatusOptions.MatchingValues:
							if (array != null && array.Length != 0)
							{
								if (ImportedMetadataTable.Columns.Contains(_taskSettings.Metadata.FolderContentApprovalStatusColumnName))
								{
									// mv turns the cell text into a status. Its returned text
									// counts as an error whenever it is non-empty.
									approvalStatusError = mv(array[0][_taskSettings.Metadata.FolderContentApprovalStatusColumnName].ToString(), true);
								}
								else
								{
									// A configured column absent from the imported table produces
									// an error built around the column name.
									approvalStatusError = b.y.aek() + _taskSettings.Metadata.FolderContentApprovalStatusColumnName + b.y.ael();
								}
								iv = "";
							}
							break;
						default:
							approvalStatusError = "";
							iu = _taskSettings.Metadata.FolderContentApprovalStatus;
							iv = "";
							break;
						}
						// Comments are only worked out for statuses other than Pending; for
						// Pending, iv was already cleared in the switch.
						if (_taskSettings.Metadata.FolderContentApprovalStatus != MetadataContentApprovalStatusOptions.Pending)
						{
							switch (_taskSettings.Metadata.FolderApproverCommentsOption)
							{
							case MetadataApproverCommentOptions.DoNotUpdate:
								iv = "";
								break;
							case MetadataApproverCommentOptions.MatchingColumn:
								// With no matched row or no such column, iv keeps the empty value
								// set in the status switch.
								if (array != null && array.Length != 0 && ImportedMetadataTable.Columns.Contains(_taskSettings.Metadata.FolderContentApprovalStatusComment))
								{
									iv = array[0][_taskSettings.Metadata.FolderContentApprovalStatusComment].ToString();
								}
								break;
							default:
								// Any other option treats the setting as a value passed through
								// nb.
								iv = nb(_taskSettings.Metadata.FolderContentApprovalStatusComment, true);
								break;
							}
						}
						// A failure to resolve the status falls back to the alternate status from
						// hd. Unless the alternate equals the value from adz, it is resolved the
						// same way; hn marks that a fallback was used, so the message is kept as
						// plain status text rather than being reported as a warning. Without hd
						// there is no alternate status, and the fallback branch is taken.
						if (!string.IsNullOrEmpty(approvalStatusError))
						{
							if (hd != null && !string.Equals(hd.MetadataSettings.AlternateFolderContentApprovalStatus, b.y.adz(), StringComparison.InvariantCultureIgnoreCase))
							{
								approvalStatusError = mv(hd.MetadataSettings.AlternateFolderContentApprovalStatus, true);
								if (string.IsNullOrEmpty(approvalStatusError))
								{
									hn = true;
									approvalStatusError = b.y.aeo() + hd.MetadataSettings.AlternateFolderContentApprovalStatus + b.y.agt();
								}
							}
							else
							{
								hn = true;
								if (_destinationList.__n1c5b1d8e326d96069b1abf1a())
								{
									approvalStatusError = b.y.agu();
								}
								else
								{
									approvalStatusError = b.y.agv();
								}
							}
						}
						// A failure that did not fall back gets the agw prefix and is flagged as a
						// warning through qsvqbZ.
						if (!string.IsNullOrEmpty(approvalStatusError) && !hn)
						{
							approvalStatusError = lf(b.y.agw(), approvalStatusError);
							qsvqbZ = true;
						}
					}
					else
					{
						// Text from na takes the same warning path, without the status switch or
						// the fallback.
						approvalStatusError = lf(b.y.agw(), approvalStatusError);
						qsvqbZ = true;
					}
				}
				catch (Exception ex)
				{
					// An exception is only logged; approvalStatusError keeps whatever text it held
					// when the exception occurred.
					ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zb(), b.y.agx(), new object[]
					{
						b.y.agy(),
						ex.Message
					});
				}
				// Each of the two passes below runs only when at least one mapped column in hd has
				// the matching type name; PreProcessData and Y3zlt then append any errors to the same
				// MetadataValidationMessage.
				bool flag = false;
				if (hd != null)
				{
					foreach (MappingColumns mappingColumns in hd.ColumnMapping.Columns)
					{
						if (string.Equals(mappingColumns.type, b.y.agz(), StringComparison.InvariantCultureIgnoreCase))
						{
							flag = true;
							break;
						}
					}
				}
				if (flag)
				{
					string value2 = string.Empty;
					// PreProcessData receives it even when hi is false, and may set hh.
					value2 = PreProcessData(e, it, out hh);
					MetadataValidationMessage = lf(MetadataValidationMessage, value2);
					ubryP = (ubryP || MetadataValidationMessage != string.Empty);
				}
				bool flag2 = false;
				if (hd != null)
				{
					foreach (MappingColumns mappingColumns2 in hd.ColumnMapping.Columns)
					{
						if (string.Equals(mappingColumns2.type, b.y.aha(), StringComparison.InvariantCultureIgnoreCase))
						{
							flag2 = true;
							break;
						}
					}
				}
				if (flag2)
				{
					string value3 = string.Empty;
					// Y3zlt follows the same pattern as PreProcessData: same arguments, same merge
					// into MetadataValidationMessage, and it may set hh.
					value3 = Y3zlt(e, it, out hh);
					MetadataValidationMessage = lf(MetadataValidationMessage, value3);
					ubryP = (ubryP || MetadataValidationMessage != string.Empty);
				}
			}
			array = null;
		}

		private void CheckRequiredAttributes(RemoteSiteModel.LibraryFolder e)
		{
			// Adds the agp separator to text from earlier steps, unless the text already ends with
			// aay.
			if (MetadataValidationMessage != string.Empty && !MetadataValidationMessage.EndsWith(b.y.aay()))
			{
				MetadataValidationMessage += b.y.agp();
			}
			try
			{
				// Without gu, no attribute is checked and hh stays as earlier steps left it.
				if (gu != null)
				{
					foreach (RemoteSiteModel.RemoteListField value in (CollectionBase)_destinationList.GetListFields())
					{
						// An attribute counts as missing only if it is required, belongs to gu's
						// set, has no default, is not already mapped in _listCache.bbn and its value on
						// the item is empty. Each missing attribute sets hh, which makes mt reject
						// the item.
						if (value != null && value.q4CKF() && gu.FieldNames.Contains(value.GetInternalName()) && value.GetDefaultValue() == string.Empty && !_listCache.bbn.ContainsValue(value) && e != null && IsAttributeValueEmpty(e, value.GetInternalName()))
						{
							hh = true;
							if (MetadataValidationMessage != string.Empty && !MetadataValidationMessage.EndsWith(b.y.aay()))
							{
								MetadataValidationMessage += b.y.aay();
							}
							// Each missing attribute adds its display name between adk and agq,
							// after an aay separator when the message lacks one.
							MetadataValidationMessage = MetadataValidationMessage + b.y.adk() + value.GetDisplayName() + b.y.agq();
							ubryP = (ubryP || MetadataValidationMessage != string.Empty);
						}
					}
				}
			}
			catch (Exception ex)
			{
				// An exception stops the loop early. Attributes already flagged keep hh and their
				// messages.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.zf(), b.y.agr(), new object[]
				{
					b.y.ags(),
					ex.Message
				});
			}
		}

		/// <summary>
		/// Returns true when the property is null or its text is empty. Any exception while reading
		/// it also returns true, so the attribute is treated as missing.
		/// </summary>
		private bool IsAttributeValueEmpty(RemoteSiteModel.LibraryFolder e, string h)
		{
			bool result = true;
			try
			{
				result = (e.GetListItemProperties()[h] == null || string.IsNullOrEmpty(e.GetListItemProperties()[h].ToString()));
			}
			catch (Exception ex)
			{
				result = true;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.acn(), b.y.ago(), ex.Message);
			}
			return result;
		}

		private bool mt(RemoteSiteModel.LibraryFolder e)
		{
			// The order matters: CheckRequiredAttributes runs after ApplyFolderMetadata and ko,
			// because it reads MetadataValidationMessage and the item values those steps set.
			mr();
			ng(e);
			ms(e);
			pXiaR();
			ApplyFolderMetadata(e);
			ko();
			CheckRequiredAttributes(e);
			// The result starts as ErrorOccurred, so when umLokZ is false and no rule is
			// evaluated, a false hf yields -704 with _prepareInternalRuleError as the remark.
			MetadataRuleValidationResult metadataRuleValidationResult = MetadataRuleValidationResult.ErrorOccurred;
			string text = "";
			// Without fy or ZISES no rule applies, and the item passes this stage with hf true.
			if (fy || ZISES)
			{
				if (umLokZ)
				{
					metadataRuleValidationResult = ValidateMetadataRule(out text);
					if (metadataRuleValidationResult == MetadataRuleValidationResult.Satisfied)
					{
						// For Satisfied, hf is set when ImportIfRuleSatisfied is on. The
						// delete-rule settings are used only for the Ћ task type with Delete;
						// every other case uses the update-rule settings.
						if ((_taskType == b.y.Ћ() && _action == ItemActionOptions.Delete) ? _taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied : _taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
						{
							hf = true;
						}
					}
					else if (metadataRuleValidationResult == MetadataRuleValidationResult.NotSatisfied)
					{
						// For NotSatisfied, hf is set when ImportIfRuleSatisfied is off, using the
						// same choice of delete or update settings.
						if (_taskType == b.y.Ћ())
						{
							if (_action == ItemActionOptions.Delete)
							{
								if (!_taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied)
								{
									hf = true;
								}
							}
							else if (!_taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
							{
								hf = true;
							}
						}
						else if (!_taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
						{
							hf = true;
						}
					}
					else if (metadataRuleValidationResult == MetadataRuleValidationResult.ErrorOccurred)
					{
						// A rule evaluation error always rejects the item.
						hf = false;
					}
				}
				else
				{
					umLokZ = false;
				}
			}
			else
			{
				hf = true;
			}
			if (!hf)
			{
				// A rule error gives -704. A rule outcome that rejects the item gives 20 and is
				// counted in jw.
				if (metadataRuleValidationResult == MetadataRuleValidationResult.ErrorOccurred)
				{
					ResultNumber = -704;
					_actionStatus = b.y.agh();
					if (umLokZ)
					{
						ResultRemarks = text;
					}
					else
					{
						ResultRemarks = _prepareInternalRuleError;
					}
				}
				else
				{
					ResultNumber = 20;
					_actionStatus = b.y.agi();
					jw++;
				}
			}
			// Each message is recorded with its flag (iq, approvalStatusError, RHTEP, ir, _createdByErrorDescription, _modifiedByErrorDescription)
			// before the item's outcome is decided, so it is reported even when the item is
			// skipped.
			SetErrorOrWarningMessage(iq, hj);
			SetErrorOrWarningMessage(approvalStatusError, qsvqbZ);
			SetErrorOrWarningMessage(RHTEP, hk);
			SetErrorOrWarningMessage(ir, hl);
			SetErrorOrWarningMessage(_createdByErrorDescription, _isCreatedByError);
			SetErrorOrWarningMessage(_modifiedByErrorDescription, hm);
			// This applies only when no row matched but a table exists. The message gets the agj
			// prefix when the item will be rejected (hf false, hh or hg set), and agk otherwise.
			if (ubryP && !hi && ImportedMetadataTable != null)
			{
				if (!hf || hh || hg)
				{
					MetadataValidationMessage = lf(b.y.agj(), MetadataValidationMessage);
				}
				else
				{
					MetadataValidationMessage = lf(b.y.agk(), MetadataValidationMessage);
				}
			}
			if (ubryP && MetadataValidationMessage != string.Empty)
			{
				// gj is set on the first item whose matched row produces validation text; nothing
				// here clears it again.
				if (!gj && hi)
				{
					gj = true;
				}
				if (ResultRemarks != string.Empty && !ResultRemarks.EndsWith(b.y.aay()))
				{
					ResultRemarks += b.y.aay();
				}
				ResultRemarks = ResultRemarks + b.y.agl() + MetadataValidationMessage;
				// ne receives the current row in it together with the final message.
				ne(it, MetadataValidationMessage);
			}
			// Rejection here writes the result fields set above. The -800 path below is reached
			// only when hf holds and there are no blocking warnings.
			if (!hf || HasBlockingWarnings)
			{
				WriteItemResult();
				UpdateImportProcessUI();
				return false;
			}
			// A missing required value overrides any earlier status with -800, increments _fileErrors and
			// clears errorDetails.
			if (hh)
			{
				_fileErrors++;
				ResultNumber = -800;
				_actionStatus = b.y.agm();
				ResultRemarks = b.y.agn();
				errorDetails = string.Empty;
				WriteItemResult();
				UpdateImportProcessUI();
				return false;
			}
			return true;
		}

		/// <summary>
		/// Writes one value onto the folder and returns the chosen helper's text; an exception's
		/// message is returned instead. by carries the helper's output value, and it stays empty if
		/// nothing sets it.
		/// </summary>
		private string mm(RemoteSiteModel.LibraryFolder e, RemoteSiteModel.RemoteListField h, string @as, out string by)
		{
			string text = string.Empty;
			string result = string.Empty;
			by = string.Empty;
			try
			{
				if (h.GetFieldTypeName() == b.y.afw())
				{
					result = uBzz8Z(e, h, @as, out by);
				}
				else if (h.GetFieldTypeName() == b.y.afx() || h.GetFieldTypeName() == b.y.afy())
				{
					result = ly(e, h, @as, out by);
				}
				else if (h.GetFieldTypeName() == b.y.afz())
				{
					// For the afz type, a non-empty result gets aga appended. The property is
					// always set to agb followed by by, even when lt reports text.
					result = lt(@as, out by);
					if (!string.IsNullOrEmpty(result))
					{
						result += b.y.aga();
					}
					text = b.y.agb() + by;
					e.SetPropertyValue(h.GetInternalName(), text);
				}
				else
				{
					string arg = h.GetFieldTypeName();
					if (arg != null)
					{
						// Three type names set the field's DateTimeKind to Local, and agf calls
						// N3MyoZ. Both happen before the compiled value is staged through
						// GetCompiledValue.
						if (arg == b.y.agc() || arg == b.y.agd() || arg == b.y.age())
						{
							e.SetSpecialFieldValue(h.GetInternalName(), DateTimeKind.Local);
						}
						else if (arg == b.y.agf())
						{
							e.N3MyoZ(h.GetInternalName());
						}
					}
					result = h.GetCompiledValue(@as, ref by, ref text, false);
					e.StageMetadataValue(h.GetInternalName(), by);
				}
			}
			catch (Exception ex)
			{
				result = ex.Message;
				ErrorLog.ActiveErrorLogWriter.WriteToLog(b.y.ado(), b.y.agg(), ex.Message);
			}
			return result;
		}

		/// <summary>
		/// Sets the created date and then the modified date; the two blocks follow the same steps.
		/// If the preliminary check CheckServiceStatusForSystemDate returns text, it is reported as a warning and the option
		/// switch is skipped.
		/// </summary>
		private void ApplyFolderDateMetadata(RemoteSiteModel.LibraryFolder e)
		{
			// Clears hn, hk and RHTEP so that a message from a previous item is not reported
			// again.
			if (_taskSettings.Metadata.ImportFolderCreatedDate)
			{
				string text = "";
				string text2 = "";
				hn = false;
				hk = false;
				RHTEP = "";
				text2 = CheckServiceStatusForSystemDate(false, true);
				if (string.IsNullOrEmpty(text2))
				{
					switch (_taskSettings.Metadata.FolderCreatedDateOptions)
					{
					case MetadataSystemDateUpdateOptions.CurrentDate:
						_folderTimeCreated = DateTime.Now;
						break;
					case MetadataSystemDateUpdateOptions.SpecifyDateValue:
						_folderTimeCreated = DateTime.MinValue;
						try
						{
							// The value is parsed with the current culture. On failure an error is
							// built and Now is used, so a date is still staged.
							_folderTimeCreated = DateTime.Parse(_taskSettings.Metadata.FolderCreatedDate, CultureInfo.CurrentCulture);
						}
						catch (Exception ex)
						{
							text2 = string.Concat(new string[]
							{
								b.y.afk(),
								ex.Message,
								b.y.afl(),
								_taskSettings.Metadata.FolderCreatedDate,
								b.y.afm()
							});
							_folderTimeCreated = DateTime.Now;
						}
						break;
					case MetadataSystemDateUpdateOptions.MatchingColumn:
						_folderTimeCreated = DateTime.MinValue;
						// This needs a matched row; without one, _folderTimeCreated stays MinValue
						// and no error is raised.
						if (it != null)
						{
							if (ImportedMetadataTable.Columns.Contains(_taskSettings.Metadata.FolderCreatedDate))
							{
								text = it[_taskSettings.Metadata.FolderCreatedDate].ToString();
							}
							else
							{
								// A missing column parses the current time's text, so a value
								// exists, and records a missing-column error.
								text = DateTime.Now.ToString();
								text2 = b.y.aek() + _taskSettings.Metadata.FolderCreatedDate + b.y.ael();
							}
							// With DateFormat dd/MM/yyyy and TimeFormat HH:mm, the pattern is
							// those two joined by aam, and the cell must match it exactly under
							// InvariantCulture. If the joined pattern trims to nothing, culture
							// parsing is used instead.
							string str = _taskSettings.Lookup.DateFormat + b.y.aam() + _taskSettings.Lookup.TimeFormat;
							try
							{
								if (str.Trim() == "")
								{
									_folderTimeCreated = DateTime.Parse(text, CultureInfo.CurrentCulture);
								}
								else
								{
									_folderTimeCreated = DateTime.ParseExact(text, str.Trim(), CultureInfo.InvariantCulture);
								}
							}
							catch (Exception ex2)
							{
								// In the missing-column case, the current time's text may fail the
								// exact pattern, and this message then replaces the missing-column
								// one.
								text2 = string.Concat(new string[]
								{
									b.y.adk(),
									_taskSettings.Metadata.FolderCreatedDate,
									b.y.afn(),
									ex2.Message,
									b.y.aam(),
									StringFormat.Quotes(text)
								});
								_folderTimeCreated = DateTime.Now;
							}
						}
						break;
					// Rule-based options take the item's own date into _folderTimeCreatedUtc; when _folderTimeCreatedUtc is still
					// MinValue the chosen _folderTimeCreated value is written instead.
					case MetadataSystemDateUpdateOptions.RuleAuthorModifiedDate:
					case MetadataSystemDateUpdateOptions.RuleAuthorCreatedDate:
					{
						string text4 = "";
						try
						{
							// Only _folderTimeCreatedUtc is set here; _folderTimeCreated keeps its
							// previous value. On failure it falls back to MinValue, so the
							// explicit value is staged instead.
							_folderTimeCreatedUtc = e.GetTimeCreated();
						}
						catch (Exception ex3)
						{
							text2 = string.Concat(new string[]
							{
								b.y.afk(),
								ex3.Message,
								b.y.afl(),
								text4,
								b.y.afm()
							});
							_folderTimeCreatedUtc = DateTime.MinValue;
						}
						break;
					}
					default:
						// An unrecognised option yields an error naming the option.
						text2 = b.y.aeu() + _taskSettings.Metadata.FolderCreatedDateOptions.ToString() + b.y.afo();
						break;
					}
					if (!string.IsNullOrEmpty(text2))
					{
						// An alternate date applies only with hd and the aec task type. A
						// successful parse clears the error and replaces it with a plain aeo/afq
						// message, marked by hn. A failed parse leaves hn false, so the message
						// becomes a warning.
						if (hd != null)
						{
							if (_taskType == b.y.aec())
							{
								if (!string.Equals(hd.MetadataSettings.AlternateFolderCreatedDate, b.y.adz(), StringComparison.InvariantCultureIgnoreCase))
								{
									_folderTimeCreated = DateTime.MinValue;
									try
									{
										_folderTimeCreated = DateTime.Parse(hd.MetadataSettings.AlternateFolderCreatedDate, CultureInfo.CurrentCulture);
										text2 = string.Empty;
									}
									catch (Exception ex4)
									{
										_folderTimeCreated = DateTime.MinValue;
										text2 = string.Concat(new string[]
										{
											b.y.afk(),
											ex4.Message,
											b.y.afl(),
											hd.MetadataSettings.AlternateFolderCreatedDate,
											b.y.afp()
										});
									}
									if (string.IsNullOrEmpty(text2))
									{
										text2 = b.y.aeo() + hd.MetadataSettings.AlternateFolderCreatedDate + b.y.afq();
										hn = true;
									}
								}
								else
								{
									// When the alternate equals adz, the message cites today's
									// short date, but _folderTimeCreated itself is left unchanged.
									hn = true;
									text2 = b.y.aeo() + DateTime.Now.ToShortDateString() + b.y.afq();
								}
							}
						}
					}
					if (!string.IsNullOrEmpty(text2))
					{
						if (hn)
						{
							// A fallback message is stored as plain text. Any other error gets the
							// afr prefix and sets hk, which mt passes to SetErrorOrWarningMessage.
							RHTEP = text2;
						}
						else
						{
							RHTEP = lf(b.y.afr(), text2);
							hk = true;
						}
					}
					// Attribute-kind toggling around the write means an explicit value is stored
					// as Unspecified and a rule date as Utc; _destinationList is always left in Utc.
					if (e.GetWeb().__n3bb7b983834f2523ff7a01f9())
					{
						RemoteSiteModel.RemoteListField attribute = _destinationList.GetListFields().GetByInternalNameOrTitle(b.y.acb());
						if (_folderTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
						{
							_destinationList.SetDateTimeKind(DateTimeKind.Unspecified);
							e.GetListItems().StageMetadataValue(attribute, _folderTimeCreated.ToString(b.y.afs()));
							e.SetSpecialFieldValue(b.y.acb(), DateTimeKind.Unspecified);
							_destinationList.SetDateTimeKind(DateTimeKind.Utc);
						}
						else
						{
							_destinationList.SetDateTimeKind(DateTimeKind.Utc);
							e.GetListItems().StageMetadataValue(attribute, _folderTimeCreatedUtc.ToString(b.y.afs()));
							e.SetSpecialFieldValue(b.y.acb(), DateTimeKind.Utc);
						}
					}
				}
				else
				{
					// Text from the preliminary check is always treated as a warning.
					RHTEP = lf(b.y.afr(), text2);
					hk = true;
				}
			}
			// This block mirrors the created block using _folderTimeLastModified, hl and ir, and
			// it also clears _modifiedByErrorDescription.
			if (_taskSettings.Metadata.ImportFolderModifiedDate)
			{
				string text5 = "";
				string text6 = "";
				hn = false;
				hl = false;
				_modifiedByErrorDescription = "";
				text6 = CheckServiceStatusForSystemDate(false, false);
				if (string.IsNullOrEmpty(text6))
				{
					switch (_taskSettings.Metadata.FolderModifiedDateOptions)
					{
					case MetadataSystemDateUpdateOptions.CurrentDate:
						_folderTimeLastModified = DateTime.Now;
						break;
					case MetadataSystemDateUpdateOptions.SpecifyDateValue:
						_folderTimeLastModified = DateTime.MinValue;
						try
						{
							_folderTimeLastModified = DateTime.Parse(_taskSettings.Metadata.FolderModifiedDate, CultureInfo.CurrentCulture);
						}
						catch (Exception ex5)
						{
							text6 = string.Concat(new string[]
							{
								b.y.afk(),
								ex5.Message,
								b.y.afl(),
								_taskSettings.Metadata.FolderModifiedDate,
								b.y.afm()
							});
							_folderTimeLastModified = DateTime.Now;
						}
						break;
					case MetadataSystemDateUpdateOptions.MatchingColumn:
						// Unlike the created block, this starts at Now, so without a matched row
						// the current time is staged.
						_folderTimeLastModified = DateTime.Now;
						if (it != null)
						{
							if (ImportedMetadataTable.Columns.Contains(_taskSettings.Metadata.FolderModifiedDate))
							{
								text5 = it[_taskSettings.Metadata.FolderModifiedDate].ToString();
							}
							else
							{
								text5 = DateTime.Now.ToString();
								text6 = b.y.aek() + _taskSettings.Metadata.FolderModifiedDate + b.y.ael();
							}
							string str = _taskSettings.Lookup.DateFormat + b.y.aam() + _taskSettings.Lookup.TimeFormat;
							try
							{
								if (str.Trim() == "")
								{
									_folderTimeLastModified = DateTime.Parse(text5, CultureInfo.CurrentCulture);
								}
								else
								{
									_folderTimeLastModified = DateTime.ParseExact(text5, str.Trim(), CultureInfo.InvariantCulture);
								}
							}
							catch (Exception ex6)
							{
								text6 = string.Concat(new string[]
								{
									b.y.adk(),
									_taskSettings.Metadata.FolderModifiedDate,
									b.y.afn(),
									ex6.Message,
									b.y.aam(),
									StringFormat.Quotes(text5)
								});
								// A parse failure here leaves MinValue, not Now as in the created
								// block, and that value is what gets staged.
								_folderTimeLastModified = DateTime.MinValue;
							}
						}
						break;
					case MetadataSystemDateUpdateOptions.RuleAuthorModifiedDate:
					case MetadataSystemDateUpdateOptions.RuleAuthorCreatedDate:
					{
						string text8 = "";
						try
						{
							// Only _folderTimeLastModifiedUtc is set here; the Utc branch below
							// stages it unless it is MinValue.
							_folderTimeLastModifiedUtc = e.GetTimeModified();
						}
						catch (Exception ex7)
						{
							text6 = string.Concat(new string[]
							{
								b.y.afk(),
								ex7.Message,
								b.y.afl(),
								text8,
								b.y.afm()
							});
							_folderTimeLastModifiedUtc = DateTime.MinValue;
						}
						break;
					}
					default:
						text6 = b.y.aeu() + _taskSettings.Metadata.FolderModifiedDateOptions.ToString() + b.y.aft();
						break;
					}
					if (!string.IsNullOrEmpty(text6))
					{
						if (hd != null)
						{
							if (_taskType == b.y.aec())
							{
								if (!string.Equals(hd.MetadataSettings.AlternateFolderModifiedDate, b.y.adz(), StringComparison.InvariantCultureIgnoreCase))
								{
									_folderTimeLastModified = DateTime.MinValue;
									try
									{
										_folderTimeLastModified = DateTime.Parse(hd.MetadataSettings.AlternateFolderModifiedDate, CultureInfo.CurrentCulture);
										text6 = string.Empty;
									}
									catch (Exception ex8)
									{
										_folderTimeLastModified = DateTime.MinValue;
										text6 = string.Concat(new string[]
										{
											b.y.afk(),
											ex8.Message,
											b.y.afl(),
											hd.MetadataSettings.AlternateFolderModifiedDate,
											b.y.afp()
										});
									}
									if (string.IsNullOrEmpty(text6))
									{
										// The alternate modified date is reported with afu in
										// place of afq, and is otherwise handled as in the created
										// block.
										text6 = b.y.aeo() + hd.MetadataSettings.AlternateFolderModifiedDate + b.y.afu();
										hn = true;
									}
								}
								else
								{
									hn = true;
									text6 = b.y.aeo() + DateTime.Now.ToShortDateString() + b.y.afu();
								}
							}
						}
					}
					if (!string.IsNullOrEmpty(text6))
					{
						if (hn)
						{
							ir = text6;
						}
						else
						{
							ir = lf(b.y.afv(), text6);
							hl = true;
						}
					}
					if (e.GetWeb().__n3bb7b983834f2523ff7a01f9())
					{
						RemoteSiteModel.RemoteListField attribute2 = _destinationList.GetListFields().GetByInternalNameOrTitle(b.y.Р());
						if (_folderTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
						{
							_destinationList.SetDateTimeKind(DateTimeKind.Unspecified);
							e.GetListItems().StageMetadataValue(attribute2, _folderTimeLastModified.ToString(b.y.afs()));
							e.SetSpecialFieldValue(b.y.Р(), DateTimeKind.Unspecified);
							_destinationList.SetDateTimeKind(DateTimeKind.Utc);
							// Both branches return, ending the method once the modified date is
							// staged.
							return;
						}
						_destinationList.SetDateTimeKind(DateTimeKind.Utc);
						e.GetListItems().StageMetadataValue(attribute2, _folderTimeLastModifiedUtc.ToString(b.y.afs()));
						e.SetSpecialFieldValue(b.y.Р(), DateTimeKind.Utc);
						return;
					}
				}
				else
				{
					hl = true;
					ir = lf(b.y.afv(), text6);
				}
			}
		}
	}
}

/*
 * Sets the created and modified system dates of a SharePoint folder during an import, following
 * per-task metadata options. Each half runs only when its import flag is on. It first asks
 * CheckServiceStatusForSystemDate for a blocking message, then takes a date from the clock, a user
 * string, a metadata column or the folder itself. A failure can be replaced by an alternate date
 * from the mapping settings, which turns the error into a warning. The results stay in instance
 * fields (dates, error flags, descriptions) and are written to the folder's list item only for
 * document library folders.
 */
using System;
using System.Web.Services.Description;
using Pelvera.DMS;
using Pelvera.DMS.AllList;
using Pelvera.DMS.Controls;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.Error;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.Model;
using Pelvera.Windows.Application.Text;
using Pelvera.XPlica.Exporting;


namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
		/// <summary>
		/// The created and modified halves are independent. The shared locals and _haswarning are
		/// cleared at the start of each half, so a warning from the created date does not carry
		/// into the modified date.
		/// </summary>
		private void SetSystemDates(SharePointFolder targetFolder)
		{
			string dateVal = string.Empty;
			string errorVal = string.Empty;
			string addString = string.Empty;

			#region Created Date

			if (_taskSettings.Metadata.ImportFolderCreatedDate)
			{
				errorVal = string.Empty;
				dateVal = string.Empty;
				addString = string.Empty;
				_haswarning = false;
				_isCreatedDateError = false;
				_createdDateErrorDescription = string.Empty;

				// A non-empty message here skips option handling and the field write, and the else
				// branch at the end of this region records it as an error.
				errorVal = CheckServiceStatusForSystemDate(false, true);
				if (string.IsNullOrEmpty(errorVal))
				{
					switch (_taskSettings.Metadata.FolderCreatedDateOptions)
					{
						case MetadataSystemDateUpdateOptions.ImportDate:
							_folderTimeCreated = DateTime.Now;
							break;

						case MetadataSystemDateUpdateOptions.UserDate:
							// Starting at MinValue means a value is present only if the parse
							// succeeds; on failure the catch substitutes the current time and
							// records the bad text.
							_folderTimeCreated = DateTime.MinValue;
							try
							{
								_folderTimeCreated = DateTime.Parse(_taskSettings.Metadata.FolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
							}
							catch (System.Exception ex)
							{
								errorVal = i.np() + ex.Message + i.nq() + _taskSettings.Metadata.FolderCreatedDate + i.ek();
								_folderTimeCreated = DateTime.Now;
							}
							break;

						case MetadataSystemDateUpdateOptions.DateFromMetadata:
							_folderTimeCreated = DateTime.MinValue;
							// With no metadata row nothing is parsed and no error is raised, so
							// the created date stays MinValue.
							if (_metadataRow != null)
							{
								if (_metadataTable.Columns.Contains(_taskSettings.Metadata.FolderCreatedDate))
								{
									dateVal = _metadataRow[_taskSettings.Metadata.FolderCreatedDate].ToString();
								}
								else
								{
									// A missing column still yields a current-time string to
									// parse, so the date falls back to now; if the parse below
									// fails, its message overwrites this one.
									dateVal = DateTime.Now.ToString();
									errorVal = i.mr() + _taskSettings.Metadata.FolderCreatedDate + i.ms();
								}
								// When the combined lookup format trims to empty, the value is
								// parsed loosely in the current culture; otherwise it must match
								// that format exactly, read with the invariant culture.
								string formatString = _taskSettings.Lookup.DateFormat + i.fi() + _taskSettings.Lookup.TimeFormat;
								try
								{
									if (formatString.Trim() == "")
									{
										_folderTimeCreated = DateTime.Parse(dateVal, System.Globalization.CultureInfo.CurrentCulture);
									}
									else
									{
										_folderTimeCreated = DateTime.ParseExact(dateVal, formatString.Trim(), System.Globalization.CultureInfo.InvariantCulture);
									}
								}
								catch (System.Exception ex)
								{
									errorVal = i.ej() + _taskSettings.Metadata.FolderCreatedDate + i.nr() + ex.Message + i.fi() + StringFormat.Quotes(dateVal);
									// A failed parse falls back to the current time, not MinValue.
									// The modified-date branch does the same.
									_folderTimeCreated = DateTime.Now;
								}
							}

							break;


						case MetadataSystemDateUpdateOptions.UseOtherDate:
						case MetadataSystemDateUpdateOptions.CurrentDocumentModifiedDate:

							addString = "";
							try
							{
								// These options read the date already stored on the folder into
								// the UTC field; addString is empty, so a failure message carries
								// no value text.
								_folderTimeCreatedUtc = targetFolder.GetCreatedDate();

							}
							catch (System.Exception ex)
							{
								errorVal = i.np() + ex.Message + i.nq() + addString + i.ek();
								_folderTimeCreatedUtc = DateTime.MinValue;
							}
							break;


						// An unrecognised option leaves the date fields as they were and only
						// records an error.
						default:
							errorVal = i.my() + _taskSettings.Metadata.FolderCreatedDateOptions.ToString() + i.ns();
							break;
					}

					// Recovery is tried only when something failed, mapping settings exist and the
					// task type equals i.қ(); other failures go straight to error reporting.
					if (!string.IsNullOrEmpty(errorVal) && _mappingSettings != null)
					{
						if (_taskType == i.қ())
						{
							// Unless the alternate equals i.і() ignoring case, it is parsed in the
							// current culture. Success clears the error and replaces it with a
							// warning naming the alternate; failure leaves the date at MinValue
							// with an error.
							if (!string.Equals(_mappingSettings.MetadataSettings.AlternateFolderCreatedDate, i.і(), StringComparison.InvariantCultureIgnoreCase))
							{
								_folderTimeCreated = DateTime.MinValue;
								try
								{
									_folderTimeCreated = DateTime.Parse(_mappingSettings.MetadataSettings.AlternateFolderCreatedDate, System.Globalization.CultureInfo.CurrentCulture);
									errorVal = string.Empty;
								}
								catch (System.Exception ex)
								{
									_folderTimeCreated = DateTime.MinValue;
									errorVal = i.np() + ex.Message + i.nq() + _mappingSettings.MetadataSettings.AlternateFolderCreatedDate + i.nt();
								}
								if (string.IsNullOrEmpty(errorVal))
								{
									errorVal = i.nb() + _mappingSettings.MetadataSettings.AlternateFolderCreatedDate + i.nu();
									_haswarning = true;
								}
							}
							else
							{
								// The date already computed stays in place; only the warning text
								// carries today's short date.
								_haswarning = true;
								errorVal = i.nb() + DateTime.Now.ToShortDateString() + i.nu();
							}
						}


					}
					// Warnings are stored as raw text without setting the error flag; errors are
					// wrapped by AppendActionString with i.nv() and flagged.
					if (!string.IsNullOrEmpty(errorVal))
					{
						if (_haswarning)
						{
							_createdDateErrorDescription = errorVal;
						}
						else
						{
							_createdDateErrorDescription = AppendActionString(i.nv(), errorVal);
							_isCreatedDateError = true;
						}
					}


					// Only document library folders receive the write; for other folders the
					// computed date and messages remain in the fields.
					if (targetFolder.GetBaseType().IsDocumentLibraryFolder())
					{
						ListField fld = _destinationList.GetListFields().GetFieldByName(i.bw());
						// A UTC value of MinValue means no folder date was read, so the locally
						// computed date is written with unspecified kind; otherwise the UTC value
						// is written as UTC. For example, a successful GetCreatedDate takes the
						// else branch, while an ImportDate run with the UTC field at MinValue
						// takes this one.
						if (_folderTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
						{
							_destinationList.SetDateTimeKind(DateTimeKind.Unspecified);
							targetFolder.GetListItems().SetSpecificFieldValue(fld, _folderTimeCreated.ToString(i.dv()));
							targetFolder.SetSpecialFieldValue(i.bw(), DateTimeKind.Unspecified);
							// Restoring UTC after the unspecified write means both branches leave
							// the list in UTC mode for later writes.
							_destinationList.SetDateTimeKind(DateTimeKind.Utc);
						}
						else
						{
							_destinationList.SetDateTimeKind(DateTimeKind.Utc);
							targetFolder.GetListItems().SetSpecificFieldValue(fld, _folderTimeCreatedUtc.ToString(i.dv()));
							targetFolder.SetSpecialFieldValue(i.bw(), DateTimeKind.Utc);
						}
					}
				}
				else
				{
					_createdDateErrorDescription = AppendActionString(i.nv(), errorVal);
					_isCreatedDateError = true;
				}
			}

			#endregion

			#region Modified Date
			// Mirrors the created-date region, using the modified-date fields, i.ny() as the
			// action label and i.bv() as the list field.
			if (_taskSettings.Metadata.ImportFolderModifiedDate)
			{
				errorVal = string.Empty;
				dateVal = string.Empty;
				addString = string.Empty;
				_haswarning = false;
				_isModifiedDateError = false;
				_modifiedByErrorDescription = string.Empty;

				// Same check as for the created date, but with false as the second argument.
				errorVal = CheckServiceStatusForSystemDate(false, false);
				if (string.IsNullOrEmpty(errorVal))
				{

					switch (_taskSettings.Metadata.FolderModifiedDateOptions)
					{
						case MetadataSystemDateUpdateOptions.ImportDate:
							_folderTimeLastModified = System.DateTime.Now;
							break;

						case MetadataSystemDateUpdateOptions.UserDate:
							_folderTimeLastModified = System.DateTime.MinValue;
							try
							{
								_folderTimeLastModified = DateTime.Parse(_taskSettings.Metadata.FolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);
							}
							catch (System.Exception ex)
							{
								errorVal = i.np() + ex.Message + i.nq() + _taskSettings.Metadata.FolderModifiedDate + i.ek();
								_folderTimeLastModified = System.DateTime.Now;
							}
							break;

						case MetadataSystemDateUpdateOptions.DateFromMetadata:
							// Unlike the created-date half, this starts at the current time, so a
							// missing metadata row leaves the modified date at now rather than
							// MinValue.
							_folderTimeLastModified = System.DateTime.Now;

							if (_metadataRow != null)
							{
								if (_metadataTable.Columns.Contains(_taskSettings.Metadata.FolderModifiedDate))
								{
									dateVal = _metadataRow[_taskSettings.Metadata.FolderModifiedDate].ToString();
								}
								else
								{
									dateVal = DateTime.Now.ToString();

									errorVal = i.mr() + _taskSettings.Metadata.FolderModifiedDate + i.ms();
								}
								string formatString = _taskSettings.Lookup.DateFormat + i.fi() + _taskSettings.Lookup.TimeFormat;
								try
								{
									if (formatString.Trim() == "")
									{
										_folderTimeLastModified = DateTime.Parse(dateVal, System.Globalization.CultureInfo.CurrentCulture);
									}
									else
									{
										_folderTimeLastModified = DateTime.ParseExact(dateVal, formatString.Trim(), System.Globalization.CultureInfo.InvariantCulture);
									}
								}
								catch (System.Exception ex)
								{
									errorVal = i.ej() + _taskSettings.Metadata.FolderModifiedDate + i.nr() + ex.Message + i.fi() + StringFormat.Quotes(dateVal);
									// As in the created-date branch, a failed parse falls back
									// to the current time.
									_folderTimeLastModified = DateTime.Now;
								}
							}
							break;

						case MetadataSystemDateUpdateOptions.UseOtherDate:
						case MetadataSystemDateUpdateOptions.CurrentDocumentModifiedDate:
							addString = "";

							try
							{
								// Reads the folder's stored modified date into the UTC field,
								// which then selects the UTC write below.
								_folderTimeLastModifiedUtc = targetFolder.GetLastModifiedDate();
							}
							catch (System.Exception ex)
							{
								errorVal = i.np() + ex.Message + i.nq() + addString + i.ek();
								// Resetting to MinValue makes the write below use the locally held
								// modified date.
								_folderTimeLastModifiedUtc = DateTime.MinValue;
							}
							break;

						default:
							errorVal = i.my() + _taskSettings.Metadata.FolderModifiedDateOptions.ToString() + i.nw();
							break;
					}
					// Same recovery as for the created date, using AlternateFolderModifiedDate and
					// i.nx() as the warning ending.
					if (!string.IsNullOrEmpty(errorVal) && _mappingSettings != null)
					{
						if (_taskType == i.қ())
						{
							if (!string.Equals(_mappingSettings.MetadataSettings.AlternateFolderModifiedDate, i.і(), StringComparison.InvariantCultureIgnoreCase))
							{
								_folderTimeLastModified = DateTime.MinValue;
								try
								{
									_folderTimeLastModified = DateTime.Parse(_mappingSettings.MetadataSettings.AlternateFolderModifiedDate, System.Globalization.CultureInfo.CurrentCulture);

									errorVal = string.Empty;
								}
								catch (System.Exception ex)
								{
									_folderTimeLastModified = DateTime.MinValue;
									errorVal = i.np() + ex.Message + i.nq() + _mappingSettings.MetadataSettings.AlternateFolderModifiedDate + i.nt();
								}
								if (string.IsNullOrEmpty(errorVal))
								{
									errorVal = i.nb() + _mappingSettings.MetadataSettings.AlternateFolderModifiedDate + i.nx();
									_haswarning = true;
								}
							}
							else
							{
								_haswarning = true;
								errorVal = i.nb() + DateTime.Now.ToShortDateString() + i.nx();
							}
						}
					}

					// As above, a warning keeps its raw text unflagged, while an error is wrapped
					// with i.ny() and sets _isModifiedDateError.
					if (!string.IsNullOrEmpty(errorVal))
					{
						if (_haswarning)
						{
							_modifiedDateErrorDescription = errorVal;
						}
						else
						{
							_modifiedDateErrorDescription = AppendActionString(i.ny(), errorVal);
							_isModifiedDateError = true;
						}
					}

					if (targetFolder.GetBaseType().IsDocumentLibraryFolder())
					{
						ListField fld = _destinationList.GetListFields().GetFieldByName(i.bv());

						// Same choice as for the created date: MinValue in the UTC field selects
						// the local date with unspecified kind.
						if (_folderTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
						{
							_destinationList.SetDateTimeKind(DateTimeKind.Unspecified);
							targetFolder.GetListItems().SetSpecificFieldValue(fld, _folderTimeLastModified.ToString(i.dv()));
							targetFolder.SetSpecialFieldValue(i.bv(), DateTimeKind.Unspecified);
							_destinationList.SetDateTimeKind(DateTimeKind.Utc);
						}
						else
						{
							_destinationList.SetDateTimeKind(DateTimeKind.Utc);
							targetFolder.GetListItems().SetSpecificFieldValue(fld, _folderTimeLastModifiedUtc.ToString(i.dv()));
							targetFolder.SetSpecialFieldValue(i.bv(), DateTimeKind.Utc);
						}
					}
				}
				else
				{
					// A blocking service-status message marks the modified date as failed without
					// writing anything to the folder.
					_isModifiedDateError = true;
					_modifiedDateErrorDescription = AppendActionString(i.ny(), errorVal);
				}
			}
			#endregion
		}


	}
}

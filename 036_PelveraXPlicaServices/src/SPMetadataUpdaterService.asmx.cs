/*
 * Exposes SharePoint operations as SOAP methods that read and write the request's web for a remote
 * client. They cover system dates, users, approval status and fields of list items, attachments,
 * permissions, views, alerts, workflow associations, columns, content types, features, lists and
 * subwebs. A client first calls Verify with ServiceHeader to get a ticket. Later calls carry that
 * ticket in UpdaterHeader or FetcherHeader, which IsValueValid and IsFetcherHeaderValid check for
 * the methods that call them. Nearly every method works on SPContext.Current.Web without disposing
 * it. Failures either become SoapException client faults, usually prefixed by a
 * ServiceConstantsAdapter message, or are collected into returned strings while processing
 * continues.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml;

using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.Workflow;
using Microsoft.SharePoint.Portal.WebControls;

using Microsoft.Office.Server.Audience;
using Microsoft.Office.Server.ApplicationRegistry.MetadataModel;
using Microsoft.Office.Server.ApplicationRegistry.Runtime;
using Microsoft.Office.Server.ApplicationRegistry.Infrastructure;

namespace Pelvera.XPlica.Services
{
	[WebService(Namespace = "http://schemas.microsoft.com/sharepoint/soap/")]
	[WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
	public partial class SPMetadataUpdaterService : System.Web.Services.WebService
	{
		/// <summary>
		/// Bound in both directions for Verify: the client sends parity and version in it, and
		/// Verify writes the issued ticket back into the same object for the SOAP response.
		/// </summary>
		public SPServiceHeader ServiceHeader;
		/// <summary>
		/// Filled from the request by the SOAP runtime for methods tagged with it. IsValueValid
		/// reads its ticket, request token and request parity. It stays null when the client sent
		/// no such header.
		/// </summary>
		public SPMetadataUpdaterHeader UpdaterHeader;
		/// <summary>
		/// Filled from the request for methods tagged with it. IsFetcherHeaderValid reads its
		/// ticket and fetch request parity, and faults when the header is absent.
		/// </summary>
		public SPMetadataFetcherHeader FetcherHeader;
		public ViewDetails viewDetails;

		public SPMetadataUpdaterService()
		{
		}

		/// <summary>
		/// Reports whether the list at listUrl in the current web has its own permissions instead
		/// of inheriting them. The URL is resolved by SPWeb.GetList. Any exception it raises for a
		/// URL that does not resolve is not caught here and reaches the client as a fault from the
		/// SOAP runtime.
		/// </summary>
		[WebMethod]		
        [SoapHeader("ServiceHeader", Direction = SoapHeaderDirection.InOut)]
		public bool HasUniqueRoleAssignments(string listUrl)
		{
            SPWeb web = SPContext.Current.Web;
            SPList list = web.GetList(listUrl);

            if (list.HasUniqueRoleAssignments)
                return true;

            return false;
		}

		/// <summary>
		/// Issues a session ticket. It returns true with a new ticket in ServiceHeader only when
		/// the header is present, its parity is accepted, its version equals VersionNumber() and
		/// the current web can be read. A missing header, rejected parity or wrong version faults
		/// instead. An unreadable web returns false with an empty ticket.
		/// </summary>
		[WebMethod]		
		[SoapHeader("ServiceHeader", Direction = SoapHeaderDirection.InOut)]
		public bool Verify()
		{
			SPWeb objWeb = null;
			bool blnResult = false;
			if (ServiceHeader != null)
			{
				// Cleared before any check, so a client never gets back the ticket value it sent
				// in. Every path that does not reach GenerateTicket leaves it empty.
				ServiceHeader.ServiceTicket = string.Empty;				
				// IsParityValid may throw its own ServiceParityException fault when the parity
				// text cannot be converted. A parity that converts but differs yields false and
				// the UnknownClient fault below.
				if ((ServiceHeader.ServiceParity != null) && (this.IsParityValid(ServiceHeader.ServiceParity)))
				{
					// The version check runs only after parity passed. A null version and any
					// value not exactly equal to VersionNumber() both raise a SoapHeaderException,
					// which marks the fault as caused by a header.
					if( (ServiceHeader.ServiceVersion == null) || 
						(ServiceHeader.ServiceVersion != ServiceConstantsAdapter.VersionNumber()))
					{
						throw new SoapHeaderException(ServiceConstantsAdapter.InvalidHeaderVersion(),
							SoapException.ClientFaultCode);
					}

					// A failure while reading the context web is turned into a false result, so
					// the client sees true or false rather than an error.
					try
					{
						objWeb = SPContext.Current.Web;					

						if (objWeb != null)
							blnResult = true;
						else
							blnResult = false;
					}
					catch (Exception)
					{
						blnResult = false;
					}
					finally
					{
						// Drops only the local reference; the context web is owned by SPContext
						// and is not disposed here.
						objWeb = null;
					}
					
					if (blnResult)
					{
						// The ticket is created only after every check passed, and it reaches the
						// client through the InOut header.
						ServiceHeader.ServiceTicket = this.GenerateTicket();
					}
				}
				else
				{
					throw new SoapException(ServiceConstantsAdapter.UnknownClient(),
						SoapException.ClientFaultCode);
				}
			}
			else
			{
				// Builds an empty header before faulting, so the field is no longer null when the
				// NullServiceHeader fault is thrown.
				ServiceHeader = new SPServiceHeader();
				ServiceHeader.ServiceTicket = string.Empty;
				ServiceHeader.ServiceParity = string.Empty;
				ServiceHeader.ServiceVersion = string.Empty;
				throw new SoapException(ServiceConstantsAdapter.NullServiceHeader(), 
					SoapException.ClientFaultCode);
			}
			// Reached only with valid parity and version; false here means the context web was
			// null or threw.
			return blnResult;
		}
		
		/// <summary>
		/// Rewrites created and modified dates, creator and editor, and approval status of the file
		/// or folder at itemUrl. After the header check and the UTC conversion, a folder goes
		/// through the first branch. A file either gets an empty file created with chosen users, or
		/// has its existing item's metadata written by one of four paths chosen from the UpdateType
		/// flags. Failures inside those paths surface as SoapExceptions.
		/// </summary>
		[WebMethod]		
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
		public void UpdateSystemMetadata(
			string itemUrl, 
			SPMetadataUpdateDetails details  )
		{
			// The context web is used for lookups, user resolution and the time zone; it is not
			// disposed.
			SPWeb objWeb = SPContext.Current.Web;
			SPFile objFile = null;
			SPFolder objFolder = null;			
			SPListItem objListItem = null;
			SPRegionalSettings objRegionalSettings = null;
			// In the guard that follows, IsValueValid either returns true or throws, so the only
			// silent no-op is a null web. The range 1 to 31 spans every combination of the five
			// SPMetadataUpdateType flags. The header's request token must equal the flags'
			// integer: for example, UpdateSystemDates plus UpdateApprovalStatus is 2 + 16 = 18.
			SPTimeZone objTimeZone = null;		
			

			// To find out whether the passing parameter is valid according to version number.
			if ((this.IsValueValid((int) details.UpdateType, 1, 31)) && (objWeb != null))
			{				
				// Convert external datetime to local datetime.
                if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
                {
                    // The web's regional time zone is what UTCToLocalTime converts into, so stored
                    // dates follow the target web's zone.
                    objRegionalSettings = objWeb.RegionalSettings;
                    objTimeZone = objRegionalSettings.TimeZone;
					// A date is converted only when its kind is Utc and its update flag is set;
					// other kinds are taken as already local. DateTime.MinValue stands for a
					// missing date and becomes the server's current time. A conversion error also
					// falls back to the current time instead of failing the call.
					if( (details.CreatedKind == SPSystemDateTimeKind.Utc) 
						&&((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated)
							== SPSystemDateUpdateType.UpdateCreated))
					{
						try
						{
							// Example: with a web time zone of UTC+2, a Created of 10:00 UTC
							// becomes 12:00 and is written back into details for the steps below.
							details.Created = (details.Created.CompareTo(DateTime.MinValue) == 0)? DateTime.Now: objTimeZone.UTCToLocalTime(details.Created);
						}
						catch(Exception Ex)
						{
							details.Created = DateTime.Now;
						}
					}
					// Same conversion for Modified, gated by the UpdateLastModified flag and
					// ModifiedKind.
					if( (details.ModifiedKind == SPSystemDateTimeKind.Utc) 
						&&((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified)
							== SPSystemDateUpdateType.UpdateLastModified))
					{
						try
						{
							details.Modified = (details.Modified.CompareTo(DateTime.MinValue) == 0)? DateTime.Now: objTimeZone.UTCToLocalTime(details.Modified);
						}
						catch(Exception Ex)
						{
							details.Modified = DateTime.Now;
						}
					}
					// Same conversion for the discussion date, gated by DiscussionLastUpdated. The
					// value is only written later when the parent list is a discussion board.
					if( (details.DiscussionLastUpdatedKind == SPSystemDateTimeKind.Utc) 
						&&((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated)
							== SPSystemDateUpdateType.DiscussionLastUpdated))
					{
						try
						{
							details.DiscussionLastUpdated = (details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0)? DateTime.Now: objTimeZone.UTCToLocalTime(details.DiscussionLastUpdated);
						}
						catch(Exception Ex)
						{
							details.DiscussionLastUpdated = DateTime.Now;
						}
					}
                }

				// Folder path: dates and users are written to the folder's list item and saved
				// with UpdateOverwriteVersion. The approval step may then save again and, for
				// Draft and the remaining statuses, reapply those values.
				if(details.IsFolder)
				{
					// Declare other variables			
					SPUser objCreatedUser = objWeb.CurrentUser;
					SPUser objModifiedUser = objWeb.CurrentUser;            
					DateTime dtDiscussionLastUpdated = DateTime.Now;
					DateTime dtCreated = DateTime.Now;
					DateTime dtModified = DateTime.Now;
					// -1 means no numeric user id was supplied; ConvertStringToInt also yields -1
					// for text that is not an integer.
					int intCreatedUser = -1;
					int intModifiedUser = -1;
					bool blnIsUpdated = false;

					// Get Folder		
					objFolder = objWeb.GetFolder(itemUrl);

					if (objFolder != null)			
						objListItem = objFolder.Item;

					// Update system dates
					if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
					{
						try
						{					
							// Each date is written only when its SystemDateUpdateType bit is set.
							// UTC values were already converted to the web's local time above.
							if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
							{					
								// MinValue is checked again because a non-UTC date skipped the
								// conversion step and may still be unset.
								dtCreated = (details.Created.CompareTo(DateTime.MinValue) == 0)? DateTime.Now : details.Created;					
								objListItem[ServiceConstantsAdapter.Created()] = dtCreated;
								blnIsUpdated = true;
							}

							if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
							{					
								dtModified = (details.Modified.CompareTo(DateTime.MinValue) == 0)? DateTime.Now : details.Modified;
								objListItem[ServiceConstantsAdapter.Modified()] = dtModified;
								blnIsUpdated = true;
							}

							// The discussion date is computed for every request with the flag but
							// written only on discussion boards. On other lists the flag neither
							// writes a field nor marks the item as changed.
							if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
							{					
								dtDiscussionLastUpdated = (details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0)? DateTime.Now : details.DiscussionLastUpdated;
								if(objListItem.ParentList.BaseTemplate == Microsoft.SharePoint.SPListTemplateType.DiscussionBoard)
								{
									objListItem[ServiceConstantsAdapter.DiscussionLastUpdated()] = dtDiscussionLastUpdated;
									blnIsUpdated = true;
								}
							}							
						}
						catch(Exception Ex)
						{
							// Any failure in the date writes becomes a fault prefixed by
							// MigrateSystemDatesException. Nothing has been saved yet, so the item
							// stays unchanged.
							throw new SoapException(ServiceConstantsAdapter.MigrateSystemDatesException() + Ex.Message, SoapException.ClientFaultCode);
						}
					}

					// Update other users
					if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
					{				
						try
						{
							// CreatedBy is read as a numeric user id: "17" resolves to the web
							// user with ID 17. Null, "abc" or a failed lookup fall back to the
							// calling user.
							if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
							{
								try
								{				
									if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
									{					
										if (details.CreatedBy != null)
                                            ConvertStringToInt(details.CreatedBy, out intCreatedUser);
								
										// AllUsers.GetByID throws for an id with no user; the
										// catch below then substitutes the calling user.
										if (intCreatedUser != -1)
											objCreatedUser = objWeb.AllUsers.GetByID(intCreatedUser);
										else											
											objCreatedUser = objWeb.CurrentUser;
									}							
								}
								catch (Exception ex)
								{
									objCreatedUser = objWeb.CurrentUser;
								}
								finally
								{
									// Runs after the try or its catch, so the Author field is
									// always written once the flag is set, with either the
									// resolved user or the fallback.
									objListItem[ServiceConstantsAdapter.CreatedBy()] = objCreatedUser;
									blnIsUpdated = true;
								}
							}

							// Same resolution for ModifiedBy, writing the Editor field with the
							// resolved user or the calling user.
							if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
							{
								try
								{				
									if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
									{					
										if (details.ModifiedBy != null)											
											ConvertStringToInt(details.ModifiedBy, out intModifiedUser);
								
										if (intModifiedUser != -1)
											objModifiedUser = objWeb.AllUsers.GetByID(intModifiedUser);
										else											
											objModifiedUser = objWeb.CurrentUser;
									}							
								}
								catch (Exception ex)
								{
									objModifiedUser = objWeb.CurrentUser;
								}
								finally
								{
									objListItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;
									blnIsUpdated = true;
								}
							}
						}
						catch (Exception Ex)
						{
							// Only errors outside the inner catches, such as the field write in
							// finally, reach this fault with the MigrateSystemUsersException
							// prefix.
							throw new SoapException(ServiceConstantsAdapter.MigrateSystemUsersException() + Ex.Message, SoapException.ClientFaultCode);
						}				
					}					
					
					// Update if updated
					if (blnIsUpdated == true)
						objListItem.UpdateOverwriteVersion();

					// Update approval status
					if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
					{
						// Approval is applied after the metadata save, because setting the
						// moderation status and saving changes the item again.
						switch(details.ApprovalStatusType)
						{						
							// Pending and Scheduled: the status is saved with SystemUpdate when
							// metadata was already saved, so the dates and users just written
							// stay. Otherwise it is saved with Update.
							case SPContentApprovalStatusType.Pending:
							case SPContentApprovalStatusType.Scheduled:

								if (objListItem.ModerationInformation != null)
								{
									objListItem.ModerationInformation.Comment = details.Comment;
									// The cast works by number. This enum lists Approved, Denied,
									// Pending, Draft and Scheduled as 0 to 4, the same order as
									// SPModerationStatusType.
									objListItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
									if (blnIsUpdated == true)
										objListItem.SystemUpdate();
									else
										objListItem.Update();
								}
								break;							

							// Draft, Approved, Denied and any other value: the status is saved
							// with a normal Update, which restamps Modified and Editor. The dates
							// and users are then written again and saved with SystemUpdate, so the
							// requested values win.
							case SPContentApprovalStatusType.Draft:
							default:
				
								if (objListItem.ModerationInformation != null)
								{
									objListItem.ModerationInformation.Comment = details.Comment;							
									objListItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
									objListItem.Update();
								}            
								// Reset so the second save below happens only when something is
								// reapplied.
								blnIsUpdated = false;
								if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
								{
									if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
									{					
										// dtCreated holds the value computed in the date step
										// above, not a fresh time, so the reapplied value matches
										// the first write.
										objListItem[ServiceConstantsAdapter.Created()] = dtCreated;
										blnIsUpdated = true;
									}

									if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
									{					
										objListItem[ServiceConstantsAdapter.Modified()] = dtModified;
										blnIsUpdated = true;
									}

									if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
									{					
										if(objListItem.ParentList.BaseTemplate == Microsoft.SharePoint.SPListTemplateType.DiscussionBoard)
										{
											objListItem[ServiceConstantsAdapter.DiscussionLastUpdated()] = dtDiscussionLastUpdated;
											blnIsUpdated = true;
										}
									}
								}

								if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
								{				
									try
									{
										// With UpdateSystemUsers, both Author and Editor are
										// rewritten here regardless of the per-user bits. A user
										// that was not requested is still the calling-user
										// default.
										objListItem[ServiceConstantsAdapter.CreatedBy()] = objCreatedUser;
										objListItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;																			
										blnIsUpdated = true;
									}
									catch (Exception Ex)
									{
										throw new SoapException(ServiceConstantsAdapter.MigrateSystemUsersException() + Ex.Message, SoapException.ClientFaultCode);
									}				
								}

								// Update if updated
								if (blnIsUpdated == true)
								{
									// The comment is set again before the final SystemUpdate, so
									// the saved item keeps the requested approval comment.
									if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
											if (objListItem.ModerationInformation != null)
												objListItem.ModerationInformation.Comment = details.Comment;

									objListItem.SystemUpdate();			
								}						
								break;
						}// switch ends
                    }
				}
                else // not a folder
                {
                    // Non-folder with UpdateSystemUsers: a new empty file is added at itemUrl with
                    // the resolved creator and editor, and the current UTC time as both
                    // timestamps. In this branch the date and approval flags are not applied.
                    if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers && details.IsFolder != true) 
                    {
                        // Declare other variables			
                        SPUser objCreatedUser = objWeb.CurrentUser;
                        SPUser objModifiedUser = objWeb.CurrentUser;
                        int intCreatedUser = -1;
                        int intModifiedUser = -1;
                        try
                        {
                            // Unlike the folder branch there is no inner catch. An unknown user id
                            // makes GetByID throw and the whole call faults with
                            // MigrateSystemUsersException.
                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
                            {
                                if (details.CreatedBy != null)
                                    ConvertStringToInt(details.CreatedBy, out intCreatedUser);
                                // A missing or non-numeric CreatedBy keeps the calling user as
                                // creator.
                                if (intCreatedUser != -1)
                                    objCreatedUser = objWeb.AllUsers.GetByID(intCreatedUser);
                            }
                            if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                            {
                                if (details.ModifiedBy != null)
                                    ConvertStringToInt(details.ModifiedBy, out intModifiedUser);
                                if (intModifiedUser != -1)
                                    objModifiedUser = objWeb.AllUsers.GetByID(intModifiedUser);

                            }

                            // The content is zero bytes; only the file's existence and its
                            // creator, editor and timestamps come from this call.
                            objWeb.Files.Add(itemUrl, new byte[0], objCreatedUser, objModifiedUser, DateTime.Now.ToUniversalTime(), DateTime.Now.ToUniversalTime());
                        }
                        catch (Exception Ex)
                        {
                            throw new SoapException(ServiceConstantsAdapter.MigrateSystemUsersException() + Ex.Message, SoapException.ClientFaultCode);
                        }
                    }
                    else
                    {
                        // Non-folder without UpdateSystemUsers: the existing file's list item is
                        // looked up and updated by one of four paths. These are approval with
                        // dates, approval alone, dates alone, or editor alone.
                        try
                        {
                            // Get File/Folder	
                            if (details.IsFolder)
                            {
                                objFolder = objWeb.GetFolder(itemUrl);
                                if (objFolder != null)
                                    objListItem = objFolder.Item;
                            }
                            else
                            {
                                // The list item behind the file carries the metadata. A file with
                                // no list item leaves objListItem null, and the method does
                                // nothing.
                                objFile = objWeb.GetFile(itemUrl);
                                if (objFile != null)
                                    objListItem = objFile.Item;
                            }
                            // When no item is found the call ends quietly without a fault.
                            if (objListItem != null)
                            {
                                // Update approval status and date

                                if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus && (details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates && details.IsFolder != true)
                                {
                                    #region Update both approval status and date at one shot.

                                    // The editor override applies only when both
                                    // PersistSystemUsers and UpdateLastModifiedBy are set and
                                    // ModifiedBy parses to an integer. Otherwise Editor is left
                                    // untouched.
                                    int intModifiedUser = -1;

                                    SPUser objModifiedUser = objWeb.CurrentUser;

                                    if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers)
                                    {
                                        if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
                                        {
                                            if (details.ModifiedBy != null)
                                                ConvertStringToInt(details.ModifiedBy, out intModifiedUser);

                                            if (intModifiedUser != -1)
                                                objModifiedUser = objWeb.AllUsers.GetByID(intModifiedUser);
                                        }
                                    }
                                    switch (details.ApprovalStatusType)
                                    {
                                        // Pending, Draft and Scheduled: dates and editor are saved
                                        // into the current version first. The status is then
                                        // applied with SystemUpdate, so the status change leaves
                                        // those values alone.
                                        case SPContentApprovalStatusType.Pending:
                                        case SPContentApprovalStatusType.Draft:
                                        case SPContentApprovalStatusType.Scheduled:

                                            #region Content approval status : Pending, Scheduled or Draft

                                            // MinValue again means the current server time.
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                                objListItem[ServiceConstantsAdapter.Created()] = ((details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created);

                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                                objListItem[ServiceConstantsAdapter.Modified()] = ((details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified);


                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                            {
                                                // The discussion date is written only when the
                                                // parent list is a discussion board.
                                                if (objListItem.ParentList.BaseTemplate == Microsoft.SharePoint.SPListTemplateType.DiscussionBoard)
                                                {
                                                    objListItem[ServiceConstantsAdapter.DiscussionLastUpdated()] = ((details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.DiscussionLastUpdated);
                                                }
                                            }
                                            if (intModifiedUser != -1)
                                                objListItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;
                                            // First save: metadata only, no new version.
                                            objListItem.UpdateOverwriteVersion();

                                            if (objListItem.ModerationInformation != null)
                                            {
                                                objListItem.ModerationInformation.Comment = details.Comment;
                                                objListItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                // The second save happens only when the list tracks
                                                // moderation. For lists without moderation
                                                // information the status is not applied at all.
                                                objListItem.SystemUpdate();
                                            }
                                            break;

                                        #endregion

                                        // Approved, Denied and any other value: the editor is
                                        // saved first, then the status with a normal Update.
                                        // Finally, dates and editor are rewritten and saved with
                                        // SystemUpdate to replace what Update restamped.
                                        case SPContentApprovalStatusType.Denied:
                                        case SPContentApprovalStatusType.Approved:
                                        default:

                                            #region Content approval status : Approved or Denied or cases not specified by case labels

                                            if (intModifiedUser != -1)
                                            {
                                                objListItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;
                                                objListItem.UpdateOverwriteVersion();
                                            }

                                            // Update runs only when the stored status differs from
                                            // the requested one. For example, an item already
                                            // Approved and asked for Approved skips it, so no
                                            // extra version is made. Both sides are compared as
                                            // integers.
                                            if (objListItem.ModerationInformation != null && (int)objListItem.ModerationInformation.Status != (int)(details.ApprovalStatusType))
                                            {
                                                objListItem.ModerationInformation.Comment = details.Comment;
                                                objListItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                objListItem.Update();
                                            }

                                        
                                            // The dates are written after the status Update
                                            // because that Update changes Modified.
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                                objListItem[ServiceConstantsAdapter.Created()] = ((details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created);

                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                                objListItem[ServiceConstantsAdapter.Modified()] = ((details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified);

    
                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                            {
                                                if (objListItem.ParentList.BaseTemplate == Microsoft.SharePoint.SPListTemplateType.DiscussionBoard)
                                                {
                                                    objListItem[ServiceConstantsAdapter.DiscussionLastUpdated()] = ((details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.DiscussionLastUpdated);
                                                }
                                            }

                                            // The editor is written again for the same reason.
                                            if (intModifiedUser != -1)
                                                objListItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;

                                            if (objListItem.ModerationInformation != null)
                                                objListItem.ModerationInformation.Comment = details.Comment;
                                            // The final save keeps Modified and Editor as written
                                            // here instead of stamping them again.
                                            objListItem.SystemUpdate();
                                            break;

                                        #endregion

                                    }

                                    #endregion
                                }
                                else
                                {
                                    // Approval without the date flag.
                                    if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
                                    {
                                        #region Update status if update date is false

                                        int intModifiedUser = -1;
                                        SPUser objModifiedUser = objWeb.CurrentUser;
                                        // The editor is parsed only when all four conditions hold.
                                        // Otherwise intModifiedUser stays -1 and the status-only
                                        // path below runs.
                                        if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers
                                            && (details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy && details.IsFolder != true
                                            && details.ModifiedBy != null)
                                            ConvertStringToInt(details.ModifiedBy, out intModifiedUser);
                                        // With an editor id the status is applied in two saves as
                                        // above; without one it is a single normal Update.
                                        if (intModifiedUser != -1)
                                        {
                                            // GetByID throws for an unknown id, faulting the call
                                            // before either save.
                                            objModifiedUser = objWeb.AllUsers.GetByID(intModifiedUser);
                                            switch (details.ApprovalStatusType)
                                            {
                                                // Pending and Scheduled: the editor is saved without
                                                // a new version, then the status is saved with
                                                // SystemUpdate.
                                                case SPContentApprovalStatusType.Pending:
                                                case SPContentApprovalStatusType.Scheduled:
                                                    objListItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;
                                                    objListItem.UpdateOverwriteVersion();
                                                    if (objListItem.ModerationInformation != null)
                                                    {
                                                        objListItem.ModerationInformation.Comment = details.Comment;
                                                        objListItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                        objListItem.SystemUpdate();
                                                    }
                                                    break;
                                                // Draft and any other value: the editor is saved,
                                                // and the status is saved with Update when it
                                                // changes. The editor and comment are then written
                                                // again and saved with SystemUpdate, because Update
                                                // restamped the editor.
                                                case SPContentApprovalStatusType.Draft:
                                                default:
                                                    objListItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;
                                                    objListItem.UpdateOverwriteVersion();
                                                    if (objListItem.ModerationInformation != null && (int)objListItem.ModerationInformation.Status != (int)(details.ApprovalStatusType))
                                                    {
                                                        objListItem.ModerationInformation.Comment = details.Comment;
                                                        objListItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                        objListItem.Update();
                                                    }
                                                    objListItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;
                                                    if (objListItem.ModerationInformation != null)
                                                        objListItem.ModerationInformation.Comment = details.Comment;
                                                    objListItem.SystemUpdate();
                                                    break;
                                            }
                                        }
                                        else
                                        {
                                            // No editor override: the status change is a normal
                                            // Update, so Modified and Editor take the current time
                                            // and user.
                                            if (objListItem.ModerationInformation != null)
                                            {
                                                objListItem.ModerationInformation.Comment = details.Comment;
                                                objListItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
                                                objListItem.Update();
                                            }
                                        }
                                        #endregion
                                    }
                                    else
                                    {
                                        // Dates without approval, saved in one
                                        // UpdateOverwriteVersion call.
                                        if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates && details.IsFolder != true)
                                        {
                                            #region To update only date at one shot

                                            int intModifiedUser = -1;
                                            SPUser objModifiedUser = objWeb.CurrentUser;
                                            // The editor is parsed here but resolved only after
                                            // the dates are set, just before the save.
                                            if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers)
                                            {
                                                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy && details.IsFolder != true)
                                                {
                                                    if (details.ModifiedBy != null)
                                                        ConvertStringToInt(details.ModifiedBy, out intModifiedUser);

                                                }
                                            }


                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
                                                objListItem[ServiceConstantsAdapter.Created()] = ((details.Created.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Created);


                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
                                                objListItem[ServiceConstantsAdapter.Modified()] = ((details.Modified.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.Modified);


                                            if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
                                            {
                                                if (objListItem.ParentList.BaseTemplate == Microsoft.SharePoint.SPListTemplateType.DiscussionBoard)
                                                {
                                                    objListItem[ServiceConstantsAdapter.DiscussionLastUpdated()] = ((details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0) ? DateTime.Now : details.DiscussionLastUpdated);
                                                }
                                            }
                                            // Resolving the user after the date writes means an
                                            // unknown id faults before UpdateOverwriteVersion, so
                                            // neither dates nor editor are saved.
                                            if (intModifiedUser != -1)
                                            {
                                                objModifiedUser = objWeb.AllUsers.GetByID(intModifiedUser);
                                                objListItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;
                                            }

                                            // Saves dates and editor into the current version.
                                            objListItem.UpdateOverwriteVersion();
                                            #endregion
                                        }
                                        else
                                        {
                                            // No dates and no approval: only the editor can
                                            // change, and only with PersistSystemUsers,
                                            // UpdateLastModifiedBy and a numeric ModifiedBy.
                                            if ((details.UpdateType & SPMetadataUpdateType.PersistSystemUsers) == SPMetadataUpdateType.PersistSystemUsers)
                                            {
                                                if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy && details.IsFolder != true)
                                                {
                                                    int intModifiedUser = -1;
                                                    SPUser objModifiedUser = objWeb.CurrentUser;
                                                    if (details.ModifiedBy != null)
                                                        ConvertStringToInt(details.ModifiedBy, out intModifiedUser);
                                                    if (intModifiedUser != -1)
                                                    {
                                                        objModifiedUser = objWeb.AllUsers.GetByID(intModifiedUser);
                                                        objListItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;
                                                        // With nothing else to save, the editor change alone
                                                        // is stored into the current version.
                                                        objListItem.UpdateOverwriteVersion();
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception Ex)
                        {
                            // Every error in the existing-item paths, including SharePoint save
                            // failures, becomes a fault prefixed by
                            // MigrateSystemMetadataException.
                            throw new SoapException(ServiceConstantsAdapter.MigrateSystemMetadataException() + Ex.Message, SoapException.ClientFaultCode);
                        }
                        finally
                        {
                            // Clears local references only.
                            objFile = null;
                            objListItem = null;
                        }
                    }
                }
			}				
		}		
		 
		/// <summary>
		/// Sets field values on the item at itemUrl from an XML fragment and saves it. Each
		/// descendant element named by FieldValue() gives the field name in its FieldName()
		/// attribute and the value as its inner text. So an element naming "Title" with text "Q3"
		/// sets item["Title"] to "Q3". A null fragment or item does nothing.
		/// </summary>
		[WebMethod]		
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
		public void UpdateListItem(
			string itemUrl,
			Boolean doesVersionSupressRequired,
			XmlElement updateXml)
		{
			// Get the required SPWeb object from the SPContext class.			
			SPWeb web = SPContext.Current.Web;
			// A null fragment skips the lookup entirely, so nothing is changed and no fault is
			// raised.
			if (updateXml != null)
			{
				SPListItem listItem = null;
				try
				{

					// Get the list item based on the itemUrl.
					listItem = web.GetListItem(itemUrl);
			
					// Unresolved items and fragments with no matching elements are silent no-ops.
					if(listItem != null)
					{
						//Assign all the field values to the list item.
						XmlNodeList updateNodes = updateXml.GetElementsByTagName(ServiceConstantsAdapter.FieldValue());
						// GetElementsByTagName searches all descendants, so matching elements may
						// be nested at any depth.
						if (updateNodes != null)
						{
							foreach(XmlNode updateNode in updateNodes)
							{							
								// Values are assigned as strings, leaving conversion to the field
								// type to SharePoint. An element without the name attribute throws
								// a NullReferenceException, which becomes the fault below. A later
								// element for the same field overwrites an earlier one.
								listItem[updateNode.Attributes[
										ServiceConstantsAdapter.FieldName()].Value] = 
									updateNode.InnerText;
							}
							// SystemUpdate saves without a new version and without changing
							// Modified and Editor; Update records the change as a normal edit.
							if(doesVersionSupressRequired == true)
							{
								listItem.SystemUpdate();				
							}
							else
							{
								//Update the Changes.
								listItem.Update();
							}
						}
					}			
				}
				catch (Exception ex)
				{
				
					// Any failure, including a bad field name or value, becomes a fault prefixed
					// by ListItemException. No partial save happens because the save is the last
					// step.
					throw new SoapException(ServiceConstantsAdapter.ListItemException() + 
						ex.Message, SoapException.ClientFaultCode);
				}
				finally
				{
					listItem = null;
				}
			}
		}
		
		/// <summary>
		/// Creates an item when itemUrl is empty, or updates the existing item otherwise, applying
		/// XML field values and optional system metadata. It returns the item's URL. That URL comes
		/// from the saved item only when a save happened; otherwise the input itemUrl is returned
		/// unchanged, which is empty for an add that saved nothing.
		/// </summary>
		[WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
		public string AddOrUpdateListItem(
			string listUrl, 
			string folderUrl,
			string itemUrl,
			Boolean doesVersionSupressRequired,
			XmlElement updateXml,
			SPMetadataUpdateDetails details)
		{
			// Get the required SPWeb object from the SPContext class.			
			SPWeb web = SPContext.Current.Web;
			SPListItem listItem = null;
			SPList list = null;			
			SPRegionalSettings objRegionalSettings = null;
			SPTimeZone objTimeZone = null;


			// With neither XML nor details there is nothing to apply, and the input URL is
			// returned.
			if ((updateXml != null) || (details !=null))
			{
				try
				{

					if (web != null)
					{
						// Convert external datetime to local datetime.
						if ((details != null) && ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates))
						{
							// Only Created and Modified are converted here; this method neither
							// converts nor writes the discussion date.
							objRegionalSettings = web.RegionalSettings;
							objTimeZone = objRegionalSettings.TimeZone;
							// A UTC date is converted to the web's time zone; MinValue or a
							// conversion error becomes the current server time.
							if( (details.CreatedKind == SPSystemDateTimeKind.Utc) 
								&&((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated)
								== SPSystemDateUpdateType.UpdateCreated))
							{
								try
								{
									details.Created = (details.Created.CompareTo(DateTime.MinValue) == 0)? DateTime.Now: objTimeZone.UTCToLocalTime(details.Created);
								}
								catch(Exception Ex)
								{
									details.Created = DateTime.Now;
								}
							}
							if( (details.ModifiedKind == SPSystemDateTimeKind.Utc) 
								&&((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified)
								== SPSystemDateUpdateType.UpdateLastModified))
							{
								try
								{
									details.Modified = (details.Modified.CompareTo(DateTime.MinValue) == 0)? DateTime.Now: objTimeZone.UTCToLocalTime(details.Modified);
								}
								catch(Exception Ex)
								{
									details.Modified = DateTime.Now;
								}
							}
						}

						try
						{
							// An empty itemUrl selects the add path; null is treated the same.
							if (String.IsNullOrEmpty(itemUrl))
							{
								// Get the SPList object based on the listUrl.
								list = web.GetList(listUrl);

								if (list != null)
								{
									// The new item is created in the folder given by folderUrl and
									// is not stored until one of the saves below.
									listItem = list.Items.Add(
										folderUrl,
										SPFileSystemObjectType.File
										);
								}
								else
								{
									// A list lookup that returns null is reported with the
									// AddItemNotFound message.
									throw new ApplicationException (ServiceConstantsAdapter.AddItemNotFound());
								}
							}
							else
							{
								listItem = web.GetListItem(itemUrl);
							}
					
							if(listItem != null)
							{

								// Store current and last modified user.
								SPUser objCreatedUser = web.CurrentUser;
								SPUser objModifiedUser = web.CurrentUser;

                                // Store current datetime.
                                DateTime dtCreated = DateTime.Now;
                                DateTime dtModified = DateTime.Now;

								// Store default user.			
								int intCreatedUser = -1;
								int intModifiedUser = -1;

								// Specify whether the changes need to be make.
								bool blnIsUpdated = false;

								//Assign all the field values to the list item.
								if (updateXml != null)
								{
									XmlNodeList updateNodes = updateXml.GetElementsByTagName(ServiceConstantsAdapter.FieldValue());
									if (updateNodes != null)
									{
										// Each field write has its own empty catch, so one bad
										// field name or value does not stop the rest. blnIsUpdated
										// is set before the write, so even a failed write counts
										// as a change.
										foreach(XmlNode updateNode in updateNodes)
										{																		
											try
											{
												blnIsUpdated = true;
												listItem[updateNode.Attributes[ServiceConstantsAdapter.FieldName()].Value] = updateNode.InnerText;
											}
											catch (Exception ex)
											{
											}
										}
									}
								}

								if(details != null)
								{
									// Update system date
									if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
									{
										try
										{
											// Dates are written exactly as converted above, with
											// MinValue again standing for now.
											if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
											{																			
												dtCreated = (details.Created.CompareTo(DateTime.MinValue) == 0)? DateTime.Now : details.Created;
												listItem[ServiceConstantsAdapter.Created()] = dtCreated;
												blnIsUpdated = true;
											}

											if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
											{					
												dtModified = (details.Modified.CompareTo(DateTime.MinValue) == 0)? DateTime.Now : details.Modified;
												listItem[ServiceConstantsAdapter.Modified()] = dtModified;
												blnIsUpdated = true;
											}							
										}
										catch(Exception Ex)
										{
											// A failure writing dates faults immediately; the XML
											// field values set above are then not saved.
											throw new SoapException(ServiceConstantsAdapter.MigrateSystemDatesException() + Ex.Message, SoapException.ClientFaultCode);
										}
									}

									// Update user
									if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
									{				
										try
										{
											// User resolution follows the same rule as the folder
											// path of UpdateSystemMetadata. A numeric id that
											// resolves is used, anything else falls back to the
											// calling user, and the field is written in finally.
											if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
											{
												try
												{				
													if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
													{					
														if (details.CreatedBy != null)
                                                            ConvertStringToInt(details.CreatedBy, out intCreatedUser);
								
														if (intCreatedUser != -1)
															objCreatedUser = web.AllUsers.GetByID(intCreatedUser);
														else											
															objCreatedUser = web.CurrentUser;
													}							
												}
												catch (Exception ex)
												{
													objCreatedUser = web.CurrentUser;

												}
												finally
												{
													listItem[ServiceConstantsAdapter.CreatedBy()] = objCreatedUser;
													blnIsUpdated = true;
												}
											}

											if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
											{
												try
												{				
													if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
													{					
														if (details.ModifiedBy != null)											
															ConvertStringToInt(details.ModifiedBy, out intModifiedUser);
								
														if (intModifiedUser != -1)
															objModifiedUser = web.AllUsers.GetByID(intModifiedUser);
														else											
															objModifiedUser = web.CurrentUser;
													}							
												}
												catch (Exception ex)
												{
													objModifiedUser = web.CurrentUser;
												}
												finally
												{
													listItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;
													blnIsUpdated = true;
												}
											}
				
										}
										catch (Exception Ex)
										{
											throw new SoapException(ServiceConstantsAdapter.MigrateSystemUsersException() + Ex.Message, SoapException.ClientFaultCode);
										}				
									}

									// Update approval status
									if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
									{					
										// Status and comment are only set here; they are stored by
										// the Update at the end.
										if (listItem.ModerationInformation != null)
										{
											listItem.ModerationInformation.Comment = details.Comment;							
											listItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
											blnIsUpdated = true;
										}
									}
									else
									{
										// When moderation is on and SuppressVersion is set, the
										// existing comment and status are assigned back unchanged
										// so the final Update carries them. For a new item, list
										// is already set; for an existing item, list is null and
										// ParentList is used.
										if ((list ?? listItem.ParentList).EnableModeration && details.SuppressVersion)
										{
											try
											{
												if (listItem.ModerationInformation != null)
												{
													String strComments = listItem.ModerationInformation.Comment;							
													SPModerationStatusType statusType = listItem.ModerationInformation.Status;
													listItem.ModerationInformation.Comment = strComments;							
													listItem.ModerationInformation.Status = statusType;
													blnIsUpdated = true;
												}
											}
											catch (Exception ex2)
											{
											}
										}
									}
								}


								// Update the Changes without creating version
                                if (details == null || details.UpdateType == SPMetadataUpdateType.UpdateNone)
                                {
                                    // When details are absent, or UpdateType is exactly
                                    // UpdateNone, the item is saved with SystemUpdate even if no
                                    // field changed. Any other UpdateType saves with Update, and
                                    // only if something was set. UpdateNone is 1, so a combination
                                    // such as 1 + 2 = 3 takes the second branch.
                                    listItem.SystemUpdate();
                                    // Reading Url after saving gives the caller the URL of the new
                                    // or updated item.
                                    itemUrl = listItem.Url;
                                }
								else if (blnIsUpdated == true)
								{
									listItem.Update();
									itemUrl = listItem.Url;
								}
							}
							else
							{
								// A null item, such as one from an unresolved itemUrl, is reported
								// with AddItemNotFound.
								throw new ApplicationException (ServiceConstantsAdapter.AddItemNotFound());
							}
						}
						catch (Exception ex)
						{
							// This fault is thrown inside the outer try, so the outer catch wraps
							// it again. The client sees the ListItemException prefix in front of
							// this one.
							throw new SoapException(ServiceConstantsAdapter.MigrateSystemMetadataException() + 
								ex.Message, SoapException.ClientFaultCode);
						}
						finally
						{
							list = null;
							listItem = null;
						}
					}
									
				}
				catch (Exception ex)
				{
					throw new SoapException(ServiceConstantsAdapter.ListItemException() + 
						ex.Message, SoapException.ClientFaultCode);
				}
				finally
				{
					listItem = null;
				}
			}			

			// Returns the saved item's URL, or the original itemUrl when no save ran.
			return itemUrl;
		}	

		/// <summary>
		/// Same field update as UpdateListItem, but the item is located by list URL and item ID.
		/// GetItemById throws for an ID not in the list, which surfaces as the ListItemException
		/// fault.
		/// </summary>
		[WebMethod]		
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
		public void UpdateListItemByID(
			string url,
			int ID,
			bool doesVersionSupressRequired, 
			XmlElement updateXml)
		{
			// Get the required SPWeb object from the SPContext class.			
			SPWeb web = SPContext.Current.Web;
			// A null fragment does nothing.
			if (updateXml != null)
			{
				SPList list = null;
				SPListItem listItem = null;
				try
				{

					// Get the SPList object based on the url.
					list = web.GetList(url);
					listItem = list.GetItemById(ID);

					if(listItem != null)
					{
						//Assign all the field values to the list item.
						XmlNodeList updateNodes = updateXml.GetElementsByTagName(ServiceConstantsAdapter.FieldValue());
						if (updateNodes != null)
						{
							foreach(XmlNode updateNode in updateNodes)
							{							
								listItem[updateNode.Attributes[
									ServiceConstantsAdapter.FieldName()].Value] = 
									updateNode.InnerText;
							}
							// SystemUpdate keeps Modified and Editor and adds no version; Update
							// records a normal edit.
							if(doesVersionSupressRequired == true)
							{
								listItem.SystemUpdate();				
							}
							else
							{
								//Update the Changes.
								listItem.Update();
							}
						}
					}			
				}
				catch (Exception ex)
				{
				
					throw new SoapException(ServiceConstantsAdapter.ListItemException() + 
						ex.Message, SoapException.ClientFaultCode);
				}
				finally
				{
					listItem = null;
				}
			}
		}		

		/// <summary>
		/// Adds an item with a caller-chosen ID and title to the list at listUrl, inside folderURL.
		/// The built-in ID field is made writable and the list saved before the item is added.
		/// Afterwards the field is made read-only again and the list saved; the item write and its
		/// Update happen in between.
		/// </summary>
		[WebMethod]		
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
		public void AddItem(
			string listUrl, 
			string folderURL, 
			int id, 
			string title)
		{
			// Get the required SPWeb object from the SPContext class.                    			
			SPWeb web = SPContext.Current.Web;
			SPList list = null;
			if (web != null)
			{
				try
				{
					//Get the lists from the list collection.
					list = web.GetList(listUrl);

					// The item is added as a plain item, not a folder.
					SPFileSystemObjectType type = SPFileSystemObjectType.File;	
					// The list is saved right after, so the changed ReadOnlyField setting is
					// stored before the item is added.
					list.Fields[SPBuiltInFieldId.ID].ReadOnlyField = false;
					list.Update();

					//add the item to the list.
					SPListItem listItem = list.Items.Add(folderURL, type);					

					//Set the ID for the listItem.
					listItem[SPBuiltInFieldId.ID] = id;

					//Set the Title for the Listitem.
					listItem[ServiceConstantsAdapter.Title()] = title;

					//Update the Changes.
					listItem.Update();

					// Restores the read-only state after the item is stored.
					list.Fields[SPBuiltInFieldId.ID].ReadOnlyField = true;
					list.Update();
				}
				catch(Exception ex)
				{
					// Faults carry only the SharePoint message, with no ServiceConstantsAdapter
					// prefix.
					throw new SoapException(ex.Message, SoapException.ClientFaultCode);
				}
				finally
				{
					list = null;					
				}
			}
		}
	
		/// <summary>
		/// Attaches content under fileName to the item at itemUrl and saves with SystemUpdate, so
		/// the attachment leaves Modified and Editor unchanged. A null web, item or attachment
		/// collection does nothing. SharePoint errors surface as faults carrying only the raw
		/// message.
		/// </summary>
		[WebMethod]		
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
		public void AddAttachment(
			string itemUrl,
			string fileName, 
			byte[] content)
		{
			// Get the required SPWeb object from the SPContext class.                    
			SPWeb web = SPContext.Current.Web;
			SPListItem listItem = null;
			SPAttachmentCollection attachment = null;
			if (web != null)
			{
				try
				{
					//Get the listItem For the current web.
					listItem = web.GetListItem(itemUrl);
				
					if (listItem != null)
					{
						//Get the AttachmentCollection of the list Item.
						attachment = listItem.Attachments;
						if (attachment != null)
						{
							// Attach the file to the list Item.
							attachment.Add(fileName, content);
							listItem.SystemUpdate();
						}
					}
				}
				catch(Exception ex)
				{
					throw new SoapException(ex.Message, SoapException.ClientFaultCode);
				}
			}
		}
	

		/// <summary>
		/// Deletes the attachment named fileName from the item at itemUrl and saves with
		/// SystemUpdate, so the removal leaves Modified and Editor unchanged. Errors become faults
		/// with the raw message.
		/// </summary>
		[WebMethod]		
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
		public void RemoveAttachment(
			string itemUrl,
			string fileName)
		{
			// Get the required SPWeb object from the SPContext class.      
			SPWeb web = SPContext.Current.Web;
			SPListItem listItem = null;
			SPAttachmentCollection attachment = null;
			if (web != null)
			{
				try
				{
					//Get the listItem For the current web.
					listItem = web.GetListItem(itemUrl);
				
					if (listItem != null)
					{
						//Get the AttachmentCollection of the list Item.
						attachment = listItem.Attachments;
						if (attachment != null)
						{
							// Remove the file from the list Item.
							attachment.Delete(fileName);
							listItem.SystemUpdate();
						}
					}
				}
				catch(Exception ex)
				{
					throw new SoapException(ex.Message, SoapException.ClientFaultCode);
				}
			}
		}

		/// <summary>
		/// Rewrites system dates, users and approval status of the list item at itemUrl and stores
		/// them with a single save chosen from SuppressVersion and UpdateType. The header check and
		/// UTC conversion match UpdateSystemMetadata. Each requested value is then written to the
		/// item in memory, and blnIsUpdated decides whether a save happens.
		/// </summary>
		[WebMethod]		
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
		public void UpdateListItemSystemMetadata(
			string itemUrl,  			
			SPMetadataUpdateDetails details)
		{			
			// Get the required SPWeb object from the SPContext class.			
			SPWeb web = SPContext.Current.Web;
			SPList list = null;
			SPListItem listItem = null;			
			SPRegionalSettings objRegionalSettings = null;
			// In the guard that follows, IsValueValid returns true or throws, so a null web is the
			// only silent skip. The header's request token must equal the integer of UpdateType.
			SPTimeZone objTimeZone = null;
			

			// To find out whether the passing parameter is valid according to version number.
			if ((this.IsValueValid((int)details.UpdateType, 1, 31)) && (web != null))
			{				
				// Update external datetime to local datetime.
				if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
				{
					// Dates are converted into the web's regional time zone.
					objRegionalSettings = web.RegionalSettings;
					objTimeZone = objRegionalSettings.TimeZone;
					// Only dates marked Utc with their update flag set are converted; MinValue and
					// failures become the server's current time.
					if( (details.CreatedKind == SPSystemDateTimeKind.Utc) 
						&&((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated)
						== SPSystemDateUpdateType.UpdateCreated))
					{
						try
						{
							details.Created = (details.Created.CompareTo(DateTime.MinValue) == 0)? DateTime.Now: objTimeZone.UTCToLocalTime(details.Created);
						}
						catch(Exception Ex)
						{
							details.Created = DateTime.Now;
						}
					}
					if( (details.ModifiedKind == SPSystemDateTimeKind.Utc) 
						&&((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified)
						== SPSystemDateUpdateType.UpdateLastModified))
					{
						try
						{
							details.Modified = (details.Modified.CompareTo(DateTime.MinValue) == 0)? DateTime.Now: objTimeZone.UTCToLocalTime(details.Modified);
						}
						catch(Exception Ex)
						{
							details.Modified = DateTime.Now;
						}				
					}			

					if( (details.DiscussionLastUpdatedKind == SPSystemDateTimeKind.Utc) 
						&&((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated)
						== SPSystemDateUpdateType.DiscussionLastUpdated))
					{
						try
						{
							details.DiscussionLastUpdated = (details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0)? DateTime.Now: objTimeZone.UTCToLocalTime(details.DiscussionLastUpdated);
						}
						catch(Exception Ex)
						{
							details.DiscussionLastUpdated = DateTime.Now;
						}				
					}			
				}
			
				// Migrate SharePoint System MetaData		
				try
				{

					// GetListItem resolves itemUrl within the current web; its failures reach the
					// MigrateSystemMetadataException fault.
					listItem = web.GetListItem(itemUrl);
					// The parent list supplies the moderation setting and the template check
					// below.
					list = listItem.ParentList;
					if (listItem != null)
					{			
						// Declare other variables			
						SPUser objCreatedUser = web.CurrentUser;
						SPUser objModifiedUser = web.CurrentUser;
                        DateTime dtCreated = DateTime.Now;
                        DateTime dtModified = DateTime.Now;
						DateTime dtDiscussionLastUpdated = DateTime.Now;
						int intCreatedUser = -1;
						int intModifiedUser = -1;
						bool blnIsUpdated = false;

						// Runs only with SuppressVersion, on a list with neither moderation
						// information nor moderation enabled.
						if (details.SuppressVersion && listItem.ModerationInformation == null && list.EnableModeration == false)	
						{
							try
							{
								// The FileExistenceState() field is first saved as 3 with
								// SystemUpdate; a failure of that save is ignored.
								listItem[ServiceConstantsAdapter.FileExistenceState()] = 3; // special reset for nonmoderated													
								listItem.SystemUpdate();
							}
							catch(Exception Ex)
							{
							}
							finally
							{
								// Runs even when the save above failed. The field is set back to 0
								// in memory and the item is marked as changed, so the final save
								// below stores 0.
								listItem[ServiceConstantsAdapter.FileExistenceState()] = 0;
								blnIsUpdated = true;
							}
						}

						// Update system date
						if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemDates) == SPMetadataUpdateType.UpdateSystemDates)
						{                          
							try
							{				
								// Dates are written only for their set bits; MinValue becomes now.
								if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateCreated) == SPSystemDateUpdateType.UpdateCreated)
								{					
									dtCreated = (details.Created.CompareTo(DateTime.MinValue) == 0)? DateTime.Now : details.Created;
									listItem[ServiceConstantsAdapter.Created()] = dtCreated;
									blnIsUpdated = true;
								}

								if ((details.SystemDateUpdateType & SPSystemDateUpdateType.UpdateLastModified) == SPSystemDateUpdateType.UpdateLastModified)
								{					
									dtModified = (details.Modified.CompareTo(DateTime.MinValue) == 0)? DateTime.Now : details.Modified;
									listItem[ServiceConstantsAdapter.Modified()] = dtModified;
									blnIsUpdated = true;
								}							

								if ((details.SystemDateUpdateType & SPSystemDateUpdateType.DiscussionLastUpdated) == SPSystemDateUpdateType.DiscussionLastUpdated)
								{					
									dtDiscussionLastUpdated = (details.DiscussionLastUpdated.CompareTo(DateTime.MinValue) == 0)? DateTime.Now : details.DiscussionLastUpdated;
									// The discussion date is written only on discussion boards;
									// otherwise that bit does not mark the item as changed.
									if(list.BaseTemplate == Microsoft.SharePoint.SPListTemplateType.DiscussionBoard)
									{
										listItem[ServiceConstantsAdapter.DiscussionLastUpdated()] = dtDiscussionLastUpdated;
										blnIsUpdated = true;
									}
								}
							}
							catch(Exception Ex)
							{
								// A failing date write faults before the final save, leaving the
								// item as it was apart from the FileExistenceState save above.
								throw new SoapException(ServiceConstantsAdapter.MigrateSystemDatesException() + Ex.Message, SoapException.ClientFaultCode);
							}
						}

						// Update other users
						if ((details.UpdateType & SPMetadataUpdateType.UpdateSystemUsers) == SPMetadataUpdateType.UpdateSystemUsers)
						{				
							try
							{
								// Same user rule as elsewhere: a numeric id that resolves is used,
								// other input falls back to the calling user, and the field is
								// written in finally.
								if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
								{
									try
									{				
										if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateCreatedBy) == SPSystemUserUpdateType.UpdateCreatedBy)
										{					
											if (details.CreatedBy != null)
                                                ConvertStringToInt(details.CreatedBy, out intCreatedUser);

											if (intCreatedUser != -1)
												objCreatedUser = web.AllUsers.GetByID(intCreatedUser);
											else											
												objCreatedUser = web.CurrentUser;
										}							
									}
									catch (Exception ex)
									{
										objCreatedUser = web.CurrentUser;

									}
									finally
									{
										listItem[ServiceConstantsAdapter.CreatedBy()] = objCreatedUser;
										blnIsUpdated = true;
									}
								}

								if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
								{
									try
									{				
										if ((details.SystemUserUpdateType & SPSystemUserUpdateType.UpdateLastModifiedBy) == SPSystemUserUpdateType.UpdateLastModifiedBy)
										{					
											if (details.ModifiedBy != null)											
												ConvertStringToInt(details.ModifiedBy, out intModifiedUser);
								
											if (intModifiedUser != -1)
												objModifiedUser = web.AllUsers.GetByID(intModifiedUser);
											else											
												objModifiedUser = web.CurrentUser;
										}							
									}
									catch (Exception ex)
									{
										objModifiedUser = web.CurrentUser;
									}
									finally
									{
										listItem[ServiceConstantsAdapter.ModifiedBy()] = objModifiedUser;
										blnIsUpdated = true;
									}
								}
							}
							catch (Exception Ex)
							{
								throw new SoapException(ServiceConstantsAdapter.MigrateSystemUsersException() + Ex.Message, SoapException.ClientFaultCode);
							}				
						}

						// Update approval status
						if ((details.UpdateType & SPMetadataUpdateType.UpdateApprovalStatus) == SPMetadataUpdateType.UpdateApprovalStatus)
						{					
							// Status and comment are set in memory and stored by the save at the
							// end.
							if (listItem.ModerationInformation != null)
							{
								listItem.ModerationInformation.Comment = details.Comment;							
								listItem.ModerationInformation.Status = (SPModerationStatusType)details.ApprovalStatusType;
								blnIsUpdated = true;
							}
						}
						else
						{
							// Without an approval update but with moderation and SuppressVersion,
							// the current comment and status are assigned back so the save carries
							// them.
							if (list.EnableModeration && details.SuppressVersion)
							{
								try
								{
									if (listItem.ModerationInformation != null)
									{
										String strComments = listItem.ModerationInformation.Comment;							
										SPModerationStatusType statusType = listItem.ModerationInformation.Status;
										listItem.ModerationInformation.Comment = strComments;							
										listItem.ModerationInformation.Status = statusType;
										blnIsUpdated = true;
									}
								}
								catch (Exception ex2)
								{
								}
							}
						}

						// Update the Changes
						if (blnIsUpdated == true)
						{
							// Save choice: SuppressVersion false uses Update, a normal edit.
							// SuppressVersion true with UpdateType exactly UpdateNone uses
							// SystemUpdate. SuppressVersion true with any other flags uses
							// UpdateOverwriteVersion, which replaces the current version's
							// metadata without a new version.
							if (details.SuppressVersion == false)
							{
								listItem.Update();
							}
							else
							{
								if (details.UpdateType == SPMetadataUpdateType.UpdateNone)
								{
									listItem.SystemUpdate();
								}
								else
								{
									listItem.UpdateOverwriteVersion();
								}
							}
						}
					}				
				}
				catch (Exception ex)
				{
					// All failures, including the inner date and user faults, are wrapped again
					// with the MigrateSystemMetadataException prefix.
					throw new SoapException(ServiceConstantsAdapter.MigrateSystemMetadataException() + 
					ex.Message, SoapException.ClientFaultCode);
				}
				finally
				{
					list = null;
					listItem = null;
				}
			}	
		}

		/// <summary>
		/// Looks up a directory attribute for accountName and returns its first value, or an empty
		/// string when there is none. The query path joins the LDAPPath() prefix, the account name
		/// and the BaseContext() suffix as text. The attribute name comes from ADsPathAttribute(),
		/// and both are passed to AudienceManager.SGetADsProp.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public string GetADsPath(string accountName)
		{
			string strADsPath = string.Empty;
			// IsFetcherHeaderValid returns true or throws, so an invalid header faults before any
			// lookup.
			if (this.IsFetcherHeaderValid())
			{
				try
				{
					string name = ServiceConstantsAdapter.LDAPPath() + accountName + ServiceConstantsAdapter.BaseContext();

					string propName = ServiceConstantsAdapter.ADsPathAttribute();

					// An empty array, passed by reference to SGetADsProp.
					string[] propValues = new string[] {};

					ArrayList results = Microsoft.Office.Server.Audience.AudienceManager.SGetADsProp(name, propName, ref propValues);

					// Only the first result is returned; additional values are ignored.
					if(results != null && results.Count > 0)				
						strADsPath = (string) results[0];
				}
				catch (Exception Ex)
				{
					// Lookup failures become a fault prefixed by GetADsPathException.
					throw new SoapException(ServiceConstantsAdapter.GetADsPathException() + Ex.Message, SoapException.ClientFaultCode);
				}
			}
			return strADsPath;
		}	

		/// <summary>
		/// Returns every audience known to the audience service as a name and ID string pair, after
		/// the fetcher header check. An audience whose name or ID cannot be read is left out
		/// silently. A failure to reach the audience manager faults with the
		/// GetGlobalAudiencesException prefix.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public List<SPGlobalAudience> GetGlobalAudiences()
		{
			List<SPGlobalAudience> objGlobalAudienceList = new List<SPGlobalAudience>();
			if (this.IsFetcherHeaderValid())
			{
				try
				{
                    Microsoft.Office.Server.Audience.AudienceManager audienceManager = new AudienceManager();

                    Microsoft.Office.Server.Audience.AudienceCollection audiences = audienceManager.Audiences;
			
					foreach (Audience audience in audiences)
					{
						try
						{
							// The audience ID is sent in its string form.
							objGlobalAudienceList.Add(new SPGlobalAudience(audience.AudienceName, audience.AudienceID.ToString()));												
						}
						catch(Exception ex2)
						{
						}						
					}
				}
				catch (Exception Ex)
				{
					throw new SoapException(ServiceConstantsAdapter.GetGlobalAudiencesException() + Ex.Message, SoapException.ClientFaultCode);
				}
			}
			return objGlobalAudienceList;
		}

		/// <summary>
		/// Checks in the file at itemUrl with SPCheckinType.OverwriteCheckIn, which stores the
		/// content without a new version, and returns true. A file that is not checked out or does
		/// not exist faults. False is returned only when the context web is null. This method binds
		/// no SOAP header.
		/// </summary>
		[WebMethod] 
		public bool OverwriteCheckIn(string itemUrl, string comments)
		{
			bool result = false;
			SPWeb web = SPContext.Current.Web;
			SPFile file = null;

			try
			{
				//Get the SPWeb and the file specified in the list.
				if (web != null)
				{
					// GetFile resolves itemUrl in the current web.
					file = web.GetFile(itemUrl);
					if (file != null)
					{
						// Only a file whose check-out status is other than None can be checked in.
						if (file.CheckOutStatus != SPFile.SPCheckOutStatus.None)
						{
							file.CheckIn(comments, SPCheckinType.OverwriteCheckIn);
							result = true;
						}
						else
						{
							throw new SoapException(ServiceConstantsAdapter.FileIsNotCheckedOut(), SoapException.ClientFaultCode);
						}
					}
					else
					{
						throw new SoapException(ServiceConstantsAdapter.FileNotExist(), SoapException.ClientFaultCode);
					}
				}		
			}
			catch(Exception ex)
			{
				// The SoapExceptions thrown above are caught here too and rethrown with only their
				// message, so every fault from this method has the same shape.
				throw new SoapException(ex.Message, SoapException.ClientFaultCode);
			}
			finally
			{
				web = null;
				file = null;
			}
			return result;
		}

		/// <summary>
		/// Encodes a single identifier value with the Business Data Catalog encoder;
		/// GetLobRecordByID decodes such strings with DecodeEntityInstanceId.
		/// </summary>
		[WebMethod]
		[SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]	
		public string GetEncodedPropertyID(string propertyID)
		{
			return EntityInstanceIdEncoder.EncodeEntityInstanceId(new object[] {propertyID});
		}

		/// <summary>
		/// Returns the finder filter names of the Business Data Catalog entity behind a business
		/// data column. The site at url is opened and disposed here, the list is found by GUID and
		/// the column by internal name. The column's system instance and entity names then select
		/// the entity in the registry. Any recorded error message makes the method fault at the
		/// end, discarding filter names already gathered.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public List<string> GetBdcFilters(string url, System.Guid listGuid, string fieldName)
		{
			List<string> finderFilters = new List<string>();
			string exMessage = string.Empty;
			// The SPSite constructor is outside the try blocks, so a URL that does not open throws
			// straight out instead of becoming a recorded message.
			using (SPSite site = new SPSite(url))
			{
				try
				{
					using (SPWeb web = site.OpenWeb())
					{
						try
						{
							SPList list = web.Lists[listGuid];
							SPField field = list.Fields.GetFieldByInternalName(fieldName);
							// A column that is not a business data column throws
							// InvalidCastException, which the ex2 catch records.
							BusinessDataField businessField = (BusinessDataField)field;
							NamedLobSystemInstanceDictionary namedLobSys = null;
							LobSystemInstance lobSystemInstance = null;
							Entity entity = null;
							try
							{
								// The registry returns every LOB system instance; the entity is
								// then found by name within the instance named by the column.
								namedLobSys = Microsoft.Office.Server.ApplicationRegistry.MetadataModel.ApplicationRegistry.GetLobSystemInstances();
								if(namedLobSys != null && namedLobSys.Count > 0)
								{
									if(namedLobSys.ContainsKey(businessField.SystemInstanceName))
									{
										lobSystemInstance = namedLobSys[businessField.SystemInstanceName];
										if(lobSystemInstance != null)
										{
											NamedEntityDictionary namedEntities = lobSystemInstance.GetEntities();
											if(namedEntities != null && namedEntities.ContainsKey(businessField.EntityName))
												entity = namedEntities[businessField.EntityName];
										}
									}
								}
								
							}
							catch(Exception ex1)
							{
								// A registry failure is recorded but the method continues. Entity
								// stays null, so no filters are added, and the recorded message
								// faults at the end.
								exMessage = ex1.Message;
							}
							FilterCollection finderFilterCollection = null;
							if(entity != null)
							{
								finderFilterCollection = entity.GetFinderFilters();
								if(finderFilterCollection != null && finderFilterCollection.Count > 0)
								{
									// Only the Name of each filter is returned.
									foreach(FilterBase finderFilter in finderFilterCollection)
										finderFilters.Add(finderFilter.Name);
								}
							}
						}
						catch(Exception ex2)
						{
							// This assignment replaces any message recorded by the registry
							// lookup, so only the last error reaches the client.
							exMessage = ServiceConstantsAdapter.WebOpenLocationExceptionMessage() + ex2.Message + ServiceConstantsAdapter.lineBreak();
						}
					}
				}
				catch(Exception ex3)
				{
					exMessage = ServiceConstantsAdapter.siteOpenLocationExceptionMessage() + ex3.Message + ServiceConstantsAdapter.lineBreak();
				}
			}
			// Any recorded message causes a fault even when some names were collected.
			if(!string.IsNullOrEmpty(exMessage))
				throw new SoapException(exMessage, SoapException.ClientFaultCode);
			return finderFilters;
		}

		/// <summary>
		/// Finds one Business Data Catalog record by its encoded identifier and returns its key and
		/// the formatted values of the specific finder view. Site, list, column, system instance
		/// and entity are resolved as in GetBdcFilters, and the record is fetched with
		/// FindSpecific. As there, any recorded message becomes a fault at the end and the partly
		/// built result is dropped.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public  LobSystemDetails GetLobRecordByID(string url,System.Guid listGuid, string fieldName, string encodedIdentifier)
		{
			LobSystemDetails lobSystemDetails = null;
			string exMessage = string.Empty;
			try
			{
				// Unlike GetBdcFilters, this constructor sits inside a try, so a URL that does not
				// open faults with the raw message from the outer catch.
				using (SPSite site = new SPSite(url))
				{
					try
					{
						using (SPWeb web = site.OpenWeb())
						{
							try
							{
								SPList list = web.Lists[listGuid];
								SPField field = list.Fields.GetFieldByInternalName(fieldName);
								BusinessDataField businessField = (BusinessDataField)field;
								NamedLobSystemInstanceDictionary namedLobSys =null;
								LobSystemInstance lobSystemInstance = null;
								Entity entity = null;
								try
								{
									namedLobSys = Microsoft.Office.Server.ApplicationRegistry.MetadataModel.ApplicationRegistry.GetLobSystemInstances();
									if(namedLobSys != null && namedLobSys.Count > 0)
									{
										if(namedLobSys.ContainsKey(businessField.SystemInstanceName))
										{
											lobSystemInstance = namedLobSys[businessField.SystemInstanceName];
											if(lobSystemInstance != null)
											{
												NamedEntityDictionary namedEntities = lobSystemInstance.GetEntities();
												if(namedEntities != null && namedEntities.ContainsKey(businessField.EntityName))
													entity = namedEntities[businessField.EntityName];
											}
										}
									}
								}
								catch(Exception ex1)
								{
									exMessage = ex1.Message;
								}
								if(entity != null)
								{
									IEntityInstance eInstance = null; 
									try
									{
										// DecodeEntityInstanceId turns the encoded string back
										// into the identifier values that FindSpecific expects.
										object[] viewDataObjects = EntityInstanceIdEncoder.DecodeEntityInstanceId(encodedIdentifier);
										eInstance = entity.FindSpecific(viewDataObjects, lobSystemInstance);
									}
									catch(Exception ex2)
									{									
										exMessage = ServiceConstantsAdapter.EntityInstanceIDExceptionMessage() + ex2.Message + ServiceConstantsAdapter.lineBreak();
									}
									if(eInstance != null)
									{
										// Only the entity's first identifier is used for the
										// returned key.
										Identifier propertyIdentifier = eInstance.Entity.GetIdentifiers()[0];
										lobSystemDetails = new LobSystemDetails();
										lobSystemDetails.PropertyFieldName = propertyIdentifier.Name;
										lobSystemDetails.PropertyFieldKey = eInstance[propertyIdentifier.Name].ToString();
										// The key is re-encoded from the fetched record so it can
										// be compared with the input.
										lobSystemDetails.EncodedPropertyFieldKey = EntityInstanceIdEncoder.EncodeEntityInstanceId(new object[]{eInstance[propertyIdentifier.Name]});

										// A match means the input identified the record by this
										// one key. For an entity with two identifiers, the input
										// encodes both values while the re-encoded key holds one.
										// They then differ, and the KeyCountMessage error with the
										// identifier count is recorded instead.
										if (string.Equals(lobSystemDetails.EncodedPropertyFieldKey, encodedIdentifier, StringComparison.InvariantCultureIgnoreCase ))
										{

											// The specific finder view defines which fields are
											// returned as secondary values.
											foreach (Field finderField in entity.GetSpecificFinderView().Fields)
											{
												try
												{
													// Each field is formatted by GetFormatted; fields
													// that fail are skipped silently.
													lobSystemDetails.SecondaryBdcValues.Add(new SecondaryBdcDetails(finderField.Name, Convert.ToString(eInstance.GetFormatted(finderField))));
												}
												catch
												{
												}
											}
										}
										else
										{
											exMessage = ServiceConstantsAdapter.KeyCountMessage() + eInstance.Entity.GetIdentifierCount().ToString();
										}
									}
									else
									{
										// FindSpecific returned null, or decoding failed and left
										// eInstance null.
										exMessage = ServiceConstantsAdapter.NullInstanceExceptionMessage();
									}
								}
							}
							catch(Exception ex3)
							{
								exMessage = ServiceConstantsAdapter.webLocationExceptionMessage() + ex3.Message + ServiceConstantsAdapter.lineBreak();
							}
						}
					}
					catch(Exception ex4)
					{
						exMessage = ServiceConstantsAdapter.siteOpenLocationExceptionMessage() + ex4.Message + ServiceConstantsAdapter.lineBreak();
					}
				}
			}
			catch (Exception ex)
			{
				// Only exceptions outside the inner catches reach this fault, such as a failure
				// opening the site.
				throw new SoapException( ex.Message, SoapException.ClientFaultCode);
			}
			if(!string.IsNullOrEmpty(exMessage))
			{
				throw new SoapException( exMessage, SoapException.ClientFaultCode);
			}
			return lobSystemDetails;
		}

		/// <summary>
		/// Lists the workflow associations attached to the visible content types of the current
		/// web, one WorkflowDetails of type SiteContentType per association. Per-content-type
		/// failures are returned in errors. History and task list descriptions are filled when
		/// lists with those titles exist in the web.
		/// </summary>
		[WebMethod]	
		[SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public List<WorkflowDetails> GetContentTypeWorkflows(out string errors)
		{
			List<WorkflowDetails> workflowDetailsCollection = null;
			WorkflowDetails workflowDataCollection = null;
			errors = string.Empty;
			try
			{
				SPWeb web = SPContext.Current.Web;				
				workflowDetailsCollection = new List<WorkflowDetails>();				
				// Iterates the content types defined in this web, not those available from parent
				// webs.
				foreach(SPContentType sourceSiteContentType in web.ContentTypes)
				{
					try
					{
						// Hidden content types are skipped.
						if(sourceSiteContentType.Hidden)
							continue;
						foreach (SPWorkflowAssociation workflowAssociation in sourceSiteContentType.WorkflowAssociations)
						{
							workflowDataCollection = new WorkflowDetails();
							workflowDataCollection.Type = AssociationType.SiteContentType;
							workflowDataCollection.Name = workflowAssociation.Name;
							workflowDataCollection.Description = workflowAssociation.Description;
							workflowDataCollection.Enabled = workflowAssociation.Enabled;
							workflowDataCollection.TemplateId = workflowAssociation.BaseId;
							if(workflowAssociation.BaseTemplate != null)
								workflowDataCollection.BaseTemplateName = workflowAssociation.BaseTemplate.Name;
							workflowDataCollection.AssociationData = workflowAssociation.AssociationData;
							workflowDataCollection.HistoryListTitle = workflowAssociation.HistoryListTitle;
							workflowDataCollection.TaskListTitle = workflowAssociation.TaskListTitle;
							workflowDataCollection.AllowManual = workflowAssociation.AllowManual;
							workflowDataCollection.AutoStartChange = workflowAssociation.AutoStartChange;
							workflowDataCollection.AutoStartCreate = workflowAssociation.AutoStartCreate;
							workflowDataCollection.ContentTypeName = sourceSiteContentType.Name;
							// The object is added before its list descriptions are filled. The
							// list holds the same reference, so the later assignments still appear
							// in the result.
							workflowDetailsCollection.Add(workflowDataCollection);
							try
							{
								// GetList returns null for a missing title, and failures reading
								// descriptions are ignored, so those fields then stay unset.
								SPList historyDataList = this.GetList(web, workflowAssociation.HistoryListTitle);
								SPList taskDataList = this.GetList(web, workflowAssociation.TaskListTitle);
								if(historyDataList != null)
									workflowDataCollection.HistoryListDescription = historyDataList.Description;
								if(taskDataList != null)
									workflowDataCollection.TaskListDescription = taskDataList.Description;
							}
							catch(Exception taskListException)
							{
							}
						}
					}
					catch(Exception loopException)
					{
						// A failing content type adds its name and message to errors, and the loop
						// moves on; associations already added for it stay in the result.
						errors += sourceSiteContentType.Name + ServiceConstantsAdapter.ExceptionInFetchingWorkflow() + loopException.Message;
					}
				}
			}
			catch(Exception exSourceSiteContentType)
			{
				// Only a failure outside the loop lands here. If reading the context web fails
				// before the list is created, the method returns null.
				errors += exSourceSiteContentType.Message + ServiceConstantsAdapter.lineBreak();
			}
			return workflowDetailsCollection;
		}		

		/// <summary>
		/// Lists the workflow associations of the named lists in the current web. Every list
		/// association is returned as type List. For each list content type that has more
		/// associations than its parent content type, all of its associations are returned as type
		/// ListContentType.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public List<WorkflowDetails> GetListWorkflows(List<string> lists, out string errorMessage)
		{
			List<WorkflowDetails> workflowDetailsCollection = null;
			WorkflowDetails workflowDataCollection = null;
			errorMessage = string.Empty;
			try
			{
				SPWeb web = SPContext.Current.Web;				
				workflowDetailsCollection = new List<WorkflowDetails>();				
				foreach(string sourceListName in lists)
				{
					// GetList returns null for a title that does not exist. Reading
					// WorkflowAssociations on null then throws into the outer catch, which ends
					// the loop for all remaining lists and returns what was collected along with
					// the message.
					SPList sourceList = this.GetList(web, sourceListName);
					foreach (SPWorkflowAssociation workflowAssociation in sourceList.WorkflowAssociations)
					{
						workflowDataCollection = new WorkflowDetails();
						workflowDataCollection.Type = AssociationType.List;
						workflowDataCollection.AssociatedListName = sourceList.Title;
						workflowDataCollection.Name = workflowAssociation.Name;
						workflowDataCollection.Description = workflowAssociation.Description;
						workflowDataCollection.Enabled = workflowAssociation.Enabled;
						workflowDataCollection.TemplateId = workflowAssociation.BaseId;
						if(workflowAssociation.BaseTemplate != null)
							workflowDataCollection.BaseTemplateName = workflowAssociation.BaseTemplate.Name;
						workflowDataCollection.AssociationData = workflowAssociation.AssociationData;
                        workflowDataCollection.HistoryListTitle = workflowAssociation.HistoryListTitle;
						workflowDataCollection.TaskListTitle = workflowAssociation.TaskListTitle;
						workflowDataCollection.AllowManual = workflowAssociation.AllowManual;
						workflowDataCollection.AutoStartChange = workflowAssociation.AutoStartChange;
						workflowDataCollection.AutoStartCreate = workflowAssociation.AutoStartCreate;
						workflowDetailsCollection.Add(workflowDataCollection);
						try
						{
							SPList historyDataList = this.GetList(web, workflowAssociation.HistoryListTitle);
							SPList taskDataList = this.GetList(web, workflowAssociation.TaskListTitle);
							if(historyDataList != null)
								workflowDataCollection.HistoryListDescription = historyDataList.Description;
							if(taskDataList != null)
								workflowDataCollection.TaskListDescription = taskDataList.Description;
						}
						catch(Exception taskListException)
						{
						}
					}
					foreach(SPContentType sourceListContentType in sourceList.ContentTypes)
					{
						// Comparing counts with the parent content type selects only list content
						// types that have associations added at list level. When one is selected,
						// all of its associations are returned, including any inherited from the
						// parent.
						if(sourceListContentType.WorkflowAssociations.Count > sourceListContentType.Parent.WorkflowAssociations.Count)
						{
							foreach (SPWorkflowAssociation workflowAssociation in sourceListContentType.WorkflowAssociations)
							{
								workflowDataCollection = new WorkflowDetails();
								workflowDataCollection.Type = AssociationType.ListContentType;
								workflowDataCollection.AssociatedListName = sourceList.Title;
								workflowDataCollection.ContentTypeName = sourceListContentType.Name;
								workflowDataCollection.Name = workflowAssociation.Name;
								workflowDataCollection.Description = workflowAssociation.Description;
								workflowDataCollection.Enabled = workflowAssociation.Enabled;
								workflowDataCollection.TemplateId = workflowAssociation.BaseId;
								if(workflowAssociation.BaseTemplate != null)
									workflowDataCollection.BaseTemplateName = workflowAssociation.BaseTemplate.Name;
								workflowDataCollection.AssociationData = workflowAssociation.AssociationData;
                                workflowDataCollection.HistoryListTitle = workflowAssociation.HistoryListTitle;
								workflowDataCollection.TaskListTitle = workflowAssociation.TaskListTitle;
								workflowDataCollection.AllowManual = workflowAssociation.AllowManual;
								workflowDataCollection.AutoStartChange = workflowAssociation.AutoStartChange;
								workflowDataCollection.AutoStartCreate = workflowAssociation.AutoStartCreate;
								workflowDetailsCollection.Add(workflowDataCollection);
								try
								{
									SPList historyDataList = this.GetList(web, workflowAssociation.HistoryListTitle);
									SPList taskDataList = this.GetList(web, workflowAssociation.TaskListTitle);
									if(historyDataList != null)
										workflowDataCollection.HistoryListDescription = historyDataList.Description;
									if(taskDataList != null)
										workflowDataCollection.TaskListDescription = taskDataList.Description;
								}
								catch(Exception taskListException)
								{
								}
							}
						}
					}
				}
			}
			catch(Exception exSourceSiteContentType)
			{
				errorMessage += exSourceSiteContentType.Message;
			}
			return workflowDetailsCollection;
		}

		/// <summary>
		/// Creates a view on the list at listUrl and returns its URL. The view is added with title,
		/// fields, query, row limit, paging, default flag, type and personal flag. The remaining
		/// properties are then applied by UpdateView, which finds the view by GUID.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public string AddView(string listUrl, ViewDetails viewDetails)
		{
			//Get SPWeb using SPContext.
			SPWeb web = SPContext.Current.Web;
			
			//Declare a SPList Object.
			SPList list = null;

			//Declare a SPView Object.
			SPViewCollection globalViewCollection = null;
			// GetViewType maps the text to a view type and defaults to Gantt for unknown text.
			SPViewCollection.SPViewType viewType = GetViewType(viewDetails.ViewType);
			string viewUrlwithTitle=string.Empty;

			try
			{
				//Get the list.
				list = web.GetList(listUrl);

				if (list != null)
				{
					// The view is created with the caller's title and settings; its content type,
					// view data, mobile flags and scope are only set by UpdateView afterwards.
					globalViewCollection=list.Views;

					//Add a public view
					SPView globalView = globalViewCollection.Add(viewDetails.Title,  viewDetails.ViewFields, viewDetails.ViewQuery, viewDetails.RowLimit, viewDetails.Paged, viewDetails.DefaultView, viewType, viewDetails.PersonalView);
					if (globalView != null)
					{
						viewUrlwithTitle=globalView.Url;
						// UpdateView locates the view by parsing Title as a GUID, so Title is
						// overwritten with the new view's ID before the call; the caller's object
						// is changed by this.
						viewDetails.Title=globalView.ID.ToString();
						// A fault from UpdateView is caught below and wrapped again with the
						// AddViewException prefix.
						this.UpdateView(listUrl, viewDetails);
					}							
				}
			}
			catch(Exception ex)
			{
				throw new SoapException(ServiceConstantsAdapter.AddViewException() + ex.Message, SoapException.ClientFaultCode);
			}
			finally
			{
				list = null;
				globalViewCollection = null;
			}
			// Empty when the list or the created view is null.
			return viewUrlwithTitle;
		}

		/// <summary>
		/// Applies view settings to the existing view whose ID is given in viewDetails.Title. The
		/// content type is matched by ID text, case-insensitively, among the list's content types.
		/// The view's fields are cleared and re-added in the given order before one Update saves
		/// everything.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public void UpdateView(string listUrl, ViewDetails viewDetails)
		{
			//Get SPWeb using SPContext.
			SPWeb web = SPContext.Current.Web;
			
			//Declare a SPList Object.
			SPList list = null;

			//Declare a SPView Object.
			SPViewCollection globalViewCollection = null;
			SPView viewDetail=null;
			SPContentTypeCollection list_ContentTypes = null;
			// The default SPContentTypeId is used when no list content type matches ContentTypeID.
			SPContentTypeId contentTypeID=new SPContentTypeId ();

			try
			{
				//Get the list.
				list = web.GetList(listUrl);
                
				if (list !=null)
				{
					globalViewCollection=list.Views;
					// Title must be GUID text. Anything else throws FormatException, which becomes
					// the UpdateViewException fault.
					viewDetail=globalViewCollection[new System.Guid(viewDetails.Title)];
					list_ContentTypes = list.ContentTypes;
					foreach (SPContentType ContentType in list_ContentTypes)
					{
						if (string.Equals(ContentType.Id.ToString(), viewDetails.ContentTypeID,StringComparison.InvariantCultureIgnoreCase))
						{
							contentTypeID =ContentType.Id;
							break;
						}
					}
					if (viewDetail!=null)
					{
						// Clearing first means the view ends up with exactly the listed fields, in
						// the listed order.
						viewDetail.ViewFields.DeleteAll();
						viewDetail.ViewData=viewDetails.ViewData;
						viewDetail.Query=viewDetails.ViewQuery;
						viewDetail.Paged=viewDetails.Paged;
						viewDetail.DefaultView=viewDetails.DefaultView;
						viewDetail.RowLimit=viewDetails.RowLimit;
						viewDetail.ContentTypeId=contentTypeID;
						viewDetail.MobileView=viewDetails.MobileView;
						viewDetail.MobileDefaultView=viewDetails.MobileDefaultView;
						// Scope is only ever set to Recursive here; a false Scope leaves the
						// view's existing scope unchanged.
						if (viewDetails.Scope)
						{
							viewDetail.Scope = SPViewScope.Recursive;
						}
						foreach (string viewField in viewDetails.ViewFields)
						{
							viewDetail.ViewFields.Add(viewField);
						}
						// One Update stores all the changes made above.
						viewDetail.Update();
					}
				}
			}
			catch(Exception ex)
			{
				throw new SoapException(ServiceConstantsAdapter.UpdateViewException() + ex.Message, SoapException.ClientFaultCode);
			}
			finally
			{
				list = null;
				globalViewCollection = null;
			}
		}

		/// <summary>
		/// Returns the current web's role assignments as the XML text SharePoint produces for the
		/// collection; failures fault with RetrievePermissionException.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public string GetAssociatedPermissionForWeb()
		{
			//Get SPWeb using SPContext.
			SPWeb web = SPContext.Current.Web;
			
			string strXmlRoleAssignments=string.Empty;

			try
			{
				strXmlRoleAssignments=web.RoleAssignments.Xml;
			}
			catch(Exception ex)
			{
				throw new SoapException(ServiceConstantsAdapter.RetrievePermissionException() + ex.Message, SoapException.ClientFaultCode);
			}
			finally
			{
				web = null;
			}
			return strXmlRoleAssignments;
		}

		/// <summary>
		/// Returns one page of at most 100 role assignments of the item at itemUrl, starting at
		/// index, and sets hasUniqueRoleAssignment and hasCompleted. The method does not move
		/// index, so the caller must add the returned count and call again while hasCompleted is
		/// false. With 250 assignments: index 0 returns 0 to 99 with false, index 100 returns 100
		/// to 199 with false, and index 200 returns 200 to 249 with true.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public List<RoleAssignment> GetAssociatedPermissionForItem(string itemUrl, ref bool hasUniqueRoleAssignment, ref int index, ref bool hasCompleted)
		{
			List<RoleAssignment> collObjRoleAssignment = new List<RoleAssignment>();
			SPWeb web = SPContext.Current.Web;
			SPListItem listItem = null;
            string strIndexTraceNumber = string.Empty;

			try
			{
				listItem = web.GetListItem(itemUrl);
				// Assignments are read only for an item with its own permissions; an inheriting
				// item returns an empty list with hasCompleted true.
				if(listItem.HasUniqueRoleAssignments)
					hasUniqueRoleAssignment = true;
				else
					hasUniqueRoleAssignment = false;
				
				if(hasUniqueRoleAssignment)
				{
                    // When index is at or past Count the loop does not run, and hasCompleted keeps
                    // the value the caller sent.
                    for (int objectCount = index; objectCount < listItem.RoleAssignments.Count; objectCount++)
                    {
                        // The size check runs before adding, so hasCompleted becomes false only
                        // when a 101st assignment exists. Exactly 100 remaining end the loop with
                        // true.
                        if (collObjRoleAssignment.Count == 100)
                        {
                            hasCompleted = false;
                            break;
                        }

                        // Records each visited index followed by Comma(), so a fault message shows
                        // how far the page got.
                        strIndexTraceNumber = strIndexTraceNumber + objectCount.ToString() + ServiceConstantsAdapter.Comma();
                        hasCompleted = true;
                        SPRoleAssignment assignedPermission = listItem.RoleAssignments[objectCount];
                        // Each entry pairs the member ID as text with the XML of that member's
                        // role definition bindings.
                        RoleAssignment objRoleAssignment = new RoleAssignment(assignedPermission.Member.ID.ToString(), assignedPermission.RoleDefinitionBindings.Xml);
                        collObjRoleAssignment.Add(objRoleAssignment);
                    }
				}
				else
					hasCompleted = true;

			}
			catch(Exception ex)
			{
				throw new SoapException(ServiceConstantsAdapter.RetrievePermissionException() + ex.Message + strIndexTraceNumber, SoapException.ClientFaultCode);
			}
			finally
			{
				listItem = null;
			}
			return collObjRoleAssignment;
		}

		/// <summary>
		/// Pages through the role assignments of the list at listUrl like the item version, 100 at
		/// a time from index. It neither checks whether the list has its own permissions nor
		/// records visited indices.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public List<RoleAssignment> GetAssociatedPermissionForList(string listUrl, ref int index, ref bool hasCompleted)
		{
			List<RoleAssignment> collObjRoleAssignment = new List<RoleAssignment>();
			SPWeb web = SPContext.Current.Web;
			SPList list = null;
			string strIndexTraceNumber=string.Empty;

			try
			{
				list = web.GetList(listUrl);

                // When index is at or past Count, hasCompleted keeps the caller's value. Otherwise
                // it is true after the last assignment, and false when a page fills with more
                // remaining.
                for (int objectCount = index; objectCount < list.RoleAssignments.Count; objectCount++)
                {
                    if (collObjRoleAssignment.Count == 100)
                    {
                        hasCompleted = false;
                        break;
                    }

                    hasCompleted = true;
                    SPRoleAssignment assignedPermission = list.RoleAssignments[objectCount];
                    RoleAssignment objRoleAssignment = new RoleAssignment(assignedPermission.Member.ID.ToString(), assignedPermission.RoleDefinitionBindings.Xml);
                    collObjRoleAssignment.Add(objRoleAssignment);
                }

				
			}
			catch(Exception ex)
			{
				throw new SoapException(ServiceConstantsAdapter.RetrievePermissionException() + ex.Message, SoapException.ClientFaultCode);
			}
			finally
			{
				list = null;
			}
			return collObjRoleAssignment;
		}

		/// <summary>
		/// Breaks permission inheritance on the list at listUrl without copying inherited
		/// assignments, then grants each role name in roles to the principal with ID memberId.
		/// userGroupExistance decides what happens when the principal already has an assignment.
		/// Replace removes it first, Skip returns without granting, and Merge adds the roles
		/// alongside it.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public void BreakRoleInheritanceOfList(string listUrl, int memberId, string userGroupExistance, List<string> roles)
		{
			SPWeb web = SPContext.Current.Web;
			SPList list = null;
			string strRoleBindings = string.Empty;


			try
			{
				ConflictType conflictType = ConflictType.Skip;
				// Matching is exact and case-sensitive; any text other than the three names keeps
				// Skip.
				switch(userGroupExistance)
				{
					case "Skip":
						conflictType = ConflictType.Skip;
						break;
					case "Merge":
						conflictType = ConflictType.Merge;
						break;
					case "Replace":
						conflictType = ConflictType.Replace;
						break;
				}
				//Get the SPList.
				list = web.GetList(listUrl);

				//Break the permission inheritance.
				list.BreakRoleInheritance(false);
				
				SPRoleDefinitionBindingCollection roleDefinitionBindingCollection = new SPRoleDefinitionBindingCollection();     
				SPPrincipal user = null;
				try
				{
					// The ID is tried as a site group first, and as a user only when that lookup
					// fails, so an ID used by both resolves to the group.
					user = web.SiteGroups.GetByID(memberId);
				}
				catch(Exception ex)
				{
					user = null;
				}
				try
				{
					if(user == null)
						user = web.AllUsers.GetByID(memberId);
				}
				catch(Exception ex)
				{
					user = null;
				}

				// When neither lookup resolves, no conflict handling happens and the loop below
				// grants nothing.
				if(user != null)
				{
					if(conflictType == ConflictType.Replace)
					{
						// Removing the principal's assignment drops all of its roles on the list
						// before the new ones are added.
						try
						{
							SPRoleAssignment objRoleAssignment = new SPRoleAssignment(user);
							if(objRoleAssignment != null)
								list.RoleAssignments.Remove(user);
						}
						catch(Exception ex)
						{
						}
					}
					else if(conflictType == ConflictType.Skip)
					{
						try
						{
							SPRoleAssignment objRoleAssignment = new SPRoleAssignment(user);
							if(objRoleAssignment != null)
							{
								// Skip ends the call when an assignment exists. When the principal
								// has none, the lookup can throw, and the empty catch lets the
								// grant below proceed.
								if(list.RoleAssignments.GetAssignmentByPrincipal(user) != null)
									return;
							}
						}
						catch(Exception ex)
						{
						}
					}
				}
				
				// Each role name produces its own assignment object for the principal, added to
				// the list in the given order.
				foreach(string role in roles)
				{
					if(user != null)
					{
						SPRoleAssignment roleAssignment = new SPRoleAssignment(user);
						// RoleDefinitions[role] throws for a role name not defined in the web.
						// That ends the loop and faults; roles granted before it stay.
						roleAssignment.RoleDefinitionBindings.Add(web.RoleDefinitions[role]);
						list.RoleAssignments.Add(roleAssignment);
					}
				}
			}
			catch(Exception ex)
			{
				// Faults use the RetrievePermissionException prefix here, while the item version
				// uses BreakInheritanceException.
				throw new SoapException(ServiceConstantsAdapter.RetrievePermissionException() + ex.Message, SoapException.ClientFaultCode);
			}
			finally
			{
				list = null;
			}
		}

		/// <summary>
		/// Same as the list version, for the item at itemUrl. Inheritance is broken without
		/// copying, the principal is resolved as group then user, and each role is granted
		/// according to the conflict choice.
		/// </summary>
		[WebMethod]		
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public void BreakRoleInheritanceOfListItem(string itemUrl, int memberId, string userGroupExistance, List<string> roles)
		{
			SPWeb web = SPContext.Current.Web;
			SPListItem listItem = null;
			string strRoleBindings = string.Empty;


			try
			{
				// Any text other than "Merge" or "Replace" keeps Skip.
				ConflictType conflictType = ConflictType.Skip;
				switch(userGroupExistance)
				{
					case "Skip":
						conflictType = ConflictType.Skip;
						break;
					case "Merge":
						conflictType = ConflictType.Merge;
						break;
					case "Replace":
						conflictType = ConflictType.Replace;
						break;
				}
				//Get the SPListItem.
				listItem = web.GetListItem(itemUrl);

				//Break the permission inheritance.
				listItem.BreakRoleInheritance(false);
				
				SPRoleDefinitionBindingCollection roleDefinitionBindingCollection = new SPRoleDefinitionBindingCollection();      
				SPPrincipal user = null;
				try
				{
					// Site group lookup first, then users.
					user = web.SiteGroups.GetByID(memberId);
				}
				catch(Exception ex)
				{
					user = null;
				}
				try
				{
					if(user == null)
						user = web.AllUsers.GetByID(memberId);
				}
				catch(Exception ex)
				{
					user = null;
				}

				if(user != null)
				{
					if(conflictType == ConflictType.Replace)
					{
						try
						{
							SPRoleAssignment objRoleAssignment = new SPRoleAssignment(user);
							if(objRoleAssignment != null)
								listItem.RoleAssignments.Remove(user);
						}
						catch(Exception ex)
						{
						}
					}
					else if(conflictType == ConflictType.Skip)
					{
						try
						{
							SPRoleAssignment objRoleAssignment = new SPRoleAssignment(user);
							if(objRoleAssignment != null)
							{
								// With Skip, an existing assignment returns without changes; a
								// lookup that throws lets the grant proceed.
								if(listItem.RoleAssignments.GetAssignmentByPrincipal(user) != null)
									return;
							}
						}
						catch(Exception ex)
						{
						}
					}
				}
				
				foreach(string role in roles)
				{
					if(user != null)
					{
						SPRoleAssignment roleAssignment = new SPRoleAssignment(user);
						// Unknown role names fault, leaving roles granted before them in place.
						roleAssignment.RoleDefinitionBindings.Add(web.RoleDefinitions[role]);
						listItem.RoleAssignments.Add(roleAssignment);
					}
				}
			}
			catch(Exception ex)
			{
				throw new SoapException(ServiceConstantsAdapter.BreakInheritanceException() + ex.Message, SoapException.ClientFaultCode);
			}
			finally
			{
				listItem = null;
			}
		}		

		#region Helper Methods
		
        /// <summary>
        /// Builds the ticket returned by Verify. It takes 16 random bytes from a cryptographic
        /// generator, writes the ASCII bytes of MiddleTicket() over the even positions starting at
        /// index 2, and formats the result as GUID text. IsTicketValid reads the same positions
        /// back.
        /// </summary>
        private String GenerateTicket()
        {
            byte[] objArray = new Byte[16];
            // Clearing is followed by GetBytes, which fills all 16 bytes.
            Array.Clear(objArray, 0 , 16 );
            using (System.Security.Cryptography.RandomNumberGenerator rnd = System.Security.Cryptography.RandomNumberGenerator.Create())
                rnd.GetBytes(objArray);
            string toBeAlt = ServiceConstantsAdapter.MiddleTicket();
            byte[] objTobeAlt = Encoding.ASCII.GetBytes( toBeAlt );
            int i = 0; int j = 2;
            // The i-th character goes to index 2 + 2i, so characters land at 2, 4, 6 and so on. A
            // seventh character lands at 14; an eighth would need index 16 and throw
            // IndexOutOfRangeException.
            while(i < objTobeAlt.Length)
            {
                objArray[j] = objTobeAlt[i];
                i++;j+=2;
            }

            // GUID text shows the first eight bytes in a different order. Parsing the text and
            // calling ToByteArray returns the same 16 bytes, which is what IsTicketValid relies
            // on.
            return new System.Guid(objArray).ToString();
        }

        /// <summary>
        /// Accepts the Verify parity when ConvertEndianToNormal of the sent text equals
        /// FetcherParity(). A conversion error faults with ServiceParityException instead of
        /// returning false.
        /// </summary>
        private bool IsParityValid(string serviceParity)
        {
            string strParity="";
            try
            {
                strParity=ServiceConstantsAdapter.ConvertEndianToNormal(serviceParity);
            }
            catch(Exception Ex)
            {
                strParity="";
                throw new SoapException(ServiceConstantsAdapter.ServiceParityException() + Ex.Message,
                    SoapException.ClientFaultCode);
            }

            // string.Compare without options is case-sensitive and culture-aware; zero means
            // equal.
            return (string.Compare(strParity, 
                ServiceConstantsAdapter.FetcherParity()) == 0);
        }        

        /// <summary>
        /// Checks a ticket made by GenerateTicket. The text must parse as a GUID, and the bytes at
        /// indexes 2, 4, 6, 8, 10 and 12, read as ASCII, must equal MiddleTicket(). Only those six
        /// bytes matter; all other bytes are random and ignored.
        /// </summary>
        private bool IsTicketValid(string strTicket)
        {
            Guid objTicket = Guid.Empty;
            string m_strTicket = "";

            try
            {
                // Text that is not a GUID throws here and becomes the TicketException fault.
                objTicket = new Guid(strTicket);                
                byte[] objTicketArray = objTicket.ToByteArray();
                byte[] objTicketArrayTemp = new byte[6];
                Array.Clear(objTicketArrayTemp, 0, 6);
                int i=2, j=0;
                // i runs 2, 4, ..., 12 while j fills 0 to 5, so exactly six characters are
                // compared, and a MiddleTicket() of another length never matches.
                while(i<=12)
                {
                    objTicketArrayTemp[j]=objTicketArray[i];                    
                    i+=2;
                    j++;
                }
                
                // Bytes outside the ASCII range decode to '?', which then fails the comparison.
                m_strTicket = Encoding.ASCII.GetString(objTicketArrayTemp);                
            }
            catch(Exception Ex)
            {
                throw new SoapException(ServiceConstantsAdapter.TicketException() + Ex.Message, SoapException.ClientFaultCode);
            }

            return (string.Compare(m_strTicket, 
                ServiceConstantsAdapter.MiddleTicket()) == 0);
        }

		/// <summary>
		/// Reads the request token from UpdaterHeader.RequestToken. After XmlConvert.DecodeName
		/// reverses any _xHHHH_ escapes, the text is taken as ASCII bytes. The byte at index 2
		/// gives a position, and the byte at that position is the token: bytes 65, 66, 4, 67, 18
		/// give position 4 and token 18. Null text, text under three bytes, or a position past the
		/// end returns -1.
		/// </summary>
		private int GetRequestToken(string strRequestToken)
		{
			// Assign the start position.
			int intStartPosition = 2;

			// Declare the local variables.
			int intRuleLength = -1, intRequestToken = -1;
			try
			{
				// Check version number for each decade char.
				if (strRequestToken != null)
				{
					// Convert text to bytes array in ASCII format.
					byte[] objStrRequestTokenArray = 
						Encoding.ASCII.GetBytes(XmlConvert.DecodeName(strRequestToken));

					// Assign the rule class length.
					if (intStartPosition < objStrRequestTokenArray.Length)
					{
						// A byte is 0 to 255, so the position read here is never negative.
						intRuleLength = objStrRequestTokenArray[intStartPosition];

						if ((intRuleLength != -1) && (intRuleLength < objStrRequestTokenArray.Length))
						{							
							// Assign the request token.
							intRequestToken = objStrRequestTokenArray[intRuleLength];
						}// Check rule class
					}// Check start position length
				}// Check rule token is null
			}// try block
			catch(Exception Ex)
			{
                // Decoding errors become a fault prefixed by VerificationFailedException.
                throw new SoapException(ServiceConstantsAdapter.VerificationFailedException() + Ex.Message, SoapException.ClientFaultCode);
			}// catch block

			return intRequestToken;
		}

		/// <summary>
		/// Validates UpdaterHeader for a request whose value is intValue, throwing a distinct fault
		/// at the first failed check. The checks are: header present, ticket valid, request token
		/// within the range, token equal to intValue, request parity valid. It never returns false,
		/// so callers reach either their work or a fault.
		/// </summary>
		private bool IsValueValid(int intValue, int intStartRange, int intEndRange)
		{
			if (UpdaterHeader != null)
			{				
				// Validate the Ticket as per the Rule Table number.
				if ((UpdaterHeader.ServiceTicket != null) && 
					(this.IsTicketValid(UpdaterHeader.ServiceTicket)))
				{					
					// Get the request token.
					int intRequestToken = this.GetRequestToken(UpdaterHeader.RequestToken);

					// Validate the Request Token and Request Parity
					if ((intRequestToken >= intStartRange) && (intRequestToken <= intEndRange))
					{						
						// Validate the given value's range						
						if (intRequestToken == intValue)
						{							
							// Validate the request parity							
							if ((UpdaterHeader.RequestParity != null) && 							
								(this.IsRequestParityValid(UpdaterHeader.RequestParity)))
								return true;
							else
								throw new SoapException(ServiceConstantsAdapter.RequestParityException(),
									SoapException.ClientFaultCode);
						}
						else
							throw new SoapException(ServiceConstantsAdapter.IncompatibleRequestTokenException(),
								SoapException.ClientFaultCode);
					}// check the intRequestToken for Rule class
					else
						throw new SoapException(ServiceConstantsAdapter.InvalidRequestTokenException(),
							SoapException.ClientFaultCode);
				}// Check UpdaterHeader.ServiceTicket
				else				
					throw new SoapException(ServiceConstantsAdapter.TokenInHeaderNotFoundException(),
						SoapException.ClientFaultCode);
			}// Check Updater Header
			else			
				throw new SoapException(ServiceConstantsAdapter.HeaderNotFoundException(),
					SoapException.ClientFaultCode);
		}

		/// <summary>
		/// Accepts a fetch parity whose ConvertEndianToNormal result equals FetchRequestParity();
		/// conversion errors fault with ServiceParityException.
		/// </summary>
		private bool IsFetcherParityValid(string strFetcherParity)
		{
			string strParity="";
			try
			{
				strParity=ServiceConstantsAdapter.ConvertEndianToNormal(strFetcherParity);
			}
			catch(Exception Ex)
			{
				strParity="";
                throw new SoapException(ServiceConstantsAdapter.ServiceParityException() + Ex.Message,
					SoapException.ClientFaultCode);
			}

			return (string.Compare(strParity, 
				ServiceConstantsAdapter.FetchRequestParity()) == 0);
		}

		/// <summary>
		/// Validates FetcherHeader: it must be present, with a ticket accepted by IsTicketValid and
		/// a fetch parity accepted by IsFetcherParityValid. Returns true or throws, each failure
		/// with its own fault message.
		/// </summary>
		private bool IsFetcherHeaderValid()
		{
			if (FetcherHeader != null)
			{
				if ((FetcherHeader.ServiceTicket != null) && 
					(this.IsTicketValid(FetcherHeader.ServiceTicket)))
				{
					if ((FetcherHeader.FetchRequestParity != null) && 
						(this.IsFetcherParityValid(FetcherHeader.FetchRequestParity)))
						return true;
					else
						throw new SoapException(ServiceConstantsAdapter.FetcherRequestParityException(), 
							SoapException.ClientFaultCode);					
				}
				else
					throw new SoapException(ServiceConstantsAdapter.FetcherTokenNotFoundException(), 
						SoapException.ClientFaultCode);
			}
			else
				throw new SoapException(ServiceConstantsAdapter.FetcherHeaderNotFoundException(), 
					SoapException.ClientFaultCode);
		}

		/// <summary>
		/// Accepts a request parity whose ConvertEndianToNormal result equals RequestParity(); only
		/// IsValueValid uses it.
		/// </summary>
		private bool IsRequestParityValid(string strRequestParity)
		{
			string strParity="";
			try
			{
				strParity=ServiceConstantsAdapter.ConvertEndianToNormal(strRequestParity);
			}
			catch(Exception Ex)
			{
				strParity="";
                throw new SoapException(ServiceConstantsAdapter.ServiceParityException() + Ex.Message,
					SoapException.ClientFaultCode);
			}

			return (string.Compare(strParity,
				ServiceConstantsAdapter.RequestParity()) == 0);
		}

        /// <summary>
        /// Adds columns from schema XML to the list with the given title and returns the error
        /// messages; an empty list means every column was added. Each entry's DefaultView and
        /// ContentType select the AddFieldAsXml overload and options by exact comparison with
        /// CheckboxOff().
        /// </summary>
        [WebMethod]
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public List<string> CreateListColumn(List<ColumnDetails> fieldDetails, string listName)
        {
            List<string> errorMessages=new List<string>();

            try
            {
                SPSite site = SPContext.Current.Site;
                try
                {
                    SPWeb web = SPContext.Current.Web;
                    try
                    {
                        // The title indexer throws for a missing list, which is recorded with
                        // webLocationExceptionMessage and ends the method.
                        SPList list = web.Lists[listName];
                        try
                        {
                            // A null fieldDetails throws here and is recorded with the general
                            // column message.
                            if (fieldDetails.Count > 0)
                            {
                                foreach (ColumnDetails fieldDetail in fieldDetails)
                                {
                                    XmlElement xmlField = fieldDetail.FieldSchema;
                                    XmlDocument xmlDoc = new XmlDocument();
                                    // The schema is loaded into a new document and written back
                                    // out. A null or malformed schema throws outside the
                                    // per-column catch and stops all remaining columns.
                                    xmlDoc.LoadXml(xmlField.OuterXml);

                                    string defaultView = fieldDetail.DefaultView;
                                    string contentType = fieldDetail.ContentType;
                                    try
                                    {
                                        // Both equal to CheckboxOff(): added with the default-view
                                        // flag and AddToAllContentTypes. Only DefaultView equal:
                                        // default-view flag with AddFieldToDefaultView. Only
                                        // ContentType equal: no default-view flag,
                                        // AddToAllContentTypes. Neither: the plain overload.
                                        if (String.Equals(defaultView, ServiceConstantsAdapter.CheckboxOff()))
                                        {
                                            if (String.Equals(contentType, ServiceConstantsAdapter.CheckboxOff()))
                                                list.Fields.AddFieldAsXml(xmlDoc.OuterXml,true,SPAddFieldOptions.AddToAllContentTypes);
                                            else
                                                list.Fields.AddFieldAsXml(xmlDoc.OuterXml,true,SPAddFieldOptions.AddFieldToDefaultView);
                                        }
                                        else
                                        {
                                            if (String.Equals(contentType, ServiceConstantsAdapter.CheckboxOff()))
                                                list.Fields.AddFieldAsXml(xmlDoc.OuterXml,false,SPAddFieldOptions.AddToAllContentTypes);
                                            else
                                                list.Fields.AddFieldAsXml(xmlDoc.OuterXml);
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // A per-column failure is recorded with the column's name
                                        // attribute from ColumnSchemaFieldValueName(), and the
                                        // loop continues.
                                        errorMessages.Add(ServiceConstantsAdapter.CreateListColumnException()
                                            + xmlField.GetAttribute(ServiceConstantsAdapter.ColumnSchemaFieldValueName()) + 
                                            ServiceConstantsAdapter.IsFailedWithMessage() + ex.Message + 
                                            ServiceConstantsAdapter.lineBreak());
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            errorMessages.Add(ServiceConstantsAdapter.CreateListColumnGeneralException()
                                + ex.Message + ServiceConstantsAdapter.lineBreak());
                        }
                    }
                    catch (Exception ex)
                    {
                        errorMessages.Add(ServiceConstantsAdapter.webLocationExceptionMessage()
                            + ex.Message + ServiceConstantsAdapter.lineBreak());
                    }
                }
                catch (Exception ex)
                {
                    errorMessages.Add(ServiceConstantsAdapter.siteLocationExceptionMessage() + 
                            ex.Message + ServiceConstantsAdapter.lineBreak());
                }
            }
            catch (Exception ex)
            {
                errorMessages.Add(ServiceConstantsAdapter.siteLocationExceptionMessage() + 
                        ex.Message + ServiceConstantsAdapter.lineBreak());
            }
            return errorMessages;
        }

        /// <summary>
        /// Returns the current web's alerts as AlertDetail records, with SharePoint enums sent as
        /// integers. errorMessage collects one message per alert that could not be read.
        /// </summary>
        [WebMethod]
        [SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
        public List<AlertDetail> GetAlerts(out string errorMessage)
        {
            List<AlertDetail> collObjAlert = null;
            errorMessage = string.Empty;
            try
            {
                SPWeb web = SPContext.Current.Web;
                collObjAlert = new List<AlertDetail>();
                AlertDetail objAlert;
                // Iterates every alert of the current web, whoever owns it.
                foreach (SPAlert web_alerts in web.Alerts)
                {
                    try
                    {
                        objAlert = new AlertDetail();
                        objAlert.Title = web_alerts.Title;
                        objAlert.AlertType = (int)web_alerts.AlertType;
                        // A failure reading an alert, such as one with no list, adds its title and
                        // message to errorMessage and leaves it out.
                        objAlert.ListName = web_alerts.List.Title;

                        // In SPAlertType, 1 is Item and 2 is Custom. Item alerts carry ItemID,
                        // custom ones carry MatchID, and all non-custom ones carry the dynamic
                        // recipient.
                        if (objAlert.AlertType == 1)
                            objAlert.ItemID = web_alerts.ItemID;

                        if (objAlert.AlertType == 2)
                            objAlert.MatchID = web_alerts.MatchId.ToString();
                        else
                            objAlert.DynamicRecipients = web_alerts.DynamicRecipient;

                        if (web_alerts.User != null)
                            objAlert.UserName = web_alerts.User.LoginName;

                        objAlert.AlertFrequency = (int)web_alerts.AlertFrequency;

                        objAlert.AlertStatus = (int)web_alerts.Status;

                        objAlert.AlertTemplate = web_alerts.AlertTemplateName;
                        // Frequency 0 is immediate delivery, which has no scheduled time; only
                        // daily or weekly alerts send AlertTime.
                        if (objAlert.AlertFrequency > 0)
                            objAlert.AlertTime = web_alerts.AlertTime.ToString();

                        objAlert.EventType = (int)web_alerts.EventType;
                        objAlert.AlwaysNotify = web_alerts.AlwaysNotify;

                        objAlert.Filter = web_alerts.Filter;                       

                        collObjAlert.Add(objAlert);
                    }
                    catch (Exception loopEx)
                    {
                        errorMessage += web_alerts.Title + loopEx.Message + ServiceConstantsAdapter.lineBreak();
                    }
                }
            }
            catch (Exception ex)
            {
                // An outer failure replaces any per-alert messages. If it happened before the list
                // was created, null is returned.
                errorMessage = ex.Message;
            }
            return collObjAlert;

        }

        /// <summary>
        /// Recreates alerts in the current web from AlertDetail records and returns errors. status
        /// gets per-alert outcome texts, and logMessage gets template and processing problems. An
        /// existing alert of the same user, title and type is a conflict handled by Conflict. Skip
        /// records it and creates nothing; Merge records it and still creates a new alert; Replace
        /// deletes the existing one and creates a new one.
        /// </summary>
        [WebMethod]
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public List<string> CreateAlerts(List<AlertDetail> details, out string logMessage, out List<string> status)
        {
            List<string> errors = new List<string>();
            status = new List<string>();
            logMessage = string.Empty;
            try
            {
                SPWeb web = SPContext.Current.Web;
                SPList list = null;
                SPUser user = null;
                // IDs of alerts created during this call. When the first match is one of these,
                // the record is not treated as a conflict, so two identical records for a user
                // with no such alert both create one.
                List<string> processedAlerts = new List<string>();
                // IDs of alerts already deleted by Replace, so each alert is deleted at most once.
                List<string> clearedAlerts = new List<string>();
                foreach (AlertDetail alertDetail in details)
                {
                    try
                    {
                        if (alertDetail.ListName != string.Empty || alertDetail.ListName != null)
                        {
                            // GetList returns null for a missing title; list and item alerts then
                            // get no list or item.
                            list = this.GetList(web, alertDetail.ListName);
                        }

                        SPAlert objSPAlert = null;
                        try
                        {
                            // Templates are looked up by name in the web application's alert
                            // template collection. A missing name records AlertTemplateMissing in
                            // errors.
                            SPAlertTemplateCollection template = new SPAlertTemplateCollection(web.Site.WebApplication.WebService);
                            SPAlertTemplate objBasicAlertTemplate = template[alertDetail.AlertTemplate];
                            if (objBasicAlertTemplate != null)
                            {
                                try
                                {
                                    // AllUsers throws for an unknown login, which is recorded in
                                    // errors with AlertCreationFailedMessage.
                                    if (alertDetail.UserName != null)
                                        user = web.AllUsers[alertDetail.UserName];
                                    if (user != null)
                                    {
                                    
                                        List<SPAlert> matchingAlerts = new List<SPAlert>();
                                        foreach (SPAlert alert in user.Alerts)
                                        {
                                            // Only the first alert with the same title and type is
                                            // taken as the match.
                                            if (alert.Title.Equals(alertDetail.Title) && (int)alert.AlertType ==alertDetail.AlertType)
                                            {
                                                matchingAlerts.Add(alert);
                                                break;
                                            }
                                        }
                                        if (matchingAlerts.Count > 0)
                                        {
                                            if (alertDetail.Conflict == ConflictType.Skip)
                                            {
                                                if (!processedAlerts.Contains(matchingAlerts[0].ID.ToString()))
                                                {
                                                    // With Skip, the record is reported and continue
                                                    // moves to the next one without creating an alert.
                                                    status.Add(alertDetail.Title + ServiceConstantsAdapter.SkipMessage());
                                                    continue;
                                                }
                                            }
                                            else if (alertDetail.Conflict == ConflictType.Merge)
                                            {
                                                if (!processedAlerts.Contains(matchingAlerts[0].ID.ToString()))
                                                    status.Add(alertDetail.Title + ServiceConstantsAdapter.MergeMessage());
                                            }
                                            else
                                            {
                                                if (!processedAlerts.Contains(matchingAlerts[0].ID.ToString()))
                                                {
                                                    bool isDeleted = false;
                                                    try
                                                    {
                                                        foreach (SPAlert alertToBeReplaced in matchingAlerts)
                                                        {
                                                            if (!processedAlerts.Contains(alertToBeReplaced.ID.ToString()))
                                                            {
                                                                if (!clearedAlerts.Contains(alertToBeReplaced.ID.ToString()))
                                                                {
                                                                    // Replace deletes the match through the web's alert
                                                                    // collection and records its ID.
                                                                    web.Alerts.Delete(alertToBeReplaced.ID);
                                                                    isDeleted = true;
                                                                    if (!clearedAlerts.Contains(alertToBeReplaced.ID.ToString()))
                                                                        clearedAlerts.Add(alertToBeReplaced.ID.ToString());
                                                                }
                                                            }

                                                        }
                                                    }
                                                    catch (Exception deletionEx)
                                                    {
                                                        // A failed deletion moves on to the next record
                                                        // without creating or reporting anything.
                                                        continue;
                                                    }
                                                    if (isDeleted)
                                                        status.Add(alertDetail.Title + ServiceConstantsAdapter.ReplaceMessage());
                                                }
                                            }
                                        }
                                        if(objSPAlert==null)
                                            objSPAlert = web.Alerts.Add();
                                        objSPAlert.User = user;
                                        objSPAlert.Title = alertDetail.Title;
                                        objSPAlert.AlertType = (SPAlertType)alertDetail.AlertType;
                                        // A list alert points at the list and an item alert at the
                                        // item with ItemID. A custom alert takes MatchID as GUID
                                        // text, which throws when it is not a GUID.
                                        if ((objSPAlert.AlertType == SPAlertType.List) && (list != null))
                                            objSPAlert.List = list;
                                        else if ((objSPAlert.AlertType == SPAlertType.Item) && (list != null))
                                            objSPAlert.Item = list.GetItemById(alertDetail.ItemID);
                                        else if (objSPAlert.AlertType == SPAlertType.Custom)
                                            objSPAlert.MatchId = new Guid(alertDetail.MatchID);

                                        objSPAlert.AlertTemplate = objBasicAlertTemplate;
                                        objSPAlert.AlertFrequency = (SPAlertFrequency)alertDetail.AlertFrequency;
                                        // Only list and item alerts, types 0 and 1, get dynamic
                                        // recipients, matching what GetAlerts sends.
                                        if (alertDetail.AlertType < 2)
                                            objSPAlert.DynamicRecipient = alertDetail.DynamicRecipients;
                                        if (alertDetail.AlertFrequency > 0)
                                            objSPAlert.AlertTime = DateTime.Parse(alertDetail.AlertTime);
                                        objSPAlert.Status = (SPAlertStatus)alertDetail.AlertStatus;
                                        objSPAlert.EventType = (SPEventType)alertDetail.EventType;
                                        objSPAlert.AlwaysNotify = alertDetail.AlwaysNotify;
                                        objSPAlert.Filter = alertDetail.Filter;
                                        try
                                        {
                                            // Update(false) stores the alert without sending a
                                            // confirmation e-mail to the user.
                                            objSPAlert.Update(false);
                                            if (!processedAlerts.Contains(objSPAlert.ID.ToString()))
                                                processedAlerts.Add(objSPAlert.ID.ToString());
                                        }
                                        catch (Exception updateOrDeleteEx)
                                        {
                                            errors.Add(alertDetail.Title + ServiceConstantsAdapter.UpdateFailedMessage() +
                                                updateOrDeleteEx.Message + ServiceConstantsAdapter.lineBreak());
                                        }
                                    }
                                }
                                catch (Exception AlertCreationException)
                                {
                                    errors.Add(alertDetail.Title + ServiceConstantsAdapter.AlertCreationFailedMessage()
                                        + AlertCreationException.Message + ServiceConstantsAdapter.lineBreak());
                                }
                            }
                            else
                            {
                                errors.Add(alertDetail.Title + ServiceConstantsAdapter.AlertTemplateMissingMessage() +
                                    alertDetail.AlertTemplate + ServiceConstantsAdapter.NotFoundInTargetMessage());
                            }
                        }
                        catch (Exception alertTemplateObtainException)
                        {
                            // Failures building or indexing the template collection go to
                            // logMessage with the record's title.
                            logMessage = logMessage + ServiceConstantsAdapter.AlertTemplateFetchExceptionMessage() + alertDetail.Title + ServiceConstantsAdapter.AlertFetchExceptionMessage()
                            + alertTemplateObtainException.Message + ServiceConstantsAdapter.lineBreak();
                        }
                    }
                    catch (Exception looperex)
                    {
                        logMessage = logMessage + ServiceConstantsAdapter.AlertNoProcessMessage() + alertDetail.Title + ServiceConstantsAdapter.AlertFetchExceptionMessage()
                            + looperex.Message + ServiceConstantsAdapter.lineBreak();
                    }
                }
            }
            catch (Exception ex)
            {
                errors.Add(ServiceConstantsAdapter.siteLocationExceptionMessage()+ex.Message + ServiceConstantsAdapter.lineBreak());
            }


            
            return errors;
        }

        /// <summary>
        /// Creates workflow associations in the current web from WorkflowDetails records and
        /// returns the errors; details of skipped or failed steps go to logMessage. Records whose
        /// template is not installed are skipped silently. Site content types get an association
        /// directly. Lists and list content types first need history and task lists, found or
        /// created, before the association is added. The stored settings are then copied onto each
        /// new association and saved.
        /// </summary>
        [WebMethod]
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
        public List<string> AssociateWorkflows(List<WorkflowDetails> details, out string logMessage)
        {
            List<string> errors = new List<string>();
            logMessage = string.Empty;
            try
            {
                // Declared outside the loop, so these references carry over between records; the
                // checks after the switch combine them with Type to pick what to save.
                SPContentType contentType = null;
                SPList historyAssociationList = null;
                SPList taskAssociationList = null;
                SPList associationList = null;
                SPWorkflowAssociation workflowAssociation = null;
                bool isCreated = false;
                SPWeb web = SPContext.Current.Web;
                try
                {
                    foreach (WorkflowDetails wfDetail in details)
                    {
                        SPWorkflowAssociation wfAssociation = null;
                        // A template ID that is not installed in the web makes definition null,
                        // and the record is skipped without a message.
                        SPWorkflowTemplate definition = web.WorkflowTemplates[wfDetail.TemplateId];
                        if (definition != null)
                        {
                            switch (wfDetail.Type)
                            {
                                case AssociationType.SiteContentType:
                                    string baseContentTypeName = wfDetail.ContentTypeName;
                                    string workflowName = wfDetail.Name;
                                    SPContentType sourceSiteContentType = web.ContentTypes[baseContentTypeName];
                                    // The named site content type must exist; otherwise
                                    // SourceSiteContentTypeMissing is added to errors.
                                    isCreated = (sourceSiteContentType == null) ? false : true;
                                    if (isCreated)
                                    {
                                        contentType = sourceSiteContentType;                                        
                                        SPWorkflowAssociation siteContentTypeworkflowAssociation = null;
                                        try
                                        {
                                            foreach (SPWorkflowAssociation dummyWorkflowAssociation in contentType.WorkflowAssociations)
                                            {
                                                // An association with the same name, compared
                                                // case-insensitively, means the record is logged as
                                                // already associated and skipped.
                                                if (dummyWorkflowAssociation.Name.Equals(workflowName, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    siteContentTypeworkflowAssociation = dummyWorkflowAssociation;
                                                    break;
                                                }
                                            }
                                        }
                                        catch (Exception existenceEx)
                                        {
                                            logMessage = logMessage + ServiceConstantsAdapter.AssociationExceptionMessage1()
                                                + workflowName + ServiceConstantsAdapter.Colon() + existenceEx.Message + ServiceConstantsAdapter.lineBreak();
                                            continue;
                                        }
                                        if (siteContentTypeworkflowAssociation != null)
                                        {
                                            logMessage += ServiceConstantsAdapter.AssociationExceptionMessage2() + workflowName
                                                + ServiceConstantsAdapter.AlreadyAssociatedMessage();
                                            continue;
                                        }

                                        try
                                        {
                                            // The site content type association refers to the task
                                            // and history lists by title, so no lists are created
                                            // for it.
                                            SPWorkflowAssociation workflowAssociation2 = SPWorkflowAssociation.CreateSiteContentTypeAssociation(web.WorkflowTemplates[wfDetail.TemplateId], wfDetail.Name, wfDetail.TaskListTitle, wfDetail.HistoryListTitle);
                                            if (workflowAssociation2 != null)
                                                wfAssociation = contentType.AddWorkflowAssociation(workflowAssociation2);
                                            else
                                            {
                                                errors.Add(ServiceConstantsAdapter.errorSiteContentAssociation()
                                                    + wfDetail.Name + ServiceConstantsAdapter.Period());
                                                continue;
                                            }
                                        }
                                        catch (Exception wfAssociationEx)
                                        {
                                            errors.Add(ServiceConstantsAdapter.errorSiteContentAssociation()
                                                + wfDetail.Name + ServiceConstantsAdapter.Period());
                                            logMessage = logMessage + ServiceConstantsAdapter.AssociationExceptionMessage3()
                                                + wfDetail.Name + ServiceConstantsAdapter.Colon() + wfAssociationEx.Message + 
                                                ServiceConstantsAdapter.lineBreak();
                                            continue;
                                        }
                                    }
                                    else
                                    {
                                        errors.Add(ServiceConstantsAdapter.SourceSiteContentTypeMissing() 
                                            + wfDetail.ContentTypeName + ServiceConstantsAdapter.NotFoundInTarget());
                                    }
                                    // break leaves the switch, not the foreach, and execution
                                    // continues to the settings step with wfAssociation possibly
                                    // set.
                                    break;
                                case AssociationType.List:
                                case AssociationType.ListContentType:
                                    string associatedListName = wfDetail.AssociatedListName;
                                    string historyTitle = wfDetail.HistoryListTitle;
                                    string taskTitle = wfDetail.TaskListTitle;
                                    string baseContentTypeName2 = wfDetail.Name;
                                    if (wfDetail.Type == AssociationType.ListContentType)
                                    {
                                        // The list content type case needs the list; a missing
                                        // list adds SourceListMissing and leaves the switch.
                                        SPList sourceList = this.GetList(web, associatedListName);
                                        if (sourceList != null)
                                            associationList = sourceList;
                                        else
                                        {
                                            errors.Add(ServiceConstantsAdapter.SourceListMissing() + 
                                                wfDetail.AssociatedListName + ServiceConstantsAdapter.NotFoundInTarget());
                                            break;
                                        }

                                        string sourceListContentTypeName = wfDetail.ContentTypeName;
                                        // A content type missing on the list leaves contentType
                                        // null. Lists may still be created below, but isCreated is
                                        // then false and no association is made.
                                        contentType = associationList.ContentTypes[sourceListContentTypeName];

                                        if (contentType != null)
                                        {
                                            SPWorkflowAssociation listContentworkflowAssociation = null;
                                            try
                                            {
                                                foreach (SPWorkflowAssociation dummyWorkflowAssociation in contentType.WorkflowAssociations)
                                                {
                                                    if (dummyWorkflowAssociation.Name.Equals(baseContentTypeName2, StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        listContentworkflowAssociation = dummyWorkflowAssociation;
                                                        break;
                                                    }
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                logMessage = logMessage + ServiceConstantsAdapter.wfCheckExceptionMessage1()
                                                + baseContentTypeName2 + ServiceConstantsAdapter.Colon() + ex.Message + ServiceConstantsAdapter.lineBreak();
                                                break;
                                            }
                                            if (listContentworkflowAssociation != null)
                                            {
                                                logMessage += ServiceConstantsAdapter.wfExistenceMessage1()
                                                    + baseContentTypeName2 + ServiceConstantsAdapter.AlreadyAssociatedMessage();
                                                continue;
                                            }
                                        }

                                        SPList historyList = this.GetList(web, historyTitle);
                                        SPList taskList = this.GetList(web, taskTitle);
                                        // A missing history list is created as a hidden workflow
                                        // history list kept off the quick launch.
                                        if (historyList == null)
                                        {
                                            try
                                            {
                                                web.Lists.Add(wfDetail.HistoryListTitle, wfDetail.HistoryListDescription, SPListTemplateType.WorkflowHistory);
                                                SPList historyDataList = this.GetList(web, wfDetail.HistoryListTitle);
                                                historyDataList.OnQuickLaunch = false;
                                                historyDataList.Hidden = true;
                                                historyDataList.Update();
                                                historyList = historyDataList;
                                            }
                                            catch (Exception hEx)
                                            {
                                                logMessage = logMessage + ServiceConstantsAdapter.Title1() + wfDetail.HistoryListTitle
                                                    + ServiceConstantsAdapter.CreationExceptionMessage() + hEx.Message
                                                    + ServiceConstantsAdapter.lineBreak();
                                                continue;
                                            }
                                        }
                                        else
                                        {
                                            bool isHistoryListExist = true;
                                            try
                                            {
                                                do
                                                {
                                                    // A list with the history title but a different
                                                    // template is not reused. GreaterThanSymbol() is
                                                    // appended to the title and the lookup repeats until
                                                    // a workflow history list with that title is found
                                                    // or created. For example, "WF History" held by a
                                                    // custom list leads to checking the title with one
                                                    // symbol appended, then two, and so on.
                                                    if (historyList.BaseTemplate != SPListTemplateType.WorkflowHistory)
                                                    {
                                                        historyTitle += ServiceConstantsAdapter.GreaterThanSymbol();
                                                        historyList = this.GetList(web, historyTitle);
                                                        if (historyList == null)
                                                        {
                                                            try
                                                            {
                                                                web.Lists.Add(historyTitle, wfDetail.HistoryListDescription, SPListTemplateType.WorkflowHistory);
                                                                SPList dummyList = this.GetList(web, historyTitle);
                                                                dummyList.OnQuickLaunch = false;
                                                                dummyList.Hidden = true;
                                                                dummyList.Update();
                                                                historyList = dummyList;
                                                                isHistoryListExist = true;
                                                            }
                                                            catch (Exception historyListCreationException)
                                                            {
                                                                logMessage = logMessage + ServiceConstantsAdapter.wfListcreationExceptionMessage2()
                                                                    + wfDetail.HistoryListTitle + ServiceConstantsAdapter.CreationExceptionMessage() +
                                                                    historyListCreationException.Message 
                                                                    + ServiceConstantsAdapter.lineBreak();
                                                                // A creation failure leaves the loop with
                                                                // historyList null, so no association is made.
                                                                break;
                                                            }
                                                        }
                                                        else
                                                            isHistoryListExist = false;
                                                    }
                                                    else
                                                        isHistoryListExist = true;
                                                } while (!isHistoryListExist);
                                            }
                                            catch (Exception loopEx)
                                            {
                                                logMessage = logMessage + ServiceConstantsAdapter.Title1() + wfDetail.HistoryListTitle
                                                    + ServiceConstantsAdapter.NotUsedMessage1() + wfDetail.Name + ServiceConstantsAdapter.NotUsedMessage2()
                                                    + loopEx.Message + ServiceConstantsAdapter.lineBreak();
                                                // Leaves the switch for this record.
                                                break;
                                            }
                                        }

                                        // A missing task list is created from the Tasks template
                                        // and kept off the quick launch, but not hidden.
                                        if (taskList == null)
                                        {
                                            try
                                            {
                                                web.Lists.Add(wfDetail.TaskListTitle, wfDetail.TaskListDescription, SPListTemplateType.Tasks);
                                                SPList taskDataList = this.GetList(web, wfDetail.TaskListTitle);
                                                taskDataList.OnQuickLaunch = false;
                                                taskDataList.Update();
                                                taskList = taskDataList;
                                            }
                                            catch (Exception tEx)
                                            {
                                                logMessage = logMessage + ServiceConstantsAdapter.Title1() + wfDetail.TaskListTitle
                                                    + ServiceConstantsAdapter.CreationExceptionMessage() + tEx.Message + ServiceConstantsAdapter.lineBreak();
                                                continue;
                                            }
                                        }
                                        else
                                        {
                                            bool isTaskListExist = true;
                                            try
                                            {
                                                do
                                                {
                                                    // Same renaming loop for tasks, appending
                                                    // lessThanSymbol() until a Tasks list is found or
                                                    // created.
                                                    if (taskList.BaseTemplate != SPListTemplateType.Tasks)
                                                    {
                                                        taskTitle += ServiceConstantsAdapter.lessThanSymbol();
                                                        taskList = this.GetList(web, taskTitle);
                                                        if (taskList == null)
                                                        {
                                                            try
                                                            {
                                                                web.Lists.Add(taskTitle, wfDetail.TaskListDescription, SPListTemplateType.Tasks);
                                                                SPList dummyList = this.GetList(web, taskTitle);
                                                                dummyList.OnQuickLaunch = false;
                                                                dummyList.Update();
                                                                taskList = dummyList;
                                                                isTaskListExist = true;
                                                            }
                                                            catch (Exception taskListCreationException)
                                                            {
                                                                logMessage = logMessage + ServiceConstantsAdapter.wfListcreationExceptionMessage2()
                                                                    + wfDetail.TaskListTitle + ServiceConstantsAdapter.CreationExceptionMessage() +
                                                                    taskListCreationException.Message
                                                                    + ServiceConstantsAdapter.lineBreak();
                                                                break;
                                                            }
                                                        }
                                                        else
                                                            isTaskListExist = false;
                                                    }
                                                    else
                                                        isTaskListExist = true;
                                                } while (!isTaskListExist);
                                            }
                                            catch (Exception loopEx)
                                            {
                                                logMessage = logMessage + ServiceConstantsAdapter.Title1() + wfDetail.TaskListTitle
                                                    + ServiceConstantsAdapter.NotUsedMessage1() + wfDetail.Name + ServiceConstantsAdapter.NotUsedMessage2()
                                                    + loopEx.Message + ServiceConstantsAdapter.lineBreak();
                                                break;
                                            }
                                        }

                                        // The association is made only when task list, history
                                        // list and content type are all present.
                                        isCreated = ((taskList != null) && (historyList != null) && (contentType != null)) ? true : false;
                                        if (isCreated)
                                        {
                                            historyAssociationList = historyList;                                        
                                            taskAssociationList = taskList;
                                            try
                                            {
                                                // The list content type association refers to the
                                                // actual list objects found or created above.
                                                SPWorkflowAssociation workflowAssociation2 = SPWorkflowAssociation.CreateListContentTypeAssociation(web.WorkflowTemplates[wfDetail.TemplateId], wfDetail.Name, taskAssociationList, historyAssociationList);
                                                if (workflowAssociation2 != null)
                                                    wfAssociation = contentType.AddWorkflowAssociation(workflowAssociation2);
                                                else
                                                {
                                                    errors.Add(ServiceConstantsAdapter.errorSiteContentAssociation() + wfDetail.Name + ServiceConstantsAdapter.Period());
                                                    wfAssociation = null;
                                                }
                                            }
                                            catch (Exception dummyWFAssociationEx)
                                            {
                                                errors.Add(ServiceConstantsAdapter.errorSiteContentAssociation()
                                                    + wfDetail.Name + ServiceConstantsAdapter.Period());
                                                logMessage = logMessage + ServiceConstantsAdapter.AssociationExceptionMessage4()
                                                    + wfDetail.Name + ServiceConstantsAdapter.Colon() + dummyWFAssociationEx.Message + 
                                                    ServiceConstantsAdapter.lineBreak();
                                                wfAssociation = null;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // List case: the lists are looked up before checking
                                        // whether the association already exists.
                                        SPList historyList = this.GetList(web, historyTitle);
                                        SPList taskList = this.GetList(web, taskTitle);
                                        associationList = this.GetList(web, associatedListName);
                                        if (associationList != null)
                                        {
                                            workflowAssociation = null;
                                            try
                                            {
                                                foreach (SPWorkflowAssociation dummyWorkflowAssociation in associationList.WorkflowAssociations)
                                                {
                                                    // baseContentTypeName2 holds the workflow name; an
                                                    // existing association of that name on the list
                                                    // skips the record.
                                                    if (dummyWorkflowAssociation.Name.Equals(baseContentTypeName2, StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        workflowAssociation = dummyWorkflowAssociation;
                                                        break;
                                                    }
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                logMessage = logMessage + ServiceConstantsAdapter.wfCheckExceptionMessage2()
                                                    + baseContentTypeName2 + ServiceConstantsAdapter.Colon()
                                                    + ex.Message + ServiceConstantsAdapter.lineBreak();
                                                break;
                                            }
                                            if (workflowAssociation != null)
                                            {
                                                logMessage += ServiceConstantsAdapter.wfExistenceMessage2()
                                                    + baseContentTypeName2 + ServiceConstantsAdapter.AlreadyAssociatedMessage();
                                                continue;
                                            }
                                        }

                                        try
                                        {
                                            // Missing lists are created with the titles from the
                                            // record, as in the content type case.
                                            if (historyList == null)
                                            {
                                                try
                                                {
                                                    web.Lists.Add(historyTitle, wfDetail.HistoryListDescription, SPListTemplateType.WorkflowHistory);
                                                    SPList dummyList = this.GetList(web, historyTitle);
                                                    dummyList.OnQuickLaunch = false;
                                                    dummyList.Hidden = true;
                                                    dummyList.Update();
                                                    historyList = dummyList;
                                                }
                                                catch (Exception ex2)
                                                {
                                                    logMessage = logMessage + ServiceConstantsAdapter.wfListcreationExceptionMessage3()
                                                        + historyTitle + ServiceConstantsAdapter.CreationExceptionMessage()
                                                        + ex2.Message + ServiceConstantsAdapter.lineBreak();
                                                    continue;
                                                }
                                            }
                                            else
                                            {
                                                bool isHistoryListExist = true; 
                                                try
                                                {
                                                    do
                                                    {
                                                        // Wrong-template history lists are bypassed by
                                                        // appending GreaterThanSymbol() until a suitable
                                                        // list is found or created.
                                                        if (historyList.BaseTemplate != SPListTemplateType.WorkflowHistory)
                                                        {
                                                            historyTitle += ServiceConstantsAdapter.GreaterThanSymbol();
                                                            historyList = this.GetList(web, historyTitle);
                                                            if (historyList == null)
                                                            {
                                                                try
                                                                {
                                                                    web.Lists.Add(historyTitle, wfDetail.HistoryListDescription, SPListTemplateType.WorkflowHistory);
                                                                    SPList dummyList = this.GetList(web, historyTitle);
                                                                    dummyList.OnQuickLaunch = false;
                                                                    dummyList.Hidden = true;
                                                                    dummyList.Update();
                                                                    historyList = dummyList;
                                                                    isHistoryListExist = true;
                                                                }
                                                                catch (Exception historyListCreationEx)
                                                                {
                                                                    logMessage = logMessage + ServiceConstantsAdapter.wfListcreationExceptionMessage4()
                                                                        + wfDetail.HistoryListTitle + ServiceConstantsAdapter.CreationExceptionMessage()
                                                                        + historyListCreationEx.Message + ServiceConstantsAdapter.lineBreak();
                                                                    break;
                                                                }
                                                            }
                                                            else
                                                                isHistoryListExist = false;
                                                        }
                                                        else
                                                            isHistoryListExist = true;
                                                    } while (!isHistoryListExist);
                                                }
                                                catch (Exception loopEx)
                                                {
                                                    logMessage = logMessage + ServiceConstantsAdapter.Title1() + wfDetail.HistoryListTitle
                                                        + ServiceConstantsAdapter.NotUsedMessage1() + wfDetail.Name +
                                                        ServiceConstantsAdapter.NotUsedMessage2()
                                                        + loopEx.Message + ServiceConstantsAdapter.lineBreak();
                                                    break;
                                                }
                                            }

                                            if (taskList == null)
                                            {
                                                try
                                                {
                                                    web.Lists.Add(taskTitle, wfDetail.TaskListDescription, SPListTemplateType.Tasks);
                                                    SPList dummyList = this.GetList(web, taskTitle);
                                                    dummyList.OnQuickLaunch = false;
                                                    dummyList.Update();
                                                    taskList = dummyList;

                                                }
                                                catch (Exception ex2)
                                                {
                                                    logMessage = logMessage + ServiceConstantsAdapter.wflistCreationExceptionMessage5()
                                                        + taskTitle + ServiceConstantsAdapter.CreationExceptionMessage()
                                                        + ex2.Message + ServiceConstantsAdapter.lineBreak();
                                                    continue;
                                                }
                                            }
                                            else
                                            {
                                                bool isTaskListExist = true; 

                                                try
                                                {
                                                    do
                                                    {
                                                        // Wrong-template task lists are bypassed by
                                                        // appending lessThanSymbol().
                                                        if (taskList.BaseTemplate != SPListTemplateType.Tasks)
                                                        {
                                                            taskTitle += ServiceConstantsAdapter.lessThanSymbol();
                                                            taskList = this.GetList(web, taskTitle);
                                                            if (taskList == null)
                                                            {
                                                                try
                                                                {
                                                                    web.Lists.Add(taskTitle, wfDetail.TaskListDescription, SPListTemplateType.Tasks);
                                                                    SPList dummyList = this.GetList(web, taskTitle);
                                                                    dummyList.OnQuickLaunch = false;
                                                                    dummyList.Update();
                                                                    taskList = dummyList;
                                                                    isTaskListExist = true;
                                                                }
                                                                catch (Exception wfListCreationEx)
                                                                {
                                                                    logMessage = logMessage + ServiceConstantsAdapter.wflistCreationExceptionMessage6()
                                                                        + wfDetail.TaskListTitle + ServiceConstantsAdapter.CreationExceptionMessage() +
                                                                        wfListCreationEx.Message
                                                                        + ServiceConstantsAdapter.lineBreak();
                                                                    break;
                                                                }
                                                            }
                                                            else
                                                                isTaskListExist = false;
                                                        }
                                                        else
                                                            isTaskListExist = true;
                                                    } while (!isTaskListExist);
                                                }
                                                catch (Exception loopEx)
                                                {
                                                    logMessage = logMessage + ServiceConstantsAdapter.Title1()
                                                        + wfDetail.TaskListTitle + ServiceConstantsAdapter.NotUsedMessage1()
                                                        + wfDetail.Name + ServiceConstantsAdapter.NotUsedMessage2()
                                                        + loopEx.Message + ServiceConstantsAdapter.lineBreak();
                                                    break;
                                                }
                                            }

                                            // A missing association list leaves isCreated false,
                                            // which is reported below as SourceListMissing.
                                            isCreated = ((associationList != null) && (taskList != null) && (historyList != null)) ? true : false;
                                        }
                                        catch (Exception getListException)
                                        {
                                            logMessage = logMessage + ServiceConstantsAdapter.Title1()
                                                + associatedListName + ServiceConstantsAdapter.Colon()
                                                + getListException.Message + ServiceConstantsAdapter.lineBreak();
                                            break;
                                        }

                                        #region "Created...Associating"
                                        if (isCreated)
                                        {
                                            historyAssociationList = historyList;
                                            taskAssociationList = taskList;
                                            try
                                            {
                                                SPWorkflowAssociation workflowAssociation2 = SPWorkflowAssociation.CreateListAssociation(web.WorkflowTemplates[wfDetail.TemplateId], wfDetail.Name, taskAssociationList, historyAssociationList);
                                                if (workflowAssociation2 != null)
                                                    wfAssociation = associationList.AddWorkflowAssociation(workflowAssociation2);
                                                else
                                                {
                                                    errors.Add(ServiceConstantsAdapter.errorSiteContentAssociation()
                                                        + wfDetail.Name + ServiceConstantsAdapter.Period());
                                                    wfAssociation = null;
                                                }
                                                // break leaves the switch after the association
                                                // attempt, whether it succeeded or not.
                                                break;
                                            }
                                            catch (Exception wfAssociationEx)
                                            {
                                                errors.Add(ServiceConstantsAdapter.errorSiteContentAssociation() + wfDetail.Name + ServiceConstantsAdapter.Period());
                                                logMessage = logMessage + ServiceConstantsAdapter.AssociationExceptionMessage5() +
                                                    wfDetail.Name + ServiceConstantsAdapter.Colon() + wfAssociationEx.Message 
                                                    + ServiceConstantsAdapter.lineBreak();
                                                wfAssociation = null;
                                                break;
                                            }
                                        }
                                        else
                                        {
                                            errors.Add(ServiceConstantsAdapter.SourceListMissing()
                                                + wfDetail.AssociatedListName + ServiceConstantsAdapter.NotFoundInTarget());
                                            wfAssociation = null;
                                        }
                                        #endregion
                                    }
                                    break;
                            }
                            // The stored settings are copied onto the new association, which is
                            // then written back through its owner, and the owner is updated.
                            if (wfAssociation != null)
                            {
                                try
                                {
                                    wfAssociation.AllowManual = wfDetail.AllowManual;
                                    wfAssociation.AssociationData = wfDetail.AssociationData;
                                    wfAssociation.AutoStartChange = wfDetail.AutoStartChange;
                                    wfAssociation.AutoStartCreate = wfDetail.AutoStartCreate;
                                    wfAssociation.Description = wfDetail.Description;
                                    wfAssociation.Enabled = wfDetail.Enabled;
                                    if ((wfDetail.Type == AssociationType.ListContentType || wfDetail.Type == AssociationType.SiteContentType) && contentType != null)
                                        contentType.UpdateWorkflowAssociation(wfAssociation);
                                    if (wfDetail.Type == AssociationType.List && associationList != null)
                                        associationList.UpdateWorkflowAssociation(wfAssociation);

                                    // Site content types are updated with Update(true), which
                                    // pushes the change to content types that inherit from them;
                                    // list content types use Update(false).
                                    if ((wfDetail.Type == AssociationType.ListContentType || wfDetail.Type == AssociationType.SiteContentType) && contentType != null)
                                    {
                                        if (wfDetail.Type == AssociationType.ListContentType)
                                            contentType.Update(false);
                                        else
                                            contentType.Update(true);
                                    }

                                    // The list is updated both for list associations and for list
                                    // content type associations, whose content type lives on it.
                                    if ((wfDetail.Type == AssociationType.List || wfDetail.Type == AssociationType.ListContentType) && associationList != null)
                                        associationList.Update();
                                }
                                catch (Exception updateEx)
                                {
                                    // A failure here leaves the association created but possibly
                                    // without the copied settings; it is only logged.
                                    logMessage = logMessage + ServiceConstantsAdapter.AssociationExceptionMessage6()
                                        + wfDetail.Name + ServiceConstantsAdapter.Colon() + updateEx.Message + ServiceConstantsAdapter.lineBreak();
                                }
                            }

                        }
                    }
                }
                catch (Exception ex)
                {                   
                    // A failure outside the per-step catches stops processing of all remaining
                    // records.
                    logMessage = logMessage + ex.Message + ServiceConstantsAdapter.lineBreak();                    
                }
            }
            catch (Exception ex)
            {
                errors.Add(ServiceConstantsAdapter.siteLocationExceptionMessage() + ex.Message + ServiceConstantsAdapter.lineBreak());

            }
            return errors;
        }

		/// <summary>
		/// Reports whether the workflow template with templateId is installed in the current web,
		/// and returns its name. Only a null lookup result yields false. An exception during the
		/// lookup is logged, and true is returned.
		/// </summary>
		[WebMethod]
		[SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public bool CanAssociateWorkflow(Guid templateId, out string logMessage,out string workflowTemplateName)
		{
			bool workflowTemplateExist = true;
			logMessage = string.Empty;
            workflowTemplateName=string.Empty;
            try
            {
                SPWeb web = SPContext.Current.Web;
                try
                {
                    SPWorkflowTemplate definition = web.WorkflowTemplates[templateId];
					if(definition==null)
						workflowTemplateExist = false;
					else
						workflowTemplateName = definition.Name;
                }
                catch (Exception ex)
                {
                    logMessage = logMessage + ex.Message + ServiceConstantsAdapter.lineBreak();
                }
            }
            catch (Exception ex)
            {
                logMessage = logMessage + ServiceConstantsAdapter.siteLocationExceptionMessage()
                    + ex.Message + ServiceConstantsAdapter.lineBreak();

            }
            return workflowTemplateExist;
		}


		/// <summary>
		/// Activates the site collection feature with the given GUID when it is not already active.
		/// Returns an empty string, or the exception message on failure. Features[id] returns null
		/// for a feature that is not active, which is what selects the Add. Text that is not a GUID
		/// fails in the Guid constructor, and that message is returned.
		/// </summary>
		[WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]	
		public string ActivateSiteCollectionFeature(string guid)
		{
			string exMessage = string.Empty;
			try
			{
				SPFeature feature = SPContext.Current.Site.Features[new Guid(guid)];
				if(feature == null)
					SPContext.Current.Site.Features.Add(new Guid(guid));
			}
			catch(Exception ex)
			{
				exMessage = ex.Message;
			}
			return exMessage;
		}

		/// <summary>
		/// Same as ActivateSiteCollectionFeature, but for the current web's features.
		/// </summary>
		[WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]	
		public string ActivateSiteFeature(string guid)
		{
			string exMessage = string.Empty;
			try
			{
				SPFeature feature = SPContext.Current.Web.Features[new Guid(guid)];
				if(feature == null)
					SPContext.Current.Web.Features.Add(new Guid(guid));
			}
			catch(Exception ex)
			{
				exMessage = ex.Message;
			}
			return exMessage;
		}


		/// <summary>
		/// Resolves feature titles to the IDs of farm feature definitions that are visible and
		/// scoped to a site collection. Titles are compared case-insensitively with the definition
		/// title in the current culture. A hidden or differently scoped match adds a message
		/// instead of its ID, and a title with no match adds FeatureObtainException.
		/// </summary>
		[WebMethod]
		[SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public List<string> GetSiteFeatureIds(List<string> featureCollection, out string errorMessage)
		{
			errorMessage = string.Empty;
			List<string> targetFeatureCollection = new List<string>();
			try
			{
				SPSite site = SPContext.Current.Site;
				try
				{
					SPFeatureDefinitionCollection featureDefinitions = site.WebApplication.Farm.FeatureDefinitions;
					foreach(string feature in featureCollection)
					{
						bool isExist = false;
						// Each requested title scans all farm definitions and stops at the first
						// title match.
						foreach (SPFeatureDefinition definition in featureDefinitions)
						{
							String name = string.Empty;
							try
							{
								// GetTitle returns the title in the current culture, so matching
								// depends on the server's language.
								name = definition.GetTitle(System.Globalization.CultureInfo.CurrentCulture);
								if(string.Equals(feature, name, StringComparison.InvariantCultureIgnoreCase))
								{
									// An ID already collected is not added twice, for example when
									// two requested titles name the same feature.
									if(!targetFeatureCollection.Contains(definition.Id.ToString()))
									{
										if(definition.Hidden)
											errorMessage += ServiceConstantsAdapter.notScoped() + feature + ServiceConstantsAdapter.NotScoped();
										else if(definition.Scope != SPFeatureScope.Site)
											errorMessage += ServiceConstantsAdapter.unHidden() + feature + ServiceConstantsAdapter.NotScoped(); 
										else
											targetFeatureCollection.Add(definition.Id.ToString());
									}
									isExist = true;
									break;
								}
							}
							catch(Exception loopEx)
							{
								errorMessage = errorMessage + feature + loopEx.Message + ServiceConstantsAdapter.lineBreak();
								// A definition whose title cannot be read records the error and
								// marks the title as found, so no not-found message follows, but
								// the scan continues.
								isExist = true;
							}
						}
						if(!isExist)
						{
							errorMessage = errorMessage + ServiceConstantsAdapter.FeatureObtainException() + feature + ServiceConstantsAdapter.NotScoped();
						}
					}
				}
				catch(Exception secondaryEx)
				{
					// An outer failure replaces all messages gathered so far.
					errorMessage = ServiceConstantsAdapter.ActiveFeatureException() + secondaryEx.Message + ServiceConstantsAdapter.lineBreak();
				}
			}
			catch(Exception primaryEx)
			{
				errorMessage = ServiceConstantsAdapter.siteLocationExceptionMessage() + primaryEx.Message + ServiceConstantsAdapter.lineBreak();
			}
			return targetFeatureCollection;
		}

        /// <summary>
        /// Returns the IDs of every farm feature definition that is not hidden and is scoped to a
        /// site collection; per-definition errors are collected in errorMessage.
        /// </summary>
        [WebMethod]
		[SoapHeader("FetcherHeader", Direction = SoapHeaderDirection.In)]
		public List<string> GetSiteFeatures(out string errorMessage)
        {
			errorMessage = string.Empty;
			List<string> targetFeatureCollection = new List<string>();
			try
			{
				SPSite site = SPContext.Current.Site;
				try
				{
					SPFeatureDefinitionCollection featureDefinitions = site.WebApplication.Farm.FeatureDefinitions;
					foreach(SPFeatureDefinition definition in featureDefinitions)
					{
						try
						{
							string id = definition.Id.ToString();
							if(!targetFeatureCollection.Contains(id))
							{
								if(!definition.Hidden && definition.Scope == SPFeatureScope.Site)
									targetFeatureCollection.Add(id);
							}
						}
						catch(Exception loopEx)
						{
							errorMessage = errorMessage + loopEx.Message + ServiceConstantsAdapter.lineBreak();
						}
					}
				}
				catch(Exception secondaryEx)
				{
					errorMessage = ServiceConstantsAdapter.ActiveFeatureException() + secondaryEx.Message + ServiceConstantsAdapter.lineBreak();
				}
			}
			catch(Exception primaryEx)
			{
				errorMessage = ServiceConstantsAdapter.siteLocationExceptionMessage() + primaryEx.Message + ServiceConstantsAdapter.lineBreak();
			}
			return targetFeatureCollection;
        }

		/// <summary>
		/// Disables every enabled workflow association on the list's content types and then on the
		/// list itself. It returns the names disabled, so ResumeWorkflows can enable them again. A
		/// missing list returns an empty result with no message.
		/// </summary>
		[WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]		
		public List<string> PauseWorkflows(string listName, out string errorMessage)
		{
			errorMessage = string.Empty;
			List<string> deactivatedWorkflows = new List<string>();
			try
			{
				SPWeb web = SPContext.Current.Web;
				try
				{
					SPList sourceList = this.GetList(web, listName);
					if(sourceList != null)
					{
						try
						{
							List<SPWorkflowAssociation> listWorkflowAssociations = new List<SPWorkflowAssociation>();
							List<SPContentType> contentTypesHavingWorkflows = new List<SPContentType>();
							// Enabled associations are collected first and updated afterwards, so
							// no association is updated while its collection is being enumerated.
							foreach (SPWorkflowAssociation workflowAssociation in sourceList.WorkflowAssociations)
							{
								if (workflowAssociation.Enabled == true)
									listWorkflowAssociations.Add(workflowAssociation);
							}
							
							foreach(SPContentType sourceListContentType in sourceList.ContentTypes)
							{
								// Only content types with at least one association are visited.
								if(sourceListContentType.WorkflowAssociations != null && sourceListContentType.WorkflowAssociations.Count > 0)
									contentTypesHavingWorkflows.Add(sourceListContentType);
							}

							List<SPWorkflowAssociation> contentTypeWorkflowAssociations;
							foreach(SPContentType contentTypeHavingWorkflow in contentTypesHavingWorkflows)
							{
								contentTypeWorkflowAssociations = new List<SPWorkflowAssociation>();
								foreach (SPWorkflowAssociation workflowAssociation in contentTypeHavingWorkflow.WorkflowAssociations)
								{
									if (workflowAssociation.Enabled == true)
										contentTypeWorkflowAssociations.Add(workflowAssociation);
								}

								foreach(SPWorkflowAssociation workflowAssociationToBeDeactivated in contentTypeWorkflowAssociations)
								{
									if(workflowAssociationToBeDeactivated.Enabled)
									{
										try
										{
											workflowAssociationToBeDeactivated.Enabled = false;
											// The change is stored through the owning content
											// type; on failure the error is recorded and the name
											// is not returned.
											contentTypeHavingWorkflow.UpdateWorkflowAssociation(workflowAssociationToBeDeactivated);
											deactivatedWorkflows.Add(workflowAssociationToBeDeactivated.Name);
										}
										catch(Exception deactivationEx)
										{
											errorMessage = errorMessage + ServiceConstantsAdapter.DeActivateFailed()
												+ workflowAssociationToBeDeactivated.Name + ServiceConstantsAdapter.DestinationMessage3() + deactivationEx.Message
												+ ServiceConstantsAdapter.lineBreak();
										}
									}
								}
							}
							foreach(SPWorkflowAssociation workflowAssociationToBeDeactivated in listWorkflowAssociations)
							{
								if(workflowAssociationToBeDeactivated.Enabled)
								{
									try
									{
										workflowAssociationToBeDeactivated.Enabled = false;
										// List associations are stored through the list.
										sourceList.UpdateWorkflowAssociation(workflowAssociationToBeDeactivated);
										deactivatedWorkflows.Add(workflowAssociationToBeDeactivated.Name);
									}
									catch(Exception deactivationEx)
									{
										errorMessage = errorMessage + ServiceConstantsAdapter.DeActivated1()
											+ listName + ServiceConstantsAdapter.DestinationMessage3() + workflowAssociationToBeDeactivated.Name + ServiceConstantsAdapter.DestinationMessage3()
											+ deactivationEx.Message + ServiceConstantsAdapter.lineBreak();
									}
								}
							}
						}
						catch(Exception selectionEx)
						{
							errorMessage = errorMessage + selectionEx.Message + ServiceConstantsAdapter.lineBreak();
						}
					}					
				}
				catch(Exception listFetchEx)
				{
					errorMessage = errorMessage + ServiceConstantsAdapter.InDeActivation() + listName +
						ServiceConstantsAdapter.Colon() + listFetchEx.Message +
						ServiceConstantsAdapter.lineBreak();
				}
			}
			catch(Exception primaryEx)
			{
				errorMessage = errorMessage + ServiceConstantsAdapter.siteLocationExceptionMessage() +
					primaryEx.Message + ServiceConstantsAdapter.lineBreak();
			}
			return deactivatedWorkflows;
		}

		/// <summary>
		/// Re-enables every association on the named list whose name matches an entry in
		/// pausedWorkflows, case-insensitively, on both the list's content types and the list. Only
		/// names are matched, so an association with a listed name is enabled even if
		/// PauseWorkflows did not disable it. Returns the accumulated error text, which is empty on
		/// success.
		/// </summary>
		[WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]		
		public string ResumeWorkflows(List<string> pausedWorkflows, string listName)
		{
			string finalErrorMessage = string.Empty;
			// A null or empty list of names does nothing.
			if(pausedWorkflows != null && pausedWorkflows.Count > 0)
			{
				List<string> activatedWorkflows = new List<string>();
				foreach(string deActivatedWorkflow in pausedWorkflows)
				{
					try
					{
						// The web and list are fetched again for each name.
						SPWeb web = SPContext.Current.Web;
						try
						{
							SPList sourceList = this.GetList(web, listName);
							if(sourceList != null)
							{
								try
								{
									List<SPWorkflowAssociation> listWorkflowAssociations = new List<SPWorkflowAssociation>();
									List<SPContentType> contentTypesHavingWorkflows = new List<SPContentType>();
									foreach (SPWorkflowAssociation workflowAssociation in sourceList.WorkflowAssociations)
									{
										if(workflowAssociation.Name.Equals(deActivatedWorkflow, StringComparison.InvariantCultureIgnoreCase))
											listWorkflowAssociations.Add(workflowAssociation);
									}
									foreach(SPContentType sourceListContentType in sourceList.ContentTypes)
									{
										if(sourceListContentType.WorkflowAssociations != null && sourceListContentType.WorkflowAssociations.Count > 0)
											contentTypesHavingWorkflows.Add(sourceListContentType);
									}
									List<SPWorkflowAssociation> contentTypeWorkflowAssociations;
									foreach(SPContentType contentTypeHavingWorkflow in contentTypesHavingWorkflows)
									{
										contentTypeWorkflowAssociations = new List<SPWorkflowAssociation>();
										foreach (SPWorkflowAssociation workflowAssociation in contentTypeHavingWorkflow.WorkflowAssociations)
										{
											if(workflowAssociation.Name.Equals(deActivatedWorkflow, StringComparison.InvariantCultureIgnoreCase))
												contentTypeWorkflowAssociations.Add(workflowAssociation);
										}

										foreach(SPWorkflowAssociation workflowAssociationToBeDeactivated in contentTypeWorkflowAssociations)
										{
											try
											{
												workflowAssociationToBeDeactivated.Enabled = true;
												contentTypeHavingWorkflow.UpdateWorkflowAssociation(workflowAssociationToBeDeactivated);						
												activatedWorkflows.Add(deActivatedWorkflow);
											}
											catch(Exception deactivationEx)
											{
												finalErrorMessage = finalErrorMessage + ServiceConstantsAdapter.DeActivateFailed()
													+ deActivatedWorkflow + ServiceConstantsAdapter.DestinationMessage3() + deactivationEx.Message
													+ ServiceConstantsAdapter.lineBreak();
											}
										}
									}

									foreach(SPWorkflowAssociation workflowAssociationToBeDeactivated in listWorkflowAssociations)
									{

										try
										{
											workflowAssociationToBeDeactivated.Enabled = true;
											sourceList.UpdateWorkflowAssociation(workflowAssociationToBeDeactivated);						
											activatedWorkflows.Add(deActivatedWorkflow);
										}
										catch(Exception deactivationEx)
										{
											finalErrorMessage = finalErrorMessage + ServiceConstantsAdapter.DeActivated1()
												+ listName +ServiceConstantsAdapter.DestinationMessage3() + deActivatedWorkflow + ServiceConstantsAdapter.DestinationMessage3()
												+ deactivationEx.Message + ServiceConstantsAdapter.lineBreak();
										}
									}
								}
								catch(Exception selectionEx)
								{
									finalErrorMessage = finalErrorMessage + selectionEx.Message + ServiceConstantsAdapter.lineBreak();
								}
							}					
						}
						catch(Exception listFetchEx)
						{
							finalErrorMessage = finalErrorMessage + ServiceConstantsAdapter.InDeActivation() + listName +
								ServiceConstantsAdapter.Colon() + listFetchEx.Message +
								ServiceConstantsAdapter.lineBreak();
						}
					}
					catch(Exception primaryEx)
					{
						finalErrorMessage = finalErrorMessage + ServiceConstantsAdapter.siteLocationExceptionMessage() +
							primaryEx.Message + ServiceConstantsAdapter.lineBreak();
					}
				}
			}
			return finalErrorMessage;
		}

		/// <summary>
		/// Adds site columns to the list with the given title and puts each added column into the
		/// list's default view. The columns are found by title among the fields available to the
		/// web with ID webID in the current site collection. Names with no available field, or
		/// already on the list, are skipped silently. The first error outside the view update stops
		/// the loop and is the only message returned.
		/// </summary>
		[WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
		public List<string> AssociateSiteColumns(List<string> siteColumns, string webID, string listName)
		{
			List<string> exceptionCollection = new List<string>();
			SPSite targetSite = null;
			SPWeb targetWeb = null;
			SPList targetList = null;
			try
			{
				targetSite = SPContext.Current.Site;
				// OpenWeb with a GUID opens a web of the current site collection; an unknown ID
				// throws into the catch.
				targetWeb = targetSite.OpenWeb(new System.Guid(webID));
				targetList = targetWeb.Lists[listName];
				foreach(string siteColumn in siteColumns)
				{
					SPField availableField = null;
					foreach(SPField field in targetWeb.AvailableFields)
					{
						// The first available field whose title matches case-insensitively is
						// used.
						if(string.Equals(siteColumn, field.Title, StringComparison.InvariantCultureIgnoreCase))
						{
							availableField = field;
							break;
						}
					}
					if(availableField != null)
					{
						SPField targetListField = null;
						SPView objSPView = targetList.DefaultView;
						// Checked by the requested name, so the same column is not added twice.
						if(!targetList.Fields.ContainsField(siteColumn) && availableField != null)
						{
							targetList.Fields.Add(availableField);
							try
							{
								// The field is read back by title to get the list's own copy for
								// the view. A failure here is ignored, leaving the column added
								// but not shown in the default view.
								targetListField = targetList.Fields[availableField.Title];
								if(objSPView != null && targetListField != null)
								{
									objSPView.ViewFields.Add(targetListField);
									objSPView.Update();
								}
							}
							catch(Exception ex)
							{
							}
						}
					}
				}
			}
			catch(Exception ex)
			{
				exceptionCollection.Add(ServiceConstantsAdapter.SiteColumnFieldAssignException() + ex.Message + ServiceConstantsAdapter.lineBreak());
			}
			return exceptionCollection;
		}

		/// <summary>
		/// Adds site columns to the current web from schema XML, picking the AddFieldAsXml overload
		/// and options from DefaultView and ContentType as CreateListColumn does. Returns the error
		/// messages; an empty list means every column was added.
		/// </summary>
		[WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]	
		public List<string> CreateSiteColumn(List<ColumnDetails> fieldDetails)
		{
			List<string> exceptionCollection = new List<string>();			
			try
			{
				SPSite targetSite = SPContext.Current.Site;
				try
				{
					SPWeb targetWeb = SPContext.Current.Web;
					try
					{
						// An empty list of entries does nothing; null throws into the general
						// column catch.
						if (fieldDetails.Count > 0)
						{
							foreach (ColumnDetails fieldDetail in fieldDetails)
							{
								XmlElement xmlField = fieldDetail.FieldSchema;
								XmlDocument xmlDoc = new XmlDocument();
								// A null or malformed schema throws outside the per-column catch
								// and stops the remaining columns.
								xmlDoc.LoadXml(xmlField.OuterXml);

								string defaultView = fieldDetail.DefaultView;
								string contentType = fieldDetail.ContentType;
								try
								{
									if (String.Equals(defaultView, ServiceConstantsAdapter.CheckboxOff()))
									{
										if (String.Equals(contentType, ServiceConstantsAdapter.CheckboxOff()))
											targetWeb.Fields.AddFieldAsXml(xmlDoc.OuterXml,true,SPAddFieldOptions.AddToAllContentTypes);
										else
											targetWeb.Fields.AddFieldAsXml(xmlDoc.OuterXml,true,SPAddFieldOptions.AddFieldToDefaultView);
									}
									else
									{
										if (String.Equals(contentType, ServiceConstantsAdapter.CheckboxOff()))
											targetWeb.Fields.AddFieldAsXml(xmlDoc.OuterXml,false,SPAddFieldOptions.AddToAllContentTypes);
										else
											targetWeb.Fields.AddFieldAsXml(xmlDoc.OuterXml);
									}
								}
								catch (Exception ex)
								{
									exceptionCollection.Add(ServiceConstantsAdapter.CreateListColumnException()
										+ xmlField.GetAttribute(ServiceConstantsAdapter.ColumnSchemaFieldValueName()) + 
										ServiceConstantsAdapter.IsFailedWithMessage() + ex.Message + 
										ServiceConstantsAdapter.lineBreak());
								}
							}
						}
					}
					catch (Exception ex)
					{
						exceptionCollection.Add(ServiceConstantsAdapter.CreateListColumnGeneralException()
							+ ex.Message + ServiceConstantsAdapter.lineBreak());
					}
				}
				catch (Exception ex)
				{
					exceptionCollection.Add(ServiceConstantsAdapter.weblocationExceptionMessage()
						+ ex.Message + ServiceConstantsAdapter.lineBreak());
				}
			}
			catch (Exception ex)
			{
				exceptionCollection.Add(ServiceConstantsAdapter.siteLocationExceptionMessage() + 
						ex.Message + ServiceConstantsAdapter.lineBreak());
			}
			return exceptionCollection;
		}

        /// <summary>
        /// Adds content types available to the current web, by name, to the list with the given
        /// title, and saves the list once at the end. Names already on the list are skipped
        /// silently; names that are not available add LibraryContentTypeMissing.
        /// </summary>
        [WebMethod]
        [SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]	
		public List<string> AssociateContentTypes(List<string> contentTypeNames, string listName)
		{
			List<string> exceptionCollection = new List<string>();
			SPList targetList = null;
			try
			{
				SPWeb targetWeb = SPContext.Current.Web;
				try
				{
					targetList = targetWeb.Lists[listName];
					try
					{
						foreach(string contentTypeName in contentTypeNames)
						{
							// The name is looked up both in the web's available types and in the
							// list's types; it is added only when it is available and absent from
							// the list.
							if(targetWeb.AvailableContentTypes[contentTypeName] != null &&
								targetList.ContentTypes[contentTypeName] == null)
							{
								SPContentType newContentType = targetWeb.AvailableContentTypes[contentTypeName];
								targetList.ContentTypes.Add(newContentType);
							}
							else if(targetWeb.AvailableContentTypes[contentTypeName] == null)
							{
								exceptionCollection.Add(ServiceConstantsAdapter.LibraryContentTypeMissing() + contentTypeName + ServiceConstantsAdapter.NotFoundInTarget());
							}
						}
						 
						// The list is saved once after all names are handled; a failure in the
						// loop skips this save.
						targetList.Update();
					}
					catch(Exception ex)
					{
						exceptionCollection.Add(ServiceConstantsAdapter.AssociatingContentMigrationException() + ex.Message + ServiceConstantsAdapter.lineBreak());
					}
				}
				catch(Exception ex)
				{
					exceptionCollection.Add(ServiceConstantsAdapter.SiteColumnObtainException() + ex.Message + ServiceConstantsAdapter.lineBreak());
				}
			}
			catch(Exception ex)
			{
				exceptionCollection.Add(ServiceConstantsAdapter.TargetLocationException() + ex.Message + ServiceConstantsAdapter.lineBreak());
			}
			return exceptionCollection;
		}


        /// <summary>
        /// Returns name, parent name, group, description and field titles of each content type
        /// defined in the current web. errorMessage also serves as a trace. It always starts with
        /// the web URL and then gets a label per content type and field, so it is never empty even
        /// on success.
        /// </summary>
        [WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]	
		public List<ContentTypeDetails> GetContentTypes(out List<string> errorMessage)
		{
			errorMessage = new List<string>();
			List<ContentTypeDetails> typeCollection = new List<ContentTypeDetails>();
			try
			{
				SPWeb targetWeb = SPContext.Current.Web;
				errorMessage.Add(targetWeb.Url);
				try
				{
					foreach (SPContentType contentType in targetWeb.ContentTypes)
					{
						errorMessage.Add(ServiceConstantsAdapter.ContentTypePrefix() + contentType.Name);
						ContentTypeDetails typeDetail = new ContentTypeDetails();
						typeDetail.Name = contentType.Name;
						typeDetail.Parent = contentType.Parent.Name;
						typeDetail.Group = contentType.Group;
						typeDetail.Description = contentType.Description;
						errorMessage.Add(ServiceConstantsAdapter.FieldsDetailLabel());
						typeDetail.fieldNames = new List<string>();
						foreach (SPField field in contentType.Fields)
						{
							errorMessage.Add(ServiceConstantsAdapter.FieldNamePrefix() + field.Title);
							typeDetail.fieldNames.Add(field.Title);
						}
						typeCollection.Add(typeDetail);
					}
				}
				catch(Exception ex)
				{
					errorMessage.Add(ex.Message);
				}
			}
			catch(Exception ex)
			{
				errorMessage.Add(ServiceConstantsAdapter.SourceLocationException() + ex.Message + ServiceConstantsAdapter.lineBreak());
			}
			return typeCollection;
		}

		/// <summary>
		/// Creates content types in the current web from ContentTypeDetails records. It returns a
		/// list mixing progress markers with error messages, so the list is not empty even when
		/// everything succeeds. A name already available to the web is skipped without a message; a
		/// missing parent adds ParentContentType.
		/// </summary>
		[WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]	
		public List<string> CreateContentTypes(List<ContentTypeDetails> details)
		{
			List<string> exceptionCollection = new List<string>();
			try
			{
				SPWeb targetWeb = SPContext.Current.Web;
				try
				{
					SPContentType targetWebContentType = null;
					foreach (ContentTypeDetails detail  in details)
					{
						string parentName = string.Empty;
                        // A record with no parent is created under the built-in System content
                        // type, looked up by its ID.
                        if (detail.Parent == null)
                            parentName = targetWeb.AvailableContentTypes[SPBuiltInContentTypeId.System].Name;
						else
							parentName = detail.Parent;
				
						if (targetWeb.AvailableContentTypes[detail.Name] ==  null)
						{
							exceptionCollection.Add(ServiceConstantsAdapter.IfCondition1());
							if (targetWeb.AvailableContentTypes[parentName] !=  null)
							{
								exceptionCollection.Add(ServiceConstantsAdapter.IfCondition2());
								// The new content type inherits from the named parent and is
								// placed in the web's collection.
								targetWebContentType = new SPContentType(targetWeb.AvailableContentTypes[parentName], targetWeb.ContentTypes, detail.Name);
								exceptionCollection.Add(ServiceConstantsAdapter.ContentTypeInitialized());
								targetWebContentType.Group = detail.Group;
								targetWebContentType.Description = detail.Description;
								exceptionCollection.Add(ServiceConstantsAdapter.SettingGroupDescription());
								targetWeb.ContentTypes.Add(targetWebContentType);
								exceptionCollection.Add(ServiceConstantsAdapter.AfterContentTypeCreation());
								try
								{
									exceptionCollection.Add(ServiceConstantsAdapter.FieldAssociatingStarts());
									// Each field name is matched by title among the fields
									// available to the web. A field already linked, or already in
									// the content type, is not added twice.
									foreach (string fieldName in detail.fieldNames)
									{
										foreach (SPField field in targetWeb.AvailableFields)
										{
											if (string.Equals(field.Title, fieldName,StringComparison.InvariantCultureIgnoreCase) && targetWebContentType.FieldLinks[fieldName] == null && !targetWebContentType.Fields.ContainsField(fieldName))
												targetWebContentType.FieldLinks.Add(new SPFieldLink(targetWeb.AvailableFields[fieldName]));
										}
									}
									// One Update stores all field links. On failure,
									// FieldAssociationException is recorded while the content type
									// itself remains created.
									targetWebContentType.Update();
								}
								catch (Exception ex)
								{
									exceptionCollection.Add(ServiceConstantsAdapter.FieldAssociationException() + ex.Message + ServiceConstantsAdapter.lineBreak());
								}
							}
							else
							{
								exceptionCollection.Add(ServiceConstantsAdapter.ParentContentType() + detail.Name + ServiceConstantsAdapter.NotFoundInTargetException());
							}
						}
					}
				}
				catch(Exception ex)
				{
					exceptionCollection.Add(ServiceConstantsAdapter.ContentTypeCreationException() + ex.Message + ServiceConstantsAdapter.lineBreak());
				}
			}
			catch(Exception ex)
			{
				exceptionCollection.Add(ServiceConstantsAdapter.TargetLocationException() + ex.Message + ServiceConstantsAdapter.lineBreak());
			}
			return exceptionCollection;
		}

		/// <summary>
		/// Creates a subweb under the web with ID targetWebId in the current site collection and
		/// returns the new web's URL. The call passes URL, title, description, language as an
		/// unsigned LCID, and template, without unique permissions and without converting an
		/// existing folder. On failure, errorMessage gets the message plus the inner exception's
		/// full text. The return value is then the parent web's title if it had been read.
		/// </summary>
		[WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]	
		public string CreateWeb(string targetWebId, SiteCreationDetails details, out string errorMessage)
		{
			string objUrl = string.Empty;
			errorMessage = string.Empty;
			try
			{
				SPWeb objWeb = SPContext.Current.Web;
				SPSite objSite = objWeb.Site;
				// objWeb is replaced by the web opened by GUID; an unknown GUID throws into the
				// catch.
				objWeb = objSite.OpenWeb(new Guid(targetWebId));
				objUrl = objWeb.Title;
				SPWebCollection objSubWebCollection = objWeb.Webs;
				// Convert.ToUInt32 throws OverflowException for a negative language value.
				SPWeb objSubWeb = objSubWebCollection.Add(details.SiteUrl, details.SiteName, details.SiteDescription, Convert.ToUInt32(details.Language), details.Template, false, false);
				if(objSubWeb != null)
					objUrl = objSubWeb.Url;
			}
			catch(Exception ex)
			{
				errorMessage = errorMessage + ex.Message;
				if(ex.InnerException != null)
					errorMessage += ex.InnerException;
				return objUrl;
			}
			return objUrl;
		}

		/// <summary>
		/// Returns the current web's template name and configuration number joined by the
		/// GetWebTemplate() separator. On failure it returns an empty string, with the message in
		/// errorMessage.
		/// </summary>
		[WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]
		public string GetWebTemplate(out string errorMessage)
		{
			string strWebTemplate = string.Empty;
			errorMessage = string.Empty;
			try
			{
				SPWeb objWeb = SPContext.Current.Web;
				strWebTemplate = objWeb.WebTemplate + ServiceConstantsAdapter.GetWebTemplate() + objWeb.Configuration;
			}
			catch(Exception ex)
			{
				errorMessage = ex.Message;
				strWebTemplate = string.Empty;
			}
			return strWebTemplate;
		}

        /// <summary>
        /// Returns the name of the server machine handling the request.
        /// </summary>
        [WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]	
		public string GetHostName(out string errorMessage)
        {
			string strHostName = string.Empty;
			errorMessage = string.Empty;
			try
			{				
				strHostName = Environment.MachineName;
			}
			catch(Exception ex)
			{
				errorMessage = ex.Message;
			}
			return strHostName;
        }


		/// <summary>
		/// Creates a list in the current web, applies versioning, moderation and other settings,
		/// and returns the full URL of the list's root folder. The template ID numbers compared
		/// below are the values named in SPListTemplateTypes. errorMessage receives the markers
		/// "V", "M" and "F" as steps pass, so a non-empty value does not by itself mean failure. An
		/// error replaces it with a prefixed message.
		/// </summary>
		[WebMethod]
		[SoapHeader("UpdaterHeader", Direction = SoapHeaderDirection.In)]	
		public string CreateList(string listname, ListCreationDetails listDetails, out string errorMessage)
		{			
			SPList targetList = null;
			SPWeb targetWeb = null;
			string rootFolderUrl = string.Empty;
                 
			errorMessage = string.Empty;

			//First let us get the Site
			try
			{
				SPSite targetSite = SPContext.Current.Site;
				try
				{
					targetWeb = SPContext.Current.Web;
					try
					{
						SPListCollection targetListCollection = targetWeb.Lists; 	
						//Create a List
						targetListCollection.Add(listname,
													listDetails.Description,
													listDetails.ListUrl,
													listDetails.TemplateFeatureID,
													listDetails.TemplateID,
													listDetails.DocumentTemplateID											
												);
						//Get the latest updated List and assign the QuickLaunch
						try
						{
							// The list is read back by its title so its settings can be changed.
							targetList = targetWeb.Lists[listname];
							
							// Surveys, 102, skip the versioning, moderation, content type, folder
							// and check-out settings and only get their own survey options below.
							if(listDetails.TemplateID != 102)
							{
								errorMessage = errorMessage + "V";
								targetList.EnableVersioning = listDetails.EnableVersioning;
								targetList.EnableModeration = listDetails.RequireModeration;
								errorMessage = errorMessage + "M";

								// Minor version settings apply only to document libraries.
								if (targetList.BaseType == SPBaseType.DocumentLibrary)
								{	
									
									if(listDetails.EnableMinorVersion)
									{
										targetList.EnableMinorVersions = listDetails.EnableMinorVersion;
										targetList.MajorVersionLimit = listDetails.MajorVersionLimit;
										targetList.MajorWithMinorVersionsLimit = listDetails.DraftMajorVersionsLimit;
										targetList.DraftVersionVisibility = (DraftVisibilityType) listDetails.DraftVersionVisibility;
									}
									if(listDetails.EnableMinorVersion && (!listDetails.RequireModeration))
									{
										targetList.MajorVersionLimit = listDetails.MajorVersionLimit;
										targetList.MajorWithMinorVersionsLimit = listDetails.DraftMajorVersionsLimit;
										targetList.DraftVersionVisibility = (DraftVisibilityType) listDetails.DraftVersionVisibility;
									}

								}

								// Step 1:- Make Approve/Reject based on DraftVersionVisibility
								if(listDetails.RequireModeration)
								{
									// For moderated lists the draft visibility is set whether or
									// not minor versions are on.
									targetList.DraftVersionVisibility = (DraftVisibilityType) listDetails.DraftVersionVisibility;
								}

								// Step 2:- To set the limit for major versions
								if(listDetails.EnableVersioning)
								{
									// Limit for minor/major versions
									if (listDetails.RequireModeration)
											targetList.MajorWithMinorVersionsLimit = listDetails.DraftMajorVersionsLimit;

									// Limit for major versions
									targetList.MajorVersionLimit = listDetails.MajorVersionLimit;
								}



								// Wiki page libraries, 119, keep their content type setting.
								if(listDetails.TemplateID != 119)
								{
									targetList.ContentTypesEnabled = listDetails.EnableContentTypes;
								}
								// Calendars (106), status lists (432) and discussion boards (108)
								// keep their folder creation setting.
								if (listDetails.TemplateID != 106 && listDetails.TemplateID != 432 && listDetails.TemplateID != 108)
								{
									targetList.EnableFolderCreation = listDetails.EnableFolderCreation;
								}
								if (targetList.BaseType == SPBaseType.DocumentLibrary)
								{	
									// Document libraries also take the forced check-out setting.
									targetList.ForceCheckout = listDetails.ForceCheckout;								
									errorMessage = errorMessage + "F";
								}
							}
							// Quick launch visibility is applied to every template, surveys
							// included.
							targetList.OnQuickLaunch = listDetails.QuickLaunch;
							// Wiki page libraries and issue tracking lists, 1100, always get
							// versioning, whatever was requested.
							switch(listDetails.TemplateID)
							{
									// Wiki Template
								case 119:
									targetList.EnableVersioning = true;
									break;
								// Survey template
								case 102:
									targetList.ShowUser = listDetails.ShowUser;
									targetList.AllowMultiResponses = listDetails.AllowMultiResponses;
									break;
								// Issue tracking template
								case 1100:
									targetList.EnableVersioning = true;
									break;
							}						
							// One Update stores all settings. A failure leaves the list created
							// with its template defaults and records inUpdationException.
							targetList.Update();
						}
						catch (Exception ex)
						{
							errorMessage = ServiceConstantsAdapter.inUpdationException() + ex.Message + ServiceConstantsAdapter.lineBreak();							
						}
					}
					catch(Exception ex)
					{
						errorMessage = ServiceConstantsAdapter.listFetchException() + ex.Message + ServiceConstantsAdapter.lineBreak();
					}
				}
				catch(Exception ex)
				{
					errorMessage = ServiceConstantsAdapter.webLocationExceptionMessage() + ex.Message + ServiceConstantsAdapter.lineBreak();
				}
			}
			catch(Exception ex)
			{
				errorMessage = ServiceConstantsAdapter.siteLocationExceptionMessage() + ex.Message + ServiceConstantsAdapter.lineBreak();
			}
			// A list that was created and read back yields a URL even when its settings failed;
			// otherwise the result is empty.
			if (targetList != null)
				rootFolderUrl = targetWeb.Url + ServiceConstantsAdapter.ForwardSlash() + targetList.RootFolder.Url;
			return rootFolderUrl;
		}
		#endregion


		#region Private Methods
		
		/// <summary>
		/// Parses text as an Int32 and returns -1 when it is not a valid integer. For example, "42"
		/// gives 42 and "4x" gives -1; the text "-1" also gives -1.
		/// </summary>
		private void ConvertStringToInt(string strValue, out int intValue)
		{
			if (!Int32.TryParse(strValue, out intValue))
				intValue = -1;			
		}

		/// <summary>
		/// Returns the list with the given title in web, or null when the indexer throws for any
		/// reason.
		/// </summary>
		private SPList GetList(SPWeb web, string listTitle)
		{
			try
			{
				return web.Lists[listTitle];
			}
			catch(Exception ex)
			{
				return null;
			}
		}
		/// <summary>
		/// Maps view type text to SPViewType by case-insensitive comparison with the
		/// ServiceConstantsAdapter names; unrecognized text yields Gantt.
		/// </summary>
		private SPViewCollection.SPViewType GetViewType(string type)
		{
			SPViewCollection.SPViewType objtype = SPViewCollection.SPViewType.Gantt;
			if(string.Equals(ServiceConstantsAdapter.SPViewTypeHtml(), type, StringComparison.InvariantCultureIgnoreCase))
				objtype = SPViewCollection.SPViewType.Html;
			else if(string.Equals(ServiceConstantsAdapter.SPViewTypeGrid(), type, StringComparison.InvariantCultureIgnoreCase))
				objtype = SPViewCollection.SPViewType.Grid;
			else if(string.Equals(ServiceConstantsAdapter.SPViewTypeCalender(), type, StringComparison.InvariantCultureIgnoreCase))
				objtype = SPViewCollection.SPViewType.Calendar;
			else if(string.Equals(ServiceConstantsAdapter.SPViewTypeChart(), type, StringComparison.InvariantCultureIgnoreCase))
				objtype = SPViewCollection.SPViewType.Chart;
			else if(string.Equals(ServiceConstantsAdapter.SPViewTypeGantt(), type, StringComparison.InvariantCultureIgnoreCase))
				objtype = SPViewCollection.SPViewType.Gantt;
			else if(string.Equals(ServiceConstantsAdapter.SPViewTypeRecurrence(), type, StringComparison.InvariantCultureIgnoreCase))
				objtype = SPViewCollection.SPViewType.Recurrence;
			return objtype;
		}

		#endregion

	}
}

/*
 * Tracks export results, decides which list views an export runs against, and turns permissions
 * into text or XML, all working on the exporter's shared fields. SaveExportFile writes the rows of
 * reportTable to a Unicode text file under reportFolderPath. CreateResultTable builds
 * attachmentTable, and it must run before UpsertResultRow and UpdateResultRowCount, which add and
 * edit its rows. ExportWithViews calls ExportListItem once with no view or once per view chosen by
 * GetViewsToExport, which reports any requested view names it cannot find. The permission writers
 * emit group and member XML, adding principals they cannot resolve to noSharePointGroupAccess or
 * noActiveDirectoryAccess.
 */
using Diagnostics;
using ExportHostModel;
using RemoteSiteModel;
using ListExport;
using Microsoft.SharePoint.Client;
using System;
using System.Net;
using System.Linq;
using System.Text;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.DirectoryServices.AccountManagement;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using static Pelvera.SPListX.Exporting.Model.ViewOptions;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Exporting;
using static Pelvera.SPListX.Exporting.Model.MetadataOptions;


namespace ListExport
{
	
	
	
	public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
	{
		
		/// <summary>
		/// Writes a header line, then one line per reportTable row, with each value looked up by
		/// column name. reportTable must hold every listed column. Any failure is only logged.
		/// FileMode.CreateNew throws if the file already exists, so a second call into the same
		/// folder writes nothing.
		/// </summary>
		public void SaveExportFile()
		{
			ExportClient client = null;
			try
			{
				if (!Directory.Exists(reportFolderPath))
				{
					Directory.CreateDirectory(reportFolderPath);
				}
				client = new ExportClient();
				string separator = client.GetFieldSeparator();
				// An empty separator from the client falls back to a fixed table string.
				if (separator == string.Empty)
				{
					separator = StringTable.ReadStringAt2160Len2();
				}
				// This array sets both the header text and the order in which row values are read.
				string[] columnNames = new string[] {
					StringTable.ReadText409(), StringTable.ReadText410(), StringTable.ReadText411(), StringTable.ReadText412(),
					StringTable.ReadText413(), StringTable.ReadText414(), StringTable.ReadText415(), StringTable.ReadText416(),
					StringTable.ReadText417(), StringTable.ReadText418(), StringTable.ReadText419(), StringTable.ReadText420(),
					StringTable.ReadText421(), StringTable.ReadText422(), StringTable.ReadText423(), StringTable.ReadText424(),
					StringTable.ReadText425(), StringTable.ReadText426(), StringTable.ReadText347(), StringTable.ReadText0012(),
					StringTable.ReadText0022(), StringTable.ReadText0032(), StringTable.ReadText0042()};
				using (FileStream fileStream = new FileStream(string.Concat(reportFolderPath, StringTable.ReadText407()), FileMode.CreateNew, FileAccess.Write))
				{
					using (StreamWriter writer = new StreamWriter(fileStream, Encoding.Unicode))
					{
						// Values go in the even slots and the separator in the odd slots between
						// them. With the 23 names above, the array has 45 entries: values at 0, 2,
						// …, 44 and separators at 1, 3, …, 43.
						object[] headerValues = new object[columnNames.Length * 2 - 1];
						for (int index = 0; index < columnNames.Length; index++)
						{
							if (index > 0)
							{
								headerValues[index * 2 - 1] = separator;
							}
							headerValues[index * 2] = columnNames[index];
						}
						writer.WriteLine(string.Format(StringTable.ReadText408(), headerValues));
						foreach (DataRow row in reportTable.Rows)
						{
							object[] rowValues = new object[columnNames.Length * 2 - 1];
							for (int index = 0; index < columnNames.Length; index++)
							{
								if (index > 0)
								{
									rowValues[index * 2 - 1] = separator;
								}
								// Indexing a DataRow by a column name it lacks throws, which ends
								// the file at the rows written so far. DBNull values become empty
								// strings.
								rowValues[index * 2] = row[columnNames[index]].ToString();
							}
							writer.WriteLine(string.Format(StringTable.ReadText408(), rowValues));
						}
						writer.Flush();
						writer.Close();
					}
					fileStream.Close();
				}
			}
			catch (Exception exception)
			{
				LogProvider.GetInstance().WriteToLog(StringTable.ReadText039(), StringTable.ReadText0052(), exception.Message);
			}
		}
		
		/// <summary>
		/// The primary key spans three columns, in the order list URL column, item Guid, attachment
		/// name. UpsertResultRow passes its Rows.Find values in that same order. If this method
		/// fails, attachmentTable may be left with only some of its columns.
		/// </summary>
		private void CreateResultTable()
		{
			try
			{
				attachmentTable = new DataTable();
				attachmentTable.Columns.Add(new DataColumn(StringTable.ReadText402(), typeof(string)));
				attachmentTable.Columns.Add(new DataColumn(StringTable.ReadText403(), typeof(string)));
				attachmentTable.Columns.Add(new DataColumn(StringTable.ReadText187(), typeof(string)));
				attachmentTable.Columns.Add(new DataColumn(StringTable.ReadText188(), typeof(string)));
				attachmentTable.Columns.Add(new DataColumn(StringTable.ReadText189(), typeof(int)));
				attachmentTable.Columns.Add(new DataColumn(StringTable.ReadText404(), typeof(Guid)));
				attachmentTable.PrimaryKey = new DataColumn[] {
					attachmentTable.Columns[StringTable.ReadText402()],
					attachmentTable.Columns[StringTable.ReadText404()],
					attachmentTable.Columns[StringTable.ReadText403()]};
			}
			catch (Exception ex)
			{
				LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText406(), ex.Message);
			}
		}
		
		/// <summary>
		/// Inserts a row for a new (list, item, attachment) key with a count of 1. For an existing
		/// key it overwrites the URL fields and leaves the stored count as it was. attachmentRow is
		/// left pointing at the row last touched. Each change is committed with AcceptChanges, so
		/// rows never stay in the Added or Modified state.
		/// </summary>
		public void UpsertResultRow(string listUrl, string attachmentName, string attachmentUrl, System.Guid itemId, string itemUrl)
		{
			System.Data.DataRow dataRow = null;
			try
			{
				if (attachmentTable.Rows.Count > 0)
				{
					// The lookup goes by primary key, so a matching key updates that row instead
					// of adding a duplicate, which would throw a ConstraintException.
					dataRow = attachmentTable.Rows.Find(new object[] { listUrl, itemId, attachmentName });
					if (dataRow == null)
					{
						attachmentRow = attachmentTable.NewRow();
						attachmentRow[StringTable.ReadText402()] = listUrl;
						attachmentRow[StringTable.ReadText403()] = attachmentName;
						attachmentRow[StringTable.ReadText187()] = attachmentUrl;
						attachmentRow[StringTable.ReadText404()] = itemId;
						attachmentRow[StringTable.ReadText188()] = itemUrl;
						attachmentRow[StringTable.ReadText189()] = 1;
						attachmentTable.Rows.Add(attachmentRow);
						attachmentTable.AcceptChanges();
					}
					else
					{
						attachmentRow = dataRow;
						// The key columns get back the values they were just found by, so the
						// row's key does not change.
						attachmentRow[StringTable.ReadText403()] = attachmentName;
						attachmentRow[StringTable.ReadText187()] = attachmentUrl;
						attachmentRow[StringTable.ReadText404()] = itemId;
						attachmentRow[StringTable.ReadText188()] = itemUrl;
						attachmentTable.AcceptChanges();
					}
				}
				else
				{
					attachmentRow = attachmentTable.NewRow();
					attachmentRow[StringTable.ReadText402()] = listUrl;
					attachmentRow[StringTable.ReadText403()] = attachmentName;
					attachmentRow[StringTable.ReadText187()] = attachmentUrl;
					attachmentRow[StringTable.ReadText404()] = itemId;
					attachmentRow[StringTable.ReadText188()] = itemUrl;
					attachmentRow[StringTable.ReadText189()] = 1;
					attachmentTable.Rows.Add(attachmentRow);
					attachmentTable.AcceptChanges();
				}
			}
			catch (Exception ex)
			{
				LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText405(), ex.Message);
			}
		}
		
		/// <summary>
		/// Scans rows in order and sets the count only on the first row whose list URL equals
		/// listUrl, compared ordinally and case-sensitively. Other rows for the same list, such as
		/// other items or attachments, keep their counts. When no row matches, nothing changes.
		/// </summary>
		public void UpdateResultRowCount(string listUrl, int count)
		{
			System.Data.DataRow dataRow = null;
			try
			{
				if (attachmentTable.Rows.Count > 0)
				{
					dataRow = attachmentTable.Rows.Cast<DataRow>().FirstOrDefault(row => string.Equals(row[StringTable.ReadText402()] as string, listUrl));
					if (dataRow != null)
					{
						attachmentRow = dataRow;
						attachmentRow[StringTable.ReadText189()] = count;
						attachmentTable.AcceptChanges();
					}
				}
			}
			catch (Exception ex)
			{
				LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText401(), ex.Message);
			}
		}
		
		/// <summary>
		/// Picks one of three paths. When not view-only, the metadata type View uses
		/// ViewColumnOptionType; otherwise a single export runs with no view. When view-only and
		/// the view option is not DoNotExportView, views come from ViewOptionType. In all other
		/// cases a single export runs with no view. The return value is that of the last
		/// ExportListItem call, so an earlier failed view can be hidden by a later success. An
		/// empty view list returns false without exporting.
		/// </summary>
		private bool ExportWithViews(string siteUrl, string listUrl, bool SPListXData, double id, object data, string path)
		{
			var ret = false;
			var viewTypes = new List<ExportView>();
			try
			{
				if (!ExportSettings.ViewOptions.IsViewOnly)
				{
					if (ExportSettings.Metadata.MetadataType == ExportMetadataType.View)
					{
						viewTypes = GetViewsToExport(ExportSettings.ViewOptions.ViewColumnOptionType);
					}
					else
					{
						ret = ExportListItem(siteUrl, listUrl, SPListXData, id, data, null, new ExportItemInfo(path));
					}
				}
				else if (ExportSettings.ViewOptions.IsViewOnly && ExportSettings.ViewOptions.ViewOptionType != ExportViewOption.DoNotExportView)
				{
					viewTypes = GetViewsToExport(ExportSettings.ViewOptions.ViewOptionType);
				}
				else
				{
					ret = ExportListItem(siteUrl, listUrl, SPListXData, id, data, null, new ExportItemInfo(path));
				}
				// Each view gets a fresh item count and a closed writer before and after, so its
				// output does not run into the previous view's. ExportItemInfo gets a 1-based
				// index; three views give 1, 2, 3.
				if (viewTypes.Count > 0)
				{
					int viewIndex = 0;
					foreach (ExportView view in viewTypes)
					{
						exportedItemCount = 0;
						if (exportWriter != null)
						{
							exportWriter.Close();
							exportWriter = null;
						}
						viewIndex = viewIndex + 1;
						ret = ExportListItem(siteUrl, listUrl, SPListXData, id, data, view, new ExportItemInfo(viewIndex, path));
						if (exportWriter != null)
						{
							exportWriter.Close();
							exportWriter = null;
						}
					}
				}
			}
			catch (Exception ex)
			{
				LogProvider.GetInstance().WriteToLog(StringTable.ReadText071(), StringTable.ReadText400(), ex.Message);
			}
			return ret;
		}
		
		/// <summary>
		/// Default returns the list's default view, and all returns every non-hidden view. Selected
		/// returns non-hidden views whose titles match a configured name, ignoring case. A title
		/// matching two configured entries, such as "Tasks" and "tasks", is added twice. Any other
		/// option gives an empty list.
		/// </summary>
		private List<ExportView> GetViewsToExport(ExportViewOption view)
		{
			var selectedBasicView = new List<ExportView>();
			try
			{
				switch (view)
				{
					case ExportViewOption.ExportDefaultView:
						selectedBasicView.Add(sourceList.GetViews().GetDefaultView());
						break;
					case ExportViewOption.ExportAllViews:
						foreach (ExportView listView in sourceList.GetViews())
						{
							if (!listView.IsHidden())
							{
								selectedBasicView.Add(listView);
							}
						}
						break;
					case ExportViewOption.ExportSelectedViews:
					{
						string message = string.Empty;
						List<string> listViewNames = new List<string>();
						foreach (ExportView listView in sourceList.GetViews())
						{
							if (!listView.IsHidden())
							{
								listViewNames.Add(listView.GetTitle());
								foreach (string viewName in ExportSettings.ViewOptions.ViewNames)
								{
									if (string.Equals(listView.GetTitle(), viewName, StringComparison.InvariantCultureIgnoreCase))
									{
										selectedBasicView.Add(listView);
									}
								}
							}
						}
						// Names are compared only against non-hidden view titles, so requesting a
						// hidden view counts it as missing.
						List<string> missingViewNames = ExcludeViewNames(listViewNames, ExportSettings.ViewOptions.ViewNames);
						if (missingViewNames.Count > 0)
						{
							message = StringTable.ReadText396();
							StringBuilder names = new StringBuilder();
							foreach (string missingViewName in missingViewNames)
							{
								// Each name gets the separator appended, but only trailing ','
								// characters are trimmed from the joined result.
								names.Append(string.Concat(missingViewName, StringTable.ReadStringAt2160Len2()));
							}
							message = string.Concat(message, StringTable.ReadNameDelimiter(), names.ToString().TrimEnd(new char[] { ',' }), StringTable.ReadNameDelimiter());
							message += StringTable.ReadText397();
							viewNamesXml = message;
						}
						// This also fires if ViewNamesXml was set from outside before the call,
						// even when no names are missing.
						if (!string.IsNullOrEmpty(viewNamesXml))
						{
							// WriteReportEntry reads these shared report fields, so they must be
							// set before the call. reportItemName keeps whatever value it already
							// had.
							reportListTitle = sourceList.GetTitle();
							reportItemType = 1;
							reportSourceUrl = sourceList.GetUrl();
							reportListUrl = sourceList.GetUrl();
							reportStatus = 1;
							reportMessage = viewNamesXml;
							reportDetail = string.Concat(StringTable.ReadText398(), sourceList.GetUrl(), StringTable.ReadNameDelimiter());
							WriteReportEntry();
							reportMessage = viewNamesXml;
							AddOrUpdateItemRow(reportListUrl, reportItemName, 0d, 0d, 0d, 0d);
							// Clearing the field stops the same missing-view message from being
							// reported again on a later call.
							viewNamesXml = string.Empty;
						}
						break;
					}
				}
			}
			catch (Exception ex)
			{
				LogProvider.GetInstance().WriteToLog(StringTable.ReadText351(), StringTable.ReadText399(), ex.Message);
			}
			return selectedBasicView;
		}
		
		public string ViewNamesXml
		{
			get
			{
				return viewNamesXml;
			}
			set
			{
				viewNamesXml = value;
			}
		}
		
		/// <summary>
		/// Returns the requested names (arrFormElements) that match none of the available names,
		/// trimming both sides and ignoring case. Returned names keep their original spacing, and
		/// duplicate requests stay duplicated. Example: available ["All Items","Calendar"] and
		/// requested [" all items","Tasks"] give ["Tasks"].
		/// </summary>
		private List<string> ExcludeViewNames(List<string> selectedViewName, List<string> arrFormElements)
		{
			var list = new List<string>();
			try
			{
				bool found;
				foreach (string formElement in arrFormElements)
				{
					found = false;
					foreach (string viewName in selectedViewName)
					{
						if (string.Equals(viewName.Trim(), formElement.Trim(), StringComparison.InvariantCultureIgnoreCase))
						{
							found = true;
						}
					}
					if (!found)
					{
						list.Add(formElement);
					}
				}
			}
			catch (Exception ex)
			{
				LogProvider.GetInstance().WriteToLog(StringTable.ReadText351(), StringTable.ReadText395(), ex.Message);
			}
			return list;
		}
		
		/// <summary>
		/// Deletes every character that Path.GetInvalidFileNameChars reports; "Q1: Plan/Final"
		/// becomes "Q1 PlanFinal". Text made only of invalid characters, or a failure, yields an
		/// empty string.
		/// </summary>
		public static string RemoveInvalidFileNameChars(string text)
		{
			string fileName = string.Empty;
			try
			{
				StringBuilder builder = new StringBuilder(text);
				foreach (char invalidChar in Path.GetInvalidFileNameChars())
				{
					builder.Replace(invalidChar.ToString(), "");
				}
				fileName = builder.ToString();
			}
			catch (Exception ex)
			{
				LogProvider.GetInstance().WriteToLog(StringTable.ReadText351(), StringTable.ReadText394(), ex.Message);
			}
			return fileName;
		}
		
		/// <summary>
		/// Groups by role. Distinct role names are gathered in the order first seen, and each
		/// member login is mapped to its roles. Then, for each role, the logins holding it are
		/// joined using two table format strings. Leading ',' on each login list and trailing ';'
		/// on the result are trimmed. Member and RoleDefinitionBindings must already be loaded;
		/// otherwise reading them throws and only a log entry results.
		/// </summary>
		private string BuildRoleSummary(RoleAssignmentCollection roleCollection)
		{
			Dictionary<string, List<string>> dictionary = new Dictionary<string, List<string>>();
			List<string> list = new List<string>();
			string text = string.Empty;
			string text2 = string.Empty;
			try
			{
				try
				{
					List<string> roleNames;
					foreach (RoleAssignment roleAssignment in roleCollection)
					{
						roleNames = new List<string>();
						foreach (RoleDefinition roleDefinition in roleAssignment.RoleDefinitionBindings)
						{
							if (!list.Contains(roleDefinition.Name))
							{
								list.Add(roleDefinition.Name);
							}
							roleNames.Add(roleDefinition.Name);
						}
						// Dictionary.Add throws on a repeated login name. The catch then skips the
						// summary loop, so the method returns an empty string.
						dictionary.Add(roleAssignment.Member.LoginName, roleNames);
					}
					foreach (string roleName in list)
					{
						foreach (KeyValuePair<string, List<string>> entry in dictionary)
						{
							if (entry.Value.Contains(roleName))
							{
								text = string.Format(StringTable.ReadText384(), text, entry.Key);
							}
						}
						// text collects the logins for one role only and is cleared before the
						// next role.
						text2 = string.Format(StringTable.ReadText385(), text2, roleName, text.TrimStart(new char[] { ',' }));
						text = string.Empty;
					}
				}
				catch (Exception exception)
				{
					LogProvider.GetInstance().WriteToLog(StringTable.ReadText351(), StringTable.ReadText383(), exception.Message);
				}
			}
			finally
			{
				dictionary.Clear();
				list.Clear();
			}
			return text2.TrimEnd(new char[] {
						';'});
		}
		
		/// <summary>
		/// Builds one formatted entry per assignment from the member login and its role names,
		/// trimming trailing ',' from the role list and the final trailing ';'. If the first marker
		/// is present, the login is cut to the text one character after the first index of the
		/// second marker. If that marker is absent, IndexOf returns -1 and Substring(0) keeps the
		/// whole string. A failure partway returns the entries built so far.
		/// </summary>
		private string BuildRoleAssignmentText(RoleAssignmentCollection roleCollection)
		{
			StringBuilder stringBuilder = new StringBuilder();
			try
			{
				string empty;
				foreach (RoleAssignment roleAssignmenti in roleCollection)
				{
					empty = string.Format(StringTable.ReadText380(), roleAssignmenti.Member.LoginName);
					if (empty.Contains(StringTable.ReadText115()))
					{
						empty = empty.Substring(empty.IndexOf(StringTable.ReadText116()) + 1);
					}
					string text2 = string.Empty;
					foreach (RoleDefinition roleDefinitionj in roleAssignmenti.RoleDefinitionBindings)
					{
						text2 = string.Format(StringTable.ReadText381(), text2, roleDefinitionj.Name);
					}
					stringBuilder.AppendFormat(StringTable.ReadText382(), empty, text2.TrimEnd(new char[] {
								','}));
				} //end of for each RoleAssignment RoleAssignmenti
			}
			catch (Exception exception)
			{
				LogProvider.GetInstance().WriteToLog(StringTable.ReadText351(), StringTable.ReadText383(), exception.Message);
			}
			return stringBuilder.ToString().TrimEnd(new char[] {
						';'});
		}
		
		/// <summary>
		/// Loads the group's LoginName and Users in a single ExecuteQuery round trip before writing
		/// anything, so a failed query leaves the writer untouched. On success it writes an outer
		/// element with two attributes and a nested element holding one child per user login. On
		/// any failure the member's login name goes into noSharePointGroupAccess.
		/// </summary>
		private void WriteSharePointGroupMembers(XmlTextWriter writer, RoleAssignment roles, ClientContext clientContext, GroupCollection groupCollection)
		{
			try
			{
				Group id = groupCollection.GetById(roles.Member.Id);
				clientContext.Load(id, group => group.LoginName, group => group.Users);
				clientContext.ExecuteQuery();
				writer.WriteStartElement(StringTable.ReadText346());
				writer.WriteAttributeString(StringTable.ReadStringAt364Len8(), id.LoginName);
				writer.WriteAttributeString(StringTable.ReadText347(), StringTable.ReadText355());
				writer.WriteStartElement(StringTable.ReadText349());
				foreach (User user in id.Users)
				{
					writer.WriteElementString(StringTable.ReadText350(), user.LoginName);
				} //end of foreach User user
				writer.WriteEndElement();
				writer.WriteEndElement();
			}
			catch (Exception ex)
			{
				noSharePointGroupAccess.Add(roles.Member.LoginName);
				LogProvider.GetInstance().WriteToLog(StringTable.ReadText351(), StringTable.ReadText356(), string.Concat(ex.Message, StringTable.ReadText357(), roles.Member.LoginName));
			}
		}
		
		/// <summary>
		/// Looks up an Active Directory group by the full loginName as its SamAccountName and
		/// writes its member names as XML. For an account-separator form, the domain key is the
		/// part before '\'. For the other table-marker form, it is the part after '@'; otherwise it
		/// is the whole login. Groups with local scope are skipped without being recorded.
		/// </summary>
		private void WriteAdGroupMembers(XmlTextWriter writer, string loginName)
		{
			string adprofileUserName = string.Empty;
			bool UserHasPermision = false;
			PrincipalContext value = null;
			string domainName = string.Empty;
			try
			{
				try
				{
					if (loginName.Contains(StringTable.ReadAccountSeparator()))
					{
						string[] array2 = loginName.Split(new char[] {
									'\\'});
						domainName = array2[0];
					}
					else if (loginName.Contains(StringTable.ReadText216()))
					{
						string[] array3 = loginName.Split(new char[] {
									'@'});
						domainName = array3[1];
					}
					else
					{
						domainName = loginName;
					}
					// With no reporting information, nothing is queried and the login is recorded
					// as inaccessible.
					if (reportingInformations != null)
					{
						List<ADCredentialsInformaitons> credentials = (from x in reportingInformations.ActiveDirectoryCredential.Cast<ADCredentialsInformaitons>()
						where x.ADGroupName == domainName
						select x).ToList<ADCredentialsInformaitons>();
						if (credentials.Count > 0)
						{
							// Credential entries are tried in order. The loop breaks after the
							// first one that writes the group, and a group not found under an
							// entry records the login and moves on.
							foreach (ADCredentialsInformaitons current in credentials)
							{
								try
								{
									NetworkCredential networkCredential = (NetworkCredential)CredentialProvider.GetCredential(current.ProfileName);
									// The profile name reduced to its part after '\' is used as
									// the directory user name, and the password comes from the
									// stored credential.
									if (current.ProfileName.Contains(StringTable.ReadAccountSeparator()))
									{
										adprofileUserName = current.ProfileName.Split(new char[] {
													'\\'})[1];
									}
									else
									{
										adprofileUserName = current.ProfileName;
									}
									if (!UserHasPermision)
									{
										if (current.SSLValue)
										{
											value = new PrincipalContext(ContextType.Domain, current.ServerName, null, ContextOptions.SecureSocketLayer, adprofileUserName, networkCredential.Password);
										}
										else
										{
											value = new PrincipalContext(ContextType.Domain, current.ServerName, adprofileUserName, networkCredential.Password);
										}
										GroupPrincipal byIdentity = GroupPrincipal.FindByIdentity(value, IdentityType.SamAccountName, loginName);
										if (byIdentity != null)
										{
											if (!byIdentity.GroupScope.HasValue || byIdentity.GroupScope.Value != GroupScope.Local)
											{
												PrincipalSearchResult<System.DirectoryServices.AccountManagement.Principal> members = byIdentity.GetMembers();
												IEnumerable<string> memberNames = from memberPrincipal in members.Cast<System.DirectoryServices.AccountManagement.Principal>()
												select memberPrincipal.Name;
												// memberNames is a lazy query, so members are read
												// during the foreach, after the elements are opened.
												// The flag is set first so the catch can close both
												// open elements if that enumeration throws.
												UserHasPermision = true;
												writer.WriteStartElement(StringTable.ReadText346());
												writer.WriteAttributeString(StringTable.ReadStringAt364Len8(), loginName);
												writer.WriteAttributeString(StringTable.ReadText347(), StringTable.ReadText348());
												writer.WriteStartElement(StringTable.ReadText349());
												foreach (string current2 in memberNames)
												{
													writer.WriteElementString(StringTable.ReadText350(), current2);
												}
												writer.WriteEndElement();
												writer.WriteEndElement();
												break;
											}
										}
										else
										{
											noActiveDirectoryAccess.Add(loginName);
										}
									}
								}
								catch (Exception exception)
								{
									if (UserHasPermision)
									{
										writer.WriteEndElement();
										writer.WriteEndElement();
									}
									// Resetting the flag lets the next credential entry try again.
									UserHasPermision = false;
									LogProvider.GetInstance().WriteToLog(StringTable.ReadText351(), StringTable.ReadText352(), exception.Message);
								}
							}
						}
						else
						{
							try
							{
								// With no matching credential entries, the lookup uses a default
								// domain context, which binds to the machine's domain with the
								// current process identity.
								PrincipalContext value2 = value = new PrincipalContext(ContextType.Domain);
								try
								{
									GroupPrincipal byIdentity = GroupPrincipal.FindByIdentity(value, IdentityType.SamAccountName, loginName);
									if (byIdentity != null)
									{
										if (!byIdentity.GroupScope.HasValue || byIdentity.GroupScope.Value != GroupScope.Local)
										{
											PrincipalSearchResult<System.DirectoryServices.AccountManagement.Principal> members = byIdentity.GetMembers();
											IEnumerable<string> memberNames = from memberPrincipal in members.Cast<System.DirectoryServices.AccountManagement.Principal>()
											select memberPrincipal.Name;
											UserHasPermision = true;
											writer.WriteStartElement(StringTable.ReadText346());
											writer.WriteAttributeString(StringTable.ReadStringAt364Len8(), loginName);
											writer.WriteAttributeString(StringTable.ReadText347(), StringTable.ReadText348());
											writer.WriteStartElement(StringTable.ReadText349());
											foreach (string current2 in memberNames)
											{
												writer.WriteElementString(StringTable.ReadText350(), current2);
											}
											writer.WriteEndElement();
											writer.WriteEndElement();
										}
									}
									else
									{
										noActiveDirectoryAccess.Add(loginName);
									}
								} //end of try-block
								finally
								{
									if (value2 != null)
									{
										value2.Dispose();
									}
								}
							}
							catch (Exception exception)
							{
								if (UserHasPermision)
								{
									writer.WriteEndElement();
									writer.WriteEndElement();
								}
								UserHasPermision = false;
								noActiveDirectoryAccess.Add(loginName);
								LogProvider.GetInstance().WriteToLog(StringTable.ReadText351(), StringTable.ReadText352(), exception.Message);
							}
						}
					}
					else
					{
						noActiveDirectoryAccess.Add(loginName);
					}
				} //end of try-block
				catch (Exception ex)
				{
					LogProvider.GetInstance().WriteToLog(StringTable.ReadText351(), StringTable.ReadText352(), ex.Message);
				}
			}
			finally
			{
				if (value != null)
				{
					value.Dispose();
				}
			}
		}
		
		/// <summary>
		/// Both flags start true. On SharePoint 2010 or later with item properties, each flag is
		/// true only if its stored count parses to more than zero: "3" and "0" give attachments
		/// true and versions false. Unparsable counts count as zero. A missing property key throws
		/// on ToString, and the catch then sets both flags back to true.
		/// </summary>
		private void ReadItemExportFlags(RemoteSiteModel.ExportItemInfo sitehierarchyitem, ref bool exportattach, ref bool Exportversion)
		{
			try
			{
				exportattach = true;
				Exportversion = true;
				// A null sourceContext skips both branches, so both flags stay true.
				if (sourceContext != null && sourceContext.GetSiteInfo().GetVersionFamily() >= SPVersionFamily.SharePoint2010)
				{
					if (sitehierarchyitem != null && sitehierarchyitem.GetProperties() != null)
					{
						Hashtable properties = sitehierarchyitem.GetProperties();
						int attachmentCount = 0;
						int versionCount = 0;
						if (!int.TryParse(properties[StringTable.ReadText341()].ToString(), out attachmentCount))
						{
							attachmentCount = 0;
						}
						if (!int.TryParse(properties[StringTable.ReadText342()].ToString(), out versionCount))
						{
							versionCount = 0;
						}
						Exportversion = versionCount > 0;
						exportattach = attachmentCount > 0;
						LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText320(), new object[] {
							sitehierarchyitem.GetUrl(), StringTable.ReadText343(), Exportversion, StringTable.ReadText344(), exportattach});
					}
				}
				else if (sourceContext != null && sourceContext.GetSiteInfo().GetVersionFamily() == SPVersionFamily.SharePoint2007 && sourceList.GetBaseTemplate() == 108)
				{
					Exportversion = false;
				}
			}
			catch (Exception ex)
			{
				exportattach = true;
				Exportversion = true;
				LogProvider.GetInstance().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText345(), ex.Message);
			}
		}
	}
}

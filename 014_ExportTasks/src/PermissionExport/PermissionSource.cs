/*
 * Reads the permissions of an exported list or item from SharePoint and writes them out as text or
 * as group membership. The constructor checks the client's version family and picks one of two
 * readers. Legacy loads a single site group through a CSOM ClientContext. Modern reads XML
 * documents from URLs built from StringTable format strings. GetDescriptionAsync must call
 * InitializeAsync before the read, because it sets siteTitle, and the readers use siteTitle in
 * their log calls. Each reader catches its own exceptions and logs them instead of throwing, so a
 * failure ends up as empty or partial output.
 */
using App.Resources;
using ExportTasks;
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Xml;
using System.Xml.XPath;
using Pelvera.SharePoint.Core;
using Pelvera.SPListX.HyperExport.Permissions;
using Group = Pelvera.SPListX.HyperExport.Permissions.Group;
using SiteGroup = Microsoft.SharePoint.Client.Group;

namespace PermissionExport
{
	internal partial class PermissionSource : PermissionExport.SourceBase
	{
		/// <summary>
		/// Exactly F2013 gets LegacySource and any later family gets ModernSource. The early return
		/// skips the second version comparison.
		/// </summary>
		internal PermissionSource(ExportApi.ExportFile context, string siteUrl)
			: base(siteUrl)
		{
			client = context.GetClient();
			if (client.GetVersionFamily() == SPVersionFamily.F2013)
			{
				source = new LegacySource(context, siteUrl);
				return;
			}
			if (client.GetVersionFamily() > SPVersionFamily.F2013)
			{
				source = new ModernSource(context, siteUrl);
			}
		}

		/// <summary>
		/// Any exception from initializing or reading is logged and turned into an empty string.
		/// This method therefore never throws, and its callers cannot tell a failure apart from
		/// having no permissions.
		/// </summary>
		internal override async Task<string> GetDescriptionAsync()
		{
			string text;
			try
			{
				await source.InitializeAsync();
				text = await source.ReadPermissionTextAsync();
			}
			catch (Exception ex)
			{
				Diagnostics2.DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.DecodeAt12318Len38(), StringTable.DecodeAt15794Len38(), ex.Message);
				text = string.Empty;
			}
			return text;
		}

		/// <summary>
		/// Wraps a new, empty dictionary in a completed task, so awaiting it always gives zero
		/// entries.
		/// </summary>
		internal override async Task<Dictionary<string, Dictionary<string, string>>> GetPermissionsAsync()
		{
			return await Task.FromResult(new Dictionary<string, Dictionary<string, string>>());
		}

		private abstract partial class SourceBase
		{
			/// <summary>
			/// siteTitle starts as an empty string, so log calls made before InitializeAsync still
			/// get a non-null title.
			/// </summary>
			internal SourceBase(ExportApi.ExportFile context, string siteUrl)
			{
				siteTitle = string.Empty;
				siteContext = context;
				this.siteUrl = siteUrl;
				xmlClient = context.GetClient();
			}

			/// <summary>
			/// Picks the title by scope. Item scope uses the item's title, or empty if the item or
			/// its title is null. Document libraries use the async GetTitleAsync, and other lists
			/// use the synchronous GetTitle.
			/// </summary>
			internal async Task InitializeAsync()
			{
				if (siteContext.IsItemScope())
				{
					ExportApi.ExportItem exportItem = await siteContext.GetItemAsync();
					siteTitle = exportItem?.GetTitle() ?? string.Empty;
				}
				else if (siteContext.GetList().GetBaseType() == SPBaseType.DocumentLibrary)
				{
					// This local shadows the field, which is why the next line must write through
					// this.siteTitle.
					string siteTitle = await siteContext.GetTitleAsync();
					this.siteTitle = siteTitle;
				}
				else
				{
					siteTitle = siteContext.GetTitle();
				}
			}
		}

		private class LegacySource : SourceBase
		{
			internal LegacySource(ExportApi.ExportFile context, string siteUrl)
				: base(context, siteUrl)
			{
			}

			/// <summary>
			/// Opens a CSOM context on the list's web and loads the group siteContext.GroupId. It
			/// builds a Group from it and appends that Group to
			/// siteContext.Membership.GroupCollection. The using block disposes the context even
			/// when an exception is thrown.
			/// </summary>
			internal override async Task<string> ReadPermissionTextAsync()
			{
				List<string> list = new List<string>();
				try
				{
					using (ClientContext clientContext = xmlClient.CreateClientContext(siteContext.GetList().GetWeb().GetUrl()))
					{
						SiteGroup siteGroup = clientContext.Web.SiteGroups.GetById(siteContext.GroupId);
						// Only Id, LoginName and OwnerTitle are requested. In CSOM, reading any
						// other property of siteGroup after ExecuteQueryAsync throws because it
						// was never loaded.
						clientContext.Load(siteGroup, (SiteGroup g) => g.Id, (SiteGroup g) => g.LoginName, (SiteGroup g) => g.OwnerTitle);
						await clientContext.ExecuteQueryAsync();
						if (siteGroup != null)
						{
							Group group = new Group();
							group.OwnerTitle = siteGroup.OwnerTitle;
							group.Name = siteGroup.LoginName;
							group.ID = siteGroup.Id.ToString();
							// These are two separate checks. If PrincipalType matches neither key,
							// Type stays unset. If it matched both, the second assignment would
							// win.
							if (siteContext.PrincipalType == StringTable.ReadText027())
							{
								group.Type = StringTable.ReadText028();
							}
							if (siteContext.PrincipalType == StringTable.GroupTypeKey())
							{
								group.Type = StringTable.GroupTypeLabel();
							}
							// Members are loaded before the Add below. If loading them throws, the
							// group is never added to the collection.
							await xmlClient.LoadGroupMembersAsync(siteContext.GetList().GetWeb().GetUrl(), group);
							siteContext.Membership.GroupCollection.Add(group);
						}
					}
				}
				catch (Exception ex)
				{
					// This handler logs siteUrl, while the other handlers log siteTitle. Nothing
					// is rethrown.
					Diagnostics2.DiagnosticLogger.GetInstance().WriteError(Guid.Empty, siteUrl, StringTable.LegacyLogSource(), StringTable.LegacyGroupError(), ex.Message);
				}
				// The list is joined with the literal "#$?" delimiter. An empty list gives an
				// empty string.
				return string.Join("#$?", list);
			}

			/// <summary>
			/// Does the same as ReadPermissionTextAsync, but takes the group id, principal type and
			/// target membership as arguments. It loads members through this class's own
			/// LoadMembersAsync.
			/// </summary>
			internal async Task AddGroupAsync(int groupId, string principalType, MembershipInformation membership)
			{
				try
				{
					using (ClientContext clientContext = xmlClient.CreateClientContext(siteContext.GetList().GetWeb().GetUrl()))
					{
						SiteGroup siteGroup = clientContext.Web.SiteGroups.GetById(groupId);
						clientContext.Load(siteGroup, (SiteGroup g) => g.Id, (SiteGroup g) => g.LoginName, (SiteGroup g) => g.OwnerTitle);
						await clientContext.ExecuteQueryAsync();
						if (siteGroup != null)
						{
							Group group = new Group();
							group.OwnerTitle = siteGroup.OwnerTitle;
							group.Name = siteGroup.LoginName;
							group.ID = siteGroup.Id.ToString();
							if (principalType == StringTable.ReadText027())
							{
								group.Type = StringTable.ReadText028();
							}
							if (principalType == StringTable.GroupTypeKey())
							{
								group.Type = StringTable.GroupTypeLabel();
							}
							await LoadMembersAsync(siteContext.GetList().GetWeb().GetUrl(), group);
							membership.GroupCollection.Add(group);
						}
					}
				}
				catch (Exception ex)
				{
					Diagnostics2.DiagnosticLogger.GetInstance().WriteError(Guid.Empty, siteTitle, StringTable.LegacyLogSource(), StringTable.LegacyGroupError(), ex.Message);
				}
			}

			/// <summary>
			/// Fetches the group again by group.ID and overwrites ID, Name and OwnerTitle.
			/// Convert.ToInt32 throws on a non-numeric ID, and that exception is logged here. The
			/// context is always opened on the list's web.
			/// </summary>
			internal async Task LoadMembersAsync(string webUrl, Group group)
			{
				try
				{
					using (ClientContext clientContext = xmlClient.CreateClientContext(siteContext.GetList().GetWeb().GetUrl()))
					{
						SiteGroup siteGroup = clientContext.Web.SiteGroups.GetById(Convert.ToInt32(group.ID));
						clientContext.Load(siteGroup, (SiteGroup g) => g.Id, (SiteGroup g) => g.LoginName, (SiteGroup g) => g.OwnerTitle);
						await clientContext.ExecuteQueryAsync();
						if (siteGroup != null)
						{
							string loginName = siteGroup.LoginName;
							group.ID = siteGroup.Id.ToString();
							group.Name = loginName;
							group.OwnerTitle = siteGroup.OwnerTitle;
							// Keeps only what follows the last ReadText020. The +1 skips exactly
							// one character, so the whole separator is removed only if it is one
							// character long.
							if (group.Name.Contains(StringTable.ReadText020()))
							{
								group.Name = group.Name.Substring(group.Name.LastIndexOf(StringTable.ReadText020()) + 1);
							}
						}
					}
				}
				catch (Exception ex)
				{
					Diagnostics2.DiagnosticLogger.GetInstance().WriteError(Guid.Empty, siteTitle, StringTable.LogSource(), StringTable.LegacyMemberError(), ex.Message);
				}
			}
		}

		private class ModernSource : SourceBase
		{
			internal ModernSource(ExportApi.ExportFile context, string siteUrl)
				: base(context, siteUrl)
			{
			}

			/// <summary>
			/// For each role assignment of the item, this reads the principal id, fetches that
			/// principal's member document to get a name, and fetches its role bindings. It then
			/// appends one line to result. Each line starts with Environment.NewLine, so a
			/// non-empty result begins with a newline.
			/// </summary>
			internal override async Task<string> ReadPermissionTextAsync()
			{
				string result = string.Empty;
				try
				{
					XPathDocument xPathDocument = await xmlClient.GetXmlAsync(string.Format(StringTable.RoleAssignmentsUrlFormat(), siteContext.GetList().GetWeb().GetUrl(), siteContext.GetList().GetId().ToString(), siteContext.GetItemId()));
					XPathNodeIterator xPathNodeIterator = xPathDocument.CreateNavigator().Select(StringTable.ReadText016(), ExportApi.ExportHooks.DefaultNamespaces);
					string principalName = string.Empty;
					string roles = string.Empty;
					while (xPathNodeIterator.MoveNext())
					{
						XPathNavigator xPathNavigator = xPathNodeIterator.Current;
						// This lookup is outside the inner try. A missing or non-numeric id throws
						// to the outer handler, which ends the whole loop and returns only the
						// lines built so far.
						int num = xPathNavigator.SelectSingleNode(StringTable.PrincipalIdPath(), ExportApi.ExportHooks.DefaultNamespaces).ValueAsInt;
						// If GetXmlAsync returns null, the navigator is null and both name lookups
						// below give null.
						XPathNavigator xPathNavigator2 = (await xmlClient.GetXmlAsync(string.Format(StringTable.MemberUrlFormat(), siteContext.GetList().GetWeb().GetUrl(), siteContext.GetList().GetId().ToString(), siteContext.GetItemId(), num)))?.CreateNavigator();
						string value = xPathNavigator2?.SelectSingleNode(StringTable.LoginNamePath(), ExportApi.ExportHooks.DefaultNamespaces)?.Value;
						string value2 = xPathNavigator2?.SelectSingleNode(StringTable.TitlePath(), ExportApi.ExportHooks.DefaultNamespaces)?.Value;
						XPathNavigator xPathNavigator3 = xPathNavigator2;
						string value3;
						// Unlike the two lookups above, this one does not check the
						// SelectSingleNode result for null. A member document without a
						// principal-type node throws to the outer handler and stops the loop.
						if (xPathNavigator3 == null)
						{
							value3 = null;
						}
						else
						{
							value3 = xPathNavigator3.SelectSingleNode(StringTable.PrincipalTypePath(), ExportApi.ExportHooks.DefaultNamespaces).Value;
						}
						string principalType = value3;
						// Groups are named by their Title, and every other principal type by its
						// login name.
						if (principalType == StringTable.GroupTypeKey())
						{
							principalName = value2;
						}
						else
						{
							principalName = value;
						}
						// When the member document or its name node is missing (e.g. a deleted
						// principal), principalName is null and this role assignment is skipped,
						// so the remaining ones are still read.
						if (principalName == null)
						{
							continue;
						}
						// Keeps only the part after the last separator, so a claims-style login
						// yields the bare account name; if the separator is absent the name is
						// used unchanged.
						if (principalName.Contains(StringTable.ReadText020()))
						{
							principalName = principalName.Substring(principalName.LastIndexOf(StringTable.ReadText020()) + 1);
						}
						// Reset for each assignment so that one principal's roles never carry over
						// to the next.
						roles = string.Empty;
						try
						{
							XPathDocument xPathDocument2 = await xmlClient.GetXmlAsync(string.Format(StringTable.RoleBindingsUrlFormat(), siteContext.GetList().GetWeb().GetUrl(), siteContext.GetList().GetId().ToString(), siteContext.GetItemId(), num));
							if (xPathDocument2 != null)
							{
								foreach (XPathNavigator item in xPathDocument2.CreateNavigator().Select(StringTable.ReadText016(), ExportApi.ExportHooks.DefaultNamespaces))
								{
									string value4 = item.SelectSingleNode(StringTable.RoleNamePath(), ExportApi.ExportHooks.DefaultNamespaces).Value;
									// TrimEnd removes every trailing ',' character. A bindings
									// document with no matching nodes leaves roles empty, but a
									// line is still written for the principal.
									roles = roles + value4 + StringTable.RoleSeparator();
								}
								roles = roles.TrimEnd(',');
								// UserRoleFormat sets the order: name, separator, roles when true,
								// or roles, separator, name when false. Either way the line ends
								// with EntryTerminator.
								if (SharePointListExporter.TaskSettings.PermissionOptions.UserRoleFormat)
								{
									result = result + Environment.NewLine + principalName + StringTable.EntrySeparator() + roles + StringTable.EntryTerminator();
								}
								else
								{
									result = result + Environment.NewLine + roles + StringTable.EntrySeparator() + principalName + StringTable.EntryTerminator();
								}
							}
						}
						catch (Exception ex2)
						{
							// A failed bindings fetch for one principal is logged and adds no
							// line. The loop then goes on to the next assignment.
							Diagnostics2.DiagnosticLogger.GetInstance().WriteError(Guid.Empty, siteTitle, StringTable.LogSource(), StringTable.PermissionReadError(), ex2.Message);
						}
					}
				}
				catch (Exception ex3)
				{
					Diagnostics2.DiagnosticLogger.GetInstance().WriteError(Guid.Empty, siteTitle, StringTable.LogSource(), StringTable.PermissionReadError(), ex3.Message);
				}
				return result;
			}

			/// <summary>
			/// Fetches the group list from siteContext.GetWeb(), not from the list's web, and
			/// builds a Group for each node. A missing node throws to the outer handler, which
			/// skips the rest. Groups already added stay in membership.
			/// </summary>
			internal async Task AddGroupsAsync(int groupId, string principalType, MembershipInformation membership)
			{
				try
				{
					XPathDocument xPathDocument = await xmlClient.GetXmlAsync(string.Format(StringTable.ReadText025(), siteContext.GetWeb().GetUrl(), groupId));
					if (xPathDocument != null)
					{
						foreach (XPathNavigator item in xPathDocument.CreateNavigator().Select(StringTable.ReadText016(), ExportApi.ExportHooks.DefaultNamespaces))
						{
							Group group = new Group();
							string name = item.SelectSingleNode(StringTable.ReadText019(), ExportApi.ExportHooks.DefaultNamespaces).Value;
							group.Name = name;
							string iD = item.SelectSingleNode(StringTable.ReadText017(), ExportApi.ExportHooks.DefaultNamespaces).Value;
							group.ID = iD;
							string ownerTitle = item.SelectSingleNode(StringTable.ReadText026(), ExportApi.ExportHooks.DefaultNamespaces).Value;
							group.OwnerTitle = ownerTitle;
							if (principalType == StringTable.ReadText027())
							{
								group.Type = StringTable.ReadText028();
							}
							if (principalType == StringTable.GroupTypeKey())
							{
								group.Type = StringTable.GroupTypeLabel();
							}
							// Members are filled in before the group is added, so the collection
							// only ever receives groups whose member load has run.
							await LoadMembersAsync(siteContext.GetList().GetWeb().GetUrl(), group);
							membership.GroupCollection.Add(group);
						}
					}
				}
				catch (Exception ex)
				{
					Diagnostics2.DiagnosticLogger.GetInstance().WriteError(Guid.Empty, siteTitle, StringTable.LogSource(), StringTable.GroupReadError(), ex.Message);
				}
			}

			/// <summary>
			/// Reads the members of group.ID from webUrl. A null document returns with no members
			/// added. Each member has its own try, so one malformed entry is logged and skipped
			/// while the others are still added.
			/// </summary>
			internal async Task LoadMembersAsync(string webUrl, Group group)
			{
				try
				{
					string memberName = string.Empty;
					XPathDocument xPathDocument = await xmlClient.GetXmlAsync(string.Format(StringTable.ReadText015(), webUrl, group.ID));
					if (xPathDocument == null)
					{
						return;
					}
					foreach (XPathNavigator item in xPathDocument.CreateNavigator().Select(StringTable.ReadText016(), ExportApi.ExportHooks.DefaultNamespaces))
					{
						try
						{
							// Id comes from ReadText017 and must parse as an int. Title comes from
							// ReadText018, and the name from ReadText019 after trimming at the
							// last ReadText020, as for group names.
							int num = item.SelectSingleNode(StringTable.ReadText017(), ExportApi.ExportHooks.DefaultNamespaces).ValueAsInt;
							string value = item.SelectSingleNode(StringTable.ReadText018(), ExportApi.ExportHooks.DefaultNamespaces).Value;
							string value2 = item.SelectSingleNode(StringTable.ReadText019(), ExportApi.ExportHooks.DefaultNamespaces).Value;
							if (value2.Contains(StringTable.ReadText020()))
							{
								memberName = value2.Substring(value2.LastIndexOf(StringTable.ReadText020()) + 1);
							}
							else
							{
								memberName = value2;
							}
							group.MemberCollection.Add(new Member
							{
								Name = memberName,
								Id = num,
								Title = value
							});
						}
						catch (Exception ex2)
						{
							Diagnostics2.DiagnosticLogger.GetInstance().WriteError(Guid.Empty, siteTitle, StringTable.LogSource(), StringTable.MemberReadError(), StringTable.ReadText023(), ex2.Message);
						}
					}
				}
				catch (Exception ex3)
				{
					// This outer handler catches only failures outside the per-member try, such as
					// fetching or selecting the document. Members added before such a failure stay
					// in the group.
					Diagnostics2.DiagnosticLogger.GetInstance().WriteError(Guid.Empty, siteTitle, StringTable.LogSource(), StringTable.MembersReadError(), ex3.Message);
				}
			}
		}
	}
}

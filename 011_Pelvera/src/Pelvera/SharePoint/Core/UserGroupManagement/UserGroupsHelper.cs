using System;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml;
using Pelvera.SharePoint.Core.Extensions;

namespace Pelvera.SharePoint.Core.UserGroupManagement
{
	/// <summary>Defines extension methods on the UserGroup class from SPS-2010 and SPS-2013.</summary>
	public static class UserGroupsHelper
	{
		/// <summary>Asynchronously gets the SitePermission object XML from the XML returned by the GetRolesAndPermissionsForSite web service method.</summary>
		/// <param name="service">The UserGroup instance that defines the GetRolesAndPermissionsForSite web service method.</param>
		/// <returns>The task whose awaited value is SitePermission object XML from the XML returned by the
		/// GetRolesAndPermissionsForSite web service method .</returns>
		public async static Task<XmlNode> GetSitePermissionLevel(this UserGroup service)
		{
			var tcs = SoapExtension.CreateSource<XmlNode>();
			GetRolesAndPermissionsForSiteCompletedEventHandler handler = null;
			// The handler is declared as null first and assigned here so the delegate can capture
			// its own variable and later unsubscribe itself. A single declaration with the
			// delegate would not compile.
			handler = async delegate(object sender, GetRolesAndPermissionsForSiteCompletedEventArgs e) 
         { 
            // e.Result is passed as a lambda because reading Result on completed event args throws
            // when the call failed or was cancelled, so it is read only if TransferCompletion
            // invokes it. The second lambda detaches this handler, and the third reissues the
            // call.
            await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, () => service.GetRolesAndPermissionsForSiteCompleted -= handler, () => 
            { 
               // The service is reconfigured before the call is reissued, so the retried request
               // carries whatever Configurator.Configure applies.
               service.Configurator.Configure(service); 
               // The retry passes the same tcs as user state, so its completion returns to this
               // handler and settles the task the caller is already awaiting.
               service.GetRolesAndPermissionsForSiteAsync(tcs); 
            } ); 
         }; 

         try 
         { 
            // The handler is attached before the call starts so that a completion cannot be raised
            // before anyone is listening.
            service.GetRolesAndPermissionsForSiteCompleted += handler; 
            // tcs doubles as the user state; the event-based pattern hands it back as e.UserState,
            // which lets this call's completion be told apart from others raised on the same
            // service instance.
            service.GetRolesAndPermissionsForSiteAsync(tcs); 
         } 
         catch (Exception) 
         { 
            // A refresh is attempted even though the start failure is still rethrown below; only a
            // refresh that returns false is logged, and only as a warning.
            if (await SoapExtension.RefreshContextAsync(service.Configurator) == false) 
               Logger.GetLogger().WriteWarning(Guid.Empty, "UserGroupsHelper", "GetSitePermissionLevel"); 
            // The handler is removed so a later completion on this service does not run it against
            // a task that is already cancelled.
            service.GetRolesAndPermissionsForSiteCompleted -= handler; 
            // TrySetCanceled does not throw if the task was already settled. The caller still sees
            // the rethrown exception rather than the cancellation.
            tcs.TrySetCanceled(); 
            // A bare throw keeps the original stack trace.
            throw; 
         }

		   // The task is completed only through the handler, so this await does not finish until a
		   // completion event arrives for this call.
		   return await tcs.Task;
		}
		/// <summary>Gets the user collection for the web from the XML returned by the
		/// GetUserCollectionFromWeb web service method, asynchronously.</summary>
		/// <param name="service">The UserGroup instance that defines the GetUserCollectionFromWeb web service method.</param>
		/// <returns>The task whose awaited value is User object collection for the web from the XML returned
		/// by the GetUserCollectionFromWeb web service method.</returns>
		public async static Task<XmlNode> GetUserCollectionFromWebFor2007(this UserGroup service)
		{
			var tcs = SoapExtension.CreateSource<XmlNode>();

			GetUserCollectionFromWebCompletedEventHandler handler = null;
			handler = async delegate(object sender, GetUserCollectionFromWebCompletedEventArgs e) 
         { 
            // Same pattern as GetSitePermissionLevel: Result is read lazily, the handler detaches
            // itself, and a retry reconfigures the service and reissues the call with the same
            // tcs.
            await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, () => service.GetUserCollectionFromWebCompleted -= handler, () => 
            { 
               service.Configurator.Configure(service); 
               service.GetUserCollectionFromWebAsync(tcs); 
            } ); 
         }; 

         try 
         { 
            // Subscribe before starting, for the same reason as in GetSitePermissionLevel.
            service.GetUserCollectionFromWebCompleted += handler; 
            service.GetUserCollectionFromWebAsync(tcs); 
         } 
         catch (Exception) 
         { 
            // On a start failure the context is refreshed, the handler is detached, the task is
            // cancelled and the exception is rethrown, in that order.
            if (await SoapExtension.RefreshContextAsync(service.Configurator) == false) 
               Logger.GetLogger().WriteWarning(Guid.Empty, "UserGroupsHelper", "GetUserCollectionFromWebFor2007"); 
            service.GetUserCollectionFromWebCompleted -= handler; 
            tcs.TrySetCanceled(); 
            throw; 
         }

		   return await tcs.Task;
		}
		/// <summary>Gets the group collection for the web from the XML returned by the GetGroupCollectionFromWeb web
		/// service method, asynchronously.</summary>
		/// <param name="service">The UserGroup instance that defines the GetGroupCollectionFromWeb web service
		/// method.</param>
		/// <returns>The task whose awaited value is the Group object collection for the web from the XML
		/// returned by GetGroupCollectionFromWeb.</returns>
		public async static Task<XmlNode> GetGroupCollectionFromWebFor2007(this UserGroup service)
		{
			var tcs = SoapExtension.CreateSource<XmlNode>();

			GetGroupCollectionFromWebCompletedEventHandler handler = null;
			handler = async delegate(object sender, GetGroupCollectionFromWebCompletedEventArgs e) 
         { 
            // Same completion and retry pattern as GetSitePermissionLevel, applied to
            // GetGroupCollectionFromWeb.
            await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, () => service.GetGroupCollectionFromWebCompleted -= handler, () => 
            { 
               service.Configurator.Configure(service); 
               service.GetGroupCollectionFromWebAsync(tcs); 
            } ); 
         }; 

         try 
         { 
            service.GetGroupCollectionFromWebCompleted += handler; 
            service.GetGroupCollectionFromWebAsync(tcs); 
         } 
         catch (Exception) 
         { 
            // Start failures are handled as in the methods above: refresh, detach, cancel,
            // rethrow.
            if (await SoapExtension.RefreshContextAsync(service.Configurator) == false) 
               Logger.GetLogger().WriteWarning(Guid.Empty, "UserGroupsHelper", "GetGroupCollectionFromWebFor2007"); 
            service.GetGroupCollectionFromWebCompleted -= handler; 
            tcs.TrySetCanceled(); 
            throw; 
         }

		   return await tcs.Task;
		}
		/// <summary>Gets all User information present in the XML returned by the GetUserCollectionFromSite web
		/// service method, asynchronously.</summary>
		/// <param name="service">The UserGroup instance that defines GetUserCollectionFromSite web service
		/// method.</param>
		/// <returns>The task whose awaited value is all User collection on site returned by
		/// GetUserCollectionFromSite web service method.</returns>
		public async static Task<XmlNode> GetAllUserCollectionFromSiteAsync(this UserGroup service)
		{
			var tcs = SoapExtension.CreateSource<XmlNode>();
			GetUserCollectionFromSiteCompletedEventHandler handler = null;
			handler = async delegate(object sender, GetUserCollectionFromSiteCompletedEventArgs e) 
         { 
            // Same completion and retry pattern, applied to GetUserCollectionFromSite.
            await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, () => service.GetUserCollectionFromSiteCompleted -= handler, () => 
            { 
               service.Configurator.Configure(service); 
               service.GetUserCollectionFromSiteAsync(tcs); 
            } ); 
         }; 

         try 
         { 
            service.GetUserCollectionFromSiteCompleted += handler; 
            service.GetUserCollectionFromSiteAsync(tcs); 
         } 
         catch (Exception) 
         { 
            if (await SoapExtension.RefreshContextAsync(service.Configurator) == false) 
               Logger.GetLogger().WriteWarning(Guid.Empty, "UserGroupsHelper", "GetAllUserCollectionFromSiteAsync"); 
            service.GetUserCollectionFromSiteCompleted -= handler; 
            tcs.TrySetCanceled(); 
            throw; 
         }

		   return await tcs.Task;
		}
		/// <summary>Gets all Group information present in the XML returned by the GetGroupCollectionFromSite web
		/// service method, asynchronously.</summary>
		/// <param name="service">The UserGroup instance that defines GetGroupCollectionFromSite web service
		/// method.</param>
		/// <returns>The task whose awaited value is the XML returned by GetGroupCollectionFromSite web
		/// service method.</returns>
		public async static Task<XmlNode> GetAllGroupCollectionFromSiteAsync(this UserGroup service)
		{
			var tcs = SoapExtension.CreateSource<XmlNode>();
			GetGroupCollectionFromSiteCompletedEventHandler handler = null;
			handler = async delegate(object sender, GetGroupCollectionFromSiteCompletedEventArgs e) 
         { 
            // Same completion and retry pattern, applied to GetGroupCollectionFromSite.
            await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, () => service.GetGroupCollectionFromSiteCompleted -= handler, () => 
            { 
               service.Configurator.Configure(service); 
               service.GetGroupCollectionFromSiteAsync(tcs); 
            } ); 
         }; 

         try 
         { 
            service.GetGroupCollectionFromSiteCompleted += handler; 
            service.GetGroupCollectionFromSiteAsync(tcs); 
         } 
         catch (Exception) 
         { 
            if (await SoapExtension.RefreshContextAsync(service.Configurator) == false) 
               Logger.GetLogger().WriteWarning(Guid.Empty, "UserGroupsHelper", "GetAllGroupCollectionFromSiteAsync"); 
            service.GetGroupCollectionFromSiteCompleted -= handler; 
            tcs.TrySetCanceled(); 
            throw; 
         }

		   return await tcs.Task;
		}
		/// <summary>Asynchronously gets all User information in the XML returned by the GetUserCollectionFromGroup web
		/// service method for group specified by groupName.</summary>
		/// <param name="service">An instance of UserGroup that defines the GetUserCollectionFromGroup web service
		/// method.</param>
		/// <param name="groupName">Name of the group to get the User object collection from .</param>
		/// <returns>The task whose awaited value is User object collection from group.</returns>
		public async static Task<XmlNode> GetAllUserCollectionFromGroupAsync(this UserGroup service, string groupName)
		{
			var tcs = SoapExtension.CreateSource<XmlNode>();
			GetUserCollectionFromGroupCompletedEventHandler handler = null;
			handler = async delegate(object sender, GetUserCollectionFromGroupCompletedEventArgs e) 
         { 
            await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, () => service.GetUserCollectionFromGroupCompleted -= handler, () => 
            { 
               service.Configurator.Configure(service); 
               // The retry reuses the groupName captured from the caller, so a retried request
               // asks for the same group.
               service.GetUserCollectionFromGroupAsync(groupName, tcs); 
            } ); 
         }; 

         try 
         { 
            service.GetUserCollectionFromGroupCompleted += handler; 
            // groupName is sent as given. This method makes no check for null or empty names.
            service.GetUserCollectionFromGroupAsync(groupName, tcs); 
         } 
         catch (Exception) 
         { 
            // Unlike GetUserInformationAsync, this warning does not record the group name.
            if (await SoapExtension.RefreshContextAsync(service.Configurator) == false) 
               Logger.GetLogger().WriteWarning(Guid.Empty, "UserGroupsHelper", "GetAllUserCollectionFromGroupAsync"); 
            service.GetUserCollectionFromGroupCompleted -= handler; 
            tcs.TrySetCanceled(); 
            throw; 
         }

		   return await tcs.Task;
		}
		/// <summary>Asynchronously gets all User information present in the XML returned by the GetCurrentUserInfo web
		/// service method.</summary>
		/// <param name="service">An instance of UserGroup that defines the GetCurrentUserInfo web service
		/// method.</param>
		/// <returns>The task whose awaited value is the XML returned by GetCurrentUserInfo
		/// web service method.</returns>
		public async static Task<XmlNode> GetCurrentUserInformation(this UserGroup service)
		{
			var tcs = SoapExtension.CreateSource<XmlNode>();
			GetCurrentUserInfoCompletedEventHandler handler = null;
			handler = async delegate(object sender, GetCurrentUserInfoCompletedEventArgs e) 
         { 
            // Same completion and retry pattern, applied to GetCurrentUserInfo, which takes no
            // argument.
            await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, () => service.GetCurrentUserInfoCompleted -= handler, () => 
            { 
               service.Configurator.Configure(service); 
               service.GetCurrentUserInfoAsync(tcs); 
            } ); 
         }; 

         try 
         { 
            service.GetCurrentUserInfoCompleted += handler; 
            service.GetCurrentUserInfoAsync(tcs); 
         } 
         catch (Exception) 
         { 
            if (await SoapExtension.RefreshContextAsync(service.Configurator) == false) 
               Logger.GetLogger().WriteWarning(Guid.Empty, "UserGroupsHelper", "GetCurrentUserInformation"); 
            service.GetCurrentUserInfoCompleted -= handler; 
            tcs.TrySetCanceled(); 
            throw; 
         }

		   return await tcs.Task;
		}
		/// <summary>Asynchronously gets the user information from the XML returned by the GetUserInfo
		/// web service method.</summary>
		/// <param name="service">An instance of UserGroup that defines the GetUserInfo web service method.</param>
		/// <param name="userName">Name of the user in the User Information List of the site.</param>
		/// <returns>The task whose awaited value is XML returned by the GetUserInfo web service method.</returns>
		public async static Task<XmlNode> GetUserInformationAsync(this UserGroup service, string userName)
		{
			var tcs = SoapExtension.CreateSource<XmlNode>();
			GetUserInfoCompletedEventHandler handler = null;
			handler = async delegate(object sender, GetUserInfoCompletedEventArgs e) 
         { 
            await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, () => service.GetUserInfoCompleted -= handler, () => 
            { 
               service.Configurator.Configure(service); 
               // The retry reuses the captured userName, so the reissued request asks for the same
               // user.
               service.GetUserInfoAsync(userName, tcs); 
            } ); 
         }; 

         try 
         { 
            service.GetUserInfoCompleted += handler; 
            service.GetUserInfoAsync(userName, tcs); 
         } 
         catch (Exception) 
         { 
            // This is the only warning in the class that also records the argument, here userName.
            if (await SoapExtension.RefreshContextAsync(service.Configurator) == false) 
               Logger.GetLogger().WriteWarning(Guid.Empty, "UserGroupsHelper", "GetUserInformationAsync", userName); 
            service.GetUserInfoCompleted -= handler; 
            tcs.TrySetCanceled(); 
            throw; 
         }

		   return await tcs.Task;
		}
		/// <summary>Gets the role collection of the user from the XML generated by the GetRoleCollectionFromUser web
		/// service method, asynchronously.</summary>
		/// <param name="service">The UserGroup instance that defines the GetRoleCollectionFromUser web service
		/// method.</param>
		/// <param name="userName">User name or the group name as stored in the User Information List.</param>
		/// <returns>The task whose awaited value is the role collection of the user from the
		/// XML generated by the GetRoleCollectionFromUser web service method.</returns>
		public async static Task<XmlNode> GetUserRoleCollection(this UserGroup service, string userName)
		{
			var tcs = SoapExtension.CreateSource<XmlNode>();
			GetRoleCollectionFromUserCompletedEventHandler handler = null;
			handler = async delegate(object sender, GetRoleCollectionFromUserCompletedEventArgs e) 
         { 
            await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, () => service.GetRoleCollectionFromUserCompleted -= handler, () => 
            { 
               service.Configurator.Configure(service); 
               // The retry reuses the captured userName. Per the parameter description, it may
               // hold a user or a group name.
               service.GetRoleCollectionFromUserAsync(userName, tcs); 
            } ); 
         }; 

         try 
         { 
            service.GetRoleCollectionFromUserCompleted += handler; 
            service.GetRoleCollectionFromUserAsync(userName, tcs); 
         } 
         catch (Exception) 
         { 
            if (await SoapExtension.RefreshContextAsync(service.Configurator) == false) 
               Logger.GetLogger().WriteWarning(Guid.Empty, "UserGroupsHelper", "GetUserRoleCollection"); 
            service.GetRoleCollectionFromUserCompleted -= handler; 
            tcs.TrySetCanceled(); 
            throw; 
         }

		   return await tcs.Task;
		}
		/// <summary>Gets the user collection for an user group from the XML returned by the GetUserCollectionFromGroup
		/// web service method, asynchronously.</summary>
		/// <param name="service">The UserGroup instance that defines the GetUserCollectionFromGroup web service
		/// method.</param>
		/// <param name="groupName">Name of the Group.</param>
		/// <returns>The task whose awaited value user group collection for the group from the XML
		/// returned by GetUserCollectionFromGroup web service method.</returns>
		public async static Task<XmlNode> GetUserCollectionFromGroupFor2007(this UserGroup service, string groupName)
		{
			var tcs = SoapExtension.CreateSource<XmlNode>();
			GetUserCollectionFromGroupCompletedEventHandler handler = null;
			handler = async delegate(object sender, GetUserCollectionFromGroupCompletedEventArgs e) 
         { 
            // This method and GetAllUserCollectionFromGroupAsync subscribe to the same completed
            // event. When both run on one service, each handler is raised for the other's
            // completions, and only the tcs user state tells them apart.
            await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, () => service.GetUserCollectionFromGroupCompleted -= handler, () => 
            { 
               service.Configurator.Configure(service); 
               service.GetUserCollectionFromGroupAsync(groupName, tcs); 
            } ); 
         }; 

         try 
         { 
            service.GetUserCollectionFromGroupCompleted += handler; 
            // Subscription and start follow the same order as the other methods, so no completion
            // is missed.
            service.GetUserCollectionFromGroupAsync(groupName, tcs); 
         } 
         catch (Exception) 
         { 
            // Start failures are handled as above: refresh, detach, cancel, rethrow.
            if (await SoapExtension.RefreshContextAsync(service.Configurator) == false) 
               Logger.GetLogger().WriteWarning(Guid.Empty, "UserGroupsHelper", "GetUserCollectionFromGroupFor2007"); 
            service.GetUserCollectionFromGroupCompleted -= handler; 
            tcs.TrySetCanceled(); 
            throw; 
         }
		   return await tcs.Task;
		}
		/// <summary>Asynchronously gets the role collection from group in the XML returned by the
		/// GetRoleCollectionFromGroup web service method.</summary>
		/// <param name="service">An instance of UserGroup that defines GetRoleCollectionFromGroup web service
		/// method.</param>
		/// <param name="groupName">Name of the group to get the permissions of.</param>
		/// <returns>The task whose awaited value is group collection from group in the XML returned by
		/// the GetRoleCollectionFromGroup web service method.</returns>
		public async static Task<XmlNode> GetRoleCollectionFromGroupfor2007(this UserGroup service, string groupName)
		{
			var tcs = SoapExtension.CreateSource<XmlNode>();
			GetRoleCollectionFromGroupCompletedEventHandler handler = null;
			handler = async delegate(object sender, GetRoleCollectionFromGroupCompletedEventArgs e) 
         { 
            // Same completion and retry pattern, applied to GetRoleCollectionFromGroup with the
            // captured groupName.
            await SoapExtension.TransferCompletion(tcs, e, service.Configurator, () => e.Result, () => service.GetRoleCollectionFromGroupCompleted -= handler, () => 
            { 
               service.Configurator.Configure(service); 
               service.GetRoleCollectionFromGroupAsync(groupName, tcs); 
            } ); 
         }; 

         try 
         { 
            service.GetRoleCollectionFromGroupCompleted += handler; 
            service.GetRoleCollectionFromGroupAsync(groupName, tcs); 
         } 
         catch (Exception) 
         { 
            // Only a refresh that returns false is logged; the exception is rethrown either way.
            if (await SoapExtension.RefreshContextAsync(service.Configurator) == false) 
               Logger.GetLogger().WriteWarning(Guid.Empty, "UserGroupsHelper", "GetRoleCollectionFromGroupfor2007"); 
            service.GetRoleCollectionFromGroupCompleted -= handler; 
            tcs.TrySetCanceled(); 
            throw; 
         }

		   return await tcs.Task;
		}
	}
}

' Converts permission values between three forms and also parses version and Boolean text with
' logged fallbacks. ToBasePermission turns combined SPRights into a SPBasePermission mask by
' passing each set right, one at a time, to RightToBasePermission and OR-ing the results. The
' ToPermissionString overloads and PortalRightsToString go the other way, from a mask to text:
' each set bit's name comes from PortalUtilities, the names are concatenated, and the final
' character is dropped. ParsePermissionList reverses that: it splits text into pieces,
' ParsePermission maps each whole piece to at most one SPBasePermissionsComplete value, and the
' pieces are OR-ed together. No fields are shared, so the methods can be called in any order.
' Hidden rights are written only when showHiddenPermissions is True and read only when
' showHiddenRights is True.
Imports System.Text
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting

Namespace SiteManagement
	''' <summary>
	''' Converts between SharePoint rights enumerations, base permission masks and permission-name
	''' text, and parses version and Boolean strings. Methods that catch exceptions log them through
	''' ErrorLog and return a fallback value instead of rethrowing.
	''' </summary>
	Public Class PermissionConverter
		''' <summary>
		''' Parses the input string value and converts it to System.Version object.
		''' </summary>
		''' <param name="versionText">version string</param>
		''' <returns>Parsed value as Version object.</returns>
		Public Shared Function ParseVersion(ByVal versionText As String) As System.Version
			' Only a major and a minor part are read. For example, "14.0" gives 14.0, and "15"
			' gives 15.0 because the minor part stays 0. "1.2.3" gives 1.0, because "2.3" is not
			' an Int32 and TryParse leaves the minor part at 0.
			Dim dotIndex As Integer = -1
			' Both parts start at 0 and keep that value until a TryParse call succeeds for them. A
			' part that is absent or unreadable therefore contributes 0, not an error.
			Dim majorVerion, minorVersion As Int32
			' Starts as the 0.0 version, so any exception below still returns a usable object
			' rather than Nothing.
			Dim retVersion As System.Version = New System.Version

			' Exceptions from IndexOf or from the Version constructor end in the catch below
			' instead of reaching the caller.
			Try

				' A null versionText throws here. The catch logs it with dotIndex still at -1, and
				' 0.0 is returned.
				dotIndex = versionText.IndexOf("."c)

				' A dot in the first position leaves an empty major part, so ".5" gives 0.5. A dot
				' in the last position leaves an empty minor part, so "14." gives 14.0.
				' Int32.TryParse allows white space around each part, so " 14 . 0 " also gives
				' 14.0.
				If dotIndex > -1 Then
					' Int32.TryParse sets its output to 0 when it fails, so a non-numeric part
					' counts as 0 and raises no exception.
					Int32.TryParse(versionText.Substring(0, dotIndex), majorVerion)
					' The minor part is everything after the first dot. A value too large for
					' Int32, as in "14.99999999999", makes TryParse fail, so the result is 14.0
					' and nothing is logged.
					Int32.TryParse(versionText.Substring(dotIndex + 1), minorVersion)
				Else
					' With no dot, the whole text must be one integer. "v15" or "fifteen" fails
					' TryParse, leaves the major part at 0, and gives 0.0 without reaching the
					' catch.
					Int32.TryParse(versionText, majorVerion)
				End If

				' The Version constructor rejects negative parts. Text such as "-1.2" therefore
				' throws ArgumentOutOfRangeException here and falls back to 0.0.
				retVersion = New System.Version(majorVerion, minorVersion)
			Catch ex As Exception
				' dotIndex is logged to show how far parsing got. A value of -1 means no dot was
				' found, or IndexOf never ran.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name, ex.Message, versionText, dotIndex)
			End Try


			' A non-numeric string and the literal "0.0" both return 0.0, and neither writes to
			' the log. Only exceptions are logged, so the log is the only way to tell a thrown
			' failure from a plain zero.
			Return retVersion

		End Function


		''' <summary>
		''' Parses the input string to get boolean value.
		''' </summary>
		''' <param name="value">String value to be parsed.</param>
		''' <param name="defaulValue">defaultValue</param>
		''' <returns>parsed value as boolean value.</returns>
		Public Shared Function ParseBool(ByVal value As String, ByVal defaulValue As Boolean) As Boolean
			' Boolean.TryParse accepts only "True" or "False", ignoring case and surrounding white
			' space. Anything else, including Nothing or "yes", yields defaulValue.
			Dim retValue As Boolean = defaulValue
			' Boolean.TryParse reports failure through its return value rather than by throwing,
			' so an unreadable value takes the If branch below and not the catch.
			Try
				' TryParse writes False into retValue when it fails, which overwrites the default
				' assigned above. The next line must restore it, or a failed parse would return
				' False instead of the default.
				If Not Boolean.TryParse(value, retValue) Then
					retValue = defaulValue
				End If

			Catch ex As Exception
				' Only the class name, method name and message are logged here. The input value is
				' not, unlike in ParseVersion.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name, ex.Message)
			End Try

			' Worked examples: ParseBool(" false ", True) returns False, because white space is
			' ignored. ParseBool("1", True) and ParseBool("0", True) both return True, from the
			' default, because digits are not accepted as Boolean text.
			Return retValue
		End Function


		''' <summary>
		''' Maps a combined SPRights value to SPBasePermission. Each known right is tested
		''' separately, and its expansion from RightToBasePermission is OR-ed into the result. A
		''' right bit that is not tested below is dropped. If no tested right is set, EmptyMask is
		''' returned.
		''' </summary>
		Public Shared Function ToBasePermission(basePermission As SPRights) As SPBasePermission

			' Bits are only ever added to result with Or. Nothing in this method clears a bit, so
			' each matched right can only widen the mask.
			Dim result As SPBasePermission = SPBasePermission.EmptyMask

			' Only an exact FullMask short-circuits. Any other value goes through the per-right
			' tests, even one that differs from FullMask by a single bit.
			If basePermission = SPRights.FullMask Then
				' The full right set maps straight to the full base mask here.
				' RightToBasePermission has no FullMask branch, so this value could not be
				' converted by the per-right path below.
				result = result Or SPBasePermission.FullMask
				Return result
			End If

			' Each test needs every bit of the flag to be present. RightToBasePermission compares
			' with "=", so it must be given the single right, never the combined input.
			If (basePermission And SPRights.AddAndCustomizePages) = SPRights.AddAndCustomizePages Then
				' Thirteen of the tested rights map to a single base permission of the same name:
				' this one, AddDelPrivateWebParts, AddListItems, ApplyStyleSheets,
				' ApplyThemeAndBorder, BrowseDirectories, BrowseUserInfo, CancelCheckOut,
				' CreateSSCSite, ManagePersonalViews, ManageSubWebs, UpdatePersonalWebParts and
				' ViewUsageData. The others expand to two or more, or to EmptyMask.
				result = result Or RightToBasePermission(SPRights.AddAndCustomizePages)
			End If

			If (basePermission And SPRights.AddDelPrivateWebParts) = SPRights.AddDelPrivateWebParts Then
				result = result Or RightToBasePermission(SPRights.AddDelPrivateWebParts)
			End If

			If (basePermission And SPRights.AddListItems) = SPRights.AddListItems Then
				result = result Or RightToBasePermission(SPRights.AddListItems)
			End If

			If (basePermission And SPRights.ApplyStyleSheets) = SPRights.ApplyStyleSheets Then
				result = result Or RightToBasePermission(SPRights.ApplyStyleSheets)
			End If

			If (basePermission And SPRights.ApplyThemeAndBorder) = SPRights.ApplyThemeAndBorder Then
				result = result Or RightToBasePermission(SPRights.ApplyThemeAndBorder)
			End If

			If (basePermission And SPRights.BrowseDirectories) = SPRights.BrowseDirectories Then
				result = result Or RightToBasePermission(SPRights.BrowseDirectories)
			End If

			If (basePermission And SPRights.BrowseUserInfo) = SPRights.BrowseUserInfo Then
				result = result Or RightToBasePermission(SPRights.BrowseUserInfo)
			End If

			If (basePermission And SPRights.CancelCheckOut) = SPRights.CancelCheckOut Then
				result = result Or RightToBasePermission(SPRights.CancelCheckOut)
			End If

			If (basePermission And SPRights.CreatePersonalGroups) = SPRights.CreatePersonalGroups Then
				result = result Or RightToBasePermission(SPRights.CreatePersonalGroups)
			End If

			If (basePermission And SPRights.CreateSSCSite) = SPRights.CreateSSCSite Then
				result = result Or RightToBasePermission(SPRights.CreateSSCSite)
			End If

			' DeleteListItems also brings DeleteVersions, so a caller that sets only deletion of
			' items still ends up with permission to delete versions in the result.
			If (basePermission And SPRights.DeleteListItems) = SPRights.DeleteListItems Then
				result = result Or RightToBasePermission(SPRights.DeleteListItems)
			End If

			' EditListItems expands to EditListItems plus EditMyUserInfo.
			If (basePermission And SPRights.EditListItems) = SPRights.EditListItems Then
				result = result Or RightToBasePermission(SPRights.EditListItems)
			End If

			' ManageListPermissions, and CreatePersonalGroups below, map to EmptyMask in
			' RightToBasePermission, so these two tests add nothing to the result.
			If (basePermission And SPRights.ManageListPermissions) = SPRights.ManageListPermissions Then
				result = result Or RightToBasePermission(SPRights.ManageListPermissions)
			End If

			' ManageLists expands to ManageLists plus ApproveItems, so any right set that manages
			' lists can also approve items after conversion.
			If (basePermission And SPRights.ManageLists) = SPRights.ManageLists Then
				result = result Or RightToBasePermission(SPRights.ManageLists)
			End If

			If (basePermission And SPRights.ManagePersonalViews) = SPRights.ManagePersonalViews Then
				result = result Or RightToBasePermission(SPRights.ManagePersonalViews)
			End If

			' ManageRoles has no base permission of the same name. It becomes ManagePermissions
			' plus EnumeratePermissions.
			If (basePermission And SPRights.ManageRoles) = SPRights.ManageRoles Then
				result = result Or RightToBasePermission(SPRights.ManageRoles)
			End If

			If (basePermission And SPRights.ManageSubWebs) = SPRights.ManageSubWebs Then
				result = result Or RightToBasePermission(SPRights.ManageSubWebs)
			End If

			' ManageWeb expands to ManageWeb plus ManageAlerts.
			If (basePermission And SPRights.ManageWeb) = SPRights.ManageWeb Then
				result = result Or RightToBasePermission(SPRights.ManageWeb)
			End If

			' OpenWeb and ViewPages share UseClientIntegration and UseRemoteAPIs. Setting both
			' rights gives five base permissions, not seven, because Or merges the shared bits.
			If (basePermission And SPRights.OpenWeb) = SPRights.OpenWeb Then
				result = result Or RightToBasePermission(SPRights.OpenWeb)
			End If

			If (basePermission And SPRights.UpdatePersonalWebParts) = SPRights.UpdatePersonalWebParts Then
				result = result Or RightToBasePermission(SPRights.UpdatePersonalWebParts)
			End If

			' ViewListItems is the widest single expansion alongside OpenWeb, adding four base
			' permissions.
			If (basePermission And SPRights.ViewListItems) = SPRights.ViewListItems Then
				result = result Or RightToBasePermission(SPRights.ViewListItems)
			End If

			' ViewPages contributes ViewPages together with the two client bits it shares with
			' OpenWeb.
			If (basePermission And SPRights.ViewPages) = SPRights.ViewPages Then
				result = result Or RightToBasePermission(SPRights.ViewPages)
			End If

			If (basePermission And SPRights.ViewUsageData) = SPRights.ViewUsageData Then
				result = result Or RightToBasePermission(SPRights.ViewUsageData)
			End If

			' Worked example: ViewListItems Or EditListItems is not FullMask, so every test runs.
			' The two matches give ViewListItems, OpenItems, ViewVersions, CreateAlerts,
			' EditListItems and EditMyUserInfo, six base permissions from two rights. An input
			' with none of the 23 tested bits returns the starting EmptyMask.
			Return result
		End Function

		''' <summary>
		''' Gets the specified SP RIGHTS equivalent base rights
		''' </summary>
		Public Shared Function RightToBasePermission(basePermission As SPRights) As SPBasePermission

			' The argument is matched with "=", so it must be one right. A combination of rights
			' matches no branch and returns EmptyMask. One right may expand to several base
			' permissions; for example, OpenWeb gives Open, ViewFormPages, UseClientIntegration
			' and UseRemoteAPIs.
			Dim result As SPBasePermission = SPBasePermission.EmptyMask

			' These two rights have no base permission here and stay EmptyMask. The If blocks
			' below are separate rather than ElseIf, but each compares with "=", so at most one of
			' them matches.
			If basePermission = SPRights.ManageListPermissions Then
				' Assigning EmptyMask leaves result as it was initialised. Neither this branch nor
				' the CreatePersonalGroups branch adds any base permission.
				result = SPBasePermission.EmptyMask
			ElseIf basePermission = SPRights.CreatePersonalGroups Then
				result = SPBasePermission.EmptyMask
			End If

			' OpenWeb and ViewPages both add UseClientIntegration and UseRemoteAPIs. Because
			' ToBasePermission combines the results with OR, the overlap does no harm.
			If basePermission = SPRights.OpenWeb Then
				result = result Or SPBasePermission.Open Or SPBasePermission.ViewFormPages Or SPBasePermission.UseClientIntegration Or SPBasePermission.UseRemoteAPIs
			End If

			If basePermission = SPRights.ViewListItems Then
				' ViewListItems also brings OpenItems, ViewVersions and CreateAlerts, so
				' converting a value back to rights text lists more names than were set here.
				result = result Or SPBasePermission.ViewListItems Or SPBasePermission.OpenItems Or SPBasePermission.ViewVersions Or SPBasePermission.CreateAlerts
			End If

			If basePermission = SPRights.ViewPages Then
				result = result Or SPBasePermission.ViewPages Or SPBasePermission.UseClientIntegration Or SPBasePermission.UseRemoteAPIs
			End If

			' ManageRoles is translated into two base permissions with different names,
			' ManagePermissions and EnumeratePermissions.
			If basePermission = SPRights.ManageRoles Then
				result = result Or SPBasePermission.ManagePermissions Or SPBasePermission.EnumeratePermissions
			End If

			' ManageLists carries ApproveItems along with ManageLists.
			If basePermission = SPRights.ManageLists Then
				result = result Or SPBasePermission.ApproveItems Or SPBasePermission.ManageLists
			End If

			' ManageWeb carries ManageAlerts along with ManageWeb.
			If basePermission = SPRights.ManageWeb Then
				result = result Or SPBasePermission.ManageWeb Or SPBasePermission.ManageAlerts
			End If

			'Mapping  SP2010 Base rights to new permissions
			If basePermission = SPRights.DeleteListItems Then
				' Deleting list items also grants DeleteVersions.
				result = result Or SPBasePermission.DeleteListItems Or SPBasePermission.DeleteVersions
			End If

			' Editing list items also grants EditMyUserInfo.
			If basePermission = SPRights.EditListItems Then
				result = result Or SPBasePermission.EditListItems Or SPBasePermission.EditMyUserInfo
			End If

			' From here to the end, each right maps to exactly one base permission of the same
			' name.
			If basePermission = SPRights.AddAndCustomizePages Then
				result = result Or SPBasePermission.AddAndCustomizePages
			End If

			If basePermission = SPRights.AddDelPrivateWebParts Then
				result = result Or SPBasePermission.AddDelPrivateWebParts
			End If

			If basePermission = SPRights.AddListItems Then
				result = result Or SPBasePermission.AddListItems
			End If

			If basePermission = SPRights.ApplyStyleSheets Then
				result = result Or SPBasePermission.ApplyStyleSheets
			End If

			If basePermission = SPRights.ApplyThemeAndBorder Then
				result = result Or SPBasePermission.ApplyThemeAndBorder
			End If

			If basePermission = SPRights.BrowseDirectories Then
				result = result Or SPBasePermission.BrowseDirectories
			End If

			If basePermission = SPRights.BrowseUserInfo Then
				result = result Or SPBasePermission.BrowseUserInfo
			End If

			If basePermission = SPRights.CancelCheckOut Then
				result = result Or SPBasePermission.CancelCheckOut
			End If

			If basePermission = SPRights.CreateSSCSite Then
				result = result Or SPBasePermission.CreateSSCSite
			End If

			If basePermission = SPRights.ManagePersonalViews Then
				result = result Or SPBasePermission.ManagePersonalViews
			End If

			If basePermission = SPRights.ManageSubWebs Then
				result = result Or SPBasePermission.ManageSubWebs
			End If

			If basePermission = SPRights.UpdatePersonalWebParts Then
				result = result Or SPBasePermission.UpdatePersonalWebParts
			End If

			If basePermission = SPRights.ViewUsageData Then
				result = result Or SPBasePermission.ViewUsageData
			End If


			' FullMask has no branch in this method and returns EmptyMask here. ToBasePermission
			' handles FullMask itself before any call reaches this method.
			Return result
		End Function


		''' <summary>
		''' Builds permission-name text from a SPBasePermissionsComplete mask. Names are appended in
		''' the order of the tests below, not in bit order. Hidden rights are included only when
		''' showHiddenPermissions is True.
		''' </summary>
		Public Shared Function ToPermissionString(ByVal spHighPermission As SPBasePermissionsComplete, Optional showHiddenPermissions As Boolean = False) As String

			Dim basePermissionString As New System.Text.StringBuilder
			basePermissionString.AppendFormat("{0}", PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.FullMask))

			' Names are joined by plain concatenation, and this method adds no separator of its
			' own between them.
			Dim result As String = String.Empty

			' EmptyMask and the two full masks return a single name directly. They skip the
			' last-character trim at the end of the method, so their text is returned exactly as
			' GetBasePermissionString gives it.
			If spHighPermission = SPBasePermissionsComplete.EmptyMask Then
				' EmptyMask is matched by "=", so only that exact value takes this path. Any other
				' value continues to the FullMask test.
				result = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.EmptyMask)
				Return result
			End If

			' This is tested before FullMaskComplete. Any mask holding every FullMask bit is
			' reported as FullMask alone, even if it also holds all of FullMaskComplete.
			If (spHighPermission And SPBasePermissionsComplete.FullMask) = SPBasePermissionsComplete.FullMask Then
				' Worked example: a mask holding every FullMask bit plus a hidden bit still
				' returns just the FullMask name, and the hidden bit is not listed even when
				' showHiddenPermissions is True.
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.FullMask)
				Return result
			End If

			' Reached only when the FullMask test has failed.
			If (spHighPermission And SPBasePermissionsComplete.FullMaskComplete) = SPBasePermissionsComplete.FullMaskComplete Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.FullMaskComplete)
				Return result
			End If

			' From here on, several names can be appended, and none of these tests returns early.
			If (spHighPermission And SPBasePermissionsComplete.AddAndCustomizePages) = SPBasePermissionsComplete.AddAndCustomizePages Then
				' Each visible right is tested on its own, so a mask with both AddListItems and
				' ViewPages gets both names, with AddListItems first because its test comes
				' earlier. There are 33 visible tests in this run.
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.AddAndCustomizePages)
			End If

			If (spHighPermission And SPBasePermissionsComplete.AddDelPrivateWebParts) = SPBasePermissionsComplete.AddDelPrivateWebParts Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.AddDelPrivateWebParts)
			End If

			If (spHighPermission And SPBasePermissionsComplete.AddListItems) = SPBasePermissionsComplete.AddListItems Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.AddListItems)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ApplyStyleSheets) = SPBasePermissionsComplete.ApplyStyleSheets Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ApplyStyleSheets)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ApplyThemeAndBorder) = SPBasePermissionsComplete.ApplyThemeAndBorder Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ApplyThemeAndBorder)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ApproveItems) = SPBasePermissionsComplete.ApproveItems Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ApproveItems)
			End If

			If (spHighPermission And SPBasePermissionsComplete.BrowseDirectories) = SPBasePermissionsComplete.BrowseDirectories Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.BrowseDirectories)
			End If

			If (spHighPermission And SPBasePermissionsComplete.BrowseUserInfo) = SPBasePermissionsComplete.BrowseUserInfo Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.BrowseUserInfo)
			End If

			If (spHighPermission And SPBasePermissionsComplete.CancelCheckOut) = SPBasePermissionsComplete.CancelCheckOut Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.CancelCheckOut)
			End If

			If (spHighPermission And SPBasePermissionsComplete.CreateAlerts) = SPBasePermissionsComplete.CreateAlerts Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.CreateAlerts)
			End If

			If (spHighPermission And SPBasePermissionsComplete.CreateGroups) = SPBasePermissionsComplete.CreateGroups Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.CreateGroups)
			End If

			If (spHighPermission And SPBasePermissionsComplete.CreateSSCSite) = SPBasePermissionsComplete.CreateSSCSite Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.CreateSSCSite)
			End If

			If (spHighPermission And SPBasePermissionsComplete.DeleteListItems) = SPBasePermissionsComplete.DeleteListItems Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.DeleteListItems)
			End If

			If (spHighPermission And SPBasePermissionsComplete.DeleteVersions) = SPBasePermissionsComplete.DeleteVersions Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.DeleteVersions)
			End If

			If (spHighPermission And SPBasePermissionsComplete.EditListItems) = SPBasePermissionsComplete.EditListItems Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.EditListItems)
			End If

			If (spHighPermission And SPBasePermissionsComplete.EditMyUserInfo) = SPBasePermissionsComplete.EditMyUserInfo Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.EditMyUserInfo)
			End If

			If (spHighPermission And SPBasePermissionsComplete.EnumeratePermissions) = SPBasePermissionsComplete.EnumeratePermissions Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.EnumeratePermissions)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ManageAlerts) = SPBasePermissionsComplete.ManageAlerts Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManageAlerts)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ManageLists) = SPBasePermissionsComplete.ManageLists Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManageLists)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ManagePermissions) = SPBasePermissionsComplete.ManagePermissions Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManagePermissions)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ManagePersonalViews) = SPBasePermissionsComplete.ManagePersonalViews Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManagePersonalViews)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ManageSubWebs) = SPBasePermissionsComplete.ManageSubWebs Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManageSubWebs)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ManageWeb) = SPBasePermissionsComplete.ManageWeb Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManageWeb)
			End If

			' Open is tested after the Manage rights, so its name follows theirs even though it is
			' a more basic permission.
			If (spHighPermission And SPBasePermissionsComplete.Open) = SPBasePermissionsComplete.Open Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.Open)
			End If

			If (spHighPermission And SPBasePermissionsComplete.OpenItems) = SPBasePermissionsComplete.OpenItems Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.OpenItems)
			End If

			If (spHighPermission And SPBasePermissionsComplete.UpdatePersonalWebParts) = SPBasePermissionsComplete.UpdatePersonalWebParts Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.UpdatePersonalWebParts)
			End If

			' The text written for UseClientIntegration is the same text that ParsePermissionList
			' uses as its split delimiter.
			If (spHighPermission And SPBasePermissionsComplete.UseClientIntegration) = SPBasePermissionsComplete.UseClientIntegration Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.UseClientIntegration)
			End If

			If (spHighPermission And SPBasePermissionsComplete.UseRemoteAPIs) = SPBasePermissionsComplete.UseRemoteAPIs Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.UseRemoteAPIs)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ViewFormPages) = SPBasePermissionsComplete.ViewFormPages Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ViewFormPages)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ViewListItems) = SPBasePermissionsComplete.ViewListItems Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ViewListItems)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ViewPages) = SPBasePermissionsComplete.ViewPages Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ViewPages)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ViewUsageData) = SPBasePermissionsComplete.ViewUsageData Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ViewUsageData)
			End If

			If (spHighPermission And SPBasePermissionsComplete.ViewVersions) = SPBasePermissionsComplete.ViewVersions Then
				result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ViewVersions)
			End If

			' Hidden rights are skipped by default. Text built without this switch does not carry
			' them, so parsing that text back cannot restore those bits.
			If (showHiddenPermissions) Then
				' Hidden names are appended after all visible names, in this order:
				' HiddenEnumeratePermission1 to 21, HiddenManageLists, HiddenOpen1 to 3, then
				' HiddenUseClientIntegration1 to 5, which makes 30 tests.
				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission1) = SPBasePermissionsComplete.HiddenEnumeratePermission1 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission1)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission2) = SPBasePermissionsComplete.HiddenEnumeratePermission2 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission2)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission3) = SPBasePermissionsComplete.HiddenEnumeratePermission3 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission3)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission4) = SPBasePermissionsComplete.HiddenEnumeratePermission4 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission4)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission5) = SPBasePermissionsComplete.HiddenEnumeratePermission5 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission5)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission6) = SPBasePermissionsComplete.HiddenEnumeratePermission6 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission6)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission7) = SPBasePermissionsComplete.HiddenEnumeratePermission7 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission7)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission8) = SPBasePermissionsComplete.HiddenEnumeratePermission8 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission8)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission9) = SPBasePermissionsComplete.HiddenEnumeratePermission9 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission9)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission10) = SPBasePermissionsComplete.HiddenEnumeratePermission10 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission10)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission11) = SPBasePermissionsComplete.HiddenEnumeratePermission11 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission11)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission12) = SPBasePermissionsComplete.HiddenEnumeratePermission12 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission12)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission13) = SPBasePermissionsComplete.HiddenEnumeratePermission13 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission13)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission14) = SPBasePermissionsComplete.HiddenEnumeratePermission14 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission14)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission15) = SPBasePermissionsComplete.HiddenEnumeratePermission15 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission15)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission16) = SPBasePermissionsComplete.HiddenEnumeratePermission16 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission16)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission17) = SPBasePermissionsComplete.HiddenEnumeratePermission17 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission17)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission18) = SPBasePermissionsComplete.HiddenEnumeratePermission18 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission18)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission19) = SPBasePermissionsComplete.HiddenEnumeratePermission19 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission19)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission20) = SPBasePermissionsComplete.HiddenEnumeratePermission20 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission20)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenEnumeratePermission21) = SPBasePermissionsComplete.HiddenEnumeratePermission21 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission21)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenManageLists) = SPBasePermissionsComplete.HiddenManageLists Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenManageLists)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenOpen1) = SPBasePermissionsComplete.HiddenOpen1 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenOpen1)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenOpen2) = SPBasePermissionsComplete.HiddenOpen2 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenOpen2)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenOpen3) = SPBasePermissionsComplete.HiddenOpen3 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenOpen3)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenUseClientIntegration1) = SPBasePermissionsComplete.HiddenUseClientIntegration1 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenUseClientIntegration1)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenUseClientIntegration2) = SPBasePermissionsComplete.HiddenUseClientIntegration2 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenUseClientIntegration2)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenUseClientIntegration3) = SPBasePermissionsComplete.HiddenUseClientIntegration3 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenUseClientIntegration3)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenUseClientIntegration4) = SPBasePermissionsComplete.HiddenUseClientIntegration4 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenUseClientIntegration4)
				End If

				If (spHighPermission And SPBasePermissionsComplete.HiddenUseClientIntegration5) = SPBasePermissionsComplete.HiddenUseClientIntegration5 Then
					result = result + PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenUseClientIntegration5)
				End If
			End If

			' retValue receives the joined names minus their final character.
			Dim retValue As String

			Dim index As Integer
			retValue = String.Empty

			' Copies every character except the last, dropping the final character of the joined
			' names. If no tested bit matched, result is empty, the loop runs from 0 to -2 and
			' does nothing, and an empty string is returned.
			For index = 0 To result.Length - 2
				' Worked example: two names of 5 and 6 characters give result a length of 11. The
				' loop copies indices 0 to 9, so 10 characters are returned.
				retValue = retValue + result(index)
			Next

			Return retValue

		End Function

		''' <summary>
		''' Follows the same pattern as ToPermissionString, but for PortalRight. EmptyMask and
		''' FullMask return one untrimmed name. Otherwise each matching right is appended and the
		''' last character is dropped.
		''' </summary>
		Public Shared Function PortalRightsToString(objPortalRight As PortalRight) As String
			' Names come from GetPortalRightString here, not from GetBasePermissionString, so the
			' text uses the portal-right wording.
			Dim result As String = String.Empty

			' Only the exact EmptyMask value takes this path. Its name is returned without the
			' final trim.
			If objPortalRight = PortalRight.EmptyMask Then
				result = PortalUtilities.GetPortalRightString(PortalRight.EmptyMask)
				Return result
			End If

			' Any value holding every FullMask bit returns only the FullMask name, and the
			' individual rights are not listed.
			If (objPortalRight And PortalRight.FullMask) = PortalRight.FullMask Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.FullMask)
				Return result
			End If

			' There are 22 portal rights tested from here on, each independently, and their names
			' appear in test order. ViewArea comes first, so its name leads the text whenever it
			' is set.
			If (objPortalRight And PortalRight.ViewArea) = PortalRight.ViewArea Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.ViewArea)
			End If

			If (objPortalRight And PortalRight.ViewPages) = PortalRight.ViewPages Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.ViewPages)
			End If

			If (objPortalRight And PortalRight.AddAndCustomizePages) = PortalRight.AddAndCustomizePages Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.AddAndCustomizePages)
			End If

			If (objPortalRight And PortalRight.AddDelPrivateWebParts) = PortalRight.AddDelPrivateWebParts Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.AddDelPrivateWebParts)
			End If

			If (objPortalRight And PortalRight.AddListItems) = PortalRight.AddListItems Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.AddListItems)
			End If

			If (objPortalRight And PortalRight.ApplyStyleSheets) = PortalRight.ApplyStyleSheets Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.ApplyStyleSheets)
			End If

			If (objPortalRight And PortalRight.BrowseDirectories) = PortalRight.BrowseDirectories Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.BrowseDirectories)
			End If

			If (objPortalRight And PortalRight.CancelCheckout) = PortalRight.CancelCheckout Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.CancelCheckout)
			End If

			If (objPortalRight And PortalRight.CreateSSCSite) = PortalRight.CreateSSCSite Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.CreateSSCSite)
			End If

			If (objPortalRight And PortalRight.DeleteListItems) = PortalRight.DeleteListItems Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.DeleteListItems)
			End If

			If (objPortalRight And PortalRight.EditListItems) = PortalRight.EditListItems Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.EditListItems)
			End If


			If (objPortalRight And PortalRight.ManagePersonalViews) = PortalRight.ManagePersonalViews Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.ManagePersonalViews)
			End If

			If (objPortalRight And PortalRight.UpdatePersonalWebParts) = PortalRight.UpdatePersonalWebParts Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.UpdatePersonalWebParts)
			End If

			' The rights from CreateCategory onward exist only in PortalRight and have no
			' counterpart among the SharePoint rights handled elsewhere in this class.
			If (objPortalRight And PortalRight.CreateCategory) = PortalRight.CreateCategory Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.CreateCategory)
			End If

			If (objPortalRight And PortalRight.ManageCategory) = PortalRight.ManageCategory Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.ManageCategory)
			End If

			If (objPortalRight And PortalRight.CreatePersonalSite) = PortalRight.CreatePersonalSite Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.CreatePersonalSite)
			End If

			If (objPortalRight And PortalRight.ManageAudiences) = PortalRight.ManageAudiences Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.ManageAudiences)
			End If

			If (objPortalRight And PortalRight.ManagePeople) = PortalRight.ManagePeople Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.ManagePeople)
			End If

			If (objPortalRight And PortalRight.ManageSearchIndexing) = PortalRight.ManageSearchIndexing Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.ManageSearchIndexing)
			End If

			If (objPortalRight And PortalRight.ManageSite) = PortalRight.ManageSite Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.ManageSite)
			End If

			If (objPortalRight And PortalRight.UseSearch) = PortalRight.UseSearch Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.UseSearch)
			End If

			If (objPortalRight And PortalRight.ManageCategorySecurity) = PortalRight.ManageCategorySecurity Then
				result = result + PortalUtilities.GetPortalRightString(PortalRight.ManageCategorySecurity)
			End If

			Dim retValue As String

			Dim index As Integer
			retValue = String.Empty

			' Drops the last character. A value with none of the tested bits gives an empty
			' string.
			For index = 0 To result.Length - 2
				' This is the same trim as in the shared ToPermissionString. A single matched name
				' of 8 characters comes back as its first 7.
				retValue = retValue + result(index)
			Next

			' A value with only untested bits set returns an empty string, not the EmptyMask name,
			' because the EmptyMask shortcut needs an exact match.
			Return retValue

		End Function


		''' <summary>
		''' This is an instance method, unlike the rest of the class, so it needs a
		''' PermissionConverter object. Only an exact FullMask short-circuits; there is no EmptyMask
		''' case. Flags not tested below are left out of the text.
		''' </summary>
		Private Function ToPermissionString(basePermission As SitePermissions) As String

			' Overload resolution chooses this method over the shared ToPermissionString only for
			' a SitePermissions argument. Being Private, it can be reached only from inside
			' PermissionConverter.
			Dim result As String = String.Empty

			' FullMask is compared with "=", unlike the shared overload, which accepts any mask
			' containing all FullMask bits. Here, a value that differs from FullMask by one bit is
			' spelled out right by right instead.
			If basePermission = SitePermissions.FullMask Then
				result = PortalUtilities.GetBasePermissionString(SitePermissions.FullMask)
				Return result
			End If

			' There are 20 SitePermissions flags tested. List-level flags such as AddListItems,
			' EditListItems and ViewListItems are not among them.
			If (basePermission And SitePermissions.AddAndCustomizePages) = SitePermissions.AddAndCustomizePages Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.AddAndCustomizePages)
			End If

			If (basePermission And SitePermissions.AddDelPrivateWebParts) = SitePermissions.AddDelPrivateWebParts Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.AddDelPrivateWebParts)
			End If

			If (basePermission And SitePermissions.ApplyStyleSheets) = SitePermissions.ApplyStyleSheets Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.ApplyStyleSheets)
			End If

			If (basePermission And SitePermissions.ApplyThemeAndBorder) = SitePermissions.ApplyThemeAndBorder Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.ApplyThemeAndBorder)
			End If

			If (basePermission And SitePermissions.BrowseDirectories) = SitePermissions.BrowseDirectories Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.BrowseDirectories)
			End If

			If (basePermission And SitePermissions.BrowseUserInfo) = SitePermissions.BrowseUserInfo Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.BrowseUserInfo)
			End If

			If (basePermission And SitePermissions.CreateGroups) = SitePermissions.CreateGroups Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.CreateGroups)
			End If

			If (basePermission And SitePermissions.CreateSSCSite) = SitePermissions.CreateSSCSite Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.CreateSSCSite)
			End If

			If (basePermission And SitePermissions.EditMyUserInfo) = SitePermissions.EditMyUserInfo Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.EditMyUserInfo)
			End If

			If (basePermission And SitePermissions.EnumeratePermissions) = SitePermissions.EnumeratePermissions Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.EnumeratePermissions)
			End If

			If (basePermission And SitePermissions.ManageAlerts) = SitePermissions.ManageAlerts Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.ManageAlerts)
			End If

			If (basePermission And SitePermissions.ManagePermissions) = SitePermissions.ManagePermissions Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.ManagePermissions)
			End If

			If (basePermission And SitePermissions.ManageSubWebs) = SitePermissions.ManageSubWebs Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.ManageSubWebs)
			End If

			If (basePermission And SitePermissions.ManageWeb) = SitePermissions.ManageWeb Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.ManageWeb)
			End If

			If (basePermission And SitePermissions.open) = SitePermissions.open Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.open)
			End If

			If (basePermission And SitePermissions.UpdatePersonalWebParts) = SitePermissions.UpdatePersonalWebParts Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.UpdatePersonalWebParts)
			End If

			If (basePermission And SitePermissions.UseClientIntegration) = SitePermissions.UseClientIntegration Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.UseClientIntegration)
			End If

			If (basePermission And SitePermissions.UseRemoteAPIs) = SitePermissions.UseRemoteAPIs Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.UseRemoteAPIs)
			End If

			If (basePermission And SitePermissions.ViewPages) = SitePermissions.ViewPages Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.ViewPages)
			End If

			If (basePermission And SitePermissions.ViewUsageData) = SitePermissions.ViewUsageData Then
				result = result + PortalUtilities.GetBasePermissionString(SitePermissions.ViewUsageData)
			End If

			Dim retValue As String

			Dim index As Integer
			retValue = String.Empty

			' Drops the last character of the joined names. If nothing matched, an empty string is
			' returned.
			For index = 0 To result.Length - 2
				retValue = retValue + result(index)
			Next

			Return retValue

		End Function

		''' <summary>
		''' Splits permissionName into pieces and OR-s together the mask that ParsePermission
		''' returns for each one. showHiddenRights is passed to every ParsePermission call. Pieces
		''' that match no name add nothing.
		''' </summary>
		Public Shared Function ParsePermissionList(permissionName As String, Optional ByVal showHiddenRights As Boolean = False) As UInt64


			' The mask starts empty, and this is the value returned when no piece matches a name.
			Dim spComplete As SPBasePermissionsComplete = SPBasePermissionsComplete.EmptyMask
			Dim permissions As String()
			Try

				' Split removes every occurrence of the delimiter text, so none of the pieces
				' passed to ParsePermission contains it.
				permissions = Split(permissionName, PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.UseClientIntegration))

				' Each piece is matched whole by ParsePermission. White space left around a piece
				' therefore makes it match nothing, and it adds no bits.
				For ind As Integer = 0 To permissions.Length - 1
					' OR does not depend on order and ignores repeats, so duplicate names, or the
					' same names in a different order, give the same mask.
					spComplete = CType(spComplete Or ParsePermission(permissions(ind), showHiddenRights), SPBasePermissionsComplete)
				Next
			Catch ex1 As Exception
				' Any exception discards the bits already collected. The caller gets either the
				' complete mask or EmptyMask, never a partial one.
				spComplete = SPBasePermissionsComplete.EmptyMask

				' Only the message is logged. The input text is not, so reproducing a failure
				' needs the caller's value.
				ErrorLog.ActiveErrorLogWriter.WriteToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString, MethodInfo.GetCurrentMethod.Name, ex1.Message)
			End Try

			' Worked example: if one piece is the FullMask name and another is a hidden name, with
			' showHiddenRights True, the result is every FullMask bit plus that hidden bit.
			Return CType(spComplete, ULong)
		End Function


		''' <summary>
		''' Compares the whole of permissionName for equality with each known permission string.
		''' Text with extra characters, such as surrounding spaces or several names, matches
		''' nothing. Unknown text returns EmptyMask without logging or throwing. Only one branch can
		''' run, so the result carries the bits of at most one name.
		''' </summary>
		Public Shared Function ParsePermission(permissionName As String, Optional showHiddenRights As Boolean = False) As UInt64
			Dim retValue As SPBasePermissionsComplete = SPBasePermissionsComplete.EmptyMask

			' Each branch calls GetBasePermissionString again. A name late in the chain, such as
			' ViewVersions, the 36th visible test, costs 36 lookups before it matches. Whether the
			' comparison is case-sensitive depends on the Option Compare setting in force.
			If permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.AddAndCustomizePages) Then
				retValue = retValue Or SPBasePermissionsComplete.AddAndCustomizePages
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.AddDelPrivateWebParts) Then
				retValue = retValue Or SPBasePermissionsComplete.AddDelPrivateWebParts
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.AddListItems) Then
				retValue = retValue Or SPBasePermissionsComplete.AddListItems
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ApplyStyleSheets) Then
				retValue = retValue Or SPBasePermissionsComplete.ApplyStyleSheets
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ApplyThemeAndBorder) Then
				retValue = retValue Or SPBasePermissionsComplete.ApplyThemeAndBorder
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ApproveItems) Then
				retValue = retValue Or SPBasePermissionsComplete.ApproveItems
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.BrowseDirectories) Then
				retValue = retValue Or SPBasePermissionsComplete.BrowseDirectories
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.BrowseUserInfo) Then
				retValue = retValue Or SPBasePermissionsComplete.BrowseUserInfo
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.CancelCheckOut) Then
				retValue = retValue Or SPBasePermissionsComplete.CancelCheckOut
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.CreateAlerts) Then
				retValue = retValue Or SPBasePermissionsComplete.CreateAlerts
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.CreateGroups) Then
				retValue = retValue Or SPBasePermissionsComplete.CreateGroups
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.CreateSSCSite) Then
				retValue = retValue Or SPBasePermissionsComplete.CreateSSCSite
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.DeleteListItems) Then
				retValue = retValue Or SPBasePermissionsComplete.DeleteListItems
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.DeleteVersions) Then
				retValue = retValue Or SPBasePermissionsComplete.DeleteVersions
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.EditListItems) Then
				retValue = retValue Or SPBasePermissionsComplete.EditListItems
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.EditMyUserInfo) Then
				retValue = retValue Or SPBasePermissionsComplete.EditMyUserInfo
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.EmptyMask) Then
				' The EmptyMask name is recognised but OR-s EmptyMask into EmptyMask, so it
				' returns the same value as unknown text.
				retValue = retValue Or SPBasePermissionsComplete.EmptyMask
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.EnumeratePermissions) Then
				retValue = retValue Or SPBasePermissionsComplete.EnumeratePermissions
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.FullMask) Then
				' The FullMask name brings back every FullMask bit at once. This matches the
				' single name the shared ToPermissionString writes for such masks.
				retValue = retValue Or SPBasePermissionsComplete.FullMask
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.FullMaskComplete) Then
				' The FullMaskComplete name likewise returns the whole FullMaskComplete mask in
				' one step.
				retValue = retValue Or SPBasePermissionsComplete.FullMaskComplete
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManageAlerts) Then
				retValue = retValue Or SPBasePermissionsComplete.ManageAlerts
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManageLists) Then
				retValue = retValue Or SPBasePermissionsComplete.ManageLists
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManagePermissions) Then
				retValue = retValue Or SPBasePermissionsComplete.ManagePermissions
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManagePersonalViews) Then
				retValue = retValue Or SPBasePermissionsComplete.ManagePersonalViews
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManageSubWebs) Then
				retValue = retValue Or SPBasePermissionsComplete.ManageSubWebs
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ManageWeb) Then
				retValue = retValue Or SPBasePermissionsComplete.ManageWeb
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.Open) Then
				retValue = retValue Or SPBasePermissionsComplete.Open
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.OpenItems) Then
				retValue = retValue Or SPBasePermissionsComplete.OpenItems
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.UpdatePersonalWebParts) Then
				retValue = retValue Or SPBasePermissionsComplete.UpdatePersonalWebParts
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.UseClientIntegration) Then
				retValue = retValue Or SPBasePermissionsComplete.UseClientIntegration
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.UseRemoteAPIs) Then
				retValue = retValue Or SPBasePermissionsComplete.UseRemoteAPIs
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ViewFormPages) Then
				retValue = retValue Or SPBasePermissionsComplete.ViewFormPages
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ViewListItems) Then
				retValue = retValue Or SPBasePermissionsComplete.ViewListItems
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ViewPages) Then
				retValue = retValue Or SPBasePermissionsComplete.ViewPages
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ViewUsageData) Then
				retValue = retValue Or SPBasePermissionsComplete.ViewUsageData
			ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.ViewVersions) Then
				retValue = retValue Or SPBasePermissionsComplete.ViewVersions
			ElseIf showHiddenRights = True Then
				' With showHiddenRights False, a hidden name skips this block, and the method
				' returns EmptyMask, just as it does for unknown text.
				If permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission1) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission1
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission2) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission2
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission3) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission3
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission4) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission4
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission5) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission5
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission6) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission6
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission7) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission7
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission8) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission8
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission9) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission9
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission10) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission10
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission11) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission11
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission12) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission12
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission13) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission13
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission14) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission14
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission15) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission15
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission16) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission16
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission17) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission17
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission18) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission18
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission19) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission19
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission20) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission20
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenEnumeratePermission21) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenEnumeratePermission21
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenManageLists) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenManageLists
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenOpen1) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenOpen1
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenOpen2) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenOpen2
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenOpen3) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenOpen3
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenUseClientIntegration1) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenUseClientIntegration1
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenUseClientIntegration2) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenUseClientIntegration2
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenUseClientIntegration3) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenUseClientIntegration3
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenUseClientIntegration4) Then
					retValue = retValue Or SPBasePermissionsComplete.HiddenUseClientIntegration4
				ElseIf permissionName = PortalUtilities.GetBasePermissionString(SPBasePermissionsComplete.HiddenUseClientIntegration5) Then
					' This is the last of the 30 hidden tests. A name that matches none of them
					' leaves retValue at EmptyMask.
					retValue = retValue Or SPBasePermissionsComplete.HiddenUseClientIntegration5
				End If
			End If

			' Returned as ULong. ParsePermissionList casts each value back to
			' SPBasePermissionsComplete before OR-ing it in.
			Return CType(retValue, ULong)
		End Function

	End Class
End Namespace

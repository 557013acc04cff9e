' Fills the report grid with permission settings for the current report, read from two XML files
' under ActivityLogPath. The key file's single enabled entry matching _reportId supplies summary
' flag rows and, later, the site-group property blocks. The permission file supplies one section
' per user, with site-group and list sub-tables. Progress is reported per site-group block and
' then set to 100. Errors are logged, and the grid placeholder and auto-resize are always cleaned
' up at the end.
Imports System.IO
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.AllList
Imports Controls2
Imports Contracts

Namespace MappingWizard
Partial Public Class ActivityLogExporter
    Inherits ProcessTaskBase
    ''' <summary>
    ''' Output order is fixed: summary rows for the matched entry, then every user section, then the
    ''' site-group blocks of that same entry. The order of WriteRow calls is the row order in the
    ''' grid.
    ''' </summary>
    Private Sub LoadActivityLog()
        Dim _grv As DataGridView
        Try
            ' If the container's ContentView is not a DataGridView, CType throws here, and the
            ' outer Catch only logs the error.
            _grv = CType(CType(ReportGridContainer, GridContainer).ContentView, DataGridView)
            Me.Initialize_GridAppearance(_grv)
            GridHelper.FilteredGenericlist2(_grv)

            Dim _permXml As XElement = Nothing
            Dim _userXml As XElement = Nothing
            Dim xe As XElement = Nothing
            Dim _permXmlAvailable As Boolean = False

            ' A failure reading either file is logged and shown as a bold row, but the report goes
            ' on. If the key file loaded before the second file failed, _permXmlAvailable is
            ' already True, so the summary section still runs while _userXml stays Nothing.
            Try

                ' Plain string concatenation, so any path separator must already be in
                ' ActivityLogPath or in the constants.
                Dim _activityLogKeyFile As String = ActivityLogPath & Constants.ActivityLogKeyFilePath
                Dim _activityLogKeyPermissionFile As String = ActivityLogPath & Constants.ActivityLogKeyPermissionFilePath

                ' The key file becomes _permXml and gates the whole report. The key permission
                ' file becomes _userXml and drives the per-user section.
                If File.Exists(_activityLogKeyFile) Then
                    _permXml = XElement.Load(_activityLogKeyFile)
                    _permXmlAvailable = True
                End If

                If File.Exists(_activityLogKeyPermissionFile) Then
                    _userXml = XElement.Load(_activityLogKeyPermissionFile)
                End If

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ExceptionHeader, Messages.ExceptionKeyFileNotFound, exp.Message)
                WriteRow(_grv, New Object() {exp.Message}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
            End Try

            ' Without a loaded key file, the grid gets only the "no record" row and the final
            ' progress update.
            If _permXmlAvailable Then

                ' A deferred query: elements whose EnableUsers attribute is exactly the string
                ' "True" (case-sensitive) and whose parsed ReportID equals _reportId. Count and
                ' First each enumerate it again.
                Dim availableUserIds = (From data In _permXml.Elements Where (Not data.Attribute(Constants.EnableUsers) Is Nothing) AndAlso data.Attribute(Constants.EnableUsers).Value = "True" And Integer.Parse(data.Attribute(Constants.ReportID).Value) = _reportId)

                ' Only exactly one match produces summary rows. With zero or several matches, xe
                ' stays Nothing, which also empties the site-group blocks later.
                If availableUserIds.Count = 1 Then
                    xe = availableUserIds.First()
                    If Not xe Is Nothing Then
                        ' CBool accepts "True"/"False" text. A missing attribute throws, and the
                        ' outer Catch ends the whole report.
                        Dim userPermCohead As Boolean = CBool(xe.Attribute(Constants.UserPerm).Value)
                        Dim selectedUserCount As Integer = CInt(xe.Attribute(Constants.Usercount).Value)
                        Dim groupPermCohead As Boolean = CBool(xe.Attribute(Constants.GroupPerm).Value)
                        Dim selectUserPerm As Boolean = CBool(xe.Attribute(Constants.SelectUserPerms).Value)
                        ' Only one combination skips the warning and all summary rows: UserPerm
                        ' False, Usercount 0 or less, GroupPerm True, SelectUserPerms False. For
                        ' example, False/0/True/False jumps, while False/0/True/True writes the
                        ' warning.
                        If userPermCohead = False AndAlso selectedUserCount <= 0 Then
                            If groupPermCohead Then
                                If selectUserPerm = False Then
                                    GoTo errorcohead
                                End If
                            End If
                        End If
                        WriteRow(_grv, New Object() {Messages.UserandGroupPermissionSettingsReportWarning}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "") 'warning comes here
                        If userPermCohead Then
                            WriteRow(_grv, New Object() {Constants.AllUsers, ChooseLabel(userPermCohead)}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                            WriteRow(_grv, New Object() {Constants.ReportPath, ActivityLogPath & Constants.UserPermLogFilePath}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        End If

                        If selectedUserCount > 0 Then
                            WriteRow(_grv, New Object() {Constants.SelectedUserNum, selectedUserCount.ToString()}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        End If

                        ' The group row appears only when group permission is off. For the three
                        ' listed task types its value cell is blank; otherwise it shows
                        ' ChooseLabel(False).
                        If Not groupPermCohead Then
                            If TaskType = Constants.GeneralSecurity Or TaskType = Constants.ReportUserObjectAccessName Or TaskType = Constants.AccessPermissions Then
                                WriteRow(_grv, New Object() {Constants.GroupPermissions, ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                            Else
                                WriteRow(_grv, New Object() {Constants.AllPointPermissions, ChooseLabel(groupPermCohead)}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                            End If
                        End If

                        If selectUserPerm Then
                            WriteRow(_grv, New Object() {Constants.FilterbyPermission, ChooseLabel(selectUserPerm)}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        End If

                    End If
                End If
' Reached both by falling through and by the GoTo. The user section below runs whatever the
' summary outcome was.
errorcohead:

                ' Without the permission file, nothing below runs, including the site-group blocks
                ' and their progress updates.
                If Not _userXml Is Nothing Then
                    Dim cnt As Integer = 0
                    ' Counts every child of the permission root.
                    Dim userCounts As Integer = _userXml.Elements.Count()
                    For Each userdata In _userXml.Elements

                        ' Always empty here, so the third cell of each user's name row is blank.
                        Dim sTaskCaption As String = String.Empty
                        ' Each user section opens with a bold name row followed by four flag rows.
                        ' Every one of these attributes must exist, or the outer Catch ends the
                        ' report.
                        WriteRow(_grv, New Object() {userdata.Attribute(Constants.Username).Value, "", sTaskCaption}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                        WriteRow(_grv, New Object() {Constants.UserSitePermissions, ChooseLabel(CBool(userdata.Attribute(Constants.UserSitePerms).Value))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.AllGroups, ChooseLabel(CBool(userdata.Attribute(Constants.UserSiteAllGroups).Value))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.SpecificGroups, ChooseLabel(CBool(userdata.Attribute(Constants.UserSiteSpecificGroups).Value))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.ListPermissions, ChooseLabel(CBool(userdata.Attribute(Constants.UserListPerms).Value))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        ' Matching on LocalName ignores any XML namespace on the child elements.
                        Dim siteGroups = userdata.Elements().Where(Function(data) data.Name.LocalName = Constants.SiteGroupName)
                        If siteGroups.Count > 0 Then
                            WriteRow(_grv, New Object() {Constants.SiteGroups}, True, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopLeft, "")

                            WriteRow(_grv, New Object() {Constants.GroupName, Constants.Permission, Constants.SiteGroupPermission}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                            ' The flag is set fresh for every item, and a missing inherit
                            ' attribute counts as False. When it is True, the
                            ' CalledThroughinheritance text is appended to the name.
                            Dim isInheritedCall As Boolean = False
                            For Each sitegroupitem In siteGroups.ToList()
                                If sitegroupitem.Attribute(Constants.PERMISSIONS_Inherit_Attribute) IsNot Nothing Then
                                    isInheritedCall = Convert.ToBoolean(sitegroupitem.Attribute(Constants.PERMISSIONS_Inherit_Attribute).Value)
                                Else
                                    isInheritedCall = False
                                End If

                                ' IIf evaluates both branches and returns Object. The & operator
                                ' turns the result into the displayed string.
                                WriteRow(_grv, New Object() {sitegroupitem.Attribute(Constants.Username).Value & IIf(isInheritedCall, Constants.CalledThroughinheritance, ""), sitegroupitem.Attribute(Constants.Permission).Value, ChooseLabel(CBool(sitegroupitem.Attribute(Constants.GroupPermAllowed).Value))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                            Next
                        End If

                        Dim listjoins = userdata.Elements().Where(Function(data) data.Name.LocalName = Constants.ListGroupName)
                        If listjoins.Count > 0 Then
                            ' The list sub-table's bold caption is the ListGroupName constant
                            ' itself, the same name used to select these elements.
                            WriteRow(_grv, New Object() {Constants.ListGroupName}, True, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopLeft, "")

                            WriteRow(_grv, New Object() {Constants.ListNames, Constants.ListPerm}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                            For Each itemlistgroup In listjoins.ToList()
                                WriteRow(_grv, New Object() {itemlistgroup.Attribute(Constants.Username).Value, ChooseLabel(CBool(itemlistgroup.Attribute(Constants.ListAll).Value))}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                            Next

                        End If
                    Next


                    ' Site-group blocks come from the matched key-file entry, not from the user
                    ' file. With no single match the sequence is empty and the loop writes
                    ' nothing.
                    Dim groupData = If(xe Is Nothing, Enumerable.Empty(Of XElement)(), xe.Elements).Where(Function(data) data.Name.LocalName = Constants.SiteGroupsGroupName)


                    ' groupData.Count() inside the loop re-runs the Where filter on every pass.
                    ' ToList only snapshots the sequence being iterated.
                    For Each groups In groupData.ToList()

                        WriteRow(_grv, New Object() {Constants.SiteGroupsGroupName}, True, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.GroupProperties}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.Name, groups.Attribute(Constants.NameAttribute).Value, ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.Owner, groups.Attribute(Constants.OwnerAttribute).Value, ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        ' ValueSuffix is appended only to the description and auto-accept values.
                        WriteRow(_grv, New Object() {Constants.GroupDescription, groups.Attribute(Constants.GroupDescriptionAttribute).Value & Constants.ValueSuffix, ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.Permissions}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.ViewMembership, groups.Attribute(Constants.ViewMembershipAttribute).Value, ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.EditMembership, groups.Attribute(Constants.EditMembershipAttribute).Value, ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.MembershipRequests, groups.Attribute(Constants.MembershipRequestsAttribute).Value, ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.AutoAccept, groups.Attribute(Constants.AutoAcceptAttribute).Value & Constants.ValueSuffix, ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        WriteRow(_grv, New Object() {Constants.RequestEmail, groups.Attribute(Constants.RequestEmailAttribute).Value, ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        ' A blank two-cell row separates consecutive site-group blocks.
                        WriteRow(_grv, New Object() {"", ""}, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")

                        cnt += 1
                        ' cnt counts group blocks and is divided by the number of group blocks. VB "/"
                        ' divides as Double and CInt rounds half to even, so 2 of 4 gives 50 and 1
                        ' of 8 gives 12.5, which becomes 12.
                        ProgressNotifier.OnProcessStatusUpdate(CommonConstants.GetResult, CInt(cnt / groupData.Count() * 100))
                    Next

                End If

            Else
                ' Shown when the key file was absent or failed to load.
                WriteRow(_grv, New Object() {Messages.NoRecordFound}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "") 'no records
            End If

            ' Sent after every normal completion, even when the per-block updates already reached
            ' 100, so the caller always sees completion.
            ProgressNotifier.OnProcessStatusUpdate(CommonConstants.GetResult, 100)

        Catch e As Exception
            ' Uses the same messages as a file-load failure, but nothing is written to the grid
            ' here, so rows already written stay as they are.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ExceptionHeader, Messages.ExceptionKeyFileNotFound, e.Message)
        Finally
            ' Runs on success and failure alike, so the placeholder is removed and resizing ends
            ' even when the report stops partway.
            GridHelper.DestroyPlaceHolder(_grv)
            GridHelper.EndAutoResize(IntPtr.Zero)
        End Try
    End Sub
End Class
End Namespace

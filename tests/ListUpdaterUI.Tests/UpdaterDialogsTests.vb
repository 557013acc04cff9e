Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.Dockit.AllList.UIManagement
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 5 of the list updater: the update conditions of a task (UpdateConditionsDialog, the built copy of
''' BdcRecordLookup/RuleEditorForm) over a list of a site on the SharePoint stand-in (127.0.0.1, a free port).
''' </summary>
Public Class UpdaterDialogsTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "updater-dialogs-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _siteUrl As String
    Private ReadOnly _server As SharePointServer.StandInServer

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _siteUrl = "http://127.0.0.1:" & port & "/sites/updater"
        _server = New SharePointServer.StandInServer(New SharePointServer.ServerOptions With {.Port = port, .Root = Path.Combine(_root, "store"), .Version = "14.0.0.7015"})
        Dim projects As StoreList = SiteStore.CreateList(SiteStore.EnsureWeb(_siteUrl, "Updater", "TEST\admin"), "Projects", 100)
        projects.Fields.Add("<Field ID=""{" & Guid.NewGuid().ToString() & "}"" Name=""DueDate"" StaticName=""DueDate"" DisplayName=""Due Date"" Type=""DateTime"" SourceID=""{" & projects.Id.ToString() & "}"" />")
        projects.Fields.Add("<Field ID=""{" & Guid.NewGuid().ToString() & "}"" Name=""Budget"" StaticName=""Budget"" DisplayName=""Budget"" Type=""Number"" SourceID=""{" & projects.Id.ToString() & "}"" />")
        projects.Save()
        System.IO.File.WriteAllText(Path.Combine(SiteStore.HostFolder("127.0.0.1"), SharePointServer.Authenticator.AccountsFile), _
            New JArray(New JObject(New JProperty("LoginName", "TEST\admin"), New JProperty("Password", "admin-pw"), New JProperty("Provider", "windows"))).ToString())
        _server.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>The list as the wizard hands it on: 032's request manager (behind its request-parity check), its web, the list.</summary>
    Private Function ConnectList() As SPList
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase
        Dim manager As HttpRequestManager = CType(Activator.CreateInstance(GetType(HttpRequestManager), True), HttpRequestManager)
        Dim setField = Sub(name As String, value As Object) GetType(HttpRequestManager).GetField(name, flags).SetValue(manager, value)
        setField("_credentials", New NetworkCredential("admin", "admin-pw", "TEST"))
        setField("_provider", StsProvider.Default)
        setField("_authenticationMode", Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows)
        For Each kind As Type In New Type() {GetType(SoapRequestManager), GetType(RestRequestManager), GetType(CSOMRequestManager), GetType(RpcRequestManager)}
            setField("_remoteManager" & kind.Name.Replace("RequestManager", ""), Activator.CreateInstance(kind, flags, Nothing, New Object() {manager}, Nothing))
        Next
        Return manager.Connect(_siteUrl).Lists.Cast(Of SPList)().First(Function(list) list.Title = "Projects")
    End Function

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub ADateColumnTakesADateConditionThatOkSavesIntoTheTasksUpdateRules()
        Dim task As New TaskSettings()
        Using dialog As New UpdateConditionsDialog(task, ConnectList(), Constants.MappingView, New NetworkCredential("admin", "admin-pw", "TEST"))
            dialog.Show()
            WaitFor(Function() dialog.gcbFieldcombo.Items.Count > 1)
            ' The list's editable date column is offered; choosing it gives the date picker and no text operators.
            Dim dueDate As Integer = Enumerable.Range(0, dialog.gcbFieldcombo.Items.Count).First(Function(i) CType(dialog.gcbFieldcombo.Items(i), Pelvera.Dockit.AllList.UIManagement.FieldInfo).FieldInternalName = "DueDate")
            dialog.gcbFieldcombo.SelectedIndex = dueDate
            GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dialog.gcbFieldcombo, New Object() {EventArgs.Empty})
            Assert.True(dialog.ValueDate.Visible)
            Assert.False(dialog.ValueText.Visible)
            Assert.False(dialog.OperatorCombo.Items.Contains(OperatorText.Contains))

            dialog.OperatorCombo.SelectedItem = OperatorText.GreaterThan
            dialog.ValueDate.Value = New DateTime(2026, 1, 31)
            dialog.AndToFilterButton.PerformClick()
            dialog.OKButton.PerformClick()
        End Using
        Dim rule As UpdateRules = Assert.Single(task.metadataRules)
        Assert.Contains("DueDate", rule.InternalRule)
        Assert.Contains(OperatorText.GreaterThan, rule.InternalRule)
        Assert.True(task.UpdateRuleSettings.ApplyImportCondition)
    End Sub

    ''' <summary>A number column's condition keeps the number typed: 1.5 also reads as a date, but only a date column's value is stored as one.</summary>
    <Fact>
    Public Sub ANumberConditionThatAlsoReadsAsADateKeepsTheNumber()
        Dim task As New TaskSettings()
        Using dialog As New UpdateConditionsDialog(task, ConnectList(), Constants.MappingView, New NetworkCredential("admin", "admin-pw", "TEST"))
            dialog.Show()
            WaitFor(Function() dialog.gcbFieldcombo.Items.Count > 1)
            dialog.gcbFieldcombo.SelectedIndex = Enumerable.Range(0, dialog.gcbFieldcombo.Items.Count).First(Function(i) CType(dialog.gcbFieldcombo.Items(i), Pelvera.Dockit.AllList.UIManagement.FieldInfo).FieldInternalName = "Budget")
            GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dialog.gcbFieldcombo, New Object() {EventArgs.Empty})
            dialog.OperatorCombo.SelectedItem = OperatorText.GreaterThanOrEquals
            dialog.ValueText.Text = "1.5"
            dialog.AndToFilterButton.PerformClick()
            dialog.OKButton.PerformClick()
        End Using
        Dim rule As UpdateRules = Assert.Single(task.metadataRules)
        Assert.Contains("Budget", rule.InternalRule)
        Assert.Contains("1.5", rule.InternalRule)
    End Sub

    <Fact>
    Public Sub AFieldNameAddedAgainWithoutItsSpacesKeepsOneRowAndTakesTheNewType()
        Dim task As New TaskSettings()
        Using dialog As New BdcRecordLookup.FieldNameEditorDialog(task)
            dialog.Show()
            Application.DoEvents()
            dialog.FieldNameTextBox.Text = " Region "
            dialog.FieldTypeComboBox.SelectedIndex = 0
            dialog.AddButton.PerformClick()
            dialog.FieldNameTextBox.Text = "Region"
            dialog.FieldTypeComboBox.SelectedIndex = 1
            dialog.AddButton.PerformClick()
            dialog.OKButton.PerformClick()
            Dim field As FieldNameCollection = Assert.Single(task.FieldNameCollection)
            Assert.Equal("Region", field.DisplayName)
            Assert.Equal(dialog.FieldTypeComboBox.Items(1).ToString(), field.FieldType)
        End Using
    End Sub

    ''' <summary>The rules' Define Field dialog: a name typed with spaces around it is added trimmed, and added again with another type it retypes that one field.</summary>
    <Fact>
    Public Sub AFieldNameTypedWithSpacesIsAddedOnceAndRetyped()
        Dim task As New TaskSettings()
        Using dialog As New AddFieldsDialog(task)
            dialog.Show()
            dialog.FieldNameTextBox.Text = " Region "
            dialog.FieldTypeComboBox.Text = "Single Line Text"
            dialog.AddButton.PerformClick()
            dialog.FieldNameTextBox.Text = " Region "
            dialog.FieldTypeComboBox.Text = "Number"
            dialog.AddButton.PerformClick()
            dialog.OKButton.PerformClick()
        End Using
        Dim field As FieldNameCollection = Assert.Single(task.FieldNameCollection)
        Assert.Equal("Region|Number", field.DisplayName & "|" & field.FieldType)
    End Sub

End Class

' Lets the user pick one column name from the lookup file's content table and hands it back
' through FieldName with a group-dependent suffix attached. Load fills the second list group with
' the table's column names, but only when the lookup has a file name, and then selects the first
' item. The OK handler reads the first selected item and closes the dialog with OK. With nothing
' selected it leaves the result at None, so the dialog stays open. The caller should read
' FieldName only after an OK result.
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports System.Windows.Forms
Imports AllListUpdatingWizard

Namespace BdcRecordLookup
Public Class FieldPickerDialog
    Private _fieldName As String
    Private _taskSettings As TaskSettings

    Public Property FieldName() As String
        Get
            Return Me._fieldName
        End Get
        Set(ByVal value As String)
            Me._fieldName = value
        End Set
    End Property

    Public Sub New(ByVal TaskSettings As TaskSettings)
        MyBase.New()
        Me._taskSettings = TaskSettings
        Me.InitializeComponent()
    End Sub

    Private Sub FieldListForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not String.IsNullOrEmpty(Me._taskSettings.Lookup.FileName) Then
            ' Index 1 is the second group, so the list must already hold at least two groups when
            ' Load runs, or this lookup throws.
            Dim fieldGroup As ListViewGroup = Me.FieldList.Groups.Item(1)
            For Each column As DataColumn In Me._taskSettings.Lookup.ContentTable.Columns
                Dim item As New ListViewItem(column.ColumnName, fieldGroup)
                Me.FieldList.Items.Add(item)
            Next
        End If
        ' Preselecting the first item lets OK succeed without a click whenever any item exists.
        If Me.FieldList.Items.Count > 0 Then Me.FieldList.Items.Item(0).Selected = True

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        Dim result As DialogResult = New DialogResult
        If Me.FieldList.SelectedItems.Count <> 0 Then
            ' Because the header comparison ignores case, an item whose group header matches
            ' Group1Header gets the first suffix and every other item gets the second.
            If String.Equals(Me.FieldList.SelectedItems.Item(0).Group.Header, ResourceStrings.Group1Header, StringComparison.InvariantCultureIgnoreCase) Then
                Me._fieldName = Me.FieldList.SelectedItems.Item(0).Text & ResourceStrings.Group1ContainPrefix
            Else
                Me._fieldName = Me.FieldList.SelectedItems.Item(0).Text & ResourceStrings.Group2ContainPrefix
            End If
            result = System.Windows.Forms.DialogResult.OK
        Else
            ' None keeps the form open, so pressing OK with no selection does nothing visible.
            result = System.Windows.Forms.DialogResult.None
        End If
        Me.DialogResult = result
    End Sub
End Class
End Namespace

' Lets the user pick a field from a grouped list. On load, the lookup table's columns fill the
' second group. OK turns the selected item into FieldName with a suffix chosen by its group and
' sets DialogResult, so callers read FieldName after an OK result.
Imports Pelvera.Dockit.AllList.Updating
Imports System.Windows.Forms

Namespace Pelvera.Dockit.AllList.UIManagement
Public Class PropertyList
    Private _fieldName As String
    Private _tasksetting As Pelvera.Dockit.AllList.Updating.Model.TaskSettings
    Public Property FieldName() As String
        Get
            Return _fieldName
        End Get
        Set(ByVal value As String)
            _fieldName = value
        End Set
    End Property
    Public Sub New(ByVal tasksettings As Model.TaskSettings)
        _tasksetting = tasksettings
        InitializeComponent()
    End Sub
    Private Sub PropertyList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skipped when the lookup file name is Nothing or empty, so no lookup columns are listed
        ' then.
        If String.IsNullOrEmpty(_tasksetting.Lookup.FileName) = False Then
            Dim grouplookup As ListViewGroup = FieldList.Groups(1)

            For Each lookupitem As DataColumn In _tasksetting.Lookup.ContentTable.Columns

                Dim lookupitems As ListViewItem = New ListViewItem(lookupitem.ColumnName, grouplookup)
                FieldList.Items.Add(lookupitems)

            Next

        End If
        ' Preselecting the first item lets OK succeed without the user clicking a row.
        If FieldList.Items.Count > 0 Then
            FieldList.Items(0).Selected = True
        End If

    End Sub
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Dim selectedcolumn As DialogResult = New DialogResult

        If FieldList.SelectedItems.Count <> 0 Then
            ' The suffix depends on the item's group, matched on header text with case ignored.
            If String.Equals(FieldList.SelectedItems(0).Group.Header, ad.oz(), StringComparison.InvariantCultureIgnoreCase) Then
                _fieldName = FieldList.SelectedItems(0).Text & ad.bgt()

            Else
                _fieldName = FieldList.SelectedItems(0).Text & ad.bgu()

            End If

            selectedcolumn = System.Windows.Forms.DialogResult.OK
        Else
            ' A DialogResult of None keeps a modal form open, so OK with nothing selected leaves
            ' the dialog showing.
            selectedcolumn = System.Windows.Forms.DialogResult.None

        End If
        Me.DialogResult = selectedcolumn

    End Sub
End Class
End Namespace

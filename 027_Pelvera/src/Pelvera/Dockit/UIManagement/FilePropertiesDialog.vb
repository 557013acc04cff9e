' Lets the user pick file properties from two checked lists, each with a select-all box, and
' choose between two radio options. Clicking OK appends every checked entry to SelectedProperties,
' first-list entries before second-list entries. AllowOverwrite reflects which radio button is
' checked.
Imports System.Collections.Generic

Namespace Pelvera.Dockit.UIManagement
Public Class FilePropertiesDialog

    ''' <summary>
    ''' The setter replaces this list, so OK appends into whatever list a caller assigned; nothing
    ''' here clears it.
    ''' </summary>
    Private _selectedProperties As New List(Of String)
    Private _overwrite As Boolean
    Private _hasfired As Boolean

    Public Property SelectedProperties() As List(Of String)
        Get
            Return _selectedProperties
        End Get
        Set(ByVal value As List(Of String))
            _selectedProperties = value
        End Set
    End Property

    Public Property AllowOverwrite() As Boolean
        Get
            Return _overwrite
        End Get
        Set(ByVal value As Boolean)
            _overwrite = value
        End Set
    End Property

    Private Sub FilePropertiesSelectAllCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilePropertiesSelectAllCheckBox.CheckedChanged

        DoSelectAll(FilePropertiesSelectAllCheckBox.Checked)

    End Sub

    ''' <summary>
    ''' Forces every item in the first list to the select-all box's state; an empty list skips the
    ''' loop.
    ''' </summary>
    Private Sub DoSelectAll(ByVal SelectFileProperties As Boolean)

        Dim i As Integer

        For i = 0 To ColumnsListBox1.Items.Count - 1
            ColumnsListBox1.SetItemChecked(i, SelectFileProperties)
        Next

    End Sub

    Private Sub DoSelectAllAdvancedProperties(ByVal SelectFileAdvancedProperties As Boolean)

        Dim i As Integer

        For i = 0 To ColumnsListBox2.Items.Count - 1
            ColumnsListBox2.SetItemChecked(i, SelectFileAdvancedProperties)
        Next

    End Sub

    Private Sub FileAdvancedPropertiesSelectAllCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileAdvancedPropertiesSelectAllCheckBox.CheckedChanged

        DoSelectAllAdvancedProperties(FileAdvancedPropertiesSelectAllCheckBox.Checked)

    End Sub

    ''' <summary>
    ''' Items are added in their list order, and each checked item is converted to String by the
    ''' loop variable.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        For Each s As String In ColumnsListBox1.CheckedItems
            _selectedProperties.Add(s)
        Next

        For Each s As String In ColumnsListBox2.CheckedItems
            _selectedProperties.Add(s)
        Next

    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler, so switching either way updates the flag; selecting
    ''' UseMetadataRadioButton sets it to False.
    ''' </summary>
    Private Sub UseFilePropertiesRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseFilePropertiesRadioButton.CheckedChanged, UseMetadataRadioButton.CheckedChanged

        _overwrite = UseFilePropertiesRadioButton.Checked

    End Sub
End Class
End Namespace

' A modal dialog that asks for a custom column name and a group. Load preselects the first group.
' OK checks that the trimmed name is not blank, then stores the group and name for the ColumnName
' and Group properties. It closes with DialogResult OK only when the name is not already in the
' list tied to the chosen group; exceptions in that check are logged.
Imports System.Collections.Generic
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Namespace SharePointConnection
Public Class ColumnNameDialog

    ''' <summary>
    ''' Both lists start empty in the constructor and grow only on accepted OK clicks, so duplicate
    ''' checks cover names taken by this dialog instance.
    ''' </summary>
    Private ColumnNames As List(Of String)
    Private ServiceColumnNames As List(Of String)
    Dim _columnname As String
    Dim _groupname As String

    Sub New()
        ColumnNames = New List(Of String)()
        ServiceColumnNames = New List(Of String)()
        InitializeComponent()
    End Sub

    ReadOnly Property ColumnName() As String
        Get
            Return _columnname
        End Get
    End Property

    ReadOnly Property [Group]() As String
        Get
            Return _groupname
        End Get
    End Property
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If ValidateDefaults() = True Then
            _groupname = groupComboBox.SelectedItem.ToString()
            _columnname = txtColumnName.Text.Trim()
            Try
                ' Index 1 checks and records names in ColumnNames; index 0 or any other index uses
                ' ServiceColumnNames.
                If (groupComboBox.SelectedIndex = 1) Then 'Service Coloumn
                    If Not ColumnNames.Contains(_columnname) Then
                        ColumnNames.Add(_columnname)
                        ' Setting DialogResult closes the modal dialog; on a duplicate it stays
                        ' unset, so the dialog remains open for another name.
                        DialogResult = Windows.Forms.DialogResult.OK
                    Else
                        MessageBox.Show(StringResources.TheLink + _columnname + StringResources.TheColumnalreadyexists, "Create Custom Column", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else

                    If Not ServiceColumnNames.Contains(_columnname) Then
                        ServiceColumnNames.Add(_columnname)
                        DialogResult = Windows.Forms.DialogResult.OK
                    Else
                        MessageBox.Show(StringResources.TheLink + _columnname + StringResources.TheServiceColumnalreadyexists, "Create Custom Column", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("CustomColumnDialog", StringResources.FunctionCmdOkClick, ex.Message)
            End Try
        End If
    End Sub
    Private Function ValidateDefaults() As Boolean
        ' A name of only spaces trims to empty and is rejected like a blank one.
        If txtColumnName.Text.Trim() = "" Then
            MessageBox.Show(StringResources.Pleaseentercolumnname, "Create Custom Column", MessageBoxButtons.OK, MessageBoxIcon.Information)
            If txtColumnName.CanFocus Then
                txtColumnName.Focus()
            End If
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub CustomColumnDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Preselecting index 0 means SelectedItem is set before the OK click reads it.
        groupComboBox.SelectedIndex = 0
    End Sub
End Class
End Namespace

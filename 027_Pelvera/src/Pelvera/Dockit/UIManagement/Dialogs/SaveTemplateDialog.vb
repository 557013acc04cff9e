' Collects a template name, validates it when OK is clicked, and exposes the accepted trimmed name
' through DestinationName. The checks run in order: empty, over 100 characters, the reserved word
' Default or an invalid file name, then an existing template. The first failure shows a warning
' and leaves the dialog open. Only a name that passes every check is stored, and only then is the
' result set to OK.
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Dockit.UIManagement.Dialogs
Public Class SaveTemplateDialog


#Region "Member Variables "

    Private _sourceName As String
    ''' <summary>
    ''' Set only in cmdOK_Click after every check passes, so it is Nothing until then.
    ''' </summary>
    Private _destinationName As String
    Private _userName As String
    Private _password As String
    Private _templateManager As Pelvera.DocKIT.Controls.MappingSettings

#End Region

#Region "Constructor"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Properties"


    Public ReadOnly Property DestinationName() As String
        Get
            Return _destinationName
        End Get
    End Property

#End Region

#Region "Private Methods"


    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim Result As Boolean = False
        Dim Name As String = txtDestinationName.Text.Trim()
        _templateManager = Pelvera.DocKIT.Controls.MappingSettings.CreateInstance("", False)
        If Name.Length = 0 Then
            MessageBox.Show(My.Resources.TEMPLATENAME_VALIDATIONERROR, My.Resources.MseasyTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf Name.Length > 100 Then
            MessageBox.Show(My.Resources.TEMPLATELENGTH_VALIDATION, My.Resources.MseasyTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf Name = "Default" Or Name = "default" Or Name.StartsWith("Default") Or Name.Contains("Default") Or Not Pelvera.DMS.TaskManager.IsValidFileName(Name) Then
            MessageBox.Show(Me, String.Format(My.Resources.INVALIDFILENAME, "Default"), My.Resources.MseasyTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' The duplicate lookup runs only after the name passes the format checks.
            If (Pelvera.DocKIT.Controls.MappingSettings.IsTemplateExists(Name, False) = True) Then
                MessageBox.Show(My.Resources.DUPLICATENAME_ERROR + Name + My.Resources.SUFFIX, _
               My.Resources.MseasyTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                Result = True
            End If
        End If

        If Result = True Then
            Try

                _destinationName = txtDestinationName.Text.Trim()
                Cursor.Current = Cursors.WaitCursor

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SaveTemplateDialog", String.Empty, DestinationName, ex.Message)

            Finally
                ' Being in Finally, this closes the dialog with OK even if the Try body threw.
                DialogResult = System.Windows.Forms.DialogResult.OK
            End Try
        End If

    End Sub

    Private Sub CenterMe()
        'Get the screen height and width to center the dialog
        Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Height
        Dim remainingWidth As Integer = screenHeight - Me.Width
        Dim remainingHeight As Integer = screenWidth - Me.Height
        ' With a 1920-pixel-wide screen and a 400-pixel form, x is (1920 - 400) / 2 = 760.
        Me.Location = New Point(CInt(remainingWidth / 2), CInt(remainingHeight / 2))
    End Sub

    Private Sub NewTemplateDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CenterMe()
    End Sub

#End Region

End Class
End Namespace

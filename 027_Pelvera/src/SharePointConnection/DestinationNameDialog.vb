' Collects a destination name, checks it against an ordered set of rules and warns about the first
' rule it breaks. The rules are: not empty, at most 100 characters, not already existing, no
' reserved marker, and valid path characters. When the name passes, the trimmed name is stored and
' the dialog closes with OK. On load, the form centers itself on the primary screen.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.Controls.MappingSettings

Imports System.Data.SqlClient
Imports Pelvera.DocKIT.Controls
Imports TaskWizard

Namespace SharePointConnection
Public Class DestinationNameDialog

    Private _destinationFile As String
    Private _destinationName As String

    Private _destinationFolder As String
    Private _destinationList As String

    Private _mappingSettings As MappingSettings

    Sub New()
        ' This call is required by the designer.        
        InitializeComponent()

    End Sub

    Public ReadOnly Property DestinationName() As String
        Get
            ' Stays Nothing until the OK click passes validation, so callers should read it only
            ' after an OK result.
            Return _destinationName
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim lblnIsValid As Boolean = False
        ' Trimming means "  Sales " is checked as "Sales", and a name of only spaces counts as
        ' empty.
        Dim strName As String = txtDestinationName.Text.Trim()

        _mappingSettings = GetDefaultFile("")

        ' Only the first failing check shows a warning, and the dialog stays open so the user can
        ' edit the name.
        If strName.Length = 0 Then
            MessageBox.Show(UiText.EmptyDestinationNameMessage, UiText.DataExtractorCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ElseIf strName.Length > 100 Then
            MessageBox.Show(UiText.DestinationNameTooLongMessage, UiText.DataExtractorCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ElseIf Exists(strName) Then
            MessageBox.Show(UiText.DestinationExistsPrefix & strName & UiText.DestinationExistsSuffix, UiText.DataExtractorCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf strName = UiText.ReservedMarker Or strName = UiText.ReservedMarkerAlt Then
            MessageBox.Show(UiText.ReservedNameMessage, UiText.DataExtractorCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ElseIf strName.StartsWith(UiText.ReservedMarker) Then
            MessageBox.Show(UiText.ReservedStartMessage, UiText.DataExtractorCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        ElseIf strName.Contains(UiText.ReservedMarker) Then
            MessageBox.Show(UiText.ReservedCharacterMessage, UiText.DataExtractorCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)


        ElseIf Not NameRules.PathRules.IsValidName(strName) Then
            MessageBox.Show(Me, String.Format(UiText.InvalidCharactersFormat, UiText.InvalidCharactersList), UiText.DataExtractorCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            
        Else
            lblnIsValid = True

        End If

        If lblnIsValid Then
            Try
                _destinationName = txtDestinationName.Text.Trim()
                Cursor.Current = Cursors.WaitCursor


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.DestinationFormName, UiText.SaveDestinationError, DestinationName, ex.Message)

            Finally
                ' Because this is in Finally, the dialog closes with OK even after a logged
                ' exception.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK

            End Try

        End If

    End Sub

    Private Sub CenterForm()
        Dim intScreenWidth, intScreenHeight As Integer
        Dim intXCoordinate, intYCoordinate As Integer

        intScreenWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        intScreenHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height

        ' For example, a 1920-wide screen and a 400-wide form give 1520, which is halved to 760
        ' below.
        intXCoordinate = intScreenWidth - Width
        intYCoordinate = intScreenHeight - Height

        Location = New Point(intXCoordinate / 2, intYCoordinate / 2)
    End Sub

    ''' <summary>
    ''' Centering runs at load, once Width and Height hold the form's real size.
    ''' </summary>
    Private Sub DestinationFile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CenterForm()
    End Sub
End Class
End Namespace

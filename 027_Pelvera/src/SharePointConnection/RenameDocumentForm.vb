' A dialog that asks for a new name for a source item, checks it when OK is clicked and keeps it
' for the caller. The constructor fills the source name and fixes the selection value, which
' decides which lookup the OK handler builds to test for name conflicts. The handler runs its
' checks in a fixed order, and the first failure shows a warning and leaves the dialog open. Only
' when every check passes does it store the trimmed name in DestinationName and set DialogResult
' to OK, so the caller should read DestinationName only after an OK result.
Imports Pelvera.DocKIT.Controls

Namespace SharePointConnection
Public Class RenameDocumentForm

    Private mstrSourceName As String
    Private mstrDestinationName As String
    Private mstrConflictSolution As String
    Private mstrPswd As String
    Private mMappingSettings As MappingSettings
    Private mPermissionsMappingSettings As PermissionsMappingSettings
    Private mblnIsDestinationConflictCheck As Boolean = True
    ''' <summary>
    ''' Selection value: 0 checks conflicts against MappingSettings, 1 to 3 against
    ''' PermissionsMappingSettings with different flags, and any other value against a
    ''' CharacterConverter.
    ''' </summary>
    Private mintSelectionQues As Integer
    Private List As AppEnvironmentHost.CharacterConverter

    Public Sub New(ByVal strSourceName As String, Optional ByVal blnIsDestinationConflictCheck As Boolean = True, Optional ByVal intSelectionQues As Integer = 0)
        MyBase.New()

        InitializeComponent()
        ' Runs after InitializeComponent because the SourceName setter writes to txtSourceName.
        SourceName = strSourceName
        mblnIsDestinationConflictCheck = blnIsDestinationConflictCheck
        mintSelectionQues = intSelectionQues
    End Sub
    ' Source Name
    Public Property SourceName() As String
        Get
            Return mstrSourceName
        End Get
        Set(ByVal Value As String)
            mstrSourceName = Value
            ' Keeps the text box in step with the field, since the OK handler compares against the
            ' text box rather than the field.
            txtSourceName.Text = Value
        End Set
    End Property
    Public ReadOnly Property DestinationName() As String
        Get
            ' Stays Nothing until a click on OK passes validation.
            Return mstrDestinationName
        End Get
    End Property

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim strDestinationName As String
        Dim blnSucceeded As Boolean = False
        strDestinationName = txtDestinationName.Text.Trim()
        ' The selection value never changes after construction, so every click builds the same one
        ' of the three lookups and the other two stay Nothing.
        If mintSelectionQues = 0 Then
            mMappingSettings = MappingSettings.CreateInstance("")
        ElseIf mintSelectionQues = 1 Then
            mPermissionsMappingSettings = PermissionsMappingSettings.CreateInstance("", False, True)
        ElseIf mintSelectionQues = 2 Then
            mPermissionsMappingSettings = PermissionsMappingSettings.CreateInstance("", True, False)
        ElseIf mintSelectionQues = 3 Then
            mPermissionsMappingSettings = PermissionsMappingSettings.CreateInstance("", False, False)
        Else
            List = New AppEnvironmentHost.CharacterConverter
        End If
        ' The input is trimmed first, so "   " counts as empty and gets the first warning.
        If strDestinationName.Length = 0 Then
            MessageBox.Show(TaskWizard.UiText.dlh(), TaskWizard.UiText.eon(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf strDestinationName.Length > 100 Then
            MessageBox.Show(TaskWizard.UiText.dlj(), TaskWizard.UiText.eon(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf String.Compare(strDestinationName, txtSourceName.Text, True) = 0 Then
            MessageBox.Show(TaskWizard.UiText.eoo(), TaskWizard.UiText.eon(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf (Not (List Is Nothing) AndAlso List.NamedItem(strDestinationName)) Or (Not (mMappingSettings Is Nothing) AndAlso mMappingSettings.Contains(strDestinationName)) Or (Not (mPermissionsMappingSettings Is Nothing) AndAlso mPermissionsMappingSettings.Contains(strDestinationName, IIf(mintSelectionQues = 2, True, False), IIf(mintSelectionQues = 1, True, False))) Then
            MessageBox.Show(TaskWizard.UiText.dlk() & strDestinationName & TaskWizard.UiText.dll(), TaskWizard.UiText.eon(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf strDestinationName = TaskWizard.UiText.dlm() Or strDestinationName = TaskWizard.UiText.dln() Then
            MessageBox.Show(TaskWizard.UiText.dlo(), TaskWizard.UiText.eon(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf strDestinationName.StartsWith(TaskWizard.UiText.dlm()) Then
            MessageBox.Show(TaskWizard.UiText.dlp(), TaskWizard.UiText.eon(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf strDestinationName.Contains(TaskWizard.UiText.dlm()) Then
            MessageBox.Show(TaskWizard.UiText.dlq(), TaskWizard.UiText.eon(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Check for invalid characters
        ElseIf NameRules.PathRules.InvalidCharsExist(strDestinationName) Then
            MessageBox.Show(Me, String.Format(TaskWizard.UiText.dlr(), TaskWizard.UiText.dls()), TaskWizard.UiText.eon(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' All validations have passed
            blnSucceeded = True
        End If
        If blnSucceeded Then
            Try
                mstrDestinationName = Me.txtDestinationName.Text.Trim
                Cursor.Current = Cursors.WaitCursor
            Catch Ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.UiText.eop(), TaskWizard.UiText.dlu(), DestinationName, Ex.Message)
            Finally
                ' Sitting in Finally, this sets OK even when the Catch branch has logged an error,
                ' as long as validation passed.
                Me.DialogResult = DialogResult.OK
            End Try
        End If
    End Sub
End Class
End Namespace

' Shows a dialog that takes a name for a new template in a chosen group, checks it, and closes
' with OK when the name is accepted. The caller's group number is stored by the constructor and
' turned into a combo box position on Load. On save, the combo position decides which settings
' object is built and which existence check applies. The name checks then run in a fixed order,
' and the first one that fails shows its message and keeps the dialog open. Only an accepted name
' is stored in DestinationName, which callers read together with GroupName after an OK result.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica
Imports Pelvera.XPlica.UIManagement

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class NewMappingTemplateDialog

    Private _sourceName As String
    Private _destinationName As String
    Private _userName As String
    Private _password As String
    ''' <summary>
    ''' Used by combo positions 1, 2 and 5, each with its own flag pattern for CreateInstance; the
    ''' existence check for that position uses the same pattern.
    ''' </summary>
    Private _templateManager As UserMappingSettings
    Private _columnMappingSettings As MappingSettings
    Private _defaultReferenceMapping As DefaultReferenceMapping
    Private _columnCreationOptions As ColumnCreationOptionsmanager
    Private _listcreateOptions As ListTemplateOptionsManager
    ''' <summary>
    ''' Group number passed in by the caller; the Load handler maps it to a combo position through
    ''' the index fields below.
    ''' </summary>
    Private _templateGroup As Integer
    Private _columnMappingIndex As Integer = 0
    Private _domainMappingIndex As Integer = 1
    Private _userMappingIndex As Integer = 2
    Private _siteTemplateMappingIndex As Integer = 3
    ''' <summary>
    ''' No Select case in Load matches 6, so a group of 6 leaves the combo at position 0.
    ''' </summary>
    Private _favoriteIndex As Integer = 6
    Private _referenceColumnIndex As Integer = 4
    Private _permissionMappingIndex As Integer = 5
    ''' <summary>
    ''' The group is only stored here, because the combo box is set later in the Load handler.
    ''' </summary>
    Public Sub New(ByVal selectedNodeindex As Integer)
        InitializeComponent()
        _templateGroup = selectedNodeindex
    End Sub

    ''' <summary>
    ''' Holds Nothing until a name passes every check in the save handler.
    ''' </summary>
    ReadOnly Property DestinationName() As String
        Get
            Return _destinationName
        End Get
    End Property
    ''' <summary>
    ''' Returns the text of the selected combo item, not the stored group number.
    ''' </summary>
    ReadOnly Property GroupName() As String
        Get
            Return cboGroup.SelectedItem.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Runs for the Save button. The trimmed name is used both for building the settings object and
    ''' for every check below.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim proceed As Boolean = False
        Dim newFoldername As String = txtDestinationName.Text.Trim()
        ' The settings object is built before any check runs, so it also exists for a rejected
        ' name; position 4 needs this, because its Exists check is called on the instance.
        If cboGroup.SelectedIndex = 1 Then
            _templateManager = UserMappingSettings.CreateInstance(newFoldername, False, True, False, False)
        ElseIf cboGroup.SelectedIndex = 2 Then
            _templateManager = UserMappingSettings.CreateInstance(newFoldername, True, False, False, False)
        ElseIf cboGroup.SelectedIndex = 0 Then
            _columnMappingSettings = MappingSettings.CreateInstance(newFoldername, False)
        ElseIf cboGroup.SelectedIndex = 4 Then
            _defaultReferenceMapping = New DefaultReferenceMapping(False)
        ElseIf cboGroup.SelectedIndex = 7 Then
            _columnCreationOptions = New ColumnCreationOptionsmanager()
        ElseIf cboGroup.SelectedIndex = 5 Then
            _templateManager = UserMappingSettings.CreateInstance(newFoldername, False, False, True, False)
        Else
            _listcreateOptions = ListTemplateOptionsManager.CreateInstance(newFoldername, False)
        End If
        ' Only the first failing condition shows a message, and proceed stays False. For example,
        ' a 101-character name is stopped here before any existence lookup.
        If newFoldername.Length = 0 Then
            MessageBox.Show(LanguageText.PleaseTypeTemplateNameThatYouWantToUse, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtDestinationName.Focus()
        ElseIf newFoldername.Length > 100 Then
            MessageBox.Show(LanguageText.TemplateNameMustBeLessThanOrequalTo100Characters, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf cboGroup.SelectedIndex = 1 AndAlso UserMappingSettings.IsTemplateExists(newFoldername, False, True, False, False) Then
            MessageBox.Show(LanguageText.TemplateString + newFoldername + LanguageText.AlreadyExists, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf cboGroup.SelectedIndex = 2 AndAlso UserMappingSettings.IsTemplateExists(newFoldername, True, False, False, False) Then
            MessageBox.Show(LanguageText.TemplateString + newFoldername + LanguageText.AlreadyExists, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf cboGroup.SelectedIndex = 5 AndAlso UserMappingSettings.IsTemplateExists(newFoldername, False, False, True, False) Then
            MessageBox.Show(LanguageText.TemplateString + newFoldername + LanguageText.AlreadyExists, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf cboGroup.SelectedIndex = 0 AndAlso MappingSettings.IsTemplateExists(newFoldername, False) Then
            MessageBox.Show(LanguageText.TemplateString + newFoldername + LanguageText.AlreadyExists, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf cboGroup.SelectedIndex = 4 AndAlso _defaultReferenceMapping.Exists(newFoldername) Then
            MessageBox.Show(LanguageText.TemplateString + newFoldername + LanguageText.AlreadyExists, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf cboGroup.SelectedIndex = 7 AndAlso ColumnCreationOptionsmanager.IsTemplateExists(newFoldername, False) Then
            MessageBox.Show(LanguageText.TemplateString + newFoldername + LanguageText.AlreadyExists, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf cboGroup.SelectedIndex = 3 AndAlso ListTemplateOptionsManager.IsTemplateExists(newFoldername, False) Then
            MessageBox.Show(LanguageText.TemplateString + newFoldername + LanguageText.AlreadyExists, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf newFoldername = LanguageText.DefaultTemplate Or newFoldername = LanguageText.SystemTemplate Then
            MessageBox.Show(LanguageText.TemplateNameNotAllowed, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf newFoldername.StartsWith(LanguageText.DefaultTemplate) Then
            MessageBox.Show(LanguageText.TemplateNameNotStartingWithDefault, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf newFoldername.Contains(LanguageText.DefaultTemplate) Then
            MessageBox.Show(LanguageText.TemplateNameMustNotContainDefault, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf TaskManagerBase.IsValidFileName(newFoldername) Then
            proceed = True
        Else
            MessageBox.Show(Me, String.Format(LanguageText.TemplateNameInvalid, LanguageText.InvalidCharacters), Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        If proceed Then
            Try
                _destinationName = txtDestinationName.Text.Trim()
                Cursor.Current = Cursors.WaitCursor
            Catch ex As Exception
                ' DestinationName has already been assigned if the failure came after the name was
                ' stored.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageText.CreatingTemplate, LanguageText.CreateTemplateExceptionLogMessage, DestinationName, ex.Message)
            Finally
                ' Because this runs in Finally, the dialog closes with OK even if the Try body
                ' throws.
                MyBase.DialogResult = DialogResult.OK
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Centers the form on the primary screen by halving the spare space. For example, a 400-pixel
    ''' form on a 1920-pixel screen gets X = (1920 - 400) / 2 = 760.
    ''' </summary>
    Private Sub CenterMe()
        Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        Dim centralX As Integer = screenWidth - Me.Width
        Dim centralY As Integer = screenHeight - Me.Height
        Me.Location = New Point(CInt(centralX / 2), CInt(centralY / 2))
    End Sub
    Private Sub NewTemplateDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sets a default position so the combo always has a selection, even when the group matches
        ' no case below.
        cboGroup.SelectedIndex = 0
        CenterMe()
        Select Case _templateGroup
            Case _columnMappingIndex
                cboGroup.SelectedIndex = 0
            Case _domainMappingIndex
                cboGroup.SelectedIndex = 1
            Case _userMappingIndex
                cboGroup.SelectedIndex = 2
            Case _siteTemplateMappingIndex
                cboGroup.SelectedIndex = 3
            Case _referenceColumnIndex
                cboGroup.SelectedIndex = 4
            Case _permissionMappingIndex
                cboGroup.SelectedIndex = 5
        End Select
    End Sub

    ''' <summary>
    ''' Cancel sets no field, so DestinationName keeps Nothing unless a save already succeeded.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

    End Sub
End Class
End Namespace

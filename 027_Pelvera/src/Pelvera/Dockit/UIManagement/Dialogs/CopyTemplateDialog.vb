' A modal form that collects a name for a copy of an existing template and accepts the name only
' after it passes validation. The constructor shows the source name and stores an index that picks
' which template store to check. On each OK click the handler creates the settings object for that
' index, then runs checks in order: empty, too long, reserved or invalid name, same as the source,
' already taken. The first failing check shows a warning and leaves the form open. If every check
' passes, the trimmed name is exposed through DestinationName and the dialog closes with OK.
#Region "Imports"

Imports DMS = Pelvera.DMS
Imports ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog

Imports Dockit_UIManagement_I18N = Pelvera.Dockit.UIManagement.DockitUIManagementI18N.I18NStrings

Imports Pelvera.Dockit.UIManagement.Extensions
Imports Pelvera.DMS.Controls

#End Region

Namespace Pelvera.Dockit.UIManagement.Dialogs
Public Class CopyTemplateDialog

#Region " Private Variables "

    Private _sourceName As String
    Private _destinationName As String

    Private _userName As String
    Private _password As String
    Private _templateManager As MappingSettings
    Private _permissionsMappingManager As PermissionsMappingSettings
    Private _isColumnMappingTemplate As Boolean = True
    Private _characterMapping As Pelvera.DocKIT.CharacterMapping
    ''' <summary>
    ''' Picks the template store: 0 is mapping settings, 1 to 3 are permission-mapping settings with
    ''' different flag combinations, and any other value is character mapping.
    ''' </summary>
    Private _index As Integer

#End Region

#Region " Constructor "
    ''' <summary>
    ''' Index defaults to 0, so the dialog checks mapping templates unless a caller passes another
    ''' value.
    ''' </summary>
    Sub New(ByVal sourceName As String, Optional IsColumnMappingTemplate As Boolean = True, Optional ByVal Index As Integer = 0)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.SourceName = sourceName
        _isColumnMappingTemplate = IsColumnMappingTemplate
        _index = Index
    End Sub

#End Region

#Region " Properties "

    Public Property SourceName() As String
        Get
            Return _sourceName
        End Get
        Set(ByVal Value As String)
            _sourceName = Value
            ' Also fills the text box, which the same-name check in cmdOK_Click compares against.
            txtSourceName.Text = Value
        End Set
    End Property

    Public ReadOnly Property DestinationName() As String
        Get
            Return _destinationName
        End Get
    End Property
#End Region

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim result As Boolean = False

        Dim newTemplateName As String = txtDestinationName.Text.Trim

        ' Only the object for this index is assigned. Because the existence check below tests
        ' which object is not Nothing, it searches only the matching store.
        If _index = 0 Then
            _templateManager = MappingSettings.CreateInstance("", False)
        ElseIf _index = 1 Then
            _permissionsMappingManager = PermissionsMappingSettings.CreateInstance("", False, True, False)
        ElseIf _index = 2 Then
            _permissionsMappingManager = PermissionsMappingSettings.CreateInstance("", True, False, False)
        ElseIf _index = 3 Then
            _permissionsMappingManager = PermissionsMappingSettings.CreateInstance("", False, False, False)
        Else
            _characterMapping = New Pelvera.DocKIT.CharacterMapping(False)
        End If

        ' Only the first failing check shows a message. result stays False, so the dialog stays
        ' open for another try.
        If newTemplateName.Length = 0 Then

            MessageBox.Show(Dockit_UIManagement_I18N.MESSAGEBOX_TEXT_PASTE_THESE_SETTINGS_FROM_EXPLICITELY_NAMED_TEMPLATE, Dockit_UIManagement_I18N.MESSAGEBOX_TITLE_COPY_TEMPLATE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf newTemplateName.Length > 100 Then

            MessageBox.Show(Dockit_UIManagement_I18N.MESSAGEBOX_TEXT_PLEASE_ENTER_NAME_FOR_TEMPLATE_ATMOST_100_CHARACTERS, Dockit_UIManagement_I18N.MESSAGEBOX_TITLE_COPY_TEMPLATE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf newTemplateName = IMPORTSETTING_TEMPLATETEXT_DEFAULTTEMPLATE Or newTemplateName = IMPORTSETTING_PRIVATETEMPLATETEXT_DEFAULTTEMPLATE Or newTemplateName.StartsWith(IMPORTSETTING_TEMPLATETEXT_DEFAULTTEMPLATE) Or
            newTemplateName.Contains(IMPORTSETTING_TEMPLATETEXT_DEFAULTTEMPLATE) Or Not DMS.TaskManager.IsValidFileName(newTemplateName) Then

            ' This rejects names that equal or contain the default-template text, names that equal
            ' the private default text, and names the DMS file-name check refuses. The
            ' default-template text is placed into the message.
            MessageBox.Show(Me, String.Format(Dockit_UIManagement_I18N.ERROR_MESSAGE_TEXT_ENTER_VALID_NAME, IMPORTSETTING_TEMPLATETEXT_DEFAULTTEMPLATE), Dockit_UIManagement_I18N.MESSAGEBOX_TITLE_COPY_TEMPLATE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf String.Compare(newTemplateName, txtSourceName.Text, True) = 0 Then

            ' The comparison ignores case, so "Invoices" is rejected as a copy of "invoices".
            MessageBox.Show(Dockit_UIManagement_I18N.MESSAGEBOX_TEXT_PLEASE_PROVIDE_ANOTHER_NAME_FOR_COPY, Dockit_UIManagement_I18N.MESSAGEBOX_TITLE_COPY_TEMPLATE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        ElseIf (Not _characterMapping Is Nothing AndAlso _characterMapping.Exists(newTemplateName)) Or (Not _templateManager Is Nothing And MappingSettings.IsTemplateExists(newTemplateName, False)) Or (Not _permissionsMappingManager Is Nothing And PermissionsMappingSettings.IsTemplateExists(newTemplateName, IIf(_index = 2, True, False), IIf(_index = 1, True, False), False)) Then

            ' For permission templates, the existence check passes True as the first flag only for
            ' index 2 and as the second only for index 1. This matches the CreateInstance flags
            ' above.
            MessageBox.Show(Dockit_UIManagement_I18N.MESSAGEBOX_TEXT_A_TEMPLATE_EXISTS_WITH_THIS_NAME_PREFIX + newTemplateName + Dockit_UIManagement_I18N.MESSAGEBOX_TEXT_A_TEMPLATE_EXISTS_WITH_THIS_NAME_SUFFIX, Dockit_UIManagement_I18N.MESSAGEBOX_TITLE_COPY_TEMPLATE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Else
            result = True
        End If

        If result Then

            Try
                _destinationName = txtDestinationName.Text.Trim
                Cursor.Current = Cursors.WaitCursor

            Catch ex As Exception

                ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_COMPONENT_DIALOG_COPY_TEMPLATE, SEV_FAILED_TO_COPY_DESTINATION_TEMPLATE_IMPORT, DestinationName, ex.Message)

            Finally
                ' This runs in Finally, so the dialog returns OK even after an exception has been
                ' logged.
                MyBase.DialogResult = System.Windows.Forms.DialogResult.OK
            End Try
        End If

    End Sub

End Class

End Namespace

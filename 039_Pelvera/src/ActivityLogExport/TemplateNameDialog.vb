Imports Pelvera.XPlica

Namespace ActivityLogExport
''' <summary>
''' Dialog that asks for a new template name. TemplateName stays empty unless Save passes every
''' check.
''' </summary>
Public Class TemplateNameDialog

  Private _ExporterConfigName As String = String.Empty
  Private _mappingSetting As MappingSettings

  Public ReadOnly Property TemplateName() As String
    Get
      Return _ExporterConfigName
    End Get
  End Property

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()
  End Sub

  Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBtn.Click
    ' Checks run in order and only the first failing rule shows a message, so the store lookups
    ' run only for a name that is non-empty and has no forbidden character.
    Dim isValidated As Boolean = False
    Dim exporterConfigName As String = TemplateNameText.Text

    _mappingSetting = MappingSettings.create("")

    'Name should not be empty
    If exporterConfigName.Length = 0 Then
      MessageBox.Show("Sorry, Template name cannot be null!", "Export SharePoint Settings", MessageBoxButtons.OK, MessageBoxIcon.Warning)

      'should not contain forbidden character
    ElseIf exporterConfigName.IndexOfAny(New Char() {"<"c, ">"c, ","c, ChrW(&HAE), ChrW(&H2019), ":"c, "\"c, "/"c, "*"c, "?"c, ChrW(&H201D), ChrW(&H201C), "|"c}) >= 0 Then
      MessageBox.Show("Sorry, The template name is invalid. The characters < > , ® ’ : \ / * ? " & ChrW(&H201D) & ", " & ChrW(&H201C) & " | are not permitted!", "Export SharePoint Settings", MessageBoxButtons.OK, MessageBoxIcon.Warning)


      'should not have duplicate entries
    ElseIf MappingSettings.isConfigNameExists(exporterConfigName) Then
      MessageBox.Show("Sorry, The template name already exists!", "Export SharePoint Settings", MessageBoxButtons.OK, MessageBoxIcon.Warning)

      'should not reside in already deleted items
    ElseIf Not AppHost.AccountSettingsStore.IsTemplateNameReusable(exporterConfigName) Then
      'Configuration is previously exist as deleted template
      MessageBox.Show(Me, String.Format("Can't reuse the template name '{0}', because it is previously deleted. Please provide some other template name.", exporterConfigName), "Export SharePoint Settings", MessageBoxButtons.OK, MessageBoxIcon.Warning)

    Else
      isValidated = True

    End If

    ' A rejected name leaves the dialog open so the user can retype it. DialogResult is set in
    ' Finally, so a valid name always closes the dialog with OK.
    If isValidated Then
      Try
        _ExporterConfigName = TemplateNameText.Text
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
      Catch ex As Exception
        Logging.LogManager.GetLogger().WriteToLog("ExportWebNameForm", "Template naming form cancel failed", ex.Message)
      Finally
        Me.DialogResult = DialogResult.OK
      End Try
    End If
  End Sub

  'Sets form location to center of screen
  Private Sub SetFormLocationToCenterOfScreen()

    Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
    Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height

    Dim xpos As Integer = screenWidth - Me.Width
    Dim ypos As Integer = screenHeight - Me.Height


    ' Half of the spare screen space on each side centres the form. For example, a 1920-wide
    ' screen and a 330-wide form give x = 795.
    Me.Location = New Point(CInt(xpos / 2), CInt(ypos / 2))

  End Sub

  Private Sub ExportWebNameForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    SetFormLocationToCenterOfScreen()
    TemplateNameText.Focus()
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
    Me.Close()
  End Sub
End Class
End Namespace

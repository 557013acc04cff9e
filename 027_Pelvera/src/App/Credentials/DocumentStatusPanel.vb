' Provides a panel for choosing a document status (draft or final) for a wizard action and for
' editing a status macro text. UpdateView reads the status from the action's configuration into
' the radio buttons, and Update writes the checked radio back to the same settings object, so
' UpdateView must run first because it assigns _configSettings. Changes to the radios or the macro
' text mark the panel modified. MacroButton opens a field editor seeded with the user, the
' triggered item and the date, and copies its macro text back on OK.
Imports Pelvera.Windows.Application.UI
Namespace App.Credentials
    ''' <summary>
    ''' This Control will Set A Status of Document. 
    ''' </summary>
    ''' <remarks></remarks>
    Partial Friend Class DocumentStatusPanel

        ''' <summary>
        ''' Variable declarations
        ''' </summary>
        ''' <remarks></remarks>
        Dim _actionNode As SourceModels.WizardContext

#Region "Initilization"
        ''' <summary>
        ''' The action node is kept for later reads of its configuration, executing user and
        ''' triggered item.
        ''' </summary>
        Friend Sub New(ByVal thisAction As SourceModels.WizardContext)
            MyBase.New()
            _actionNode = thisAction
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

#End Region

#Region "User Controls"

        ''' <summary>
        ''' Initializes the Control
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub UpdateView()
            MyBase.UpdateView()
            Try
                ' Locks window painting while the radios change; the Finally block unlocks it with
                ' IntPtr.Zero even when loading fails.
                ApplicationHost.GridPaintSuspender.LockWindow(Me.Handle)
                _configSettings = _actionNode.Configuration()
                ' Only Draft and Final map to a radio; any other status leaves both radios as the
                ' designer set them.
                Select Case _configSettings.GetDocumentStatus()
                    Case SourceModels.CheckOutSettings.DocumentStatusOptions.Draft
                        DraftRadio.Checked = True
                    Case SourceModels.CheckOutSettings.DocumentStatusOptions.Final
                        ApprovedRadio.Checked = True
                End Select
                If CType(_actionNode, ApplicationHost.DocumentWithMacro).GetTriggeredItem() <> String.Empty Then
                End If
                ' For a global action the status is shown but cannot be changed.
                If _actionNode.IsGlobalAction() Then
                    DraftRadio.Enabled = False
                    ApprovedRadio.Enabled = False
                End If
                ' Marks the panel modified right after loading; setting Checked above also raises
                ' OptionButton_CheckedChanged.
                SetModifiedFlag(True)
            Catch ex As Exception
                ' Errors are logged with the method name and not rethrown, so the view can stay
                ' partly loaded.
                LoggerProvider.LogManager.Instance.WriteToLog("DocumentStatusPanel", System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Finally
                ApplicationHost.GridPaintSuspender.LockWindow(IntPtr.Zero)
            End Try
        End Sub

        ''' <summary>
        ''' Updates the values
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub Update()
            MyBase.Update()
            ' When neither Draft nor Approved is checked, the stored status is left unchanged; the
            ' Pending and Obsolete radios have no mapping here.
            If DraftRadio.Checked Then
                _configSettings.SetDocumentStatus(SourceModels.CheckOutSettings.DocumentStatusOptions.Draft)
            ElseIf ApprovedRadio.Checked Then
                _configSettings.SetDocumentStatus(SourceModels.CheckOutSettings.DocumentStatusOptions.Final)
            End If
        End Sub
#End Region

#Region " Events"
        ''' <summary>
        ''' Triggers if there is any change in the Controls
        ''' </summary>
        Private Sub OptionButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PendingRadio.CheckedChanged, ApprovedRadio.CheckedChanged, ObsoleteRadio.CheckedChanged, DraftRadio.CheckedChanged
            ' Shared by all four status radios, so any check change marks the panel modified.
            Me.SetModifiedFlag(True)
        End Sub

        ''' <summary>
        ''' Triggers if there is any change in the Controls
        ''' </summary>
        Private Sub MacroTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MacroTextBox.TextChanged
            Me.SetModifiedFlag(True)
        End Sub
        Private Sub MacroButton_Click(sender As Object, e As EventArgs) Handles MacroButton.Click
            Dim AddFieldsForm As FieldEditorDialog = Nothing
            Dim propertybag As Dictionary(Of String, String)
            Try
                propertybag = New Dictionary(Of String, String)

                ' Falls back to the Windows user from My.User when the executing user's name is
                ' null or empty.
                If Not String.IsNullOrEmpty(_actionNode.GetExecutingUser().GetName()) Then
                    propertybag.Add(Pelvera.DocKIT.ResourceStrings.CurrentUser, _actionNode.GetExecutingUser().GetName())
                Else
                    propertybag.Add(Pelvera.DocKIT.ResourceStrings.CurrentUser, My.User.Name)
                End If

                ' Casting assumes the action node is a DocumentWithMacro; otherwise the
                ' InvalidCastException is caught and logged below.
                If Not String.IsNullOrEmpty(CType(_actionNode, ApplicationHost.DocumentWithMacro).GetTriggeredItem()) Then
                    propertybag.Add(Pelvera.DocKIT.ResourceStrings.CurrentListItem, CType(_actionNode, ApplicationHost.DocumentWithMacro).GetTriggeredItem())
                Else
                    propertybag.Add(Pelvera.DocKIT.ResourceStrings.CurrentListItem, Pelvera.DocKIT.ResourceStrings.CreateNewList)

                End If

                ' The date is formatted with the current culture's default format.
                propertybag.Add(Pelvera.DocKIT.ResourceStrings.CurrentDate, Date.Now.ToString)
                AddFieldsForm = New FieldEditorDialog(Pelvera.DocKIT.ResourceStrings.MainCollection, MacroTextBox.Text, propertybag)
                AddFieldsForm.IsParentActivity(True)
                AddFieldsForm.Text = Pelvera.DocKIT.ResourceStrings.CSSetStatusMacroText
                AddFieldsForm.AppendRadioButtonText(Pelvera.DocKIT.ResourceStrings.General, Pelvera.DocKIT.ResourceStrings.Properties)
                AddFieldsForm.AddContextMenuItemByFieldType(MacroFieldParenthesis.Parenthesis)
                ' Only an OK result replaces the macro text, which raises TextChanged and so sets
                ' the modified flag.
                Dim dlgResult As DialogResult = AddFieldsForm.ShowDialog
                If dlgResult = DialogResult.OK Then
                    Me.MacroTextBox.Text = AddFieldsForm.GetMacroText()
                End If
            Catch ex As Exception
                LoggerProvider.LogManager.Instance.WriteToLog("DocumentStatusPanel", "MacroButton", ex.Message)
            Finally
                propertybag = Nothing
                ' The dialog is disposed on every path, including after an exception.
                If AddFieldsForm IsNot Nothing Then
                    AddFieldsForm.Dispose()
                    AddFieldsForm = Nothing
                End If
            End Try
        End Sub
#End Region
    End Class
End Namespace

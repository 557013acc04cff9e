' Lets the user pick one of three FillInFieldAppendType settings. The constructor turns the given
' value into checked states on three option controls. The OK handler reads those states back into
' the private field. Callers read the result through AllowFillInSettings after the dialog closes.
Imports Pelvera.SharePoint.Remoting

Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs
Friend Class AllowFillInSettingsDialog

    Private _allowFillInSettings As FillInFieldAppendType

    Friend Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Friend Sub New(ByVal fillInSettings As FillInFieldAppendType)
        ' Runs InitializeComponent first so the option controls exist before their Checked states
        ' are set.
        Me.New()
        _allowFillInSettings = fillInSettings
        ' Any value other than the first two, including AddNewValuesOnlyFillInChoiceEnabled,
        ' checks only the third option.
        If _allowFillInSettings = FillInFieldAppendType.DoNotAddNewValues Then
            DoNotAddNewValuesOption.Checked = True
            AddNewValuesRegardlessOption.Checked = False
            AddNewValuesOnlyFillInChoiceEnabled.Checked = False
        ElseIf _allowFillInSettings = FillInFieldAppendType.AddNewValuesRegardless Then
            DoNotAddNewValuesOption.Checked = False
            AddNewValuesRegardlessOption.Checked = True
            AddNewValuesOnlyFillInChoiceEnabled.Checked = False
        Else
            DoNotAddNewValuesOption.Checked = False
            AddNewValuesRegardlessOption.Checked = False
            AddNewValuesOnlyFillInChoiceEnabled.Checked = True
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The third setting is the fallback whenever neither of the first two controls is checked,
        ' so the third control's own state is never read.
        If DoNotAddNewValuesOption.Checked Then
            _allowFillInSettings = FillInFieldAppendType.DoNotAddNewValues
        ElseIf AddNewValuesRegardlessOption.Checked Then
            _allowFillInSettings = FillInFieldAppendType.AddNewValuesRegardless
        Else
            _allowFillInSettings = FillInFieldAppendType.AddNewValuesOnlyFillInChoiceEnabled
        End If
        ' Setting DialogResult lets a ShowDialog caller tell OK from Cancel before reading the
        ' property.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Changes only when OK is clicked; after Cancel or closing the window it still holds the value
    ''' given to the constructor.
    ''' </summary>
    Friend ReadOnly Property AllowFillInSettings() As FillInFieldAppendType
        Get
            Return _allowFillInSettings
        End Get
    End Property

End Class
End Namespace

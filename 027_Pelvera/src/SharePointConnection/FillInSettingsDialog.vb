' A dialog for choosing how new fill-in values are handled. The constructor shows a prior
' FillInFieldAppendType as one checked option of three. OK turns the checked option back into that
' setting and closes with DialogResult.OK. Callers then read AllowFillInSettings.
Imports System.Windows.Forms

Imports Pelvera.SharePoint.Remoting

Namespace SharePointConnection
Friend Class FillInSettingsDialog

    Friend Sub New()
		' This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	Friend Sub New(ByVal oldFillInFieldAppendType As FillInFieldAppendType)
		' Must run first so that InitializeComponent has created the option controls before they
		' are checked below.
		Me.New()
        Me.m_fillInFieldAppendType = oldFillInFieldAppendType
		If m_fillInFieldAppendType = FillInFieldAppendType.None Then
			Me.DoNotAddNewValuesOption.Checked = True
			Me.AddNewValuesRegardlessOption.Checked = False
			Me.AddNewValuesOnlyFillInChoiceEnabled.Checked = False
		ElseIf m_fillInFieldAppendType = FillInFieldAppendType.AlwaysAppend Then
			Me.DoNotAddNewValuesOption.Checked = False
			Me.AddNewValuesRegardlessOption.Checked = True
			Me.AddNewValuesOnlyFillInChoiceEnabled.Checked = False
		Else
			Me.DoNotAddNewValuesOption.Checked = False
			Me.AddNewValuesRegardlessOption.Checked = False
			Me.AddNewValuesOnlyFillInChoiceEnabled.Checked = True
		End If
	End Sub

	Private Sub OK_Button_Click(ByVal [sender] As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
		If Me.DoNotAddNewValuesOption.Checked = True Then
            m_fillInFieldAppendType = Pelvera.SharePoint.Remoting.FillInFieldAppendType.None
		ElseIf Me.AddNewValuesRegardlessOption.Checked = True Then
            m_fillInFieldAppendType = Pelvera.SharePoint.Remoting.FillInFieldAppendType.AlwaysAppend
		Else
            m_fillInFieldAppendType = Pelvera.SharePoint.Remoting.FillInFieldAppendType.AppendIfEnabled
		End If
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub Cancel_Button_Click(ByVal [sender] As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub

    Friend ReadOnly Property AllowFillInSettings() As FillInFieldAppendType
        Get
            Return Me.m_fillInFieldAppendType
        End Get
    End Property

    ''' <summary>
    ''' Holds the value given to the constructor until OK overwrites it, so Cancel returns it
    ''' unchanged.
    ''' </summary>
    Private m_fillInFieldAppendType As FillInFieldAppendType

End Class
End Namespace

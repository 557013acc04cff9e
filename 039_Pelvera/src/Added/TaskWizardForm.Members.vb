' The publish wizard form's members that no file holds, written from TaskWizardForm itself: the Finish handler its
' constructor adds, and the title of its help message.
Namespace TaskWizards

Partial Public Class TaskWizardForm

    ''' <summary>
    ''' Finish: the dialog closes with OK once the navigator accepts the finish step (the page validates and saves).
    ''' </summary>
    Private Sub FinishButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Navigator.Navigate(WizardNavigationTypes.Finish) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

End Class

End Namespace

Namespace MessageResourcesNamespace

    Partial Friend NotInheritable Class MessageResources

        Public Shared ReadOnly Property HelpTitle() As String
            Get
                Return NameOf(HelpTitle)
            End Get
        End Property

    End Class

End Namespace

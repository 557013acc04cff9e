Namespace Forms
Partial Public Class ProgressForm

    ''' <summary>
    ''' This always passes False, so the form stays hidden even when it is shown as the main form.
    ''' </summary>
    Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)
        MyBase.SetVisibleCore(False)
    End Sub

End Class
End Namespace

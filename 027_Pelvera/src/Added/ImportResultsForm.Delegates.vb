Namespace ActivityDialogs
    Partial Public Class ImportResultsForm
        ''' <summary>The UI-thread callbacks the form invokes from its loaders (Me.Invoke(New RefreshDelegate(...))).</summary>
        Private Delegate Sub RefreshDelegate()
    End Class
End Namespace

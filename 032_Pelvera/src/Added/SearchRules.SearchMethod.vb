Namespace Pelvera.SharePoint.Remoting.UI
    ''' <summary>The search method of the task's search (content or FAST search), which 015's search rule page sets and reads.</summary>
    Partial Public Class SearchRules

        Public SearchType As SearchMethod = SearchMethod.Regular

    End Class
End Namespace

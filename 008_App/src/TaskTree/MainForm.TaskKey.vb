' Declares part of the main form: a grid control field whose events the form can handle, and a
' small value type holding an application name and library flag.
Namespace TaskTree
    Partial Public Class MainForm
        Inherits System.Windows.Forms.Form
        Implements IComponentHost, IMainFormActions, IActionHandler, IHistoryNavigator, IFormExtension

        Private WithEvents TaskTreeGridView As TaskTreeControl

        Private Structure TaskKey
            Public Sub New(ByVal appName As String, ByVal isLibrary As String)
                ApplicationName = appName
                IsApplicationLibrary = isLibrary
                ' strongName starts empty here, so callers assign it separately.
                strongName = String.Empty
            End Sub
            Public ApplicationName As String
            Public IsApplicationLibrary As String
            Public strongName As String
        End Structure
    End Class
End Namespace

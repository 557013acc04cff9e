' Carries the inputs of one export as public fields. It sets no defaults and does no checks, so
' callers must fill each field.
Namespace App.Export

    Friend Class ExportRequest
        Public SourceUrl As String
        Public Credentials As System.Net.NetworkCredential
        Public DestinationPath As String
        Public Traversal As Pelvera.SharePoint.Remoting.UI.Utilities.TraversalOptions
        Public Export As Pelvera.SharePoint.Remoting.UI.Utilities.ExportOptions
        ''' <summary>
        ''' These are untyped lists, so the code that fills them and the code that reads them must
        ''' agree on the element type.
        ''' </summary>
        Public Files As ArrayList
        Public Folders As ArrayList
    End Class

End Namespace

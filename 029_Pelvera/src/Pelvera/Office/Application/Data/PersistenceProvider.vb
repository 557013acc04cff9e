' Creates an empty Access database file by late-binding to the ADOX.Catalog COM object and passing
' it a Jet OLE DB connection string built around the quoted file path. Returns True once Create
' completes, and any failure is rethrown as an ApplicationException.
Imports Pelvera.Office.Application.Text

Namespace Pelvera.Office.Application.Data
    Public Class PersistenceProvider

        Public Shared Function CreateDatabase(ByVal absoluteDatabaseFilePath As String) As Boolean
            Dim successful As Boolean = False
            Dim oleDbProvider As String
            Dim accessConnection As Object = Nothing
            oleDbProvider = "Provider='Microsoft.JET.OLEDB.4.0'; Data source = "
            Try
                Try
                    oleDbProvider = oleDbProvider & Text.StringFormat.Quotes(absoluteDatabaseFilePath)
                    accessConnection = CreateObject("ADOX.Catalog")
                    If Not accessConnection Is Nothing Then
                        accessConnection.[Create](oleDbProvider)
                        successful = True
                    End If
                Catch ex As Exception
                    ' The message includes the full connection string, and the COM error is kept
                    ' as the inner exception.
                    Throw New ApplicationException("Could not create Microsoft Access database file using " & oleDbProvider, ex)
                End Try
            Finally
                accessConnection = Nothing
            End Try
            Return successful
        End Function

    End Class
End Namespace

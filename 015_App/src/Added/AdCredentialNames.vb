' The file of the Active Directory credentials that the AD credential form reads and writes
' (ADFILENAME), written from its caller: the file the credential manager form reads them from.
Imports App.Strings

Namespace ItemImport

    Friend Module AdCredentialNames

        Friend ReadOnly Property ADFILENAME As String
            Get
                Return StringTable.AdCredentialsFileName()
            End Get
        End Property

    End Module

End Namespace

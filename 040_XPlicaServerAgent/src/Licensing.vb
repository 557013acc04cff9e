Imports Pelvera.Office.Application.Text

Namespace Global.Pelvera.SharePoint.Utilities

    ''' <summary>
    ''' Reads back the account password that the migrator UI sends encrypted to the agent.
    ''' </summary>
    Public Module Licensing

        Public Function Getpassword(ByVal encryptedPassword As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
            Return Cryptographer.RijndaelDecrypt(encryptedPassword, passPhrase, saltValue, passwordIterations, initVector, keySize)
        End Function

    End Module

End Namespace

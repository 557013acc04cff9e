' Quotes values for text literals by doubling the embedded quote character, and wraps the Visual
' Basic Like operator.
Namespace Pelvera.Office.Application.Text

  Public Module StringFormat


#Region " Methods "

    Public Function Quotes(ByVal value As Object) As String
      ' O'Neil becomes 'O''Neil', and Nothing becomes ''.
      Return String.Format("'{0}'", If(value Is Nothing, "", value.ToString.Replace("'", "''")))
    End Function

    Public Function DoubleQuotes(ByVal value As Object) As String
      Return String.Format("""{0}""", If(value Is Nothing, "", value.ToString.Replace("""", """""")))
    End Function

    Public Function IsLike(ByVal [String] As String, ByVal Pattern As String) As Boolean
      ' The case sensitivity of the match follows the Option Compare setting of the file
      ' containing the code.
      Return [String] Like Pattern
    End Function

#End Region

  End Module
End Namespace

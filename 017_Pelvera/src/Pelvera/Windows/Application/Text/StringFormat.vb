' Wraps values in the resource quote formats, doubling embedded quote characters (O'Brien becomes
' O''Brien) and turning Nothing into an empty string, and exposes the VB Like operator as a
' function.
Namespace Pelvera.Windows.Application.Text

  Public Module StringFormat

    Function Quotes(ByVal value As Object) As String
      Return String.Format(My.Resources.Language.StringQuotes, If(value Is Nothing, "", value.ToString().Replace("'", "''")))
    End Function

    Function DoubleQuotes(ByVal value As Object) As String
      Return String.Format(My.Resources.Language.StringDoubleQuotes, If(value Is Nothing, "", value.ToString().Replace("""", """""")))
    End Function

    Function IsLike(ByVal [String] As String, ByVal Pattern As String) As Boolean
      Return [String] Like Pattern
    End Function

  End Module

End Namespace

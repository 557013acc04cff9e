' Escapes the bracket and wildcard characters of a query string by replacing each one with a text
' from the resources, copying every other character unchanged. EscapeWildcard also replaces the
' single quote, while EscapeWildcardUnquoted lets it through.
Imports System
Imports System.Text

Namespace Pelvera.Windows.Application.Text

  Public Module SqlText

    Function EscapeWildcard(ByVal query As String) As String
      Dim sb As StringBuilder = New StringBuilder
      Dim currentChar As Char
      Try
        For Each currentChar In query
          Select Case currentChar
            Case "["c
              sb.Append(My.Resources.Language.SqlLeftSquareBracket)
            Case "]"c
              sb.Append(My.Resources.Language.SqlRightSquareBracket)
            Case "'"c
              sb.Append(My.Resources.Language.SqlSingleQoute)
            Case "*"c
              sb.Append(My.Resources.Language.SqlAsterisk)
            Case "%"c
              sb.Append(My.Resources.Language.SqlSearchCharacter)
            Case Else
              sb.Append(currentChar)
          End Select
        Next currentChar
      Catch ex As Exception
        ' Any failure returns the query unescaped; a Nothing query fails in the loop and, since
        ' StringBuilder treats Nothing as empty, yields an empty string.
        sb = New StringBuilder(query)
      End Try
      Return sb.ToString
    End Function

    ''' <summary>
    ''' Same mapping as EscapeWildcard except that single quotes pass through unchanged.
    ''' </summary>
    Function EscapeWildcardUnquoted(ByVal query As String) As String
      Dim sb As StringBuilder = New StringBuilder
      Dim currentChar As Char
      Try
        For Each currentChar In query
          Select Case currentChar
            Case "["c
              sb.Append(My.Resources.Language.SqlLeftSquareBracket)
            Case "]"c
              sb.Append(My.Resources.Language.SqlRightSquareBracket)
            Case "*"c
              sb.Append(My.Resources.Language.SqlAsterisk)
            Case "%"c
              sb.Append(My.Resources.Language.SqlSearchCharacter)
            Case Else
              sb.Append(currentChar)
          End Select
        Next currentChar
      Catch ex As Exception
        sb = New StringBuilder(query)
      End Try
      Return sb.ToString
    End Function

  End Module

End Namespace

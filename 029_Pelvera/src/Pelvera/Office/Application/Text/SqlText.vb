' Escapes text for use inside LIKE patterns by wrapping the wildcard and bracket characters in
' brackets so they match literally. Example: "50%[x]" becomes "50[%][[]x[]]".
Namespace Pelvera.Office.Application.Text

  Public Module SqlText

    'Used for SQL Server, Acess and Excel
    Public Function EscapeWildcard(ByVal query As String) As String
      ' Also doubles single quotes for embedding in a quoted literal, so "it's 5*" becomes "it''s
      ' 5[*]". Underscore and question mark pass through unchanged.
      Dim formatedQuery As New System.Text.StringBuilder()
      Try
        For Each ch As Char In query
          Select Case ch
            Case "["c
              formatedQuery.Append("[[]")

            Case "]"c
              formatedQuery.Append("[]]")

            Case "'"c
              formatedQuery.Append("''")

            Case "*"c
              formatedQuery.Append("[*]")

            Case "%"c
              formatedQuery.Append("[%]")

            Case Else
              formatedQuery.Append(ch)
          End Select
        Next
      Catch ex As Exception
        ' A null query fails in the For Each loop and lands here, and a StringBuilder built from
        ' Nothing is empty, so Nothing returns "".
        formatedQuery = New System.Text.StringBuilder(query)
      End Try

      Return formatedQuery.ToString
    End Function

    ''' <summary>
    ''' Same bracket escaping as EscapeWildcard, but single quotes are left as they are. Nothing
    ''' also returns "" here.
    ''' </summary>
    Public Function EscapeWildcardUnquoted(ByVal query As String) As String
      Dim formatedQuery As New System.Text.StringBuilder()
      Try
        For Each ch As Char In query
          Select Case ch
            Case "["c
              formatedQuery.Append("[[]")

            Case "]"c
              formatedQuery.Append("[]]")

            Case "*"c
              formatedQuery.Append("[*]")

            Case "%"c
              formatedQuery.Append("[%]")

            Case Else
              formatedQuery.Append(ch)
          End Select
        Next
      Catch ex As Exception
        formatedQuery = New System.Text.StringBuilder(query)
      End Try

      Return formatedQuery.ToString
    End Function

  End Module

End Namespace

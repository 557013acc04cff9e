' Pairs a log header name with its value in a mutable structure, so each assignment copies both
' fields.
Namespace Pelvera.Office.Application.Logging
    Public Structure LogHeader
        Public HeaderName As String
        Public HeaderValue As String
        Public Sub New(ByVal headerName As String, ByVal headerValue As String)
            Me.HeaderName = headerName
            Me.HeaderValue = headerValue
        End Sub
    End Structure
End Namespace

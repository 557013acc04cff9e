' Pairs a key string with a value string; both fields stay publicly writable.
Namespace SiteManagement
Public Structure NameValuePair2
    Public Key As String
    Public Value As String

    Public Sub New(ByVal keyText As String, ByVal valueText As String)
        Key = keyText
        Value = valueText
    End Sub
End Structure
End Namespace

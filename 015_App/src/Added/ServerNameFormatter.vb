' The formatter that the list exporter's rule builders, search queries and credential forms put
' values through (SecureStrings.ServerNameFormatter), written from its callers: a value goes into a
' rule or query as a quoted literal (single quotes, a quote inside doubled), as the rule and query
' texts around it expect; a value shown inside quotes of a message has its quotes doubled; a stored
' "domain\user" name is shown as domain\user.
Namespace SecureStrings

    Public NotInheritable Class ServerNameFormatter

        Private Sub New()
        End Sub

        ''' <summary>The value as a quoted literal of a rule or query: 'value', a quote inside doubled.</summary>
        Public Shared Function FormatValue(ByVal value As String) As String
            Return "'" & Format(value) & "'"
        End Function

        ''' <summary>The other versions' name of FormatValue (the condition form).</summary>
        Public Shared Function Quotes(ByVal value As String) As String
            Return FormatValue(value)
        End Function

        ''' <summary>A server or site address as a quoted literal of a search query.</summary>
        Public Shared Function FormatServerName(ByVal serverName As String) As String
            Return FormatValue(serverName)
        End Function

        ''' <summary>A path as a quoted literal of a search query.</summary>
        Public Shared Function FormatPath(ByVal path As String) As String
            Return FormatValue(path)
        End Function

        ''' <summary>The value with each quote doubled, for use inside quotes.</summary>
        Public Shared Function Format(ByVal value As String) As String
            If value Is Nothing Then Return String.Empty
            Return value.Replace("'", "''")
        End Function

        ''' <summary>Domain and user of a stored user name, as domain\user (the user alone when it names no domain).</summary>
        Public Shared Function ExtractDomainAndUserFromDomainUserName(ByVal domainUserName As String) As String
            Dim userName As String = String.Empty
            Dim domainName As String = String.Empty
            If String.IsNullOrEmpty(domainUserName) OrElse Not Pelvera.DMS.ProfileManagerBase.SplitUserAndDomain(domainUserName, userName, domainName) Then
                Return domainUserName
            End If
            Return If(domainName = String.Empty, userName, domainName & "\" & userName)
        End Function

    End Class

End Namespace

' Holds shared constants for the sync code: the HTTP method names, the FedAuth cookie name, the
' forms-based-auth header names, two user-facing error messages and a fixed form width and height.
Namespace App.SharePointSync
Public Class AuthConstants

    Public Const HttpOptionsMethod As String = "OPTIONS"

    Public Const HttpGetMethod As String = "GET"

    Public Const FedAuthCookieName As String = "FedAuth"
    Public Const ReturnUrlHeaderName As String = "X-Forms_Based_Auth_Return_Url"
    Public Const AuthRequiredHeaderName As String = "X-FORMS_BASED_AUTH_REQUIRED"
    Public Const SiteUrlRequiredMessage As String = "The Site URL is required."

    Public Const ClaimsNotEnabledMessage As String = "The requested site does not appear to have claims enabled or the Login Url has not been set."


    Public Const FormWidth As Integer = 680
    Public Const FormHeight As Integer = 540

End Class
End Namespace

' What the run-as credentials dialog (CredentialDialogs/CredentialsForm) calls and no file of the first commit
' declares (first written for part 039's project, where the dialog was compiled while the profile manager it opens
' stood there; that manager is now in 027's project).
'  - CredentialTexts: the dialog's string-table members; each returns its own name as a placeholder.
'  - ProfileManagerDialog: the name under which the dialog opens the credential profile manager,
'    Pelvera.XPlica.UIManagement.Dialogs.ProfileManagerDialog (039's, built in 027's project).
'  - The members with which the runner (002's Startup) asks the dialog for an account: New(storeCredentials),
'    LoginUI_Mode/Authentication, SetImpersonationName, GetUserLogIn and GetComputedCredential, the dialog's
'    own StoreCurrentUserCredentials, UserName and Credentials under the names the runner calls.
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace CredentialDialogs

    Friend Module CredentialTexts
        Friend ReadOnly Property PASSWORDPLACEHOLDER As String
            Get
                Return NameOf(PASSWORDPLACEHOLDER)
            End Get
        End Property
        Friend ReadOnly Property SPECIFYUSERCREDENTIAL As String
            Get
                Return NameOf(SPECIFYUSERCREDENTIAL)
            End Get
        End Property
        Friend ReadOnly Property UNABLETOGETTOKEN As String
            Get
                Return NameOf(UNABLETOGETTOKEN)
            End Get
        End Property
        Friend ReadOnly Property FOWARDSLASH As String
            Get
                Return NameOf(FOWARDSLASH)
            End Get
        End Property
        Friend ReadOnly Property ERRORWHILESETTINGPROPERTY As String
            Get
                Return NameOf(ERRORWHILESETTINGPROPERTY)
            End Get
        End Property
        Friend ReadOnly Property CANNOTSETCOMBOBOXVALUEFORRUNASUSER As String
            Get
                Return NameOf(CANNOTSETCOMBOBOXVALUEFORRUNASUSER)
            End Get
        End Property
        Friend ReadOnly Property TARGETBLANK As String
            Get
                Return NameOf(TARGETBLANK)
            End Get
        End Property
        Friend ReadOnly Property HTTPHELP As String
            Get
                Return NameOf(HTTPHELP)
            End Get
        End Property
        Friend ReadOnly Property USERDEFINEDCREDENTIALDOCLINK As String
            Get
                Return NameOf(USERDEFINEDCREDENTIALDOCLINK)
            End Get
        End Property
        Friend ReadOnly Property SCHTSKSHPFMTLBL As String
            Get
                Return NameOf(SCHTSKSHPFMTLBL)
            End Get
        End Property
        Friend ReadOnly Property SCHTASKCONFIGCREATIONEXCEPTION As String
            Get
                Return NameOf(SCHTASKCONFIGCREATIONEXCEPTION)
            End Get
        End Property
        Friend ReadOnly Property UNABLETOGETCREDENTIALS As String
            Get
                Return NameOf(UNABLETOGETCREDENTIALS)
            End Get
        End Property
    End Module

    Public Class ProfileManagerDialog
        Inherits Global.Pelvera.XPlica.UIManagement.Dialogs.ProfileManagerDialog
    End Class

    Partial Public Class CredentialsForm

        Private _authentication As SPAuthenticationMode

        ''' <param name="storeCredentials">Whether the account is kept in the profile store on OK.</param>
        Public Sub New(ByVal storeCredentials As Boolean)
            Me.New()
            StoreCurrentUserCredentials = storeCredentials
        End Sub

        Public Sub LoginUI_Mode(ByVal mode As SPAuthenticationMode)
            _authentication = mode
        End Sub

        Public ReadOnly Property Authentication() As SPAuthenticationMode
            Get
                Return _authentication
            End Get
        End Property

        Public Sub SetImpersonationName(ByVal name As String)
            UserName = name
        End Sub

        ''' <summary>The account that signs in: the signed-in Windows user, or the one entered.</summary>
        Public Function GetUserLogIn() As String
            If UseCurrentUserContext Then
                Return Environment.UserDomainName & "\" & Environment.UserName
            End If
            Return UserName.Trim()
        End Function

        Public Function GetComputedCredential() As ICredentials
            Return Credentials
        End Function

    End Class

End Namespace

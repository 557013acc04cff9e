' What the data file viewer dialog (Dialogs/DataFileViewerDialog) calls to size the sites of a data file and no file
' holds, written from its caller:
'  - GenericExecuteContext: opens the webs of the rows over part 032's request manager (HttpRequestManager.Connect), as
'    013's ExportModel.RemoteClientFactory does for the list exporter;
'  - RemoteObjects.RemoteWeb/RemoteList/RemoteFolder: the web a row points at, counted (webs, lists, items), or the
'    list or folder inside it that the row's address names;
'  - RequestParityProvider: the product's request parity, as part 022's list dialog (SharePointLibraryLists, out of the
'    build) and 018's runner make it;
'  - SourceCredentialDialog: 022's run-as credentials dialog (CredentialDialogs.CredentialsForm) under the name the
'    viewer opens it by, with the sign-in mode settable;
'  - CredentialsDialog: the sign-in prompt of a form-based (ADFS) site; a sign-in service is not rebuilt here, so it is a
'    plain window that asks the user to go on (OK) or stop (Cancel).
Imports System.Net
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.XPlica

    Public Class GenericExecuteContext

        Private ReadOnly _requestManager As HttpRequestManager

        Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal authenticationMode As SPAuthenticationMode, ByVal provider As StsProvider, ByVal parentWindow As Form)
            _requestManager = New HttpRequestManager(credentials, requestParity, authenticationMode, provider, parentWindow)
        End Sub

        ''' <summary>The folder where the context keeps what it downloads.</summary>
        Public Property CustomTempPath() As String

        ''' <summary>The web that holds the address (requestURL gets the address of the file or folder inside it).</summary>
        Public Function OpenWeb(ByVal url As String, ByRef requestURL As String, ByVal updater As ProcessStatusUpdater) As RemoteObjects.RemoteWeb
            Dim web As SPWeb = _requestManager.Connect(url, requestURL, updater)
            If web Is Nothing Then Return Nothing
            Return New RemoteObjects.RemoteWeb(web)
        End Function

    End Class

    Friend NotInheritable Class RequestParityProvider
        Private Const parity As String = "cn=Remoting,cn=ObjectModel,ou=ROM,O=Pelvera Software Systems,rt=RPC,rt=SOAP,rp=ManageRequest"
        Private Const PASSPHRASE As String = "<passphrase>"
        Private Const SALTVALUE As String = "<salt>"
        Private Const PARITY_ITERATIONS As Integer = 367
        Private Const INITVECTOR As String = "<init-vector>"
        Private Const KEYSIZE As Short = 256

        Friend Shared Function GetRequestParity() As String
            Return Pelvera.Windows.Application.Text.Cryptographer.AesEncrypt(PASSPHRASE, SALTVALUE, INITVECTOR, PARITY_ITERATIONS, parity, KEYSIZE)
        End Function
    End Class

End Namespace

Namespace Pelvera.XPlica.RemoteObjects

    Public Class RemoteWeb

        Private ReadOnly _web As SPWeb

        Public Sub New(ByVal web As SPWeb)
            _web = web
        End Sub

        Public ReadOnly Property Url() As String
            Get
                Return _web.Url.TrimEnd("/"c)
            End Get
        End Property

        Public Property TotalWebs() As Double
        Public Property TotalLists() As Double
        Public Property TotalItems() As Double

        ''' <summary>Counts the web (and, when asked, its sub webs) with its lists and their items.</summary>
        Public Sub InitializeWebResource(ByVal updater As ProcessStatusUpdater, ByVal objectType As String, ByVal includeSubWebs As Boolean, ByVal includeLists As Boolean)
            TotalWebs = 0
            TotalLists = 0
            TotalItems = 0
            Count(_web, includeSubWebs, includeLists)
        End Sub

        Private Sub Count(ByVal web As SPWeb, ByVal includeSubWebs As Boolean, ByVal includeLists As Boolean)
            TotalWebs += 1
            If includeLists Then
                For Each list As SPList In web.Lists
                    TotalLists += 1
                    TotalItems += list.ItemCount
                Next
            End If
            If includeSubWebs Then
                For Each subWeb As SPWeb In web.Webs
                    Count(subWeb, includeSubWebs, includeLists)
                Next
            End If
        End Sub

        ''' <summary>The list, folder or file of this web that the address names (objectType says which).</summary>
        Public Function GetOriginalRemoteObject(ByVal url As String, ByRef objectType As RemoteObjectType) As Object
            Dim target As String = url.TrimEnd("/"c)
            For Each list As SPList In _web.Lists
                Dim listUrl As String = list.AbsoluteUrl.TrimEnd("/"c)
                If listUrl.Length = 0 Then Continue For
                If String.Equals(target, listUrl, StringComparison.OrdinalIgnoreCase) Then
                    objectType = RemoteObjectType.List
                    Return New RemoteList(list)
                End If
                If target.StartsWith(listUrl & "/", StringComparison.OrdinalIgnoreCase) Then
                    Dim folder As SPFolder = list.GetFolder(target)
                    If folder IsNot Nothing AndAlso folder.Exists Then
                        objectType = RemoteObjectType.Folder
                        Return New RemoteFolder(folder)
                    End If
                    Dim file As SPFile = list.GetFile(target)
                    If file IsNot Nothing Then
                        objectType = RemoteObjectType.ListItem
                        Return file
                    End If
                End If
            Next
            objectType = RemoteObjectType.None
            Return Nothing
        End Function

    End Class

    Public Class RemoteList

        Private ReadOnly _list As SPList

        Public Sub New(ByVal list As SPList)
            _list = list
        End Sub

        Public Function GetItemsCount() As Double
            Return _list.ItemCount
        End Function

    End Class

    Public Class RemoteFolder

        Private ReadOnly _folder As SPFolder

        Public Sub New(ByVal folder As SPFolder)
            _folder = folder
        End Sub

        ''' <summary>Adds the files of the folder and of all its sub folders to count.</summary>
        Public Sub CountItems(ByVal folder As RemoteFolder, ByRef count As Integer)
            count += folder._folder.Files.Count
            For Each subFolder As SPFolder In folder._folder.SubFolders
                CountItems(New RemoteFolder(subFolder), count)
            Next
        End Sub

    End Class

End Namespace

Namespace Pelvera.XPlica.UIManagement.Dialogs

    Public Class SourceCredentialDialog
        Inherits CredentialDialogs.CredentialsForm

        Public Sub New(ByVal storeCredentials As Boolean)
            MyBase.New(storeCredentials)
        End Sub

        ''' <summary>The sign-in mode of the source site.</summary>
        Public Shadows Property Authentication() As SPAuthenticationMode
            Get
                Return MyBase.Authentication
            End Get
            Set(ByVal value As SPAuthenticationMode)
                LoginUI_Mode(value)
            End Set
        End Property
    End Class

    Public Class CredentialsDialog
        Inherits Form

        Private ReadOnly _messageLabel As New Label With {.Dock = DockStyle.Fill, .AutoSize = False}

        ''' <param name="url">The site that asks for the sign-in.</param>
        Public Sub New(ByVal url As String)
            Me.Url = url
            Dim okButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            Dim cancelButton As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
            Controls.Add(_messageLabel)
            Controls.Add(okButton)
            Controls.Add(cancelButton)
            AcceptButton = okButton
            Me.CancelButton = cancelButton
            StartPosition = FormStartPosition.CenterParent
        End Sub

        Public ReadOnly Property Url() As String

        Public Property ErrorMessage() As String
            Get
                Return _messageLabel.Text
            End Get
            Set(ByVal value As String)
                _messageLabel.Text = value
            End Set
        End Property

        Public Property Caption() As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property
    End Class

End Namespace

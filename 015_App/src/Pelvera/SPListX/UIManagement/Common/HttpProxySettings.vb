' Holds proxy settings that XML serialization writes as attributes plus a bypass list element, and
' turns them into a WebProxy on request. CreateWebProxy first uses Kind to choose between no
' proxy, the system default proxy, or an address built by hand with its bypass entries. It then
' applies the credentials that CredentialKind selects. An exception while building the proxy is
' logged, and the default proxy is returned instead of the error.
Imports System.Net
Imports System.Xml.Serialization

Namespace Pelvera.SPListX.UIManagement.Common

    ''' <summary>
    ''' Describes the proxy settings for http communication
    ''' </summary>
    <Serializable()>
    <XmlType("HttpProxySettings")>
    Public Class HttpProxySettings

        ''' <summary>
        ''' These stay Nothing until set. Port is kept as text and is joined to Address only when a
        ''' proxy is built.
        ''' </summary>
        Private _Address, _Port As String
        Private _BypassAddresses As List(Of String)
        Private _BypassOnLocal As Boolean

        ''' <summary>
        ''' Specify the usage of proxy here
        ''' </summary>
        <XmlAttribute("ProxyKind")>
        Public Kind As ProxyKind = ProxyKind.UseBrowserSettings

        ''' <summary>
        ''' Specify the usage of proxy credential cache here
        ''' </summary>
        <XmlAttribute("ProxyCredentialKind")>
        Public CredentialKind As ProxyCredentialKind = ProxyCredentialKind.UseDefaultNetworkCredentialCache

        ''' <summary>
        ''' Read only when CredentialKind is UseProfile, where it is the key for looking up
        ''' credentials in the credential store.
        ''' </summary>
        Private _ProfileName As String

        ''' <summary>
        ''' Gets or Sets the proxy address
        ''' </summary>
        <XmlAttribute("Address")>
        Public Property Address() As String
            Get
                Return _Address
            End Get
            Set(ByVal value As String)
                _Address = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or Sets the proxy port
        ''' </summary>
        <XmlAttribute("Port")>
        Public Property Port() As String
            Get
                Return _Port
            End Get
            Set(ByVal value As String)
                _Port = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or Sets the bypass address list
        ''' </summary>
        <XmlArrayItem("Address")>
        <XmlArray("BypassList")>
        Public Property BypassAddresses() As List(Of String)
            Get
                Return _BypassAddresses
            End Get
            Set(ByVal value As List(Of String))
                _BypassAddresses = value
            End Set
        End Property
        ''' <summary>
        ''' Gets or Sets the proxy bypass on local flag
        ''' </summary>
        <XmlAttribute("BypassOnLocal")>
        Public Property BypassOnLocal() As Boolean
            Get
                Return _BypassOnLocal
            End Get
            Set(ByVal value As Boolean)
                _BypassOnLocal = value
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets the name of the credential profile used for the proxy
        ''' </summary>
        <XmlAttribute("ProfileName")>
        Public Property ProfileName() As String
            Get
                Return _ProfileName
            End Get
            Set(ByVal value As String)
                _ProfileName = value
            End Set
        End Property

        ''' <summary>
        ''' Never throws for bad settings. The outer Catch turns any failure into the default proxy,
        ''' so callers can't tell a configured proxy from a fallback.
        ''' </summary>
        Public Function CreateWebProxy() As WebProxy
            Dim ReturnProxy As WebProxy = New WebProxy
            Try

                ' With DoNotUseProxy every step is skipped, and the fresh WebProxy is returned
                ' with no address and its default credential settings.
                If Not Kind = ProxyKind.DoNotUseProxy Then
                    If Kind = ProxyKind.UseBrowserSettings Then
                        ' Replaces the local instance, so the credential step below changes the
                        ' object returned by GetDefaultProxy.
                        ReturnProxy = WebProxy.GetDefaultProxy()
                    Else
                        ReturnProxy.Address = New Uri(String.Format("{0}:{1}", Address, Port))
                        If BypassAddresses IsNot Nothing Then
                            For Each BypassAddress As String In BypassAddresses
                                ' Each entry is added on its own, so a failing entry is logged and
                                ' skipped while the rest are still added.
                                Try
                                    ReturnProxy.BypassArrayList.Add(BypassAddress)
                                Catch ex As Exception
                                    Global.Logging.ErrorLogger.GetLogWriter().WriteToLog("General", "ErrorHandled", "Error in adding {0} to the proxy bypass list:: {1}", BypassAddress, ex.Message)
                                End Try
                            Next
                        Else
                            ' A new WebProxy already has an empty bypass list, so this only
                            ' confirms that no entries apply.
                            ReturnProxy.BypassArrayList.Clear()
                        End If
                        ReturnProxy.BypassProxyOnLocal = BypassOnLocal
                    End If
                    ' Runs for both browser and manual kinds. Any other CredentialKind leaves the
                    ' proxy's credentials untouched.
                    If CredentialKind = ProxyCredentialKind.UseDefaultNetworkCredentialCache Then
                        ReturnProxy.UseDefaultCredentials = True
                        ReturnProxy.Credentials = CredentialCache.DefaultNetworkCredentials
                    ElseIf CredentialKind = ProxyCredentialKind.UseProfile Then
                        ReturnProxy.UseDefaultCredentials = False
                        ReturnProxy.Credentials = Global.ConfigHelpers.CredentialStore.GetProfileCredential(ProfileName)
                    End If
                End If
            Catch ex As Exception
                ' Discards any partly built proxy, including credentials already assigned.
                ReturnProxy = WebProxy.GetDefaultProxy()
                Global.Logging.ErrorLogger.GetLogWriter().WriteToLog("General", "ErrorHandled", "Failed to get the proxy settings with exception {0} and using default browser proxy settings.", ex.Message)
            End Try
            Return ReturnProxy
        End Function

    End Class

End Namespace

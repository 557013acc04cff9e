Imports System.ServiceModel
Imports Pelvera.Windows.Application.Logging
Imports System.ServiceModel.Description

Namespace App.SiteActivity
    Public Class ServiceHostController

        Private objServiceHost As ServiceHost

        Private objXPlicaClient As New SiteActivityService

        ''' <summary>
        ''' Errors are logged rather than rethrown. Startup then carries on without a working host.
        ''' </summary>
        Public Sub Start()
            Try

                ' The address includes the product instance name, so each instance name gets its
                ' own pipe address.
                Dim strBaseAddress As String = String.Format(ResourceTable.LoadTextAt410(), WebSsoOptionFileAccessLayer.GetProductInstanceName())
                ' Passing an object makes it a singleton. WCF requires that the service type be
                ' marked InstanceContextMode.Single.
                objServiceHost = New ServiceHost(objXPlicaClient, New Uri() {New Uri(strBaseAddress)})
                objServiceHost.AddServiceEndpoint(GetType(ISiteActivityService), New NetNamedPipeBinding(NetNamedPipeSecurityMode.None), ResourceTable.LoadTextAt734())
                objServiceHost.Open()
                GetErrorLogWriter.WriteToLog(ResourceTable.LoadTextAt814(), ResourceTable.LoadTextAt1274(), ResourceTable.LoadTextAt1206())
            Catch ex As Exception
                GetErrorLogWriter.WriteToLog(ResourceTable.LoadTextAt814(), ResourceTable.LoadTextAt1274(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' This does nothing when Start never created a host.
        ''' </summary>
        Public Sub [Stop]()
            Try
                If objServiceHost IsNot Nothing Then
                    objServiceHost.Close()
                    GetErrorLogWriter.WriteToLog(ResourceTable.LoadTextAt814(), ResourceTable.LoadTextAt1274(), ResourceTable.LoadTextAt958())
                End If
            Catch ex As Exception
                GetErrorLogWriter.WriteToLog(ResourceTable.LoadTextAt814(), ResourceTable.LoadTextAt1076(), ex.Message)
            End Try
        End Sub

    End Class
End Namespace

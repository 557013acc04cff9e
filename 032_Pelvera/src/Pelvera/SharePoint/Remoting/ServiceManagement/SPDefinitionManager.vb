' Client of the product's own definition web service (ROMDefinitionManagement.SPDefinitionService):
' creates and updates webs and lists where SharePoint's own services cannot. Written from its
' callers in SPWeb and SPList.
Imports Pelvera.SharePoint.Remoting.ROMDefinitionManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema

Namespace Pelvera.SharePoint.Remoting.ServiceManagement

    Public Class SPDefinitionManager
        Implements IDisposable

        Private _service As SPDefinitionService
        Private _canDefine As Boolean

        Public Sub New(ByVal web As SPWeb)
            _service = New SPDefinitionService()
            _service.Url = web.Url.TrimEnd("/"c) & "/" & web.RequestManager.GetServiceManagementAsmxRelativeUrl.Invoke(HttpRequestManager.RomServiceManagementType.Definition).TrimStart("/"c)
            web.RequestManager.AssociateCredentialConfiguration(_service, _service.Url)
            Try
                _canDefine = _service.Verify()
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(SPDefinitionManager), "Verify", ex.Message)
                _canDefine = False
            End Try
        End Sub

        Public ReadOnly Property CanDefineSharePointObjects() As Boolean
            Get
                Return _canDefine
            End Get
        End Property

        Public Function CreateWeb(ByVal url As String, ByVal schema As XWebCreate) As Boolean
            Return _service.CreateWeb(url, ToDefinition(schema))
        End Function

        Public Function UpdateWeb(ByVal webGuid As Guid, ByVal schema As XWebUpdate) As Boolean
            Dim definition As WebDefintionDetails = ToDefinition(schema)
            definition.LocaleID = schema.LocaleID
            definition.SortOrder = schema.SortOrder
            definition.TimeZone = schema.TimeZone
            definition.CalendarType = schema.CalendarType
            definition.TimeFormat = schema.TimeFormat
            Return _service.UpdateWeb(webGuid.ToString(), definition, schema.UpdateType)
        End Function

        Public Function UpdateList(ByVal listGuid As Guid, ByVal schema As ListUpdateSchema) As Boolean
            Dim definition As New ListDefintionDetails()
            definition.OnQuickLaunch = schema.OnQuickLaunch
            definition.AllowContentTypes = schema.AllowContentTypes
            definition.DraftVersionVisibilty = CInt(schema.DraftVersionVisibility)
            definition.MajorVersionLimit = schema.MajorVersionLimit
            definition.MajorWithMinorVersionsLimit = schema.MajorWithMinorVersionsLimit
            Return _service.UpdateList(listGuid.ToString(), definition)
        End Function

        Private Shared Function ToDefinition(ByVal schema As XWebCreate) As WebDefintionDetails
            Dim definition As New WebDefintionDetails()
            definition.Title = schema.Title
            definition.Description = schema.Description
            definition.Language = schema.Language
            definition.Template = schema.Template
            definition.UseUniquePermissions = schema.UseUniquePermissions
            definition.ConvertIfAlreadyExists = schema.ConvertIfAlreadyExists
            Return definition
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If _service IsNot Nothing Then
                _service.Dispose()
                _service = Nothing
            End If
        End Sub

    End Class

End Namespace

' What the reference dialogs (ReferenceSelection: ReferenceSettingsDialog, ReferenceSelectionForm) read a list's
' fields through and no file holds, written from their calls: another version's remote list model on this version's
' site model (032): the site is opened with SiteServices.SiteClient (032's HttpRequestManager), the list at the
' typed address is found in it (SPWeb.GetList), and its fields are handed on as reference items by their display
' names. The reference column templates are 035's DefaultReferenceMapping (TemplateCatalog); the fields that the
' dialogs keep and no half declares; the dialogs' log under the name they call it by (AppHost.GetErrorLogWriter).
Imports System.Runtime.CompilerServices
Imports Pelvera.SharePoint.Remoting

Namespace ReferenceSelection

    ''' <summary>The site the reference settings dialog reads a list's fields from.</summary>
    Public Interface IRemoteSessionSource
        Function GetObjectAtUrl(ByVal url As String, ByRef objectType As RemoteObjectType) As RemoteResponse
    End Interface

    ''' <summary>An opened site (032's SPWeb) as the reference settings dialog reads it.</summary>
    Public Class RemoteSession
        Implements IRemoteSessionSource

        Private ReadOnly web As SPWeb

        Public Sub New(ByVal web As SPWeb)
            Me.web = web
        End Sub

        Public Function GetObjectAtUrl(ByVal url As String, ByRef objectType As RemoteObjectType) As RemoteResponse Implements IRemoteSessionSource.GetObjectAtUrl
            Return web.GetRemoteObject(url, objectType)
        End Function
    End Class

    ''' <summary>What a site answers for an address.</summary>
    Public Class RemoteResponse
    End Class

    ''' <summary>A list's fields.</summary>
    Public Class ListDataResult
        Inherits RemoteResponse

        Private ReadOnly items As New List(Of ReferenceItem)

        Public Sub New(ByVal list As SPList)
            For Each field As SPField In list.Fields
                items.Add(New ReferenceItem(field.DisplayName))
            Next
        End Sub

        Public Function GetItems() As List(Of ReferenceItem)
            Return items
        End Function

        Public Function GetListFields() As List(Of ReferenceItem)
            Return items
        End Function
    End Class

    ''' <summary>A list read through its form, with its fields.</summary>
    Public Class RemoteListResultWithFields
        Inherits RemoteResponse

        Private ReadOnly listData As ListDataResult

        Public Sub New(ByVal listData As ListDataResult)
            Me.listData = listData
        End Sub

        Public Function GetListData() As ListDataResult
            Return listData
        End Function

        Public Function GetList() As ListDataResult
            Return listData
        End Function
    End Class

    ''' <summary>A field of a list, by the name the dialogs list it under.</summary>
    Public Class ReferenceItem

        Private ReadOnly displayName As String

        Public Sub New(ByVal displayName As String)
            Me.displayName = displayName
        End Sub

        Public Function GetDisplayName() As String
            Return displayName
        End Function
    End Class

    Public Module RemoteLists

        ''' <summary>The list at the address, with its fields (List), or Nothing (Unknown).</summary>
        <Extension()>
        Public Function GetRemoteObject(ByVal web As SPWeb, ByVal url As String, ByRef objectType As RemoteObjectType) As RemoteResponse
            objectType = RemoteObjectType.Unknown
            Dim list As SPList = web.GetList(url)
            If list Is Nothing Then Return Nothing
            objectType = RemoteObjectType.List
            Return New ListDataResult(list)
        End Function

        ''' <summary>Opens the site at the address.</summary>
        <Extension()>
        Public Function ConnectToWeb(ByVal client As SiteServices.SiteClient, ByVal url As String, ByVal fileUrl As String) As IRemoteSessionSource
            Return New RemoteSession(client.OpenSite(url, fileUrl))
        End Function

    End Module

    Partial Public NotInheritable Class ContextFactory

        Public Shared Function zy() As String
            Return Pelvera.XPlica.RequestParityProvider.GetRequestParity()
        End Function

        Public Shared Function GetBindingName() As String
            Return Pelvera.XPlica.RequestParityProvider.GetRequestParity()
        End Function

    End Class

    ''' <summary>The kind of column a specific reference is set for (the item type column of the dialog's grid).</summary>
    Public Enum ReferenceLevel
        User
        SingleLine
        Choice
        MultiLine
    End Enum

    ''' <summary>The reference column templates: 035's DefaultReferenceMapping, under the names the dialog calls.</summary>
    Public Class TemplateCatalog
        Inherits Pelvera.XPlica.DefaultReferenceMapping

        Public Sub New()
            MyBase.New(False)
        End Sub

        ''' <summary>The templates' names.</summary>
        Public Function GetTemplateNames() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return Profiles()
        End Function

        ''' <summary>A template's rows.</summary>
        Public Function GetMappings(ByVal templateName As String) As DataRow()
            Return Mappings(templateName)
        End Function

    End Class

    Partial Public Class ReferenceSettingsDialog

        Private sessionSource As IRemoteSessionSource
        Private referenceTemplates As TemplateCatalog
        Private currentList As ListDataResult
        Private currentListResult As RemoteListResultWithFields

        ''' <summary>Go loads the fields of a well-formed web address only (the list's own check follows in the load).</summary>
        Private Function IsUrlWellFormed() As Boolean
            Return Uri.IsWellFormedUriString(Me.UrlTextBox.Text.Trim(), UriKind.Absolute)
        End Function

    End Class

    Partial Public Class ReferenceSelectionForm

        Private siteBrowser As SPWeb
        Private listData As ListDataResult

        ''' <summary>Go loads the fields of a well-formed list address only (the list's own check follows in the load).</summary>
        Private Function DoesListExist() As Boolean
            Return Uri.IsWellFormedUriString(Me.ListUrlTextBox.Text.Trim(), UriKind.Absolute)
        End Function

    End Class

End Namespace

Namespace AppHost

    Public Module ReferenceSelectionLog

        ''' <summary>The application's active error log writer (the reference settings dialog's name for it).</summary>
        Public Function GetErrorLogWriter() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        End Function

    End Module

End Namespace

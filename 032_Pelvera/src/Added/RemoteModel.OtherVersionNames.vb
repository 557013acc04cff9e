' The list updater UI (part 022) reads the remote model under its other versions' names (a list's fields
' as FieldInfoCollection, a field's editability as FieldEditable, ...): the same meanings of 032's model,
' under those names.
Imports System.Net
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class HttpRequestManager

        Private _localTempStoragePath As String = String.Empty

        ''' <summary>The updater dialogs' four-argument form: no parent window for the sign-in prompts.</summary>
        Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal authenticationMode As SPAuthenticationMode, ByVal provider As StsProvider)
            Me.New(credentials, requestParity, authenticationMode, provider, Nothing)
        End Sub

        ''' <summary>The library-list dialog's form: its last argument is whether the client object model is used.</summary>
        Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String, ByVal authenticationMode As SPAuthenticationMode, ByVal provider As StsProvider, ByVal parentWindow As Form, ByVal useCsomApi As Boolean)
            Me.New(credentials, requestParity, authenticationMode, provider, parentWindow)
            Me.UseCsomApi = useCsomApi
        End Sub

        ''' <summary>The folder where the dialogs let the connection keep its downloads.</summary>
        Public Property LocalTempStoragePath As String
            Get
                Return _localTempStoragePath
            End Get
            Set(value As String)
                _localTempStoragePath = If(value, String.Empty)
            End Set
        End Property

        Public Sub SetCustomProxyTempFolder(ByVal folderPath As String)
            LocalTempStoragePath = folderPath
        End Sub

        ''' <summary>
        ''' The web at url (Connect); a failure comes back in errorMessage, with Nothing. The dialogs call
        ''' it as GetOfficialWebWithFileSize, GetSharePointWeb and GetWeb.
        ''' </summary>
        Public Function GetWeb(ByVal url As String, ByRef errorMessage As String, ByVal updater As ProcessStatusUpdater) As SPWeb
            Try
                errorMessage = String.Empty
                Return Connect(url, String.Empty, updater)
            Catch ex As Exception
                errorMessage = ex.Message
                Return Nothing
            End Try
        End Function

        Public Function GetSharePointWeb(ByVal url As String, ByRef errorMessage As String, ByVal updater As ProcessStatusUpdater) As SPWeb
            Return GetWeb(url, errorMessage, updater)
        End Function

        Public Function GetOfficialWebWithFileSize(ByVal url As String, ByRef errorMessage As String) As SPWeb
            Return GetWeb(url, errorMessage, Nothing)
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPList

        ''' <summary>The list's fields, under the updater dialogs' names.</summary>
        Public ReadOnly Property FieldInfoCollection As SPFieldCollection
            Get
                Return Fields
            End Get
        End Property

        Public Function GetSharePointListFields() As SPFieldCollection
            Return Fields
        End Function

        ''' <summary>The list's full URL, by which the dialogs open it again.</summary>
        Public ReadOnly Property ListSPUrl As String
            Get
                Return AbsoluteUrl
            End Get
        End Property

        ''' <summary>
        ''' 1 when the list holds files (a document library: its items have a file name and a checked-out
        ''' state), else 0.
        ''' </summary>
        Public ReadOnly Property XplicaFieldExists As Integer
            Get
                Return If(BaseType = 1, 1, 0)
            End Get
        End Property

    End Class

    Partial Public Class SPField

        ''' <summary>A field whose value an update may set.</summary>
        Public ReadOnly Property FieldEditable As Boolean
            Get
                Return IsUpdatable
            End Get
        End Property

        Public ReadOnly Property IsPropertyChangeable As Boolean
            Get
                Return IsUpdatable
            End Get
        End Property

        ''' <summary>The field's SharePoint type name (Text, DateTime, Choice, ...).</summary>
        Public ReadOnly Property TypeAsString As String
            Get
                Return Type
            End Get
        End Property

        Public ReadOnly Property FieldTypeAsString As String
            Get
                Return Type
            End Get
        End Property

        Public ReadOnly Property SchemaFieldType As String
            Get
                Return Type
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return InternalName
            End Get
        End Property

        Public ReadOnly Property [ReadOnly] As Boolean
            Get
                Return ReadOnlyField
            End Get
        End Property

        Public ReadOnly Property IsRichText As Boolean
            Get
                Return RichText
            End Get
        End Property

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPWeb

        ''' <summary>The web's URL, which the library-list dialog shows once it is connected.</summary>
        Public Function GetSharePointListUrl() As String
            Return Url
        End Function

        ' The name under which 022's site page of another version (SiteWizard/SiteConnectionView) reads the web's
        ' version: Version.
        Public Function GetVersion() As SPVersion
            Return Version
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.UI

    Partial Public Class SPTreeNode

        ''' <summary>The node's kind, as the item-selection dialog reads it: a list's file or item (File here) is its Document.</summary>
        Public ReadOnly Property SharePointTreeNodeType As SPTreeNodeType
            Get
                Return If(Type = SPTreeNodeType.File, SPTreeNodeType.Document, Type)
            End Get
        End Property

        ''' <summary>The node's URL, as the item-selection dialog adds it to the task's items.</summary>
        Public ReadOnly Property SharePointItemUrl As String
            Get
                Return Url
            End Get
        End Property

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPWeb

        ''' <summary>The web's lists, as the item-selection dialog reads them.</summary>
        Public Function GetSharePointLists() As SPListCollection
            Return Lists
        End Function

        ''' <summary>The folder, file or list at url (GetRemoteObject), as the item-selection dialog reads it.</summary>
        Public Function GetObjectFromUrl(ByVal url As String, ByRef type As RequestManagement.RemoteObjectType) As Object
            Return GetRemoteObject(url, type)
        End Function

    End Class

    Partial Public Class SPList

        ''' <summary>The list's template (SharePoint's BaseTemplate), under the item-selection dialog's name.</summary>
        Public ReadOnly Property BaseTemplate As Integer
            Get
                Return ServerTemplate
            End Get
        End Property

        Public ReadOnly Property Hidden As Boolean
            Get
                Return IsHidden
            End Get
        End Property

    End Class

End Namespace

' The names under which 022's metadata options dialog (MetadataOptionsDialog) and its value pickers
' (CustomMetadataValuesDialog, TaxonomySearchDialog, BdcRecordsViewerDialog) read the connection, the web, the field
' and a picked principal: the same meanings of 032's model.
Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Partial Public Class HttpRequestManager

        ''' <summary>The folder where the connection keeps its downloads (LocalTempStoragePath).</summary>
        Public Property TempFolder As String
            Get
                Return LocalTempStoragePath
            End Get
            Set(value As String)
                LocalTempStoragePath = value
            End Set
        End Property

        ''' <summary>Whether the connection goes through the client object model (UseCsomApi).</summary>
        Public Property UseCsom As Boolean
            Get
                Return UseCsomApi
            End Get
            Set(value As Boolean)
                UseCsomApi = value
            End Set
        End Property

        ''' <summary>The web at url (Connect); fileUrl gets the part of url below the web.</summary>
        Public Function GetConnectedWeb(ByVal url As String, ByRef fileUrl As String, ByVal updater As ProcessStatusUpdater) As SPWeb
            Return Connect(url, fileUrl, updater)
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPWeb

        ''' <summary>The server's version (Version).</summary>
        Public ReadOnly Property ServerInfo As SPVersion
            Get
                Return Version
            End Get
        End Property

        ''' <summary>The web's URL, by which the pickers open their services.</summary>
        Public ReadOnly Property RootWebAsAnonymous As String
            Get
                Return Url
            End Get
        End Property

    End Class

    Partial Public Class SPList

        ''' <summary>The list's ID, as the term picker hands it to the server service.</summary>
        Public ReadOnly Property FieldId As Guid
            Get
                Return ID
            End Get
        End Property

    End Class

    Partial Public Class SPField

        ''' <summary>The value the options dialog offers for the field before one is typed: the column's default value.</summary>
        Public ReadOnly Property UserSetValue As String
            Get
                Return DefaultValue
            End Get
        End Property

        Public Function GetDisplayValue() As String
            Return DefaultValue
        End Function

        ''' <summary>The choices of a choice field.</summary>
        Public ReadOnly Property Values As System.Collections.Specialized.StringCollection
            Get
                Return Choices
            End Get
        End Property

        ''' <summary>The field's type name (Type), e.g. TaxonomyFieldTypeMulti.</summary>
        Public ReadOnly Property FieldType As String
            Get
                Return Type
            End Get
        End Property

        ''' <summary>The list the field belongs to.</summary>
        Public ReadOnly Property FieldOwner As SPList
            Get
                Return ParentList
            End Get
        End Property

        ''' <summary>The field's internal name, by which the server service finds it in its list.</summary>
        Public ReadOnly Property FieldId As String
            Get
                Return InternalName
            End Get
        End Property

        ''' <summary>The terms of the field's term set whose label starts with label (CollectTerms).</summary>
        Public Function GetAllTermsByLabel(ByVal label As String) As List(Of TaxonomyServiceConsumer.TermDetails)
            Return CollectTerms(label)
        End Function

        ''' <summary>A business data column's name of the external field it shows (BdcField).</summary>
        Public ReadOnly Property PropertyFieldName As String
            Get
                Return BdcField
            End Get
        End Property

        ''' <summary>A business data column's identity field, which holds the record's encoded id (RelatedField).</summary>
        Public ReadOnly Property EncodedPropertyFieldKey As String
            Get
                Return RelatedField
            End Get
        End Property

        ''' <summary>A business data column's secondary fields (BdcSecondaryFields), none when the schema names none.</summary>
        Public ReadOnly Property AssociatedProperites As Dictionary(Of String, String)
            Get
                Return If(BdcSecondaryFields, New Dictionary(Of String, String))
            End Get
        End Property

        ''' <summary>The list's columns that show a business data field: its external field name and its own name.</summary>
        Public Function GetBdcFieldDetailsCollection() As List(Of SPField)
            Dim details As New List(Of SPField)
            If ParentList IsNot Nothing Then
                For Each field As SPField In ParentList.Fields
                    If Not String.IsNullOrEmpty(field.BdcField) Then details.Add(field)
                Next
            End If
            Return details
        End Function

        ''' <summary>The external field a business data column shows (BdcField).</summary>
        Public ReadOnly Property BDCColumn As String
            Get
                Return BdcField
            End Get
        End Property

        ''' <summary>The column's own name (DisplayName).</summary>
        Public ReadOnly Property BDCFieldName As String
            Get
                Return DisplayName
            End Get
        End Property

        Partial Public Class TaxonomyServiceConsumer

            Partial Public Class TermDetails

                ''' <summary>The term's label.</summary>
                Public ReadOnly Property Term As String
                    Get
                        Return TermLabel
                    End Get
                End Property

            End Class

        End Class

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.UI

    Partial Public Structure Principal

        ''' <summary>The picked principal's account, which the dialog stores as the value.</summary>
        Public ReadOnly Property ActiveFieldValue As String
            Get
                Return AccountName
            End Get
        End Property

        ''' <summary>The picked principal's display name.</summary>
        Public ReadOnly Property ActiveFieldDisplay As String
            Get
                Return DisplayName
            End Get
        End Property

    End Structure

End Namespace

' The version family under the name that 022's site page of another version (SiteWizard/SiteConnectionView) reads: Family.
Namespace Pelvera.SharePoint.Remoting

    Partial Public Class SPVersion

        Public Function GetSharePointBaseVersion() As SPVersionFamily
            Return Family
        End Function

    End Class

End Namespace

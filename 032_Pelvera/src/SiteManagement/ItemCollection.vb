' Keeps an ordered collection of field definitions that belong either to a list or to a whole web,
' filled through the collector callback and AddField. Lookups search the inner list one by one by
' index, internal name, GUID or display name, and FindMatchingField chains these to pair a field
' with its counterpart in another collection. GetMissingFields and SubmitFieldChanges build on
' that pairing: missing copyable fields are created on the list in one batch, then the list is
' refreshed and each new field is updated in a second batch to match its source. List-only service
' calls are skipped for a web collection.
Imports System.Globalization
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement

''' <summary>
''' Holds the values requested for a field.
''' </summary>
Public Class FieldRequest

    ''' <summary>
    ''' Every member starts disabled, empty or Nothing, so a caller only sets the values it needs.
    ''' </summary>
    Public IsEnabled As Boolean = False
    Public Title As String = String.Empty
    Public InternalName As String = String.Empty
    Public SourceUrl As String = String.Empty
    Public Scope As String = String.Empty
    Public DefaultValue As Object = Nothing
    Public Data As Object = Nothing

End Class

''' <summary>
''' Provides a collection of FieldDefinition objects.
''' </summary>
Public Class FieldCollection2
    Inherits CollectionBase
    Implements IFieldCollector

#Region "Private Variables"

    'Holds the url of the site
    Private _url As String

    'Holds the parent list
    Private _list As ListDefinition

    'Holds the parent web
    Private _web As SharePointWeb

    'True if the collection belongs to the web and not to a list
    Private _isWebCollection As Boolean = False

#End Region

#Region "Internal Constructor"

    ''' <summary>
    ''' Main Constructor
    ''' </summary>
    ''' <param name="list">List which contains the collection</param>
    Friend Sub New(ByVal list As ListDefinition)
        ' The web and site url are taken from the list's context, so list must not be Nothing.
        _list = list
        _web = list.Context
        _url = list.Context.SiteUrl
        _isWebCollection = False
    End Sub

    ''' <summary>
    ''' Main Constructor for the fields of a web
    ''' </summary>
    ''' <param name="web">Web which contains the collection</param>
    Friend Sub New(ByVal web As SharePointWeb)
        _web = web
        _url = web.SiteUrl
        ' _list stays Nothing here, so members that read it, such as ListGuid, are not meant for a
        ' web collection.
        _list = Nothing
        _isWebCollection = True
    End Sub

#End Region

#Region "Implementation of IFieldCollector"

    Public Sub OnCollect(ByVal result As CollectResult2) Implements IFieldCollector.OnCollect
        ' The cast throws if the collector passes any other result type, and the exception is not
        ' caught here.
        Dim collectResult As FieldCollectResult = CType(result, FieldCollectResult)
        ' The new definition gets _list as its parent, which is Nothing when this is a web
        ' collection.
        InnerList.Add(New FieldDefinition(_list, collectResult.Id, collectResult.Schema))
    End Sub

    Public Sub OnPrepareCollect(ByVal total As Integer) Implements IFieldCollector.OnPrepareCollect
    End Sub

    Public Sub OnEndCollect() Implements IFieldCollector.OnEndCollect
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property ListGuid() As Guid
        Get
            ' Reads through _list, which the web constructor leaves as Nothing.
            Return _list.ListId
        End Get
    End Property

    ''' <summary>
    ''' Returns the URL of the site in which the fields exist
    ''' </summary>
    Public ReadOnly Property Url() As String
        Get
            Return _url
        End Get
    End Property

    ''' <summary>
    ''' Property referring to the parent list object
    ''' </summary>
    Public ReadOnly Property WebContext() As ListDefinition
        Get
            ' Despite its name, this returns the parent list; it throws for a web collection so
            ' callers cannot act on a list that does not exist.
            If Not _isWebCollection Then
                Return _list
            End If
            Throw New SharePointException(ResourceStrings.FieldCollectionOnWeb())
        End Get
    End Property

    ''' <summary>
    ''' Property referring to the parent web object
    ''' </summary>
    Public ReadOnly Property ListContext() As SharePointWeb
        Get
            ' Returns the parent web; its Services property is how every remote call in this class
            ' is made.
            Return _web
        End Get
    End Property

#End Region

#Region "Internal Procedures"

    Friend Sub AddField(ByVal field As FieldDefinition)
        ' Adds without checking for a duplicate name or id, so lookups return whichever copy comes
        ' first.
        InnerList.Add(field)
    End Sub

#End Region

#Region "Public Definitions"

    ''' <summary>
    ''' Access a field by using its index number
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal fieldIndex As Integer) As FieldDefinition
        Get
            Return CType(InnerList(fieldIndex), FieldDefinition)
        End Get
    End Property

    ''' <summary>
    ''' Access a field by using its internal name
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal fieldName As String) As FieldDefinition
        Get
            ' The ignore-case Compare uses the current culture; the first match in insertion order
            ' wins, and Nothing means no match.
            For Each field As FieldDefinition In InnerList
                If String.Compare(field.Name, fieldName, True) = 0 Then
                    Return field
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Access a field by using its GUID value
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal fieldId As Guid) As FieldDefinition
        Get
            For Each field As FieldDefinition In InnerList
                ' Object.Equals matches on value equality, so a Guid.Empty id matches the first
                ' field whose FieldId2 is also empty.
                If Object.Equals(field.FieldId2, fieldId) Then
                    Return field
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns the field for the display name
    ''' </summary>
    Public Function FindFieldByTitle(ByVal title As String) As FieldDefinition
        For Each field As FieldDefinition In InnerList
            ' Unlike the name lookup, this compares display names with the invariant culture.
            If String.Equals(field.DisplayName2, title, StringComparison.InvariantCultureIgnoreCase) Then
                Return field
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the field for the display name and the internal name
    ''' </summary>
    Public Function FindFieldByNames(ByVal displayName As String, ByVal internalName As String) As FieldDefinition
        Dim foundField As FieldDefinition = Nothing
        For Each field As FieldDefinition In InnerList
            ' For template type 301 with the resource's post title name, the internal name is
            ' ignored and any field with that display name matches except the one whose name is
            ' the excluded resource name.
            If field.ListContext.TemplateType = 301 AndAlso String.Equals(displayName, ResourceStrings.PostTitleDisplayName(), StringComparison.InvariantCultureIgnoreCase) Then
                If String.Equals(displayName, field.DisplayName2, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(ResourceStrings.PostTitleExcludedName(), field.Name, StringComparison.InvariantCultureIgnoreCase) Then
                    foundField = field
                    Exit For
                End If
            ElseIf String.Equals(field.DisplayName2, displayName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Equals(internalName, field.Name, StringComparison.InvariantCultureIgnoreCase) Then
                foundField = field
                Exit For
            End If
        Next
        If foundField Is Nothing Then
            ' Falls back to the first field with the same display name, whatever its internal
            ' name.
            foundField = FindFieldByTitle(displayName)
        End If
        Return foundField
    End Function

    ''' <summary>
    ''' Creates the fields in the list and then updates their schema
    ''' </summary>
    Public Function SubmitFieldChanges(ByVal fields As List(Of FieldDefinition)) As ListResultSchema
        Dim fieldsById As Dictionary(Of Integer, FieldDefinition)
        Dim createDescriptor As MethodDescriptor = New MethodDescriptor()
        fieldsById = New Dictionary(Of Integer, FieldDefinition)()
        Dim result As ListResultSchema = Nothing
        If fields IsNot Nothing Then
            Dim index As Integer = 1
            Try
                ' Each field gets a 1-based batch id that is both the method id sent to the
                ' service and the key in fieldsById, so results can be traced back to their source
                ' field.
                For Each field As FieldDefinition In fields
                    Try
                        Dim createSchema As FieldCreateSchema = field.GetCreateSchema()
                        fieldsById.Add(index, field)
                        Dim createMethod As FieldCreateMethodSchema = New FieldCreateMethodSchema(CStr(index), createSchema)
                        createDescriptor.Methods.Add(createMethod)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldLogTitle(), ResourceStrings.SubmitFieldsFailed(), ex.Message)
                    Finally
                        ' Incrementing in Finally keeps ids tied to list positions even when a
                        ' field fails: with three fields where the second fails, the batch holds
                        ' ids 1 and 3.
                        index = index + 1
                    End Try
                Next
                WebContext.Refresh()
                If Not _isWebCollection Then
                    ' The whole batch goes in one call, together with the list's schema version as
                    ' a string; a web collection sends nothing and leaves result as Nothing.
                    result = ListContext.Services.Fields.AddFields(ListContext.SiteUrl, ListGuid.ToString(), CStr(WebContext.SchemaVersion), createDescriptor)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldLogTitle(), ResourceStrings.SubmitFieldsFailed(), ex.Message)
            Finally
                ' The descriptor is cleared in Finally whether or not the call succeeded.
                createDescriptor.Methods.Clear()
                createDescriptor = Nothing
            End Try

            If result IsNot Nothing Then
                Dim updateDescriptor As FieldUpdateMethodDescriptor = New FieldUpdateMethodDescriptor()
                Dim currentFields As FieldCollection2 = Nothing
                Dim updateResult As ListResultSchema = Nothing
                If Not _isWebCollection Then
                    ' The list is refreshed again so the fields just created are present when they
                    ' are matched below.
                    WebContext.Refresh()
                    currentFields = WebContext.Fields
                End If
                For Each newMethod As FieldMethodSchema In result.NewMethods
                    Dim sourceField As FieldDefinition = Nothing
                    Dim targetField As FieldDefinition = Nothing
                    Dim updateSchema As FieldUpdateSchema = Nothing
                    Dim updateMethod As FieldUpdateMethodSchema = Nothing
                    Try
                        ' The id returned by the service is mapped back to the source field
                        ' through fieldsById.
                        sourceField = fieldsById(CInt(newMethod.ID))
                        targetField = currentFields.FindMatchingField(sourceField)
                        ' The update schema is built from the new list field against its source
                        ' with the Equivalent copy type, and it reuses the create id so both
                        ' results share one key.
                        updateSchema = CType(targetField.GetUpdateSchema(sourceField, RemoteObjectCopyType.Equivalent), FieldUpdateSchema)
                        updateMethod = New FieldUpdateMethodSchema(newMethod.ID, updateSchema)
                        updateDescriptor.Methods.Add(updateMethod)
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldLogTitle(), ResourceStrings.SubmitFieldsFailed(), ResourceStrings.UpdateFieldSchemaFailed(), ex.Message)
                    Finally
                        sourceField = Nothing
                        targetField = Nothing
                    End Try
                Next
                If Not _isWebCollection Then
                    updateResult = ListContext.Services.Fields.UpdateFields(ListContext.SiteUrl, WebContext.ListId.ToString(), CStr(WebContext.SchemaVersion), updateDescriptor)
                End If
                If updateResult IsNot Nothing Then
                    ' Update results are merged into the create result, so the caller gets a
                    ' single schema that covers both batches.
                    result.UpdateMethods.AddRange(updateResult.UpdateMethods)
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Updates the fields of the list
    ''' </summary>
    Public Function UpdateFields(ByVal descriptor As FieldUpdateMethodDescriptor) As ListResultSchema
        Dim result As ListResultSchema = Nothing
        ' Returns Nothing for a Nothing descriptor or a web collection; otherwise the service
        ' result is passed on unchanged.
        If descriptor IsNot Nothing Then
            If Not _isWebCollection Then
                result = ListContext.Services.Fields.UpdateFields(ListContext.SiteUrl, WebContext.ListId.ToString(), CStr(WebContext.SchemaVersion), descriptor)
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the copyable fields of the source that are not found in the target
    ''' </summary>
    Public Shared Function GetMissingFields(ByVal source As FieldCollection2, ByVal target As FieldCollection2) As List(Of FieldDefinition)
        Dim missingFields As List(Of FieldDefinition) = Nothing
        Try
            ' Starts as an empty list, so an empty source returns an empty list rather than
            ' Nothing.
            missingFields = New List(Of FieldDefinition)()
            For Each field As FieldDefinition In source
                Dim matchingField As FieldDefinition = Nothing
                Try
                    ' Fields that are not copyable are never reported as missing.
                    If field.IsCopyable Then
                        matchingField = target.FindMatchingField(field)
                        If matchingField Is Nothing Then
                            missingFields.Add(field)
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldLogTitle(), ResourceStrings.MissingFieldsFailed(), ResourceStrings.FieldCompareFailed(), ex.Message)
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldLogTitle(), ResourceStrings.MissingFieldsFailed(), ex.Message)
        End Try
        Return missingFields
    End Function

    Public Function CheckFieldDescriptors(ByVal bindings As List(Of SchemaBinding), ByVal web As SharePointWeb, ByVal listId As Guid) As String()
        ' Forwards the bindings to the web's list service and returns its answer unchanged.
        Return ListContext.Services.Lists.CheckFieldDescriptors(bindings, web, listId)
    End Function

    ''' <summary>
    ''' Returns the field matching the given field by internal name, GUID or display name
    ''' </summary>
    Public Function FindMatchingField(ByVal field As FieldDefinition) As FieldDefinition
        Dim fieldId As Guid
        Dim fieldName As String
        Dim matchingField As FieldDefinition = Nothing
        ' Both are set before the Try so the log calls below have values even if reading the field
        ' fails, as when field is Nothing.
        fieldName = String.Empty
        fieldId = Guid.Empty
        Try
            fieldName = field.Name
            fieldId = field.FieldId2
            ' Matching goes from strongest to weakest: internal name first, then GUID, then
            ' display name.
            matchingField = Me(fieldName)
            If matchingField Is Nothing Then
                matchingField = Me(fieldId)
            End If
            If matchingField Is Nothing Then
                ' The display name fallback considers only copyable candidates and takes the first
                ' one whose display name matches as is or after the resource text replacement.
                For Each candidate As FieldDefinition In Me
                    Try
                        ' With Or, both comparisons are evaluated even when the first one already
                        ' matched.
                        If candidate.IsCopyable AndAlso (String.Compare(candidate.DisplayName2, field.DisplayName2, True, CultureInfo.InvariantCulture) = 0 Or String.Compare(candidate.DisplayName2.Replace(ResourceStrings.DisplayNameSearchText(), ResourceStrings.DisplayNameReplaceText()), field.DisplayName2, True, CultureInfo.InvariantCulture) = 0) Then
                            matchingField = candidate
                            Exit For
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldLogTitle(), ResourceStrings.MatchingFieldFailed(), ResourceStrings.FieldCompareFailed(), fieldName, fieldId, ex.Message)
                    End Try
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FieldLogTitle(), ResourceStrings.MatchingFieldFailed(), fieldName, fieldId, ex.Message)
        End Try
        ' Returns Nothing when no field matches or when the lookup itself failed.
        Return matchingField
    End Function

#End Region

End Class

End Namespace

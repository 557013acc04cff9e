' Holds the SPField objects of one list, or of a site when built from a web alone, and finds
' fields in them by position, internal name, Guid or display name. Entries come from the OnCollect
' request callback or from AddField. AddRange turns source fields into a create request and sends
' it through the web's SOAP request manager. It then matches each field the server reports as new
' against this list's fields and sends a second request to copy the source settings onto it. Which
' constructor ran decides, through _isParentSite, whether list-bound calls are made at all.
Imports System.Globalization
Imports Pelvera.Windows.Application

Namespace Pelvera.SharePoint.Remoting
    Public Class SPFieldCollection
        Inherits System.Collections.CollectionBase
        Implements RequestManagement.IFieldCollectRequest

        ''' <summary>
        ''' Set from the parent web's Url in both constructors and exposed through the request
        ''' interface as the address requests go to.
        ''' </summary>
        Private _url As String
        Private _list As SPList
        Private _web As SPWeb
        ''' <summary>
        ''' True only when built from a web, in which case _list stays Nothing and the List property
        ''' throws.
        ''' </summary>
        Private _isParentSite As Boolean = False

        ''' <summary>
        ''' List-bound mode: the web and URL come from the list's ParentWeb, so the list must not be
        ''' Nothing.
        ''' </summary>
        Friend Sub New(ByVal lst As SPList)
            _list = lst
            _web = lst.ParentWeb
            _url = lst.ParentWeb.Url
            _isParentSite = False
        End Sub

        Friend Sub New(ByVal web As SPWeb)
            _web = web
            _url = web.Url
            _list = Nothing
            _isParentSite = True
        End Sub

        ''' <summary>
        ''' Request callback: casts the generic result to FieldRequestResultEx and wraps its field
        ''' node, together with its containing list node, as a new SPField bound to _list, which is
        ''' Nothing in site mode.
        ''' </summary>
        Public Sub OnCollect(ByVal result As RequestManagement.RequestResult) Implements RequestManagement.IFieldCollectRequest.OnCollect
            Dim temp As RequestManagement.FieldRequestResultEx = result
            InnerList.Add(New SPField(_list, temp.FieldNode, temp.ContainingListNode))
        End Sub

        Public ReadOnly Property ListGuid() As System.Guid Implements RequestManagement.IFieldCollectRequest.ListGuid
            Get
                Return _list.ID
            End Get
        End Property

        Public ReadOnly Property Url() As String Implements RequestManagement.IFieldCollectRequest.Url
            Get
                Return _url
            End Get
        End Property

        Public ReadOnly Property List() As SPList
            Get
                If (Not _isParentSite) Then _
                    Return _list
                Throw New RemotingException("The list object is currently not instantiated since the field collection instance has been mounted from a site only.")
            End Get
        End Property

        Public ReadOnly Property Web() As SPWeb
            Get
                Return _web
            End Get
        End Property

        Friend Sub AddField(ByVal field As SPField)
            InnerList.Add(field)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As SPField
            Get
                Return CType(InnerList.Item(index), SPField)
            End Get
        End Property

        ''' <summary>
        ''' Linear search using culture-sensitive, case-sensitive String.Compare; returns the first
        ''' match, or Nothing when no field has that internal name.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal internalName As String) As SPField
            Get
                Dim o As SPField = Nothing
                For Each fld As SPField In InnerList
                    If String.Compare(fld.InternalName, internalName) = 0 Then
                        o = fld : Exit For
                    End If
                Next : Return o
            End Get
        End Property

        ''' <summary>
        ''' Returns the first field whose ID equals the given Guid, or Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal id As System.Guid) As SPField
            Get
                Dim o As SPField = Nothing
                For Each fld As SPField In InnerList
                    If Object.Equals(fld.ID, id) Then
                        o = fld : Exit For
                    End If
                Next : Return o
            End Get
        End Property

        ''' <summary>
        ''' Exact ordinal, case-sensitive match on DisplayName; the first match wins and Nothing is
        ''' returned when none matches.
        ''' </summary>
        Public ReadOnly Property GetByDisplayName(ByVal displayName As String) As Pelvera.SharePoint.Remoting.SPField
            Get
                Dim o As SPField = Nothing
                For Each fld As SPField In InnerList
                    If String.Equals(fld.DisplayName, displayName) Then
                        o = fld : Exit For
                    End If
                Next : Return o
            End Get
        End Property

        Public Function AddRange(ByVal fields As List(Of SPField)) As Schema.ListResultSchema
            ' Request ids start at 1 and are mapped back to their source fields so server replies
            ' can be matched to them.
            Dim descriptor As New Schema.MethodDescriptor, id As Integer = 1, mapping As New Dictionary(Of Integer, SPField)
            Dim lst As Schema.ListResultSchema = Nothing
            If (Not fields Is Nothing) Then
                Try
                    For Each fld As SPField In fields
                        Try
                            Dim createSchema As Schema.FieldCreateSchema = fld.GetCreateSchema
                            ' The mapping entry is added only after GetCreateSchema succeeds, so a
                            ' field whose schema fails has no entry and no create method.
                            mapping.Add(id, fld)
                            Dim method As New Schema.FieldCreateMethodSchema(id, createSchema)
                            descriptor.Methods.Add(method)
                        Catch ex As Exception
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCollection", "AddRange", ex.Message)
                        Finally
                            ' Increments even on failure, keeping each id equal to the field's
                            ' 1-based position in the input; if the second of three fails, the
                            ' third still gets id 3.
                            id += 1
                        End Try
                    Next
                    ' Refreshes the list version before List.Version is sent with the create
                    ' request.
                    List.IdentifyVersion()
                    If (Not _isParentSite) Then
#Disable Warning BC41999
                        lst = Me.Web.RequestManager.Soap.AddFieldResources(Me.Web.Url, Me.ListGuid.ToString, List.Version, descriptor)
#Enable Warning BC41999
                    End If
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCollection", "AddRange", ex.Message)
                Finally
                    ' Runs whether or not the send succeeded; the request's method list is emptied
                    ' once the call is over.
                    descriptor.Methods.Clear()
                    descriptor = Nothing
                End Try
                ' Second phase: runs only if the create request returned a result.
                If (lst Is Nothing = False) Then
                    Dim updateDescriptor As New Schema.FieldUpdateMethodDescriptor
                    Dim fieldList As Pelvera.SharePoint.Remoting.SPFieldCollection = Nothing
                    Dim updateResults As Pelvera.SharePoint.Remoting.Schema.ListResultSchema = Nothing
                    If (_isParentSite = False) Then
                        List.IdentifyVersion()
                        fieldList = List.Fields
                    End If
                    ' Each new method's ID is looked up in mapping to find the source field. The
                    ' equivalent field in this list is then found, and an update copying the
                    ' source settings (Equivalent copy type) is built under the same ID.
                    For Each mth As Schema.FieldMethodSchema In lst.NewMethods
                        Dim source As Pelvera.SharePoint.Remoting.SPField = Nothing
                        Dim destination As Pelvera.SharePoint.Remoting.SPField = Nothing
                        Dim updateSchema As Schema.FieldUpdateSchema = Nothing
                        Dim fieldSchema As Schema.FieldUpdateMethodSchema = Nothing
                        Try
                            source = mapping(mth.ID)
                            destination = fieldList.GetEquivalentField(source)
                            updateSchema = destination.GetUpdateSchema(source, RequestManagement.RemoteObjectCopyType.Equivalent)
                            fieldSchema = New Schema.FieldUpdateMethodSchema(mth.ID, updateSchema)
                            updateDescriptor.Methods.Add(fieldSchema)
                        Catch ex As Exception
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCollection", "AddRange", "Update new fields", ex.Message)
                        Finally
                            source = Nothing
                            destination = Nothing
                        End Try
                    Next
                    If (_isParentSite = False) Then
#Disable Warning BC41999
                        updateResults = Me.Web.RequestManager.Soap.AddFieldUpdateResources(Me.Web.Url, Me.List.ID.ToString, List.Version, updateDescriptor)
#Enable Warning BC41999
                    End If
                    ' Update results are appended to the create result, so the caller gets both
                    ' phases in one ListResultSchema.
                    If (updateResults Is Nothing = False) Then
                        lst.UpdateMethods.AddRange(updateResults.UpdateMethods)
                    End If
                End If
            End If
            Return lst
        End Function

        ''' <summary>
        ''' Sends a caller-built update descriptor for this list; returns Nothing when the
        ''' descriptor is Nothing or the collection is site-mounted.
        ''' </summary>
        Public Function Update(ByVal descriptor As Schema.FieldUpdateMethodDescriptor) As Pelvera.SharePoint.Remoting.Schema.ListResultSchema
            Dim res As Schema.ListResultSchema = Nothing
            If (Not descriptor Is Nothing) Then
                Dim fields As Pelvera.SharePoint.Remoting.SPFieldCollection = Nothing
                If (_isParentSite = False) Then
#Disable Warning BC41999
                    res = Me.Web.RequestManager.Soap.AddFieldUpdateResources(Me.Web.Url, Me.List.ID.ToString, List.Version, descriptor)
#Enable Warning BC41999
                End If
            End If : Return res
        End Function

        ''' <summary>
        ''' Only user-defined source fields are checked; each one with no equivalent in
        ''' destinationFields is returned. A field whose check throws is logged and left out. If the
        ''' loop itself fails, for example on a Nothing source, the list built so far is returned,
        ''' which is empty at that point.
        ''' </summary>
        Public Shared Function GetUnavailableFields(ByVal sourceFields As SPFieldCollection, ByVal destinationFields As SPFieldCollection) As List(Of SPField)
            Dim unavailableFields As List(Of SPField) = Nothing
            Try
                unavailableFields = New List(Of SPField)
                For Each field As SPField In sourceFields
                    Dim equivalent As SPField = Nothing
                    Try
                        If (field.IsUserDefinedField) Then
                            equivalent = destinationFields.GetEquivalentField(field)
                            If (equivalent Is Nothing) Then _
                                unavailableFields.Add(field)
                        End If
                    Catch ex As Exception
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCollection", "GetUnavailableFields", "Search", ex.Message)
                    End Try
                Next
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCollection", "GetUnavailableFields", ex.Message)
            End Try
            Return unavailableFields
        End Function

        ''' <summary>
        ''' Passes the given web and list name to the CSOM helper, but the request manager comes
        ''' from this collection's own Web.
        ''' </summary>
        Public Function AddFieldAsXml(ByVal fieldDetails As System.Collections.Generic.List(Of ColumnDetails), ByVal web As Pelvera.SharePoint.Remoting.SPWeb, Optional ByVal listName As String = "") As String()

            Return Me.Web.RequestManager.CSOM.AddColumnInSharePoint(fieldDetails, web, listName)
        End Function

        ''' <summary>
        ''' Tries three matches in order: internal name, then ID, then a display-name search over
        ''' user-defined fields only. Returns Nothing when none matches or when sourceField is
        ''' Nothing, the error being logged.
        ''' </summary>
        Public Function GetEquivalentField(ByVal sourceField As SPField) As SPField
            Dim equivalentFieldBy As SPField = Nothing
            Dim enteredName As String = String.Empty
            Dim enteredID As System.Guid = Guid.Empty
            Try
                enteredName = sourceField.InternalName
                enteredID = sourceField.ID
                equivalentFieldBy = Me.Item(enteredName)
                If (equivalentFieldBy Is Nothing) Then
                    equivalentFieldBy = Me.Item(enteredID)
                End If
                If (equivalentFieldBy Is Nothing) Then
                    For Each field As SPField In Me
                        Try
                            ' Find the equivalent user defined field based on the display name. This is used
                            ' because encoded field names cannot be equal for system fields
                            If field.IsUserDefinedField = True AndAlso (String.Compare(field.DisplayName, sourceField.DisplayName, True, CultureInfo.InvariantCulture) = 0 _
                               Or String.Compare(field.DisplayName.Replace(".", "#"), sourceField.DisplayName, True, CultureInfo.InvariantCulture) = 0) Then
                                ' The display-name test is case-insensitive under the invariant
                                ' culture, and it also tries the candidate's name with "."
                                ' replaced by "#". A candidate "Rev.Date" thus becomes "Rev#Date"
                                ' and matches a source named "rev#date".
                                equivalentFieldBy = field : Exit For
                            End If
                        Catch ex As Exception
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCollection", "GetEquivalentField", "Search", enteredName, enteredID, ex.Message)
                        End Try
                    Next
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCollection", "GetEquivalentField", enteredName, enteredID, ex.Message)
            End Try : Return equivalentFieldBy
        End Function
    End Class
End Namespace

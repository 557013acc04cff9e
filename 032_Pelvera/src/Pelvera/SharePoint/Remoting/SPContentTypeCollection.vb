Imports System.Text
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Xml

Namespace Pelvera.SharePoint.Remoting
''' <summary>
''' The SPContentTypeCollection class represents a collection of SPContentType instance objects.
''' The ContentTypes property of SPList and SPWeb objects, refer to the SPContentTypeCollection object. 
''' </summary>
Public NotInheritable Class SPContentTypeCollection
    Inherits CollectionBase
    ''' <summary>
    ''' Always the parent web's URL, even for a list-level collection.
    ''' </summary>
    Private updateUrl As String
    Private objList As SPList
    Private objWeb As SPWeb
    ''' <summary>
    ''' True when built from a web. It selects site-level rather than list-level behaviour in List,
    ''' ContentTypesXML, AddRange and GetContentTypes.
    ''' </summary>
    Private sitecollectionProperties As Boolean = False

    ''' <summary>
    ''' The SPContentTypeCollection instance that represents a collection of SPContentType instance objects.
    ''' </summary>
    Friend Sub New(ByVal parentList As SPList)
        Me.objList = parentList
        Me.objWeb = parentList.ParentWeb
        Me.updateUrl = parentList.ParentWeb.Url
        sitecollectionProperties = False
    End Sub

    Friend Sub New(ByVal parentWeb As SPWeb)
        Me.objWeb = parentWeb
        Me.updateUrl = parentWeb.Url
        Me.objList = Nothing
        Me.sitecollectionProperties = True
    End Sub

    ''' <summary>
    ''' This property defines the list object which includes the SPContentTypeCollection collection class. 
    ''' </summary>
    Public ReadOnly Property List() As SPList
        Get
            If Not sitecollectionProperties Then
                Return Me.objList
            End If
            ' A site-level collection throws here instead of returning Nothing.
            Throw New RemotingException("The list object is currently not instantiated since the content type collection instance has been mounted from a site only.")
        End Get
    End Property

    ''' <summary>
    ''' This property defines the site object to which the list object, defined by the List property, belongs. 
    ''' </summary>
    Public ReadOnly Property Web() As SPWeb
        Get
            Return Me.objWeb
        End Get
    End Property

    ''' <summary>
    ''' This property defines the source URL of the web or list object, defined by the Web or List properties of SPContentTypeCollection collection class. 
    ''' </summary>
    Public ReadOnly Property Url() As String
        Get
            Return Me.updateUrl
        End Get
    End Property

    ''' <summary>
    ''' This property defines the XML document inclusive of definitions of all content types in the source site object.
    ''' </summary>
    Public ReadOnly Property ContentTypesXML() As String
        Get
            ' Fetched once, and only for a site-level collection. The first read clears the items
            ' and refills them from the server.
            If Me.ctXml Is Nothing Then
                If sitecollectionProperties Then
                    MyBase.InnerList.Clear()
                    ' Servers at SPServices or later are read through CSOM; older ones through
                    ' SOAP.
                    If Me.Web.RequestManager.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                        Me.Web.RequestManager.CSOM.GetSiteContentTypes(Me.Web, Me.ctXml, MyBase.InnerList)
                    Else
                        Me.Web.RequestManager.Soap.GetSiteContentTypesforList(Me.Web, Me.ctXml, MyBase.InnerList)
                    End If
                End If
            End If
            If Me.ctXml Is Nothing Then Return Nothing
            Return Me.ctXml.ToString
        End Get
    End Property

    ''' <summary>
    ''' Defines the list of SPContentType object instance in this SPContentTypeCollection.
    ''' </summary>
    ''' <param name="index">Specifies index of the SPContentType object instance to be retrieved.</param>
    Default Public ReadOnly Property Item(ByVal index As Integer) As SPContentType
        Get
            Return DirectCast(MyBase.InnerList(index), SPContentType)
        End Get
    End Property

    ''' <summary>
    ''' Defines the SPContentType object identified by the content type name.
    ''' </summary>
    ''' <param name="name">Specifies the name of the SPContentType instance to be retrieved.</param>
    Default Public ReadOnly Property Item(ByVal name As String) As SPContentType
        Get
            Dim ct As SPContentType = Nothing
            Try
                '//Search for the specified key/name in the content type collection.
                For Each objct As SPContentType In MyBase.InnerList
                    ' Compares case-insensitively against the trimmed argument. The first match
                    ' wins, and no match gives Nothing. A Nothing argument is caught and also
                    ' gives Nothing.
                    If String.Equals(objct.Name, name.Trim, StringComparison.InvariantCultureIgnoreCase) Then
                        '//Specified content type found.
                        '//Assign the retrieved content type to the function argument so that 
                        '//it can be returned back to the caller environment.
                        ct = objct
                        Exit For
                    End If
                Next
            Catch ex As Exception
                '//Log call
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentTypeCollection", "Item", name, ex.Message)
            End Try

            Return ct
        End Get
    End Property

    ''' <summary>
    ''' The method searches the content type with the specified ID.
    ''' </summary>
    ''' <param name="id">id parameter represents the content type ID to be searched.</param>
    Public Function GetContentTypeByID(ByVal id As String) As SPContentType
        Dim ct As SPContentType = Nothing
        Try
            For Each objct As SPContentType In MyBase.InnerList
                ' Exact ID match ignoring case, so "0X0101" equals "0x0101". Derived IDs do not
                ' match.
                If String.Equals(objct.ID, id.Trim, StringComparison.InvariantCultureIgnoreCase) Then
                    ct = objct
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentTypeCollection", "GetContentTypeByID", id, ex.Message)
        End Try
        Return ct
    End Function

    ''' <summary>
    ''' This function identifies the list of content types that are not available in the destination list, 
    ''' as compared to the source content types.
    ''' </summary>
    ''' <param name="sourceContentTypes">sourceContentTypes specifies the SPContentTypeCollection object representing the source content type definitions.</param>
    ''' <param name="destinationContentTypes">destinationContentTypes specifies the SPContentTypeCollection object representing the destination content type definitions.</param>
    Public Shared Function GetUnavailableContentTypes(ByVal sourceContentTypes As SPContentTypeCollection, ByVal destinationContentTypes As SPContentTypeCollection) As List(Of SPContentType)
        ' Matching is by trimmed, case-insensitive name, not by ID. A type with the same name but
        ' a different ID counts as present.
        Dim result As List(Of SPContentType) = Nothing
        Try
            Dim UC As SPContentType
            ' Created before the loop, so a failing enumeration still returns an empty list rather
            ' than Nothing.
            result = New List(Of SPContentType)()
            For Each Tsp As SPContentType In sourceContentTypes
                UC = Nothing
                ' A failed lookup is logged, and only that source type is skipped.
                Try
                    UC = destinationContentTypes(Tsp.Name.Trim)
                    If UC Is Nothing Then
                        result.Add(Tsp)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentTypeCollection", "GetUnavailableContentTypes", "Search", ex.Message)
                End Try
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentTypeCollection", "GetUnavailableContentTypes", ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Nothing until one of the site-level fetches fills it.
    ''' </summary>
    Private ctXml As StringBuilder
    ''' <summary>
    ''' Adds a content type object in the collection.
    ''' </summary>
    ''' <param name="contentType">Specifies the content type to be added.</param>
    Friend Sub Add(ByVal contentType As SPContentType)
        ' No duplicate check; the same type can be added twice.
        MyBase.InnerList.Add(contentType)
    End Sub

    ''' <summary>
    ''' This method can be used to create one or more content types at list level
    ''' </summary>
    ''' <param name="contentTypes">List object with the content type definitions to be created.</param>
    Public Function AddRange(ByVal contentTypes As List(Of SPContentType)) As String
        ' Returns one status line per creation call that reported something. Nothing as input, or
        ' no statuses, gives an empty string.
        Dim result As New StringBuilder
        If Not contentTypes Is Nothing Then
            Dim createStatus As Boolean = True
            Dim contentType As ContentTypeMethodDescriptor = Nothing

            Try
                For Each objCT As SPContentType In contentTypes
                    '//Index variable used to retain ID of the content type in case 
                    '//it is being created in a pre-SharePoint 2010 source environment.
                    Dim i As Int32 = 1
                    Try
                        createStatus = True
                        contentType = New ContentTypeMethodDescriptor
                        For Each fieldName As String In objCT.AssociatedColumns
                            Dim LinkField = New ContentTypeLinkFieldSchema(fieldName)
                            ' Method IDs restart at 1 for every content type. Example: columns A,
                            ' B, C become methods "1", "2", "3".
                            Dim methodSchema = New ContentTypeMethodSchema(CStr(i), LinkField)
                            contentType.Methods.Add(methodSchema)
                            i += 1
                        Next
                        contentType.ContentTypes.Description = objCT.Description
                        contentType.ContentTypes.Group = objCT.Group
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentTypeCollection", "AddRange", objCT.Group)
                    Catch ex As Exception
                        createStatus = False
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentTypeCollection", "AddRange", ex.Message)
                    Finally
                        ' Creation runs in Finally only when the descriptor was fully built, so a
                        ' build failure skips just that type. An exception from the creation call
                        ' itself is logged and reported in the result, and the remaining types continue.
                        Dim status As String = String.Empty
                        If createStatus Then
                            Try
                                If Me.sitecollectionProperties Then
                                    status = Me.Web.RequestManager.Soap.CreateSiteContentTypeWithoutTargetName(Me.Web.Url, objCT.Name, contentType)
                                Else
                                    status = Web.RequestManager.Soap.CreateSiteContentTypes(Me.Web.Url, Me.objList.ID.ToString(), objCT.Name, True, contentType)
                                End If
                                If Not String.IsNullOrEmpty(status) Then
                                    result.AppendLine(status)
                                End If
                            Catch createEx As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentTypeCollection", "AddRange", objCT.Name, createEx.Message)
                                result.AppendLine(objCT.Name & ": " & createEx.Message)
                            End Try
                        End If
                    End Try
                Next
            Catch ex As Exception
                createStatus = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPContentTypeCollection", "AddRange", ex.Message)
            End Try
        End If
        Return result.ToString()
    End Function

    ''' <summary>
    ''' Site level fills both the XML and the items. List level fills only the items, looked up by
    ''' list ID.
    ''' </summary>
    Friend Sub GetContentTypes()
        If Me.sitecollectionProperties Then
            If Me.Web.RequestManager.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                Me.Web.RequestManager.CSOM.GetSiteContentTypes(Me.Web, Me.ctXml, MyBase.InnerList)
            Else
                Me.Web.RequestManager.Soap.GetSiteContentTypesforList(Me.Web, Me.ctXml, MyBase.InnerList)
            End If
        Else
            If Me.Web.RequestManager.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                Me.Web.RequestManager.CSOM.GetContentTypes(Me.Web, Me.List.ID, MyBase.InnerList)
            Else
                Me.Web.RequestManager.Soap.GetSiteContentTypes(Me.Web, Me.List.ID.ToString, MyBase.InnerList)
            End If
        End If
    End Sub

    Public Function CreateContentTypesCSOM(ByVal contentTypes As List(Of SPContentType)) As String
        ' Always targets the web, whether the collection is site- or list-level.
        Return Me.Web.RequestManager.CSOM.CreateSiteContentTypes(Me.Web, contentTypes)
    End Function

    Public Function AssociateContentTypesCSOM(ByVal cTypeNames As List(Of String)) As String
        Dim result As String = Nothing
        ' On a site-level collection, reading List throws RemotingException before this test.
        If Me.List IsNot Nothing Then
            result = Me.List.RequestManager.CSOM.CreateListContentTypes(Me.List, cTypeNames)
        End If
        Return result
    End Function
End Class
End Namespace

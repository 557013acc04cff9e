Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Web

Namespace Pelvera.SharePoint.Remoting

    ''' <summary>
    ''' Represents a view on a list, document library, or survey in a Web site.
    ''' </summary>
    Partial Public Class SPView

#Region "Private Variables"

        Private ___title As String
        Private ___id As Guid
        Private ___type As String
        Private ___url As String
        ''' <summary>
        ''' Holds the element passed to the constructor; the lazy properties below only re-read
        ''' fields from a fresh server copy and never replace this one.
        ''' </summary>
        Private ___view As XmlElement = Nothing
        Private ___isDefault As Boolean
        Private ___recursiveAll As Boolean
        Private ___hidden As Boolean
        Private ___baseViewID As Integer
        ''' <summary>
        ''' Holds 100 until InitializeView sets it from the view definition.
        ''' </summary>
        Private ___rowLimit As Integer
        Private ___paged As Boolean
        Private ___list As SPList
        Private ___query As SPQuery
        Private ___fields As SPViewFieldCollection
        Private ___personal As Boolean
        Private ___contentType As String
        Private ___mobileView As Boolean
        Private ___mobileDefaultView As Boolean
        Private ___queryXml As String
        Private ___viewData As String
        Private ___aggrData As String
        Private ___formatsData As String
        Private ___listViewWebParts As SPWebPartCollection = Nothing

#End Region

#Region "ctor"


        Friend Sub New(ByVal view As XmlElement, ByVal list As SPList)
            MyBase.New()
            ' Must run before the two assignments below, because SetDefaultValues also resets
            ' ___list to Nothing and would wipe the parent list.
            SetDefaultValues()
            Me.___view = view
            Me.___list = list

            ' Runs last so that parsing can already reach the parent list.
            InitializeView(view)
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Gets the title of the view.
        ''' </summary>
        ''' <returns>
        ''' The title of the view. If the view does not have a title, this property returns an empty string.
        ''' </returns>
        Public ReadOnly Property Title() As String
            Get
                Return ___title
            End Get
        End Property

        ''' <summary>
        ''' Gets the unique identifier of the view.
        ''' </summary>
        ''' <returns>
        ''' A Guid object representing the unique identifier of the view.
        ''' </returns>
        Public ReadOnly Property ID() As Guid
            Get
                Return ___id
            End Get
        End Property

        ''' <summary>
        ''' Gets the type of the view.
        ''' </summary>
        ''' <returns>
        ''' A string indicating the type of the view. If the view does not have a type property, this property returns an empty string
        ''' </returns>
        Public ReadOnly Property Type() As String
            Get
                Return ___type
            End Get
        End Property

        ''' <summary>
        ''' Gets the URL path for the view.
        ''' </summary>
        ''' <returns>
        ''' String containing the URL path for the view.
        ''' </returns>
        Public ReadOnly Property Url() As String
            Get
                Return ___url
            End Get
        End Property

        ''' <summary>
        ''' Gets XML Element of SPView
        ''' </summary>
        ''' <returns>
        ''' XML element of SPView
        ''' </returns>
        Public ReadOnly Property xml() As XmlElement
            Get
                Return ___view
            End Get
        End Property

        ''' <summary>
        ''' Gets the value indicating whether the view is defined as the default view.
        ''' </summary>
        ''' <returns>
        ''' true if the view is defined as the default view; otherwise, false. 
        ''' </returns>
        Public ReadOnly Property IsDefaultView() As Boolean
            Get
                Return ___isDefault
            End Get
        End Property

        ''' <summary>
        ''' Gets the value indicating whether the view displays items from folders other than the root folder and its immediate subfolders.
        ''' </summary>
        ''' <returns>
        ''' true if the view displays items from all subfolders of the root folder; otherwise false.
        ''' </returns>
        Public ReadOnly Property IsRecursiveAll() As Boolean
            Get
                Return ___recursiveAll
            End Get
        End Property

        ''' <summary>
        ''' Gets the value indicating whether the view is hidden.
        ''' </summary>
        ''' <returns>
        ''' true if the view is hidden; otherwise, false.
        ''' </returns>
        Public ReadOnly Property Hidden() As Boolean
            Get
                Return ___hidden
            End Get
        End Property

        ''' <summary>
        ''' Gets the identifier for the view used as the parent view for this view based on the values of the ViewID and BaseViewID attributes of the ViewStyle element of the schema definition of the view.
        ''' </summary>
        ''' <returns>
        ''' An integer indicating the identifier for the view used as the parent view for this view.
        ''' </returns>
        Public ReadOnly Property BaseViewID() As Integer
            Get
                Return ___baseViewID
            End Get
        End Property

        ''' <summary>
        ''' Gets the maximum number of rows to display in the view.
        ''' </summary>
        ''' <returns>
        ''' An integer indicating the maximum number of rows per page.
        ''' </returns>
        ''' <remarks>
        ''' <para>This property is based on the value of the RowLimit element of the schema definition of the view.</para>
        ''' </remarks>
        Public ReadOnly Property RowLimit() As Integer
            Get
                Return ___rowLimit
            End Get
        End Property

        ''' <summary>
        ''' Gets the value indicating whether the view allows paging.
        ''' </summary>
        ''' <returns>
        ''' true if the view allows paging; otherwise, false.
        ''' </returns>
        ''' <remarks>
        ''' <para>This property is based on the value of the Paged attribute of the RowLimit element of the schema definition of the view.</para>
        ''' </remarks>
        Public ReadOnly Property Paged() As Boolean
            Get
                Return ___paged
            End Get
        End Property

        ''' <summary>
        ''' Gets the value indicating whether the view is a personal view. A personal view is specific to one user.
        ''' </summary>
        ''' <returns>
        ''' true if the view is a personal view; otherwise, false.
        ''' </returns>
        Public ReadOnly Property PersonalView() As Boolean
            Get
                Return ___personal
            End Get
        End Property

        ''' <summary>
        ''' Gets the fully qualified internal content type identifier of the content type (SPContentType) that the view is associated with.
        ''' </summary>
        ''' <returns>
        ''' A string object containing the internal content type identifier of the content type for this view.
        ''' </returns>
        Public ReadOnly Property ContentTypeID() As String
            Get
                Return ___contentType
            End Get
        End Property

        ''' <summary>
        ''' Gets the value indicating whether this view is a user-defined view for a mobile device. The view contains a <View Type="Html"> attribute in its schema definition.
        ''' </summary>
        ''' <returns>
        ''' true if the view is defined for a mobile device; otherwise, false.
        ''' </returns>
        Public ReadOnly Property IsMobileView() As Boolean
            Get
                Return ___mobileView
            End Get
        End Property

        ''' <summary>
        ''' Gets the value indicating whether the view is the default view for a mobile device. The view must be optimized for viewing on a mobile device and contain a <View Level="1"> attribute in its schema definition. 
        ''' </summary>
        ''' <returns>
        ''' true if the view is the default mobile view; otherwise, false.
        ''' </returns>
        Public ReadOnly Property IsMobileDefaultView() As Boolean
            Get
                Return ___mobileDefaultView
            End Get
        End Property


        ''' <summary>
        ''' Gets a new SPQuery object to query the view.
        ''' </summary>
        ''' <returns>
        ''' A new SPQuery object.
        ''' </returns>
        Public ReadOnly Property Query() As SPQuery
            Get
                ' Loaded lazily. The first read fetches the full view definition from the server
                ' and re-parses every field, not only the query. While InitializeView leaves
                ' ___query as Nothing, every read goes back to the server.
                If ___query Is Nothing Then
                    Dim viewElement As XmlElement
                    ' Version families above 1 go through the client object model and the rest
                    ' through the web service. The same split is used by every server call in this
                    ' class.
                    If (CType(___list.ParentWeb.RequestManager.VersionFamily, Integer) > 1) Then
                        viewElement = ___list.ParentWeb.RequestManager.CSOM.GetViewDetail(___list.ParentWeb, ___list.ID, Me.ID.ToString())
                    Else
                        viewElement = CType(___list.ParentWeb.RequestManager.Soap.GetViewDetail(___list.ParentWeb.Url, ___list.ID, Me.ID), XmlElement)
                    End If

                    InitializeView(viewElement)
                End If
                Return ___query
            End Get
        End Property

        ''' <summary>
        ''' Gets a new SPViewFieldCollection object containing the columns that compose the view.
        ''' </summary>
        ''' <returns>
        ''' A new SPViewFieldCollection object.
        ''' </returns>
        Public ReadOnly Property ViewFields() As SPViewFieldCollection
            Get
                ' Same lazy fetch as Query. One fetch fills all detail fields, so a later read of
                ' Query or ViewData may need no second round trip.
                If (___fields Is Nothing) Then
                    Dim viewElement As XmlElement
                    If (CType(___list.ParentWeb.RequestManager.VersionFamily, Integer) > 1) Then
                        viewElement = ___list.ParentWeb.RequestManager.CSOM.GetViewDetail(___list.ParentWeb, ___list.ID, Me.ID.ToString())
                    Else
                        viewElement = CType(___list.ParentWeb.RequestManager.Soap.GetViewDetail(___list.ParentWeb.Url, ___list.ID, Me.ID), XmlElement)
                    End If

                    InitializeView(viewElement)
                End If
                Return ___fields
            End Get
        End Property


        ''' <summary>
        ''' Gets the Inner XML of ViewData element of SPView 
        ''' </summary>
        ''' <returns>
        ''' Inner XML of ViewData System.String
        ''' </returns>
        Public ReadOnly Property ViewData() As String

            Get

                ' The check is on Nothing, not on empty, so an empty ViewData that has been loaded
                ' counts as loaded and is not fetched again.
                If (___viewData Is Nothing) Then
                    Dim viewElement As XmlElement
                    If (CType(___list.ParentWeb.RequestManager.VersionFamily, Integer) > 1) Then
                        viewElement = ___list.ParentWeb.RequestManager.CSOM.GetViewDetail(___list.ParentWeb, ___list.ID, Me.ID.ToString())
                    Else
                        viewElement = CType(___list.ParentWeb.RequestManager.Soap.GetViewDetail(___list.ParentWeb.Url, ___list.ID, Me.ID), XmlElement)
                    End If

                    InitializeView(viewElement)
                End If
                Return ___viewData
            End Get
        End Property

        ''' <summary>
        ''' Gets the Inner XML of Aggregations element of SPView
        ''' </summary>
        ''' <returns>
        ''' Inner XML of Aggregations System.String
        ''' </returns>
        Public ReadOnly Property AggregationData() As String

            Get

                ' An empty aggregation string counts as loaded. Only Nothing triggers the fetch.
                If (___aggrData Is Nothing) Then
                    Dim viewElement As XmlElement
                    If (CType(___list.ParentWeb.RequestManager.VersionFamily, Integer) > 1) Then
                        viewElement = ___list.ParentWeb.RequestManager.CSOM.GetViewDetail(___list.ParentWeb, ___list.ID, Me.ID.ToString())
                    Else
                        viewElement = CType(___list.ParentWeb.RequestManager.Soap.GetViewDetail(___list.ParentWeb.Url, ___list.ID, Me.ID), XmlElement)
                    End If

                    InitializeView(viewElement)
                End If
                Return ___aggrData
            End Get
        End Property


        ''' <summary>
        ''' Gets the collection of SPWebPart objects used in this view.
        ''' </summary>
        ''' <returns>
        ''' A collection of SPWebPart objects.
        ''' </returns>

        Public ReadOnly Property ListViewWebParts() As SPWebPartCollection
            Get
                ' The web parts are fetched once and cached. A view whose trimmed title is empty
                ' gets no fetch, and this property returns Nothing for it.
                If (___listViewWebParts Is Nothing) Then
                    If Not String.Equals(Title.Trim(), String.Empty) Then
                        Dim absoluteurl As String = System.Web.HttpUtility.UrlDecode(ParentList.AbsoluteUrl)
                        Dim pageUri As Uri = New Uri(ParentList.AbsoluteUrl)
                        absoluteurl = pageUri.GetLeftPart(UriPartial.Authority)
                        Dim pageUrl As String = absoluteurl.TrimEnd("/"c) & ___url
                        ' The web part lookup always goes through the web service, whatever the
                        ' version family.
                        Dim node As XmlNode = ParentList.RequestManager.Soap.GetWebParts(ParentList.ParentWeb.Url, pageUrl)
                        ___listViewWebParts = New SPWebPartCollection(node, ParentList.ParentWeb, pageUrl)
                    End If
                End If
                Return ___listViewWebParts
            End Get

        End Property


        ''' <summary>
        ''' Gets parent SPList of SPView
        ''' </summary>
        ''' <returns>
        ''' Returns the parent SPList, on which this SPView is associated
        ''' </returns>
        Public ReadOnly Property ParentList() As SPList
            Get
                Return ___list
            End Get
        End Property

#End Region

#Region "Private Methods"

        Private Sub SetDefaultValues()
            ___title = System.String.Empty
            ___id = Guid.Empty
            ___type = System.String.Empty
            ___url = System.String.Empty
            ___hidden = False
            ___isDefault = False
            ___recursiveAll = False
            ___baseViewID = 0
            ' 100 rows is the default row limit when the definition gives none.
            ___rowLimit = 100
            ___paged = False
            ___fields = Nothing
            ___list = Nothing
        End Sub

        ''' <summary>
        ''' Returns an empty string, never Nothing, when the attribute is absent, so callers can use
        ''' the result without a null check.
        ''' </summary>
        Private Function GetValue(ByVal attribute As String, ByVal elt As XmlElement) As String
            Dim retVal As String = String.Empty
            If elt.HasAttribute(attribute) Then
                retVal = elt.Attributes(attribute).Value
            End If
            Return retVal
        End Function

        ''' <summary>
        ''' Only the text "TRUE", compared case-insensitively, counts as true. A missing attribute,
        ''' "1", "yes" or any other text gives False.
        ''' </summary>
        Private Function AsBoolean(ByVal attribute As String, ByVal elt As XmlElement) As Boolean
            Dim val As Boolean = False
            If elt.HasAttribute(attribute) Then
                Dim item As String = elt.Attributes(attribute).Value
                val = String.Compare(item, "TRUE", True) = 0
            End If
            Return val
        End Function


#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Updates the view with new values using the view definition of the Source view.
        ''' </summary>
        ''' <param name="sourceView">Represents the view that contains the values to use to update the view.</param>

        Public Sub Update(ByVal sourceView As SPView)
            ' Copies the source view's fields, paging, default flag, type, query and aggregations
            ' onto this view on the server. Reading ViewFields, Query and AggregationData on the
            ' source may fetch its definition first.
            Dim chamgestatus As String = String.Empty
            Dim value As Boolean = True
            Dim viewD As ViewDescriptor = Nothing
            Try
                viewD = New ViewDescriptor()
                Dim sField As SPField
                ' Fields are sent by internal name, in the order the source collection holds them.
                Dim iEnumerator As IEnumerator = sourceView.ViewFields.GetEnumerator()
                While iEnumerator.MoveNext
                    sField = CType(iEnumerator.Current, SPField)
                    viewD.ViewFields.Add(New Pelvera.SharePoint.Remoting.Schema.ViewLinkFieldSchema(sField.InternalName))
                End While
                viewD.RowLimit.Paged = sourceView.Paged
                viewD.MakeViewDefault = sourceView.IsDefaultView
                viewD.Type = sourceView.Type
                viewD.Query = sourceView.Query.Query
                viewD.Aggregations = sourceView.AggregationData
            Catch ex As Exception
                ' If anything fails while the descriptor is built, the error is logged, no
                ' change is sent to the server and the error reaches the caller.
                value = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPView", "Update", ex.Message)
                Throw
            Finally
                ' The server call sits in Finally so that it runs only after the descriptor is
                ' complete. Exceptions raised by the call itself are not caught here and reach the
                ' caller.
                If (value) Then
                    If Not (CType(___list.ParentWeb.RequestManager.VersionFamily, Integer) > 1) Then
                        ___list.RequestManager.Soap.ChangeView(___list.ParentWeb.Url, ___list.ID.ToString(), Me.ID.ToString(), viewD)
                    Else
                        ' The client object model path takes the source view directly, so the
                        ' descriptor built above is not used on this branch.
                        ___list.RequestManager.CSOM.UpdateView(___list.ID, ___list.ParentWeb, sourceView, Me.ID.ToString, False)
                    End If
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Deletes a view from a Windows SharePoint Services 3.0 or a Microsoft Office Project Server 2007 Web site list or document library.
        ''' </summary>
        ''' <returns>True if successfull, False otherwise.</returns>
        ''' <example>
        ''' <code> 
        ''' <para>The following code example delete a view from the Task list in the SharePoint server.</para>
        ''' <para>SPView view = web.Lists("Tasks").Views("View1");</para>
        ''' <para>view.Delete();</para>
        ''' </code>
        ''' </example>

        Public Function Delete() As Boolean
            ' Returns False both when the server reports failure and when the call throws. In the
            ' second case the exception is logged, not rethrown.
            Dim res As Boolean = False
            Try
                If (CType(___list.ParentWeb.RequestManager.VersionFamily, Integer) > 1) Then
                    res = ___list.RequestManager.CSOM.DeleteView(___list.ParentWeb, ___list.ID, Me.ID.ToString())
                Else
                    res = ___list.RequestManager.Soap.DeleteView(___list.ParentWeb.Url, ___list.ID.ToString(), Me.ID.ToString())
                End If
            Catch ex As Exception
                res = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPView", "Delete", ex.Message)
            End Try
            Return res
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Holds the four-part server version number and derives the product type and family from the
    ''' major part.
    ''' </summary>
    Public Class SPVersion


        ''' <summary>
        ''' The Major version number indicates the last significant version of the product
        ''' </summary>
        Public ReadOnly Property Major() As Integer
            Get
                Return ___major
            End Get
        End Property

        Private ___major As Integer

        ''' <summary>
        ''' The Minor version includes interim feature releases
        ''' </summary>
        Public ReadOnly Property Minor() As Integer
            Get
                Return ___minor
            End Get
        End Property

        Private ___minor As Integer

        ''' <summary>
        ''' The third part of the version number.
        ''' </summary>
        Public ReadOnly Property Phase() As Integer
            Get
                Return ___phase
            End Get
        End Property
        Private ___phase As Integer

        ''' <summary>
        ''' The fourth part of the version number.
        ''' </summary>
        Public ReadOnly Property Increment() As Integer
            Get
                Return ___increment
            End Get
        End Property

        Private ___increment As Integer

        Friend Sub New(ByVal majorPart As Integer, ByVal minorPart As Integer, ByVal phasePart As Integer, ByVal incrementPart As Integer)
            MyBase.New()

            ___major = majorPart
            ___minor = minorPart
            ___phase = phasePart
            ___increment = incrementPart
        End Sub

        Public ReadOnly Property VersionType() As SPVersionType
            Get
                ' Major versions other than 6, 11, 12 and 14 leave retchk unassigned, so the
                ' property returns the enum's zero value.
                Dim retchk As SPVersionType
                Select Case ___major
                    Case 6
                        retchk = SPVersionType.WSS_Version_2
                        Exit Select
                    Case 11
                        retchk = SPVersionType.SPS_2003
                        Exit Select
                    Case 12
                        retchk = SPVersionType.WSS_Version_3
                        Exit Select
                    Case 14
                        retchk = SPVersionType.SFS_Version_4
                        Exit Select
                End Select
                Return retchk
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return [String].Format("{0}.{1}.{2}.{3}", ___major, ___minor, ___phase, ___increment)
        End Function

        Public ReadOnly Property Family() As SPVersionFamily
            Get
                ' Major 12 maps to 2007, 14 to 2010, and 15 or above to 2013. Every other value,
                ' including 6, 11 and 13, falls through to 2003.
                If (___major = 12) Then
                    Return SPVersionFamily.SharePoint2007
                End If
                If (___major = 14) Then
                    Return SPVersionFamily.SharePoint2010
                End If
                If (___major >= 15) Then
                    Return SPVersionFamily.SharePoint2013
                Else
                    Return SPVersionFamily.SharePoint2003
                End If
            End Get
        End Property

        ''' <summary>The family and the major version under the names the migrator engine (part 018) reads them.</summary>
        Public ReadOnly Property VersionFamily() As SPVersionFamily
            Get
                Return Family
            End Get
        End Property

        ''' <summary>The family under the name the importer's runner (010 TaskRunner.Main) reads it.</summary>
        Public ReadOnly Property ProductVersion() As SPVersionFamily
            Get
                Return Family
            End Get
        End Property

        Public ReadOnly Property MajorComponent() As Integer
            Get
                Return ___major
            End Get
        End Property

        ''' <summary>
        ''' Starts as Site. Only code in this assembly can change it.
        ''' </summary>
        Private m_siteType As SPSiteType = SPSiteType.Site
        Public Property SiteType() As SPSiteType
            Get
                Return m_siteType
            End Get
            Friend Set(value As SPSiteType)
                m_siteType = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Holds the views of one list. Items arrive through OnCollect, and the default view is tracked
    ''' while they are collected.
    ''' </summary>
    Public Class SPViewCollection
        Inherits CollectionBase
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IViewCollectRequest

#Region "Private Variables"

        Private ___url As String
        Private ___listguid As Guid
        Private ___defaultview As SPView
        Private ___hasContentTypeView As Boolean
        Private ___list As SPList

#End Region

#Region "ctor"

        ''' <summary>
        ''' Constructs a new instance of the SPViewCollection class.
        ''' </summary>
        ''' <param name="url">Represents the Web site containing the views you are constructing the collection for.</param>
        ''' <param name="listGuid">Represents the list containing the views you are constructing the collection for.</param>
        Public Sub New(ByVal url As String, ByVal listGuid As Guid)
            ' This overload leaves ___list as Nothing. Add and AddRange read the parent list, so
            ' they need a collection built with the SPList overload.
            MyBase.New()
            Me.___url = url
            Me.___listguid = listGuid
        End Sub

        ''' <summary>
        ''' Constructs a new instance of the SPViewCollection class.
        ''' </summary>
        ''' <param name="url">Represents the Web site containing the views you are constructing the collection for.</param>
        ''' <param name="parentList">Represents the list containing the views you are constructing the collection for.</param>
        Public Sub New(ByVal url As String, ByVal parentList As SPList)
            MyBase.New()
            Me.___url = url
            Me.___listguid = parentList.ID
            Me.___list = parentList
        End Sub
#End Region

#Region "SPViewCollection members"


        ''' <summary>
        ''' Receives one view per request result. Result types other than the two handled here are
        ''' ignored and add nothing.
        ''' </summary>
        Public Sub OnCollect(result As RequestManagement.RequestResult) Implements IViewCollectRequest.OnCollect
            Dim newView As SPView = Nothing
            If TypeOf result Is ViewRequestResult Then
                Dim viewR As ViewRequestResult = CType(result, ViewRequestResult)
                newView = New SPView(viewR.ViewName, viewR.ViewGuid.ToString(), viewR.IsDefaultView, ___list, viewR.IsRecursiveAll)
            ElseIf (TypeOf result Is ViewRequestResultEx) Then
                Dim viewR As ViewRequestResultEx = CType(result, ViewRequestResultEx)
                newView = New SPView(viewR.ViewNode, ___list)
            End If

            If Not (newView Is Nothing) Then
                ' If several collected views claim to be the default, the last one collected wins.
                If (newView.IsDefaultView) Then
                    ___defaultview = newView
                End If
                InnerList.Add(newView)
            End If
        End Sub

        ''' <summary>
        ''' Gets the unique identifier of the List object that contains the views the SPViewCollection object represents.
        ''' </summary>
        ''' <returns>A Guid object that contains the unique identifier associated with the List object that contains the views the collection represents.</returns>
        Public ReadOnly Property ListGuid() As Guid Implements IViewCollectRequest.ListGuid
            Get
                Return ___listguid
            End Get
        End Property

        ''' <summary>
        ''' Retrieves the Web site containing the views represented by this collection.
        ''' </summary>
        ''' <returns>A string containing the URL of the Web site containing the views represented by this collection.</returns>
        Public ReadOnly Property Url() As String Implements IViewCollectRequest.Url
            Get
                Return ___url
            End Get
        End Property

        ''' <summary>
        ''' Gets an SPView object of a view in the collection based on the object’s index within the collection.
        ''' </summary>
        ''' <param name="index">Represents the index of the SPView object in the collection.</param>
        ''' <returns>An SPView object for the view in the collection.</returns>
        ''' <remarks>
        ''' <para>This property is commonly used when using a For or For Each construct to loop through the collection.
        ''' </para>
        ''' </remarks>
        Default Public ReadOnly Property Item(ByVal index As Integer) As SPView
            Get
                Return CType(InnerList(index), SPView)
            End Get
        End Property

        ''' <summary>
        ''' Gets an SPView object for the view that matches the specified view name.
        ''' </summary>
        ''' <param name="viewName">A string indicating the name of the view.</param>
        ''' <returns>An SPView object that represents the view with the specified name. If the view is not found, returns null or the Nothing keyword in Visual Basic.</returns>
        Default Public ReadOnly Property Item(ByVal viewName As String) As SPView
            Get
                ' Titles are matched case-sensitively, and the first match in collection order is
                ' returned.
                Dim result As SPView = Nothing
                For Each view As SPView In InnerList
                    If (String.Equals(view.Title, viewName, StringComparison.InvariantCulture)) Then
                        result = view
                        Exit For
                    End If
                Next
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Gets an SPView object for the view that matches the specified view guid.
        ''' </summary>
        ''' <param name="viewGuid">Represents the guid of the view.</param>
        ''' <returns>An SPView object that represents the view with the specified guid. If the view is not found, returns null or the Nothing keyword in Visual Basic.</returns>
        Default Public ReadOnly Property Item(ByVal viewGuid As Guid) As SPView
            Get
                Dim result As SPView = Nothing
                ' Returns the first view with this ID, or Nothing when there is none.
                For Each view As SPView In InnerList
                    If (view.ID.Equals(viewGuid)) Then
                        result = view
                        Exit For
                    End If
                Next
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Determines whether a view exists in the collection based on the supplied view GUID.
        ''' </summary>
        ''' <param name="viewGuid">Represents the GUID of the view that you want to check for. </param>
        ''' <returns>True if the view was found, False otherwise.</returns>
        Public Function HasView(ByVal viewGuid As Guid) As Boolean
            Dim result As Boolean = False
            For Each view As SPView In InnerList
                If (view.ID.Equals(viewGuid)) Then
                    result = True
                    Exit For
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Retrieves the default view for the list or library.
        ''' </summary>
        ''' <returns>An SPVIew object that represents the default view. </returns>
        Public ReadOnly Property DefaultView() As SPView
            Get
                Return ___defaultview
            End Get
        End Property
        ''' <summary>
        ''' Retrieves an SPView object for the view that best matches the specified view.
        ''' </summary>
        ''' <param name="sourceView">An SPview object to search for.</param>
        ''' <returns> An SPView object that best matches the views specified in sourceView. If a matching view is not found, this method returns null or the Nothing keyword in Visual Basic.</returns>
        ''' <remarks>
        ''' <para>A view from a different list may be specified. If the view is not found in the collection, a view with the same name is searched for.</para>
        ''' </remarks>
        Public Function GetEquivalentView(ByVal sourceView As SPView) As SPView
            ' Looks up the view by ID first and falls back to the title. This lets a view copied
            ' from another list, which has a different ID, still match by name.
            Dim result As SPView = Nothing

            Dim title As String = String.Empty
            Dim viewGuid As Guid = Guid.Empty

            Try
                title = sourceView.Title
                viewGuid = sourceView.ID
                result = Me(viewGuid)
                If (result Is Nothing) Then
                    result = Me(title)
                End If
            Catch ex As Exception
                ' Errors are logged, not rethrown, and the caller gets whatever was found before
                ' the failure, which may be Nothing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPViewCollection", "GetEquivalentView", title, _
                                                         viewGuid, ex.Message)
            End Try

            Return result

        End Function

#End Region

#Region "Shared methods"

        ''' <summary>
        ''' Checks the supplied list of views for any available views and returns the views that are not available in the specified list of views.
        ''' </summary>
        ''' <param name="sourceViews">An SPViewCollection object containing the views to check for.</param>
        ''' <param name="destinationViews">An SPViewCollection object containing the views to check against. </param>
        ''' <returns>A list containing the views that are not present in the destination view list.</returns>
        Public Shared Function GetUnavailableView(ByVal sourceViews As SPViewCollection, ByVal destinationViews As SPViewCollection) As List(Of SPView)
            ' A view whose lookup throws is logged and left out of the result. The result is
            ' therefore a list of views known to be missing, and it may be incomplete.
            Dim views As List(Of SPView) = Nothing
            Try
                views = New List(Of SPView)
                For Each sView As SPView In sourceViews
                    Dim dView As SPView = Nothing
                    Try
                        dView = destinationViews.GetEquivalentView(sView)
                        If (dView Is Nothing) Then
                            views.Add(sView)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPViewCollection", "GetUnavailableView", "Search", ex.Message)
                    End Try
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPViewCollection", "GetUnavailableView", ex.Message)
            End Try
            Return views
        End Function

#End Region

        ''' <summary>
        ''' Sends each view to the server in turn. The returned element is the server response for
        ''' the last view sent, or Nothing if no view was sent.
        ''' </summary>
        Public Function AddRange(ByVal views As List(Of SPView)) As XmlElement
            Dim res As XmlElement = Nothing
            If Not (views Is Nothing) Then
                Dim chamgestatus As String = String.Empty
                Dim value As Boolean = True
                Dim viewD As ViewDescriptor = Nothing
                Try
                    For Each sView As SPView In views
                        value = True
                        Try
                            ' A fresh descriptor per view stops fields from one view leaking into
                            ' the next.
                            viewD = New ViewDescriptor()
                            Dim sField As SPField

                            For Each sField In sView.ViewFields
                                viewD.ViewFields.Add(New Pelvera.SharePoint.Remoting.Schema.ViewLinkFieldSchema(sField.InternalName))
                            Next
                            viewD.RowLimit.Paged = sView.Paged
                            viewD.MakeViewDefault = sView.IsDefaultView
                            viewD.Type = sView.Type
                            viewD.Query = sView.Query.Query
                            viewD.Aggregations = sView.AggregationData
                        Catch ex As Exception
                            value = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPViewCollection", "AddRange", ex.Message)
                        Finally
                            ' Runs in Finally so each view is sent after its descriptor is built.
                            ' An exception from the add call itself ends the whole loop at the
                            ' outer Catch.
                            If (value) Then
                                If (CType(___list.ParentWeb.RequestManager.VersionFamily, Integer) <= 1) Then
                                    res = ___list.RequestManager.Soap.AddView(___list.ParentWeb.Url, ___list.ID.ToString(), sView.Title, viewD, ___list)
                                Else
                                    ' The client object model path takes the source view directly
                                    ' and ignores the descriptor.
                                    res = ___list.RequestManager.CSOM.AddView(___list.ID, ___list, sView)
                                End If
                            End If
                        End Try
                    Next
                Catch ex As Exception
                    value = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPViewCollection", "AddRange", ex.Message)
                End Try
            End If
            Return res
        End Function

        ''' <summary>
        ''' Adds a new view to the Web site collection using the supplied view definition.
        ''' </summary>
        ''' <param name="view">Represents the SPView object that represents the view you want to add to the collection.</param>
        ''' <returns>An SPView object for the newly created view, or Nothing if the view was not created.</returns>

        Public Function Add(ByVal view As SPView) As SPView
            ' Returns Nothing when the descriptor could not be built or the server returned no
            ' element. Exceptions from the add call itself reach the caller.
            Dim viewD As ViewDescriptor = Nothing
            Dim notcancel As Boolean = True
            Dim newView As XmlElement = Nothing
            Dim chamgestatus As String = String.Empty
            If (CType(___list.ParentWeb.RequestManager.VersionFamily, Integer) <= 1) Then
                Try
                    viewD = New ViewDescriptor()
                    Dim sField As SPField

                    For Each sField In view.ViewFields
                        ' Fields are matched to this list by internal name first and by display
                        ' name second. A source field found under neither name is dropped from the
                        ' new view.
                        If Not (___list.Fields(sField.InternalName) Is Nothing) Then
                            viewD.ViewFields.Add(New Pelvera.SharePoint.Remoting.Schema.ViewLinkFieldSchema(sField.InternalName))
                        Else
                            If (Not (___list.Fields.GetByDisplayName(sField.DisplayName) Is Nothing)) Then
                                Dim fld As SPField = ___list.Fields.GetByDisplayName(sField.DisplayName)
                                ' The remap is logged with both names from each side so that the
                                ' replaced column can be traced.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPViewCollection", "Add", "View field not found in internal name", sField.DisplayName, sField.InternalName, fld.DisplayName, fld.InternalName)
                                viewD.ViewFields.Add(New Pelvera.SharePoint.Remoting.Schema.ViewLinkFieldSchema(fld.InternalName))
                            End If
                        End If
                    Next

                    viewD.RowLimit.Paged = view.Paged
                    ' Unlike Update and AddRange, this path also sends the row limit and the
                    ' mobile flag.
                    viewD.RowLimit.Value = view.RowLimit
                    viewD.MakeViewDefault = view.IsDefaultView
                    viewD.Type = view.Type
                    viewD.Query = view.Query.Query
                    viewD.Aggregations = view.AggregationData
                    viewD.MobileView = view.IsMobileView
                Catch e As Exception
                    notcancel = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPViewCollection", "Add", e.Message)
                Finally
                    If (notcancel) Then
                        newView = ___list.RequestManager.Soap.AddView(___list.ParentWeb.Url, ___list.ID.ToString(), view.Title, viewD, ___list)
                    End If
                End Try
            Else
                ' The client object model path passes the source view unchanged, so the field
                ' remapping above applies only to the web service path.
                newView = ___list.RequestManager.CSOM.AddView(___list.ID, ___list, view)
            End If

            If (newView Is Nothing) Then
                Return Nothing
            End If

            ' Wraps the returned element in a new SPView rather than adding it to this
            ' collection's items.
            Return New SPView(newView, ___list)

        End Function

    End Class

End Namespace

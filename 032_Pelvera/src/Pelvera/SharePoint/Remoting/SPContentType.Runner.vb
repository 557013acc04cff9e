' The content type's web, as the migrator engine (part 018, TaskRunnerCore.InventoryProcess) logs each content type it checks:
' the ids of its web and site collection and whether it is a site content type. Missing from the first commit; it
' reads the web the content type was read from (objParent), which only this class holds.
Namespace Pelvera.SharePoint.Remoting
    Partial Public Class SPContentType

        ''' <summary>The id of the web the content type was read from (empty when it was built without one).</summary>
        Public ReadOnly Property WebId() As Guid
            Get
                If objParent Is Nothing Then Return Guid.Empty
                Return objParent.ID
            End Get
        End Property

        ''' <summary>The id of the site collection (its root web) the content type's web is in.</summary>
        Public ReadOnly Property SiteId() As Guid
            Get
                If objParent Is Nothing OrElse objParent.TopRoot Is Nothing Then Return Guid.Empty
                Return objParent.TopRoot.ID
            End Get
        End Property

        ''' <summary>True when the content type is one of its web's own (site) content types, not a list's copy.</summary>
        Public ReadOnly Property IsSiteContentType() As Boolean
            Get
                If objParent Is Nothing Then Return False
                Dim siteContentType As SPContentType = objParent.ContentTypes(Me.Name)
                Return siteContentType IsNot Nothing AndAlso String.Equals(siteContentType.ID, Me.ID, StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

    End Class
End Namespace

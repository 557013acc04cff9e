Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Represents a collection of SPGroup Objects.
    ''' </summary>
    ''' <remarks>
    ''' <para><b>Requires:</b> <see cref="SPWeb"/> object.</para>
    ''' </remarks>
    Public Class SPGroupCollection
        Inherits SPMemberCollection

        Private _soapRequestManager As Pelvera.SharePoint.Remoting.RequestManagement.SoapRequestManager

        Friend Sub New(ByVal web As SPWeb)
            MyBase.new(web)
            ' Requires a non-null web with a request manager. The SOAP manager is captured once,
            ' here.
            _soapRequestManager = _web.RequestManager.Soap
        End Sub

        ''' <summary>
        ''' Represents the web of the SPGroupCollection.
        ''' </summary>
        Public ReadOnly Property Web() As SPWeb
            Get
                Return _web
            End Get
        End Property

        ''' <summary>
        ''' Adds the Group in the Collection.
        ''' </summary>
        ''' <param name="name">name of the Group</param>
        ''' <param name="owner">Owner of the Group.</param>
        ''' <param name="defaultUser">Default User for the Group.</param>
        ''' <param name="description">Description of the Group.</param>
        ''' <remarks></remarks>
        Public Sub Add(ByVal name As String, ByVal owner As SPMember, ByVal defaultUser As SPUser, ByVal description As String)
            ' owner must be non-null, since its members are read; it counts as a user unless it is
            ' an SPGroup. Only the remote call is made, and the new group is not added to this
            ' collection's local list.
            _soapRequestManager.WebAddGroup(_web.Url, New Pelvera.SharePoint.Remoting.Schema.XGroupAdd(name, description, owner.ID, Not TypeOf owner Is SPGroup))
        End Sub

    End Class
End Namespace

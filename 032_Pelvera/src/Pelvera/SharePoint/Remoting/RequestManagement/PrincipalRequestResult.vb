Imports Pelvera.SharePoint.Remoting.PeopleManagement

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    ''' <summary>
    ''' Represents the class which provides the principal information.
    ''' </summary>
    Public Class PrincipalRequestResult
        Inherits RequestResult

        ''' <summary>
        ''' Initializes a member of batched request
        ''' </summary>
        Public Sub New(ByVal principalInfo As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo)
            ' This is a collection-type result. The principal is stored as passed, and no copy is
            ' made.
            MyBase.New(RequestResultType.ObjectCollection)
            Me._principalInfo = principalInfo
        End Sub

        ''' <summary>
        ''' Field initializers run before the constructor body, so this Nothing does not overwrite
        ''' the value assigned above.
        ''' </summary>
        Private _principalInfo As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo = Nothing

        ''' <summary>
        ''' Gets the principal information.
        ''' </summary>
        Public ReadOnly Property PrincipalInfo() As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo
            Get
                Return _principalInfo
            End Get
        End Property

    End Class

End Namespace

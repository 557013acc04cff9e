' Keeps the securable object given at construction next to CollectionBase storage. Dispose() calls
' Dispose(True) and suppresses finalization; the managed-cleanup branch is empty, so disposing
' only marks the instance.
#Region "Imports"

Imports Pelvera.SharePoint.Remoting.RequestManagement

#End Region

Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Represents a collection of role assignments of a securable object
    ''' </summary>
    Public Class SPRoleAssignmentCollection
        Inherits CollectionBase
        Implements System.IDisposable

#Region "Private members"

        Private _securableObject As ISecurableObject = Nothing
        Private _disposed As Boolean = False

#End Region

#Region "Constructor"

        Friend Sub New(ByVal securableObject As ISecurableObject)
            Me._securableObject = securableObject
        End Sub

#End Region

#Region "IDisposable Members"

        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not _disposed Then
                If disposing Then

                End If
            End If
            ' Set outside the guard, so a repeated Dispose call simply leaves the flag True.
            _disposed = True
        End Sub

        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace

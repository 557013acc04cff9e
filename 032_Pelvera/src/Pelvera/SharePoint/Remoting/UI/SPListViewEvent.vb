' Declares the handler types for SPListView's Initialize, BeforeFilesLoad and BeforeFileAdd
' events, and the argument classes for the last two. A handler passes column data back through a
' write-only setter, which stores a shallow clone in a Friend field, so later adds or removes on
' the caller's list leave the stored copy unchanged.
Namespace Pelvera.SharePoint.Remoting.UI
    Partial Public Class SPListView

        Public Delegate Sub InitializeEventHandler(ByVal sender As Object, ByVal e As EventArgs)
        Public Delegate Sub BeforeFilesLoadEventHandler(ByVal sender As Object, ByVal e As BeforeFilesLoadEventArgs)
        Public Delegate Sub BeforeFileAddEventHandler(ByVal sender As Object, ByVal e As BeforeFileAddEventArgs)
    End Class
    Public Class BeforeFilesLoadEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Starts empty, so if no handler sets ColumnHeaderList, readers get an empty list rather
        ''' than Nothing.
        ''' </summary>
        Friend ColumnHeaders As New ArrayList

        Public WriteOnly Property ColumnHeaderList() As ArrayList
            Set(ByVal Value As ArrayList)
                ' Clone is called on Value, so passing Nothing throws.
                ColumnHeaders = DirectCast(Value.Clone, ArrayList)
            End Set
        End Property

    End Class
    Public Class BeforeFileAddEventArgs
        Inherits EventArgs

        Private m_file As SPFile
        Friend ColumnValues As New ArrayList
        Public Sub New(ByVal file As SPFile)
            m_file = file
        End Sub
        Public WriteOnly Property ColumnList() As ArrayList
            Set(ByVal Value As ArrayList)
                ColumnValues = DirectCast(Value.Clone, ArrayList)
            End Set
        End Property
        Public ReadOnly Property File() As SPFile
            Get
                Return m_file
            End Get
        End Property
    End Class
End Namespace

Namespace Pelvera.SharePoint.Remoting.RequestManagement

    ''' <summary>
    ''' Represents the class which is used to retrieve inventory information.
    ''' </summary>
    Public Class InventoryRequestResult
        Inherits RequestResult

        ''' <summary>
        ''' Each constructor fills only some fields. The
        ''' rest keep the defaults: 0, Nothing or False.
        ''' </summary>
        Private _objectType As Integer
        Private _listType As Integer
        Private _baseType As Integer
        Private _sourceURL As String
        Private _parentURL As String
        Private _itemsCount As Integer
        Private _subfoldersCount As Integer
        Private _versionCount As Integer
        Private _versionNumber As Double
        Private _isLatestVersion As Boolean
        Private _itemName As String
        ''' <summary>
        ''' The ID is held as a string and set only through the property, never by a constructor.
        ''' </summary>
        Private _id As String
        ''' <summary>
        ''' The size is set only through the property and stays 0 until assigned.
        ''' </summary>
        Private _size As Double

        ''' <summary>
        ''' Initializes a new instance of <see cref="InventoryRequestResult"/>.
        ''' </summary>
        ''' <param name="objectType">The object type.</param>
        ''' <param name="itemName">The name of the item.</param>
        ''' <param name="sourceURL">The item URL.</param>
        ''' <param name="parentURL">The parent URL.</param>
        ''' <param name="itemsCount">The list item count.</param>
        Public Sub New(ByVal objectType As Integer, ByVal itemName As String, ByVal sourceURL As String, ByVal parentURL As String, ByVal itemsCount As Integer)
            ' This constructor is for containers that report a count. The version fields stay 0
            ' and IsLatestVersion stays False.
            Me._objectType = objectType
            Me._itemName = itemName
            Me._sourceURL = sourceURL
            Me._parentURL = parentURL
            Me._itemsCount = itemsCount
        End Sub

        ''' <summary>
        ''' Initializes a new instance of <see cref="InventoryRequestResult"/>.
        ''' </summary>
        ''' <param name="objectType">The object type.</param>
        ''' <param name="sourceURL">The item URL.</param>
        ''' <param name="parentURL">the parent URL.</param>
        ''' <param name="versionCount">The version count.</param>
        ''' <param name="versionNumber">The version number.</param>
        ''' <param name="isLatestVersion">A value indicating whether the item has recent version.</param>
        Public Sub New(ByVal objectType As Integer, ByVal sourceURL As String, ByVal parentURL As String, ByVal versionCount As Integer, _
                       ByVal versionNumber As Double, ByVal isLatestVersion As Boolean)
            ' This constructor is for versioned items. ItemName stays Nothing and ItemCount stays
            ' 0.
            Me._objectType = objectType
            Me._sourceURL = sourceURL
            Me._parentURL = parentURL
            Me._versionCount = versionCount
            Me._versionNumber = versionNumber
            Me._isLatestVersion = isLatestVersion
        End Sub

        ''' <summary>
        ''' Initializes a new instance of <see cref="InventoryRequestResult"/>.
        ''' </summary>
        ''' <param name="itemName">The item name.</param>
        ''' <param name="sourceURL">The item URL.</param>
        ''' <param name="parentURL">The parent URL.</param>
        Public Sub New(ByVal itemName As String, ByVal sourceURL As String, ByVal parentURL As String)
            ' This constructor records only where the item sits. ObjectType stays 0 until the
            ' setter assigns it.
            Me._itemName = itemName
            Me._sourceURL = sourceURL
            Me._parentURL = parentURL
        End Sub

        ''' <summary>
        ''' Gets or sets the object type.
        ''' </summary>
        Public Property ObjectType() As Integer
            Get
                Return _objectType
            End Get
            Set(ByVal value As Integer)
                ' ObjectType, ListType and BaseType accept any integer, and nothing here checks
                ' the range.
                _objectType = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the source URL.
        ''' </summary>
        Public ReadOnly Property SourceURL() As String
            Get
                Return _sourceURL
            End Get
        End Property

        ''' <summary>
        ''' Gets the parent URL.
        ''' </summary>
        Public ReadOnly Property ParentURL() As String
            Get
                Return _parentURL
            End Get
        End Property

        ''' <summary>
        ''' Gets the item name.
        ''' </summary>
        Public ReadOnly Property ItemName() As String
            Get
                Return _itemName
            End Get
        End Property

        ''' <summary>
        ''' Gets the item count.
        ''' </summary>
        Public ReadOnly Property ItemCount() As Integer
            Get
                ' This value is filled only by the first constructor. The other constructors leave
                ' it at 0.
                Return _itemsCount
            End Get
        End Property

        ''' <summary>
        ''' Gets the version number.
        ''' </summary>
        Public ReadOnly Property VersionNumber() As Double
            Get
                ' This value is filled only by the version constructor. The other constructors
                ' leave it at 0.
                Return _versionNumber
            End Get
        End Property

        ''' <summary>
        ''' Gets the version count.
        ''' </summary>
        Public ReadOnly Property VersionCount() As Integer
            Get
                Return _versionCount
            End Get
        End Property

        ''' <summary>
        ''' Gets a value indicating whether this version is the latest one.
        ''' </summary>
        Public ReadOnly Property IsLatestVersion() As Boolean
            Get
                ' This flag stays False unless the version constructor set it, so False can also
                ' mean no version data was given.
                Return _isLatestVersion
            End Get
        End Property

        ''' <summary>
        ''' Gets the subfolders count for the current folder URL.
        ''' </summary>
        Public ReadOnly Property SubFolderCount() As Integer
            Get
                Return _subfoldersCount
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the list type.
        ''' </summary>
        Public Property ListType() As Integer
            Get
                Return _listType
            End Get
            Set(ByVal value As Integer)
                _listType = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the base type.
        ''' </summary>
        Public Property BaseType() As Integer
            Get
                Return _baseType
            End Get
            Set(ByVal value As Integer)
                _baseType = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the collected item ID.
        ''' </summary>
        Public Property ID() As String
            Get
                Return _id
            End Get
            Set(ByVal value As String)
                _id = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the collected item size.
        ''' </summary>
        Public Property Size() As Double
            Get
                Return _size
            End Get
            Set(ByVal value As Double)
                _size = value
            End Set
        End Property

    End Class

End Namespace

Namespace FileSystem.OleStorage

''' <summary>
''' An OLE structured storage (compound file, e.g. an Outlook .msg) opened for reading, with its
''' sub-storages and streams. The compound file format is read by the OpenMcdf package.
''' </summary>
Public Class Storage
    Implements IDisposable

    ''' <summary>
    ''' The STGM access and sharing bits a storage is opened with; reading is all that is done.
    ''' </summary>
    Public Enum Modes
        Read = &H0
        Write = &H1
        ReadWrite = &H2
        ShareDenyNone = &H40
        ShareDenyRead = &H30
        ShareDenyWrite = &H20
        ShareExclusive = &H10
    End Enum

    ''' <summary>
    ''' The entries of one storage in directory order; Values holds their names.
    ''' </summary>
    Public Class StorageElementsCollection
        Inherits List(Of StatStg)

        Public ReadOnly Property Values() As List(Of String)
            Get
                Return Me.ConvertAll(Function(element) element.Name)
            End Get
        End Property
    End Class

    Private ReadOnly _storage As Global.OpenMcdf.Storage
    Private ReadOnly _root As Global.OpenMcdf.RootStorage

    Public Sub New(ByVal fileName As String, ByVal mode As Modes)
        Dim share As FileShare = If((mode And &H70) = Modes.ShareExclusive, FileShare.None, FileShare.ReadWrite)
        Dim stream As New FileStream(fileName, FileMode.Open, FileAccess.Read, share)
        Try
            _root = Global.OpenMcdf.RootStorage.Open(stream, Global.OpenMcdf.StorageModeFlags.None)
        Catch
            stream.Dispose()
            Throw
        End Try
        _storage = _root
    End Sub

    Private Sub New(ByVal storage As Global.OpenMcdf.Storage)
        _storage = storage
    End Sub

    Public Function Elements() As StorageElementsCollection
        Dim result As New StorageElementsCollection()
        For Each entry As Global.OpenMcdf.EntryInfo In _storage.EnumerateEntries()
            result.Add(New StatStg(entry.Name, entry.Length, If(entry.Type = Global.OpenMcdf.EntryType.Storage, StatStg.ElementTypes.Storage, StatStg.ElementTypes.Stream)))
        Next
        Return result
    End Function

    Public Function OpenStorage(ByVal name As String) As Storage
        Return New Storage(_storage.OpenStorage(name))
    End Function

    Public Function OpenStream(ByVal name As String) As Stream
        Return New Stream(_storage.OpenStream(name))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _root IsNot Nothing Then
            _root.Dispose()
        End If
    End Sub
End Class

''' <summary>
''' The name, size and kind of one storage entry.
''' </summary>
Public Class StatStg
    Public Enum ElementTypes
        Storage = 1
        Stream = 2
    End Enum

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal size As Long, ByVal type As ElementTypes)
        Me.Name = name
        Me.Size = size
        Me.Type = type
    End Sub

    Public Property Name() As String
    Public Property Size() As Long
    Public Property Type() As ElementTypes
End Class

''' <summary>
''' A stream of a storage, read-only.
''' </summary>
Public Class Stream
    Inherits System.IO.Stream

    Private ReadOnly _stream As System.IO.Stream

    Friend Sub New(ByVal stream As System.IO.Stream)
        _stream = stream
    End Sub

    Public Overrides ReadOnly Property CanRead() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanSeek() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Length() As Long
        Get
            Return _stream.Length
        End Get
    End Property

    Public Overrides Property Position() As Long
        Get
            Return _stream.Position
        End Get
        Set(ByVal value As Long)
            _stream.Position = value
        End Set
    End Property

    Public Overrides Sub Flush()
    End Sub

    Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
        Return _stream.Read(buffer, offset, count)
    End Function

    Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
        Return _stream.Seek(offset, origin)
    End Function

    Public Overrides Sub SetLength(ByVal value As Long)
        Throw New NotSupportedException()
    End Sub

    Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
        Throw New NotSupportedException()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            _stream.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class

End Namespace

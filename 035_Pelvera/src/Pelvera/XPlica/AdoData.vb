Imports System.Data
Imports System.Data.OleDb
Imports System.IO

' The migrator's classes import these from the application library's data namespace (Pelvera.Application.Data),
' which the first commit does not hold. They stand in the callers' own namespace, Pelvera.XPlica, because a
' Pelvera.Application namespace would hide System.Windows.Forms.Application from code in Pelvera.* namespaces.
Namespace Pelvera.XPlica

    ''' <summary>
    ''' Raised when a database under the application folder cannot be opened or a command on it fails.
    ''' </summary>
    Public Class AdoConnectionException
        Inherits Exception

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    ''' <summary>
    ''' Raised when a query cannot be run or its rows cannot be read.
    ''' </summary>
    Public Class AdoRecordsetException
        Inherits Exception

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    ''' <summary>
    ''' A connection to an Access database file (Jet OLE DB) in the application folder.
    ''' </summary>
    Public Class AdoConnection

        Private ReadOnly _databaseFile As String
        Private _connection As OleDbConnection

        Public Sub New(ByVal databaseFile As String)
            _databaseFile = databaseFile
        End Sub

        Friend ReadOnly Property Connection As OleDbConnection
            Get
                Return _connection
            End Get
        End Property

        Public ReadOnly Property IsConnectionStateOpened As Boolean
            Get
                Return _connection IsNot Nothing AndAlso _connection.State = ConnectionState.Open
            End Get
        End Property

        ''' <summary>Opens the database; false when it is already open.</summary>
        Public Function Open() As Boolean
            If IsConnectionStateOpened Then
                Return False
            End If
            Dim path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, _databaseFile)
            Try
                _connection = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & path)
                _connection.Open()
                Return True
            Catch ex As Exception
                Close()
                Throw New AdoConnectionException(ex.Message, ex)
            End Try
        End Function

        ''' <summary>Runs a command that returns no rows and gives the number of rows it changed.</summary>
        Public Function Execute(ByVal commandText As String) As Integer
            Try
                Using command As New OleDbCommand(commandText, _connection)
                    Return command.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                Throw New AdoConnectionException(ex.Message, ex)
            End Try
        End Function

        Public Sub Close()
            If _connection IsNot Nothing Then
                _connection.Dispose()
                _connection = Nothing
            End If
        End Sub

    End Class

    ''' <summary>
    ''' The rows of a query on an <see cref="AdoConnection"/>, read forward from the first.
    ''' </summary>
    Public Class AdoRecordset

        Private ReadOnly _connection As AdoConnection
        Private _reader As OleDbDataReader
        Private _eof As Boolean = True

        Public Sub New(ByVal connection As AdoConnection)
            _connection = connection
        End Sub

        Public ReadOnly Property IsRecordsetStateOpened As Boolean
            Get
                Return _reader IsNot Nothing AndAlso Not _reader.IsClosed
            End Get
        End Property

        ''' <summary>True when there is no current row.</summary>
        Public ReadOnly Property EOF As Boolean
            Get
                Return _eof
            End Get
        End Property

        ''' <summary>The value of a field of the current row.</summary>
        Public ReadOnly Property Fields(ByVal name As String) As Object
            Get
                Return _reader(name)
            End Get
        End Property

        ''' <summary>Runs the query and moves to its first row.</summary>
        Public Function Open(ByVal query As String) As Boolean
            Try
                Using command As New OleDbCommand(query, _connection.Connection)
                    _reader = command.ExecuteReader()
                End Using
                _eof = Not _reader.Read()
                Return True
            Catch ex As Exception
                Close()
                Throw New AdoRecordsetException(ex.Message, ex)
            End Try
        End Function

        Public Sub Close()
            If _reader IsNot Nothing Then
                _reader.Close()
                _reader = Nothing
            End If
            _eof = True
        End Sub

    End Class

End Namespace

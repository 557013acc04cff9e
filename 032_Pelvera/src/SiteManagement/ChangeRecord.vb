' Holds one change entry (key, label, number and recording time), all fixed at construction and
' readable only through properties.
Option Explicit On
Option Strict On

Namespace SiteManagement
Public Class ChangeRecord
    Private keyValue As String
    Private labelValue As String
    Private numberValue As Integer
    Private numberTextValue As String
    Private recordedAtValue As DateTime

    ''' <summary>
    ''' Key and Label stay Nothing and Number stays 0; only the time is set, to the current local
    ''' time.
    ''' </summary>
    Public Sub New()
        recordedAtValue = Date.Now
    End Sub

    ''' <summary>
    ''' The stored time ends up as the caller's recordedAt.
    ''' </summary>
    Public Sub New(key As String, label As String, number As Integer, ByRef recordedAt As DateTime)
        recordedAtValue = Date.Now

        keyValue = key
        labelValue = label
        numberValue = number
        recordedAtValue = recordedAt
    End Sub

    Public ReadOnly Property Key() As String
        Get
            Return keyValue
        End Get
    End Property

    Public ReadOnly Property Label() As String
        Get
            Return labelValue
        End Get
    End Property

    Public ReadOnly Property Number() As Integer
        Get
            Return numberValue
        End Get
    End Property

    ''' <summary>
    ''' Built from Number on every read, so 42 gives "42".
    ''' </summary>
    Public ReadOnly Property NumberText() As String
        Get
            Return CStr(numberValue)
        End Get
    End Property

    Public ReadOnly Property RecordedAt() As DateTime
        Get
            Return recordedAtValue
        End Get
    End Property
End Class
End Namespace

' Plain settings holder for a list-item query. It keeps CAML query text, view fields and
' attributes, row limit, scope and meeting-instance options, with no validation or other logic.
Imports System.ComponentModel.Design
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.Properties

Namespace Pelvera.SharePoint.Remoting
''' <summary>
''' Remoting Version of Microsoft.SharePoint.SPQuery.
''' </summary>
''' <remarks></remarks>
Public Class SPQuery

#Region " Private Variables "
    Private m_query As String = ""
    ''' <summary>
    ''' Unlike m_query, this has no initializer, so ThresholdSafeQuery returns Nothing until it is
    ''' set.
    ''' </summary>
    Private m_thresholdSafeQuery As String
    Private m_viewFields As String = String.Empty
    ''' <summary>
    ''' The default view attributes ask for the default scope.
    ''' </summary>
    Private m_viewAttributes As String = "Scope='Default'"
    ''' <summary>
    ''' By default a query asks for up to 1000 rows.
    ''' </summary>
    Private m_rowLimit As Integer = 1000
    Private m_includeMandatoryColumns As Boolean = True
    Private m_datesInUTC As Boolean = True
    Private m_recursiveScope As Boolean = False
    ''' <summary>
    ''' Starts as False, so the threshold-safe query is off until a caller turns it on.
    ''' </summary>
    Private m_canUseThresholdSafeQuery As Boolean
    Private m_meetingInstanceId As String = String.Empty
    Private m_isMeetingInstance As Boolean = False
#End Region
#Region " Public Properties "
    Public Property [Query]() As String
        Get
            Return Me.m_query
        End Get
        Set(ByVal value As String)
            Me.m_query = value
        End Set
    End Property
    Public Property [ThresholdSafeQuery]() As String
        Get
            Return Me.m_thresholdSafeQuery
        End Get
        Set(ByVal value As String)
            Me.m_thresholdSafeQuery = value
        End Set
    End Property
    Public Property ViewFields() As String
        Get
            Return Me.m_viewFields
        End Get
        Set(ByVal value As String)
            Me.m_viewFields = value
        End Set
    End Property
    Public Property ViewAttributes() As String
        Get
            Return Me.m_viewAttributes
        End Get
        Set(ByVal value As String)
            Me.m_viewAttributes = value
        End Set
    End Property
    Public Property RowLimit() As Integer
        Get
            Return Me.m_rowLimit
        End Get
        Set(ByVal value As Integer)
            ' The value is stored unchanged, so zero or a negative limit is accepted here.
            Me.m_rowLimit = value
        End Set
    End Property
    Public Property IncludeMandatoryColumns() As Boolean
        Get
            Return Me.m_includeMandatoryColumns
        End Get
        Set(ByVal value As Boolean)
            Me.m_includeMandatoryColumns = value
        End Set
    End Property
    Public Property DatesInUTC() As Boolean
        Get
            Return Me.m_datesInUTC
        End Get
        Set(ByVal value As Boolean)
            Me.m_datesInUTC = value
        End Set
    End Property
    Public Property RecursiveScope() As Boolean
        Get
            Return Me.m_recursiveScope
        End Get
        Set(ByVal value As Boolean)
            Me.m_recursiveScope = value
        End Set
    End Property
    Public Property CanUseThresholdSafeQuery() As Boolean
        Get
            Return Me.m_canUseThresholdSafeQuery
        End Get
        Set(ByVal value As Boolean)
            Me.m_canUseThresholdSafeQuery = value
        End Set
    End Property
    Public Property MeetingInstanceId() As String
        Get
            Return Me.m_meetingInstanceId
        End Get
        Set(ByVal value As String)
            ' The instance ID and the IsMeetingInstance flag below are separate settings, and
            ' neither setter changes the other.
            Me.m_meetingInstanceId = value
        End Set
    End Property
    Public Property IsMeetingInstance() As Boolean
        Get
            Return Me.m_isMeetingInstance
        End Get
        Set(ByVal value As Boolean)
            Me.m_isMeetingInstance = value
        End Set
    End Property
#End Region
End Class
End Namespace

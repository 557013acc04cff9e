' The program's product and licence details as the list exporter's forms and its settings migrator
' read and set them (ApplicationInfo), written from those callers: the names come from the product
' information, the licence type is the product's licence type, and the rest is what the licence
' evaluation last reported (the migrator sets it).
Imports Pelvera.Windows.Application.Usage

Public NotInheritable Class ApplicationInfo

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property ProductName As String
        Get
            Return Product.Name
        End Get
    End Property

    ''' <summary>The caption of the program's windows and message boxes: the application's name.</summary>
    Public Shared ReadOnly Property ApplicationTitle As String
        Get
            Return Product.ApplicationName
        End Get
    End Property

    Public Shared ReadOnly Property ProductTitle As String
        Get
            Return Product.ApplicationName
        End Get
    End Property

    Public Shared ReadOnly Property Title As String
        Get
            Return Product.ApplicationName
        End Get
    End Property

    Public Shared Function GetApplicationTitle() As String
        Return Product.ApplicationName
    End Function

    ''' <summary>The product's code and id as the licence evaluation knows them (none set here).</summary>
    Public Shared ProductCode As String = String.Empty
    Public Shared ProductId As String = String.Empty

    ''' <summary>The licence type: the product's.</summary>
    Public Shared Property EvalType As Integer
        Get
            Return Product.EvalType
        End Get
        Set(ByVal value As Integer)
            Product.EvalType = CType(value, EvalTypeEnum)
        End Set
    End Property

    ' What the licence evaluation last reported.
    Public Shared Counter As Integer
    Public Shared IsFirstTimeUseExpired As Boolean
    Public Shared leastinterval As String = String.Empty
    Public Shared adjustedinterval As String = String.Empty
    Public Shared WaitingCallbackinterval As Integer
    Public Shared TimerReference As Integer
    Public Shared TimingCallback As Integer
    Public Shared EvaluationInMinutes As String = String.Empty
    Public Shared EvaluationinMinutesText As String = String.Empty
    Public Shared GourceUpdateSuccess As String = String.Empty
    Public Shared LeastIntervalSuccess As String = String.Empty
    Public Shared EnableSignaling As Boolean
    Public Shared ErrorDescriptionTitle As String = String.Empty
    Public Shared ErrorDescriptionMessage As String = String.Empty
    Public Shared FailedToStartDSTitle As String = String.Empty

End Class

Namespace Tasks
    ' State of the task manager window that its files read and that no file declares.
    Partial Public Class MainForm

        Private Const WM_NCMOUSEMOVE As Integer = &HA0
        Private Const HTBOTTOMRIGHT As UInteger = &H11

        Private Delegate Function AddRowDelegate(ByVal row As DataGridViewRow) As Integer

        ' Values of the task and of the selected log entry.
        Private _taskName As String = ""
        Private _taskType As String = ""
        Private _annotation As String = ""
        Private _activityLogPath As String = ""
        Private _startTime As String = ""
        Private _endTime As String = ""
        Private _elapsedTime As String = ""
        Private _remarks As String = ""
        Private _domainUserName As String = String.Concat(Environment.UserDomainName, "\", Environment.UserName)
        Private _unread As Boolean = True
        Private _unlock As Boolean
        Private _unreadItemCount As Integer
        Private _isRowSelecting As Boolean
        Private _allowGridEvents As Boolean = True
        Private _logRowCount As Integer
        Private lastSelectedRowIndex As Integer

        ''' <summary>Number of runs listed: LoadTaskRows sets it, CanMovePrevious reads it as _logRowCount.</summary>
        Private Property totalRowCount As Integer
            Get
                Return _logRowCount
            End Get
            Set(ByVal value As Integer)
                _logRowCount = value
            End Set
        End Property

        ' Tasks that run now, and the one last started.
        Private ReadOnly runningTasks As New List(Of String)
        Private activeTaskName As String = ""
        Private CloseApplication As Boolean
        Private exitAppOnClose As Boolean = True

        Private statusForm As Status.StatusForm
        Private WithEvents serachBox As System.Windows.Forms.TextBox

        ' Sorting chosen on the ribbon.
        Private sortEnabled As Boolean
        Private sortOption As String = ""
        Private sortByOption As RibbonLibrary.SortByOption

        Private leftButtonDown As Boolean
        Private isEditFilter As Boolean

        ' Borderless frame: title-bar buttons, their hover flags and pictures.
        Private maxA As Boolean
        Private maxD As Boolean
        Private maxX As Boolean
        Private titleBarButtonRectangle As Rectangle
        Private minimizeTitleBarButtonBounds As Rectangle
        Private maximizeTitleBarButtonBounds As Rectangle
        Private closeButtonPicture As New Bitmap(16, 16)
        Private minimizeButtonPicture As New Bitmap(16, 16)
        Private maximizeButtonPicture As New Bitmap(16, 16)
        Private ReadOnly titleBlend As New System.Drawing.Drawing2D.Blend(11)

    End Class
End Namespace

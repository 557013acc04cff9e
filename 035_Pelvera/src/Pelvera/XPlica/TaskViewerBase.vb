' Base for grid-based task viewers: the constructor keeps a process status updater, Initialize
' stores the grid, and Load does nothing until a subclass overrides it. CancelLoad is a plain
' flag, False after construction, with no behaviour of its own here.
Imports System
Imports Microsoft.Win32

Imports AxVSFlex7U
Imports VSFlex7U

Imports Pelvera.SharePoint.Browsing
Imports Pelvera.Application.Exceptions
Imports Pelvera.Application.Logging
Imports Pelvera.Application.Data

Namespace Pelvera.XPlica
  Public MustInherit Class TaskViewerBase
    Implements ITaskViewer

    ''' <summary>
    ''' Stays Nothing until Initialize is called.
    ''' </summary>
    Protected contentGrid As AxVSFlexGrid
    Protected processStatusUpdater As SPProcessStatusUpdater
    ''' <summary>
    ''' Backing fields for StartProcessIndex and TotalProcessCount; this class only stores them and
    ''' never reads them itself.
    ''' </summary>
    Private _startProcessIndex As Integer
    Private _totalProcessCount As Integer
    Private _cancelLoad As Boolean

    Public Sub New(ByVal processStatusUpdater As SPProcessStatusUpdater)
      Me.processStatusUpdater = processStatusUpdater
      _cancelLoad = False
    End Sub

    Public MustOverride ReadOnly Property Count() As Integer
    Public Property StartProcessIndex() As Integer
      Get
        Return _startProcessIndex
      End Get
      Set(ByVal Value As Integer)
        _startProcessIndex = Value
      End Set
    End Property
    Public Property TotalProcessCount() As Integer
      Get
        Return _totalProcessCount
      End Get
      Set(ByVal Value As Integer)
        _totalProcessCount = Value
      End Set
    End Property
    Public Overridable Property CancelLoad() As Boolean Implements ITaskViewer.CancelLoad
      Get
        Return _cancelLoad
      End Get
      Set(ByVal Value As Boolean)
        _cancelLoad = Value
      End Set
    End Property

    Public Overridable Sub Initialize(ByVal grid As AxVSFlex7U.AxVSFlexGrid) Implements ITaskViewer.Initialize
      contentGrid = grid
    End Sub
    ''' <summary>
    ''' Empty by default, so any loading comes from a subclass override.
    ''' </summary>
    Public Overridable Sub Load() Implements ITaskViewer.Load
    End Sub
  End Class
End Namespace

' A page view that hosts a VSFlexGrid and sends its key, focus, double-click and resize events to
' handlers on Grid. Callers reach the grid through ContentGrid.
Namespace Pelvera.XPlica

    ''' <exclude/>
    Partial Public Class ActivityGridPageView : Inherits ActivityPageView

#Region "DEFAULT CONSTRUCTOR"
        Public Sub New(ByVal viewName As String)
            MyBase.New(viewName)
            ''This call is required by the Windows Form Designer.   
            Me.InitializeComponent()
            ' This runs after InitializeComponent so that _contentGrid is the designer-built grid
            ' when handlers attach. Enter and Leave go to the focus handlers, and DblClick goes to
            ' the row-expanded handler.
            AddHandler Me._contentGrid.KeyDownEvent, New AxVSFlex7U._IVSFlexGridEvents_KeyDownEventHandler(AddressOf Grid.OnGridKeyDown)
            AddHandler Me._contentGrid.Enter, New EventHandler(AddressOf Grid.OnGridGotFocus)
            AddHandler Me._contentGrid.Leave, New EventHandler(AddressOf Grid.OnGridLostFocus)
            AddHandler Me._contentGrid.DblClick, New EventHandler(AddressOf Grid.OnGridRowExpanded)
            AddHandler Me._contentGrid.AfterUserResize, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEventHandler(AddressOf Grid.OnGridAfterUserResize)
        End Sub
#End Region 'DEFAULT CONSTRUCTOR

        ''' <summary>
        ''' Returns the grid reference itself, so callers can change the hosted grid directly.
        ''' </summary>
        Public ReadOnly Property ContentGrid() As AxVSFlex7U.AxVSFlexGrid
            Get
                Return _contentGrid
            End Get
        End Property

    End Class

End Namespace

' The page types of the other version's activity-log viewer (MappingWizard.ActivityLogExporter), missing from the
' first commit, written from its calls: each is a WizardFramework.GridContainer, the page that
' SharePointConnection.ActivityLogDialog shows; the grid pages show their banner above the grid, the filtered
' page a toolbar with its view combo and four log-type buttons (as 020's FilterableActivityPageView), the browser
' page a web browser.
Imports System.Windows.Forms

Namespace Controls2

    ''' <summary>The toolbar of a filtered page: the view combo and the four log-type buttons.</summary>
    Public Interface ILogFilterHost
        ReadOnly Property FilterControl() As Object
        ReadOnly Property ErrorControl() As Object
        ReadOnly Property WarningControl() As Object
        ReadOnly Property SuccessControl() As Object
        ReadOnly Property IgnoredControl() As Object
    End Interface

    ''' <summary>A grid page of the activity-log dialog with a banner above the grid.</summary>
    Public Class GridContainer
        Inherits WizardFramework.GridContainer

        Private ReadOnly _banner As New Label() With {.Dock = DockStyle.Top, .AutoSize = False, .Height = 20, .Visible = False}

        Public Sub New(ByVal name As String)
            MyBase.New(name)
            Controls.Add(_banner)
        End Sub

        Public Property BannerText() As String
            Get
                Return _banner.Text
            End Get
            Set(ByVal value As String)
                _banner.Text = value
                _banner.Visible = Not String.IsNullOrEmpty(value)
            End Set
        End Property

        ''' <summary>The window's colour behind the rows.</summary>
        Public Sub SetBackGroundColor(ByVal grid As DataGridView)
            grid.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
        End Sub

        ''' <summary>Ends the grid's update (the painting lock) and sizes its columns to their content.</summary>
        Public Sub EndUpdate(ByVal grid As DataGridView)
            If grid Is Nothing Then Return
            Pelvera.DMS.GridView.EndUpdate(grid)
            Pelvera.DMS.GridView.ResizeGridView(grid)
        End Sub
    End Class

    ''' <summary>The run's summary page.</summary>
    Public Class SummaryGridView
        Inherits GridContainer

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub
    End Class

    ''' <summary>A log page with its filter toolbar (view combo; error, warning, success and ignored buttons).</summary>
    Public Class FilteredGridView
        Inherits GridContainer
        Implements ILogFilterHost

        Private ReadOnly _filter As New ToolStripComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Alignment = ToolStripItemAlignment.Right}
        Private ReadOnly _groupBy As New ToolStripLabel("Group by:") With {.Alignment = ToolStripItemAlignment.Right}
        Private ReadOnly _errors As New ToolStripButton("Errors") With {.CheckOnClick = True, .Checked = True}
        Private ReadOnly _warnings As New ToolStripButton("Warnings") With {.CheckOnClick = True, .Checked = True}
        Private ReadOnly _ignored As New ToolStripButton("Ignored") With {.CheckOnClick = True, .Checked = True}
        Private ReadOnly _successes As New ToolStripButton("Completed") With {.CheckOnClick = True, .Checked = True}

        ''' <summary>As 020's filterable page: the combo groups by destination URL or source path; the "T301" selector hides its label.</summary>
        Public Sub New(ByVal name As String, ByVal selectorId As String)
            MyBase.New(name)
            _filter.Items.AddRange(New Object() {"Destination URL", "Source Path"})
            _groupBy.Visible = selectorId <> "T301"
            Dim toolbar As New ToolStrip() With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
            toolbar.Items.AddRange(New ToolStripItem() {_errors, _warnings, _ignored, _successes, _filter, _groupBy})
            Controls.Add(toolbar)
        End Sub

        Public ReadOnly Property FilterControl() As Object Implements ILogFilterHost.FilterControl
            Get
                Return _filter
            End Get
        End Property

        Public ReadOnly Property ErrorControl() As Object Implements ILogFilterHost.ErrorControl
            Get
                Return _errors
            End Get
        End Property

        Public ReadOnly Property WarningControl() As Object Implements ILogFilterHost.WarningControl
            Get
                Return _warnings
            End Get
        End Property

        Public ReadOnly Property SuccessControl() As Object Implements ILogFilterHost.SuccessControl
            Get
                Return _successes
            End Get
        End Property

        Public ReadOnly Property IgnoredControl() As Object Implements ILogFilterHost.IgnoredControl
            Get
                Return _ignored
            End Get
        End Property
    End Class

    ''' <summary>A page that shows an HTML document of the run in a web browser.</summary>
    Public Class BrowserView
        Inherits GridContainer

        Private ReadOnly _browser As New WebBrowser() With {.Dock = DockStyle.Fill}

        Public Sub New(ByVal name As String)
            MyBase.New(name)
            CType(GridControl, DataGridView).Visible = False
            Controls.Add(_browser)
            _browser.BringToFront()
        End Sub

        ''' <summary>The page's web browser.</summary>
        Public Shadows ReadOnly Property ContentView() As Object
            Get
                Return _browser
            End Get
        End Property
    End Class

End Namespace

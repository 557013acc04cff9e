' Missing names of the launcher window, written from their callers (the tree grid they build on is 017's
' Pelvera.DMS.Controls.TreeGridView).

''' <summary>Grid of the launcher: categories with their tasks.</summary>
Public Class IActivityGrid
    Inherits TreeGridView

    Public ReadOnly Property ColorRows As TreeRowCollection
        Get
            Return ChildRows()
        End Get
    End Property
End Class

''' <summary>A category (colour band) or task row of the launcher grid.</summary>
Public Class ColorRow
    Inherits TreeGridRow

    Private _image As Image

    Public Function GetCells() As DataGridViewCellCollection
        Return Cells
    End Function

    Public Sub SetImage(ByVal image As Image)
        _image = image
    End Sub

    Public Function GetImage() As Image
        Return _image
    End Function
End Class

''' <summary>Text column that can show an image beside its text.</summary>
Public Class IColumnBinder
    Inherits DataGridViewTextBoxColumn

    Private _image As Image

    Public Sub SetImage(ByVal image As Image)
        _image = image
    End Sub
End Class

''' <summary>A row of links (modules, start pages) in the launcher's side panel.</summary>
Public Class ProgressGauge
    Inherits FlowLayoutPanel

    Private _maximumWidth As Double
    Private _linkFont As Font
    Private _linkColor As Color = Color.RoyalBlue

    Public Sub SetAutoAdjustVisibility(ByVal value As Boolean)
        AutoSize = value
    End Sub
    Public Sub SetMaximumWidth(ByVal value As Double)
        _maximumWidth = value
    End Sub
    Public Sub SetLinkFont(ByVal value As Font)
        _linkFont = value
    End Sub
    Public Sub SetPrimaryLinksSpacing(ByVal value As Double)
        Padding = New Padding(CInt(value))
    End Sub
    Public Sub SetLinksSpacing(ByVal value As Double)
        Margin = New Padding(CInt(value))
    End Sub
    Public Sub SetNormalLinkColor(ByVal value As Color)
        _linkColor = value
    End Sub
End Class

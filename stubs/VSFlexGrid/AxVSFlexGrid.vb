' Stand-in for ComponentOne's VSFlexGrid ActiveX control (AxVSFlex7U.AxVSFlexGrid), which is not to be had
' here: a plain Windows Forms control that keeps the grid's rows, columns, cell text, outline (subtotal rows
' and their collapsed state) and column widths, and draws the visible rows as text. Called members only.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Namespace AxVSFlex7U

    Public Class _IVSFlexGridEvents_KeyDownEvent
        Public keyCode As Short
        Public shift As Short

        Public Sub New(ByVal keyCode As Short, ByVal shift As Short)
            Me.keyCode = keyCode
            Me.shift = shift
        End Sub
    End Class

    Public Class _IVSFlexGridEvents_AfterUserResizeEvent
        Public row As Integer
        Public col As Integer

        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            Me.row = row
            Me.col = col
        End Sub
    End Class

    Public Delegate Sub _IVSFlexGridEvents_KeyDownEventHandler(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_KeyDownEvent)
    Public Delegate Sub _IVSFlexGridEvents_AfterUserResizeEventHandler(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_AfterUserResizeEvent)

    Public Class AxVSFlexGrid
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private Class GridRow
            Public Cells As New List(Of String)
            Public IsSubtotal As Boolean
            Public OutlineLevel As Integer
            Public Collapsed As Boolean
            Public Bold As Boolean
            Public Underline As Boolean
        End Class

        Private Const DefaultColWidthTwips As Integer = 1500
        Private ReadOnly _rows As New List(Of GridRow)
        Private ReadOnly _colWidths As New List(Of Integer)
        Private _fixedRows As Integer = 1
        Private _fixedCols As Integer = 0
        Private _row As Integer
        Private _topRow As Integer
        Private _mouseRow As Integer = -1
        Private _redraw As VSFlex7U.RedrawSettings = VSFlex7U.RedrawSettings.flexRDBuffered

        Public Event KeyDownEvent As _IVSFlexGridEvents_KeyDownEventHandler
        Public Event AfterUserResize As _IVSFlexGridEvents_AfterUserResizeEventHandler
        Public Event DblClick As EventHandler

        Public Sub New()
            Cols = 2
            Rows = 1
            BackColorSel = SystemColors.Highlight
            ForeColorSel = SystemColors.HighlightText
        End Sub

        Public Property DataSource As Object

        Public Property OcxState As AxHost.State

        Public Property BackColorSel As Color

        Public Property ForeColorSel As Color

        Public Property Rows As Integer
            Get
                Return _rows.Count
            End Get
            Set(ByVal value As Integer)
                While _rows.Count > value
                    _rows.RemoveAt(_rows.Count - 1)
                End While
                While _rows.Count < value
                    _rows.Add(NewRow())
                End While
                Changed()
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return _colWidths.Count
            End Get
            Set(ByVal value As Integer)
                While _colWidths.Count > value
                    _colWidths.RemoveAt(_colWidths.Count - 1)
                End While
                While _colWidths.Count < value
                    _colWidths.Add(DefaultColWidthTwips)
                End While
                For Each r As GridRow In _rows
                    Fit(r)
                Next
                Changed()
            End Set
        End Property

        Public Property FixedRows As Integer
            Get
                Return _fixedRows
            End Get
            Set(ByVal value As Integer)
                _fixedRows = value
            End Set
        End Property

        Public Property FixedCols As Integer
            Get
                Return _fixedCols
            End Get
            Set(ByVal value As Integer)
                _fixedCols = value
            End Set
        End Property

        ''' <summary>Width of a column in twips (15 twips a pixel).</summary>
        Public Property ColWidth(ByVal col As Integer) As Integer
            Get
                Return _colWidths(col)
            End Get
            Set(ByVal value As Integer)
                _colWidths(col) = value
                Changed()
            End Set
        End Property

        Public WriteOnly Property ColAlignment(ByVal col As Integer) As VSFlex7U.AlignmentSettings
            Set(ByVal value As VSFlex7U.AlignmentSettings)
            End Set
        End Property

        Public Property Row As Integer
            Get
                Return _row
            End Get
            Set(ByVal value As Integer)
                _row = value
                Changed()
            End Set
        End Property

        Public Property TopRow As Integer
            Get
                Return _topRow
            End Get
            Set(ByVal value As Integer)
                _topRow = value
                Changed()
            End Set
        End Property

        Public ReadOnly Property MouseRow As Integer
            Get
                Return _mouseRow
            End Get
        End Property

        Public ReadOnly Property LeftCol As Integer
            Get
                Return _fixedCols
            End Get
        End Property

        Public ReadOnly Property RightCol As Integer
            Get
                Return Math.Max(0, Cols - 1)
            End Get
        End Property

        Public Property Redraw As VSFlex7U.RedrawSettings
            Get
                Return _redraw
            End Get
            Set(ByVal value As VSFlex7U.RedrawSettings)
                _redraw = value
                Changed()
            End Set
        End Property

        Public Property IsSubtotal(ByVal row As Integer) As Boolean
            Get
                Return _rows(row).IsSubtotal
            End Get
            Set(ByVal value As Boolean)
                _rows(row).IsSubtotal = value
                Changed()
            End Set
        End Property

        Public WriteOnly Property RowOutlineLevel(ByVal row As Integer) As Integer
            Set(ByVal value As Integer)
                _rows(row).OutlineLevel = value
            End Set
        End Property

        Public Property IsCollapsed(ByVal row As Integer) As VSFlex7U.CollapsedSettings
            Get
                Return If(_rows(row).Collapsed, VSFlex7U.CollapsedSettings.flexOutlineCollapsed, VSFlex7U.CollapsedSettings.flexOutlineExpanded)
            End Get
            Set(ByVal value As VSFlex7U.CollapsedSettings)
                _rows(row).Collapsed = (value = VSFlex7U.CollapsedSettings.flexOutlineCollapsed)
                Changed()
            End Set
        End Property

        ''' <summary>Sets a cell property (font bold or underline, or text) on a range of cells.</summary>
        Public WriteOnly Property Cell(ByVal setting As VSFlex7U.CellPropertySettings, ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer) As Object
            Set(ByVal value As Object)
                For r As Integer = row1 To row2
                    Select Case setting
                        Case VSFlex7U.CellPropertySettings.flexcpFontBold
                            _rows(r).Bold = CBool(value)
                        Case VSFlex7U.CellPropertySettings.flexcpFontUnderline
                            _rows(r).Underline = CBool(value)
                        Case Else
                            For c As Integer = col1 To col2
                                _rows(r).Cells(c) = CStr(value)
                            Next
                    End Select
                Next
                Changed()
            End Set
        End Property

        ''' <summary>Adds a row; tab characters in the text split it across the columns.</summary>
        Public Sub AddItem(ByVal item As String)
            Dim r As GridRow = NewRow()
            Dim parts As String() = item.Split(ControlChars.Tab)
            For c As Integer = 0 To Math.Min(parts.Length, Cols) - 1
                r.Cells(c) = parts(c)
            Next
            _rows.Add(r)
            Changed()
        End Sub

        ''' <summary>Fits the widths of the columns col1 to col2 to their longest text.</summary>
        Public Sub AutoSize(ByVal col1 As Integer, ByVal col2 As Integer)
            For c As Integer = col1 To Math.Min(col2, Cols - 1)
                Dim widest As Integer = 0
                For Each r As GridRow In _rows
                    widest = Math.Max(widest, TextRenderer.MeasureText(If(r.Cells(c), String.Empty), Font).Width)
                Next
                _colWidths(c) = (widest + 8) * 15
            Next
            Changed()
        End Sub

        ''' <summary>
        ''' Shows the outline to the given level: subtotal rows above the level are expanded, those at or below
        ''' it collapsed; -1 expands every row.
        ''' </summary>
        Public Sub Outline(ByVal level As Integer)
            For Each r As GridRow In _rows
                If r.IsSubtotal Then
                    r.Collapsed = level >= 0 AndAlso r.OutlineLevel >= level
                End If
            Next
            Changed()
        End Sub

        Public Function RowIsVisible(ByVal row As Integer) As Boolean
            Dim visible As List(Of Integer) = VisibleRows()
            Dim position As Integer = visible.IndexOf(row)
            Return position >= 0 AndAlso position >= visible.IndexOf(_topRow) AndAlso position - Math.Max(0, visible.IndexOf(_topRow)) < RowsInView()
        End Function

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            RaiseEvent KeyDownEvent(Me, New _IVSFlexGridEvents_KeyDownEvent(CShort(e.KeyCode), CShort(CInt(e.Modifiers) >> 16)))
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            _mouseRow = RowAt(e.Y)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            RaiseEvent DblClick(Me, e)
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            RaiseEvent AfterUserResize(Me, New _IVSFlexGridEvents_AfterUserResizeEvent(-1, -1))
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim y As Integer = 0
            For Each index As Integer In VisibleRows()
                If index >= _fixedRows AndAlso index < _topRow Then Continue For
                Dim r As GridRow = _rows(index)
                Dim style As FontStyle = If(r.Bold, FontStyle.Bold, FontStyle.Regular) Or If(r.Underline, FontStyle.Underline, FontStyle.Regular)
                Using f As New Font(Font, style)
                    If index = _row Then
                        Using b As New SolidBrush(BackColorSel)
                            e.Graphics.FillRectangle(b, 0, y, Width, RowHeight())
                        End Using
                    End If
                    Dim x As Integer = 0
                    For c As Integer = 0 To Cols - 1
                        TextRenderer.DrawText(e.Graphics, If(r.Cells(c), String.Empty), f, New Rectangle(x, y, _colWidths(c) \ 15, RowHeight()), If(index = _row, ForeColorSel, ForeColor), TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
                        x += _colWidths(c) \ 15
                    Next
                End Using
                y += RowHeight()
                If y > Height Then Exit For
            Next
        End Sub

        Private Function NewRow() As GridRow
            Dim r As New GridRow()
            Fit(r)
            Return r
        End Function

        Private Sub Fit(ByVal r As GridRow)
            While r.Cells.Count < Cols
                r.Cells.Add(String.Empty)
            End While
        End Sub

        ''' <summary>Rows not hidden under a collapsed subtotal row of a lower outline level.</summary>
        Private Function VisibleRows() As List(Of Integer)
            Dim visible As New List(Of Integer)
            Dim hiddenBelowLevel As Integer = Integer.MaxValue
            For i As Integer = 0 To _rows.Count - 1
                Dim r As GridRow = _rows(i)
                If r.IsSubtotal AndAlso r.OutlineLevel <= hiddenBelowLevel Then
                    hiddenBelowLevel = Integer.MaxValue
                End If
                If i < _fixedRows OrElse hiddenBelowLevel = Integer.MaxValue OrElse (r.IsSubtotal AndAlso r.OutlineLevel <= hiddenBelowLevel) Then
                    visible.Add(i)
                End If
                If r.IsSubtotal AndAlso r.Collapsed AndAlso hiddenBelowLevel = Integer.MaxValue Then
                    hiddenBelowLevel = r.OutlineLevel
                End If
            Next
            Return visible
        End Function

        Private Function RowHeight() As Integer
            Return Font.Height + 4
        End Function

        Private Function RowsInView() As Integer
            Return Math.Max(1, Height \ RowHeight())
        End Function

        Private Function RowAt(ByVal y As Integer) As Integer
            Dim visible As List(Of Integer) = VisibleRows()
            Dim position As Integer = y \ RowHeight()
            Return If(position < visible.Count, visible(position), -1)
        End Function

        Private Sub Changed()
            If _redraw <> VSFlex7U.RedrawSettings.flexRDNone Then
                Invalidate()
            End If
        End Sub

    End Class

End Namespace

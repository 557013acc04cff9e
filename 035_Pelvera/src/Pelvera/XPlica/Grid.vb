Imports System.Drawing
Imports System.Windows.Forms
Imports AxVSFlex7U
Imports VSFlex7U

Namespace Pelvera.XPlica
  ''' <summary>
  ''' SelectedRow is Shared, so it is one value for every grid. A load runs from OnBeginGridLoad to
  ''' OnEndGridLoad, and loads of two grids must not overlap or one overwrites the other's saved
  ''' row.
  ''' </summary>
  Public NotInheritable Class Grid

    '-------------------------------------------------------------------------
    'All grid specific code goes here 
    '-------------------------------------------------------------------------

    '-------------------------------------------------------------------------
    'Member variables
    '-------------------------------------------------------------------------
    Public Shared SelectedRow As Integer

#Region "Grid Non Event Routines"
    '-------------------------------------------------------------------------
    Public Shared Sub ResizeContentGrid(ByRef ContentGrid As AxVSFlexGrid)
      '-----------------------------------------------------------------------------
      '### Function: ResizeContentGrid
      '### Created Date: 2006/09/05
      '### Description:
      '-----------------------------------------------------------------------------
      Dim ColWidth As Integer
      Dim VisCols As Integer

      If Not ContentGrid Is Nothing Then
        If ContentGrid.Cols > 0 Then
          'Discard fixed columns
          VisCols = ContentGrid.Cols - ContentGrid.FixedCols
          ' The grid must have more columns than FixedCols, because VisCols of zero makes this
          ' division overflow the Integer. Example: a 1000 px wide grid, less a 20 px scrollbar,
          ' with 4 data columns gives 245 px each.
          ColWidth = ((ContentGrid.Width - Common.VScrollBarWidth) / VisCols)
          'Total width should not exceed width of the grid.
          'When grid width gets resized, a new proportionate value is calculated.
          If ColWidth < 65 Then
            ' A 65 px floor applies whatever the grid width, so many columns in a narrow grid can
            ' together be wider than the grid.
            ColWidth = 65
          End If
          'Converting pixels to twips for setting column width.
          ColWidth = ColWidth * 15
          'Do not resize checkbox column
          If ContentGrid.FixedCols = 1 Then
            ' The fixed column is held at 200 twips. That width is taken evenly from the data
            ' columns; with 4 columns each loses 50 twips.
            ContentGrid.ColWidth(0) = 200
            'Subtract the width used for the first column
            ColWidth = ColWidth - (200 / VisCols)
          End If
          'Resize data columns
          For i As Integer = ContentGrid.FixedCols To ContentGrid.Cols - 1
            ' ColWidth is in twips here, e.g. 100 px becomes 1500.
            ContentGrid.ColWidth(i) = ColWidth
          Next i
        End If
      End If
    End Sub

    '-------------------------------------------------------------------------
    Public Shared Sub AutoSizeContentGrid(ByRef ContentGrid As AxVSFlexGrid)
      '-----------------------------------------------------------------------------
      '### Function: AutoSizeContentGrid
      '### Created Date: 2006/09/05
      '### Description:
      '-----------------------------------------------------------------------------
      If Not ContentGrid Is Nothing Then
        ' Only the non-fixed columns are autosized, so the fixed column keeps the 200 twips set in
        ' ResizeContentGrid.
        If ContentGrid.Cols > 0 Then
          'Discard fixed columns
          ContentGrid.AutoSize(ContentGrid.FixedCols, ContentGrid.Cols - 1)
        End If
      End If
    End Sub

    '-------------------------------------------------------------------------
    Public Shared Sub SetColAlignmentContentGrid(ByRef ContentGrid As AxVSFlexGrid)
      '-----------------------------------------------------------------------------
      '### Function: SetColAlignmentContentGrid
      '### Created Date: 2006/09/05
      '### Description:
      '-----------------------------------------------------------------------------
      For i As Integer = ContentGrid.LeftCol To ContentGrid.RightCol
        ' Only the columns scrolled into view (LeftCol to RightCol) are aligned, and the rest keep
        ' their alignment. Unlike the other helpers, a Nothing grid is not checked here.
        ContentGrid.ColAlignment(i) = VSFlex7U.AlignmentSettings.flexAlignLeftCenter
      Next
    End Sub

    '-------------------------------------------------------------------------
    Public Shared Sub AddSubtotaledItem(ByRef ContentGrid As AxVSFlexGrid, ByVal itemText As String, Optional ByVal itemBold As Boolean = False, Optional ByVal itemUnderline As Boolean = False)
      '-----------------------------------------------------------------------------
      '### Function: AddSubtotaledItem
      '### Created Date: 09/04/2006
      '### Description:
      '-----------------------------------------------------------------------------
      Static subTotalRow As Integer

      If Not ContentGrid Is Nothing Then
        ContentGrid.AddItem(itemText)
        'set the new row's outline level to 1
        subTotalRow = ContentGrid.Rows - 1
        ' Marking the row as a level-1 subtotal makes it an outline node that Outline and the
        ' expand handlers can collapse.
        ContentGrid.IsSubtotal(subTotalRow) = True
        ContentGrid.RowOutlineLevel(subTotalRow) = 1
        If itemBold = True Then
          ' Font styling covers column 0 through RightCol, the rightmost visible column. Columns
          ' beyond it keep the normal font.
          ContentGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontBold, subTotalRow, 0, subTotalRow, ContentGrid.RightCol) = True
        End If
        If itemUnderline = True Then
          ContentGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontUnderline, subTotalRow, 0, subTotalRow, ContentGrid.RightCol) = True
        End If
      End If
    End Sub

    '-------------------------------------------------------------------------
    Public Shared Sub OnBeginGridLoad(ByRef ContentGrid As AxVSFlexGrid)
      '-----------------------------------------------------------------------------
      '### Function: OnBeginGridLoad
      '### Created Date: 09/04/2006
      '### Description: Actions to perform at the beginning of the grid load
      '-----------------------------------------------------------------------------
      'Remember the currently selected row
      SelectedRow = ContentGrid.Row
      'Suspend redraw
      ContentGrid.Redraw = VSFlex7U.RedrawSettings.flexRDNone
      'Clear all rows
      ContentGrid.Rows = 1
    End Sub

    '-------------------------------------------------------------------------
    Public Shared Sub OnEndGridLoad(ByRef ContentGrid As AxVSFlexGrid, Optional ByVal stayCollapsed As Boolean = False)
      '-----------------------------------------------------------------------------
      '### Function: OnEndGridLoad
      '### Created Date: 09/04/2006
      '### Description: Actions to perform at the end of the grid load
      '-----------------------------------------------------------------------------
      If ContentGrid.Rows = 1 Then
        ' Only the fixed header row is left, so 0 means nothing is selected.
        SelectedRow = 0
      ElseIf SelectedRow = 0 OrElse SelectedRow > ContentGrid.Rows - 1 Then
        'Process will be selected automatically, if...
        '1. it isn't the first process
        '2. it is the last remaining process
        'actions may not be available
        SelectedRow = 1
      End If

      ' SelectedRow is a position, not a task. After a reload it selects whatever row now sits
      ' there, or row 1 if that position is gone.
      If SelectedRow <> 0 AndAlso ContentGrid.Rows - 1 >= SelectedRow Then
        ContentGrid.Row = SelectedRow
        If ContentGrid.RowIsVisible(SelectedRow) = False Then
          ' The grid scrolls only when the row is off screen, so a reload does not jump the view
          ' needlessly.
          ContentGrid.TopRow = SelectedRow
        End If
      End If

      'Show the parent item as collapsed
      ContentGrid.Outline(-1)

      'Actions to do at the end of loading
      ResizeContentGrid(ContentGrid)
      ' AutoSize runs after ResizeContentGrid, so content-fitted widths replace the proportional
      ' ones.
      AutoSizeContentGrid(ContentGrid)
      If stayCollapsed = True Then
        'Don't show all items in SharePoint by default, just new site
        ContentGrid.Outline(2)
        ContentGrid.Outline(1)
      End If

      'Restart drawing grid
      ContentGrid.Redraw = VSFlex7U.RedrawSettings.flexRDBuffered
    End Sub

#End Region

#Region "Grid Event Handlers"

    '-------------------------------------------------------------------------
    Public Shared Sub OnGridRowExpanded(ByVal sender As Object, ByVal e As System.EventArgs)
      Dim thisGrid As AxVSFlexGrid
      Dim mouseRow As Integer

      thisGrid = CType(sender, AxVSFlexGrid)
      mouseRow = thisGrid.MouseRow
      ' Clicks on the fixed header, or away from any row, are ignored.
      If mouseRow >= thisGrid.FixedRows Then
        If thisGrid.IsSubtotal(mouseRow) = True Then
          If thisGrid.IsCollapsed(mouseRow) = VSFlex7U.CollapsedSettings.flexOutlineCollapsed Then
            thisGrid.IsCollapsed(mouseRow) = VSFlex7U.CollapsedSettings.flexOutlineExpanded
          Else
            thisGrid.IsCollapsed(mouseRow) = VSFlex7U.CollapsedSettings.flexOutlineCollapsed
          End If
        End If
      End If
    End Sub

    '------------------------------------------------------------------------------
    Public Shared Sub OnGridKeyDown(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_KeyDownEvent)
      Dim thisGrid As AxVSFlexGrid

      thisGrid = CType(sender, AxVSFlexGrid)
      Select Case e.keyCode
        Case System.Windows.Forms.Keys.Left
          Dim row As Integer = thisGrid.Row
          Dim row0 As Integer = thisGrid.FixedRows
          If thisGrid.IsSubtotal(row) Then
            thisGrid.IsCollapsed(row) = VSFlex7U.CollapsedSettings.flexOutlineCollapsed
          End If
          ' From a detail row, walk up to the nearest subtotal row above it. If none is found
          ' before the fixed rows, the selection stays put.
          While row >= row0 AndAlso Not thisGrid.IsSubtotal(row)
            row -= 1
          End While
          If row >= row0 Then
            thisGrid.Row = row
          End If
        Case System.Windows.Forms.Keys.Right
          ' The current row is expanded without checking IsSubtotal.
          thisGrid.IsCollapsed(thisGrid.Row) = VSFlex7U.CollapsedSettings.flexOutlineExpanded
      End Select
    End Sub

    '------------------------------------------------------------------------------
    Public Shared Sub OnGridGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
      '------------------------------------------------------------------------------
      '### Function: OnGridGotFocus
      '### Created Date: 08/04/2006
      '### Description: Highlight selected row in the focus colour
      '------------------------------------------------------------------------------
      Dim thisGrid As AxVSFlexGrid

      thisGrid = CType(sender, AxVSFlexGrid)
      thisGrid.BackColorSel = Color.FromKnownColor(Drawing.KnownColor.Highlight)
      thisGrid.ForeColorSel = Color.FromKnownColor(Drawing.KnownColor.HighlightText)
    End Sub

    '------------------------------------------------------------------------------
    Public Shared Sub OnGridLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
      '------------------------------------------------------------------------------
      '### Function: OnGridLostFocus
      '### Created Date: 08/04/2006
      '### Description: Show selected row in the non-focus colour
      '------------------------------------------------------------------------------
      Dim thisGrid As AxVSFlexGrid

      thisGrid = CType(sender, AxVSFlexGrid)
      thisGrid.BackColorSel = Color.FromKnownColor(Drawing.KnownColor.Control)
      thisGrid.ForeColorSel = Color.FromKnownColor(Drawing.KnownColor.ControlText)
    End Sub

    '------------------------------------------------------------------------------
    Public Shared Sub OnGridAfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent)
      Dim thisGrid As AxVSFlexGrid

      thisGrid = CType(sender, AxVSFlexGrid)
      ' Every data column is re-fitted after the user resizes a column, so a manual width on a
      ' data column does not last.
      AutoSizeContentGrid(thisGrid)
    End Sub

#End Region

  End Class
End Namespace

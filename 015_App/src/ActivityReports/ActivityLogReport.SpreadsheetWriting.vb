' Builds the pieces of an Excel workbook for the activity log report and runs single OLE DB
' commands against a data source. BuildStylesheet returns a fixed stylesheet, and written cells
' refer to its cell formats by position. WriteRow streams one row through an OpenXmlWriter and
' stores every value as a shared string. It relies on GetSharedStringIndex, which finds or appends
' the text in the table passed in and saves it, so that table is state shared by every row
' written. ExecuteCommand opens a connection, runs one non-query, reports any failure to the log
' and to a message box, and then disposes what it created.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace ActivityReports
  Partial Public Class ActivityLogReport
    Inherits AppEnvironment.ReportBase
#Region "Excel creation Code"

    ''' <summary>
    ''' The cell formats are read by index: 0 is the default font, 1 is bold 12 pt, 2 is italic, 3
    ''' is plain font 3, 4 is italic underlined struck-through, 5 is the solid header fill, 6 is
    ''' centred alignment and 7 is a thin border. Adding or reordering entries shifts every
    ''' StyleIndex that callers use, including 0 and 1 in WriteRow.
    ''' </summary>
    Private Function BuildStylesheet() As Stylesheet

      ' Excel expects fill 0 to be None and fill 1 to be Gray125, so the custom solid header fill
      ' has to sit at index 2, and format 5 points at it.
      Return New Stylesheet(
       New Fonts(
            New Font(
                New FontSize() With {
                           .Val = 11.0
                       },
                New DocumentFormat.OpenXml.Spreadsheet.Color() With {
                           .Rgb = New HexBinaryValue() With {
                               .Value = App.Export.Forms.ReportStrings.FontColorRgb()
                           }
                       },
                New FontName() With {
                           .Val = App.Export.Forms.ReportStrings.DefaultFontName()
                       }),
            New Font(
                New Bold(),
                New FontSize() With {
                           .Val = 12.0
                       },
                New DocumentFormat.OpenXml.Spreadsheet.Color() With {
                           .Rgb = New HexBinaryValue() With {
                               .Value = App.Export.Forms.ReportStrings.FontColorRgb()
                           }
                       },
                New FontName() With {
                           .Val = App.Export.Forms.ReportStrings.DefaultFontName()
                       }),
            New Font(
                New Italic(),
                New FontSize() With {
                           .Val = 11.0
                       },
                New DocumentFormat.OpenXml.Spreadsheet.Color() With {
                           .Rgb = New HexBinaryValue() With {
                               .Value = App.Export.Forms.ReportStrings.FontColorRgb()
                           }
                       },
                New FontName() With {
                           .Val = App.Export.Forms.ReportStrings.DefaultFontName()
                       }),
            New Font(
                New FontSize() With {
                           .Val = 11.0
                       },
                New DocumentFormat.OpenXml.Spreadsheet.Color() With {
                           .Rgb = New HexBinaryValue() With {
                               .Value = App.Export.Forms.ReportStrings.FontColorRgb()
                           }
                       },
                New FontName() With {
                           .Val = App.Export.Forms.ReportStrings.DefaultFontName()
                       }),
            New Font(
                New Italic(),
                New Underline(),
                New Strike(),
                New FontSize() With {
                           .Val = 11.0
                       },
                New DocumentFormat.OpenXml.Spreadsheet.Color() With {
                           .Rgb = New HexBinaryValue() With {
                               .Value = App.Export.Forms.ReportStrings.FontColorRgb()
                           }
                       },
                New FontName() With {
                           .Val = App.Export.Forms.ReportStrings.DefaultFontName()
                       })
       ),
       New Fills(
            New Fill(
                New PatternFill() With {
                           .PatternType = PatternValues.None
                       }),
            New Fill(
                New PatternFill() With {
                           .PatternType = PatternValues.Gray125
                       }),
            New Fill(
                New PatternFill(
                    New ForegroundColor() With {
                               .Rgb = New HexBinaryValue() With {
                                   .Value = App.Export.Forms.ReportStrings.HeaderFillRgb()
                               }
                           }) With {
                           .PatternType = PatternValues.Solid
                       })),
       New Borders(
            New Border(
                New LeftBorder(),
                New RightBorder(),
                New TopBorder(),
                New BottomBorder(),
                New DiagonalBorder()),
            New Border(
                New LeftBorder(
                    New DocumentFormat.OpenXml.Spreadsheet.Color() With {
                                   .Auto = True
                               }) With {
                           .Style = BorderStyleValues.Thin
                       },
                New RightBorder(
                    New DocumentFormat.OpenXml.Spreadsheet.Color() With {
                                   .Auto = True
                               }) With {
                           .Style = BorderStyleValues.Thin
                       },
                New TopBorder(
                    New DocumentFormat.OpenXml.Spreadsheet.Color() With {
                                   .Auto = True
                               }) With {
                           .Style = BorderStyleValues.Thin
                       },
                New BottomBorder(
                    New DocumentFormat.OpenXml.Spreadsheet.Color() With {
                                   .Auto = True
                               }) With {
                           .Style = BorderStyleValues.Thin
                       },
                New DiagonalBorder())),
       New CellFormats(
            New CellFormat() With {
                       .FontId = 0,
                       .FillId = 0,
                       .BorderId = 0
                   },
            New CellFormat(
                ) With {
                            .FontId = 1,
                            .FillId = 0,
                            .BorderId = 0,
                            .ApplyFont = True
                        },
            New CellFormat(
                ) With {
                            .FontId = 2,
                            .FillId = 0,
                            .BorderId = 0,
                            .ApplyFont = True
                        },
            New CellFormat(
                ) With {
                            .FontId = 3,
                            .FillId = 0,
                            .BorderId = 0,
                            .ApplyFont = True
                        },
            New CellFormat(
                ) With {
                            .FontId = 4,
                            .FillId = 0,
                            .BorderId = 0,
                            .ApplyFont = True
                        },
            New CellFormat() With {
                       .FontId = 0,
                       .FillId = 2,
                       .BorderId = 0,
                       .ApplyFill = True
                   },
            New CellFormat(
                New Alignment() With {
                           .Horizontal = HorizontalAlignmentValues.Center,
                           .Vertical = VerticalAlignmentValues.Center
                       }) With {
                           .FontId = 0,
                           .FillId = 0,
                           .BorderId = 0,
                           .ApplyAlignment = True
                       },
            New CellFormat() With {
                       .FontId = 0,
                       .FillId = 0,
                       .BorderId = 1,
                       .ApplyBorder = True
                   }
         )
      )

    End Function
    ''' <summary>
    ''' Returns True when the command ran and False after the failure has been logged and shown, so
    ''' callers can stop exporting on False. Exceptions are caught here and never reach the caller.
    ''' </summary>
    Private Function ExecuteCommand(ByVal conStr As String, ByVal cmdText As String) As Boolean

      Dim cmd As OleDb.OleDbCommand = Nothing

      Dim con As OleDb.OleDbConnection = Nothing

      Dim res As Boolean = True

      Try

        ' The status is reset to the exporting text at progress 0 before the connection is opened,
        ' so an open failure still shows against this status.
        processStatusUpdater1.UpdateStatus(App.Export.Forms.ReportStrings.ExportingStatusText(), 0)

        con = New OleDb.OleDbConnection(conStr)

        con.Open()
        cmd = New OleDb.OleDbCommand

        cmd.Connection = con

        If TaskType = App.Export.Forms.ReportStrings.ExcelTaskType() Then
          cmd.CommandText = cmdText
          cmd.ExecuteNonQuery()
        Else
          cmd.CommandText = cmdText
          cmd.ExecuteNonQuery()
        End If

        res = True

      Catch excep As Exception

        ' The command text and the exception message are both logged, so the statement that failed
        ' can be found afterwards.
        Logging.LogManager.Instance().WriteToLog(App.Export.Forms.ReportStrings.LogSourceName(), App.Export.Forms.ReportStrings.CommandFailedLogText(), cmdText, excep.Message)

        ' The status updater's window is used as the owner, so the error box appears above the
        ' export form.
        MessageBox.Show(processStatusUpdater1.GetOwnerWindow(), excep.Message, App.Export.Forms.ReportStrings.ErrorCaption(),
                      MessageBoxButtons.OK, MessageBoxIcon.Error)

        res = False
      Finally
        ' The command is disposed before its connection. Each object is checked for Nothing
        ' because the failure may have happened before it was created.
        If (cmd IsNot Nothing) Then

          cmd.Dispose()
          cmd = Nothing

        End If
        If (con IsNot Nothing) Then
          ' Close is called only on a connection that is still open; Dispose runs on it either
          ' way.
          If (con.State <> ConnectionState.Closed) Then
            con.Close()
          End If

          con.Dispose()
          con = Nothing
        End If
      End Try

      Return res
    End Function

    ''' <summary>
    ''' rowIndex is a string converted with CUInt, so a non-numeric or negative value throws here.
    ''' The caller must already have opened the sheetData element on the writer. Cells get no
    ''' CellReference, so Excel places them in consecutive columns starting at A.
    ''' </summary>
    Private Sub WriteRow(ByVal oxw As OpenXmlWriter, ByVal objValues As Object(), ByVal rowIndex As String, ByVal sharedStringPart As SharedStringTablePart)

      Dim row As New Row

      row.RowIndex = CUInt(rowIndex)

      oxw.WriteStartElement(row)

      Dim columnIndex As Integer

      ' A row with a single value is treated as a title and written with format 1 (bold 12 pt).
      ' Rows with more values use format 0. An empty array takes the single-value branch and fails
      ' on element 0, so at least one value is required.
      If objValues.Count() > 1 Then
        ' Each element is converted to String by the loop variable, so non-string values are
        ' stored as their string form.
        For Each objValue As String In objValues

          ' Despite the variable's name, this holds the shared string position that the cell
          ' stores, not a column number.
          columnIndex = GetSharedStringIndex(objValue, sharedStringPart.SharedStringTable)

          Dim cell14 As New Cell
          cell14.CellValue = New CellValue(columnIndex.ToString())
          cell14.DataType = CellValues.SharedString
          cell14.StyleIndex = 0

          oxw.WriteElement(cell14)
        Next
      Else
        ' A single-element array gets the same treatment as the loop, but with the bold format.
        columnIndex = GetSharedStringIndex(CStr(objValues(0)), sharedStringPart.SharedStringTable)
        Dim cell14 As New Cell
        cell14.CellValue = New CellValue(columnIndex.ToString())
        cell14.DataType = CellValues.SharedString
        cell14.StyleIndex = 1

        oxw.WriteElement(cell14)
      End If
      ' Closes the Row element opened by WriteStartElement, so each call writes exactly one
      ' complete row.
      oxw.WriteEndElement()
    End Sub
    ''' <summary>
    ''' Returns the zero-based position of itemText in the shared string table, appending it if it
    ''' is absent. The scan is linear, so each lookup costs time proportional to the table size.
    ''' Example: for a table holding "Date" and "User", "User" returns 1, while "Host" is appended
    ''' and returns 2. Matching uses InnerText, so an item with several runs is compared by its
    ''' concatenated text.
    ''' </summary>
    Private Function GetSharedStringIndex(ByVal itemText As String, ByVal shareStringPart As SharedStringTable) As Integer

      Dim index As Integer = 0

      For Each item As SharedStringItem In shareStringPart
        If item.InnerText = itemText Then
          Return index
        End If

        ' After the loop ends without a match, index equals the item count, which is the position
        ' the appended item will take.
        index += 1
      Next

      Dim txt As New Text
      txt.Text = itemText
      ' Preserve keeps leading and trailing spaces that Excel would otherwise trim.
      txt.Space = SpaceProcessingModeValues.Preserve

      Dim oxmlTxt14 As Text = txt

      shareStringPart.AppendChild(Of SharedStringItem)(New SharedStringItem(oxmlTxt14))

      ' The table is saved after each new string, so its part reflects every string that cells
      ' written so far refer to.
      shareStringPart.Save()

      Return index

    End Function

#End Region
  End Class
End Namespace

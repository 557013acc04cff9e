' Turns the lines of a text box into a list of trimmed column names when OK is clicked. The
' DestinationColumns array is stored separately and is not read or written by the click handler.
Imports System.Windows.Forms
Imports System.Windows.Forms.Control
Namespace BdcRecordLookup
Public Class DestinationFieldEditor

    Private _destinationColumns As String()
    Property DestinationColumns() As String()
        Get
            Return Me._destinationColumns
        End Get
        Set(ByVal value As String())
            _destinationColumns = value
        End Set
    End Property
    Private _column As New List(Of String)
    Property Column() As List(Of String)
        Get
            Return _column
        End Get
        Set(ByVal value As List(Of String))
            _column = value
        End Set
    End Property
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Clearing first makes each OK click replace the list instead of appending to it. Lines
        ' are trimmed but not filtered, so blank lines become empty-string entries.
        _column.Clear()
        For Each line As String In txtdestination.Lines
            _column.Add(line.Trim())
        Next

    End Sub
End Class
End Namespace

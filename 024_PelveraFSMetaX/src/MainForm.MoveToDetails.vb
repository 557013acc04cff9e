' Moves the rows selected in the export list into the details list, filing each copy under the
' group and icon chosen by the file-type combo box. MoveSelectedItems reads the combo text once.
' For each selected row it builds a new ListViewItem in DetailsListView and then removes the first
' currently selected row from ExportListView. The text matches one of 47 branches, and branch N
' uses image index N-1 and the group keyed by StringTable.GroupNN. Any exception stops the move
' and is written to the active error log, and rows already moved stay moved.
Imports System.Resources
Imports System.Security
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Migration
Imports Pelvera.Windows.FileSystem
Imports App

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each pass reads index 0 of e and removes index 0 of ExportListView.SelectedItems. The rows
    ''' are therefore walked one by one only when e is that same live selection, because removing
    ''' the first selected row moves the next one to index 0. If e is empty the loop body never runs
    ''' and neither list changes.
    ''' </summary>
    Private Sub MoveSelectedItems(ByVal e As System.Windows.Forms.ListView.SelectedListViewItemCollection)
        ' The Try wraps the whole loop, so a failure partway leaves earlier rows already added to
        ' DetailsListView and removed from ExportListView. The remaining rows are left where they
        ' were.
        Try
            ' The combo text is read once, before the loop, so every row moved in one call lands
            ' in the same group with the same icon. If the text equals none of the 47 StringTable
            ' values, every pass falls through all branches and nothing is added or removed.
            Dim FileTypeValue As String = FileTypeComboBox.Text
            ' This is a second reference to the same collection object, not a snapshot. When e is
            ' the ExportListView selection, it shrinks as rows are removed below.
            Dim itemCollection As System.Windows.Forms.ListView.SelectedListViewItemCollection = e
            ' This value stays 0 for the whole loop and serves both to read the source text and to
            ' pick the row to remove. For example, with rows A, B and C selected, pass 1 copies A
            ' and removes it, so B becomes index 0. Pass 2 copies B and pass 3 copies C. The loop
            ' then stops after three passes.
            Dim totalitems As Integer = 0
            ' k only counts passes and is never used as an index.
            Dim k As Integer

            ' VB evaluates the upper bound of a For loop once, so the pass count is the number of
            ' selected rows at the start. Removals inside the loop do not shorten it.
            For k = 0 To itemCollection.Count - 1
                ' The branches are tested top to bottom, and each test calls a StringTable
                ' function and compares its result with the combo text. The first equal value
                ' wins, so only one branch runs per pass.
                If FileTypeValue = StringTable.FileType01() Then
                    ' The constructor takes the text, an image index into DetailsListView's image
                    ' lists, and a group looked up in DetailsListView.Groups by the key
                    ' StringTable.Group01 returns. Only the source row's Text is copied, so its
                    ' subitems, Tag and check state do not carry over to the new row.
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 0, DetailsListView.Groups(StringTable.Group01()))
                    ' Setting Name gives the new row a key, so DetailsListView.Items can later be
                    ' searched by key with the string indexer or Find. If two moved rows have the
                    ' same text they share a key, and the string indexer returns the first of
                    ' them.
                    item.Name = itemCollection(totalitems).Text
                    ' A one-element array added with AddRange adds exactly one row. There is no
                    ' check for an existing row with the same text, so moving the same text twice
                    ' produces two rows in DetailsListView.
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ' The row is removed only after the add succeeds, so an exception in the add
                    ' leaves the source row in ExportListView. Removing a row from the list also
                    ' drops it from SelectedItems, which moves the next selected row up to index 0
                    ' for the following pass.
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType02() Then
                    ' FileType02 maps to image index 1 and the Group02 key. The same offset of
                    ' one, where suffix N gives image N-1, holds in every branch below.
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 1, DetailsListView.Groups(StringTable.Group02()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ' The removal indexes ExportListView.SelectedItems directly rather than
                    ' itemCollection. The row removed is therefore the first currently selected
                    ' row in ExportListView, whatever collection was passed in as e.
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType03() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 2, DetailsListView.Groups(StringTable.Group03()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType04() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 3, DetailsListView.Groups(StringTable.Group04()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType05() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 4, DetailsListView.Groups(StringTable.Group05()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType06() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 5, DetailsListView.Groups(StringTable.Group06()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType07() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 6, DetailsListView.Groups(StringTable.Group07()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType08() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 7, DetailsListView.Groups(StringTable.Group08()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType09() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 8, DetailsListView.Groups(StringTable.Group09()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType10() Then
                    ' From here on the suffixes have two digits: FileType10 pairs with image index
                    ' 9 and Group10. Changing an image index here without changing the image list
                    ' order would show a different icon for this type.
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 9, DetailsListView.Groups(StringTable.Group10()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType11() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 10, DetailsListView.Groups(StringTable.Group11()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType12() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 11, DetailsListView.Groups(StringTable.Group12()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType13() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 12, DetailsListView.Groups(StringTable.Group13()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType14() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 13, DetailsListView.Groups(StringTable.Group14()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType15() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 14, DetailsListView.Groups(StringTable.Group15()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType16() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 15, DetailsListView.Groups(StringTable.Group16()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType17() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 16, DetailsListView.Groups(StringTable.Group17()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType18() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 17, DetailsListView.Groups(StringTable.Group18()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType19() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 18, DetailsListView.Groups(StringTable.Group19()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType20() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 19, DetailsListView.Groups(StringTable.Group20()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType21() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 20, DetailsListView.Groups(StringTable.Group21()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType22() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 21, DetailsListView.Groups(StringTable.Group22()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType23() Then
                    ' As a trace, if the combo text equals the value of StringTable.FileType23,
                    ' the 22 earlier comparisons fail and each StringTable function is called
                    ' once. The new row then gets image index 22 and the group keyed by Group23.
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 22, DetailsListView.Groups(StringTable.Group23()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType24() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 23, DetailsListView.Groups(StringTable.Group24()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType25() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 24, DetailsListView.Groups(StringTable.Group25()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType26() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 25, DetailsListView.Groups(StringTable.Group26()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType27() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 26, DetailsListView.Groups(StringTable.Group27()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType28() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 27, DetailsListView.Groups(StringTable.Group28()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType29() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 28, DetailsListView.Groups(StringTable.Group29()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType30() Then
                    ' FileType30 gives image index 29 and Group30. Every branch builds, names,
                    ' adds and removes in the same order, so a change to one branch's steps has to
                    ' be repeated in all 47 to keep them consistent.
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 29, DetailsListView.Groups(StringTable.Group30()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType31() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 30, DetailsListView.Groups(StringTable.Group31()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType32() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 31, DetailsListView.Groups(StringTable.Group32()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType33() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 32, DetailsListView.Groups(StringTable.Group33()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType34() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 33, DetailsListView.Groups(StringTable.Group34()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType35() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 34, DetailsListView.Groups(StringTable.Group35()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType36() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 35, DetailsListView.Groups(StringTable.Group36()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ' Like every other branch, this removal depends on ExportListView still having
                    ' at least one selected row. The For loop's fixed pass count assumes that one
                    ' row leaves the selection per pass.
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType37() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 36, DetailsListView.Groups(StringTable.Group37()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType38() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 37, DetailsListView.Groups(StringTable.Group38()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType39() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 38, DetailsListView.Groups(StringTable.Group39()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType40() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 39, DetailsListView.Groups(StringTable.Group40()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType41() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 40, DetailsListView.Groups(StringTable.Group41()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType42() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 41, DetailsListView.Groups(StringTable.Group42()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType43() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 42, DetailsListView.Groups(StringTable.Group43()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType44() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 43, DetailsListView.Groups(StringTable.Group44()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType45() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 44, DetailsListView.Groups(StringTable.Group45()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType46() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 45, DetailsListView.Groups(StringTable.Group46()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ExportListView.SelectedItems(totalitems).Remove()
                ElseIf FileTypeValue = StringTable.FileType47() Then
                    Dim item As New ListViewItem(itemCollection(totalitems).Text, 46, DetailsListView.Groups(StringTable.Group47()))
                    item.Name = itemCollection(totalitems).Text
                    DetailsListView.Items.AddRange(New ListViewItem() {item})
                    ' This is the last branch: FileType47 pairs with image index 46 and Group47.
                    ' Reaching it costs 47 StringTable calls and comparisons for every row moved,
                    ' because the values are fetched again on each pass and only the combo text is
                    ' held in a variable.
                    ExportListView.SelectedItems(totalitems).Remove()
                End If
            Next
        Catch ex As Exception
            ' The log entry carries a source and a context from StringTable and an object array
            ' holding a prefix and the exception message. The exception type and stack trace are
            ' not passed. The exception goes no further, so the caller gets no signal that the
            ' move stopped early.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.LogSource(), StringTable.MoveItemsContext(), New Object() {StringTable.ExceptionPrefix(), ex.Message})
        End Try
    End Sub

End Class

Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.Controls

''' <summary>
''' The list updater's formula validator (CredentialDialogs/ValidationDialog): the task's lookup file locations are its
''' items, its formula-mapped columns its columns, and Validate evaluates the column's formula against the item's row
''' (ListUpdaterEngine.DestinationClient, the importer's runner).
''' </summary>
Public Class ValidationDialogTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "updater-validation-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_root)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>A text of 022's string table (ResourceStrings stands in several assemblies).</summary>
    Private Shared Function Text(ByVal name As String) As String
        Return CStr(GetType(CredentialDialogs.ValidationDialog).Assembly.GetType("ResourceStrings").GetMethod(name).Invoke(Nothing, Nothing))
    End Function

    <Fact>
    Public Sub ValidateEvaluatesTheColumnsFormulaAgainstTheCheckedItemsRow()
        Dim location As String = Text("FileLocationColumn")
        Dim budget As String = Path.Combine(_root, "budget.docx")
        Dim plan As String = Path.Combine(_root, "plan.docx")
        File.WriteAllText(budget, "b")
        File.WriteAllText(plan, "p")
        Dim lookup As New DataTable()
        lookup.Columns.Add(location)
        lookup.Columns.Add("Title")
        lookup.Rows.Add(budget, "Budget")
        lookup.Rows.Add(plan, "Plan")
        Dim task As New TaskSettings()
        task.Lookup.ContentTable = lookup
        Dim mapping As New MappingSettings()
        ' A metadata reference of the runner's formulas: the column, a dot, the metadata type (010's Compat table, a placeholder).
        Dim formula As String = "%%Title.EvaluateFormula_Types_MetaData%% report"
        mapping.ColumnMapping.Columns.Add(New MappingColumns("Subject", Text("FormulaMappingType"), formula, ""))

        Using dialog As New CredentialDialogs.ValidationDialog(task, mapping)
            dialog.Show()
            Application.DoEvents()
            Dim items As CheckedListBox = dialog.ItemsListBox
            Dim columns As ComboBox = dialog.ColumnsComboBox
            Assert.Equal(New String() {budget, plan}, items.Items.Cast(Of Object)().Select(Function(item) item.ToString()).ToArray())
            Assert.Equal(New String() {"Subject"}, columns.Items.Cast(Of Object)().Select(Function(item) item.ToString()).ToArray())

            items.SetItemChecked(1, True)
            dialog.ValidateButton.PerformClick()

            Dim grid As DataGridView = dialog.ErrorGridView
            Dim result As DataGridViewRow = grid.Rows(0)
            Assert.Equal(plan, result.Cells(0).Value)
            ' The value is the evaluator's for the item's row (the runner's formula functions and quoting are hidden
            ' string tables here, so its text is not spelt out); the literal part of the formula stays.
            Dim expected As String = New ListUpdaterEngine.DestinationClient("", "", New System.Net.NetworkCredential(), task.DestinationSite.Authentication).EvaluateFormula(formula, lookup.Rows(1), "")
            Assert.Equal(expected, result.Cells(1).Value)
            Assert.EndsWith("report", expected)
            Assert.Equal(Text("SuccessRemark"), result.Cells(2).Value)
            Assert.Equal(1, grid.Rows.Count)
        End Using
    End Sub

End Class

' 022's formula validator (CredentialDialogs/ValidationDialog, the fuller twin of 022's Dialogs/validatorDialog) creates
' its evaluator as ListUpdaterEngine.DestinationClient; no file of the first commit holds it. It is the mapping validator's
' evaluator (ValidationResultStore, 010's TaskRunner, as SharePointConnection/MappingValidationDialog uses it) over a new
' task. It stands here, not in 022: 022 cannot reference 010 (010's global namespace Resources would hide 022's), so the
' runner is held, not inherited, and only this class's own members are seen from 022.
Namespace ListUpdaterEngine

    Public Class DestinationClient
        Private ReadOnly _runner As SharePointConnection.ValidationResultStore

        ''' <summary>The status the runner gives a step that succeeded (column 2 of ResultTable; 010 SecurityResource).</summary>
        Public Const SuccessStatus As String = Global.Pelvera.Dockit.Importing.ProcessManagement.SecurityResource.InfoSuccessMessage

        ''' <summary>The site and account are not needed to evaluate a formula against an item's row.</summary>
        Public Sub New(ByVal siteUrl As String, ByVal userName As String, ByVal credentials As Net.ICredentials, _
                       ByVal authentication As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode)
            _runner = New SharePointConnection.ValidationResultStore(New ImportModel.ContentSource(String.Empty, String.Empty))
            _runner.AddTable(New DataTable())
        End Sub

        ''' <summary>The value of the formula for the item's row and path (the runner's Evaluate; its steps go to ResultTable).</summary>
        Public Function EvaluateFormula(ByVal expression As String, ByVal row As DataRow, ByVal pPath As String) As String
            Dim metadata As New Dictionary(Of String, Object)
            If row IsNot Nothing Then
                For Each column As DataColumn In row.Table.Columns
                    metadata(column.ColumnName) = row(column)
                Next
            End If
            Dim errorMessage As String = String.Empty
            Return _runner.PathCreation(expression, metadata, pPath, errorMessage)
        End Function

        ''' <summary>The steps of the evaluations since it was last cleared (formula, value, remark).</summary>
        Public Function ResultTable() As DataTable
            Return _runner.ResultTable
        End Function
    End Class

End Namespace

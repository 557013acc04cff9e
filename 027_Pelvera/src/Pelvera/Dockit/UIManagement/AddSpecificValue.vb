' Holds a TaskSettings object and fills SpecificDataGridView from the keys of a selected-columns
' dictionary, adding one grid row per key.
Imports Pelvera.Dockit.Importing.Model

Namespace Pelvera.Dockit.UIManagement
Public Class AddSpecificValue

#Region "Fields"
    Private m_tasksettings As TaskSettings
#End Region

#Region "Properties"
    Public Property tasksettings() As TaskSettings
        Get
            Return Me.m_tasksettings
        End Get
        Set(ByVal value As TaskSettings)
            Me.m_tasksettings = value
        End Set
    End Property
#End Region
   
    Dim m_SelectedColumns As Dictionary(Of String, String)

    Private Sub btnAddColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddColumn.Click

    End Sub

    Private Sub btnLibraryFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLibraryFields.Click

    End Sub

    Private Sub LoadDestinationColumns()
        ' m_SelectedColumns must be assigned before this runs, because iterating Nothing throws a
        ' NullReferenceException. Only the keys are read, so the dictionary values play no part
        ' here.
        For Each val As String In m_SelectedColumns.Keys
            ' Cells are filled in grid column order: a blank first cell, the key second and the
            ' Remove constant third.
            Me.SpecificDataGridView.Rows.Add("", val, Pelvera.DMS.Constants.Remove)
        Next
    End Sub

    Dim _isDefault As Boolean = True

    Private _errorlist As New Dictionary(Of String, Double)

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

    End Sub

End Class
End Namespace

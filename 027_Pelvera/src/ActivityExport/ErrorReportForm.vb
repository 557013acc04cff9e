' Collects export errors in a DataTable and binds it to ErrorGridView when the form loads. The
' table comes from the constructor or from EnsureErrorTable, which swaps in a fresh six-column
' table keyed on SourceIdentifier. AddOrUpdateError then inserts or overwrites rows by that key,
' so a keyed table must be in place first.
Namespace ActivityExport
Public Class ErrorReportForm
    Dim m_ErrorDatas As New DataTable

    Sub New(ByVal p_ErrorDatas As DataTable)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.m_ErrorDatas = p_ErrorDatas

    End Sub

    Private Sub ErrorViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Binding happens only at Load, so a table swapped in afterwards by EnsureErrorTable is
        ' not shown.
        ErrorGridView.DataSource = Me.m_ErrorDatas
    End Sub


    ''' <summary>
    ''' Resetting the field first discards any table given to the constructor, so the column check
    ''' below always passes.
    ''' </summary>
    Public Sub EnsureErrorTable()
        m_ErrorDatas = New DataTable
        'Rule : No Datatable
        If m_ErrorDatas.Columns.Count = 0 Then
            m_ErrorDatas.Columns.Add(New DataColumn("SourceTask", GetType(String)))
            m_ErrorDatas.Columns.Add(New DataColumn("SourceIdentifier", GetType(String), "", MappingType.Hidden))
            m_ErrorDatas.Columns.Add(New DataColumn("DestinationTask", GetType(String)))
            m_ErrorDatas.Columns.Add(New DataColumn("DestinationIdentifier", GetType(String), "", MappingType.Hidden))
            m_ErrorDatas.Columns.Add(New DataColumn("Remarks", GetType(String)))
            m_ErrorDatas.Columns.Add(New DataColumn("Stage", GetType(String), "", MappingType.Hidden))

            m_ErrorDatas.PrimaryKey = New DataColumn() {m_ErrorDatas.Columns("SourceIdentifier")}
        End If
    End Sub
    Public Sub AddOrUpdateError(ByVal p_SourceIdentifier As String, ByVal p_SourceTitle As String, ByVal p_DestinationIdentifier As String, ByVal p_DestinationTitle As String, ByVal p_Remarks As String, ByVal p_Stage As String)
        ' Rows.Find needs a primary key; calling twice with identifier "A" leaves one row holding
        ' the second call's values.
        Dim RemarksRow As DataRow = m_ErrorDatas.Rows.Find(p_SourceIdentifier)
        If (RemarksRow Is Nothing) Then
            RemarksRow = m_ErrorDatas.NewRow
            ' Indexes 0 to 5 follow the column order set in EnsureErrorTable.
            RemarksRow.Item(0) = p_SourceTitle
            RemarksRow.Item(1) = p_SourceIdentifier
            RemarksRow.Item(2) = p_DestinationTitle
            RemarksRow.Item(3) = p_DestinationIdentifier
            RemarksRow.Item(4) = p_Remarks
            RemarksRow.Item(5) = p_Stage
            m_ErrorDatas.Rows.Add(RemarksRow)
        Else
            RemarksRow.Item(0) = p_SourceTitle
            RemarksRow.Item(1) = p_SourceIdentifier
            RemarksRow.Item(2) = p_DestinationTitle
            RemarksRow.Item(3) = p_DestinationIdentifier
            RemarksRow.Item(4) = p_Remarks
            RemarksRow.Item(5) = p_Stage

        End If

    End Sub

End Class
End Namespace

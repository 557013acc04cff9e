' Wizard page that lists the subfolders found under a chosen location and lets the user upgrade
' all of them or only the ticked ones. Load reads the paths in the shared AppOptions, writes the
' derived target and output folders back into it, and fills the grid. Validate then checks the
' choice, and Save copies the radio button mode and the ticked rows into the options. The
' select-all checkbox and the first grid column are kept in step through the selectAllFlag guard.
Imports System.IO
Imports Options

Namespace Upgrade
Friend Class UpgradeSelectionView
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition
    Private itemSelect As Boolean
    Private upgrade As AppOptions
    ''' <summary>
    ''' While True, SelectAllCheckBox_CheckedChanged leaves the rows alone, so setting the checkbox
    ''' from code does not rewrite every row.
    ''' </summary>
    Dim selectAllFlag As Boolean = False
    Friend Sub New(ByVal name As String, ByVal upgrade As AppOptions)
        MyBase.New(name)
        Me.upgrade = upgrade
        Me.InitializeComponent()
    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property

#Region " Implementation of View overloads. "
    Public Overrides Sub Load()
        Try
            Dim treesDirectory, treesDirectoryFullName, sourceFullFilePath, dirpath As String
            Dim treeDirectories(), RulesDirectoryInfo, dirName As String
            Dim info As DirectoryInfo

            sourceFullFilePath = String.Empty
            treesDirectoryFullName = String.Empty
            treeDirectories = Nothing
            treesDirectory = String.Empty

            ' If the location does not exist, nothing is changed: the grid is not cleared and the
            ' options keep their old paths.
            If Directory.Exists(upgrade._displayName) Then
                info = New DirectoryInfo(upgrade._displayName)
                RulesDirectoryInfo = info.Name
                ' The output folder is always the source path joined with the StringTable.dz()
                ' folder name, whichever branch below is taken.
                treesDirectory = System.IO.Path.Combine(upgrade._sourcePath, StringTable.dz())
                ' Two layouts are accepted: the chosen folder is itself named like
                ' StringTable.dz() (compared case-insensitively), or it has a child folder with
                ' that name. With neither, treeDirectories stays Nothing and _targetPath is set to
                ' an empty string.
                If String.Equals(RulesDirectoryInfo, StringTable.dz(), StringComparison.InvariantCultureIgnoreCase) Then
                    treesDirectoryFullName = info.FullName
                    treeDirectories = Directory.GetDirectories(upgrade._displayName)
                ElseIf Directory.Exists(System.IO.Path.Combine(upgrade._displayName, StringTable.dz())) Then
                    treesDirectoryFullName = System.IO.Path.Combine(upgrade._displayName, StringTable.dz())
                    treeDirectories = Directory.GetDirectories(treesDirectoryFullName)
                End If
                upgrade._targetPath = treesDirectoryFullName
                upgrade._outputFolder = treesDirectory
                ItemsGridView.Rows.Clear()
                If treeDirectories IsNot Nothing Then
                For Each dirpath In treeDirectories
                    dirName = New IO.DirectoryInfo(dirpath).Name
                    ' Each row starts ticked. For example, subfolders A and B give the rows (True,
                    ' "A", "A" & _footer) and (True, "B", "B" & _footer).
                    ItemsGridView.Rows.Add(True, dirName, dirName + upgrade._footer)
                Next
                End If
            End If
        Catch ex As Exception
            ' Any I/O error is only logged. The page still loads, possibly with a partly filled
            ' grid.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.dw(), StringTable.ª(), ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub
    Public Overrides Function Validate() As Boolean
        ' Only the selected-items mode needs a check. Upgrade-all always passes, whatever is
        ' ticked.
        If Me.UpgradeSelectedRadioButton.Checked Then
            itemSelect = False
            For Each row As DataGridViewRow In Me.ItemsGridView.Rows
                If (row.Cells(0).Value = True) Then
                    itemSelect = True
                    Exit For
                End If
            Next row

            If Not itemSelect Then
                MessageBox.Show(StringTable.dx(), StringTable.dy(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If


            Return True
        Else
            Return True
        End If
    End Function
    Public Overrides Sub Save()
        Try
            ' The mode flag is set before the grid loop, so it is still stored if reading a row
            ' fails later.
            If Me.UpgradeAllRadioButton.Checked = True Then
                upgrade._isEnabled = True
            Else
                upgrade._isEnabled = False
            End If
            ' The parameters are rebuilt from scratch on every Save, keyed by folder name (column
            ' 1) with the name plus footer (column 2) as the value. Only ticked rows are added,
            ' even in upgrade-all mode. Any exception is logged and MyBase.Save still runs.
            upgrade._parameters.Clear()
            For Each row As DataGridViewRow In Me.ItemsGridView.Rows
                If (row.Cells(0).Value = True) Then
                    upgrade._parameters.Add(row.Cells(1).Value.ToString, row.Cells(2).Value.ToString)
                End If
            Next row

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.dw(), StringTable.ª(), ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves both radio buttons, so the grid and the select-all box can be used only
    ''' in selected-items mode.
    ''' </summary>
    Private Sub UpgradeSelectedRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpgradeAllRadioButton.CheckedChanged, UpgradeSelectedRadioButton.CheckedChanged
        Me.ItemsGridView.Enabled = UpgradeSelectedRadioButton.Checked
        Me.SelectAllCheckBox.Enabled = UpgradeSelectedRadioButton.Checked
    End Sub
#End Region
    Private Sub SelectAllCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllCheckBox.CheckedChanged
        If Not selectAllFlag Then
            Dim dgvRow As DataGridViewRow
            For Each dgvRow In Me.ItemsGridView.Rows
                dgvRow.Cells(0).Value = Me.SelectAllCheckBox.Checked
            Next
        End If
    End Sub
    Private Sub CheckAll()
        If Me.ItemsGridView.Rows.Count > 0 Then
            ' Starting from the negated checkbox state forces the result to False when the box is
            ' already checked. When it is unchecked, the flag stays True only if every row's first
            ' cell is True. With rows True, True and the box unchecked, the result is True and the
            ' box becomes checked.
            Dim flag As Boolean = Not Me.SelectAllCheckBox.Checked
            For Each dgvrow As DataGridViewRow In Me.ItemsGridView.Rows
                flag = flag And dgvrow.Cells(0).Value
            Next
            selectAllFlag = True
            ' Changing Checked raises CheckedChanged. The flag set just above stops that handler
            ' from pushing the new value back onto every row.
            Me.SelectAllCheckBox.Checked = flag
            selectAllFlag = False
        End If
    End Sub
    Private Sub ItemsGridView_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ItemsGridView.CellContentClick
        ' Only clicks in the checkbox column affect the select-all state. Clicks in other cells
        ' are ignored.
        If e.ColumnIndex = 0 Then
            selectAllFlag = True
            CheckAll()
            selectAllFlag = False
        End If
    End Sub
End Class
End Namespace

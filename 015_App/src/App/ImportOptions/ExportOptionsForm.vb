Imports System.IO
Imports App.Strings
Imports Logging
Imports ConfigHelpers
Namespace App.ImportOptions
''' <summary>
''' Represents the dialog box to choose the task results export location.
''' </summary>
Public Class ExportOptionsForm
    ''' <summary>
    ''' Stays empty, and SelectedTasks stays Nothing, until OK passes validation.
    ''' </summary>
    Dim m_FolderPath As String = String.Empty
    Dim m_TaskName As String = String.Empty
    ''' <summary>
    ''' Initializes a new instance of the ExportOptionsForm class.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ExportPathTextBox.Text = AppDataPaths.GetDefaultExportFolder()
    End Sub
    ''' <summary>
    ''' Initializes a new instance of the ExportOptionsForm class.
    ''' </summary>
    Public Sub New(ByVal IsFileOverwriteOnLoad As Boolean)
        ' This call is required by the Windows Form Designer.
        Me.New()
        ' When overwrite is off, the box is disabled and unchecked, so it cannot satisfy the
        ' at-least-one-section check in isValid.
        FilesOverwrittenCheckBox.Enabled = IsFileOverwriteOnLoad
        FilesOverwrittenCheckBox.Checked = IsFileOverwriteOnLoad

    End Sub
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If isValid() Then
            ' CreateFolder mirrors the checkbox. When it is True, isValid has already created the
            ' folder if it was missing.
            m_CreateFolder = FolderPathExistsCheckBox.Checked
            ' A fresh dictionary is built on each accepted OK. Dictionary.Add throws on a
            ' duplicate key, and this code is outside the Try, so the nine string table keys must
            ' stay distinct.
            m_SelectedTasks = New Dictionary(Of String, Boolean)

            m_SelectedTasks.Add(StringTable.DecodeAt63948Len30(), TaskStatisticsCheckBox.Checked)
            m_SelectedTasks.Add(StringTable.DecodeAt74048Len24(), TaskResultsCheckBox.Checked)

            m_SelectedTasks.Add(StringTable.DecodeAt48820Len26(), ListSettingsCheckBox.Checked)
            m_SelectedTasks.Add(StringTable.DecodeAt20526Len22(), AllResultsCheckBox.Checked)
            m_SelectedTasks.Add(StringTable.DecodeAt23852Len12(), ErrorsCheckBox.Checked)

            m_SelectedTasks.Add(StringTable.GetTableText018(), TaskSettingsCheckBox.Checked)
            m_SelectedTasks.Add(StringTable.GetTableText014(), FilesOverwrittenCheckBox.Checked)
            m_SelectedTasks.Add(StringTable.GetTableText015(), ItemsIgnoredCheckBox.Checked)
            m_SelectedTasks.Add(StringTable.GetTableText016(), ResolutionTipsCheckBox.Checked)

            ' Trimmed the same way as the path that isValid checked.
            m_FolderPath = ExportPathTextBox.Text.Trim
            ' Setting DialogResult closes the modal dialog. When validation fails it is left unset
            ' and the dialog remains open.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub
    Private Function isValid() As Boolean
        Dim validate As Boolean = False
        Try
            If String.IsNullOrEmpty(ExportPathTextBox.Text.Trim) Then
                MessageBox.Show(StringTable.ExportPathRequiredText(), ErrorLogger.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf TaskSettingsCheckBox.CheckState = CheckState.Unchecked And _
                TaskStatisticsCheckBox.CheckState = CheckState.Unchecked And _
                TaskResultsCheckBox.CheckState = CheckState.Unchecked And _
                ListSettingsCheckBox.CheckState = CheckState.Unchecked And _
                ResolutionTipsCheckBox.CheckState = CheckState.Unchecked And _
                AllResultsCheckBox.CheckState = CheckState.Unchecked And _
                ItemsIgnoredCheckBox.CheckState = CheckState.Unchecked And _
                ErrorsCheckBox.CheckState = CheckState.Unchecked And _
                FilesOverwrittenCheckBox.CheckState = CheckState.Unchecked Then
                MessageBox.Show(StringTable.TaskResultRequiredText(), ErrorLogger.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                Dim DirPath As String = ExportPathTextBox.Text.Trim
                ' Path.GetFullPath resolves a relative entry against the current directory, so
                ' "exports" becomes a longer rooted path, the comparison fails and the entry is
                ' rejected. Differences in case alone still pass. Invalid path characters make it
                ' throw, which lands in the Catch below.
                If String.Compare(DirPath, Path.GetFullPath(ExportPathTextBox.Text.Trim).Trim, StringComparison.InvariantCultureIgnoreCase) <> 0 Then 'Checks my relative path here
                    MessageBox.Show(StringTable.DecodeAt68864Len64(), ErrorLogger.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    If FolderPathExistsCheckBox.Checked Then
                        If Not Directory.Exists(ExportPathTextBox.Text.Trim) Then
                            ' A missing folder is created here during validation, before OK
                            ' returns, so the caller finds it already on disk.
                            Directory.CreateDirectory(ExportPathTextBox.Text.Trim)
                            validate = True
                        Else
                            validate = True
                        End If
                    Else
                        If Directory.Exists(ExportPathTextBox.Text.Trim) Then
                            validate = True
                        Else
                            MessageBox.Show(StringTable.FolderText() & ExportPathTextBox.Text.Trim & StringTable.PathNotFoundText(), ApplicationInfo.ProductTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception here, including a failed CreateDirectory, is shown and logged.
            ' validate stays False, so the dialog stays open.
            MessageBox.Show(ex.Message, ErrorLogger.GetInstance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

            ErrorLogger.GetInstance().WriteToLog( _
            StringTable.FormNameText(), _
            StringTable.ValidateMethodText(), _
            ex.Message)
        End Try
        Return validate
    End Function
    ''' <summary>
    ''' Gets a value indicating the selected tasks for exports and returns as Dictionary of keyvalue pair. 
    ''' </summary>
    ''' <returns>Selected task information as Dictionary of keyvalue pair.</returns>
    Private m_SelectedTasks As Dictionary(Of String, Boolean)
    Public Property SelectedTasks() As Dictionary(Of String, Boolean)
        Get
            Return m_SelectedTasks
        End Get
        Set(ByVal value As Dictionary(Of String, Boolean))
            m_SelectedTasks = value
        End Set
    End Property

    ''' <summary>
    ''' Gets a value indicating whether specified folder does not exist. It creates the folder 
    ''' </summary>
    ''' <returns>Boolean Value which inidicates whether specified folder does not exist. It creates the folder if value is true. 
    ''' </returns>
    Dim m_CreateFolder As Boolean = False
    Public Property CreateFolder() As Boolean
        Get
            Return m_CreateFolder
        End Get
        Set(ByVal value As Boolean)
            m_CreateFolder = value
        End Set
    End Property

    ''' <summary>
    ''' Gets a value indicates the user entered folder path which already exists
    ''' </summary>
    ''' <returns>User entered eported folder path.</returns>
    Public Property FolderPath() As Object
        Get
            Return m_FolderPath
        End Get
        Set(ByVal value As Object)
            m_FolderPath = CStr(value)
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets value indicates the task name 
    ''' </summary>
    ''' <value>String value</value>
    ''' <returns>String value indicates the task name</returns>
    Public Property TaskName() As String
        Get
            Return m_TaskName
        End Get
        Set(ByVal value As String)
            m_TaskName = value
        End Set
    End Property

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        If FolderBrowserDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ExportPathTextBox.Text = FolderBrowserDialog.SelectedPath
        End If
    End Sub

End Class
End Namespace

' Prompts after a file copy to a destination, and lets the user either retry writing the source to
' the destination path or pick a new file name in the same folder. The caller sets SourcePath,
' DestinationPath, Message and FileExtension before showing the dialog. After it closes, the
' caller reads CopySucceeded, RenameAccepted and NewFilePath. Retry and a validated OK both go
' through CopyFile, which records success in a flag instead of throwing, then mark the rename
' accepted and close the dialog. Cancel and the Shown handler put the buttons and rename panel
' back to their starting state.
Imports System.IO
Imports SharePointDefinition


Namespace FileRenaming
Partial Class RenameDialog

    Private _sourcePath, _destinationPath, _newFilePath, _message, _fileExtension As String
    Private _copySucceeded, _renameAccepted As Boolean

    Sub New()
        MyBase.New()

        _sourcePath = String.Empty
        _destinationPath = String.Empty
        _newFilePath = String.Empty
        _message = String.Empty
        _fileExtension = String.Empty
        ' _copySucceeded starts True, so it still reads True if the dialog closes without any copy
        ' attempt; only CopyFile clears it.
        _copySucceeded = True
        _renameAccepted = False

        'This call is required by the designer.
        InitializeComponent()

    End Sub

    Private Sub RetryButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RetryButton.Click
        ErrorMessageLabel.Visible = True
        RenamePanel.Visible = False
        CopyFile(_sourcePath, _destinationPath)
        ' The dialog closes with RenameAccepted True whether or not the copy worked, so callers
        ' learn the outcome from CopySucceeded.
        _renameAccepted = True
        Me.Close()
    End Sub

    Private Sub RenameButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RenameButton.Click
        ' Opens the name entry panel and locks both choices until Cancel re-enables them or OK
        ' closes the dialog.
        RenamePanel.Visible = True
        RetryButton.Enabled = False
        RenameButton.Enabled = False

    End Sub
    Friend Property Message As String
        Get
            Return _message
        End Get
        Set(ByVal value As String)
            _message = value
        End Set
    End Property
    Friend Property SourcePath As String
        Get
            Return _sourcePath
        End Get
        Set(ByVal value As String)
            _sourcePath = value
        End Set
    End Property
    Friend Property DestinationPath As String
        Get
            Return _destinationPath
        End Get
        Set(ByVal value As String)
            _destinationPath = value
        End Set
    End Property
    Friend Property FileExtension As String
        Get
            Return _fileExtension
        End Get
        Set(ByVal value As String)
            _fileExtension = value
        End Set
    End Property

    Friend ReadOnly Property NewFilePath As String
        Get
            Return _newFilePath
        End Get
    End Property

    Friend ReadOnly Property CopySucceeded As Boolean
        Get
            Return _copySucceeded
        End Get
    End Property

    Friend ReadOnly Property RenameAccepted As Boolean
        Get
            Return _renameAccepted
        End Get
    End Property

    ''' <summary>
    ''' Runs on Shown, not Load, so each showing resets the panel and buttons and picks up the
    ''' Message and FileExtension set after construction.
    ''' </summary>
    Private Sub DuplicateFile_Load_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        RetryPicture.Image = System.Drawing.SystemIcons.Warning.ToBitmap()
        RenamePanel.Visible = False
        ErrorMessageLabel.Text = _message
        RetryButton.Enabled = True
        RenameButton.Enabled = True
        FileExtensionTextBox.Text = FileExtension
    End Sub

    ''' <summary>
    ''' Rejects a name holding any character from the platform's invalid file name list; an empty
    ''' name passes here, which is why OK checks emptiness separately.
    ''' </summary>
    Private Function IsValidFileName(ByVal fileName As String) As Boolean
        Dim invalidChar As Char
        For Each invalidChar In System.IO.Path.GetInvalidFileNameChars()
            If fileName.Contains(invalidChar) Then
                Return False
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' Reads the whole source into memory and writes it to the target, replacing any existing file
    ''' there; any exception is swallowed and reported only through _copySucceeded.
    ''' </summary>
    Private Sub CopyFile(ByVal sourceFile As String, ByVal targetFile As String)
        Try

            Dim fileBytes As Byte() = File.ReadAllBytes(sourceFile)
            File.WriteAllBytes(targetFile, fileBytes)
            _copySucceeded = True
        Catch ex As Exception
            _copySucceeded = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the file exists and opening it for read/write throws an IOException,
    ''' as when another process holds it; a file that is absent, opens fine or denies access gives
    ''' False.
    ''' </summary>
    Private Function IsFileExist(ByVal filePath As String) As Boolean
        Try
            If File.Exists(filePath) Then
                Using stream As New FileStream(filePath, FileMode.Open)
                End Using
            End If
        Catch ex As IOException
            Return True
        Catch ex As UnauthorizedAccessException
            Return False
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Typing or clicking in the box clears the yellow highlight and error icon left by a failed
    ''' OK.
    ''' </summary>
    Private Sub NewFileName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FileNameTextBox.KeyDown
        FileNameErrorProvider.Clear()
        FileNameTextBox.BackColor = Color.White
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AbortButton.Click
        ' Returns to the initial choice between Retry and Rename and discards the typed name.
        RenamePanel.Visible = False
        FileNameErrorProvider.Clear()
        FileNameTextBox.BackColor = Color.White
        FileNameTextBox.Text = ""
        RetryButton.Enabled = True
        RenameButton.Enabled = True
    End Sub

    Private Sub OKButton_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' Keeps the destination's folder by cutting at the last dzf() delimiter, then rebuilds the
        ' path as folder, dzf(), typed name, dzg(), extension.
        Dim folderPath As String = _destinationPath.Substring(0, _destinationPath.LastIndexOf(ResourceStrings.dzf()))
        Dim targetPath As String = folderPath & ResourceStrings.dzf() & FileNameTextBox.Text & ResourceStrings.dzg() & FileExtension
        ' Stored before validation, so NewFilePath holds the last attempted path even when a check
        ' below fails.
        _newFilePath = targetPath

        ' Checks run in order; the first failure highlights the box and sets its error, and the
        ' copy happens only if every check passes.
        If String.IsNullOrEmpty(FileNameTextBox.Text) Then
            FileNameTextBox.BackColor = Color.Yellow
            FileNameErrorProvider.SetError(FileNameTextBox, ResourceStrings.fhl)
        ElseIf FileNameTextBox.Text.Length > 100 Then
            FileNameTextBox.BackColor = Color.Yellow
            FileNameErrorProvider.SetError(FileNameTextBox, ResourceStrings.ezg)
        ElseIf FileNameTextBox.Text.StartsWith(ResourceStrings.dzg()) Then
            FileNameTextBox.BackColor = Color.Yellow
            FileNameErrorProvider.SetError(FileNameTextBox, ResourceStrings.ezf)
        ElseIf Not IsValidFileName(FileNameTextBox.Text) Then
            FileNameTextBox.BackColor = Color.Yellow
            FileNameErrorProvider.SetError(FileNameTextBox, ResourceStrings.fhm)
        ElseIf IsFileExist(targetPath) Then
            FileNameTextBox.BackColor = Color.Yellow
            FileNameErrorProvider.SetError(FileNameTextBox, ResourceStrings.fhn)
        ElseIf System.IO.File.Exists(_newFilePath) Then
            ' Asks before overwriting; on Cancel the dialog stays open with the panel visible so
            ' another name can be tried.
            Me.Invoke(New jj(Of Object)(Function()
                                            If MessageBox.Show(ResourceStrings.fdz() & FileNameTextBox.Text & ResourceStrings.dzg() & FileExtension & ResourceStrings.fea(), Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.ProductName & ResourceStrings.feb(), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = DialogResult.OK Then
                                                CopyFile(_sourcePath, targetPath)
                                                _renameAccepted = True
                                                Me.Close()
                                            End If
                                        End Function))
        Else
            CopyFile(_sourcePath, targetPath)
            _renameAccepted = True
            Me.Close()

        End If

    End Sub

    Private Sub NewFileName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileNameTextBox.Click
        FileNameErrorProvider.Clear()
        FileNameTextBox.BackColor = Color.White
    End Sub
End Class
End Namespace

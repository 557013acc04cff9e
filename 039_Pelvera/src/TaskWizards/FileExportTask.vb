' Holds an export task's settings, shows the task wizard for it, and saves a stream to the export
' folder before opening it. ShowWizard starts a helper process, hands this task to the wizard form
' as its context and returns the dialog's result. SaveStreamAndOpen copies the stream to a file in
' the folder given by AccountSettingsStore, creating the folder if needed, and then starts the
' saved file. Failures in either step are logged and shown in a message box.
Imports AppHost
Imports ExportWizard
Imports Logging

Namespace TaskWizards
    Public Class FileExportTask
        Inherits TaskBase

        Private m_ApplicationPath As String

        Property ApplicationPath() As String
            Get
                Return m_ApplicationPath
            End Get
            Set(value As String)
                m_ApplicationPath = value
            End Set
        End Property

        ''' <summary>
        ''' If anything throws, the error is logged and the function returns the default
        ''' DialogResult, None. The form is disposed either way.
        ''' </summary>
        Public Function ShowWizard() As System.Windows.Forms.DialogResult
            Dim frmMapToWeb As TaskWizardForm = New TaskWizardForm

            Try
                MetadataViewer.SiteConnectorForm.StartHelperProcess()

                frmMapToWeb.Context = Me
                ShowWizard = frmMapToWeb.ShowDialog()
            Catch es As Exception
                LogManager.GetLogger().WriteToLog(Strings2.WizardLogSource, Strings2.ShowWizardErrorText, es.Message, es.StackTrace)
            Finally
                frmMapToWeb.Dispose()
                frmMapToWeb = Nothing
            End Try
        End Function

        Private m_TaskName As String
        Property TaskName() As String
            Get
                Return m_TaskName
            End Get
            Set(ByVal Value As String)
                m_TaskName = Value
            End Set
        End Property

        Private m_TaskType As String
        Property TaskType() As String
            Get
                Return m_TaskType
            End Get
            Set(ByVal Value As String)
                m_TaskType = Value
            End Set
        End Property

        ''' <summary>
        ''' fileName is combined with the export folder, and an existing file with that name is
        ''' overwritten because of FileMode.Create. If sourceStream is Nothing, nothing is written
        ''' or opened.
        ''' </summary>
        Friend Shared Sub SaveStreamAndOpen(ByVal fileName As String, ByVal sourceStream As IO.Stream)
            Dim fileStream As System.IO.FileStream = Nothing
            Dim writer As System.IO.BinaryWriter = Nothing
            Dim filePath As String = String.Empty

            Try
                If (sourceStream IsNot Nothing) Then
                    If Not (System.IO.Directory.Exists(AccountSettingsStore.GetExportFolder())) Then
                        System.IO.Directory.CreateDirectory(AccountSettingsStore.GetExportFolder())
                    End If

                    filePath = System.IO.Path.Combine(AccountSettingsStore.GetExportFolder(), fileName)
                    fileStream = New System.IO.FileStream(filePath, IO.FileMode.Create, IO.FileAccess.Write)
                    writer = New System.IO.BinaryWriter(fileStream)

                    If (writer IsNot Nothing) Then
                        ' An upper bound of 4096 gives a 4097-byte buffer. The loop copies until
                        ' Read returns 0 and writes only the bytes actually read.
                        Dim buffer(4096) As Byte
                        Dim bytesRead As Integer = sourceStream.Read(buffer, 0, buffer.Length)

                        While bytesRead > 0
                            writer.Write(buffer, 0, bytesRead)
                            Array.Clear(buffer, 0, buffer.Length)
                            bytesRead = sourceStream.Read(buffer, 0, buffer.Length)
                        End While
                    End If
                End If

            Catch es As Exception
                ' Clearing the path stops the later step from opening a partly written file.
                filePath = String.Empty
                LogManager.GetLogger().WriteToLog(Strings2.WizardLogSource, Strings2.FileExportErrorText, es.Message)
                MessageBox.Show(Strings2.SaveFileErrorPrefix & es.Message, Strings2.FileExportCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Finally
                ' Flushing and closing here makes sure the file is complete on disk before it is
                ' started below.
                If (fileStream IsNot Nothing) Then
                    fileStream.Flush()
                    fileStream.Close()
                    fileStream.Dispose()
                    fileStream = Nothing
                End If

                If (writer IsNot Nothing) Then
                    writer.Close()
                    writer = Nothing
                End If
            End Try

            ' This runs outside the first Try, so a failure to open the file is reported
            ' separately from a failure to save it.
            If Not (String.IsNullOrEmpty(filePath)) Then
                Try
                    System.Diagnostics.Process.Start(filePath)
                Catch es As Exception
                    LogManager.GetLogger().WriteToLog(Strings2.WizardLogSource, Strings2.FileExportErrorText, Strings2.OpenFileErrorText, filePath, es.Message)
                    MessageBox.Show(Strings2.OpenFileErrorPrefix & es.Message, Strings2.FileExportCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
        End Sub
    End Class
End Namespace

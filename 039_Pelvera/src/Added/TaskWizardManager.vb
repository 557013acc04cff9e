' The migrator's task wizard manager, which no file holds: written from its callers (LibraryTaskWizard, which reads the
' task back from it as WizardBaseObject, and the wizard's pages) and shaped like part 022's manager of the updater. The
' start fills TaskName/TaskType (and IsNewTask) and calls ShowWizard; once it returns OK the wizard has saved the task
' and set TaskName and the webs it connected to.
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement.Wizards

    Public Class TaskWizardManager

        Public Property ApplicationPath() As String = String.Empty
        Public Property TaskName() As String = String.Empty
        Public Property TaskType() As String = String.Empty
        Public Property SubTaskType() As String = String.Empty
        Public Property IsNewTask() As Boolean
        ''' <summary>The destination web the wizard connected to ("Default" task type only).</summary>
        Public Property Web() As Pelvera.SharePoint.Remoting.ISharePointSite
        ''' <summary>The source web the wizard connected to ("Default" task type only).</summary>
        Public Property SourceWeb() As Pelvera.SharePoint.Remoting.ISharePointSite
        Public Property TemplateMgr() As DMS.ITemplateManager

        ''' <summary>Opens the task wizard for this task; failures are logged and give DialogResult.None.</summary>
        Public Function ShowWizard() As System.Windows.Forms.DialogResult
            Dim dialogResult As System.Windows.Forms.DialogResult = Nothing
            Dim wizard As New LibraryTaskWizard
            Try
                wizard.WizardBaseObject = Me
                dialogResult = wizard.ShowDialog()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(TaskWizardManager), NameOf(ShowWizard), ex.ToString)
            Finally
                wizard.Dispose()
            End Try
            Return dialogResult
        End Function

        ''' <summary>The IsNewTask flag of the manager behind a wizard form; False for any other form.</summary>
        Public Shared Function GetWizardObjectIsNewValue(ByVal formObject As System.Windows.Forms.Form) As Boolean
            If TypeOf formObject Is LibraryTaskWizard Then
                Return CType(formObject, LibraryTaskWizard).WizardBaseObject.IsNewTask
            End If
            Return False
        End Function

        ''' <summary>Writes a sample file that a page carries (a stream) to the temporary folder and opens it.</summary>
        Public Shared Sub ShowFileStream(ByVal fileName As String, ByVal stream As System.IO.Stream)
            Dim filePath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), fileName)
            Using fileStream As System.IO.FileStream = System.IO.File.Create(filePath)
                stream.CopyTo(fileStream)
            End Using
            Process.Start(New ProcessStartInfo(filePath) With {.UseShellExecute = True})
        End Sub

    End Class

End Namespace

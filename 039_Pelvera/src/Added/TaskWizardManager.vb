' The migrator's task wizard manager, which no file holds: written from its callers (LibraryTaskWizard, which reads the
' task back from it as WizardBaseObject, and the wizard's pages) and shaped like part 022's manager of the updater. The
' start fills TaskName/TaskType (and IsNewTask) and calls ShowWizard; once it returns OK the wizard has saved the task
' and set TaskName and the webs it connected to.
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement

    Partial Public Class TaskWizardManager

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

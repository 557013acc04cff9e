' What the publish wizard's metadata file page (ExportWizard.MetadataLookupPage) calls and no file holds, written from
' it and its twin (022 AllListUpdatingWizard/MetadataLookupView): the program folder the file dialog returns to, the
' sheet list (the XPlica FileInfoFetcher, ControlHost.SheetListLoader), the window lock (as SetActiveHandle), the status
' dialog's text, marquee and owner, the sheet check (018's LookupDataFile.IsValidMetadataTable with its row count) and
' the page's own text, title and active state under the page's names.
Imports System.Runtime.CompilerServices
Imports Pelvera.XPlica.Exporting.Model

Namespace AppHost

    Partial Public NotInheritable Class AccountSettingsStore

        ''' <summary>The program folder (the twin page returns the current folder to the startup folder).</summary>
        Public Shared Function GetBaseFolder() As String
            Return GetProgramFolder()
        End Function

    End Class

    Partial Public NotInheritable Class GridHelper

        Public Shared Sub SetOwnerWindow(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

    End Class

    Public NotInheritable Class ConnectionBuilder

        Private Sub New()
        End Sub

        Public Shared Function GetSheetNames(ByVal filePath As String) As List(Of String)
            Return Global.ControlHost.SheetListLoader.GetSheetNames(filePath)
        End Function

    End Class

End Namespace

Namespace WizardViews

    Partial Public Class ProgressReporter

        Public Sub SetStatus(ByVal statusText As String)
            SetStatusMessage(statusText)
        End Sub

        Public Sub SetMarquee(ByVal marquee As Boolean)
            SetDisplayMarquee(marquee)
        End Sub

        ''' <summary>The status dialog (the owner of the page's messages while it shows).</summary>
        Public ReadOnly Property Owner() As System.Windows.Forms.IWin32Window
            Get
                Return ProgressControl()
            End Get
        End Property

    End Class

End Namespace

Namespace ExportWizard

    Partial Class MetadataLookupPage

        Private Function GetControlText(ByVal control As Control) As String
            Return control.Text
        End Function

        Private Function IsCurrentView() As Boolean
            Return IsActiveView()
        End Function

        Private Function GetViewTitle() As String
            Return ViewTitle
        End Function

    End Class

    Public Module MetadataLookupValues

        ''' <summary>True when the sheet of the file holds a metadata table; its row count is handed back.</summary>
        <Extension()>
        Public Function MetadataSheetExists(ByVal lookup As LookupDataFile, ByVal metadataFile As String, ByVal sheetName As String, ByRef rowCount As Long) As Boolean
            Return lookup.IsValidMetadataTable(metadataFile, sheetName, rowCount)
        End Function

        ''' <summary>The task's classification (TaskSettings.Category), what the page calls its taxonomy.</summary>
        <Extension()>
        Public Function Taxonomy(ByVal settings As TaskSettings) As String
            Return settings.Category
        End Function

    End Module

End Namespace

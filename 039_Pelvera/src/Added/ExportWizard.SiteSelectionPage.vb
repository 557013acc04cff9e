' What the publish wizard's content page (ExportWizard.SiteSelectionPage) calls and no file holds: the names under which
' it drives the migrator UI's progress reporter, grid helper, credential store and message table, and the task's items
' (the table the item selection dialog edits). Written from that page.
Imports System.Runtime.CompilerServices
Imports Pelvera.XPlica.Exporting.Model

Namespace WizardViews

    Partial Public Class ProgressReporter

        Public Sub SetStatusText(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        Public Sub SetProgressVisible(ByVal visible As Boolean)
            ProgressVisible = visible
        End Sub

        ''' <summary>Ends a cancelled request: the status dialog takes requests again.</summary>
        Public Sub Complete()
            ResetCancel()
        End Sub

    End Class

    Partial Public Class StatusEventArgs

        Public Function GetKey() As String
            Return Key
        End Function

    End Class

End Namespace

Namespace AppHost

    Partial Public NotInheritable Class GridHelper

        ''' <summary>Ends the painting lock of the window (IntPtr.Zero), as the page's Load begins.</summary>
        Public Shared Sub Initialize(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

    End Class

End Namespace

Namespace MessageResourcesNamespace

    Partial Friend NotInheritable Class MessageResources

        ''' <summary>The message boxes' title (a string-table text no file holds: a placeholder, its own name).</summary>
        Public Shared ReadOnly Property ApplicationTitle() As String
            Get
                Return NameOf(ApplicationTitle)
            End Get
        End Property

    End Class

End Namespace

Namespace ExportWizard

    Friend Module SiteSelectionTask

        ''' <summary>The task's items (source, destination, traversal: one row each), which the page lists and the item
        ''' selection dialog edits.</summary>
        <Extension()>
        Public Function GetContentSettings(ByVal settings As TaskSettings) As ExportItemsDataFile
            Return settings.ExportItems
        End Function

    End Module

End Namespace

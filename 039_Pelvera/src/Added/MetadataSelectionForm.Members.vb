' The members that the metadata selection screen (MetadataViewer.MetadataSelectionForm) calls on the migrator UI's progress
' reporter, grid helper, CSV quoting and message table, declared nowhere in the first commit (written from that screen).
Imports System.Globalization
Imports System.Windows.Forms
Imports DocumentTools

Namespace WizardViews

    Partial Public Class StatusEventArgs

        ''' <summary>The status (command) key the screen raised.</summary>
        Public Function StatusText() As String
            Return Key
        End Function

    End Class

    Partial Public Class ProgressReporter

        ''' <summary>While the screen processes, its status dialog lets the user cancel.</summary>
        Public Sub SetProcessing(ByVal processing As Boolean)
            CancelEnabled = processing
        End Sub

        Public Sub EnableProgress(ByVal enabled As Boolean)
            ProgressVisible = enabled
        End Sub

        ''' <summary>The status dialog.</summary>
        Public Function ProgressControl() As Form
            Return Dialog
        End Function

        Public Sub NotifyStatus(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

    End Class

End Namespace

Namespace AppHost

    ''' <summary>
    ''' The grid helper of the migrator UI's screens: 020's DocumentTools.DataGridHelper under the names they call. The
    ''' painting lock taken with a handle ends with IntPtr.Zero; ConfigureGrid locks the grid and fills it with its
    ''' columns, ResizeColumns keeps the filled widths and unlocks it.
    ''' </summary>
    Partial Public NotInheritable Class GridHelper

        Private Sub New()
        End Sub

        Public Shared Sub LockWindowUpdate(ByVal handle As IntPtr)
            DataGridHelper.LockWindowUpdate(handle)
        End Sub

        Public Shared Sub ConfigureGrid(ByVal grid As DataGridView)
            DataGridHelper.FitColumns(grid)
        End Sub

        Public Shared Sub ResizeColumns(ByVal grid As DataGridView)
            DataGridHelper.AutoSizeColumns(grid)
        End Sub

    End Class

End Namespace

Namespace RemotingHelpers

    Partial Public NotInheritable Class CsvFormatter

        ''' <summary>A report field, quoted (017's StringFormat.Quotes, as the rule editor's quoting).</summary>
        Public Shared Function FormatValue(ByVal value As Object) As String
            Return Pelvera.Windows.Application.Text.StringFormat.Quotes(value)
        End Function

    End Class

End Namespace

Namespace MessageResourcesNamespace

    Partial Friend NotInheritable Class MessageResources

        ''' <summary>The field delimiter of the screen's CSV report: the list separator of the user's culture.</summary>
        Public Shared Function GetDelimiter() As String
            Return CultureInfo.CurrentCulture.TextInfo.ListSeparator
        End Function

    End Class

End Namespace

' The publish wizard's mapping pages (ExportWizard MappingTemplatesPage, UI.Export.IncludeMetaData's
' SharePointColumnsPage, ItemOptionsPage): the progress reporter's calls and the template folders under the names they
' use (part 035's template folders), declared nowhere in the first commit.
Imports Pelvera.XPlica

Namespace WizardViews

    Partial Public Class StatusEventArgs

        ''' <summary>The command key the page posted.</summary>
        Public ReadOnly Property StatusString() As String
            Get
                Return Key
            End Get
        End Property

    End Class

    Partial Public Class ProgressReporter

        ''' <summary>Posts a command to the page's handler (StatusChange).</summary>
        Public Sub AddOrUpdate(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub ClearStatus(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        ''' <summary>The busy animation (the status dialog's marquee).</summary>
        Public WriteOnly Property ShowAsyncProcessGif() As Boolean
            Set(ByVal value As Boolean)
                ProgressMarquee = value
            End Set
        End Property

        Public Sub SetShowProgress(ByVal visible As Boolean)
            ProgressVisible = visible
        End Sub

    End Class

End Namespace

Namespace AppHost

    Partial Public NotInheritable Class AccountSettingsStore

        Public Shared ReadOnly Property ColumnMappingTemplatesPath() As String
            Get
                Return TaskManagerBase.ColumnMappingFolderPath
            End Get
        End Property

        Public Shared ReadOnly Property UserMappingTemplatesPath() As String
            Get
                Return TaskManagerBase.PermissionMappingFolderPath
            End Get
        End Property

        Public Shared ReadOnly Property DomainPath() As String
            Get
                Return TaskManagerBase.DomainMappingFolderPath
            End Get
        End Property

        Public Shared ReadOnly Property ListCreationOptionTemplatesPath() As String
            Get
                Return TaskManagerBase.ListCreationOptionFolderPath
            End Get
        End Property

        Public Shared ReadOnly Property ListColumnCreationTemplatesPath() As String
            Get
                Return TaskManagerBase.ColumnCreationOptionsFolderPath
            End Get
        End Property

        Public Shared Function GetTemplatesFolder() As String
            Return TaskManagerBase.ColumnMappingFolderPath
        End Function

    End Class

End Namespace

Namespace ExportWizard

    Partial Friend Class ItemOptionsPage

        ' The task the page edits (its constructor keeps it), the reference templates' store, the navigator's sites.
        Private taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
        Private dataSourceHelper As AppHost.DataSourceHelper
        Private sourceWeb As SiteConnection
        Private destinationWeb As SiteConnection

        ''' <summary>The page's background layout (its designer clears it; nothing reads it).</summary>
        Friend Property BackgroundLayoutName As String

        ''' <summary>The alternate file name changed: the wizard's buttons are read again.</summary>
        Private Sub RefreshState()
            NotifyStateChanged()
        End Sub

    End Class

End Namespace

Namespace WizardViews

    ''' <summary>The macro builder under the name the item options page and the column mapping editor
    ''' (ActivityLogExport.MappingEditorForm) open it by: 017's MacroBuilderDialog (which can't be inherited; the same
    ''' constructor: banner, result, macros), with their calls.</summary>
    Public Class MacroBuilderForm
        Implements IDisposable

        Private ReadOnly dialog As Pelvera.Windows.Application.UI.MacroBuilderDialog

        Public Sub New(ByVal bannerText As String, ByVal result As String, ByVal macros As Dictionary(Of String, String))
            dialog = New Pelvera.Windows.Application.UI.MacroBuilderDialog(bannerText, result, macros)
        End Sub

        Public Property Text() As String
            Get
                Return dialog.Text
            End Get
            Set(ByVal value As String)
                dialog.Text = value
            End Set
        End Property

        Public Sub EnableFieldList(ByVal enable As Boolean)
            dialog.EnableInternalMacros(enable)
        End Sub

        Public Sub SetMacroDelimiters(ByVal openingDelimiter As String, ByVal closingDelimiter As String)
            dialog.SetFieldLabel(openingDelimiter, closingDelimiter)
        End Sub

        Public Sub SetMacroFieldParenthesis(ByVal parenthesis As Pelvera.Windows.Application.UI.MacroFieldParenthesis)
            dialog.DisplayFieldParanthesis = parenthesis
        End Sub

        Public Function ShowDialog() As System.Windows.Forms.DialogResult
            Return dialog.ShowDialog()
        End Function

        Public Function GetMacroText() As String
            Return dialog.GetMacroText()
        End Function

        ''' <summary>The builder builds a final column value, not a file name (the column editor's values).</summary>
        Public Sub SelectfinalValue(ByVal finalValue As Boolean)
            dialog.MacroOnly = False
        End Sub

        ''' <summary>The default expression shown while the result is empty.</summary>
        Public Sub ShowDefaultExpressionOnLoad(ByVal expressionType As String, ByVal expression As String)
            dialog.DefaultMacroValue = expression
        End Sub

        Public Sub SetParenthesis(ByVal parenthesis As Pelvera.Windows.Application.UI.MacroFieldParenthesis)
            dialog.SetParenthesis(parenthesis)
        End Sub

        Public Function GetSelectedMacroValues() As String
            Return dialog.Result
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            dialog.Dispose()
        End Sub

    End Class

    Partial Public Class StatusEventArgs

        Public Function GetProcessName() As String
            Return Key
        End Function

    End Class

    Partial Public Class ProgressReporter

        Public Sub StartProcess(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub ReportStatus(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

    End Class

End Namespace

Namespace AppHost

    Partial Public NotInheritable Class GridHelper

        ''' <summary>Locks the page's painting while it loads (IntPtr.Zero ends the lock).</summary>
        Public Shared Sub SetBusyWindow(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

    End Class

    Partial Public NotInheritable Class AccountSettingsStore

        Public Shared Function IsValidFileName(ByVal name As String) As Boolean
            Return TaskManagerBase.IsValidFileName(name)
        End Function

    End Class

End Namespace

' The publish wizard's navigator (App\ExportTasks\ExportTaskView) checks the destination connection on its Validate
' under this name: the site's request manager connects to the site again (False when it can't). In the global
' namespace, as the site pages' other site names (Added\ExportWizard.SourceSite.vb).
Public Module SiteRequestCheck

    <System.Runtime.CompilerServices.Extension()>
    Public Function BeginRequest(ByVal web As Pelvera.SharePoint.Remoting.SPWeb) As Boolean
        Try
            Return web.RequestManager.Connect(web.Url) IsNot Nothing
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.XPlicaLogName, ExportWizard.Strings2.BeforeDeactivateCategory, ex.Message)
            Return False
        End Try
    End Function

End Module

''' <summary>The page string table 039's item options page reads on its base (MyBase.StringResources): placeholders, each
''' its own name (the table is in no file). An extension in the global namespace, so the pages of other parts that name a
''' StringResources class of their own keep it.</summary>
Public NotInheritable Class WizardPageStrings

    Public Function GetInvalidCharacterFormat() As String
        Return NameOf(GetInvalidCharacterFormat) & " {0}"
    End Function

End Class

Public Module WizardPageStringResources

    Private ReadOnly strings As New WizardPageStrings()

    <System.Runtime.CompilerServices.Extension()>
    Public Function StringResources(ByVal page As WizardViews.WizardPageBase) As WizardPageStrings
        Return strings
    End Function

End Module

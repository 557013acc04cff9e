' The older batch page's (AdvancedSearchRuleWizard.BatchExportPage) names that no file holds: its texts (placeholders that
' return their own names), the extensions it accepts (real constants), the Add work and its page helpers.
Namespace AdvancedSearchRuleWizard

    Friend NotInheritable Class CommonLanguageConstants

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property ClearTask As String = NameOf(ClearTask)
        Friend Shared ReadOnly Property DeleteTask As String = NameOf(DeleteTask)
        Friend Shared ReadOnly Property ErrorBatchFileNotSelected As String = NameOf(ErrorBatchFileNotSelected)
        Friend Shared ReadOnly Property ErrorDestinationPath As String = NameOf(ErrorDestinationPath)
        Friend Shared ReadOnly Property ErrorDestinationPathSharePointFormat As String = NameOf(ErrorDestinationPathSharePointFormat)
        Friend Shared ReadOnly Property ErrorInformationHiddenSheet As String = NameOf(ErrorInformationHiddenSheet)
        Friend Shared ReadOnly Property ErrorListNotSelected As String = NameOf(ErrorListNotSelected)
        Friend Shared ReadOnly Property ErrorSiteURLBlank As String = NameOf(ErrorSiteURLBlank)
        Friend Shared ReadOnly Property EstablishConnectionTask As String = NameOf(EstablishConnectionTask)
        Friend Shared ReadOnly Property ExportIterTitle As String = NameOf(ExportIterTitle)
        Friend Shared ReadOnly Property NewSheetNameTitle As String = NameOf(NewSheetNameTitle)
        Friend Shared ReadOnly Property ViewContentTask As String = NameOf(ViewContentTask)

    End Class

    Friend NotInheritable Class ResourceView

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property ErrorInvalidSharePointURL As String = NameOf(ErrorInvalidSharePointURL)

    End Class

    Friend NotInheritable Class FavoritesManagerView

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property FavoriteFileNameWithConfigExtension As String = NameOf(FavoriteFileNameWithConfigExtension)

    End Class

    Friend NotInheritable Class MiscUtil

        Private Sub New()
        End Sub

        Friend Const XlsxPostFormatStr As String = ".xlsx"
        Friend Const CSVExtension As String = ".csv"

    End Class

    Partial Friend Class BatchExportPage

        Private Delegate Sub AddSourceObjectsDelegate()

        ''' <summary>The page's tool tip as its designer stores it (a resource text).</summary>
        Public Property ToolTipText As String

        Private ReadOnly Property AssemblyProductName As String
            Get
                Return ApplicationInfo.ProductName
            End Get
        End Property

        ''' <summary>The navigator reads the page's buttons again (WizardViews.WizardPageBase.UpdateNavigation).</summary>
        Private Sub RefreshNavigation()
            UpdateNavigation()
        End Sub

        ''' <summary>The error the page's error icon shows beside the control (empty when none).</summary>
        Private Function GetControlError(ByVal target As Control) As String
            Return FormViewError.GetError(target)
        End Function

        ''' <summary>
        ''' The Add work (run behind the status dialog): the typed SharePoint address goes into the task's items to export
        ''' with the destination the page resolved and the full folder structure, on the window's thread (the grid is bound
        ''' to the table).
        ''' </summary>
        Private Sub AddSourceObjects()
            If InvokeRequired Then
                Invoke(New AddSourceObjectsDelegate(AddressOf AddSourceObjects))
                Return
            End If
            Dim url As String = URLTextBox.Text.Trim()
            taskSettings.BatchItems.AddRow(url, url, resolvedDestinationPath, App.Strings.StringTable.DecodeAt48654Len42(), 0, String.Empty)
            ItemsToImportGrid.DataSource = taskSettings.BatchItems.ContentTable
        End Sub

    End Class

End Namespace

Namespace AppCore

    Partial Friend NotInheritable Class AppPaths

        ''' <summary>The older batch page's data folder (where the favorites are kept), with a trailing separator.</summary>
        Public Shared Function GetApplicationDirectory() As String
            Return ConfigHelpers.AppDataPaths.GetLocalStoragePath()
        End Function

        ''' <summary>The program's temporary folder, with a trailing separator (the batch samples are written there).</summary>
        Public Shared Function GetAppTempDirectory() As String
            Return ConfigHelpers.AppDataPaths.TempFolderPath() & IO.Path.DirectorySeparatorChar
        End Function

        Public Shared Function GetHelpDirectory() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

    End Class

    Partial Friend NotInheritable Class SheetReader

        ''' <summary>The older batch page's name for the batch file's sheet names.</summary>
        Public Shared Function FileToPagewiseReader(ByVal fileName As String) As List(Of String)
            Return GetSheetNames(fileName)
        End Function

    End Class

End Namespace

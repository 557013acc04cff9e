' The batch file page's (AdvancedSearchRuleWizard.BatchExportPage2) constants, which the first commit reads and does not
' hold: the file extensions it accepts, the path and account separators and the password box's marker (the sibling
' credential pages' literals), and its texts and log names as placeholders that return their own names.
Namespace AdvancedSearchRuleWizard

Friend NotInheritable Class Constants

    Private Sub New()
    End Sub

    Friend NotInheritable Class Common

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property ActionSelectBatchFile As String = NameOf(ActionSelectBatchFile)
        Friend Shared ReadOnly Property ActionSelectSheet As String = NameOf(ActionSelectSheet)
        Friend Const Backslash As String = "\"
        Friend Shared ReadOnly Property BatchViewCredentialInvalidEntryMessage As String = NameOf(BatchViewCredentialInvalidEntryMessage)
        Friend Shared ReadOnly Property BatchViewCredentialRequiredMessage As String = NameOf(BatchViewCredentialRequiredMessage)
        Friend Shared ReadOnly Property CSVExcelAppendingAnnotationImportMetadataFromXLorCSVFile As String = NameOf(CSVExcelAppendingAnnotationImportMetadataFromXLorCSVFile)
        Friend Const CsvExtension As String = ".csv"
        Friend Const DummyPassword As String = "********"
        Friend Const ExcelExtension As String = ".xls"
        Friend Shared ReadOnly Property MetadataItemsMessage As String = NameOf(MetadataItemsMessage)
        Friend Shared ReadOnly Property NoBatchFileSelectedMessage As String = NameOf(NoBatchFileSelectedMessage)
        Friend Shared ReadOnly Property SampleCSVFileName As String = NameOf(SampleCSVFileName)
        Friend Shared ReadOnly Property SampleCSVFileResource As String = NameOf(SampleCSVFileResource)
        Friend Shared ReadOnly Property SampleExcelFileResource As String = NameOf(SampleExcelFileResource)
        Friend Shared ReadOnly Property SampleXLSFileName As String = NameOf(SampleXLSFileName)
        Friend Shared ReadOnly Property Save As String = NameOf(Save)
        Friend Const SchemaSeparator As String = "@"
        Friend Shared ReadOnly Property SelectItemInCombo As String = NameOf(SelectItemInCombo)
        Friend Shared ReadOnly Property ShowBatchTask As String = NameOf(ShowBatchTask)
        Friend Shared ReadOnly Property ShowHiddenSheet As String = NameOf(ShowHiddenSheet)
        Friend Shared ReadOnly Property ShowHiddenSheetMessage As String = NameOf(ShowHiddenSheetMessage)
        Friend Shared ReadOnly Property StatusMessageValidateingFile As String = NameOf(StatusMessageValidateingFile)
        Friend Shared ReadOnly Property ValidationTitle As String = NameOf(ValidationTitle)
        Friend Shared ReadOnly Property View As String = NameOf(View)
        Friend Shared ReadOnly Property ViewBatchSample As String = NameOf(ViewBatchSample)
        Friend Shared ReadOnly Property VlexRoboHelpFile As String = NameOf(VlexRoboHelpFile)

    End Class

    ''' <summary>What the older batch page shows in its path boxes when nothing is exported to disk (a placeholder).</summary>
    Friend Shared ReadOnly Property DoNotExportPath As String = NameOf(DoNotExportPath)

    Friend NotInheritable Class [Module]

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property ModuleBatch As String = NameOf(ModuleBatch)
        Friend Shared ReadOnly Property SPListX_Export As String = NameOf(SPListX_Export)
        Friend Shared ReadOnly Property SelectItemInCombo As String = NameOf(SelectItemInCombo)

    End Class

End Class

''' <summary>The batch page's members that it and its designer call and no file holds.</summary>
Partial Public Class BatchExportPage2

    ''' <summary>The page's heading icon as its designer stores it (a resource text).</summary>
    Public Property HeadingIcon As String

    ''' <summary>Each edit of the page clears its error icons (as the other wizard pages' edits do).</summary>
    Private Sub CommonFields()
        ClearError()
    End Sub

    Private Shared Function GetText(ByVal control As Control) As String
        Return control.Text.Trim()
    End Function

    Private Shared Function GetApplicationTitle() As String
        Return ApplicationInfo.GetApplicationTitle()
    End Function

End Class

End Namespace

Namespace AppCore

    ''' <summary>The batch page's folders and account split (its samples' folder, the program's folder, its help).</summary>
    Partial Friend NotInheritable Class AppPaths

        ''' <summary>Where the batch file samples are written before they are opened: the program's data folder.</summary>
        Public Shared ReadOnly Property VFCurrentDirectory As String
            Get
                Return ConfigHelpers.AppDataPaths.GetDataFolder().TrimEnd(IO.Path.DirectorySeparatorChar)
            End Get
        End Property

        ''' <summary>The program's folder, which the page makes current again after its file dialog.</summary>
        Public Shared ReadOnly Property VFEnvironmentCurrentDirectoryPath As String
            Get
                Return AppDomain.CurrentDomain.BaseDirectory
            End Get
        End Property

        ''' <summary>The folder of the program's help (the program's folder).</summary>
        Public Shared ReadOnly Property RoboHelpPath As String
            Get
                Return AppDomain.CurrentDomain.BaseDirectory
            End Get
        End Property

        ''' <summary>The user and domain of a domain\user account (016 ProfileManagerBase.SplitUserAndDomain).</summary>
        Public Shared Sub DoProcessCredential(ByVal account As String, ByRef userName As String, ByRef domainName As String)
            Pelvera.DMS.ProfileManagerBase.SplitUserAndDomain(account, userName, domainName)
        End Sub

    End Class

    Partial Friend NotInheritable Class NativeMethods

        ''' <summary>Locks the window's redrawing; IntPtr.Zero releases it (the batch page's name).</summary>
        Public Shared Function LockWindowUpdate(ByVal windowHandle As IntPtr) As Boolean
            Return SetThreadExecutionState(windowHandle)
        End Function

    End Class

    ''' <summary>The sheets of a batch file: an Excel workbook's sheet names (read with the Open XML SDK), a text file's one.</summary>
    Partial Friend NotInheritable Class SheetReader

        Private Sub New()
        End Sub

        Public Shared Function GetSheetNames(ByVal fileName As String) As List(Of String)
            Dim names As New List(Of String)
            If fileName.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) Then
                Using document As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(fileName, False)
                    For Each sheet As DocumentFormat.OpenXml.Spreadsheet.Sheet In document.WorkbookPart.Workbook.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Sheet)()
                        names.Add(sheet.Name.Value)
                    Next
                End Using
            Else
                names.Add(IO.Path.GetFileNameWithoutExtension(fileName))
            End If
            Return names
        End Function

    End Class

End Namespace

Namespace ConfigHelpers

    ''' <summary>The batch page's names for the stored logon profiles (016's profile store).</summary>
    Partial Class CredentialStore

        Public Shared Function IsVPath(ByVal profileName As String) As Boolean
            Return AppEnvironment.CredentialHelper.IsProfileExists(profileName)
        End Function

        Public Shared Function CheckCredentials(ByVal profileName As String) As Net.ICredentials
            Return AppEnvironment.CredentialHelper.GetNetworkCredential(profileName)
        End Function

        Public Shared Function DoUpdateCredential(ByVal profileName As String, ByVal password As String) As Boolean
            Return AppEnvironment.CredentialHelper.UpdateProfile(profileName, password)
        End Function

        Public Shared Function DoWriteCredential(ByVal profileName As String, ByVal password As String) As Boolean
            Return AppEnvironment.CredentialHelper.AddProfile(profileName, password)
        End Function

        Public Shared Function GetCredentialTargets(ByVal sortAsListed As Boolean) As String()
            Return AppEnvironment.CredentialHelper.GetProfiles(sortAsListed)
        End Function

    End Class

    ''' <summary>The paged view's grid calls: clear the rows, lock and unlock the grid's redrawing, ready it for rows.</summary>
    Friend NotInheritable Class RedrawUtil

        Private Sub New()
        End Sub

        Public Shared Sub ClearGrid(ByVal grid As DataGridView)
            GridHelpers.ClearGridRows(grid)
        End Sub

        Public Shared Function LockWindowUpdate(ByVal windowHandle As IntPtr) As Boolean
            Return Pelvera.Windows.Application.UI.UIManagement.LockWindowUpdate(windowHandle)
        End Function

        Public Shared Sub SetDrawStatus(ByVal grid As DataGridView)
            GridHelpers.PrepareGrid(grid)
        End Sub

    End Class

    Partial Public NotInheritable Class SettingsFileStore(Of T As Class)

        ''' <summary>The paged view's name: a task's settings read back from their file.</summary>
        Public Shared Function RestoreTaskSettings(ByVal filePath As String) As T
            Return Load(filePath)
        End Function

    End Class

End Namespace

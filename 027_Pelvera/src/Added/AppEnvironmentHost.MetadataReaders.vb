' What the other version's metadata screens (ActivityExport.MetadataExportForm, SharePointConnection.MetadataBrowserForm
' and MetadataForm) call and no file holds, each joined to the built class that does that work:
' - MetadataFileReader: 020's FileInfoFetcher, the metadata file reader this version's ShowMetadataForm uses (file and
'   sheet set, checked and counted, read a page at a time, sheet names);
' - GridNativeHelper (also the re-import lists': ReimportActivityForm, ReimportContentDialog): the grid helpers of 020 (the painting lock of Pelvera.DMS.GridView – a handle locks, IntPtr.Zero
'   releases –, DocumentTools.DataGridHelper's column sizing);
' - ImportModel.ContentPageReader: 010's IReadPage (a task's content and metadata read a page at a time; its members are
'   the ones MetadataBrowserForm calls);
' - DataFilePageReaderBase: the reader MetadataForm is handed (a data file read a page at a time);
' - CredentialLookup.GetTempFolder/GetApplicationFolder.
Imports DocumentTools

Namespace AppEnvironmentHost

    Public NotInheritable Class MetadataFileReader
        Private Sub New()
        End Sub

        Public Shared Sub SetFileName(ByVal fileName As String)
            Pelvera.DocKIT.FileInfoFetcher.MetadataFile = fileName
        End Sub

        Public Shared Sub SetSheetName(ByVal sheetName As String)
            Pelvera.DocKIT.FileInfoFetcher.MetaddataSheetName = sheetName
        End Sub

        ''' <summary>Reads the file's sheet; True when it holds a table with columns.</summary>
        Public Shared Function ExtractMetadata() As Boolean
            Return Pelvera.DocKIT.FileInfoFetcher.IsValidMetadataTable()
        End Function

        Public Shared Function GetRecordCount() As Long
            Return Pelvera.DocKIT.FileInfoFetcher.TotalReordCount
        End Function

        Public Shared Function GetMetadataTable() As DataTable
            Return Pelvera.DocKIT.FileInfoFetcher.ExtractedMetadataTable()
        End Function

        Public Shared Sub ReadAsPage(ByVal startIndex As Integer, ByVal count As Integer)
            Pelvera.DocKIT.FileInfoFetcher.ReadMetadataFileAsPage(startIndex, count)
        End Sub

        Public Shared Function GetSheetNames(ByVal fileName As String) As List(Of String)
            Return Pelvera.DocKIT.FileInfoFetcher.GetSheetNames(fileName)
        End Function
    End Class

    Partial Public NotInheritable Class GridNativeHelper
        Private Sub New()
        End Sub

        ''' <summary>Locks painting of a window; IntPtr.Zero ends the lock.</summary>
        Public Shared Sub LockWindowUpdate(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub

        ''' <summary>The same painting lock, as the re-import lists name it around their filling.</summary>
        Public Shared Sub SetUpdateHandle(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub

        ''' <summary>The same painting lock, as ReimportContentDialog names it around its filling.</summary>
        Public Shared Sub SetTargetHandle(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub

        ''' <summary>Locks the grid while rows are loaded (EndItemLoading releases it).</summary>
        Public Shared Sub BeginItemLoading(ByVal grid As DataGridView)
            Pelvera.DMS.GridView.BeginUpdate(grid)
        End Sub

        Public Shared Sub EndItemLoading(ByVal grid As DataGridView)
            Pelvera.DMS.GridView.EndUpdate(grid)
        End Sub

        ''' <summary>Keeps the filled widths, widens narrow columns and unlocks painting (020's DataGridHelper).</summary>
        Public Shared Sub AutoSizeColumns(ByVal grid As DataGridView)
            DataGridHelper.AutoSizeColumns(grid)
        End Sub

        ''' <summary>The same painting lock, as the metadata viewers name it around their refresh.</summary>
        Public Shared Sub SendMessage(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub

        ''' <summary>Locks painting of the grid while it is filled (SendMessage(IntPtr.Zero) ends it).</summary>
        Public Shared Sub SuspendDrawing(ByVal grid As DataGridView)
            Pelvera.DMS.GridView.LockWindowUpdate(grid.Handle)
        End Sub

        ''' <summary>Lets the pending window messages run (the button pressed is drawn released).</summary>
        Public Shared Sub ClearUIQueue(ByVal grid As DataGridView)
            System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>Sizes the columns to fill the grid.</summary>
        Public Shared Sub FitColumnWidths(ByVal grid As DataGridView)
            DataGridHelper.FitColumns(grid)
        End Sub

        ''' <summary>Ends the edit of the current cell and sizes the columns to their content.</summary>
        Public Shared Sub WaitForAndFinalizeCellInDataGridView(ByVal grid As DataGridView)
            grid.EndEdit()
            DataGridHelper.AutoSizeColumns(grid)
        End Sub
    End Class

    ''' <summary>A data file read a page at a time (what MetadataForm is handed).</summary>
    Public MustInherit Class DataFilePageReaderBase
        Public MustOverride ReadOnly Property ContentTable As DataTable
        ''' <summary>The rows of the file, or -1 with the reason.</summary>
        Public MustOverride Function GetTotalRowCount(ByRef errorMessage As String) As Long
        Public MustOverride Sub ReadPage(ByVal startIndex As Integer, ByVal count As Integer, ByVal includeHidden As Boolean)
        Public MustOverride Sub CloseConnection()
    End Class

    Partial Public NotInheritable Class CredentialLookup
        ''' <summary>The folder for temporary files (the exported metadata files).</summary>
        Public Shared Function GetTempFolder() As String
            Return System.IO.Path.GetTempPath()
        End Function

        ''' <summary>The program's folder.</summary>
        Public Shared Function GetApplicationFolder() As String
            Return GetApplicationPath()
        End Function
    End Class

End Namespace

Namespace ImportModel

    ''' <summary>A task's content and metadata read a page at a time: 010's IReadPage.</summary>
    Public Interface ContentPageReader
        Inherits Pelvera.Dockit.Importing.Model.IReadPage
    End Interface

End Namespace

Namespace SharePointConnection

    ''' <summary>
    ''' The string lookup MetadataBrowserForm reads its captions and process names from (Utility.GetString("String_NN")):
    ''' the first commit holds neither the table nor its text. Placeholder: each key returns itself.
    ''' </summary>
    Friend NotInheritable Class Utility
        Private Sub New()
        End Sub

        Friend Shared Function GetString(ByVal key As String) As String
            Return key
        End Function
    End Class

End Namespace

Namespace SharePointConnection

    ''' <summary>MetadataForm's captions, messages and process names: the first commit holds none. Placeholders, their own names.</summary>
    Friend NotInheritable Class ResourceDictionary
        Private Sub New()
        End Sub
        Friend Const ADD_COLUMN_ERROR As String = NameOf(ADD_COLUMN_ERROR)
        Friend Const ADD_ROW_ERROR As String = NameOf(ADD_ROW_ERROR)
        Friend Const CLOSE_ERROR As String = NameOf(CLOSE_ERROR)
        Friend Const CREATE_CONNECTION_DATA As String = NameOf(CREATE_CONNECTION_DATA)
        Friend Const FETCHING_CONTENTS_MESSAGE As String = NameOf(FETCHING_CONTENTS_MESSAGE)
        Friend Const GETTING_INFORMATION_MESSAGE As String = NameOf(GETTING_INFORMATION_MESSAGE)
        Friend Const NUMBER_OF_RECORDS As String = NameOf(NUMBER_OF_RECORDS)
        Friend Const PROCESS_NAME_BACK As String = NameOf(PROCESS_NAME_BACK)
        Friend Const PROCESS_NAME_NEXT As String = NameOf(PROCESS_NAME_NEXT)
        Friend Const READING_CONTENTS_MESSAGE As String = NameOf(READING_CONTENTS_MESSAGE)
        Friend Const READ_FILE_ERROR As String = NameOf(READ_FILE_ERROR)
        Friend Const RECORDS_OUT_OF As String = NameOf(RECORDS_OUT_OF)
        Friend Const SERIAL_NO_COLUMN_HEADER As String = NameOf(SERIAL_NO_COLUMN_HEADER)
        Friend Const TitleLabel As String = NameOf(TitleLabel)
        Friend Const UPDATE_COLUMN_HEADER As String = NameOf(UPDATE_COLUMN_HEADER)
        Friend Const UPDATE_CONNECTION_DATA As String = NameOf(UPDATE_CONNECTION_DATA)
    End Class

End Namespace

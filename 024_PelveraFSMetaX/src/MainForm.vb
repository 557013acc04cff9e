' Declares the main form's controls, its private working state and a table of file extension
' constants, with Dispose as the only behaviour. Each control field is declared WithEvents, so
' Handles clauses can attach event handlers to it. Every field starts as Nothing until something
' assigns it. Dispose releases the form's component container and then hands the rest of the
' cleanup to the base Form.
Imports Pelvera.Windows.Application.UI

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents means that assigning a new control to any of these fields moves every
    ''' Handles-bound handler to the new instance. Setting a field to Nothing detaches those
    ''' handlers. Friend access lets other code in the same assembly reach the controls directly.
    ''' </summary>
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents MetadataFileFormatLabel As System.Windows.Forms.Label
    Friend WithEvents MetadataFileFormatCombobox As System.Windows.Forms.ComboBox
    Friend WithEvents SheetNameLabel As System.Windows.Forms.Label
    Friend WithEvents SheetNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MetadataFileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MetadataFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents RemoveAllButton As System.Windows.Forms.Button
    Friend WithEvents MetadataFolderPathLabel As System.Windows.Forms.Label
    Friend WithEvents MetadataFolderPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents DetailsListView As System.Windows.Forms.ListView
    Friend WithEvents FileTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FileTypeLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FolderNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderNameLabel As System.Windows.Forms.Label
    Friend WithEvents ExportListView As System.Windows.Forms.ListView
    Friend WithEvents MoveRightButton As System.Windows.Forms.Button
    Friend WithEvents MoveLeftButton As System.Windows.Forms.Button
    Friend WithEvents CustomPropertyNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AddCustomPropertyButton As System.Windows.Forms.Button
    Friend WithEvents MoveUpButton As System.Windows.Forms.Button
    Friend WithEvents MoveDownButton As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents StandardMenuBar As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveCustomPropertyButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label

    ''' <summary>
    ''' This field is typed as the ICollection interface, so any collection of strings can be
    ''' assigned to it. It stays Nothing until something assigns it, so code that reads it must
    ''' allow for that.
    ''' </summary>
    Private _excludedNames As ICollection(Of String)

    ''' <summary>
    ''' The string is written as readable text: the symbols are separated by spaces and it ends with
    ''' the words "and space". It therefore reads as a message listing the characters, not as a
    ''' compact set of characters to check one by one.
    ''' </summary>
    Private Const _invalidNameCharacters As String = "` ~ ! @ # $ % ^ & * ( ) - + = | \ [ { } ] ' : ; ? / > < . , "" and space"
    Private IncludeSubFolders As Boolean
    Private _currentFolderPath As String
    Private OutputPath As String
    ''' <summary>
    ''' This index is held as a String, unlike _detailIndex below, which is an Integer. Any numeric
    ''' use of it needs a conversion first.
    ''' </summary>
    Private _currentIndex As String
    Private ExportFileName As String
    Private ExportFormat As String
    ''' <summary>
    ''' Holds the fixed category text "General" as a constant, so every use of it shares the same
    ''' value.
    ''' </summary>
    Private Const _defaultCategory As String = "General"
    ''' <summary>
    ''' The value 47 matches the number of extension constants below and the number of FileTypeItems
    ''' arrays, each of which also comes to 47.
    ''' </summary>
    Private Const MaxItemCount As Integer = 47
    Private IsRunning As Boolean
    Private CancelConfirmed As Boolean
    Private _sheetName As String
    Private FileExtension2 As String
    Private FileBaseName As String
    Private _customPropertyName As String
    Private SourceFolder As String
    Private _headerLine As String
    Private _detailIndex As Integer

    ''' <summary>
    ''' Each extension is lowercase and begins with its dot, in the same form as the extension part
    ''' of a file path. Both ".tiff" and ".tif" appear as separate entries, so each spelling counts
    ''' on its own.
    ''' </summary>
    Private Const BmpExtension As String = ".bmp"
    Private Const JpgExtension As String = ".jpg"
    Private Const TiffExtension As String = ".tiff"
    Private Const TifExtension As String = ".tif"
    Private Const PngExtension As String = ".png"
    Private Const GifExtension As String = ".gif"
    Private Const IcoExtension As String = ".ico"
    Private Const PpsExtension As String = ".pps"
    Private Const EmfExtension As String = ".emf"
    Private Const WmfExtension As String = ".wmf"
    Private Const WmaExtension As String = ".wma"
    Private Const WmvExtension As String = ".wmv"
    Private Const PdfExtension As String = ".pdf"
    Private Const DocxExtension As String = ".docx"
    Private Const PptxExtension As String = ".pptx"
    Private Const XlsxExtension As String = ".xlsx"
    Private Const PotxExtension As String = ".potx"
    Private Const DotxExtension As String = ".dotx"
    Private Const PpsxExtension As String = ".ppsx"
    Private Const XltxExtension As String = ".xltx"
    Private Const DotmExtension As String = ".dotm"
    Private Const DocmExtension As String = ".docm"
    Private Const XlsbExtension As String = ".xlsb"
    Private Const XlsmExtension As String = ".xlsm"
    Private Const XltmExtension As String = ".xltm"
    Private Const DocExtension As String = ".doc"
    Private Const PptExtension As String = ".ppt"
    Private Const XlsExtension As String = ".xls"
    Private Const EmlExtension As String = ".eml"
    Private Const MsgExtension As String = ".msg"
    Private Const OftExtension As String = ".oft"
    Private Const Mp3Extension As String = ".mp3"
    Private Const PsdExtension As String = ".psd"
    Private Const AiExtension As String = ".ai"
    Private Const PotExtension As String = ".pot"
    Private Const DotExtension As String = ".dot"
    Private Const UrlExtension As String = ".url"
    Private Const MhtExtension As String = ".mht"
    Private Const ZipExtension As String = ".zip"
    Private Const XpsExtension As String = ".xps"
    Private Const OdgExtension As String = ".odg"
    Private Const OdtExtension As String = ".odt"
    Private Const OdpExtension As String = ".odp"
    Private Const OdsExtension As String = ".ods"
    Private Const OttExtension As String = ".ott"
    Private Const VsdExtension As String = ".vsd"
    Private Const FennodexExtension As String = ".fennodex"

    ''' <summary>
    ''' There are 47 separately named arrays, 01 through 47, one per slot. Each starts as Nothing
    ''' until an array is assigned to it.
    ''' </summary>
    Private FileTypeItems01 As ListViewItem()
    Private FileTypeItems02 As ListViewItem()
    Private FileTypeItems03 As ListViewItem()
    Private FileTypeItems04 As ListViewItem()
    Private FileTypeItems05 As ListViewItem()
    Private FileTypeItems06 As ListViewItem()
    Private FileTypeItems07 As ListViewItem()
    Private FileTypeItems08 As ListViewItem()
    Private FileTypeItems09 As ListViewItem()
    Private FileTypeItems10 As ListViewItem()
    Private FileTypeItems11 As ListViewItem()
    Private FileTypeItems12 As ListViewItem()
    Private FileTypeItems13 As ListViewItem()
    Private FileTypeItems14 As ListViewItem()
    Private FileTypeItems15 As ListViewItem()
    Private FileTypeItems16 As ListViewItem()
    Private FileTypeItems17 As ListViewItem()
    Private FileTypeItems18 As ListViewItem()
    Private FileTypeItems19 As ListViewItem()
    Private FileTypeItems20 As ListViewItem()
    Private FileTypeItems21 As ListViewItem()
    Private FileTypeItems22 As ListViewItem()
    Private FileTypeItems23 As ListViewItem()
    Private FileTypeItems24 As ListViewItem()
    Private FileTypeItems25 As ListViewItem()
    Private FileTypeItems26 As ListViewItem()
    Private FileTypeItems27 As ListViewItem()
    Private FileTypeItems28 As ListViewItem()
    Private FileTypeItems29 As ListViewItem()
    Private FileTypeItems30 As ListViewItem()
    Private FileTypeItems31 As ListViewItem()
    Private FileTypeItems32 As ListViewItem()
    Private FileTypeItems33 As ListViewItem()
    Private FileTypeItems34 As ListViewItem()
    Private FileTypeItems35 As ListViewItem()
    Private FileTypeItems36 As ListViewItem()
    Private FileTypeItems37 As ListViewItem()
    Private FileTypeItems38 As ListViewItem()
    Private FileTypeItems39 As ListViewItem()
    Private FileTypeItems40 As ListViewItem()
    Private FileTypeItems41 As ListViewItem()
    Private FileTypeItems42 As ListViewItem()
    Private FileTypeItems43 As ListViewItem()
    Private FileTypeItems44 As ListViewItem()
    Private FileTypeItems45 As ListViewItem()
    Private FileTypeItems46 As ListViewItem()
    Private FileTypeItems47 As ListViewItem()
    ''' <summary>
    ''' Holds a single item's text as a String, kept apart from the controls themselves.
    ''' </summary>
    Private _editingItemText As String

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method and treat it as non-user code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' A disposing value of True means cleanup was asked for explicitly, so managed objects can
        ' still be released. The Nothing check skips the release when no container was ever
        ' created, which avoids a NullReferenceException.
        If disposing AndAlso Not _components Is Nothing Then
            _components.Dispose()
        End If

        ' The base call sits outside the If so that it runs on both the True and False paths. This
        ' lets Form release its window handle and its child controls every time.
        MyBase.Dispose(disposing)
    End Sub

End Class

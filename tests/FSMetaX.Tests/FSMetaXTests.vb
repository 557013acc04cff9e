Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports System.Windows.Forms
Imports Pelvera.FSMetaX
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging
Imports Xunit
Imports DocStrings = App.Documents.StringTable
Imports EngineStrings = App.StringTable

' MetadataHandler and the error log are process-wide state, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FSMetaXTests
    Implements IDisposable

    Private ReadOnly _folder As String

    ''' <summary>
    ''' Does what the program's start does before the licence check: product names and the
    ''' product error log. Every test begins behind the check.
    ''' </summary>
    Public Sub New()
        _folder = Path.Combine(Path.GetTempPath(), "fsmetax-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
        Product.InitializeProductInfo()
        Assert.True(New TaskManagerBase().InitializeProductErrorLogWriter())
        MetadataHandler._specificProperties = Nothing
        MetadataHandler._inputProperties = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Try
            Directory.Delete(_folder, True)
        Catch ex As IOException
        End Try
    End Sub

#Region " Sample files "

    Private Shared ReadOnly DataFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data")

    ''' <summary>
    ''' A Word document with a title in its core properties.
    ''' </summary>
    Private Shared Sub WriteWordDocument(ByVal fileName As String)
        Using document As WordprocessingDocument = WordprocessingDocument.Create(fileName, WordprocessingDocumentType.Document)
            document.AddMainDocumentPart().Document = New Wordprocessing.Document(New Wordprocessing.Body())
            document.PackageProperties.Title = "Letter"
        End Using
    End Sub

    ''' <summary>
    ''' An Excel workbook with one empty sheet list.
    ''' </summary>
    Private Shared Sub WriteWorkbook(ByVal fileName As String)
        Using document As SpreadsheetDocument = SpreadsheetDocument.Create(fileName, SpreadsheetDocumentType.Workbook)
            document.AddWorkbookPart().Workbook = New Spreadsheet.Workbook(New Spreadsheet.Sheets())
            document.PackageProperties.Title = "Budget"
        End Using
    End Sub

    Private Shared Sub WriteImage(ByVal fileName As String, ByVal width As Integer, ByVal height As Integer)
        Using picture As New Bitmap(width, height)
            picture.Save(fileName, ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' A folder as a user picks it: Word, Excel, PDF, image and text files and a sub-folder.
    ''' </summary>
    Private Function MakeSourceFolder() As String
        Dim source As String = Path.Combine(_folder, "source")
        Directory.CreateDirectory(Path.Combine(source, "sub"))
        WriteWordDocument(Path.Combine(source, "letter.docx"))
        WriteWorkbook(Path.Combine(source, "budget.xlsx"))
        File.Copy(Path.Combine(DataFolder, "report.pdf"), Path.Combine(source, "report.pdf"))
        WriteImage(Path.Combine(source, "photo.png"), 40, 30)
        File.WriteAllText(Path.Combine(source, "notes.txt"), "notes")
        File.WriteAllText(Path.Combine(source, "sub", "inner.txt"), "inner")
        Return source
    End Function

#End Region

#Region " Message boxes "

    ''' <summary>
    ''' Closes each message box the form shows while an action runs and keeps its text, as a
    ''' user who reads the message and presses its close button.
    ''' </summary>
    Private Shared Function CloseMessageBoxesDuring(ByVal action As Action) As List(Of String)
        Dim shown As New List(Of String)
        Using timer As New Timer()
            timer.Interval = 100
            AddHandler timer.Tick, Sub()
                                       For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If open.GetType().Name.Contains("MessageBox") Then
                                               ' Mono's message box keeps its text in a field; its controls hold the buttons.
                                               Dim textField As Reflection.FieldInfo = open.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                                               shown.Add(If(textField Is Nothing, open.Text, CStr(textField.GetValue(open))))
                                               open.Close()
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            action()
            timer.Stop()
        End Using
        Return shown
    End Function

    Private Shared Function ShowMainForm() As MainForm
        Dim form As New MainForm()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

#End Region

#Region " Job 1: start "

    <Fact>
    Public Sub LicenceCheckRefusesWithoutALicence()
        Assert.False(Common.EvalChecker.CheckEval())
        Assert.Equal(Product.EvalTypeEnum.Expired, Product.EvalType)
    End Sub

    <Fact>
    Public Sub MainFormOpensWithItsListsAndFolderGrid()
        Dim form As MainForm = ShowMainForm()
        Try
            Assert.True(form.Visible)
            Assert.Equal(Product.FullName, form.Text)
            Assert.Equal(3, form.MetadataFileFormatCombobox.Items.Count)
            Assert.Equal(2, form.FoldersDataGridView.ColumnCount)
            Assert.True(form.DetailsListView.Groups.Count > 0)
        Finally
            form.Dispose()
        End Try
    End Sub

#End Region

#Region " Jobs 2 and 4: metadata file of a folder, custom properties "

    ''' <summary>
    ''' Picks the folder (with its sub-folders), adds a property, names the metadata file and
    ''' presses Generate, closing the messages the form shows. The folder is handed on as the
    ''' Browse button hands on the folder its dialog returns (the text box takes Windows paths
    ''' only).
    ''' </summary>
    Private Function GenerateMetadataFile(ByVal form As MainForm, ByVal source As String, ByVal propertyName As String) As String
        GetType(MainForm).GetMethod("AddFolder", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, New Object() {source})
        form.FoldersDataGridView.Rows(0).Cells(1).Value = EngineStrings.IncludeSubFoldersOption()
        form.CustomPropertyNameTextBox.Text = propertyName
        form.AddCustomPropertyButton.PerformClick()
        Dim output As String = Path.Combine(_folder, "out")
        form.MetadataFolderPathTextBox.Text = output
        form.MetadataFileNameTextBox.Text = "metadata"
        form.MetadataFileFormatCombobox.SelectedIndex = 0
        _messages = CloseMessageBoxesDuring(Sub() form.GenerateButton.PerformClick())
        Return output
    End Function

    Private _messages As List(Of String)

    <Fact>
    Public Sub GenerateWritesOneLinePerFileOfTheFolderAndItsSubFolder()
        Dim source As String = MakeSourceFolder()
        Dim form As MainForm = ShowMainForm()
        Try
            Dim output As String = GenerateMetadataFile(form, source, "ProjectCode")
            Dim metadataFile As String = Directory.GetFiles(output).Single(Function(f) Path.GetFileName(f).StartsWith("metadata"))
            Dim lines As String() = File.ReadAllLines(metadataFile)
            Assert.Contains("ProjectCode", lines(0))
            For Each name As String In New String() {"letter.docx", "budget.xlsx", "report.pdf", "photo.png", "notes.txt", Path.Combine("sub", "inner.txt")}
                Assert.Single(lines, Function(l) l.Contains(Path.Combine(source, name)))
            Next
            ' The closing prompt names the file that was written, and a second run into the same
            ' file asks before overwriting it.
            Assert.Contains(metadataFile, _messages.Last())
            Dim again As List(Of String) = CloseMessageBoxesDuring(Sub() form.GenerateButton.PerformClick())
            Assert.Equal("OverwriteExistinMetadataFileWarningText", again.First())
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub GenerateWritesOnlyTheFilesOfTheChosenFileType()
        Dim source As String = MakeSourceFolder()
        Dim form As MainForm = ShowMainForm()
        Try
            ' A Word property chosen for the metadata file sits under its file type's group.
            Dim wordGroup As New ListViewGroup(".docx", ".docx")
            form.DetailsListView.Groups.Add(wordGroup)
            form.DetailsListView.Items.Add(New ListViewItem("Title", 3, wordGroup))
            Dim output As String = GenerateMetadataFile(form, source, "ProjectCode")
            Dim metadataFile As String = Directory.GetFiles(output).Single(Function(f) Path.GetFileName(f).StartsWith("metadata"))
            Dim lines As String() = File.ReadAllLines(metadataFile)
            Assert.Single(lines, Function(l) l.Contains(Path.Combine(source, "letter.docx")))
            Assert.DoesNotContain(lines, Function(l) l.Contains(Path.Combine(source, "budget.xlsx")) OrElse l.Contains(Path.Combine(source, "notes.txt")))
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub FolderScanProgressDoesNotFallBackInTheNextSubFolder()
        Dim source As String = Path.Combine(_folder, "scan")
        For Each name As String In New String() {Path.Combine("a", "1.txt"), Path.Combine("a", "2.log"), Path.Combine("b", "3.txt"), Path.Combine("b", "4.log")}
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(source, name)))
            File.WriteAllText(Path.Combine(source, name), name)
        Next
        Dim form As MainForm = ShowMainForm()
        Try
            form.FileTypeComboBox.DataSource = New List(Of String) From {".txt", ".log"}
            Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
            GetType(MainForm).GetField("SourceFolder", flags).SetValue(form, source)
            Dim updater As Object = GetType(MainForm).GetProperty("processStatusUpdater", flags).GetValue(form)
            Dim percentages As New List(Of Integer)
            AddHandler DirectCast(updater.GetType().GetField("eventSource", flags).GetValue(updater), Pelvera.Windows.Application.UI.IProcessStatusUpdatable).ProcessStatusUpdate, Sub(sender, e) percentages.Add(e.PercentageCompleted)
            GetType(MainForm).GetMethod("ProcessDirectory", flags, Nothing, New Type() {GetType(String), GetType(Double), GetType(Boolean)}, Nothing).Invoke(form, New Object() {source, 1.0, True})
            ' Each sub-folder is half of the run and each of its files a quarter.
            Assert.Equal(New Integer() {25, 50, 75, 100}, percentages.ToArray())
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub CustomPropertyDialogAddsNamesAndRefusesAnEmptyOne()
        Dim dialog As New CustomPropertyDialog()
        dialog.Show()
        Try
            dialog.CustomPropertyNameTextBox.Text = "ProjectCode"
            dialog.Addbutton.PerformClick()
            dialog.CustomPropertyNameTextBox.Text = "   "
            Dim messages As List(Of String) = CloseMessageBoxesDuring(Sub() dialog.Addbutton.PerformClick())
            Assert.Equal(Pelvera.FSMetaX.My.Resources.CUSTOMPROPNULL, messages.Single())
            Assert.Equal(1, dialog.CustomPropertyListbox.Items.Count)
            dialog.Close()
            Assert.Equal(New String() {"ProjectCode"}, MetadataHandler._inputProperties)
        Finally
            dialog.Dispose()
        End Try
    End Sub

#End Region

#Region " Job 3: Excel metadata file "

    <Fact>
    Public Sub GenerateRefusesASheetNameTheWorkbookAlreadyHolds()
        Dim source As String = MakeSourceFolder()
        Dim output As String = Path.Combine(_folder, "out")
        Directory.CreateDirectory(output)
        Dim table As New DataTable()
        table.Columns.Add("Name")
        ' The metadata file's name and format are joined as the form writes them.
        Dim workbook As String = "metadata" & Pelvera.FSMetaX.My.Resources._fstExtn & "xlsx"
        OpenXmlManager.Write(Path.Combine(output, workbook), "Files", table)
        Dim form As MainForm = ShowMainForm()
        Try
            GetType(MainForm).GetMethod("AddFolder", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, New Object() {source})
            form.MetadataFolderPathTextBox.Text = output
            form.MetadataFileNameTextBox.Text = workbook
            form.SheetNameTextBox.Text = "Files"
            Dim messages As List(Of String) = CloseMessageBoxesDuring(Sub() form.GenerateButton.PerformClick())
            Assert.Single(messages)
            Assert.Contains("Files", messages(0))
            Assert.Equal(New String() {workbook}, Directory.GetFiles(output).Select(Function(f) Path.GetFileName(f)).ToArray())
        Finally
            form.Dispose()
        End Try
    End Sub

#End Region

#Region " Job 5: summary and advanced properties through the readers behind FSFile "

    <Fact>
    Public Sub PdfPropertiesAreReadFromTheFile()
        Dim reader As New App.Documents.FilePropertyReader()
        Dim pdf As String = Path.Combine(DataFolder, "report.pdf")
        Dim special As IDictionary(Of String, Object) = reader.GetSpecialPropertiesInfo(pdf)
        Assert.Equal(2, special(DocStrings.Ϋ()))
        Assert.Equal("Ann Smith", special(DocStrings.LookupText366()))
        Assert.Equal("Quarterly report", special(DocStrings.LookupText372()))
        Assert.Equal("Test \", special(DocStrings.LookupText374()))
        Assert.Equal("1.4", special(DocStrings.LookupText373()))
        Assert.Equal(842, special(DocStrings.LookupText375()))
        Assert.Equal("OneColumn", special(DocStrings.LookupText376()))
        Assert.Equal("UseOutlines", special(DocStrings.LookupText377()))
        Assert.Equal("Portrait", special(DocStrings.LookupText378()))
        Assert.StartsWith("ABCDEF+Helvetica,Bold", CStr(special(DocStrings.LookupText381())))
        reader.close()
    End Sub

    <Fact>
    Public Sub PdfWithCompressedOrDamagedCrossReferencesIsRead()
        Dim reader As New App.Documents.FilePropertyReader()
        Dim compressed As IDictionary(Of String, Object) = reader.GetSpecialPropertiesInfo(Path.Combine(DataFolder, "compressed.pdf"))
        Assert.Equal(1, compressed(DocStrings.Ϋ()))
        Assert.Equal("Bo Lee", compressed(DocStrings.LookupText366()))
        Assert.Equal(612, compressed(DocStrings.LookupText375()))
        Assert.Equal("Landscape", compressed(DocStrings.LookupText378()))
        Dim damaged As String = Path.Combine(_folder, "damaged.pdf")
        Dim bytes As Byte() = File.ReadAllBytes(Path.Combine(DataFolder, "report.pdf"))
        Dim text As String = System.Text.Encoding.GetEncoding(28591).GetString(bytes)
        Dim startxref As Integer = text.LastIndexOf("startxref")
        File.WriteAllBytes(damaged, System.Text.Encoding.GetEncoding(28591).GetBytes(text.Substring(0, startxref) & "startxref" & vbLf & "5" & vbLf & "%%EOF" & vbLf))
        Dim repaired As IDictionary(Of String, Object) = reader.GetSpecialPropertiesInfo(damaged)
        Assert.Equal(2, repaired(DocStrings.Ϋ()))
        Assert.Equal("Quarterly report", repaired(DocStrings.LookupText372()))
        reader.close()
    End Sub

    <Fact>
    Public Sub ImagePropertiesAreReadFromTheFile()
        Dim image As String = Path.Combine(_folder, "photo.png")
        WriteImage(image, 40, 30)
        Dim reader As New App.Documents.FilePropertyReader()
        Dim special As IDictionary(Of String, Object) = reader.GetSpecialPropertiesInfo(image)
        Assert.Equal(40, special(DocStrings.LookupText526()))
        Assert.Equal(30, special(DocStrings.LookupText461()))
        Assert.NotNull(reader.GetSummaryProperties(image))
        reader.close()
    End Sub

    <Fact>
    Public Sub PhotoWithTheJpegExtensionIsReadAsAnImage()
        Dim photo As String = Path.Combine(_folder, "photo.jpeg")
        Using picture As New Bitmap(40, 30)
            picture.Save(photo, ImageFormat.Jpeg)
        End Using
        Dim reader As New App.Documents.FilePropertyReader()
        Dim special As IDictionary(Of String, Object) = reader.GetSpecialPropertiesInfo(photo)
        Assert.NotNull(special)
        Assert.Equal(40, special(DocStrings.LookupText526()))
        reader.close()
    End Sub

    <Fact>
    Public Sub ShortcutWithoutAFinalLineBreakIsRead()
        Dim shortcut As String = Path.Combine(_folder, "site.url")
        File.WriteAllText(shortcut, DocStrings.LookupText698() & vbCrLf & "URL=http://example.com/")
        Dim reader As New App.Documents.FilePropertyReader()
        Dim special As IDictionary(Of String, Object) = reader.GetSpecialPropertiesInfo(shortcut)
        Assert.NotNull(special)
        Assert.True(special.ContainsKey(DocStrings.LookupText312()))
        reader.close()
    End Sub

    ''' <summary>
    ''' A package whose core properties entry (the reader's entry and element names) holds the
    ''' given elements.
    ''' </summary>
    Private Shared Sub WritePackage(ByVal fileName As String, ByVal coreElements As String)
        Using archive As New IO.Compression.ZipArchive(File.Create(fileName), IO.Compression.ZipArchiveMode.Create)
            Using writer As New StreamWriter(archive.CreateEntry(DocStrings.LookupText030()).Open())
                writer.Write("<core>" & coreElements & "</core>")
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SecondDocumentWithoutATitleDoesNotReportTheFirstOnesTitle()
        Dim first As String = Path.Combine(_folder, "first.docx")
        WritePackage(first, "<" & DocStrings.LookupText005() & ">Letter</" & DocStrings.LookupText005() & ">")
        Dim second As String = Path.Combine(_folder, "second.docx")
        WritePackage(second, "<" & DocStrings.LookupText007() & ">Ann</" & DocStrings.LookupText007() & ">")
        Dim reader As New App.Documents.FilePropertyReader()
        Assert.Equal("Letter", reader.GetSummaryProperties(first).Title)
        Dim summary As Global.FileSystem.IFSSummaryProperties = reader.GetSummaryProperties(second)
        Assert.Equal("Ann", summary.Author)
        Assert.True(String.IsNullOrEmpty(summary.Title))
        reader.close()
    End Sub

    <Fact>
    Public Sub OfficeAndMailFilesAreReadWithoutFailing()
        Dim docx As String = Path.Combine(_folder, "letter.docx")
        WriteWordDocument(docx)
        Dim eml As String = Path.Combine(_folder, "mail.eml")
        File.WriteAllText(eml, "From: Ann <ann@example.com>" & vbCrLf & "Subject: Hello" & vbCrLf & vbCrLf & "Body" & vbCrLf)
        Dim msg As String = Path.Combine(_folder, "mail.msg")
        Using storage As OpenMcdf.RootStorage = OpenMcdf.RootStorage.Create(msg)
            Using stream As OpenMcdf.CfbStream = storage.CreateStream("__substg1.0_0037001F")
                Dim subject As Byte() = System.Text.Encoding.Unicode.GetBytes("Hello")
                stream.Write(subject, 0, subject.Length)
            End Using
        End Using
        Dim reader As New App.Documents.FilePropertyReader()
        Assert.NotNull(reader.GetSummaryProperties(docx))
        Assert.NotNull(reader.GetAdvancedSummaryProperties(docx))
        Assert.True(reader.GetSpecialPropertiesInfo(eml).ContainsKey(DocStrings.LookupText339()))
        Assert.True(reader.GetSpecialPropertiesInfo(msg).ContainsKey(DocStrings.LookupText339()))
        reader.close()
    End Sub

    <Fact>
    Public Sub MailSubjectWithAnAccentedLetterIsRead()
        Dim eml As String = Path.Combine(_folder, "accented.eml")
        File.WriteAllText(eml, DocStrings.LookupText678() & ": Café " & DocStrings.LookupText620() & vbCrLf & vbCrLf & "Body" & vbCrLf)
        Dim reader As New App.Documents.FilePropertyReader()
        Assert.Contains("Café", CStr(reader.GetSpecialPropertiesInfo(eml)(DocStrings.LookupText339())))
        reader.close()
    End Sub

    <Fact>
    Public Sub Mp3TagTitleWithAnAccentedLetterIsRead()
        Dim mp3 As String = Path.Combine(_folder, "song.mp3")
        Dim tag As String = "TAG" & "Café".PadRight(30, ChrW(0)) & "Ann".PadRight(30, ChrW(0)) & New String(ChrW(0), 30) &
            "2020" & New String(ChrW(0), 28) & ChrW(0) & ChrW(1) & ChrW(0)
        File.WriteAllBytes(mp3, New Byte(199) {}.Concat(System.Text.Encoding.GetEncoding(28591).GetBytes(tag)).ToArray())
        Dim reader As New App.Documents.FilePropertyReader()
        Dim summary As FileSystem.IFSSummaryProperties = reader.GetSummaryProperties(mp3)
        Assert.Equal("Café", summary.Title)
        Assert.Equal("Ann", summary.Author)
        reader.close()
    End Sub

    <Fact>
    Public Sub Mp3WithoutATagHasNoTitle()
        Dim mp3 As String = Path.Combine(_folder, "untagged.mp3")
        File.WriteAllBytes(mp3, Enumerable.Repeat(CByte(&H55), 300).ToArray())
        Dim reader As New App.Documents.FilePropertyReader()
        Assert.Equal("", reader.GetSummaryProperties(mp3).Title)
        reader.close()
    End Sub

    <Fact>
    Public Sub WmaTitleWithHangulLettersIsRead()
        Dim wma As String = Path.Combine(_folder, "song.wma")
        Dim title As Byte() = System.Text.Encoding.Unicode.GetBytes("한국" & ChrW(0))
        Using writer As New BinaryWriter(File.Create(wma))
            writer.Write(New Guid("75B22630-668E-11CF-A6D9-00AA0062CE6C").ToByteArray())
            writer.Write(CLng(30 + 34 + title.Length))
            writer.Write(1)
            writer.Write(New Byte(1) {})
            writer.Write(New Guid("75B22633-668E-11CF-A6D9-00AA0062CE6C").ToByteArray())
            writer.Write(CLng(34 + title.Length))
            writer.Write(CShort(title.Length))
            writer.Write(New Byte(7) {})
            writer.Write(title)
        End Using
        Dim reader As New App.Documents.FilePropertyReader()
        Assert.Equal("한국", reader.GetSummaryProperties(wma).Title)
        reader.close()
    End Sub

#End Region

End Class

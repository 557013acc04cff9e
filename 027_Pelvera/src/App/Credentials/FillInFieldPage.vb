' A wizard page where the user picks a data source file for the fill-in field the wizard has
' selected, and a sheet or list name when the file is a spreadsheet, then checks the source by
' loading its data. UpdateView copies the field's settings into the controls. Update writes them
' back to either the field's ffName or its DefaultSource, chosen by comparing _NameByUser with
' FFNotDefine. DoesPageContainValidData blocks the page while the path is empty or the last load
' left the Clear or Edit Template buttons disabled. Loads start through LoadTask.Start;
' LoadTask_Completed acts only on the AboutToFillValues command and passes results back to the
' form through Invoke. The _isFromDBPrevVal flag mutes two change handlers while code sets their
' controls, and the export menu items copy embedded resources into a time-named temp folder and
' open them.
Imports System.IO
Imports App.Wizard

Namespace App.Credentials
Friend Class FillInFieldPage

    ''' <summary>
    ''' Matches ShowFieldError's signature so the background load handler can pass it to Invoke with
    ''' its two arguments in an object array.
    ''' </summary>
    Private Delegate Sub ShowErrorDelegate(ByVal control As Control, ByVal message As String)

#Region "Class Variables"
    ''' <summary>
    ''' The field being edited, fetched from the wizard at the start of UpdateView; every other
    ''' method reads it, so they expect UpdateView to have run first.
    ''' </summary>
    Private currentFillinFiels As ApplicationHost.Document
    Public Property DisplayText() As String
        Get
            Return _displayText
        End Get
        Set(ByVal value As String)
            _displayText = value
        End Set
    End Property
    Private _displayText As String
    Private ErrorHeader As Boolean = False
    ''' <summary>
    ''' The second argument of Start is a command string; LoadTask_Completed does work only for
    ''' AboutToFillValues, so starts with other commands load nothing there.
    ''' </summary>
    Private WithEvents LoadTask As New WizardViews.BackgroundTask(False)
    ''' <summary>
    ''' Result of the latest LoadData call made by LoadTask_Completed; it drives the Design and Edit
    ''' Template buttons and is reset to False before each load.
    ''' </summary>
    Private isTestConnection As Boolean = False
    ''' <summary>
    ''' Starts at 0 and is passed both to LoadData in EditTemplateButton_Click and to the preview
    ''' dialog's KeyId.
    ''' </summary>
    Private _keyID As Int64 = 0
    ''' <summary>
    ''' Column names of the last data that loaded successfully; cleared at the start of every
    ''' AboutToFillValues load.
    ''' </summary>
    Private _fillInDBColNames As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Guard flag: while True, UseDefaultCheck_CheckedChanged and ValueBox_SelectedIndexChanged
    ''' return without acting, so code can set those controls without starting loads or clearing the
    ''' source.
    ''' </summary>
    Private _isFromDBPrevVal As Boolean = False
    ''' <summary>
    ''' Compared with FFNotDefine throughout: when it differs, the page edits the field's own ffName
    ''' source; when it equals, the page edits DefaultSource.
    ''' </summary>
    Private _NameByUser As String
    Private _selectedValue As String

#End Region

#Region "Form Methods"

    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        ' Painting is suspended on this window while the controls are filled, then released by
        ' passing IntPtr.Zero.
        ApplicationHost.GridPaintSuspender.LockWindow(Me.Handle)
        currentFillinFiels = CType(Me.Wizard, SourceModels.FillInWizard).SelectedFillInfield
        ' ShowValues maps inversely to AllowEmptyCheck, and Update writes back Not Checked, so
        ' opening and saving the page keeps the value unchanged.
        If currentFillinFiels.Options.ShowValues Then
            AllowEmptyCheck.Checked = False
        Else
            AllowEmptyCheck.Checked = True
        End If

        If _NameByUser <> Strings2.FFNotDefine Then
            ' Only CSVWriterDATAFile documents show the option panel with the use-default choice;
            ' every other type hides it and shows the field's own file name.
            If CType(currentFillinFiels, ApplicationHost.DocumentWithMacro).DocumentType = Strings2.CSVWriterDATAFile Then
                ' The cases are tried in order: no own file with a macro name, no own file from a
                ' DB without a macro, own file from a DB with a macro, own file bound to a list
                ' with a macro, then the rest. VB's And evaluates every operand, not just until
                ' the first False.
                If String.IsNullOrEmpty(currentFillinFiels.ffName.CSVFileName) And Not (CType(currentFillinFiels, ApplicationHost.DocumentWithMacro).MacroName = "") Then
                    OptionPanel.Visible = True
                    UseDefaultCheck.Checked = False
                    SourcePathBox.Text = currentFillinFiels.ffName.CSVFileName
                ElseIf String.IsNullOrEmpty(currentFillinFiels.ffName.CSVFileName) And currentFillinFiels.IsFromDB And String.IsNullOrEmpty(CType(currentFillinFiels, ApplicationHost.DocumentWithMacro).MacroName) Then
                    OptionPanel.Visible = True
                    SourcePathBox.ForeColor = Color.Gray
                    BrowseButton.Focus()
                    UseDefaultCheck.Checked = True
                    SourcePathBox.Text = currentFillinFiels.DefaultSource.CSVFileName
                ElseIf Not (currentFillinFiels.ffName.CSVFileName = "") And currentFillinFiels.IsFromDB And Not (CType(currentFillinFiels, ApplicationHost.DocumentWithMacro).MacroName = "") Then
                    OptionPanel.Visible = True
                    ' Gray text marks a path equal to the default source. Example: default a.csv
                    ' and own a.csv gives checked and gray; own b.csv gives unchecked and black.
                    If currentFillinFiels.DefaultSource.CSVFileName = currentFillinFiels.ffName.CSVFileName Then
                        UseDefaultCheck.Checked = True
                        SourcePathBox.ForeColor = Color.Gray
                    Else
                        UseDefaultCheck.Checked = False
                        SourcePathBox.ForeColor = Color.Black
                    End If
                    SourcePathBox.Text = currentFillinFiels.ffName.CSVFileName
                ElseIf Not (currentFillinFiels.ffName.CSVFileName = "") And currentFillinFiels.IsBoundToList And Not (CType(currentFillinFiels, ApplicationHost.DocumentWithMacro).MacroName = "") Then
                    If currentFillinFiels.DefaultSource.CSVFileName = currentFillinFiels.ffName.CSVFileName Then
                        UseDefaultCheck.Checked = True
                        SourcePathBox.ForeColor = Color.Gray
                    Else
                        UseDefaultCheck.Checked = False
                        SourcePathBox.ForeColor = Color.Black
                    End If
                    SourcePathBox.Text = currentFillinFiels.ffName.CSVFileName
                Else
                    OptionPanel.Visible = True
                    If currentFillinFiels.DefaultSource.CSVFileName = currentFillinFiels.ffName.CSVFileName Then
                        SourcePathBox.ForeColor = Color.Gray
                        UseDefaultCheck.Checked = True
                        SourcePathBox.Text = currentFillinFiels.DefaultSource.CSVFileName
                    ElseIf String.IsNullOrEmpty(currentFillinFiels.ffName.CSVFileName) Then
                        SourcePathBox.ForeColor = Color.Gray
                        UseDefaultCheck.Checked = True
                        SourcePathBox.Text = currentFillinFiels.DefaultSource.CSVFileName
                    Else
                        UseDefaultCheck.Checked = False
                        SourcePathBox.ForeColor = Color.Black
                        SourcePathBox.Text = currentFillinFiels.ffName.CSVFileName
                    End If
                End If
            Else
                OptionPanel.Visible = False
                SourcePathBox.Text = currentFillinFiels.ffName.CSVFileName
            End If
            ''Sync list box dropdown
            currentFillinFiels.SourceKind = Strings2.ValNeedToDefine
            ' The saved list name is restored only when the sheet list already has items; an
            ' exact-match miss selects the first item instead.
            If (currentFillinFiels.ffName.MicrosoftListName <> "") Then
                If Me.ValueBox.Items.Count > 0 Then
                    ' FindStringExact matches the whole name and returns -1 when nothing
                    ' matches, which takes the Else branch and selects index 0.
                    If (ValueBox.FindStringExact(currentFillinFiels.ffName.MicrosoftListName) >= 0) Then
                        ValueBox.Text = currentFillinFiels.ffName.MicrosoftListName
                    Else
                        ValueBox.SelectedIndex = 0
                    End If
                End If
            End If

            ' Index 0 of both key column boxes stands for no key column; Update maps index 0 back
            ' to an empty string, so the round trip holds.
            If currentFillinFiels.ffName.KeyColumn = "" Then
                SubcategoryBox.SelectedIndex = 0
            Else
                SubcategoryBox.Text = currentFillinFiels.ffName.KeyColumn
            End If

            If currentFillinFiels.ffName.DBKeyColumn = "" Then
                CategoryBox.SelectedIndex = 0
            Else
                CategoryBox.Text = currentFillinFiels.ffName.DBKeyColumn
            End If

            DesignButton.Visible = (CType(currentFillinFiels, ApplicationHost.DocumentWithMacro).DocumentType = Strings2.CSVWriterDATAFile And _
                Not currentFillinFiels.IsBoundToList And _NameByUser = Strings2.FFNotDefine)

            ClearButton.Enabled = Not String.IsNullOrEmpty(SourcePathBox.Text)
            ' A source is checked only when a path is present and no error is already on the box;
            ' GetFieldError returns an empty string when none is set.
            If Not String.IsNullOrEmpty(SourcePathBox.Text) And GetFieldError(SourcePathBox) = "" Then
                ValidateSource()
            End If
        Else
            ''When attribute is undefined the default source is shown
            SourcePathBox.Text = currentFillinFiels.DefaultSource.CSVFileName
            ' Default-source mode: the default path and list name are shown, and SourceKind
            ' records FFNotDefine instead of ValNeedToDefine.
            currentFillinFiels.SourceKind = Strings2.FFNotDefine
            If (currentFillinFiels.DefaultSource.MicrosoftListName <> "") Then
                If Me.ValueBox.Items.Count > 0 Then
                    If (ValueBox.FindStringExact(currentFillinFiels.DefaultSource.MicrosoftListName) >= 0) Then
                        ValueBox.Text = currentFillinFiels.DefaultSource.MicrosoftListName
                    Else
                        ValueBox.SelectedIndex = 0
                    End If
                End If
            End If
            If Not (SourcePathBox.Text = "") And GetFieldError(SourcePathBox) = "" Then
                ValidateSource()
                DesignButton.Enabled = isTestConnection
                ClearButton.Enabled = True
                EditTemplateButton.Enabled = isTestConnection
            End If
        End If
        ApplicationHost.GridPaintSuspender.LockWindow(IntPtr.Zero)
        ' This start uses the fillValCaption command, which LoadTask_Completed ignores, so no data
        ' is loaded by it.
        LoadTask.Start(Me, Strings2.fillValCaption, Nothing)

        ''Fill In Values For FillIn only Page
        If currentFillinFiels.ffName.FillInFieldAppendType = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.Overwrite Then
            AppendRadio.Checked = True
            ReplaceRadio.Checked = False
            NoAppendRadio.Checked = False
        ElseIf currentFillinFiels.ffName.FillInFieldAppendType = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.Append Then
            AppendRadio.Checked = False
            ReplaceRadio.Checked = True
            NoAppendRadio.Checked = False
        Else
            AppendRadio.Checked = False
            ReplaceRadio.Checked = False
            NoAppendRadio.Checked = True
        End If
        ' The AboutToFillValues start is the one that loads data; the buttons then take
        ' isTestConnection as it stands when Start returns.
        If Not (SourcePathBox.Text = "") And GetFieldError(SourcePathBox) = "" Then
            LoadTask.Start(Me, Strings2.AboutToFillValues, Nothing)
            DesignButton.Enabled = isTestConnection
            ClearButton.Enabled = True
            EditTemplateButton.Enabled = isTestConnection
        End If
        ApplicationHost.GridPaintSuspender.LockWindow(IntPtr.Zero)
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure: the base page, an empty path, then the
    ''' Clear and Edit Template buttons, which reflect the outcome of clearing or loading.
    ''' </summary>
    Public Overrides Function DoesPageContainValidData() As Boolean
        If Not MyBase.DoesPageContainValidData() Then
            Return False
        End If
        If Trim(SourcePathBox.Text) = "" Then
            ' In own-source mode an empty path is accepted for Excel and CSV writer documents. For
            ' example, a CSV writer field with no file passes this test, while the same field in
            ' default mode gets DefaultFileRequired.
            If (CType(currentFillinFiels, ApplicationHost.DocumentWithMacro).DocumentType = Strings2.ExcelWriterDataFile Or CType(currentFillinFiels, ApplicationHost.DocumentWithMacro).DocumentType = Strings2.CSVWriterDATAFile) And Not (_NameByUser = Strings2.FFNotDefine) Then
                Return True
            End If
            If _NameByUser <> Strings2.FFNotDefine Then
                ShowFieldError(SourcePathBox, Strings2.FileRequired)
                Return False
            End If
            ShowFieldError(SourcePathBox, Strings2.DefaultFileRequired)
            Return False
        End If
        ' In this file ClearButton is set False only by ClearSource and by the Browse failure
        ' path, so a disabled button means the source was cleared or failed to open.
        If Not ClearButton.Enabled Then
            If _NameByUser <> Strings2.FFNotDefine Then
                ShowFieldError(SourcePathBox, Strings2.FileRequired)
                Return False
            End If
            ShowFieldError(SourcePathBox, Strings2.DefaultFileRequired)
            Return False
        End If
        ' Edit Template is enabled only after a load that returned True, so a path that failed to
        ' load blocks the page.
        If Not EditTemplateButton.Enabled Then
            If _NameByUser <> Strings2.FFNotDefine Then
                ShowFieldError(SourcePathBox, Strings2.FileRequired)
                Return False
            End If
            ShowFieldError(SourcePathBox, Strings2.DefaultFileRequired)
            Return False
        End If
        Return True
    End Function

    Public Overrides Sub Update()
        MyBase.Update()

        ' Exactly one branch runs, since the ElseIf condition is the complement of the If
        ' condition.
        If (_NameByUser <> Strings2.FFNotDefine) Then
            currentFillinFiels.ffName.CSVFileName = SourcePathBox.Text
            ' ValueInputPanel is enabled only for paths with an Excel extension (see
            ' SourcePathBox_TextChanged), so other sources save an empty list name.
            If ValueInputPanel.Enabled Then
                currentFillinFiels.ffName.MicrosoftListName = ValueBox.Text
            Else
                currentFillinFiels.ffName.MicrosoftListName = ""
            End If
        ElseIf (_NameByUser = Strings2.FFNotDefine) Then
            currentFillinFiels.DefaultSource.CSVFileName = SourcePathBox.Text
            If ValueInputPanel.Enabled Then
                currentFillinFiels.DefaultSource.MicrosoftListName = ValueBox.Text
            Else
                currentFillinFiels.DefaultSource.MicrosoftListName = ""
            End If
        End If
        If AppendRadio.Checked Then
            currentFillinFiels.ffName.FillInFieldAppendType = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.Overwrite
        ElseIf ReplaceRadio.Checked Then
            currentFillinFiels.ffName.FillInFieldAppendType = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.Append
        Else
            currentFillinFiels.ffName.FillInFieldAppendType = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.Pivot
        End If

        If (SubcategoryBox.SelectedIndex = 0) Then
            currentFillinFiels.ffName.KeyColumn = ""
        Else
            currentFillinFiels.ffName.KeyColumn = SubcategoryBox.Text
        End If

        If (CategoryBox.SelectedIndex = 0) Then
            currentFillinFiels.ffName.DBKeyColumn = ""
        Else
            currentFillinFiels.ffName.DBKeyColumn = CategoryBox.Text
        End If

        currentFillinFiels.Options.ShowValues = Not AllowEmptyCheck.Checked
        ' Tells the wizard this page altered the model.
        Me.Wizard.SetDirty(Me)

    End Sub

    ''' <summary>
    ''' Runs for every finished task but does work only for AboutToFillValues. Controls are touched
    ''' only through Invoke, so the form's thread applies the result.
    ''' </summary>
    Private Sub LoadTask_Completed(ByVal sender As Object, ByVal e As WizardViews.ProgressEventArgs) Handles LoadTask.Completed
        Dim column As DataColumn
        Dim command As String = e.Command
        If command = Strings2.AboutToFillValues Then
            isTestConnection = False
            Try
                LoadTask.SetStatus(Strings2.LoadingData)
                LoadTask.ShowProgress(True)
                _fillInDBColNames.Clear()
                ' The path is lower-cased before loading; a True result means the data loaded and
                ' its columns can be read from GetData.
                isTestConnection = currentFillinFiels.LoadData(SourcePathBox.Text.ToLower(), ValueBox.Text.ToString())
                If isTestConnection Then
                    For Each column In currentFillinFiels.GetData().Columns
                        _fillInDBColNames.Add(column.ColumnName)
                    Next
                End If
                ' Runs ApplyLoadResult on the form's thread to enable the controls that depend on
                ' the load result.
                Me.Invoke(New MethodInvoker(AddressOf ApplyLoadResult))
            Catch ex As Exception
                isTestConnection = False
                ' The exception message goes to the error provider and a message box on the form's
                ' thread, and isTestConnection stays False so dependent buttons remain disabled.
                Me.Invoke(New ShowErrorDelegate(AddressOf ShowFieldError), New Object() {SourcePathBox, ex.Message})
            Finally
                ' The progress display is hidden whether the load succeeded or threw.
                LoadTask.ShowProgress(False)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clear stays enabled even after a failed load so the user can discard the bad source.
    ''' </summary>
    Private Sub ApplyLoadResult()
        EditTemplateButton.Enabled = isTestConnection
        SourceRowPanel.Enabled = isTestConnection
        ClearButton.Enabled = True
    End Sub

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Sets the mode marker to ValNeedToDefine; a fill-in page also relabels AllowEmptyCheck with
    ''' the ShowValues caption.
    ''' </summary>
    Public Sub New(ByVal untitledTopic As Boolean, ByVal isFillIn As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        OuterPanel.Visible = True
        Me.MainPanel.Visible = True
        DesignButton.Visible = False
        ''Initializing Variables
        _NameByUser = Strings2.ValNeedToDefine
        If isFillIn Then
            ''FillIn only attributes
            Me.AllowEmptyCheck.Text = Strings2.ShowValues
        End If
    End Sub
#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Any change of key column selection marks the page changed so the wizard knows to save it.
    ''' </summary>
    Private Sub ColumnBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CategoryBox.SelectedIndexChanged, SubcategoryBox.SelectedIndexChanged
        SetPageChanged(True)
    End Sub

    Private Sub SourceOption_Changed(ByVal sender As Object, ByVal e As EventArgs)
        SetPageChanged(True)
    End Sub

    Private Sub ModeOption_Changed(ByVal sender As Object, ByVal e As EventArgs)
        SetPageChanged(True)
    End Sub

    Private Sub FileOption_Changed(ByVal sender As Object, ByVal e As EventArgs)
        SetPageChanged(True)
    End Sub

    Private Sub AllowEmptyCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AllowEmptyCheck.CheckedChanged
        SetPageChanged(True)
    End Sub

#End Region

    ''' <summary>
    ''' Checks the source on the calling thread: it calls LoadData directly, shows any error, then
    ''' sets the buttons from the result. The LoadTask start uses an empty command, which
    ''' LoadTask_Completed ignores.
    ''' </summary>
    Private Sub ValidateSource()
        Dim isValid As Boolean = False
        Me.Cursor = Cursors.WaitCursor
        ApplicationHost.GridPaintSuspender.LockWindow(IntPtr.Zero)
        Me.Refresh()
        LoadTask.Start(Me, "", Nothing)
        ' The preset from isTestConnection is replaced by the LoadData result, or by False if
        ' LoadData throws.
        isValid = isTestConnection
        Try
            isValid = currentFillinFiels.LoadData(SourcePathBox.Text.ToLower(), ValueBox.Text)
        Catch ex As Exception
            isValid = False
            ShowFieldError(SourcePathBox, ex.Message)
        End Try
        Me.Refresh()
        ' Painting is locked while the three buttons change, then unlocked, so they repaint
        ' together.
        ApplicationHost.GridPaintSuspender.LockWindow(Me.Handle)
        EditTemplateButton.Enabled = isValid
        DesignButton.Enabled = isValid
        ClearButton.Enabled = True
        Me.Cursor = Cursors.Default
        ApplicationHost.GridPaintSuspender.LockWindow(IntPtr.Zero)
        Me.Refresh()
    End Sub

#Region "Field Errors"
    ''' <summary>
    ''' Sets the error icon beside the control and also shows a modal message titled with the form's
    ''' caption. The error stays set until ClearFieldError, and while set it stops UpdateView from
    ''' checking the source.
    ''' </summary>
    Protected Sub ShowFieldError(ByVal control As Control, ByVal message As String)
        ValidationErrors.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        ValidationErrors.SetError(control, message)
        MessageBox.Show(message, control.FindForm().Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Setting an empty message removes the error provider icon for that control.
    ''' </summary>
    Protected Sub ClearFieldError(ByVal control As Control)
        ValidationErrors.SetError(control, "")
    End Sub

    Protected Function GetFieldError(ByVal control As Control) As String
        Return ValidationErrors.GetError(control)
    End Function

    Protected Sub ClearAllErrors()
        ValidationErrors.Clear()
    End Sub
#End Region

#Region "ToolStripMenu"
    ''' <summary>
    ''' Reads a text resource from the executing assembly, writes it into a folder under the temp
    ''' directory named by the current time, then opens the file with its associated program. The
    ''' document type chooses which resource and file name are used.
    ''' </summary>
    Private Sub ExportTextItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportTextItem.Click
        Dim fileStream As FileStream = Nothing
        Dim reader As StreamReader = Nothing
        Dim writer As StreamWriter = Nothing
        Dim stream As Stream = Nothing
        Dim textFile As String = Nothing
        Dim strTxt As String = Nothing
        Dim format As String = Strings2.AuditFilterPeriodFormat
        Try
            ' The folder name is DateTime.Now formatted with AuditFilterPeriodFormat, so exports
            ' made at different times go into different folders.
            strTxt = Path.Combine(ApplicationHost.AppDirectories.TempFolder, DateTime.Now.ToString(format))
            If CType(currentFillinFiels, ApplicationHost.DocumentWithMacro).DocumentType = Strings2.MacroWriterDataFile Then
                stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.ClickOnImportFromDocument)
                If (Not stream Is Nothing) Then
                    If Not System.IO.Directory.Exists(strTxt) Then
                        System.IO.Directory.CreateDirectory(strTxt)
                    End If
                    ' The file path is the folder plus the file name by string concatenation, not
                    ' Path.Combine, so the name constant supplies any separator.
                    fileStream = New FileStream(strTxt + Strings2.FillinModel, FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    reader = New StreamReader(stream)
                    textFile = reader.ReadToEnd
                    writer = New StreamWriter(fileStream)
                    writer.Write(textFile)
                    If Not writer Is Nothing Then
                        writer.Flush()
                    End If
                    ' Process.Start with a file path opens it through the shell's association for
                    ' that file type.
                    System.Diagnostics.Process.Start(strTxt + Strings2.FillinModel)
                End If
            Else
                stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.ImportODCFromExcel)
                If (Not stream Is Nothing) Then
                    If Not System.IO.Directory.Exists(strTxt) Then
                        System.IO.Directory.CreateDirectory(strTxt)
                    End If
                    fileStream = New FileStream(strTxt + Strings2.PLGTEMPLATE, FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    reader = New StreamReader(stream)
                    textFile = reader.ReadToEnd
                    writer = New StreamWriter(fileStream)
                    writer.Write(textFile)
                    If Not writer Is Nothing Then
                        writer.Flush()
                    End If
                    System.Diagnostics.Process.Start(strTxt + Strings2.PLGTEMPLATE)
                End If
            End If
        Catch ex As Exception
            ' Failures are logged only; the user sees no message.
            LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.LogSource, Strings2.AudCatStr, ex)
        Finally
            ' A missing resource leaves stream Nothing, so nothing is written or opened. Closing
            ' the writer also closes the file stream under it.
            If Not (stream Is Nothing) Then
                stream.Close()
                stream.Dispose()
                stream = Nothing
            End If
            If Not writer Is Nothing Then
                writer.Flush()
                writer.Close()
            End If
        End Try
    End Sub 'open click

    ''' <summary>
    ''' Same flow as ExportTextItem_Click, but the resource bytes are copied unchanged through a
    ''' BinaryWriter rather than read as text.
    ''' </summary>
    Private Sub ExportBinaryItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportBinaryItem.Click
        Dim fileStream As FileStream = Nothing
        Dim reader As BinaryReader = Nothing
        Dim writer As BinaryWriter = Nothing
        Dim stream As Stream = Nothing
        Dim textFile As String = Nothing
        Dim strTxt As String = Nothing
        Dim format As String = Strings2.AuditFilterPeriodFormat
        Try
            strTxt = Path.Combine(ApplicationHost.AppDirectories.TempFolder, DateTime.Now.ToString(format))
            If CType(currentFillinFiels, ApplicationHost.DocumentWithMacro).DocumentType = Strings2.MacroWriterDataFile Then
                stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.FromToDataInDocument)
                If (Not stream Is Nothing) Then
                    If Not System.IO.Directory.Exists(strTxt) Then
                        System.IO.Directory.CreateDirectory(strTxt)
                    End If
                    fileStream = New FileStream(strTxt + Strings2.FillInTempxml, FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    writer = New BinaryWriter(fileStream)
                    If writer IsNot Nothing Then
                        ' Copies in 4097-byte chunks until Read returns 0; only nRead bytes are
                        ' written per pass. Example: a 10000-byte resource is read as 4097, 4097
                        ' and 1806 bytes, then 0 ends the loop.
                        Dim buffer As Byte() = New Byte(4097 - 1) {}
                        Dim nRead As Int32 = stream.Read(buffer, 0, buffer.Length)
                        While nRead > 0
                            writer.Write(buffer, 0, nRead)
                            Array.Clear(buffer, 0, buffer.Length)
                            nRead = stream.Read(buffer, 0, buffer.Length)
                        End While
                    End If

                    If Not writer Is Nothing Then
                        writer.Flush()
                    End If
                    System.Diagnostics.Process.Start(strTxt + Strings2.FillInTempxml)
                End If
            Else
                stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Strings2.FromToDataExcelExtract)
                If (Not stream Is Nothing) Then
                    If Not System.IO.Directory.Exists(strTxt) Then
                        System.IO.Directory.CreateDirectory(strTxt)
                    End If
                    fileStream = New FileStream(strTxt + Strings2.DockTemplateXml, FileMode.OpenOrCreate, FileAccess.ReadWrite)
                    writer = New BinaryWriter(fileStream)
                    If writer IsNot Nothing Then
                        Dim buffer As Byte() = New Byte(4097 - 1) {}
                        Dim nRead As Int32 = stream.Read(buffer, 0, buffer.Length)
                        While nRead > 0
                            writer.Write(buffer, 0, nRead)
                            Array.Clear(buffer, 0, buffer.Length)
                            nRead = stream.Read(buffer, 0, buffer.Length)
                        End While
                    End If

                    If Not writer Is Nothing Then
                        writer.Flush()
                    End If
                    System.Diagnostics.Process.Start(strTxt + Strings2.DockTemplateXml)
                End If
            End If
        Catch ex As Exception
            LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.LogSource, Strings2.AudCatStr, ex)
        Finally
            If Not (stream Is Nothing) Then
                stream.Close()
                stream.Dispose()
                stream = Nothing
            End If
            If Not writer Is Nothing Then
                writer.Flush()
                writer.Close()
            End If
        End Try
    End Sub 'Save as click
#End Region

    ''' <summary>
    ''' After a file is chosen, its path goes into the box, which raises SourcePathBox_TextChanged
    ''' and loads sheet names, and then a data load starts.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Try
            Me.ClearFieldError(SourcePathBox)
            _isFromDBPrevVal = True
            Me.FileDialog.Title = Global.My.Resources.Resources.SELECTCSV
            If Me.FileDialog.ShowDialog() = DialogResult.Cancel Then
                ' Both outcomes reset the process working directory to the application folder
                ' after the dialog closes.
                Environment.CurrentDirectory = ApplicationHost.AppDirectories.ApplicationFolder
            Else
                Environment.CurrentDirectory = ApplicationHost.AppDirectories.ApplicationFolder
                Me.Refresh()
                SourcePathBox.Text = FileDialog.FileName
                LoadTask.Start(Me, Strings2.AboutToFillValues, Nothing)
                DesignButton.Enabled = isTestConnection
                ClearButton.Enabled = True
                EditTemplateButton.Enabled = isTestConnection
                ' The guard is raised while UseDefaultCheck is unchecked so its handler does not
                ' clear the path just chosen, then lowered again.
                _isFromDBPrevVal = True
                UseDefaultCheck.Checked = False
                _isFromDBPrevVal = False
                SourceRowPanel.Enabled = isTestConnection
                Me.ClearFieldError(SourcePathBox)
            End If
        Catch ex As Exception
            ' Any failure disables every source-dependent button, including Clear, so
            ' DoesPageContainValidData rejects the page.
            LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.BrowseLogSource, Strings2.BrowseLogCategory, ex.Message)
            DesignButton.Enabled = False
            ClearButton.Enabled = False
            EditTemplateButton.Enabled = False
            SourceRowPanel.Enabled = False
        Finally
            ' The guard is always lowered, even on failure, so the change handlers are not left
            ' muted.
            _isFromDBPrevVal = False
        End Try
    End Sub

    Private Sub MoreOptionsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoreOptionsButton.Click
        ' Opens the export menu just below the button's bottom edge.
        ExportMenu.Show(MoreOptionsButton, New Point(0, MoreOptionsButton.Height))
    End Sub

    Private Sub AddValueButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddValueButton.Click
        Dim sValue As String = String.Empty
        ' InputBox returns an empty string on cancel, so cancelling adds nothing; an entry already
        ' in the list is also skipped.
        sValue = InputBox(Strings2.TypeListItem, Strings2.NewListItem, "")
        If Not String.IsNullOrEmpty(sValue) And Not Me.ValueBox.Items.Contains(sValue) Then
            Dim itemIndex As Integer = Me.ValueBox.Items.Add(sValue)
            ' Selecting the new item raises ValueBox_SelectedIndexChanged, and a load also starts
            ' here with the new list name.
            Me.ValueBox.SelectedIndex = itemIndex
            LoadTask.Start(Me, Strings2.AboutToFillValues, Nothing)
        End If
    End Sub

    Private Sub EditTemplateButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditTemplateButton.Click
        ' In default-source mode the data is reloaded with _keyID before the preview, so the
        ' dialog sees the current path and list.
        If SourcePathBox.Text <> "" AndAlso _NameByUser = Strings2.FFNotDefine Then
            currentFillinFiels.LoadData(SourcePathBox.Text.ToLower(), ValueBox.Text.ToString(), _keyID)
        End If
        Dim dialog As Dialogs.ImportPreviewDialog = New Dialogs.ImportPreviewDialog(True)
        ' The field is given the lower-cased path and the list name before the dialog receives it,
        ' so the preview works on the page's current choice.
        currentFillinFiels.SetFileName(SourcePathBox.Text.ToLower())
        currentFillinFiels.SetListName(ValueBox.Text.ToString())
        dialog.KeyId = _keyID
        dialog.Data = currentFillinFiels
        dialog.ShowDialog()
        dialog.Dispose()
        dialog = Nothing
        Me.FindForm().Refresh()
    End Sub

    ''' <summary>
    ''' Clearing the text raises SourcePathBox_TextChanged, which disables the value panel.
    ''' Unchecking UseDefaultCheck can call back into this method; the nested pass sets Checked to
    ''' the value it already has, so no further event fires.
    ''' </summary>
    Private Sub ClearSource()
        SourcePathBox.Text = ""
        UseDefaultCheck.Checked = False
        EditTemplateButton.Enabled = False
        DesignButton.Enabled = False
        ClearButton.Enabled = False
        ValueBox.Items.Clear()
        SourceRowPanel.Enabled = False
        StatusLabel.Text = ""
    End Sub

    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ClearButton.Click
        ClearSource()
        ClearFieldError(SourcePathBox)
    End Sub

    ''' <summary>
    ''' Opens the details dialog for the current field modally and disposes it when it closes.
    ''' </summary>
    Private Sub DesignButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DesignButton.Click
        Dim dialog As Dialogs.DetailsDialog = New Dialogs.DetailsDialog(currentFillinFiels)
        dialog.ShowDialog()
        dialog.Dispose()
    End Sub

    ''' <summary>
    ''' Ignored while the guard is raised. Checking it copies the default path into the box in gray
    ''' and loads it, unless the default path is empty. Unchecking it empties the box and clears the
    ''' source.
    ''' </summary>
    Private Sub UseDefaultCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UseDefaultCheck.CheckedChanged
        If Not _isFromDBPrevVal Then
            If UseDefaultCheck.Checked Then
                _selectedValue = currentFillinFiels.DefaultSource.CSVFileName
                If _selectedValue <> "" Then
                    SourcePathBox.ForeColor = Color.Gray
                    SourcePathBox.Text = _selectedValue
                    LoadTask.Start(Me, Strings2.AboutToFillValues, Nothing)
                End If
            Else
                _selectedValue = currentFillinFiels.DefaultSource.CSVFileName
                SourcePathBox.Text = ""
                If Not _isFromDBPrevVal Then
                    ClearSource()
                End If
            End If
            ' Marks the page changed for both checked and unchecked states.
            SetPageChanged(True)
        End If
    End Sub

    ''' <summary>
    ''' Every edit disables the value panel, clears the error and marks the page changed. Only paths
    ''' ending in an Excel extension, compared in lower case, get a sheet list; others empty it.
    ''' </summary>
    Private Sub SourcePathBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourcePathBox.TextChanged
        ValueInputPanel.Enabled = False
        ClearFieldError(SourcePathBox)
        SetPageChanged(True)
        If Trim(SourcePathBox.Text) = "" Then
            Return
        End If
        If Not SourcePathBox.Text.ToLower().EndsWith(Strings2.ExcelExtension) AndAlso Not SourcePathBox.Text.ToLower().EndsWith(Strings2.ExcelOpenXmlExtension) Then
            ValueBox.Items.Clear()
            Return
        End If
        Me.ParentForm.Refresh()
        ValueInputPanel.Enabled = True
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        LoadSheetNames()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' The sheet box is enabled only when sheets were found. Selecting the first one raises
        ' ValueBox_SelectedIndexChanged, which starts a load with that sheet.
        ValueBox.Enabled = ValueBox.Items.Count > 0
        If ValueBox.Enabled Then
            ValueBox.SelectedIndex = 0
            ClearFieldError(SourcePathBox)
        End If
    End Sub

    ''' <summary>
    ''' On failure the error is shown and the list stays empty, so the caller disables ValueBox.
    ''' </summary>
    Private Sub LoadSheetNames()
        ValueBox.Items.Clear()
        Try
            ValueBox.Items.AddRange(ApplicationHost.SheetNameLoader.GetSheetNames(SourcePathBox.Text).ToArray())
        Catch ex As Exception
            ShowFieldError(SourcePathBox, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Choosing a sheet reloads the current path with the new list name; the path is redrawn gray
    ''' when it equals the default source. The guard and an empty path both skip the reload.
    ''' </summary>
    Private Sub ValueBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValueBox.SelectedIndexChanged
        If Not _isFromDBPrevVal Then
            ClearFieldError(SourcePathBox)
            _selectedValue = SourcePathBox.Text
            If _selectedValue <> "" Then
                If _selectedValue = currentFillinFiels.DefaultSource.CSVFileName Then
                    SourcePathBox.ForeColor = Color.Gray
                Else
                    SourcePathBox.ForeColor = Color.Black
                End If
                SourcePathBox.Text = _selectedValue
                LoadTask.Start(Me, Strings2.AboutToFillValues, Nothing)
            End If
        End If
    End Sub

End Class
End Namespace

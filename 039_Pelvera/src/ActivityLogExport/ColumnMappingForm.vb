' Dialog that lets the user map a destination column to a source, which can be a metadata column,
' a fixed value or a SharePoint column, with a default, and hands each finished mapping to the
' IColumnPage passed in. On load it fills the source-type list, loads the ColumnStoreManager, and
' fills the combos from its saved favorites and from names picked in the browse dialog. Leaving
' the destination box asks the page whether that column is already mapped. If it is, the stored
' values are loaded back and Set Value is disabled until the destination text changes; reserved
' names disable it too. The source-type handler shows the one input that fits the type and
' destination. Set Value validates that input, reads the source, sends the mapping, records
' favorites, saves the store and resets the form, while the stored source moves between handlers
' in strSoure.
#Region " Imports "
Imports System.Globalization
Imports Pelvera.XPlica
Imports AppHost
Imports ExportWizard
Imports Logging
#End Region
Namespace ActivityLogExport
''' <summary>
''' Instances need to be shown with an owner form, since load and closing both set the owner's
''' cursor.
''' </summary>
Public Class ColumnMappingForm
#Region "Private Declarations..."
    Private oselectedColl As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Last index chosen in the browse dialog, handed back to the next one through
    ''' LastSelectedIndex.
    ''' </summary>
    Private selectedIndex As Integer = 0
    ''' <summary>
    ''' Receives the credentials returned by the browse dialog after OK.
    ''' </summary>
    Private FieldValuesAsHtml As System.Net.ICredentials
    Private SPListItemCollection As Boolean
    Private lisrecords As System.Data.DataSet = New System.Data.DataSet
    ''' <summary>
    ''' Source value shared between handlers. It is set when a mapping is saved or an existing
    ''' mapping is loaded, and read by the source-type handler and affectMetadataSourcePanel to
    ''' refill the inputs. It is reset to empty at the end of every source-type change.
    ''' </summary>
    Private strSoure As String = String.Empty
    ''' <summary>
    ''' Trimmed destination name captured on Set Value, passed to ModifyListView and optionally
    ''' added to the favorites.
    ''' </summary>
    Private disPOlItsname As String = String.Empty
    ''' <summary>
    ''' siteCollectionUrl, siteCollectionName and RememberMe are passed into each LoginForm and
    ''' overwritten from it after OK, so a later browse starts from the last accepted login.
    ''' </summary>
    Private siteCollectionUrl As String = String.Empty
    ''' <summary>
    ''' Source type of the last saved or loaded mapping; affectMetadataSourcePanel restores the
    ''' SharePoint combo text only when this equals the SharePoint column text.
    ''' </summary>
    Private strSourceSelectedValue As String = String.Empty
    ''' <summary>
    ''' Either the default-value marker text, when the SharePoint default option is chosen, or the
    ''' typed default; the Leave handler maps the marker back to that option.
    ''' </summary>
    Private strDestinatonSpecificDefaultSelectedValue As String = String.Empty
    Private blnReserved1 As Boolean
    Private blnReserved2 As Boolean
    ''' <summary>
    ''' Set by the two option button handlers and read by Set Value to choose between the marker and
    ''' TxtDefault.
    ''' </summary>
    Private blnUseSharePointDefaultValue As Boolean
    ''' <summary>
    ''' Persisted favorites; must be loaded in Add_Load before SetColumns or Set Value read it.
    ''' </summary>
    Private oColumnStore As ColumnStoreManager
    Private siteCollectionName As String = String.Empty
    Private RememberMe As Boolean = False
    Private strDestinatonSelectedValue As String = String.Empty
    ''' <summary>
    ''' Source names picked through the source browse button; SetColumns re-adds them to CboSource
    ''' each time it rebuilds the combos.
    ''' </summary>
    Private oselectedSharepointColumns As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Destination names picked through the destination browse button, re-added to CboDestination
    ''' by SetColumns in the same way.
    ''' </summary>
    Private SPListItems As List(Of String) = New List(Of String)
    Private svalue As DataTable
    Private strCurrentClientName As String
    ''' <summary>
    ''' Reserved destination names filled in the constructor; the Leave handler rejects any of them,
    ''' ignoring case, unless a mapping for that name already exists.
    ''' </summary>
    Private olistAction As List(Of String) = New List(Of String)
#End Region
#Region "Constants and inputs"
    Private Const DestinationDefault As String = "Destination Default"
    Private Const MetadataFile As String = "Metadata File"
    Private Const SpecificValue As String = "Specific Value"
    Private Const SharePointSite As String = "From source SharePoint"
    ''' <summary>
    ''' Page that answers DoSelect and receives mappings through ModifyListView; the Leave handler
    ''' also casts it to IFormState to read the mapping it found.
    ''' </summary>
    Dim IListFolderinvoker As IColumnPage
#End Region
    ''' <summary>
    ''' Stores the client name and invoker and builds the reserved-name list before the form is
    ''' shown.
    ''' </summary>
    Public Sub New(ByVal Listinvoker As IColumnPage, ByVal clientName As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        strCurrentClientName = clientName
        olistAction.AddRange(New String() {Strings2.GetReservedColumnName1(), Strings2.GetModifiedDateText(), Strings2.GetCreatedDateText(), Strings2.GetReservedColumnName4(), Strings2.GetReservedColumnName5(), Strings2.GetReservedColumnName6(), Strings2.GetPropertyText(), Strings2.GetCopiedByText(), Strings2.GetReservedColumnName9()})
        Me.IListFolderinvoker = Listinvoker
    End Sub

    ''' <summary>
    ''' Shows the source input that fits the chosen type. For the Value type it also goes by
    ''' destination: a fixed list for the property destination, preset text for copied-by and
    ''' copied-date, a date picker for modified or created dates, or a hint-filled text box
    ''' otherwise. The visibility rules at the end then settle which single input shows.
    ''' </summary>
    Private Sub cbosourceType_selectedindexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboSourceType.SelectedIndexChanged
        Dim strTEsttype As String
        Dim strActionSelected As String
        Try
            ' SelectedItem is Nothing when no item is selected; ToString then throws and the
            ' handler only logs the error.
            strActionSelected = CboSourceType.SelectedItem.ToString()
            strTEsttype = Me.CboDestination.Text.Trim()
            Select Case strActionSelected
                Case Strings2.GetMetadataColumnText()
                    ' Called first so the combo can be refilled from strSoure before the Finally
                    ' block clears it.
                    affectMetadataSourcePanel()
                    Me.CboSource.Visible = False
                    Me.CboMetadataSource.Visible = True
                    Me.TxtSource.Visible = False
                    Me.SpecifyDateTimePicker.Visible = False
                    Me.BrowseSourceSharepointColumn.Visible = False
                Case Strings2.GetSharePointColumnText()
                    affectMetadataSourcePanel()
                    Me.BrowseSourceSharepointColumn.Visible = True
                    Me.CboMetadataSource.Visible = False
                    Me.CboSource.Visible = True
                    Me.TxtSource.Visible = False
                    Me.SpecifyDateTimePicker.Visible = False
                    ' The hint appears 45 pixels above the browse button and hides after 2000 ms.
                    SourceColumnToolTip.Show(Strings2.GetSelectSharePointColumnText(), Me, BrowseSourceSharepointColumn.Location.X, (BrowseSourceSharepointColumn.Location.Y - 45), 2000)
                Case Strings2.GetValueText()
                    Me.TxtSource.ReadOnly = False
                    Me.CboMetadataSource.Visible = False
                    Me.BrowseSourceSharepointColumn.Visible = False
                    If String.Equals(Me.CboDestination.Text.Trim(), Strings2.GetPropertyText(), StringComparison.InvariantCultureIgnoreCase) Then
                        Me.CboSource.Visible = True
                        Me.TxtSource.Visible = False
                        ' Replaces the column names with the fixed property choices; SetColumns
                        ' puts the column names back after the next save.
                        Me.CboSource.Items.Clear()
                        Me.CboSource.Items.AddRange(New Object() {Strings2.GetProjectNameText(), Strings2.GetCurrentWeekText(), Strings2.GetCurrentYearText(), Strings2.GetMigratedDateText(), Strings2.GetMigratedByText()})
                        ' FindString is a case-insensitive prefix match, so a stored choice is
                        ' reselected; when it finds nothing, the first choice is selected.
                        If Me.CboSource.FindString(strSoure) <> -1 Then
                            Me.CboSource.SelectedIndex = Me.CboSource.FindString(strSoure)
                        Else
                            Me.CboSource.SelectedIndex = 0
                        End If
                    ElseIf String.Equals(Me.CboDestination.Text.Trim(), Strings2.GetCopiedByText(), StringComparison.InvariantCultureIgnoreCase) Then
                        Me.CboSource.Visible = False
                        Me.TxtSource.Text = Strings2.GetCopiedByValue()
                    ElseIf String.Equals(Me.CboDestination.Text.Trim(), Strings2.GetCopiedDateText(), StringComparison.InvariantCultureIgnoreCase) Then
                        Me.CboSource.Visible = False
                        Me.TxtSource.Text = Strings2.GetCopiedDateValue()
                    ElseIf String.Equals(Me.CboDestination.Text.Trim(), Strings2.GetModifiedDateText(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Me.CboDestination.Text.Trim(), Strings2.GetCreatedDateText(), StringComparison.InvariantCultureIgnoreCase) Then
                        Me.CboSource.Visible = False
                        Me.TxtSource.Visible = False
                        ' The format joins the current culture's short date and short time
                        ' patterns with a space, for example M/d/yyyy h:mm tt under en-US.
                        SpecifyDateTimePicker.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                    Else
                        ' Gray hint text that ValidateInput treats as empty until the user
                        ' replaces it.
                        SetDefaultSourceText()
                        Me.CboSource.Visible = False
                    End If
                Case Strings2.GetDefaultValueText()
                    Me.CboSource.Items.Clear()
                    Me.CboSource.Visible = True
                    Me.CboMetadataSource.Visible = False
                    Me.CboSource.SelectedIndex = 0
            End Select
            ' Value disables the default panel, and other types enable it only for SharePoint
            ' column. The date picker shows only for Value with a modified or created date
            ' destination.
            If String.Equals(strActionSelected, Strings2.GetValueText(), StringComparison.InvariantCultureIgnoreCase) Then
                PnlDefault.Enabled = False
                SpecifyDateTimePicker.Visible = (String.Equals(strTEsttype, Strings2.GetModifiedDateText(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(strTEsttype, Strings2.GetCreatedDateText(), StringComparison.InvariantCultureIgnoreCase))
            Else
                PnlDefault.Enabled = (String.Equals(strActionSelected, Strings2.GetSharePointColumnText(), StringComparison.InvariantCultureIgnoreCase))
                SpecifyDateTimePicker.Visible = False
            End If
            ' The picker hides CboSource, TxtSource shows only when no other input is visible, and
            ' the favorite box follows either combo. For example, Value with the modified date
            ' destination leaves only the picker, while Value with the property destination leaves
            ' CboSource and the favorite box.
            CboSource.Visible = CboSource.Visible And Not SpecifyDateTimePicker.Visible
            TxtSource.Visible = Not CboSource.Visible And Not SpecifyDateTimePicker.Visible And Not CboMetadataSource.Visible
            MetadataFavorite.Visible = CboMetadataSource.Visible Or CboSource.Visible
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.GetLogCategory(), Strings2.GetSourceTypeLogKey(), ex.Message)
        Finally
            ' Runs on every change, so a stored source is applied once and any later type change
            ' starts empty.
            strSoure = ""
            svalue = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Only the button that becomes checked acts; the other button's handler sets the state for the
    ''' opposite choice.
    ''' </summary>
    Private Sub optionbutton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptUseSharepointDefault.CheckedChanged
        If OptUseSharepointDefault.Checked Then
            TxtDefault.Enabled = False
            blnUseSharePointDefaultValue = True
        End If
    End Sub

    Private Sub optbtnSpecifyValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptUseThisValue.CheckedChanged
        If OptUseThisValue.Checked Then
            TxtDefault.Enabled = True
            blnUseSharePointDefaultValue = False
        End If
    End Sub
    Private Sub SpecifyTextbox_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Uses the same hint test as the Enter handler: text framed by the hint prefix and suffix
        ' is cleared and shown in black.
        If (TxtSource.Text.Trim().EndsWith(Strings2.GetHintSuffix()) And TxtSource.Text.Trim().StartsWith(Strings2.GetHintPrefix())) Then
            TxtSource.Text = ""
            TxtSource.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' Clears the hint when focus enters so the user types into an empty black box; other text is
    ''' kept unless it starts with the hint prefix and ends with the hint suffix.
    ''' </summary>
    Private Sub txtsource_enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtSource.Enter
        If (TxtSource.Text.Trim().EndsWith(Strings2.GetHintSuffix()) And TxtSource.Text.Trim().StartsWith(Strings2.GetHintPrefix())) Then
            TxtSource.Text = ""
            TxtSource.ForeColor = Color.Black
        End If
    End Sub

    '*******************************************************/
    'CLASS/Module Name: Create Metadata
    'Purpose          : To affect metadatasourcepanel
    'Assumption       : None
    'Created On       : 05-JUN-2012
    '*******************************************************
    Private Sub affectMetadataSourcePanel()
        Try
            ' For the metadata column type, only the metadata combo is shown, and it gets the
            ' stored source as its text.
            If String.Equals(CboSourceType.SelectedItem.ToString, Strings2.GetMetadataColumnText(), StringComparison.InvariantCultureIgnoreCase) Then
                Me.CboSource.Visible = False
                Me.TxtSource.Visible = False
                Me.CboMetadataSource.Visible = True
                If String.Equals(CboSourceType.SelectedItem.ToString, Strings2.GetMetadataColumnText(), StringComparison.InvariantCultureIgnoreCase) Then
                    Me.CboMetadataSource.Text = strSoure
                End If
            ElseIf String.Equals(CboSourceType.SelectedItem.ToString, Strings2.GetSharePointColumnText(), StringComparison.InvariantCultureIgnoreCase) Then
                Me.CboSource.Visible = True
                Me.TxtSource.Visible = False
                Me.CboMetadataSource.Visible = False
                ' The SharePoint combo text is restored only when the last saved or loaded source
                ' type was SharePoint column.
                If String.Equals(strSourceSelectedValue, Strings2.GetSharePointColumnText(), StringComparison.InvariantCultureIgnoreCase) Then
                    Me.CboSource.Text = strSoure
                End If
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.GetLogCategory(), Strings2.NavigateErrorKey(), ex.Message)
        End Try
    End Sub

    Private Sub SetDefaultSourceText()
        Try
            ' Gray marks the hint visually, but the Enter handler and ValidateInput recognise it
            ' by its prefix and suffix, not by its color.
            Me.TxtSource.Text = Strings2.GetSourceHintText()
            Me.TxtSource.ForeColor = Color.Gray
            Me.TxtSource.ReadOnly = False
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.GetLogCategory(), Strings2.GetDefaultSourceLogKey(), ex.Message, ex.StackTrace)
        End Try
    End Sub

    '*******************************************************/
    'CLASS/Module Name: Create Metadata
    'Purpose          : Validates the input
    'Assumption       : On Click
    'Class?Method Name: Button
    'Created On       : 05-JUN-2012
    '*******************************************************
    Private Function ValidateInput() As Boolean

        ' Checks run in order and stop at the first failure, showing a message and focusing that
        ' control: the destination first, then whichever of the text box, metadata combo or source
        ' combo is visible. An exception is logged and falls through, returning False, the Boolean
        ' default.
        Try
            If String.IsNullOrEmpty(CboDestination.Text.Trim()) Then
                MessageBox.Show(Strings2.GetSelectDestinationMessage(), Strings2.GetFormTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CboDestination.Focus()
                Return False
            End If
            ' Hint text counts as empty here, so it can't be saved as a value.
            If TxtSource.Visible And (String.IsNullOrEmpty(TxtSource.Text) Or (TxtSource.Text.Trim().StartsWith(Strings2.GetHintPrefix()) And TxtSource.Text.Trim().EndsWith(Strings2.GetHintSuffix()))) Then
                MessageBox.Show(Strings2.GetSourceValueEmptyMessage(), Strings2.GetFormTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                TxtSource.Focus()
                Return False
            End If
            If CboMetadataSource.Visible And String.IsNullOrEmpty(CboMetadataSource.Text.Trim()) Then
                MessageBox.Show(Strings2.GetMetadataColumnEmptyMessage(), Strings2.GetFormTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CboMetadataSource.Focus()
                Return False
            End If
            If CboSource.Visible And String.IsNullOrEmpty(CboSource.Text.Trim()) Then
                MessageBox.Show(Strings2.GetSharePointColumnEmptyMessage(), Strings2.GetFormTitle(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CboSource.Focus()
                Return False
            End If
            Return True
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.GetValidationLogCategory(), Strings2.GetValidationLogKey(), ex.Message)
        End Try

    End Function

    '*******************************************************/
    'CLASS/Module Name: Create Metadata
    'Purpose          : On Click Event of ok Button
    'Assumption       : On Click
    'Class?Method Name: Button
    'Created On       : 05-JUN-2012
    '*******************************************************
    Private Sub SetValueButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetValueButton.Click
        ' Saves one mapping. It reads the destination, type and source, picks the default, sends
        ' them to the page, records favorites, saves the store, rebuilds the combos and resets the
        ' inputs.
        Try
            If ValidateInput() Then
                disPOlItsname = CboDestination.Text.Trim
                strSourceSelectedValue = CboSourceType.SelectedItem.ToString
                ' For Value, the source comes from the input the type handler showed: the property
                ' combo's selected item, the date picker's value for the created or modified
                ' column names, or else the text box.
                If String.Equals(CboSourceType.SelectedItem.ToString, Strings2.GetValueText(), StringComparison.InvariantCultureIgnoreCase) Then
                    If String.Equals(CboDestination.Text.Trim(), Strings2.GetPropertyText(), StringComparison.InvariantCultureIgnoreCase) Then
                        strSoure = CboSource.SelectedItem.ToString
                    ElseIf String.Equals(CboDestination.Text.Trim(), Strings2.GetCreatedColumnText(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(CboDestination.Text.Trim(), Strings2.GetModifiedColumnText(), StringComparison.InvariantCultureIgnoreCase) Then
                        If String.Equals(CboSourceType.SelectedItem.ToString, Strings2.GetValueText(), StringComparison.InvariantCultureIgnoreCase) Then
                            ' DateTime.ToString uses the current culture's general format, not the
                            ' picker's custom format.
                            strSoure = SpecifyDateTimePicker.Value.ToString()
                        Else
                            strSoure = TxtSource.Text
                        End If
                    Else
                        strSoure = TxtSource.Text
                    End If
                Else
                    ' Other types read the combo's text, so a typed name that is not in the list
                    ' is accepted.
                    If String.Equals(CboSourceType.SelectedItem.ToString, Strings2.GetMetadataColumnText(), StringComparison.InvariantCultureIgnoreCase) Then
                        strSoure = CboMetadataSource.Text
                    Else
                        strSoure = CboSource.Text
                    End If
                End If
                ' The default-value marker stands for the SharePoint default; the Leave handler
                ' turns it back into the option when the mapping is reloaded.
                If blnUseSharePointDefaultValue Then
                    strDestinatonSpecificDefaultSelectedValue = Strings2.GetDefaultValueText()
                Else
                    strDestinatonSpecificDefaultSelectedValue = TxtDefault.Text
                End If
                ' Called before the favorites and the save, so the page already holds the mapping
                ' even if saving the store later throws.
                AddItemToColumnStore()
                If String.Equals(strSourceSelectedValue, Strings2.GetMetadataColumnText(), StringComparison.InvariantCultureIgnoreCase) Then
                    If CboMetadataSource.Visible Then
                        ' A favorite is added only when its box is checked and the name is new and
                        ' not empty.
                        If MetadataFavorite.Checked And Not oColumnStore.ColumnManager.MetadataColumns.Contains(strSoure) And String.IsNullOrEmpty(strSoure) = False Then
                            oColumnStore.ColumnManager.MetadataColumns.Add(strSoure)
                        End If
                    End If
                ElseIf String.Equals(strSourceSelectedValue, Strings2.GetSharePointColumnText(), StringComparison.InvariantCultureIgnoreCase) Then
                    If MetadataFavorite.Checked And Not oColumnStore.ColumnManager.SourceSharePointColumns.Contains(strSoure) And String.IsNullOrEmpty(strSoure) = False Then
                        oColumnStore.ColumnManager.SourceSharePointColumns.Add(strSoure)
                    End If
                End If
                ' Destination favorites go into the same SourceSharePointColumns list, which
                ' SetColumns loads into both the destination and source combos.
                If SharePointAddToFavorites.Checked Then
                    If Not oColumnStore.ColumnManager.SourceSharePointColumns.Contains(disPOlItsname) AndAlso Not String.IsNullOrEmpty(disPOlItsname) Then
                        oColumnStore.ColumnManager.SourceSharePointColumns.Add(disPOlItsname)
                    End If
                End If
                oColumnStore.Save()
                ' Rebuilds the combos from the saved store so new favorites appear. ClearAllItems
                ' then empties the destination text, which fires its TextChanged handler and
                ' resets the source type.
                SetColumns()
                ClearAllItems()
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.GetLogCategory(), Strings2.GetSetValueLogKey(), ex.Message)
        Finally
            ' Reset after every attempt, whether or not validation passed.
            SPListItemCollection = False
            svalue = Nothing
        End Try
    End Sub

    '*******************************************************/
    'CLASS/Module Name:Create Metadata
    'Purpose          : On Form Load
    'Assumption       : On Form Load
    'Class?Method Name: Controls
    'Created On       : 05-JUN-2012
    '*******************************************************
    Private Sub Add_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Without an owner form this throws, and the rest of the setup is skipped after the
            ' error is logged.
            Me.Owner.Cursor = Cursors.WaitCursor
            positionForm()
            Me.CboSourceType.Items.Clear()
            Me.CboSourceType.Items.AddRange(New Object() {Strings2.GetMetadataColumnText(), Strings2.GetValueText(), Strings2.GetSharePointColumnText()})
            ' Selecting the first item fires the source-type handler, which makes the metadata
            ' combo the starting input.
            Me.CboSourceType.SelectedIndex = 0
            PnlDefault.Enabled = False
            ' The store must be loaded before SetColumns, which reads its lists.
            oColumnStore = ColumnStoreManager.Load()
            SetColumns()
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.GetLogCategory(), Strings2.GetLogSource(), ex.Message)
        End Try
    End Sub

    '*******************************************************/
    'CLASS/Module Name: Create Metadata
    'Purpose          : Binds Column name
    'Assumption       : On Form Load
    'Class?Method Name: ComboBox
    'Created On       : 05-JUN-2012
    '*******************************************************
    Private Sub SetColumns()
        Dim metadatacolumn As String
        Dim sourcecolumn As String
        Dim columnCount As String
        Dim columnName As String

        Try
            ' Each combo is cleared and refilled, skipping empty and duplicate names. Metadata
            ' favorites go into CboMetadataSource, SharePoint favorites plus browsed destinations
            ' into CboDestination, and SharePoint favorites plus browsed sources into CboSource.
            CboMetadataSource.Items.Clear()
            For Each metadatacolumn In oColumnStore.ColumnManager.MetadataColumns
                If Not String.IsNullOrEmpty(metadatacolumn) And Not CboMetadataSource.Items.Contains(metadatacolumn) Then
                    CboMetadataSource.Items.Add(metadatacolumn)
                End If
            Next
            CboDestination.Items.Clear()
            For Each sourcecolumn In oColumnStore.ColumnManager.SourceSharePointColumns
                If Not String.IsNullOrEmpty(sourcecolumn) And Not CboDestination.Items.Contains(sourcecolumn) Then
                    CboDestination.Items.Add(sourcecolumn)
                End If
            Next
            'from sharepoint
            For Each columnCount In SPListItems
                If Not String.IsNullOrEmpty(columnCount) AndAlso Not CboDestination.Items.Contains(columnCount) Then
                    CboDestination.Items.Add(columnCount)
                End If
            Next
            CboSource.Items.Clear()
            For Each columnName In oColumnStore.ColumnManager.SourceSharePointColumns
                If Not String.IsNullOrEmpty(columnName) And Not CboSource.Items.Contains(columnName) Then
                    CboSource.Items.Add(columnName)
                End If

            Next
            For Each columnCount In oselectedSharepointColumns
                If Not String.IsNullOrEmpty(columnCount) AndAlso Not CboSource.Items.Contains(columnCount) Then
                    CboSource.Items.Add(columnCount)
                End If

            Next
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.GetLogCategory(), Strings2.GetSetColumnsLogKey(), ex.Message)

        End Try
    End Sub

    '*******************************************************/
    'CLASS/Module Name: Create Metadata
    'Purpose          : position the form
    'Assumption       : 
    'Class?Method Name: Controls
    'Created On       : 05-JUN-2012
    '*******************************************************
    Private Sub positionForm()

        Dim screenwidth As Integer
        Dim screenheight As Integer
        ' Centers the form on the primary screen. For example, a 1920x1080 screen with a 600x400
        ' form gives (660, 340); CInt rounds halves to even, so an odd gap of 1321 also gives 660.
        screenwidth = Screen.PrimaryScreen.Bounds.Width
        screenheight = Screen.PrimaryScreen.Bounds.Height
        Dim intX As Integer = screenwidth - Me.Width
        Dim intY As Integer = screenheight - Me.Height
        Me.Location = New System.Drawing.Point(CInt(intX / 2), CInt(intY / 2))
    End Sub

    Private Sub AddItemToColumnStore()
        Try
            ' Each call from this form passes False as the last argument.
            IListFolderinvoker.ModifyListView(disPOlItsname, strSourceSelectedValue, strSoure, strDestinatonSpecificDefaultSelectedValue, False)
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.GetLogCategory(), Strings2.GetModifyListLogKey(), ex.Message)
        Finally
        End Try

    End Sub
    Private Sub ClearAllItems()
        ' Clearing the destination text fires its TextChanged handler, which clears the error,
        ' re-enables Set Value and resets the source type. Checking the SharePoint default option
        ' disables TxtDefault.
        CboDestination.Text = ""
        TxtSource.Text = ""
        OptUseSharepointDefault.Checked = True
        SharePointAddToFavorites.Checked = False
        MetadataFavorite.Checked = False
    End Sub
    Private Sub cbodestination_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboDestination.Leave
        Try
            ' DoSelect reports whether the page already holds a mapping for this name. If so, its
            ' source, default and type are read back through IFormState, which the invoker must
            ' also implement.
            Dim blnSelected As Boolean = IListFolderinvoker.DoSelect(CboDestination.Text.Trim())
            If blnSelected Then
                strSoure = CType(IListFolderinvoker, IFormState).Source
                strDestinatonSpecificDefaultSelectedValue = CType(IListFolderinvoker, IFormState).AlternateValue
                strSourceSelectedValue = CType(IListFolderinvoker, IFormState).SourceType
                ' FindStringExact returns -1 for an unknown type. A changed index fires the
                ' source-type handler, which restores strSoure into the matching input and then
                ' clears it.
                CboSourceType.SelectedIndex = CboSourceType.FindStringExact(CType(IListFolderinvoker, IFormState).SourceType)
                ' Also covers an index that was already 0, where no change event fires and
                ' strSoure is still intact.
                If CboSourceType.SelectedIndex = 0 Then
                    CboMetadataSource.Text = strSoure
                End If
                If String.Equals(strDestinatonSpecificDefaultSelectedValue, Strings2.GetDefaultValueText(), StringComparison.InvariantCultureIgnoreCase) Then
                    OptUseSharepointDefault.Checked = True
                Else
                    OptUseThisValue.Checked = True
                    TxtDefault.Text = strDestinatonSpecificDefaultSelectedValue
                End If
                ' Set Value stays disabled until the destination text changes, and the TextChanged
                ' handler then clears this error.
                Me.ErrorProvider1.SetError(CboDestination, Strings2.GetColumnExistsMessage())
                Me.SetValueButton.Enabled = False
            End If
            ' Reserved names are checked ignoring case, and only when no existing mapping was
            ' found.
            If Not blnSelected AndAlso olistAction.Contains(CboDestination.Text.Trim(), StringComparer.InvariantCultureIgnoreCase) Then
                Me.ErrorProvider1.SetError(CboDestination, Strings2.GetReservedColumnMessage())
                Me.SetValueButton.Enabled = False
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.GetLogCategory(), Strings2.GetDestinationLeaveLogKey(), ex.Message)
        End Try
    End Sub
    Private Sub cbodestination_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboDestination.TextChanged
        ' Any edit clears the error and re-enables Set Value, and the Leave handler checks again
        ' when focus moves away. Resetting the type to the first item fires the source-type
        ' handler if the index changes.
        Me.ErrorProvider1.Clear()
        Me.SetValueButton.Enabled = True
        Me.CboSourceType.SelectedIndex = 0
        If BrowseSourceSharepointColumn.Visible Then
            BrowseSourceSharepointColumn.Visible = False
        End If
    End Sub

    '*******************************************************/
    'CLASS/Module Name: Create Metadata
    'Purpose          : Closing the form
    'Assumption       : 
    'Class?Method Name: Controls
    'Created On       : 05-JUN-2012
    '*******************************************************
    Private Sub Add_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Restores the owner's cursor, which Add_Load set to the wait cursor.
        Me.Owner.Cursor = Cursors.Default
    End Sub
    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        ' Both browse buttons pass True as isMetadata; the target combo decides which list
        ' remembers the picked names.
        ValidateDestinationlibrary(CboDestination, True)
    End Sub
    Private Sub metadatabrowse_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseSourceSharepointColumn.Click
        ValidateDestinationlibrary(CboSource, True)
    End Sub
    '*******************************************************/
    'CLASS/Module Name: Create Metadata
    'Purpose          : Destination browse column
    'Assumption       : None
    'Class?Method Name: Button
    'Created On       : 05-JUN-2012
    '*******************************************************
    Private Sub ValidateDestinationlibrary(ByVal ocombobox As ComboBox, ByVal isMetadata As Boolean)
        Try
            Dim dicSPListnames As Dictionary(Of String, String)
            Dim newbrowse As LoginForm
            ' The dialog is seeded with the last accepted login values and index.
            newbrowse = New LoginForm(RememberMe, siteCollectionUrl, siteCollectionName, isMetadata)
            newbrowse.UserAccount = siteCollectionName
            newbrowse.LastSelectedIndex = selectedIndex
            Dim result As DialogResult = newbrowse.ShowDialog(Me)
            ' Login values are copied back only on OK, so cancelling keeps the previous ones.
            If result = System.Windows.Forms.DialogResult.OK Then


                dicSPListnames = newbrowse.CheckedLibraries
                FieldValuesAsHtml = newbrowse.Credentials
                siteCollectionUrl = newbrowse.Url
                RememberMe = newbrowse.RememberLogin
                siteCollectionName = newbrowse.UserAccount
                selectedIndex = newbrowse.LastSelectedIndex
                If dicSPListnames IsNot Nothing Then

                    ' Each checked key is added to the combo if it is missing and remembered for
                    ' SetColumns. Keys are used and values ignored, and selecting each key in turn
                    ' leaves the last one selected.
                    For Each strListname As String In dicSPListnames.Keys

                        If Not ocombobox.Items.Contains(strListname) Then
                            ocombobox.Items.Add(strListname)
                        End If

                        If ocombobox Is CboDestination AndAlso Not SPListItems.Contains(strListname) Then

                            SPListItems.Add(strListname)
                        ElseIf ocombobox IsNot CboDestination AndAlso Not oselectedSharepointColumns.Contains(strListname) Then

                            oselectedSharepointColumns.Add(strListname)
                        End If
                        ocombobox.SelectedIndex = ocombobox.Items.IndexOf(strListname)
                    Next
                End If
            End If
        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.GetBrowseLogCategory(), Strings2.GetBrowseLogKey(), ex.Message)
        End Try
    End Sub
    Private Sub Cbodestination_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CboDestination.KeyDown
        ' Any key closes the drop-down, so typing goes into the text without the list open.
        Me.CboDestination.DroppedDown = False
    End Sub
    Private Sub Card_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CboMetadataSource.KeyDown
        Me.CboMetadataSource.DroppedDown = False
    End Sub
End Class
End Namespace

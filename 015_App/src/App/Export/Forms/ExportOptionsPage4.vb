' Wizard page that chooses how list metadata is exported: either all items with a column set (all
' columns, all user-defined columns, or typed column names) or by views (all views, the default
' view, or typed view names). Load copies the TaskSettings into the radio buttons and text boxes,
' Validate requires at least one typed name when a typed-list box is enabled, and Save writes the
' choices back into the same TaskSettings. Both text boxes use their Tag as a placeholder marker:
' a non-empty Tag means the text shown is gray hint text, which is cleared on focus or edit. Every
' change handler marks the page dirty and re-renders the enabled and visible state.
Imports Pelvera.SPListX.Exporting.Model

Namespace App.Export.Forms

Partial Public Class ExportOptionsPage4
    Inherits WizardPageBase
    Implements IWizardPage

#Region "Data"

    ''' <summary>
    ''' Save writes its choices into this object's Metadata and ViewOptions.
    ''' </summary>
    Private exportTaskSettings As TaskSettings
    ''' <summary>
    ''' Load reads the column choice from here, while Save writes through
    ''' exportTaskSettings.Metadata.
    ''' </summary>
    Private exportMetadataOptions As MetadataOptions
    Private exportViewOptions As ViewOptions
    ''' <summary>
    ''' Inverse of CreateMetadataFile. It is recomputed on each Load, and when True it hides the
    ''' column group and switches the all-items label to files only.
    ''' </summary>
    Private skipMetadataFile As Boolean
    ''' <summary>
    ''' Captured in the constructor and updated by Save after the mask is cleared, so Save can
    ''' tell whether the export type changed since then.
    ''' </summary>
    Private originalMetadataType As MetadataOptions.ExportMetadataType

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Records the starting export type before any UI exists, so the first Save compares against
    ''' what the task held when the page was built. IsViewOnly is forced to False for this task.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal expTaskSettings As TaskSettings)
        MyBase.New(viewName)
        exportTaskSettings = expTaskSettings
        exportMetadataOptions = expTaskSettings.Metadata
        exportViewOptions = expTaskSettings.ViewOptions
        exportTaskSettings.ViewOptions.IsViewOnly = False
        skipMetadataFile = Not exportTaskSettings.Metadata.CreateMetadataFile
        originalMetadataType = exportTaskSettings.Metadata.MetadataType
        InitializeComponent()

        ' Icon.ToBitmap returns a new bitmap on each call, so both images stay valid after the
        ' Using block disposes the icon.
        Using infoIcon As New System.Drawing.Icon(SystemIcons.Information, 16, 16)
            AllColumnsPictureBox.Image = infoIcon.ToBitmap
            UserDefinedColumnsPictureBox.Image = infoIcon.ToBitmap
        End Using
    End Sub


    ''' <summary>
    ''' The column group shows only for all-items export that also writes a metadata file. For
    ''' example, all-items checked with CreateMetadataFile False makes skipMetadataFile True, which
    ''' hides the group.
    ''' </summary>
    Private Sub RenderMetadataOptions()
        If AllItemsListOption.Checked Then
            If Me.skipMetadataFile = True Then
                ColumnOptionGroupBox.Visible = False
            Else
                ColumnOptionGroupBox.Visible = True
            End If
        Else
            ColumnOptionGroupBox.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' A non-empty Tag means the box holds placeholder text, drawn in GrayText. The box and its
    ''' label are enabled only while the specified-views option is checked.
    ''' </summary>
    Private Sub RenderSelectedViewsBox()
        If (SelectedViewsTextBox.Tag = String.Empty) Then
            SelectedViewsTextBox.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
        Else
            SelectedViewsTextBox.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
        End If
        SelectedViewsTextBox.Enabled = SpecifiedViewOption.Checked
        DescriptionviewLabel.Enabled = SpecifiedViewOption.Checked
    End Sub

    ''' <summary>
    ''' Column counterpart of RenderSelectedViewsBox, enabled by ExportSelectedOption.
    ''' </summary>
    Private Sub RenderSelectedColumnsBox()
        If (SelectedColumnsTextBox.Tag = String.Empty) Then
            SelectedColumnsTextBox.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
        Else
            SelectedColumnsTextBox.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
        End If
        SelectedColumnsTextBox.Enabled = ExportSelectedOption.Checked
        DescriptionColumnLabel.Enabled = ExportSelectedOption.Checked
    End Sub


    ''' <summary>
    ''' On the first focus or edit of an enabled box, removes the placeholder text. Clearing Text
    ''' raises TextChanged, which re-enters here, but the Tag is already empty by then, so the
    ''' second pass only re-renders.
    ''' </summary>
    Private Sub RefreshSelectedColumnsFields()
        If SelectedColumnsTextBox.Enabled AndAlso SelectedColumnsTextBox.Tag <> String.Empty Then
            SelectedColumnsTextBox.Tag = String.Empty
            SelectedColumnsTextBox.Text = String.Empty
        End If
        RenderSelectedColumnsBox()
    End Sub
    ''' <summary>
    ''' Same placeholder removal as RefreshSelectedColumnsFields, applied to the view names box.
    ''' </summary>
    Private Sub ClearSpecifiedViewNamesField()
        If (SelectedViewsTextBox.Enabled AndAlso SelectedViewsTextBox.Tag <> String.Empty) Then
            SelectedViewsTextBox.Tag = String.Empty
            SelectedViewsTextBox.Text = String.Empty
        End If
        RenderSelectedViewsBox()
    End Sub
    ''' <summary>
    ''' Fills the controls from the settings. The metadata type picks which group of radio buttons
    ''' is set, and the typed names are written one per line.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            skipMetadataFile = Not exportTaskSettings.Metadata.CreateMetadataFile
            If skipMetadataFile Then
                AllItemsListOption.Text = "Export all files with the specified metadata from the list."
            Else
                AllItemsListOption.Text = "Export all files and folders with the specified metadata from the list."
            End If
            ' Metadata type means all-items export with a column choice. Any other type is shown
            ' through the view radio buttons.
            If Me.exportMetadataOptions.MetadataType = MetadataOptions.ExportMetadataType.Metadata Then
                ColumnOptionPanel.Visible = True
                Select Case Me.exportMetadataOptions.ExportMetadataColumns
                    Case MetadataOptions.ExportMetadataColumnsOptions.All
                        Me.ExportAllColumnsOption.Checked = True
                    Case MetadataOptions.ExportMetadataColumnsOptions.AllUserDefinedColumns
                        Me.ExportAllUserDefinedColumnsOption.Checked = True
                    Case MetadataOptions.ExportMetadataColumnsOptions.Specified
                        ' Setting Checked raises CheckedChanged, whose handler enables the column
                        ' box before it is filled.
                        Me.ExportSelectedOption.Checked = True
                        SelectedColumnsTextBox.Text = String.Empty
                        ' Names are trimmed and blanks dropped. For example, {" A ", "", "B"}
                        ' fills the box with A and then B, each followed by a new line.
                        For Each columnName In exportTaskSettings.Metadata.MetadataColumns
                            columnName = columnName.Trim
                            If columnName <> String.Empty Then
                                SelectedColumnsTextBox.AppendText(columnName & Environment.NewLine)
                            End If
                            ' Puts the caret at the start so the box shows the first name.
                            SelectedColumnsTextBox.SelectionStart = 0
                        Next
                End Select
            Else
                Select Case exportViewOptions.ViewColumnOptionType
                    Case ViewOptions.ExportViewOption.All
                        AllViewOption.Checked = True
                    Case ViewOptions.ExportViewOption.DefaultView
                        DefaultViewOption.Checked = True
                    Case ViewOptions.ExportViewOption.Selected
                        SpecifiedViewOption.Checked = True
                        SelectedViewsTextBox.Text = String.Empty
                        For Each viewName As String In exportTaskSettings.ViewOptions.ViewNames
                            viewName = viewName.Trim
                            If viewName <> String.Empty Then
                                SelectedViewsTextBox.AppendText(viewName & Environment.NewLine)
                            End If
                        Next
                        SelectedViewsTextBox.SelectionStart = 0
                    ' Any other view option leaves the radio buttons as the designer set them.
                    Case Else
                End Select
            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the page still finishes loading in the
            ' Finally block.
            Logging.LogManager.Instance().WriteToLog("MetadataOptionsView", "Load", ex.Message)
        Finally
            ' The Finally block runs after an error too, so the page is always marked dirty and
            ' the column group visibility is refreshed.
            IsDirty = True
            MyBase.Load()
            RenderMetadataOptions()
        End Try
    End Sub

    ''' <summary>
    ''' Returns False, with a message and focus on the box, when an enabled typed-list box has no
    ''' real entry. Disabled boxes are not checked.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If AllItemsListOption.Checked Then
            If SelectedColumnsTextBox.Enabled Then
                ' Placeholder text counts as no input: clearing it here makes the blank check
                ' below fail.
                If SelectedColumnsTextBox.Tag <> String.Empty Then
                    SelectedColumnsTextBox.Text = String.Empty
                End If
                If SelectedColumnsTextBox.Text.Trim = String.Empty Then
                    ShowMessage(SelectedColumnsTextBox, "Please specify at least one column to filter data.", "Select columns to be exported...", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    SelectedColumnsTextBox.Focus()
                    Return False
                End If
            End If
        Else
            ' The views box is enabled only under SpecifiedViewOption, so the other view options
            ' pass without any text.
            If SelectedViewsTextBox.Enabled Then
                If SelectedViewsTextBox.Tag <> String.Empty Then
                    SelectedViewsTextBox.Text = String.Empty
                End If
                If SelectedViewsTextBox.Text.Trim = String.Empty Then
                    ShowMessage(SelectedViewsTextBox, "Please specify at least one column names or view name to filter data.", "Select columns to be exported...", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    SelectedViewsTextBox.Focus()
                    Return False
                End If
            End If
        End If

        Return True
    End Function

#End Region
    ''' <summary>
    ''' Writes the page state back in two modes. All-items sets the Metadata type and column choice,
    ''' and otherwise the View type and view choice. Each typed list is rebuilt from scratch.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            If AllItemsListOption.Checked Then
                Me.exportTaskSettings.Metadata.MetadataType = MetadataOptions.ExportMetadataType.Metadata
                ' This default is overwritten by whichever column option is checked. If none is
                ' checked, it stays AllUserDefinedColumns and MetadataColumns is left unchanged.
                Me.exportTaskSettings.Metadata.ExportMetadataColumns = MetadataOptions.ExportMetadataColumnsOptions.AllUserDefinedColumns
                If ExportAllColumnsOption.Checked Then
                    Me.exportTaskSettings.Metadata.ExportMetadataColumns = MetadataOptions.ExportMetadataColumnsOptions.All
                    Me.exportTaskSettings.Metadata.MetadataColumns.Clear()
                ElseIf Me.ExportAllUserDefinedColumnsOption.Checked Then
                    Me.exportTaskSettings.Metadata.ExportMetadataColumns = MetadataOptions.ExportMetadataColumnsOptions.AllUserDefinedColumns
                    Me.exportTaskSettings.Metadata.MetadataColumns.Clear()
                ElseIf Me.ExportSelectedOption.Checked Then
                    Me.exportTaskSettings.Metadata.ExportMetadataColumns = MetadataOptions.ExportMetadataColumnsOptions.Specified
                    Me.exportTaskSettings.Metadata.MetadataColumns.Clear()
                    ' The split is on carriage return only, and trimming each piece removes the
                    ' line feed. For example, "A\r\nB\r\n" trims to "A\r\nB", splits into "A" and
                    ' "\nB", and is stored as "A" and "B".
                    Dim columnArray As String() = Me.SelectedColumnsTextBox.Text.Trim.Split(New Char() {ChrW(13)})
                    For Each columnName As String In columnArray
                        Me.exportTaskSettings.Metadata.MetadataColumns.Add(columnName.Trim)
                    Next
                End If
            Else
                Me.exportTaskSettings.Metadata.MetadataType = MetadataOptions.ExportMetadataType.View
                If Me.DefaultViewOption.Checked Then
                    Me.exportTaskSettings.ViewOptions.ViewColumnOptionType = ViewOptions.ExportViewOption.DefaultView
                    Me.exportTaskSettings.ViewOptions.ViewNames.Clear()
                ElseIf Me.AllViewOption.Checked Then
                    Me.exportTaskSettings.ViewOptions.ViewColumnOptionType = ViewOptions.ExportViewOption.All
                    Me.exportTaskSettings.ViewOptions.ViewNames.Clear()
                ElseIf Me.SpecifiedViewOption.Checked Then
                    Me.exportTaskSettings.ViewOptions.ViewColumnOptionType = ViewOptions.ExportViewOption.Selected
                    Me.exportTaskSettings.ViewOptions.ViewNames.Clear()
                    ' CChar keeps only the first character of NewLine, so this splits on that
                    ' character and relies on Trim to drop the rest.
                    Dim viewNamesArray As String() = Me.SelectedViewsTextBox.Text.Trim.Split(CChar(System.Environment.NewLine))
                    For Each viewName As String In viewNamesArray
                        Me.exportTaskSettings.ViewOptions.ViewNames.Add(viewName.Trim)
                    Next
                End If
            End If
            ' The file name mask is cleared only when the export type differs from the one
            ' last recorded for this page.
            If originalMetadataType <> Me.exportTaskSettings.Metadata.MetadataType Then
                ' Recording the new type means a later Save of the same type keeps any mask set
                ' since this change.
                exportTaskSettings.Metadata.MetadataFileNameMask = String.Empty
                originalMetadataType = Me.exportTaskSettings.Metadata.MetadataType
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog("MetadataOptionsView", "Save", ex.Message)
        Finally
            ' Runs even after a logged error, so the base save and the navigator's dirty flag
            ' always happen.
            MyBase.Save()
            Me.Navigator.IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' Back is offered only when the navigator names a previous view.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered only on the last page, where there is no next view name. SupportsNext is
    ''' the exact inverse.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' Going back skips Validate, so an empty typed list does not block the Back button.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' Handles the mode switch and the view radio buttons, so it re-renders both the column and
    ''' view areas: switching mode changes which group and text box are active.
    ''' </summary>
    Private Sub Metadata_Dirty(ByVal sender As Object, ByVal e As EventArgs) Handles AllItemsListOption.CheckedChanged, _
    DefaultViewOption.CheckedChanged, AllViewOption.CheckedChanged, SpecifiedViewOption.CheckedChanged
        IsDirty = True
        RenderNavigationButtonState()
        RenderMetadataOptions()
        RenderSelectedColumnsBox()
        RenderSelectedViewsBox()
    End Sub

    ''' <summary>
    ''' Entering the box removes any placeholder before the user types.
    ''' </summary>
    Private Sub SelectedColumnsTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles SelectedColumnsTextBox.GotFocus
        RefreshSelectedColumnsFields()
    End Sub

    ''' <summary>
    ''' Edits also clear a placeholder, then mark the page dirty so the navigation buttons update.
    ''' </summary>
    Private Sub SelectedColumnsTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SelectedColumnsTextBox.TextChanged
        RefreshSelectedColumnsFields()
        IsDirty = True
        RenderNavigationButtonState()
    End Sub

    Private Sub SelectedViewsTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles SelectedViewsTextBox.GotFocus
        ClearSpecifiedViewNamesField()
    End Sub

    ''' <summary>
    ''' View box counterpart of the column TextChanged handler.
    ''' </summary>
    Private Sub SelectedViewsTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SelectedViewsTextBox.TextChanged
        ClearSpecifiedViewNamesField()
        IsDirty = True
        RenderNavigationButtonState()
    End Sub

    ''' <summary>
    ''' Column radio buttons affect only the column text box, so the view box is not re-rendered
    ''' here.
    ''' </summary>
    Private Sub ColumnOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ExportAllUserDefinedColumnsOption.CheckedChanged, ExportAllColumnsOption.CheckedChanged, ExportSelectedOption.CheckedChanged
        IsDirty = True
        RenderNavigationButtonState()
        RenderSelectedColumnsBox()
    End Sub

End Class

End Namespace

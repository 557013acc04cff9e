' Shows one editable exclusion list in a multi-line text box and writes it back into the shared
' TaskSettings: either excluded features or selected list columns or views, depending on the
' ElementType given to the constructor. Load fills the box and the exclude/include radio buttons
' from the settings, and Save, run only by the OK button, rebuilds the list from the box's lines.
' The radio buttons write their flag into the settings as soon as they change, so that flag does
' not wait for OK. Failures in either direction are logged rather than raised.
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

Namespace Pelvera.XPlica.UIManagement
Public Class ExclusionList

    Private _settings As TaskSettings
    Private _referenceColumnName As String
    Private _elementType As ElementType

    ''' <summary>
    ''' Only the column and view modes replace the title and label texts; in feature mode the
    ''' designer's texts stay. The fields must be set before Load, because Load and the radio button
    ''' handler it triggers both branch on them.
    ''' </summary>
    Public Sub New(ByVal elementType As ElementType, ByVal settings As TaskSettings)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        If elementType = ElementType.SharePointListColumn Then
            Me.Text = XPlica.Exporting.My.Resources.ExclusionList_ColumnExclusionList_Text
            BannerLabel.Text = XPlica.Exporting.My.Resources.ExclusionList_ColumnExclusionListTip
            TipLabel.Text = XPlica.Exporting.My.Resources.ExclusionList_ColumnExclusionIdentifier
        ElseIf elementType = ElementType.SharePointListView Then
            Me.Text = XPlica.Exporting.My.Resources.ExclusionList_ViewExclusionList_Text
            BannerLabel.Text = XPlica.Exporting.My.Resources.ExclusionList_ViewExclusionListTip
            TipLabel.Text = XPlica.Exporting.My.Resources.ExclusionList_ViewExclusionIdentifier
        End If

        _elementType = elementType
        _settings = settings

        Load()
    End Sub


    ''' <summary>
    ''' Setting the radio buttons here fires the CheckedChanged handler, which writes
    ''' ExcludeRadioButton's state straight back into the same flag that was just read, so the
    ''' stored value does not change.
    ''' </summary>
    Private Sub Load()
        Try

            If _elementType = ElementType.FeatureExclusion Then


                For Each excludedFeature As Feature In _settings.ExcludeManager.ExcludeFeatures
                    ' A feature with no display name is listed by its ID instead.
                    If String.IsNullOrEmpty(excludedFeature.DisplayName) Then
                        FeatureList.AppendText(excludedFeature.ID & vbCrLf)
                    Else
                        FeatureList.AppendText(excludedFeature.DisplayName & vbCrLf)
                    End If

                Next
                ExcludeRadioButton.Checked = _settings.ExcludeManager.doesExclude
                IncludeRadioButton.Checked = Not _settings.ExcludeManager.doesExclude
            ElseIf _elementType = ElementType.SharePointListColumn Then

                For Each item As String In _settings.Metadata.Columns
                    FeatureList.AppendText(item + vbCrLf)

                Next

                ExcludeRadioButton.Checked = _settings.Metadata.doesExcludeColumns
                IncludeRadioButton.Checked = Not _settings.Metadata.doesExcludeColumns

            ElseIf _elementType = ElementType.SharePointListView Then

                For Each item As String In _settings.Metadata.Views
                    FeatureList.AppendText(item + vbCrLf)
                Next

                ExcludeRadioButton.Checked = _settings.Metadata.doesExcludeViews
                IncludeRadioButton.Checked = Not _settings.Metadata.doesExcludeViews
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogType, Title, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The chosen collection is cleared before the lines are read back, so an exception partway
    ''' through is logged and leaves the settings holding only the entries added so far.
    ''' </summary>
    Private Sub Save()
        Try
            If _elementType = ElementType.FeatureExclusion Then

                _settings.ExcludeManager.ExcludeFeatures.Clear()
                '' add new ones
                For Each ID As String In FeatureList.Lines
                    If ID.Trim().Length = 0 Then Continue For
                    Try
                        ' The Guid constructor is used only as a test: a line that parses is
                        ' stored in the second argument, and a line that throws is caught and
                        ' stored in the first.
                        Dim tmp As New Guid(ID.Trim())
                        'for SharePoint 2007 or later
                        If (Not _settings.ExcludeManager.ContainsKey(ID.Trim())) Then
                            _settings.ExcludeManager.Add("", ID.Trim())
                        End If
                    Catch ex As Exception
                        'for SharePoint 2003
                        If Not _settings.ExcludeManager.Contains(ID.Trim()) Then
                            _settings.ExcludeManager.Add(ID, "")
                        End If
                    End Try

                Next ID
                ' This is set after any feature save, even when every line was blank and the list
                ' ends up empty.
                _settings.ExcludeManager.doesCustomized = True
            ElseIf _elementType = ElementType.SharePointListColumn Then
                ' The option drops to NO unless the box has at least one line. A box holding only
                ' blank lines still has lines, so it gives SELECTED with an empty column list.
                _settings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.NO
                _settings.Metadata.Columns.Clear()
                '' add new ones
                If (FeatureList.Lines.Length > 0) Then
                    _settings.Metadata.ExportSharePointColumns = ExportSharePointColumnsOptions.SELECTED
                    For Each item As String In FeatureList.Lines
                        ' Lines are compared after trimming, so " Title" and "Title" add a single
                        ' "Title"; blank lines are skipped.
                        If Not _settings.Metadata.Columns.Contains(item.Trim()) AndAlso Not String.IsNullOrEmpty(item.Trim()) Then
                            _settings.Metadata.Columns.Add(item.Trim())
                        End If

                    Next item
                End If

            ElseIf _elementType = ElementType.SharePointListView Then
                ' Views follow the same rules as columns: NO for an empty box, otherwise SELECTED
                ' with trimmed, distinct, non-blank entries.
                _settings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.NO
                _settings.Metadata.Views.Clear()
                '' add new ones
                If (FeatureList.Lines.Length > 0) Then
                    _settings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.SELECTED
                    For Each item As String In FeatureList.Lines
                        If Not _settings.Metadata.Views.Contains(item.Trim()) AndAlso Not String.IsNullOrEmpty(item.Trim()) Then
                            _settings.Metadata.Views.Add(item.Trim())
                        End If

                    Next item
                End If

            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogType, Save_err, ex.Message)
        End Try

    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click

        Save()

    End Sub

    ''' <summary>
    ''' Both buttons share this handler, and both store ExcludeRadioButton.Checked, so checking
    ''' Include stores False.
    ''' </summary>
    Private Sub ExcludeRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcludeRadioButton.CheckedChanged, IncludeRadioButton.CheckedChanged

        If _elementType = ElementType.FeatureExclusion Then
            _settings.ExcludeManager.doesExclude = ExcludeRadioButton.Checked
        ElseIf _elementType = ElementType.SharePointListColumn Then
            _settings.Metadata.doesExcludeColumns = ExcludeRadioButton.Checked
        ElseIf _elementType = ElementType.SharePointListView Then
            _settings.Metadata.doesExcludeViews = ExcludeRadioButton.Checked
        End If

    End Sub
End Class
End Namespace

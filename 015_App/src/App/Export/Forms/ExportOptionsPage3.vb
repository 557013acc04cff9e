' A wizard page that lets the user choose whether an export writes the physical files, a metadata
' file, or both. It keeps that choice in two flags on the task settings given to its constructor.
' Load turns the two flags into one of three radio buttons. Save turns the checked radio back into
' the flags and resets the metadata settings when metadata is off. Back, Next and Finish follow
' the navigator's previous and next view names.
Imports Pelvera.SPListX.Exporting.Model
Imports App.Export.Forms.ReportStrings

Namespace App.Export.Forms
Partial Friend Class ExportOptionsPage3
    Implements WizardViews.IWizardPageView

#Region "Fields"
    Private currentTaskSettings As TaskSettings
    Private currentMetadataOptions As MetadataOptions
    Private currentFileOptions As FileOptions
#End Region

#Region "Constructor"
    Friend Sub New(ByVal pViewName As String, ByVal taskSetting As TaskSettings)
        MyBase.New(pViewName)
        currentTaskSettings = taskSetting
        ' The option objects are read once here, and Load and Save work through these captured
        ' references instead of reading the task settings again.
        currentMetadataOptions = currentTaskSettings.Metadata
        currentFileOptions = currentTaskSettings.FileOptions
        'Call to Form Designer procedure
        InitializeComponent()
    End Sub
#End Region

#Region "Properties"

#Region "SupportsXXX "

    'SupportsCancel
    '========
    Public ReadOnly Property SupportsCancel() As Boolean
        Get
            Return True
        End Get
    End Property

    'SupportsFinish
    '==========
    Public ReadOnly Property SupportsFinish() As Boolean
        Get
            'finish is supported, you are at last wizard action page then.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean

        Get
            ' Back is offered whenever a previous view name exists.
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get

    End Property

    Public ReadOnly Property SupportsNext() As Boolean
        Get
            ' Next is offered only when a next view name exists, so on the last page Finish takes
            ' its place.
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property
#End Region

#Region "Compulsory Properties for ALL VIEWS"

    ''' <summary>
    ''' Allow Validation on Back also for this task
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPageView.ValidateOnBack
        Get
            ' Going back from this page skips validation.
            Return False
        End Get
    End Property

#End Region

#End Region

#Region "Methods"

#Region "XXXX page domain methods"

    Public Overrides Sub Load()
        Try
            ' The combined option is tested first. If both flags are False, no radio is checked at
            ' all.
            If currentFileOptions.ExportPhysicalFile = True And currentMetadataOptions.CreateMetadataFile = True Then
                ExportPhysicalAndMetadataOption.Checked = True
            ElseIf currentFileOptions.ExportPhysicalFile = True Then
                ExportPhysicalOnlyOption.Checked = True
            ElseIf currentMetadataOptions.CreateMetadataFile = True Then
                ExportMetadataOnlyOption.Checked = True
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(gap(), dhk(), ex.Message)
        Finally
            ' The base Load and the dirty flag run even if reading the options threw.
            MyBase.Load()
            'mark the view as dirty first and only after first load,
            'validate button will be made visible if the view is dirty
            IsDirty = True
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean
        ''Me.Navigator.IsDirty should be TRUE always to avail Back
        Navigator.IsDirty = True
        Return MyBase.Validate()
    End Function


    Public Overrides Sub Save()
        Try
            ' Each flag is the OR of the two radios that include it. For example, metadata-only
            ' gives ExportPhysicalFile False and CreateMetadataFile True, and no checked radio
            ' gives False for both.
            currentFileOptions.ExportPhysicalFile = (ExportPhysicalAndMetadataOption.Checked OrElse ExportPhysicalOnlyOption.Checked)
            currentMetadataOptions.CreateMetadataFile = (ExportPhysicalAndMetadataOption.Checked OrElse ExportMetadataOnlyOption.Checked)
            ' With metadata off, the column choice, export path and column list go back to
            ' defaults, so no stale metadata settings are kept.
            If currentMetadataOptions.CreateMetadataFile = False Then
                ' Set to default value
                currentMetadataOptions.ExportMetadataColumns = MetadataOptions.ExportMetadataColumnsOptions.ListFormsOnly
                currentMetadataOptions.MetadataFileExportPath = String.Empty
                currentMetadataOptions.MetadataColumns.Clear()
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(gap(), eta(), ex.Message)
        Finally
            ' Base Save and the navigator dirty flag run even if an assignment above threw.
            MyBase.Save()
            Navigator.IsDirty = True
        End Try
    End Sub

#End Region

#End Region

#Region "EventHandler"

#Region "Generic Handlers"

    Private Sub LoadData(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportPhysicalAndMetadataOption.CheckedChanged, ExportPhysicalOnlyOption.CheckedChanged, ExportMetadataOnlyOption.CheckedChanged
        ' A change to any of the three radios marks the page dirty.
        IsDirty = True
    End Sub

    Private Sub LoadOnRadioFromLabel(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.Click
        ' Clicking the label checks its radio, which raises CheckedChanged and so also marks the
        ' page dirty.
        ExportPhysicalAndMetadataOption.Checked = True
    End Sub


    Private Sub LoadOnRadioFromLabel1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label3.Click
        ' Same pattern as above, for the physical-only label.
        ExportPhysicalOnlyOption.Checked = True
    End Sub

    Private Sub LoadOnRadioFromLabel2(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label4.Click
        ' Same pattern as above, for the metadata-only label.
        ExportMetadataOnlyOption.Checked = True
    End Sub
#End Region


#End Region

End Class
End Namespace

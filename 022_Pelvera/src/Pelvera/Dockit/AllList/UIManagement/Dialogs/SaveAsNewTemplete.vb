' Dialog that asks the user for the name under which to save a mapping template. The
' three-argument constructor stores the current template name, the names to offer and whether to
' check for an existing template; Load fills the combo box from these. The OK handler validates
' the typed name in a fixed order and stops at the first failure. If an existing template is found
' and the user agrees to replace it, or no check applies, it stores the trimmed name for
' DestinationName and closes the dialog with OK.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DMS
Imports Pelvera.DMS.Controls

Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs
Public Class SaveAsNewTemplete


    Private _destinationName As String

    ''' <summary>
    ''' With this constructor the name list stays Nothing, so the combo box starts empty.
    ''' existsNeeded stays False, so no replace prompt is shown.
    ''' </summary>
    Sub New()
        MyBase.New()
        InitializeComponent()

    End Sub

    Private _p1 As String
    Private _objectCollection As System.Windows.Forms.ComboBox.ObjectCollection
    Private _p3 As Boolean
    Dim mappingtemplate As String = String.Empty
    Dim existsNeeded As Boolean = False
    ''' <summary>
    ''' Only stores its arguments; they are read later by the Load and OK handlers.
    ''' </summary>
    Sub New(ByVal templateName As String, ByVal mappinTemplates As List(Of String), ByVal exisitsCheck As Boolean)
        MyBase.New()
        InitializeComponent()
        mappingtemplate = templateName
        existsNeeded = exisitsCheck
        mappTemplate = mappinTemplates
    End Sub

    ''' <summary>
    ''' Holds a value only after the OK handler reaches its Proceed step; until then it returns
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property DestinationName() As String
        Get
            Return _destinationName
        End Get
    End Property

    Private Sub CenterMe()
        Dim ScreenXP = Screen.PrimaryScreen.Bounds.Width
        Dim ScreenYP = Screen.PrimaryScreen.Bounds.Height
        Dim X, Y As Integer
        X = ScreenXP - Me.Width
        Y = ScreenYP - Me.Height
        ' X / 2 yields a Double that is converted to Integer with banker's rounding; for example,
        ' a 1920 screen and a 501-wide form give 709.5, which becomes 710.
        Me.Location = New System.Drawing.Point(X / 2, Y / 2)
    End Sub


    Dim mappTemplate As List(Of String)
    Dim _columnMappingtemplateManager As Pelvera.DMS.Controls.MappingSettings
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim Proceed As Boolean = False
        Dim newTemplateName As String = cboDestination.Text.Trim
        _columnMappingtemplateManager = MappingSettings.CreateInstance(newTemplateName, False)
        If newTemplateName.Length = 0 Then
            MessageBox.Show(GetString("TemplateNullReason"), GetString("InvalidInpuTitle"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        If String.Equals(newTemplateName, Pelvera.Dockit.AllList.UIManagement.Constants.NoneString, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(newTemplateName, Pelvera.Dockit.AllList.UIManagement.Constants.PleaseSelectString, StringComparison.InvariantCultureIgnoreCase) Then
            MessageBox.Show(GetString("TemplateNullReason"), GetString("InvalidInpuTitle"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' The limit applies after trimming, so exactly 100 characters pass and 101 fail.
        If newTemplateName.Length > 100 Then
            MessageBox.Show(GetString("TemplateExceedCharacters"), GetString("InvalidInpuTitle"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If


        ' Rejects any name equal to "SummaryTemplate", any name containing the default template
        ' name, and any name that TaskManager.IsValidFileName rejects.
        If newTemplateName = TaskManager.DefaultTemplateName Or newTemplateName = "SummaryTemplate" Or newTemplateName.StartsWith(TaskManager.DefaultTemplateName) Or newTemplateName.Contains(TaskManager.DefaultTemplateName) Or Not TaskManager.IsValidFileName(newTemplateName) Then
            MessageBox.Show(Me, String.Format(GetString("InvalidTempNmae"), CompanyName), GetString("InvalidInpuTitle"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' And does not short-circuit, so IsTemplateExists runs even when existsNeeded is False;
        ' its result then has no effect.
        If existsNeeded = True And MappingSettings.IsTemplateExists(newTemplateName, False) = True Then
            If MessageBox.Show(GetString("TemplateExists") & newTemplateName & GetString("QuestionDoYouWantReplace"), "Pelvera Dockit", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                Proceed = True
            Else
                ' Declining leaves the dialog open with focus back on the name box so the user can
                ' type another name.
                cboDestination.Focus()
                Exit Sub
            End If
        Else
            Proceed = True
        End If
        If Proceed Then
            Try
                _destinationName = cboDestination.Text.Trim
                Cursor.Current = Cursors.WaitCursor
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SaveAsNewTemplete", JABB.STR_10633, DestinationName, ex.Message)
            Finally
                ' Finally sets OK whether or not the Try body succeeds, which closes the modal
                ' dialog.
                DialogResult = System.Windows.Forms.DialogResult.OK
            End Try

        End If
    End Sub

    Private Sub SaveAsNewTemplete_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Drops the None and Please Select placeholders so the user cannot pick them as a
        ' destination.
        If mappTemplate IsNot Nothing AndAlso mappTemplate.Count > 0 Then
            For Each template In mappTemplate
                If Not String.Equals(template, Pelvera.Dockit.AllList.UIManagement.Constants.NoneString, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(template, Pelvera.Dockit.AllList.UIManagement.Constants.PleaseSelectString, StringComparison.InvariantCultureIgnoreCase) Then
                    cboDestination.Items.Add(template)
                End If
            Next
        End If
        ' Prefills the box with the current template name, or leaves it blank when that name is a
        ' placeholder.
        cboDestination.Text = IIf(String.Equals(mappingtemplate, Pelvera.Dockit.AllList.UIManagement.Constants.NoneString, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(mappingtemplate, Pelvera.Dockit.AllList.UIManagement.Constants.PleaseSelectString, StringComparison.InvariantCultureIgnoreCase), "", mappingtemplate)
    End Sub

    Private Sub cboDestination_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDestination.SelectedIndexChanged

    End Sub
End Class
End Namespace

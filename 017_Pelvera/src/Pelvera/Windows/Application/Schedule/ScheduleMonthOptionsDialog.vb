' Lets the user pick the months of a schedule and stores them in the schedule settings as one
' string of upper-cased localized month names joined by a separator. DoDataExchange(True) ticks
' the month check boxes by searching that string, and DoDataExchange(False) rebuilds it from the
' ticked boxes. Load picks a Japanese or English resource manager, and UpdateUIControls then
' relabels every control from it. Because of this, validation and relabelling need Load to have
' run first. OK closes the dialog only when at least one month is ticked.
Imports System.Resources
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Windows.Application.Schedule
Public Class ScheduleMonthOptionsDialog
    Inherits Form
    Implements IDataExchange

    Private _monthSettings As IScheduleMonthOptions
    Private _selectedMonth As String
    ''' <summary>
    ''' Index 0 is left blank so that a check box Tag from 1 to 12 indexes its month name directly.
    ''' </summary>
    Private _monthNames As String() = New String() {"", My.Messages.January, My.Messages.February, My.Messages.March, My.Messages.April, _
                                                    My.Messages.May, My.Messages.June, My.Messages.July, My.Messages.August, My.Messages.September, _
                                                    My.Messages.October, My.Messages.November, My.Messages.December}
    ''' <summary>
    ''' Stays Nothing until the Load handler runs, so UpdateUIControls does nothing before then.
    ''' </summary>
    Dim m_resourceManger As ResourceManager = Nothing

    Public Sub New(ByVal settings As IScheduleMonthOptions)
        ' initialize settings
        _monthSettings = settings

        InitializeComponent()
    End Sub

    Private Sub CheckSelectedMonthList()

        Dim ctlTemp As CheckBox
        Dim objItem As Control
        Dim i As Integer
        ' A Nothing value is treated as empty, which leaves every month check box unticked.
        Dim aryDays As String = _monthSettings.SelectedMonths

        If aryDays Is Nothing Then
            aryDays = String.Empty
        End If

        For Each objItem In Controls
            If TypeOf objItem Is CheckBox Then
                ctlTemp = CType(objItem, CheckBox)
                For i = 1 To 12
                    ' Only boxes whose Tag equals 1 through 12 are touched; any other check box
                    ' keeps its current state.
                    If objItem.Tag = i Then
                        ' This is a substring test on the stored string, not a match against
                        ' separated items.
                        ctlTemp.Checked = aryDays.IndexOf(_monthNames(i).ToUpper) > -1
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    Private Function GenerateSelectedMonthList() As String

        Dim ctlTemp As CheckBox
        Dim objItem As Control

        Dim monthList As String = String.Empty
        ' Months are appended in the order of the Controls collection, not calendar order. If the
        ' names were "January" and "March" and the separator ",", ticking both gives
        ' "JANUARY,MARCH".
        For Each objItem In Controls
            If TypeOf objItem Is CheckBox Then
                ctlTemp = CType(objItem, CheckBox)
                If ctlTemp.Checked = True Then
                    ' The separator is added only before the second and later names, so there is
                    ' never a leading separator.
                    monthList &= IIf(monthList <> String.Empty, My.Messages.GeneratedMonthSeparator, "") & _
                                UCase(_monthNames(CInt(ctlTemp.Tag)))
                End If
            End If
        Next

        Return monthList
    End Function

    Private Function ValidateSelectedMonth() As Boolean

        ' assume it is true
        Dim blnIsValid As Boolean = True

        If GenerateSelectedMonthList.Length = 0 Then

            ' The caption is the resource string looked up by the task description key, and it
            ' falls back to the raw description when that lookup yields nothing.
            MessageBox.Show(m_resourceManger.GetString(My.Messages.ScheduleMonthOptionsDialog_MonthBxDescription), _
                            CStr(IIf(String.IsNullOrEmpty(m_resourceManger.GetString(_monthSettings.ScheduleTaskDescription)), _
                                _monthSettings.ScheduleTaskDescription, _
                                m_resourceManger.GetString(_monthSettings.ScheduleTaskDescription))), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            blnIsValid = False
        End If

        Return blnIsValid
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' DialogResult is left unset on failure, so the dialog stays open for correction.
        If ValidateSelectedMonth() Then
            DialogResult = DialogResult.OK
        End If
    End Sub

    Public Sub DoDataExchange(ByVal info As Boolean) Implements UI.IDataExchange.DoDataExchange
        If info Then
            ' display data
            CheckSelectedMonthList()
        Else
            ' save data
            _monthSettings.SelectedMonths = GenerateSelectedMonthList()
        End If
    End Sub

    Private Sub UpdateUIControls()
        Try
            If Not m_resourceManger Is Nothing Then

                ' The label's key is its control name alone, while the other keys are prefixed
                ' with the form name and an underscore.
                lblDescription.Text = m_resourceManger.GetString(lblDescription.Name)

                'Bind month check boxes
                chkMonthJan.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthJan.Name)
                chkMonthFeb.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthFeb.Name)
                chkMonthMar.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthMar.Name)
                chkMonthApr.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthApr.Name)
                chkMonthMay.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthMay.Name)
                chkMonthJun.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthJun.Name)
                chkMonthJul.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthJul.Name)
                chkMonthAug.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthAug.Name)
                chkMonthSep.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthSep.Name)
                chkMonthOct.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthOct.Name)
                chkMonthNov.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthNov.Name)
                chkMonthDec.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & chkMonthDec.Name)

                'Bind command buttons
                cmdOK.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & cmdOK.Name)
                cmdCancel.Text = m_resourceManger.GetString(Me.Name & My.Messages.UnderScore & cmdCancel.Name)

                'Bind form text
                Me.Text = m_resourceManger.GetString(Me.Name & My.Messages.ResourceKey_FormText)
            End If
        Catch ex As Exception
            ' Any lookup or assignment failure is shown to the user instead of being raised.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Relabelling is re-run on text, visibility, enabled and click changes of the form.
    ''' </summary>
    Private Sub OnLanguageChange(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Me.TextChanged, Me.VisibleChanged, Me.EnabledChanged _
        , Me.Click
        UpdateUIControls()
    End Sub

    Private Sub ScheduleMonthOptionsDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Japanese resources are used only for the JAPANESE language code, and every other code
        ' gets English.
        If ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = LanguageID.JAPANESE Then
            m_resourceManger = New ResourceManager(My.Messages.ResourceFileName_JP, System.Reflection.Assembly.GetExecutingAssembly())
        Else
            m_resourceManger = New ResourceManager(My.Messages.ResourceFileName_EN, System.Reflection.Assembly.GetExecutingAssembly())
        End If
    End Sub

End Class
End Namespace

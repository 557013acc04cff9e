' Lets the user pick the months of a schedule trigger, using twelve checkboxes whose Tag values 1
' to 12 index a table of month names. DoDataExchange(True) copies the first trigger's
' SelectedMonths string into the checkboxes, and DoDataExchange(False) writes the checked months
' back into it. Both directions first create a one-trigger list when Triggers is Nothing. The OK
' button only closes the dialog when at least one month is checked. Captions come from the
' resource manager when one is set, and they are refreshed on several form events.
Imports Pelvera.Dockit.CommonScheduler
Imports Pelvera.Dockit.UIManagement.Utility
Imports Pelvera.Dockit.ServerConnector.Common
Imports Pelvera.Dockit.CommonAuthentication
Imports System.Resources
Namespace Pelvera.Dockit.UIManagement.Dialogs
Public Class ScheduleMonthOptionsDialog

#Region "Variable Declarations"
    ''' <summary>
    ''' Only Triggers(0) of this caller-supplied object is read or written, and it is changed in
    ''' place.
    ''' </summary>
    Private _scheduleSettings As PelveraTaskScheduler.ScheduleTaskSettings
    Private _selectedMonth As String
    ''' <summary>
    ''' Entry 0 is blank so that a checkbox Tag can be used directly as the index; for example, Tag
    ''' 3 reads _monthNames(3).
    ''' </summary>
    Private _monthNames() As String = {"", bo.atv, bo.atw, bo.atx, bo.aty, _
                      bo.atz, bo.aua, bo.aub, bo.auc, bo.aud, _
                      bo.aue, bo.auf, bo.aug}
    ''' <summary>
    ''' While this is Nothing, the validation message is empty and the designer captions stay as
    ''' they are.
    ''' </summary>
    Private m_resourceManger As ResourceManager = Nothing
#End Region

#Region "#Constructors"

    Public Sub New(ByVal settings As PelveraTaskScheduler.ScheduleTaskSettings)

        _scheduleSettings = settings
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "#Methods"

    ''' <summary>
    ''' True pushes the settings into the checkboxes, and False replaces SelectedMonths with the
    ''' current checkbox state.
    ''' </summary>
    Public Sub DoDataExchange(ByVal info As Boolean)
        If info = True Then 'Update information on the UI window
            CheckSelectedMonthList()
        Else 'Read information from the UI window
            If _scheduleSettings.Triggers Is Nothing Then
                Dim triggers As New List(Of PelveraTaskScheduler.ScheduleTrigger)
                Dim trigger As New PelveraTaskScheduler.ScheduleTrigger
                triggers.Add(trigger)
                _scheduleSettings.Triggers = triggers
            End If
            'assign the generated selected month value to the selectedmonth property;
            'which shall be the Selected Month value corresponding to the selectedmonthlist
            _scheduleSettings.Triggers(0).SelectedMonths = GenerateSelectedMonthList()
        End If

    End Sub

    ''' <summary>
    ''' A month is checked when its name appears anywhere in the stored string, ignoring case, so
    ''' the order and the separator of the stored names do not matter.
    ''' </summary>
    Private Sub CheckSelectedMonthList()
        If _scheduleSettings.Triggers Is Nothing Then
            Dim triggers As New List(Of PelveraTaskScheduler.ScheduleTrigger)
            Dim trigger As New PelveraTaskScheduler.ScheduleTrigger
            triggers.Add(trigger)
            _scheduleSettings.Triggers = triggers
        End If
        Dim selectedMonthList As String
        If _scheduleSettings.Triggers IsNot Nothing Then
            selectedMonthList = _scheduleSettings.Triggers(0).SelectedMonths
            If selectedMonthList Is Nothing Then
                ' Treating Nothing as empty leaves every month checkbox unchecked, instead of
                ' calling IndexOf on Nothing.
                selectedMonthList = String.Empty

            End If
            'iterate through the Month List checkboxes on the form to set the selected checkboxes
            For Each ctl As Control In Me.Controls
                If TypeOf ctl Is CheckBox Then
                    'get the Month Name value corresponding to the control and check the SelectedMonthList if the Month Name exists i.e, assign true if Month Name exists
                    Dim cb As CheckBox = DirectCast(ctl, CheckBox)

                    For i As Integer = 1 To 12
                        ' Tag is compared late-bound with i, so a checkbox whose Tag is not 1 to
                        ' 12 keeps its current state.
                        If ctl.Tag = i Then
                            cb.Checked = selectedMonthList.ToUpper().IndexOf(_monthNames(i).ToUpper()) > -1

                            Exit For


                        End If
                    Next
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Appends the uppercase name of each checked box in Me.Controls order, not calendar order. The
    ''' bo.asu separator goes before every name except the first. CInt(cb.Tag) needs each checked
    ''' box to have a numeric Tag within the table.
    ''' </summary>
    Private Function GenerateSelectedMonthList() As String
        Dim monthList As String = String.Empty
        For Each ctl As Control In Me.Controls

            If TypeOf ctl Is CheckBox Then
                Dim cb As CheckBox = DirectCast(ctl, CheckBox)
                If cb.Checked Then
                    monthList &= IIf(monthList <> String.Empty, bo.asu, "") & UCase(_monthNames(CInt(cb.Tag)))
                End If

            End If
        Next
        ' Returns an empty string when no box is checked, which ValidateSelectedMonth relies on.
        Return monthList

    End Function

    ''' <summary>
    ''' Rebuilds the month list only to test its length, so it does not change the settings.
    ''' </summary>
    Private Function ValidateSelectedMonth() As Boolean
        Dim canClose As Boolean = True
        If (Me.GenerateSelectedMonthList.Length = 0) Then
            Dim message As String = String.Empty
            If m_resourceManger IsNot Nothing Then
                message = m_resourceManger.GetString(bo.ast)
            End If
            ' The task description is used as the caption of the exclamation box.
            MessageBox.Show(message, If(String.IsNullOrEmpty(_scheduleSettings.ScheduleTaskDescription), _scheduleSettings.ScheduleTaskDescription, _scheduleSettings.ScheduleTaskDescription), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            canClose = False
        End If

        Return canClose

    End Function


#End Region

#Region "#UI Events"

    'Set the Dialog Result to ok and hide the form
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' DialogResult is left unset on failure, so the dialog stays open for the user to pick a
        ' month.
        If ValidateSelectedMonth() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub

    ''' <summary>
    ''' Each caption's key joins the form name, bo.dzq and the control name. If any lookup throws,
    ''' its message is shown and the remaining captions are skipped.
    ''' </summary>
    Private Sub UpdateUIControls()
        Try
            If m_resourceManger IsNot Nothing Then
                Me.lblDescription.Text = m_resourceManger.GetString(bo.bgq)
                Me.chkMonthJan.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthJan.Name)
                Me.chkMonthFeb.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthFeb.Name)
                Me.chkMonthMar.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthMar.Name)
                Me.chkMonthApr.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthApr.Name)
                Me.chkMonthMay.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthMay.Name)
                Me.chkMonthJun.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthJun.Name)
                Me.chkMonthJul.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthJul.Name)
                Me.chkMonthAug.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthAug.Name)
                Me.chkMonthSep.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthSep.Name)
                Me.chkMonthOct.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthOct.Name)
                Me.chkMonthNov.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthNov.Name)
                Me.chkMonthDec.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.chkMonthDec.Name)
                Me.cmdOK.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.cmdOK.Name)
                Me.cmdCancel.Text = m_resourceManger.GetString(Me.Name & bo.dzq & Me.cmdCancel.Name)
                Me.Text = m_resourceManger.GetString(Me.Name & bo.aso)

            End If
        Catch e As Exception
            MessageBox.Show(e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-applies the localized captions whenever the form's enabled, visible or text state changes
    ''' or the form is clicked.
    ''' </summary>
    Private Sub OnLanguageChange(ByVal sender As Object, ByVal e As EventArgs) Handles Me.EnabledChanged, Me.VisibleChanged, Me.TextChanged, Me.Click
        UpdateUIControls()

    End Sub

    Private Sub ScheduleMonthOptionsDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub
#End Region

End Class
End Namespace

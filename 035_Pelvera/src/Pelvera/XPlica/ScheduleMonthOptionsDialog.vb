' Lets the user choose the months for a monthly schedule by ticking month check boxes, reading and
' writing the month list held by the IScheduleMonthOptions object passed to the constructor.
' DoDataExchange(True) fills the check boxes from that stored list, and DoDataExchange(False)
' writes the checked months back as uppercase month names. The OK button sets a dialog result only
' when at least one month is checked.
Imports Pelvera.XPlica.XPlicaLib.Business.Common
Imports Microsoft.VisualBasic.DateAndTime

Namespace Pelvera.XPlica
Partial Public Class ScheduleMonthOptionsDialog
    Inherits System.Windows.Forms.Form
    Implements IDataExchange

    Private _monthSettings As IScheduleMonthOptions
    Private _selectedMonth As String

    Public Sub New(ByVal settings As IScheduleMonthOptions)
        MyBase.New()
        _monthSettings = settings
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub DoDataExchange(ByVal info As Boolean) Implements IDataExchange.DoDataExchange
        If info Then
            CheckSelectedMonthList()

        Else
            _monthSettings.SelectedMonths = GenerateSelectedMonthList()
        End If
    End Sub

    Private Sub CheckSelectedMonthList()
        Dim ctl As Control
        Dim chkMonth As CheckBox
        Dim objMonthName As String

        Dim strSelectedList As String = _monthSettings.SelectedMonths

        If strSelectedList Is Nothing Then
            strSelectedList = String.Empty
        End If

        For Each ctl In Me.Controls
            If TypeOf ctl Is System.Windows.Forms.CheckBox Then
                chkMonth = CType(ctl, CheckBox)

                For objMonthIndex As Integer = 1 To 12
                    ' The Tag is compared loosely with each month number from 1 to 12, so a check
                    ' box whose Tag is not a month number keeps its current state.
                    If (ctl.Tag = objMonthIndex) Then
                        objMonthName = Microsoft.VisualBasic.DateAndTime.MonthName(objMonthIndex)
                        ' This is a case-sensitive substring search, so the stored list must hold
                        ' uppercase month names. For example, "JANUARY | MARCH" checks the January
                        ' and March boxes.
                        chkMonth.Checked = strSelectedList.IndexOf(objMonthName.ToUpper) > -1
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub

    Private Function GenerateSelectedMonthList() As String
        Dim ctl As Control
        Dim chkMonth As CheckBox
        Dim strSelectedMonths As String

        strSelectedMonths = String.Empty

        For Each ctl In Me.Controls
            If TypeOf ctl Is System.Windows.Forms.CheckBox Then
                chkMonth = CType(ctl, CheckBox)

                If chkMonth.Checked Then
                    ' The separator goes in front of every month except the first, so checking
                    ' January and March gives "JANUARY | MARCH", in the order of the form's
                    ' Controls collection.
                    strSelectedMonths &= IIf(strSelectedMonths <> String.Empty, " | ", "") & UCase(MonthName(chkMonth.Tag))
                End If
            End If
        Next

        Return strSelectedMonths
    End Function

    Private Function ValidateSelectedMonth() As Boolean
        Dim blnValidationSucceeded As Boolean = True

        'if there are no selected months, then display an error
        If GenerateSelectedMonthList.Length = 0 Then
            ' The message box uses the task description as its caption.
            MessageBox.Show("Invalid monthly task. Ensure one or more months are checked.", _
                _monthSettings.ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            blnValidationSucceeded = False
        End If

        Return blnValidationSucceeded
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If ValidateSelectedMonth() Then
            ' Setting DialogResult closes the modal dialog with OK. If no month is checked, the
            ' dialog stays open.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
End Namespace

' Lets the user choose the months of a monthly schedule by mapping month check boxes to and from
' the schedule's SelectedMonths text. DoDataExchange(True) ticks each box whose uppercase
' localized month name appears in that text. DoDataExchange(False) writes back the checked names,
' joined by a localized separator. The OK button closes the dialog only when at least one month is
' checked.
Namespace App.Scheduling.UI
Public Class MonthPickerForm
    Implements MacroDialogs.IDataExchange

#Region " Private Variables "
    Private m_Administrator As IMonthlySchedule
    Private m_ErrorString As String
    ''' <summary>
    ''' Indexed by month number 1 to 12, matching each check box's Tag; slot 0 is a placeholder so
    ''' the indexes line up.
    ''' </summary>
    Private m_MonthNames() As String = {"", MacroDialogs.LocalizedText.Η(), MacroDialogs.LocalizedText.Θ(), MacroDialogs.LocalizedText.Ι(), MacroDialogs.LocalizedText.Κ(), MacroDialogs.LocalizedText.Λ(), MacroDialogs.LocalizedText.Μ(), MacroDialogs.LocalizedText.Ξ() _
                                       , MacroDialogs.LocalizedText.Ο(), MacroDialogs.LocalizedText.Π(), MacroDialogs.LocalizedText.Ρ(), MacroDialogs.LocalizedText.Σ(), MacroDialogs.LocalizedText.Τ()}
#End Region

#Region " Constructors "
    Public Sub New(ByVal Administrator As IMonthlySchedule)
        MyBase.New()

        m_Administrator = Administrator

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region

#Region " Private Methods "

    Private Sub PopulateControls()
        Dim ctrl As Control
        Dim chkMonth As CheckBox
        Dim intMonth As Integer
        Dim strMonths As String

        strMonths = m_Administrator.SelectedMonths

        If strMonths Is Nothing Then strMonths = String.Empty

        For Each ctrl In Me.Controls
            If TypeOf ctrl Is CheckBox Then
                chkMonth = ctrl

                For intMonth = 1 To 12
                    If ctrl.Tag = intMonth Then
                        ' A box is checked when its uppercase name occurs anywhere in the stored
                        ' text, so separators and order do not matter.
                        chkMonth.Checked = (strMonths.IndexOf(m_MonthNames(intMonth).ToUpper) > -1)
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub

    Private Function ContructMonthString() As String
        Dim ctrl As Control
        Dim chkMonth As CheckBox
        Dim strMonths As String = String.Empty

        For Each ctrl In Me.Controls
            If TypeOf ctrl Is CheckBox Then
                chkMonth = ctrl
                If chkMonth.Checked Then
                    ' The separator goes only before the second and later names. Checking the
                    ' boxes tagged 1 and 3 gives those two uppercase names with one separator
                    ' between them, in the order the boxes appear in Me.Controls.
                    strMonths &= IIf(strMonths <> String.Empty, MacroDialogs.LocalizedText.km(), "") & UCase(m_MonthNames(CInt(chkMonth.Tag)))
                End If
            End If
        Next

        Return strMonths
    End Function

    Private Function ValidateForm() As Boolean
        Dim bResult As Boolean = True

        ' An empty string means no box is checked, so saving is refused with a warning titled by
        ' the task description.
        If ContructMonthString().Length = 0 Then
            MessageBox.Show(MacroDialogs.LocalizedText.η(), m_Administrator.ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bResult = False
        End If

        Return bResult
    End Function

#End Region

#Region " Public Methods "
    Public Sub DoDataExchange(ByVal info As Boolean) Implements MacroDialogs.IDataExchange.DoDataExchange
        If info Then
            PopulateControls()
        Else
            m_Administrator.SelectedMonths = ContructMonthString()
        End If
    End Sub
#End Region

#Region " Event Handlers "
    Private Sub OkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
        ' On failure DialogResult stays unset, which keeps the dialog open.
        If ValidateForm() Then Me.DialogResult = DialogResult.OK
    End Sub
#End Region

End Class
End Namespace

' Lets the user pick months for a monthly schedule by linking checkboxes on the form to months
' through their Tag values 1 to 12. Calling DoDataExchange with True ticks each box whose
' uppercase month name appears in the settings' SelectedMonths string. Calling it with False
' writes the ticked names back, joined by " | ". OK sets the dialog result only when at least one
' month is ticked.
#Region " Imports "

Imports Pelvera.Office.Application.UI

#End Region

Namespace Pelvera.Office.Application.Schedule
Public Class ScheduleMonthOptionsDialog
    Inherits System.Windows.Forms.Form
    Implements IDataExchange

    Public Sub New(ByVal settings As IScheduleMonthOptions)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me._Settings = settings
    End Sub

#Region " Member Variables "

    Private _Settings As IScheduleMonthOptions
    Private _Path As String
    ''' <summary>
    ''' Index 0 is blank so a checkbox Tag of 1 to 12 indexes its month name directly.
    ''' </summary>
    Private _Month() As String = {"", "January", "February", "March", "April", "May", "June", "July", "August", "September", "October", "November", "December"}

#End Region

    Public Sub DoDataExchange(ByVal info As Boolean) Implements IDataExchange.DoDataExchange

        If info Then
            LoadInfo()
        Else
            _Settings.SelectedMonths = GetMonths()
        End If

    End Sub

    Private Sub LoadInfo()

        Dim ctlChk As CheckBox
        Dim i As Integer
        Dim months As String = _Settings.SelectedMonths

        If months Is Nothing Then
            months = String.Empty
        End If

        ' Only checkboxes placed directly on the form are scanned; boxes inside containers are not
        ' reached.
        For Each ctl As Control In Me.Controls

            If TypeOf ctl Is CheckBox Then

                ctlChk = CType(ctl, CheckBox)

                For i = 1 To 12
                    If ctl.Tag = i Then
                        ' The match is a case-sensitive substring search, so stored names must be
                        ' uppercase, as GetMonths writes them.
                        ctlChk.Checked = (months.IndexOf(_Month(i).ToUpper) > -1)
                        Exit For
                    End If
                Next
            End If

        Next

    End Sub

    Private Function GetMonths() As String

        Dim ctlChk As CheckBox
        Dim months As String = String.Empty

        For Each ctl As Control In Me.Controls

            If TypeOf ctl Is CheckBox Then
                ctlChk = CType(ctl, CheckBox)
                If (ctlChk.Checked) Then
                    ' The separator is added only after the first name, so January and March give
                    ' "JANUARY | MARCH", ordered by the Controls collection.
                    months &= (IIf(months <> String.Empty, " | ", "") & UCase(_Month(CInt(ctlChk.Tag))))
                End If
            End If
        Next

        Return months

    End Function

    Private Function ValidateMonths() As Boolean

        Dim ValidMonth As Boolean = True

        If GetMonths.Length = 0 Then

            MessageBox.Show("Invalid monthly task. Ensure one or more months are checked.", _
                _Settings.ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ValidMonth = False

        End If

        Return ValidMonth

    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        If ValidateMonths() Then Me.DialogResult = DialogResult.OK

    End Sub

End Class

End Namespace

' A modal dialog that asks for a template name. Save runs the checks in a fixed order and warns
' about the first one that fails. When every check passes, it stores the typed text for
' TemplateName and ends the dialog with DialogResult.OK. Load centres the form on the primary
' screen and focuses the name box.
Imports System.Drawing
Imports System.Windows.Forms
Imports Pelvera.XPlica.UIManagement
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement
Public Class SaveTemplateDialog

    ''' <summary>
    ''' Starts empty, so callers read an empty name unless Save succeeded.
    ''' </summary>
    Private _templateName As String = String.Empty
    Private _columnMapping As MappingSettings

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Public ReadOnly Property TemplateName() As String
        Get
            Return Me._templateName
        End Get
    End Property

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim isProceed As Boolean = False
        Dim templateName As String = txtTemplateName.Text

        _columnMapping = MappingSettings.CreateInstance("", False)

        ' The checks run in order: empty, forbidden text, an existing template, then an invalid
        ' file name; only the first failure is reported.
        If (templateName.Length = 0) Then
            MessageBox.Show(ba.cqz, ba.cra, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf (templateName.Contains(ba.kc)) Then
            MessageBox.Show(ba.crb, ba.cra, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf (MappingSettings.IsTemplateExists(templateName, False)) Then
            MessageBox.Show(ba.crc, ba.cra, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        ElseIf (Not TaskManagerBase.IsValidFileName(templateName)) Then
            MessageBox.Show(Me, String.Format(ba.kh, templateName), ba.cra, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            isProceed = True
        End If

        ' DialogResult is set in Finally, so the dialog still closes with OK even if an error is
        ' logged.
        If isProceed Then
            Try
                Me._templateName = txtTemplateName.Text

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.crd, ba.cre, exp.Message)
            Finally
                DialogResult = DialogResult.OK
            End Try
        End If
    End Sub

    Private Sub CenterMe()
        Dim screenwidth As Integer
        Dim screenheight As Integer
        Dim leftpos As Integer
        Dim toppos As Integer

        screenwidth = Screen.PrimaryScreen.Bounds.Width
        screenheight = Screen.PrimaryScreen.Bounds.Height

        ' For a 1920x1080 screen and a 400x200 form, the location becomes (760, 440).
        leftpos = screenwidth - Me.Width
        toppos = screenheight - Me.Height

        Me.Location = New Point(CInt(leftpos / 2), CInt(toppos / 2))
    End Sub

    Private Sub SaveTemplateDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CenterMe()
        txtTemplateName.Focus()
    End Sub

    ''' <summary>
    ''' Close leaves TemplateName as it was, normally empty.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
End Namespace

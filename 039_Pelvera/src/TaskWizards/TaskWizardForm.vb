' Hosts a step-by-step wizard whose pages are driven by the Navigator view. The Next and Back
' buttons ask Navigator to move, and Navigator reports each page change through ViewChanged. That
' event refreshes the banner text, enables the buttons from the attached view's Supports flags,
' and decides whether Enter triggers Next. Cancelling passes two gates: the current view's
' CanCancel decides whether the dialog result becomes Cancel, and FormClosing then asks the user
' to confirm before the form closes. The help link opens a compiled help file from the application
' folder, or explains how to unblock help files when it is absent.
Namespace TaskWizards
Partial Public Class TaskWizardForm

    ''' <summary>
    ''' Declared WithEvents so View_ViewChanged can handle its ViewChanged event through a Handles
    ''' clause.
    ''' </summary>
    Friend WithEvents Navigator As WizardViews.ExportViewBase
    Dim taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    Public Sub New()
        InitializeComponent()
        ' Wired here rather than by a Handles clause, and InitializeComponent must run first so
        ' that FinishButton exists.
        AddHandler FinishButton.Click, AddressOf FinishButton_Click
    End Sub
    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        Navigator.Navigate("Next")
    End Sub
    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        Navigator.Navigate(WizardViews.ExportViewBase.BACK)
    End Sub

    Private Sub TaskCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskCancelButton.Click
        ' The cancel result is only kept when the current view allows cancelling.
        If Navigator.CanCancel() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Else
            ' Resetting the result to None keeps a modal form open, so the wizard stays on its
            ' current page.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        End If
    End Sub

    Private Sub View_ViewChanged(ByVal sender As Object, ByVal e As WizardViews.NavigatorStateEventArgs) Handles Navigator.ViewChanged
        ' Alter banner according to new view. Enable or disable navigation buttons
        BannerTitleLabel.Text = e.Title
        BannerDescriptionLabel.Text = e.Description

        If e.AttachedView IsNot Nothing Then
            ' Enable buttons according to view properties
            FinishButton.Enabled = e.AttachedView.SupportsFinish
            TaskCancelButton.Enabled = e.AttachedView.SupportsCancel
            BackButton.Enabled = e.AttachedView.SupportsBack
            NextButton.Enabled = e.AttachedView.SupportsNext

        Else
            ' Disable all buttons except Cancel button
            BackButton.Enabled = False
            NextButton.Enabled = False
            FinishButton.Enabled = False
            TaskCancelButton.Enabled = True

        End If
        Dim ob As WizardViews.WizardView = CType(e.AttachedView, WizardViews.WizardView)
        ' Enter should not advance from the progress, summary, filter or mapping views, or when no
        ' view is attached; every other view makes Enter press Next.
        If ob Is Nothing OrElse (ob.ViewName = WizardViews.WizardView.GetProgressViewName() Or ob.ViewName = WizardViews.WizardView.GetSummaryViewName() Or ob.ViewName = WizardViews.WizardView.GetFilterViewName() Or ob.ViewName = WizardViews.WizardView.GetMappingViewName()) Then
            Me.AcceptButton = CType(Nothing, System.Windows.Forms.IButtonControl)
        Else
            Me.AcceptButton = CType(NextButton, System.Windows.Forms.IButtonControl)
        End If
    End Sub



    Public Property Context() As FileExportTask

    Private Sub WorkspaceExtractor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a cancelled dialog asks for confirmation, and closes with any other result proceed
        ' without a prompt.
        If Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            If MessageBox.Show("Are you sure you want to Cancel Configuration. This will exit the Publish To Workspace Wizard.", "Publish To SharePoint", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                ' Answering No aborts the close, so the wizard stays on its current page.
                e.Cancel = True
            End If
        End If
    End Sub

   
    Private Sub linkLblHelp_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLink.LinkClicked
        Dim strHelpPath As String = Application.StartupPath & "\Help\XPlica_Publishing_SharePoint_Wizard.chm"
        ' When the file is absent, a message explains how to enable and unblock help files.
        If System.IO.File.Exists(strHelpPath) Then
            Help.ShowHelp(Me, strHelpPath)
        Else
            MessageBox.Show("Load Help File option fails in windows 7,so if you are running on windows 2008 follow the steps given below:" & _
                                        vbCrLf & "1.In many cases, all of the help files may be disabled and blocked from view and not display properly." & vbCrLf & _
                                        "2.In this case, you will have to enable and unblock the help files so that they can be viewed and display properly." & vbCrLf & _
                                        "3.To enable and unblock the help files, right-click on the .CHM file in Windows Explorer and click on Properties. Click on the General tab, and under Security select Unblock, and then OK.", MessageResourcesNamespace.MessageResources.HelpTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        End If
    End Sub
End Class
End Namespace

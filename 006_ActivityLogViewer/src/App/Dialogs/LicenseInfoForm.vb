Imports System.IO
Imports Pelvera.Windows.Application


Namespace App.Dialogs
Friend Class LicenseInfoForm

    Public Sub New()
        InitializeComponent()

        Me.LoadProductInfo()
    End Sub

    ''' <summary>
    ''' Chains to the default constructor so all product and license text is loaded first; only
    ''' while the evaluation period has not expired is the close button given another caption and a
    ''' bold font.
    ''' </summary>
    Public Sub New(ByVal selectMode As Boolean)
        Me.New()
        If Not Pelvera.Windows.Application.Usage.Product.IsEvalPeriodExpired Then
            Me.CloseButton.Text = StringTable.Text4358L12()
            Me.CloseButton.Font = New Font(Me.Font, FontStyle.Bold)
        End If
    End Sub

    ''' <summary>
    ''' Any failure while reading product data or computing install paths is logged and not
    ''' rethrown, so labels set before the failure keep their values; Finally makes sure the license
    ''' section is built even then.
    ''' </summary>
    Public Sub LoadProductInfo()
        Try
            Me.Text = StringTable.Text5656L12() + Pelvera.Windows.Application.Usage.Product.ShortName
            Me.ProductBannerLabel.Text = Pelvera.Windows.Application.Usage.Product.FullName + Pelvera.Windows.Application.Usage.Product.EditionName + StringTable.Text3866L22() + Pelvera.Windows.Application.Usage.Product.Version
            Me.CopyRightLabel.Text = Pelvera.Windows.Application.Usage.Product.CopyRight + StringTable.Text5072L98()

            Me.ProgramFilesBox.Text = Setup.InstallPaths.ProgramFilesPathCalculater()
            Me.ProgramDataBox.Text = Setup.InstallPaths.ProgramDataCalculater()

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.Text6398L22(), StringTable.Text3798L22(), ex.Message)
        Finally
            InitializeLicenseDetails()
        End Try
    End Sub

    ''' <summary>
    ''' Picks one layout by license type: a missing or blank type, an expired evaluation, one of
    ''' three listed types, or the evaluation type; any other type writes no text and only refreshes
    ''' the agreement button. The bold font f2 is derived from the agreement button's font f1.
    ''' </summary>
    Private Sub InitializeLicenseDetails()
        Dim f1 As Font
        Dim f2 As Font
        Dim licenseDetails As String
        Dim ex As Exception

        f1 = Me.AgreementButton.Font
        f2 = New Font(f1, FontStyle.Bold)
        Try
            ' Clearing first lets a repeat call, such as after registering, start from empty so
            ' new runs are appended to nothing.
            Me.LicenseTextBox.Text = ""
            If Pelvera.Windows.Application.Usage.Product.LicenseType Is Nothing OrElse Pelvera.Windows.Application.Usage.Product.LicenseType.Trim = "" Then
                Me.LicenseTextBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                Me.LicenseTextBox.SelectedText = StringTable.Text29450L132()
                Me.LicenseTextBox.SelectedText = StringTable.Text1364L306()
            ElseIf Pelvera.Windows.Application.Usage.Product.IsEvalPeriodExpired Then
                Me.LicenseTextBox.Text = ""
                licenseDetails = StringTable.Text25890L10() + Usage.Product.LicenseDisplayName + StringTable.Text27826L26()
                ' Bold red heading, then the body in f1 and the normal colour; without the reset
                ' at 62 the body would stay bold and red.
                Me.LicenseTextBox.SelectionFont = f2
                Me.LicenseTextBox.SelectionColor = Color.Red
                Me.LicenseTextBox.SelectedText = licenseDetails

                licenseDetails = StringTable.Text27148L202()
                licenseDetails += StringTable.Text21242L156()
                Me.LicenseTextBox.SelectionFont = f1
                Me.LicenseTextBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                Me.LicenseTextBox.SelectedText = licenseDetails
            Else
                If Pelvera.Windows.Application.Usage.Product.LicenseType = StringTable.Text21156L26() Or _
                   Pelvera.Windows.Application.Usage.Product.LicenseType = StringTable.Text20648L28() Or _
                   Pelvera.Windows.Application.Usage.Product.LicenseType = StringTable.Text20258L22() Then
                    ' Only the third listed type gets the day counter, shown as neutral text, red
                    ' EvalNthDay, neutral text, red EvalTotalPeriod, neutral text.
                    If Pelvera.Windows.Application.Usage.Product.LicenseType = StringTable.Text20258L22() Then
                        Me.LicenseTextBox.SelectionFont = f2
                        Me.LicenseTextBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                        Me.LicenseTextBox.SelectedText = StringTable.Text19550L30()
                        Me.LicenseTextBox.SelectionColor = Color.Red
                        Me.LicenseTextBox.SelectedText = Pelvera.Windows.Application.Usage.Product.EvalNthDay
                        Me.LicenseTextBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                        Me.LicenseTextBox.SelectedText = StringTable.Text18874L18()
                        Me.LicenseTextBox.SelectionColor = Color.Red
                        Me.LicenseTextBox.SelectedText = Pelvera.Windows.Application.Usage.Product.EvalTotalPeriod

                        Me.LicenseTextBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                        Me.LicenseTextBox.SelectedText = StringTable.Text18286L56()
                    End If
                    licenseDetails = StringTable.Text17676L28() + Usage.Product.LicenseDisplayName + StringTable.Text16904L66() + Usage.Product.CustomerName + StringTable.DescriptionSeparator() + Pelvera.Windows.Application.Usage.Product.LicenseDescription
                    ' IIf evaluates both table texts before choosing, and the caption depends on
                    ' the same type test as the day counter.
                    Me.UpgradeButton.Text = IIf(Pelvera.Windows.Application.Usage.Product.LicenseType = StringTable.Text20258L22(), StringTable.Text13374L24(), StringTable.Text10184L22())
                    Me.UpgradeButton.Tag = StringTable.Text13016L42()
                    Me.LicenseTextBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                    Me.LicenseTextBox.SelectedText = licenseDetails
                ElseIf Pelvera.Windows.Application.Usage.Product.LicenseType = StringTable.EvaluationLicenseType() Then
                    Me.LicenseTextBox.SelectionFont = f2
                    Me.LicenseTextBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                    Me.LicenseTextBox.SelectedText = StringTable.Text19550L30()
                    Me.LicenseTextBox.SelectionColor = Color.Red
                    Me.LicenseTextBox.SelectedText = Pelvera.Windows.Application.Usage.Product.EvalNthDay
                    Me.LicenseTextBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                    Me.LicenseTextBox.SelectedText = StringTable.Text18874L18()
                    Me.LicenseTextBox.SelectionColor = Color.Red
                    Me.LicenseTextBox.SelectedText = Pelvera.Windows.Application.Usage.Product.EvalTotalPeriod
                    Me.LicenseTextBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                    Me.LicenseTextBox.SelectedText = StringTable.Text18286L56()
                    licenseDetails = StringTable.Text17676L28() & Usage.Product.LicenseDisplayName & StringTable.DescriptionSeparator() & Pelvera.Windows.Application.Usage.Product.LicenseDescription & StringTable.Text14816L42() & Usage.EvalRestrictor.MaximumAllowedFilesCount & StringTable.Text11580L76() & Usage.Product.EvalTotalPeriod & StringTable.Text9976L106()
                    Me.LicenseTextBox.SelectedText = licenseDetails
                    Me.UpgradeButton.Text = StringTable.Text13374L24()
                    Me.UpgradeButton.Tag = StringTable.Text13016L42()
                End If
            End If
            ' Skipped when an earlier step throws, leaving the button's previous enabled state.
            Me.AgreementButton.Enabled = File.Exists(System.IO.Path.Combine(Application.StartupPath, StringTable.Text11368L22()))
        Catch ex
            Me.LicenseTextBox.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
            Me.LicenseTextBox.SelectedText = StringTable.Text10512L134()
            Me.LicenseTextBox.SelectionColor = Color.Red
            Me.LicenseTextBox.SelectedText = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' A new agreement form is made on each click, and its header is prepared before it is shown
    ''' modally with this dialog as owner.
    ''' </summary>
    Private Sub AgreementButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AgreementButton.Click
        Dim licenseAgrement As New AgreementForm

        licenseAgrement.AgreementHeader()
        licenseAgrement.ShowDialog(Me)
    End Sub


    Private Sub RegisterButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterButton.Click

        ' The license text is rebuilt only when the import reports success; otherwise the current
        ' text stays.
        If Licensing.LicenseImporter.ImportLicense(True, True) Then
            InitializeLicenseDetails()
        End If
    End Sub

    Private Sub UpgradeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpgradeButton.Click
        ' The Tag is assigned only in the two license-type branches above, so the launch target
        ' comes from those branches.
        Process.Start(Me.UpgradeButton.Tag)
    End Sub
End Class
End Namespace

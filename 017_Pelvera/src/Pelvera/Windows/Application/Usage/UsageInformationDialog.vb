' Implements a dialog that shows product usage statistics: data transferred, files and folders
' processed, days since install and the install date. The constructor first picks a resource file
' by product language. It then calls InitializeUsageStatistics, which checks the license type. For
' the three evaluation-style types it inserts four empty rows into LicenseTablePanel and fills
' them with caption/value panels. UpdateLicenseStatus then writes the values. Static captions are
' re-read from resources by UpdateUIControls whenever the form's visibility, text, enabled state
' changes or the form is clicked. Failures in the setup methods are logged through ErrorLog and
' the remaining steps of that method are skipped.
Imports Pelvera.Windows.Application.Logging
Namespace Pelvera.Windows.Application.Usage
Public Class UsageInformationDialog

    ''' <summary>
    ''' Binary byte multiples (2 to the 30th, 20th and 10th power) used by GetUnitsWithSize to scale
    ''' byte counts; for example 3221225472 bytes divided by GBSIZE gives 3.
    ''' </summary>
    Const GBSIZE As Double = 1073741824
    Const MBSIZE As Double = 1048576
    Const KBSIZE As Double = 1024

#Region "Variables"

    ''' <summary>
    ''' Created once in the constructor and shared by every method that reads localized text;
    ''' UpdateUIControls skips its work while this is still Nothing.
    ''' </summary>
    Dim m_resourceManger As System.Resources.ResourceManager = Nothing

#End Region
    ''' <summary>
    ''' The resource manager must exist before InitializeUsageStatistics runs, because that path
    ''' reads captions and status texts through it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' For non english language.
        If ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = Schedule.LanguageID.JAPANESE Then
            ' The Japanese language code selects a separate resource file path; both paths are
            ' loaded from the executing assembly.
            m_resourceManger = New System.Resources.ResourceManager(My.Resources.Resource.JapResStringsFilePath, _
                                                            System.Reflection.Assembly.GetExecutingAssembly())
        Else
            m_resourceManger = New System.Resources.ResourceManager(My.Resources.Resource.ResStringsFilePath, _
                                                            System.Reflection.Assembly.GetExecutingAssembly())
        End If


        ' Add any initialization after the InitializeComponent() call.
        InitializeUsageStatistics()

    End Sub

#Region "Control Events"

    ''' <summary>
    ''' The link closes the dialog without any other action.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Me.Close()
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Each caption is looked up by concatenating ControlResourceID with the control's Name, so
    ''' renaming a control in the designer changes the resource key it needs; any exception is
    ''' swallowed and leaves the remaining captions unchanged.
    ''' </summary>
    Private Sub UpdateUIControls()
        Try
            If Not m_resourceManger Is Nothing Then
                Me.lblUsageStatistics.Text = m_resourceManger.GetString(My.Resources.Resource.ControlResourceID + Me.lblUsageStatistics.Name)
                Me.lblTotalDataTransferred.Text = m_resourceManger.GetString(My.Resources.Resource.ControlResourceID + Me.lblTotalDataTransferred.Name)
                Me.lblTotalItemsProcessed.Text = m_resourceManger.GetString(My.Resources.Resource.ControlResourceID + Me.lblTotalItemsProcessed.Name)
                Me.lblElapsedDays.Text = m_resourceManger.GetString(My.Resources.Resource.ControlResourceID + Me.lblElapsedDays.Name)
                Me.InstaledDateLabel.Text = m_resourceManger.GetString(My.Resources.Resource.ControlResourceID + Me.InstaledDateLabel.Name)
                ' Unlike the captions above, this text uses a fixed resource ID rather than one
                ' built from the control name.
                Me.LabelFromInstalled.Text = m_resourceManger.GetString(My.Resources.Resource.FromInstallDateToTodateResourceId)

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs on visibility, text and enabled changes and on clicks on the form itself, so captions
    ''' are refreshed from resources each time; text set on these labels elsewhere is replaced on
    ''' the next such event.
    ''' </summary>
    Private Sub OnLanguageChange(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.VisibleChanged, MyBase.TextChanged, MyBase.EnabledChanged, MyBase.Click
        Me.UpdateUIControls()
    End Sub

    ''' <summary>
    ''' Opens an empty row at rowNumber by adding an AutoSize row style, growing RowCount and
    ''' pushing every control at or below that row down one. Example: with content in rows 0 and 1,
    ''' inserting at 0 moves it to rows 1 and 2.
    ''' </summary>
    Private Sub InsertRow(ByVal pan As TableLayoutPanel, ByVal rowNumber As Integer)
        ' first insert a new rowstyle at the given index in the RowStyles collection.
        pan.RowStyles.Insert(rowNumber, New RowStyle(SizeType.AutoSize))
        ' RowCount must grow together with RowStyles, otherwise the inserted style would have no
        ' row to apply to.
        pan.RowCount = pan.RowCount + 1
        ' loop through all the controls in the control collection
        Dim ctl As Control
        ' Controls already in rowNumber are included by the >= test, so the target row ends up
        ' free for new content.
        For Each ctl In pan.Controls


            ' if the row of the current control is greater than the row where you are adding the new row 
            ' then increment it
            If pan.GetRow(ctl) >= rowNumber Then
                pan.SetRow(ctl, pan.GetRow(ctl) + 1)
            End If
        Next
        ' now newCtrl can be added to the given row.
    End Sub

    ''' <summary>
    ''' Builds four caption/value row pairs, each label wrapped in its own 325x25 panel, and places
    ''' them in rows 0 to 3 that InitializeEvalRows has just emptied. The value labels are assigned
    ''' to form fields rather than locals because UpdateLicenseStatus writes its results through
    ''' those same fields. That is why this method must run before UpdateLicenseStatus(True).
    ''' </summary>
    Private Sub ShowEvalInfoPanel()
        Try
            ''''''''Eval Days Panel'''''''
            Dim EvalDaysPanelLabel As New Label()
            EvalDaysPanelLabel.AutoSize = True
            EvalDaysPanelLabel.Location = New System.Drawing.Point(21, 6)
            EvalDaysPanelLabel.Name = My.Resources.Resource.EvalDaysValLabelID
            EvalDaysPanelLabel.Font = New System.Drawing.Font(My.Resources.Resource.InfoPanelLabelFontName, _
                                                              8.25F, _
                                                              System.Drawing.FontStyle.Bold)

            EvalDaysPanelLabel.Size = New System.Drawing.Size(18, 13)
            ' Caption labels in column 0 take localized text from the resource manager; value
            ' labels in column 1 get placeholder text from static resources until
            ' UpdateLicenseStatus overwrites it.
            EvalDaysPanelLabel.Text = m_resourceManger.GetString(My.Resources.Resource.EvalDaysResourceID)

            Dim EvalDaysPanel As New Panel()
            EvalDaysPanel.Controls.Add(EvalDaysPanelLabel)
            EvalDaysPanel.Name = My.Resources.Resource.EvalDaysPanelID
            EvalDaysPanel.Size = New System.Drawing.Size(325, 25)
            ' Every panel gets the same Location; once added to the table, the table layout
            ' positions each panel in its own cell.
            EvalDaysPanel.Location = New System.Drawing.Point(193, 4)
            ''''''''Eval Days Panel'''''''

            ''''''''Eval Usage Panel'''''''
            LicenseTypeValue = New Label()
            LicenseTypeValue.AutoSize = True
            LicenseTypeValue.Location = New System.Drawing.Point(22, 6)
            LicenseTypeValue.Name = My.Resources.Resource.EvalUsageLabelID
            LicenseTypeValue.Size = New System.Drawing.Size(18, 13)
            LicenseTypeValue.Text = My.Resources.Resource.EvalUsageLabelText

            Dim EvalUsagePanel As New Panel()
            EvalUsagePanel.Controls.Add(LicenseTypeValue)
            EvalUsagePanel.Name = My.Resources.Resource.EvalUsagePanelID
            EvalUsagePanel.Size = New System.Drawing.Size(325, 25)
            EvalUsagePanel.Location = New System.Drawing.Point(193, 4)
            ''''''''Eval Usage Panel'''''''

            ''''''''Eval Usage Limit Panel'''''''

            Dim EvalLicenseLimitPanelLabel As New Label()
            EvalLicenseLimitPanelLabel.AutoSize = True
            EvalLicenseLimitPanelLabel.Location = New System.Drawing.Point(21, 6)
            EvalLicenseLimitPanelLabel.Font = New System.Drawing.Font(My.Resources.Resource.InfoPanelLabelFontName, _
                                                              8.25F, _
                                                              System.Drawing.FontStyle.Bold)

            EvalLicenseLimitPanelLabel.Name = My.Resources.Resource.EvalLicenseStatusLabelID
            EvalLicenseLimitPanelLabel.Size = New System.Drawing.Size(18, 13)
            EvalLicenseLimitPanelLabel.Text = m_resourceManger.GetString(My.Resources.Resource.EvalLicensePeriodResourceID)

            Dim EvalLicenseLimitPanel As New Panel()
            EvalLicenseLimitPanel.Controls.Add(EvalLicenseLimitPanelLabel)
            EvalLicenseLimitPanel.Name = My.Resources.Resource.EvalLicenseLimitPanelID
            EvalLicenseLimitPanel.Size = New System.Drawing.Size(325, 25)
            EvalLicenseLimitPanel.Location = New System.Drawing.Point(193, 4)
            ''''''''Eval Usage Limit Panel'''''''

            ''''''''Eval License Status Panel'''''''
            LicenseStatusValue = New Label()
            LicenseStatusValue.AutoSize = True
            LicenseStatusValue.Location = New System.Drawing.Point(21, 6)
            LicenseStatusValue.Name = My.Resources.Resource.EvalLicenseStatusLabelID
            LicenseStatusValue.Size = New System.Drawing.Size(18, 13)

            Dim EvalLicenseStatusvaluePanel As New Panel()
            EvalLicenseStatusvaluePanel.Controls.Add(LicenseStatusValue)
            EvalLicenseStatusvaluePanel.Name = My.Resources.Resource.EvalLicenseLimitValuePanelID
            EvalLicenseStatusvaluePanel.Size = New System.Drawing.Size(325, 25)
            EvalLicenseStatusvaluePanel.Location = New System.Drawing.Point(193, 4)
            ''''''''Eval License Status Panel'''''''

            ''''''''Usage Statistics Link Label Panel'''''''
            Dim UsageStatsLinkLabel As New Label()
            UsageStatsLinkLabel.AutoSize = True
            UsageStatsLinkLabel.Location = New System.Drawing.Point(21, 6)
            UsageStatsLinkLabel.Font = New System.Drawing.Font(My.Resources.Resource.InfoPanelLabelFontName, _
                                                              8.25F, _
                                                              System.Drawing.FontStyle.Bold)
            UsageStatsLinkLabel.Name = My.Resources.Resource.UsageStatsLinkLabelID
            UsageStatsLinkLabel.Size = New System.Drawing.Size(18, 13)
            UsageStatsLinkLabel.Text = m_resourceManger.GetString(My.Resources.Resource.UsageStatsLinkLabelResourceID)

            Dim UsageStatsLinkLabelPanel As New Panel()
            UsageStatsLinkLabelPanel.Controls.Add(UsageStatsLinkLabel)
            UsageStatsLinkLabelPanel.Name = My.Resources.Resource.UsageStatsLinkLabelPanelID
            UsageStatsLinkLabelPanel.Size = New System.Drawing.Size(325, 25)
            UsageStatsLinkLabelPanel.Location = New System.Drawing.Point(193, 4)
            ''''''''Usage Statistics Link Label Panel'''''''

            ''''''''UsageStats Panel'''''''
            UsageStatsValue = New Label()
            UsageStatsValue.AutoSize = True
            UsageStatsValue.Location = New System.Drawing.Point(21, 6)
            UsageStatsValue.Name = My.Resources.Resource.UsageStatsValueLabelID
            UsageStatsValue.Size = New System.Drawing.Size(18, 13)
            UsageStatsValue.Text = My.Resources.Resource.UsageStatsValueLabelText

            Dim UsageStatsValuePanel As New Panel()
            UsageStatsValuePanel.Controls.Add(UsageStatsValue)
            UsageStatsValuePanel.Name = My.Resources.Resource.UsageStatsValueLabelPanelID
            UsageStatsValuePanel.Size = New System.Drawing.Size(325, 25)
            UsageStatsValuePanel.Location = New System.Drawing.Point(193, 4)
            ''''''''UsageStats Panel'''''''

            ''''''''DataTransLabel Panel'''''''
            Dim DataTransLabelText As New Label()
            DataTransLabelText.AutoSize = True
            DataTransLabelText.Location = New System.Drawing.Point(21, 6)
            DataTransLabelText.Font = New System.Drawing.Font(My.Resources.Resource.InfoPanelLabelFontName, _
                                                              8.25F, _
                                                              System.Drawing.FontStyle.Bold)
            DataTransLabelText.Name = My.Resources.Resource.DataTransLabelID
            DataTransLabelText.Size = New System.Drawing.Size(18, 13)
            DataTransLabelText.Text = m_resourceManger.GetString(My.Resources.Resource.DataTransLabelResourceID)

            Dim DataTransLabelTextPanel As New Panel()
            DataTransLabelTextPanel.Controls.Add(DataTransLabelText)
            DataTransLabelTextPanel.Name = My.Resources.Resource.DataTransLabelPanelID
            DataTransLabelTextPanel.Size = New System.Drawing.Size(325, 25)
            DataTransLabelTextPanel.Location = New System.Drawing.Point(193, 4)
            ''''''''DataTransLabel Panel'''''''

            ''''''''TotalDataTrans Panel'''''''
            DataTransferredValue = New Label()
            DataTransferredValue.AutoSize = True
            DataTransferredValue.Location = New System.Drawing.Point(21, 6)
            DataTransferredValue.Name = My.Resources.Resource.DataTransferredValueLabelID
            DataTransferredValue.Size = New System.Drawing.Size(18, 13)
            DataTransferredValue.Text = My.Resources.Resource.DataTransferredValueLabelText

            Dim TotalDataTransValuePanel As New Panel()
            TotalDataTransValuePanel.Controls.Add(DataTransferredValue)
            TotalDataTransValuePanel.Name = My.Resources.Resource.DataTransferredValueLabelID
            TotalDataTransValuePanel.Size = New System.Drawing.Size(325, 25)
            TotalDataTransValuePanel.Location = New System.Drawing.Point(193, 4)
            ''''''''TotalDataTrans Panel'''''''

            LicenseTablePanel.Controls.Add(EvalDaysPanel, 0, 0)
            LicenseTablePanel.Controls.Add(EvalUsagePanel, 1, 0)
            LicenseTablePanel.Controls.Add(EvalLicenseLimitPanel, 0, 1)
            LicenseTablePanel.Controls.Add(EvalLicenseStatusvaluePanel, 1, 1)
            LicenseTablePanel.Controls.Add(UsageStatsLinkLabelPanel, 0, 2)
            LicenseTablePanel.Controls.Add(UsageStatsValuePanel, 1, 2)

            LicenseTablePanel.Controls.Add(DataTransLabelTextPanel, 0, 3)
            LicenseTablePanel.Controls.Add(TotalDataTransValuePanel, 1, 3)

            ' The same 130 pixels are added to the table, the outer panel and the form, so the
            ' outer containers grow by the amount the table grew to hold the four new rows.
            LicenseTablePanel.Height += 130

            ' Increase the overall pane height.
            OverAllPanel.Height += 130

            ' Increase the dialog height.
            Me.Height = Me.Height + 130
        Catch ex As Exception
            ' If any step above throws, the remaining additions and height increases are skipped
            ' and only the message is logged.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Resource.UsageInformationDialogClassName, _
                                                            My.Resources.Resource.ShowEvalInfoPanelMethodName, _
                                                            ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts rows 0 to 3 in ascending order; each call pushes the existing content down again, so
    ''' after four calls the original first row sits at row 4. For example, content at row 0 goes 0
    ''' to 1 to 2 to 3 to 4.
    ''' </summary>
    Private Sub InitializeEvalRows()
        Try
            ' The table is hidden while rows shift and shown again in Finally, even if an
            ' insertion fails.
            Me.LicenseTablePanel.Visible = False
            ' Insert the rows into the license panel.
            InsertRow(Me.LicenseTablePanel, 0)
            InsertRow(Me.LicenseTablePanel, 1)
            InsertRow(Me.LicenseTablePanel, 2)
            InsertRow(Me.LicenseTablePanel, 3)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Resource.UsageInformationDialogClassName, _
                                                       My.Resources.Resource.InitializeEvalRowsMethodName, _
                                                       ex.Message)
        Finally
            Me.LicenseTablePanel.Visible = True
        End Try


    End Sub

    ''' <summary>
    '''     Initialize all the variables.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeUsageStatistics()

        Try
            Dim IsEvalProduct As Boolean = False

            ' Create the product statistics manager instance.
            ProductStatisticsManager.CreateInstance()

            ' Eval, read-only and read-write license types count as evaluation-style; IIf
            ' evaluates both result arguments, which here are plain constants. Any other type,
            ' including an empty one, leaves the flag False.
            IsEvalProduct = IIf((Product.LicenseType = My.Resources.Resource.EvalVersionResourceID) _
                                  OrElse (Product.LicenseType = My.Resources.Resource.ReadOnlyVersionResourceID) _
                                  OrElse (Product.LicenseType = My.Resources.Resource.ReadWriteVersionResourceID), True, False)

            If IsEvalProduct = True Then

                ' Rows are inserted first so that ShowEvalInfoPanel can place its panels into rows
                ' 0 to 3.
                Me.InitializeEvalRows()

                Me.ShowEvalInfoPanel()

            End If

            ' With False, only the labels common to all products are filled and the evaluation
            ' block is skipped.
            Me.UpdateLicenseStatus(IsEvalProduct)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Resource.UsageInformationDialogClassName, _
                                                        My.Resources.Resource.InitializeUsageStatisticsMethodName, _
                                                        ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the text "&lt;used&gt; &lt;out of&gt; &lt;max&gt;". max is scaled to kilobytes when
    ''' above 1024, for example 2048 becomes 2 with KbSuffix. Values strictly between 1 and 1024 use
    ''' SuffixFormat with BytesSuffix. Any other value, including exactly 1024, 1 or below, is shown
    ''' raw with BytesSuffix. The used amount is divided by 1024 to the fourth power when at least
    ''' that large (and max is not 1), otherwise by GBSIZE, then rounded to three decimals.
    ''' </summary>
    Private Function GetUnitsWithSize(ByVal max As Double, ByVal dataRemains As Double) As String

        ' Returned unchanged if any step throws.
        Dim maxLimit As String = My.Resources.Resource.NotApplicableMsg

        Try

            Dim dataTrans As String = String.Empty
            Dim dataSize As String = My.Resources.Resource.NotApplicableMsg

            If max > KBSIZE Then
                dataTrans = CStr(Math.Round(max / KBSIZE, 3)) & My.Resources.Resource.KbSuffix
            ElseIf (max > 1 And max < KBSIZE) Then
                dataTrans = max.ToString(My.Resources.Resource.SuffixFormat) & My.Resources.Resource.BytesSuffix
            Else
                dataTrans = CStr(max) & My.Resources.Resource.BytesSuffix
            End If

            ' When max equals 1 the larger divisor is never used, so even very large amounts are
            ' scaled by GBSIZE.
            If dataRemains >= 1099511627776 And Not max = 1 Then
                dataRemains = dataRemains / 1099511627776
                Dim dTotalDataTrans As Double = Math.Round(dataRemains, 3)
                dataSize = dTotalDataTrans.ToString(My.Resources.Resource.SuffixFormat)
            Else
                ' Example: dataRemains 1610612736 divided by GBSIZE gives 1.5, formatted with
                ' SuffixFormat.
                dataRemains = dataRemains / GBSIZE
                Dim dTotalDataTrans As Double = Math.Round(dataRemains, 3)
                dataSize = dTotalDataTrans.ToString(My.Resources.Resource.SuffixFormat)
            End If

            ' Parts are joined with SpaceWithDatSeperator around the localized "out of" text; no
            ' unit suffix is appended to the used amount.
            maxLimit = dataSize + My.Resources.Resource.SpaceWithDatSeperator + m_resourceManger.GetString(My.Resources.Resource.OutOfResourceID) + My.Resources.Resource.SpaceWithDatSeperator + dataTrans

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Resource.UsageInformationDialogClassName, _
                                                   My.Resources.Resource.GetUnitWithSizeMethodName, _
                                                   ex.Message)

        End Try

        Return maxLimit

    End Function

    ''' <summary>
    ''' With True, fills the four evaluation value labels added by ShowEvalInfoPanel, then in every
    ''' case fills the data, items, days and install-date labels. A single Catch covers everything,
    ''' so a failure anywhere leaves the remaining labels untouched.
    ''' </summary>
    Private Sub UpdateLicenseStatus(Optional ByVal IsUpdateLicensePanel As Boolean = False)

        Try
            If IsUpdateLicensePanel = True Then
                Dim max As Double = EvalRestrictor.MaximumAllowedFilesCount

                Dim maxLimit As String = String.Empty
                Dim dataRemains As Double = 0

                ' An empty or missing total leaves the amount at 0; Double.Parse uses the current
                ' culture. Example: "5000" with DataToExclude 1000 gives 4000 passed to
                ' GetUnitsWithSize.
                If Not String.IsNullOrEmpty(ProductStatisticsManager.ProductTotalDataTransferred) Then
                    dataRemains = Double.Parse(ProductStatisticsManager.ProductTotalDataTransferred)
                End If

                dataRemains = dataRemains - ProductStatisticsManager.DataToExclude

                maxLimit = GetUnitsWithSize(EvalRestrictor.MaximumAllowedFilesCount, dataRemains)

                ' EvalNthDay is used as the day count unless the period has expired, in which case
                ' the count is recomputed from a start date below.
                Dim totalDays As Integer = Product.EvalNthDay
                Dim totalPeriod As Double = Product.EvalTotalPeriod

                ' Set info for eval product.
                DataTransferredValue.Text = m_resourceManger.GetString(My.Resources.Resource.StringChar)
                UsageStatsValue.Text = m_resourceManger.GetString(My.Resources.Resource.StringChar)


                Select Case Product.LicenseType
                    ' Select Case compares the license type string with resource IDs.
                    Case My.Resources.Resource.EvalVersionResourceID

                        If Product.IsEvalPeriodExpired Then
                            Dim currentDate As DateTime = DateTime.Today
                            Dim expiryDate As DateTime = currentDate.Date
                            ' Counting is inclusive of today. Example: a start date of yesterday
                            ' gives ts.Days 1 and totalDays 2. The stored start date is parsed
                            ' with the invariant culture; a parse failure jumps to the Catch and
                            ' skips all later labels.
                            Dim ts As TimeSpan = expiryDate.Subtract(DateTime.Parse(ProductStatisticsManager.EvalStartedDate, System.Globalization.CultureInfo.InvariantCulture))

                            totalDays = ts.Days + 1
                        End If

                        ' A maximum of -1 shows the localized unlimited text instead of the usage
                        ' figure.
                        If max = -1 Then
                            DataTransferredValue.Text = m_resourceManger.GetString(My.Resources.Resource.UnlimitedResourceID)
                        Else
                            DataTransferredValue.Text = maxLimit
                        End If

                        ' Reads as "<day word> <totalDays> <out of> <totalPeriod>" using the
                        ' localized words and SpaceWithDatSeperator.
                        UsageStatsValue.Text = m_resourceManger.GetString(My.Resources.Resource.DayResourceID) & My.Resources.Resource.SpaceWithDatSeperator & totalDays & My.Resources.Resource.SpaceWithDatSeperator & m_resourceManger.GetString(My.Resources.Resource.OutOfResourceID) & My.Resources.Resource.SpaceWithDatSeperator & totalPeriod

                    Case My.Resources.Resource.ReadOnlyVersionResourceID, My.Resources.Resource.ReadWriteVersionResourceID

                        If Product.IsEvalPeriodExpired Then
                            ' Read-only and read-write licenses count days from ValidFromDate when
                            ' one is set, parsed with the current culture. Otherwise they fall
                            ' back to the invariant-culture evaluation start date, again inclusive
                            ' of today.
                            If Not String.IsNullOrEmpty(Product.ValidFromDate) Then
                                Dim currentDate As DateTime = DateTime.Today
                                Dim expiryDate As DateTime = currentDate.Date
                                Dim ts As TimeSpan = expiryDate.Subtract(DateTime.Parse(Product.ValidFromDate))

                                totalDays = ts.Days + 1
                            Else
                                Dim currentDate As DateTime = DateTime.Today
                                Dim expiryDate As DateTime = currentDate.Date
                                Dim ts As TimeSpan = expiryDate.Subtract(DateTime.Parse(ProductStatisticsManager.EvalStartedDate, System.Globalization.CultureInfo.InvariantCulture))

                                totalDays = ts.Days + 1
                            End If
                        End If

                        If max = -1 Then
                            DataTransferredValue.Text = m_resourceManger.GetString(My.Resources.Resource.UnlimitedResourceID)
                        Else
                            DataTransferredValue.Text = maxLimit
                        End If

                        UsageStatsValue.Text = m_resourceManger.GetString(My.Resources.Resource.DayResourceID) & My.Resources.Resource.SpaceWithDatSeperator & totalDays & My.Resources.Resource.SpaceWithDatSeperator & m_resourceManger.GetString(My.Resources.Resource.OutOfResourceID) & My.Resources.Resource.SpaceWithDatSeperator & totalPeriod


                    ' Full and unlimited-date-and-file types show the unlimited text for both
                    ' values, ignoring the usage figures computed above.
                    Case My.Resources.Resource.FullVersionResourceID, My.Resources.Resource.UnlimitedDateAndFileResourceID
                        DataTransferredValue.Text = m_resourceManger.GetString(My.Resources.Resource.UnlimitedResourceID)
                        UsageStatsValue.Text = m_resourceManger.GetString(My.Resources.Resource.UnlimitedResourceID)

                    Case Else
                        DataTransferredValue.Text = m_resourceManger.GetString(My.Resources.Resource.StringChar)
                        UsageStatsValue.Text = m_resourceManger.GetString(My.Resources.Resource.StringChar)
                End Select

                ' The date range is appended when either date is non-empty, in the form "<type>
                ' <from><ToPeriodConstant><until>"; the license type string itself is the resource
                ' key for its display name.
                If String.IsNullOrEmpty(Product.ValidFromDate) AndAlso String.IsNullOrEmpty(Product.ValidUntilDate) Then
                    LicenseTypeValue.Text = m_resourceManger.GetString(Product.LicenseType)
                Else
                    LicenseTypeValue.Text = m_resourceManger.GetString(Product.LicenseType) + My.Resources.Resource.SpaceWithDatSeperator + Product.ValidFromDate + My.Resources.Resource.ToPeriodConstant + Product.ValidUntilDate
                End If

                ' Either an expired period or a refused file import marks the license red;
                ' otherwise it is shown as registered in green.
                If Product.IsEvalPeriodExpired = True OrElse EvalRestrictor.CanAllowFileImport = False Then

                    ' This localized text is then replaced by a static text naming the specific
                    ' cause; an expired period takes precedence over the import limit.
                    LicenseStatusValue.Text = m_resourceManger.GetString(My.Resources.Resource.ExpiredResourceID)
                    LicenseStatusValue.ForeColor = Color.Red

                    If Product.IsEvalPeriodExpired Then
                        LicenseStatusValue.Text = My.Resources.Resource.ExpiredResourceText
                    ElseIf Not EvalRestrictor.CanAllowFileImport Then
                        LicenseStatusValue.Text = My.Resources.Resource.LimitReachedResourceText
                    End If
                    ' Only the value tied to the cause turns red: days for expiry, data for the
                    ' import limit, both when both apply.
                    If Product.IsEvalPeriodExpired = True And EvalRestrictor.CanAllowFileImport = False Then
                        UsageStatsValue.ForeColor = Color.Red
                        DataTransferredValue.ForeColor = Color.Red
                    ElseIf Product.IsEvalPeriodExpired = True Then
                        UsageStatsValue.ForeColor = Color.Red
                    ElseIf EvalRestrictor.CanAllowFileImport = False Then
                        DataTransferredValue.ForeColor = Color.Red
                    End If

                Else

                    LicenseStatusValue.Text = m_resourceManger.GetString(My.Resources.Resource.RegisteredResourceID)
                    LicenseStatusValue.ForeColor = Color.Green

                End If


                ' An empty license type overrides whatever status was set above with the
                ' unlicensed text in OrangeRed and blanks the type caption.
                If String.IsNullOrEmpty(Product.LicenseType) Then
                    LicenseTypeLabel.Text = m_resourceManger.GetString(My.Resources.Resource.StringChar)
                    LicenseStatusValue.Text = m_resourceManger.GetString(My.Resources.Resource.UnlicensedResourceID)
                    LicenseStatusValue.ForeColor = Color.OrangeRed
                End If

            End If

            ' From here on the labels are common to all license types and are filled whether or
            ' not the evaluation rows exist.
            DataTransferredLabel.Text = ProductStatisticsManager.ProductTotalDataTransferredText

            ' Reads as "<files count> <files word> <folders count> <folders word>", joined with
            ' SpaceWithDatSeperator.
            ItemsProcessedLabel.Text = ProductStatisticsManager.ProductTotalFilesProcessed + _
                My.Resources.Resource.SpaceWithDatSeperator + m_resourceManger.GetString(My.Resources.Resource.FilesResourceID) + _
                My.Resources.Resource.SpaceWithDatSeperator + ProductStatisticsManager.ProductTotalFoldersProceeded + My.Resources.Resource.SpaceWithDatSeperator + m_resourceManger.GetString(My.Resources.Resource.FoldersResourceID)

            Dim currentDate1 As DateTime = DateTime.Today

            ' Updating installed date days.
            Dim expiryDate1 As DateTime = currentDate1.Date
            ' Unlike the evaluation day count, no 1 is added here. An install date of today shows
            ' 0 and yesterday shows 1; the stored date is parsed with the invariant culture.
            Dim ts1 As TimeSpan = expiryDate1.Subtract(DateTime.Parse(ProductStatisticsManager.InstallDate, System.Globalization.CultureInfo.InvariantCulture))
            DaysLabel.Text = CStr(ts1.Days)

            ' The same invariant-culture stored date is displayed using the current culture's
            ' short date pattern.
            InstalledDateValueLabel.Text = DateTime.Parse(ProductStatisticsManager.InstallDate, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern)
        Catch ex As Exception
            ' Logs only the message; labels not yet reached keep their designer or placeholder
            ' text.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Resource.UsageInformationDialogClassName, _
                                                   My.Resources.Resource.UpdateLicenseStatusMethodName, _
                                                   ex.Message)
        End Try

    End Sub

#End Region

End Class
End Namespace

' Shows a dialog for choosing a value for one named import column. The constructor stores the
' column name and an initial value. On load, ApplyFormSettings uses the name to choose which fixed
' entries or culture date patterns fill cbDateTime, and picking an entry copies it into
' tbSpecificValue. On OK, ValidateAndAccept checks that text against rules for the same name, and
' the text is copied into the field read by ColumnValue only when the check passes.
Imports App.Strings

Namespace App.ImportOptions
Public Class ColumnValueDialog
    ''' <summary>
    ''' m_columnName is set once in the constructor and selects both the combo contents and the
    ''' validation rule. m_columnValue holds the caller's initial value until an accepted OK
    ''' overwrites it.
    ''' </summary>
    Dim m_columnName, m_columnValue As String
    Public ReadOnly Property ColumnValue() As String
        Get
            ' A cancelled dialog still returns the initial value, which may be Nothing, so callers
            ' must check DialogResult to tell whether the value was accepted.
            Return m_columnValue
        End Get
    End Property

    Public Sub New(ByVal columnName As String, ByVal initialValue As String)
        MyBase.new()
        InitializeComponent()
        ' These values are only stored here; the Load handler pushes them into the controls when
        ' the form is shown.
        m_columnName = columnName
        m_columnValue = initialValue
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The text is committed only when validation returns True. A False result, including one
        ' after a logged exception, leaves the dialog open and m_columnValue unchanged.
        If ValidateAndAccept() Then
            m_columnValue = tbSpecificValue.Text
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' m_columnValue is not touched, so ColumnValue still returns the constructor's initial
        ' value.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ColumnValueDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This must run before the selection below because it clears and refills cbDateTime.
        ' Selecting first would target an empty or stale list.
        ApplyFormSettings()
        ' An empty or Nothing initial value leaves the text box as it was rather than overwriting
        ' it.
        If Not String.IsNullOrEmpty(m_columnValue) Then
            tbSpecificValue.Text = m_columnValue
        End If
        tbColumnName.Text = m_columnName
        ' If the initial value equals one of the listed entries, this selection raises
        ' SelectedIndexChanged, which writes the same string back into tbSpecificValue.
        cbDateTime.SelectedItem = m_columnValue
    End Sub
  
    Private Sub ApplyFormSettings()
        Try
            ' Clearing first means each call starts from an empty list, so entries are never
            ' doubled.
            cbDateTime.Items.Clear()
            ' A column name that matches no case leaves cbDateTime's visibility and
            ' tbSpecificValue's enabled state untouched here.
            Select Case m_columnName
                Case StringTable.DecodeAt7222Len14(), StringTable.DecodeAt117226Len12()
                    cbDateTime.Visible = True
                    cbDateTime.Items.Add(StringTable.DecodeAt117192Len6())
                    cbDateTime.Items.Add(StringTable.DecodeAt117226Len12())
                    cbDateTime.Items.Add(StringTable.DecodeAt102424Len20())
                    ' Disabling the text box makes the combo box the only way to set the value for
                    ' this column, through the SelectedIndexChanged handler.
                    tbSpecificValue.Enabled = False

                Case StringTable.DecodeAt34730Len16(), StringTable.DecodeAt31062Len26()
                    cbDateTime.Visible = True
                    ' These column names get the current culture's date/time patterns instead of a
                    ' fixed list.
                    AddDateTimePatterns()
                    tbSpecificValue.Enabled = False

                Case StringTable.DecodeAt113900Len22()
                    cbDateTime.Visible = True
                    cbDateTime.Items.Add(StringTable.DecodeAt101976Len58())
                    cbDateTime.Items.Add(StringTable.DecodeAt101082Len20())
                    cbDateTime.Items.Add(StringTable.DecodeAt12594Len14())
                    tbSpecificValue.Enabled = False

                Case StringTable.DecodeAt70680Len8()
                    cbDateTime.Visible = True
                    cbDateTime.Items.Add(StringTable.DecodeAt100436Len42())
                    cbDateTime.Items.Add(StringTable.DecodeAt99806Len48())
                    tbSpecificValue.Enabled = False

                Case StringTable.DecodeAt115402Len26()
                    cbDateTime.Visible = True
                    cbDateTime.Items.Add(StringTable.DecodeAt20108Len18())
                    cbDateTime.Items.Add(StringTable.DecodeAt24260Len18())
                    cbDateTime.Items.Add(StringTable.DecodeAt99370Len16())
                    cbDateTime.Items.Add(StringTable.DecodeAt98920Len16())
                    ' This is the only case that shows notePanel.
                    notePanel.Visible = True
                    tbSpecificValue.Enabled = False
            End Select
        Catch ex As Exception
            ' Errors are logged and swallowed, so the dialog still opens with whatever entries
            ' were added before the failure.
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.GetTableText353(), StringTable.DecodeAt98366Len28(), ex.Message)
        End Try
    End Sub

    Private Sub cbDateTime_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbDateTime.SelectedIndexChanged
        ' Copies the chosen entry verbatim. This is how the disabled text box gets its value.
        tbSpecificValue.Text = cbDateTime.SelectedItem.ToString
    End Sub

    Private Function ValidateAndAccept() As Boolean
        Try
            ' Only Nothing or an empty string is rejected here; whitespace-only text passes on to
            ' the checks below.
            If (String.IsNullOrEmpty(tbSpecificValue.Text)) Then
                MessageBox.Show(StringTable.DecodeAt97868Len38(), StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Dim isValid As Boolean = False
            ' Each case accepts the text if it contains at least one of its listed strings as an
            ' ordinal, case-sensitive substring. For example, a listed entry with extra characters
            ' around it still passes. A column name that matches no case accepts any non-empty
            ' text.
            Select Case m_columnName
                Case StringTable.DecodeAt7222Len14(), StringTable.DecodeAt117226Len12()
                    ' The first three strings are the ones ApplyFormSettings offers for this name;
                    ' the last two are accepted here although they are not offered in the list.
                    If (tbSpecificValue.Text.Contains(StringTable.DecodeAt117192Len6())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt117226Len12())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt102424Len20())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt96676Len24())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt8612Len40())) Then
                        isValid = True
                    End If

                    If (Not isValid) Then
                        MessageBox.Show(StringTable.DecodeAt95744Len88(), StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                Case StringTable.DecodeAt89544Len12(), StringTable.DecodeAt121878Len22(), StringTable.DecodeAt121040Len24()
                    If (tbSpecificValue.Text.Contains(StringTable.DecodeAt20108Len18())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt94730Len14())) Then
                        isValid = True
                    End If

                    If (Not isValid) Then
                        MessageBox.Show(StringTable.DecodeAt95744Len88(), StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                Case StringTable.DecodeAt113900Len22()
                    If (tbSpecificValue.Text.Contains(StringTable.DecodeAt101976Len58())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt101082Len20())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt12594Len14())) Then
                        isValid = True
                    End If

                    If (Not isValid) Then
                        MessageBox.Show(StringTable.DecodeAt95744Len88(), StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                ' Accepts the same two strings as the earlier case with two accepted strings.
                Case StringTable.DecodeAt84680Len12(), StringTable.DecodeAt84680Len22()
                    If (tbSpecificValue.Text.Contains(StringTable.DecodeAt20108Len18())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt94730Len14())) Then
                        isValid = True
                    End If

                    If (Not isValid) Then
                        MessageBox.Show(StringTable.DecodeAt95744Len88(), StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                Case StringTable.DecodeAt70680Len8()
                    If (tbSpecificValue.Text.Contains(StringTable.DecodeAt100436Len42())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt99806Len48())) Then
                        isValid = True
                    End If

                    If (Not isValid) Then
                        MessageBox.Show(StringTable.DecodeAt95744Len88(), StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

                ' Accepts exactly the four entries that ApplyFormSettings lists for this name.
                Case StringTable.DecodeAt115402Len26()
                    If (tbSpecificValue.Text.Contains(StringTable.DecodeAt20108Len18())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt24260Len18())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt99370Len16())) Then
                        isValid = True
                    ElseIf (tbSpecificValue.Text.Contains(StringTable.DecodeAt98920Len16())) Then
                        isValid = True
                    End If

                    If (Not isValid) Then
                        MessageBox.Show(StringTable.DecodeAt95744Len88(), StringTable.DecodeAt446Len14(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return False
                    End If

            End Select

            ' Reached when the text matched its case or the name matched no case.
            Return True
        Catch ex As Exception
            ' After logging, control falls out of the function, which returns Boolean's default
            ' False, so an exception keeps the dialog open.
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt94328Len52(), StringTable.DecodeAt10480Len16(), ex.Message)
        End Try
    End Function

    Private Sub AddDateTimePatterns()
        Try
            ' Patterns come from the user's current culture at load time, so the offered choices
            ' vary between machines and settings.
            Dim dateInfo As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
            ' Each standard format character expands to every pattern the culture defines for it,
            ' appended in this fixed order. Nothing is deduplicated, so a pattern shared by two
            ' characters appears twice.
            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("d"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next

            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("D"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next

            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("f"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next

            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("F"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next

            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("g"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next

            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("G"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next

            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("m"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next

            ' "r", "s" and "u" yield culture-invariant patterns, so these entries are the same
            ' under every culture.
            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("r"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next

            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("s"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next

            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("u"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next

            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("U"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next

            For Each pattern In dateInfo.DateTimeFormat.GetAllDateTimePatterns("y"c).ToList()
                cbDateTime.Items.Add(pattern)
            Next
        Catch ex As Exception
            ' Logged and swallowed; patterns added before the failure stay in the list.
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.GetTableText353(), StringTable.DecodeAt93706Len40(), ex.Message)
        End Try
    End Sub

End Class
End Namespace

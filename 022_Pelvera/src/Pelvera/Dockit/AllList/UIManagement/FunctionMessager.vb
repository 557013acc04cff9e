' Holds a help window that lists the names of the available formula functions and, on request,
' shows the syntax, description, example, result and parameter captions of the chosen one. The
' nested FunctionDetails class keeps everything about the current function in Shared fields, so
' one selection is active at a time, shared by every instance of the window. Data flows in a fixed
' order: the Load handler fills the list from FunctionDetails.formulaList; the details button
' passes the selected name to LoadFormula; LoadUIElement then reads the shared properties and
' Set*Parameter captions. LoadUIElement only shows correct text after LoadFormula has run for the
' same name.
Namespace Pelvera.Dockit.AllList.UIManagement
Public Class FunctionMessager

    ''' <summary>
    ''' Counts Load events for this instance, so the list is filled only on the first one and the
    ''' names are never added twice.
    ''' </summary>
    Dim count As Integer = 0

    ''' <summary>
    ''' Primes the shared FunctionDetails state for the given name; the labels stay unfilled until
    ''' LoadUIElement runs from the details button.
    ''' </summary>
    Public Sub New(ByVal formulaName As String)
        InitializeComponent()
        FunctionDetails.LoadFormula(formulaName)
    End Sub
    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Fills the list once and hides the help panel, so nothing is shown until a function is
    ''' picked.
    ''' </summary>
    Private Sub FormulaMessager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        count += 1
        If count = 1 Then
            ' The names are sorted with the default string ordering, so the list shows AddDate,
            ' Between, Count and so on rather than the order of formulaList.
            FunctionShower.Items.AddRange((From formula In FunctionDetails.formulaList Order By formula Select formula).ToArray())
            HidePanels(False)
        End If
    End Sub
    ''' <summary>
    ''' Sets HelpPanel.Visible to the untyped argument converted to Boolean, so passing False hides
    ''' the panel and True shows it.
    ''' </summary>
    Private Sub HidePanels(ByVal isShow)
        HelpPanel.Visible = CType(isShow, Boolean)
    End Sub

    ''' <summary>
    ''' Hides all four caption and value label pairs, so the rows left over from a previously shown
    ''' function do not linger.
    ''' </summary>
    Private Sub HideContent()
        lblOne.Visible = False
        lblOneValue.Visible = False
        lblTwo.Visible = False
        lblTwoValue.Visible = False
        lblThree.Visible = False
        lblThreeValue.Visible = False
        lblFour.Visible = False
        lblFourValue.Visible = False
    End Sub
    ''' <summary>
    ''' Lays out the panel for the function last loaded by LoadFormula. It shows the panel, hides
    ''' every parameter row, and then reveals only as many rows as the function takes, with captions
    ''' from the Set*Parameter functions and texts from the parameter properties. Each of the
    ''' fourteen names in formulaList falls into exactly one branch below. A name that matches no
    ''' branch leaves all parameter rows hidden but still gets syntax, description, example and
    ''' result.
    ''' </summary>
    Private Sub LoadUIElement()
        HidePanels(True)
        HideContent()
        lblFormula.Text = FunctionDetails.Syntax
        ' One-parameter functions. For CutBack, the caption is Chr(149) followed by startDate and
        ' the value is the default text set by LoadFormula.
        If (String.Equals(FunctionDetails.Name, "ConvDate", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "CutBack", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "Iif", System.StringComparison.InvariantCultureIgnoreCase)) Then
            lblOne.Visible = True
            lblOneValue.Visible = True
            lblOne.Text = FunctionDetails.SetFirstParameter
            lblOneValue.Text = FunctionDetails.FirstParameter
            lblOne.Location = New Point(7, 48)
            ' The value label's x position depends on whether the caption contains a bracket, so
            ' that it sits beside its caption.
            If lblOne.Text.Contains("[") Then
                lblOneValue.Location = New Point(77, 48)
            Else
                lblOneValue.Location = New Point(90, 48)
            End If
        ElseIf (String.Equals(FunctionDetails.Name, "Meat", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "Str", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "Left", System.StringComparison.InvariantCultureIgnoreCase)) Then
            lblOne.Visible = True
            lblOneValue.Visible = True
            lblTwo.Visible = True
            lblTwoValue.Visible = True
            lblOne.Text = FunctionDetails.SetFirstParameter
            lblOneValue.Text = FunctionDetails.FirstParameter
            lblTwo.Text = FunctionDetails.SetSecondParameter
            lblTwoValue.Text = FunctionDetails.SecondParameter
            lblOne.Location = New Point(7, 40)
            lblOneValue.Location = New Point(90, 40)
            lblTwo.Location = New Point(7, 65)
            lblTwoValue.Location = New Point(70, 65)
        ElseIf (String.Equals(FunctionDetails.Name, "AddDate", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "Between", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "NextDay", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "Count", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "SortBy", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "CutFont", System.StringComparison.InvariantCultureIgnoreCase)) Then
            lblOne.Visible = True
            lblOneValue.Visible = True
            lblTwo.Visible = True
            lblTwoValue.Visible = True
            lblOne.Text = FunctionDetails.SetFirstParameter
            lblOneValue.Text = FunctionDetails.FirstParameter
            lblTwo.Text = FunctionDetails.SetSecondParameter
            lblTwoValue.Text = FunctionDetails.SecondParameter
            lblOne.Location = New Point(7, 40)
            lblOneValue.Location = New Point(116, 40)
            lblTwo.Location = New Point(7, 65)
            ' The second value label's x offset is chosen from the caption text: 60 if it holds a
            ' parenthesis, 72 if it holds day, otherwise 62.
            If lblTwo.Text.Contains("(") Then
                lblTwoValue.Location = New Point(60, 65)
            ElseIf lblTwo.Text.Contains("day") Then
                lblTwoValue.Location = New Point(72, 65)
            Else
                lblTwoValue.Location = New Point(62, 65)
            End If

        ElseIf String.Equals(FunctionDetails.Name, "MidWord", System.StringComparison.InvariantCultureIgnoreCase) Then
            lblOne.Visible = True
            lblOneValue.Visible = True
            lblTwo.Visible = True
            lblTwoValue.Visible = True

            lblThree.Visible = True
            lblThreeValue.Visible = True
            lblOne.Text = FunctionDetails.SetFirstParameter
            lblOneValue.Text = FunctionDetails.FirstParameter
            lblTwo.Text = FunctionDetails.SetSecondParameter
            lblTwoValue.Text = FunctionDetails.SecondParameter
            lblThree.Text = FunctionDetails.SetThirdParameter
            lblThreeValue.Text = FunctionDetails.ThirdParameter
            lblOne.Location = New Point(7, 40)
            lblOneValue.Location = New Point(116, 40)
            lblTwo.Location = New Point(7, 60)
            lblTwoValue.Location = New Point(113, 60)
            lblThree.Location = New Point(7, 80)
            lblThreeValue.Location = New Point(93, 80)
        ElseIf String.Equals(FunctionDetails.Name, "DetectChange", System.StringComparison.InvariantCultureIgnoreCase) Then
            lblOne.Visible = True
            lblOneValue.Visible = True
            lblTwo.Visible = True
            lblTwoValue.Visible = True
            lblThree.Visible = True
            lblThreeValue.Visible = True
            lblFour.Visible = True
            lblFourValue.Visible = True
            lblOne.Text = FunctionDetails.SetFirstParameter
            lblOneValue.Text = FunctionDetails.FirstParameter
            lblTwo.Text = FunctionDetails.SetSecondParameter
            lblTwoValue.Text = FunctionDetails.SecondParameter
            lblThree.Text = FunctionDetails.SetThirdParameter
            lblThreeValue.Text = FunctionDetails.ThirdParameter
            lblFour.Text = FunctionDetails.SetFourthParameter
            lblFourValue.Text = FunctionDetails.FourthParameter
            lblOne.Location = New Point(7, 30)
            lblOneValue.Location = New Point(116, 30)
            lblTwo.Location = New Point(7, 48)
            lblTwoValue.Location = New Point(82, 48)
            lblThree.Location = New Point(7, 66)
            lblThreeValue.Location = New Point(82, 66)
            lblFour.Location = New Point(7, 84)
            lblFourValue.Location = New Point(85, 84)
        End If
        ' These four functions have longer descriptions, so their description label starts at y=3
        ' instead of y=10.
        If (String.Equals(FunctionDetails.Name, "AddDate", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "Between", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "MidWord", System.StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, "CutFont", System.StringComparison.InvariantCultureIgnoreCase)) Then
            lblDescription.Location = New Point(7, 3)
        Else
            lblDescription.Location = New Point(7, 10)
        End If
        lblDescription.Text = FunctionDetails.Description
        lblExample.Text = FunctionDetails.Example
        lblResultValue.Text = FunctionDetails.Result
    End Sub
    ''' <summary>
    ''' Nothing happens unless a name is selected. LoadFormula must run before LoadUIElement,
    ''' because the layout reads the shared fields that LoadFormula sets.
    ''' </summary>
    Private Sub DetailsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsButton.Click
        If FunctionShower.SelectedItem IsNot Nothing Then
            ' The list items are the name strings from formulaList, so ToString returns the exact
            ' name that LoadFormula compares against.
            FunctionDetails.LoadFormula(FunctionShower.SelectedItem.ToString)
            LoadUIElement()
        End If
    End Sub

    ''' <summary>
    ''' All data and members used here are Shared, so the public constructor creates an object with
    ''' no state of its own. Readers go through the static properties after a LoadFormula call.
    ''' </summary>
    Public NotInheritable Class FunctionDetails

        ''' <summary>
        ''' Stays Nothing until the first LoadFormula call. The Set*Parameter functions and Name
        ''' read it.
        ''' </summary>
        Private Shared _formula As String
        Private Shared _syntax As String = String.Empty
        Private Shared _description As String = String.Empty
        Private Shared _example As String = String.Empty
        Private Shared _firstparamter As String = String.Empty
        Private Shared _secondParameter As String = String.Empty
        Private Shared _thirdParameter As String = String.Empty
        Private Shared _fourthParameter As String = String.Empty
        Private Shared _falsePart As String = String.Empty
        Private Shared _result As String = String.Empty
        ''' <summary>
        ''' Names whose first caption is addDate in SetFirstParameter. It is compared
        ''' case-insensitively.
        ''' </summary>
        Private Shared dayFunctionList As String() = New String() {"Str", "ConvDate", "Left", "Iif", "Meat"}
        ''' <summary>
        ''' The master list shown in the window. Every name here has a branch in LoadFormula and in
        ''' LoadUIElement.
        ''' </summary>
        Friend Shared formulaList As String() = New String() {"Str", "Meat", "Between", "AddDate", "NextDay", "Count", "Left", "ConvDate", "Iif", "SortBy", "CutFont", "MidWord", "DetectChange", "CutBack"}
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Returns a caption built from the current _formula and assigns nothing. Names in
        ''' dayFunctionList give addDate. CutBack gives startDate, compared with case, so only that
        ''' exact casing matches; any other name gives numericValue. Each caption is prefixed with
        ''' Chr(149).
        ''' </summary>
        Public Shared Function SetFirstParameter() As String
            Dim values As String
            If dayFunctionList.Contains(_formula, StringComparer.InvariantCultureIgnoreCase) Then
                values = Chr(149) & "addDate"
            ElseIf (String.Equals(_formula, "CutBack")) Then
                values = Chr(149) & "startDate"
            Else
                values = Chr(149) & "numericValue"
            End If
            Return values
        End Function
        ''' <summary>
        ''' Returns Nothing for names not listed below, such as ConvDate, Iif and CutBack. Those are
        ''' exactly the one-parameter functions, whose second row LoadUIElement keeps hidden.
        ''' </summary>
        Public Shared Function SetSecondParameter() As String

            Dim values As String = Nothing

            If ("AddDate").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Or ("Between").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Or ("NextDay").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Or ("Count").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Then
                values = Chr(149) & "seed"
            ElseIf ("Meat").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Or ("Str").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Or ("Left").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Then
                values = Chr(149) & "length"
            ElseIf ("SortBy").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Then
                values = Chr(149) & "numberOfMonths"
            ElseIf ("CutFont").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Then
                values = Chr(149) & "dateDiff"
            ElseIf ("MidWord").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Then
                values = Chr(149) & "startIndex"
            ElseIf ("DetectChange").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Then
                values = Chr(149) & "field"
            End If

            Return values
        End Function
        ''' <summary>
        ''' Only DetectChange and MidWord get a third caption. These are the two functions for which
        ''' LoadUIElement shows a third row.
        ''' </summary>
        Public Shared Function SetThirdParameter() As String
            Dim values As String = Nothing
            If ("DetectChange").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Then
                values = Chr(149) & "newValue"
            ElseIf ("MidWord").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Then
                values = Chr(149) & "length"
            End If
            Return values
        End Function
        ''' <summary>
        ''' Only DetectChange takes four parameters, so every other name returns Nothing.
        ''' </summary>
        Public Shared Function SetFourthParameter() As String
            Dim values As String = Nothing
            If ("DetectChange").Equals(_formula, StringComparison.InvariantCultureIgnoreCase) Then
                values = Chr(149) & "oldValue"
            End If
            Return values
        End Function
        ''' <summary>
        ''' Fields a branch does not assign keep their previous value. An unrecognised name
        ''' therefore leaves the syntax, description, example and result of the previous call in
        ''' place. Only the first and second parameter texts are reset to their defaults on each
        ''' call; the branches below overwrite the second where a function needs other text.
        ''' </summary>
        Public Shared Sub LoadFormula(ByVal formula As String)
            ' The name is stored with its casing unchanged. The Name property and the
            ' Set*Parameter functions see exactly what the caller passed.
            _formula = formula
            _firstparamter = "Value or field to work on"
            _secondParameter = "Value to use"
            ' Each branch compares case-insensitively and fills its fields with fixed display
            ' text; no function is evaluated here.
            If (String.Equals(_formula, "AddDate", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [DayInMonth] = AddDate(Date , NumericValue#)"
                _description = "Adds the number of days to the Date passed"
                _example = "Formula [RemeberDay] = AddDate([EventDate],3)"
                ' The result text follows from the example: EventDate 22/01/2011 plus 3 days gives
                ' 25/01/2011.
                _result = "25/01/2011 (If EventDate = 22/01/2011)"
            ElseIf (String.Equals(_formula, "Between", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [Period] = Between(startDate, EndDate)"
                _description = "Check if the EndDate lies inbetween the start and End date"
                _example = "Formula [DatePeriod] = Between([Date],'01/10/2011','10/10/2011')"
                _result = "True if the [Date] lies between 01/10/2011 and 10/10/2011"
            ElseIf (String.Equals(_formula, "NextDay", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [NextDate] = NextDay( DateField , 'DayOfWeek' )"
                _description = "Gives the date of which the next day resides on the given day of a week"
                _example = "Formula [Next] = NextDay([InputDate],'Sunday')"
                _result = "09/01/2009 (If [InputDate] = 01/01/2009)"
            ElseIf (String.Equals(_formula, "Count", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [RecordCount] = Count( sourcelistname , )"
                _description = "Gives the number of records in the given datasource"
                _example = "Formula [RecordCount] = Count([DataSource],'')"
                _result = "2 (if 2 items are present in the list)"
            ElseIf (String.Equals(_formula, "ConvDate", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [Event] = ConvDate(date/DateField /*Format*/)"
                _description = "Converts the value to date."
                _example = "Formula [DateFormat1] = ConvDate([EventDate]/DateTimeField)"
                _result = "01/01/2011 (If EventDate = 01/01/2011)"
            ElseIf (String.Equals(_formula, "Meat", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [Meat] = Meat( DateField , Length )"
                ' Branches that need a more specific second-parameter text overwrite the default
                ' assigned above; the rest keep Value to use.
                _secondParameter = "Number of characters to take"
                _description = "Returns the given number of characters from the given value"
                _example = "Formula [Meat] = Meat([EventDate],2)"
                _result = "22 (If EventDate = 22/01/2011)"
            ElseIf (String.Equals(_formula, "Left", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [OnlyFirstThreeCharacters] = Left( stringValue , Length )"
                _secondParameter = "Number of characters from the left"
                _description = "Gives the leftmost substring of given length"
                _example = "Formula [Left] = Left([Value],3)"
                ' Taking 3 characters from the left of 121abc gives 121.
                _result = "121 (if [Value] = 121abc)"
            ElseIf (String.Equals(_formula, "Str", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [monthName] = Str(ConvDate(dateField /*Format*/), numberOfMonths#)"
                _secondParameter = "Number of months"
                _description = "returns the name of the month in which the date falls"
                _example = "Formula [monthName] = Str(ConvDate([EventDate]),1)"
                _result = "JAN(If EventDate = 10/12/2011)"
            ElseIf (String.Equals(_formula, "Iif", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [Culprit] = Iif( ConditionStatement , Value1 , Value2 )"
                _description = "Checks a condition. If condition is true, returns the first value; otherwise returns the second value"
                _example = "Formula [IifStatement] = Iif([Count]>3|3,[Count]<5|5)"
                _result = "5 (If [Count] = 10)"
            ElseIf (String.Equals(_formula, "MidWord", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [MidWord] = MidWord( StringList , StartIndex , Length)"
                _secondParameter = "Start position of the substring"
                _thirdParameter = "Number of characters"
                _description = "Returns substring of given length from given start index"
                _example = "Formula [MidWord] = MidWord([Value],1,2)"
                ' Taking 2 characters of 121abc starting at index 1 gives 12, as the example
                ' states.
                _result = "12 (If [Value] = 121abc)"
            ElseIf (String.Equals(_formula, "SortBy", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [SortBy] = SortBy(DataSource,'')"
                _secondParameter = "Sort expression"
                _description = " Sorts a listview by the values in it"
                _example = "Formula [EmployeeDataSort] = SortBy([DataSource],'')"
                _result = "No Result"
            ElseIf (String.Equals(_formula, "CutFont", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [DeviationPercentage] = CutFont( NumericValue , seed )"
                _secondParameter = "Symbol to remove"
                _description = "Returns the formatted value of the given Numeric/Percent value without the font"
                _example = "Formula [cutFont] = CutFont([NumericValue],'%')"
                _result = "24(if [NumericValue] = 24%)"
            ElseIf (String.Equals(_formula, "CutBack", System.StringComparison.InvariantCultureIgnoreCase)) Then
                _syntax = "Formula [RemoveAlphabets] = CutBack( numericValue , Seed )"
                _description = "Removes the non-numeric Seed from right of given value"
                _example = "Formula [CutBack] = CutBack([Value],'abc')"
                _result = "121 (if [Value] = 121abc)"
            ElseIf (String.Equals(_formula, "DetectChange", System.StringComparison.InvariantCultureIgnoreCase)) Then
                ' DetectChange is the only branch that sets a fourth parameter text, matching the
                ' four-row layout in LoadUIElement.
                _syntax = "Formula [detectChange] = DetectChange(UniqueField,Field,newValue,oldValue)"
                _secondParameter = "Field to check for change"
                _thirdParameter = "Value to compare"
                _fourthParameter = "Value to compare"
                _description = "Returns the required stamp status value based on change of value in field"
                _example = "Formula [detectChange] = DetectChange([EmployeeName],[MinimumSalary],12000,10000)"
                _result = "History/StampWith value in details given for the FieldName (EmployeeName)"
            End If
        End Sub
        ''' <summary>
        ''' Returns the name exactly as passed to LoadFormula, so LoadUIElement compares it
        ''' case-insensitively.
        ''' </summary>
        Public Shared ReadOnly Property Name As String
            Get
                Return _formula
            End Get
        End Property
        Public Shared ReadOnly Property Description As String
            Get
                Return _description
            End Get
        End Property
        Public Shared ReadOnly Property Syntax As String
            Get
                Return _syntax
            End Get
        End Property
        Public Shared ReadOnly Property Example As String
            Get
                Return _example
            End Get
        End Property
        Public Shared ReadOnly Property Result As String
            Get
                Return _result
            End Get
        End Property
        ''' <summary>
        ''' The first-parameter text is reset on every LoadFormula call, so it is never carried over
        ''' from an earlier function.
        ''' </summary>
        Public Shared ReadOnly Property FirstParameter As String
            Get
                Return _firstparamter
            End Get
        End Property
        Public Shared ReadOnly Property SecondParameter As String
            Get
                Return _secondParameter
            End Get
        End Property
        Public Shared ReadOnly Property ThirdParameter As String
            Get
                Return _thirdParameter
            End Get
        End Property
        Public Shared ReadOnly Property FourthParameter As String
            Get
                Return _fourthParameter
            End Get
        End Property
    End Class
End Class
End Namespace

' Shows help for the formula functions: a list box is filled once with the sorted function names,
' and pressing the details button loads the chosen function's texts into a panel of labels. The
' nested FunctionDetails class keeps the current function and its syntax, description, example,
' result and parameter texts in Shared fields. LoadFormula must therefore run before its
' properties or SetXParameter methods are read. LoadUIElement then reads that shared state,
' decides how many parameter rows (one to four) to show for the function, and places each label at
' fixed pixel coordinates. Because the state is Shared, every instance of the form reads the same
' current function.
Imports System.serviceModel
Imports Pelvera.Dockit.Importing
Imports System.Web
Imports Pelvera.DMS
Imports Pelvera.Dockit.Importing.Properties
Imports Pelvera.DMS.AllList
Imports Microsoft.SharePoint.Client
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.Dockit.UIManagement


Namespace Pelvera.Dockit.UIManagement
Public Class FunctionMessager
    ''' <summary>
    ''' Loads the shared details for formulaName up front. The labels are only filled when
    ''' LoadUIElement runs from DetailsButton_Click, and the Load handler hides the help panel
    ''' first.
    ''' </summary>
    Public Sub New(ByVal formulaName As String)
        Me.InitializeComponent()
        FunctionDetails.LoadFormula(formulaName)
    End Sub
    ''' <summary>
    ''' Leaves the shared FunctionDetails state untouched. The help panel stays hidden until a
    ''' function is chosen and the details button is pressed.
    ''' </summary>
    Public Sub New()
        Me.InitializeComponent()

    End Sub
    ''' <summary>
    ''' Counts Load events for this instance. FormulaMessager_Load fills the list only when the
    ''' count reaches 1, so a later Load does not add the names a second time.
    ''' </summary>
    Private count As Integer = 0
    ''' <summary>
    ''' Holds the details of one function at a time in Shared fields, so a LoadFormula call from any
    ''' form instance replaces what every other instance reads.
    ''' </summary>
    Public NotInheritable Class FunctionDetails
        ''' <summary>
        ''' _formula has no initializer and stays Nothing until LoadFormula runs, so Name returns
        ''' Nothing before then; the other text fields start as empty strings.
        ''' </summary>
        Private Shared _formula As String
        Private Shared _syntax As String = String.Empty
        Private Shared _description As String = String.Empty
        Private Shared _example As String = String.Empty
        Private Shared _firstparamter As String = String.Empty
        Private Shared _secondParameter As String = String.Empty
        ''' <summary>
        ''' Only the IF and DATECAL branches of LoadFormula write _thirdParameter, and only DATECAL
        ''' writes _fourthParameter. Neither is reset on other calls, so both keep earlier values
        ''' after another function is loaded; LoadUIElement shows them only for IF and DATECAL.
        ''' </summary>
        Private Shared _thirdParameter As String = String.Empty
        Private Shared _fourthParameter As String = String.Empty
        Private Shared _falsePart As String = String.Empty
        Private Shared _result As String = String.Empty
        ''' <summary>
        ''' Functions whose first-row caption uses FUNCUTION_DATATYPE. Only SetFirstParameter reads
        ''' this array, with a case-insensitive lookup.
        ''' </summary>
        Private Shared dayFunctionList() As String = New String() {Languages.English.FUNCTION_DATEADD, Languages.English.FUNCTION_WEEKDAY, Languages.English.FUNCTION_DAY, Languages.English.FUNCTION_TEXTRIGHT, Languages.English.FUNCTION_DATEDIFFTOUNIT}
        ''' <summary>
        ''' Source for the list box and the set of names LoadFormula and LoadUIElement branch on.
        ''' Each of its 14 names has a matching branch in both methods, so a name added here needs a
        ''' branch in each, or its panel keeps the previous texts and shows no rows.
        ''' </summary>
        Friend Shared formulaList() As String = New String() {Languages.English.FUNCTION_DATEADD, Languages.English.FUNCTION_DATEDIFFTOUNIT, Languages.English.FUNCTION_TEXTLEFT, Languages.English.FUNCTION_TEXTLEN, Languages.English.FUNCTION_TEXTREPACE, Languages.English.FUNCTION_TEXTREMOVE, Languages.English.FUNCTION_DAY, Languages.English.FUNCTION_WEEKDAY, Languages.English.FUNCTION_TEXTRIGHT, Languages.English.FUNCTION_TEXTSUBSTITUTE, Languages.English.FUNCTION_TEXTTRIM, Languages.English.FUNCTION_IF, Languages.English.FUNCTION_DATECAL, Languages.English.FUNCTION_DATEDIFF}
        ''' <summary>
        ''' Builds the first row's caption: Chr(149) followed by a type text chosen from _formula.
        ''' The dayFunctionList test runs first. DATEDIFF is then compared with the two-argument
        ''' String.Equals, which is ordinal and case-sensitive, unlike the other tests. Anything
        ''' else, for example TEXTLEN, falls to the string type.
        ''' </summary>
        Public Shared Function SetFirstParameter() As String
            Dim con As String
            If dayFunctionList.Contains(_formula, StringComparer.InvariantCultureIgnoreCase) Then
                con = Chr(149) & Languages.English.FUNCUTION_DATATYPE
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_DATEDIFF) Then
                con = Chr(149) & Languages.English.FUNCTION_DATATYPE_DATE
            Else
                con = Chr(149) & Languages.English.FUNCTION_DATATYPE_STRING
            End If
            Return con
        End Function
        ''' <summary>
        ''' Builds the second row's caption from _formula using case-insensitive comparisons. It
        ''' returns Nothing for functions with no second row (WEEKDAY, DATEDIFF, TEXTRIGHT), and
        ''' LoadUIElement never asks this method for those.
        ''' </summary>
        Public Shared Function SetSecondParameter() As String
            Dim con As String = Nothing
            ' TEXTLEN, TEXTLEFT, TEXTREPACE and TEXTREMOVE share the string-array caption. Or
            ' evaluates all four comparisons, which have no side effects.
            If String.Equals(Languages.English.FUNCTION_TEXTLEN, _formula, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Languages.English.FUNCTION_TEXTLEFT, _formula, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Languages.English.FUNCTION_TEXTREPACE, _formula, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Languages.English.FUNCTION_TEXTREMOVE, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                con = Chr(149) & Languages.English.FUNCUTION_DATATYPE_STRING_ARRAY
            ElseIf String.Equals(Languages.English.FUNCTION_DATEDIFFTOUNIT, _formula, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Languages.English.FUNCTION_DATEADD, _formula, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Languages.English.FUNCTION_DAY, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                con = Chr(149) & Languages.English.FUNCUTION_DATATYPE_VALUE
            ElseIf String.Equals(Languages.English.FUNCTION_TEXTSUBSTITUTE, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                con = Chr(149) & Languages.English.FUNCUTION_DATATYPE_SUBSTITUTE
            ElseIf String.Equals(Languages.English.FUNCTION_TEXTTRIM, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                con = Chr(149) & Languages.English.FUNCUTION_DATATYPE_TRIM
            ElseIf String.Equals(Languages.English.FUNCTION_IF, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                con = Chr(149) & Languages.English.FUNCUTION_DATATYPE_CONDITION
            ElseIf String.Equals(Languages.English.FUNCTION_DATECAL, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                con = Chr(149) & Languages.English.FUNCTION_DATEFORMAT
            End If
            Return con
        End Function

        ''' <summary>
        ''' Third row caption. Only IF and DATECAL have one; any other formula gets Nothing.
        ''' </summary>
        Public Shared Function SetThirdParameter() As String
            Dim con As String = Nothing
            If String.Equals(Languages.English.FUNCTION_DATECAL, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                con = Chr(149) & Languages.English.FUNCTION_VALUE
            ElseIf String.Equals(Languages.English.FUNCTION_IF, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                con = Chr(149) & Languages.English.FUNCUTION_DATATYPE_TRUE_PART
            End If
            Return con
        End Function

        ''' <summary>
        ''' Fourth row caption, defined for DATECAL alone; other formulas get Nothing.
        ''' </summary>
        Public Shared Function SetFourthParameter() As String
            Dim con As String = Nothing
            If String.Equals(Languages.English.FUNCTION_DATECAL, _formula, StringComparison.InvariantCultureIgnoreCase) Then
                con = Chr(149) & Languages.English.FUNCTION_DATATYPE_DATE_OR_NOW
            End If
            Return con
        End Function
        Public Shared ReadOnly Property Name() As String
            Get
                Return _formula
            End Get
        End Property
        Public Shared ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        ''' <summary>
        ''' Makes formula the current function and fills the shared text fields from
        ''' Languages.Strings. The first two parameter texts are reset to defaults on every call,
        ''' then overridden by the branches that need something else. Syntax, description, example
        ''' and result change only when a branch matches, so an unknown name keeps the previous
        ''' function's texts while Name reports the new one.
        ''' </summary>
        Public Shared Sub LoadFormula(ByVal formula As String)
            _formula = formula
            _firstparamter = Pelvera.Dockit.UIManagement.Languages.Strings.FUNCTION_DETAILS_STARTDATE
            _secondParameter = Pelvera.Dockit.UIManagement.Languages.Strings.FUNCTION_DETAILS_VALUE
            ' Each branch matches case-insensitively. For example, TEXTLEN keeps the default
            ' start-date and value parameter texts and sets only its four descriptive strings.
            If String.Equals(_formula, Languages.English.FUNCTION_TEXTLEN, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_TEXTLEN
                _description = Languages.Strings.FUNCTION_DETAILS_TEXTLEN_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_TEXTLEN_EXAMPLE
                _result = Languages.Strings.FUNCTION_DETAILS_TEXTLEN_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_TEXTLEFT, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_TEXTLEFT
                _description = Languages.Strings.FUNCTION_DETAILS_TEXTLEFT_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_TEXTLEFT_EXAMPLE
                _result = Languages.Strings.FUNCTION_DETAILS_TEXTLEFT_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_TEXTREPACE, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_TEXTREPLACETEXT
                _description = Languages.Strings.FUNCTION_DETAILS_TEXTREPLACETEXT_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_TEXTREPLACETEXT_EXAMPLE
                _result = Languages.Strings.FUNCTION_DETAILS_TEXTREPLACETEXT_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_TEXTREMOVE, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_TEXTREMOVETEXT
                _description = Languages.Strings.FUNCTION_DETAILS_TEXTREMOVETEXT_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_TEXTREMOVETEXT_EXAMPLE
                _result = Languages.Strings.FUNCTION_DETAILS_TEXTREMOVETEXT_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_WEEKDAY, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_WEEKDAY
                _description = Languages.Strings.FUNCTION_DETAILS_WEEKDAY_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_WEEKDAY_EXMAPLE
                _result = Languages.Strings.FUNCTION_DETAILS_WEEKDAY_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_DATEDIFFTOUNIT, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_DATEDIFFTOUNIT
                ' DATEDIFFTOUNIT replaces the default second text, while its first text stays the
                ' start-date default.
                _secondParameter = Languages.Strings.FUNCTION_DETAILS_TODATE_OR_NOW
                _description = Languages.Strings.FUNCTION_DETAILS_DATEDIFFTOUNIT_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_DATEDIFFTOUNIT_EXMAPLE
                _result = Languages.Strings.FUNCTION_DETAILS_DATEDIFFTOUNIT_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_DAY, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_DAY
                _secondParameter = Languages.Strings.FUNCTION_DETAILS_NUMBEROFCHARACTERS
                _description = Languages.Strings.FUNCTION_DETAILS_DAY_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_DAY_EXMAPLE
                _result = Languages.Strings.FUNCTION_DETAILS_DAY_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_DATEADD, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_DATEADD
                _secondParameter = Languages.Strings.FUNCTION_DETAILS_DATEADD_VALUE_OUTERNAL_PROPERTY
                _description = Languages.Strings.FUNCTION_DETAILS_DATEADD_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_DATEADD_EXAMPLE
                _result = Languages.Strings.FUNCTION_DETAILS_DATEADD_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_TEXTRIGHT, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_TEXTRIGHT
                _description = Languages.Strings.FUNCTION_DETAILS_TEXTRIGHT_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_TEXTRIGHT_EXAMPLE
                _result = Languages.Strings.FUNCTION_DETAILS_TEXTRIGHT_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_IF, StringComparison.InvariantCultureIgnoreCase) Then
                ' IF is one of the two functions that sets a third parameter text, and
                ' LoadUIElement shows three rows for it.
                _syntax = Languages.Strings.FUNCTION_DETAILS_IF
                _secondParameter = Languages.Strings.FUNCTION_DETAILS_XML_OR_EXP_INTERVAL
                _thirdParameter = Languages.Strings.FUNCTION_DETAILS_TRUE_PART
                _description = Languages.Strings.FUNCTION_DETAILS_IF_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_IF_EXAMPLE
                _result = Languages.Strings.FUNCTION_DETAILS_IF_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_TEXTSUBSTITUTE, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_TEXTSUBSTITUTE
                _secondParameter = Languages.Strings.FUNCTION_DETAILS_SUBSTITUTETEXT
                _description = Languages.Strings.FUNCTION_DETAILS_TEXTSUBSTITUTE_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_TEXTSUBSTITUTE_EXAMPLE
                _result = Languages.Strings.FUNCTION_DETAILS_TEXTSUBSTITUTE_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_TEXTTRIM, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_TEXTTRIM
                _secondParameter = Languages.Strings.FUNCTION_DETAILS_REMOVETEXT
                _description = Languages.Strings.FUNCTION_DETAILS_TEXTTRIM_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_TEXTTRIM_EXAMPLE
                _result = Languages.Strings.FUNCTION_DETAILS_TEXTTRIM_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_DATEDIFF, StringComparison.InvariantCultureIgnoreCase) Then
                _syntax = Languages.Strings.FUNCTION_DETAILS_DATEDIFF
                _description = Languages.Strings.FUNCTION_DETAILS_DATEDIFF_Description
                _example = Languages.Strings.FUNCTION_DETAILS_DATEDIFF_EXAMPLE
                _result = Languages.Strings.FUNCTION_DETAILS_DATEDIFF_RESULT
            ElseIf String.Equals(_formula, Languages.English.FUNCTION_DATECAL, StringComparison.InvariantCultureIgnoreCase) Then
                ' DATECAL is the only function that sets all four parameter texts, matching the
                ' four rows LoadUIElement shows for it.
                _syntax = Languages.Strings.FUNCTION_DETAILS_DATECAL
                _secondParameter = Languages.Strings.FUNCTION_DETAILS_OPERATION
                _thirdParameter = Languages.Strings.FUNCTION_DETAILS_DATEADD_VALUE_OUTERNAL_OPERATION
                _fourthParameter = Languages.Strings.FUNCTION_DETAILS_TODATE_OR_NOW
                _description = Languages.Strings.FUNCTION_DETAILS_DATECAL_DESCRIPTION
                _example = Languages.Strings.FUNCTION_DETAILS_DATECAL_EXAMPLE
                _result = Languages.Strings.FUNCTION_DETAILS_DATECAL_RESULT
            End If
        End Sub
        Public Shared ReadOnly Property Syntax() As String
            Get
                Return _syntax
            End Get
        End Property
        Public Shared ReadOnly Property Example() As String
            Get
                Return _example
            End Get
        End Property
        Public Shared ReadOnly Property Result() As String
            Get
                Return _result
            End Get
        End Property
        Public Shared ReadOnly Property FirstParameter() As String
            Get
                Return _firstparamter
            End Get
        End Property
        Public Shared ReadOnly Property SecondParameter() As String
            Get
                Return _secondParameter
            End Get
        End Property
        Public Shared ReadOnly Property ThirdParameter() As String
            Get
                Return _thirdParameter
            End Get
        End Property
        Public Shared ReadOnly Property FourthParameter() As String
            Get
                Return _fourthParameter
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Runs on every Load event, but the count guard lets only the first one act. That first run
    ''' adds the names from formulaList to FunctionShower and hides the help panel. OrderBy uses the
    ''' default string comparer, and the Select returns each name unchanged.
    ''' </summary>
    Private Sub FormulaMessager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        count += 1
        If count = 1 Then
            Me.FunctionShower.Items.AddRange(FunctionDetails.formulaList.OrderBy(Function(formula) formula).Select(Function(formula) formula).ToArray)
            HidePanels(False)
        End If
    End Sub
    ''' <summary>
    ''' Sets the help panel's visibility. The Object argument is converted to Boolean when assigned
    ''' to Visible, so callers pass True or False.
    ''' </summary>
    Private Sub HidePanels(ByVal isShow As Object)

        Me.HelpPanel.Visible = isShow

    End Sub
    ''' <summary>
    ''' Hides all four caption/value label pairs. This keeps rows from a previously shown function
    ''' from remaining when a function with fewer rows is loaded.
    ''' </summary>
    Private Sub HideContent()
        Me.lblOne.Visible = False
        Me.lblOneValue.Visible = False
        Me.lblTwo.Visible = False
        Me.lblTwoValue.Visible = False
        Me.lblThree.Visible = False
        Me.lblThreeValue.Visible = False
        Me.lblFour.Visible = False
        Me.lblFourValue.Visible = False
    End Sub
    ''' <summary>
    ''' Copies the shared FunctionDetails state into the help panel, so LoadFormula must have run
    ''' first. It shows the panel, clears all rows, then picks one branch by function name to show
    ''' one to four caption/value rows. Captions come from the SetXParameter methods and values from
    ''' the matching properties. Positions are fixed pixel points, and each value label's x is set
    ''' per caption.
    ''' </summary>
    Private Sub LoadUIElement()
        HidePanels(True)
        HideContent()
        Me.lblFormula.Text = FunctionDetails.Syntax
        ' WEEKDAY, DATEDIFF and TEXTRIGHT show only the first row, placed at y 48 rather than the
        ' y 40 used by the multi-row layouts.
        If (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_WEEKDAY, StringComparison.InvariantCultureIgnoreCase) Or
                       (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_DATEDIFF, StringComparison.InvariantCultureIgnoreCase)) Or
                       (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_TEXTRIGHT, StringComparison.InvariantCultureIgnoreCase))) Then
            Me.lblOne.Visible = True
            Me.lblOneValue.Visible = True
            Me.lblOne.Text = FunctionDetails.SetFirstParameter()
            Me.lblOneValue.Text = FunctionDetails.FirstParameter
            Me.lblOne.Location = New System.Drawing.Point(7, 48)
            ' Places the value label at x 77 when the caption contains the number-field text, and
            ' at x 90 otherwise.
            If (Me.lblOne.Text.Contains(AllList.Languages.English.MESSAGE_DOCKIT_SUPPORTED_FIELD_TYPES_NUMBER_FIELD)) Then Me.lblOneValue.Location = New System.Drawing.Point(77, 48) Else Me.lblOneValue.Location = New System.Drawing.Point(90, 48)
        ElseIf (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_DATEDIFFTOUNIT, StringComparison.InvariantCultureIgnoreCase) Or
                       (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_DATEADD, StringComparison.InvariantCultureIgnoreCase)) Or
                       (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_DAY, StringComparison.InvariantCultureIgnoreCase))) Then
            ' DATEDIFFTOUNIT, DATEADD and DAY show two rows, at y 40 and y 65.
            Me.lblOne.Visible = True
            Me.lblOneValue.Visible = True
            Me.lblTwo.Visible = True
            Me.lblTwoValue.Visible = True
            Me.lblOne.Text = FunctionDetails.SetFirstParameter()
            Me.lblOneValue.Text = FunctionDetails.FirstParameter
            Me.lblTwo.Text = FunctionDetails.SetSecondParameter()
            Me.lblTwoValue.Text = FunctionDetails.SecondParameter
            Me.lblOne.Location = New System.Drawing.Point(7, 40)
            Me.lblOneValue.Location = New System.Drawing.Point(90, 40)
            Me.lblTwo.Location = New System.Drawing.Point(7, 65)
            Me.lblTwoValue.Location = New System.Drawing.Point(70, 65)
        ElseIf (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_TEXTLEN, StringComparison.InvariantCultureIgnoreCase) Or
                   (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_TEXTLEFT, StringComparison.InvariantCultureIgnoreCase)) Or
                   (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_TEXTREPACE, StringComparison.InvariantCultureIgnoreCase)) Or
                   (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_TEXTREMOVE, StringComparison.InvariantCultureIgnoreCase)) Or
                   (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_TEXTSUBSTITUTE, StringComparison.InvariantCultureIgnoreCase)) Or
                   (String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_TEXTTRIM, StringComparison.InvariantCultureIgnoreCase))) Then
            ' The six text functions show two rows. Their first value label sits further right, at
            ' x 116 instead of the x 90 used by the date group.
            Me.lblOne.Visible = True
            Me.lblOneValue.Visible = True
            Me.lblTwo.Visible = True
            Me.lblTwoValue.Visible = True
            Me.lblOne.Text = FunctionDetails.SetFirstParameter()
            Me.lblOneValue.Text = FunctionDetails.FirstParameter
            Me.lblTwo.Text = FunctionDetails.SetSecondParameter()
            Me.lblTwoValue.Text = FunctionDetails.SecondParameter
            Me.lblOne.Location = New System.Drawing.Point(7, 40)
            Me.lblOneValue.Location = New System.Drawing.Point(116, 40)
            Me.lblTwo.Location = New System.Drawing.Point(7, 65)
            ' The second value label's x depends on which field-type text the caption contains,
            ' checked in order: multiple-line text gives 60, choice gives 72, anything else 62. A
            ' caption containing both texts gets 60 because the first test wins.
            If (Me.lblTwo.Text.Contains(AllList.Languages.English.MESSAGE_DOCKIT_SUPPORTED_FIELD_TYPES_MUTIPLE_TEXTLINE_FIELD)) Then
                lblTwoValue.Location = New System.Drawing.Point(60, 65)
            ElseIf (Me.lblTwo.Text.Contains(AllList.Languages.English.MESSAGE_DOCKIT_SUPPORTED_FIELD_TYPES_CHOICE_FIELD)) Then
                lblTwoValue.Location = New System.Drawing.Point(72, 65)
            Else
                lblTwoValue.Location = New System.Drawing.Point(62, 65)
            End If
        ElseIf String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_IF, StringComparison.InvariantCultureIgnoreCase) Then
            ' IF shows three rows spaced 20 pixels apart, at y 40, 60 and 80.
            Me.lblOne.Visible = True
            Me.lblOneValue.Visible = True
            Me.lblTwo.Visible = True
            Me.lblTwoValue.Visible = True
            Me.lblThree.Visible = True
            Me.lblThreeValue.Visible = True
            Me.lblOne.Text = FunctionDetails.SetFirstParameter()
            Me.lblOneValue.Text = FunctionDetails.FirstParameter
            Me.lblTwo.Text = FunctionDetails.SetSecondParameter()
            Me.lblTwoValue.Text = FunctionDetails.SecondParameter
            Me.lblThree.Text = FunctionDetails.SetThirdParameter()
            Me.lblThreeValue.Text = FunctionDetails.ThirdParameter
            Me.lblOne.Location = New System.Drawing.Point(7, 40)
            Me.lblOneValue.Location = New System.Drawing.Point(116, 40)
            Me.lblTwo.Location = New System.Drawing.Point(7, 60)
            Me.lblTwoValue.Location = New System.Drawing.Point(113, 60)
            Me.lblThree.Location = New System.Drawing.Point(7, 80)
            Me.lblThreeValue.Location = New System.Drawing.Point(93, 80)
        ElseIf String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_DATECAL, StringComparison.InvariantCultureIgnoreCase) Then
            ' DATECAL shows all four rows spaced 18 pixels apart, at y 30, 48, 66 and 84.
            Me.lblOne.Visible = True
            Me.lblOneValue.Visible = True
            Me.lblTwo.Visible = True
            Me.lblTwoValue.Visible = True
            Me.lblThree.Visible = True
            Me.lblThreeValue.Visible = True
            Me.lblFour.Visible = True
            Me.lblFourValue.Visible = True
            Me.lblOne.Text = FunctionDetails.SetFirstParameter()
            Me.lblOneValue.Text = FunctionDetails.FirstParameter
            Me.lblTwo.Text = FunctionDetails.SetSecondParameter()
            Me.lblTwoValue.Text = FunctionDetails.SecondParameter
            Me.lblThree.Text = FunctionDetails.SetThirdParameter()
            Me.lblThreeValue.Text = FunctionDetails.ThirdParameter
            Me.lblFour.Text = FunctionDetails.SetFourthParameter()
            Me.lblFourValue.Text = FunctionDetails.FourthParameter
            Me.lblOne.Location = New System.Drawing.Point(7, 30)
            Me.lblOneValue.Location = New System.Drawing.Point(116, 30)
            Me.lblTwo.Location = New System.Drawing.Point(7, 48)
            Me.lblTwoValue.Location = New System.Drawing.Point(82, 48)
            Me.lblThree.Location = New System.Drawing.Point(7, 66)
            Me.lblThreeValue.Location = New System.Drawing.Point(82, 66)
            Me.lblFour.Location = New System.Drawing.Point(7, 84)
            Me.lblFourValue.Location = New System.Drawing.Point(85, 84)
        End If
        ' The description is raised to y 3 for TEXTLEN, TEXTLEFT, IF and TEXTTRIM and placed at y
        ' 10 for every other function.
        If String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_TEXTLEN, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_TEXTLEFT, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_IF, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FunctionDetails.Name, Languages.English.FUNCTION_TEXTTRIM, StringComparison.InvariantCultureIgnoreCase) Then
            Me.lblDescription.Location = New System.Drawing.Point(7, 3)
        Else
            Me.lblDescription.Location = New System.Drawing.Point(7, 10)
        End If
        ' Description, example and result are set for every function, whether or not a layout
        ' branch above matched.
        Me.lblDescription.Text = FunctionDetails.Description
        Me.lblExample.Text = FunctionDetails.Example
        Me.lblResultValue.Text = FunctionDetails.Result
    End Sub

    ''' <summary>
    ''' Does nothing when no function is selected. Otherwise it loads the selected name into
    ''' FunctionDetails before LoadUIElement reads it; reversing the two calls would show the
    ''' previously loaded function.
    ''' </summary>
    Private Sub DetailsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailsButton.Click
        If Me.FunctionShower.SelectedItem IsNot Nothing Then
            FunctionDetails.LoadFormula(Me.FunctionShower.SelectedItem.ToString())
            LoadUIElement()
        End If
    End Sub
End Class
End Namespace

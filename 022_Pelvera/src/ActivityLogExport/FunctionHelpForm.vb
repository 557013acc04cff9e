' Lists the available formula names and, when asked, shows a help panel with the chosen formula's
' syntax, description, example, result and up to four parameter label/value pairs.
' FunctionHelpForm fills its list once on Load. When the Details button is clicked, it passes the
' selected name to FormulaCatalog.SelectFunction and then calls ShowSyntax, which reads the
' catalog back. FormulaCatalog keeps the current selection in Shared fields loaded from
' My.Resources, so SelectFunction must run before its properties and label functions are read, and
' every form instance sees the same selection. Labels are placed at hard-coded coordinates chosen
' for each group of formulas.
Namespace ActivityLogExport
''' <summary>
''' Help window whose panel content comes entirely from the Shared state of the nested
''' FormulaCatalog; the form itself keeps only the load counter.
''' </summary>
Public Class FunctionHelpForm
    ''' <summary>
    ''' Counts Load events so the list is filled on the first one only; a repeated Load would
    ''' otherwise append every name to FunctionShower a second time.
    ''' </summary>
    Private calledcount As Integer = 0

    Sub New(ByVal formulaname As String)
        InitializeComponent()
        ' Only the catalog state is set here and nothing is shown yet: the Load handler hides the
        ' help panel, and only a Details click calls ShowSyntax.
        FormulaCatalog.SelectFunction(formulaname)
    End Sub

    ''' <summary>
    ''' Makes no catalog selection, so FormulaCatalog keeps whatever an earlier SelectFunction call
    ''' left in its Shared fields.
    ''' </summary>
    Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs on the form's Load event despite its name. On the first call it fills FunctionShower
    ''' with all fourteen catalog names and hides the help panel until a formula is chosen.
    ''' </summary>
    Private Sub HelpClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        calledcount += 1
        If calledcount = 1 Then
            ' Sorts with the default string comparer on the resource values, so the list follows
            ' the displayed names alphabetically rather than their order in _allFormulaNames.
            Dim selectedformulas As IEnumerable(Of String) = From formula As String In FormulaCatalog._allFormulaNames Order By formula Select formula
            FunctionShower.Items.AddRange(selectedformulas.ToArray())
            ShowSyntaxHelp(False)
        End If
    End Sub

    ''' <summary>
    ''' The argument is an Object converted by CBool; the callers here pass only True or False.
    ''' </summary>
    Private Sub ShowSyntaxHelp(ByVal show As Object)
        HelpPanel.Visible = CBool(show)
    End Sub

    ''' <summary>
    ''' Hides all four label/value pairs. ShowSyntax calls this first so that pairs left visible by
    ''' an earlier formula with more parameters disappear, e.g. switching from substitute (four
    ''' pairs) to sum (one pair).
    ''' </summary>
    Private Sub SetVisibleSyntaxFalse()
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
    ''' Fills the help panel from the current FormulaCatalog selection, so SelectFunction must have
    ''' run before it. Each branch makes visible only as many pairs as its formula group uses and
    ''' moves them to fixed points. A name matching no branch leaves all pairs hidden, but the
    ''' syntax, description, example and result labels are still written.
    ''' </summary>
    Private Sub ShowSyntax()
        ShowSyntaxHelp(True)
        SetVisibleSyntaxFalse()
        lblFormula.Text = FormulaCatalog.Syntax
        ' One-pair group: sum, sumsq and product. The first label is placed at (7, 48), lower than
        ' in the multi-pair groups.
        If String.Equals(FormulaCatalog.Name, My.Resources.sum, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.sumsq, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.product, StringComparison.InvariantCultureIgnoreCase) Then
            lblOne.Visible = True
            lblOneValue.Visible = True
            lblOne.Text = FormulaCatalog.GetFirstParameterLabel()
            lblOneValue.Text = FormulaCatalog.FirstParameter
            lblOne.Location = New System.Drawing.Point(7, 48)
            ' The value's X offset is picked from the label text: 77 when the label contains the
            ' twopointsparameter resource, otherwise 90.
            If lblOne.Text.Contains(My.Resources.twopointsparameter) Then
                lblOneValue.Location = New System.Drawing.Point(77, 48)
            Else
                lblOneValue.Location = New System.Drawing.Point(90, 48)
            End If
        ElseIf String.Equals(FormulaCatalog.Name, My.Resources.average, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.averagea, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.count, StringComparison.InvariantCultureIgnoreCase) Then
            lblOne.Visible = True
            lblOneValue.Visible = True
            lblTwo.Visible = True
            lblTwoValue.Visible = True
            lblOne.Text = FormulaCatalog.GetFirstParameterLabel()
            lblOneValue.Text = FormulaCatalog.FirstParameter
            lblTwo.Text = FormulaCatalog.GetSecondParameterLabel()
            lblTwoValue.Text = FormulaCatalog.SecondParameter
            lblOne.Location = New System.Drawing.Point(7, 40)
            lblOneValue.Location = New System.Drawing.Point(90, 40)
            lblTwo.Location = New System.Drawing.Point(7, 65)
            lblTwoValue.Location = New System.Drawing.Point(70, 65)
        ElseIf String.Equals(FormulaCatalog.Name, My.Resources.dcount, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.dget, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.dmax, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.dmin, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.stdev, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.var, StringComparison.InvariantCultureIgnoreCase) Then
            lblOne.Visible = True
            lblOneValue.Visible = True
            lblTwo.Visible = True
            lblTwoValue.Visible = True
            lblOne.Text = FormulaCatalog.GetFirstParameterLabel()
            lblOneValue.Text = FormulaCatalog.FirstParameter
            lblTwo.Text = FormulaCatalog.GetSecondParameterLabel()
            lblTwoValue.Text = FormulaCatalog.SecondParameter
            lblOne.Location = New System.Drawing.Point(7, 40)
            lblOneValue.Location = New System.Drawing.Point(116, 40)
            lblTwo.Location = New System.Drawing.Point(7, 65)
            ' The second value's X is chosen from the second label text: 60 if it contains the
            ' fourpoints resource, else 72 if it contains fivepoint, else 62. The fourpoints test
            ' wins when both match.
            If lblTwo.Text.Contains(My.Resources.fourpoints) Then
                lblTwoValue.Location = New System.Drawing.Point(60, 65)
            ElseIf lblTwo.Text.Contains(My.Resources.fivepoint) Then
                lblTwoValue.Location = New System.Drawing.Point(72, 65)
            Else
                lblTwoValue.Location = New System.Drawing.Point(62, 65)
            End If
        ElseIf String.Equals(FormulaCatalog.Name, My.Resources.mid, StringComparison.InvariantCultureIgnoreCase) Then
            lblOne.Visible = True
            lblOneValue.Visible = True
            lblTwo.Visible = True
            lblTwoValue.Visible = True
            lblThree.Visible = True
            lblThreeValue.Visible = True
            lblOne.Text = FormulaCatalog.GetFirstParameterLabel()
            lblOneValue.Text = FormulaCatalog.FirstParameter
            lblTwo.Text = FormulaCatalog.GetSecondParameterLabel()
            lblTwoValue.Text = FormulaCatalog.SecondParameter
            lblThree.Text = FormulaCatalog.GetThirdParameterLabel()
            lblThreeValue.Text = FormulaCatalog.ThirdParameter
            lblOne.Location = New System.Drawing.Point(7, 40)
            lblOneValue.Location = New System.Drawing.Point(116, 40)
            lblTwo.Location = New System.Drawing.Point(7, 60)
            lblTwoValue.Location = New System.Drawing.Point(113, 60)
            lblThree.Location = New System.Drawing.Point(7, 80)
            lblThreeValue.Location = New System.Drawing.Point(93, 80)
        ElseIf String.Equals(FormulaCatalog.Name, My.Resources.substitute, StringComparison.InvariantCultureIgnoreCase) Then
            lblOne.Visible = True
            lblOneValue.Visible = True
            lblTwo.Visible = True
            lblTwoValue.Visible = True
            lblThree.Visible = True
            lblThreeValue.Visible = True
            lblFour.Visible = True
            lblFourValue.Visible = True
            lblOne.Text = FormulaCatalog.GetFirstParameterLabel()
            lblOneValue.Text = FormulaCatalog.FirstParameter
            lblTwo.Text = FormulaCatalog.GetSecondParameterLabel()
            lblTwoValue.Text = FormulaCatalog.SecondParameter
            lblThree.Text = FormulaCatalog.GetThirdParameterLabel()
            lblThreeValue.Text = FormulaCatalog.ThirdParameter
            lblFour.Text = FormulaCatalog.GetFourthParameterLabel()
            lblFourValue.Text = FormulaCatalog.FourthParameter
            lblOne.Location = New System.Drawing.Point(7, 30)
            lblOneValue.Location = New System.Drawing.Point(116, 30)
            lblTwo.Location = New System.Drawing.Point(7, 48)
            lblTwoValue.Location = New System.Drawing.Point(82, 48)
            lblThree.Location = New System.Drawing.Point(7, 66)
            lblThreeValue.Location = New System.Drawing.Point(82, 66)
            lblFour.Location = New System.Drawing.Point(7, 84)
            lblFourValue.Location = New System.Drawing.Point(85, 84)
        End If
        ' This check is separate from the branches above and runs for every name. The description
        ' moves up to Y 3 for dcount, dget, mid and var and stays at Y 10 for all others,
        ' including names that matched no branch.
        If String.Equals(FormulaCatalog.Name, My.Resources.dcount, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.dget, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.mid, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FormulaCatalog.Name, My.Resources.var, StringComparison.InvariantCultureIgnoreCase) Then
            lblDescription.Location = New System.Drawing.Point(7, 3)
        Else
            lblDescription.Location = New System.Drawing.Point(7, 10)
        End If
        ' These four labels are written for every name. After a name that SelectFunction did not
        ' recognise, they still hold the previous selection's text.
        lblDescription.Text = FormulaCatalog.Description
        lblExample.Text = FormulaCatalog.Example
        lblResultValue.Text = FormulaCatalog.Result
    End Sub

    ''' <summary>
    ''' Details button handler. With no list selection it does nothing. Otherwise it stores the
    ''' selected name in the catalog before redrawing, an order ShowSyntax depends on because it
    ''' only reads the catalog.
    ''' </summary>
    Private Sub ShowClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsButton.Click
        If FunctionShower.SelectedItem IsNot Nothing Then
            FormulaCatalog.SelectFunction(FunctionShower.SelectedItem.ToString())
            ShowSyntax()
        End If
    End Sub

    ''' <summary>
    ''' Holds one current formula selection for the whole process in Shared fields. SelectFunction
    ''' writes them, and the read-only properties and the Get...ParameterLabel functions read them;
    ''' nothing here is per instance.
    ''' </summary>
    Public NotInheritable Class FormulaCatalog
        ''' <summary>
        ''' Has no initializer, so Name returns Nothing until the first SelectFunction call, and the
        ''' String.Equals checks against it then match nothing.
        ''' </summary>
        Private Shared formulatitle As String
        ''' <summary>
        ''' The other fields start as String.Empty, so reading a property before any selection gives
        ''' empty text rather than Nothing.
        ''' </summary>
        Private Shared formulasyntax As String = String.Empty
        Private Shared formuladescription As String = String.Empty
        Private Shared formulaexample As String = String.Empty
        Private Shared firstparametervalue As String = String.Empty
        Private Shared secondparametervalue As String = String.Empty
        Private Shared thirdparametervalue As String = String.Empty
        Private Shared fourthparametervalue As String = String.Empty
        Private Shared formularesult As String = String.Empty

        ''' <summary>
        ''' Names whose first parameter label is showmultiplevalues: averagea, sum, count, product
        ''' and average. sumsq is not in this array and has its own check in GetFirstParameterLabel.
        ''' </summary>
        Private Shared sumproductandsumsq As String() = New String() {My.Resources.averagea, My.Resources.sum, My.Resources.count, My.Resources.product, My.Resources.average}
        ''' <summary>
        ''' The fourteen names the form lists. It is Friend so the form's Load handler can read it.
        ''' Each name here has a matching branch in SelectFunction.
        ''' </summary>
        Friend Shared _allFormulaNames As String() = New String() {My.Resources.averagea, My.Resources.average, My.Resources.dget, My.Resources.dcount, My.Resources.dmax, My.Resources.dmin, My.Resources.count, My.Resources.sum, My.Resources.product, My.Resources.stdev, My.Resources.var, My.Resources.mid, My.Resources.substitute, My.Resources.sumsq}

        ''' <summary>
        ''' Returns the string last passed to SelectFunction exactly as given, not converted to the
        ''' casing of the matching resource.
        ''' </summary>
        Public Shared ReadOnly Property Name() As String
            Get
                Return formulatitle
            End Get
        End Property
        Public Shared ReadOnly Property Description() As String
            Get
                Return formuladescription
            End Get
        End Property
        Public Shared ReadOnly Property Syntax() As String
            Get
                Return formulasyntax
            End Get
        End Property
        Public Shared ReadOnly Property Example() As String
            Get
                Return formulaexample
            End Get
        End Property
        Public Shared ReadOnly Property Result() As String
            Get
                Return formularesult
            End Get
        End Property
        Public Shared ReadOnly Property FirstParameter() As String
            Get
                Return firstparametervalue
            End Get
        End Property
        Public Shared ReadOnly Property SecondParameter() As String
            Get
                Return secondparametervalue
            End Get
        End Property
        Public Shared ReadOnly Property ThirdParameter() As String
            Get
                Return thirdparametervalue
            End Get
        End Property
        Public Shared ReadOnly Property FourthParameter() As String
            Get
                Return fourthparametervalue
            End Get
        End Property

        ''' <summary>
        ''' Builds the first parameter label with a leading Chr(149) character. For example, dmax is
        ''' neither in sumproductandsumsq nor equal to sumsq, so it falls through to showvalues.
        ''' </summary>
        Public Shared Function GetFirstParameterLabel() As String
            ' Contains here is the LINQ overload that takes a comparer, so membership is tested
            ' case-insensitively with invariant-culture rules.
            If sumproductandsumsq.Contains(formulatitle, StringComparer.InvariantCultureIgnoreCase) Then
                Return Chr(149) + My.Resources.showmultiplevalues
            ElseIf String.Equals(formulatitle, My.Resources.sumsq) Then
                Return Chr(149) + My.Resources.showvaluesonly
            Else
                Return Chr(149) + My.Resources.showvalues
            End If
        End Function

        ''' <summary>
        ''' Maps each multi-pair formula to its second label, again prefixed by Chr(149).
        ''' </summary>
        Public Shared Function GetSecondParameterLabel() As String
            If String.Equals(My.Resources.dcount, formulatitle, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(My.Resources.dget, formulatitle, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(My.Resources.dmax, formulatitle, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(My.Resources.dmin, formulatitle, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) + My.Resources.fortext
            ElseIf String.Equals(My.Resources.average, formulatitle, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(My.Resources.averagea, formulatitle, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(My.Resources.count, formulatitle, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) + My.Resources.showmultiplecells
            ElseIf String.Equals(My.Resources.stdev, formulatitle, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) + My.Resources.stdevsecondlabel
            ElseIf String.Equals(My.Resources.var, formulatitle, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) + My.Resources.varsecondlabel
            ElseIf String.Equals(My.Resources.mid, formulatitle, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) + My.Resources.shownumberwithcount
            ElseIf String.Equals(My.Resources.substitute, formulatitle, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) + My.Resources.stringtosearchfor
            Else
                ' Reached for sum, product and sumsq. ShowSyntax never asks these for a second
                ' label, because their branch shows only one pair.
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Only mid and substitute have a third label, matching the two ShowSyntax branches that
        ''' show a third pair.
        ''' </summary>
        Public Shared Function GetThirdParameterLabel() As String
            If String.Equals(My.Resources.substitute, formulatitle, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) + My.Resources.replacewith
            ElseIf String.Equals(My.Resources.mid, formulatitle, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) + My.Resources.substringlength
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Only substitute has a fourth label; every other name gets Nothing, and ShowSyntax
        ''' requests it only in the substitute branch.
        ''' </summary>
        Public Shared Function GetFourthParameterLabel() As String
            If String.Equals(My.Resources.substitute, formulatitle, StringComparison.InvariantCultureIgnoreCase) Then
                Return Chr(149) + My.Resources.[optional]
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Loads all display text for formulaname from My.Resources into the Shared fields,
        ''' matching names case-insensitively. The first two parameter values are reset to defaults
        ''' on every call, and some branches then replace the second one. The third and fourth
        ''' values are set only by mid and substitute and are never reset. A name matching no branch
        ''' changes only the title and the first two values.
        ''' </summary>
        Public Shared Sub SelectFunction(ByVal formulaname As String)
            formulatitle = formulaname
            ' These defaults are kept unchanged by dcount, dget, dmax, dmin, sum, product and
            ' sumsq. For example, selecting sum after average puts the second value back to
            ' cellcount, although sum displays only the first pair.
            firstparametervalue = My.Resources.rangetocount
            secondparametervalue = My.Resources.cellcount
            If String.Equals(formulatitle, My.Resources.dcount, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.dcountsyntax
                formuladescription = My.Resources.dcountdescription
                formulaexample = My.Resources.dcountexample
                formularesult = My.Resources.dcountresult
            ElseIf String.Equals(formulatitle, My.Resources.dget, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.dgetsyntax
                formuladescription = My.Resources.dgetdescription
                formulaexample = My.Resources.dgetexample
                formularesult = My.Resources.dgetresult
            ElseIf String.Equals(formulatitle, My.Resources.dmax, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.dmaxsyntax
                formuladescription = My.Resources.dmaxdescription
                formulaexample = My.Resources.dmaxexample
                formularesult = My.Resources.dmaxresult
            ElseIf String.Equals(formulatitle, My.Resources.dmin, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.dminsyntax
                formuladescription = My.Resources.dmindescription
                formulaexample = My.Resources.dminexample
                formularesult = My.Resources.dminresult
            ElseIf String.Equals(formulatitle, My.Resources.sum, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.sumsyntax
                formuladescription = My.Resources.sumdescription
                formulaexample = My.Resources.sumexample
                formularesult = My.Resources.sumresult
            ElseIf String.Equals(formulatitle, My.Resources.average, StringComparison.InvariantCultureIgnoreCase) Then
                ' average is one of six branches (with count, averagea, mid, stdev and var) that
                ' replace the default second value set above.
                formulasyntax = My.Resources.averagesyntax1
                secondparametervalue = My.Resources.averagesecondparameter
                formuladescription = My.Resources.averagedescription
                formulaexample = My.Resources.averageexample
                formularesult = My.Resources.averageresult
            ElseIf String.Equals(formulatitle, My.Resources.count, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.countsyntax
                secondparametervalue = My.Resources.countsecondparameter
                formuladescription = My.Resources.countdescription
                formulaexample = My.Resources.countexample
                formularesult = My.Resources.countanswer
            ElseIf String.Equals(formulatitle, My.Resources.averagea, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.averageasyntax
                secondparametervalue = My.Resources.averageasecondparameter
                formuladescription = My.Resources.averageadescription
                formulaexample = My.Resources.averageaexample
                formularesult = My.Resources.averageaanswer
            ElseIf String.Equals(formulatitle, My.Resources.product, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.productsyntax
                formuladescription = My.Resources.productdescription
                formulaexample = My.Resources.productexample
                formularesult = My.Resources.productresult
            ElseIf String.Equals(formulatitle, My.Resources.mid, StringComparison.InvariantCultureIgnoreCase) Then
                ' mid sets both a second and a third value. Its third value stays in the Shared
                ' field after later selections, but ShowSyntax displays a third pair only for mid
                ' and substitute, and both of them overwrite it first.
                formulasyntax = My.Resources.midsyntax
                secondparametervalue = My.Resources.midsecondparameter
                thirdparametervalue = My.Resources.midthirdparameter
                formuladescription = My.Resources.middescription
                formulaexample = My.Resources.midexample
                formularesult = My.Resources.midresult
            ElseIf String.Equals(formulatitle, My.Resources.stdev, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.stdevsyntax
                secondparametervalue = My.Resources.stdevsecondparameter
                formuladescription = My.Resources.stdevdescription
                formulaexample = My.Resources.stdevexample
                formularesult = My.Resources.stdevresult
            ElseIf String.Equals(formulatitle, My.Resources.var, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.varsyntax
                secondparametervalue = My.Resources.varsecondparameter
                formuladescription = My.Resources.vardescription
                formulaexample = My.Resources.varexample
                formularesult = My.Resources.varresult
            ElseIf String.Equals(formulatitle, My.Resources.sumsq, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.sumsqsyntax
                formuladescription = My.Resources.sumsqdescription
                formulaexample = My.Resources.sumsqexample
                formularesult = My.Resources.sumsqresult
            ElseIf String.Equals(formulatitle, My.Resources.substitute, StringComparison.InvariantCultureIgnoreCase) Then
                formulasyntax = My.Resources.substitutesyntax
                secondparametervalue = My.Resources.stringtoreplace
                thirdparametervalue = My.Resources.pricetoreplace
                fourthparametervalue = My.Resources.pricetoreplace
                formuladescription = My.Resources.substitutedescription
                formulaexample = My.Resources.substituteexample
                formularesult = My.Resources.substituteresult
            End If
        End Sub

    End Class

End Class
End Namespace

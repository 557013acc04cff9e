''' <summary>
''' The licence activation's string table. Each member returns its own name (placeholder, see BUILD.md).
''' </summary>
Friend NotInheritable Class g
    Private Sub New()
    End Sub

    Friend Shared ReadOnly Property Calculating_() As String
        Get
            Return NameOf(Calculating_)
        End Get
    End Property
    Friend Shared ReadOnly Property DashChar() As String
        Get
            Return NameOf(DashChar)
        End Get
    End Property
    Friend Shared ReadOnly Property Eigth_() As String
        Get
            Return NameOf(Eigth_)
        End Get
    End Property
    Friend Shared ReadOnly Property ErrorConfig_() As String
        Get
            Return NameOf(ErrorConfig_)
        End Get
    End Property
    Friend Shared ReadOnly Property ErrorState() As String
        Get
            Return NameOf(ErrorState)
        End Get
    End Property
    Friend Shared ReadOnly Property ErrorTitle_() As String
        Get
            Return NameOf(ErrorTitle_)
        End Get
    End Property
    Friend Shared ReadOnly Property EvalCode() As String
        Get
            Return NameOf(EvalCode)
        End Get
    End Property
    Friend Shared ReadOnly Property EvalMore() As String
        Get
            Return NameOf(EvalMore)
        End Get
    End Property
    Friend Shared ReadOnly Property EvalMoreCode() As String
        Get
            Return NameOf(EvalMoreCode)
        End Get
    End Property
    Friend Shared ReadOnly Property Five_() As String
        Get
            Return NameOf(Five_)
        End Get
    End Property
    Friend Shared ReadOnly Property Four_() As String
        Get
            Return NameOf(Four_)
        End Get
    End Property
    Friend Shared ReadOnly Property FullCode() As String
        Get
            Return NameOf(FullCode)
        End Get
    End Property
    Friend Shared ReadOnly Property Guion() As String
        Get
            Return NameOf(Guion)
        End Get
    End Property
    Friend Shared ReadOnly Property IniEval() As String
        Get
            Return NameOf(IniEval)
        End Get
    End Property
    Friend Shared ReadOnly Property IniEvalMore() As String
        Get
            Return NameOf(IniEvalMore)
        End Get
    End Property
    Friend Shared ReadOnly Property IniFull() As String
        Get
            Return NameOf(IniFull)
        End Get
    End Property
    Friend Shared ReadOnly Property InvalidPasswordTitle_() As String
        Get
            Return NameOf(InvalidPasswordTitle_)
        End Get
    End Property
    Friend Shared ReadOnly Property InvalidPassword_() As String
        Get
            Return NameOf(InvalidPassword_)
        End Get
    End Property
    Friend Shared ReadOnly Property Key10A() As String
        Get
            Return NameOf(Key10A)
        End Get
    End Property
    Friend Shared ReadOnly Property Key10B() As String
        Get
            Return NameOf(Key10B)
        End Get
    End Property
    Friend Shared ReadOnly Property Key1B() As String
        Get
            Return NameOf(Key1B)
        End Get
    End Property
    Friend Shared ReadOnly Property Key1C() As String
        Get
            Return NameOf(Key1C)
        End Get
    End Property
    Friend Shared ReadOnly Property Key2B() As String
        Get
            Return NameOf(Key2B)
        End Get
    End Property
    Friend Shared ReadOnly Property Key3C() As String
        Get
            Return NameOf(Key3C)
        End Get
    End Property
    Friend Shared ReadOnly Property Key4B() As String
        Get
            Return NameOf(Key4B)
        End Get
    End Property
    Friend Shared ReadOnly Property Key4C() As String
        Get
            Return NameOf(Key4C)
        End Get
    End Property
    Friend Shared ReadOnly Property Key5B() As String
        Get
            Return NameOf(Key5B)
        End Get
    End Property
    Friend Shared ReadOnly Property Key6B() As String
        Get
            Return NameOf(Key6B)
        End Get
    End Property
    Friend Shared ReadOnly Property Key6C() As String
        Get
            Return NameOf(Key6C)
        End Get
    End Property
    Friend Shared ReadOnly Property Key7B() As String
        Get
            Return NameOf(Key7B)
        End Get
    End Property
    Friend Shared ReadOnly Property Key8A() As String
        Get
            Return NameOf(Key8A)
        End Get
    End Property
    Friend Shared ReadOnly Property Key8B() As String
        Get
            Return NameOf(Key8B)
        End Get
    End Property
    Friend Shared ReadOnly Property Key9A() As String
        Get
            Return NameOf(Key9A)
        End Get
    End Property
    Friend Shared ReadOnly Property Key9B() As String
        Get
            Return NameOf(Key9B)
        End Get
    End Property
    Friend Shared ReadOnly Property Loading_() As String
        Get
            Return NameOf(Loading_)
        End Get
    End Property
    Friend Shared ReadOnly Property MachineKey() As String
        Get
            Return NameOf(MachineKey)
        End Get
    End Property
    Friend Shared ReadOnly Property MainMore() As String
        Get
            Return NameOf(MainMore)
        End Get
    End Property
    Friend Shared ReadOnly Property Nine_() As String
        Get
            Return NameOf(Nine_)
        End Get
    End Property
    Friend Shared ReadOnly Property OneLower_() As String
        Get
            Return NameOf(OneLower_)
        End Get
    End Property
    Friend Shared ReadOnly Property PathSeparator() As String
        Get
            Return NameOf(PathSeparator)
        End Get
    End Property
    Friend Shared ReadOnly Property ReadKey() As String
        Get
            Return NameOf(ReadKey)
        End Get
    End Property
    Friend Shared ReadOnly Property Seven_() As String
        Get
            Return NameOf(Seven_)
        End Get
    End Property
    Friend Shared ReadOnly Property Six_() As String
        Get
            Return NameOf(Six_)
        End Get
    End Property
    Friend Shared ReadOnly Property ThreeLower_() As String
        Get
            Return NameOf(ThreeLower_)
        End Get
    End Property
    Friend Shared ReadOnly Property TwoLower_() As String
        Get
            Return NameOf(TwoLower_)
        End Get
    End Property
    Friend Shared ReadOnly Property Value1() As String
        Get
            Return NameOf(Value1)
        End Get
    End Property
    Friend Shared ReadOnly Property Value10() As String
        Get
            Return NameOf(Value10)
        End Get
    End Property
    Friend Shared ReadOnly Property Value2() As String
        Get
            Return NameOf(Value2)
        End Get
    End Property
    Friend Shared ReadOnly Property Value3() As String
        Get
            Return NameOf(Value3)
        End Get
    End Property
    Friend Shared ReadOnly Property Value4() As String
        Get
            Return NameOf(Value4)
        End Get
    End Property
    Friend Shared ReadOnly Property Value5() As String
        Get
            Return NameOf(Value5)
        End Get
    End Property
    Friend Shared ReadOnly Property Value6() As String
        Get
            Return NameOf(Value6)
        End Get
    End Property
    Friend Shared ReadOnly Property Value7() As String
        Get
            Return NameOf(Value7)
        End Get
    End Property
    Friend Shared ReadOnly Property Value8() As String
        Get
            Return NameOf(Value8)
        End Get
    End Property
    Friend Shared ReadOnly Property Value9() As String
        Get
            Return NameOf(Value9)
        End Get
    End Property
    Friend Shared ReadOnly Property WriteKey() As String
        Get
            Return NameOf(WriteKey)
        End Get
    End Property
    Friend Shared ReadOnly Property Zero_() As String
        Get
            Return NameOf(Zero_)
        End Get
    End Property
    Friend Shared ReadOnly Property cComputerName() As String
        Get
            Return NameOf(cComputerName)
        End Get
    End Property
End Class

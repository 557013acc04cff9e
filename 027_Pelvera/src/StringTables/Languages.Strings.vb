' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace Pelvera.Dockit.UIManagement
Partial Public NotInheritable Class Languages
    Public NotInheritable Class Strings
        Public Shared Function [FUNCTION_DETAILS_STARTDATE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_STARTDATE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_VALUE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_VALUE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEADD](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEADD])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEADD_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEADD_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEADD_EXAMPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEADD_EXAMPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEADD_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEADD_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEADD_VALUE_OUTERNAL_OPERATION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEADD_VALUE_OUTERNAL_OPERATION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEADD_VALUE_OUTERNAL_PROPERTY](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEADD_VALUE_OUTERNAL_PROPERTY])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATECAL](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATECAL])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATECAL_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATECAL_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATECAL_EXAMPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATECAL_EXAMPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATECAL_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATECAL_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEDIFF](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEDIFF])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEDIFFTOUNIT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEDIFFTOUNIT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEDIFFTOUNIT_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEDIFFTOUNIT_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEDIFFTOUNIT_EXMAPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEDIFFTOUNIT_EXMAPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEDIFFTOUNIT_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEDIFFTOUNIT_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEDIFF_Description](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEDIFF_Description])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEDIFF_EXAMPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEDIFF_EXAMPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DATEDIFF_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DATEDIFF_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DAY](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DAY])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DAY_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DAY_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DAY_EXMAPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DAY_EXMAPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_DAY_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_DAY_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_IF](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_IF])
        End Function
        Public Shared Function [FUNCTION_DETAILS_IF_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_IF_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_IF_EXAMPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_IF_EXAMPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_IF_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_IF_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_NUMBEROFCHARACTERS](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_NUMBEROFCHARACTERS])
        End Function
        Public Shared Function [FUNCTION_DETAILS_OPERATION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_OPERATION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_REMOVETEXT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_REMOVETEXT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_SUBSTITUTETEXT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_SUBSTITUTETEXT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTLEFT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTLEFT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTLEFT_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTLEFT_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTLEFT_EXAMPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTLEFT_EXAMPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTLEFT_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTLEFT_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTLEN](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTLEN])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTLEN_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTLEN_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTLEN_EXAMPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTLEN_EXAMPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTLEN_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTLEN_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTREMOVETEXT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTREMOVETEXT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTREMOVETEXT_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTREMOVETEXT_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTREMOVETEXT_EXAMPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTREMOVETEXT_EXAMPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTREMOVETEXT_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTREMOVETEXT_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTREPLACETEXT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTREPLACETEXT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTREPLACETEXT_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTREPLACETEXT_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTREPLACETEXT_EXAMPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTREPLACETEXT_EXAMPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTREPLACETEXT_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTREPLACETEXT_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTRIGHT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTRIGHT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTRIGHT_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTRIGHT_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTRIGHT_EXAMPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTRIGHT_EXAMPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTRIGHT_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTRIGHT_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTSUBSTITUTE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTSUBSTITUTE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTSUBSTITUTE_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTSUBSTITUTE_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTSUBSTITUTE_EXAMPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTSUBSTITUTE_EXAMPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTSUBSTITUTE_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTSUBSTITUTE_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTTRIM](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTTRIM])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTTRIM_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTTRIM_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTTRIM_EXAMPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTTRIM_EXAMPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TEXTTRIM_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TEXTTRIM_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TODATE_OR_NOW](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TODATE_OR_NOW])
        End Function
        Public Shared Function [FUNCTION_DETAILS_TRUE_PART](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_TRUE_PART])
        End Function
        Public Shared Function [FUNCTION_DETAILS_WEEKDAY](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_WEEKDAY])
        End Function
        Public Shared Function [FUNCTION_DETAILS_WEEKDAY_DESCRIPTION](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_WEEKDAY_DESCRIPTION])
        End Function
        Public Shared Function [FUNCTION_DETAILS_WEEKDAY_EXMAPLE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_WEEKDAY_EXMAPLE])
        End Function
        Public Shared Function [FUNCTION_DETAILS_WEEKDAY_RESULT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_WEEKDAY_RESULT])
        End Function
        Public Shared Function [FUNCTION_DETAILS_XML_OR_EXP_INTERVAL](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DETAILS_XML_OR_EXP_INTERVAL])
        End Function
    End Class
End Class
End Namespace

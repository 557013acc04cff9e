' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace Pelvera.Dockit.UIManagement
Partial Public NotInheritable Class Languages
    Public NotInheritable Class English
        Public Shared Function [FUNCTION_DATATYPE_DATE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DATATYPE_DATE])
        End Function
        Public Shared Function [FUNCTION_DATATYPE_DATE_OR_NOW](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DATATYPE_DATE_OR_NOW])
        End Function
        Public Shared Function [FUNCTION_DATATYPE_STRING](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DATATYPE_STRING])
        End Function
        Public Shared Function [FUNCTION_DATEADD](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DATEADD])
        End Function
        Public Shared Function [FUNCTION_DATECAL](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DATECAL])
        End Function
        Public Shared Function [FUNCTION_DATEDIFF](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DATEDIFF])
        End Function
        Public Shared Function [FUNCTION_DATEDIFFTOUNIT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DATEDIFFTOUNIT])
        End Function
        Public Shared Function [FUNCTION_DATEFORMAT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DATEFORMAT])
        End Function
        Public Shared Function [FUNCTION_DAY](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_DAY])
        End Function
        Public Shared Function [FUNCTION_IF](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_IF])
        End Function
        Public Shared Function [FUNCTION_TEXTLEFT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_TEXTLEFT])
        End Function
        Public Shared Function [FUNCTION_TEXTLEN](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_TEXTLEN])
        End Function
        Public Shared Function [FUNCTION_TEXTREMOVE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_TEXTREMOVE])
        End Function
        Public Shared Function [FUNCTION_TEXTREPACE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_TEXTREPACE])
        End Function
        Public Shared Function [FUNCTION_TEXTRIGHT](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_TEXTRIGHT])
        End Function
        Public Shared Function [FUNCTION_TEXTSUBSTITUTE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_TEXTSUBSTITUTE])
        End Function
        Public Shared Function [FUNCTION_TEXTTRIM](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_TEXTTRIM])
        End Function
        Public Shared Function [FUNCTION_VALUE](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_VALUE])
        End Function
        Public Shared Function [FUNCTION_WEEKDAY](ParamArray args As Object()) As String
            Return NameOf([FUNCTION_WEEKDAY])
        End Function
        Public Shared Function [FUNCUTION_DATATYPE](ParamArray args As Object()) As String
            Return NameOf([FUNCUTION_DATATYPE])
        End Function
        Public Shared Function [FUNCUTION_DATATYPE_CONDITION](ParamArray args As Object()) As String
            Return NameOf([FUNCUTION_DATATYPE_CONDITION])
        End Function
        Public Shared Function [FUNCUTION_DATATYPE_STRING_ARRAY](ParamArray args As Object()) As String
            Return NameOf([FUNCUTION_DATATYPE_STRING_ARRAY])
        End Function
        Public Shared Function [FUNCUTION_DATATYPE_SUBSTITUTE](ParamArray args As Object()) As String
            Return NameOf([FUNCUTION_DATATYPE_SUBSTITUTE])
        End Function
        Public Shared Function [FUNCUTION_DATATYPE_TRIM](ParamArray args As Object()) As String
            Return NameOf([FUNCUTION_DATATYPE_TRIM])
        End Function
        Public Shared Function [FUNCUTION_DATATYPE_TRUE_PART](ParamArray args As Object()) As String
            Return NameOf([FUNCUTION_DATATYPE_TRUE_PART])
        End Function
        Public Shared Function [FUNCUTION_DATATYPE_VALUE](ParamArray args As Object()) As String
            Return NameOf([FUNCUTION_DATATYPE_VALUE])
        End Function
    End Class
End Class
End Namespace

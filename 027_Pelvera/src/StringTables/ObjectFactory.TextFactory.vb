' String table ObjectFactory.TextFactory (LoadFromDCDialog and its designer read it): the first commit holds neither the
' table nor its text. Per BUILD.md each member returns its own name (placeholder).
Namespace ObjectFactory
    Public NotInheritable Class TextFactory
        Private Sub New()
        End Sub
        Public Shared Function [txt_020](ParamArray args As Object()) As String
            Return NameOf([txt_020])
        End Function
        Public Shared Function [txt_030](ParamArray args As Object()) As String
            Return NameOf([txt_030])
        End Function
        Public Shared Function [txt_036](ParamArray args As Object()) As String
            Return NameOf([txt_036])
        End Function
        Public Shared Function [txt_037](ParamArray args As Object()) As String
            Return NameOf([txt_037])
        End Function
        Public Shared Function [txt_038](ParamArray args As Object()) As String
            Return NameOf([txt_038])
        End Function
        Public Shared Function [txt_093](ParamArray args As Object()) As String
            Return NameOf([txt_093])
        End Function
        Public Shared Function [txt_113](ParamArray args As Object()) As String
            Return NameOf([txt_113])
        End Function
        Public Shared Function [txt_166](ParamArray args As Object()) As String
            Return NameOf([txt_166])
        End Function
        Public Shared Function [txt_179](ParamArray args As Object()) As String
            Return NameOf([txt_179])
        End Function
        Public Shared Function [txt_220](ParamArray args As Object()) As String
            Return NameOf([txt_220])
        End Function
        Public Shared Function [txt_235](ParamArray args As Object()) As String
            Return NameOf([txt_235])
        End Function
        Public Shared Function [txt_303](ParamArray args As Object()) As String
            Return NameOf([txt_303])
        End Function
        Public Shared Function [txt_306](ParamArray args As Object()) As String
            Return NameOf([txt_306])
        End Function
        Public Shared Function [txt_307](ParamArray args As Object()) As String
            Return NameOf([txt_307])
        End Function
        Public Shared Function [txt_320](ParamArray args As Object()) As String
            Return NameOf([txt_320])
        End Function
        Public Shared Function [txt_331](ParamArray args As Object()) As String
            Return NameOf([txt_331])
        End Function
        Public Shared Function [txt_339](ParamArray args As Object()) As String
            Return NameOf([txt_339])
        End Function
        Public Shared Function [txt_340](ParamArray args As Object()) As String
            Return NameOf([txt_340])
        End Function
        Public Shared Function [txt_341](ParamArray args As Object()) As String
            Return NameOf([txt_341])
        End Function
        Public Shared Function [txt_348](ParamArray args As Object()) As String
            Return NameOf([txt_348])
        End Function
        Public Shared Function [txt_349](ParamArray args As Object()) As String
            Return NameOf([txt_349])
        End Function
        Public Shared Function [txt_358](ParamArray args As Object()) As String
            Return NameOf([txt_358])
        End Function
        Public Shared Function [txt_381](ParamArray args As Object()) As String
            Return NameOf([txt_381])
        End Function
        Public Shared Function [txt_462](ParamArray args As Object()) As String
            Return NameOf([txt_462])
        End Function
        Public Shared Function [txt_469](ParamArray args As Object()) As String
            Return NameOf([txt_469])
        End Function
        Public Shared Function [txt_481](ParamArray args As Object()) As String
            Return NameOf([txt_481])
        End Function
        Public Shared Function [txt_539](ParamArray args As Object()) As String
            Return NameOf([txt_539])
        End Function
        Public Shared Function [txt_571](ParamArray args As Object()) As String
            Return NameOf([txt_571])
        End Function
        Public Shared Function [txt_578](ParamArray args As Object()) As String
            Return NameOf([txt_578])
        End Function
        Public Shared Function [txt_608](ParamArray args As Object()) As String
            Return NameOf([txt_608])
        End Function
        Public Shared Function [txt_620](ParamArray args As Object()) As String
            Return NameOf([txt_620])
        End Function
        Public Shared Function [txt_629](ParamArray args As Object()) As String
            Return NameOf([txt_629])
        End Function
        Public Shared Function [txt_639](ParamArray args As Object()) As String
            Return NameOf([txt_639])
        End Function
        Public Shared Function [txt_641](ParamArray args As Object()) As String
            Return NameOf([txt_641])
        End Function
        Public Shared Function [txt_702](ParamArray args As Object()) As String
            Return NameOf([txt_702])
        End Function
        Public Shared Function [txt_717](ParamArray args As Object()) As String
            Return NameOf([txt_717])
        End Function
        Public Shared Function [txt_786](ParamArray args As Object()) As String
            Return NameOf([txt_786])
        End Function
        Public Shared Function [txt_789](ParamArray args As Object()) As String
            Return NameOf([txt_789])
        End Function
        Public Shared Function [txt_832](ParamArray args As Object()) As String
            Return NameOf([txt_832])
        End Function
        Public Shared Function [txt_836](ParamArray args As Object()) As String
            Return NameOf([txt_836])
        End Function
        Public Shared Function [txt_853](ParamArray args As Object()) As String
            Return NameOf([txt_853])
        End Function
        Public Shared Function [txt_855](ParamArray args As Object()) As String
            Return NameOf([txt_855])
        End Function
        Public Shared Function [txt_866](ParamArray args As Object()) As String
            Return NameOf([txt_866])
        End Function
        Public Shared Function [txt_871](ParamArray args As Object()) As String
            Return NameOf([txt_871])
        End Function
    End Class
End Namespace

' The domain-account dialog's (Pelvera/Dockit/UIManagement/Dialogs/LoadFromDCDialog) string table, which no file holds:
' placeholders, each member its own name.
Namespace ObjectFactory

    Public NotInheritable Class TextFactory
        Public Shared ReadOnly Property [txt_020]() As String
            Get
                Return NameOf([txt_020])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_030]() As String
            Get
                Return NameOf([txt_030])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_036]() As String
            Get
                Return NameOf([txt_036])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_037]() As String
            Get
                Return NameOf([txt_037])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_038]() As String
            Get
                Return NameOf([txt_038])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_093]() As String
            Get
                Return NameOf([txt_093])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_113]() As String
            Get
                Return NameOf([txt_113])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_166]() As String
            Get
                Return NameOf([txt_166])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_179]() As String
            Get
                Return NameOf([txt_179])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_220]() As String
            Get
                Return NameOf([txt_220])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_235]() As String
            Get
                Return NameOf([txt_235])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_303]() As String
            Get
                Return NameOf([txt_303])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_306]() As String
            Get
                Return NameOf([txt_306])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_307]() As String
            Get
                Return NameOf([txt_307])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_320]() As String
            Get
                Return NameOf([txt_320])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_331]() As String
            Get
                Return NameOf([txt_331])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_339]() As String
            Get
                Return NameOf([txt_339])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_340]() As String
            Get
                Return NameOf([txt_340])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_341]() As String
            Get
                Return NameOf([txt_341])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_348]() As String
            Get
                Return NameOf([txt_348])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_349]() As String
            Get
                Return NameOf([txt_349])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_358]() As String
            Get
                Return NameOf([txt_358])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_381]() As String
            Get
                Return NameOf([txt_381])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_462]() As String
            Get
                Return NameOf([txt_462])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_469]() As String
            Get
                Return NameOf([txt_469])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_481]() As String
            Get
                Return NameOf([txt_481])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_539]() As String
            Get
                Return NameOf([txt_539])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_571]() As String
            Get
                Return NameOf([txt_571])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_578]() As String
            Get
                Return NameOf([txt_578])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_608]() As String
            Get
                Return NameOf([txt_608])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_620]() As String
            Get
                Return NameOf([txt_620])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_629]() As String
            Get
                Return NameOf([txt_629])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_639]() As String
            Get
                Return NameOf([txt_639])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_641]() As String
            Get
                Return NameOf([txt_641])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_702]() As String
            Get
                Return NameOf([txt_702])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_717]() As String
            Get
                Return NameOf([txt_717])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_786]() As String
            Get
                Return NameOf([txt_786])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_789]() As String
            Get
                Return NameOf([txt_789])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_832]() As String
            Get
                Return NameOf([txt_832])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_836]() As String
            Get
                Return NameOf([txt_836])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_853]() As String
            Get
                Return NameOf([txt_853])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_855]() As String
            Get
                Return NameOf([txt_855])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_866]() As String
            Get
                Return NameOf([txt_866])
            End Get
        End Property
        Public Shared ReadOnly Property [txt_871]() As String
            Get
                Return NameOf([txt_871])
            End Get
        End Property
    End Class

End Namespace

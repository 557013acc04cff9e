Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(Global.App.Documents.StringTable.ResourceBaseName(), GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AdProCat() As String
            Get
                Return ResourceManager.GetString("AdProCat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AdPropNumOfByte() As String
            Get
                Return ResourceManager.GetString("AdPropNumOfByte", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AdPropNumOfCharSpace() As String
            Get
                Return ResourceManager.GetString("AdPropNumOfCharSpace", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AdPropNumOfHid() As String
            Get
                Return ResourceManager.GetString("AdPropNumOfHid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AdPropNumOfLine() As String
            Get
                Return ResourceManager.GetString("AdPropNumOfLine", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AdpropNumOfMultimediclip() As String
            Get
                Return ResourceManager.GetString("AdpropNumOfMultimediclip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AdPropNumOfNote() As String
            Get
                Return ResourceManager.GetString("AdPropNumOfNote", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AdPropNumOfParagraph() As String
            Get
                Return ResourceManager.GetString("AdPropNumOfParagraph", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AdPropNumOfSlide() As String
            Get
                Return ResourceManager.GetString("AdPropNumOfSlide", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AdPropPresTarg() As String
            Get
                Return ResourceManager.GetString("AdPropPresTarg", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_App() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_App", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_ApplicationName() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_ApplicationName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_AppVersion() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_AppVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_author() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_author", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_BStoredProperty() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_BStoredProperty", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_Category() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_Category", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_Characters() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_Characters", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_CharactersWithSpaces() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_CharactersWithSpaces", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_CodePage() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_CodePage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_Compnay() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_Compnay", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_Core() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_Core", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_CoreCategory() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_CoreCategory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_cp() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_cp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_created() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_created", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_Custom() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_Custom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_CustomCompany() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_CustomCompany", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_CustomManager() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_CustomManager", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_description() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_DocSecurity() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_DocSecurity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_HiddenSlideCount() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_HiddenSlideCount", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_keywords() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_keywords", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_lastAuthor() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_lastAuthor", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_lastPrinted() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_lastPrinted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_Lines() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_Lines", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_Manager() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_Manager", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_modified() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_modified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_MultimediaClipsCount() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_MultimediaClipsCount", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_name() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_NoteCount() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_NoteCount", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_Pages() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_Pages", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_Paragraph() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_Paragraph", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_PresentationTarget() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_PresentationTarget", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_revision() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_revision", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_SharedDoc() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_SharedDoc", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_SlideCount() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_SlideCount", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_subject() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_subject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_Template() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_Template", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_title() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_TotalEditTime() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_TotalEditTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_Words() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_Words", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RarelyChangedLiteralsXML_xmlns() As String
            Get
                Return ResourceManager.GetString("RarelyChangedLiteralsXML_xmlns", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoAppName() As String
            Get
                Return ResourceManager.GetString("SummInfoAppName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoCharCount() As String
            Get
                Return ResourceManager.GetString("SummInfoCharCount", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoCreatedBy() As String
            Get
                Return ResourceManager.GetString("SummInfoCreatedBy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoKeywords() As String
            Get
                Return ResourceManager.GetString("SummInfoKeywords", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoLastAuth() As String
            Get
                Return ResourceManager.GetString("SummInfoLastAuth", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoLastPrintDate() As String
            Get
                Return ResourceManager.GetString("SummInfoLastPrintDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfolastSaveDate() As String
            Get
                Return ResourceManager.GetString("SummInfolastSaveDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoNumPages() As String
            Get
                Return ResourceManager.GetString("SummInfoNumPages", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoReviNum() As String
            Get
                Return ResourceManager.GetString("SummInfoReviNum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoSecu() As String
            Get
                Return ResourceManager.GetString("SummInfoSecu", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoThumbn() As String
            Get
                Return ResourceManager.GetString("SummInfoThumbn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoTotalEditi() As String
            Get
                Return ResourceManager.GetString("SummInfoTotalEditi", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SummInfoTotalEditiNumWord() As String
            Get
                Return ResourceManager.GetString("SummInfoTotalEditiNumWord", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

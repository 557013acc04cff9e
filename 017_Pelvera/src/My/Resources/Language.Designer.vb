Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class for Language.resx (each value is its own name).
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class Language

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Language", GetType(Language).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to RpcImportModuleTitle.
        '''</summary>
        Friend Shared ReadOnly Property RpcImportModuleTitle() As String
            Get
                Return ResourceManager.GetString("RpcImportModuleTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to RpcMultiValueDivisionErrorDetail.
        '''</summary>
        Friend Shared ReadOnly Property RpcMultiValueDivisionErrorDetail() As String
            Get
                Return ResourceManager.GetString("RpcMultiValueDivisionErrorDetail", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ;.
        '''</summary>
        Friend Shared ReadOnly Property RpcMultiValueStringDoubleSeparator() As String
            Get
                Return ResourceManager.GetString("RpcMultiValueStringDoubleSeparator", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to #.
        '''</summary>
        Friend Shared ReadOnly Property RpcMultiValueStringSeparator() As String
            Get
                Return ResourceManager.GetString("RpcMultiValueStringSeparator", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ;#.
        '''</summary>
        Friend Shared ReadOnly Property RpcMultiValueStringSeparatorWithSpace() As String
            Get
                Return ResourceManager.GetString("RpcMultiValueStringSeparatorWithSpace", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SqlAsterisk.
        '''</summary>
        Friend Shared ReadOnly Property SqlAsterisk() As String
            Get
                Return ResourceManager.GetString("SqlAsterisk", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SqlLeftSquareBracket.
        '''</summary>
        Friend Shared ReadOnly Property SqlLeftSquareBracket() As String
            Get
                Return ResourceManager.GetString("SqlLeftSquareBracket", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SqlRightSquareBracket.
        '''</summary>
        Friend Shared ReadOnly Property SqlRightSquareBracket() As String
            Get
                Return ResourceManager.GetString("SqlRightSquareBracket", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SqlSearchCharacter.
        '''</summary>
        Friend Shared ReadOnly Property SqlSearchCharacter() As String
            Get
                Return ResourceManager.GetString("SqlSearchCharacter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to SqlSingleQoute.
        '''</summary>
        Friend Shared ReadOnly Property SqlSingleQoute() As String
            Get
                Return ResourceManager.GetString("SqlSingleQoute", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to StringDoubleQuotes.
        '''</summary>
        Friend Shared ReadOnly Property StringDoubleQuotes() As String
            Get
                Return ResourceManager.GetString("StringDoubleQuotes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to StringQuotes.
        '''</summary>
        Friend Shared ReadOnly Property StringQuotes() As String
            Get
                Return ResourceManager.GetString("StringQuotes", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UIFormView.
        '''</summary>
        Friend Shared ReadOnly Property UIFormView() As String
            Get
                Return ResourceManager.GetString("UIFormView", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UIFormViewDisposeError.
        '''</summary>
        Friend Shared ReadOnly Property UIFormViewDisposeError() As String
            Get
                Return ResourceManager.GetString("UIFormViewDisposeError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UIStep.
        '''</summary>
        Friend Shared ReadOnly Property UIStep() As String
            Get
                Return ResourceManager.GetString("UIStep", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to UIStepOf.
        '''</summary>
        Friend Shared ReadOnly Property UIStepOf() As String
            Get
                Return ResourceManager.GetString("UIStepOf", resourceCulture)
            End Get
        End Property
    End Class
End Namespace

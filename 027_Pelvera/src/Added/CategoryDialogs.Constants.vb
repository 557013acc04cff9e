' The category and profile dialogs' constants and resource texts that no file holds (string-table texts: each is its
' own name, placeholder). Moved here with the dialogs from part 039's project (Added/ClassConstants.vb,
' Added/StringTables.Dialogs.vb): the dialogs are opened by 022's, 027's and 039's pages, and 027 is the lowest
' project all of them see.
Namespace Pelvera.XPlica.UIManagement.Dialogs

    ''' <summary>The resource texts of the category dialogs, read by key: each text is its key (placeholder).</summary>
    Friend NotInheritable Class ResourceMgr
        Public Shared Function LoadString(ByVal name As String) As String
            Return name
        End Function
    End Class

    Friend NotInheritable Class MetaDataBorderColorProperties
        Public Const [AllItemColorProperty] As String = NameOf([AllItemColorProperty])
    End Class

    Partial Class CategoriesList
        Private Const [STR_Black] As String = NameOf([STR_Black])
        Private Const [STR_Blue] As String = NameOf([STR_Blue])
        Private Const [STR_CBDrawItemErr] As String = NameOf([STR_CBDrawItemErr])
        Private Const [STR_CBSelectedIndexErr] As String = NameOf([STR_CBSelectedIndexErr])
        Private Const [STR_CMDOKErr] As String = NameOf([STR_CMDOKErr])
        Private Const [STR_CategoriesListCaption] As String = NameOf([STR_CategoriesListCaption])
        Private Const [STR_Category] As String = NameOf([STR_Category])
        Private Const [STR_ColorName] As String = NameOf([STR_ColorName])
        Private Const [STR_Cyan] As String = NameOf([STR_Cyan])
        Private Const [STR_DeserialCategoryErr] As String = NameOf([STR_DeserialCategoryErr])
        Private Const [STR_EmptyColorName] As String = NameOf([STR_EmptyColorName])
        Private Const [STR_Fuchsia] As String = NameOf([STR_Fuchsia])
        Private Const [STR_Gray] As String = NameOf([STR_Gray])
        Private Const [STR_Green] As String = NameOf([STR_Green])
        Private Const [STR_Maroon] As String = NameOf([STR_Maroon])
        Private Const [STR_MoreColors] As String = NameOf([STR_MoreColors])
        Private Const [STR_Name] As String = NameOf([STR_Name])
        Private Const [STR_Navy] As String = NameOf([STR_Navy])
        Private Const [STR_Olive] As String = NameOf([STR_Olive])
        Private Const [STR_Orange] As String = NameOf([STR_Orange])
        Private Const [STR_Purple] As String = NameOf([STR_Purple])
        Private Const [STR_Red] As String = NameOf([STR_Red])
        Private Const [STR_SerialCategoryErr] As String = NameOf([STR_SerialCategoryErr])
        Private Const [STR_Teal] As String = NameOf([STR_Teal])
        Private Const [STR_White] As String = NameOf([STR_White])
        Private Const [STR_Yellow] As String = NameOf([STR_Yellow])
    End Class

End Namespace

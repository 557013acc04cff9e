' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace My.Resources
    Public NotInheritable Class FrameworkName
        Public Shared Function [AboutSaveCredentialPictureBox](ParamArray args As Object()) As String
            Return NameOf([AboutSaveCredentialPictureBox])
        End Function
        Public Shared Function [Add_New_Values_For_Fillin_Fields](ParamArray args As Object()) As String
            Return NameOf([Add_New_Values_For_Fillin_Fields])
        End Function
        Public Shared Function [Add_New_Values_Only_FillIn_Choice_Enabled_Option](ParamArray args As Object()) As String
            Return NameOf([Add_New_Values_Only_FillIn_Choice_Enabled_Option])
        End Function
        Public Shared Function [Add_New_Values_Regardless_Option](ParamArray args As Object()) As String
            Return NameOf([Add_New_Values_Regardless_Option])
        End Function
        Public Shared Function [Browse_Button_Name](ParamArray args As Object()) As String
            Return NameOf([Browse_Button_Name])
        End Function
        Public Shared Function [CSVToolStripMenuItem](ParamArray args As Object()) As String
            Return NameOf([CSVToolStripMenuItem])
        End Function
        Public Shared Function [Clear_Button_Name](ParamArray args As Object()) As String
            Return NameOf([Clear_Button_Name])
        End Function
        Public Shared Function [Click_Here_To_Add_Field_Label_Name](ParamArray args As Object()) As String
            Return NameOf([Click_Here_To_Add_Field_Label_Name])
        End Function
        Public Shared Function [Column_Mapping_Table_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([Column_Mapping_Table_Panel_Name])
        End Function
        Public Shared Function [Context_Menu_Strip_Name](ParamArray args As Object()) As String
            Return NameOf([Context_Menu_Strip_Name])
        End Function
        Public Shared Function [Currently_Logged_On_User_Radio_Button_Name](ParamArray args As Object()) As String
            Return NameOf([Currently_Logged_On_User_Radio_Button_Name])
        End Function
        Public Shared Function [Date_Format_Combo_Box](ParamArray args As Object()) As String
            Return NameOf([Date_Format_Combo_Box])
        End Function
        Public Shared Function [Date_Format_Label](ParamArray args As Object()) As String
            Return NameOf([Date_Format_Label])
        End Function
        Public Shared Function [ExcelToolStripMenuItem](ParamArray args As Object()) As String
            Return NameOf([ExcelToolStripMenuItem])
        End Function
        Public Shared Function [FailSafe_Settings_Group_Name](ParamArray args As Object()) As String
            Return NameOf([FailSafe_Settings_Group_Name])
        End Function
        Public Shared Function [File_Name_Label_Name](ParamArray args As Object()) As String
            Return NameOf([File_Name_Label_Name])
        End Function
        Public Shared Function [File_Name_Text_Box_Name](ParamArray args As Object()) As String
            Return NameOf([File_Name_Text_Box_Name])
        End Function
        Public Shared Function [FillIn_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([FillIn_Panel_Name])
        End Function
        Public Shared Function [Format_Date_Value](ParamArray args As Object()) As String
            Return NameOf([Format_Date_Value])
        End Function
        Public Shared Function [Format_Date_Value_01](ParamArray args As Object()) As String
            Return NameOf([Format_Date_Value_01])
        End Function
        Public Shared Function [GroupBox8_Name](ParamArray args As Object()) As String
            Return NameOf([GroupBox8_Name])
        End Function
        Public Shared Function [Group_Box_One_Name](ParamArray args As Object()) As String
            Return NameOf([Group_Box_One_Name])
        End Function
        Public Shared Function [Hide_Or_Unhide_Sheet_Button_Name](ParamArray args As Object()) As String
            Return NameOf([Hide_Or_Unhide_Sheet_Button_Name])
        End Function
        Public Shared Function [Ignore_Missing_Values_Check_Box_Name](ParamArray args As Object()) As String
            Return NameOf([Ignore_Missing_Values_Check_Box_Name])
        End Function
        Public Shared Function [Import_Mapping_Label_Name](ParamArray args As Object()) As String
            Return NameOf([Import_Mapping_Label_Name])
        End Function
        Public Shared Function [Import_Settings_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([Import_Settings_Panel_Name])
        End Function
        Public Shared Function [Label](ParamArray args As Object()) As String
            Return NameOf([Label])
        End Function
        Public Shared Function [Label_Eight_Name](ParamArray args As Object()) As String
            Return NameOf([Label_Eight_Name])
        End Function
        Public Shared Function [Label_Four_Name](ParamArray args As Object()) As String
            Return NameOf([Label_Four_Name])
        End Function
        Public Shared Function [Label_Nine_Name](ParamArray args As Object()) As String
            Return NameOf([Label_Nine_Name])
        End Function
        Public Shared Function [Label_Seven_Name](ParamArray args As Object()) As String
            Return NameOf([Label_Seven_Name])
        End Function
        Public Shared Function [Map_Fields_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([Map_Fields_Panel_Name])
        End Function
        Public Shared Function [Map_Source_Label_Name](ParamArray args As Object()) As String
            Return NameOf([Map_Source_Label_Name])
        End Function
        Public Shared Function [Map_TargetLabel_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([Map_TargetLabel_Panel_Name])
        End Function
        Public Shared Function [MetadataFillInPage_Name](ParamArray args As Object()) As String
            Return NameOf([MetadataFillInPage_Name])
        End Function
        Public Shared Function [MetadataFillInPage_mappingPanel_Name](ParamArray args As Object()) As String
            Return NameOf([MetadataFillInPage_mappingPanel_Name])
        End Function
        Public Shared Function [Migrate_With_Errors_Or_Warnings_CheckBox_Name](ParamArray args As Object()) As String
            Return NameOf([Migrate_With_Errors_Or_Warnings_CheckBox_Name])
        End Function
        Public Shared Function [Migration_Columns_Settings_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([Migration_Columns_Settings_Panel_Name])
        End Function
        Public Shared Function [Migration_Parallel_Panel_Name_PG_One](ParamArray args As Object()) As String
            Return NameOf([Migration_Parallel_Panel_Name_PG_One])
        End Function
        Public Shared Function [Panel11_Name](ParamArray args As Object()) As String
            Return NameOf([Panel11_Name])
        End Function
        Public Shared Function [Panel16_Name](ParamArray args As Object()) As String
            Return NameOf([Panel16_Name])
        End Function
        Public Shared Function [Panel21_Name](ParamArray args As Object()) As String
            Return NameOf([Panel21_Name])
        End Function
        Public Shared Function [Panel_Five_Name](ParamArray args As Object()) As String
            Return NameOf([Panel_Five_Name])
        End Function
        Public Shared Function [Panel_Label_One_Name](ParamArray args As Object()) As String
            Return NameOf([Panel_Label_One_Name])
        End Function
        Public Shared Function [Panel_One_Name](ParamArray args As Object()) As String
            Return NameOf([Panel_One_Name])
        End Function
        Public Shared Function [Panel_Seven_Name](ParamArray args As Object()) As String
            Return NameOf([Panel_Seven_Name])
        End Function
        Public Shared Function [Panel_Three_Name](ParamArray args As Object()) As String
            Return NameOf([Panel_Three_Name])
        End Function
        Public Shared Function [Panel_Two_Name](ParamArray args As Object()) As String
            Return NameOf([Panel_Two_Name])
        End Function
        Public Shared Function [Save_IDX_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([Save_IDX_Panel_Name])
        End Function
        Public Shared Function [Save_Sheet_Name_Button_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([Save_Sheet_Name_Button_Panel_Name])
        End Function
        Public Shared Function [Save_Sheet_Name_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([Save_Sheet_Name_Panel_Name])
        End Function
        Public Shared Function [Segoe_UI](ParamArray args As Object()) As String
            Return NameOf([Segoe_UI])
        End Function
        Public Shared Function [Sheet_Name_Combo_Box_Name](ParamArray args As Object()) As String
            Return NameOf([Sheet_Name_Combo_Box_Name])
        End Function
        Public Shared Function [Sheet_Name_Label_Name](ParamArray args As Object()) As String
            Return NameOf([Sheet_Name_Label_Name])
        End Function
        Public Shared Function [Specified_Credential_Radio_Button_Name](ParamArray args As Object()) As String
            Return NameOf([Specified_Credential_Radio_Button_Name])
        End Function
        Public Shared Function [Status_Label_Name](ParamArray args As Object()) As String
            Return NameOf([Status_Label_Name])
        End Function
        Public Shared Function [TargetImportLabel](ParamArray args As Object()) As String
            Return NameOf([TargetImportLabel])
        End Function
        Public Shared Function [Time_Format_Combo_Box](ParamArray args As Object()) As String
            Return NameOf([Time_Format_Combo_Box])
        End Function
        Public Shared Function [Time_Format_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([Time_Format_Panel_Name])
        End Function
        Public Shared Function [Use_BatchFile_As_Metadata_Check_Box_Name](ParamArray args As Object()) As String
            Return NameOf([Use_BatchFile_As_Metadata_Check_Box_Name])
        End Function
        Public Shared Function [Use_BatchFile_As_Metadata_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([Use_BatchFile_As_Metadata_Panel_Name])
        End Function
        Public Shared Function [View_Extracted_Metadata_Button](ParamArray args As Object()) As String
            Return NameOf([View_Extracted_Metadata_Button])
        End Function
        Public Shared Function [View_Sample_Metadata_Button_Name](ParamArray args As Object()) As String
            Return NameOf([View_Sample_Metadata_Button_Name])
        End Function
        Public Shared Function [about_SI_Panel_Name](ParamArray args As Object()) As String
            Return NameOf([about_SI_Panel_Name])
        End Function
    End Class
End Namespace

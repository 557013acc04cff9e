' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace My.Resources
    Public NotInheritable Class FrameworkMessages
        Public Shared Function [Add_New_Values_For_Fillin_Fields_Label_Text](ParamArray args As Object()) As String
            Return NameOf([Add_New_Values_For_Fillin_Fields_Label_Text])
        End Function
        Public Shared Function [Add_New_Values_Only_Fillin_Choice_Enabled_Option](ParamArray args As Object()) As String
            Return NameOf([Add_New_Values_Only_Fillin_Choice_Enabled_Option])
        End Function
        Public Shared Function [Add_New_Values_Regardless_Option](ParamArray args As Object()) As String
            Return NameOf([Add_New_Values_Regardless_Option])
        End Function
        Public Shared Function [Browse_Button](ParamArray args As Object()) As String
            Return NameOf([Browse_Button])
        End Function
        Public Shared Function [By_Default_Use_The_Currently_Logged_On_User_Line_One](ParamArray args As Object()) As String
            Return NameOf([By_Default_Use_The_Currently_Logged_On_User_Line_One])
        End Function
        Public Shared Function [By_Default_Use_The_Currently_Logged_On_User_Line_Two](ParamArray args As Object()) As String
            Return NameOf([By_Default_Use_The_Currently_Logged_On_User_Line_Two])
        End Function
        Public Shared Function [CSVToolStripMenuItem_Text](ParamArray args As Object()) As String
            Return NameOf([CSVToolStripMenuItem_Text])
        End Function
        Public Shared Function [Clear_Metadata_Button](ParamArray args As Object()) As String
            Return NameOf([Clear_Metadata_Button])
        End Function
        Public Shared Function [Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([Date_Format_Label_Text])
        End Function
        Public Shared Function [Do_Not_Add_New_Values_Option](ParamArray args As Object()) As String
            Return NameOf([Do_Not_Add_New_Values_Option])
        End Function
        Public Shared Function [ExcelToolStripMenuItem_Text](ParamArray args As Object()) As String
            Return NameOf([ExcelToolStripMenuItem_Text])
        End Function
        Public Shared Function [Extensive_Label_Text](ParamArray args As Object()) As String
            Return NameOf([Extensive_Label_Text])
        End Function
        Public Shared Function [External_Metadata_File_Command](ParamArray args As Object()) As String
            Return NameOf([External_Metadata_File_Command])
        End Function
        Public Shared Function [Extract_Metadata_Process_Name](ParamArray args As Object()) As String
            Return NameOf([Extract_Metadata_Process_Name])
        End Function
        Public Shared Function [Extract_Metadata_Upate_Status_Label_Text](ParamArray args As Object()) As String
            Return NameOf([Extract_Metadata_Upate_Status_Label_Text])
        End Function
        Public Shared Function [FailSafe_Import_Settings_Label_Text](ParamArray args As Object()) As String
            Return NameOf([FailSafe_Import_Settings_Label_Text])
        End Function
        Public Shared Function [FileSelector_Filter_Command](ParamArray args As Object()) As String
            ' A file dialog's filter (MetadataFillInPage's designer): its name as a valid filter.
            Return NameOf([FileSelector_Filter_Command]) & "|*.*"
        End Function
        Public Shared Function [File__Label_Text](ParamArray args As Object()) As String
            Return NameOf([File__Label_Text])
        End Function
        Public Shared Function [Invalid_Metadata_File_Message](ParamArray args As Object()) As String
            Return NameOf([Invalid_Metadata_File_Message])
        End Function
        Public Shared Function [Logging_Source_Name](ParamArray args As Object()) As String
            Return NameOf([Logging_Source_Name])
        End Function
        Public Shared Function [Metadata_Extraction_Label_Text](ParamArray args As Object()) As String
            Return NameOf([Metadata_Extraction_Label_Text])
        End Function
        Public Shared Function [Metadata_Page_Title](ParamArray args As Object()) As String
            Return NameOf([Metadata_Page_Title])
        End Function
        Public Shared Function [Migrate_With_Errors_Warnings_Check_Box_Label_Text](ParamArray args As Object()) As String
            Return NameOf([Migrate_With_Errors_Warnings_Check_Box_Label_Text])
        End Function
        Public Shared Function [NucleusExceptionMessage](ParamArray args As Object()) As String
            Return NameOf([NucleusExceptionMessage])
        End Function
        Public Shared Function [SheetName_Label_Text](ParamArray args As Object()) As String
            Return NameOf([SheetName_Label_Text])
        End Function
        Public Shared Function [Sheet_Name_Input_Box](ParamArray args As Object()) As String
            Return NameOf([Sheet_Name_Input_Box])
        End Function
        Public Shared Function [Sheet_Name_Title](ParamArray args As Object()) As String
            Return NameOf([Sheet_Name_Title])
        End Function
        Public Shared Function [Specify_Target_Connection_Info_Line_Two](ParamArray args As Object()) As String
            Return NameOf([Specify_Target_Connection_Info_Line_Two])
        End Function
        Public Shared Function [Time_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([Time_Format_Label_Text])
        End Function
        Public Shared Function [Use_Batch_File_As_Metadata_Label](ParamArray args As Object()) As String
            Return NameOf([Use_Batch_File_As_Metadata_Label])
        End Function
        Public Shared Function [Use_This_Accounts_To_Acces_Source_Info_Paths](ParamArray args As Object()) As String
            Return NameOf([Use_This_Accounts_To_Acces_Source_Info_Paths])
        End Function
        Public Shared Function [Use_This_Specified_Credential](ParamArray args As Object()) As String
            Return NameOf([Use_This_Specified_Credential])
        End Function
        Public Shared Function [Vew_Metadata_Button](ParamArray args As Object()) As String
            Return NameOf([Vew_Metadata_Button])
        End Function
        Public Shared Function [hour_Time_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([hour_Time_Format_Label_Text])
        End Function
        Public Shared Function [long_12_hour_Time_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_12_hour_Time_Format_Label_Text])
        End Function
        Public Shared Function [long_24_hour_Time_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_24_hour_Time_Format_Label_Text])
        End Function
        Public Shared Function [long_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_Date_Format_Label_Text])
        End Function
        Public Shared Function [long_Time_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_Time_Format_Label_Text])
        End Function
        Public Shared Function [long_day_of_the_year_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_day_of_the_year_Date_Format_Label_Text])
        End Function
        Public Shared Function [long_day_of_the_yearly_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_day_of_the_yearly_Date_Format_Label_Text])
        End Function
        Public Shared Function [long_ddmmmyyyy_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_ddmmmyyyy_Date_Format_Label_Text])
        End Function
        Public Shared Function [long_ddmmyyyy_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_ddmmyyyy_Date_Format_Label_Text])
        End Function
        Public Shared Function [long_ddyyyymm_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_ddyyyymm_Date_Format_Label_Text])
        End Function
        Public Shared Function [long_duration_Time_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_duration_Time_Format_Label_Text])
        End Function
        Public Shared Function [long_mmddyyyy_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_mmddyyyy_Date_Format_Label_Text])
        End Function
        Public Shared Function [long_mmyyyydd_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_mmyyyydd_Date_Format_Label_Text])
        End Function
        Public Shared Function [long_time_Time_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_time_Time_Format_Label_Text])
        End Function
        Public Shared Function [long_yyyyddmm_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_yyyyddmm_Date_Format_Label_Text])
        End Function
        Public Shared Function [long_yyyymmdd_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_yyyymmdd_Date_Format_Label_Text])
        End Function
        Public Shared Function [long_yyyymmm_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([long_yyyymmm_Date_Format_Label_Text])
        End Function
        Public Shared Function [month_and_dayTime_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([month_and_dayTime_Format_Label_Text])
        End Function
        Public Shared Function [short_12_hour_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_12_hour_Label_Text])
        End Function
        Public Shared Function [short_24_hour_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_24_hour_Label_Text])
        End Function
        Public Shared Function [short_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_Date_Format_Label_Text])
        End Function
        Public Shared Function [short_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_Label_Text])
        End Function
        Public Shared Function [short_day_of_the_yearTime_Format_Option](ParamArray args As Object()) As String
            Return NameOf([short_day_of_the_yearTime_Format_Option])
        End Function
        Public Shared Function [short_day_of_the_year_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_day_of_the_year_Date_Format_Label_Text])
        End Function
        Public Shared Function [short_day_of_the_yearly_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_day_of_the_yearly_Date_Format_Label_Text])
        End Function
        Public Shared Function [short_ddmmmyyyy_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_ddmmmyyyy_Date_Format_Label_Text])
        End Function
        Public Shared Function [short_ddmmyyyy_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_ddmmyyyy_Date_Format_Label_Text])
        End Function
        Public Shared Function [short_ddyyyymm_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_ddyyyymm_Date_Format_Label_Text])
        End Function
        Public Shared Function [short_duration_Time_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_duration_Time_Format_Label_Text])
        End Function
        Public Shared Function [short_mmddyyyy_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_mmddyyyy_Date_Format_Label_Text])
        End Function
        Public Shared Function [short_mmyyyydd_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_mmyyyydd_Date_Format_Label_Text])
        End Function
        Public Shared Function [short_time_Time_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_time_Time_Format_Label_Text])
        End Function
        Public Shared Function [short_yyyyddmm_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_yyyyddmm_Date_Format_Label_Text])
        End Function
        Public Shared Function [short_yyyymmdd_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_yyyymmdd_Date_Format_Label_Text])
        End Function
        Public Shared Function [short_yyyymmm_Date_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([short_yyyymmm_Date_Format_Label_Text])
        End Function
        Public Shared Function [yearTime_Format_Label_Text](ParamArray args As Object()) As String
            Return NameOf([yearTime_Format_Label_Text])
        End Function
    End Class
End Namespace

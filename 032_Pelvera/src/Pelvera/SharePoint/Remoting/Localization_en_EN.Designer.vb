Imports SharePointDefinition
Namespace Pelvera.SharePoint.Remoting
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class Localization_en_EN
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        Friend Sub New()
            MyBase.New()
        End Sub
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(ResourceStrings.fdq(), GetType(Localization_en_EN).Assembly)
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
        Friend Shared ReadOnly Property __is_open_or_locked_by_another_process_() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdp(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property __Replace_or_Skip_File() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdo(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property _Boolean() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.jwi(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Account_Name() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdn(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_AddButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdm(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_CloseButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdl(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_ColumnName() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdk(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_ColumnType() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdj(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_DateTime() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdi(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_FieldTypeComboBox() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdh(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_lblName() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdg(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_lblType() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdf(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_Number() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fde(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_OKButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdd(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_RemoveButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdc(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_Text() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fdb(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AddManagedPropertiesDialog_Title() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fda(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_AddPropertyButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcz(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_AllofTheseWordsLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcy(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_AndFilterOption() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcx(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_AnyOfTheseWordsLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcw(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_BannerLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcv(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_CloseButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcu(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_ExactPhraseLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fct(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_LogicalOperatorLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcs(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_NarrowSearchLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcr(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_NoneOfTheseWordsLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcq(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_OkButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcp(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_OperatorLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fco(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_ORFilterOption() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcn(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_PropertiesLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcm(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_ResultTypeLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcl(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_ScopeLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fck(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_SearchTunerButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcj(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_Title() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.jwh(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property AdvancedSearch_ValueLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fci(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property All_Documents() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fch(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property All_folders_only() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcg(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property All_items_and_folders() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcf(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property All_items_only() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fce(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property All_Results() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcd(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property All_versions() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcc(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Announcements() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fcb(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Are_you_sure_you_want_to_cancel_the_export_process_() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fca(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Are_you_sure_you_want_to_close_this_wizard_() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbz(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Cancel_Process_Request() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fby(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Column_Name() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbx(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Column_Type() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbw(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ColumnName() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbv(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ColumnType() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbu(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Completed_successfully__Total_count_is() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbt(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Connecting_to_SharePoint___() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbs(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Contacts() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbr(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Could_not_connect_to_the_SharePoint_site_() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.э(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Created() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ebq(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Created_By() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbq(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Data_Connection_Library() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbp(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property DateTime() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eta(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Department() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbo(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Destination_already_has_a_file_named() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbn(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Destination_Path() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbm(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Discussion_Board() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbl(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Display_Name() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbk(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Document_Library() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbj(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Email() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbi(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Enter_SharePoint_Site_URL_and_click_Connect_button_to_proceed() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbh(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Events() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbg(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Excel_Documents() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbf(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Export_operation_canceled_by_user__Total_count_is() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbe(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Export_operation_cancelled_by_user() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbd(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Export_process_continues___() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbc(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Federated_Identity() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fbb(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Folders_and_items_in_top_level_only() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fba(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Form_Library() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.faz(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Forms() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ц(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Generic_List() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fay(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ID() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ebn(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Invalid_number() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fax(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Invalid_Path() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.faw(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Issues() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fav(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property items() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ebj(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property KPIList() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fau(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Latest_version() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fat(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Links() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fas(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property List_Metadata_Collator() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.far(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizer_ProcessStatusUpdater() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.faq(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_AbsoluteURLRadioButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fap(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_All_folders_only() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fao(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_All_items_and_folders() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fan(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_All_items_only() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fam(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_All_Version() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fal(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_AuthenticationLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fak(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_BannerLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.faj(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_BaseURLRadioButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fai(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_btnConnect() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fah(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_ColumnName() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fag(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_ColumnType() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.faf(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_ExportAsLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fae(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_ExportButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fad(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_ExportLocationTextBox() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fac(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_ExportOptionLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.fab(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_ExportOptionsLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.faa(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_ExportProcessLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezz(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_FieldNameLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezy(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_Folders_and_items_in_top_level_only() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezx(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_lblFileType() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezw(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_lblLstLocation() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezv(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_lblMetadata() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezu(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_lblVersion() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezt(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_lstLocation() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezs(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_openFileCheckBox() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezr(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_StopExportButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezq(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_TaskCancelButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezp(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_Title() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezo(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property ListMetadataOrganizerDialog_TraversalOptionsLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezn(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Loading__() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezm(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Loading_list__() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezl(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Loading_lists_in__() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezk(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Loading_objects___() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezj(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Loading_SharePoint_columns___() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezi(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Metadata_file_name_cannot_contain_any_of_the_following_characters_() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezh(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Metadata_file_name_cannot_exceed_100_characters() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezg(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Metadata_file_name_should_not_start_with____() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezf(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Modified() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ebs(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Modified_By() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eze(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ekt(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Number() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezd(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property objects_found() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezc(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Office_365_Cloud_Identity() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ezb(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PeoplePickerDialog_AccountName() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eza(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PeoplePickerDialog_AddButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyz(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PeoplePickerDialog_BannerLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyy(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PeoplePickerDialog_Department() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyx(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PeoplePickerDialog_DiscardButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyw(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PeoplePickerDialog_DisplayName() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyv(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PeoplePickerDialog_Email() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyu(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PeoplePickerDialog_FindLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyt(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PeoplePickerDialog_FindLabel1() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eys(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PeoplePickerDialog_OKButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyr(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PeoplePickerDialog_Title() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyq(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Picture_Library() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyp(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Please_enter_valid_file_name() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyo(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Please_enter_valid_name() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyn(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Please_enter_valid_SharePoint_list_or_folder_URL() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eym(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Please_select_atleast_one_column_to_export() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyl(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Please_select_valid_export_folder_path() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyk(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Please_specify_a_valid_file_name() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyj(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Please_specify_the_search_text_to_list_out_the_available_matches_() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyi(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Please_specify_valid_file_extension() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyh(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property PowerPoint_Presentation() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyg(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Processing_your_search_query__This_may_take_a_few_minutes_depending_on_the_number_of_matching_results__Please_wait___() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyf(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Project_Tasks() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eye(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Provide_a_valid_SharePoint_site_URL() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyd(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Ready() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyc(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Report() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eyb(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Retrieves_folder_and_item_URL_in_top_level() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eya(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Retrieves_folder_URL_but_not_items() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exz(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Retrieves_item_and_folder_URL() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exy(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Retrieves_item_URL_but_not_folder() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exx(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property RetryMessageBox_lblRename() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exw(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property RetryMessageBox_RenameButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exv(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property RetryMessageBox_RetryButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exu(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Search_text() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ext(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_AllContentIndexOption() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exs(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_AllResultsRadioButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exr(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_CloseButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exq(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_DescriptionLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exp(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_IncludeRelevanceResultsCheckBox() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exo(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_IncludeStemmingCheckBox() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exn(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_ItemsRadioButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exm(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_KeywordQueryOption() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exl(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_OKButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exk(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_Properties_() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exj(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_Search_options_() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exi(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_Search_results_() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exh(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_SearchCurrentSiteAndItsSubsiteOption() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exg(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_Title() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exf(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property SearchTunerDialog_TrimDuplicatesCheckBox() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exe(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Select_a_field_name() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exd(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Select_an_operator() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exc(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Source_URL() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exb(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Stop_Export() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.exa(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Survey() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewz(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Tasks() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewy(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Text() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewx(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property The_export_folder_does_not_exist__Do_you_want_to_create_export_folder_and_proceed_with_export_process_() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.eww(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property The_metadata_file__() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewv(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Title() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ebt(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Unable_to_load_SharePoint_columns__Please_enter_valid_SharePoint_list_or_folder_URL_() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewu(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property WebSsoLoginDialog_BannerLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewt(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property WebSsoLoginDialog_cmdCancel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ews(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property WebSsoLoginDialog_ConnectButton() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewr(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property WebSsoLoginDialog_Title() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewq(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property WebSsoLoginDialog_URLLabel() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewp(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Welcome_to_XPlica_Task_Wizard() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewo(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Wiki_Page_Library() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewn(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Windows() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewm(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property Word_Documents() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewl(), resourceCulture)
            End Get
        End Property
        Friend Shared ReadOnly Property XPlica_Web_Single_Sign_on_Assistant___() As String
            Get
                Return ResourceManager.GetString(ResourceStrings.ewk(), resourceCulture)
            End Get
        End Property
    End Class
End Namespace

' Strongly typed access to the Resource1 resources (strings: their own names; images: blank placeholders).
Namespace My.Resources
    Friend Module Resource1
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resource1", GetType(Resource1).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property [_5_character_Min_required_]() As String
            Get
                Return ResourceManager.GetString("_5_character_Min_required_", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Action_columnmark]() As String
            Get
                Return ResourceManager.GetString("Action_columnmark", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ActionLabel]() As String
            Get
                Return ResourceManager.GetString("ActionLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ActionPanel]() As String
            Get
                Return ResourceManager.GetString("ActionPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AddNewValuesRegardlessOption]() As String
            Get
                Return ResourceManager.GetString("AddNewValuesRegardlessOption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AllowFillinPanel]() As String
            Get
                Return ResourceManager.GetString("AllowFillinPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AllowFillInSettingsPanel]() As String
            Get
                Return ResourceManager.GetString("AllowFillInSettingsPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Attachment_Column2]() As String
            Get
                Return ResourceManager.GetString("Attachment_Column2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AttachmentLabel]() As String
            Get
                Return ResourceManager.GetString("AttachmentLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AttachmentPanel]() As String
            Get
                Return ResourceManager.GetString("AttachmentPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [BatchReferencePanel]() As String
            Get
                Return ResourceManager.GetString("BatchReferencePanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ButtonsPanel]() As String
            Get
                Return ResourceManager.GetString("ButtonsPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ButtonsSeperator]() As String
            Get
                Return ResourceManager.GetString("ButtonsSeperator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Can_t_find_a_Find_Server_URL_button_on_your_form_]() As String
            Get
                Return ResourceManager.GetString("Can_t_find_a_Find_Server_URL_button_on_your_form_", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboAction]() As String
            Get
                Return ResourceManager.GetString("cboAction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboAttachment]() As String
            Get
                Return ResourceManager.GetString("cboAttachment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDate]() As String
            Get
                Return ResourceManager.GetString("cboDate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboReference]() As String
            Get
                Return ResourceManager.GetString("cboReference", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboSheetName]() As String
            Get
                Return ResourceManager.GetString("cboSheetName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTime]() As String
            Get
                Return ResourceManager.GetString("cboTime", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Choose_a_lookup_file]() As String
            Get
                Return ResourceManager.GetString("Choose_a_lookup_file", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Clear]() As String
            Get
                Return ResourceManager.GetString("Clear", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cmdBrowse]() As String
            Get
                Return ResourceManager.GetString("cmdBrowse", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cmdClear]() As String
            Get
                Return ResourceManager.GetString("cmdClear", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cmdViewExtractedMetadata]() As String
            Get
                Return ResourceManager.GetString("cmdViewExtractedMetadata", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ContextMenuStrip1]() As String
            Get
                Return ResourceManager.GetString("ContextMenuStrip1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CSV]() As String
            Get
                Return ResourceManager.GetString("CSV", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CSVToolStripMenuItem]() As String
            Get
                Return ResourceManager.GetString("CSVToolStripMenuItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Data_Source]() As String
            Get
                Return ResourceManager.GetString("Data_Source", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Date]() As String
            Get
                Return ResourceManager.GetString("Date", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateandTimeFormat]() As String
            Get
                Return ResourceManager.GetString("DateandTimeFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateFormatItem23]() As String
            Get
                Return ResourceManager.GetString("DateFormatItem23", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateTimeFormatLabel]() As String
            Get
                Return ResourceManager.GetString("DateTimeFormatLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateTimePanel]() As String
            Get
                Return ResourceManager.GetString("DateTimePanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dcolonmmcolonyyyy]() As String
            Get
                Return ResourceManager.GetString("dcolonmmcolonyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ddashmmdashyyyy]() As String
            Get
                Return ResourceManager.GetString("ddashmmdashyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ddotmmdotyyyy]() As String
            Get
                Return ResourceManager.GetString("ddotmmdotyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dmmmmyy]() As String
            Get
                Return ResourceManager.GetString("dmmmmyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dmmmmyyyy]() As String
            Get
                Return ResourceManager.GetString("dmmmmyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [dmmmyyyy]() As String
            Get
                Return ResourceManager.GetString("dmmmyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DoNotAddNewValuesOption]() As String
            Get
                Return ResourceManager.GetString("DoNotAddNewValuesOption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Dots]() As String
            Get
                Return ResourceManager.GetString("Dots", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Excel]() As String
            Get
                Return ResourceManager.GetString("Excel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ExcelToolStripMenuItem]() As String
            Get
                Return ResourceManager.GetString("ExcelToolStripMenuItem", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [File_name]() As String
            Get
                Return ResourceManager.GetString("File_name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FileNamePanel]() As String
            Get
                Return ResourceManager.GetString("FileNamePanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Fill_in_Metadata_Settings]() As String
            Get
                Return ResourceManager.GetString("Fill_in_Metadata_Settings", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FillinPanel]() As String
            Get
                Return ResourceManager.GetString("FillinPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GridView4Description]() As String
            Get
                Return ResourceManager.GetString("GridView4Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GroupBox1]() As String
            Get
                Return ResourceManager.GetString("GroupBox1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GroupBox6]() As String
            Get
                Return ResourceManager.GetString("GroupBox6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Hcolonmm]() As String
            Get
                Return ResourceManager.GetString("Hcolonmm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Hcolonmmcolonss]() As String
            Get
                Return ResourceManager.GetString("Hcolonmmcolonss", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [hcolonmmcolonssspaceAMPM]() As String
            Get
                Return ResourceManager.GetString("hcolonmmcolonssspaceAMPM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [hcolonmmspaceAMPM]() As String
            Get
                Return ResourceManager.GetString("hcolonmmspaceAMPM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [hhcolonmm]() As String
            Get
                Return ResourceManager.GetString("hhcolonmm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [hhcolonmmcolonss]() As String
            Get
                Return ResourceManager.GetString("hhcolonmmcolonss", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [hhspaceAMPMcolonmm]() As String
            Get
                Return ResourceManager.GetString("hhspaceAMPMcolonmm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [hhspaceAMPMcolonmmcolonss]() As String
            Get
                Return ResourceManager.GetString("hhspaceAMPMcolonmmcolonss", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [HiddenSheetButton]() As String
            Get
                Return ResourceManager.GetString("HiddenSheetButton", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Items_Referenced_By]() As String
            Get
                Return ResourceManager.GetString("Items_Referenced_By", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [kcolonmmspaceAMPM]() As String
            Get
                Return ResourceManager.GetString("kcolonmmspaceAMPM", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [kkcolonmm]() As String
            Get
                Return ResourceManager.GetString("kkcolonmm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [kkcolonmmcolonss]() As String
            Get
                Return ResourceManager.GetString("kkcolonmmcolonss", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label1]() As String
            Get
                Return ResourceManager.GetString("Label1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label2]() As String
            Get
                Return ResourceManager.GetString("Label2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label4]() As String
            Get
                Return ResourceManager.GetString("Label4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label6]() As String
            Get
                Return ResourceManager.GetString("Label6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label9]() As String
            Get
                Return ResourceManager.GetString("Label9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [lblFileName]() As String
            Get
                Return ResourceManager.GetString("lblFileName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ListItem6]() As String
            Get
                Return ResourceManager.GetString("ListItem6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MappingIntegrity]() As String
            Get
                Return ResourceManager.GetString("MappingIntegrity", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MappingOptions]() As String
            Get
                Return ResourceManager.GetString("MappingOptions", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mcolondcolonyyyy]() As String
            Get
                Return ResourceManager.GetString("mcolondcolonyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mdashddashyyyy]() As String
            Get
                Return ResourceManager.GetString("mdashddashyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mdotddotyyyy]() As String
            Get
                Return ResourceManager.GetString("mdotddotyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [MicrosoftSansSerif]() As String
            Get
                Return ResourceManager.GetString("MicrosoftSansSerif", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mmmmcommadyy]() As String
            Get
                Return ResourceManager.GetString("mmmmcommadyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mmmmcommadyyyy]() As String
            Get
                Return ResourceManager.GetString("mmmmcommadyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mmmmcommayy]() As String
            Get
                Return ResourceManager.GetString("mmmmcommayy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mmmmcommayyyy]() As String
            Get
                Return ResourceManager.GetString("mmmmcommayyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mmmmd]() As String
            Get
                Return ResourceManager.GetString("mmmmd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mmmmdyy]() As String
            Get
                Return ResourceManager.GetString("mmmmdyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [mmmmdyyyy]() As String
            Get
                Return ResourceManager.GetString("mmmmdyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [onLineCheckbox]() As String
            Get
                Return ResourceManager.GetString("onLineCheckbox", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Panel1]() As String
            Get
                Return ResourceManager.GetString("Panel1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Panel2]() As String
            Get
                Return ResourceManager.GetString("Panel2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Panel4]() As String
            Get
                Return ResourceManager.GetString("Panel4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Panel6]() As String
            Get
                Return ResourceManager.GetString("Panel6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [PnlBody]() As String
            Get
                Return ResourceManager.GetString("PnlBody", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ReferenceLabel]() As String
            Get
                Return ResourceManager.GetString("ReferenceLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ReferencePanel]() As String
            Get
                Return ResourceManager.GetString("ReferencePanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ReusableSettings1]() As String
            Get
                Return ResourceManager.GetString("ReusableSettings1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Sheet_name]() As String
            Get
                Return ResourceManager.GetString("Sheet_name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SheetNamePanel]() As String
            Get
                Return ResourceManager.GetString("SheetNamePanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ssoPanel]() As String
            Get
                Return ResourceManager.GetString("ssoPanel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [StatusLabel]() As String
            Get
                Return ResourceManager.GetString("StatusLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [strFileSelectorFilterText1]() As String
            Get
                Return ResourceManager.GetString("strFileSelectorFilterText1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [strSelectCSVorExcelFile]() As String
            Get
                Return ResourceManager.GetString("strSelectCSVorExcelFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Time]() As String
            Get
                Return ResourceManager.GetString("Time", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ToolTip4]() As String
            Get
                Return ResourceManager.GetString("ToolTip4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ToolTip5]() As String
            Get
                Return ResourceManager.GetString("ToolTip5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ToolTip6]() As String
            Get
                Return ResourceManager.GetString("ToolTip6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [txtFileName]() As String
            Get
                Return ResourceManager.GetString("txtFileName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [View]() As String
            Get
                Return ResourceManager.GetString("View", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ViewSampleMetadataButton]() As String
            Get
                Return ResourceManager.GetString("ViewSampleMetadataButton", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ViewSampleMetadataButton_Image]() As String
            Get
                Return ResourceManager.GetString("ViewSampleMetadataButton_Image", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [yyyymcolondcolonyyyy]() As String
            Get
                Return ResourceManager.GetString("yyyymcolondcolonyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [yyyymdashddashyyyy]() As String
            Get
                Return ResourceManager.GetString("yyyymdashddashyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [yyyymdotddotyyyy]() As String
            Get
                Return ResourceManager.GetString("yyyymdotddotyyyy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [yyyymmmmd]() As String
            Get
                Return ResourceManager.GetString("yyyymmmmd", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [yyyymUddashdeg]() As String
            Get
                Return ResourceManager.GetString("yyyymUddashdeg", resourceCulture)
            End Get
        End Property

    End Module
End Namespace

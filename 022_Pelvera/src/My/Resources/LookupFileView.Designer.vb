' Strongly typed access to the LookupFileView resources (strings: their own names; images: blank placeholders).
Namespace My.Resources
    Friend Module LookupFileView
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("LookupFileView", GetType(LookupFileView).Assembly)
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

        Friend ReadOnly Property [ActionComboBox_Name]() As String
            Get
                Return ResourceManager.GetString("ActionComboBox_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ActionLabel_Name]() As String
            Get
                Return ResourceManager.GetString("ActionLabel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ActionLabel_Text]() As String
            Get
                Return ResourceManager.GetString("ActionLabel_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ActionPanel_Name]() As String
            Get
                Return ResourceManager.GetString("ActionPanel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AllowFillInSettingsButton_Name]() As String
            Get
                Return ResourceManager.GetString("AllowFillInSettingsButton_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AllowFillInSettingsButton_Text]() As String
            Get
                Return ResourceManager.GetString("AllowFillInSettingsButton_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AllowFillInSettingsButton_ToolTip]() As String
            Get
                Return ResourceManager.GetString("AllowFillInSettingsButton_ToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AttachmentComboBox_Items]() As String
            Get
                Return ResourceManager.GetString("AttachmentComboBox_Items", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AttachmentComboBox_Name]() As String
            Get
                Return ResourceManager.GetString("AttachmentComboBox_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AttachmentLabel_Name]() As String
            Get
                Return ResourceManager.GetString("AttachmentLabel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AttachmentLabel_Text]() As String
            Get
                Return ResourceManager.GetString("AttachmentLabel_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [AttachmentPanel_Name]() As String
            Get
                Return ResourceManager.GetString("AttachmentPanel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [BatchReferencePanel_Name]() As String
            Get
                Return ResourceManager.GetString("BatchReferencePanel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ButtonsPanel_Name]() As String
            Get
                Return ResourceManager.GetString("ButtonsPanel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ButtonsSeperator_Name]() As String
            Get
                Return ResourceManager.GetString("ButtonsSeperator_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items1]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items10]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items10", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items11]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items11", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items12]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items12", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items13]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items13", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items14]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items14", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items15]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items15", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items16]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items16", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items17]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items17", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items18]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items18", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items19]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items19", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items2]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items20]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items20", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items21]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items21", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items22]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items22", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items3]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items4]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items5]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items6]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items7]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items8]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items8", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Items9]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Items9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboDateFormat_Name]() As String
            Get
                Return ResourceManager.GetString("cboDateFormat_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboSheetName_Name]() As String
            Get
                Return ResourceManager.GetString("cboSheetName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items1]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items10]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items10", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items11]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items11", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items2]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items3]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items4]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items4", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items5]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items5", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items6]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items6", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items7]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items7", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items8]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items8", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Items9]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Items9", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cboTimeFormat_Name]() As String
            Get
                Return ResourceManager.GetString("cboTimeFormat_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [chkSelectAll_Name]() As String
            Get
                Return ResourceManager.GetString("chkSelectAll_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [chkSelectAll_Text]() As String
            Get
                Return ResourceManager.GetString("chkSelectAll_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cmdBrowse_Name]() As String
            Get
                Return ResourceManager.GetString("cmdBrowse_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cmdBrowse_Text]() As String
            Get
                Return ResourceManager.GetString("cmdBrowse_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cmdClear_Name]() As String
            Get
                Return ResourceManager.GetString("cmdClear_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cmdClear_Text]() As String
            Get
                Return ResourceManager.GetString("cmdClear_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cmdViewExtractedMetadata_Name]() As String
            Get
                Return ResourceManager.GetString("cmdViewExtractedMetadata_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [cmdViewExtractedMetadata_Text]() As String
            Get
                Return ResourceManager.GetString("cmdViewExtractedMetadata_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ColumnsPanel_Name]() As String
            Get
                Return ResourceManager.GetString("ColumnsPanel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ContextMenuStrip1_Name]() As String
            Get
                Return ResourceManager.GetString("ContextMenuStrip1_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CSVToolStripMenuItem_Name]() As String
            Get
                Return ResourceManager.GetString("CSVToolStripMenuItem_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [CSVToolStripMenuItem_Text]() As String
            Get
                Return ResourceManager.GetString("CSVToolStripMenuItem_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateTimeFormatLabel_Name]() As String
            Get
                Return ResourceManager.GetString("DateTimeFormatLabel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateTimeFormatLabel_Text]() As String
            Get
                Return ResourceManager.GetString("DateTimeFormatLabel_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [DateTimePanel_Name]() As String
            Get
                Return ResourceManager.GetString("DateTimePanel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Description_Text]() As String
            Get
                Return ResourceManager.GetString("Description_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorLabel_Name]() As String
            Get
                Return ResourceManager.GetString("ErrorLabel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorLabel_Text]() As String
            Get
                Return ResourceManager.GetString("ErrorLabel_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorOptionComboBox_Items]() As String
            Get
                Return ResourceManager.GetString("ErrorOptionComboBox_Items", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorOptionComboBox_Items1]() As String
            Get
                Return ResourceManager.GetString("ErrorOptionComboBox_Items1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorOptionComboBox_Name]() As String
            Get
                Return ResourceManager.GetString("ErrorOptionComboBox_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ExcelToolStripMenuItem_Name]() As String
            Get
                Return ResourceManager.GetString("ExcelToolStripMenuItem_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ExcelToolStripMenuItem_Text]() As String
            Get
                Return ResourceManager.GetString("ExcelToolStripMenuItem_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FailSafePanel_Name]() As String
            Get
                Return ResourceManager.GetString("FailSafePanel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [FileNamePanel_Name]() As String
            Get
                Return ResourceManager.GetString("FileNamePanel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [GroupBox1_Name]() As String
            Get
                Return ResourceManager.GetString("GroupBox1_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [HiddenSheetButton_Name]() As String
            Get
                Return ResourceManager.GetString("HiddenSheetButton_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [HiddenSheetButton_Text]() As String
            Get
                Return ResourceManager.GetString("HiddenSheetButton_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ImportOptionPanel_Name]() As String
            Get
                Return ResourceManager.GetString("ImportOptionPanel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label1_Name]() As String
            Get
                Return ResourceManager.GetString("Label1_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label1_Text]() As String
            Get
                Return ResourceManager.GetString("Label1_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label2_Name]() As String
            Get
                Return ResourceManager.GetString("Label2_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label2_Text]() As String
            Get
                Return ResourceManager.GetString("Label2_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label5_Name]() As String
            Get
                Return ResourceManager.GetString("Label5_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Label5_Text]() As String
            Get
                Return ResourceManager.GetString("Label5_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [lbColumns_Name]() As String
            Get
                Return ResourceManager.GetString("lbColumns_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [lblColumnOptions_Name]() As String
            Get
                Return ResourceManager.GetString("lblColumnOptions_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [lblColumnOptions_Text]() As String
            Get
                Return ResourceManager.GetString("lblColumnOptions_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [lblFileName_Name]() As String
            Get
                Return ResourceManager.GetString("lblFileName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [lblFileName_Text]() As String
            Get
                Return ResourceManager.GetString("lblFileName_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [lblSheetName_Name]() As String
            Get
                Return ResourceManager.GetString("lblSheetName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [lblSheetName_Text]() As String
            Get
                Return ResourceManager.GetString("lblSheetName_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LookupFileSelectorDialog_Filter]() As String
            Get
                Return ResourceManager.GetString("LookupFileSelectorDialog_Filter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [LookupFileSelectorDialog_Title]() As String
            Get
                Return ResourceManager.GetString("LookupFileSelectorDialog_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Name_]() As String
            Get
                Return ResourceManager.GetString("Name_", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [optDonotImport_Name]() As String
            Get
                Return ResourceManager.GetString("optDonotImport_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [optDonotImport_Text]() As String
            Get
                Return ResourceManager.GetString("optDonotImport_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [optIgnoreSelected_Name]() As String
            Get
                Return ResourceManager.GetString("optIgnoreSelected_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [optIgnoreSelected_Text]() As String
            Get
                Return ResourceManager.GetString("optIgnoreSelected_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [optImportAll_Name]() As String
            Get
                Return ResourceManager.GetString("optImportAll_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [optImportAll_Text]() As String
            Get
                Return ResourceManager.GetString("optImportAll_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [optImportSelected_Name]() As String
            Get
                Return ResourceManager.GetString("optImportSelected_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [optImportSelected_Text]() As String
            Get
                Return ResourceManager.GetString("optImportSelected_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [pnlBody_Name]() As String
            Get
                Return ResourceManager.GetString("pnlBody_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ReferenceComboBox_Name]() As String
            Get
                Return ResourceManager.GetString("ReferenceComboBox_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ReferenceLabel_Name]() As String
            Get
                Return ResourceManager.GetString("ReferenceLabel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ReferenceLabel_Text]() As String
            Get
                Return ResourceManager.GetString("ReferenceLabel_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ReferencePanel_Name]() As String
            Get
                Return ResourceManager.GetString("ReferencePanel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SheetNamePanel_Name]() As String
            Get
                Return ResourceManager.GetString("SheetNamePanel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SkipTheItemCheckbox_Name]() As String
            Get
                Return ResourceManager.GetString("SkipTheItemCheckbox_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [SkipTheItemCheckbox_Text]() As String
            Get
                Return ResourceManager.GetString("SkipTheItemCheckbox_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [StatusLabel_Name]() As String
            Get
                Return ResourceManager.GetString("StatusLabel_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Title_Text]() As String
            Get
                Return ResourceManager.GetString("Title_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [txtFileName_Name]() As String
            Get
                Return ResourceManager.GetString("txtFileName_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ViewSampleMetadataButton_Name]() As String
            Get
                Return ResourceManager.GetString("ViewSampleMetadataButton_Name", resourceCulture)
            End Get
        End Property

    End Module
End Namespace

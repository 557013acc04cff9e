' The resource strings of MetadataExportForm (its designer reads Global.My.Resources.Resources.r1SA_Form1_*, its code
' My.Resources.r1SA_Form1_*): no resource file of the first commit holds them. Placeholders, their own names; the two
' extensions, compared with a file name, are the extensions.
Namespace My.Resources
    Partial Friend Module Resources
        Friend ReadOnly Property r1SA_Form1_009ErrorTitle() As String
            Get
                Return NameOf(r1SA_Form1_009ErrorTitle)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_041ExcelSkyMetadataExtractDesignLookupFileSelection() As String
            Get
                Return NameOf(r1SA_Form1_041ExcelSkyMetadataExtractDesignLookupFileSelection)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_042ExtractingMetadata() As String
            Get
                Return NameOf(r1SA_Form1_042ExtractingMetadata)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_043ErrorTitle() As String
            Get
                Return NameOf(r1SA_Form1_043ErrorTitle)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_048GetListOfColumns() As String
            Get
                Return NameOf(r1SA_Form1_048GetListOfColumns)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_050GettingListOfColumns() As String
            Get
                Return NameOf(r1SA_Form1_050GettingListOfColumns)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_070ErrorSource() As String
            Get
                Return NameOf(r1SA_Form1_070ErrorSource)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_074ExtractMetadataProcessName() As String
            Get
                Return NameOf(r1SA_Form1_074ExtractMetadataProcessName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_085BrowseOthersButtonText() As String
            Get
                Return NameOf(r1SA_Form1_085BrowseOthersButtonText)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_086GroupBox3Name() As String
            Get
                Return NameOf(r1SA_Form1_086GroupBox3Name)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_087LblSheetNameText() As String
            Get
                Return NameOf(r1SA_Form1_087LblSheetNameText)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_088StatusLabelName() As String
            Get
                Return NameOf(r1SA_Form1_088StatusLabelName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_090ActionPanelName() As String
            Get
                Return NameOf(r1SA_Form1_090ActionPanelName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_091TxtFileNameName() As String
            Get
                Return NameOf(r1SA_Form1_091TxtFileNameName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_092LblFileNameName() As String
            Get
                Return NameOf(r1SA_Form1_092LblFileNameName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_093LblFileNameText() As String
            Get
                Return NameOf(r1SA_Form1_093LblFileNameText)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_094LblSheetNameName() As String
            Get
                Return NameOf(r1SA_Form1_094LblSheetNameName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_095CboSheetNameName() As String
            Get
                Return NameOf(r1SA_Form1_095CboSheetNameName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_096HiddenSheetButtonName() As String
            Get
                Return NameOf(r1SA_Form1_096HiddenSheetButtonName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_097CmdClearName() As String
            Get
                Return NameOf(r1SA_Form1_097CmdClearName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_098CmdBrowseName() As String
            Get
                Return NameOf(r1SA_Form1_098CmdBrowseName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_100DateColumnsText() As String
            Get
                Return NameOf(r1SA_Form1_100DateColumnsText)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_102OKButtonName() As String
            Get
                Return NameOf(r1SA_Form1_102OKButtonName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_103Label2Name() As String
            Get
                Return NameOf(r1SA_Form1_103Label2Name)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_107CancelButtonText() As String
            Get
                Return NameOf(r1SA_Form1_107CancelButtonText)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_108CmdClearText() As String
            Get
                Return NameOf(r1SA_Form1_108CmdClearText)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_109SheetName() As String
            Get
                Return NameOf(r1SA_Form1_109SheetName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_110SheetNameFound() As String
            Get
                Return NameOf(r1SA_Form1_110SheetNameFound)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_111BatchControlDatesTabbedespecials() As String
            Get
                Return NameOf(r1SA_Form1_111BatchControlDatesTabbedespecials)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_112SampleMetadataDateSpecialcsv() As String
            Get
                Return NameOf(r1SA_Form1_112SampleMetadataDateSpecialcsv)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_113DateFormatMMDDYYYYThhmmss() As String
            Get
                Return NameOf(r1SA_Form1_113DateFormatMMDDYYYYThhmmss)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_114ExcelXlsExtension() As String
            Get
                Return ".xls"
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_115ExcelXlsxExtension() As String
            Get
                Return ".xlsx"
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_116ExcelMetadataDateBrowseFileFilter() As String
            Get
                Return NameOf(r1SA_Form1_116ExcelMetadataDateBrowseFileFilter)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_117BatchControlDatesGeneralExcel() As String
            Get
                Return NameOf(r1SA_Form1_117BatchControlDatesGeneralExcel)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_117ContextMenuStrip1Name() As String
            Get
                Return NameOf(r1SA_Form1_117ContextMenuStrip1Name)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_118CSVToolStripMenuItemName() As String
            Get
                Return NameOf(r1SA_Form1_118CSVToolStripMenuItemName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_118SampleMetadataDateSpecialxlsx() As String
            Get
                Return NameOf(r1SA_Form1_118SampleMetadataDateSpecialxlsx)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_119CSVToolStripMenuItemText() As String
            Get
                Return NameOf(r1SA_Form1_119CSVToolStripMenuItemText)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_120ExcelToolStripMenuItemName() As String
            Get
                Return NameOf(r1SA_Form1_120ExcelToolStripMenuItemName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_121ExcelToolStripMenuItemText() As String
            Get
                Return NameOf(r1SA_Form1_121ExcelToolStripMenuItemText)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_122chkSelectAllName() As String
            Get
                Return NameOf(r1SA_Form1_122chkSelectAllName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_123chkSelectAllText() As String
            Get
                Return NameOf(r1SA_Form1_123chkSelectAllText)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_124Label2Text() As String
            Get
                Return NameOf(r1SA_Form1_124Label2Text)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_125OKButtonText() As String
            Get
                Return NameOf(r1SA_Form1_125OKButtonText)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_126CancelButtonName() As String
            Get
                Return NameOf(r1SA_Form1_126CancelButtonName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_127Label3Name() As String
            Get
                Return NameOf(r1SA_Form1_127Label3Name)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_128MetadataFilePanelName() As String
            Get
                Return NameOf(r1SA_Form1_128MetadataFilePanelName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_129SheetNamePanelName() As String
            Get
                Return NameOf(r1SA_Form1_129SheetNamePanelName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_130ButtonsPanelName() As String
            Get
                Return NameOf(r1SA_Form1_130ButtonsPanelName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_131cmdViewExtractedMetadataName() As String
            Get
                Return NameOf(r1SA_Form1_131cmdViewExtractedMetadataName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_132cmdViewExtractedMetadataText() As String
            Get
                Return NameOf(r1SA_Form1_132cmdViewExtractedMetadataText)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_133Panel16Name() As String
            Get
                Return NameOf(r1SA_Form1_133Panel16Name)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_134ViewSampleMetadataButtonImage() As String
            Get
                Return NameOf(r1SA_Form1_134ViewSampleMetadataButtonImage)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_135ViewSampleMetadataButtonName() As String
            Get
                Return NameOf(r1SA_Form1_135ViewSampleMetadataButtonName)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_136Name() As String
            Get
                Return NameOf(r1SA_Form1_136Name)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_137Text() As String
            Get
                Return NameOf(r1SA_Form1_137Text)
            End Get
        End Property
        Friend ReadOnly Property r1SA_Form1_138lbcolumnsName() As String
            Get
                Return NameOf(r1SA_Form1_138lbcolumnsName)
            End Get
        End Property
    End Module
End Namespace

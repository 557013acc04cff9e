' The string tables of the migration item page (App\Export\Ui\MigrationItemPage: ReportMessages, PageNameConstants,
' the metadata file's tag columns) and of the reference dialogs (ReferenceSelection: ResourceStrings, AppConstants),
' which no file holds: each member is a placeholder, its own name (hidden strings are not decoded). ResourceStrings is
' a class of the dialogs' namespace, so that they do not see the global tables of other parts.

Namespace ReferenceSelection

    Friend NotInheritable Class ResourceStrings
        Public Shared Function [baj]() As String
            Return NameOf([baj])
        End Function
        Public Shared Function [bam]() As String
            Return NameOf([bam])
        End Function
        Public Shared Function [bcu]() As String
            Return NameOf([bcu])
        End Function
        Public Shared Function [bcx]() As String
            Return NameOf([bcx])
        End Function
        Public Shared Function [bgt]() As String
            Return NameOf([bgt])
        End Function
        Public Shared Function [bls]() As String
            Return NameOf([bls])
        End Function
        Public Shared Function [bmk]() As String
            Return NameOf([bmk])
        End Function
        Public Shared Function [bnh]() As String
            Return NameOf([bnh])
        End Function
        Public Shared Function [brv]() As String
            Return NameOf([brv])
        End Function
        Public Shared Function [brw]() As String
            Return NameOf([brw])
        End Function
        Public Shared Function [brx]() As String
            Return NameOf([brx])
        End Function
        Public Shared Function [bse]() As String
            Return NameOf([bse])
        End Function
        Public Shared Function [bsi]() As String
            Return NameOf([bsi])
        End Function
        Public Shared Function [bsm]() As String
            Return NameOf([bsm])
        End Function
        Public Shared Function [cdq]() As String
            Return NameOf([cdq])
        End Function
        Public Shared Function [cdt]() As String
            Return NameOf([cdt])
        End Function
        Public Shared Function [cxp]() As String
            Return NameOf([cxp])
        End Function
        Public Shared Function [cxr]() As String
            Return NameOf([cxr])
        End Function
        Public Shared Function [cyh]() As String
            Return NameOf([cyh])
        End Function
        Public Shared Function [cyl]() As String
            Return NameOf([cyl])
        End Function
        Public Shared Function [cyn]() As String
            Return NameOf([cyn])
        End Function
        Public Shared Function [cyo]() As String
            Return NameOf([cyo])
        End Function
        Public Shared Function [cyr]() As String
            Return NameOf([cyr])
        End Function
        Public Shared Function [cyu]() As String
            Return NameOf([cyu])
        End Function
        Public Shared Function [cyy]() As String
            Return NameOf([cyy])
        End Function
        Public Shared Function [czi]() As String
            Return NameOf([czi])
        End Function
        Public Shared Function [czl]() As String
            Return NameOf([czl])
        End Function
        Public Shared Function [czm]() As String
            Return NameOf([czm])
        End Function
        Public Shared Function [czn]() As String
            Return NameOf([czn])
        End Function
        Public Shared Function [czq]() As String
            Return NameOf([czq])
        End Function
        Public Shared Function [czt]() As String
            Return NameOf([czt])
        End Function
        Public Shared Function [czu]() As String
            Return NameOf([czu])
        End Function
        Public Shared Function [czv]() As String
            Return NameOf([czv])
        End Function
        Public Shared Function [czw]() As String
            Return NameOf([czw])
        End Function
        Public Shared Function [dcm]() As String
            Return NameOf([dcm])
        End Function
        Public Shared Function [ddl]() As String
            Return NameOf([ddl])
        End Function
        Public Shared Function [dih]() As String
            Return NameOf([dih])
        End Function
        Public Shared Function [dio]() As String
            Return NameOf([dio])
        End Function
        Public Shared Function [dit]() As String
            Return NameOf([dit])
        End Function
        Public Shared Function [diu]() As String
            Return NameOf([diu])
        End Function
        Public Shared Function [div]() As String
            Return NameOf([div])
        End Function
        Public Shared Function [diw]() As String
            Return NameOf([diw])
        End Function
        Public Shared Function [dix]() As String
            Return NameOf([dix])
        End Function
        Public Shared Function [diy]() As String
            Return NameOf([diy])
        End Function
        Public Shared Function [diz]() As String
            Return NameOf([diz])
        End Function
        Public Shared Function [dja]() As String
            Return NameOf([dja])
        End Function
        Public Shared Function [djb]() As String
            Return NameOf([djb])
        End Function
        Public Shared Function [djc]() As String
            Return NameOf([djc])
        End Function
        Public Shared Function [djd]() As String
            Return NameOf([djd])
        End Function
        Public Shared Function [dje]() As String
            Return NameOf([dje])
        End Function
        Public Shared Function [djf]() As String
            Return NameOf([djf])
        End Function
        Public Shared Function [djg]() As String
            Return NameOf([djg])
        End Function
        Public Shared Function [djh]() As String
            Return NameOf([djh])
        End Function
        Public Shared Function [dji]() As String
            Return NameOf([dji])
        End Function
        Public Shared Function [djj]() As String
            Return NameOf([djj])
        End Function
        Public Shared Function [djk]() As String
            Return NameOf([djk])
        End Function
        Public Shared Function [djl]() As String
            Return NameOf([djl])
        End Function
        Public Shared Function [djm]() As String
            Return NameOf([djm])
        End Function
        Public Shared Function [djn]() As String
            Return NameOf([djn])
        End Function
        Public Shared Function [djo]() As String
            Return NameOf([djo])
        End Function
        Public Shared Function [djp]() As String
            Return NameOf([djp])
        End Function
        Public Shared Function [djq]() As String
            Return NameOf([djq])
        End Function
        Public Shared Function [djr]() As String
            Return NameOf([djr])
        End Function
        Public Shared Function [djs]() As String
            Return NameOf([djs])
        End Function
        Public Shared Function [djt]() As String
            Return NameOf([djt])
        End Function
        Public Shared Function [dju]() As String
            Return NameOf([dju])
        End Function
        Public Shared Function [djv]() As String
            Return NameOf([djv])
        End Function
        Public Shared Function [djw]() As String
            Return NameOf([djw])
        End Function
        Public Shared Function [djx]() As String
            Return NameOf([djx])
        End Function
        Public Shared Function [djy]() As String
            Return NameOf([djy])
        End Function
        Public Shared Function [djz]() As String
            Return NameOf([djz])
        End Function
        Public Shared Function [dka]() As String
            Return NameOf([dka])
        End Function
        Public Shared Function [dkb]() As String
            Return NameOf([dkb])
        End Function
        Public Shared Function [dkc]() As String
            Return NameOf([dkc])
        End Function
        Public Shared Function [dkd]() As String
            Return NameOf([dkd])
        End Function
        Public Shared Function [dke]() As String
            Return NameOf([dke])
        End Function
        Public Shared Function [dkf]() As String
            Return NameOf([dkf])
        End Function
        Public Shared Function [dkg]() As String
            Return NameOf([dkg])
        End Function
        Public Shared Function [dkh]() As String
            Return NameOf([dkh])
        End Function
        Public Shared Function [dki]() As String
            Return NameOf([dki])
        End Function
        Public Shared Function [dkj]() As String
            Return NameOf([dkj])
        End Function
        Public Shared Function [dkk]() As String
            Return NameOf([dkk])
        End Function
        Public Shared Function [dkl]() As String
            Return NameOf([dkl])
        End Function
        Public Shared Function [dkm]() As String
            Return NameOf([dkm])
        End Function
        Public Shared Function [dkn]() As String
            Return NameOf([dkn])
        End Function
        Public Shared Function [dko]() As String
            Return NameOf([dko])
        End Function
        Public Shared Function [dkp]() As String
            Return NameOf([dkp])
        End Function
        Public Shared Function [dkq]() As String
            Return NameOf([dkq])
        End Function
        Public Shared Function [dkr]() As String
            Return NameOf([dkr])
        End Function
        Public Shared Function [dks]() As String
            Return NameOf([dks])
        End Function
        Public Shared Function [dkt]() As String
            Return NameOf([dkt])
        End Function
        Public Shared Function [µ]() As String
            Return NameOf([µ])
        End Function
        Public Shared Function [Ѕ]() As String
            Return NameOf([Ѕ])
        End Function
    End Class

    Friend NotInheritable Class AppConstants
        Public Shared ReadOnly Property [Field_Reference] As String = NameOf([Field_Reference])
        Public Shared ReadOnly Property [ListURL_PropertyName] As String = NameOf([ListURL_PropertyName])
        Public Shared ReadOnly Property [msg_InvalidURL] As String = NameOf([msg_InvalidURL])
        Public Shared ReadOnly Property [msg_ListURLRequirement] As String = NameOf([msg_ListURLRequirement])
        Public Shared ReadOnly Property [msg_RefColRequirement] As String = NameOf([msg_RefColRequirement])
        Public Shared ReadOnly Property [msg_ReferenceFieldRequirement] As String = NameOf([msg_ReferenceFieldRequirement])
        Public Shared ReadOnly Property [msg_RetrievingListFields] As String = NameOf([msg_RetrievingListFields])
        Public Shared ReadOnly Property [msg_SiteConnection] As String = NameOf([msg_SiteConnection])
        Public Shared ReadOnly Property [msg_SiteReferenceColumnMissing] As String = NameOf([msg_SiteReferenceColumnMissing])
        Public Shared ReadOnly Property [msg_SiteReferenceColumnNameRequirement] As String = NameOf([msg_SiteReferenceColumnNameRequirement])
        Public Shared ReadOnly Property [msg_SiteURLRequirement] As String = NameOf([msg_SiteURLRequirement])
    End Class

End Namespace

Namespace App.Export.Ui

    Friend NotInheritable Class ReportMessages
        Public Shared ReadOnly Property [gFolderName] As String = NameOf([gFolderName])
        Public Shared ReadOnly Property [gGlobal] As String = NameOf([gGlobal])
        Public Shared ReadOnly Property [gListItem] As String = NameOf([gListItem])
        Public Shared ReadOnly Property [gListName] As String = NameOf([gListName])
        Public Shared ReadOnly Property [gshortDate] As String = NameOf([gshortDate])
        Public Shared ReadOnly Property [msgDefaultColumnError] As String = NameOf([msgDefaultColumnError])
        Public Shared ReadOnly Property [msgDefaultFolderName] As String = NameOf([msgDefaultFolderName])
        Public Shared ReadOnly Property [msgFolderName] As String = NameOf([msgFolderName])
        Public Shared ReadOnly Property [msgGlobal] As String = NameOf([msgGlobal])
        Public Shared ReadOnly Property [msgLibRadioLoadFail] As String = NameOf([msgLibRadioLoadFail])
        Public Shared ReadOnly Property [msgMigrationOptionsForMetadataFailure] As String = NameOf([msgMigrationOptionsForMetadataFailure])
        Public Shared ReadOnly Property [msgNewItemExamplePresets] As String = NameOf([msgNewItemExamplePresets])
        Public Shared ReadOnly Property [msgNewItemPresets] As String = NameOf([msgNewItemPresets])
        Public Shared ReadOnly Property [msgNone] As String = NameOf([msgNone])
        Public Shared ReadOnly Property [msgSaveError] As String = NameOf([msgSaveError])
        Public Shared ReadOnly Property [msgSelectedLibrary] As String = NameOf([msgSelectedLibrary])
        Public Shared ReadOnly Property [msgValidationError] As String = NameOf([msgValidationError])
        Public Shared ReadOnly Property [tagLibraryName] As String = NameOf([tagLibraryName])
        Public Shared ReadOnly Property [tagVersion] As String = NameOf([tagVersion])
        Public Shared ReadOnly Property [tagdate] As String = NameOf([tagdate])
    End Class

    Friend NotInheritable Class PageNameConstants
        Public Shared ReadOnly Property [PAGE_NAME_ExportExportMigrationOptionsPage] As String = NameOf([PAGE_NAME_ExportExportMigrationOptionsPage])
    End Class

    Friend Module MetadataFileTags
        Public ReadOnly Property [tagFileName] As String = NameOf([tagFileName])
        Public ReadOnly Property [tagFileList] As String = NameOf([tagFileList])
        Public ReadOnly Property [tagFileDateTime] As String = NameOf([tagFileDateTime])
    End Module

End Namespace

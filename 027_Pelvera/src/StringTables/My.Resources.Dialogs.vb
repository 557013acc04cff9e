' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace My.Resources
    Public NotInheritable Class Dialogs
        Public Shared Function [Access](ParamArray args As Object()) As String
            Return NameOf([Access])
        End Function
        Public Shared Function [AfterMigration](ParamArray args As Object()) As String
            Return NameOf([AfterMigration])
        End Function
        Public Shared Function [AllowtoDeleteTheFileAlreadyExists](ParamArray args As Object()) As String
            Return NameOf([AllowtoDeleteTheFileAlreadyExists])
        End Function
        Public Shared Function [AutomaticFileLocation](ParamArray args As Object()) As String
            Return NameOf([AutomaticFileLocation])
        End Function
        Public Shared Function [BackupDestinationPathLabel](ParamArray args As Object()) As String
            Return NameOf([BackupDestinationPathLabel])
        End Function
        Public Shared Function [CROP](ParamArray args As Object()) As String
            Return NameOf([CROP])
        End Function
        Public Shared Function [CSSToUpload](ParamArray args As Object()) As String
            Return NameOf([CSSToUpload])
        End Function
        Public Shared Function [CSSUploader](ParamArray args As Object()) As String
            ' A file dialog's filter (Wizard/Pages/PostMigrationSettingsPage's designer): its name as a valid filter.
            Return NameOf([CSSUploader]) & "|*.*"
        End Function
        Public Shared Function [CSV](ParamArray args As Object()) As String
            Return NameOf([CSV])
        End Function
        Public Shared Function [CustomImportSourceSettingsTargetLocation](ParamArray args As Object()) As String
            Return NameOf([CustomImportSourceSettingsTargetLocation])
        End Function
        Public Shared Function [DescriptionLabel](ParamArray args As Object()) As String
            Return NameOf([DescriptionLabel])
        End Function
        Public Shared Function [Ellipses](ParamArray args As Object()) As String
            Return NameOf([Ellipses])
        End Function
        Public Shared Function [Excel](ParamArray args As Object()) As String
            Return NameOf([Excel])
        End Function
        Public Shared Function [ExcelUnicodeTextTypeName](ParamArray args As Object()) As String
            Return NameOf([ExcelUnicodeTextTypeName])
        End Function
        Public Shared Function [FileConnectorProperties](ParamArray args As Object()) As String
            Return NameOf([FileConnectorProperties])
        End Function
        Public Shared Function [FileConnectorSettingsFormDescription](ParamArray args As Object()) As String
            Return NameOf([FileConnectorSettingsFormDescription])
        End Function
        Public Shared Function [FileConnectorSettingsFormTitle](ParamArray args As Object()) As String
            Return NameOf([FileConnectorSettingsFormTitle])
        End Function
        Public Shared Function [GenericSource](ParamArray args As Object()) As String
            Return NameOf([GenericSource])
        End Function
        Public Shared Function [ImportCustomProfileImportSourceLoactionSettingsDialog](ParamArray args As Object()) As String
            Return NameOf([ImportCustomProfileImportSourceLoactionSettingsDialog])
        End Function
        Public Shared Function [LibraryDocItlDropDown](ParamArray args As Object()) As String
            Return NameOf([LibraryDocItlDropDown])
        End Function
        Public Shared Function [LibraryOutlookDropDown](ParamArray args As Object()) As String
            Return NameOf([LibraryOutlookDropDown])
        End Function
        Public Shared Function [MSSans](ParamArray args As Object()) As String
            Return NameOf([MSSans])
        End Function
        Public Shared Function [ManageCustomImportFileImportSourceDialog](ParamArray args As Object()) As String
            Return NameOf([ManageCustomImportFileImportSourceDialog])
        End Function
        Public Shared Function [ManageCustomProfileImportSourceLoactionSettingsDialog](ParamArray args As Object()) As String
            Return NameOf([ManageCustomProfileImportSourceLoactionSettingsDialog])
        End Function
        Public Shared Function [MoveMigrateFileLabel](ParamArray args As Object()) As String
            Return NameOf([MoveMigrateFileLabel])
        End Function
        Public Shared Function [Moved](ParamArray args As Object()) As String
            Return NameOf([Moved])
        End Function
        Public Shared Function [MovedWithDate](ParamArray args As Object()) As String
            Return NameOf([MovedWithDate])
        End Function
        Public Shared Function [NewItemCreationDialogImageBrowse](ParamArray args As Object()) As String
            Return NameOf([NewItemCreationDialogImageBrowse])
        End Function
        Public Shared Function [No](ParamArray args As Object()) As String
            Return NameOf([No])
        End Function
        Public Shared Function [TargetLocation](ParamArray args As Object()) As String
            Return NameOf([TargetLocation])
        End Function
        Public Shared Function [TimeStampFolder](ParamArray args As Object()) As String
            Return NameOf([TimeStampFolder])
        End Function
        Public Shared Function [Yes](ParamArray args As Object()) As String
            Return NameOf([Yes])
        End Function
        Public Shared Function [bjq](ParamArray args As Object()) As String
            Return NameOf([bjq])
        End Function
        Public Shared Function [cio](ParamArray args As Object()) As String
            Return NameOf([cio])
        End Function
        Public Shared Function [ciw](ParamArray args As Object()) As String
            Return NameOf([ciw])
        End Function
        Public Shared Function [cix](ParamArray args As Object()) As String
            Return NameOf([cix])
        End Function
        Public Shared Function [csy](ParamArray args As Object()) As String
            Return NameOf([csy])
        End Function
        Public Shared Function [csz](ParamArray args As Object()) As String
            Return NameOf([csz])
        End Function
        Public Shared Function [cta](ParamArray args As Object()) As String
            Return NameOf([cta])
        End Function
        Public Shared Function [ctb](ParamArray args As Object()) As String
            Return NameOf([ctb])
        End Function
        Public Shared Function [ctc](ParamArray args As Object()) As String
            Return NameOf([ctc])
        End Function
        Public Shared Function [ctd](ParamArray args As Object()) As String
            Return NameOf([ctd])
        End Function
        Public Shared Function [cte](ParamArray args As Object()) As String
            Return NameOf([cte])
        End Function
        Public Shared Function [ctf](ParamArray args As Object()) As String
            Return NameOf([ctf])
        End Function
        Public Shared Function [ctg](ParamArray args As Object()) As String
            Return NameOf([ctg])
        End Function
        Public Shared Function [cth](ParamArray args As Object()) As String
            Return NameOf([cth])
        End Function
        Public Shared Function [cti](ParamArray args As Object()) As String
            Return NameOf([cti])
        End Function
        Public Shared Function [ctj](ParamArray args As Object()) As String
            Return NameOf([ctj])
        End Function
        Public Shared Function [ctk](ParamArray args As Object()) As String
            Return NameOf([ctk])
        End Function
        Public Shared Function [ctl](ParamArray args As Object()) As String
            Return NameOf([ctl])
        End Function
        Public Shared Function [ctm](ParamArray args As Object()) As String
            Return NameOf([ctm])
        End Function
        Public Shared Function [ctn](ParamArray args As Object()) As String
            Return NameOf([ctn])
        End Function
        Public Shared Function [cto](ParamArray args As Object()) As String
            Return NameOf([cto])
        End Function
        Public Shared Function [ctp](ParamArray args As Object()) As String
            Return NameOf([ctp])
        End Function
        Public Shared Function [ctq](ParamArray args As Object()) As String
            Return NameOf([ctq])
        End Function
        Public Shared Function [ctr](ParamArray args As Object()) As String
            Return NameOf([ctr])
        End Function
        Public Shared Function [cts](ParamArray args As Object()) As String
            Return NameOf([cts])
        End Function
        Public Shared Function [ctt](ParamArray args As Object()) As String
            Return NameOf([ctt])
        End Function
        Public Shared Function [ctu](ParamArray args As Object()) As String
            Return NameOf([ctu])
        End Function
        Public Shared Function [ctv](ParamArray args As Object()) As String
            Return NameOf([ctv])
        End Function
        Public Shared Function [dzi](ParamArray args As Object()) As String
            Return NameOf([dzi])
        End Function
        Public Shared Function [nextPanel](ParamArray args As Object()) As String
            Return NameOf([nextPanel])
        End Function
        Public Shared Function [ni](ParamArray args As Object()) As String
            Return NameOf([ni])
        End Function
        Public Shared Function [nk](ParamArray args As Object()) As String
            Return NameOf([nk])
        End Function
        Public Shared Function [rh](ParamArray args As Object()) As String
            Return NameOf([rh])
        End Function
        Public Shared Function [ªџ](ParamArray args As Object()) As String
            Return NameOf([ªџ])
        End Function
        Public Shared Function [º](ParamArray args As Object()) As String
            Return NameOf([º])
        End Function
        Public Shared Function [Έ](ParamArray args As Object()) As String
            Return NameOf([Έ])
        End Function
        Public Shared Function [Ώ](ParamArray args As Object()) As String
            Return NameOf([Ώ])
        End Function
        Public Shared Function [ϊ](ParamArray args As Object()) As String
            Return NameOf([ϊ])
        End Function
        Public Shared Function [Ё](ParamArray args As Object()) As String
            Return NameOf([Ё])
        End Function
        Public Shared Function [ОбСтраницаПодключения](ParamArray args As Object()) As String
            Return NameOf([ОбСтраницаПодключения])
        End Function
        Public Shared Function [б](ParamArray args As Object()) As String
            Return NameOf([б])
        End Function
        Public Shared Function [е](ParamArray args As Object()) As String
            Return NameOf([е])
        End Function
        Public Shared Function [ж](ParamArray args As Object()) As String
            Return NameOf([ж])
        End Function
        Public Shared Function [з](ParamArray args As Object()) As String
            Return NameOf([з])
        End Function
        Public Shared Function [и](ParamArray args As Object()) As String
            Return NameOf([и])
        End Function
        Public Shared Function [й](ParamArray args As Object()) As String
            Return NameOf([й])
        End Function
        Public Shared Function [к](ParamArray args As Object()) As String
            Return NameOf([к])
        End Function
        Public Shared Function [л](ParamArray args As Object()) As String
            Return NameOf([л])
        End Function
        Public Shared Function [м](ParamArray args As Object()) As String
            Return NameOf([м])
        End Function
        Public Shared Function [н](ParamArray args As Object()) As String
            Return NameOf([н])
        End Function
        Public Shared Function [о](ParamArray args As Object()) As String
            Return NameOf([о])
        End Function
        Public Shared Function [п](ParamArray args As Object()) As String
            Return NameOf([п])
        End Function
        Public Shared Function [р](ParamArray args As Object()) As String
            Return NameOf([р])
        End Function
        Public Shared Function [с](ParamArray args As Object()) As String
            Return NameOf([с])
        End Function
        Public Shared Function [т](ParamArray args As Object()) As String
            Return NameOf([т])
        End Function
        Public Shared Function [у](ParamArray args As Object()) As String
            Return NameOf([у])
        End Function
        Public Shared Function [ф](ParamArray args As Object()) As String
            Return NameOf([ф])
        End Function
        Public Shared Function [ц](ParamArray args As Object()) As String
            Return NameOf([ц])
        End Function
        Public Shared Function [ч](ParamArray args As Object()) As String
            Return NameOf([ч])
        End Function
        Public Shared Function [ш](ParamArray args As Object()) As String
            Return NameOf([ш])
        End Function
        Public Shared Function [щ](ParamArray args As Object()) As String
            Return NameOf([щ])
        End Function
        Public Shared Function [ъ](ParamArray args As Object()) As String
            Return NameOf([ъ])
        End Function
        Public Shared Function [ы](ParamArray args As Object()) As String
            Return NameOf([ы])
        End Function
        Public Shared Function [ь](ParamArray args As Object()) As String
            Return NameOf([ь])
        End Function
        Public Shared Function [э](ParamArray args As Object()) As String
            Return NameOf([э])
        End Function
        Public Shared Function [ю](ParamArray args As Object()) As String
            Return NameOf([ю])
        End Function
        Public Shared Function [я](ParamArray args As Object()) As String
            Return NameOf([я])
        End Function
        Public Shared Function [ђ](ParamArray args As Object()) As String
            Return NameOf([ђ])
        End Function
        Public Shared Function [ѓ](ParamArray args As Object()) As String
            Return NameOf([ѓ])
        End Function
        Public Shared Function [є](ParamArray args As Object()) As String
            Return NameOf([є])
        End Function
        Public Shared Function [ѕ](ParamArray args As Object()) As String
            Return NameOf([ѕ])
        End Function
        Public Shared Function [і](ParamArray args As Object()) As String
            Return NameOf([і])
        End Function
        Public Shared Function [ї](ParamArray args As Object()) As String
            Return NameOf([ї])
        End Function
        Public Shared Function [ј](ParamArray args As Object()) As String
            Return NameOf([ј])
        End Function
        Public Shared Function [љ](ParamArray args As Object()) As String
            Return NameOf([љ])
        End Function
        Public Shared Function [ћ](ParamArray args As Object()) As String
            Return NameOf([ћ])
        End Function
        Public Shared Function [ң](ParamArray args As Object()) As String
            Return NameOf([ң])
        End Function
    End Class
End Namespace

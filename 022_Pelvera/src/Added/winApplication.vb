' The updater's application mode that the multi-line values dialog (MutlilineMetadataValuesDialog) hands its
' status updater as "supports cancel"; missing from the first commit, written from that caller. Its twin of
' another version (BdcRecordLookup/MultiLineInputForm) passes True there: the status dialog offers Cancel.
Friend Module winApplication

    Friend ReadOnly Property Mode As Boolean
        Get
            Return True
        End Get
    End Property

End Module

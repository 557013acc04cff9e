' String table that the code reads and that no file holds: each member returns its own name (placeholder).

Namespace XPExportToFile
    Friend NotInheritable Class Traversal
        Public Shared Function [fapplyall]() As String
            Return NameOf([fapplyall])
        End Function
        Public Shared Function [fbannertext]() As String
            Return NameOf([fbannertext])
        End Function
        Public Shared Function [flibraryerrortext]() As String
            Return NameOf([flibraryerrortext])
        End Function
        Public Shared Function [fmerge]() As String
            Return NameOf([fmerge])
        End Function
        Public Shared Function [folderTitle]() As String
            Return NameOf([folderTitle])
        End Function
        Public Shared Function [freplace]() As String
            Return NameOf([freplace])
        End Function
        Public Shared Function [isFolderQuestion]() As String
            Return NameOf([isFolderQuestion])
        End Function
        Public Shared Function [isLibraryQuestion]() As String
            Return NameOf([isLibraryQuestion])
        End Function
        Public Shared Function [libApplyAll]() As String
            Return NameOf([libApplyAll])
        End Function
        Public Shared Function [libBannerText]() As String
            Return NameOf([libBannerText])
        End Function
        Public Shared Function [libMerge]() As String
            Return NameOf([libMerge])
        End Function
        Public Shared Function [libReplace]() As String
            Return NameOf([libReplace])
        End Function
        Public Shared Function [libSkipacess]() As String
            Return NameOf([libSkipacess])
        End Function
        Public Shared Function [newversion]() As String
            Return NameOf([newversion])
        End Function
        Public Shared Function [noLibraryText]() As String
            Return NameOf([noLibraryText])
        End Function
        Public Shared Function [replace]() As String
            Return NameOf([replace])
        End Function
        Public Shared Function [sapplyall]() As String
            Return NameOf([sapplyall])
        End Function
        Public Shared Function [showmsg]() As String
            Return NameOf([showmsg])
        End Function
        Public Shared Function [siteTitle]() As String
            Return NameOf([siteTitle])
        End Function
        Public Shared Function [sitebannertext]() As String
            Return NameOf([sitebannertext])
        End Function
        Public Shared Function [skip]() As String
            Return NameOf([skip])
        End Function
        Public Shared Function [skipacess]() As String
            Return NameOf([skipacess])
        End Function
        Public Shared Function [smerge]() As String
            Return NameOf([smerge])
        End Function
        Public Shared Function [sreplace]() As String
            Return NameOf([sreplace])
        End Function
        Public Shared Function [waitlabel]() As String
            Return NameOf([waitlabel])
        End Function
    End Class
End Namespace

Namespace Pelvera.XPlica.UIManagement
    Friend NotInheritable Class FileName
        Public Shared Function [EXPORT_CONDITIONS_DIALOG]() As String
            Return NameOf([EXPORT_CONDITIONS_DIALOG])
        End Function
    End Class
End Namespace

Namespace Pelvera.XPlica
    Friend Module ConversionStrings
        Public Function [XPLICA_CONVERSION_STRING]() As String
            Return NameOf([XPLICA_CONVERSION_STRING])
        End Function
    End Module
End Namespace

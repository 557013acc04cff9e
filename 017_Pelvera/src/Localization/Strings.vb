Namespace Localization
    ''' <summary>
    ''' String table Localization.Strings: the first commit calls it but does not hold it. Each member is a
    ''' placeholder that returns its own name.
    ''' </summary>
    Friend NotInheritable Class Strings

        Private Sub New()
        End Sub

        Friend Shared Function AlternateEditionCode() As String
            Return NameOf(AlternateEditionCode)
        End Function

        Friend Shared Function AlternateEditionName() As String
            Return NameOf(AlternateEditionName)
        End Function

        Friend Shared Function BuildSeparator() As String
            Return NameOf(BuildSeparator)
        End Function

        Friend Shared Function DataFolderSuffix() As String
            Return NameOf(DataFolderSuffix)
        End Function

        Friend Shared Function DataRootFolder() As String
            Return NameOf(DataRootFolder)
        End Function

        Friend Shared Function DefaultCopyright() As String
            Return NameOf(DefaultCopyright)
        End Function

        Friend Shared Function DefaultCopyrightNotice() As String
            Return NameOf(DefaultCopyrightNotice)
        End Function

        Friend Shared Function DefaultEditionCode() As String
            Return NameOf(DefaultEditionCode)
        End Function

        Friend Shared Function EditionLogMessage() As String
            Return NameOf(EditionLogMessage)
        End Function

        Friend Shared Function EditionRegistryKey() As String
            Return NameOf(EditionRegistryKey)
        End Function

        Friend Shared Function EditionValueName() As String
            Return NameOf(EditionValueName)
        End Function

        Friend Shared Function EvalNoticeText() As String
            Return NameOf(EvalNoticeText)
        End Function

        Friend Shared Function EvalTitleSuffix() As String
            Return NameOf(EvalTitleSuffix)
        End Function

        Friend Shared Function LogSourceName() As String
            Return NameOf(LogSourceName)
        End Function

        Friend Shared Function StandardEditionName() As String
            Return NameOf(StandardEditionName)
        End Function

        Friend Shared Function VersionFolderPrefix() As String
            Return NameOf(VersionFolderPrefix)
        End Function

        Friend Shared Function VersionFormat() As String
            Return NameOf(VersionFormat)
        End Function

        Friend Shared Function VersionPrefix() As String
            Return NameOf(VersionPrefix)
        End Function
    End Class
End Namespace

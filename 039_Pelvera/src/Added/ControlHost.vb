' The page host of the export wizard pages in App\Export\Ui (ControlHost.*), declared nowhere and written from those
' pages: the stored credential profiles are part 016's ProfileManagerBase (as AppHost.CredentialStore), user names
' are split as the profile store splits them, the program's folders are the folder of the program, the sheets of a
' metadata file are read as part 035's FileInfoFetcher reads them, and the owner/update handle that a page sets on
' entering its Load and clears on leaving it is the window update lock (WizardViews.NativeMethods.LockWindowUpdate).
Imports System.Net
Imports Pelvera.DMS

Namespace ControlHost

    ''' <summary>The one stored-profile store, AppHost.CredentialStore, under the name these pages call.</summary>
    Public NotInheritable Class CredentialStore : Inherits AppHost.CredentialStore : End Class

    Partial Public NotInheritable Class CredentialParser

        Private Sub New()
        End Sub

        ''' <summary>Splits DOMAIN\user or user@domain; False when the text holds no user.</summary>
        Public Shared Function TrySplitUserName(ByVal fullName As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return ProfileManagerBase.SplitUserAndDomain(fullName, userName, domainName)
        End Function

        Public Shared Function SplitUserName(ByVal fullName As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return ProfileManagerBase.SplitUserAndDomain(fullName, userName, domainName)
        End Function

        Public Shared Function GetApplicationDirectory() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

        Public Shared Function GetStartupDirectory() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

        Public Shared Function GetInstallPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

        Public Shared Function InstallFolder() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

        Public Shared Function GetHelpDirectory() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

    End Class

    Public NotInheritable Class SheetListLoader

        Private Sub New()
        End Sub

        Public Shared Function GetSheetNames(ByVal filePath As String) As List(Of String)
            Return Pelvera.XPlica.FileInfoFetcher.GetSheetNames(filePath)
        End Function

    End Class

    Public NotInheritable Class WindowUpdateLock

        Private Sub New()
        End Sub

        Public Shared Function LockWindowUpdate(ByVal handle As IntPtr) As Boolean
            Return WizardViews.NativeMethods.LockWindowUpdate(handle)
        End Function

    End Class

    Public NotInheritable Class DialogOwner

        Private Sub New()
        End Sub

        Public Shared Function SetHandle(ByVal handle As IntPtr) As Boolean
            Return WizardViews.NativeMethods.LockWindowUpdate(handle)
        End Function

    End Class

    Public NotInheritable Class ActiveWindow

        Private Sub New()
        End Sub

        Public Shared Function SetOwner(ByVal handle As IntPtr) As Boolean
            Return WizardViews.NativeMethods.LockWindowUpdate(handle)
        End Function

    End Class

    Public NotInheritable Class Current

        Private Sub New()
        End Sub

        Public Shared Function SetOwnerHandle(ByVal handle As IntPtr) As Boolean
            Return WizardViews.NativeMethods.LockWindowUpdate(handle)
        End Function

    End Class

    Public NotInheritable Class NativeMethods

        Private Sub New()
        End Sub

        Public Shared Function SetForegroundWindow(ByVal handle As IntPtr) As Boolean
            Return WizardViews.NativeMethods.LockWindowUpdate(handle)
        End Function

    End Class

    Public NotInheritable Class WindowText

        Private Sub New()
        End Sub

        Public Shared Function SetWindowText(ByVal handle As IntPtr) As Boolean
            Return WizardViews.NativeMethods.LockWindowUpdate(handle)
        End Function

    End Class

    Public NotInheritable Class WindowPaintLock

        Private Sub New()
        End Sub

        Public Shared Function LockWindowPainting(ByVal handle As IntPtr) As Boolean
            Return WizardViews.NativeMethods.LockWindowUpdate(handle)
        End Function

    End Class

End Namespace

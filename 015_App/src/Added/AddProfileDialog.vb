' The add-profile dialog that the profile manager opens is the first commit's ProfileDialog (its UserName is read
' after OK; the profile is stored on OK), under the name the profile manager calls it.
Namespace ItemImport

    Public Class AddProfileDialog
        Inherits Pelvera.XPlica.UIManagement.Dialogs.ProfileDialog

    End Class

End Namespace

' The site pages (SiteConnectionPage, SiteCredentialsPage, BatchSourcePage) open the same dialog as
' SearchResultsUI.ConnectionDialog (add a profile, then they reload their profile lists).
Namespace SearchResultsUI

    Public Class ConnectionDialog
        Inherits ItemImport.AddProfileDialog

    End Class

End Namespace

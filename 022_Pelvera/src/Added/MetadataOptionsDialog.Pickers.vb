' What the metadata options dialog (MetadataOptionsDialog) and its value pickers name and no file of the first commit
' holds, written from them:
'  - Pelvera.DMS.Providers.HyperLinkFieldFormProvider(web, single): the user and lookup picker, 032's
'    PeoplePickerDialog(web, simple) under that name; LookupValues = the picked principals (People).
'  - winApplication.Mode: whether the multi-line picker's progress window can be cancelled (as the dialogs of this part
'    create theirs: no).
Namespace Pelvera.DMS.Providers

    Public Class HyperLinkFieldFormProvider
        Inherits Pelvera.SharePoint.Remoting.UI.PeoplePickerDialog

        Public Sub New(ByVal web As Pelvera.SharePoint.Remoting.SPWeb, ByVal singlePick As Boolean)
            MyBase.New(web, singlePick)
        End Sub

        Public ReadOnly Property LookupValues As List(Of Pelvera.SharePoint.Remoting.UI.Principal)
            Get
                Return People
            End Get
        End Property

    End Class

End Namespace

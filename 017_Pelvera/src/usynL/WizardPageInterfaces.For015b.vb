' More names that 015's search rule wizard pages give the wizard's types: WizardFramework.WizardPage (the button
' flags, as the other page interfaces), usynL.IMetadataFileView (the batch page's sign-in to the metadata file)
' and usynL.WizardState (declared by the metadata page, no member called). Written from those pages.
Imports Pelvera.Windows.Application.UI

Namespace WizardFramework

Public Interface WizardPage
    Inherits IWizardViewTransition
End Interface

End Namespace

Namespace usynL

''' <summary>The account that a page reads its metadata file with.</summary>
Public Interface IMetadataFileView
    ReadOnly Property UserName As String
    ReadOnly Property DomainName As String
    ReadOnly Property Password As Integer
End Interface

Public Class WizardState
End Class

End Namespace

Imports Pelvera.Windows.Application
Namespace App.Dialogs
Public Class sMYSL
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub LoadProductInfo()
        Dim strLicDescription As String = String.Empty
        Me.ProductNameLabel.Text = Usage.Product.FullName + Usage.Product.EditionName
        Me.VersionLabel.Text = StringTable.Text3870L18() + Usage.Product.Version
        Me.CopyRightLabel.Text = Usage.Product.CopyRight + StringTable.Text24L4() + Usage.Product.Contact
        ' These three license types share one wording: customer name, license name and
        ' description. A type that matches no branch leaves the license label empty.
        If Usage.Product.LicenseType = StringTable.Text21156L26() Or Usage.Product.LicenseType = StringTable.Text20648L28() Or Usage.Product.LicenseType = StringTable.Text20258L22() Then
            strLicDescription = StringTable.Text4956L62() + Usage.Product.CustomerName + StringTable.Text8770L6() + Usage.Product.LicenseDisplayName + StringTable.Text4176L6() + Usage.Product.LicenseDescription
        ElseIf Usage.Product.LicenseType = StringTable.Ф() Then
            strLicDescription = Usage.Product.LicenseDescription + StringTable.Text8770L6() + Usage.Product.LicenseDisplayName + StringTable.Text2126L2()
        ElseIf Usage.Product.LicenseType = StringTable.Text3894L36() Then
            ' This wording adds the edition only when it is non-empty, then the validity start and
            ' end dates, the customer and the description.
            strLicDescription = StringTable.Text17676L28() + Usage.Product.LicenseDisplayName
            If Not String.IsNullOrEmpty(Usage.Product.LicenseEdition) Then
                strLicDescription = strLicDescription + StringTable.Ҝ() + Usage.Product.LicenseEdition + StringTable.Text2126L2()
            End If
            strLicDescription = strLicDescription + StringTable.Text24L4() + Usage.Product.ValidFromDisplayName + StringTable.Text20L4() + Usage.Product.ValidFromDate + StringTable.Text24L4() + Usage.Product.ValidUntilDisplayName + StringTable.Text20L4() + Usage.Product.ValidUntilDate + StringTable.Text3230L62() + Usage.Product.CustomerName + StringTable.Text24L4() + Usage.Product.LicenseDescription
        End If
        Me.LicenseInfoLabel.Text = strLicDescription
    End Sub

    Public Sub SetActionText(ByVal strMessage As String)
        ActionLabel.Text = strMessage
        ' Refresh repaints the label immediately, so the message shows even while the caller keeps
        ' the UI thread busy.
        ActionLabel.Refresh()
    End Sub

End Class
End Namespace

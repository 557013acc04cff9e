Namespace App.Filters
Partial Friend Class DescriptionForm

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Any code using DescriptionLabel must follow InitializeComponent, which creates it.
    ''' </summary>
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

End Class
End Namespace

Namespace App.Filters
Partial Friend Class DescriptionDialog

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Label text is read from this class's resources during InitializeComponent.
    ''' </summary>
    Public Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

End Class
End Namespace

Namespace ActivityExport
Partial Class FormatOptionsDialog

    ''' <summary>
    ''' Every combo box starts with no item selected until a caller sets one.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

End Class
End Namespace

Namespace Pelvera.XPlica

    Partial Class ActivityPageView

        Private Sub InitializeComponent()

            Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, _
                System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "ActivityPageView"
            Me.Size = New System.Drawing.Size(476, 256)

        End Sub

    End Class

End Namespace

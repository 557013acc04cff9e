Namespace App.Lists
Partial Class FilterListView
    Inherits System.Windows.Forms.ListView

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.HideSelection = False
        Me.Size = New System.Drawing.Size(204, 296)
    End Sub

End Class
End Namespace

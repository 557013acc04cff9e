Namespace Forms
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Private WithEvents ActivityGrid As IActivityGrid
End Class
End Namespace

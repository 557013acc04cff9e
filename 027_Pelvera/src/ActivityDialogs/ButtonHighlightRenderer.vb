Namespace ActivityDialogs
''' <summary>
''' Paints ToolStrip items with white text by default, and gives a button a GhostWhite background
''' with SteelBlue text while its late-bound flag is true.
''' </summary>
Friend Class ButtonHighlightRenderer
    Inherits  System.Windows.Forms.ToolStripProfessionalRenderer
    Protected Overrides Sub InitializeItem(item As System.Windows.Forms.ToolStripItem)
        MyBase.InitializeItem(item)
        item.ForeColor = Color.White
    End Sub
    Protected Overrides Sub Initialize(item As System.Windows.Forms.ToolStrip)
        MyBase.Initialize(item)
        item.ForeColor = Color.White
    End Sub
    Protected Overrides Sub OnRenderButtonBackground(e As ToolStripItemRenderEventArgs)
        If Not e.Item.Selected Then
            MyBase.OnRenderButtonBackground(e)
        Else
            Dim tsbutton As Object = TryCast(e.Item, ToolStripButton)
            If (tsbutton IsNot Nothing) AndAlso (TypeOf tsbutton Is ToolStripButton) Then
                Dim rc As New Rectangle(0, 0, e.Item.Size.Width - 1, e.Item.Size.Height - 1)
                If Not CallByName(tsbutton, TaskWizard.ResourceStrings.egg(), CallType.Get) Then e.Item.ForeColor = Color.White
            End If
        End If
        Dim tsb As Object = TryCast(e.Item, ToolStripButton)
        ' CallByName reads the property named by TaskWizard.ResourceStrings.egg() and converts the
        ' result to Boolean. A value that cannot convert throws.
        If tsb IsNot Nothing AndAlso CallByName(tsb, TaskWizard.ResourceStrings.egg(), CallType.Get) Then
            ' The rectangle is one pixel narrower and shorter so the outline stays inside the
            ' item.
            Dim rc As New Rectangle(0, 0, e.Item.Size.Width - 1, e.Item.Size.Height - 1)
            e.Graphics.FillRectangle(Brushes.GhostWhite, rc)
            e.Graphics.DrawRectangle(Pens.GhostWhite, rc)
            e.Item.ForeColor = Color.SteelBlue
        ElseIf tsb IsNot Nothing AndAlso Not CallByName(tsb, TaskWizard.ResourceStrings.egg(), CallType.Get) Then
            e.Item.ForeColor = Color.White
        End If
    End Sub
    Protected Overrides Sub OnRenderItemBackground(e As ToolStripItemRenderEventArgs)
        MyBase.OnRenderItemBackground(e)

    End Sub
End Class
End Namespace

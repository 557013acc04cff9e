' The mapping value dialog's (MappingWizard.SetValueForm) grouped source list, which no file holds: 020's
' GroupingCombobox (items listed under the group their GroupMember property names; the highlighted item) under the name
' the dialog's designer creates it by, with the setters the dialog calls by hashed names.
Namespace Controls2

    Public Class MappingComboBox
        Inherits Pelvera.DocKIT.Controls.GroupingCombobox

        Public Sub SetDrawMode(ByVal mode As DrawMode)
            Me.DrawMode = mode
        End Sub
    End Class

End Namespace

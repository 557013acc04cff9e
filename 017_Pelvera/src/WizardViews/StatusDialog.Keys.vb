Namespace WizardViews
    Partial Public Class StatusDialog
        ''' <summary>
        ''' Joins the dialog name and a control name into a resource key (string-table
        ''' placeholder: returns its own name).
        ''' </summary>
        Private Shared ReadOnly Property stackTrackSeparator() As String
            Get
                Return NameOf(stackTrackSeparator)
            End Get
        End Property
    End Class
End Namespace

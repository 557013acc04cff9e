' What TaskWizard/TaskWizardForm reads and that no file holds: its resource
' texts (Resx.GetString: the resource file is not in the first commit, so each text is its key), and the two
' settings flags it sets on the task it opens.
Namespace TaskWizard

    ''' <summary>The wizard's resource texts, by key (placeholders: each is its key).</summary>
    Public NotInheritable Class Resx
        Public Shared Function GetString(ByVal key As String) As String
            Return key
        End Function
    End Class

End Namespace

Namespace ImportModel

    Partial Public Class ContentSource

        Private _fireEventOnTargetProperties As Boolean
        Private _isNewTaskSettings As Boolean

        ''' <summary>Whether changes of the destination's properties are reported (off for a designer's task).</summary>
        Public Sub FireEventOnTargetProperties(ByVal value As Boolean)
            _fireEventOnTargetProperties = value
        End Sub

        ''' <summary>Marks the settings as those of a new task (a copy, saved under its new name).</summary>
        Public Sub IsNewTaskSettings(ByVal value As Boolean)
            _isNewTaskSettings = value
        End Sub

    End Class

End Namespace

' Records which task type and description the user picks, exposed through two read-only
' properties. Each selection handler overwrites both fields together from Tasks.Resources2 so they
' always form a matching pair. Hovering either button changes the cursor, and Escape closes the
' form.
Namespace ActivityLogViewer
Public Class TaskTypeDialog

    ''' <summary>
    ''' These defaults equal what EditButton_Click sets, so the properties return the edit type and
    ''' first edit description even if no button is clicked.
    ''' </summary>
    Private _selectedTaskType As String = Tasks.Resources2.EditTaskType()
    Private _selectedTaskDescription As String = Tasks.Resources2.EditTaskDescription1()
    Public ReadOnly Property SelectedTaskType() As String
        Get
            Return _selectedTaskType
        End Get
    End Property
    Public ReadOnly Property SelectedTaskDescription() As String
        Get
            Return _selectedTaskDescription
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub EditButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditButton.Click
        _selectedTaskType = Tasks.Resources2.EditTaskType()
        _selectedTaskDescription = Tasks.Resources2.EditTaskDescription1()
    End Sub
    ''' <summary>
    ''' With no Handles clause, this runs only when attached by AddHandler; it keeps the edit type
    ''' but picks the second description.
    ''' </summary>
    Private Sub SelectEditTask2(ByVal sender As Object, ByVal e As System.EventArgs)
        _selectedTaskType = Tasks.Resources2.EditTaskType()
        _selectedTaskDescription = Tasks.Resources2.EditTaskDescription2()
    End Sub
    Private Sub CreateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateButton.Click
        _selectedTaskType = Tasks.Resources2.CreateTaskType()
        _selectedTaskDescription = Tasks.Resources2.CreateTaskDescription1()
    End Sub
    ''' <summary>
    ''' Like SelectEditTask2, but for the create type, here with the second description and below
    ''' with the third.
    ''' </summary>
    Private Sub SelectCreateTask2(ByVal sender As Object, ByVal e As System.EventArgs)
        _selectedTaskType = Tasks.Resources2.CreateTaskType()
        _selectedTaskDescription = Tasks.Resources2.CreateTaskDescription2()
    End Sub
    Private Sub SelectCreateTask3(ByVal sender As Object, ByVal e As System.EventArgs)
        _selectedTaskType = Tasks.Resources2.CreateTaskType()
        _selectedTaskDescription = Tasks.Resources2.CreateTaskDescription3()
    End Sub


    ''' <summary>
    ''' This changes the form's cursor rather than the button's, so MouseLeave must restore the
    ''' arrow.
    ''' </summary>
    Private Sub Button_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateButton.MouseEnter, EditButton.MouseEnter
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub Button_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateButton.MouseLeave, EditButton.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' The form's KeyDown fires while a child control has focus only if KeyPreview is enabled;
    ''' closing this way keeps the last selection.
    ''' </summary>
    Private Sub TaskTypeDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

End Class
End Namespace

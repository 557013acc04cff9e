Namespace ActivityLogViewer
''' <summary>
''' Class that contains properties, methods and events for 
''' <see cref="ModeSelectionForm"/> form.
''' </summary>
Partial Public Class ModeSelectionForm

#Region "Interface"
    ''' <summary>
    ''' Private field to hold the selected mode name.
    ''' </summary>
    ''' <remarks></remarks>
    Private m_SelectedMode As String
#End Region

#Region "Interface - Properties"

    ''' <summary>
    ''' Returns the selected mode name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SelectedMode() As String
        Get
            ' Set before ShowDialog returns, since each button's Click handler runs before its
            ' DialogResult.OK closes the form; read DialogResult to tell a pick from an Escape
            ' close.
            Return m_SelectedMode
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NoSelection() As String
        Get
            ' No code in this form assigns this value to m_SelectedMode, since the constructor
            ' starts it at the explorer mode value.
            Return ""
        End Get
    End Property
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Constructs the Object
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        'Sets the init value for the selection
        Me.m_SelectedMode = Global.Tasks.Resources2.aby()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region

#Region "Events"

    ''' <summary>
    ''' Sets the selected mode when the explorer mode button is clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ExplorerModeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExplorerModeButton.Click

        ' Sets the selected mode to explorer mode
        Me.m_SelectedMode = Global.Tasks.Resources2.aby()

    End Sub

    ''' <summary>
    ''' Sets the selected mode when the batch mode button is clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BatchModeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BatchModeButton.Click

        ' Sets the selected mode to batch mode
        Me.m_SelectedMode = Global.Tasks.Resources2.abz()

    End Sub

    ''' <summary>
    ''' Sets the selected mode when the metadata mode button is clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MetadataModeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MetadataModeButton.Click

        ' Sets the selected mode to metadata mode
        Me.m_SelectedMode = Global.Tasks.Resources2.aca()

    End Sub

    ''' <summary>
    ''' Changes the Cursor to hand gesture when the mouse pointer is entered in button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExplorerModeButton.MouseEnter, MetadataModeButton.MouseEnter, BatchModeButton.MouseEnter

        ' The cursor is set on the form; the buttons set no cursor of their own, so they show the
        ' form's.
        Me.Cursor = System.Windows.Forms.Cursors.Hand

    End Sub

    ''' <summary>
    ''' Changes the Cursor to Arrow when the mouse pointer has been moved out of button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExplorerModeButton.MouseLeave, MetadataModeButton.MouseLeave, BatchModeButton.MouseLeave

        ' Sets Arrow rather than restoring an earlier cursor, so any other cursor set on the form
        ' is lost here.
        Me.Cursor = System.Windows.Forms.Cursors.Arrow

    End Sub

    ''' <summary>
    ''' Handles the key down event of the dialog
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CustomSelectionDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' KeyPreview is not set, so this handler runs only when the form itself has the focus, not
        ' a button.
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then

            ' Close on a modal dialog leaves DialogResult as Cancel, while SelectedMode keeps its
            ' last value, the explorer mode value if no button was clicked.
            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Handles the preview key down event of the dialog
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CustomSelectionDialog_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown

        ' PreviewKeyDown fires before KeyDown for the same key.
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then

            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Handles the key press event of the dialog
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CustomSelectionDialog_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

    End Sub

#End Region

End Class
End Namespace

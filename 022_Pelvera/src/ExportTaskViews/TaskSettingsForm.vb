' Holds task settings and two string-to-number maps for a caller to set and read, and turns the
' choice between two option buttons into an integer mode. On load the form checks SelectionOption,
' whose change handler sets the mode to 2; checking EditSelectedOption later sets it to 1.
Imports Pelvera.DocKIT.AllList.Updating

Namespace ExportTaskViews
Public Class TaskSettingsForm

    Private _taskSettings As Model.TaskSettings

    Public Property Settings() As Model.TaskSettings
        Get
            Return Me._taskSettings
        End Get
        Set(ByVal value As Model.TaskSettings)
            Me._taskSettings = value
        End Set
    End Property

    Private _oldColumnValuesArray As New Dictionary(Of String, Double)
    ''' <summary>
    ''' Hands out the dictionary instance itself, so a caller's edits change the form's map.
    ''' </summary>
    Public Property ValueMap() As Dictionary(Of String, Double)
        Get
            Return Me._oldColumnValuesArray
        End Get
        Set(ByVal value As Dictionary(Of String, Double))
            Me._oldColumnValuesArray = value
        End Set
    End Property

    Private _option As Integer
    ''' <summary>
    ''' 1 means EditSelectedOption, 2 means SelectionOption, and 0 until a handler runs; setting it
    ''' does not move the buttons.
    ''' </summary>
    Public Property SelectionMode() As Integer
        Get
            Return Me._option
        End Get
        Set(ByVal value As Integer)
            Me._option = value
        End Set
    End Property

    Private _newColumnValuesArray As New Dictionary(Of String, Double)
    Public Property SecondaryValues() As Dictionary(Of String, Double)
        Get
            Return Me._newColumnValuesArray
        End Get
        Set(ByVal value As Dictionary(Of String, Double))
            Me._newColumnValuesArray = value
        End Set
    End Property

    Private Sub TaskSettingsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sets the default mode through SelectionOption_CheckedChanged when the check state
        ' changes.
        SelectionOption.Checked = True
    End Sub

    Private Sub EditSelectedOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditSelectedOption.CheckedChanged
        ' CheckedChanged also fires when the button loses its check; that case is ignored so the
        ' newly checked button's handler sets the mode.
        If EditSelectedOption.Checked = True Then
            _option = 1
        End If
    End Sub

    Private Sub SelectionOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectionOption.CheckedChanged
        If SelectionOption.Checked = True Then
            _option = 2
        End If
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
    End Sub
End Class
End Namespace

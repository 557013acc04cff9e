' Shows a dialog that lets the user pick one or several values for a metadata field and hands the
' choice back through SelectedValues. When the form is shown, the field's name is passed to a
' status updater as a process name, and its ProcessStart handler uses that name to decide whether
' to load lookup, choice or user values. The values go into either a single-select list or a
' checked list. Values already chosen, passed to the constructor as a semicolon-separated string,
' are then checked in the checked list. IsViewCheckedList and IsChoiceField must be set before the
' form is shown, because the Shown handler and the loaders read them.
Imports Pelvera.DMS
Imports Pelvera.DMS.AllList

Imports Pelvera.Dockit.AllList.Updating

Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Imports System.Web.Services
Imports System.Web.Services.Protocols



Namespace Pelvera.Dockit.AllList.UIManagement
Partial Friend Class CustomMetadataValuesDialog
    Private _destinationField As AllListField = Nothing
    Private _fieldValues As String = String.Empty
    Private _lookUpFieldValues As Dictionary(Of String, String) = Nothing
    ''' <summary>
    ''' Stays Nothing until OK is clicked, and closing through Cancel leaves it as it is.
    ''' </summary>
    Private _selectedValues As String
    ''' <summary>
    ''' Decides which of the two list boxes is shown, filled and read. It also decides whether OK
    ''' joins several checked items or takes a single selection.
    ''' </summary>
    Private _isViewCheckedList As Boolean = False
    Private _isChoiceField As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses in the Progress bar region receive its
    ''' ProcessStart and ProcessCancel events.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.UseBackgroundThread)

#Region "Dialog initialization"
    Sub New(ByVal field As AllListField, ByVal fieldValues As String)
        InitializeComponent()
        _destinationField = field
        _fieldValues = fieldValues
        _lookUpFieldValues = New Dictionary(Of String, String)
    End Sub
#End Region


#Region "Button click"
    ''' <summary>
    ''' For cancel button close the window
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelMetadataButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' OK button adds the metadata values to the text box
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        If _isViewCheckedList Then
            For Each selectedItem As String In FieldValuesCheckedListBox.CheckedItems
                ' Concatenating onto a Nothing string treats it as empty. Checking "A" and "B"
                ' therefore yields "A;B;" with a trailing separator, which is the same form
                ' CheckMetadataValues splits.
                _selectedValues += selectedItem + ";"
            Next
        Else
            ' Takes only the one highlighted item, and gives Nothing if no row is selected.
            _selectedValues = FieldValuesListBox.SelectedItem
        End If
        Me.Close()
    End Sub
#End Region

#Region "Form load"
    ''' <summary>
    ''' On the form shown event the values are loaded based on the field type
    ''' </summary>
    Private Sub CustomMetadataValuesDialog_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If _isChoiceField Then
            Me.Text = "Select Values"
        Else
            Me.Text = "Select Users"
        End If
        If _isViewCheckedList Then
            FieldValuesCheckedListBox.Visible = True
            FieldValuesListBox.Visible = False
            ' Both branches pass the field name as the process name, which the ProcessStart
            ' handler matches to choose what to load. The marking step runs right after, so it can
            ' only check items already present in the list.
            processStatusUpdater.StartProcess(Me, _destinationField.Name, Nothing)
            CheckMetadataValues()
        Else
            FieldValuesListBox.Visible = True
            FieldValuesCheckedListBox.Visible = False
            processStatusUpdater.StartProcess(Me, _destinationField.Name, Nothing)
            CheckMetadataValues()
        End If
    End Sub

    ''' <summary>
    ''' Checks the metadata values
    ''' </summary>
    Private Sub CheckMetadataValues()
        Dim itemIndex As Integer = -1
        Try
            ' For "A;B" the split gives "A" and "B". Each is found by exact text match
            ' (FindStringExact ignores case) and checked, and a value with no matching item is
            ' skipped. Without a semicolon, the whole string is looked up as one item. This always
            ' works on the checked list, even when the single-select list is the one shown.
            If _fieldValues.Contains(";") Then
                Dim fieldValuesArray As String() = _fieldValues.Split(";"c)
                For Each value As String In fieldValuesArray
                    If Not String.IsNullOrEmpty(_fieldValues) Then
                        itemIndex = FieldValuesCheckedListBox.FindStringExact(value)
                        If itemIndex >= 0 Then
                            FieldValuesCheckedListBox.SetItemChecked(itemIndex, True)
                        End If
                    End If
                Next
            Else
                itemIndex = FieldValuesCheckedListBox.FindStringExact(_fieldValues)
                If itemIndex >= 0 Then
                    FieldValuesCheckedListBox.SetItemChecked(itemIndex, True)
                End If
            End If

        Catch ex As Exception
            ' Failures are logged rather than raised, so the dialog still opens with whatever was
            ' marked before the error.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CustomMetadataValuesDialog", "CheckMetadataValues", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the values for the choice field
    ''' </summary>
    Private Sub AddChoiceFieldValues()
        Try
            If _isViewCheckedList Then
                ' Items are added in the field's own order, with no check for duplicates.
                For Each choiceFieldValue As String In _destinationField.Values
                    FieldValuesCheckedListBox.Items.Add(choiceFieldValue)
                Next
            Else
                For Each choiceFieldValue As String In _destinationField.Values
                    FieldValuesListBox.Items.Add(choiceFieldValue)
                Next
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CustomMetadataValuesDialog", "AddChoiceFieldValue", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds the values for the lookup field
    ''' </summary>
    Private Sub AddLookupFieldValues()
        Try
            If _isViewCheckedList Then
                ' Only the dictionary's values are listed, never its keys. A value already in the
                ' list is skipped, so duplicate values under different keys give one row. Rows are
                ' added unchecked, leaving CheckMetadataValues to mark earlier choices.
                For Each fieldValue As String In _lookUpFieldValues.Values
                    If FieldValuesCheckedListBox.FindStringExact(fieldValue) < 0 Then
                        FieldValuesCheckedListBox.Items.Add(fieldValue, False)
                    End If
                Next
            Else
                For Each fieldValue As String In _lookUpFieldValues.Values
                    If FieldValuesListBox.FindStringExact(fieldValue) < 0 Then
                        FieldValuesListBox.Items.Add(fieldValue)
                    End If
                Next
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CustomMetadataValuesDialog", "Addlookupote", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Add the values for the user field
    ''' </summary>
    Private Sub AddUserValues()
    End Sub
#End Region

#Region "Properites"

    ''' <summary>
    ''' The Return value from the dialog
    ''' </summary>
    Public ReadOnly Property LookUpValues() As Dictionary(Of String, String)
        Get
            ' Returns the dialog's own dictionary rather than a copy, so callers see every entry
            ' added while the dialog loaded.
            Return _lookUpFieldValues
        End Get
    End Property

    ''' <summary>
    ''' The selected fieldvalues in the dialog
    ''' </summary>
    Public ReadOnly Property SelectedValues() As String
        Get
            ' Holds "A;B;" style text for the checked list, the single item's text, or Nothing.
            Return _selectedValues
        End Get

    End Property

    ''' <summary>
    ''' Viewing the checked list
    ''' </summary>
    Public Property IsViewCheckedList() As Boolean
        Get
            Return _isViewCheckedList
        End Get

        Set(ByVal value As Boolean)
            _isViewCheckedList = value
        End Set
    End Property

    ''' <summary>
    ''' Checks if the field is choice field
    ''' </summary>
    Public Property IsChoiceField() As Boolean
        Get
            Return _isChoiceField
        End Get

        Set(ByVal value As Boolean)
            _isChoiceField = value
        End Set
    End Property
#End Region

#Region "Progress bar"
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' Every cancel request is accepted by setting Cancel, while CanCancel is turned off as
        ' soon as loading starts.
        e.Cancel = True
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            processStatusUpdater.CanCancel = False
            ' The process name is the destination field's name, set in the Shown handler. A name
            ' that matches none of the cases loads nothing, and the list stays empty.
            Select Case e.ProcessName
                Case ViewMetadataFieldValues, multiLookup
                    processStatusUpdater.OnProcessStatusUpdate(LoadMetadatadetails)
                    processStatusUpdater.MarqueeStyle = True
                    EnumerateFields()
                    AddLookupFieldValues()

                Case choice, multiChoice
                    processStatusUpdater.OnProcessStatusUpdate(LoadChoicefields)
                    processStatusUpdater.MarqueeStyle = True
                    AddChoiceFieldValues()

                Case UserField
                    processStatusUpdater.OnProcessStatusUpdate(LoaduserDetails)
                    processStatusUpdater.MarqueeStyle = True
                    AddUserValues()
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("CustomMetadataValuesDialog", ApplicationUnhandleErrorMessage, ex.Message)
        Finally
            ' Runs whether the load succeeded or failed and was logged, so the marquee animation
            ' is turned off either way.
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

#End Region

End Class
End Namespace

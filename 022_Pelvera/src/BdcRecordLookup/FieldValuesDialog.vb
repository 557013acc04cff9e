' Shows a field's lookup, choice or author values in a list and returns the user's pick as a
' string. The caller sets IsViewCheckedList and IsChoiceField before showing the form. Shown then
' picks the caption and the visible list box, starts the process named by the mapping through the
' status updater, and checks items matching the initial parameter. The ProcessStart handler routes
' that process name to one of three fillers: a remote lookup request, the mapping's current list,
' or the second column of the connection's lookup table. OK gathers the chosen items into
' SelectedValues, while Cancel closes without setting it.
Imports System.ComponentModel
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Namespace BdcRecordLookup
Partial Friend Class FieldValuesDialog

#Region "Variable Declaration"
    Private mappingData As FieldMapping = Nothing
    Private paramName As String = String.Empty
    ''' <summary>
    ''' The constructor sets this to an empty dictionary and UpdateLookupValues replaces it, so a
    ''' failed request leaves the empty one in place.
    ''' </summary>
    Private lookupValueCollection As Dictionary(Of String, String) = Nothing
    ''' <summary>
    ''' Stays Nothing until OK is clicked.
    ''' </summary>
    Private selectedFieldValues As String
    ''' <summary>
    ''' Decides which of the two list boxes every fill method and OK work with.
    ''' </summary>
    Private viewCheckedList As Boolean = False
    ''' <summary>
    ''' Only chooses the caption in Shown; which filler runs depends on the process name, not on
    ''' this flag.
    ''' </summary>
    Private choiceField As Boolean = False
#End Region

#Region "IMPLEMENTATION PROPERTIES AND EVENTS"
    ''' <summary>
    ''' StartProcess, called in Shown, leads to the ProcessStart handler below, which does the
    ''' actual loading.
    ''' </summary>
    Private WithEvents processStatusUpdater As  _
        New ProcessStatusUpdater(True, ProcessStartThreadUsage.BackgroundThread)

#End Region

#Region "NAMESPACE ONLY METHODS"
    ''' <summary>
    ''' arg_paramName holds the value or values to pre-check in the checked list box.
    ''' </summary>
    Public Sub New(ByVal arg_dmUser As FieldMapping, ByVal arg_paramName As String)
        Me.InitializeComponent()
        Me.mappingData = arg_dmUser
        Me.paramName = arg_paramName

        Me.lookupValueCollection = New Dictionary(Of String, String)()
    End Sub

    Private Sub CancelMetadataButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelMetadataButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' In checked mode each item gets a trailing separator: with Red and Blue checked the result is
    ''' "Red;Blue;". The field starts as Nothing, which concatenation treats as empty. If nothing is
    ''' checked or selected, the field stays Nothing.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        If Me.viewCheckedList Then
            For Each item As String In Me.FieldValuesCheckedListBox.CheckedItems
                Me.selectedFieldValues &= item & ";"
            Next
        Else
            Me.selectedFieldValues = Me.FieldValuesListBox.SelectedItem
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Both branches start the same process and run the same pre-check; they differ only in which
    ''' list box is visible.
    ''' </summary>
    Private Sub LookupListStatusDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyClass.Shown
        If Me.choiceField Then
            Me.Text = My.Resources.GetChoiceValuesCaption
        Else

            Me.Text = My.Resources.LookupValuesCaption
        End If

        If Me.viewCheckedList Then
            Me.FieldValuesCheckedListBox.Visible = True
            Me.FieldValuesListBox.Visible = False

            Me.processStatusUpdater.StartProcess(Me, Me.mappingData.CurrentProcessName(), Nothing)

            Me.RetriveLookupFieldValues()
        Else
            Me.FieldValuesListBox.Visible = True
            Me.FieldValuesCheckedListBox.Visible = False

            Me.processStatusUpdater.StartProcess(Me, Me.mappingData.CurrentProcessName(), Nothing)

            Me.RetriveLookupFieldValues()
        End If
    End Sub

    ''' <summary>
    ''' Works only on the checked list box, so in plain-list mode nothing visible changes.
    ''' FindStringExact ignores case and returns -1 when there is no match, so unknown values are
    ''' skipped. Only items already added to the list can be found. Example: paramName "Blue" with
    ''' items [blue, Green] checks index 0.
    ''' </summary>
    Private Sub RetriveLookupFieldValues()
        Dim intCount As Integer = -1
        Dim tempParamName As String
        Try
            If Me.paramName.Contains(My.Resources.SemiColon) Then
                ' Each part is looked up separately; parts with no match are ignored.
                For Each tempParamName In Me.paramName.Split(";"c)
                    If Not String.IsNullOrEmpty(Me.paramName) Then
                        intCount = Me.FieldValuesCheckedListBox.FindStringExact(tempParamName)

                        If intCount >= 0 Then
                            Me.FieldValuesCheckedListBox.SetItemChecked(intCount, True)
                        End If
                    End If
                Next
            Else
                intCount = Me.FieldValuesCheckedListBox.FindStringExact(Me.paramName)

                If intCount >= 0 Then
                    Me.FieldValuesCheckedListBox.SetItemChecked(intCount, True)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, My.Resources.ErrRetrivingLookupFiledValuesMethodName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the mapping's current list as it is, without the duplicate check used for lookup
    ''' values.
    ''' </summary>
    Private Sub PopulateListView()
        Try
            If Me.viewCheckedList Then
                For Each tempParamName As String In Me.mappingData.CurrentListCollection()
                    Me.FieldValuesCheckedListBox.Items.Add(tempParamName)
                Next
            Else
                For Each tempParamName As String In Me.mappingData.CurrentListCollection()
                    Me.FieldValuesListBox.Items.Add(tempParamName)
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, My.Resources.ErrPopulatingListwiewMethodName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows only the dictionary's values, never its keys. A value already in the list is skipped
    ''' under the same case-insensitive exact match, so duplicates appear once. If the request left
    ''' the collection as Nothing, the loop throws and the error is logged.
    ''' </summary>
    Private Sub PopulateCollectionToListView()
        Try
            If Me.viewCheckedList Then
                For Each lValue As String In Me.lookupValueCollection.Values
                    If Not Me.FieldValuesCheckedListBox.FindStringExact(lValue) >= 0 Then
                        Me.FieldValuesCheckedListBox.Items.Add(lValue, False)
                    End If
                Next
            Else
                For Each lValue As String In Me.lookupValueCollection.Values
                    If Not Me.FieldValuesListBox.FindStringExact(lValue) >= 0 Then
                        Me.FieldValuesListBox.Items.Add(lValue)
                    End If
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, My.Resources.ErrPopulatingCollectionToLvwMethodName, ex.Message)
        End Try
    End Sub

    Private Sub PopulateChoiceValuesCollection()
        Try
            If Me.viewCheckedList Then
                ' Takes column index 1 of each row. ToString turns a DBNull cell into an empty
                ' entry.
                For Each ln As DataRow In CType(Me.mappingData.ParentWizard().ActiveConnection().GetCurrentLookupDataTable(), DataTable).Rows
                    Me.FieldValuesCheckedListBox.Items.Add(ln(1).ToString(), False)
                Next
            Else
                For Each ln As DataRow In CType(Me.mappingData.ParentWizard().ActiveConnection().GetCurrentLookupDataTable(), DataTable).Rows
                    Me.FieldValuesListBox.Items.Add(ln(1).ToString())
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, My.Resources.ErrPopulatingChoiceValuesCollectionMethodName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a GetLookupValuesRequest through the active connection's request manager and, on
    ''' success, adopts the request's LookupValues. On any exception the previous collection is kept
    ''' and the error is logged together with the connection properties.
    ''' </summary>
    Private Sub UpdateLookupValues()
        Dim updatingLookupStatus As LookupValuesRequest = Nothing

        Dim fieldName As Double = 1

        Try
            updatingLookupStatus = New LookupValuesRequest(Me.mappingData, fieldName)
            Me.mappingData.ParentWizard().ActiveConnection().RequestManager.ProcessRequest( _
                Pelvera.SharePoint.Remoting.RequestManagement.RequestType.GetLookupValuesRequest, _
                updatingLookupStatus, False, String.Empty)
            Me.lookupValueCollection = updatingLookupStatus.LookupValues
        Catch ex As System.Web.Services.Protocols.SoapException
            ' For SOAP faults, the fault detail text is logged when present, because it usually
            ' says more than the message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, My.Resources.ErrGettingLookupValuesMethodName, If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message), Me.mappingData.ParentWizard().ConnectionProperty())

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, My.Resources.ErrGettingLookupValuesMethodName, ex.Message, Me.mappingData.ParentWizard().ConnectionProperty())
        Finally
            updatingLookupStatus = Nothing
        End Try
    End Sub
#End Region

#Region "NAMESPACE-SCOPED PROPERTIES"

    ''' <summary>
    ''' This property is used to get the values of the collection which holds the lookup values.
    ''' </summary>
    Public ReadOnly Property LookUpValues() As Dictionary(Of String, String)
        Get
            ' Returns the same dictionary object the dialog holds, which after a successful lookup
            ' is the request's own collection.
            Return Me.lookupValueCollection
        End Get
    End Property

    ''' <summary>
    ''' Nothing after Cancel, or when OK is clicked with no selection.
    ''' </summary>
    Public ReadOnly Property SelectedValues() As String
        Get
            Return Me.selectedFieldValues
        End Get
    End Property

    ''' <summary>
    ''' Must be set before the form is shown. A later change does not swap the visible list box, but
    ''' it does change which box OK reads.
    ''' </summary>
    Public Property IsViewCheckedList() As Boolean
        Get
            Return Me.viewCheckedList
        End Get

        Set(ByVal value As Boolean)
            Me.viewCheckedList = value
        End Set
    End Property

    Public Property IsChoiceField() As Boolean
        Get
            Return Me.choiceField
        End Get

        Set(ByVal value As Boolean)
            Me.choiceField = value
        End Set
    End Property
#End Region

#Region "PRIVATE PROPERTIES AND EVENTS"

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) _
        Handles processStatusUpdater.ProcessCancel

        ' Sets True to stop the process.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' The Cancel button is disabled before loading starts. A process name that matches no case
    ''' loads nothing. The Finally turns the marquee off even after a logged failure.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) _
        Handles processStatusUpdater.ProcessStart

        Try
            ' Disables the Cancel button.
            Me.processStatusUpdater.CanCancel = False

            Select Case e.ProcessName
                ' Lookup path: fetch remotely, then fill with duplicate filtering. The fill runs
                ' even when the fetch failed and shows whatever the collection holds.
                Case My.Resources.LookupValuesCaption.ToString, My.Resources.GetLookupFieldValues.ToString
                    Me.processStatusUpdater.OnProcessStatusUpdate(My.Resources.GettingLookupFieldValues)
                    Me.processStatusUpdater.MarqueeStyle = True
                    Me.UpdateLookupValues()

                    Me.PopulateCollectionToListView()

                ' Choice path: the values come from the mapping's current list.
                Case My.Resources.GetChoiceValuesCaption.ToString, My.Resources.GetChoiceFieldValues.ToString
                    Me.processStatusUpdater.OnProcessStatusUpdate(My.Resources.GettingChoiceFieldValues)
                    Me.processStatusUpdater.MarqueeStyle = True
                    Me.PopulateListView()
                    Exit Select
                ' Authors come from the connection's lookup data table instead.
                Case My.Resources.GetAuthorsCaption.ToString()
                    Me.processStatusUpdater.OnProcessStatusUpdate(My.Resources.GettingAuthors)
                    Me.processStatusUpdater.MarqueeStyle = True
                    Me.PopulateChoiceValuesCollection()
                    Exit Select
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, My.Resources.ErrExecutingProcessStartEventHandlerMethodName, ex.Message)
        Finally
            Me.processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

#End Region

End Class
End Namespace

' The item-selection dialog's (Dialogs/SelectItemsDialog) resource strings, which its .2 half reads from
' Pelvera.Dockit.AllList.UIManagement.Properties.Resources and no file declares: each returns its own name as a
' placeholder.
Namespace Pelvera.Dockit.AllList.UIManagement.Properties

    Friend NotInheritable Class Resources
        Friend Shared ReadOnly Property CANCEL_ACTION As String
            Get
                Return NameOf(CANCEL_ACTION)
            End Get
        End Property
        Friend Shared ReadOnly Property CLOSED_PARANTHESES As String
            Get
                Return NameOf(CLOSED_PARANTHESES)
            End Get
        End Property
        Friend Shared ReadOnly Property DATA_VALIDATION As String
            Get
                Return NameOf(DATA_VALIDATION)
            End Get
        End Property
        Friend Shared ReadOnly Property INFO_REMOVING_DELETE_ITEMS As String
            Get
                Return NameOf(INFO_REMOVING_DELETE_ITEMS)
            End Get
        End Property
        Friend Shared ReadOnly Property INFO_REMOVING_ITEMS As String
            Get
                Return NameOf(INFO_REMOVING_ITEMS)
            End Get
        End Property
        Friend Shared ReadOnly Property LOG_MOVE_DOWN As String
            Get
                Return NameOf(LOG_MOVE_DOWN)
            End Get
        End Property
        Friend Shared ReadOnly Property LOG_MOVE_LAST As String
            Get
                Return NameOf(LOG_MOVE_LAST)
            End Get
        End Property
        Friend Shared ReadOnly Property LOG_MOVE_TOP As String
            Get
                Return NameOf(LOG_MOVE_TOP)
            End Get
        End Property
        Friend Shared ReadOnly Property LOG_MOVE_UP As String
            Get
                Return NameOf(LOG_MOVE_UP)
            End Get
        End Property
        Friend Shared ReadOnly Property LOG_RETRIEVE_LIST As String
            Get
                Return NameOf(LOG_RETRIEVE_LIST)
            End Get
        End Property
        Friend Shared ReadOnly Property LOG_SET_LIST_NAME As String
            Get
                Return NameOf(LOG_SET_LIST_NAME)
            End Get
        End Property
        Friend Shared ReadOnly Property RETRIEVING_METADATA As String
            Get
                Return NameOf(RETRIEVING_METADATA)
            End Get
        End Property
        Friend Shared ReadOnly Property UI_COMPONENT As String
            Get
                Return NameOf(UI_COMPONENT)
            End Get
        End Property
        Friend Shared ReadOnly Property UI_GETREMOTEOBJECT As String
            Get
                Return NameOf(UI_GETREMOTEOBJECT)
            End Get
        End Property
        Friend Shared ReadOnly Property UPDATE_TAB_LABEL As String
            Get
                Return NameOf(UPDATE_TAB_LABEL)
            End Get
        End Property
    End Class

End Namespace

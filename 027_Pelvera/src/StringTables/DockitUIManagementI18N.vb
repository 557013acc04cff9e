' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace Pelvera.Dockit.UIManagement
    Public NotInheritable Class DockitUIManagementI18N
        Public NotInheritable Class I18NStrings
            Public Shared Function [ERROR_MESSAGE_TEXT_ENTER_VALID_NAME](ParamArray args As Object()) As String
                Return NameOf([ERROR_MESSAGE_TEXT_ENTER_VALID_NAME])
            End Function
            Public Shared Function [MESSAGEBOX_TEXT_A_TEMPLATE_EXISTS_WITH_THIS_NAME_PREFIX](ParamArray args As Object()) As String
                Return NameOf([MESSAGEBOX_TEXT_A_TEMPLATE_EXISTS_WITH_THIS_NAME_PREFIX])
            End Function
            Public Shared Function [MESSAGEBOX_TEXT_A_TEMPLATE_EXISTS_WITH_THIS_NAME_SUFFIX](ParamArray args As Object()) As String
                Return NameOf([MESSAGEBOX_TEXT_A_TEMPLATE_EXISTS_WITH_THIS_NAME_SUFFIX])
            End Function
            Public Shared Function [MESSAGEBOX_TEXT_PASTE_THESE_SETTINGS_FROM_EXPLICITELY_NAMED_TEMPLATE](ParamArray args As Object()) As String
                Return NameOf([MESSAGEBOX_TEXT_PASTE_THESE_SETTINGS_FROM_EXPLICITELY_NAMED_TEMPLATE])
            End Function
            Public Shared Function [MESSAGEBOX_TEXT_PLEASE_ENTER_NAME_FOR_TEMPLATE_ATMOST_100_CHARACTERS](ParamArray args As Object()) As String
                Return NameOf([MESSAGEBOX_TEXT_PLEASE_ENTER_NAME_FOR_TEMPLATE_ATMOST_100_CHARACTERS])
            End Function
            Public Shared Function [MESSAGEBOX_TEXT_PLEASE_PROVIDE_ANOTHER_NAME_FOR_COPY](ParamArray args As Object()) As String
                Return NameOf([MESSAGEBOX_TEXT_PLEASE_PROVIDE_ANOTHER_NAME_FOR_COPY])
            End Function
            Public Shared Function [MESSAGEBOX_TITLE_COPY_TEMPLATE](ParamArray args As Object()) As String
                Return NameOf([MESSAGEBOX_TITLE_COPY_TEMPLATE])
            End Function
        End Class
    End Class
End Namespace

' Strongly typed access to the ErrorMessages resources (strings: their own names; images: blank placeholders).
Namespace My.Resources
    Friend Module ErrorMessages
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ErrorMessages", GetType(ErrorMessages).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property [DefaultTitle]() As String
            Get
                Return ResourceManager.GetString("DefaultTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorMessage_LookupFileViewAtleastSelectOneColumn]() As String
            Get
                Return ResourceManager.GetString("ErrorMessage_LookupFileViewAtleastSelectOneColumn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorMessage_LookupFileViewEnterMetadataFile]() As String
            Get
                Return ResourceManager.GetString("ErrorMessage_LookupFileViewEnterMetadataFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorMessage_LookupFileViewInvalidMetadataFile]() As String
            Get
                Return ResourceManager.GetString("ErrorMessage_LookupFileViewInvalidMetadataFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorMessage_LookupFileViewSelectActionColumn]() As String
            Get
                Return ResourceManager.GetString("ErrorMessage_LookupFileViewSelectActionColumn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorMessage_LookupFileViewSelectReferenceField]() As String
            Get
                Return ResourceManager.GetString("ErrorMessage_LookupFileViewSelectReferenceField", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [ErrorMessage_SaveLookupView_ActionTypeUnhandled]() As String
            Get
                Return ResourceManager.GetString("ErrorMessage_SaveLookupView_ActionTypeUnhandled", resourceCulture)
            End Get
        End Property

    End Module
End Namespace

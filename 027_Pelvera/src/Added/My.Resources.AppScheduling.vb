' The resource texts of the other-version App/Scheduling views (CredentialsView, ActivityView) that no resource file of the first
' commit holds. Placeholders, their own names.
Namespace My.Resources
    Partial Friend Module Resources
        Friend ReadOnly Property DefaultPasswordString() As String
            Get
                Return NameOf(DefaultPasswordString)
            End Get
        End Property
        Friend ReadOnly Property DefaultPasswordValue() As String
            Get
                Return NameOf(DefaultPasswordValue)
            End Get
        End Property
        Friend ReadOnly Property Processing() As String
            Get
                Return NameOf(Processing)
            End Get
        End Property
        Friend ReadOnly Property ValidSharePointWebApplication() As String
            Get
                Return NameOf(ValidSharePointWebApplication)
            End Get
        End Property
        Friend ReadOnly Property StoredCredambiguity() As String
            Get
                Return NameOf(StoredCredambiguity)
            End Get
        End Property
        Friend ReadOnly Property ServiceBindingInfoString() As String
            Get
                Return NameOf(ServiceBindingInfoString)
            End Get
        End Property
        Friend ReadOnly Property MissingSharePointURL() As String
            Get
                Return NameOf(MissingSharePointURL)
            End Get
        End Property
        Friend ReadOnly Property MissingProfile() As String
            Get
                Return NameOf(MissingProfile)
            End Get
        End Property
        Friend ReadOnly Property InValidUserName() As String
            Get
                Return NameOf(InValidUserName)
            End Get
        End Property
        Friend ReadOnly Property DocumentName() As String
            Get
                Return NameOf(DocumentName)
            End Get
        End Property
        Friend ReadOnly Property DocumentFilePath() As String
            Get
                Return NameOf(DocumentFilePath)
            End Get
        End Property
        Friend ReadOnly Property DocumentExtension() As String
            Get
                Return NameOf(DocumentExtension)
            End Get
        End Property
        Friend ReadOnly Property CurrentLogin() As String
            Get
                Return NameOf(CurrentLogin)
            End Get
        End Property
        Friend ReadOnly Property CheckingAccessLevel() As String
            Get
                Return NameOf(CheckingAccessLevel)
            End Get
        End Property
        Friend ReadOnly Property can_not_view_validate_settings() As String
            Get
                Return NameOf(can_not_view_validate_settings)
            End Get
        End Property
        Friend ReadOnly Property ValidationDuration() As String
            Get
                Return NameOf(ValidationDuration)
            End Get
        End Property
        Friend ReadOnly Property ConvertTypeMirror() As String
            Get
                Return NameOf(ConvertTypeMirror)
            End Get
        End Property
        Friend ReadOnly Property ConvertTypeBack() As String
            Get
                Return NameOf(ConvertTypeBack)
            End Get
        End Property
        Friend ReadOnly Property UpdateType() As String
            Get
                Return NameOf(UpdateType)
            End Get
        End Property
        Friend ReadOnly Property ActivityLogFilePath() As String
            Get
                Return NameOf(ActivityLogFilePath)
            End Get
        End Property
        Friend ReadOnly Property activity_log_viewer() As String
            Get
                Return NameOf(activity_log_viewer)
            End Get
        End Property
        Friend ReadOnly Property activity_log_viewer_banner() As String
            Get
                Return NameOf(activity_log_viewer_banner)
            End Get
        End Property
        Friend ReadOnly Property can_not_load_detail() As String
            Get
                Return NameOf(can_not_load_detail)
            End Get
        End Property
    End Module
End Namespace

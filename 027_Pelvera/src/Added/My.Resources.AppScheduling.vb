' The resource texts of the other-version App/Scheduling views (CredentialsView …) that no resource file of the first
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
    End Module
End Namespace

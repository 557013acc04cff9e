' The resource texts of the other-version App/Scheduling views (CredentialsView, ActivityView, MetadataFilePage: its date and time format lists, its sample files' names) that no resource file of the first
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
                Return NameOf(ServiceBindingInfoString) & " {0}"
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
                Return NameOf(ValidationDuration) & " {0} {1} {2}"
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
                Return NameOf(ActivityLogFilePath) & " {0} {1}"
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
        Friend ReadOnly Property BlankString() As String
            Get
                Return NameOf(BlankString)
            End Get
        End Property
        Friend ReadOnly Property DateTimeFormat() As String
            Get
                Return NameOf(DateTimeFormat)
            End Get
        End Property
        Friend ReadOnly Property ApplicationName() As String
            Get
                Return NameOf(ApplicationName)
            End Get
        End Property
        Friend ReadOnly Property ExportToCsvMessage() As String
            Get
                Return NameOf(ExportToCsvMessage)
            End Get
        End Property
        Friend ReadOnly Property formelvia31csv() As String
            Get
                Return NameOf(formelvia31csv)
            End Get
        End Property
        Friend ReadOnly Property formelvia32csv() As String
            Get
                Return NameOf(formelvia32csv)
            End Get
        End Property
        Friend ReadOnly Property formelvia31xls() As String
            Get
                Return NameOf(formelvia31xls)
            End Get
        End Property
        Friend ReadOnly Property formelvia32xls() As String
            Get
                Return NameOf(formelvia32xls)
            End Get
        End Property
        Friend ReadOnly Property forms31csv() As String
            Get
                Return NameOf(forms31csv)
            End Get
        End Property
        Friend ReadOnly Property forms32csv() As String
            Get
                Return NameOf(forms32csv)
            End Get
        End Property
        Friend ReadOnly Property forms31xls() As String
            Get
                Return NameOf(forms31xls)
            End Get
        End Property
        Friend ReadOnly Property forms32xls() As String
            Get
                Return NameOf(forms32xls)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_1() As String
            Get
                Return NameOf(DateFormat_1)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_2() As String
            Get
                Return NameOf(DateFormat_2)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_3() As String
            Get
                Return NameOf(DateFormat_3)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_4() As String
            Get
                Return NameOf(DateFormat_4)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_5() As String
            Get
                Return NameOf(DateFormat_5)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_6() As String
            Get
                Return NameOf(DateFormat_6)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_7() As String
            Get
                Return NameOf(DateFormat_7)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_8() As String
            Get
                Return NameOf(DateFormat_8)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_9() As String
            Get
                Return NameOf(DateFormat_9)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_10() As String
            Get
                Return NameOf(DateFormat_10)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_11() As String
            Get
                Return NameOf(DateFormat_11)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_12() As String
            Get
                Return NameOf(DateFormat_12)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_13() As String
            Get
                Return NameOf(DateFormat_13)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_14() As String
            Get
                Return NameOf(DateFormat_14)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_15() As String
            Get
                Return NameOf(DateFormat_15)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_16() As String
            Get
                Return NameOf(DateFormat_16)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_17() As String
            Get
                Return NameOf(DateFormat_17)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_18() As String
            Get
                Return NameOf(DateFormat_18)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_19() As String
            Get
                Return NameOf(DateFormat_19)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_20() As String
            Get
                Return NameOf(DateFormat_20)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_21() As String
            Get
                Return NameOf(DateFormat_21)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_22() As String
            Get
                Return NameOf(DateFormat_22)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_23() As String
            Get
                Return NameOf(DateFormat_23)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_24() As String
            Get
                Return NameOf(DateFormat_24)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_1() As String
            Get
                Return NameOf(DateFormat_TimeFormat_1)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_2() As String
            Get
                Return NameOf(DateFormat_TimeFormat_2)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_3() As String
            Get
                Return NameOf(DateFormat_TimeFormat_3)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_4() As String
            Get
                Return NameOf(DateFormat_TimeFormat_4)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_5() As String
            Get
                Return NameOf(DateFormat_TimeFormat_5)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_6() As String
            Get
                Return NameOf(DateFormat_TimeFormat_6)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_7() As String
            Get
                Return NameOf(DateFormat_TimeFormat_7)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_8() As String
            Get
                Return NameOf(DateFormat_TimeFormat_8)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_9() As String
            Get
                Return NameOf(DateFormat_TimeFormat_9)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_10() As String
            Get
                Return NameOf(DateFormat_TimeFormat_10)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_11() As String
            Get
                Return NameOf(DateFormat_TimeFormat_11)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_12() As String
            Get
                Return NameOf(DateFormat_TimeFormat_12)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_13() As String
            Get
                Return NameOf(DateFormat_TimeFormat_13)
            End Get
        End Property
        Friend ReadOnly Property DateFormat_TimeFormat_14() As String
            Get
                Return NameOf(DateFormat_TimeFormat_14)
            End Get
        End Property
    End Module
End Namespace

' Holds process-wide product and license details in shared fields and builds display strings and a
' data folder path from them. The fields are filled by either SetProductInfo or
' LoadFromFileVersion. The properties read the shared fields on every call, so they reflect
' whichever setter ran last. RegistryEditionCode reads an edition value from the local machine
' registry. If the key or value is missing, or anything else fails, it falls back to the default
' code and logs the failure.
Imports Microsoft.Win32
Namespace Licensing
Public Class ProductInfo
    ''' <summary>
    ''' Only LoadFromFileVersion sets this. After SetProductInfo alone it stays Nothing, which
    ''' concatenates as an empty string in DataFolderPath.
    ''' </summary>
    Private Shared MajorVersion As String
    Public Shared ProductName As String
    Public Shared Description As String
    Public Shared ProductFolder As String
    Public Shared VersionText As String
    Public Shared SecondaryInfo As String
    'Specifies the copyright information. 
    Public Shared LegalCopyright As String
    Public Shared CopyrightNotice As String
    Public Shared LicenseType As Pelvera.Windows.Application.Usage.EvalTypeEnum
    Public Shared IsRegistered As Boolean
    Public Shared IsExpired As Boolean
    Public Shared SerialNumber As String
    Public Shared ContactEmail As String
    Public Shared RegistrationKey As String
    Public Shared OwnerName As String
    Public Shared CompanyName As String
    Public Shared ProductCode As String
    Public Shared ReleaseDate As String
    Public Shared BuildTag As String
    Public Shared InstallPath As String
    Public Shared UserName As String
    Public Shared Channel As String
    Public Shared VendorUrl As String
    Public Shared SupportPhone As String
    Public Shared LicenseKeyText As String
    Public Shared ShowEvalNotice As Boolean

    ''' <summary>
    ''' The private constructor prevents instances, because every member is shared.
    ''' </summary>
    Private Sub New()

    End Sub

    Public Shared ReadOnly Property LicenseHeader() As String
        Get
            ' The suffix is added only for Eval or NFRLicense; every other license type gets an
            ' empty string.
            Dim xbc As String = (If(LicenseType = Pelvera.Windows.Application.Usage.EvalTypeEnum.Eval OrElse LicenseType = Pelvera.Windows.Application.Usage.EvalTypeEnum.NFRLicense, Localization.Strings.EvalTitleSuffix(), ""))
            Return Description & EvalNotice & Localization.Strings.VersionPrefix() & VersionText & xbc
        End Get
    End Property

    Public Shared ReadOnly Property EvalNotice() As String
        Get
            Return If(ShowEvalNotice, Localization.Strings.EvalNoticeText(), "")
        End Get
    End Property

    Public Shared ReadOnly Property DataFolderPath() As String
        Get
            ' Path.Combine adds a separator only between the common data folder and the root
            ' folder name. The later pieces are joined with & and no separator, so any separators
            ' must come from the localized strings or ProductFolder.
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), Localization.Strings.DataRootFolder()) & ProductFolder & Localization.Strings.VersionFolderPrefix() & MajorVersion & Localization.Strings.DataFolderSuffix()
        End Get
    End Property

    ''' <summary>
    ''' administrateDirectory is stored as ProductName and shortName as ProductFolder. MajorVersion
    ''' is left untouched.
    ''' </summary>
    Public Shared Sub SetProductInfo(ByVal administrateDirectory As String, ByVal shortName As String, ByVal title As String, ByVal version As String)
        ProductName = administrateDirectory
        ProductFolder = shortName
        Description = title
        VersionText = version
        LegalCopyright = Localization.Strings.DefaultCopyright()
        CopyrightNotice = Localization.Strings.DefaultCopyrightNotice()
    End Sub

    Public Shared Sub LoadFromFileVersion(ByVal appFileversionInfo As FileVersionInfo)
        ' A Nothing argument leaves every field unchanged.
        If appFileversionInfo IsNot Nothing Then
            ProductName = appFileversionInfo.ProductName
            ProductFolder = appFileversionInfo.ProductName
            Description = appFileversionInfo.FileDescription
            ' The build part is shown only when it is nonzero. For example, version 3.2.0 passes
            ' an empty third argument, while 3.2.5 passes the build separator followed by 5.
            VersionText = String.Format(Localization.Strings.VersionFormat(), appFileversionInfo.ProductMajorPart, appFileversionInfo.ProductMinorPart, (If(appFileversionInfo.ProductBuildPart <> 0, Localization.Strings.BuildSeparator() & appFileversionInfo.ProductBuildPart, "")))
            MajorVersion = appFileversionInfo.ProductMajorPart.ToString()
            LegalCopyright = appFileversionInfo.LegalCopyright
            CopyrightNotice = Localization.Strings.DefaultCopyrightNotice()
        End If
    End Sub

    Public Shared ReadOnly Property RegistryEditionCode() As String
        Get
            Dim colorMode As String = Localization.Strings.DefaultEditionCode()
            Dim rk As RegistryKey = Nothing
            Try
                rk = Registry.LocalMachine.OpenSubKey(Localization.Strings.EditionRegistryKey())
                ' A missing key leaves rk as Nothing, and a missing value makes ToString fail.
                ' Both exceptions land in the Catch block.
                Dim colorCode As String = rk.GetValue(Localization.Strings.EditionValueName()).ToString()
                If String.Equals(colorCode, Localization.Strings.StandardEditionName(), StringComparison.InvariantCultureIgnoreCase) Then
                    colorMode = Localization.Strings.DefaultEditionCode()
                ElseIf String.Equals(colorCode, Localization.Strings.AlternateEditionName(), StringComparison.InvariantCultureIgnoreCase) Then
                    colorMode = Localization.Strings.AlternateEditionCode()
                ElseIf colorCode.Length > 10 Then
                    colorMode = colorCode.Substring(10, 1)
                End If
            Catch exp As Exception
                colorMode = Localization.Strings.DefaultEditionCode()
                Logging.AppLogger.Instance.WriteToLog(Localization.Strings.LogSourceName(), Localization.Strings.EditionLogMessage(), exp.Message)
            Finally
                ' Runs on success and on failure, so the registry key is always closed once it has
                ' been opened.
                If rk IsNot Nothing Then
                    rk.Close()
                    rk = Nothing
                End If
            End Try
            Return colorMode
        End Get
    End Property
End Class
End Namespace

' Product information of the task monitor (missing from the first commit), written from its calls. It
' also initializes the shared Product record of part 017, whose folders the logs and settings use.
Imports Pelvera.Windows.Application.Usage

Friend NotInheritable Class AppInfo

    Public Shared ProductName As String = String.Empty
    Public Shared ProductLongName As String = String.Empty
    Public Shared ProductVersion As String = String.Empty

    Public Shared Sub SetProductInfo(ByVal versionInfo As FileVersionInfo)
        Product.InitializeProductInfo(versionInfo)
        CopyFromProduct()
    End Sub

    Public Shared Sub SetProductInfo(ByVal name As String, ByVal shortName As String, ByVal fullName As String, ByVal version As String)
        Product.InitializeProductInfo(name, shortName, fullName, version)
        CopyFromProduct()
    End Sub

    Private Shared Sub CopyFromProduct()
        ProductName = Product.ShortName & ""
        ProductLongName = Product.FullName & ""
        ProductVersion = Product.Version & ""
    End Sub

    Public Shared Function GetProductTitle() As String
        Return ProductLongName
    End Function

    ''' <summary>True when the evaluation allowance is used up.</summary>
    Public Shared ReadOnly Property IsRestricted() As Boolean
        Get
            Return Not AppEnvironment.IsReady()
        End Get
    End Property

End Class

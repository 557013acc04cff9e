' Stand-in for the licence evaluation module of an outside licensing library (not to be had). Only
' the members that Fennodex_LicAutoConfig (019) uses are here, written from those calls. It always
' refuses: GetORPutLicenseInfo reads no licence information (every value stays as the caller passed
' it) and writes none, Deentinf decodes nothing and no activation code is ever accepted.
Public Module Fennodex_LicEvaluation

    ''' <summary>The products the library tells apart.</summary>
    Public Enum ProductInfo
        Exchange = 1
    End Enum

    ''' <summary>Folder of the licence files, set through Fennodex_LicAutoConfig.SetAppPath.</summary>
    Public gszAppPath As String = ""
    ''' <summary>File names of the licence configuration and the activation information.</summary>
    Public strConfigFileName As String = "license.cfg"
    Public strActInfoFileName As String = "activation.inf"
    ''' <summary>Full paths of those files (folder and file name).</summary>
    Public gstrConfigFileName As String = ""
    Public gstrActivateInfoFileName As String = ""
    ''' <summary>The product being checked.</summary>
    Public iProductCode As Integer
    ''' <summary>Set by the activation-code dialog; the stand-in never accepts a code.</summary>
    Public bPasswordOk As Boolean
    Public szPassword As String = ""

    ''' <summary>
    ''' Reads (or writes) the licence information of a product in the configuration file. The
    ''' stand-in holds no licence: nothing is read or written, every value stays as passed.
    ''' </summary>
    Public Sub GetORPutLicenseInfo(ByVal separator As String, ByVal accessKey As String, ByVal configFileName As String,
                                   ByVal productName As String, ByVal productVersion As String, ByRef prevState As String,
                                   ByRef state As String, ByRef storedProduct As String, ByRef purchaserName As String,
                                   ByRef serial As String, ByRef purchaserCompany As String, ByRef typeInstallation As String,
                                   ByRef purchaserPhone As String, ByRef purchaserEmail As String, ByRef numClients As Short,
                                   ByRef numServer As String, ByRef purchaserCountry As String, ByRef purchaserProvince As String,
                                   ByRef purchaserPostalCode As String, ByRef purchaserAddress As String,
                                   ByRef presalesContactName As String, ByRef machineOrSerial As String,
                                   ByRef presalesContactPhone As String, ByRef presalesContactEmail As String,
                                   ByRef commentaries As String, ByRef expSerial As String, ByRef needSentOut As String,
                                   ByRef purchaseSerial As String)
    End Sub

    ''' <summary>Decodes a stored licence state; the stand-in has none to decode.</summary>
    Public Function Deentinf(ByVal mode As Integer, ByVal text As String) As String
        Return String.Empty
    End Function

End Module

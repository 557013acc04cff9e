' Holds process-wide product, edition, license and evaluation details in shared fields of a class
' that cannot be instantiated. One of two InitializeProductInfo overloads fills the basic fields,
' and other code reads them. ApplicationName, EditionName and CommonAppDataPath build their
' strings from those fields and resource strings on every read, so they reflect whatever was last
' assigned. A separate property reads a registry value to choose a text delimiter, logging any
' failure and falling back to a default.
Imports Pelvera.Windows.Application.Logging
Imports Microsoft.Win32
Imports System.IO

Namespace Pelvera.Windows.Application.Usage
    ''' <summary>
    ''' Product Information Class
    ''' </summary>
    Public Class Product

#Region " Product Info "

        Public Shared Name As String
        Public Shared FullName As String
        Public Shared ShortName As String
        Public Shared Version As String
        Public Shared ReadOnly Property ApplicationName() As String
            Get
                Dim evalStr As String
                evalStr = String.Empty

                ' Only the Eval and NFRLicense types get the suffix; every other type leaves it
                ' empty.
                If EvalType = EvalTypeEnum.Eval OrElse EvalType = EvalTypeEnum.NFRLicense Then
                    evalStr = [My].Resources.EvalEditionSuffix
                End If

                ' Built in this order: full name, then the x64 edition text (empty unless
                ' IsX64Edition is set), then the evaluation suffix.
                Return FullName & EditionName & evalStr
            End Get
        End Property
        Public Shared DBVersion As String
        Public Shared CopyRight As String
        Public Shared Contact As String
        Public Shared IsX64Edition As Boolean
        Public Shared ReadOnly Property EditionName() As String
            Get
                Dim editionStr As String
                editionStr = String.Empty

                If IsX64Edition Then
                    editionStr = [My].Resources.ProductEdition_x64
                End If

                Return editionStr

            End Get
        End Property
        Public Shared ReadOnly Property CommonAppDataPath() As String
            Get
                ' Path.Combine adds a separator only between the common application data folder
                ' and the folder name. The remaining parts are joined without one. shortVersion is
                ' Nothing until the FileVersionInfo overload runs, and concatenation treats
                ' Nothing as empty.
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), [My].Resources.PelveraFolderName) & ShortName & [My].Resources.CommonAppData_Suffix1 & shortVersion & [My].Resources.CommonAppData_Suffix2
            End Get
        End Property

        Private Shared shortVersion As String
        ''' <summary>
        ''' This overload leaves shortVersion untouched, so CommonAppDataPath keeps any earlier
        ''' value or omits the version.
        ''' </summary>
        Public Shared Sub InitializeProductInfo(ByVal productName As String, _
                                                ByVal productShortName As String, _
                                                ByVal productFullName As String, _
                                                ByVal productVersion As String)
            Name = productName
            ShortName = productShortName
            FullName = productFullName
            Version = productVersion
            CopyRight = [My].Resources.Copyright
            Contact = [My].Resources.Contact
        End Sub

        Public Shared Sub InitializeProductInfo(ByVal versionInfo As FileVersionInfo)
            ' A Nothing argument leaves every field unchanged.
            If (versionInfo IsNot Nothing) Then
                Name = versionInfo.ProductName
                ShortName = versionInfo.ProductName
                FullName = versionInfo.FileDescription
                Version = String.Format([My].Resources.VersionTemplate, versionInfo.ProductMajorPart, versionInfo.ProductMinorPart, If(versionInfo.ProductBuildPart <> Nothing, CObj(versionInfo.ProductBuildPart), [My].Resources.Zero), If(versionInfo.ProductPrivatePart <> Nothing, CObj(versionInfo.ProductPrivatePart), [My].Resources.Zero))
                ' Only the major part is kept, so version 3.2 yields "3" in the data path.
                shortVersion = versionInfo.ProductMajorPart.ToString()
                CopyRight = versionInfo.LegalCopyright
                Contact = [My].Resources.Contact
            End If
        End Sub

        ''' <summary>
        ''' The private constructor blocks instantiation, since every member is shared.
        ''' </summary>
        Private Sub New()

        End Sub
#End Region

#Region " Eval Usage "

        ''' <summary>
        ''' EvalTypeEnum
        ''' </summary>
        Public Shared EvalType As EvalTypeEnum


        ''' <summary>
        ''' Is EvalPeriod Expired
        ''' </summary>
        Public Shared IsEvalPeriodExpired As Boolean
        ''' <summary>
        ''' Is EvalPeriod Started
        ''' </summary>
        Public Shared IsEvalPeriodStarted As Boolean

        ''' <summary>
        ''' Dates and counts are kept as plain strings, so any parsing or formatting happens where
        ''' they are set or read.
        ''' </summary>
        Public Shared ValidUntilDisplayName As String
        Public Shared ValidUntilDate As String
        Public Shared ValidFromDisplayName As String
        Public Shared ValidFromDate As String

        Public Shared LicenseType As String
        Public Shared LicenseDescription As String
        Public Shared LicenseDisplayName As String
        Public Shared LicenseEdition As String
        Public Shared LicenseCount As String

        Public Shared CustomerName As String
        Public Shared EvalMessage As String
        Public Shared EvalDayOnMessage As String
        Public Shared EvalNthDay As String
        Public Shared EvalTotalPeriod As String

#End Region

#Region " Jet Usage "

        Public Shared ReadOnly Property JetTextDelimiter() As String
            Get
                Dim jetFormat As String = [My].Resources.JetFormat_None
                Dim key As RegistryKey = Nothing
                Try
                    ' OpenSubKey returns Nothing for a missing key, and a missing value makes
                    ' ToString fail. Either case throws and lands in the Catch with the default.
                    key = Registry.LocalMachine.OpenSubKey([My].Resources.JetRegKeyPath)
                    Dim formatValue As String = key.GetValue([My].Resources.JetRegKeyValue).ToString()
                    ' The checks run in order: the first format maps to no delimiter and the
                    ' standard format maps to a semicolon. Any other value longer than ten
                    ' characters supplies its own delimiter, and shorter unmatched values keep the
                    ' default.
                    If [String].Equals(formatValue, [My].Resources.XlsImexFormat, StringComparison.InvariantCultureIgnoreCase) Then
                        jetFormat = [My].Resources.JetFormat_None
                    ElseIf [String].Equals(formatValue, [My].Resources.StandardFormat, StringComparison.InvariantCultureIgnoreCase) Then
                        jetFormat = [My].Resources.JetFormat_Semicolon
                    ElseIf formatValue.Length > 10 Then
                        ' For a twelve-character value, this takes the character at index 10, the
                        ' eleventh one.
                        jetFormat = formatValue.Substring(10, 1)
                    End If
                Catch ex As Exception
                    jetFormat = [My].Resources.JetFormat_None
                    ' The failure is logged as information and not rethrown, so callers always
                    ' receive a string.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog([My].Resources.Information, [My].Resources.JetTextDelimiter, ex.Message)
                Finally
                    ' Runs on both success and failure, releasing the registry handle whenever the
                    ' key was opened.
                    If key IsNot Nothing Then
                        key.Close()
                        key = Nothing
                    End If
                End Try

                Return jetFormat
            End Get
        End Property

#End Region

#Region " Custom Usage "

#End Region

    End Class
End Namespace

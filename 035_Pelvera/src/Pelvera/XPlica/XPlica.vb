' Declares a certificate policy that accepts a server certificate only when the reported problem
' code is zero. Also declares a structure that carries product, version, licence and evaluation
' details as plain fields.
Option Explicit On
Option Strict On

Namespace Pelvera.XPlica
    ''' <exclude />
    Public Class CertificatePolicy : Implements System.Net.ICertificatePolicy
        Function CheckValidationResult(ByVal srvPoint As System.Net.ServicePoint, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal request As System.Net.WebRequest, ByVal certificateProblem As Integer) As Boolean Implements System.Net.ICertificatePolicy.CheckValidationResult
            ' Any nonzero certificateProblem fails the check, whatever the certificate or request
            ' is.
            Return certificateProblem = 0
        End Function
    End Class

    ''<exclude />
    Public Structure ProductInfo
        Public Name As String
        Public FullName As String
        Public ShortName As String
        Public Version, DBVersion As String
        Public CopyRight As String
        Public Contact As String
        Public EvalType As EvalTypeEnum
        Public IsEvalPeriodExpired As Boolean
        Public LicenseType As String
        Public LicenseDescription As String
        Public LicenseDisplayName As String
        Public CustomerName As String
        Public EvalMessage As String
        Public EvalDayOnMessage As String
        Public EvalNthDay As String
        Public EvalTotalPeriod As String
        ReadOnly Property ApplicationName() As String
            Get
                ' For example, FullName "Editor" and Version "2.1" give "Editor v2.1". A Nothing
                ' part is joined as empty text.
                Return FullName & " v" & Version
            End Get
        End Property
    End Structure

End Namespace

' Licence check of the runner (missing from the first commit), written from Startup's call. It asks the
' licensing component (COM ProgID LMSInteropSDK.EvalCheck, as part 022's LicenseChecker does) whether
' the product is licensed or in a running evaluation; without that component nothing passes.
Imports Pelvera.Windows.Application.Usage

Friend Class LicenseChecker

    ''' <summary>
    ''' True when the product is licensed, or in an evaluation that has not expired. Any failure to
    ''' reach the licensing component gives False.
    ''' </summary>
    Public Shared Function ValidateForLicense(ByVal eval As Boolean, ByVal support As Boolean) As Boolean
        Try
            Dim evalCheck As Object = CreateObject("LMSInteropSDK.EvalCheck")
            evalCheck.Initialize(HostHelper.GetBaseDirectory())
            evalCheck.ProductName = Product.ShortName
            evalCheck.ProductVersion = Product.Version
            If eval Then
                Product.EvalType = CType(evalCheck.LeftEvalDays, EvalTypeEnum)
            Else
                Product.EvalType = CType(evalCheck.EvalOrLicense(Product.ShortName, Product.Version, IIf(support, 0, 1)), EvalTypeEnum)
            End If
            Product.IsEvalPeriodExpired = CBool(evalCheck.IsEvalExpired)
            Return Not Product.IsEvalPeriodExpired
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class

' Queries a late-bound COM evaluation-check object for the product's licence state, copies the
' results into shared Product fields, and returns a Boolean flag. Product settings are pushed into
' the object before any query is made. If the object cannot be created or any call throws, a stop
' message is shown and the function returns False, and Product fields may be left partly or wholly
' unset.
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.Usage
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace Licensing
    Public Class LicenseChecker

        ''' <summary>
        ''' Below function is used to check whether the dll is evaluated.
        ''' </summary>
        ''' <param name="Eval">Pass the value true or false</param>
        ''' <param name="Support">Please don't use this option.</param>
        ''' <returns>True or False</returns>
        Public Shared Function CheckLicense(Optional ByVal Eval As Boolean = False, Optional ByVal Support As Boolean = True) As Boolean

            ' Starts False, so a creation failure, an exception or an expired evaluation all end
            ' as False.
            Dim EvalCheckResult As Boolean = False
            Dim EvalTypeResult As Integer
            Dim objEvalCheck As Object = Nothing
            Dim ex As Exception

            Try
                ' The object is late bound, so its members are resolved only at run time, and a
                ' missing member surfaces as an exception that the Catch below handles.
                objEvalCheck = CreateObject("LMSInteropSDK.EvalCheck", "")
                If (objEvalCheck IsNot Nothing) Then
                    objEvalCheck.Initialize(CredentialHelpers.AppPaths.GetInstallPath())
                    objEvalCheck.ProductCopyright = Product.FullName
                    objEvalCheck.ProductName = Product.ShortName
                    objEvalCheck.ProductVersion = Product.Version
                    objEvalCheck.SetCopyright(Product.CopyRight)
                    objEvalCheck.AppName(Product.ApplicationName)

                    ' With Eval set, the remaining-days count is stored as the evaluation type. A
                    ' count of 0 falls back to the EvalType already held in Product, such as a
                    ' previous call's result.
                    If (Eval = True) Then
                        EvalTypeResult = objEvalCheck.LeftEvalDays
                        If (EvalTypeResult = 0) Then
                            EvalTypeResult = Product.EvalType
                        End If
                    Else
                        ' Support True passes 0 and False passes 1 as the third argument.
                        EvalTypeResult = objEvalCheck.EvalOrLicense(Product.ShortName, Product.Version, IIf(Support = True, 0, 1))
                    End If

                    Product.EvalType = EvalTypeResult
                    Product.IsEvalPeriodExpired = objEvalCheck.IsEvalExpired

                    ' Licensed gives False. Evaluation or TrialEvaluation gives True only while
                    ' the evaluation has not expired. Any other type gives True.
                    If (Product.EvalType = EvalTypeEnum.Licensed) Then
                        EvalCheckResult = False
                    ElseIf ((Product.EvalType = EvalTypeEnum.Evaluation) Or (Product.EvalType = EvalTypeEnum.TrialEvaluation)) Then
                        If (Not objEvalCheck.IsEvalExpired) Then
                            EvalCheckResult = True
                        End If
                    Else
                        EvalCheckResult = True
                    End If
                    ' These fields are filled only when the object was created and no earlier call
                    ' threw.
                    Product.LicenseType = objEvalCheck.LicenseType()
                    Product.LicenseDescription = objEvalCheck.LicenseDescription()
                    Product.LicenseDisplayName = objEvalCheck.LicenseDisplayName()
                    Product.CustomerName = objEvalCheck.LicenseUserName()
                    Product.EvalTotalPeriod = objEvalCheck.EvalDays()
                    Product.EvalNthDay = objEvalCheck.LeftEvalDays()
                    Product.EvalMessage = "The evaluation of AllList has been expired on " & objEvalCheck.EvalDays & " days. Please contact the vendor for purchasing the " & Product.FullName & ". "
                    Product.EvalDayOnMessage = "The evaluation has been expired on " & objEvalCheck.LeftEvalDays & " of " & objEvalCheck.EvalDays & " . "
                    ' Drops this reference to the COM object; when it is released is left to the
                    ' runtime.
                    objEvalCheck = Nothing
                Else
                    MessageBox.Show("Use SetVariables.BAT to Pass the Parameters", Product.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                End If
            Catch ex
                MessageBox.Show("Use SetVariables.BAT to Pass the Parameters", Product.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End Try
            Return (EvalCheckResult)
        End Function

    End Class
End Namespace

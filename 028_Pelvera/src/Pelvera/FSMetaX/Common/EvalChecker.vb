' Queries a LicenseManager to find the product's license mode and either returns whether the
' product may run or shows the About dialog. Both methods configure a fresh manager with the
' shared Product identity, call GetModeEx, then act on it. CheckEval writes the mode, eval-period
' flags and license details back into the shared Product fields for other code to read. Any
' exception in either method ends in the same not-registered message box.
#Region "Class Imports"
Imports Pelvera.Windows.Application.Logging
#End Region


Namespace Pelvera.FSMetaX.Common
''' <summary>
''' This class checks the product license.
''' </summary>
Public Class EvalChecker
#Region "Public Methods"
    ''' <summary>
    ''' Validates the product license.
    ''' </summary>
    Public Shared Function CheckEval(Optional ByVal bRegisterProduct As Boolean = False, Optional ByVal bShowEvalDialog As Boolean = True) As Boolean
        ' Stays False unless a branch below sets it, so the result is True only when the product
        ' may run, despite the variable name.
        Dim bExpire As Boolean = False
        Dim nProductMode As Integer
        Dim oProduct As LicenseManager = Nothing
        Dim oProductTaskManager As New TaskManagerBase()
        Dim oProductInfo As New Product()
        Try
            oProduct = New LicenseManager()
            If Not oProduct Is Nothing Then
                oProduct.ApplicationLocation() = TaskManagerBase.CommonAppDataPath()
                oProduct.ProductFullName() = Product.FullName
                oProduct.ProductShortName() = Product.ShortName
                oProduct.ProductVersion() = Product.Version
                oProduct.ProductCopyRight() = Product.CopyRight
                ' The product identity is set on the manager before GetModeEx so that the mode
                ' queries that follow work against this product.
                oProduct.GetModeEx(Product.ApplicationName, False)
                If bRegisterProduct Then
                    nProductMode = oProduct.GetMode()
                    ' When registering, an Expired result is replaced by the previously stored
                    ' Product.EvalType, so a fresh registration does not overwrite the earlier
                    ' mode with Expired.
                    If nProductMode = Product.EvalTypeEnum.Expired Then
                        nProductMode = Product.EvalType
                    End If
                Else
                    nProductMode = oProduct.GetDevMode(Product.ShortName, Product.Version, 1)
                End If

                ' These shared Product fields are updated here and nowhere else in this class, so
                ' readers must call CheckEval first.
                Product.EvalType = nProductMode
                Product.IsEvalPeriodStarted = oProduct.IsEvalPeriodStarted()
                Product.IsEvalPeriodExpired = oProduct.IsEvalPeriodExpired()

                ' Example: Eval mode with IsEvalPeriodExpired False returns True, but with it True
                ' the result stays False. Expired mode always returns False. Any other mode, such
                ' as a full license, returns True.
                If Product.EvalType = Product.EvalTypeEnum.Expired Then
                    bExpire = False
                ElseIf Product.EvalType = Product.EvalTypeEnum.Eval Or _
                     Product.EvalType = Product.EvalTypeEnum.NFRLicense Or _
                     Product.EvalType = Product.EvalTypeEnum.Consulting Then
                    If Not oProduct.IsEvalPeriodExpired Then
                        bExpire = True
                    End If
                Else
                    bExpire = True
                End If

                ' The license details are copied only on a successful query; after an exception,
                ' the earlier values remain.
                Product.LicenseType = oProduct.GetLicenseType()
                Product.LicenseDescription = oProduct.GetLicenseDescription()
                Product.LicenseDisplayName = oProduct.GetLicenseDisplayName()
                Product.CustomerName = oProduct.GetLicensedCompanyName()
                oProduct = Nothing
            Else
                System.Windows.Forms.MessageBox.Show(My.Resources.MsgPrdtNotReg, Product.ApplicationName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End If
        Catch oErr As Exception
            ' The exception is not logged here. bExpire keeps its current value, normally False,
            ' so the caller treats the product as not runnable.
            System.Windows.Forms.MessageBox.Show(My.Resources.MsgPrdtNotReg, Product.ApplicationName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
        Return bExpire
    End Function

    ''' <summary>
    ''' Shows the AboutBox with the product version information and license type.
    ''' </summary>
    ''' <param name="parent">The owner of this dialog</param>
    ''' <param name="productLogo">The product logo to show in this dialog</param>
    Public Shared Sub ShowAboutDialog(ByVal parent As System.Windows.Forms.Form, ByVal productLogo As System.Drawing.Bitmap, Optional ByVal loadAtStartup As Boolean = False)
        Dim oSftpProduct As LicenseManager = Nothing
        Dim oProductTaskManager As New TaskManagerBase()
        Try
            oSftpProduct = New LicenseManager()
            If Not oSftpProduct Is Nothing Then
                oSftpProduct.ApplicationLocation() = TaskManagerBase.CommonAppDataPath()
                oSftpProduct.ProductFullName() = Product.FullName
                oSftpProduct.ProductShortName() = Product.ShortName
                oSftpProduct.ProductVersion() = Product.Version
                oSftpProduct.ProductCopyRight() = Product.CopyRight
                oSftpProduct.GetModeEx(Product.ApplicationName, False)
                ' Shows the dialog owned by parent with the logo, passing both the program files
                ' and common data paths.
                oSftpProduct.ShowAboutDlg(parent, False, productLogo, TaskManagerBase.ProgramFilesPath, TaskManagerBase.CommonAppDataPath)
                oSftpProduct = Nothing
            Else
                System.Windows.Forms.MessageBox.Show(My.Resources.MsgPrdtNotReg, Product.ApplicationName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End If
        Catch oErr As Exception
            ' Unlike CheckEval, this method logs the error before showing the message.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ShowAboutDlg, My.Resources.DMErrCaption, oErr.Message)
            System.Windows.Forms.MessageBox.Show(My.Resources.MsgPrdtNotReg, Product.ApplicationName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

End Class

End Namespace

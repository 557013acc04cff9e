' Decides whether further imports are allowed by comparing the total data transferred, as reported
' by ProductStatisticsManager, against a shared limit. CanAllowFileImport relies on
' GetAllowedFilesCount, which recomputes the shared imported size on every call. So an amount
' added by IncrementImportSize counts only until the next check overwrites it.
Imports System.Threading
Imports Pelvera.Windows.Application

Namespace Pelvera.Windows.Application.Usage

    Public Class EvalRestrictor


        Public Shared Property MaximumAllowedFilesCount() As Double
            Get
                Return _maximumAllowedFilesCount
            End Get
            Set(ByVal Value As Double)
                _maximumAllowedFilesCount = Value
            End Set
        End Property

        Public Shared ReadOnly Property CanAllowFileImport() As Boolean
            Get
                Return (GetAllowedFilesCount() > 0)
            End Get
        End Property

        Public Shared Property EvalRestrictFile() As String
            Get
                Return _evalRestrictFile
            End Get
            Set(ByVal Value As String)
                _evalRestrictFile = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns 0 or 1 as a flag. Only Eval, and Consulting or NFRLicense with a positive limit,
        ''' are measured; every other case returns 1.
        ''' </summary>
        Public Shared Function GetAllowedFilesCount() As Integer
            If (Product.EvalType = EvalTypeEnum.Eval) Then
                ProductStatisticsManager.CreateInstance()
                'import more than the limit + 5 percent is not allowed.
                _importedSize = Double.Parse(ProductStatisticsManager.ProductTotalDataTransferred.ToString()) - ProductStatisticsManager.DataToExclude
                ' Bytes are divided by 1073741824 and compared with the limit plus 5 percent. A
                ' limit of 10 gives 10.5, so 10.5 or more blocks imports.
                If (_importedSize / 1073741824 >= MaximumAllowedFilesCount + ((5 * MaximumAllowedFilesCount) / 100)) Then
                    Return 0
                Else
                    Return 1
                End If
            ElseIf (Product.EvalType = EvalTypeEnum.Consulting OrElse Product.EvalType = EvalTypeEnum.NFRLicense) Then
                If (MaximumAllowedFilesCount > 0) Then
                    'import more than the limit + 5 percent is not allowed.
                    ProductStatisticsManager.CreateInstance()
                    _importedSize = Double.Parse(ProductStatisticsManager.ProductTotalDataTransferred.ToString()) - ProductStatisticsManager.DataToExclude
                    If (_importedSize / 1073741824 >= MaximumAllowedFilesCount + ((5 * MaximumAllowedFilesCount) / 100)) Then
                        Return 0
                    Else
                        Return 1
                    End If
                Else
                    Return 1
                End If
            End If

            Return 1
        End Function

        ''' <summary>
        ''' The added amount is lost when GetAllowedFilesCount next reassigns _importedSize.
        ''' </summary>
        Public Shared Sub IncrementImportSize(ByVal sizeImported As Double)
            _importedSize = _importedSize + sizeImported
        End Sub

        Public Sub New()

        End Sub

#Region " Private Fields "

        Private Shared evalRestrictGateWay As Semaphore = Nothing

        Private Shared _importedSize As Double = 0
        ''' <summary>
        ''' With the default limit of 1, imports stop at a threshold of 1.05.
        ''' </summary>
        Private Shared _maximumAllowedFilesCount As Double = 1

        Private Shared _evalRestrictFile As String = ""

#End Region
    End Class
End Namespace

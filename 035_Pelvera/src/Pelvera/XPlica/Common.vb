Imports System.Windows.Forms

Namespace Pelvera.XPlica.Common

    ''' <summary>
    ''' Screen measures that the migrator's grids use.
    ''' </summary>
    Public Module Metrics
        ''' <summary>Width in pixels of a vertical scroll bar.</summary>
        Public ReadOnly Property VScrollBarWidth As Integer
            Get
                Return SystemInformation.VerticalScrollBarWidth
            End Get
        End Property
    End Module

    ''' <summary>
    ''' The product's licence type, as the migrator's classes read it; it is the licence type of
    ''' <see cref="Pelvera.Windows.Application.Usage.Product"/>.
    ''' </summary>
    Public NotInheritable Class Product
        Private Sub New()
        End Sub

        Public Shared Property EvalType As Pelvera.Windows.Application.Usage.EvalTypeEnum
            Get
                Return Pelvera.Windows.Application.Usage.Product.EvalType
            End Get
            Set(ByVal value As Pelvera.Windows.Application.Usage.EvalTypeEnum)
                Pelvera.Windows.Application.Usage.Product.EvalType = value
            End Set
        End Property
    End Class

End Namespace

Namespace Pelvera.Windows.Application.Usage

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public Class DataUsageIndicator
        Inherits System.Windows.Forms.UserControl

        ''' <summary>
        ''' Disposes of the resources (other than memory) used by the control.
        ''' </summary>
        ''' <param name="disposing">True to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        ''' <summary>
        ''' Required by the Windows Form Designer
        ''' </summary>
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' Required by the Windows Form Designer
        ''' </summary>
        ''' <remarks>
        ''' Do not modify it using the code editor.
        ''' </remarks>
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        End Sub

    End Class

End Namespace

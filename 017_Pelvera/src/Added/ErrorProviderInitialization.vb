' The page designers (022's UpdateViews/UpdateRulesPageView, 027's wizard pages) call BeginInit/EndInit on the
' FormView's error provider directly; ErrorProvider has them only as ISupportInitialize members.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Public Module ErrorProviderInitialization

    <Extension()>
    Public Sub BeginInit(ByVal provider As ErrorProvider)
        DirectCast(provider, ISupportInitialize).BeginInit()
    End Sub

    <Extension()>
    Public Sub EndInit(ByVal provider As ErrorProvider)
        DirectCast(provider, ISupportInitialize).EndInit()
    End Sub
End Module

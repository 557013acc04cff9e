' Event arguments carrying a process name and a cancel flag; the constructor is Friend, so only
' this assembly can create one.
Namespace Pelvera.Office.Application.UI

    Public Class ProcessCancelEventArgs : Inherits EventArgs

        Friend mstrProcessName As String
        Friend mblnCancel As Boolean

        Friend Sub New(ByVal strProcessName As String, ByVal blnCancel As Boolean)
            mstrProcessName = strProcessName
            mblnCancel = blnCancel
        End Sub

        Public ReadOnly Property ProcessName() As String
            Get
                Return mstrProcessName
            End Get
        End Property

        ''' <summary>
        ''' Outside code can set the flag but never read it back; only code in this assembly reads
        ''' it, through the Friend field mblnCancel.
        ''' </summary>
        Public WriteOnly Property Cancel() As Boolean
            Set(ByVal value As Boolean)
                mblnCancel = value
            End Set
        End Property

    End Class

End Namespace

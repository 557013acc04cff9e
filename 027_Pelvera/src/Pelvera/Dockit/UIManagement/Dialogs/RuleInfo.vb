' Pairs a rule's display text with its internal name and shows only the display text as its string
' form.
Imports System.Windows.Forms

Namespace Pelvera.Dockit.UIManagement.Dialogs
    Public Class RuleInfo
        Public DisplayRule, InternalRule As String
        Public Sub New(displayName As String, internalName As String)
            DisplayRule = displayName
            InternalRule = internalName
        End Sub

        ''' <summary>
        ''' Windows Forms list controls show ToString by default, so this object lists as its
        ''' display name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayRule
        End Function
    End Class
End Namespace

' The window redraw lock under the name the third version's column mapping page (App/FieldMapping/ColumnMappingView)
' calls, missing from the first commit: 020's GridView.LockWindowUpdate, as CredentialHelpers.ControlInvoker takes it.
Namespace AppUtilities

    Public NotInheritable Class ComHandles

        Private Sub New()
        End Sub

        ''' <summary>Stops the window redrawing (IntPtr.Zero lets it redraw again).</summary>
        Public Shared Function LockWindowUpdate(ByVal handle As IntPtr) As Boolean
            Return Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Function

    End Class

End Namespace

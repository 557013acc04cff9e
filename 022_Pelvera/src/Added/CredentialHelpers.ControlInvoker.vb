' The window helpers that the other version's pages call (CredentialHelpers.ControlInvoker), missing from the first
' commit and written from their callers: Disable(handle) at the start of a page's Load is the redraw lock that the
' page's twin (Wizards/UpdateViews/FileVersionStatusView) takes there, 020's GridView.LockWindowUpdate.
Namespace CredentialHelpers

    Public NotInheritable Class ControlInvoker

        Private Sub New()
        End Sub

        ''' <summary>Stops the window redrawing (IntPtr.Zero lets it redraw again).</summary>
        Public Shared Function Disable(ByVal handle As IntPtr) As Boolean
            Return Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Function

        ''' <summary>The same redraw lock under its own name (AllListUpdatingWizard/MetadataImportView).</summary>
        Public Shared Function LockWindowUpdate(ByVal handle As IntPtr) As Boolean
            Return Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Function

        ''' <summary>The same redraw lock under the name that AllListUpdatingWizard/MetadataLookupView calls, where its twin
        ''' (Wizards/UpdateViews/LookupFileView) takes GridView.LockWindowUpdate.</summary>
        Public Shared Function SetOwnerHandle(ByVal handle As IntPtr) As Boolean
            Return Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Function

        ''' <summary>The same redraw lock under the name that AllListUpdatingWizard/LookupSettingsView calls at the start and
        ''' end of Load, where its twin (027's MappingPage) takes GridView.LockWindowUpdate.</summary>
        Public Shared Function SetWaitCursor(ByVal handle As IntPtr) As Boolean
            Return Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Function

        ''' <summary>The same redraw lock under the name that SiteWizard/ItemUpdateView calls at the start of Load.</summary>
        Public Shared Function FreeMemory(ByVal handle As IntPtr) As Boolean
            Return Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Function

    End Class

End Namespace

' Designer-managed part of a wizard page form view: it owns a components container that it
' releases on disposal, then lets the base form view finish its own cleanup.
Imports System.DirectoryServices.AccountManagement
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.SharePoint.Client.Services
Imports System.DirectoryServices
Imports Pelvera.Dockit.Importing
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.RibbonLibrary
Imports Pelvera.Windows.Application.UI


Namespace Pelvera.Dockit.UIManagement.Wizard.Pages


    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Friend Class TaskSettingsPage
        Inherits Pelvera.Windows.Application.UI.FormView
        Implements IWizardViewTransition

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' components is Nothing when no designer components were added; with disposing False,
            ' managed objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            ' Base cleanup runs for either disposing value.
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer


        Private _currentScheduleGroupBox As GroupBox

        Dim _userName As String

    End Class
End Namespace

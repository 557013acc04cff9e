' Missing classes of the licence and delimiter dialogs, written from their callers.
Imports System.IO

Namespace Licensing
    ''' <summary>
    ''' Stand-in for the licence import of the licensing component (not to be had here): it always
    ''' refuses, so no licence is ever imported.
    ''' </summary>
    Public NotInheritable Class LicenseImporter
        Private Sub New()
        End Sub
        Public Shared Function ImportLicense(ByVal showDialog As Boolean, ByVal validate As Boolean) As Boolean
            Return False
        End Function
    End Class
End Namespace

Namespace Setup
    ''' <summary>Install folders of the program.</summary>
    Public NotInheritable Class InstallPaths
        Private Sub New()
        End Sub
        Public Shared Function ProgramFilesPathCalculater() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function
        Public Shared Function ProgramDataCalculater() As String
            Return Global.Core.AppSession.GetCommonAppDataPath()
        End Function
    End Class
End Namespace

Namespace App.Dialogs
    ''' <summary>Shows the licence agreement that ships beside the program.</summary>
    Public Class AgreementForm
        Inherits Form

        Private ReadOnly agreementText As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}

        Public Sub New()
            Controls.Add(agreementText)
        End Sub

        Public Sub AgreementHeader()
            Text = Pelvera.Windows.Application.Usage.Product.FullName
            Dim file As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, StringTable.AgreementFileName())
            If System.IO.File.Exists(file) Then agreementText.LoadFile(file)
        End Sub
    End Class

    ''' <summary>Settings of the program kept in the user's settings file; the list delimiter among them.</summary>
    Public Class SettingsStore
        Private ReadOnly settings As New DataSet()

        Public Sub New()
            If File.Exists(SettingsFile) Then settings.ReadXml(SettingsFile)
        End Sub

        Private Shared ReadOnly Property SettingsFile() As String
            Get
                Return Path.Combine(Global.Core.AppSession.GetAppDataFolder(), StringTable.SettingsFileName())
            End Get
        End Property

        ''' <summary>The saved delimiter of list files; the comma choice when none is saved.</summary>
        Public Function GetListDelimiter() As String
            If settings.Tables.Count > 0 AndAlso settings.Tables(0).Rows.Count > 0 AndAlso settings.Tables(0).Columns.Contains(StringTable.DelimiterSettingName()) Then
                Return settings.Tables(0).Rows(0)(StringTable.DelimiterSettingName()).ToString()
            End If
            Return StringTable.Text8200L2()
        End Function
    End Class

    Partial Public Class DelimiterOptionsForm
        Private savedSettings As SettingsStore
    End Class
End Namespace

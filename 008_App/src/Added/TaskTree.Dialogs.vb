' Dialogs that the list-exporter task manager opens and that no file holds: plain windows with the
' members their callers use (their layouts are not in the first commit).
Imports System.IO
Imports System.Xml.Serialization

''' <summary>Base of the missing dialogs: a fixed dialog titled with the product name.</summary>
Public Class ProductDialog
    Inherits Form
    Public Sub New()
        Text = Pelvera.Windows.Application.Usage.Product.ApplicationName
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        Dim closeButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
        Controls.Add(closeButton)
        AcceptButton = closeButton
    End Sub
End Class

Namespace TaskTree

    Public Class SecondDialog
        Inherits ProductDialog
    End Class


    ''' <summary>Shows the service log names of a task.</summary>
    Public Class ServiceLogNames
        Inherits ProductDialog
        Public Shared ReadOnly Property ProductName As String
            Get
                Return Pelvera.Windows.Application.Usage.Product.Name
            End Get
        End Property
        Public Sub New(ByVal taskName As String)
            Tag = taskName
        End Sub
    End Class

    ''' <summary>
    ''' Stand-in for the licence registration dialog of the licensing component: it registers
    ''' nothing and the program stays unregistered.
    ''' </summary>
    Public Class RegistrationForm
        Inherits ProductDialog
    End Class

End Namespace

''' <summary>The launcher's captioned dialog (Forms.MainForm.OpenBlankDialog); the about dialog is 006's LicenseInfoForm.</summary>
Public Class AboutDialog
    Inherits ProductDialog
    Public Sub New(ByVal caption As String)
        If caption <> "" Then Text = caption
    End Sub
End Class

Public Class OptionsDialog
    Inherits ProductDialog
End Class


''' <summary>Reads a settings object saved as XML.</summary>
Public NotInheritable Class ConfigFile(Of T As Class)
    Private Sub New()
    End Sub
    Public Shared Function Load(ByVal filePath As String) As T
        Using reader As New StreamReader(filePath)
            Return TryCast(New XmlSerializer(GetType(T)).Deserialize(reader), T)
        End Using
    End Function
End Class

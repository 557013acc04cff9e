Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Pelvera.Office.Application.UI

  Partial Class FormView

    Protected WithEvents FormViewError As ErrorProvider
    Private components As System.ComponentModel.IContainer

#Region " Dispose "
    Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container
      Me.FormViewError = New System.Windows.Forms.ErrorProvider(Me.components)
      CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'FormViewError
      '
      Me.FormViewError.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
      Me.FormViewError.ContainerControl = Me
      '
      'FormView
      '
      Me.Name = "FormView"
      Me.Size = New System.Drawing.Size(544, 224)
      CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Releases the unmanaged resources used by the Form and optionally releases the managed resources
    ''' </summary>
    ''' <param name="disposing">
    ''' True releases both managed and unmanaged resources; False releases only unmanaged resources
    ''' </param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
        If Not _isDisposed Then
          If disposing Then
            If Not Me.components Is Nothing Then
              Me.components.Dispose()
            End If

          End If
        End If
        _isDisposed = True
      Catch ex As Exception
        Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("FormView", "Dispose", _isDisposed, ex.Message)
      Finally
        MyBase.Dispose(disposing)
      End Try
    End Sub

#End Region

  End Class

End Namespace

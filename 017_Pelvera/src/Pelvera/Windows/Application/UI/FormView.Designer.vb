Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Windows.Application.UI

    Partial Class FormView

        'UserControl overrides dispose to clean up the component list.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If Not Me.disposedValue Then
                    If disposing Then
                        If Not (components Is Nothing) Then
                            components.Dispose()
                        End If
                    End If
                End If
                Me.disposedValue = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Language.UIFormView, My.Resources.Language.UIFormViewDisposeError, New Object() {Me.disposedValue, ex.Message})
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer
        Protected WithEvents FormViewError As ErrorProvider

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Me.FormViewError = New ErrorProvider(Me.components)
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'FormViewError
            '
            Me.FormViewError.BlinkStyle = ErrorBlinkStyle.NeverBlink
            Me.FormViewError.ContainerControl = Me
            Me.Name = My.Resources.Language.UIFormView
            Me.Size = New System.Drawing.Size(544, 224)
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace

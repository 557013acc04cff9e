Namespace My
    ' The program's start: the product's names and error log are set up, the licence and
    ' evaluation check runs, and only when it allows use does My.Application run MainForm.
    Partial Friend Class MyApplication
        Protected Overrides Function OnStartup(ByVal eventArgs As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) As Boolean
            Product.InitializeProductInfo()
            Call New TaskManagerBase().InitializeProductErrorLogWriter()
            Return Common.EvalChecker.CheckEval() AndAlso MyBase.OnStartup(eventArgs)
        End Function

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Pelvera.FSMetaX.My.MyProject.Forms.MainForm
        End Sub
    End Class
End Namespace

Namespace My.Resources
    ' Strongly typed access to the project's resources (blank placeholder images).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("App.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property AboutLogo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AboutLogo", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CleanupTaskHistory() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CleanupTaskHistory", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CopyTask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CopyTask", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteTask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteTask", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EditTask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EditTask", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EraseAll() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EraseAll", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Go() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Go", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NewTask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewTask", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Refresh() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Refresh", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ReimportTask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ReimportTask", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RunTask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RunTask", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SPlistX_96_PNG() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SPlistX_96_PNG", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ScheduleTask() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ScheduleTask", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Settings() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Settings", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TaskHistory() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TaskHistory", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WS_Green() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WS_Green", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace

Namespace My.Resources
    ' Strongly typed access to the project's resources (blank placeholder images).
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property AdvancedMode() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AdvancedMode", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete", resourceCulture), Global.System.Drawing.Bitmap)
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

        Friend ReadOnly Property Image_3Untitled() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Image_3Untitled", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Image_4Untitled() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Image_4Untitled", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Lib1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Lib1", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Lib2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Lib2", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OneDrive2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OneDrive2", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Refresh() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Refresh", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SplashLogo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SplashLogo", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TaskHistory() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TaskHistory", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property actionscreate() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("actionscreate", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property actionseditpage() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("actionseditpage", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property plain() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("plain", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RetryRound() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RetryRound", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Retrytext1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Retrytext1", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace

Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>Strongly-typed access to the resources of this part (My\Resources\Resources.resx).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Pelvera.SharePoint.Remoting.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property Arrow() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Arrow", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Previous() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Previous", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Next1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Next1", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace

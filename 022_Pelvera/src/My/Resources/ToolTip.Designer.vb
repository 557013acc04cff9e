' Strongly typed access to the ToolTip resources (strings: their own names; images: blank placeholders).
Namespace My.Resources
    Friend Module ToolTip
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ToolTip", GetType(ToolTip).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property [ToolTip_SheetName]() As String
            Get
                Return ResourceManager.GetString("ToolTip_SheetName", resourceCulture)
            End Get
        End Property

    End Module
End Namespace

Namespace WizardFramework

''' <summary>
''' The page lifecycle under the names that part 027's App/Filters pages override: UpdateView fills
''' the controls when the page is loaded, DoesPageContainValidData checks them and Update writes them
''' back when the page is saved. Also the banner format and the resource setters their designers call.
''' </summary>
Partial Public Class WizardPageBase

    ''' <summary>The banner's format name, as the page designers set it.</summary>
    Public Property HeaderFormat() As String

    Public Overridable Sub UpdateView()
    End Sub

    Public Overridable Function DoesPageContainValidData() As Boolean
        Return True
    End Function

    Public Overridable Shadows Sub Update()
    End Sub

    Public Overrides Sub Load()
        MyBase.Load()
        UpdateView()
    End Sub

    Public Overrides Function Validate() As Boolean
        Return MyBase.Validate() AndAlso DoesPageContainValidData()
    End Function

    Public Overrides Sub Save()
        MyBase.Save()
        Update()
    End Sub

    ''' <summary>Sets the page's font from its own resources under the given key.</summary>
    Protected Sub ApplyFontResource(ByVal key As String)
        Dim resources As New System.ComponentModel.ComponentResourceManager(Me.GetType())
        Me.Font = CType(resources.GetObject(key), System.Drawing.Font)
    End Sub

    ''' <summary>Sets the page's text from its own resources under the given key.</summary>
    Protected Sub ApplyTextResource(ByVal key As String)
        Dim resources As New System.ComponentModel.ComponentResourceManager(Me.GetType())
        Me.Text = resources.GetString(key)
    End Sub

End Class

End Namespace

Namespace Pelvera.XPlica

    Partial Class ActivityGridPageView

        Friend WithEvents _contentGrid As AxVSFlex7U.AxVSFlexGrid

#Region "Windows Form Designer generated code "
        ' ''NOTE: The following procedure is required by the Windows Form Designer
        ' ''It can be modified using the Windows Form Designer.  
        ' ''Do not modify it using the code.

        Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ActivityGridPageView))
            Me._contentGrid = New AxVSFlex7U.AxVSFlexGrid
            CType(Me._contentGrid, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            '_contentGrid
            '
            Me._contentGrid.DataSource = Nothing
            Me._contentGrid.Dock = System.Windows.Forms.DockStyle.Fill
            Me._contentGrid.Location = New System.Drawing.Point(0, 0)
            Me._contentGrid.Name = "_contentGrid"
            Me._contentGrid.OcxState = CType(resources.GetObject("_contentGrid.OcxState"), System.Windows.Forms.AxHost.State)
            Me._contentGrid.Size = New System.Drawing.Size(476, 256)
            Me._contentGrid.TabIndex = 0
            '
            'ActivityGridPageView
            '
            Me.Controls.Add(Me._contentGrid)
            Me.Name = "ActivityGridPageView"
            CType(Me._contentGrid, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
#End Region

    End Class

End Namespace

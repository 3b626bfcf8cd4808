<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ilReports = New System.Windows.Forms.ImageList(Me.components)
        Me.TolapCube1 = New RadarSoft.WinForms.Desktop.TOLAPCube()
        Me.tcOLAP = New System.Windows.Forms.TabControl()
        Me.tabGrid = New System.Windows.Forms.TabPage()
        Me.TolapGrid1 = New RadarSoft.WinForms.Grid.TOLAPGrid()
        Me.tabChart = New System.Windows.Forms.TabPage()
        Me.TolapChart1 = New RadarSoft.WinForms.GridChart.TOLAPChart()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadFromFavoritesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenOLAPViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadReportViewFromFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveOLAPViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveOLAPViewAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CloseCubeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.GenerateOfflineCubeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveCubeUncompressedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadOfflineCubeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EmptyChartGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SynchronizeChartGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpDocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VideoTourToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContactUsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsOLAP = New System.Windows.Forms.ToolStrip()
        Me.tsOpenSchema = New System.Windows.Forms.ToolStripButton()
        Me.sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsOpenView = New System.Windows.Forms.ToolStripButton()
        Me.tsSaveView = New System.Windows.Forms.ToolStripButton()
        Me.sep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsResetChartGrid = New System.Windows.Forms.ToolStripButton()
        Me.sep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsSyncChartGrid = New System.Windows.Forms.ToolStripButton()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.tcOLAP.SuspendLayout()
        Me.tabGrid.SuspendLayout()
        Me.tabChart.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.tsOLAP.SuspendLayout()
        Me.SuspendLayout()
        '
        'ilReports
        '
        Me.ilReports.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilReports.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilReports.TransparentColor = System.Drawing.Color.Transparent
        '
        'tcOLAP
        '
        Me.tcOLAP.Controls.Add(Me.tabGrid)
        Me.tcOLAP.Controls.Add(Me.tabChart)
        Me.tcOLAP.Location = New System.Drawing.Point(0, 49)
        Me.tcOLAP.Name = "tcOLAP"
        Me.tcOLAP.SelectedIndex = 0
        Me.tcOLAP.Size = New System.Drawing.Size(994, 619)
        Me.tcOLAP.TabIndex = 0
        '
        'tabGrid
        '
        Me.tabGrid.Controls.Add(Me.TolapGrid1)
        Me.tabGrid.Location = New System.Drawing.Point(4, 22)
        Me.tabGrid.Name = "tabGrid"
        Me.tabGrid.Padding = New System.Windows.Forms.Padding(3)
        Me.tabGrid.Size = New System.Drawing.Size(986, 593)
        Me.tabGrid.TabIndex = 0
        Me.tabGrid.Text = "Grid"
        Me.tabGrid.UseVisualStyleBackColor = True
        '
        'TolapGrid1
        '
        Me.TolapGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TolapGrid1.Location = New System.Drawing.Point(3, 3)
        Me.TolapGrid1.Name = "TolapGrid1"
        Me.TolapGrid1.Size = New System.Drawing.Size(980, 587)
        Me.TolapGrid1.TabIndex = 0
        '
        'tabChart
        '
        Me.tabChart.Controls.Add(Me.TolapChart1)
        Me.tabChart.Location = New System.Drawing.Point(4, 22)
        Me.tabChart.Name = "tabChart"
        Me.tabChart.Padding = New System.Windows.Forms.Padding(3)
        Me.tabChart.Size = New System.Drawing.Size(986, 593)
        Me.tabChart.TabIndex = 1
        Me.tabChart.Text = "Chart"
        Me.tabChart.UseVisualStyleBackColor = True
        '
        'TolapChart1
        '
        Me.TolapChart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TolapChart1.Location = New System.Drawing.Point(3, 3)
        Me.TolapChart1.Name = "TolapChart1"
        Me.TolapChart1.Size = New System.Drawing.Size(980, 587)
        Me.TolapChart1.TabIndex = 0
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem, Me.ViewsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1000, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadFromFavoritesToolStripMenuItem, Me.ToolStripMenuItem1, Me.OpenOLAPViewToolStripMenuItem, Me.LoadReportViewFromFileToolStripMenuItem, Me.SaveOLAPViewToolStripMenuItem, Me.SaveOLAPViewAsToolStripMenuItem, Me.ToolStripMenuItem3, Me.CloseCubeToolStripMenuItem, Me.ToolStripSeparator1, Me.GenerateOfflineCubeToolStripMenuItem, Me.SaveCubeUncompressedToolStripMenuItem, Me.LoadOfflineCubeToolStripMenuItem, Me.ToolStripMenuItem2, Me.ExitToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'LoadFromFavoritesToolStripMenuItem
        '
        Me.LoadFromFavoritesToolStripMenuItem.Name = "LoadFromFavoritesToolStripMenuItem"
        Me.LoadFromFavoritesToolStripMenuItem.Text = "Load From &Favorites"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        '
        'OpenOLAPViewToolStripMenuItem
        '
        Me.OpenOLAPViewToolStripMenuItem.Name = "OpenOLAPViewToolStripMenuItem"
        Me.OpenOLAPViewToolStripMenuItem.Text = "&Open OLAP View"
        '
        'LoadReportViewFromFileToolStripMenuItem
        '
        Me.LoadReportViewFromFileToolStripMenuItem.Name = "LoadReportViewFromFileToolStripMenuItem"
        Me.LoadReportViewFromFileToolStripMenuItem.Text = "Load Report View From File"
        '
        'SaveOLAPViewToolStripMenuItem
        '
        Me.SaveOLAPViewToolStripMenuItem.Name = "SaveOLAPViewToolStripMenuItem"
        Me.SaveOLAPViewToolStripMenuItem.Text = "&Save OLAP View"
        '
        'SaveOLAPViewAsToolStripMenuItem
        '
        Me.SaveOLAPViewAsToolStripMenuItem.Name = "SaveOLAPViewAsToolStripMenuItem"
        Me.SaveOLAPViewAsToolStripMenuItem.Text = "Save OLAP View &As"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        '
        'CloseCubeToolStripMenuItem
        '
        Me.CloseCubeToolStripMenuItem.Name = "CloseCubeToolStripMenuItem"
        Me.CloseCubeToolStripMenuItem.Text = "&Close Cube"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'GenerateOfflineCubeToolStripMenuItem
        '
        Me.GenerateOfflineCubeToolStripMenuItem.Name = "GenerateOfflineCubeToolStripMenuItem"
        Me.GenerateOfflineCubeToolStripMenuItem.Text = "&Generate Offline Cube"
        '
        'SaveCubeUncompressedToolStripMenuItem
        '
        Me.SaveCubeUncompressedToolStripMenuItem.Name = "SaveCubeUncompressedToolStripMenuItem"
        Me.SaveCubeUncompressedToolStripMenuItem.Text = "Save Cube &Uncompressed"
        '
        'LoadOfflineCubeToolStripMenuItem
        '
        Me.LoadOfflineCubeToolStripMenuItem.Name = "LoadOfflineCubeToolStripMenuItem"
        Me.LoadOfflineCubeToolStripMenuItem.Text = "&Load Offline Cube"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ViewsToolStripMenuItem
        '
        Me.ViewsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EmptyChartGridToolStripMenuItem, Me.SynchronizeChartGridToolStripMenuItem})
        Me.ViewsToolStripMenuItem.Name = "ViewsToolStripMenuItem"
        Me.ViewsToolStripMenuItem.Text = "&Views"
        '
        'EmptyChartGridToolStripMenuItem
        '
        Me.EmptyChartGridToolStripMenuItem.Name = "EmptyChartGridToolStripMenuItem"
        Me.EmptyChartGridToolStripMenuItem.Text = "&Empty Chart/Grid"
        '
        'SynchronizeChartGridToolStripMenuItem
        '
        Me.SynchronizeChartGridToolStripMenuItem.Name = "SynchronizeChartGridToolStripMenuItem"
        Me.SynchronizeChartGridToolStripMenuItem.Text = "&Synchronize Chart/Grid"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpDocumentationToolStripMenuItem, Me.VideoTourToolStripMenuItem, Me.ContactUsToolStripMenuItem, Me.ToolStripMenuItem4, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'HelpDocumentationToolStripMenuItem
        '
        Me.HelpDocumentationToolStripMenuItem.Name = "HelpDocumentationToolStripMenuItem"
        Me.HelpDocumentationToolStripMenuItem.Text = "Help &Documentation"
        '
        'VideoTourToolStripMenuItem
        '
        Me.VideoTourToolStripMenuItem.Name = "VideoTourToolStripMenuItem"
        Me.VideoTourToolStripMenuItem.Text = "&Video Tour"
        '
        'ContactUsToolStripMenuItem
        '
        Me.ContactUsToolStripMenuItem.Name = "ContactUsToolStripMenuItem"
        Me.ContactUsToolStripMenuItem.Text = "&Contact Us"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Text = "&About"
        '
        'tsOLAP
        '
        Me.tsOLAP.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsOpenSchema, Me.sep1, Me.tsOpenView, Me.tsSaveView, Me.sep2, Me.tsResetChartGrid, Me.sep3, Me.tsSyncChartGrid})
        Me.tsOLAP.Location = New System.Drawing.Point(0, 24)
        Me.tsOLAP.Name = "tsOLAP"
        Me.tsOLAP.Size = New System.Drawing.Size(1000, 25)
        Me.tsOLAP.TabIndex = 2
        Me.tsOLAP.Text = "ToolStrip1"
        '
        'tsOpenSchema
        '
        Me.tsOpenSchema.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsOpenSchema.Name = "tsOpenSchema"
        Me.tsOpenSchema.Text = "Open Schema"
        Me.tsOpenSchema.ToolTipText = "Load a cube from the favorite schema files"
        '
        'sep1
        '
        Me.sep1.Name = "sep1"
        '
        'tsOpenView
        '
        Me.tsOpenView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsOpenView.Name = "tsOpenView"
        Me.tsOpenView.Text = "Open View"
        Me.tsOpenView.ToolTipText = "Open OLAP View"
        '
        'tsSaveView
        '
        Me.tsSaveView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsSaveView.Name = "tsSaveView"
        Me.tsSaveView.Text = "Save View"
        Me.tsSaveView.ToolTipText = "Save OLAP View"
        '
        'sep2
        '
        Me.sep2.Name = "sep2"
        '
        'tsResetChartGrid
        '
        Me.tsResetChartGrid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsResetChartGrid.Name = "tsResetChartGrid"
        Me.tsResetChartGrid.Text = "Empty Chart/Grid"
        Me.tsResetChartGrid.ToolTipText = "Empty Chart/Grid"
        '
        'sep3
        '
        Me.sep3.Name = "sep3"
        '
        'tsSyncChartGrid
        '
        Me.tsSyncChartGrid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsSyncChartGrid.Name = "tsSyncChartGrid"
        Me.tsSyncChartGrid.Text = "Synchronize Chart/Grid"
        Me.tsSyncChartGrid.ToolTipText = "Synchronize Chart/Grid"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.tcOLAP)
        Me.Controls.Add(Me.tsOLAP)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "OLAP Statistics and Reporting"
        Me.tcOLAP.ResumeLayout(False)
        Me.tabGrid.ResumeLayout(False)
        Me.tabChart.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.tsOLAP.ResumeLayout(False)
        Me.tsOLAP.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ilReports As System.Windows.Forms.ImageList
    Friend WithEvents TolapCube1 As RadarSoft.WinForms.Desktop.TOLAPCube
    Friend WithEvents tcOLAP As System.Windows.Forms.TabControl
    Friend WithEvents tabGrid As System.Windows.Forms.TabPage
    Friend WithEvents TolapGrid1 As RadarSoft.WinForms.Grid.TOLAPGrid
    Friend WithEvents tabChart As System.Windows.Forms.TabPage
    Friend WithEvents TolapChart1 As RadarSoft.WinForms.GridChart.TOLAPChart
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadFromFavoritesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenOLAPViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveOLAPViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveOLAPViewAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CloseCubeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpDocumentationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EmptyChartGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SynchronizeChartGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsOLAP As System.Windows.Forms.ToolStrip
    Friend WithEvents tsOpenSchema As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsOpenView As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSaveView As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsResetChartGrid As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSyncChartGrid As System.Windows.Forms.ToolStripButton
    Friend WithEvents sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GenerateOfflineCubeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadOfflineCubeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LoadReportViewFromFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SaveCubeUncompressedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContactUsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VideoTourToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class

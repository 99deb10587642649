Namespace Brarevia.NetPrint

    Partial Public Class PrintPreview
        Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintPreview))
            Me.MainToolStrip = New System.Windows.Forms.ToolStrip
            Me.PrintButton = New System.Windows.Forms.ToolStripButton
            Me.PageSetupButton = New System.Windows.Forms.ToolStripButton
            Me.FirstSeparator = New System.Windows.Forms.ToolStripSeparator
            Me.ZoomOutButton = New System.Windows.Forms.ToolStripButton
            Me.ZoomComboBox = New System.Windows.Forms.ToolStripComboBox
            Me.ZoomInButton = New System.Windows.Forms.ToolStripButton
            Me.SecondSeparator = New System.Windows.Forms.ToolStripSeparator
            Me.OnePageButton = New System.Windows.Forms.ToolStripButton
            Me.MultiplePagesButton = New System.Windows.Forms.ToolStripDropDownButton
            Me.TwoPagesMenuItem = New System.Windows.Forms.ToolStripMenuItem
            Me.ThreePagesMenuItem = New System.Windows.Forms.ToolStripMenuItem
            Me.FourPagesMenuItem = New System.Windows.Forms.ToolStripMenuItem
            Me.SixPagesMenuItem = New System.Windows.Forms.ToolStripMenuItem
            Me.ThirdSeparator = New System.Windows.Forms.ToolStripSeparator
            Me.FirstPageButton = New System.Windows.Forms.ToolStripButton
            Me.PreviousPageButton = New System.Windows.Forms.ToolStripButton
            Me.PageLabel = New System.Windows.Forms.ToolStripLabel
            Me.NextPageButton = New System.Windows.Forms.ToolStripButton
            Me.LastPageButton = New System.Windows.Forms.ToolStripButton
            Me.FourthSeparator = New System.Windows.Forms.ToolStripSeparator
            Me.PrintOptionsDialog = New System.Windows.Forms.PrintDialog
            Me.Document = New System.Drawing.Printing.PrintDocument
            Me.PreviewControl = New System.Windows.Forms.PrintPreviewControl
            Me.PageSetup = New System.Windows.Forms.PageSetupDialog
            Me.MainToolStrip.SuspendLayout()
            Me.SuspendLayout()
            '
            'ToolStrip2
            '
            Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PrintButton, Me.PageSetupButton, Me.FirstSeparator, Me.ZoomOutButton, Me.ZoomComboBox, Me.ZoomInButton, Me.SecondSeparator, Me.OnePageButton, Me.MultiplePagesButton, Me.ThirdSeparator, Me.FirstPageButton, Me.PreviousPageButton, Me.PageLabel, Me.NextPageButton, Me.LastPageButton, Me.FourthSeparator})
            Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
            Me.MainToolStrip.Name = "ToolStrip2"
            Me.MainToolStrip.Size = New System.Drawing.Size(638, 25)
            Me.MainToolStrip.Stretch = True
            Me.MainToolStrip.TabIndex = 1
            '
            'btnPrint
            '
            Me.PrintButton.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
            Me.PrintButton.Name = "btnPrint"
            Me.PrintButton.Size = New System.Drawing.Size(23, 22)
            Me.PrintButton.ToolTipText = "Print ... (Ctrl+P)"
            '
            'btnSetup
            '
            Me.PageSetupButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.PageSetupButton.Image = CType(resources.GetObject("btnSetup.Image"), System.Drawing.Image)
            Me.PageSetupButton.ImageTransparentColor = System.Drawing.Color.Magenta
            Me.PageSetupButton.Name = "btnSetup"
            Me.PageSetupButton.Size = New System.Drawing.Size(23, 22)
            Me.PageSetupButton.Text = "toolStripButton5"
            Me.PageSetupButton.ToolTipText = "Page setup  ... (Ctrl+S)"
            '
            'header5
            '
            Me.FirstSeparator.Name = "header5"
            Me.FirstSeparator.Size = New System.Drawing.Size(6, 25)
            '
            'btnHeader
            '
            Me.ZoomOutButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.ZoomOutButton.Image = CType(resources.GetObject("btnHeader.Image"), System.Drawing.Image)
            Me.ZoomOutButton.Name = "btnHeader"
            Me.ZoomOutButton.Size = New System.Drawing.Size(23, 22)
            Me.ZoomOutButton.ToolTipText = "Page header ... (Ctrl+H)"
            '
            'cbbZoom
            '
            Me.ZoomComboBox.AutoToolTip = True
            Me.ZoomComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ZoomComboBox.MaxDropDownItems = 9
            Me.ZoomComboBox.Name = "cbbZoom"
            Me.ZoomComboBox.Size = New System.Drawing.Size(75, 25)
            Me.ZoomComboBox.ToolTipText = "Zoom"
            '
            'btnZoomOut
            '
            Me.ZoomInButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.ZoomInButton.Image = CType(resources.GetObject("btnZoomOut.Image"), System.Drawing.Image)
            Me.ZoomInButton.Name = "btnZoomOut"
            Me.ZoomInButton.Size = New System.Drawing.Size(23, 22)
            Me.ZoomInButton.ToolTipText = "Zoom Out ... (Ctrl++)"
            '
            'header13
            '
            Me.SecondSeparator.Name = "header13"
            Me.SecondSeparator.Size = New System.Drawing.Size(6, 25)
            '
            'btnPrevPage
            '
            Me.OnePageButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.OnePageButton.Image = CType(resources.GetObject("btnPrevPage.Image"), System.Drawing.Image)
            Me.OnePageButton.Name = "btnPrevPage"
            Me.OnePageButton.Size = New System.Drawing.Size(23, 22)
            Me.OnePageButton.ToolTipText = "Previous page ... (PgUp)"
            '
            'ToolStripDropDownButton1
            '
            Me.MultiplePagesButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.MultiplePagesButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TwoPagesMenuItem, Me.ThreePagesMenuItem, Me.FourPagesMenuItem, Me.SixPagesMenuItem})
            Me.MultiplePagesButton.Image = CType(resources.GetObject("btnDoc.Image"), System.Drawing.Image)
            Me.MultiplePagesButton.Name = "btnDoc"
            Me.MultiplePagesButton.Size = New System.Drawing.Size(29, 22)
            Me.MultiplePagesButton.ToolTipText = "View"
            '
            'tsmi2Up
            '
            Me.TwoPagesMenuItem.Name = "tsmi2Up"
            Me.TwoPagesMenuItem.Size = New System.Drawing.Size(145, 22)
            Me.TwoPagesMenuItem.Text = "Two Up"
            Me.TwoPagesMenuItem.ToolTipText = "Two Up"
            '
            'tsmVerticalScroll
            '
            Me.ThreePagesMenuItem.Name = "tsmVerticalScroll"
            Me.ThreePagesMenuItem.Size = New System.Drawing.Size(145, 22)
            Me.ThreePagesMenuItem.Text = "Vertical Scroll"
            Me.ThreePagesMenuItem.ToolTipText = "Vertical Scroll"
            '
            'tsmContinuous
            '
            Me.FourPagesMenuItem.Name = "tsmContinuous"
            Me.FourPagesMenuItem.Size = New System.Drawing.Size(145, 22)
            Me.FourPagesMenuItem.Text = "Continuous"
            Me.FourPagesMenuItem.ToolTipText = "Continuous"
            '
            'tsmFacing
            '
            Me.SixPagesMenuItem.Name = "tsmFacing"
            Me.SixPagesMenuItem.Size = New System.Drawing.Size(145, 22)
            Me.SixPagesMenuItem.Text = "Facing"
            Me.SixPagesMenuItem.ToolTipText = "Facing"
            '
            'header16
            '
            Me.ThirdSeparator.Name = "header16"
            Me.ThirdSeparator.Size = New System.Drawing.Size(6, 25)
            '
            'btnNextPage
            '
            Me.FirstPageButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.FirstPageButton.Image = CType(resources.GetObject("btnNextPage.Image"), System.Drawing.Image)
            Me.FirstPageButton.Name = "btnNextPage"
            Me.FirstPageButton.Size = New System.Drawing.Size(23, 22)
            Me.FirstPageButton.ToolTipText = "Next page ... (PgDn)"
            '
            'btnFirstPage
            '
            Me.PreviousPageButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.PreviousPageButton.Image = CType(resources.GetObject("btnFirstPage.Image"), System.Drawing.Image)
            Me.PreviousPageButton.Name = "btnFirstPage"
            Me.PreviousPageButton.Size = New System.Drawing.Size(23, 22)
            Me.PreviousPageButton.ToolTipText = "Go to frist page"
            '
            'ToolStripLabel2
            '
            Me.PageLabel.BackColor = System.Drawing.SystemColors.Window
            Me.PageLabel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
            Me.PageLabel.Name = "ToolStripLabel2"
            Me.PageLabel.Size = New System.Drawing.Size(147, 22)
            Me.PageLabel.Text = "Page %S of %M"
            '
            'btnCheckPaging
            '
            Me.NextPageButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.NextPageButton.Image = CType(resources.GetObject("btnCheckPaging.Image"), System.Drawing.Image)
            Me.NextPageButton.Name = "btnCheckPaging"
            Me.NextPageButton.Size = New System.Drawing.Size(23, 22)
            Me.NextPageButton.ToolTipText = "Repaginate"
            '
            'btnExit
            '
            Me.LastPageButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
            Me.LastPageButton.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
            Me.LastPageButton.Name = "btnExit"
            Me.LastPageButton.Size = New System.Drawing.Size(23, 22)
            Me.LastPageButton.ToolTipText = "Exit"
            '
            'header20
            '
            Me.FourthSeparator.Name = "header20"
            Me.FourthSeparator.Size = New System.Drawing.Size(6, 25)
            '
            'PrintDialog1
            '
            Me.PrintOptionsDialog.AllowPrintToFile = False
            Me.PrintOptionsDialog.Document = Me.Document
            '
            'PrintPreviewControl1
            '
            Me.PreviewControl.AutoZoom = False
            Me.PreviewControl.Document = Me.Document
            Me.PreviewControl.Location = New System.Drawing.Point(24, 50)
            Me.PreviewControl.Name = "PrintPreviewControl1"
            Me.PreviewControl.Size = New System.Drawing.Size(529, 355)
            Me.PreviewControl.TabIndex = 0
            Me.PreviewControl.UseAntiAlias = True
            Me.PreviewControl.Zoom = 0.5
            '
            'PageSetupDialog1
            '
            Me.PageSetup.Document = Me.Document
            Me.PageSetup.EnableMetric = True
            '
            'PrintPreview
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.PreviewControl)
            Me.Controls.Add(Me.MainToolStrip)
            Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Name = "PrintPreview"
            Me.Size = New System.Drawing.Size(638, 455)
            Me.MainToolStrip.ResumeLayout(False)
            Me.MainToolStrip.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        ''' <summary>
        ''' Toolbar order, left to right, follows the AddRange list in InitializeComponent.
        ''' </summary>
        Friend WithEvents MainToolStrip As ToolStrip
        Friend WithEvents PrintButton As ToolStripButton
        Friend WithEvents FirstSeparator As ToolStripSeparator
        Friend WithEvents ZoomOutButton As ToolStripButton
        Friend WithEvents ZoomComboBox As ToolStripComboBox
        Friend WithEvents ZoomInButton As ToolStripButton
        Friend WithEvents SecondSeparator As ToolStripSeparator
        ''' <summary>
        ''' Carries the "Previous page ... (PgUp)" tooltip and runtime Name "btnPrevPage".
        ''' </summary>
        Friend WithEvents OnePageButton As ToolStripButton
        Friend WithEvents ThirdSeparator As ToolStripSeparator
#End Region

    End Class

End Namespace

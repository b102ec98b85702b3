Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintPreviewForm
    Inherits VicoLib.VicoForm

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintPreviewForm))
        Me.toolStrip = New System.Windows.Forms.ToolStrip
        Me.sbtnPrint = New System.Windows.Forms.ToolStripDropDownButton
        Me.menu_Print = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_PrintCurrent = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_PrintRange = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.menu_PrinerFirst = New System.Windows.Forms.ToolStripMenuItem
        Me.sbtnZoom = New System.Windows.Forms.ToolStripDropDownButton
        Me.menu_AutoZoom = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_Zoom1 = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_Zoom2 = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_Zoom3 = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_Zoom4 = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_Zoom5 = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_Zoom6 = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_Zoom7 = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_Zoom8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.btnOnePage = New System.Windows.Forms.ToolStripButton
        Me.btnTwoPage = New System.Windows.Forms.ToolStripButton
        Me.btnMultiPage = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.btnFirstPage = New System.Windows.Forms.ToolStripButton
        Me.btnPreviousPage = New System.Windows.Forms.ToolStripButton
        Me.txtPageNumber = New System.Windows.Forms.ToolStripTextBox
        Me.btnNextPage = New System.Windows.Forms.ToolStripButton
        Me.btnLastPage = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.txtFromPage = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.txtToPage = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.btnClose = New System.Windows.Forms.ToolStripButton
        Me.LabBedNo = New System.Windows.Forms.ToolStripLabel
        Me.TextBedNo = New System.Windows.Forms.ToolStripTextBox
        Me.LabTiQu = New System.Windows.Forms.ToolStripLabel
        Me.contextMenuPage = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menu_Page1 = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_Page2 = New System.Windows.Forms.ToolStripMenuItem
        Me.menu_Page3 = New System.Windows.Forms.ToolStripMenuItem
        Me.printPreviewControl = New System.Windows.Forms.PrintPreviewControl
        Me.pnl_MainTop.SuspendLayout()
        Me.pnl_MainBottom.SuspendLayout()
        Me.toolStrip.SuspendLayout()
        Me.contextMenuPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_MainTop
        '
        Me.pnl_MainTop.Size = New System.Drawing.Size(861, 7)
        '
        'pnl_MainTopMiddle
        '
        Me.pnl_MainTopMiddle.Size = New System.Drawing.Size(845, 7)
        '
        'pnl_MainTopRight
        '
        Me.pnl_MainTopRight.Location = New System.Drawing.Point(853, 0)
        '
        'pnl_MainBottom
        '
        Me.pnl_MainBottom.Location = New System.Drawing.Point(7, 626)
        Me.pnl_MainBottom.Size = New System.Drawing.Size(861, 8)
        '
        'pnl_MainBottomRight
        '
        Me.pnl_MainBottomRight.Location = New System.Drawing.Point(853, 0)
        '
        'pnl_MainBottomMiddle
        '
        Me.pnl_MainBottomMiddle.Size = New System.Drawing.Size(853, 8)
        '
        'toolStrip
        '
        Me.toolStrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.toolStrip.Font = New System.Drawing.Font("宋体", 9.8!)
        Me.toolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sbtnPrint, Me.sbtnZoom, Me.ToolStripSeparator1, Me.btnOnePage, Me.btnTwoPage, Me.btnMultiPage, Me.ToolStripSeparator2, Me.btnFirstPage, Me.btnPreviousPage, Me.txtPageNumber, Me.btnNextPage, Me.btnLastPage, Me.ToolStripSeparator3, Me.ToolStripLabel1, Me.txtFromPage, Me.ToolStripLabel2, Me.txtToPage, Me.ToolStripSeparator4, Me.btnClose, Me.LabBedNo, Me.TextBedNo, Me.LabTiQu})
        Me.toolStrip.Location = New System.Drawing.Point(7, 32)
        Me.toolStrip.Name = "toolStrip"
        Me.toolStrip.Size = New System.Drawing.Size(861, 25)
        Me.toolStrip.TabIndex = 8
        '
        'sbtnPrint
        '
        Me.sbtnPrint.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menu_Print, Me.menu_PrintCurrent, Me.menu_PrintRange, Me.ToolStripSeparator5, Me.menu_PrinerFirst})
        Me.sbtnPrint.Image = My.Resources.Resources.Print
        Me.sbtnPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.sbtnPrint.Name = "sbtnPrint"
        Me.sbtnPrint.Size = New System.Drawing.Size(29, 22)
        Me.sbtnPrint.ToolTipText = "打印"
        '
        'menu_Print
        '
        Me.menu_Print.Name = "menu_Print"
        Me.menu_Print.Size = New System.Drawing.Size(193, 22)
        Me.menu_Print.Text = "打印全部页(&P)"
        '
        'menu_PrintCurrent
        '
        Me.menu_PrintCurrent.Name = "menu_PrintCurrent"
        Me.menu_PrintCurrent.Size = New System.Drawing.Size(193, 22)
        Me.menu_PrintCurrent.Text = "打印当前页(&E)"
        '
        'menu_PrintRange
        '
        Me.menu_PrintRange.Name = "menu_PrintRange"
        Me.menu_PrintRange.Size = New System.Drawing.Size(193, 22)
        Me.menu_PrintRange.Text = "打印指定范围页(&G)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(190, 6)
        '
        'menu_PrinerFirst
        '
        Me.menu_PrinerFirst.Name = "menu_PrinerFirst"
        Me.menu_PrinerFirst.Size = New System.Drawing.Size(193, 22)
        Me.menu_PrinerFirst.Text = "选择打印机(&S)"
        '
        'sbtnZoom
        '
        Me.sbtnZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.sbtnZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menu_AutoZoom, Me.menu_Zoom1, Me.menu_Zoom2, Me.menu_Zoom3, Me.menu_Zoom4, Me.menu_Zoom5, Me.menu_Zoom6, Me.menu_Zoom7, Me.menu_Zoom8})
        Me.sbtnZoom.Image = My.Resources.Resources.Size
        Me.sbtnZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.sbtnZoom.Name = "sbtnZoom"
        Me.sbtnZoom.Size = New System.Drawing.Size(29, 22)
        Me.sbtnZoom.ToolTipText = "显示比例"
        '
        'menu_AutoZoom
        '
        Me.menu_AutoZoom.Name = "menu_AutoZoom"
        Me.menu_AutoZoom.Size = New System.Drawing.Size(102, 22)
        Me.menu_AutoZoom.Text = "自动"
        '
        'menu_Zoom1
        '
        Me.menu_Zoom1.Name = "menu_Zoom1"
        Me.menu_Zoom1.Size = New System.Drawing.Size(102, 22)
        Me.menu_Zoom1.Text = "500%"
        '
        'menu_Zoom2
        '
        Me.menu_Zoom2.Name = "menu_Zoom2"
        Me.menu_Zoom2.Size = New System.Drawing.Size(102, 22)
        Me.menu_Zoom2.Text = "200%"
        '
        'menu_Zoom3
        '
        Me.menu_Zoom3.Name = "menu_Zoom3"
        Me.menu_Zoom3.Size = New System.Drawing.Size(102, 22)
        Me.menu_Zoom3.Text = "150%"
        '
        'menu_Zoom4
        '
        Me.menu_Zoom4.Name = "menu_Zoom4"
        Me.menu_Zoom4.Size = New System.Drawing.Size(102, 22)
        Me.menu_Zoom4.Text = "100%"
        '
        'menu_Zoom5
        '
        Me.menu_Zoom5.Name = "menu_Zoom5"
        Me.menu_Zoom5.Size = New System.Drawing.Size(102, 22)
        Me.menu_Zoom5.Text = "75%"
        '
        'menu_Zoom6
        '
        Me.menu_Zoom6.Name = "menu_Zoom6"
        Me.menu_Zoom6.Size = New System.Drawing.Size(102, 22)
        Me.menu_Zoom6.Text = "50%"
        '
        'menu_Zoom7
        '
        Me.menu_Zoom7.Name = "menu_Zoom7"
        Me.menu_Zoom7.Size = New System.Drawing.Size(102, 22)
        Me.menu_Zoom7.Text = "25%"
        '
        'menu_Zoom8
        '
        Me.menu_Zoom8.Name = "menu_Zoom8"
        Me.menu_Zoom8.Size = New System.Drawing.Size(102, 22)
        Me.menu_Zoom8.Text = "10%"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnOnePage
        '
        Me.btnOnePage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOnePage.Image = My.Resources.Resources.OnePage
        Me.btnOnePage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOnePage.Name = "btnOnePage"
        Me.btnOnePage.Size = New System.Drawing.Size(23, 22)
        Me.btnOnePage.ToolTipText = "单页预览"
        '
        'btnTwoPage
        '
        Me.btnTwoPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTwoPage.Image = My.Resources.Resources.TwoPage
        Me.btnTwoPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTwoPage.Name = "btnTwoPage"
        Me.btnTwoPage.Size = New System.Drawing.Size(23, 22)
        Me.btnTwoPage.ToolTipText = "双页预览"
        '
        'btnMultiPage
        '
        Me.btnMultiPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMultiPage.Image = My.Resources.Resources.MultiPage
        Me.btnMultiPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMultiPage.Name = "btnMultiPage"
        Me.btnMultiPage.Size = New System.Drawing.Size(23, 22)
        Me.btnMultiPage.ToolTipText = "多页预览"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btnFirstPage
        '
        Me.btnFirstPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFirstPage.Image = My.Resources.Resources.PreviewFirst
        Me.btnFirstPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFirstPage.Name = "btnFirstPage"
        Me.btnFirstPage.Size = New System.Drawing.Size(23, 22)
        Me.btnFirstPage.ToolTipText = "第一页"
        '
        'btnPreviousPage
        '
        Me.btnPreviousPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPreviousPage.Image = My.Resources.Resources.PreviewPrevious
        Me.btnPreviousPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPreviousPage.Name = "btnPreviousPage"
        Me.btnPreviousPage.Size = New System.Drawing.Size(23, 22)
        Me.btnPreviousPage.ToolTipText = "上一页"
        '
        'txtPageNumber
        '
        Me.txtPageNumber.Name = "txtPageNumber"
        Me.txtPageNumber.Size = New System.Drawing.Size(45, 25)
        Me.txtPageNumber.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtPageNumber.ToolTipText = "当前页的页码"
        '
        'btnNextPage
        '
        Me.btnNextPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNextPage.Image = My.Resources.Resources.PreviewNext
        Me.btnNextPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnNextPage.Name = "btnNextPage"
        Me.btnNextPage.Size = New System.Drawing.Size(23, 22)
        Me.btnNextPage.ToolTipText = "下一页"
        '
        'btnLastPage
        '
        Me.btnLastPage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnLastPage.Image = My.Resources.Resources.PreviewLast
        Me.btnLastPage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLastPage.Name = "btnLastPage"
        Me.btnLastPage.Size = New System.Drawing.Size(23, 22)
        Me.btnLastPage.ToolTipText = "最后一页"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(49, 22)
        Me.ToolStripLabel1.Text = "指定页"
        '
        'txtFromPage
        '
        Me.txtFromPage.MaxLength = 5
        Me.txtFromPage.Name = "txtFromPage"
        Me.txtFromPage.Size = New System.Drawing.Size(45, 25)
        Me.txtFromPage.Text = "1"
        Me.txtFromPage.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(21, 22)
        Me.ToolStripLabel2.Text = "至"
        '
        'txtToPage
        '
        Me.txtToPage.MaxLength = 5
        Me.txtToPage.Name = "txtToPage"
        Me.txtToPage.Size = New System.Drawing.Size(45, 25)
        Me.txtToPage.Text = "1"
        Me.txtToPage.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'btnClose
        '
        Me.btnClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnClose.Font = New System.Drawing.Font("宋体", 9.8!)
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(60, 22)
        Me.btnClose.Text = "关闭(&C)"
        Me.btnClose.ToolTipText = "关闭预览"
        '
        'LabBedNo
        '
        Me.LabBedNo.Name = "LabBedNo"
        Me.LabBedNo.Size = New System.Drawing.Size(49, 22)
        Me.LabBedNo.Text = "床号："
        Me.LabBedNo.Visible = False
        '
        'TextBedNo
        '
        Me.TextBedNo.Name = "TextBedNo"
        Me.TextBedNo.Size = New System.Drawing.Size(40, 25)
        Me.TextBedNo.Visible = False
        '
        'LabTiQu
        '
        Me.LabTiQu.Name = "LabTiQu"
        Me.LabTiQu.Size = New System.Drawing.Size(35, 22)
        Me.LabTiQu.Text = "提取"
        Me.LabTiQu.ToolTipText = "提取"
        Me.LabTiQu.Visible = False
        '
        'contextMenuPage
        '
        Me.contextMenuPage.Font = New System.Drawing.Font("宋体", 9.8!)
        Me.contextMenuPage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menu_Page1, Me.menu_Page2, Me.menu_Page3})
        Me.contextMenuPage.Name = "context_Zoom"
        Me.contextMenuPage.Size = New System.Drawing.Size(103, 70)
        '
        'menu_Page1
        '
        Me.menu_Page1.Name = "menu_Page1"
        Me.menu_Page1.Size = New System.Drawing.Size(102, 22)
        Me.menu_Page1.Text = "2×2"
        '
        'menu_Page2
        '
        Me.menu_Page2.Name = "menu_Page2"
        Me.menu_Page2.Size = New System.Drawing.Size(102, 22)
        Me.menu_Page2.Text = "2×3"
        '
        'menu_Page3
        '
        Me.menu_Page3.Name = "menu_Page3"
        Me.menu_Page3.Size = New System.Drawing.Size(102, 22)
        Me.menu_Page3.Text = "3×3"
        '
        'printPreviewControl
        '
        Me.printPreviewControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.printPreviewControl.Location = New System.Drawing.Point(7, 32)
        Me.printPreviewControl.Name = "printPreviewControl"
        Me.printPreviewControl.Size = New System.Drawing.Size(861, 594)
        Me.printPreviewControl.TabIndex = 9
        '
        'PrintPreviewForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(875, 640)
        Me.Controls.Add(Me.toolStrip)
        Me.Controls.Add(Me.printPreviewControl)
        Me.Name = "PrintPreviewForm"
        Me.Text = "打印预览"
        Me.TitleText = "打印预览"
        Me.Controls.SetChildIndex(Me.pnl_MainTop, 0)
        Me.Controls.SetChildIndex(Me.pnl_MainBottom, 0)
        Me.Controls.SetChildIndex(Me.printPreviewControl, 0)
        Me.Controls.SetChildIndex(Me.toolStrip, 0)
        Me.pnl_MainTop.ResumeLayout(False)
        Me.pnl_MainBottom.ResumeLayout(False)
        Me.toolStrip.ResumeLayout(False)
        Me.toolStrip.PerformLayout()
        Me.contextMenuPage.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents toolStrip As System.Windows.Forms.ToolStrip
    Private WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents btnOnePage As System.Windows.Forms.ToolStripButton
    Private WithEvents btnTwoPage As System.Windows.Forms.ToolStripButton
    Private WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents btnFirstPage As System.Windows.Forms.ToolStripButton
    Private WithEvents btnPreviousPage As System.Windows.Forms.ToolStripButton
    Private WithEvents btnNextPage As System.Windows.Forms.ToolStripButton
    Private WithEvents btnLastPage As System.Windows.Forms.ToolStripButton
    Private WithEvents btnClose As System.Windows.Forms.ToolStripButton
    Private WithEvents btnMultiPage As System.Windows.Forms.ToolStripButton
    Private WithEvents contextMenuPage As System.Windows.Forms.ContextMenuStrip
    Private WithEvents menu_Page1 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menu_Page2 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menu_Page3 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents printPreviewControl As System.Windows.Forms.PrintPreviewControl
    Private WithEvents txtPageNumber As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtFromPage As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtToPage As System.Windows.Forms.ToolStripTextBox
    Private WithEvents sbtnPrint As System.Windows.Forms.ToolStripDropDownButton
    Private WithEvents menu_Print As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menu_PrinerFirst As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents sbtnZoom As System.Windows.Forms.ToolStripDropDownButton
    Private WithEvents menu_AutoZoom As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menu_Zoom1 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menu_Zoom2 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menu_Zoom3 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menu_Zoom4 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menu_Zoom5 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menu_Zoom6 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menu_Zoom7 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents menu_Zoom8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menu_PrintCurrent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menu_PrintRange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LabBedNo As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TextBedNo As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents LabTiQu As System.Windows.Forms.ToolStripLabel
End Class
End Namespace

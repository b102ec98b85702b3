Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintButton
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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

    ' Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ' 注意: 以下过程是 Windows 窗体设计器所必需的
    ' 可以使用 Windows 窗体设计器修改它。  
    ' 不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.menuPrint = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miPrintOnly = New System.Windows.Forms.ToolStripMenuItem
        Me.miPrinterFirst = New System.Windows.Forms.ToolStripMenuItem
        Me.dbtnPrint = New VicoLib.DropDownButton
        Me.menuPrint.SuspendLayout()
        Me.SuspendLayout()
        '
        'menuPrint
        '
        Me.menuPrint.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.menuPrint.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miPrintOnly, Me.miPrinterFirst})
        Me.menuPrint.Name = "menuPrint"
        Me.menuPrint.Size = New System.Drawing.Size(166, 48)
        '
        'miPrintOnly
        '
        Me.miPrintOnly.Name = "miPrintOnly"
        Me.miPrintOnly.Size = New System.Drawing.Size(165, 22)
        Me.miPrintOnly.Text = "直接打印(&P)"
        '
        'miPrinterFirst
        '
        Me.miPrinterFirst.Name = "miPrinterFirst"
        Me.miPrinterFirst.Size = New System.Drawing.Size(165, 22)
        Me.miPrinterFirst.Text = "选择打印机(&S)"
        '
        'dbtnPrint
        '
        Me.dbtnPrint.ActiveColor = System.Drawing.Color.Silver
        Me.dbtnPrint.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.dbtnPrint.ButtonType = VicoLib.SkinButton.BtnType.Normal
        Me.dbtnPrint.ContextMenuStrip = Me.menuPrint
        Me.dbtnPrint.DisabledColor = System.Drawing.Color.DimGray
        Me.dbtnPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dbtnPrint.Font = New System.Drawing.Font("SimSun", 10.5!)
        Me.dbtnPrint.HoverColor = System.Drawing.Color.Gold
        Me.dbtnPrint.Location = New System.Drawing.Point(0, 0)
        Me.dbtnPrint.Name = "dbtnPrint"
        Me.dbtnPrint.Size = New System.Drawing.Size(75, 25)
        Me.dbtnPrint.TabIndex = 5
        Me.dbtnPrint.Text = "打印(&P)"
        Me.dbtnPrint.UseVisualStyleBackColor = True
        '
        'PrintButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.dbtnPrint)
        Me.Name = "PrintButton"
        Me.Size = New System.Drawing.Size(75, 25)
        Me.menuPrint.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents menuPrint As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miPrintOnly As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miPrinterFirst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dbtnPrint As VicoLib.DropDownButton

End Class
End Namespace

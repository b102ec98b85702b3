Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeBarItem
    Inherits System.Windows.Forms.UserControl

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbl_ItemSizeChange = New System.Windows.Forms.Label()
        Me.lblItemName = New System.Windows.Forms.Label()
        Me.ctlNavActItem = New NavActItemControl()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbl_ItemSizeChange)
        Me.Panel1.Controls.Add(Me.lblItemName)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(153, 22)
        Me.Panel1.TabIndex = 10
        '
        'lbl_ItemSizeChange
        '
        Me.lbl_ItemSizeChange.Image = Global.My.Resources.Resources.NaviButtonExtend_1
        Me.lbl_ItemSizeChange.Location = New System.Drawing.Point(0, 3)
        Me.lbl_ItemSizeChange.Name = "lbl_ItemSizeChange"
        Me.lbl_ItemSizeChange.Size = New System.Drawing.Size(15, 15)
        Me.lbl_ItemSizeChange.TabIndex = 11
        Me.lbl_ItemSizeChange.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblItemName
        '
        Me.lblItemName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblItemName.AutoSize = True
        Me.lblItemName.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblItemName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblItemName.Location = New System.Drawing.Point(18, 4)
        Me.lblItemName.Name = "lblItemName"
        Me.lblItemName.Size = New System.Drawing.Size(52, 14)
        Me.lblItemName.TabIndex = 10
        Me.lblItemName.Text = "类型名"
        '
        'ctlNavActItem
        '
        Me.ctlNavActItem.AutoSize = False
        Me.ctlNavActItem.Dock = System.Windows.Forms.DockStyle.Top
        Me.ctlNavActItem.Location = New System.Drawing.Point(0, 22)
        Me.ctlNavActItem.Name = "ctlNavActItem"
        Me.ctlNavActItem.BackColor = System.Drawing.Color.White
        Me.ctlNavActItem.Size = New System.Drawing.Size(153, 0)
        Me.ctlNavActItem.TabIndex = 11
        '
        'TreeBarItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.ctlNavActItem)
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "TreeBarItem"
        Me.Size = New System.Drawing.Size(153, 22)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbl_ItemSizeChange As System.Windows.Forms.Label
    Friend WithEvents lblItemName As System.Windows.Forms.Label
    Public WithEvents ctlNavActItem As NavActItemControl

End Class
End Namespace

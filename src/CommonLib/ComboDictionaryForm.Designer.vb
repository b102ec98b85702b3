Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComboDictionaryForm
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Me.lst_Items = New System.Windows.Forms.ListBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.sbtn_PageDown = New CommonLib.SkinButton()
        Me.sbtn_PageUp = New CommonLib.SkinButton()
        Me.sbtn_OK = New CommonLib.SkinButton()
        Me.sbtn_Cancel = New CommonLib.SkinButton()
        Me.tlt_Dictionary = New System.Windows.Forms.ToolTip(Me.components)
        Me.lst_ExtraInfo = New System.Windows.Forms.ListBox()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lst_Items
        '
        Me.lst_Items.AccessibleDescription = "字典项目列表"
        Me.lst_Items.AccessibleName = "ListBox"
        Me.lst_Items.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lst_Items.Dock = System.Windows.Forms.DockStyle.Top
        Me.lst_Items.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lst_Items.FormattingEnabled = True
        Me.lst_Items.ItemHeight = 16
        Me.lst_Items.Location = New System.Drawing.Point(0, 0)
        Me.lst_Items.Margin = New System.Windows.Forms.Padding(0)
        Me.lst_Items.Name = "lst_Items"
        Me.lst_Items.Size = New System.Drawing.Size(354, 130)
        Me.lst_Items.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.sbtn_PageDown)
        Me.Panel2.Controls.Add(Me.sbtn_PageUp)
        Me.Panel2.Controls.Add(Me.sbtn_OK)
        Me.Panel2.Controls.Add(Me.sbtn_Cancel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 130)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(0, 6, 0, 6)
        Me.Panel2.Size = New System.Drawing.Size(354, 40)
        Me.Panel2.TabIndex = 4
        '
        'sbtn_PageDown
        '
        Me.sbtn_PageDown.ActiveColor = System.Drawing.Color.Silver
        Me.sbtn_PageDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtn_PageDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sbtn_PageDown.BackgroundImage = My.Resources.Resources.NextPage
        Me.sbtn_PageDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.sbtn_PageDown.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.sbtn_PageDown.DisabledColor = System.Drawing.Color.DimGray
        Me.sbtn_PageDown.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.sbtn_PageDown.HoverColor = System.Drawing.Color.Gold
        Me.sbtn_PageDown.Location = New System.Drawing.Point(305, 6)
        Me.sbtn_PageDown.Name = "sbtn_PageDown"
        Me.sbtn_PageDown.Size = New System.Drawing.Size(40, 25)
        Me.sbtn_PageDown.TabIndex = 3
        Me.sbtn_PageDown.UseVisualStyleBackColor = True
        '
        'sbtn_PageUp
        '
        Me.sbtn_PageUp.ActiveColor = System.Drawing.Color.Silver
        Me.sbtn_PageUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sbtn_PageUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sbtn_PageUp.BackgroundImage = My.Resources.Resources.PrePage
        Me.sbtn_PageUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.sbtn_PageUp.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.sbtn_PageUp.DisabledColor = System.Drawing.Color.DimGray
        Me.sbtn_PageUp.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.sbtn_PageUp.HoverColor = System.Drawing.Color.Gold
        Me.sbtn_PageUp.Location = New System.Drawing.Point(266, 6)
        Me.sbtn_PageUp.Name = "sbtn_PageUp"
        Me.sbtn_PageUp.Size = New System.Drawing.Size(40, 25)
        Me.sbtn_PageUp.TabIndex = 2
        Me.sbtn_PageUp.UseVisualStyleBackColor = True
        '
        'sbtn_OK
        '
        Me.sbtn_OK.ActiveColor = System.Drawing.Color.Silver
        Me.sbtn_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtn_OK.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sbtn_OK.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.sbtn_OK.DisabledColor = System.Drawing.Color.DimGray
        Me.sbtn_OK.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.sbtn_OK.HoverColor = System.Drawing.Color.Gold
        Me.sbtn_OK.Location = New System.Drawing.Point(6, 6)
        Me.sbtn_OK.Name = "sbtn_OK"
        Me.sbtn_OK.Size = New System.Drawing.Size(64, 25)
        Me.sbtn_OK.TabIndex = 0
        Me.sbtn_OK.Text = "确定"
        Me.sbtn_OK.UseVisualStyleBackColor = True
        '
        'sbtn_Cancel
        '
        Me.sbtn_Cancel.ActiveColor = System.Drawing.Color.Silver
        Me.sbtn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.sbtn_Cancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sbtn_Cancel.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.sbtn_Cancel.DisabledColor = System.Drawing.Color.DimGray
        Me.sbtn_Cancel.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.sbtn_Cancel.HoverColor = System.Drawing.Color.Gold
        Me.sbtn_Cancel.Location = New System.Drawing.Point(76, 6)
        Me.sbtn_Cancel.Name = "sbtn_Cancel"
        Me.sbtn_Cancel.Size = New System.Drawing.Size(64, 25)
        Me.sbtn_Cancel.TabIndex = 1
        Me.sbtn_Cancel.Text = "取消"
        Me.sbtn_Cancel.UseVisualStyleBackColor = True
        '
        'tlt_Dictionary
        '
        Me.tlt_Dictionary.AutoPopDelay = 500
        Me.tlt_Dictionary.InitialDelay = 100
        Me.tlt_Dictionary.ReshowDelay = 100
        '
        'lst_ExtraInfo
        '
        Me.lst_ExtraInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lst_ExtraInfo.Font = New System.Drawing.Font("宋体", 12.0!)
        Me.lst_ExtraInfo.FormattingEnabled = True
        Me.lst_ExtraInfo.ItemHeight = 16
        Me.lst_ExtraInfo.Location = New System.Drawing.Point(318, 1)
        Me.lst_ExtraInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.lst_ExtraInfo.Name = "lst_ExtraInfo"
        Me.lst_ExtraInfo.Size = New System.Drawing.Size(35, 128)
        Me.lst_ExtraInfo.TabIndex = 5
        Me.lst_ExtraInfo.TabStop = False
        Me.lst_ExtraInfo.Visible = False
        '
        'ComboDictionaryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(354, 170)
        Me.Controls.Add(Me.lst_ExtraInfo)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.lst_Items)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "ComboDictionaryForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "ComboDictionaryForm"
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lst_Items As System.Windows.Forms.ListBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents sbtn_PageDown As CommonLib.SkinButton
    Friend WithEvents sbtn_PageUp As CommonLib.SkinButton
    Friend WithEvents sbtn_OK As CommonLib.SkinButton
    Friend WithEvents sbtn_Cancel As CommonLib.SkinButton
    Friend WithEvents tlt_Dictionary As System.Windows.Forms.ToolTip
    Friend WithEvents lst_ExtraInfo As System.Windows.Forms.ListBox
End Class
End Namespace

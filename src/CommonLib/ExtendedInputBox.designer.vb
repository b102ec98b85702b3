Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExtendedInputBox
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
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblWarn = New System.Windows.Forms.Label()
        Me.txtInput = New CommonLib.SpecialInputBox()
        Me.menuRightContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.menu_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.menu_Redo = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.menu_Cut = New System.Windows.Forms.ToolStripMenuItem()
        Me.menu_Copy = New System.Windows.Forms.ToolStripMenuItem()
        Me.menu_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.menu_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.menu_SelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.dBtnScript = New VicoLib.DropDownButton()
        Me.menuScript = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miSuperScript = New System.Windows.Forms.ToolStripMenuItem()
        Me.miSubScript = New System.Windows.Forms.ToolStripMenuItem()
        Me.sbtn_Cancel = New CommonLib.SkinButton()
        Me.sbtn_Special = New CommonLib.SkinButton()
        Me.sbtn_OK = New CommonLib.SkinButton()
        Me.tmFlicker = New System.Windows.Forms.Timer(Me.components)
        Me.pnl_MainTop.SuspendLayout()
        Me.pnl_MainBottom.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.menuRightContext.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.menuScript.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.lblWarn)
        Me.Panel1.Controls.Add(Me.txtInput)
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(295, 123)
        Me.Panel1.TabIndex = 0
        '
        'lblWarn
        '
        Me.lblWarn.BackColor = System.Drawing.SystemColors.Window
        Me.lblWarn.Location = New System.Drawing.Point(6, 5)
        Me.lblWarn.Name = "lblWarn"
        Me.lblWarn.Size = New System.Drawing.Size(265, 22)
        Me.lblWarn.TabIndex = 1
        Me.lblWarn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblWarn.Visible = False
        '
        'txtInput
        '
        Me.txtInput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInput.DetectUrls = False
        Me.txtInput.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtInput.HideSelection = False
        Me.txtInput.Location = New System.Drawing.Point(0, 0)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.txtInput.Size = New System.Drawing.Size(295, 123)
        Me.txtInput.TabIndex = 0
        Me.txtInput.Text = ""
        '
        'menuRightContext
        '
        Me.menuRightContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.menu_Undo, Me.menu_Redo, Me.ToolStripMenuItem2, Me.menu_Cut, Me.menu_Copy, Me.menu_Paste, Me.menu_Delete, Me.ToolStripMenuItem1, Me.menu_SelectAll})
        Me.menuRightContext.Name = "ContextMenuStrip1"
        Me.menuRightContext.Size = New System.Drawing.Size(113, 170)
        '
        'menu_Undo
        '
        Me.menu_Undo.Name = "menu_Undo"
        Me.menu_Undo.Size = New System.Drawing.Size(112, 22)
        Me.menu_Undo.Text = "撤销(&U)"
        '
        'menu_Redo
        '
        Me.menu_Redo.Name = "menu_Redo"
        Me.menu_Redo.Size = New System.Drawing.Size(112, 22)
        Me.menu_Redo.Text = "重做(&R)"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(109, 6)
        '
        'menu_Cut
        '
        Me.menu_Cut.Name = "menu_Cut"
        Me.menu_Cut.Size = New System.Drawing.Size(112, 22)
        Me.menu_Cut.Text = "剪切(&T)"
        '
        'menu_Copy
        '
        Me.menu_Copy.Name = "menu_Copy"
        Me.menu_Copy.Size = New System.Drawing.Size(112, 22)
        Me.menu_Copy.Text = "复制(&C)"
        '
        'menu_Paste
        '
        Me.menu_Paste.Name = "menu_Paste"
        Me.menu_Paste.Size = New System.Drawing.Size(112, 22)
        Me.menu_Paste.Text = "粘贴(&P)"
        '
        'menu_Delete
        '
        Me.menu_Delete.Name = "menu_Delete"
        Me.menu_Delete.Size = New System.Drawing.Size(112, 22)
        Me.menu_Delete.Text = "删除(&D)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(109, 6)
        '
        'menu_SelectAll
        '
        Me.menu_SelectAll.Name = "menu_SelectAll"
        Me.menu_SelectAll.Size = New System.Drawing.Size(112, 22)
        Me.menu_SelectAll.Text = "全选(&A)"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.dBtnScript)
        Me.Panel2.Controls.Add(Me.sbtn_Cancel)
        Me.Panel2.Controls.Add(Me.sbtn_Special)
        Me.Panel2.Controls.Add(Me.sbtn_OK)
        Me.Panel2.Location = New System.Drawing.Point(3, 131)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(298, 30)
        Me.Panel2.TabIndex = 1
        '
        'dBtnScript
        '
        Me.dBtnScript.ActiveColor = System.Drawing.Color.Silver
        Me.dBtnScript.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.dBtnScript.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.dBtnScript.ButtonType = VicoLib.SkinButton.BtnType.Main
        Me.dBtnScript.ContextMenuStrip = Me.menuScript
        Me.dBtnScript.DisabledColor = System.Drawing.Color.DimGray
        Me.dBtnScript.Font = New System.Drawing.Font("SimSun", 10.5!)
        Me.dBtnScript.HoverColor = System.Drawing.Color.Gold
        Me.dBtnScript.Location = New System.Drawing.Point(3, 3)
        Me.dBtnScript.Name = "dBtnScript"
        Me.dBtnScript.Size = New System.Drawing.Size(72, 25)
        Me.dBtnScript.TabIndex = 0
        Me.dBtnScript.Text = "上下标"
        Me.dBtnScript.UseVisualStyleBackColor = True
        '
        'menuScript
        '
        Me.menuScript.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miSuperScript, Me.miSubScript})
        Me.menuScript.Name = "menuScript"
        Me.menuScript.Size = New System.Drawing.Size(95, 48)
        '
        'miSuperScript
        '
        Me.miSuperScript.Name = "miSuperScript"
        Me.miSuperScript.Size = New System.Drawing.Size(94, 22)
        Me.miSuperScript.Text = "上标"
        '
        'miSubScript
        '
        Me.miSubScript.Name = "miSubScript"
        Me.miSubScript.Size = New System.Drawing.Size(94, 22)
        Me.miSubScript.Text = "下标"
        '
        'sbtn_Cancel
        '
        Me.sbtn_Cancel.ActiveColor = System.Drawing.Color.Silver
        Me.sbtn_Cancel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.sbtn_Cancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sbtn_Cancel.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.sbtn_Cancel.DisabledColor = System.Drawing.Color.DimGray
        Me.sbtn_Cancel.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.sbtn_Cancel.HoverColor = System.Drawing.Color.Gold
        Me.sbtn_Cancel.Location = New System.Drawing.Point(231, 3)
        Me.sbtn_Cancel.Name = "sbtn_Cancel"
        Me.sbtn_Cancel.Size = New System.Drawing.Size(64, 25)
        Me.sbtn_Cancel.TabIndex = 3
        Me.sbtn_Cancel.Text = "取消"
        Me.sbtn_Cancel.UseVisualStyleBackColor = True
        '
        'sbtn_Special
        '
        Me.sbtn_Special.ActiveColor = System.Drawing.Color.Silver
        Me.sbtn_Special.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.sbtn_Special.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sbtn_Special.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.sbtn_Special.DisabledColor = System.Drawing.Color.DimGray
        Me.sbtn_Special.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.sbtn_Special.HoverColor = System.Drawing.Color.Gold
        Me.sbtn_Special.Location = New System.Drawing.Point(78, 3)
        Me.sbtn_Special.Name = "sbtn_Special"
        Me.sbtn_Special.Size = New System.Drawing.Size(68, 25)
        Me.sbtn_Special.TabIndex = 1
        Me.sbtn_Special.Text = "特殊字符"
        Me.sbtn_Special.UseVisualStyleBackColor = True
        '
        'sbtn_OK
        '
        Me.sbtn_OK.ActiveColor = System.Drawing.Color.Silver
        Me.sbtn_OK.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.sbtn_OK.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sbtn_OK.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.sbtn_OK.DisabledColor = System.Drawing.Color.DimGray
        Me.sbtn_OK.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.sbtn_OK.HoverColor = System.Drawing.Color.Gold
        Me.sbtn_OK.Location = New System.Drawing.Point(165, 3)
        Me.sbtn_OK.Name = "sbtn_OK"
        Me.sbtn_OK.Size = New System.Drawing.Size(64, 25)
        Me.sbtn_OK.TabIndex = 2
        Me.sbtn_OK.Text = "确定"
        Me.sbtn_OK.UseVisualStyleBackColor = True
        '
        'tmFlicker
        '
        Me.tmFlicker.Interval = 600
        '
        'ExtendedInputBox
        '
        Me.AccessibleDescription = "扩展用户输入方式"
        Me.AccessibleName = "InputBox"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(303, 163)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.FormType = VicoLib.VicoForm.FormTypes.DoubleBuffer
        Me.Name = "ExtendedInputBox"
        Me.ShowIcon = False
        Me.Text = "可扩展输入窗口"
        Me.TitleText = "可扩展输入窗口"
        Me.Controls.SetChildIndex(Me.Panel2, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.pnl_MainTop, 0)
        Me.Controls.SetChildIndex(Me.pnl_MainBottom, 0)
        Me.pnl_MainTop.ResumeLayout(False)
        Me.pnl_MainBottom.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.menuRightContext.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.menuScript.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents sbtn_OK As CommonLib.SkinButton
    Friend WithEvents sbtn_Cancel As CommonLib.SkinButton
    Friend WithEvents sbtn_Special As CommonLib.SkinButton
    Friend WithEvents dBtnScript As VicoLib.DropDownButton
    Friend WithEvents menuScript As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miSuperScript As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miSubScript As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtInput As CommonLib.SpecialInputBox
    Friend WithEvents lblWarn As System.Windows.Forms.Label
    Friend WithEvents tmFlicker As System.Windows.Forms.Timer
    Friend WithEvents menuRightContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents menu_Cut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menu_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menu_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menu_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menu_SelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menu_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents menu_Redo As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace

Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DictionaryForm
    Inherits VicoLib.VicoForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lbl_ItemName = New System.Windows.Forms.Label()
        Me.lst_Items = New System.Windows.Forms.ListBox()
        Me.tlt_Dictionary = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.etxt_Input = New VicoLib.ExtendedTextbox()
        Me.sbtn_OK = New CommonLib.SkinButton()
        Me.sbtn_Cancel = New CommonLib.SkinButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.sbtn_PageDown = New CommonLib.SkinButton()
        Me.sbtn_PageUp = New CommonLib.SkinButton()
        Me.pnl_MainTop.SuspendLayout()
        Me.pnl_MainBottom.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_MainTop
        '
        Me.pnl_MainTop.Size = New System.Drawing.Size(349, 7)
        '
        'pnl_MainTopMiddle
        '
        Me.pnl_MainTopMiddle.Size = New System.Drawing.Size(333, 7)
        '
        'pnl_MainTopRight
        '
        Me.pnl_MainTopRight.Location = New System.Drawing.Point(341, 0)
        '
        'pnl_MainBottom
        '
        Me.pnl_MainBottom.Location = New System.Drawing.Point(7, 206)
        Me.pnl_MainBottom.Size = New System.Drawing.Size(349, 8)
        '
        'pnl_MainBottomRight
        '
        Me.pnl_MainBottomRight.Location = New System.Drawing.Point(341, 0)
        '
        'pnl_MainBottomMiddle
        '
        Me.pnl_MainBottomMiddle.Size = New System.Drawing.Size(341, 8)
        '
        'lbl_ItemName
        '
        Me.lbl_ItemName.AccessibleDescription = "字典项目名称"
        Me.lbl_ItemName.AccessibleName = "label"
        Me.lbl_ItemName.AutoSize = True
        Me.lbl_ItemName.ForeColor = System.Drawing.Color.Black
        Me.lbl_ItemName.Location = New System.Drawing.Point(151, 2)
        Me.lbl_ItemName.Name = "lbl_ItemName"
        Me.lbl_ItemName.Size = New System.Drawing.Size(0, 14)
        Me.lbl_ItemName.TabIndex = 1
        '
        'lst_Items
        '
        Me.lst_Items.AccessibleDescription = "字典项目列表"
        Me.lst_Items.AccessibleName = "ListBox"
        Me.lst_Items.Dock = System.Windows.Forms.DockStyle.Top
        Me.lst_Items.Font = New System.Drawing.Font("SimSun", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lst_Items.FormattingEnabled = True
        Me.lst_Items.ItemHeight = 16
        Me.lst_Items.Location = New System.Drawing.Point(7, 50)
        Me.lst_Items.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.lst_Items.Name = "lst_Items"
        Me.lst_Items.Size = New System.Drawing.Size(349, 132)
        Me.lst_Items.TabIndex = 2
        '
        'tlt_Dictionary
        '
        Me.tlt_Dictionary.AutoPopDelay = 500
        Me.tlt_Dictionary.InitialDelay = 100
        Me.tlt_Dictionary.ReshowDelay = 100
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.etxt_Input)
        Me.Panel1.Controls.Add(Me.lbl_ItemName)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(7, 32)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.Panel1.Size = New System.Drawing.Size(349, 18)
        Me.Panel1.TabIndex = 0
        '
        'etxt_Input
        '
        Me.etxt_Input.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.etxt_Input.DecimalPoint = True
        Me.etxt_Input.Dock = System.Windows.Forms.DockStyle.Left
        Me.etxt_Input.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.etxt_Input.KeyStrokes = VicoLib.ExtendedTextbox.KeystrokeOption.KeystrokeAlphabet
        Me.etxt_Input.Location = New System.Drawing.Point(3, 0)
        Me.etxt_Input.Margin = New System.Windows.Forms.Padding(0, 6, 3, 6)
        Me.etxt_Input.MaxByteLength = 100
        Me.etxt_Input.MaximumNum = 10000.0R
        Me.etxt_Input.MinimumNum = 0.0R
        Me.etxt_Input.MinusSign = True
        Me.etxt_Input.Name = "etxt_Input"
        Me.etxt_Input.Size = New System.Drawing.Size(121, 16)
        Me.etxt_Input.TabIndex = 0
        '
        'sbtn_OK
        '
        Me.sbtn_OK.ActiveColor = System.Drawing.Color.Silver
        Me.sbtn_OK.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sbtn_OK.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.sbtn_OK.DisabledColor = System.Drawing.Color.DimGray
        Me.sbtn_OK.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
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
        Me.sbtn_Cancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sbtn_Cancel.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.sbtn_Cancel.DisabledColor = System.Drawing.Color.DimGray
        Me.sbtn_Cancel.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.sbtn_Cancel.HoverColor = System.Drawing.Color.Gold
        Me.sbtn_Cancel.Location = New System.Drawing.Point(76, 6)
        Me.sbtn_Cancel.Name = "sbtn_Cancel"
        Me.sbtn_Cancel.Size = New System.Drawing.Size(64, 25)
        Me.sbtn_Cancel.TabIndex = 1
        Me.sbtn_Cancel.Text = "取消"
        Me.sbtn_Cancel.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.sbtn_PageDown)
        Me.Panel2.Controls.Add(Me.sbtn_PageUp)
        Me.Panel2.Controls.Add(Me.sbtn_OK)
        Me.Panel2.Controls.Add(Me.sbtn_Cancel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(7, 182)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(0, 6, 0, 6)
        Me.Panel2.Size = New System.Drawing.Size(349, 24)
        Me.Panel2.TabIndex = 1
        '
        'sbtn_PageDown
        '
        Me.sbtn_PageDown.ActiveColor = System.Drawing.Color.Silver
        Me.sbtn_PageDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sbtn_PageDown.BackgroundImage = My.Resources.Resources.NextPage
        Me.sbtn_PageDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.sbtn_PageDown.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.sbtn_PageDown.DisabledColor = System.Drawing.Color.DimGray
        Me.sbtn_PageDown.Font = New System.Drawing.Font("SimSun", 9.0!)
        Me.sbtn_PageDown.HoverColor = System.Drawing.Color.Gold
        Me.sbtn_PageDown.Location = New System.Drawing.Point(310, 6)
        Me.sbtn_PageDown.Name = "sbtn_PageDown"
        Me.sbtn_PageDown.Size = New System.Drawing.Size(40, 25)
        Me.sbtn_PageDown.TabIndex = 3
        Me.sbtn_PageDown.UseVisualStyleBackColor = True
        '
        'sbtn_PageUp
        '
        Me.sbtn_PageUp.ActiveColor = System.Drawing.Color.Silver
        Me.sbtn_PageUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.sbtn_PageUp.BackgroundImage = My.Resources.Resources.PrePage
        Me.sbtn_PageUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.sbtn_PageUp.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.sbtn_PageUp.DisabledColor = System.Drawing.Color.DimGray
        Me.sbtn_PageUp.Font = New System.Drawing.Font("SimSun", 9.0!)
        Me.sbtn_PageUp.HoverColor = System.Drawing.Color.Gold
        Me.sbtn_PageUp.Location = New System.Drawing.Point(271, 6)
        Me.sbtn_PageUp.Name = "sbtn_PageUp"
        Me.sbtn_PageUp.Size = New System.Drawing.Size(40, 25)
        Me.sbtn_PageUp.TabIndex = 2
        Me.sbtn_PageUp.UseVisualStyleBackColor = True
        '
        'DictionaryForm
        '
        Me.AccessibleDescription = "规范用户输入的输入法字典"
        Me.AccessibleName = "Dictionary"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(363, 220)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.lst_Items)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.KeyPreview = True
        Me.Name = "DictionaryForm"
        Me.Text = "输入法窗口"
        Me.TitleText = "输入法窗口"
        Me.Controls.SetChildIndex(Me.pnl_MainTop, 0)
        Me.Controls.SetChildIndex(Me.pnl_MainBottom, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.lst_Items, 0)
        Me.Controls.SetChildIndex(Me.Panel2, 0)
        Me.pnl_MainTop.ResumeLayout(False)
        Me.pnl_MainBottom.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbl_ItemName As System.Windows.Forms.Label
    Friend WithEvents lst_Items As System.Windows.Forms.ListBox
    Friend WithEvents tlt_Dictionary As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents sbtn_OK As CommonLib.SkinButton
    Friend WithEvents sbtn_Cancel As CommonLib.SkinButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents sbtn_PageDown As CommonLib.SkinButton
    Friend WithEvents sbtn_PageUp As CommonLib.SkinButton
    Friend WithEvents etxt_Input As VicoLib.ExtendedTextbox
End Class
End Namespace

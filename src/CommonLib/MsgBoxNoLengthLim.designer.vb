Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MsgBoxNoLengthLim
    Inherits VicoLib.VicoForm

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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RiTxtBx_Details = New System.Windows.Forms.RichTextBox()
        Me.btnOK = New CommonLib.SkinButton()
        Me.pnl_MainTop.SuspendLayout()
        Me.pnl_MainBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_MainTop
        '
        Me.pnl_MainTop.Size = New System.Drawing.Size(326, 7)
        '
        'pnl_MainTopMiddle
        '
        Me.pnl_MainTopMiddle.Size = New System.Drawing.Size(310, 7)
        '
        'pnl_MainTopRight
        '
        Me.pnl_MainTopRight.Location = New System.Drawing.Point(318, 0)
        '
        'pnl_MainBottom
        '
        Me.pnl_MainBottom.Location = New System.Drawing.Point(7, 175)
        Me.pnl_MainBottom.Size = New System.Drawing.Size(326, 8)
        '
        'pnl_MainBottomRight
        '
        Me.pnl_MainBottomRight.Location = New System.Drawing.Point(318, 0)
        '
        'pnl_MainBottomMiddle
        '
        Me.pnl_MainBottomMiddle.Size = New System.Drawing.Size(318, 8)
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = My.Resources.Resources.MsbBox_Information
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Panel1.Location = New System.Drawing.Point(12, 38)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(62, 61)
        Me.Panel1.TabIndex = 8
        '
        'RiTxtBx_Details
        '
        Me.RiTxtBx_Details.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.RiTxtBx_Details.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RiTxtBx_Details.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RiTxtBx_Details.Location = New System.Drawing.Point(98, 38)
        Me.RiTxtBx_Details.Name = "RiTxtBx_Details"
        Me.RiTxtBx_Details.ReadOnly = True
        Me.RiTxtBx_Details.Size = New System.Drawing.Size(227, 117)
        Me.RiTxtBx_Details.TabIndex = 11
        Me.RiTxtBx_Details.Text = "具体信息"
        '
        'btnOK
        '
        Me.btnOK.ActiveColor = System.Drawing.Color.Silver
        Me.btnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnOK.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.btnOK.DisabledColor = System.Drawing.Color.DimGray
        Me.btnOK.Font = New System.Drawing.Font("SimSun", 10.5!)
        Me.btnOK.HoverColor = System.Drawing.Color.Gold
        Me.btnOK.Location = New System.Drawing.Point(140, 147)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 25)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "确定"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'MsgBoxNoLengthLim
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(340, 189)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.RiTxtBx_Details)
        Me.Name = "MsgBoxNoLengthLim"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "MsgBoxNoLengthLim"
        Me.TitleText = "集成医疗终端"
        Me.Controls.SetChildIndex(Me.RiTxtBx_Details, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.pnl_MainTop, 0)
        Me.Controls.SetChildIndex(Me.pnl_MainBottom, 0)
        Me.pnl_MainTop.ResumeLayout(False)
        Me.pnl_MainBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnOK As CommonLib.SkinButton
    Friend WithEvents RiTxtBx_Details As System.Windows.Forms.RichTextBox
End Class
End Namespace

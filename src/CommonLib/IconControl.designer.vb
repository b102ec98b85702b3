Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IconControl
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.picActIcon = New System.Windows.Forms.PictureBox
        Me.tlpFill = New System.Windows.Forms.TableLayoutPanel
        Me.lblActDepict = New System.Windows.Forms.Label
        Me.lblActTitle = New System.Windows.Forms.Label
        CType(Me.picActIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpFill.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(153, 5)
        Me.pnlTop.TabIndex = 2
        '
        'pnlLeft
        '
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 5)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(5, 50)
        Me.pnlLeft.TabIndex = 3
        '
        'picActIcon
        '
        Me.picActIcon.Location = New System.Drawing.Point(0, 0)
        Me.picActIcon.Name = "picActIcon"
        Me.picActIcon.Size = New System.Drawing.Size(32, 32)
        Me.picActIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picActIcon.TabIndex = 1
        Me.picActIcon.TabStop = False
        '
        'tlpFill
        '
        Me.tlpFill.BackgroundImage = My.Resources.ActIconBack
        Me.tlpFill.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.tlpFill.ColumnCount = 1
        Me.tlpFill.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpFill.Controls.Add(Me.lblActDepict, 0, 0)
        Me.tlpFill.Controls.Add(Me.lblActTitle, 0, 1)
        Me.tlpFill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpFill.Location = New System.Drawing.Point(5, 5)
        Me.tlpFill.Name = "tlpFill"
        Me.tlpFill.RowCount = 2
        Me.tlpFill.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpFill.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpFill.Size = New System.Drawing.Size(148, 50)
        Me.tlpFill.TabIndex = 4
        '
        'lblActDepict
        '
        Me.lblActDepict.AutoSize = True
        Me.lblActDepict.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblActDepict.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblActDepict.ForeColor = System.Drawing.Color.Blue
        Me.lblActDepict.Location = New System.Drawing.Point(25, 5)
        Me.lblActDepict.Margin = New System.Windows.Forms.Padding(25, 5, 3, 0)
        Me.lblActDepict.Name = "lblActDepict"
        Me.lblActDepict.Size = New System.Drawing.Size(120, 14)
        Me.lblActDepict.TabIndex = 2
        Me.lblActDepict.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblActTitle
        '
        Me.lblActTitle.AutoEllipsis = True
        Me.lblActTitle.AutoSize = True
        Me.lblActTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblActTitle.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblActTitle.Location = New System.Drawing.Point(3, 31)
        Me.lblActTitle.Margin = New System.Windows.Forms.Padding(3, 6, 3, 0)
        Me.lblActTitle.Name = "lblActTitle"
        Me.lblActTitle.Size = New System.Drawing.Size(142, 14)
        Me.lblActTitle.TabIndex = 3
        Me.lblActTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IconControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.picActIcon)
        Me.Controls.Add(Me.tlpFill)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.pnlTop)
        Me.Name = "IconControl"
        Me.Size = New System.Drawing.Size(153, 55)
        CType(Me.picActIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpFill.ResumeLayout(False)
        Me.tlpFill.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picActIcon As System.Windows.Forms.PictureBox
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents tlpFill As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblActTitle As System.Windows.Forms.Label
    Friend WithEvents lblActDepict As System.Windows.Forms.Label

End Class
End Namespace

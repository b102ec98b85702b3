Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TopChatElement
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
        Me.components = New System.ComponentModel.Container()
        Me.lblTypeName = New System.Windows.Forms.Label()
        Me.lblSignShape = New System.Windows.Forms.Label()
        Me.lblScale6 = New System.Windows.Forms.Label()
        Me.lblScale5 = New System.Windows.Forms.Label()
        Me.lblScale4 = New System.Windows.Forms.Label()
        Me.lblScale3 = New System.Windows.Forms.Label()
        Me.lblScale2 = New System.Windows.Forms.Label()
        Me.lblScale1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'lblTypeName
        '
        Me.lblTypeName.BackColor = System.Drawing.Color.Transparent
        Me.lblTypeName.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTypeName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTypeName.Location = New System.Drawing.Point(-5, 6)
        Me.lblTypeName.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTypeName.Name = "lblTypeName"
        Me.lblTypeName.Size = New System.Drawing.Size(49, 14)
        Me.lblTypeName.TabIndex = 38
        Me.lblTypeName.Text = "葡萄..."
        Me.lblTypeName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSignShape
        '
        Me.lblSignShape.BackColor = System.Drawing.Color.Transparent
        Me.lblSignShape.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSignShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSignShape.Location = New System.Drawing.Point(-1, 19)
        Me.lblSignShape.Name = "lblSignShape"
        Me.lblSignShape.Size = New System.Drawing.Size(40, 12)
        Me.lblSignShape.TabIndex = 39
        Me.lblSignShape.Text = "● x o"
        Me.lblSignShape.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblScale6
        '
        Me.lblScale6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblScale6.Location = New System.Drawing.Point(-2, 135)
        Me.lblScale6.Name = "lblScale6"
        Me.lblScale6.Size = New System.Drawing.Size(43, 12)
        Me.lblScale6.TabIndex = 46
        Me.lblScale6.Text = "40"
        Me.lblScale6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblScale5
        '
        Me.lblScale5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblScale5.Location = New System.Drawing.Point(-2, 115)
        Me.lblScale5.Name = "lblScale5"
        Me.lblScale5.Size = New System.Drawing.Size(43, 12)
        Me.lblScale5.TabIndex = 45
        Me.lblScale5.Text = "60"
        Me.lblScale5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblScale4
        '
        Me.lblScale4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblScale4.Location = New System.Drawing.Point(-2, 95)
        Me.lblScale4.Name = "lblScale4"
        Me.lblScale4.Size = New System.Drawing.Size(43, 12)
        Me.lblScale4.TabIndex = 44
        Me.lblScale4.Text = "80"
        Me.lblScale4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblScale3
        '
        Me.lblScale3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblScale3.Location = New System.Drawing.Point(-2, 75)
        Me.lblScale3.Name = "lblScale3"
        Me.lblScale3.Size = New System.Drawing.Size(43, 12)
        Me.lblScale3.TabIndex = 43
        Me.lblScale3.Text = "1000.0"
        Me.lblScale3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblScale2
        '
        Me.lblScale2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblScale2.Location = New System.Drawing.Point(-2, 55)
        Me.lblScale2.Name = "lblScale2"
        Me.lblScale2.Size = New System.Drawing.Size(43, 12)
        Me.lblScale2.TabIndex = 42
        Me.lblScale2.Text = "120"
        Me.lblScale2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblScale1
        '
        Me.lblScale1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblScale1.Location = New System.Drawing.Point(-2, 35)
        Me.lblScale1.Name = "lblScale1"
        Me.lblScale1.Size = New System.Drawing.Size(43, 12)
        Me.lblScale1.TabIndex = 41
        Me.lblScale1.Text = "140"
        Me.lblScale1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TopChatElement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblScale6)
        Me.Controls.Add(Me.lblScale5)
        Me.Controls.Add(Me.lblScale4)
        Me.Controls.Add(Me.lblScale3)
        Me.Controls.Add(Me.lblScale2)
        Me.Controls.Add(Me.lblScale1)
        Me.Controls.Add(Me.lblTypeName)
        Me.Controls.Add(Me.lblSignShape)
        Me.Name = "TopChatElement"
        Me.Size = New System.Drawing.Size(38, 160)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTypeName As System.Windows.Forms.Label
    Friend WithEvents lblSignShape As System.Windows.Forms.Label
    Friend WithEvents lblScale6 As System.Windows.Forms.Label
    Friend WithEvents lblScale5 As System.Windows.Forms.Label
    Friend WithEvents lblScale4 As System.Windows.Forms.Label
    Friend WithEvents lblScale3 As System.Windows.Forms.Label
    Friend WithEvents lblScale2 As System.Windows.Forms.Label
    Friend WithEvents lblScale1 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
End Namespace

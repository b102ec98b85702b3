Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToolButton
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.lblButton = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblButton
        '
        Me.lblButton.BackColor = System.Drawing.Color.Transparent
        Me.lblButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblButton.Font = New System.Drawing.Font("SimSun", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblButton.Image = My.Resources.Resources.btnValid
        Me.lblButton.Location = New System.Drawing.Point(0, 0)
        Me.lblButton.Margin = New System.Windows.Forms.Padding(0)
        Me.lblButton.Name = "lblButton"
        Me.lblButton.Size = New System.Drawing.Size(50, 50)
        Me.lblButton.TabIndex = 14
        Me.lblButton.Text = "工具 按钮"
        Me.lblButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToolButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.lblButton)
        Me.Font = New System.Drawing.Font("SimSun", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ToolButton"
        Me.Size = New System.Drawing.Size(50, 50)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblButton As System.Windows.Forms.Label

End Class
End Namespace

Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ComboDictionary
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
        Me.timer_DictionaryShowed = New System.Windows.Forms.Timer(Me.components)
        Me.pbx_VirtualKeyBoard = New System.Windows.Forms.PictureBox()
        Me.etxt_Input = New VicoLib.ExtendedTextbox()
        CType(Me.pbx_VirtualKeyBoard,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'pbx_VirtualKeyBoard
        '
        Me.pbx_VirtualKeyBoard.BackColor = System.Drawing.Color.Transparent
        Me.pbx_VirtualKeyBoard.BackgroundImage = My.Resources.Resources.KeyBoard
        Me.pbx_VirtualKeyBoard.Dock = System.Windows.Forms.DockStyle.Right
        Me.pbx_VirtualKeyBoard.Location = New System.Drawing.Point(151, 0)
        Me.pbx_VirtualKeyBoard.Name = "pbx_VirtualKeyBoard"
        Me.pbx_VirtualKeyBoard.Size = New System.Drawing.Size(24, 23)
        Me.pbx_VirtualKeyBoard.TabIndex = 1
        Me.pbx_VirtualKeyBoard.TabStop = false
        '
        'etxt_Input
        '
        Me.etxt_Input.DecimalPoint = true
        Me.etxt_Input.Dock = System.Windows.Forms.DockStyle.Fill
        Me.etxt_Input.Font = New System.Drawing.Font("SimSun", 10.5!)
        Me.etxt_Input.KeyStrokes = VicoLib.ExtendedTextbox.KeystrokeOption.All
        Me.etxt_Input.Location = New System.Drawing.Point(0, 0)
        Me.etxt_Input.MaxByteLength = 100
        Me.etxt_Input.MaximumNum = 10000.0R
        Me.etxt_Input.MinimumNum = 0.0R
        Me.etxt_Input.MinusSign = true
        Me.etxt_Input.Name = "etxt_Input"
        Me.etxt_Input.Size = New System.Drawing.Size(151, 23)
        Me.etxt_Input.TabIndex = 0
        Me.etxt_Input.TextLanguage = VicoLib.ExtendedTextbox.TextLanguageOption.All
        '
        'ComboDictionary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7!, 14!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.etxt_Input)
        Me.Controls.Add(Me.pbx_VirtualKeyBoard)
        Me.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.MinimumSize = New System.Drawing.Size(0, 23)
        Me.Name = "ComboDictionary"
        Me.Size = New System.Drawing.Size(175, 23)
        CType(Me.pbx_VirtualKeyBoard,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents etxt_Input As VicoLib.ExtendedTextbox
    Friend WithEvents timer_DictionaryShowed As System.Windows.Forms.Timer
    Friend WithEvents pbx_VirtualKeyBoard As System.Windows.Forms.PictureBox
End Class
End Namespace

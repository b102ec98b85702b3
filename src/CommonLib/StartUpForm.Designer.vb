Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartUpForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StartUpForm))
        Me.lbl_StartUpInfo = New System.Windows.Forms.Label
        Me.psb_StartUpInfo = New VicoLib.VicoProgressBar
        Me.lbl_VersionInfo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lbl_StartUpInfo
        '
        Me.lbl_StartUpInfo.AutoSize = True
        Me.lbl_StartUpInfo.BackColor = System.Drawing.Color.Transparent
        Me.lbl_StartUpInfo.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbl_StartUpInfo.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.lbl_StartUpInfo.Location = New System.Drawing.Point(138, 328)
        Me.lbl_StartUpInfo.Name = "lbl_StartUpInfo"
        Me.lbl_StartUpInfo.Size = New System.Drawing.Size(0, 14)
        Me.lbl_StartUpInfo.TabIndex = 1
        '
        'psb_StartUpInfo
        '
        Me.psb_StartUpInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(48, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.psb_StartUpInfo.Location = New System.Drawing.Point(129, 347)
        Me.psb_StartUpInfo.Name = "psb_StartUpInfo"
        Me.psb_StartUpInfo.ProgressBarForeColor = System.Drawing.Color.FromArgb(CType(CType(7, Byte), Integer), CType(CType(133, Byte), Integer), CType(CType(209, Byte), Integer))
        Me.psb_StartUpInfo.ProgressMinimun = 0
        Me.psb_StartUpInfo.Size = New System.Drawing.Size(339, 14)
        Me.psb_StartUpInfo.TabIndex = 2
        Me.psb_StartUpInfo.Text = "VicoProgressBar1"
        Me.psb_StartUpInfo.Value = 0
        '
        'lbl_VersionInfo
        '
        Me.lbl_VersionInfo.BackColor = System.Drawing.Color.Transparent
        Me.lbl_VersionInfo.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.lbl_VersionInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.lbl_VersionInfo.Location = New System.Drawing.Point(188, 293)
        Me.lbl_VersionInfo.Name = "lbl_VersionInfo"
        Me.lbl_VersionInfo.Size = New System.Drawing.Size(210, 21)
        Me.lbl_VersionInfo.TabIndex = 3
        Me.lbl_VersionInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'StartUpForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.BackgroundImage = My.Resources.Resources.StartUp
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.Controls.Add(Me.lbl_VersionInfo)
        Me.Controls.Add(Me.psb_StartUpInfo)
        Me.Controls.Add(Me.lbl_StartUpInfo)
        Me.DoubleBuffered = True
        Me.Enabled = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "StartUpForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "集成医疗终端"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_StartUpInfo As System.Windows.Forms.Label
    Friend WithEvents psb_StartUpInfo As VicoLib.VicoProgressBar
    Friend WithEvents lbl_VersionInfo As System.Windows.Forms.Label
End Class
End Namespace

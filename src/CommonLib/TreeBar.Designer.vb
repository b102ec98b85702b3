Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TreeBar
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
        Me.pnl_ClinicVisit = New System.Windows.Forms.Panel()
        Me.TLP_Act = New System.Windows.Forms.TableLayoutPanel()
        Me.pnl_VisitInfo = New System.Windows.Forms.Panel()
        Me.lbl_Hospital = New System.Windows.Forms.Label()
        Me.lbl_Diagnose = New System.Windows.Forms.Label()
        Me.lbl_VisitInfo = New System.Windows.Forms.Label()
        Me.lblChangeTreeStatus = New System.Windows.Forms.Label()
        Me.pnl_ClinicVisit.SuspendLayout()
        Me.pnl_VisitInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl_ClinicVisit
        '
        Me.pnl_ClinicVisit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnl_ClinicVisit.Controls.Add(Me.TLP_Act)
        Me.pnl_ClinicVisit.Controls.Add(Me.pnl_VisitInfo)
        Me.pnl_ClinicVisit.Location = New System.Drawing.Point(15, 0)
        Me.pnl_ClinicVisit.Margin = New System.Windows.Forms.Padding(0)
        Me.pnl_ClinicVisit.Name = "pnl_ClinicVisit"
        Me.pnl_ClinicVisit.Size = New System.Drawing.Size(220, 38)
        Me.pnl_ClinicVisit.TabIndex = 3
        '
        'TLP_Act
        '
        Me.TLP_Act.ColumnCount = 1
        Me.TLP_Act.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLP_Act.Dock = System.Windows.Forms.DockStyle.Top
        Me.TLP_Act.Location = New System.Drawing.Point(0, 38)
        Me.TLP_Act.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_Act.Name = "TLP_Act"
        Me.TLP_Act.RowCount = 1
        Me.TLP_Act.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TLP_Act.Size = New System.Drawing.Size(220, 0)
        Me.TLP_Act.TabIndex = 5
        '
        'pnl_VisitInfo
        '
        Me.pnl_VisitInfo.BackgroundImage = Global.My.Resources.Resources.NaviBackColorNoSelected
        Me.pnl_VisitInfo.Controls.Add(Me.lbl_Hospital)
        Me.pnl_VisitInfo.Controls.Add(Me.lbl_Diagnose)
        Me.pnl_VisitInfo.Controls.Add(Me.lbl_VisitInfo)
        Me.pnl_VisitInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_VisitInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnl_VisitInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.pnl_VisitInfo.Name = "pnl_VisitInfo"
        Me.pnl_VisitInfo.Size = New System.Drawing.Size(220, 38)
        Me.pnl_VisitInfo.TabIndex = 0
        '
        'lbl_Hospital
        '
        Me.lbl_Hospital.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Hospital.Font = New System.Drawing.Font("SimSun", 10.5!)
        Me.lbl_Hospital.Location = New System.Drawing.Point(166, 19)
        Me.lbl_Hospital.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_Hospital.Name = "lbl_Hospital"
        Me.lbl_Hospital.Size = New System.Drawing.Size(35, 19)
        Me.lbl_Hospital.TabIndex = 3
        Me.lbl_Hospital.Text = "医院"
        Me.lbl_Hospital.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_Diagnose
        '
        Me.lbl_Diagnose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Diagnose.AutoEllipsis = True
        Me.lbl_Diagnose.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbl_Diagnose.Location = New System.Drawing.Point(0, 19)
        Me.lbl_Diagnose.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_Diagnose.Name = "lbl_Diagnose"
        Me.lbl_Diagnose.Size = New System.Drawing.Size(167, 19)
        Me.lbl_Diagnose.TabIndex = 2
        Me.lbl_Diagnose.Text = "诊断："
        Me.lbl_Diagnose.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_VisitInfo
        '
        Me.lbl_VisitInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_VisitInfo.AutoEllipsis = True
        Me.lbl_VisitInfo.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbl_VisitInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_VisitInfo.Location = New System.Drawing.Point(0, 0)
        Me.lbl_VisitInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_VisitInfo.Name = "lbl_VisitInfo"
        Me.lbl_VisitInfo.Size = New System.Drawing.Size(220, 19)
        Me.lbl_VisitInfo.TabIndex = 1
        Me.lbl_VisitInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblChangeTreeStatus
        '
        Me.lblChangeTreeStatus.Image = Global.My.Resources.Resources.NaviButtonExtend_1
        Me.lblChangeTreeStatus.Location = New System.Drawing.Point(0, 0)
        Me.lblChangeTreeStatus.Margin = New System.Windows.Forms.Padding(0)
        Me.lblChangeTreeStatus.Name = "lblChangeTreeStatus"
        Me.lblChangeTreeStatus.Size = New System.Drawing.Size(15, 15)
        Me.lblChangeTreeStatus.TabIndex = 2
        Me.lblChangeTreeStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TreeBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.lblChangeTreeStatus)
        Me.Controls.Add(Me.pnl_ClinicVisit)
        Me.Name = "TreeBar"
        Me.Size = New System.Drawing.Size(235, 38)
        Me.pnl_ClinicVisit.ResumeLayout(False)
        Me.pnl_VisitInfo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents pnl_ClinicVisit As System.Windows.Forms.Panel
    Public WithEvents lblChangeTreeStatus As System.Windows.Forms.Label
    Friend WithEvents lbl_VisitInfo As System.Windows.Forms.Label
    Public WithEvents TLP_Act As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnl_VisitInfo As System.Windows.Forms.Panel
    Friend WithEvents lbl_Diagnose As System.Windows.Forms.Label
    Friend WithEvents lbl_Hospital As System.Windows.Forms.Label

End Class
End Namespace

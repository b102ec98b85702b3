Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InfoControl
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
        Me.components = New System.ComponentModel.Container
        Me.pnlOutPInfo = New System.Windows.Forms.Panel
        Me.lblOutPInsuranceType = New System.Windows.Forms.Label
        Me.Label51 = New System.Windows.Forms.Label
        Me.lblOutPDoctor = New System.Windows.Forms.Label
        Me.lblOutPPatID = New System.Windows.Forms.Label
        Me.lblOutPChargeType = New System.Windows.Forms.Label
        Me.Label52 = New System.Windows.Forms.Label
        Me.lblOutPIndentify = New System.Windows.Forms.Label
        Me.Label53 = New System.Windows.Forms.Label
        Me.lblDoctor = New System.Windows.Forms.Label
        Me.Label55 = New System.Windows.Forms.Label
        Me.lblOutPAge = New System.Windows.Forms.Label
        Me.Label56 = New System.Windows.Forms.Label
        Me.lblOutPSex = New System.Windows.Forms.Label
        Me.Label57 = New System.Windows.Forms.Label
        Me.lblOutPName = New System.Windows.Forms.Label
        Me.Label58 = New System.Windows.Forms.Label
        Me.Label59 = New System.Windows.Forms.Label
        Me.pnlInPInfo = New System.Windows.Forms.Panel
        Me.pbCPStatus = New System.Windows.Forms.PictureBox
        Me.cmbInPDept = New System.Windows.Forms.ComboBox
        Me.txtInPBedLabel = New VicoLib.ExtendedTextbox
        Me.btnQuery = New CommonLib.SkinButton
        Me.lblInPDoctor = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.lblInPDiagnosis = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.lblInPNo = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.lblInPChargeType = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblInPIndentify = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblInPAge = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblInPSex = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblInPName = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblInPPatID = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.tlpInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlOutPInfo.SuspendLayout()
        Me.pnlInPInfo.SuspendLayout()
        CType(Me.pbCPStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlOutPInfo
        '
        Me.pnlOutPInfo.BackColor = System.Drawing.Color.Transparent
        Me.pnlOutPInfo.Controls.Add(Me.lblOutPInsuranceType)
        Me.pnlOutPInfo.Controls.Add(Me.Label51)
        Me.pnlOutPInfo.Controls.Add(Me.lblOutPDoctor)
        Me.pnlOutPInfo.Controls.Add(Me.lblOutPPatID)
        Me.pnlOutPInfo.Controls.Add(Me.lblOutPChargeType)
        Me.pnlOutPInfo.Controls.Add(Me.Label52)
        Me.pnlOutPInfo.Controls.Add(Me.lblOutPIndentify)
        Me.pnlOutPInfo.Controls.Add(Me.Label53)
        Me.pnlOutPInfo.Controls.Add(Me.lblDoctor)
        Me.pnlOutPInfo.Controls.Add(Me.Label55)
        Me.pnlOutPInfo.Controls.Add(Me.lblOutPAge)
        Me.pnlOutPInfo.Controls.Add(Me.Label56)
        Me.pnlOutPInfo.Controls.Add(Me.lblOutPSex)
        Me.pnlOutPInfo.Controls.Add(Me.Label57)
        Me.pnlOutPInfo.Controls.Add(Me.lblOutPName)
        Me.pnlOutPInfo.Controls.Add(Me.Label58)
        Me.pnlOutPInfo.Controls.Add(Me.Label59)
        Me.pnlOutPInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlOutPInfo.Name = "pnlOutPInfo"
        Me.pnlOutPInfo.Size = New System.Drawing.Size(836, 48)
        Me.pnlOutPInfo.TabIndex = 2
        '
        'lblOutPInsuranceType
        '
        Me.lblOutPInsuranceType.AutoSize = True
        Me.lblOutPInsuranceType.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblOutPInsuranceType.Location = New System.Drawing.Point(726, 7)
        Me.lblOutPInsuranceType.Name = "lblOutPInsuranceType"
        Me.lblOutPInsuranceType.Size = New System.Drawing.Size(63, 14)
        Me.lblOutPInsuranceType.TabIndex = 123
        Me.lblOutPInsuranceType.Text = "免费医疗"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label51.Location = New System.Drawing.Point(660, 7)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(77, 14)
        Me.Label51.TabIndex = 122
        Me.Label51.Text = "医保类别："
        '
        'lblOutPDoctor
        '
        Me.lblOutPDoctor.AutoSize = True
        Me.lblOutPDoctor.Font = New System.Drawing.Font("SimSun", 10.5!)
        Me.lblOutPDoctor.Location = New System.Drawing.Point(552, 7)
        Me.lblOutPDoctor.Name = "lblOutPDoctor"
        Me.lblOutPDoctor.Size = New System.Drawing.Size(49, 14)
        Me.lblOutPDoctor.TabIndex = 125
        Me.lblOutPDoctor.Text = "TEST70"
        '
        'lblOutPPatID
        '
        Me.lblOutPPatID.AutoSize = True
        Me.lblOutPPatID.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblOutPPatID.Location = New System.Drawing.Point(72, 7)
        Me.lblOutPPatID.Name = "lblOutPPatID"
        Me.lblOutPPatID.Size = New System.Drawing.Size(35, 14)
        Me.lblOutPPatID.TabIndex = 124
        Me.lblOutPPatID.Text = "5102"
        '
        'lblOutPChargeType
        '
        Me.lblOutPChargeType.AutoSize = True
        Me.lblOutPChargeType.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblOutPChargeType.Location = New System.Drawing.Point(392, 29)
        Me.lblOutPChargeType.Name = "lblOutPChargeType"
        Me.lblOutPChargeType.Size = New System.Drawing.Size(35, 14)
        Me.lblOutPChargeType.TabIndex = 121
        Me.lblOutPChargeType.Text = "公费"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label52.Location = New System.Drawing.Point(340, 29)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(63, 14)
        Me.Label52.TabIndex = 120
        Me.Label52.Text = "费  别："
        '
        'lblOutPIndentify
        '
        Me.lblOutPIndentify.AutoSize = True
        Me.lblOutPIndentify.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblOutPIndentify.Location = New System.Drawing.Point(232, 29)
        Me.lblOutPIndentify.Name = "lblOutPIndentify"
        Me.lblOutPIndentify.Size = New System.Drawing.Size(35, 14)
        Me.lblOutPIndentify.TabIndex = 119
        Me.lblOutPIndentify.Text = "其他"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label53.Location = New System.Drawing.Point(180, 29)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(63, 14)
        Me.Label53.TabIndex = 118
        Me.Label53.Text = "身  份："
        '
        'lblDoctor
        '
        Me.lblDoctor.AutoSize = True
        Me.lblDoctor.Location = New System.Drawing.Point(560, 10)
        Me.lblDoctor.Name = "lblDoctor"
        Me.lblDoctor.Size = New System.Drawing.Size(0, 12)
        Me.lblDoctor.TabIndex = 117
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label55.Location = New System.Drawing.Point(500, 7)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(63, 14)
        Me.Label55.TabIndex = 116
        Me.Label55.Text = "医  生："
        '
        'lblOutPAge
        '
        Me.lblOutPAge.AutoSize = True
        Me.lblOutPAge.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblOutPAge.Location = New System.Drawing.Point(392, 7)
        Me.lblOutPAge.Name = "lblOutPAge"
        Me.lblOutPAge.Size = New System.Drawing.Size(35, 14)
        Me.lblOutPAge.TabIndex = 115
        Me.lblOutPAge.Text = "57岁"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label56.Location = New System.Drawing.Point(340, 7)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(63, 14)
        Me.Label56.TabIndex = 114
        Me.Label56.Text = "年  龄："
        '
        'lblOutPSex
        '
        Me.lblOutPSex.AutoSize = True
        Me.lblOutPSex.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblOutPSex.Location = New System.Drawing.Point(232, 7)
        Me.lblOutPSex.Name = "lblOutPSex"
        Me.lblOutPSex.Size = New System.Drawing.Size(21, 14)
        Me.lblOutPSex.TabIndex = 113
        Me.lblOutPSex.Text = "男"
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label57.Location = New System.Drawing.Point(180, 7)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(63, 14)
        Me.Label57.TabIndex = 112
        Me.Label57.Text = "性  别："
        '
        'lblOutPName
        '
        Me.lblOutPName.AutoSize = True
        Me.lblOutPName.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblOutPName.Location = New System.Drawing.Point(72, 29)
        Me.lblOutPName.Name = "lblOutPName"
        Me.lblOutPName.Size = New System.Drawing.Size(35, 14)
        Me.lblOutPName.TabIndex = 111
        Me.lblOutPName.Text = "TEST01"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label58.Location = New System.Drawing.Point(20, 29)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(63, 14)
        Me.Label58.TabIndex = 110
        Me.Label58.Text = "姓  名："
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label59.Location = New System.Drawing.Point(20, 7)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(63, 14)
        Me.Label59.TabIndex = 109
        Me.Label59.Text = "病人ID："
        '
        'pnlInPInfo
        '
        Me.pnlInPInfo.BackColor = System.Drawing.Color.Transparent
        Me.pnlInPInfo.Controls.Add(Me.pbCPStatus)
        Me.pnlInPInfo.Controls.Add(Me.cmbInPDept)
        Me.pnlInPInfo.Controls.Add(Me.txtInPBedLabel)
        Me.pnlInPInfo.Controls.Add(Me.btnQuery)
        Me.pnlInPInfo.Controls.Add(Me.lblInPDoctor)
        Me.pnlInPInfo.Controls.Add(Me.Label18)
        Me.pnlInPInfo.Controls.Add(Me.lblInPDiagnosis)
        Me.pnlInPInfo.Controls.Add(Me.Label16)
        Me.pnlInPInfo.Controls.Add(Me.lblInPNo)
        Me.pnlInPInfo.Controls.Add(Me.Label14)
        Me.pnlInPInfo.Controls.Add(Me.lblInPChargeType)
        Me.pnlInPInfo.Controls.Add(Me.Label12)
        Me.pnlInPInfo.Controls.Add(Me.lblInPIndentify)
        Me.pnlInPInfo.Controls.Add(Me.Label10)
        Me.pnlInPInfo.Controls.Add(Me.lblInPAge)
        Me.pnlInPInfo.Controls.Add(Me.Label8)
        Me.pnlInPInfo.Controls.Add(Me.lblInPSex)
        Me.pnlInPInfo.Controls.Add(Me.Label6)
        Me.pnlInPInfo.Controls.Add(Me.lblInPName)
        Me.pnlInPInfo.Controls.Add(Me.Label4)
        Me.pnlInPInfo.Controls.Add(Me.lblInPPatID)
        Me.pnlInPInfo.Controls.Add(Me.Label2)
        Me.pnlInPInfo.Controls.Add(Me.Label1)
        Me.pnlInPInfo.Controls.Add(Me.Label3)
        Me.pnlInPInfo.Location = New System.Drawing.Point(0, 0)
        Me.pnlInPInfo.Name = "pnlInPInfo"
        Me.pnlInPInfo.Size = New System.Drawing.Size(950, 48)
        Me.pnlInPInfo.TabIndex = 129
        '
        'pbCPStatus
        '
        Me.pbCPStatus.BackgroundImage = My.Resources.Resources.pathNotBind
        Me.pbCPStatus.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pbCPStatus.Cursor = System.Windows.Forms.Cursors.Default
        Me.pbCPStatus.Location = New System.Drawing.Point(139, 29)
        Me.pbCPStatus.Name = "pbCPStatus"
        Me.pbCPStatus.Size = New System.Drawing.Size(15, 15)
        Me.pbCPStatus.TabIndex = 104
        Me.pbCPStatus.TabStop = False
        Me.pbCPStatus.Visible = False
        '
        'cmbInPDept
        '
        Me.cmbInPDept.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInPDept.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmbInPDept.FormattingEnabled = True
        Me.cmbInPDept.Location = New System.Drawing.Point(241, 4)
        Me.cmbInPDept.Name = "cmbInPDept"
        Me.cmbInPDept.Size = New System.Drawing.Size(136, 22)
        Me.cmbInPDept.TabIndex = 102
        '
        'txtInPBedLabel
        '
        Me.txtInPBedLabel.DecimalPoint = True
        Me.txtInPBedLabel.Font = New System.Drawing.Font("SimSun", 10.5!)
        Me.txtInPBedLabel.KeyStrokes = VicoLib.ExtendedTextbox.KeystrokeOption.AllKeystrokes
        Me.txtInPBedLabel.Location = New System.Drawing.Point(70, 3)
        Me.txtInPBedLabel.MaxByteLength = CType(100, Long)
        Me.txtInPBedLabel.MaximumNum = 10000.0! * 1.0R
        Me.txtInPBedLabel.MinimumNum = 0.0! * 1.0R
        Me.txtInPBedLabel.MinusSign = True
        Me.txtInPBedLabel.Name = "txtInPBedLabel"
        Me.txtInPBedLabel.Size = New System.Drawing.Size(45, 23)
        Me.txtInPBedLabel.TabIndex = 1
        Me.txtInPBedLabel.TextLanguage = VicoLib.ExtendedTextbox.TextLanguageOption.AsciiInput
        '
        'btnQuery
        '
        Me.btnQuery.ActiveColor = System.Drawing.Color.Silver
        Me.btnQuery.BackColor = System.Drawing.Color.LightGray
        Me.btnQuery.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.btnQuery.DisabledColor = System.Drawing.Color.DimGray
        Me.btnQuery.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnQuery.HoverColor = System.Drawing.Color.Silver
        Me.btnQuery.Location = New System.Drawing.Point(116, 2)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(38, 25)
        Me.btnQuery.TabIndex = 2
        Me.btnQuery.Text = "提取"
        Me.btnQuery.UseVisualStyleBackColor = True
        '
        'lblInPDoctor
        '
        Me.lblInPDoctor.AutoSize = True
        Me.lblInPDoctor.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblInPDoctor.Location = New System.Drawing.Point(239, 30)
        Me.lblInPDoctor.Name = "lblInPDoctor"
        Me.lblInPDoctor.Size = New System.Drawing.Size(49, 14)
        Me.lblInPDoctor.TabIndex = 101
        Me.lblInPDoctor.Text = "TEST70"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label18.Location = New System.Drawing.Point(173, 30)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(77, 14)
        Me.Label18.TabIndex = 100
        Me.Label18.Text = "经治医生："
        '
        'lblInPDiagnosis
        '
        Me.lblInPDiagnosis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInPDiagnosis.AutoEllipsis = True
        Me.lblInPDiagnosis.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblInPDiagnosis.Location = New System.Drawing.Point(726, 30)
        Me.lblInPDiagnosis.Name = "lblInPDiagnosis"
        Me.lblInPDiagnosis.Size = New System.Drawing.Size(221, 14)
        Me.lblInPDiagnosis.TabIndex = 99
        Me.lblInPDiagnosis.Text = "ABO血型不合"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label16.Location = New System.Drawing.Point(674, 30)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(63, 14)
        Me.Label16.TabIndex = 98
        Me.Label16.Text = "诊  断："
        '
        'lblInPNo
        '
        Me.lblInPNo.AutoSize = True
        Me.lblInPNo.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblInPNo.Location = New System.Drawing.Point(582, 7)
        Me.lblInPNo.Name = "lblInPNo"
        Me.lblInPNo.Size = New System.Drawing.Size(35, 14)
        Me.lblInPNo.TabIndex = 97
        Me.lblInPNo.Text = "5102"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label14.Location = New System.Drawing.Point(530, 7)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(63, 14)
        Me.Label14.TabIndex = 96
        Me.Label14.Text = "住院号："
        '
        'lblInPChargeType
        '
        Me.lblInPChargeType.AutoSize = True
        Me.lblInPChargeType.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblInPChargeType.Location = New System.Drawing.Point(582, 30)
        Me.lblInPChargeType.Name = "lblInPChargeType"
        Me.lblInPChargeType.Size = New System.Drawing.Size(35, 14)
        Me.lblInPChargeType.TabIndex = 95
        Me.lblInPChargeType.Text = "公费"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label12.Location = New System.Drawing.Point(530, 30)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(63, 14)
        Me.Label12.TabIndex = 94
        Me.Label12.Text = "费  别："
        '
        'lblInPIndentify
        '
        Me.lblInPIndentify.AutoSize = True
        Me.lblInPIndentify.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblInPIndentify.Location = New System.Drawing.Point(438, 30)
        Me.lblInPIndentify.Name = "lblInPIndentify"
        Me.lblInPIndentify.Size = New System.Drawing.Size(35, 14)
        Me.lblInPIndentify.TabIndex = 93
        Me.lblInPIndentify.Text = "其他"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label10.Location = New System.Drawing.Point(386, 30)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(63, 14)
        Me.Label10.TabIndex = 92
        Me.Label10.Text = "身  份："
        '
        'lblInPAge
        '
        Me.lblInPAge.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInPAge.AutoEllipsis = True
        Me.lblInPAge.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblInPAge.Location = New System.Drawing.Point(868, 7)
        Me.lblInPAge.Name = "lblInPAge"
        Me.lblInPAge.Size = New System.Drawing.Size(80, 14)
        Me.lblInPAge.TabIndex = 91
        Me.lblInPAge.Text = "2岁11月5天"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.Location = New System.Drawing.Point(816, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 14)
        Me.Label8.TabIndex = 90
        Me.Label8.Text = "年  龄："
        '
        'lblInPSex
        '
        Me.lblInPSex.AutoSize = True
        Me.lblInPSex.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblInPSex.Location = New System.Drawing.Point(726, 7)
        Me.lblInPSex.Name = "lblInPSex"
        Me.lblInPSex.Size = New System.Drawing.Size(21, 14)
        Me.lblInPSex.TabIndex = 89
        Me.lblInPSex.Text = "男"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.Location = New System.Drawing.Point(674, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(63, 14)
        Me.Label6.TabIndex = 88
        Me.Label6.Text = "性  别："
        '
        'lblInPName
        '
        Me.lblInPName.AutoSize = True
        Me.lblInPName.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblInPName.Location = New System.Drawing.Point(69, 30)
        Me.lblInPName.Name = "lblInPName"
        Me.lblInPName.Size = New System.Drawing.Size(35, 14)
        Me.lblInPName.TabIndex = 87
        Me.lblInPName.Text = "TEST01"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(17, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 14)
        Me.Label4.TabIndex = 86
        Me.Label4.Text = "姓  名："
        '
        'lblInPPatID
        '
        Me.lblInPPatID.AutoSize = True
        Me.lblInPPatID.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblInPPatID.Location = New System.Drawing.Point(438, 7)
        Me.lblInPPatID.Name = "lblInPPatID"
        Me.lblInPPatID.Size = New System.Drawing.Size(35, 14)
        Me.lblInPPatID.TabIndex = 85
        Me.lblInPPatID.Text = "5102"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(386, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 14)
        Me.Label2.TabIndex = 84
        Me.Label2.Text = "病人ID："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(17, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 14)
        Me.Label1.TabIndex = 82
        Me.Label1.Text = "床  号："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(173, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 14)
        Me.Label3.TabIndex = 103
        Me.Label3.Text = "所在病房："
        '
        'InfoControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(194, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.Controls.Add(Me.pnlInPInfo)
        Me.Controls.Add(Me.pnlOutPInfo)
        Me.Name = "InfoControl"
        Me.Size = New System.Drawing.Size(950, 48)
        Me.pnlOutPInfo.ResumeLayout(False)
        Me.pnlOutPInfo.PerformLayout()
        Me.pnlInPInfo.ResumeLayout(False)
        Me.pnlInPInfo.PerformLayout()
        CType(Me.pbCPStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlOutPInfo As System.Windows.Forms.Panel
    Friend WithEvents lblOutPPatID As System.Windows.Forms.Label
    Friend WithEvents lblOutPInsuranceType As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents lblOutPChargeType As System.Windows.Forms.Label
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents lblOutPIndentify As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents lblDoctor As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents lblOutPAge As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents lblOutPSex As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents lblOutPName As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents pnlInPInfo As System.Windows.Forms.Panel
    Friend WithEvents btnQuery As SkinButton
    Friend WithEvents lblInPDoctor As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblInPDiagnosis As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblInPNo As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblInPChargeType As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblInPIndentify As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblInPAge As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblInPSex As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblInPName As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblInPPatID As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtInPBedLabel As VicoLib.ExtendedTextbox
    Friend WithEvents lblOutPDoctor As System.Windows.Forms.Label
    Friend WithEvents cmbInPDept As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pbCPStatus As System.Windows.Forms.PictureBox
    Friend WithEvents tlpInfo As System.Windows.Forms.ToolTip

End Class
End Namespace

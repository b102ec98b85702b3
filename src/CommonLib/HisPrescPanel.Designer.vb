Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HisPrescPanel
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.m_PanelHistroyOrdersButton = New System.Windows.Forms.Panel()
        Me.m_sbtnTranscribe = New CommonLib.SkinButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.m_sbtnReturn = New CommonLib.SkinButton()
        Me.m_PanelHisOrdersList = New System.Windows.Forms.Panel()
        Me.m_dgViewHisOrders = New CommonLib.VicoDataGridView()
        Me.m_PanelHistroyOrders = New System.Windows.Forms.Panel()
        Me.OrderTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItemClass = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DrugName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DrugSpec = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FrimName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Amount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Units = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Repetition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dosage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DosageUnits = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Administration = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Frequency = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Cost = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dispensary = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.m_PanelHistroyOrdersButton.SuspendLayout()
        Me.m_PanelHisOrdersList.SuspendLayout()
        CType(Me.m_dgViewHisOrders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.m_PanelHistroyOrders.SuspendLayout()
        Me.SuspendLayout()
        '
        'm_PanelHistroyOrdersButton
        '
        Me.m_PanelHistroyOrdersButton.Controls.Add(Me.m_sbtnTranscribe)
        Me.m_PanelHistroyOrdersButton.Controls.Add(Me.Label1)
        Me.m_PanelHistroyOrdersButton.Controls.Add(Me.m_sbtnReturn)
        Me.m_PanelHistroyOrdersButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.m_PanelHistroyOrdersButton.Location = New System.Drawing.Point(0, 251)
        Me.m_PanelHistroyOrdersButton.Name = "m_PanelHistroyOrdersButton"
        Me.m_PanelHistroyOrdersButton.Size = New System.Drawing.Size(745, 27)
        Me.m_PanelHistroyOrdersButton.TabIndex = 0
        '
        'm_sbtnTranscribe
        '
        Me.m_sbtnTranscribe.ActiveColor = System.Drawing.Color.DimGray
        Me.m_sbtnTranscribe.BackColor = System.Drawing.Color.Gray
        Me.m_sbtnTranscribe.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.m_sbtnTranscribe.DisabledColor = System.Drawing.Color.Silver
        Me.m_sbtnTranscribe.Dock = System.Windows.Forms.DockStyle.Right
        Me.m_sbtnTranscribe.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.m_sbtnTranscribe.HoverColor = System.Drawing.Color.DimGray
        Me.m_sbtnTranscribe.Location = New System.Drawing.Point(555, 0)
        Me.m_sbtnTranscribe.Name = "m_sbtnTranscribe"
        Me.m_sbtnTranscribe.Size = New System.Drawing.Size(90, 27)
        Me.m_sbtnTranscribe.TabIndex = 2
        Me.m_sbtnTranscribe.Text = "转录"
        Me.m_sbtnTranscribe.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label1.Location = New System.Drawing.Point(645, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 27)
        Me.Label1.TabIndex = 1
        '
        'm_sbtnReturn
        '
        Me.m_sbtnReturn.ActiveColor = System.Drawing.Color.DimGray
        Me.m_sbtnReturn.BackColor = System.Drawing.Color.Gray
        Me.m_sbtnReturn.ButtonType = CommonLib.SkinButton.BtnType.Light
        Me.m_sbtnReturn.DisabledColor = System.Drawing.Color.Silver
        Me.m_sbtnReturn.Dock = System.Windows.Forms.DockStyle.Right
        Me.m_sbtnReturn.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.m_sbtnReturn.HoverColor = System.Drawing.Color.DimGray
        Me.m_sbtnReturn.Location = New System.Drawing.Point(655, 0)
        Me.m_sbtnReturn.Name = "m_sbtnReturn"
        Me.m_sbtnReturn.Size = New System.Drawing.Size(90, 27)
        Me.m_sbtnReturn.TabIndex = 0
        Me.m_sbtnReturn.Text = "返回"
        Me.m_sbtnReturn.UseVisualStyleBackColor = True
        '
        'm_PanelHisOrdersList
        '
        Me.m_PanelHisOrdersList.Controls.Add(Me.m_dgViewHisOrders)
        Me.m_PanelHisOrdersList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_PanelHisOrdersList.Location = New System.Drawing.Point(0, 0)
        Me.m_PanelHisOrdersList.Name = "m_PanelHisOrdersList"
        Me.m_PanelHisOrdersList.Size = New System.Drawing.Size(745, 251)
        Me.m_PanelHisOrdersList.TabIndex = 1
        '
        'm_dgViewHisOrders
        '
        Me.m_dgViewHisOrders.AllowUserToAddRows = False
        Me.m_dgViewHisOrders.AllowUserToDeleteRows = False
        Me.m_dgViewHisOrders.AllowUserToResizeRows = False
        Me.m_dgViewHisOrders.BackgroundColor = System.Drawing.SystemColors.Window
        Me.m_dgViewHisOrders.ColumnHeaderBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.m_dgViewHisOrders.ColumnHeaderForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("SimSun", 12.0!)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.m_dgViewHisOrders.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.m_dgViewHisOrders.ColumnHeadersHeight = 24
        Me.m_dgViewHisOrders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.m_dgViewHisOrders.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OrderTime, Me.ItemClass, Me.DrugName, Me.DrugSpec, Me.FrimName, Me.Amount, Me.Units, Me.Repetition, Me.Dosage, Me.DosageUnits, Me.Administration, Me.Frequency, Me.Cost, Me.Dispensary})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("SimSun", 10.5!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.m_dgViewHisOrders.DefaultCellStyle = DataGridViewCellStyle2
        Me.m_dgViewHisOrders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_dgViewHisOrders.IsEnterKeyPressed = False
        Me.m_dgViewHisOrders.IsLeftKeyPressed = False
        Me.m_dgViewHisOrders.IsRightKeyPressed = False
        Me.m_dgViewHisOrders.Location = New System.Drawing.Point(0, 0)
        Me.m_dgViewHisOrders.MouseRightClickSelectRow = False
        Me.m_dgViewHisOrders.Name = "m_dgViewHisOrders"
        Me.m_dgViewHisOrders.ProcessEscAndEnter = True
        Me.m_dgViewHisOrders.ReadOnly = True
        Me.m_dgViewHisOrders.RowHeadersVisible = False
        Me.m_dgViewHisOrders.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(116, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(155, Byte), Integer))
        Me.m_dgViewHisOrders.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.m_dgViewHisOrders.RowTemplate.Height = 23
        Me.m_dgViewHisOrders.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.m_dgViewHisOrders.Size = New System.Drawing.Size(745, 251)
        Me.m_dgViewHisOrders.TabIndex = 0
        '
        'm_PanelHistroyOrders
        '
        Me.m_PanelHistroyOrders.Controls.Add(Me.m_PanelHisOrdersList)
        Me.m_PanelHistroyOrders.Controls.Add(Me.m_PanelHistroyOrdersButton)
        Me.m_PanelHistroyOrders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.m_PanelHistroyOrders.Location = New System.Drawing.Point(0, 0)
        Me.m_PanelHistroyOrders.Name = "m_PanelHistroyOrders"
        Me.m_PanelHistroyOrders.Size = New System.Drawing.Size(745, 278)
        Me.m_PanelHistroyOrders.TabIndex = 1
        '
        'OrderTime
        '
        Me.OrderTime.HeaderText = "处方时间"
        Me.OrderTime.Name = "OrderTime"
        Me.OrderTime.ReadOnly = True
        Me.OrderTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.OrderTime.Width = 80
        '
        'ItemClass
        '
        Me.ItemClass.HeaderText = "处方类型"
        Me.ItemClass.Name = "ItemClass"
        Me.ItemClass.ReadOnly = True
        Me.ItemClass.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ItemClass.Width = 80
        '
        'DrugName
        '
        Me.DrugName.HeaderText = "药名"
        Me.DrugName.Name = "DrugName"
        Me.DrugName.ReadOnly = True
        Me.DrugName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DrugName.Width = 120
        '
        'DrugSpec
        '
        Me.DrugSpec.HeaderText = "规格"
        Me.DrugSpec.Name = "DrugSpec"
        Me.DrugSpec.ReadOnly = True
        Me.DrugSpec.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DrugSpec.Width = 60
        '
        'FrimName
        '
        Me.FrimName.HeaderText = "厂家"
        Me.FrimName.Name = "FrimName"
        Me.FrimName.ReadOnly = True
        Me.FrimName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FrimName.Width = 80
        '
        'Amount
        '
        Me.Amount.HeaderText = "数量"
        Me.Amount.Name = "Amount"
        Me.Amount.ReadOnly = True
        Me.Amount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Amount.Width = 60
        '
        'Units
        '
        Me.Units.HeaderText = "单位"
        Me.Units.Name = "Units"
        Me.Units.ReadOnly = True
        Me.Units.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Units.Width = 60
        '
        'Repetition
        '
        Me.Repetition.HeaderText = "剂数"
        Me.Repetition.Name = "Repetition"
        Me.Repetition.ReadOnly = True
        Me.Repetition.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Repetition.Width = 60
        '
        'Dosage
        '
        Me.Dosage.HeaderText = "用量"
        Me.Dosage.Name = "Dosage"
        Me.Dosage.ReadOnly = True
        Me.Dosage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Dosage.Width = 60
        '
        'DosageUnits
        '
        Me.DosageUnits.HeaderText = "用量单位"
        Me.DosageUnits.Name = "DosageUnits"
        Me.DosageUnits.ReadOnly = True
        Me.DosageUnits.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DosageUnits.Width = 80
        '
        'Administration
        '
        Me.Administration.HeaderText = "途径"
        Me.Administration.Name = "Administration"
        Me.Administration.ReadOnly = True
        Me.Administration.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Administration.Width = 50
        '
        'Frequency
        '
        Me.Frequency.HeaderText = "频次"
        Me.Frequency.Name = "Frequency"
        Me.Frequency.ReadOnly = True
        Me.Frequency.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Frequency.Width = 60
        '
        'Cost
        '
        Me.Cost.HeaderText = "计价金额（元）"
        Me.Cost.Name = "Cost"
        Me.Cost.ReadOnly = True
        Me.Cost.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Cost.Width = 110
        '
        'Dispensary
        '
        Me.Dispensary.HeaderText = "药房"
        Me.Dispensary.Name = "Dispensary"
        Me.Dispensary.ReadOnly = True
        Me.Dispensary.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'HisPrescPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Controls.Add(Me.m_PanelHistroyOrders)
        Me.Name = "HisPrescPanel"
        Me.Size = New System.Drawing.Size(745, 278)
        Me.m_PanelHistroyOrdersButton.ResumeLayout(False)
        Me.m_PanelHisOrdersList.ResumeLayout(False)
        CType(Me.m_dgViewHisOrders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.m_PanelHistroyOrders.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents m_PanelHistroyOrdersButton As System.Windows.Forms.Panel
    Friend WithEvents m_PanelHisOrdersList As System.Windows.Forms.Panel
    Friend WithEvents m_dgViewHisOrders As VicoDataGridView
    Friend WithEvents m_PanelHistroyOrders As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents m_sbtnReturn As SkinButton
    Friend WithEvents m_sbtnTranscribe As SkinButton
    Friend WithEvents OrderTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ItemClass As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DrugName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DrugSpec As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FrimName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Amount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Units As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Repetition As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dosage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DosageUnits As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Administration As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Frequency As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Cost As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dispensary As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace

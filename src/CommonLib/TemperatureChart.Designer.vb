Namespace CommonLib
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TemperatureChart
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TemperatureChart))
        Me.TLP_Temperature = New System.Windows.Forms.TableLayoutPanel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TopChart1 = New TopChart()
        Me.TrendChart_VS = New TrendChart()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TLP_Temperature.SuspendLayout()
        Me.SuspendLayout()
        '
        'TLP_Temperature
        '
        Me.TLP_Temperature.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.TLP_Temperature.ColumnCount = 8
        Me.TLP_Temperature.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 142.0!))
        Me.TLP_Temperature.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 156.0!))
        Me.TLP_Temperature.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 155.0!))
        Me.TLP_Temperature.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 155.0!))
        Me.TLP_Temperature.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 155.0!))
        Me.TLP_Temperature.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 155.0!))
        Me.TLP_Temperature.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 155.0!))
        Me.TLP_Temperature.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 155.0!))
        Me.TLP_Temperature.Controls.Add(Me.Label6, 0, 5)
        Me.TLP_Temperature.Controls.Add(Me.Label5, 0, 6)
        Me.TLP_Temperature.Controls.Add(Me.TopChart1, 0, 0)
        Me.TLP_Temperature.Controls.Add(Me.TrendChart_VS, 1, 0)
        Me.TLP_Temperature.Controls.Add(Me.Label1, 0, 1)
        Me.TLP_Temperature.Controls.Add(Me.Label2, 0, 2)
        Me.TLP_Temperature.Controls.Add(Me.Label3, 0, 3)
        Me.TLP_Temperature.Controls.Add(Me.Label4, 0, 4)
        Me.TLP_Temperature.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLP_Temperature.Location = New System.Drawing.Point(0, 0)
        Me.TLP_Temperature.Margin = New System.Windows.Forms.Padding(0)
        Me.TLP_Temperature.Name = "TLP_Temperature"
        Me.TLP_Temperature.RowCount = 7
        Me.TLP_Temperature.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TLP_Temperature.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TLP_Temperature.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TLP_Temperature.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TLP_Temperature.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TLP_Temperature.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TLP_Temperature.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TLP_Temperature.Size = New System.Drawing.Size(1237, 288)
        Me.TLP_Temperature.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label6.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.Location = New System.Drawing.Point(1, 246)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(142, 20)
        Me.Label6.TabIndex = 8
        Me.Label6.Tag = "ActLabel"
        Me.Label6.Text = "血　　压"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(1, 267)
        Me.Label5.Margin = New System.Windows.Forms.Padding(0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(142, 20)
        Me.Label5.TabIndex = 7
        Me.Label5.Tag = "ActLabel"
        Me.Label5.Text = "特　　殊"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TopChart1
        '
        Me.TopChart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TopChart1.Location = New System.Drawing.Point(1, 1)
        Me.TopChart1.Margin = New System.Windows.Forms.Padding(0)
        Me.TopChart1.Name = "TopChart1"
        Me.TopChart1.Size = New System.Drawing.Size(142, 160)
        Me.TopChart1.TabIndex = 1
        '
        'TrendChart_VS
        '
        Me.TrendChart_VS.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TrendChart_VS.BPHArray = CType(resources.GetObject("TrendChart_VS.BPHArray"), System.Collections.Generic.List(Of Double))
        Me.TrendChart_VS.BPHTimeArray = CType(resources.GetObject("TrendChart_VS.BPHTimeArray"), System.Collections.Generic.List(Of Double))
        Me.TrendChart_VS.BPLArray = CType(resources.GetObject("TrendChart_VS.BPLArray"), System.Collections.Generic.List(Of Double))
        Me.TrendChart_VS.BPLTimeArray = CType(resources.GetObject("TrendChart_VS.BPLTimeArray"), System.Collections.Generic.List(Of Double))
        Me.TrendChart_VS.BreathArray = CType(resources.GetObject("TrendChart_VS.BreathArray"), System.Collections.Generic.List(Of Double))
        Me.TrendChart_VS.BreathTimeArray = CType(resources.GetObject("TrendChart_VS.BreathTimeArray"), System.Collections.Generic.List(Of Double))
        Me.TLP_Temperature.SetColumnSpan(Me.TrendChart_VS, 7)
        Me.TrendChart_VS.LengthwaysGridNumber = 8
        Me.TrendChart_VS.Location = New System.Drawing.Point(144, 1)
        Me.TrendChart_VS.Margin = New System.Windows.Forms.Padding(0)
        Me.TrendChart_VS.Name = "TrendChart_VS"
        Me.TrendChart_VS.PulseArray = CType(resources.GetObject("TrendChart_VS.PulseArray"), System.Collections.Generic.List(Of Double))
        Me.TrendChart_VS.PulseTimeArray = CType(resources.GetObject("TrendChart_VS.PulseTimeArray"), System.Collections.Generic.List(Of Double))
        Me.TrendChart_VS.Size = New System.Drawing.Size(1092, 160)
        Me.TrendChart_VS.TabIndex = 2
        Me.TrendChart_VS.TemperatureTimeArray = CType(resources.GetObject("TrendChart_VS.TemperatureTimeArray"), System.Collections.Generic.List(Of Double))
        Me.TrendChart_VS.TransverseGridNumber = 42
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(1, 162)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Tag = "ActLabel"
        Me.Label1.Text = "大便次数"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(1, 183)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(142, 20)
        Me.Label2.TabIndex = 4
        Me.Label2.Tag = "ActLabel"
        Me.Label2.Text = "入    量"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(1, 204)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(142, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Tag = "ActLabel"
        Me.Label3.Text = "尿    量"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Font = New System.Drawing.Font("SimSun", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(1, 225)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(142, 20)
        Me.Label4.TabIndex = 6
        Me.Label4.Tag = "ActLabel"
        Me.Label4.Text = "体    重"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TemperatureChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TLP_Temperature)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "TemperatureChart"
        Me.Size = New System.Drawing.Size(1237, 288)
        Me.TLP_Temperature.ResumeLayout(False)
        Me.TLP_Temperature.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents TLP_Temperature As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TopChart1 As TopChart
    Public WithEvents TrendChart_VS As TrendChart
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label

End Class
End Namespace

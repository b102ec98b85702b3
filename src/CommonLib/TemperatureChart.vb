' Combines a designer-built trend chart, a top chart and a row of title labels into one
' double-buffered control for temperature-sheet data. Grid counts are kept in local fields and
' also pushed into TrendChart_VS. The pulse, temperature, breath and blood pressure series, their
' time lists and the item list are read and written straight through on TrendChart_VS. Item names
' and the top-row items belong to TopChart1 instead. Every resize raises
' ONTemperatureChatSizeChange so a host can lay itself out around the new size.
Namespace CommonLib
Public Class TemperatureChart
    ''' <summary>
    ''' 大小改变事件
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ONTemperatureChatSizeChange As TemperatureChatSizeChange

    ''' <summary>
    ''' 隐藏用的高度
    ''' </summary>
    ''' <remarks></remarks>
    Private m_nHideHeight As Integer = 24

    ''' <summary>
    ''' Public field behind ImageIndex, so setting either the field or the property changes the
    ''' other; it starts at 1.
    ''' </summary>
    Public m_nIndex As Integer = 1

    ''' <summary>
    ''' Forwards each SizeChanged as ONTemperatureChatSizeChange, whether the resize came from the
    ''' user, layout or code, passing this control as sender and the original EventArgs unchanged.
    ''' </summary>
    Private Sub TemperatureChart_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' 触发用户改变大小事件
        RaiseEvent ONTemperatureChatSizeChange(Me, e)
    End Sub


    ' 横向网格数
    Private m_nTransverseGridNumber As Integer = 42
    ' 纵向网格数
    Private m_nLengthwaysGridNumber As Integer = 8
    '体温单数组
    Public m_PulseArray As New List(Of Double)
    Public m_PulseTimeArray As New List(Of Double)
    Public m_TemperatureArray As New List(Of Double)
    Public m_TemperatureTimeArray As New List(Of Double)
    Public m_BreathArray As New List(Of Double)
    Public m_BreathTimeArray As New List(Of Double)
    Public m_BPHArray As New List(Of Double)
    Public m_BPHTimeArray As New List(Of Double)
    Public m_BPLArray As New List(Of Double)
    Public m_BPLTimeArray As New List(Of Double)

    ''' <summary>
    ''' 隐藏用的高度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HideHeight() As Integer
        Get
            Return m_nHideHeight
        End Get
        Set(ByVal value As Integer)
            m_nHideHeight = value
        End Set
    End Property

    Public Property ImageIndex() As Integer
        Get
            Return m_nIndex
        End Get
        Set(ByVal value As Integer)
            m_nIndex = value
        End Set
    End Property


    ''' <summary>
    ''' 横向网格数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TransverseGridNumber() As Integer
        Get
            Return m_nTransverseGridNumber
        End Get
        Set(ByVal value As Integer)
            ' The local field is set first and then copied to TrendChart_VS, and the getter
            ' returns the local copy, so a value set directly on TrendChart_VS does not show up
            ' here.
            m_nTransverseGridNumber = value
            '改变曲线类的值
            TrendChart_VS.TransverseGridNumber = value
        End Set
    End Property


    ''' <summary>
    ''' 纵向网格数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LengthwaysGridNumber() As Integer
        Get
            Return m_nLengthwaysGridNumber
        End Get
        Set(ByVal value As Integer)
            ' Same two-step update as TransverseGridNumber: the local field serves the getter, and
            ' TrendChart_VS receives the same value.
            m_nLengthwaysGridNumber = value
            '改变曲线类的值
            TrendChart_VS.LengthwaysGridNumber = value
        End Set
    End Property


    ''' <summary>
    ''' This and the series properties after it keep nothing in this class; get and set both go to
    ''' TrendChart_VS, so a read returns whatever TrendChart_VS holds at that moment.
    ''' </summary>
    Public Property PulseArray() As List(Of Double)
        Get
            Return TrendChart_VS.PulseArray
        End Get
        Set(ByVal value As List(Of Double))
            TrendChart_VS.PulseArray = value
        End Set
    End Property

    Public Property PulseTimeArray() As List(Of Double)
        Get
            Return TrendChart_VS.PulseTimeArray
        End Get
        Set(ByVal value As List(Of Double))
            TrendChart_VS.PulseTimeArray = value
        End Set
    End Property

    Public Property TemperatureArray() As List(Of Double)
        Get
            Return TrendChart_VS.TemperatureArray
        End Get
        Set(ByVal value As List(Of Double))
            TrendChart_VS.TemperatureArray = value
        End Set
    End Property

    Public Property TemperatureTimeArray() As List(Of Double)
        Get
            Return TrendChart_VS.TemperatureTimeArray
        End Get
        Set(ByVal value As List(Of Double))
            TrendChart_VS.TemperatureTimeArray = value
        End Set
    End Property

    Public Property TemperatureTypeArray() As List(Of Double)
        Get
            Return TrendChart_VS.TemperatureTypeArray
        End Get
        Set(ByVal value As List(Of Double))
            TrendChart_VS.TemperatureTypeArray = value
        End Set
    End Property

    Public Property BreathArray() As List(Of Double)
        Get
            Return TrendChart_VS.BreathArray
        End Get
        Set(ByVal value As List(Of Double))
            TrendChart_VS.BreathArray = value
        End Set
    End Property

    Public Property BreathTimeArray() As List(Of Double)
        Get
            Return TrendChart_VS.BreathTimeArray
        End Get
        Set(ByVal value As List(Of Double))
            TrendChart_VS.BreathTimeArray = value
        End Set
    End Property

    Public Property BPHArray() As List(Of Double)
        Get
            Return TrendChart_VS.BPHArray
        End Get
        Set(ByVal value As List(Of Double))
            TrendChart_VS.BPHArray = value
        End Set
    End Property

    Public Property BPHTimeArray() As List(Of Double)
        Get
            Return TrendChart_VS.BPHTimeArray
        End Get
        Set(ByVal value As List(Of Double))
            TrendChart_VS.BPHTimeArray = value
        End Set
    End Property

    Public Property BPLArray() As List(Of Double)
        Get
            Return TrendChart_VS.BPLArray
        End Get
        Set(ByVal value As List(Of Double))
            TrendChart_VS.BPLArray = value
        End Set
    End Property

    Public Property BPLTimeArray() As List(Of Double)
        Get
            Return TrendChart_VS.BPLTimeArray
        End Get
        Set(ByVal value As List(Of Double))
            TrendChart_VS.BPLTimeArray = value
        End Set
    End Property

    ''' <summary>
    ''' Items for the upper chart go to TopChart1, while ItemList below reads and writes
    ''' TrendChart_VS, so the two charts are configured separately.
    ''' </summary>
    Public Sub SetTopChartItem(value As GlobalType.TrendChartItemList)
        TopChart1.SetTrendChartItem(value)
    End Sub

    Public ReadOnly Property ItemNameList As List(Of String)
        Get
            ' Read from TopChart1, the same child that SetTopChartItem configures, not from
            ' TrendChart_VS.
            Return TopChart1.ItemNameList
        End Get
    End Property

    Public Property ItemList As GlobalType.TrendChartItemList
        Get
            Return TrendChart_VS.ItemList
        End Get
        Set(value As GlobalType.TrendChartItemList)
            TrendChart_VS.ItemList = value
        End Set
    End Property

    ''' <summary>
    ''' 标题栏颜色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Property clrTitle() As Color
        Get
            ' Only Label1 is read, so the returned color matches the last set value as long as
            ' Label1 has not been recolored on its own.
            Return Label1.BackColor
        End Get
        Set(Value As Color)
            ' TopChart1 and Label1 through Label6 all receive the same color in one step.
            TopChart1.BackColor = Value
            Label1.BackColor = Value
            Label2.BackColor = Value
            Label3.BackColor = Value
            Label4.BackColor = Value
            Label5.BackColor = Value
            Label6.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' InitializeComponent must run first, because the properties above use the designer-created
    ''' TrendChart_VS, TopChart1 and labels.
    ''' </summary>
    Public Sub New()
        ' 添加初始化
        InitializeComponent()
        ' Double buffering paints into an off-screen buffer before showing it, which cuts flicker
        ' when the control redraws after a resize.
        Me.DoubleBuffered = True
    End Sub

End Class
End Namespace

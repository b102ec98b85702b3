' Draws a stack of order time lines onto a bitmap shown by a PictureBox, one row per order and one
' column per entry of ShowDateList, with each timed segment shown as a bar whose height scales
' with its value. The caller sets ControlSettings and ShowDateList, then calls LoadTimeLineInfo.
' The lines are filtered by IsValidTimeSegment against the display window and the server time
' taken in SetSystemDateTime, turned into TimeLineRender and TimeSegmentRender objects by
' InitializeTimeLine and InitializeTimeSegment, and painted by RefreshTimeLine. The render list
' m_clsListTimeLineRender is the state that painting, ChangeStatus and the mouse handlers all
' read, and mouse moves and clicks are hit-tested against it to show tooltips and raise
' TimeSegmentClick.
Imports EMRS.DataModel
Namespace CommonLib
''' <summary>
''' All output goes through the Image property: every redraw builds a fresh bitmap and hands it to
''' ShowImage, and the control's Height is set in code from the number of rows.
''' </summary>
Public Class OrderDisplayControl
    Inherits PictureBox

#Region "常量定义"

    ''' <summary>
    ''' 时间线渲染对象列表
    ''' </summary>
    ''' <remarks></remarks>
    Private m_clsListTimeLineRender As New List(Of TimeLineRender)
#End Region

#Region "属性定义"
    ''' <summary>
    ''' 控制该控件运行效果的一复合属性的私有存储区域
    ''' </summary>
    ''' <remarks></remarks>
    Private m_clsSettings As New OrderDisplayControlSettings
    ''' <summary>
    ''' 通过该复合属性设置医嘱显示控件的相关配置信息
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("通过该复合属性设置医嘱显示控件的相关配置信息")> _
    Public Property ControlSettings() As OrderDisplayControlSettings
        Get
            ' Returns the live settings object. Edits to its members reach existing rows only
            ' after the next LoadTimeLineInfo or RefreshTimeLineInfo, because InitializeTimeLine
            ' and InitializeTimeSegment copy fonts, colours and sizes into the render objects when
            ' they build them.
            Return m_clsSettings
        End Get
        Set(ByVal value As OrderDisplayControlSettings)
            ' Nothing is refused because the layout, colour and height helpers dereference the
            ' settings on every call without checking.
            If value Is Nothing Then
                Throw New Exception("值不能为空")
            Else
                m_clsSettings = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' 控件显示时对应的一个日期序列值
    ''' </summary>
    ''' <remarks></remarks>
    Private m_dtShowDateList As List(Of Date)
    ''' <summary>
    ''' 控件显示时对应的一个日期序列
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("控件显示时对应的一个日期序列")> _
    Public Property ShowDateList() As List(Of Date)
        Get
            Return m_dtShowDateList
        End Get
        Set(ByVal value As List(Of Date))
            ' Setting the list redraws nothing, so RefreshTimeLineInfo must follow. Entry 0 is
            ' taken as the window start and the last entry as the window end, while CalculateX
            ' places each day by its position in the list. Entries are therefore expected in
            ' ascending day order with one entry per day, and most comparisons use only their Date
            ' part.
            m_dtShowDateList = value
        End Set
    End Property
#End Region

#Region "私有变量定义"
    ''' <summary>
    ''' 保存系统时间
    ''' </summary>
    ''' <remarks></remarks>
    Private m_dtSystemDateTime As Date?
    ''' <summary>
    ''' 存储系统时间的变量
    ''' </summary>
    ''' <remarks></remarks>
    Private m_dtSystemDateTimeValue As Date
    ''' <summary>
    ''' 控制该控件显示状态的一个变量
    ''' </summary>
    ''' <remarks></remarks>
    Private m_eShowStatus As Enum_ShowStatus = Enum_ShowStatus.Collapse
    ''' <summary>
    ''' 具体到每条数据的时间线渲染对象
    ''' </summary>
    ''' <remarks></remarks>
    Private m_clsListTimeLine As List(Of TimeLine)
#End Region

#Region "共通函数"

    ''' <summary>
    ''' 改变医嘱显示控件的显示状态
    ''' </summary>
    ''' <param name="eShowStatus"></param>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("改变医嘱显示控件的显示状态")> _
    Public Sub ChangeStatus(ByVal eShowStatus As Enum_ShowStatus)
        ' Asking for the status already in effect returns before any redraw.
        If m_eShowStatus = eShowStatus Then
            Return
        End If
        ' Only the row count and height change with the status. The existing renders are repainted
        ' as they are, without re-reading server time or re-filtering data.
        m_eShowStatus = eShowStatus
        ' 刷新显示

        RefreshTimeLine()
    End Sub
    ''' <summary>
    ''' 刷新医嘱显示控件的显示内容，不需要传入医嘱内容，控件内部数据针对当前最新的服务期时间进行重新绘制。
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("刷新医嘱显示控件的显示内容，不需要传入医嘱内容，控件内部数据针对当前最新的服务期时间进行重新绘制。")> _
    Public Sub RefreshTimeLineInfo()
        ' Nothing can be rebuilt until LoadTimeLineInfo has stored a list.
        If (Me.m_clsListTimeLine Is Nothing) Then
            Return
        End If
        If Me.ShowDateList Is Nothing Then
            Return
        End If
        If Me.ShowDateList.Count = 0 Then
            Return
        End If
        ' Re-reading server time is what this call adds. Open-ended segments are drawn up to the
        ' current time, so a later call extends them, and segments may pass or fail
        ' IsValidTimeSegment differently than at load time.
        Me.SetSystemDateTime()

        ''清空数据缓存
        Dim clsListTimeLineNew As List(Of TimeLine) = Me.GetValidTimeLines(Me.m_clsListTimeLine)
        ' The blank bitmap and one-row height come first so that an empty result leaves a cleared
        ' control. The render list must also be emptied here because InitializeTimeLine appends to
        ' it.
        Me.ClearTimeLineInfo()
        m_clsListTimeLineRender.Clear()
        If (clsListTimeLineNew Is Nothing) Then
            Return
        End If
        If (clsListTimeLineNew.Count = 0) Then
            Return
        End If

        ''根据可见的数据缓存创建时间线
        For i As Integer = 0 To clsListTimeLineNew.Count - 1
            ' The row index is the position in the filtered list, not in the source list, so lines
            ' with no visible segment leave no gap and row colours follow the visible order.
            Me.InitializeTimeLine(clsListTimeLineNew(i), i)
        Next

        ''刷新 
        Me.RefreshTimeLine()
    End Sub
    ''' <summary>
    ''' 装载医嘱信息
    ''' </summary>
    ''' <param name="clsListTimeLine"></param>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("装载医嘱信息")> _
    Public Sub LoadTimeLineInfo(ByVal clsListTimeLine As List(Of TimeLine))
        ' The list is kept before the date checks. Data loaded while ShowDateList is still unset
        ' can therefore be drawn later by RefreshTimeLineInfo once the dates are assigned.
        Me.m_clsListTimeLine = clsListTimeLine
        If Me.ShowDateList Is Nothing Then
            Return
        End If
        If Me.ShowDateList.Count = 0 Then
            Return
        End If
        ' SetSystemDateTime must run before filtering, and it throws if the server time cannot be
        ' read. IsValidTimeSegment reads m_dtSystemDateTimeValue, while CreateTimeSegmentRender
        ' and GetTimeSegmentEndX read m_dtSystemDateTime.
        Me.SetSystemDateTime()

        ''清空数据缓存
        Dim clsListTimeLineNew As List(Of TimeLine) = Me.GetValidTimeLines(clsListTimeLine)
        Me.ClearTimeLineInfo()
        m_clsListTimeLineRender.Clear()
        If (clsListTimeLineNew Is Nothing) Then
            Return
        End If
        If (clsListTimeLineNew.Count = 0) Then
            Return
        End If

        ''根据可见的数据缓存创建时间线
        For i As Integer = 0 To clsListTimeLineNew.Count - 1
            ' Each call adds one TimeLineRender to m_clsListTimeLineRender, so after the loop the
            ' list index equals the row index used for placement and colour.
            Me.InitializeTimeLine(clsListTimeLineNew(i), i)
        Next

        ''刷新 
        Me.RefreshTimeLine()
    End Sub

#End Region

#Region "测试数据"
    ''' <summary>
    ''' 生成Some Test Data
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GenerateVirtualData() As List(Of TimeLine)
        ' Builds sample lines with fixed segments. The outer Select has branches only for i = 0 to
        ' 2, so the pass with i = 3 adds nothing and three lines are returned.
        Dim clsListTimeLine As New List(Of TimeLine)

        Dim clsTimeLine As TimeLine
        Dim clsTimeSegment As TimeSegment

        For i As Integer = 0 To 3
            Select Case i
                Case 0
                    clsTimeLine = New TimeLine
                    clsTimeLine.OrderText = "9AA"

                    ' SegmentList 1
                    For j As Integer = 0 To 2
                        Select Case j
                            Case 0
                                clsTimeSegment = New TimeSegment
                                clsTimeSegment.StartTime = Date.Parse("2007-03-10 09:12")
                                clsTimeSegment.EndTime = Date.Parse("2007-03-13 09:12")
                                clsTimeSegment.IsRepeatOrder = True
                                clsTimeSegment.Value = 6
                                clsTimeLine.TimeSegmentList.Add(clsTimeSegment)
                            Case 1
                                clsTimeSegment = New TimeSegment
                                clsTimeSegment.StartTime = Date.Parse("2007-03-13 09:12")
                                clsTimeSegment.EndTime = Date.Parse("2007-03-15 17:12")
                                clsTimeSegment.IsRepeatOrder = True
                                clsTimeSegment.Value = 4
                                clsTimeLine.TimeSegmentList.Add(clsTimeSegment)
                            Case 2
                                clsTimeSegment = New TimeSegment
                                clsTimeSegment.StartTime = Date.Parse("2007-03-16 04:12")
                                ' No EndTime is set here, so this temporary segment goes down the
                                ' start-only path of IsValidTimeSegment and is drawn with the
                                ' fixed TempOrderDisplayWidth.
                                clsTimeSegment.IsRepeatOrder = False
                                clsTimeSegment.Value = 2
                                clsTimeLine.TimeSegmentList.Add(clsTimeSegment)

                        End Select

                    Next

                    ' Save
                    clsListTimeLine.Add(clsTimeLine)
                Case 1
                    clsTimeLine = New TimeLine
                    clsTimeLine.OrderText = "安定达挫片"

                    ' SegmentList 2
                    For j As Integer = 0 To 1
                        Select Case j
                            Case 0
                                clsTimeSegment = New TimeSegment
                                clsTimeSegment.StartTime = Date.Parse("2007-03-07 18:12")
                                clsTimeSegment.EndTime = Date.Parse("2007-03-09 09:12")
                                clsTimeSegment.IsRepeatOrder = True
                                clsTimeSegment.Value = 12
                                clsTimeLine.TimeSegmentList.Add(clsTimeSegment)
                            Case 1
                                clsTimeSegment = New TimeSegment
                                clsTimeSegment.StartTime = Date.Parse("2007-03-09 09:12")
                                clsTimeSegment.EndTime = Date.Parse("2007-03-13 10:12")
                                clsTimeSegment.IsRepeatOrder = True
                                clsTimeSegment.Value = 6
                                clsTimeLine.TimeSegmentList.Add(clsTimeSegment)

                        End Select

                    Next

                    ' Save
                    clsListTimeLine.Add(clsTimeLine)
                Case 2
                    clsTimeLine = New TimeLine
                    clsTimeLine.OrderText = "王水"

                    ' SegmentList 3
                    For j As Integer = 0 To 2
                        Select Case j
                            Case 0
                                clsTimeSegment = New TimeSegment
                                clsTimeSegment.StartTime = Date.Parse("2007-03-14 08:12")
                                clsTimeSegment.EndTime = Date.Parse("2007-03-18 17:12")
                                clsTimeSegment.IsRepeatOrder = True
                                clsTimeSegment.Value = 12
                                clsTimeLine.TimeSegmentList.Add(clsTimeSegment)
                            Case 1
                                clsTimeSegment = New TimeSegment
                                clsTimeSegment.StartTime = Date.Parse("2007-03-19 09:12")
                                clsTimeSegment.EndTime = Date.Parse("2007-03-21 10:12")
                                clsTimeSegment.IsRepeatOrder = True
                                clsTimeSegment.Value = 6
                                clsTimeLine.TimeSegmentList.Add(clsTimeSegment)
                            Case 2
                                clsTimeSegment = New TimeSegment
                                clsTimeSegment.StartTime = Date.Parse("2007-03-21 19:12")
                                clsTimeSegment.EndTime = Date.Parse("2007-03-29 15:12")
                                clsTimeSegment.IsRepeatOrder = True
                                clsTimeSegment.Value = 10
                                clsTimeLine.TimeSegmentList.Add(clsTimeSegment)

                        End Select

                    Next

                    ' Save
                    clsListTimeLine.Add(clsTimeLine)
            End Select


        Next

        Return clsListTimeLine

    End Function

#End Region

#Region "辅助函数"
    ''' <summary>
    ''' 根据当前的显示状态绘制控件并刷新，不会重新清空原有数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshTimeLine()
        ' With no dates or no rows there is nothing to lay out, so the control falls back to the
        ' blank one-row image.
        If (Me.ShowDateList Is Nothing) OrElse (Me.ShowDateList.Count = 0) Then
            ClearTimeLineInfo()
            Return
        End If
        If m_clsListTimeLineRender.Count = 0 Then
            ClearTimeLineInfo()
            Return
        End If
        Dim nShowCount As Integer = m_clsListTimeLineRender.Count
        ' GetControlHeight sets nShowCount through its ByRef parameter. In Collapse with
        ' MaxTimeLineCount 3 and 5 rows, nShowCount becomes 3 and the height is three rows; in
        ' Expand it stays 5.
        Me.Height = GetControlHeight(m_eShowStatus, m_clsListTimeLineRender.Count, nShowCount)

        ' A new bitmap is made on every refresh because Height may just have changed. ShowImage
        ' frees the previous one.
        Dim bitmap As New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(bitmap)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' Only the first nShowCount rows are painted. The hidden rows keep their renders, so
        ' switching to Expand can draw them without rebuilding.
        For i As Integer = 0 To nShowCount - 1
            m_clsListTimeLineRender(i).Draw(g)
        Next
        ' The Graphics is released before the bitmap is handed over, so no drawing surface stays
        ' open on the image the control shows.
        g.Dispose()
        ShowImage(bitmap)
    End Sub

    ''' <summary>
    ''' 初始化具体的时间线
    ''' </summary>
    ''' <param name="clsTimeLine"></param>
    ''' <param name="nTimeLineIndex"></param>
    ''' <remarks></remarks>
    Private Sub InitializeTimeLine(ByVal clsTimeLine As TimeLine, ByVal nTimeLineIndex As Integer)
        ''同一时间线中是否只有一个时间段
        Dim bIsOnlyOne As Boolean = True
        Dim clsTimeLineRender As New TimeLineRender
        ' Rows are stacked at TimeLineMaxHeight intervals, so row 2 with a maximum height of 30
        ' starts at y = 60. GetLocationAndSize uses the same spacing for the segment bars.
        clsTimeLineRender.Location = New PointF(0, CSng(ControlSettings.TimeLineMaxHeight) * nTimeLineIndex)
        ' Width covers the whole control, including the left name region. LeftRegionWidth tells
        ' the render where the name column ends.
        clsTimeLineRender.Width = Me.Width
        clsTimeLineRender.Height = ControlSettings.TimeLineMaxHeight
        clsTimeLineRender.TextFont = ControlSettings.TextFont
        clsTimeLineRender.TextColor = Me.GetOrderTextColor(nTimeLineIndex)
        clsTimeLineRender.Text = clsTimeLine.OrderText
        clsTimeLineRender.ToolTipText = clsTimeLine.OrderText
        clsTimeLineRender.ToolTipControl = Me
        clsTimeLineRender.LeftRegionWidth = Me.ControlSettings.LeftRegionWidth
        clsTimeLineRender.BackColor = Color.White
        ' The line render raises this event when the pointer enters its name column, and ShowHint
        ' then attaches the tooltip.
        AddHandler clsTimeLineRender.TimeSegmentMouseEnter, AddressOf ShowHint
        '计算一个最大高度
        ''计算这条 clsTimeLine 中最大的单个TimeSegment.Value 数据值，用于确定最高的Line
        Dim nMaxLineHeightDosageValue As Single
        ' The largest value among the valid segments becomes the full-height mark for bars in this
        ' row, so bars are scaled per row rather than across rows.
        nMaxLineHeightDosageValue = 0
        Dim clsTimeSegment As TimeSegment
        For Each clsTimeSegment In clsTimeLine.TimeSegmentList
            ''判断每一个到底是是否是有效的TimeSegment
            If IsValidTimeSegment(clsTimeSegment) Then
                If (clsTimeSegment.Value > nMaxLineHeightDosageValue) Then
                    nMaxLineHeightDosageValue = clsTimeSegment.Value
                End If
            End If
        Next
        ' Each neighbouring pair of valid segments is compared, and one differing pair clears
        ' bIsOnlyOne. A pair with an invalid member is skipped, so values on either side of an
        ' invalid segment are never compared with each other.
        For i As Integer = 0 To clsTimeLine.TimeSegmentList.Count - 2
            If (IsValidTimeSegment(clsTimeLine.TimeSegmentList(i)) AndAlso IsValidTimeSegment(clsTimeLine.TimeSegmentList(i + 1))) Then
                If clsTimeLine.TimeSegmentList(i).Value <> clsTimeLine.TimeSegmentList(i + 1).Value Then
                    bIsOnlyOne = False
                End If
            End If
        Next
        ' The maximum is doubled when all compared values match or the row has fewer than two
        ' segments, so the bars fill about half the row instead of its full height. With a row
        ' height of 30 and values 6 and 6, the reference becomes 12 and each bar is 6 × 24 / 12 =
        ' 12 pixels high.
        If bIsOnlyOne = True Then
            ''只有一个TimeSegment，则自动增高一半
            nMaxLineHeightDosageValue = nMaxLineHeightDosageValue * 2
        Else
            If (clsTimeLine.TimeSegmentList.Count = 1) AndAlso (IsValidTimeSegment(clsTimeLine.TimeSegmentList(0))) Then
                nMaxLineHeightDosageValue = nMaxLineHeightDosageValue * 2
            End If
        End If

        ''计算每一个TimeSegmentRender的数据
        For Each clsTimeSegment In clsTimeLine.TimeSegmentList
            ' Every segment is passed on, valid or not; InitializeTimeSegment itself skips the
            ' invalid ones.
            InitializeTimeSegment(clsTimeSegment, clsTimeLineRender, nMaxLineHeightDosageValue, nTimeLineIndex)
        Next
        ''保存TimeLine的数据
        Me.m_clsListTimeLineRender.Add(clsTimeLineRender)
    End Sub

    ''' <summary>
    ''' 处理具体的一个Segment
    ''' </summary>
    ''' <param name="clsTimeSegment"></param>
    ''' <param name="clsTimeLineRender"></param>
    ''' <remarks></remarks>
    Private Sub InitializeTimeSegment(ByVal clsTimeSegment As TimeSegment, ByVal clsTimeLineRender As TimeLineRender, _
                                      ByVal nMaxLineHeightDosageValue As Single, ByVal nTimeLineIndex As Integer)
        ''如果获取的实际上不属于我们服务期中的一个数据，则直接返回
        If IsValidTimeSegment(clsTimeSegment) = False Then
            ' Invalid segments get no render, so they neither draw nor respond to the mouse.
            Return
        End If
        ''如果这个数据与服务器的起始时间相比，开始时间小于服务器时间，则将服务器起始时间作为我们需要Visible数据的起点
        If (clsTimeSegment.StartTime < Me.ShowDateList(0).Date) Then
            ' A start before the first displayed day is moved to midnight of that day, so
            ' CalculateX finds its day in ShowDateList.
            clsTimeSegment.StartTime = Me.ShowDateList(0).Date
        End If

        ''处理时间线的状态
        Dim clsTimeSegmentRender As TimeSegmentRender = Me.CreateTimeSegmentRender(clsTimeSegment)
        ' CreateTimeSegmentRender returns Nothing only for a Nothing segment, which the validity
        ' check above has already excluded.
        If clsTimeSegmentRender Is Nothing Then
            Return
        End If
        ' The rectangle is in control coordinates, already offset to this row and clamped to the
        ' date axis.
        Dim rectLocationAndSize As RectangleF = Me.GetLocationAndSize(clsTimeSegment, nMaxLineHeightDosageValue, nTimeLineIndex)
        clsTimeSegmentRender.Location = rectLocationAndSize.Location
        clsTimeSegmentRender.Width = rectLocationAndSize.Width
        clsTimeSegmentRender.Height = rectLocationAndSize.Height
        clsTimeSegmentRender.TextColor = Me.ControlSettings.TextColor
        clsTimeSegmentRender.TextFont = Me.ControlSettings.ValueFont
        ' The value is followed directly by its unit. Repeat-order bars print this text, while
        ' temporary bars print their marker instead.
        clsTimeSegmentRender.Text = clsTimeSegment.Value.ToString + clsTimeSegment.Unit
        clsTimeSegmentRender.ToolTipText = clsTimeSegment.Value.ToString + clsTimeSegment.Unit
        clsTimeSegmentRender.ToolTipControl = Me
        ' The bar colour cycles through ColorList by row, so every segment of one line shares a
        ' colour.
        clsTimeSegmentRender.BackColor = Me.GetColor(nTimeLineIndex)
        ' The segment is kept so that Draw can test IsRepeatOrder and a click can report its
        ' IndexList.
        clsTimeSegmentRender.TimeSegment = clsTimeSegment
        AddHandler clsTimeSegmentRender.TimeSegmentClick, AddressOf RaiseTimeSegmentClick
        AddHandler clsTimeSegmentRender.TimeSegmentMouseEnter, AddressOf ShowHint
        If rectLocationAndSize.Height < clsTimeLineRender.Height Then
            ' YSpan is the empty band above and below a shorter bar, and Draw lifts the value text
            ' by two thirds of it. With a row height of 30 and a bar height of 12, YSpan is 9 and
            ' the text starts 6 pixels above the bar.
            clsTimeSegmentRender.YSpan = (clsTimeLineRender.Height - rectLocationAndSize.Height) / 2
        End If
        ''将具体的一个记录添加到数据列表中
        clsTimeLineRender.TimeSegmentRenderList.Add(clsTimeSegmentRender)
    End Sub

    ''' <summary>
    ''' 根据传入的医嘱数据集合，列出其中是当前服务器的期内的所有医嘱数据
    ''' </summary>
    ''' <param name="clsListSourceTimeLine"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetValidTimeLines(ByVal clsListSourceTimeLine As List(Of TimeLine)) As List(Of TimeLine)
        ' Returns Nothing for a Nothing source. Otherwise it returns a new list, possibly empty,
        ' holding the same TimeLine objects in source order.
        Dim clsListResult As List(Of TimeLine)

        If clsListSourceTimeLine Is Nothing Then
            Return Nothing
        End If
        Dim bIsValid As Boolean = False
        clsListResult = New List(Of TimeLine)
        bIsValid = False
        For Each clsTimeLine As TimeLine In clsListSourceTimeLine
            ''对每一个TimeLine中的记录进行有效性判断
            bIsValid = False
            ' A line is kept as soon as any one of its segments is valid, and the remaining
            ' segments are not examined.
            For Each clsTimeSegment As TimeSegment In clsTimeLine.TimeSegmentList
                If IsValidTimeSegment(clsTimeSegment) Then
                    bIsValid = True
                    Exit For
                End If
            Next
            If bIsValid Then
                clsListResult.Add(clsTimeLine)
            End If
        Next

        Return clsListResult
    End Function

    ''' <summary>
    ''' 返回给定的TimeSegment是否属于当前空间确定的服务器时间段范围内的一个数据。
    ''' </summary>
    ''' <param name="clsTimeSegment"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValidTimeSegment(ByVal clsTimeSegment As TimeSegment) As Boolean
        If clsTimeSegment Is Nothing Then
            Return False
        End If
        ' Without a display window nothing is visible.
        If (Me.ShowDateList Is Nothing) OrElse (Me.ShowDateList.Count = 0) Then
            ''未设置服务期，不需要显示任何TimeSegment数据
            Return False
        End If
        ' An EndTime equal to Date.MinValue is treated like a missing one and falls through to the
        ' start-only rules below. A bounded segment is visible when it starts before the midnight
        ' that ends the last day and ends strictly after midnight of the first day. A segment
        ' ending exactly at that first midnight is therefore rejected.
        If clsTimeSegment.EndTime.HasValue Then
            ''有停止时间
            If clsTimeSegment.EndTime.Value <> Date.MinValue Then
                ''有停止时间
                ''判断开始时间是否在最后一天的第二天 0点之前
                If (clsTimeSegment.StartTime >= Me.ShowDateList(Me.ShowDateList.Count - 1).Date.AddDays(1)) Then
                    Return False
                End If
                ''判断停止时间是否在开始时间之后
                If (clsTimeSegment.EndTime.Value > Me.ShowDateList(0).Date) Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
        ''无停止时间，只有开始时间
        ''判断开始时间是否在最后一天的第二天 0点之前
        If (clsTimeSegment.StartTime >= Me.ShowDateList(Me.ShowDateList.Count - 1).Date.AddDays(1)) Then
            ' Start-only segments share the same upper bound as bounded ones.
            Return False
        End If
        ''判断服务期开始时间是否小于当前时间
        If (Me.m_dtSystemDateTimeValue <= Me.ShowDateList(0).Date) Then
            ' Every start-only segment is hidden while the raw server time is at or before
            ' midnight of the first displayed day. This uses the raw value, not the window-checked
            ' m_dtSystemDateTime.
            Return False
        End If
        ' A start-only temporary order must start strictly after midnight of the first day. A
        ' start-only repeat order that starts earlier is still kept and is clamped later in
        ' InitializeTimeSegment.
        If clsTimeSegment.IsRepeatOrder = False Then
            ''如果是临准医嘱的话，判断开始时间是否在开始时间之后
            If (clsTimeSegment.StartTime <= Me.ShowDateList(0).Date) Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' 获取当前行中进行医嘱显示的颜色
    ''' </summary>
    ''' <param name="nColorIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetColor(ByVal nColorIndex As Integer) As Color
        ' Rows cycle through the list, so with three colours row 4 uses entry 1. ColorList must
        ' not be empty, because Integer Mod by zero raises DivideByZeroException.
        Return Me.ControlSettings.ColorList(nColorIndex Mod Me.ControlSettings.ColorList.Count)
    End Function

    ''' <summary>
    ''' 获取当前行中显示的医嘱文字
    ''' </summary>
    ''' <param name="nColorIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOrderTextColor(ByVal nColorIndex As Integer) As Color
        ' Uses the same cycling as GetColor, over OrderTextColorList, with the same non-empty
        ' requirement.
        Return Me.ControlSettings.OrderTextColorList(nColorIndex Mod Me.ControlSettings.OrderTextColorList.Count)
    End Function


    ''' <summary>
    ''' 计算两个相邻日期的宽度(用时间坐标表示时录入这个)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property DateUnitWidth() As Single
        Get
            If (Me.ShowDateList Is Nothing) OrElse (Me.ShowDateList.Count = 0) Then
                Return Me.Width
            End If
            ' The area to the right of the name column is split evenly among the days. A width of
            ' 800, LeftRegionWidth 100 and seven dates give 100 pixels per day.
            Return CSng(Me.Width - Me.m_clsSettings.LeftRegionWidth) / Me.ShowDateList.Count
        End Get
    End Property
    ''' <summary>
    ''' 获得时间轴起点的绝对坐标(时间轴起点的绝对坐标)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property FirstDateXStartPosition() As Single
        Get
            If (Me.ShowDateList Is Nothing) OrElse (Me.ShowDateList.Count = 0) Then
                Return Me.ControlSettings.LeftRegionWidth
            End If
            ' When dates exist this always equals LeftRegionWidth, since the first entry matches
            ' at index 0 with zero minutes.
            Return Me.CalculateX(Me.ShowDateList(0).Date)
        End Get
    End Property
    ''' <summary>
    ''' 计算最后一日的绝对结束坐标(时间轴起点的绝对坐标)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property LastDateXEndPosition() As Single
        Get
            If (Me.ShowDateList Is Nothing) OrElse (Me.ShowDateList.Count = 0) Then
                Return Me.ControlSettings.LeftRegionWidth
            End If
            ' Adds one day's width to the start of the last day, which lands on the control's
            ' right edge: 100 + 6 × 100 + 100 = 800 in the example above.
            Return Me.CalculateX(Me.ShowDateList(Me.ShowDateList.Count - 1).Date) + Me.DateUnitWidth
        End Get
    End Property


    ''' <summary>
    ''' 处理系统时间
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetSystemDateTime()
        Dim bIsOk As Boolean = False
        ' GetSystemDateTime fills m_dtSystemDateTimeValue through its ByRef argument. A False
        ' result aborts the whole load or refresh with an exception.
        If Not GetSystemDateTime(m_dtSystemDateTimeValue) Then
            Throw New Exception("获取服务器时间失败！")
        End If
        ''如果当前时间在服务器显示期的第一日之后，则需要处理当前时间，否则需要假设服务器出错或使用的服务器时间不正确，
        ''则需要使用固定的时间进行相关的处理
        If m_dtSystemDateTimeValue > Me.ShowDateList(0).Date Then
            ''如果当前时间在所显示的最后一天之后，仍然需要使用固定时间
            If m_dtSystemDateTimeValue <= (Me.ShowDateList(Me.ShowDateList.Count - 1).Date.AddDays(1)) Then
                ' Inside the window means after midnight of the first day and no later than the
                ' midnight that ends the last day. A server time later than that closing midnight
                ' fails.
                bIsOk = True
            End If
        End If

        ' m_dtSystemDateTimeValue keeps the raw time for IsValidTimeSegment, but
        ' m_dtSystemDateTime is left Nothing outside the window. That sends
        ' CreateTimeSegmentRender and GetTimeSegmentEndX into their no-current-time branches.
        If bIsOk Then
            m_dtSystemDateTime = m_dtSystemDateTimeValue
        Else
            m_dtSystemDateTime = Nothing
        End If
    End Sub
#End Region

#Region "事件处理"

    ''' <summary>
    ''' 用于实现一个用户点击相应的TimeSegmentRender时的事件UI响应
    ''' </summary>
    ''' <remarks></remarks>
    <System.ComponentModel.Description("一个触发点击医嘱段的事件")> _
    Public Event TimeSegmentClick As TimeSegmentClickEventHandler
    ''' <summary>
    ''' 控件中 TimeSegmentRender 对象的TimeSegmentClick事件响应函数，用于向本控件的调用者触发TimeSegementClick事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RaiseTimeSegmentClick(ByVal sender As Object, ByVal e As TimeSegmentClickEventArgs)
        ' The event is re-raised with the segment render as sender, and the argument carries the
        ' segment's IndexList built in AssertMouseClick.
        RaiseEvent TimeSegmentClick(sender, e)
    End Sub

    ''' <summary>
    ''' 显示提示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ShowHint(ByVal sender As System.Object, ByVal e As TimeSegmentMouseEnterEventArgs)
        ' Each render passes its own ToolTip, its text and the control, so the tip shown belongs
        ' to whichever render the pointer just entered.
        e.ToopTip.SetToolTip(e.Control, e.ToolTipText)
    End Sub

    ''' <summary>
    ''' 获取默认的缺省高度(用于处理初始化高度或收缩状态下高度)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDefaultHeight() As Integer

        ' Returns one row's height, the height used for an empty or cleared control.
        Return Me.ControlSettings.TimeLineMaxHeight

    End Function
    ''' <summary>
    ''' 获取当前情况下的控件正确显示高度
    ''' </summary>
    ''' <param name="eShowStatus"></param>
    ''' <param name="nTimeLineCount"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetControlHeight(ByVal eShowStatus As Enum_ShowStatus, ByVal nTimeLineCount As Integer, ByRef nShowCount As Integer) As Integer
        ' Row count and total height are computed together so the bitmap size and the drawing loop
        ' in RefreshTimeLine agree.
        Select Case eShowStatus
            Case Enum_ShowStatus.Collapse
                ' Collapse shows at most MaxTimeLineCount rows.
                If (nTimeLineCount <= Me.ControlSettings.MaxTimeLineCount) Then
                    nShowCount = nTimeLineCount
                    Return nTimeLineCount * Me.ControlSettings.TimeLineMaxHeight
                Else
                    nShowCount = Me.ControlSettings.MaxTimeLineCount
                    Return Me.ControlSettings.MaxTimeLineCount * Me.ControlSettings.TimeLineMaxHeight
                End If
            ' Expand shows every row at full row height.
            Case Enum_ShowStatus.Expand
                nShowCount = nTimeLineCount
                Return nTimeLineCount * Me.ControlSettings.TimeLineMaxHeight
        End Select
    End Function

    ''' <summary>
    ''' 根据时间点和当前最大Segment高度计算输入的Segment对象的绘制所需要的大小和绘制起点
    ''' </summary>
    ''' <param name="clsTimeSegment"></param>
    ''' <param name="nMaxLineHeightDosageValue"></param>
    ''' <returns></returns>
    ''' <remarks>本函数必须由具有允许的开始和结束时间的数据传入，如果起始时间不符合，则应该被截停后传入，不能是服务器之前的数据</remarks>
    Private Function GetLocationAndSize(ByVal clsTimeSegment As TimeSegment, ByVal nMaxLineHeightDosageValue As Single, _
                                        ByVal nTimeLineIndex As Integer) As RectangleF
        Dim x As Single = 0
        Dim y As Single = 0
        Dim w As Single = 0
        Dim h As Single = 0
        ' Bar height is the value's share of the row's reference, scaled into the row height minus
        ' 6 pixels and clamped between TimeLineMinHeight and TimeLineMaxHeight. A row height of
        ' 30, value 4 and reference 6 give 4 × 24 / 6 = 16.
        h = CSng(clsTimeSegment.Value) * (Me.ControlSettings.TimeLineMaxHeight - 6) / nMaxLineHeightDosageValue
        If h > Me.ControlSettings.TimeLineMaxHeight Then
            h = Me.ControlSettings.TimeLineMaxHeight
        ElseIf h < Me.m_clsSettings.TimeLineMinHeight Then
            h = Me.m_clsSettings.TimeLineMinHeight
        End If
        ' The bar is centred vertically in its row, so the 16-pixel bar in row 1 with a height of
        ' 30 gets y = 30 + 7 = 37.
        y = nTimeLineIndex * Me.ControlSettings.TimeLineMaxHeight
        If h < Me.ControlSettings.TimeLineMaxHeight Then
            y = y + (Me.ControlSettings.TimeLineMaxHeight - h) / 2
        End If
        If y < 0 Then
            y = 0
        End If
        ' x is the start of the bar on the date axis. w below holds the end coordinate and becomes
        ' a width only in the returned rectangle.
        x = Me.CalculateX(clsTimeSegment.StartTime)
        ' Temporary orders get a fixed bar length from TempOrderDisplayWidth, whatever their end
        ' time.
        If clsTimeSegment.IsRepeatOrder = False Then
            w = x + Me.ControlSettings.TempOrderDisplayWidth
        Else
            ' Repeat orders end where GetTimeSegmentEndX puts them: at their end time, at the
            ' current time or at the right edge of the axis.
            w = Me.GetTimeSegmentEndX(clsTimeSegment, x)
        End If
        ''确保x,w开始结束点都在服务器时间中
        If x < Me.FirstDateXStartPosition Then
            ' Both ends are clamped to the axis, so no bar is drawn over the name column or past
            ' the last day.
            x = Me.FirstDateXStartPosition
        End If
        If w > Me.LastDateXEndPosition Then
            w = Me.LastDateXEndPosition
        End If
        ' A negative span becomes zero width, so an end before the start gives an empty bar rather
        ' than a reversed rectangle.
        If w < x Then
            w = x
        End If

        Return New RectangleF(x, y, w - x, h)
    End Function

    ''' <summary>
    ''' 根整体要求及时间点是否为当前时间来创建一合适的TimeSegmentRender对象
    ''' </summary>
    ''' <param name="clsTimeSegment"></param>
    ''' <returns></returns>
    ''' <remarks>每一个TimeSegment区段最多有一个箭头数据及时效</remarks>
    Private Function CreateTimeSegmentRender(ByVal clsTimeSegment As TimeSegment) As TimeSegmentRender
        If clsTimeSegment Is Nothing Then
            Return Nothing
        End If
        ' Temporary orders always use the plain bar.
        If clsTimeSegment.IsRepeatOrder = False Then
            '临时医嘱固定宽度
            Return New TimeSegmentRender
        End If
        Dim clsTimeSegmentRender As TimeSegmentRender
        ' Comparing a Date with Nothing compares it with Date.MinValue, so an unset value and
        ' MinValue are both treated as missing. Without a usable current time, an open-ended
        ' segment gets an arrow. A bounded one gets an arrow only if it ends after the day
        ' following the last displayed entry.
        If m_dtSystemDateTime Is Nothing OrElse m_dtSystemDateTime.Value = Nothing Then
            '无法比较时间
            If clsTimeSegment.EndTime Is Nothing OrElse clsTimeSegment.EndTime.Value = Nothing Then
                '没有停止时间，还在执行时间
                clsTimeSegmentRender = New ArrowTimeSegmentRender
                Return clsTimeSegmentRender
            Else
                '没有时间条件的情况下，只处理停止时间为0的数据情况
                '指示期的最后一日的第二天的开始时间（以计算箭头位置）
                If clsTimeSegment.EndTime.Value > Me.ShowDateList(Me.ShowDateList.Count - 1).AddDays(1) Then
                    clsTimeSegmentRender = New ArrowTimeSegmentRender
                    Return clsTimeSegmentRender
                Else
                    clsTimeSegmentRender = New TimeSegmentRender
                    Return clsTimeSegmentRender
                End If
            End If
        End If
        ' With a current time, an open-ended segment is still running and ends in an arrow.
        If clsTimeSegment.EndTime Is Nothing OrElse clsTimeSegment.EndTime.Value = Nothing Then
            '没有停止时间，还在执行时间
            clsTimeSegmentRender = New ArrowTimeSegmentRender
            Return clsTimeSegmentRender
        End If
        ' A segment ending in the future gets an arrow only when its end lies beyond the displayed
        ' window. One that ends inside the window, or has already ended, is a plain bar. AddDays
        ' here is applied to the full last entry, time of day included.
        If clsTimeSegment.EndTime.Value > m_dtSystemDateTime.Value Then
            '指示期的最后一日的第二天的开始时间（以计算箭头位置）
            If clsTimeSegment.EndTime.Value > Me.ShowDateList(Me.ShowDateList.Count - 1).AddDays(1) Then
                clsTimeSegmentRender = New ArrowTimeSegmentRender
                Return clsTimeSegmentRender
            Else
                clsTimeSegmentRender = New TimeSegmentRender
                Return clsTimeSegmentRender
            End If
        Else
            clsTimeSegmentRender = New TimeSegmentRender
            Return clsTimeSegmentRender
        End If

    End Function

#End Region

#Region "时间结构辅助函数"

    ''' <summary>
    ''' 计算绝对坐标（时间点为Y轴包含日期，至分钟级）
    ''' </summary>
    ''' <param name="dtTime"></param>
    ''' <returns></returns>
    ''' <remarks>根据X坐标计算时间不需要这个函数</remarks>
    Private Function CalculateX(ByVal dtTime As Date) As Single
        ' Maps a time to an x coordinate by finding its day in ShowDateList and adding the minutes
        ' elapsed that day as a fraction of the day's width.
        Dim nX As Single = Me.ControlSettings.LeftRegionWidth
        For i As Integer = 0 To Me.ShowDateList.Count - 1
            If dtTime.Date = Me.ShowDateList(i).Date Then
                nX = Me.ControlSettings.LeftRegionWidth + (i * Me.DateUnitWidth)
                ' With LeftRegionWidth 100 and 100 pixels per day, 06:00 on the third entry maps
                ' to 100 + 2 × 100 + 360 × 100 / 1440 = 325. Seconds are ignored.
                Return nX + (dtTime.Hour * 60 + dtTime.Minute) * (Me.DateUnitWidth / (24 * 60))
            End If
        Next
        ' A time whose day is not in the list maps to the start of the axis, LeftRegionWidth.
        Return nX
    End Function

    ''' <summary>
    ''' Chooses the right end of a repeat-order bar from its end time, the current server time and
    ''' the window, with nStartX as the default.
    ''' </summary>
    Private Function GetTimeSegmentEndX(ByVal clsTimeSegment As TimeSegment, ByVal nStartX As Single) As Single
        Dim nEndX As Single = nStartX

        ' With no current time in the window, an open-ended segment runs to the right edge. A
        ' bounded one runs to its end time, or to the right edge when that time is at or after the
        ' midnight following the last entry.
        If Me.m_dtSystemDateTime Is Nothing OrElse Me.m_dtSystemDateTime.Value = Nothing Then
            '无法比较时间
            If clsTimeSegment.EndTime Is Nothing OrElse clsTimeSegment.EndTime.Value = Nothing Then
                nEndX = Me.LastDateXEndPosition
            Else
                '无时间条件情况下，判断停止时间是否显示期内，如果不是，取的停止时间为最后一点
                If clsTimeSegment.EndTime.Value >= Me.ShowDateList(ShowDateList.Count - 1).AddDays(1) Then
                    nEndX = Me.LastDateXEndPosition
                Else
                    nEndX = Me.CalculateX(clsTimeSegment.EndTime.Value)
                End If
            End If
        Else
            ' With a current time, an open-ended segment is drawn up to now, so it grows with each
            ' RefreshTimeLineInfo.
            If clsTimeSegment.EndTime Is Nothing OrElse clsTimeSegment.EndTime.Value = Nothing Then
                '没有停止时间，计算至当前时间
                nEndX = Me.CalculateX(Me.m_dtSystemDateTime.Value)
            Else
                ' A future end is drawn at its end time, or at the right edge when it lies past
                ' the window. A past end is drawn at its end time.
                If clsTimeSegment.EndTime.Value > Me.m_dtSystemDateTime.Value Then
                    '判断停止时间是否显示期内，如果不是，取的停止时间为最后一点
                    If clsTimeSegment.EndTime.Value >= Me.ShowDateList(ShowDateList.Count - 1).AddDays(1) Then
                        nEndX = Me.LastDateXEndPosition
                    Else
                        nEndX = Me.CalculateX(clsTimeSegment.EndTime.Value)
                    End If
                Else
                    '现有时间要求下，计算停止时间
                    nEndX = Me.CalculateX(clsTimeSegment.EndTime.Value)
                End If
            End If
        End If

        Return nEndX

    End Function


#End Region

#Region "Overrides"
    ''' <summary>
    ''' 清空内部的时间线信息，并重新初始化大小
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearTimeLineInfo()
        ' Resets the control to one row and shows a blank image in BackColor. It leaves
        ' m_clsListTimeLineRender untouched, so callers clear that themselves.
        Me.Height = Me.GetDefaultHeight()
        Dim bitmap As New Bitmap(Me.Width, Me.Height, Imaging.PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(bitmap)
        g.Clear(Me.BackColor)
        g.Dispose()
        ShowImage(bitmap)
    End Sub

    ''' <summary>
    ''' Shows the new bitmap and frees the one shown before.
    ''' </summary>
    Private Sub ShowImage(ByVal bitmap As Bitmap)
        ' The old image is read before the swap so it can be disposed once nothing shows it. From
        ' then on the control owns each bitmap it is given.
        Dim oldImage As Image = Me.Image
        Me.Image = bitmap
        If oldImage IsNot Nothing Then
            oldImage.Dispose()
        End If
    End Sub
#End Region

#Region "鼠标事件"
    
    ''' <summary>
    ''' Hit-tests every segment render of every row against the click point and raises the hit
    ''' render's TimeSegmentClick, which RaiseTimeSegmentClick forwards to the control's
    ''' subscribers.
    ''' </summary>
    Private Sub AssertMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick

        For Each clsTimeLRender As TimeLineRender In m_clsListTimeLineRender
            For Each clsTsRender As TimeSegmentRender In clsTimeLRender.TimeSegmentRenderList
                ' Intersect also updates the hover state and may raise the mouse-enter event as a
                ' side effect.
                If clsTsRender.Intersect(e.Location) = True Then
                    clsTsRender.RaiseTimeSegmentClick(clsTsRender, New TimeSegmentClickEventArgs(clsTsRender.TimeSegment.IndexList))
                    ' Exit For leaves only the inner loop, so within a row only the first hit
                    ' segment is reported and the remaining rows are still tested.
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Every render is tested on every move, not only the one under the pointer, because Intersect
    ''' is also what clears a render's hover flag and tooltip when the pointer leaves it.
    ''' </summary>
    Private Sub AssertMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        For Each clsTimeLRender As TimeLineRender In m_clsListTimeLineRender
            clsTimeLRender.Intersect(e.Location)
            For Each clsTsRender As TimeSegmentRender In clsTimeLRender.TimeSegmentRenderList
                clsTsRender.Intersect(e.Location)
            Next
        Next
    End Sub

#End Region

#Region "Region"
    ''' <summary>
    ''' 定义一个医嘱基本必须具有的一些功能行为和属性，这些都需要在实现类中独立实现。所有的个性化实现主要就体现在这里
    ''' </summary>
    ''' <remarks></remarks>
    Private Interface IOrderDraw

        ''' <summary>
        ''' These bounds are shared by both render kinds: Draw paints within them and Intersect
        ''' hit-tests against them.
        ''' </summary>
        Property Location() As PointF

        Property Width() As Single

        Property Height() As Single

        Property BackColor() As Color

        Property TextColor() As Color

        Property TextFont() As Font

        Property Text() As String

        ''' <summary>
        ''' Returns whether the point is inside, and tracks the pointer entering and leaving.
        ''' </summary>
        Function Intersect(ByVal ptMouse As PointF) As Boolean

        ''' <summary>
        ''' Paints onto the Graphics of the bitmap that RefreshTimeLine is building.
        ''' </summary>
        Sub Draw(ByVal g As Graphics)

    End Interface

    ''' <summary>
    ''' 表示一个具体的时间段的医嘱项的渲染对象
    ''' </summary>
    ''' <remarks></remarks>
    Private Class TimeSegmentRender
        Implements IOrderDraw

#Region "私有变量定义"
        Private m_ptLocation As PointF
        Private m_nWidth As Single
        Private m_nHeight As Single
        ''内边距，用于处理最终是在说明内容，则高度之间之间扣除y间距的处理
        Private m_ySpan As Single
        Private m_backColor As Color
        Private m_textColor As Color
        Private m_textFont As Font
        Private m_strText As String
        ''' <summary>
        ''' Remembers whether the pointer was inside at the last test, so the mouse-enter event
        ''' fires once per entry rather than on every move.
        ''' </summary>
        Private m_bIsMouseEnter As Boolean = False
        ''' <summary>
        ''' Each render owns its own ToolTip, which is cleared with RemoveAll when the pointer
        ''' leaves.
        ''' </summary>
        Private m_toolTip As New ToolTip
        Private m_strToolTipText As String
        Private m_ctlToolTipControl As Control
        ''' <summary>
        ''' Marker drawn next to temporary-order bars in place of their value.
        ''' </summary>
        Private m_strTemp As String = "(临)"
#End Region

#Region "属性定义"

        Property BackColor() As Color Implements IOrderDraw.BackColor
            Get
                Return m_backColor
            End Get
            Set(ByVal Value As Color)
                m_backColor = Value
            End Set
        End Property
        Property Height() As Single Implements IOrderDraw.Height
            Get
                Return m_nHeight
            End Get
            Set(ByVal Value As Single)
                m_nHeight = Value
            End Set
        End Property
        Property Width() As Single Implements IOrderDraw.Width
            Get
                Return m_nWidth
            End Get
            Set(ByVal Value As Single)
                m_nWidth = Value
            End Set
        End Property
        ''' <summary>
        ''' 内边距，用于处理最终是在说明内容，则高度之间之间扣除y间距的处理
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property YSpan() As Single
            Get
                Return m_ySpan
            End Get
            Set(ByVal value As Single)
                m_ySpan = value
            End Set
        End Property
        Property TextColor() As Color Implements IOrderDraw.TextColor
            Get
                Return m_textColor
            End Get
            Set(ByVal Value As Color)
                m_textColor = Value
            End Set
        End Property
        Property TextFont() As Font Implements IOrderDraw.TextFont
            Get
                Return m_textFont
            End Get
            Set(ByVal Value As Font)
                m_textFont = Value
            End Set
        End Property
        ''' <summary>
        ''' 获取当前数据项的文字说明
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Text() As String Implements IOrderDraw.Text
            Get
                Return m_strText
            End Get
            Set(ByVal Value As String)
                m_strText = Value
            End Set
        End Property
        Property Location() As PointF Implements IOrderDraw.Location
            Get
                Return m_ptLocation
            End Get
            Set(ByVal Value As PointF)
                m_ptLocation = Value
            End Set
        End Property

        ''' <summary>
        ''' 鼠标点击当前时间段医嘱项时激发
        ''' </summary>
        ''' <remarks></remarks>
        Public Event TimeSegmentClick As TimeSegmentClickEventHandler

        ''' <summary>
        ''' 鼠标停留在当前时间段医嘱项上时激发
        ''' </summary>
        ''' <remarks></remarks>
        Public Event TimeSegmentMouseEnter As TimeSegmentMouseEnterEventHandler

        ''' <summary>
        ''' Draw and AssertMouseClick read this without a check, so it must be set before the render
        ''' is drawn or clicked.
        ''' </summary>
        Private m_clsTimeSegment As TimeSegment
        ''' <summary>
        ''' 设置或获取当前的时间段数据对象
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property TimeSegment() As TimeSegment
            Get
                Return m_clsTimeSegment
            End Get
            Set(ByVal value As TimeSegment)
                m_clsTimeSegment = value
            End Set
        End Property

        ''' <summary>
        ''' 设置或获取ToolTip显示的文字
        ''' </summary>
        ''' <remarks></remarks>
        Property ToolTipText() As String
            Get
                Return m_strToolTipText
            End Get
            Set(ByVal value As String)
                m_strToolTipText = value
            End Set
        End Property
        ''' <summary>
        ''' 设置或获取在哪个控件上使用提示
        ''' </summary>
        ''' <remarks></remarks>
        Property ToolTipControl() As Control
            Get
                Return m_ctlToolTipControl
            End Get
            Set(ByVal value As Control)
                m_ctlToolTipControl = value
            End Set
        End Property
#End Region

#Region "函数"
        Sub New()
        End Sub

        ''' <summary>
        ''' 具体绘制每一个时间段数据的函数
        ''' </summary>
        ''' <param name="g"></param>
        ''' <remarks></remarks>
        Public Overridable Sub Draw(ByVal g As System.Drawing.Graphics) Implements IOrderDraw.Draw
            ''绘制这个Segment的区域
            g.FillRectangle(New SolidBrush(Me.BackColor), Me.Location.X, Me.Location.Y, Me.Width, Me.Height)
            ' Temporary bars carry the marker just right of the bar, drawn in the bar's own colour
            ' and 2 pixels above its top.
            If Me.TimeSegment.IsRepeatOrder = False Then
                g.DrawString(m_strTemp, Me.TextFont, New SolidBrush(Me.BackColor), Me.Location.X + Me.Width + 1, Me.Location.Y - 2)
            Else
                ' Repeat bars print their value at the bar's left edge, raised by two thirds of
                ' YSpan into the empty band above the bar.
                g.DrawString(Me.Text, Me.TextFont, New SolidBrush(Me.TextColor), New Point(CInt(Me.Location.X + 1), CInt(Me.Location.Y - Me.YSpan * 2 / 3)))
            End If
        End Sub

        Public Function Intersect(ByVal ptMouse As System.Drawing.PointF) As Boolean Implements IOrderDraw.Intersect
            ' The hit area is the bar rectangle only; the temporary marker and the lifted text lie
            ' outside it.
            Dim bIsMouseEnter As Boolean = (New RectangleF(Me.Location.X, Me.Location.Y, Me.Width, Me.Height)).Contains(ptMouse)
            If bIsMouseEnter Then
                If Me.m_bIsMouseEnter = False Then
                    Me.m_bIsMouseEnter = True
                    Me.RaiseTimeSengmentMouseEnter(Me, New TimeSegmentMouseEnterEventArgs(Me.m_toolTip, Me.ToolTipText, Me.ToolTipControl))
                End If
            Else
                ' Leaving clears the flag and this render's tooltip text, so the next entry raises
                ' the event again.
                Me.m_bIsMouseEnter = False
                Me.m_toolTip.RemoveAll()
            End If
            Return bIsMouseEnter
        End Function

        ''' <summary>
        ''' Declared Friend so the owning control can raise the click from its own MouseClick
        ''' handler.
        ''' </summary>
        Friend Sub RaiseTimeSegmentClick(ByVal sender As Object, ByVal e As TimeSegmentClickEventArgs)
            RaiseEvent TimeSegmentClick(sender, e)
        End Sub

        ''' <summary>
        ''' 触发鼠标停留在当前时间段之上事件TimeSegmentMouseEnter
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Friend Sub RaiseTimeSengmentMouseEnter(ByVal sender As Object, ByVal e As TimeSegmentMouseEnterEventArgs)
            RaiseEvent TimeSegmentMouseEnter(sender, e)
        End Sub
#End Region

    End Class
    ''' <summary>
    ''' 表示以一个箭头的方式表示一个时间段
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ArrowTimeSegmentRender
        Inherits TimeSegmentRender
        ''定义一个默认的箭头宽度
        Dim nArrowWidth As Integer = 20

        Sub New()
        End Sub

        ''' <summary>
        ''' 具体绘制每一个时间段数据的函数
        ''' </summary>
        ''' <param name="g"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            ''绘制这个Segment的区域
            If (nArrowWidth > Me.Width) Then
                ' The arrow never exceeds the bar, so a 12-pixel bar gets a 12-pixel arrow and no
                ' body. The narrower value is stored back in the field and stays for later draws.
                nArrowWidth = CInt(Me.Width)
            End If
            ' The body stops nArrowWidth before the end and the arrowhead fills the rest, so a
            ' 150-pixel bar has a 130-pixel body.
            g.FillRectangle(New SolidBrush(Me.BackColor), Me.Location.X, Me.Location.Y, Me.Width - nArrowWidth, Me.Height)
            Dim gp As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Alternate)
            ' The triangle reaches 3 pixels above and below the bar and points to the vertical
            ' middle of its right end.
            gp.AddLine(Me.Location.X + Me.Width - nArrowWidth, Me.Location.Y - 3, Me.Location.X + Me.Width, Me.Location.Y + Me.Height / 2)  '插入箭头
            gp.AddLine(Me.Location.X + Me.Width, Me.Location.Y + Me.Height / 2, Me.Location.X + Me.Width - nArrowWidth, Me.Location.Y + Me.Height + 3) '插入箭头
            gp.AddLine(Me.Location.X + Me.Width - nArrowWidth, Me.Location.Y + Me.Height + 3, Me.Location.X + Me.Width - nArrowWidth, Me.Location.Y - 3) '插入箭头
            ''画出箭头区域
            g.FillPath(New SolidBrush(Me.BackColor), gp)

            ''写出文字
            g.DrawString(Me.Text, Me.TextFont, New SolidBrush(Me.TextColor), Me.Location)

        End Sub
    End Class

    ''' <summary>
    ''' 表示一个时间线对象的绘制，包含时间线名称及所包含的每一个时间段数据的位置和绘制
    ''' </summary>
    ''' <remarks></remarks>
    Private Class TimeLineRender
        Implements IOrderDraw

#Region "私有变量定义"
        Private m_ptLocation As PointF
        Private m_nWidth As Single
        Private m_nHeight As Single
        Private m_textColor As Color
        Private m_textFont As Font
        Private m_backColor As Color
        Private m_strText As String
        Private m_leftRegionWidth As Single
        Private m_bIsMouseEnter As Boolean = False
        ''' <summary>
        ''' Like TimeSegmentRender, each line owns its ToolTip, used here for the name column.
        ''' </summary>
        Private m_toolTip As New ToolTip
        Private m_strToolTipText As String
        Private m_ctlToolTipControl As Control


        ''' <summary>
        ''' Holds the name as last drawn, possibly shortened by GetDisplayText.
        ''' </summary>
        Private m_strDisplayText As String
        ''' <summary>
        ''' Filled by InitializeTimeSegment, drawn in order by Draw, and hit-tested by the control's
        ''' mouse handlers.
        ''' </summary>
        Private m_clsListTimeSegmentRender As New List(Of TimeSegmentRender)
#End Region

#Region "属性定义"
        ''' <summary>
        ''' 获取或设置当前Time Line的背景色
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property BackColor() As Color Implements IOrderDraw.BackColor
            Get
                Return m_backColor
            End Get
            Set(ByVal Value As Color)
                m_backColor = Value
            End Set
        End Property
        Property TextColor() As Color Implements IOrderDraw.TextColor
            Get
                Return m_textColor
            End Get
            Set(ByVal Value As Color)
                m_textColor = Value
            End Set
        End Property
        Property TextFont() As Font Implements IOrderDraw.TextFont
            Get
                Return m_textFont
            End Get
            Set(ByVal Value As Font)
                m_textFont = Value
            End Set
        End Property
        Property Text() As String Implements IOrderDraw.Text
            Get
                Return m_strText
            End Get
            Set(ByVal Value As String)
                m_strText = Value
            End Set
        End Property
        Property Height() As Single Implements IOrderDraw.Height
            Get
                Return m_nHeight
            End Get
            Set(ByVal Value As Single)
                m_nHeight = Value
            End Set
        End Property
        Property Width() As Single Implements IOrderDraw.Width
            Get
                Return m_nWidth
            End Get
            Set(ByVal Value As Single)
                m_nWidth = Value
            End Set
        End Property
        Property Location() As PointF Implements IOrderDraw.Location
            Get
                Return m_ptLocation
            End Get
            Set(ByVal Value As PointF)
                m_ptLocation = Value
            End Set
        End Property
        ''' <summary>
        ''' 鼠标停留在当前时间段医嘱项上时激发
        ''' </summary>
        ''' <remarks></remarks>
        Public Event TimeSegmentMouseEnter As TimeSegmentMouseEnterEventHandler
        ''' <summary>
        ''' 设置或获取ToolTip显示的文字
        ''' </summary>
        ''' <remarks></remarks>
        Property ToolTipText() As String
            Get
                Return m_strToolTipText
            End Get
            Set(ByVal value As String)
                m_strToolTipText = value
            End Set
        End Property
        ''' <summary>
        ''' 设置或获取在哪个控件上使用提示
        ''' </summary>
        ''' <remarks></remarks>
        Property ToolTipControl() As Control
            Get
                Return m_ctlToolTipControl
            End Get
            Set(ByVal value As Control)
                m_ctlToolTipControl = value
            End Set
        End Property
        ''' <summary>
        ''' 设置或获取当期的左侧显示的区域的宽度
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property LeftRegionWidth() As Single
            Get
                Return m_leftRegionWidth
            End Get
            Set(ByVal value As Single)
                m_leftRegionWidth = value
            End Set
        End Property
        ''' <summary>
        ''' 获取翘边线的颜色
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property SplitterColor() As Color
            Get
                Return m_splitterColor
            End Get
            Set(ByVal value As Color)
                m_splitterColor = value
            End Set
        End Property

        ''' <summary>
        ''' 获取当前显示的所有Segment
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property TimeSegmentRenderList() As List(Of TimeSegmentRender)
            Get
                Return m_clsListTimeSegmentRender
            End Get
            Set(ByVal value As List(Of TimeSegmentRender))
                m_clsListTimeSegmentRender = value
            End Set
        End Property

        Private m_strUnit As String = String.Empty
        ''' <summary>
        ''' The splitter is gray unless SplitterColor is set.
        ''' </summary>
        Private m_splitterColor As Color = Color.Gray
#End Region

#Region "私有函数"
        ''' <summary>
        ''' Shortens the name to fit the left column. A throwaway 1000 × 100 bitmap supplies a
        ''' Graphics for MeasureString, since Draw's Graphics is not passed in.
        ''' </summary>
        Private Function GetDisplayText() As String
            Dim strDisplayText As String = Nothing
            Dim size As New SizeF
            Dim availableSize As New SizeF(2000, 2000)
            Using bitmap As New Bitmap(1000, 100), g As Graphics = Graphics.FromImage(bitmap)
            strDisplayText = Me.Text
            size = g.MeasureString(strDisplayText, Me.TextFont, availableSize)
            ' Shortening starts only when the text is wider than the column minus 2 pixels, but
            ' then continues until it fits within the column minus 18, leaving room for the
            ' appended ellipsis. With a 100-pixel column, a 120-pixel name is cut until it
            ' measures 82 or less.
            If (size.Width > Me.LeftRegionWidth - 2) Then
                ' Two characters are removed per step, and the loop stops once two or fewer
                ' remain, however narrow the column.
                While (size.Width > Me.LeftRegionWidth - 18) AndAlso (strDisplayText.Length > 2)
                    strDisplayText = strDisplayText.Substring(0, strDisplayText.Length - 2)
                    size = g.MeasureString(strDisplayText, Me.TextFont, availableSize)
                End While
                Return strDisplayText + "..."
            End If
            Return strDisplayText
            End Using

        End Function

        ''' <summary>
        ''' 根据对齐方式计算文字的绘制起点
        ''' </summary>
        ''' <param name="border"></param>
        ''' <param name="g"></param>
        ''' <param name="text"></param>
        ''' <param name="font"></param>
        ''' <param name="alignment"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetTextPosition(ByVal border As Rectangle, ByVal g As Graphics, ByVal text As String, ByVal font As Font, _
                                               ByVal alignment As ContentAlignment) As System.Drawing.Point
            Dim x As Integer = 0
            Dim y As Integer = 0
            Dim displaySize As New SizeF
            Dim availableSize As New SizeF(2000, 2000)
            ' The 2000 × 2000 availableSize lets MeasureString report the text's natural size
            ' without wrapping it to a small box.
            displaySize = g.MeasureString(text, font, availableSize)
            Select Case alignment
                Case ContentAlignment.MiddleCenter '居中
                    ' Text larger than the border is pinned to the border's left or top edge
                    ' instead of being centred outside it. A 60-pixel text in a 100-pixel border
                    ' starts 20 pixels in.
                    If displaySize.Width >= border.Width Then
                        x = border.X
                    Else
                        x = border.X + (border.Width - displaySize.Width) / 2
                    End If

                    If displaySize.Height >= border.Height Then
                        y = border.Y
                    Else
                        y = border.Y + (border.Height - displaySize.Height) / 2
                    End If
                    Return New System.Drawing.Point(x, y)
                ' Right alignment puts the text's right edge on the border's right edge, with the
                ' same vertical centring as above.
                Case ContentAlignment.MiddleRight ' 右对齐
                    If border.Width < displaySize.Width Then
                        x = border.X
                    Else
                        x = border.X + border.Width - displaySize.Width
                    End If
                    If displaySize.Height >= border.Height Then
                        y = border.Y
                    Else
                        y = border.Y + (border.Height - displaySize.Height) / 2
                    End If
                    Return New System.Drawing.Point(x, y)
                ' Every other alignment is treated as MiddleCenter.
                Case Else
                    If displaySize.Width >= border.Width Then
                        x = border.X
                    Else
                        x = border.X + (border.Width - displaySize.Width) / 2
                    End If
                    If displaySize.Height >= border.Height Then
                        y = border.Y
                    Else
                        y = border.Y + (border.Height - displaySize.Height) / 2
                    End If
                    Return New System.Drawing.Point(x, y)

            End Select
        End Function
#End Region

#Region "Event Handler"
        ''' <summary>
        ''' Called by Intersect; the control handles the event with ShowHint.
        ''' </summary>
        Friend Sub RaiseTimeSengmentMouseEnter(ByVal sender As Object, ByVal e As TimeSegmentMouseEnterEventArgs)
            RaiseEvent TimeSegmentMouseEnter(sender, e)
        End Sub
#End Region

#Region "Function"
        Public Sub Draw(ByVal g As System.Drawing.Graphics) Implements IOrderDraw.Draw
            ' The display text is recomputed on every draw, so it follows changes to the font or
            ' the column width.
            Me.m_strDisplayText = Me.GetDisplayText()
            ' The tooltip text is emptied when the name was not shortened, so hovering over a name
            ' that fits shows nothing. Nothing on this render sets it back.
            If Me.m_strDisplayText = Me.Text Then
                Me.m_strToolTipText = String.Empty
            End If

            ''写出左侧医嘱的名称
            Dim point As System.Drawing.Point = TimeLineRender.GetTextPosition(New Rectangle(CInt(Me.Location.X), CInt(Me.Location.Y), CInt(Me.LeftRegionWidth), CInt(Me.Height)), g, Me.m_strDisplayText, Me.TextFont, ContentAlignment.MiddleCenter)
            Using brushText As New SolidBrush(Me.TextColor)
                g.DrawString(Me.m_strDisplayText, Me.TextFont, brushText, CSng(point.X), CSng(point.Y))
            End Using
            ''写出每一个Sgment的内容
            For Each clsTsRender As TimeSegmentRender In Me.TimeSegmentRenderList
                ' Bars are drawn before the splitter, so the splitter stays visible over any bar
                ' that starts at the column edge.
                clsTsRender.Draw(g)
            Next
            ' A one-pixel line at x = LeftRegionWidth separates the name column from the date axis
            ' over the full row height.
            Using penSplitter As New Pen(Me.SplitterColor, 1)
                g.DrawLine(penSplitter, New PointF(Me.Location.X + Me.LeftRegionWidth, Me.Location.Y), New PointF(Me.Location.X + Me.LeftRegionWidth, Me.Location.Y + Me.Height))
            End Using
        End Sub

        Public Function Intersect(ByVal ptMouse As System.Drawing.PointF) As Boolean Implements IOrderDraw.Intersect
            ' Only the name column counts as the line's hit area; the bars are tested separately
            ' through TimeSegmentRenderList.
            Dim bIsMouseEnter As Boolean = (New RectangleF(Me.Location.X, Me.Location.Y, Me.LeftRegionWidth, Me.Height)).Contains(ptMouse)
            If bIsMouseEnter Then
                If Me.m_bIsMouseEnter = False Then
                    Me.m_bIsMouseEnter = True
                    Me.RaiseTimeSengmentMouseEnter(Me, New TimeSegmentMouseEnterEventArgs(Me.m_toolTip, Me.ToolTipText, Me.ToolTipControl))
                End If
            Else
                Me.m_bIsMouseEnter = False
                Me.m_toolTip.RemoveAll()
            End If
            Return bIsMouseEnter
        End Function
#End Region

    End Class
#End Region

End Class
End Namespace

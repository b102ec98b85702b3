' Paints a trend chart on a picture box and shows the values under the mouse in a tooltip. The
' paint handler first draws a silver grid of TransverseGridNumber columns and LengthwaysGridNumber
' rows, with one horizontal line in a separate color. It then plots each item in ItemList as
' markers joined by lines. Each element's pixel position is computed from its time and its item's
' limits and stored in ElePoint. The mouse-move handler hit-tests against those stored ElePoint
' values, so tooltips follow the most recent paint.
Namespace CommonLib
Public Class TrendChart
    ''' <summary>
    ''' Color used only for the horizontal grid line at row 5.
    ''' </summary>
    Dim m_colorMiddleLine As Color = Color.FromArgb(40, 140, 40)

    ''' <summary>
    ''' These are the default column and row counts. Both must be nonzero, because the paint handler
    ''' divides the control size by them and CInt throws on the infinite result.
    ''' </summary>
    Dim m_nTransverseGridNumber As Integer = 42
    Dim m_nLengthwaysGridNumber As Integer = 8

    Public Property TransverseGridNumber() As Integer
        Get
            Return m_nTransverseGridNumber
        End Get
        Set(ByVal value As Integer)
            m_nTransverseGridNumber = value
        End Set
    End Property

    Public Property LengthwaysGridNumber() As Integer
        Get
            Return m_nLengthwaysGridNumber
        End Get
        Set(ByVal value As Integer)
            m_nLengthwaysGridNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Each list is reachable both through this public field and through its property; a property
    ''' setter replaces the list object rather than copying items into it.
    ''' </summary>
    Public m_PulseArray As New List(Of Double)
    Public m_PulseTimeArray As New List(Of Double)
    Public m_TemperatureArray As New List(Of Double)
    Public m_TemperatureTimeArray As New List(Of Double)
    Public m_TemperatureTypeArray As New List(Of Double)
    Public m_BreathArray As New List(Of Double)
    Public m_BreathTimeArray As New List(Of Double)
    Public m_BPHArray As New List(Of Double)
    Public m_BPHTimeArray As New List(Of Double)
    Public m_BPLArray As New List(Of Double)
    Public m_BPLTimeArray As New List(Of Double)


    Public Property PulseArray() As List(Of Double)
        Get
            Return m_PulseArray
        End Get
        Set(ByVal value As List(Of Double))
            m_PulseArray = value
        End Set
    End Property

    Public Property PulseTimeArray() As List(Of Double)
        Get
            Return m_PulseTimeArray
        End Get
        Set(ByVal value As List(Of Double))
            m_PulseTimeArray = value
        End Set
    End Property

    Public Property TemperatureArray() As List(Of Double)
        Get
            Return m_TemperatureArray
        End Get
        Set(ByVal value As List(Of Double))
            m_TemperatureArray = value
        End Set
    End Property

    Public Property TemperatureTimeArray() As List(Of Double)
        Get
            Return m_TemperatureTimeArray
        End Get
        Set(ByVal value As List(Of Double))
            m_TemperatureTimeArray = value
        End Set
    End Property

    Public Property TemperatureTypeArray() As List(Of Double)
        Get
            Return m_TemperatureTypeArray
        End Get
        Set(ByVal value As List(Of Double))
            m_TemperatureTypeArray = value
        End Set
    End Property

    Public Property BreathArray() As List(Of Double)
        Get
            Return m_BreathArray
        End Get
        Set(ByVal value As List(Of Double))
            m_BreathArray = value
        End Set
    End Property

    Public Property BreathTimeArray() As List(Of Double)
        Get
            Return m_BreathTimeArray
        End Get
        Set(ByVal value As List(Of Double))
            m_BreathTimeArray = value
        End Set
    End Property

    Public Property BPHArray() As List(Of Double)
        Get
            Return m_BPHArray
        End Get
        Set(ByVal value As List(Of Double))
            m_BPHArray = value
        End Set
    End Property

    Public Property BPHTimeArray() As List(Of Double)
        Get
            Return m_BPHTimeArray
        End Get
        Set(ByVal value As List(Of Double))
            m_BPHTimeArray = value
        End Set
    End Property

    Public Property BPLArray() As List(Of Double)
        Get
            Return m_BPLArray
        End Get
        Set(ByVal value As List(Of Double))
            m_BPLArray = value
        End Set
    End Property

    Public Property BPLTimeArray() As List(Of Double)
        Get
            Return m_BPLTimeArray
        End Get
        Set(ByVal value As List(Of Double))
            m_BPLTimeArray = value
        End Set
    End Property

    ''' <summary>
    ''' Items plotted by the paint handler, each holding its own element list and value limits.
    ''' </summary>
    Private m_ItemList As New GlobalType.TrendChartItemList
    Public Property ItemList() As GlobalType.TrendChartItemList
        Get
            Return m_ItemList
        End Get
        Set(ByVal value As GlobalType.TrendChartItemList)
            m_ItemList = value
        End Set
    End Property

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim nWidth As Integer = PictureBox1.Size.Width
        Dim nHeight As Integer = PictureBox1.Size.Height
        ' Cell sizes come from the user control's size, not the picture box's, and CInt rounds
        ' them. For example, a width of 840 over 42 columns gives 20, and a height of 400 over 8
        ' rows gives 50.
        Dim iSpaceWidth As Integer = CInt(Me.Width / m_nTransverseGridNumber)
        Dim iSpaceheight As Integer = CInt(Me.Height / m_nLengthwaysGridNumber)

        Dim g As Graphics = e.Graphics


        ' Draws lines for rows 1 to N only, so no line is drawn at the top edge.
        For i As Integer = 1 To m_nLengthwaysGridNumber
            If i = 5 Then
                Dim penMiddleLine As New Pen(m_colorMiddleLine)
                g.DrawLine(penMiddleLine, 0, iSpaceheight * i, nWidth, iSpaceheight * i)
                penMiddleLine.Dispose()
            Else
                g.DrawLine(Pens.Silver, 0, iSpaceheight * i, nWidth, iSpaceheight * i)
            End If
        Next

        For i As Integer = 1 To m_nTransverseGridNumber
            g.DrawLine(Pens.Silver, iSpaceWidth * i, 0, iSpaceWidth * i, nHeight)
        Next

        'Draw TrendChart
        Dim arrPointPulse(PulseArray.Count - 1) As Point
        Dim arrPointTemperature(TemperatureArray.Count - 1) As Point
        Dim arrPointBreath(BreathArray.Count - 1) As Point
        Dim arrPointBPH(BPHArray.Count - 1) As Point
        Dim arrPointBPL(BPLArray.Count - 1) As Point

        For Each item As GlobalType.TrendChartItem In ItemList
            For i As Integer = 0 To item.TrendChartElementList.Count - 1
                Dim element As GlobalType.TrendChartElement = item.TrendChartElementList(i)
                Dim pt As New Point(0, 0)
                pt.X = element.EleTime * iSpaceWidth
                ' The item's value range is mapped onto five rows starting two rows down, with
                ' higher values placed higher. For example, with limits 35 and 40, a value of 37.5
                ' and a row height of 50: (40-37.5)/(40-35)*5*50 + 2*50 = 225. UpLimit equal to
                ' LowLimit divides by zero.
                pt.Y = (item.UpLimit - element.EleData) / (item.UpLimit - item.LowLimit) * 5 * iSpaceheight + 2 * iSpaceheight
                ' The stored point is what the next element's connecting line and the mouse-move
                ' hit test read back.
                element.ElePoint = pt
                ' Elements with a temperature type get a shape chosen by that type. All other
                ' elements get a 4-pixel ring that is then filled.
                If element.EleTemperatureType IsNot Nothing Then
                    Me.DrawTemperatureGraph(g, element.ElePoint.X, element.ElePoint.Y, element.PointColor, element.DrawWidth, CDbl(element.EleTemperatureType))
                Else
                    Using penPoint As New Pen(element.PointColor, element.DrawWidth)
                        g.DrawEllipse(penPoint, element.ElePoint.X - 2, element.ElePoint.Y - 2, 4, 4)
                    End Using
                    Using brushPoint As New SolidBrush(element.PointColor)
                        g.FillEllipse(brushPoint, element.ElePoint.X - 2, element.ElePoint.Y - 2, 4, 4)
                    End Using
                End If
                ' Each element after the first is joined to the previous element's stored point,
                ' but only when it has a line color.
                If i > 0 Then
                    If element.LineColor IsNot Nothing Then
                        ' Any exception from creating the pen or drawing the segment is swallowed,
                        ' so painting continues with the remaining elements.
                        Try
                            Using penLine As New Pen(element.LineColor, element.DrawWidth)
                                g.DrawLine(penLine, item.TrendChartElementList(i - 1).ElePoint, element.ElePoint)
                            End Using
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next
        Next
    End Sub

    Private Sub DrawPoint(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal color As Color)
        Dim sb As New SolidBrush(color)
        g.FillEllipse(sb, x - 2, y - 2, 4, 4)
        sb.Dispose()
    End Sub

    Private Sub DrawCircle(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal color As Color, _
                 ByVal penwidth As Integer)
        Dim p As New Pen(color, penwidth)
        g.DrawEllipse(p, x - 2, y - 2, 4, 4)
        p.Dispose()
    End Sub

    Private Sub DrawFlower(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal color As Color, _
                 ByVal penwidth As Integer)
        Dim p As New Pen(color, penwidth)
        g.DrawLine(p, x - 2, y - 2, x + 2, y + 2)
        g.DrawLine(p, x + 2, y - 2, x - 2, y + 2)
        p.Dispose()
    End Sub

    ''' <summary>
    ''' Type 0 draws a filled dot, 1 draws an X from two diagonals and 2 draws a ring outline. Any
    ''' other value draws nothing at that point.
    ''' </summary>
    Private Sub DrawTemperatureGraph(ByVal g As Graphics, ByVal x As Single, ByVal y As Single, ByVal color As Color, ByVal penwidth As Integer, ByVal dTemperatureType As Double)
        If dTemperatureType = 0 Then
            Me.DrawPoint(g, x, y, color)
        ElseIf dTemperatureType = 1 Then
            Me.DrawFlower(g, x, y, color, penwidth)
        ElseIf dTemperatureType = 2 Then
            Me.DrawCircle(g, x, y, color, penwidth)
        End If

    End Sub

    ''' <summary>
    ''' A single tooltip instance is reused across mouse moves.
    ''' </summary>
    Dim tlpData As New ToolTip

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim sData As String = String.Empty

        For Each item As GlobalType.TrendChartItem In ItemList
            Dim ele As GlobalType.TrendChartElement
            For i As Integer = 0 To item.TrendChartElementList.Count - 1
                ele = item.TrendChartElementList(i)
                ' A point is hit when the cursor lies in the inclusive 5-by-5 pixel box centred on
                ' it. Overlapping points from several items all contribute a line.
                If e.X >= ele.ElePoint.X - 2 AndAlso e.X <= ele.ElePoint.X + 2 AndAlso e.Y >= ele.ElePoint.Y - 2 AndAlso e.Y <= ele.ElePoint.Y + 2 Then
                    ' Each hit adds the item type and value followed by a line feed and a carriage
                    ' return.
                    sData += String.Format("{0}：{1}{2}", item.ItemType, ele.EleData, vbLf & vbCr)
                End If
            Next
        Next

        'Tooltip
        If Not String.IsNullOrEmpty(sData) Then
            ' Removes the final line feed and carriage return pair, so the tooltip does not end
            ' with an empty line.
            sData = sData.TrimEnd(vbCr).TrimEnd(vbLf)
            tlpData.Show(sData, Me, e.Location)
        Else
            ' When the cursor is over no point, the tooltip is cleared instead of left showing old
            ' values.
            tlpData.RemoveAll()
        End If

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DoubleBuffered = True

    End Sub
End Class
End Namespace

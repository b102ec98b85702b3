' Draws dated values as a line over a labelled vertical scale, with dashed orange lines for
' optional lower and upper limits and red dots that show a hint on hover. Callers pass records in
' through SetTrendData, and the PictureBox paint handler recomputes everything else. That handler
' calls ChangeListToPoints, rebuilds m_lstVerticalScale, and then maps values to pixels with
' GetYAxisAccordingToScale. The red points made while painting are kept in m_lstRedPoint, so mouse
' moves over the picture box are tested against the layout of the last paint. A Y of -100 is the
' shared marker for anything off the scale.
Imports System.Drawing.Drawing2D
Imports System.Drawing

Namespace CommonLib
Public Class LabResultTrendChart

    ''' <summary>
    ''' One scale row: its value and the top of its label, which sits 6 px above the grid line the
    ''' row draws.
    ''' </summary>
    Private Structure VerticalScale
        Public dRecord As Double
        Public ptPosition As Point
    End Structure

    ''' <summary>
    ''' One record to plot: its date, and its value in dReord, which sets the point's height.
    ''' </summary>
    Public Class TrendData
        Public dtRecordDate As Date
        Public dReord As Double

    End Class

    ''' <summary>
    ''' A red dot for one plotted record that also tracks hover. Intersect is fed every mouse move.
    ''' It raises PointMouseEnter only on the move that enters the hit area, and it clears its own
    ''' ToolTip on each move outside that area.
    ''' </summary>
    Private Class RedPoint

        Private m_ptLocation As PointF
        Private m_nWidth As Single
        Private m_nHeight As Single
        ''' <summary>
        ''' Margin added on every side of the dot for hit tests. With diameter 8 and offset 4, the
        ''' hover area is 16 by 16.
        ''' </summary>
        Private m_nRegionOffset As Single
        ''' <summary>
        ''' True while the pointer is inside the hit area, so the event fires once per entry rather
        ''' than on every move.
        ''' </summary>
        Private m_bIsMouseEnter As Boolean = False
        ''' <summary>
        ''' Each point owns its ToolTip; it is what the event hands to the handler and what
        ''' RemoveAll clears.
        ''' </summary>
        Private m_toolTip As New ToolTip
        Private m_strToolTipText As String
        Private m_ctlToolTipControl As System.Windows.Forms.Control


        Public Event PointMouseEnter As PointMouseEnterEventHandler

        Public Sub Draw(ByVal g As Graphics)
            ' Outline and fill use the same box, so Location is the top-left corner of the dot,
            ' not its centre.
            g.DrawEllipse(Pens.Red, Location.X, Location.Y, Width, Height)
            g.FillEllipse(Brushes.Red, Location.X, Location.Y, Width, Height)
        End Sub

        Public Function Intersect(ByVal ptMouse As PointF) As Boolean
            Dim rf As New RectangleF(Location.X - RegionOffset, Location.Y - RegionOffset, Width + 2 * RegionOffset, Height + 2 * RegionOffset)
            Dim bIntersect As Boolean = rf.Contains(ptMouse)
            If bIntersect Then
                If False = m_bIsMouseEnter Then
                    m_bIsMouseEnter = True
                    RaiseTimeSengmentMouseEnter(Me, New PointMouseEnterEventArgs(m_toolTip, ToolTipText, ToolTipControl))
                End If
            Else
                m_bIsMouseEnter = False
                ' Leaving clears any hint this point set, so the next entry can set it again.
                m_toolTip.RemoveAll()
            End If
            Return bIntersect
        End Function

        Public Property Height() As Single
            Get
                Return m_nHeight
            End Get
            Set(ByVal value As Single)
                m_nHeight = value
            End Set
        End Property

        Public Property Width() As Single
            Get
                Return m_nWidth
            End Get
            Set(ByVal value As Single)
                m_nWidth = value
            End Set
        End Property

        Public Property Location() As PointF
            Get
                Return m_ptLocation
            End Get
            Set(ByVal value As PointF)
                m_ptLocation = value
            End Set
        End Property


        Public Property ToolTipText() As String
            Get
                Return m_strToolTipText
            End Get
            Set(ByVal value As String)
                m_strToolTipText = value
            End Set
        End Property

        Public Property ToolTipControl() As System.Windows.Forms.Control
            Get
                Return m_ctlToolTipControl
            End Get
            Set(ByVal value As System.Windows.Forms.Control)
                m_ctlToolTipControl = value
            End Set
        End Property

        Public Property RegionOffset() As Single
            Get
                Return m_nRegionOffset
            End Get
            Set(ByVal value As Single)
                m_nRegionOffset = value
            End Set
        End Property

        Friend Sub RaiseTimeSengmentMouseEnter(ByVal sender As Object, ByVal e As PointMouseEnterEventArgs)
            RaiseEvent PointMouseEnter(sender, e)
        End Sub


    End Class

#Region "Business Code"
    ''' <summary>
    ''' Re-raised from the picture box's double-click, with the chart as sender.
    ''' </summary>
    Public Event CtrlDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Span between the highest and lowest record, set by ChangeListToPoints only when there are
    ''' two or more records; 0 when all are equal.
    ''' </summary>
    Private m_dDistance As Double
    Private m_dMaxRecord As Double
    Private m_dMinRecord As Double
    Private m_dLowerLimit As Double?
    Private m_dUpperLimit As Double?
    ''' <summary>
    ''' Pixel rows of the limit lines for the current paint; -100 means the line is not drawn.
    ''' </summary>
    Private m_nLowerLimitY As Integer
    Private m_nUpperLimitY As Integer
    ''' <summary>
    ''' Records in the order they are plotted from left to right; SetTrendData replaces them.
    ''' </summary>
    Public m_lstTrend As New List(Of TrendData)

    Private Const ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_LETTERWIDTH As Integer = 6
    ''' <summary>
    ''' Left margin for the scale labels. Points are also inset by it on both sides, and the date
    ''' under each point is centred using half of it.
    ''' </summary>
    Private Const ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_DATEWIDTH As Integer = 35
    ''' <summary>
    ''' Scale row count. Paint divides the record span into this minus 3 steps, which leaves one
    ''' spare row below the lowest record and one above the highest.
    ''' </summary>
    Private Const ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_TRENDTRANSVERSEITEMS As Integer = 9
    Private Const ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_POINTDIAMETER As Integer = 8
    ''' <summary>
    ''' Half the diameter: it centres the dot on its point and is also the hover margin.
    ''' </summary>
    Private Const ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_POINTRADII As Integer = 4
    Private m_lstRedPoint As New List(Of RedPoint)
    Private m_strText As String = ""
    ''' <summary>
    ''' Y used as a marker for off the scale or no limit; points and limit lines carrying it are
    ''' skipped when drawing.
    ''' </summary>
    Private Const ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_OUTOFRANGE As Integer = -100
    ''' <summary>
    ''' Rebuilt on every paint and ordered from the lowest value (bottom row) upward;
    ''' GetYAxisAccordingToScale reads it.
    ''' </summary>
    Private m_lstVerticalScale As New List(Of VerticalScale)
    ''' <summary>
    ''' One pixel point per record, index-aligned with m_lstTrend; Nothing when there are no
    ''' records.
    ''' </summary>
    Private m_TrendPoints() As Point


    Public Property TypeTitle() As String
        Get
            Return m_strText
        End Get

        Set(ByVal value As String)
            m_strText = value
            ' The title label shows the given text followed by a fixed suffix.
            lbl_Title.Text = m_strText & "变化趋势图"
        End Set
    End Property

    ''' <summary>
    ''' Nothing means no lower line when there are two or more records. With one record,
    ''' ChangeListToPoints treats a missing limit as 0.
    ''' </summary>
    Public Property LowerLimit() As Double?
        Get
            Return m_dLowerLimit
        End Get
        Set(ByVal value As Double?)
            m_dLowerLimit = value
        End Set
    End Property

    Public Property UpperLimit() As Double?
        Get
            Return m_dUpperLimit
        End Get
        Set(ByVal value As Double?)
            m_dUpperLimit = value
        End Set
    End Property


    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick
        RaiseEvent CtrlDoubleClick(Me, e)
    End Sub

    ''' <summary>
    ''' Keeps the points whose Y is not the off-scale marker, in order, so the trend line joins only
    ''' plotted points and bridges the gaps.
    ''' </summary>
    Private Function RemoveOutRangePoints(ByVal ptPoints() As Point) As Point()
        Dim lstPoint As New List(Of Point)
        For Each pt As Point In ptPoints
            If pt.Y <> ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_OUTOFRANGE Then
                lstPoint.Add(pt)
            End If
        Next
        Return lstPoint.ToArray
    End Function

    Private Sub ShowHint(ByVal sender As Object, ByVal e As PointMouseEnterEventArgs)
        ' Attaches the point's hint to the picture box through the point's own ToolTip; the point
        ' removes it again when the pointer leaves.
        e.ToopTip.SetToolTip(e.Control, e.ToolTipText)
    End Sub

    Private Sub ChangeListToPoints()

        ' Cleared first so an empty list leaves Nothing, which makes Paint stop before drawing
        ' anything.
        m_TrendPoints = Nothing
        If m_lstTrend.Count = 0 Then Exit Sub
        ReDim m_TrendPoints(0 To m_lstTrend.Count - 1)
        If m_lstTrend.Count = 1 Then
            ' A single record sits at the centre of the plot band, which starts 5% down and is 85%
            ' of the height tall.
            m_TrendPoints(0).X = Me.PictureBox1.Size.Width * 0.5
            m_TrendPoints(0).Y = PictureBox1.Size.Height * 0.05 + PictureBox1.Size.Height * 0.85 * 0.5
            ' A zero value cannot be the divisor below, so both limit lines go through the point.
            If m_lstTrend(0).dReord = 0 Then
                m_nLowerLimitY = m_TrendPoints(0).Y
                m_nUpperLimitY = m_TrendPoints(0).Y
            Else
                Try
                    ' The limit is placed by its difference relative to the record, at one band
                    ' height per 100%. For example, height 200, record 5 and limit 6 give 95 - 0.2
                    ' * 170 = 61. A missing limit counts as 0 and lands one band height below the
                    ' middle.
                    m_nLowerLimitY = PictureBox1.Size.Height * 0.05 + PictureBox1.Size.Height * 0.85 * 0.5 - (m_dLowerLimit.GetValueOrDefault() - m_lstTrend(0).dReord) / m_lstTrend(0).dReord * PictureBox1.Size.Height * 0.85
                Catch
                    ' If the result doesn't fit an Integer, the conversion throws and the line is
                    ' moved far below the picture.
                    m_nLowerLimitY = 10000
                End Try

                Try
                    m_nUpperLimitY = PictureBox1.Size.Height * 0.05 + PictureBox1.Size.Height * 0.85 * 0.5 - (m_dUpperLimit.GetValueOrDefault() - m_lstTrend(0).dReord) / m_lstTrend(0).dReord * PictureBox1.Size.Height * 0.85
                Catch
                    ' Likewise, the line is moved far above the picture.
                    m_nUpperLimitY = -10000
                End Try

            End If
        Else
            ' With two or more records, only the range is taken here; Paint builds the scale from
            ' it and places the points.
            m_dMaxRecord = GetMaxData()
            m_dMinRecord = GetMinData()
            m_dDistance = m_dMaxRecord - m_dMinRecord
        End If
    
    End Sub

    ''' <summary>
    ''' Maps a value to a pixel Y by linear interpolation between the two scale rows around it,
    ''' adding 6 to go from label top to grid line. Values below the lowest row or above the
    ''' highest, or any value when there is no scale, give the -100 marker. For example, halfway
    ''' between rows whose labels sit at 174 and 153 gives 6 + 153 + 10.5 = 169.5, rounded to an
    ''' Integer.
    ''' </summary>
    Private Function GetYAxisAccordingToScale(ByVal dRecord As Double) As Integer
        Dim ret As Integer = ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_OUTOFRANGE
        If Me.m_lstVerticalScale.Count = 0 Then
            Return ret
        End If
        Dim i As Integer = 0
        ' Finds the first row above the value; if there is none, the loop leaves i equal to Count.
        For i = 0 To m_lstVerticalScale.Count - 1
            If Me.m_lstVerticalScale(i).dRecord > dRecord Then
                Exit For
            End If
        Next

        If i = 0 OrElse Me.m_lstVerticalScale(m_lstVerticalScale.Count - 1).dRecord < dRecord Then
            Return ret
        End If

        Dim dYAxisOffset As Integer = 6
        ' A value equal to the top entry maps to the top scale line.
        If Me.m_lstVerticalScale.Count = i Then
            Return dYAxisOffset + m_lstVerticalScale(i - 1).ptPosition.Y
        End If

        If Me.m_lstVerticalScale(i).dRecord = Me.m_lstVerticalScale(i - 1).dRecord Then
            ' An interval of zero width maps to the vertical middle.
            Return PictureBox1.Size.Height * 0.05 + 0.5 * PictureBox1.Size.Height * 0.85
        End If

        Return dYAxisOffset + m_lstVerticalScale(i).ptPosition.Y + _
                         (m_lstVerticalScale(i).dRecord - dRecord) * (m_lstVerticalScale(i - 1).ptPosition.Y - m_lstVerticalScale(i).ptPosition.Y) / (m_lstVerticalScale(i).dRecord - m_lstVerticalScale(i - 1).dRecord)
    End Function

    ''' <summary>
    ''' Needs at least one record; ChangeListToPoints calls this and GetMinData only when there are
    ''' two or more.
    ''' </summary>
    Private Function GetMaxData() As Double
        Dim ret As Double = m_lstTrend(0).dReord
        For i As Integer = 1 To m_lstTrend.Count - 1
            If m_lstTrend(i).dReord > ret Then
                ret = m_lstTrend(i).dReord
            End If
        Next
        Return ret
    End Function

    Private Function GetMinData() As Double
        Dim ret As Double = m_lstTrend(0).dReord
        For i As Integer = 1 To m_lstTrend.Count - 1
            If m_lstTrend(i).dReord < ret Then
                ret = m_lstTrend(i).dReord
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Returns a record, not a count: the one whose ToString has the most digits after '.', the
    ''' earliest on ties. A value with no '.' counts as 0 digits. It reads m_lstTrend(0), so the
    ''' list must not be empty.
    ''' </summary>
    Private Function GetMaxPrecision() As Double
        Dim dRecord As Double = m_lstTrend(0).dReord
        Dim nPrecision As Integer = 0
        If dRecord.ToString.Split(New Char() {"."c}).Length > 1 Then
            nPrecision = dRecord.ToString.Split(New Char() {"."c})(1).Length
        End If

        For i As Integer = 1 To m_lstTrend.Count - 1
            If m_lstTrend(i).dReord.ToString.Split(New Char() {"."c}).Length > 1 Then
                If m_lstTrend(i).dReord.ToString.Split(New Char() {"."c})(1).Length > nPrecision Then
                    nPrecision = m_lstTrend(i).dReord.ToString.Split(New Char() {"."c})(1).Length
                    dRecord = m_lstTrend(i).dReord
                End If
            End If
        Next
        Return dRecord
    End Function

    ''' <summary>
    ''' Keeps the picture box as wide as the control so the plot stretches with it.
    ''' </summary>
    Private Sub LabResultTrendChart_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        PictureBox1.Width = Me.Width
    End Sub

    Public Sub SetTrendData(ByVal lstTrendData As List(Of TrendData))
        ' Nothing leaves the current records as they are; an empty list clears them.
        If lstTrendData Is Nothing Then Exit Sub
        m_lstTrend.Clear()
        ' Copies the item references into the chart's own list. Later changes to the caller's list
        ' are not seen, but changes to the TrendData objects are.
        m_lstTrend.AddRange(lstTrendData)
        PictureBox1.Width = Me.Width
    End Sub

    Public Sub ClearTrendDate()
        ' Only empties the list; the chart shows the empty state on its next paint.
        m_lstTrend.Clear()
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        ' Every point is tested, not just the first hit, so points the pointer has left reset
        ' their state and clear their hint.
        For Each rp As RedPoint In m_lstRedPoint
            rp.Intersect(e.Location)
        Next
    End Sub

    ''' <summary>
    ''' Draws the trend of m_lstTrend. One record sits where ChangeListToPoints puts it, with the
    ''' limit lines it works out. With more, a scale of TRENDTRANSVERSEITEMS rows runs from one step
    ''' below the lowest record to one above the highest (a label's top is 6 px above its line, as
    ''' GetYAxisAccordingToScale expects), the records are spread evenly from left to right, and
    ''' their heights and the limit lines come from the scale. Every record on the scale gets a red
    ''' point with its date and value as hint, and the line joins them.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim nWidth As Integer = PictureBox1.Size.Width
        Dim nHeight As Integer = PictureBox1.Size.Height
        Dim nDateWidth As Integer = ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_DATEWIDTH
        ' Red points and scale rows belong to one paint and are rebuilt here, so hover tests and
        ' value mapping follow the current size and data.
        m_lstRedPoint.Clear()
        m_lstVerticalScale.Clear()
        ChangeListToPoints()
        If m_TrendPoints Is Nothing Then Exit Sub

        If m_lstTrend.Count > 1 Then
            Dim nItems As Integer = ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_TRENDTRANSVERSEITEMS
            ' Six steps span the lowest to highest record: lowest 2 and highest 8 give step 1 and
            ' rows labelled 1 to 9. When all records are equal, for example all 5, the step is 5,
            ' the rows run 0 to 40 and the records sit on the second row.
            Dim dStep As Double = If(m_dDistance > 0, m_dDistance / (nItems - 3), Math.Max(Math.Abs(m_dMaxRecord), 1))
            For i As Integer = 0 To nItems - 1
                Dim vs As VerticalScale
                vs.dRecord = m_dMinRecord + dStep * (i - 1)
                ' Row 0 is at the bottom of the band (95% of the height) and row 8 at the top
                ' (5%). The stored Y is the label top, 6 px above the grid line.
                vs.ptPosition = New Point(0, CInt(nHeight * 0.05 + nHeight * 0.85 * (nItems - 1 - i) / (nItems - 1)) - 6)
                m_lstVerticalScale.Add(vs)
                g.DrawLine(Pens.Gainsboro, nDateWidth, vs.ptPosition.Y + 6, nWidth, vs.ptPosition.Y + 6)
                g.DrawString(vs.dRecord.ToString("0.###"), Me.Font, Brushes.Gray, 0, vs.ptPosition.Y)
            Next
            For i As Integer = 0 To m_lstTrend.Count - 1
                ' Records are spread evenly from DATEWIDTH to width minus DATEWIDTH: a width of
                ' 300 with three records gives X values of 35, 150 and 265.
                m_TrendPoints(i).X = nDateWidth + CInt((nWidth - 2 * nDateWidth) * i / (m_lstTrend.Count - 1))
                m_TrendPoints(i).Y = GetYAxisAccordingToScale(m_lstTrend(i).dReord)
            Next
            ' Limits that are absent or off the scale get the marker and are not drawn.
            m_nLowerLimitY = If(m_dLowerLimit.HasValue, GetYAxisAccordingToScale(m_dLowerLimit.Value), ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_OUTOFRANGE)
            m_nUpperLimitY = If(m_dUpperLimit.HasValue, GetYAxisAccordingToScale(m_dUpperLimit.Value), ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_OUTOFRANGE)
        End If

        Using penLimit As New Pen(Color.Orange) With {.DashStyle = DashStyle.Dash}
            If m_nLowerLimitY <> ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_OUTOFRANGE Then g.DrawLine(penLimit, nDateWidth, m_nLowerLimitY, nWidth, m_nLowerLimitY)
            If m_nUpperLimitY <> ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_OUTOFRANGE Then g.DrawLine(penLimit, nDateWidth, m_nUpperLimitY, nWidth, m_nUpperLimitY)
        End Using

        Dim ptLine() As Point = RemoveOutRangePoints(m_TrendPoints)
        ' DrawLines needs at least two points, so a single plotted point gets no line.
        If ptLine.Length > 1 Then g.DrawLines(Pens.SteelBlue, ptLine)
        For i As Integer = 0 To m_TrendPoints.Length - 1
            ' Every record gets its month-day label under the band, centred on its X, even when
            ' its point is off the scale.
            g.DrawString(m_lstTrend(i).dtRecordDate.ToString("MM-dd"), Me.Font, Brushes.Black, m_TrendPoints(i).X - nDateWidth \ 2, CSng(nHeight * 0.9 + 2))
            If m_TrendPoints(i).Y = ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_OUTOFRANGE Then Continue For
            Dim rp As New RedPoint
            rp.Width = ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_POINTDIAMETER
            rp.Height = ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_POINTDIAMETER
            rp.RegionOffset = ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_POINTRADII
            ' Shifting by the radius centres the 8 px dot on the point.
            rp.Location = New PointF(m_TrendPoints(i).X - ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_POINTRADII, m_TrendPoints(i).Y - ZALDAREN_CONST_TEXT_LABRESULTTRENDCHART_POINTRADII)
            rp.ToolTipText = m_lstTrend(i).dtRecordDate.ToString("yyyy-MM-dd HH:mm") & "  " & m_lstTrend(i).dReord.ToString()
            rp.ToolTipControl = PictureBox1
            AddHandler rp.PointMouseEnter, AddressOf ShowHint
            m_lstRedPoint.Add(rp)
            rp.Draw(g)
        Next
    End Sub

    Public Sub New()
        InitializeComponent()
        Me.DoubleBuffered = True
        ' InitializeComponent must run first so that PictureBox1 exists when the Paint handler is
        ' attached.
        AddHandler PictureBox1.Paint, AddressOf PictureBox1_Paint
    End Sub
#End Region

End Class

End Namespace

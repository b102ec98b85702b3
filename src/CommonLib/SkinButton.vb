' A Windows Forms button that draws itself entirely: a dark rounded backdrop, a two-part gradient
' body (rounded top half, rounded bottom half), an optional stretched background image, centred
' text, and a gold focus frame. The mouse overrides record the pointer state in mouseAction and
' invalidate. OnPaint reads mouseAction to choose the hover palette or a one-pixel pressed offset,
' and reads ButtonType to choose the light or dark palette. The focus overrides set blnFoucs and
' call OnPaint directly on a CreateGraphics surface. On each paint OnPaint also replaces the
' control's Region, so the window shape follows the current size and press state.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Text

Namespace CommonLib
    Public Class SkinButton
        Inherits Button

        ''' <summary>
        ''' Read by OnPaint: None and Click keep the normal palette, but Click also shifts and
        ''' shrinks the drawing by one pixel (sp = 1); Hover swaps in the hover palette with no
        ''' shift.
        ''' </summary>
        Public Enum MouseActionType
            None
            Hover
            Click
        End Enum

        ''' <summary>
        ''' Chooses which palette family OnPaint uses: the backcolor/Hovercolor sets for Light, the
        ''' DarkBackColor/DarkHovercolor sets for Dark.
        ''' </summary>
        Public Enum BtnType
            Light
            Dark
        End Enum

#Region "背景颜色变量设置"
        ''' <summary>
        ''' Gradient stops for the Light type: colour 1 to 2 fills the top half, colour 3 to 4 fills
        ''' the bottom half.
        ''' </summary>
        Private backcolor1 As Color = Color.FromArgb(240, 240, 240)
        Private backcolor2 As Color = Color.FromArgb(231, 231, 231)
        Private backcolor3 As Color = Color.FromArgb(199, 199, 200)
        Private backcolor4 As Color = Color.FromArgb(216, 216, 219)

        ''' <summary>
        ''' Hover stops for Light; every channel is 10 above the matching backcolor (240 becomes
        ''' 250, 199 becomes 209), so hovering only brightens the same gradient.
        ''' </summary>
        Private Hovercolor1 As Color = Color.FromArgb(250, 250, 250)
        Private Hovercolor2 As Color = Color.FromArgb(241, 241, 241)
        Private Hovercolor3 As Color = Color.FromArgb(209, 209, 210)
        Private Hovercolor4 As Color = Color.FromArgb(226, 226, 229)

        ''' <summary>
        ''' Stops for the Dark type, used the same way; the darker third and fourth stops give a
        ''' stronger break between the two halves.
        ''' </summary>
        Private DarkBackColor1 As Color = Color.FromArgb(217, 217, 217)
        Private DarkBackColor2 As Color = Color.FromArgb(193, 193, 193)
        Private DarkBackColor3 As Color = Color.FromArgb(96, 96, 98)
        Private DarkBackColor4 As Color = Color.FromArgb(148, 148, 155)

        ''' <summary>
        ''' Dark hover stops, again 10 above each matching DarkBackColor channel.
        ''' </summary>
        Private DarkHovercolor1 As Color = Color.FromArgb(227, 227, 227)
        Private DarkHovercolor2 As Color = Color.FromArgb(203, 203, 203)
        Private DarkHovercolor3 As Color = Color.FromArgb(106, 106, 108)
        Private DarkHovercolor4 As Color = Color.FromArgb(158, 158, 165)
#End Region

        ''' <summary>
        ''' Set only by OnGotFocus and OnLostFocus; OnPaint draws the gold frame only when this is
        ''' True and mouseAction is None.
        ''' </summary>
        Private blnFoucs As Boolean

        ''' <summary>
        ''' Protected so derived buttons can read or force the visual state; OnPaint treats every
        ''' value other than Click and Hover like None.
        ''' </summary>
        Protected mouseAction As MouseActionType


        ''' <summary>
        ''' UserPaint together with AllPaintingInWmPaint makes OnPaint responsible for every pixel,
        ''' including the background, which is why OnPaint begins by clearing to white.
        ''' </summary>
        Public Sub New()
            '设置控件的样式
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)
            Font = New Font("SimSun", 10.5F, FontStyle.Regular)

            '设置默认背景颜色
            BackColor = Color.FromArgb(240, 240, 240)

            '设置默认大小
            Size = New System.Drawing.Size(80, 25)

            Me.DoubleBuffered = True
        End Sub

#Region "自定义变量"
        Private m_ActiveColor As Color = Color.Silver
        <Category("Color"), Description("拥有焦点的边框颜色"), Browsable(True)> _
        Public Property ActiveColor() As Color
            Get
                Return m_ActiveColor
            End Get
            Set(ByVal value As Color)
                m_ActiveColor = value
            End Set
        End Property

        Private m_HoverColor As Color = Color.Gold
        <Category("Color"), Description("鼠标停留上去的边框颜色"), Browsable(True)> _
        Public Property HoverColor() As Color
            Get
                Return m_HoverColor
            End Get
            Set(ByVal value As Color)
                m_HoverColor = value
            End Set
        End Property

        ''' <summary>
        ''' Read only on the disabled branch of OnPaint, where it is the text colour drawn over the
        ''' white shadow copy.
        ''' </summary>
        Private m_DisabledColor As Color = Color.DimGray
        <Category("Color"), Description("禁用时的字体颜色"), Browsable(True)> _
        Public Property DisabledColor() As Color
            Get
                Return m_DisabledColor
            End Get
            Set(ByVal value As Color)
                m_DisabledColor = value
            End Set
        End Property

        ''' <summary>
        ''' Setting ButtonType does not invalidate, so a new palette appears only on the next
        ''' repaint.
        ''' </summary>
        Private m_BtnType As BtnType = BtnType.Light
        <Category("Color"), Description("颜色类型"), Browsable(True)> _
        Public Property ButtonType() As BtnType
            Get
                Return m_BtnType
            End Get
            Set(ByVal value As BtnType)
                m_BtnType = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' 绘制 Skin Button
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

            ' Clears first because UserPaint leaves no background erase; corners that fall outside
            ' the gradient paths stay white.
            Dim g As Graphics = e.Graphics
            g.Clear(Color.White)

            Dim color1, color2, color3, color4 As Color

            If ButtonType = BtnType.Light Then
                color1 = backcolor1
                color2 = backcolor2
                color3 = backcolor3
                color4 = backcolor4
            Else
                color1 = DarkBackColor1
                color2 = DarkBackColor2
                color3 = DarkBackColor3
                color4 = DarkBackColor4
            End If

            ' sp is the pressed offset. At 1 it moves the origin to (1,1) and takes one pixel off
            ' the width and height, so the face looks pushed in.
            Dim sp As Integer = 0
            Select Case mouseAction
                Case MouseActionType.Click
                    sp = 1
                Case MouseActionType.Hover
                    If ButtonType = BtnType.Light Then
                        color1 = Hovercolor1
                        color2 = Hovercolor2
                        color3 = Hovercolor3
                        color4 = Hovercolor4
                    Else
                        color1 = DarkHovercolor1
                        color2 = DarkHovercolor2
                        color3 = DarkHovercolor3
                        color4 = DarkHovercolor4
                    End If
            End Select

            g.SmoothingMode = SmoothingMode.AntiAlias  '抗锯齿

            Dim x As Integer = sp
            Dim y As Integer = sp
            ' Example for an 80x25 client with sp 0: rect is (0,0,78,23). rectTop's height is
            ' CInt(11.5) = 12 under banker's rounding, and rectBottom starts at y 12 with the full
            ' height 23. When pressed: rect (1,1,77,22), top height 11, bottom from y 11.
            Dim rect As Rectangle = New Rectangle(x, y, Me.ClientSize.Width - 2 - sp, Me.ClientSize.Height - 2 - sp)  '整体矩形范围
            Dim rectTop As Rectangle = New Rectangle(x, y, Me.ClientSize.Width - 2 - sp, CInt((Me.ClientSize.Height - 2 - sp) / 2))  '上面矩形范围
            Dim rectBottom As Rectangle = New Rectangle(x, CInt((Me.ClientSize.Height - 2 - sp) / 2), Me.ClientSize.Width - 2 - sp, Me.ClientSize.Height - 2 - sp)  '下面矩形范围
            ' Top half: 6-pixel corner arcs at the top and 1-pixel arcs at the bottom, so its
            ' lower edge is almost square and meets the bottom half without a visible seam.
            Dim gp As New GraphicsPath
            gp.AddArc(rectTop.X, rectTop.Y, 6, 6, 180, 90)
            gp.AddArc(rectTop.X + rectTop.Width - 6, rectTop.Y, 6, 6, 270, 90)
            gp.AddArc(rectTop.X + rectTop.Width - 1, rectTop.Y + rectTop.Height - 1, 1, 1, 0, 90)
            gp.AddArc(rectTop.X, rectTop.Y + rectTop.Height - 1, 1, 1, 90, 90)
            gp.CloseFigure()

            ' Bottom half: nearly square top corners and 6-pixel rounded bottom corners. The lower
            ' arcs sit at y = rectBottom.Height - 6 from the control's top, which is 17 for the
            ' 80x25 example.
            Dim gpBottom As New GraphicsPath
            gpBottom.AddArc(rectBottom.X, rectBottom.Y, 1, 1, 180, 90)
            gpBottom.AddArc(rectBottom.X + rectBottom.Width - 1, rectBottom.Y, 1, 1, 270, 90)
            gpBottom.AddArc(rectBottom.X + rectBottom.Width - 6, rectBottom.Height - 6, 6, 6, 0, 90)
            gpBottom.AddArc(rectBottom.X, rectBottom.Height - 6, 6, 6, 90, 90)
            gpBottom.CloseFigure()

            ' The gradients are anchored to fixed y ranges, not to the paths. For height 23,
            ' brush1 spans y 0 to 12 and brush2 spans 12 to 23.
            Dim linearBrush1 As New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, CInt(rectBottom.Height / 2)), color1, color2)  '上面背景渐变
            Dim linearBrush2 As New Drawing2D.LinearGradientBrush(New Point(0, CInt(rectBottom.Height / 2)), New Point(0, rectBottom.Height), color3, color4)  '下面背景渐变
            ' The backdrop rectangle is the whole client area moved up-left by one pixel,
            ' (-1,-1,80,25) at sp 0, rounded with size 8. It is filled before the two halves, so
            ' its near-black edge remains visible as a border around them.
            Dim myRect As New Rectangle(sp, sp, ClientSize.Width, ClientSize.Height)
            myRect.Offset(-1, -1)
            Dim gp2 As GraphicsPath = GetPath(myRect, 8)


            Dim pathGraintBrush As New PathGradientBrush(gp2)
            pathGraintBrush.CenterColor = ControlPaint.DarkDark(Color.Black)
            pathGraintBrush.SurroundColors = New Color() {Color.Black}
            g.FillPath(pathGraintBrush, gp2)

            g.FillPath(linearBrush1, gp)
            g.FillPath(linearBrush2, gpBottom)

            ' The window region is the union of the size-6 body outline and the backdrop path;
            ' anything outside it is clipped from the control. rgn is not disposed below because
            ' it stays assigned to Me.Region.
            Dim bodyPath As GraphicsPath = GetPath(rect, 6)
            Dim rgn As New Region(bodyPath)
            bodyPath.Dispose()
            rgn.Union(gp2)
            Me.Region = rgn

            ' A background image is stretched over the gradient, one pixel short of the client
            ' edge and inset by sp.
            Dim myImage As Image = Me.BackgroundImage
            If myImage Is Nothing Then

            Else
                '创建背景图   
                Dim ImgRect As New Rectangle(sp, sp, Me.ClientSize.Width - 1 - sp, Me.ClientSize.Height - 1 - sp)
                Dim targetRect As New Rectangle(ImgRect.Location, ImgRect.Size)
                g.DrawImage(myImage, targetRect)
            End If

            '文字内容绘画
            Dim textPath As GraphicsPath = GetPath(rect, 6)
            ' Text is laid out in the bounds of the body outline, 4 pixels taller. Centring in
            ' that rectangle places the text about 2 pixels below the body's middle.
            Dim fRectText As RectangleF = textPath.GetBounds()
            textPath.Dispose()
            Dim rectText As Rectangle = New Rectangle(CInt(fRectText.X), CInt(fRectText.Y), CInt(fRectText.Width), CInt(fRectText.Height + 4))
            Dim fRectText1 As RectangleF = rectText

            Dim StrF As New StringFormat
            StrF.Alignment = StringAlignment.Center
            StrF.LineAlignment = StringAlignment.Center

            If Me.Enabled = True Then
                Dim FontBrush As New SolidBrush(Me.ForeColor)

                ' A "&" in Text is treated as a mnemonic marker. The parts before and after the
                ' first "&" are drawn joined, and any text after a second "&" is dropped. A second
                ' string of spaces with "_" is then drawn, centred the same way, to put an
                ' underline near the character that followed the "&".
                If Me.Text.Split(New Char() {"&"c}).Length > 1 Then
                    g.DrawString(Me.Text.Split(New Char() {"&"c})(0) & Me.Text.Split(New Char() {"&"c})(1), Me.Font, FontBrush, fRectText1, StrF)

                    Dim fontStr As String = String.Empty
                    ' Spacing is estimated from Encoding.Default byte counts, so a double-byte
                    ' character counts as two spaces. Trace for "&OK": part 0 has 0 bytes, so the
                    ' loop to -2 runs zero times; then "_"; part 1 "OK" has 2 bytes, giving one
                    ' space. The result is "_ ", centred under "OK".
                    For i As Integer = 0 To Encoding.Default.GetByteCount(Me.Text.Split(New Char() {"&"c})(0)) - 2
                        fontStr &= " "
                    Next
                    fontStr &= "_"

                    For i As Integer = 0 To Encoding.Default.GetByteCount(Me.Text.Split(New Char() {"&"c})(1)) - 2
                        fontStr &= " "
                    Next
                    g.DrawString(fontStr, Me.Font, FontBrush, fRectText1, StrF)

                Else
                    ' With no "&", Split returns one element and the text is drawn unchanged.
                    g.DrawString(Me.Text, Me.Font, FontBrush, fRectText1, StrF)
                End If

                If FontBrush IsNot Nothing Then
                    FontBrush.Dispose()
                End If

            Else
                ' For disabled text, a white copy is drawn one pixel down and right, then the
                ' text in DisabledColor is drawn over it, giving the embossed look.
                Dim sForTextBrush As New SolidBrush(Me.DisabledColor)
                Dim booForTextBrush As New SolidBrush(Color.FromArgb(255, 255, 255))

                Dim rectText2 As Rectangle = New Rectangle(CInt(fRectText.X) + 1, CInt(fRectText.Y) + 1, CInt(fRectText.Width), CInt(fRectText.Height + 4))
                Dim fRectText2 As RectangleF = rectText2

                ' Same mnemonic handling as the enabled branch, but each string is drawn twice:
                ' the white copy in the offset rectangle, then the DisabledColor copy on top.
                If Me.Text.Split(New Char() {"&"c}).Length > 1 Then
                    g.DrawString(Me.Text.Split(New Char() {"&"c})(0) & Me.Text.Split(New Char() {"&"c})(1), Me.Font, booForTextBrush, fRectText2, StrF)
                    g.DrawString(Me.Text.Split(New Char() {"&"c})(0) & Me.Text.Split(New Char() {"&"c})(1), Me.Font, sForTextBrush, fRectText1, StrF)

                    Dim fontStr As String = String.Empty
                    For i As Integer = 0 To Encoding.Default.GetByteCount(Me.Text.Split(New Char() {"&"c})(0)) - 2
                        fontStr &= " "
                    Next
                    fontStr &= "_"

                    For i As Integer = 0 To Encoding.Default.GetByteCount(Me.Text.Split(New Char() {"&"c})(1)) - 2
                        fontStr &= " "
                    Next
                    ' The underline string gets the same shadow/top pair, so the underline is
                    ' embossed like the text.
                    g.DrawString(fontStr, Me.Font, booForTextBrush, fRectText2, StrF)
                    g.DrawString(fontStr, Me.Font, sForTextBrush, fRectText1, StrF)
                Else
                    g.DrawString(Me.Text, Me.Font, booForTextBrush, fRectText2, StrF)
                    g.DrawString(Me.Text, Me.Font, sForTextBrush, fRectText1, StrF)
                End If

                If sForTextBrush IsNot Nothing Then
                    sForTextBrush.Dispose()
                End If
                If booForTextBrush IsNot Nothing Then
                    booForTextBrush.Dispose()
                End If
            End If

            ' The frame appears only when the button has focus and the pointer is neither over it
            ' nor pressing it. Half-pixel coordinates place the antialiased 1-pixel lines inside
            ' the body edge.
            If blnFoucs = True And mouseAction = MouseActionType.None Then
                g.DrawLine(Pens.Gold, 1.5F, 1.5F, Me.ClientSize.Width - 3.5F, 1.5F)  '上
                g.DrawLine(Pens.Gold, 1.5F, 1.5F, 1.5F, Me.ClientSize.Height - 3.5F)  '左
                g.DrawLine(Pens.Gold, Me.ClientSize.Width - 3.5F, 1.5F, Me.ClientSize.Width - 3.5F, Me.ClientSize.Height - 3.5F)  '右
                g.DrawLine(Pens.Gold, 1.0F, Me.ClientSize.Height - 3.5F, Me.ClientSize.Width - 3.5F, Me.ClientSize.Height - 3.5F)  '底

            End If


            ' Releases the GDI+ objects created during this paint; the Graphics belongs to the
            ' caller and is not disposed here.
            If gp IsNot Nothing Then
                gp.Dispose()
            End If

            If gpBottom IsNot Nothing Then
                gpBottom.Dispose()
            End If

            If linearBrush1 IsNot Nothing Then
                linearBrush1.Dispose()
            End If

            If linearBrush2 IsNot Nothing Then
                linearBrush2.Dispose()
            End If

            If pathGraintBrush IsNot Nothing Then
                pathGraintBrush.Dispose()
            End If

            If gp2 IsNot Nothing Then
                gp2.Dispose()
            End If

            If StrF IsNot Nothing Then
                StrF.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Builds a rounded rectangle from four 90-degree arcs, clockwise from the top-left. r is
        ''' the arc's width and height, so the corner radius is r/2. AddArc joins consecutive arcs
        ''' with straight edges, and CloseFigure adds the left edge. For (0,0,78,23) with r 6, the
        ''' arc boxes start at (0,0), (72,0), (72,17) and (0,17).
        ''' </summary>
        Private Function GetPath(ByVal rc As Rectangle, ByVal r As Integer) As GraphicsPath
            Dim x As Integer = rc.X
            Dim y As Integer = rc.Y
            Dim width As Integer = rc.Width
            Dim height As Integer = rc.Height
            Dim path As GraphicsPath = New GraphicsPath()
            path.AddArc(x, y, r, r, 180, 90)  '左上角
            path.AddArc(x + width - r, y, r, r, 270, 90)  '右上角
            path.AddArc(x + width - r, y + height - r, r, r, 0, 90)  '右下角
            path.AddArc(x, y + height - r, r, r, 90, 90)  '左下角
            path.CloseFigure()
            Return path
        End Function

        ''' <summary>
        ''' 鼠标下压
        ''' </summary>
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' Only the left button gives the pressed look; other buttons leave mouseAction as it
            ' was.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                mouseAction = MouseActionType.Click
                Me.Invalidate()
            End If
            MyBase.OnMouseDown(e)
        End Sub

        ''' <summary>
        ''' 鼠标抬起
        ''' </summary>
        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' A release strictly inside the bounds returns to Hover, while a release on or past an
            ' edge returns to None. Only the outside branch invalidates here.
            If (e.X > 0) AndAlso (e.X < Me.Width) AndAlso e.Y > 0 AndAlso e.Y < Me.Height Then
                mouseAction = MouseActionType.Hover
            Else
                mouseAction = MouseActionType.None
                Me.Invalidate()
            End If
            MyBase.OnMouseUp(e)
        End Sub

        ''' <summary>
        ''' 鼠标停留
        ''' </summary>
        Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
            ' Entering always shows the hover palette, even if a press is still held from before.
            mouseAction = MouseActionType.Hover
            Me.Invalidate()
            MyBase.OnMouseEnter(e)
        End Sub

        ''' <summary>
        ''' 鼠标离开
        ''' </summary>
        Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
            ' Leaving clears both the hover and pressed looks.
            mouseAction = MouseActionType.None
            Me.Invalidate()
            MyBase.OnMouseLeave(e)
        End Sub

        ''' <summary>
        ''' 获得焦点
        ''' </summary>
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            ' The flag is set before painting so the immediate OnPaint call draws the frame.
            ' Painting goes through CreateGraphics rather than Invalidate, and the base GotFocus
            ' handling runs after the redraw.
            blnFoucs = True
            Using gr As Graphics = CreateGraphics()
                Dim args As PaintEventArgs = New PaintEventArgs(gr, ClientRectangle)
                Me.OnPaint(args)
            End Using
            MyBase.OnGotFocus(e)
        End Sub

        ''' <summary>
        ''' 离开焦点
        ''' </summary>
        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            ' The flag is cleared first so the direct repaint leaves out the gold frame, then the
            ' base LostFocus handling runs.
            blnFoucs = False
            Using gr As Graphics = CreateGraphics()
                Dim args As PaintEventArgs = New PaintEventArgs(gr, ClientRectangle)
                Me.OnPaint(args)
            End Using
            MyBase.OnLostFocus(e)
        End Sub
    End Class
End Namespace

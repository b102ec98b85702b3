' A user control that shows an icon, a title and a description, and reports a click on any of its
' parts through the single ControlClick event with itself as sender. The title and description
' texts are held in fields. Each label's Paint handler writes that text into the label, cut down
' with "..." when too wide, and records whether it was cut. The mouse-enter handler reads those
' flags to show the full text in a tooltip, so a tooltip appears only after the label has been
' painted at least once. Hovering also swaps the background image of the layout panel.
Namespace CommonLib
''' <summary>
''' 图标控件（右键功能列表“图标”）
''' </summary>
Public Class IconControl

    Private m_strActDepict As String = String.Empty     '活动描述
    Private m_strActTitle As String = String.Empty      '活动标题
    ''' <summary>
    ''' Set only by the Paint handlers; stays False until the label has been painted with text wider
    ''' than the label.
    ''' </summary>
    Private m_bActDepictTip As Boolean = False          '是否应用了描述Tip
    Private m_bActTitleTip As Boolean = False           '是否应用了标题Tip
    ''' <summary>
    ''' One tooltip serves both labels; leaving either label deactivates it for both.
    ''' </summary>
    Private m_tpTip As New ToolTip                      'Tip类

    Public Event ControlClick(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' 构造函数
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.DoubleBuffered = True '双缓冲
    End Sub
    ''' <summary>
    ''' 图标
    ''' </summary>
    Public Property ActIcon() As Image
        Set(ByVal value As Image)
            picActIcon.Image = value
        End Set
        Get
            Return picActIcon.Image
        End Get
    End Property
    ''' <summary>
    ''' 描述信息
    ''' </summary>
    Public Property ActDepict() As String
        Set(ByVal value As String)
            ' Only the field is stored; the label's Text is assigned from it during the next Paint
            ' of lblActDepict.
            m_strActDepict = value
        End Set
        Get
            Return m_strActDepict
        End Get
    End Property
    ''' <summary>
    ''' 描述信息字体色彩
    ''' </summary>
    Public Property ActDepictFontColor() As Color
        Set(ByVal value As Color)
            lblActDepict.ForeColor = value
        End Set
        Get
            Return lblActDepict.ForeColor
        End Get
    End Property
    ''' <summary>
    ''' 活动标题
    ''' </summary>
    Public Property ActTitle() As String
        Set(ByVal value As String)
            m_strActTitle = value
        End Set
        Get
            Return m_strActTitle
        End Get
    End Property

    '选择右键功能菜单
    Private Sub IconControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblActDepict.Click, picActIcon.Click, lblActTitle.Click, tlpFill.Click
        ' Passing Me rather than the child control lets handlers treat the whole control as the
        ' click source.
        RaiseEvent ControlClick(Me, e) '事件触发
    End Sub
    '鼠标进入
    Private Sub IconControl_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) _
    Handles lblActTitle.MouseEnter, lblActDepict.MouseEnter, picActIcon.MouseEnter, tlpFill.MouseEnter
        tlpFill.BackgroundImage = My.Resources.ActIconBack_MouseOn
        ' Dispatch is by control name, so the icon and the panel change only the background and
        ' never show a tooltip.
        Select Case CType(sender, Control).Name
            Case "lblActDepict"
                If m_bActDepictTip Then
                    m_tpTip.Active = True
                    m_tpTip.ShowAlways = True
                    ' The value is in milliseconds, so the tooltip stays up for 30 seconds.
                    m_tpTip.AutoPopDelay = 30000
                    ' The tooltip shows the full stored text after it passes through
                    ' GlobalFunc.ArrangeActDepictText, not the shortened label text.
                    m_tpTip.SetToolTip(lblActDepict, GlobalFunc.ArrangeActDepictText(m_strActDepict))
                End If
            Case "lblActTitle"
                If m_bActTitleTip Then
                    m_tpTip.Active = True
                    m_tpTip.ShowAlways = True
                    m_tpTip.AutoPopDelay = 30000
                    m_tpTip.SetToolTip(lblActTitle, GlobalFunc.ArrangeActDepictText(m_strActTitle))
                End If
        End Select

    End Sub
    '鼠标离开
    Private Sub IconControl_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) _
    Handles lblActTitle.MouseLeave, lblActDepict.MouseLeave, picActIcon.MouseLeave, tlpFill.MouseLeave
        tlpFill.BackgroundImage = My.Resources.ActIconBack
        Select Case CType(sender, Control).Name
            Case "lblActDepict"
                m_tpTip.Active = False
            Case "lblActTitle"
                m_tpTip.Active = False
        End Select

    End Sub
    '动态显示，超过部分用省略号下（描述信息）
    Private Sub lblActDepict_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles lblActDepict.Paint
        Dim g As System.Drawing.Graphics = e.Graphics
        ' An empty string measures zero width and takes this branch, so the loop below never runs
        ' on empty text.
        If g.MeasureString(m_strActDepict, lblActDepict.Font).Width <= lblActDepict.Width Then
            lblActDepict.Text = m_strActDepict
            m_bActDepictTip = False
            Exit Sub
        Else
            Dim strLeft As String = String.Empty
            ' Shortens the text one character at a time from the end. For example, if the full
            ' text measures 130 and the label is 100 wide, prefixes are tried until the prefix
            ' plus "..." measures 100 or less.
            For i As Integer = m_strActDepict.Length - 1 To 0 Step -1
                strLeft = m_strActDepict.Substring(0, i)
                If g.MeasureString(strLeft & "...", lblActDepict.Font).Width <= lblActDepict.Width Then
                    Exit For
                End If
            Next
            ' If no prefix fits, the loop ends at i = 0 and the label shows only "...".
            lblActDepict.Text = strLeft & "..."
            m_bActDepictTip = True
        End If
    End Sub
    '动态显示，超过部分用省略号下（活动标题）
    Private Sub lblActTitle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles lblActTitle.Paint
        Dim g As System.Drawing.Graphics = e.Graphics
        If g.MeasureString(m_strActTitle, lblActTitle.Font).Width <= lblActTitle.Width Then
            lblActTitle.Text = m_strActTitle
            m_bActTitleTip = False
            Exit Sub
        Else
            Dim strLeft As String = String.Empty
            ' Same trimming as for the description: the longest prefix whose width plus "..." fits
            ' the label width is kept.
            For i As Integer = m_strActTitle.Length - 1 To 0 Step -1
                strLeft = m_strActTitle.Substring(0, i)
                If g.MeasureString(strLeft & "...", lblActTitle.Font).Width <= lblActTitle.Width Then
                    Exit For
                End If
            Next
            lblActTitle.Text = strLeft & "..."
            m_bActTitleTip = True
        End If
    End Sub

End Class
End Namespace

Namespace CommonLib
Public Class TimeView
    ' 列数
    Private m_nColNum As Integer
    ' 时间数组
    Private m_nTimeArray() As Integer = {4, 8, 12, 16, 20, 24}

    ''' <summary>
    ''' 列数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ColNum As Integer
        Get
            Return m_nColNum
        End Get
        Set(value As Integer)
            m_nColNum = value
        End Set
    End Property

    ''' <summary>
    ''' 时间数组
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TimeArray As Integer()
        Get
            Return m_nTimeArray
        End Get
        Set(value As Integer())
            m_nTimeArray = value
        End Set
    End Property


    ''' <summary>
    ''' 显示时间刻度
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PictureBox1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PicTimeView.Paint
        Dim g As Graphics
        Dim nWidth As Integer
        Dim nColumnWidth As Integer
        Dim i As Integer

        ' Nothing is drawn until ColNum is above zero. A width of 90 with ColNum 6 gives 15 px
        ' columns. CInt rounds, so 90 / 7 = 12.86 becomes 13, and the seventh line lands at 91,
        ' past the edge.
        If ColNum <= 0 Then Exit Sub
        nWidth = PicTimeView.Size.Width
        ' 算出列宽
        nColumnWidth = CInt(nWidth / ColNum)

        ' 取图片句柄
        g = e.Graphics

        ' 横向显示网格
        For i = 1 To ColNum
            g.DrawLine(Pens.Silver, nColumnWidth * i, 0, nColumnWidth * i, Me.Height)
        Next

        ' Label i goes in column i whatever ColNum is, so labels past ColNum fall beyond the last
        ' line.
        Using labelFont As New Font("SimSun", 10.5F)
        For i = 0 To TimeArray.Length - 1
            ' One-digit labels move 3 px left of the column centre and two-digit labels 6 px. With
            ' 15 px columns, "4" starts at x 4 and "12" at x 31.
            If TimeArray(i).ToString.Length = 1 Then
                g.DrawString(TimeArray(i).ToString, labelFont, Drawing.Brushes.Black, CSng((nColumnWidth \ 2 - 3 + nColumnWidth * i)), CSng(Me.Height / 6))
            Else
                g.DrawString(TimeArray(i).ToString, labelFont, Drawing.Brushes.Black, CSng((nColumnWidth \ 2 - 6 + nColumnWidth * i)), CSng(Me.Height / 6))
            End If
        Next i
        End Using
    End Sub

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.DoubleBuffered = True
    End Sub
End Class
End Namespace

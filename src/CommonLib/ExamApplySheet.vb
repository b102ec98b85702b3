' Draws a card-like summary of an exam application. It shows a title with the exam class, one line
' per exam item with its cost, and a total cost line. The requesting physician and request time
' are anchored to the bottom edge. Assigning ExamApplyInfo grows the height to fit all lines and
' then invalidates. OnPaint builds the item text through GetShowExamItems, which also widens the
' control to the widest item; these methods only ever enlarge the size, and AutoScroll is on.
Namespace CommonLib
Public Class ExamApplySheet
    Inherits System.Windows.Forms.Panel
    '逻辑成员变量
    Private m_stExamApplyInfo As GlobalType.Struct_ExamApplyInfo = New GlobalType.Struct_ExamApplyInfo
    ''' <summary>
    ''' Bold font for the item and total lines; its Height is the line step SetRequisitionHeight
    ''' uses for those lines.
    ''' </summary>
    Private m_fontExamItem As Font

    Public Sub New()
        Me.AutoScroll = True
        Me.Width = 222
        Me.Height = 165
        Me.BackColor = System.Drawing.Color.White
        Me.ForeColor = Color.FromArgb(125, 130, 137)
        m_fontExamItem = New Font("SimSun", 12, FontStyle.Bold, GraphicsUnit.Point, CType(134, Byte))
        m_stExamApplyInfo.Reset()
        Me.DoubleBuffered = True
    End Sub

    Public Property ExamApplyInfo() As GlobalType.Struct_ExamApplyInfo
        Get
            Return m_stExamApplyInfo
        End Get
        Set(ByVal value As GlobalType.Struct_ExamApplyInfo)
            m_stExamApplyInfo = value
            ' Height is recomputed before invalidating so the next paint already has room for
            ' every item line.
            SetRequisitionHeight()
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        Dim formBrush As New SolidBrush(ForeColor)
        Dim toolBrush As Brush
        Dim ShowExamItems As String = String.Empty
        ' Built first because it may widen the control, and the border strips below read the
        ' current Width.
        GetShowExamItems(ShowExamItems, e)
        '上边
        Dim LinearBrush_TB, LinearBrush_LR, LinearBrush_R, LinearBrush_B As System.Drawing.Drawing2D.LinearGradientBrush
        ' Top and left strips are 5 pixels wide and fade from the text color at the edge into the
        ' background.
        LinearBrush_TB = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, Width, 5), ForeColor, Me.BackColor, Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(LinearBrush_TB, New Rectangle(0, 0, Width, 5))
        '左边
        LinearBrush_LR = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, 5, Height), ForeColor, Me.BackColor, Drawing2D.LinearGradientMode.Horizontal)
        g.FillRectangle(LinearBrush_LR, New Rectangle(0, 0, 5, Me.Height))
        '右边
        LinearBrush_R = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, 5, Height), Me.BackColor, Me.ForeColor, Drawing2D.LinearGradientMode.Horizontal)
        g.FillRectangle(LinearBrush_R, New Rectangle(Me.Width - 4, 0, Me.Width, Me.Height))
        '下边
        LinearBrush_B = New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, Width, 5), Me.BackColor, ForeColor, Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(LinearBrush_B, New Rectangle(0, Me.Height - 4, Me.Width, Me.Height))
        '内容
        toolBrush = New SolidBrush(ForeColor)
        Dim mpen As New Pen(Color.FromArgb(80, 80, 80), 1)
        ' Width - 1 and Height - 1 keep the one-pixel outline inside the control's area.
        g.DrawRectangle(mpen, New Rectangle(0, 0, Width - 1, Height - 1))
        g.DrawString(m_stExamApplyInfo.strExamClass & "检查申请单", Font, toolBrush, 5, 10)
        ' Item text starts one and a half base-font lines below the title, which is drawn at y 10.
        g.DrawString(ShowExamItems, m_fontExamItem, toolBrush, 5, CSng(10 + 1.5 * Font.Height))
        ' Physician and time lines sit 2.5 and 1.5 base-font lines above the bottom edge, so they
        ' stay at the bottom however tall the control grows.
        g.DrawString("申请医生：" & m_stExamApplyInfo.strReqPhysician, Font, formBrush, 5, CSng(Me.Height - 2.5 * Font.Height))
        g.DrawString("申请时间：" & m_stExamApplyInfo.strReqDateTime, Font, formBrush, 5, CSng(Me.Height - 1.5 * Font.Height))
        formBrush.Dispose()
        toolBrush.Dispose()
        mpen.Dispose()
        LinearBrush_B.Dispose()
        LinearBrush_R.Dispose()
        LinearBrush_LR.Dispose()
        LinearBrush_TB.Dispose()
    End Sub

    ''' <summary>
    ''' Builds one line per item as name and cost, appends the total of all costs, and widens the
    ''' control to the widest item line plus 10 pixels; the text is returned through the ByRef
    ''' argument, which OnPaint passes in empty.
    ''' </summary>
    Private Sub GetShowExamItems(ByRef strExamItems As String, ByVal e As PaintEventArgs)
        Dim dtotalCosts As Double = 0
        For i As Integer = 0 To m_stExamApplyInfo.lstExamItemInfo.Count - 1
            Dim sOper As String = m_stExamApplyInfo.lstExamItemInfo(i).oIHDPatExamItem.strExamItem & "(" & m_stExamApplyInfo.lstExamItemInfo(i).oIHDPatExamItem.dCosts & "元)"
            Dim iCurWidth As Integer = CType(e.Graphics.MeasureString(sOper, m_fontExamItem).Width, Integer) + 10
            If Me.Width < iCurWidth Then Me.Width = iCurWidth
            ' Every entry is preceded by vbCrLf, so the text always begins with a
            ' two-character separator.
            strExamItems = strExamItems & vbCrLf & sOper
            dtotalCosts = dtotalCosts + m_stExamApplyInfo.lstExamItemInfo(i).oIHDPatExamItem.dCosts
        Next
        ' With no items the loop adds nothing, and only the total line with a cost of 0 remains.
        strExamItems = strExamItems & vbCrLf & "总费用:" & dtotalCosts & "元"
        ' Example: items A costing 5 and B costing 3 give CRLF, A(5元), CRLF, B(3元), CRLF, 总费用:8元,
        ' and dropping the first two characters leaves three lines starting with A.
        strExamItems = strExamItems.Substring(2)
    End Sub
    Private Sub SetRequisitionHeight()
        ' Needed height is a 10-pixel top margin plus 4.5 base-font lines plus one item-font line
        ' per item and one for the total. With a base height of 12, an item height of 16 and two
        ' items, this gives 10 + 54 + 48 = 112, below the default 165, so the height stays.
        Dim nCurHeiht As Integer = CType(10 + 4.5 * Font.Height + (m_stExamApplyInfo.lstExamItemInfo.Count + 1) * m_fontExamItem.Height, Integer)
        If Me.Height < nCurHeiht Then Me.Height = nCurHeiht
    End Sub

End Class
End Namespace

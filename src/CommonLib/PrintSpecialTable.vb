' Extends PrintTable with two modes that callers turn on before printing and turn off with Reset.
' SetContinuePrint resumes on an already printed sheet at a given page and line. In
' Reform_ContinuePrint mode, the lines in strListContinuePrint are printed first.
' SetPrintSomePages limits output to a page range and places each record at the page and line
' stored for it in a location list. InitPrint picks the starting page number and clears the
' location lists. PrintPage, PrintDynamicContent and PrintRecord skip drawing or reposition rows
' according to the active mode. While printing, the class records where each record and each
' continuation line lands, and the Print and PrintPreview overloads hand those lists back to the
' caller.
Imports System.Drawing
Imports EMRS.DataModel.CommonData
Namespace CommonLib
Public Class PrintSpecialTable
    Inherits PrintTable
    ''' <summary>
    ''' True from SetContinuePrint until Reset; checked in every continuation branch.
    ''' </summary>
    Private m_bContinuePrint As Boolean = False
    Private m_eContinuePrintType As PrintType.Enum_ContinuePrintType
    Private m_nContinuePrintPageNumber As Integer
    Private m_nContinuePrintLineNumber As Integer
    ''' <summary>
    ''' Holds the line number as passed in, so InitPrint can recompute m_nContinuePrintLineNumber
    ''' from it on each run instead of from an already adjusted value.
    ''' </summary>
    Private m_nContinuePrintLineNumberSet As Integer
    Private m_bPrintSomePages As Boolean = False
    Private m_clsListRecordLocation As New List(Of PrintType.PrintLocation) '记录打印的记录的位置信息,目前只有住院医嘱使用
    Private m_clsListContinueInfoLocation As New List(Of PrintType.RecurPrintLocation) '记录打印的继续单信息的位置信息,目前只有住院医嘱使用
    Private m_bContinueInfoPrinted As Boolean
    ''' <summary>
    ''' Indexed by MyBase.nRecordIndex in PrintRecord, so in page-range mode it needs an entry for
    ''' every record that gets printed.
    ''' </summary>
    Private m_clsListRecurPrintLocation As New List(Of PrintType.RecurPrintLocation)
    ''' <summary>
    ''' Inclusive page range used by InitPageSettings, PrintPage and the two Query handlers.
    ''' </summary>
    Private m_nPageFrom As Integer
    Private m_nPageTo As Integer
    '*****
    Private m_strListContinuePrint As New List(Of String)
    '*****
    Protected ReadOnly Property bContinuePrint() As Boolean
        Get
            Return m_bContinuePrint
        End Get
    End Property
    Protected ReadOnly Property eContinuePrintType() As PrintType.Enum_ContinuePrintType
        Get
            Return m_eContinuePrintType
        End Get
    End Property
    Protected ReadOnly Property bContinueInfoPrinted() As Boolean
        Get
            Return m_bContinueInfoPrinted
        End Get
    End Property
    Protected ReadOnly Property strListContinuePrint() As List(Of String)
        Get
            Return m_strListContinuePrint
        End Get
    End Property
    Protected ReadOnly Property clsListRecurPrintLocation() As List(Of PrintType.RecurPrintLocation)
        Get
            Return m_clsListRecurPrintLocation
        End Get
    End Property

    ''' <summary>
    ''' The ByRef parameters receive the internal list objects themselves, so the next InitPrint,
    ''' which clears them, also empties what the caller holds.
    ''' </summary>
    Protected Overloads Sub Print(ByRef clsListRecordLocation As List(Of PrintType.PrintLocation), ByRef clsListContinueInfoLocation As List(Of PrintType.RecurPrintLocation))
        MyBase.Print()

        clsListRecordLocation = m_clsListRecordLocation
        clsListContinueInfoLocation = m_clsListContinueInfoLocation
    End Sub

    ''' <summary>
    ''' The caller's lists are replaced only when the preview reports bFinishPrint; otherwise they
    ''' keep their previous contents.
    ''' </summary>
    Protected Overloads Sub PrintPreview(ByVal Owner As System.Windows.Forms.IWin32Window, ByRef bFinishPrint As Boolean, ByRef clsListRecordLocation As List(Of PrintType.PrintLocation), ByRef clsListContinueInfoLocation As List(Of PrintType.RecurPrintLocation))
        PrintPreview(Owner, bFinishPrint, True)

        If bFinishPrint = True Then
            clsListRecordLocation = m_clsListRecordLocation
            clsListContinueInfoLocation = m_clsListContinueInfoLocation
        End If
    End Sub

    ''' <summary>
    ''' Leaves the location lists untouched; m_bContinueInfoPrinted is cleared in InitPrint instead.
    ''' </summary>
    Protected Overridable Sub Reset()
        m_bContinuePrint = False
        m_bPrintSomePages = False

        MyBase.nStartPrintPage = 0
        MyBase.nStartPrintLine = 0
        MyBase.ptListNotPrintLocation.Clear()

        MyBase.nStartPageNumber = 1
    End Sub

    ''' <summary>
    ''' nPageNumber becomes both the page number shown and the base start page number. The optional
    ''' values go straight to the base start page and line.
    ''' </summary>
    Protected Overridable Sub SetContinuePrint(ByVal nPageNumber As Integer, ByVal nLineNumber As Integer, ByVal eContinuePrintType As PrintType.Enum_ContinuePrintType, Optional ByVal nTempStartPrintPage As Integer = 0, Optional ByVal nTempStartPrintLine As Integer = 0)
        m_bContinuePrint = True
        m_eContinuePrintType = eContinuePrintType
        m_nContinuePrintPageNumber = nPageNumber
        m_nContinuePrintLineNumber = nLineNumber
        m_nContinuePrintLineNumberSet = nLineNumber

        MyBase.nStartPageNumber = nPageNumber
        MyBase.nStartPrintPage = nTempStartPrintPage
        MyBase.nStartPrintLine = nTempStartPrintLine
    End Sub

    Protected Overridable Sub SetPrintSomePages(ByVal nPageFrom As Integer, ByVal nPageTo As Integer, ByVal clsListRecurPrintLocation As List(Of PrintType.RecurPrintLocation))
        m_bPrintSomePages = True
        m_nPageFrom = nPageFrom
        m_nPageTo = nPageTo
        m_clsListRecurPrintLocation = clsListRecurPrintLocation
        For nIndex As Integer = 0 To m_clsListRecurPrintLocation.Count - 2
            If m_clsListRecurPrintLocation(nIndex).clsLocation.nEndPageNo = m_clsListRecurPrintLocation(nIndex + 1).clsLocation.nStartPageNo Then
                m_clsListRecurPrintLocation(nIndex).clsLocation.nEndLineNo = m_clsListRecurPrintLocation(nIndex + 1).clsLocation.nStartLineNo - 1
            End If
        Next
    End Sub

    Protected Overrides Sub PrintDynamicContent(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        If m_bContinuePrint AndAlso nPrintPageNumber = m_nContinuePrintPageNumber Then
            MyBase.nPrintedRowNumber += m_nContinuePrintLineNumber
            'init Print Start Position Point 内容的打印起点位置
            MyBase.ptPrintStartPos = _
                New Point(MyBase.ptPrintStartPos.X, _
                (MyBase.ptPrintStartPos.Y + _
                (m_nContinuePrintLineNumber * (MyBase.ftFont.Height + MyBase.sRowDistance))))
        End If

        '改模式：
        If m_bContinuePrint AndAlso (m_eContinuePrintType = PrintType.Enum_ContinuePrintType.Reform_ContinuePrint) AndAlso (Not m_bContinueInfoPrinted) Then

            ' Strictly greater, so at least one row remains for records after the continuation
            ' lines. With 30 rows per page, 27 used and 3 lines, they do not fit and the page is
            ' abandoned.
            If nRowCountPerPage - nPrintedRowNumber > m_strListContinuePrint.Count Then
                PrintContinueInfo(ev)
                m_bContinueInfoPrinted = True
            Else
                nPrintedRowNumber = 0
                nPrintPageNumber += 1
                If Not ev Is Nothing Then
                    ev.HasMorePages = True
                Else
                    ' Without a Graphics (a counting pass), there is no HasMorePages to set, so
                    ' the next page is processed by calling PrintPage directly.
                    PrintPage(Nothing, Nothing)
                End If

                Exit Sub
            End If
        End If

        MyBase.PrintDynamicContent(ev)
    End Sub

    Protected Overrides Sub InitPrint()
        MyBase.InitPrint()

        If nStartPrintLine > nRowCountPerPage Then m_nContinuePrintLineNumber = m_nContinuePrintLineNumberSet - (Int(nStartPrintLine Mod nRowCountPerPage) + Int((nStartPrintLine \ nRowCountPerPage - 1) * nRowCountPerPage))
        ' Continuation takes priority over page-range mode, whose first location supplies the
        ' start page. Otherwise the base start page is used.
        If m_bContinuePrint Then
            nPrintPageNumber = m_nContinuePrintPageNumber
        ElseIf m_bPrintSomePages AndAlso m_clsListRecurPrintLocation.Count > 0 Then
            nPrintPageNumber = m_clsListRecurPrintLocation(0).clsLocation.nStartPageNo
        Else
            nPrintPageNumber = nStartPageNumber
        End If

        m_clsListRecordLocation.Clear()
        m_clsListContinueInfoLocation.Clear()
        m_bContinueInfoPrinted = False
    End Sub

    ''' <summary>
    ''' Pages outside the inclusive range get bPrintPage False; every other page gets True.
    ''' </summary>
    Protected Overrides Sub InitPageSettings()
        MyBase.InitPageSettings()   '继续单信息的打印起点应该不需要改变
        If m_bPrintSomePages Then
            If nPrintPageNumber < m_nPageFrom OrElse nPrintPageNumber > m_nPageTo Then
                bPrintPage = False
                Exit Sub
            End If
        End If

        bPrintPage = True
    End Sub

    Protected Overrides Sub PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        InitPageSettings()
        Dim nPrintedRowCount As Integer

        ' On the continuation page the header is laid out with no Graphics, so it is not drawn
        ' again. MyBase.PrintPage is bypassed and only the dynamic content path runs.
        If m_bContinuePrint AndAlso nPrintPageNumber = m_nContinuePrintPageNumber Then
            PrintColumnName(Nothing, nPrintedRowCount)

            PrintDynamicContent(ev)
            Exit Sub
        End If

        ' Pages outside the range take the same path, so rows are still counted and the page
        ' numbers stay in step.
        If m_bPrintSomePages Then
            If nPrintPageNumber < m_nPageFrom OrElse nPrintPageNumber > m_nPageTo Then
                PrintColumnName(Nothing, nPrintedRowCount)
                PrintDynamicContent(ev)
                Exit Sub
            End If
        End If

        MyBase.PrintPage(sender, ev)
    End Sub

    ''' <summary>
    ''' Each line is drawn half a row distance below the current start point and then advances one
    ''' row. Counters and locations are updated even when ev is Nothing, so a counting pass matches
    ''' the real one.
    ''' </summary>
    Private Sub PrintContinueInfo(ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        For nIndex As Integer = 0 To m_strListContinuePrint.Count - 1
            Dim ptTemp As Point
            Dim bNeedPrint As Boolean
            Dim clsPrintLocation As PrintType.PrintLocation

            ptTemp = New Point(MyBase.ptPrintStartPos.X, MyBase.ptPrintStartPos.Y + (MyBase.sRowDistance / 2))
            If Not ev Is Nothing Then ev.Graphics.DrawString(m_strListContinuePrint(nIndex), MyBase.ftFont, Brushes.Black, ptTemp)
            MyBase.nPrintedRowNumber += 1

            'Print Start Position Point 内容的打印起点位置
            MyBase.ptPrintStartPos = _
                New Point(MyBase.ptPrintStartPos.X, _
                    (MyBase.ptPrintStartPos.Y + MyBase.ftFont.Height + MyBase.sRowDistance))

            If Not ev Is Nothing Then
                ' Lines containing this text get two underlines, from X+3 to X+113 and from X+123
                ' to X+223, leaving a 10-unit gap.
                If m_strListContinuePrint(nIndex).Contains("重整以上医嘱") Then
                    Dim pt1 As PointF
                    Dim pt2 As PointF
                    pt1 = New PointF(ptTemp.X + 3, ptTemp.Y + MyBase.ftFont.Height)
                    pt2 = New PointF(pt1.X + 110, pt1.Y)
                    ev.Graphics.DrawLine(Pens.Black, pt1, pt2)
                    pt1.X = pt1.X + 120
                    pt2.X = pt1.X + 100
                    ev.Graphics.DrawLine(Pens.Black, pt1, pt2)
                End If
            End If

            ' Start and end are the same page and row because each line fills one row.
            clsPrintLocation = New PrintType.PrintLocation(nPrintPageNumber, nPrintedRowNumber, nPrintPageNumber, nPrintedRowNumber)
            m_clsListContinueInfoLocation.Add(New PrintType.RecurPrintLocation(clsPrintLocation, m_strListContinuePrint(nIndex)))

            bNeedPrint = True '初始化是True
            If m_bContinuePrint AndAlso nPrintPageNumber = m_nContinuePrintPageNumber Then bNeedPrint = False
            ' The record line call is skipped on the continuation page, where the sheet already
            ' has its rules.
            If nPrintPageNumber <> m_nContinuePrintPageNumber Then
                PrintRecordLine(ev, m_strListContinuePrint.Count, True, bNeedPrint)
            End If

        Next
    End Sub

    Protected Overrides Function PrintRecord(ByVal drPrintRow As System.Data.DataRow, ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByRef nPrintedRowCount As Integer, Optional ByVal clsPrintLocation As PrintType.PrintLocation = Nothing) As Boolean
        If m_bPrintSomePages Then
            ' A full page returns False with no rows printed, so the record waits for the next
            ' page.
            If MyBase.nPrintedRowNumber = MyBase.nRowCountPerPage Then
                nPrintedRowCount = 0
                Return False
            End If
            If Not MyBase.bCrossPage Then '不是分页打印
                Dim nLineY As Single = MyBase.ptPrintStartPos.Y + (m_clsListRecurPrintLocation(MyBase.nRecordIndex).clsLocation.nStartLineNo - MyBase.nPrintedRowNumber - 1) * (MyBase.ftFont.Height + MyBase.sRowDistance)
                MyBase.nPrintedRowNumber = m_clsListRecurPrintLocation(MyBase.nRecordIndex).clsLocation.nStartLineNo - 1
                MyBase.ptPrintStartPos = New Point(MyBase.ptPrintStartPos.X, nLineY) '文字在下面一点位置显示
            End If

            '如果有继续单信息的话,要打印出来
            If (Not String.IsNullOrEmpty(m_clsListRecurPrintLocation(MyBase.nRecordIndex).strContinueInfo)) AndAlso m_clsListRecurPrintLocation(MyBase.nRecordIndex).clsLocation.nStartPageNo >= m_nPageFrom AndAlso m_clsListRecurPrintLocation(MyBase.nRecordIndex).clsLocation.nEndPageNo <= m_nPageTo Then
                Dim ptStartPos As PointF = New PointF(MyBase.ptPrintStartPos.X, MyBase.ptPrintStartPos.Y + (MyBase.sRowDistance / 2))
                If Not ev Is Nothing Then
                    ev.Graphics.DrawString(m_clsListRecurPrintLocation(MyBase.nRecordIndex).strContinueInfo, MyBase.ftFont, Brushes.Black, ptStartPos)
                    MyBase.nPrintedRowNumber += 1
                    'Print Start Position Point 内容的打印起点位置
                    MyBase.ptPrintStartPos = New Point(MyBase.ptPrintStartPos.X, MyBase.ptPrintStartPos.Y + (MyBase.ftFont.Height + MyBase.sRowDistance))

                    If m_clsListRecurPrintLocation(MyBase.nRecordIndex).strContinueInfo.Contains("重整以上医嘱") Then
                        Dim pt1, pt2 As Point
                        pt1 = New Point(ptStartPos.X + 3, ptStartPos.Y + MyBase.ftFont.Height)
                        pt2 = New Point(pt1.X + 110, pt1.Y)
                        ev.Graphics.DrawLine(Pens.Black, pt1, pt2)
                        pt1.X = pt1.X + 120
                        pt2.X = pt1.X + 100
                        ev.Graphics.DrawLine(Pens.Black, pt1, pt2)
                    End If

                    PrintRecordLine(ev, 1, True)
                End If

                Return True
            End If
        End If

        ' Read before the base call, so it reflects whether this call continues a record already
        ' split from the previous page.
        Dim bCrossPage As Boolean = MyBase.bCrossPage
        Dim bOver As Boolean

        If m_bPrintSomePages Then
            clsPrintLocation = m_clsListRecurPrintLocation(MyBase.nRecordIndex).clsLocation
            bOver = MyBase.PrintRecord(drPrintRow, ev, nPrintedRowCount, clsPrintLocation)
        ElseIf Not clsPrintLocation Is Nothing Then
            bOver = MyBase.PrintRecord(drPrintRow, ev, nPrintedRowCount, clsPrintLocation)
        Else
            bOver = MyBase.PrintRecord(drPrintRow, ev, nPrintedRowCount)
        End If

        If Not bCrossPage AndAlso nPrintedRowCount > 0 Then '表示该记录第一次打印
            m_clsListRecordLocation.Add(New PrintType.PrintLocation())
            m_clsListRecordLocation(m_clsListRecordLocation.Count - 1).nStartPageNo = nPrintPageNumber
            ' The first row is derived from the rows just printed. For example, 3 rows ending at
            ' row 12 give a start line of 10.
            m_clsListRecordLocation(m_clsListRecordLocation.Count - 1).nStartLineNo = MyBase.nPrintedRowNumber - nPrintedRowCount + 1
        End If
        ' The end page and line are written to the most recent entry, the one the record that just
        ' finished belongs to.
        If bOver AndAlso m_clsListRecordLocation.Count > 0 Then
            m_clsListRecordLocation(m_clsListRecordLocation.Count - 1).nEndPageNo = nPrintPageNumber
            m_clsListRecordLocation(m_clsListRecordLocation.Count - 1).nEndLineNo = MyBase.nPrintedRowNumber
        End If

        Return bOver
    End Function

    Private Sub PrintOrder_QueryPrintRecordLine(ByRef bCallPrintRecordLine As Boolean, ByRef bPrintRecordLine As Boolean) Handles MyBase.QueryPrintRecordLine
        ' Outside the page range, PrintRecordLine is not called at all.
        If m_bPrintSomePages AndAlso (nPrintPageNumber < m_nPageFrom OrElse nPrintPageNumber > m_nPageTo) Then
            bCallPrintRecordLine = False
        Else
            bCallPrintRecordLine = True
        End If

        If m_bContinuePrint AndAlso nPrintPageNumber = m_nContinuePrintPageNumber Then
            bPrintRecordLine = False '只有继续单信息中不打印记录间分隔线
        Else
            bPrintRecordLine = True
        End If
    End Sub

    '是否换页
    Private Sub PrintOrder_QueryChangePage(ByRef bChangePage As Boolean) Handles MyBase.QueryChangePage
        ' The test uses <= m_nPageFrom, so no page change is requested on the first page of the
        ' range. With range 3 to 5, only pages 4 and 5 return True.
        If m_bPrintSomePages Then
            If nPrintPageNumber <= m_nPageFrom OrElse nPrintPageNumber > m_nPageTo Then
                bChangePage = False
                Exit Sub
            End If
        End If
        bChangePage = True
    End Sub

End Class
End Namespace

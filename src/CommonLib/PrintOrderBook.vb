' Builds and draws a printed order-book grid from the rows of an OrderBookDataTable, on top of the
' PrintSpecialTable printing base. InitPrintData turns each source row into a 15-column display
' row and merges the result into the base dsDataSource. In each display row, cells that repeat the
' previous record's key columns are blanked so that a group shows its values only once.
' ReInitFirstRecord refills those blanked cells when a record is the first on a page.
' PrintColumnNameLine draws the header box. PrintRecordLine runs once per printed record: it draws
' the cell borders, leaves borders open inside merged groups, draws a bracket-shaped flag beside
' grouped records and moves the row cursor down. m_ePreSignType carries the flag chosen in one
' PrintRecordLine call into the next, so a record's flag depends on the record drawn just before
' it.
Imports System.Drawing
Imports System.Drawing.Printing

Namespace CommonLib
Public Class PrintOrderBook
    Inherits PrintSpecialTable

#Region "Member"
    '数据源 - 某患者住院号(病人ID)的所有医嘱记录
    Private m_dtDataSource As OrderBookDataTable = New OrderBookDataTable()
    ''' <summary>
    ''' 数据源 - 某患者住院号(病人ID)的所有医嘱记录
    ''' </summary>
    Public Property dtDataSource() As OrderBookDataTable
        Get
            Return m_dtDataSource
        End Get
        Set(ByVal value As OrderBookDataTable)
            m_dtDataSource = value
        End Set
    End Property

    '医嘱符的宽度
    Private m_nOrderFlagWidth As Integer = 7

    '前一个标志类型，用来决定这一行的signtype
    Private m_ePreSignType As PrintType.Enum_SignType = PrintType.Enum_SignType.NoSign

#End Region

#Region "Function"

    '设置续打参数
    Public Overloads Sub SetContinuePrint(ByVal nPageNumber As Integer, ByVal nLineNumber As Integer, _
                                ByVal eContinuePrintType As PrintType.Enum_ContinuePrintType)
        ' Forwards to the five-argument base overload, passing 0 for its last two arguments.
        MyBase.SetContinuePrint(nPageNumber, nLineNumber, eContinuePrintType, 0, 0)
    End Sub

    ''' <summary>
    ''' Only calls the base Reset; m_ePreSignType and m_dtDataSource keep their current values.
    ''' </summary>
    Public Overloads Sub Reset()
        '调用基类的方法
        MyBase.Reset()
    End Sub

    '打印列名行
    Protected Overrides Sub PrintColumnNameLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nMaxRowNumber As Integer)
        ' Without event arguments there is no Graphics to draw on, so nothing is drawn.
        If ev Is Nothing Then
            Exit Sub
        End If

        Dim ptStart As New PointF
        Dim ptEnd As PointF
        Dim i As Integer

        '为列属性时
        '画第一个标题行
        ptStart.X = ptPrintStartPos.X
        ' nColumnStartPos is the top edge of the header band; the whole header box is measured
        ' down from it.
        ptStart.Y = nColumnStartPos
        ptEnd.X = ptPrintStartPos.X + szPrintSize.Width
        ptEnd.Y = ptStart.Y
        '画第一横线
        ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
        ' When bPrintTitle is set, a second rule is drawn 4 units above the first, so the header
        ' has a doubled top line.
        If bPrintTitle Then
            '设置为延续标题
            ev.Graphics.DrawLine(Pens.Black, New PointF(ptStart.X, ptStart.Y - 4), New Point(CInt(ptEnd.X), CInt(ptEnd.Y - 4)))
        End If

        ' Header height is the font height times the number of header text rows plus nDistance.
        ' For example, font height 12, 2 rows and nDistance 4 put the second rule 28 units below
        ' the first.
        ptStart.Y += clsColumnHeads.ftFont.Height * nMaxRowNumber + clsColumnHeads.nDistance
        ptEnd.Y = ptStart.Y
        '画第二横线
        ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)

        ptStart.Y = nColumnStartPos
        ptEnd.Y = nColumnStartPos + clsColumnHeads.ftFont.Height * nMaxRowNumber + clsColumnHeads.nDistance
        '画第一竖线
        ptStart.X = ptPrintStartPos.X
        ptEnd.X = ptStart.X
        ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
        '画剩余的竖线
        '列头
        For i = 0 To clsColumnHeads.clsListColumnHead.Count - 1
            ' sWidth is a fraction of the printable width, and X accumulates across columns. With
            ' width 700 and fractions 0.1 and 0.2, the lines fall at +70 and +210.
            ptStart.X += clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width
            ptEnd.X = ptStart.X
            ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
        Next
    End Sub

    '打印一行记录开始前的处理：
    '如果需要打印重复打印，则先打印重复值
    '打印行线
    '参数
    '   ev              事件
    '   nPrintedRowNumber      记录所占的行数
    '   bNeedPrintLine  是否需要打印行线(不打印内容和单行连字符)
    '   bRecordPrinted 记录是否打印完
    Protected Overrides Sub PrintRecordLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nPrintedRowNumber As Integer, ByVal bRecordPrinted As Boolean, Optional ByVal bNeedPrintLine As Boolean = True)
        ' The parameter nPrintedRowNumber is the number of rows this record takes.
        ' Me.nPrintedRowNumber is the page-level count of rows used so far. With no rows (or no
        ' ev) nothing is drawn, but a finished record still reserves a spacer row when the next
        ' record's column 4 differs.
        If ev Is Nothing OrElse nPrintedRowNumber = 0 Then
            '行数为0，表示记录没有与其他记录连度，不用打印行线:单行连度
            If bRecordPrinted Then  '如果记录打印完，那么要准备下一行的打印
                ' Reserves one empty row between records whose column 4 differs, as long as the
                ' page still has rows left. Here that row is only skipped, not outlined.
                If Me.nPrintedRowNumber < nRowCountPerPage AndAlso nRecordIndex + 1 < m_dtDataSource.Rows.Count _
                        AndAlso m_dtDataSource.Rows(nRecordIndex)(4) _
                        <> m_dtDataSource.Rows(nRecordIndex + 1)(4) Then

                    '多行表格一行结束：行数加1，光标加一行的位置
                    Me.nPrintedRowNumber += 1
                    ' ptPrintStartPos is moved down by one row pitch, font height plus
                    ' sRowDistance.
                    Me.ptPrintStartPos = New PointF(Me.ptPrintStartPos.X, Me.ptPrintStartPos.Y + Me.ftFont.Height + Me.sRowDistance)
                End If
            End If
            Exit Sub
        End If

        '判断这一行的符号
        '   3个符号，首单、中单、尾单，显示的顺序是
        'NoSign:     A-首单、
        '           
        'TopSign:            B-中单、 C-尾单、A-首单
        'MiddleSign:         B-中单
        'BottomSign:
        Dim bPreviousSame As Boolean = False      '与前相同
        ' Group membership for the flag: a neighbouring record counts as the same when both column
        ' 4 and column 0 match the current one.
        If nRecordIndex - 1 >= 0 _
            AndAlso (m_dtDataSource.Rows(nRecordIndex - 1)(4).ToString() = m_dtDataSource.Rows(nRecordIndex)(4).ToString() _
             AndAlso m_dtDataSource.Rows(nRecordIndex - 1)(0).ToString() = m_dtDataSource.Rows(nRecordIndex)(0).ToString()) Then
            bPreviousSame = True
        End If
        Dim bNextSame As Boolean = False        '与后相同
        If nRecordIndex + 1 <= dtDataSource.Rows.Count - 1 _
            AndAlso (m_dtDataSource.Rows(nRecordIndex + 1)(4).ToString() = m_dtDataSource.Rows(nRecordIndex)(4).ToString() _
             AndAlso m_dtDataSource.Rows(nRecordIndex + 1)(0).ToString() = m_dtDataSource.Rows(nRecordIndex)(0).ToString()) Then
            bNextSame = True
        End If
        Dim eSignType As PrintType.Enum_SignType = PrintType.Enum_SignType.NoSign
        ' Example with a group of three records A, B, C: A (next same only) gets TopSign, B (both
        ' same) gets MiddleSign, and C (previous same only) gets BottomSign. If C runs over the
        ' page and is not yet finished, it gets MiddleSign so the bracket continues on the next
        ' page.
        If Not bPreviousSame AndAlso bNextSame Then
            '前面不同，后面相同，那么此行符号，如果前行为ToSign时，此行为MiddleSign；前行为MiddleSign时，这一行为TopSign
            If m_ePreSignType = PrintType.Enum_SignType.TopSign Then '首单
                eSignType = PrintType.Enum_SignType.MiddleSign      'B
            Else
                eSignType = PrintType.Enum_SignType.TopSign         'D
            End If
        ElseIf bPreviousSame AndAlso bNextSame Then
            '前后都相同，那么符号为 MiddleSign
            eSignType = PrintType.Enum_SignType.MiddleSign          'E
        ElseIf bPreviousSame AndAlso Not bNextSame Then
            '前面相同，后面不同
            If bRecordPrinted Then  '记录打印完
                eSignType = PrintType.Enum_SignType.BottomSign      'F
            Else                    '记录未打印完，则应该与下页衔接
                eSignType = PrintType.Enum_SignType.MiddleSign      'E
            End If
        Else
            '没有符号
            eSignType = PrintType.Enum_SignType.NoSign              'G
        End If

        Dim ptStart As New PointF
        Dim ptEnd As PointF
        Dim ptFlag As PointF
        Dim i As Integer

        '如果是一页的第一个记录，可能已经打印了其他行。那么需要先画第一根竖线。甚至第一条横线
        If nRecordIndex = 0 AndAlso Me.nPrintedRowNumber <> nPrintedRowNumber Then
            '画第一根竖线：将光标移到到首横线
            ptStart.X = Me.ptPrintStartPos.X
            ptStart.Y = Me.ptPrintStartPos.Y - nPrintedRowNumber * (Me.ftFont.Height + Me.sRowDistance)
            ptEnd.X = ptStart.X + Me.szPrintSize.Width
            ptEnd.Y = ptStart.Y
            ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
        End If

        ' Bottom border of the record, drawn one column segment at a time so that single cells can
        ' stay open where the next record continues a merged group.
        ptStart = Me.ptPrintStartPos
        ptEnd.Y = ptStart.Y
        '画中间竖线
        For i = 0 To clsColumnHeads.clsListColumnHead.Count - 1
            If i > 0 Then
                ptStart.X += clsColumnHeads.clsListColumnHead(i - 1).sWidth * szPrintSize.Width
            End If
            ptEnd.X = ptStart.X + clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width

            Dim bDraw As Boolean = True
            ' Borders are opened only for finished records on a page that is not yet full; on a
            ' full page every segment is drawn. Each case lists the source columns that must all
            ' match the next record for that column's line to be left out.
            If bRecordPrinted AndAlso Me.nPrintedRowNumber <> nRowCountPerPage Then
                '记录打印完
                Select Case i
                    Case 0
                        '与后一个记录是否相同
                        If nRecordIndex + 1 < m_dtDataSource.Rows.Count _
                                AndAlso m_dtDataSource.Rows(nRecordIndex)(4).ToString() = m_dtDataSource.Rows(nRecordIndex + 1)(4).ToString() _
                                AndAlso m_dtDataSource.Rows(nRecordIndex)(2).ToString() = m_dtDataSource.Rows(nRecordIndex + 1)(2).ToString() Then
                            bDraw = False
                        End If
                    Case 1, 8
                        '与后一个记录是否相同
                        If nRecordIndex + 1 < m_dtDataSource.Rows.Count _
                                AndAlso m_dtDataSource.Rows(nRecordIndex)(4).ToString() = m_dtDataSource.Rows(nRecordIndex + 1)(4).ToString() _
                                AndAlso m_dtDataSource.Rows(nRecordIndex)(2).ToString() = m_dtDataSource.Rows(nRecordIndex + 1)(2).ToString() _
                                AndAlso m_dtDataSource.Rows(nRecordIndex)(3).ToString() = m_dtDataSource.Rows(nRecordIndex + 1)(3).ToString() Then
                            bDraw = False
                        End If
                    Case 2, 3
                        '与后一个记录是否相同
                        If nRecordIndex + 1 < m_dtDataSource.Rows.Count _
                                AndAlso m_dtDataSource.Rows(nRecordIndex)(4).ToString() = m_dtDataSource.Rows(nRecordIndex + 1)(4).ToString() Then
                            bDraw = False
                        End If
                    Case 7
                        '与后一个记录是否相同
                        If nRecordIndex + 1 < m_dtDataSource.Rows.Count _
                                AndAlso m_dtDataSource.Rows(nRecordIndex)(4).ToString() = m_dtDataSource.Rows(nRecordIndex + 1)(4).ToString() _
                                AndAlso m_dtDataSource.Rows(nRecordIndex)(2).ToString() = m_dtDataSource.Rows(nRecordIndex + 1)(2).ToString() _
                                AndAlso m_dtDataSource.Rows(nRecordIndex)(10).ToString() = m_dtDataSource.Rows(nRecordIndex + 1)(10).ToString() Then
                            bDraw = False
                        End If
                    ' Covers every column not named above, using column 4 plus column 0, the same
                    ' keys as the flag grouping.
                    Case Else
                        '与后一个记录是否相同
                        If nRecordIndex + 1 < m_dtDataSource.Rows.Count _
                                AndAlso m_dtDataSource.Rows(nRecordIndex)(4).ToString() = m_dtDataSource.Rows(nRecordIndex + 1)(4).ToString() _
                                AndAlso m_dtDataSource.Rows(nRecordIndex)(0).ToString() = m_dtDataSource.Rows(nRecordIndex + 1)(0).ToString() Then
                            bDraw = False
                        End If
                End Select
            End If

            If bDraw Then
                ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
            End If
        Next

        '记录打印完，要打印上底线
        ptStart.X = Me.ptPrintStartPos.X
        ptStart.Y = Me.ptPrintStartPos.Y - nPrintedRowNumber * (Me.ftFont.Height + Me.sRowDistance)
        ptEnd.X = ptStart.X
        ptEnd.Y = Me.ptPrintStartPos.Y
        ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
        '画剩余的竖线
        For i = 0 To clsColumnHeads.clsListColumnHead.Count - 1
            ptStart.X += clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width
            ptEnd.X = ptStart.X
            ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
        Next

        '在边缘画医嘱标志
        '确定线的上限
        ptStart.X = Me.ptPrintStartPos.X
        ' The flag's x position is the left edge of the ninth column, found by summing the first
        ' eight clsListColumnStyle widths (not clsColumnHeads widths).
        For i = 0 To 7
            ptStart.X += clsListColumnStyle(i).sWidth * szPrintSize.Width
        Next
        ptStart.Y = Me.ptPrintStartPos.Y - nPrintedRowNumber * (Me.ftFont.Height + Me.sRowDistance)
        ptFlag = ptStart
        ' The 2-unit pen is used only for the flag and is disposed after the flag is drawn.
        Dim pn As New Pen(Color.Black, 2)
        If eSignType = PrintType.Enum_SignType.TopSign Then    'J-首单,C
            '画一个横线。低于列样式之上
            Dim bDraw As Boolean = True     '是否可以画
            Dim nLineIndex As Integer = 0
            '检查位置：最后一个记录的中心是否小于当前的行。如果是不画
            If Not Me.nListStringRightLoc Is Nothing AndAlso Me.nListStringRightLoc.Count > 0 Then
                If ptStart.X <= Me.nListStringRightLoc(nListStringRightLoc.Count - 1) _
                    AndAlso Me.nListStringRightLoc.Count = nPrintedRowNumber Then
                    '最后一行我们要确认结尾，所以向上脱行
                    bDraw = False
                End If

                ' Finds the first line whose value lies left of the flag. If there is none,
                ' nLineIndex ends equal to Count, and the loop below it then draws no strokes.
                For nLineIndex = 0 To nListStringRightLoc.Count - 1
                    If ptStart.X > nListStringRightLoc(nLineIndex) Then
                        '找到最后一个记录在这行的中心
                        Exit For
                    End If
                Next
            End If

            If Not bDraw Then
                '更新标记
                eSignType = PrintType.Enum_SignType.NoSign
            Else
                ' The bracket top sits at the middle of line nLineIndex. With font 12, gap 4 and
                ' nLineIndex 1, it is 24 units below the record top. From there a short arm goes
                ' right, then a half-height stroke goes down, then one full-height stroke is drawn
                ' for each remaining line.
                ptEnd.Y = ptStart.Y + (Me.sRowDistance + Me.ftFont.Height) * (nLineIndex + 0.5)
                ptStart.Y = ptEnd.Y
                ptEnd.X = ptStart.X + Me.m_nOrderFlagWidth
                ev.Graphics.DrawLine(pn, ptStart, ptEnd)
                ptStart.X = ptEnd.X
                ptStart.Y = ptEnd.Y - 1

                '向下画竖线
                ptEnd.Y += Me.ftFont.Height / 2
                ev.Graphics.DrawLine(pn, ptStart, ptEnd)

                For i = nLineIndex + 1 To nPrintedRowNumber - 1

                    ptStart.X = ptEnd.X
                    ptStart.Y = ptEnd.Y + Me.sRowDistance

                    ptEnd.X = ptStart.X
                    ptEnd.Y = ptStart.Y + Me.ftFont.Height
                    ev.Graphics.DrawLine(pn, ptStart, ptEnd)
                Next
            End If
        ElseIf eSignType = PrintType.Enum_SignType.MiddleSign Then 'B-中单
            ' MiddleSign draws one font-high vertical stroke per line, starting half a row gap
            ' below the top of the line. Lines whose recorded x reaches the flag are skipped.
            For i = 0 To nPrintedRowNumber - 1
                ptStart.X = ptFlag.X + Me.m_nOrderFlagWidth
                ptStart.Y = ptFlag.Y + Me.sRowDistance / 2 + i * (Me.ftFont.Height + Me.sRowDistance)
                '画竖线
                ptEnd.X = ptStart.X
                ptEnd.Y = ptStart.Y + Me.ftFont.Height

                If Not Me.nListStringRightLoc Is Nothing AndAlso Me.nListStringRightLoc.Count > i AndAlso ptStart.X <= Me.nListStringRightLoc(i) Then
                    Continue For
                End If
                ev.Graphics.DrawLine(pn, ptStart, ptEnd)
            Next
        ElseIf eSignType = PrintType.Enum_SignType.BottomSign Then 'F-尾单
            ' BottomSign uses the same strokes for all lines but the last. It then ends with a
            ' stroke of half the font height plus 2 and an arm back to the left, which closes the
            ' bracket.
            If nPrintedRowNumber >= 2 Then
                For i = 0 To nPrintedRowNumber - 2
                    ptStart.X = ptFlag.X + Me.m_nOrderFlagWidth
                    ptStart.Y = ptFlag.Y + Me.sRowDistance / 2 + i * (Me.ftFont.Height + Me.sRowDistance)
                    '画竖线
                    ptEnd.X = ptStart.X
                    ptEnd.Y = ptStart.Y + Me.ftFont.Height

                    If Not Me.nListStringRightLoc Is Nothing AndAlso Me.nListStringRightLoc.Count > i AndAlso ptStart.X <= Me.nListStringRightLoc(i) Then
                        Continue For
                    End If
                    ev.Graphics.DrawLine(pn, ptStart, ptEnd)
                Next

                ' ptEnd comes from the last loop pass even when that pass was skipped, so the
                ' closing stroke always starts one row gap below where the previous line's stroke
                ' would end.
                ptStart.X = ptEnd.X
                ptStart.Y = ptEnd.Y + Me.sRowDistance
            Else
                '没有画中线
                ptStart.X += Me.m_nOrderFlagWidth
                ptStart.Y += Me.sRowDistance / 2
            End If
            ptEnd.X = ptStart.X
            ptEnd.Y = ptStart.Y + Me.ftFont.Height / 2 + 2
            '向下画一个竖线
            ev.Graphics.DrawLine(pn, ptStart, ptEnd)

            '画一个横线。低于列样式之上
            ptEnd.Y = ptEnd.Y - 1
            ptStart.X = ptEnd.X - Me.m_nOrderFlagWidth
            ptStart.Y = ptEnd.Y
            ev.Graphics.DrawLine(pn, ptStart, ptEnd)
        End If
        pn.Dispose()
        ' Kept for the next call, including the NoSign downgrade from the TopSign branch.
        m_ePreSignType = eSignType

        '如果记录打印完，并且行未打印完，那么打印行下底线
        '逻辑是：没有超出最大行，下一个记录的第5列不同
        If bRecordPrinted AndAlso Me.nPrintedRowNumber < nRowCountPerPage _
                                AndAlso nRecordIndex + 1 < m_dtDataSource.Rows.Count AndAlso _
                                m_dtDataSource.Rows(nRecordIndex)(4) <> _
                                m_dtDataSource.Rows(nRecordIndex + 1)(4) Then

            '跳到下一行，并打印上底线
            Me.nPrintedRowNumber += 1
            Me.ptPrintStartPos = New PointF(Me.ptPrintStartPos.X, Me.ptPrintStartPos.Y + Me.ftFont.Height + Me.sRowDistance)

            ptStart.X = Me.ptPrintStartPos.X
            ptStart.Y = Me.ptPrintStartPos.Y - 1 * (Me.ftFont.Height + Me.sRowDistance)
            ptEnd.X = ptStart.X
            ptEnd.Y = Me.ptPrintStartPos.Y

            ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)

            '画剩余的竖线
            For i = 0 To clsColumnHeads.clsListColumnHead.Count - 1
                ptStart.X += clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width
                ptEnd.X = ptStart.X
                ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
            Next

            '画底线
            ptStart = New PointF(Me.ptPrintStartPos.X, Me.ptPrintStartPos.Y)
            ptEnd = New PointF(ptStart.X + Me.szPrintSize.Width, ptStart.Y)
            ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
        End If

        ' After the last record in the table is finished, the page-level row count (spacer rows
        ' included) is written as "第n行". The text ends exactly at the grid's left border and sits
        ' on the last printed row.
        If nRecordIndex = Me.m_dtDataSource.Rows.Count - 1 Then '最后一个记录打印时，打印行数X行
            If bRecordPrinted AndAlso Not ev Is Nothing Then '向左打印行数
                Dim sPrintText As String = "第" & Me.nPrintedRowNumber & "行"
                ' Subtracting the measured text width from the left border right-aligns the label
                ' against the grid.
                ptStart.X = Me.ptPrintStartPos.X - ev.Graphics.MeasureString(sPrintText, Me.ftFont).Width
                ptStart.Y = Me.ptPrintStartPos.Y - Me.ftFont.Height - sRowDistance / 2
                ev.Graphics.DrawString(sPrintText, Me.ftFont, Brushes.Black, ptStart)
            End If
        End If
    End Sub

#End Region

#Region "数据填充"

    Protected Overrides Sub InitPrintData()
        bPrintPageCount = True

        ' The display table has 15 positional columns, filled by index below; its layout differs
        ' from the source table's.
        Dim dataSource1 As DataTable = New DataTable()
        For i As Integer = 0 To 14
            dataSource1.Columns.Add()
        Next
        Dim dr1 As DataRow

        For i As Integer = 0 To dtDataSource.Rows.Count - 1
            dr1 = dataSource1.NewRow()

            '开始时间
            If i - 1 >= 0 _
                AndAlso m_dtDataSource.Rows(i)(4).ToString() = m_dtDataSource.Rows(i - 1)(4).ToString() _
             AndAlso m_dtDataSource.Rows(i)(2).ToString() = m_dtDataSource.Rows(i - 1)(2).ToString() Then
                dr1(0) = String.Empty
            Else
                ' Substring(5) drops the first five characters: a 16-character value keeps its
                ' last 11. Values of five characters or fewer are copied whole.
                If dtDataSource.Rows(i)(2).ToString().Length > 5 Then
                    dr1(0) = dtDataSource.Rows(i)(2).ToString().Substring(5)
                Else
                    dr1(0) = dtDataSource.Rows(i)(2).ToString()
                End If
            End If
            '患者
            If i - 1 >= 0 _
                AndAlso m_dtDataSource.Rows(i)(4).ToString() = m_dtDataSource.Rows(i - 1)(4).ToString() _
             AndAlso m_dtDataSource.Rows(i)(2).ToString() = m_dtDataSource.Rows(i - 1)(2).ToString() _
             AndAlso m_dtDataSource.Rows(i)(3).ToString() = m_dtDataSource.Rows(i - 1)(3).ToString() Then
                dr1(1) = String.Empty
            Else
                dr1(1) = dtDataSource.Rows(i)(3)
            End If
            '床号
            If i - 1 >= 0 _
                AndAlso m_dtDataSource.Rows(i)(4).ToString() = m_dtDataSource.Rows(i - 1)(4).ToString() Then
                dr1(2) = String.Empty
                dr1(3) = String.Empty
            Else
                dr1(2) = dtDataSource.Rows(i)(4)
                dr1(3) = dtDataSource.Rows(i)(5)
            End If
            ' Display columns 4, 5 and 8 are always empty.
            dr1(4) = String.Empty
            dr1(5) = String.Empty
            '序号
            dr1(6) = dtDataSource.Rows(i)(6)
            '医嘱名称
            dr1(7) = dtDataSource.Rows(i)(7)
            dr1(8) = String.Empty
            ' The doctor columns are blanked on the same keys (4 and 0) that PrintRecordLine uses
            ' to group records under one flag.
            If i - 1 >= 0 _
                AndAlso m_dtDataSource.Rows(i)(4).ToString() = m_dtDataSource.Rows(i - 1)(4).ToString() _
                AndAlso m_dtDataSource.Rows(i)(0).ToString() = m_dtDataSource.Rows(i - 1)(0).ToString() Then
                dr1(9) = String.Empty
                dr1(10) = String.Empty
            Else
                '创建医生
                dr1(9) = dtDataSource.Rows(i)(8)
                dr1(10) = dtDataSource.Rows(i)(9)
            End If
            '核对者
            If i - 1 >= 0 _
                AndAlso m_dtDataSource.Rows(i)(4).ToString() = m_dtDataSource.Rows(i - 1)(4).ToString() _
                AndAlso m_dtDataSource.Rows(i)(2).ToString() = m_dtDataSource.Rows(i - 1)(2).ToString() _
                AndAlso m_dtDataSource.Rows(i)(10).ToString() = m_dtDataSource.Rows(i - 1)(10).ToString() Then
                dr1(11) = String.Empty
            Else
                dr1(11) = dtDataSource.Rows(i)(10)
            End If
            '类型
            dr1(12) = dtDataSource.Rows(i)(11)
            '医嘱内容
            dr1(13) = dtDataSource.Rows(i)(12)
            '主注
            dr1(14) = dtDataSource.Rows(i)(13)

            dataSource1.Rows.Add(dr1)
        Next

        ' Clearing first makes Merge replace the previous print data instead of adding to it.
        dsDataSource.Tables.Clear()
        dsDataSource.Merge(dataSource1)
    End Sub

    ''' <summary>
    ''' Restores time, patient, bed, column 3, doctor and checker for the page's first record, so a page
    ''' never starts with blank group cells. When the record crossed the page, the next record is
    ''' used. An index past the end leaves drRow unchanged.
    ''' </summary>
    Protected Overrides Sub ReInitFirstRecord(ByRef drRow As DataRow)
        Dim nIndex As Integer
        If bCrossPage Then
            nIndex = nRecordIndex + 1
        Else
            nIndex = nRecordIndex
        End If

        If nIndex <= dtDataSource.Rows.Count - 1 Then
            '时间
            If dtDataSource.Rows(nIndex)(2).ToString().Length > 5 Then
                drRow(0) = dtDataSource.Rows(nIndex)(2).ToString().Substring(5)
            Else
                drRow(0) = dtDataSource.Rows(nIndex)(2).ToString()
            End If
            ' Only this value is converted to a string; the other restored cells take the source
            ' objects as they are. Columns 4, 5, 8 and 12 to 14 are not touched.
            drRow(1) = dtDataSource.Rows(nIndex)(3).ToString()
            drRow(2) = dtDataSource.Rows(nIndex)(4)
            drRow(3) = dtDataSource.Rows(nIndex)(5)
            '创建医生
            drRow(9) = dtDataSource.Rows(nIndex)(8)
            drRow(10) = dtDataSource.Rows(nIndex)(9)
            '核对者
            drRow(11) = dtDataSource.Rows(nIndex)(10)
        End If
    End Sub

#End Region

End Class

''' <summary>
''' A DataTable whose 13 columns (0 to 12) are named by their index numbers written as strings.
''' </summary>
Public Class OrderDrugDataTable
    Inherits DataTable
    Public Sub New()
        Me.Columns.Add(CStr(0))
        Me.Columns.Add(CStr(1))
        Me.Columns.Add(CStr(2))
        Me.Columns.Add(CStr(3))
        Me.Columns.Add(CStr(4))
        Me.Columns.Add(CStr(5))
        Me.Columns.Add(CStr(6))
        Me.Columns.Add(CStr(7))
        Me.Columns.Add(CStr(8))
        Me.Columns.Add(CStr(9))
        Me.Columns.Add(CStr(10))
        Me.Columns.Add(CStr(11))
        Me.Columns.Add(CStr(12))
    End Sub
End Class
End Namespace

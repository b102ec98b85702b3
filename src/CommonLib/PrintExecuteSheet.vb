' Lays out an execution sheet on top of the PrintSpecialTable page engine. InitPrintData copies
' each source table into a nine-column print table and blanks cells that repeat the row above, so
' grouped records read as one block. While the base class prints, PrintColumnNameLine draws the
' header grid, PrintRecordLine draws each record's borders and a bracket-shaped group mark, and
' ReInitFirstRecord refills blanked cells on the first row of a page. These methods read the same
' source rows through nTableIndex and nRecordIndex, and columns 0 and 2 decide the grouping.
' m_ePreSignType carries one record's mark into the next call, so records must be drawn in order.
Imports System.Drawing.Printing
Imports System.Drawing

Namespace CommonLib
''' <summary>
''' 医嘱执行单打印规范
''' </summary>
Public Class PrintExecuteSheet
    Inherits PrintSpecialTable

    ''' <summary>
    ''' Filled at the start of InitPrintData. Only its year is used, to shorten date text from the
    ''' current year. ReInitFirstRecord relies on it having been set there first.
    ''' </summary>
    Private m_dtSystemDateTime As DateTime
    ''' <summary>
    ''' Holds one source table per print table. These rows are read by index during printing, so
    ''' they must stay in step with the dsDataSource tables built from them.
    ''' </summary>
    Private m_dtListDataSource As New List(Of ExecuteSheetDataTable)

    '左边标志宽度
    Private m_nOrderFlagWidth As Integer = 7

    '用于存储页面上一行的标志类型(顶部标志\中部标志\底部标志\无标志)
    Private m_ePreSignType As PrintType.Enum_SignType = PrintType.Enum_SignType.NoSign


    Shadows Property strListTitle() As List(Of String)
        Get
            Return MyBase.strListTitle
        End Get
        Set(ByVal value As List(Of String))
            MyBase.strListTitle = value
        End Set
    End Property

    Shadows Property bPrintLine() As Boolean
        Get
            Return MyBase.bPrintLine
        End Get
        Set(ByVal value As Boolean)
            MyBase.bPrintLine = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this replaces the list reference. dsDataSource is rebuilt from it only in
    ''' InitPrintData, yet PrintRecordLine and ReInitFirstRecord index into it directly, so it
    ''' should not change between the two.
    ''' </summary>
    Shadows Property dtListDataSource() As List(Of ExecuteSheetDataTable)
        Get
            Return m_dtListDataSource
        End Get
        Set(ByVal value As List(Of ExecuteSheetDataTable))
            m_dtListDataSource = value
        End Set
    End Property

    ''' <summary>
    ''' 打印左上角的一组列头
    ''' </summary>
    Protected Overrides Sub PrintColumnNameLine(ByVal ev As PrintPageEventArgs, ByVal nMaxRowNumber As Integer)

        If ev Is Nothing Or bPrintPage = False Then Exit Sub

        Dim ptCenter As PointF
        Dim ptEndPos As PointF

        ' The top rule spans the whole print width at nColumnStartPos and is drawn in both
        ' branches below.
        ptCenter.X = ptPrintStartPos.X
        ptCenter.Y = nColumnStartPos
        ptEndPos.X = ptPrintStartPos.X + szPrintSize.Width
        ptEndPos.Y = ptCenter.Y
        Dim myPen As Pen = New Pen(Color.Black, 0.5)
        If bPrintLine Then
            ev.Graphics.DrawLine(myPen, ptCenter, ptEndPos)
            ' Header height is nMaxRowNumber font lines plus nDistance. For example, a 12-unit
            ' font, 2 lines and nDistance 4 put the bottom rule 28 units below the top.
            ptCenter.Y = ptCenter.Y + clsColumnHeads.ftFont.Height * nMaxRowNumber + clsColumnHeads.nDistance
            ptEndPos.Y = ptCenter.Y
            ev.Graphics.DrawLine(myPen, ptCenter, ptEndPos)
            ptCenter.Y = nColumnStartPos
            ptEndPos.Y = nColumnStartPos + clsColumnHeads.ftFont.Height * nMaxRowNumber + clsColumnHeads.nDistance
            ptCenter.X = ptPrintStartPos.X
            ptEndPos.X = ptCenter.X
            ev.Graphics.DrawLine(myPen, ptCenter, ptEndPos)
            For index As Integer = 0 To clsColumnHeads.clsListColumnHead.Count - 1
                ' sWidth is a fraction of the print width, so the verticals fall at running sums.
                ' Widths 0.2 and 0.3 on a 500-unit page give lines at the left edge, at +100 and
                ' at +250.
                ptCenter.X = ptCenter.X + clsColumnHeads.clsListColumnHead(index).sWidth * szPrintSize.Width
                ptEndPos.X = ptCenter.X
                ev.Graphics.DrawLine(myPen, ptCenter, ptEndPos)
            Next
        Else
            ev.Graphics.DrawLine(myPen, ptCenter, ptEndPos)
        End If
        myPen.Dispose()
    End Sub

    Protected Overrides Function PrintRecord(ByVal drPrintRow As DataRow, ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByRef nPrintedRowCount As Integer, Optional ByVal clsPrintLocation As PrintType.PrintLocation = Nothing) As Boolean
        ' clsPrintLocation is not forwarded, so the base always receives its default location.
        Return MyBase.PrintRecord(drPrintRow, ev, nPrintedRowCount)
    End Function

    Protected Overrides Sub PrintRecordLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nPrintedRowNumber As Integer, ByVal bRecordPrinted As Boolean, Optional ByVal bNeedPrintLine As Boolean = True)
        Dim ptStartPoint As PointF
        Dim ptEndPoint As PointF

        ' The parameter nPrintedRowNumber is the number of rows just printed for the current
        ' record, and it hides the member of the same name. Me.nPrintedRowNumber is the page's
        ' running row count. When no rows were printed, only the group gap below can be added.
        If ev Is Nothing OrElse nPrintedRowNumber = 0 Then

            If bRecordPrinted Then
                '判断是否整页打印，并且当前记录是一个领域的结尾
                If (Me.nPrintedRowNumber < Me.nRowCountPerPage AndAlso nRecordIndex + 1 < m_dtListDataSource(nTableIndex).Rows.Count) AndAlso
                    m_dtListDataSource(nTableIndex).Rows(nRecordIndex)(2) <> m_dtListDataSource(nTableIndex).Rows(nRecordIndex + 1)(2) Then
                    ' A finished record whose column 2 differs from the next record's ends a
                    ' group, so three empty rows are reserved. The row count rises by three and
                    ' the print position moves down three row heights, for example 3 × (12 + 3) =
                    ' 45 units.
                    Me.nPrintedRowNumber += 3

                    Me.ptPrintStartPos = New PointF(Me.ptPrintStartPos.X, Me.ptPrintStartPos.Y + (Me.ftFont.Height + Me.sRowDistance) * 3)
                End If
                Exit Sub
            End If

        Else

            ' bUp and bDown mean the neighbouring record shares both column 2 and column 0 with
            ' this one. InitPrintData uses the same test to blank columns 6 to 8, so the mark
            ' spans exactly those merged rows.
            Dim bUp As Boolean = False
            Dim bDown As Boolean = False
            If nRecordIndex - 1 >= 0 AndAlso m_dtListDataSource(nTableIndex).Rows(nRecordIndex - 1)(2).ToString() = m_dtListDataSource(nTableIndex).Rows(nRecordIndex)(2).ToString() AndAlso m_dtListDataSource(nTableIndex).Rows(nRecordIndex - 1)(0).ToString() = m_dtListDataSource(nTableIndex).Rows(nRecordIndex)(0).ToString() Then
                bUp = True
            End If
            If nRecordIndex + 1 <= m_dtListDataSource(nTableIndex).Rows.Count - 1 AndAlso m_dtListDataSource(nTableIndex).Rows(nRecordIndex + 1)(2).ToString() = m_dtListDataSource(nTableIndex).Rows(nRecordIndex)(2).ToString() AndAlso m_dtListDataSource(nTableIndex).Rows(nRecordIndex + 1)(0).ToString() = m_dtListDataSource(nTableIndex).Rows(nRecordIndex)(0).ToString() Then
                bDown = True
            End If

            Dim eSignalType As PrintType.Enum_SignType = PrintType.Enum_SignType.NoSign

            '判断顶部标志\中部标志\底部标志
            If bUp = False AndAlso bDown = True Then
                '上方没有标志下方有标志，顶部标志
                '如果上一行是顶部标志，此行需要中间标志
                If m_ePreSignType = PrintType.Enum_SignType.TopSign Then
                    ' A group start that follows a record marked TopSign is drawn as a middle
                    ' stroke, extending that bracket instead of opening a second one.
                    eSignalType = PrintType.Enum_SignType.MiddleSign
                Else
                    eSignalType = PrintType.Enum_SignType.TopSign
                End If

            ElseIf bUp = True AndAlso bDown = True Then
                '上方和下方都有标志，中部标志
                eSignalType = PrintType.Enum_SignType.MiddleSign
            ElseIf bUp = True AndAlso bDown = False Then

                '上方有标志下方无标志，说明出现区域底部标志
                If bRecordPrinted Then
                    eSignalType = PrintType.Enum_SignType.BottomSign
                Else
                    '如果打印了一行就没有打印机剩余空间打印完分组剩余数据，视为下一页不能打印标志，因此下一页标志需要打印
                    eSignalType = PrintType.Enum_SignType.MiddleSign
                End If
            Else
                ' No neighbour shares the group, so a lone record gets no mark.
                eSignalType = PrintType.Enum_SignType.NoSign
            End If

            '===========================================================

            '打印列分隔符
            Dim myPen As Pen = New Pen(Color.Black, 0.5)
            If Me.bPrintLine Then

                ' Here ptPrintStartPos is the record's bottom edge. The loop below draws that
                ' bottom border one column at a time, from each column's left edge to its right
                ' edge, so segments can be left out under merged cells.
                ptEndPoint = Me.ptPrintStartPos

                '如果不是第一行，记录首先应该打印的起点的Y坐标
                ptStartPoint.Y = ptEndPoint.Y

                '循环打印每一列的右侧的列宽分隔符,从第二列开始
                For nIndex As Integer = 0 To Me.clsColumnHeads.clsListColumnHead.Count - 1
                    If nIndex > 0 Then
                        ptEndPoint.X = ptEndPoint.X + clsColumnHeads.clsListColumnHead(nIndex - 1).sWidth * szPrintSize.Width
                    End If
                    ptStartPoint.X = ptEndPoint.X + clsColumnHeads.clsListColumnHead(nIndex).sWidth * szPrintSize.Width

                    ' A segment is dropped only when the record is finished and the page is not
                    ' yet full. At a page's last row the border is always closed.
                    Dim bPrintColumnSep As Boolean = True


                    '针对“关闭、签名、执行人员、时间”与“关闭、签名、执行人员、时间”4列在合并行（也可能与医嘱内容的合并行）不打印列分隔符
                    If bRecordPrinted = True AndAlso Me.nPrintedRowNumber <> nRowCountPerPage Then
                        '判断如果是则不打印
                        Select Case nIndex
                            Case 0, 1
                                ' Columns 0 and 1 stay open while the next record has the same
                                ' column 2 value, matching the blanking done in InitPrintData.
                                If nRecordIndex + 1 < m_dtListDataSource(nTableIndex).Rows.Count AndAlso m_dtListDataSource(nTableIndex).Rows(nRecordIndex)(2).ToString() = m_dtListDataSource(nTableIndex).Rows(nRecordIndex + 1)(2).ToString() Then
                                    bPrintColumnSep = False
                                Else
                                    bPrintColumnSep = True
                                End If
                            Case 2
                                ' Column 2 stays open only when column 4 also matches, because
                                ' InitPrintData blanks the time only in that case.
                                If nRecordIndex + 1 < m_dtListDataSource(nTableIndex).Rows.Count AndAlso m_dtListDataSource(nTableIndex).Rows(nRecordIndex)(2).ToString() = m_dtListDataSource(nTableIndex).Rows(nRecordIndex + 1)(2).ToString() AndAlso m_dtListDataSource(nTableIndex).Rows(nRecordIndex)(4).ToString() = m_dtListDataSource(nTableIndex).Rows(nRecordIndex + 1)(4).ToString() Then
                                    bPrintColumnSep = False
                                Else
                                    bPrintColumnSep = True
                                End If
                            Case 3, 4, 5, 6, 7
                                ' The remaining columns always get their segment. An index past 7
                                ' matches no case and keeps the True default.
                                bPrintColumnSep = True
                        End Select
                    Else
                        bPrintColumnSep = True
                    End If

                    If bPrintColumnSep Then
                        ev.Graphics.DrawLine(myPen, ptEndPoint, ptStartPoint)
                    End If

                Next

                '如果不是第一行，记录行的起点的X坐标
                ptEndPoint.X = Me.ptPrintStartPos.X
                ' The record's top is its bottom minus nPrintedRowNumber row heights. With a
                ' 12-unit font, sRowDistance 3 and 2 rows, the verticals run from Y−30 to Y.
                ptEndPoint.Y = Me.ptPrintStartPos.Y - nPrintedRowNumber * (Me.ftFont.Height + Me.sRowDistance)


                '记录行的终点的坐标
                ptStartPoint.X = ptEndPoint.X
                ptStartPoint.Y = Me.ptPrintStartPos.Y

                '打印行分隔符
                ev.Graphics.DrawLine(myPen, ptEndPoint, ptStartPoint)

                '循环记录右侧下一列顶部的X坐标
                For nIndex As Integer = 0 To Me.clsColumnHeads.clsListColumnHead.Count - 1
                    ptEndPoint.X = ptEndPoint.X + clsColumnHeads.clsListColumnHead(nIndex).sWidth * szPrintSize.Width
                    ptStartPoint.X = ptEndPoint.X

                    '打印行分隔符
                    ev.Graphics.DrawLine(myPen, ptEndPoint, ptStartPoint)
                Next

            End If


            '文字处理
            '判断是否需要打印
            If Me.bPrintPage Then

                Dim ptSignPoint As New PointF
                ptSignPoint.X = Me.ptPrintStartPos.X
                '循环累加前五列的宽度
                For nIndex As Integer = 0 To 4
                    ' The mark sits on the right edge of the fifth column. It uses
                    ' clsListColumnStyle widths, not the header widths used for the grid.
                    ptSignPoint.X = ptSignPoint.X + clsListColumnStyle(nIndex).sWidth * szPrintSize.Width
                Next

                ' The mark's Y starts at the record's top edge, using the same formula as the
                ' verticals above.
                ptSignPoint.Y = Me.ptPrintStartPos.Y - nPrintedRowNumber * (Me.ftFont.Height + Me.sRowDistance)


                '打印标志
                Dim signPen As Pen = New Pen(Color.Black, 2)
                '根据eSignalType类型决定打印的标志
                Select Case eSignalType
                    Case PrintType.Enum_SignType.TopSign
                        ' nListStringRightLoc holds one X position per printed line. A top mark is
                        ' dropped when the last line's position reaches the mark and there is one
                        ' position per printed row.
                        Dim bPrintFlag As Boolean = True
                        Dim nSelectedIndex As Integer
                        '考虑右侧回退部分自动调整相对的位置后，增加空白转向线的判断
                        '原则：如果转向回退左侧超出上一行对应位置，并且数组长度相等，空白转向线底线平齐，就不需要打印空白线
                        '如果转向回退位置小于上一行，那么空白亦就不显示，
                        If Not Me.nListStringRightLoc Is Nothing AndAlso Me.nListStringRightLoc.Count > 0 Then
                            If ptSignPoint.X <= Me.nListStringRightLoc(Me.nListStringRightLoc.Count - 1) AndAlso Me.nListStringRightLoc.Count = nPrintedRowNumber Then
                                bPrintFlag = False
                            End If

                            ' nSelectedIndex becomes the first line whose position lies left of
                            ' the mark. If no line does, the loop leaves it at Count, and with no
                            ' positions it stays 0.
                            For nSelectedIndex = 0 To Me.nListStringRightLoc.Count - 1
                                If ptSignPoint.X > Me.nListStringRightLoc(nSelectedIndex) Then
                                    Exit For
                                End If
                            Next

                        End If
                        If bPrintFlag = False Then
                            ' Storing NoSign rather than TopSign in m_ePreSignType keeps a
                            ' following group start from being turned into a middle stroke.
                            eSignalType = PrintType.Enum_SignType.NoSign
                        Else
                            '顶部标志从第一行的后半部分转向开始，
                            '记录下行的起点的坐标
                            ptStartPoint.X = ptSignPoint.X
                            ' The horizontal stroke sits midway through line nSelectedIndex. For
                            ' example, index 0 with a 12-unit font and sRowDistance 3 puts it at
                            ' top + 7.5.
                            ptStartPoint.Y = CSng(ptSignPoint.Y + (Me.sRowDistance + Me.ftFont.Height) * (nSelectedIndex + 0.5))
                            '记录行的终点坐标   画水平线
                            ptEndPoint.X = ptSignPoint.X + m_nOrderFlagWidth
                            ptEndPoint.Y = ptStartPoint.Y
                            ev.Graphics.DrawLine(signPen, ptStartPoint, ptEndPoint)

                            '画垂直线
                            '记录行的终点坐标   
                            ptStartPoint.X = ptEndPoint.X
                            ' Starting one unit higher joins the vertical to the horizontal. It
                            ' then runs half a font height down, from 6.5 to 13.5 in the example
                            ' above.
                            ptStartPoint.Y = ptEndPoint.Y - 1
                            ptEndPoint.Y = ptEndPoint.Y + Me.ftFont.Height / 2

                            ev.Graphics.DrawLine(signPen, ptStartPoint, ptEndPoint)

                            ' Each later line adds a font-height segment after an sRowDistance
                            ' gap, continuing from the previous segment's end.
                            For nIndex As Integer = nSelectedIndex + 1 To nPrintedRowNumber - 1
                                ptStartPoint = New PointF(ptEndPoint.X, ptEndPoint.Y + Me.sRowDistance)
                                ptEndPoint = New PointF(ptStartPoint.X, ptStartPoint.Y + Me.ftFont.Height)
                                ev.Graphics.DrawLine(signPen, ptStartPoint, ptEndPoint)
                            Next

                        End If
                    Case PrintType.Enum_SignType.MiddleSign
                        '中部标志
                        For nIndex As Integer = 0 To nPrintedRowNumber - 1
                            ' Each printed row gets one font-height segment, offset by half a row
                            ' gap, so the strokes of consecutive records join into one bar.
                            ptStartPoint = New PointF(ptSignPoint.X + m_nOrderFlagWidth, ptSignPoint.Y + Me.sRowDistance / 2 + nIndex * (Me.ftFont.Height + Me.sRowDistance))
                            ptEndPoint = New PointF(ptStartPoint.X, ptStartPoint.Y + Me.ftFont.Height)


                            '考虑右侧回退部分自动调整相对的位置后，增加空白转向线的判断
                            '原则：如果转向回退左侧超出上一行对应位置，并且数组长度相等，空白转向线底线平齐，就不需要打印空白线
                            '如果转向回退位置小于上一行，那么空白亦就不显示，
                            If Not Me.nListStringRightLoc Is Nothing AndAlso nIndex < Me.nListStringRightLoc.Count AndAlso ptStartPoint.X <= Me.nListStringRightLoc(nIndex) Then
                                Continue For
                            End If

                            ev.Graphics.DrawLine(signPen, ptStartPoint, ptEndPoint)

                        Next
                    Case PrintType.Enum_SignType.BottomSign
                        ' Every row except the last gets a middle segment. The last row gets a
                        ' short stroke that ends in a leftward foot.
                        If nPrintedRowNumber >= 2 Then
                            '中部标志
                            For nIndex As Integer = 0 To nPrintedRowNumber - 2
                                ptStartPoint = New PointF(ptSignPoint.X + m_nOrderFlagWidth, ptSignPoint.Y + Me.sRowDistance / 2 + nIndex * (Me.ftFont.Height + Me.sRowDistance))
                                ptEndPoint = New PointF(ptStartPoint.X, ptStartPoint.Y + Me.ftFont.Height)


                                '考虑右侧回退部分自动调整相对的位置后，增加空白转向线的判断
                                '原则：如果转向回退左侧超出上一行对应位置，并且数组长度相等，空白转向线底线平齐，就不需要打印空白线
                                '如果转向回退位置小于上一行，那么空白亦就不显示，
                                If Not Me.nListStringRightLoc Is Nothing AndAlso nIndex < Me.nListStringRightLoc.Count AndAlso ptStartPoint.X <= Me.nListStringRightLoc(nIndex) Then
                                    Continue For
                                End If

                                ev.Graphics.DrawLine(signPen, ptStartPoint, ptEndPoint)

                            Next

                            ' ptEndPoint is set before the skip test, so the final stroke follows
                            ' the second-to-last row's slot even when that segment was skipped.
                            ptStartPoint = New PointF(ptEndPoint.X, ptEndPoint.Y + Me.sRowDistance)

                        Else
                            ptStartPoint = New PointF(ptSignPoint.X + m_nOrderFlagWidth, ptSignPoint.Y + Me.sRowDistance / 2)

                        End If

                        ' The closing stroke is half a font height plus 2 long, for example 8
                        ' units with a 12-unit font. A foot of length m_nOrderFlagWidth then runs
                        ' back to the left, raised by 1 to meet the stroke.
                        ptEndPoint = New PointF(ptStartPoint.X, ptStartPoint.Y + Me.ftFont.Height / 2 + 2)
                        ev.Graphics.DrawLine(signPen, ptStartPoint, ptEndPoint)


                        '画水平线，上面标志的底部
                        ptEndPoint.Y = ptEndPoint.Y - 1
                        ptStartPoint = New PointF(ptEndPoint.X - m_nOrderFlagWidth, ptEndPoint.Y)
                        ev.Graphics.DrawLine(signPen, ptStartPoint, ptEndPoint)

                End Select

                ' m_ePreSignType is updated only when bPrintPage is True. When it is False, the
                ' previous record's value carries over.
                signPen.Dispose()
                '解决打印完一行后，跳转行的bug
                m_ePreSignType = eSignalType
            End If

            ' This is the same group gap as in the zero-row branch, and it also requires the
            ' record to be finished. Here the gap's borders are drawn as well.
            If bRecordPrinted AndAlso Me.nPrintedRowNumber < Me.nRowCountPerPage AndAlso nRecordIndex + 1 < m_dtListDataSource(nTableIndex).Rows.Count AndAlso m_dtListDataSource(nTableIndex).Rows(nRecordIndex)(2) <> m_dtListDataSource(nTableIndex).Rows(nRecordIndex + 1)(2) Then
                Me.nPrintedRowNumber += 3

                Me.ptPrintStartPos = New PointF(Me.ptPrintStartPos.X, Me.ptPrintStartPos.Y + (Me.ftFont.Height + Me.sRowDistance) * 3)

                If Me.bPrintLine Then


                    '如果不是第一行，记录行的起点的X坐标
                    ptEndPoint.X = Me.ptPrintStartPos.X
                    ' The verticals span the three blank rows just reserved, from the old bottom
                    ' to the new position.
                    ptEndPoint.Y = Me.ptPrintStartPos.Y - 3 * (Me.ftFont.Height + Me.sRowDistance)

                    '记录行的终点的坐标
                    ptStartPoint.X = ptEndPoint.X
                    ptStartPoint.Y = Me.ptPrintStartPos.Y

                    '打印行分隔符
                    ev.Graphics.DrawLine(myPen, ptEndPoint, ptStartPoint)

                    '循环记录右侧下一列顶部的X坐标
                    For nIndex As Integer = 0 To Me.clsColumnHeads.clsListColumnHead.Count - 1
                        ptEndPoint.X = ptEndPoint.X + clsColumnHeads.clsListColumnHead(nIndex).sWidth * szPrintSize.Width
                        ptStartPoint.X = ptEndPoint.X

                        '打印行分隔符
                        ev.Graphics.DrawLine(myPen, ptEndPoint, ptStartPoint)
                    Next

                    '打印用分隔符分隔出的空行
                    ptEndPoint = New PointF(Me.ptPrintStartPos.X, Me.ptPrintStartPos.Y)
                    ' A full-width rule closes the gap at the new print position.
                    ptStartPoint = New PointF(ptEndPoint.X + Me.szPrintSize.Width, ptEndPoint.Y)
                    ev.Graphics.DrawLine(myPen, ptEndPoint, ptStartPoint)

                End If

            End If

            myPen.Dispose()

        End If

    End Sub

    Protected Overrides Sub InitPrintData()
        ' If the system time cannot be read, nothing is rebuilt and dsDataSource keeps its
        ' previous tables.
        If GlobalFunc.GetSystemDateTime(m_dtSystemDateTime) = False Then Exit Sub

        Me.bDoTrim = False
        ' Every call rebuilds all tables from dtListDataSource, so print table n matches source
        ' list n when later read through nTableIndex.
        Me.dsDataSource.Tables.Clear()
        Dim dtTempDataTable As DataTable

        For nTableLoop As Integer = 0 To Me.dtListDataSource.Count - 1

            dtTempDataTable = New DataTable

            ' Creates nine unnamed columns, filled from the source columns mapped below. Column 5
            ' is always left empty.
            For index As Integer = 0 To 8
                dtTempDataTable.Columns.Add()
            Next

            Dim drTempDataRow As DataRow

            For nRowLoop As Integer = 0 To Me.dtListDataSource(nTableLoop).Rows.Count - 1

                drTempDataRow = dtTempDataTable.NewRow()

                '医嘱名称
                '若当前行的医嘱名称与上行的医嘱名称相同，则本行不需要再显示
                If nRowLoop - 1 >= 0 AndAlso Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(2).ToString() = Me.dtListDataSource(nTableLoop).Rows(nRowLoop - 1)(2).ToString() Then
                    ' Columns 0 and 1 are blanked when column 2 repeats the row above, so a run of
                    ' equal values shows text only on its first row. ReInitFirstRecord restores
                    ' them when such a row opens a page.
                    drTempDataRow(0) = ""
                    drTempDataRow(1) = ""
                Else
                    drTempDataRow(0) = Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(2)
                    drTempDataRow(1) = Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(3)
                End If

                '时间处理，如果与上一行是同一天，则只显示时间
                If nRowLoop - 1 >= 0 AndAlso Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(2).ToString() = Me.dtListDataSource(nTableLoop).Rows(nRowLoop - 1)(2).ToString() AndAlso Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(4).ToString() = Me.dtListDataSource(nTableLoop).Rows(nRowLoop - 1)(4).ToString() Then
                    '如果和上一行的医嘱和时间一样，本行不显示时间
                    drTempDataRow(2) = ""
                Else
                    ' Text of five characters or fewer is copied unchanged. Longer text is
                    ' shortened.
                    If Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(4).ToString().Length > 5 Then

                        If Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(4).ToString().Substring(0, 4) = m_dtSystemDateTime.Year.ToString() Then
                            ' If the first four characters equal the current year, the first five
                            ' characters are dropped; otherwise the first two are. A 16-character
                            ' value therefore becomes 11 or 14 characters.
                            drTempDataRow(2) = Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(4).ToString().Substring(5)
                        Else
                            drTempDataRow(2) = Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(4).ToString().Substring(2)
                        End If
                    Else

                        drTempDataRow(2) = Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(4)
                    End If
                End If

                '执行人
                drTempDataRow(3) = Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(5)
                '执行人签名
                drTempDataRow(4) = Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(6)


                ' Columns 6 to 8 use the stricter test that both column 2 and column 0 match. The
                ' same pair decides the group mark in PrintRecordLine.
                If nRowLoop - 1 >= 0 AndAlso Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(2).ToString() = Me.dtListDataSource(nTableLoop).Rows(nRowLoop - 1)(2).ToString() AndAlso Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(0).ToString() = Me.dtListDataSource(nTableLoop).Rows(nRowLoop - 1)(0).ToString() Then
                    drTempDataRow(6) = ""
                    drTempDataRow(7) = ""
                    drTempDataRow(8) = ""
                Else
                    '执行人
                    drTempDataRow(6) = Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(7)
                    '执行人签名
                    drTempDataRow(7) = Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(8)
                    '执行人时间
                    drTempDataRow(8) = Me.dtListDataSource(nTableLoop).Rows(nRowLoop)(9)
                End If

                '关闭
                drTempDataRow(5) = String.Empty


                dtTempDataTable.Rows.Add(drTempDataRow)
            Next

            Me.dsDataSource.Tables.Add(dtTempDataTable)
        Next

    End Sub

    ''' <summary>
    ''' Refills columns 0 to 2 of a page's first row from the source, because InitPrintData may have
    ''' blanked them as repeats. Column 2 is shortened by the same rule but is never blanked here.
    ''' With bCrossPage the record after nRecordIndex is used.
    ''' </summary>
    Protected Overrides Sub ReInitFirstRecord(ByRef drRow As DataRow)

        Dim nFieldPointIndex As Integer
        If bCrossPage Then
            nFieldPointIndex = nRecordIndex + 1
        Else
            nFieldPointIndex = nRecordIndex
        End If

        ' An index past the last source row leaves drRow unchanged.
        If nFieldPointIndex <= m_dtListDataSource(nTableIndex).Rows.Count - 1 Then
            drRow(0) = m_dtListDataSource(nTableIndex).Rows(nFieldPointIndex)(2).ToString()
            drRow(1) = m_dtListDataSource(nTableIndex).Rows(nFieldPointIndex)(3).ToString()
            If m_dtListDataSource(nTableIndex).Rows(nFieldPointIndex)(4).ToString().Length > 5 Then

                If m_dtListDataSource(nTableIndex).Rows(nFieldPointIndex)(4).ToString().Substring(0, 4) = Me.m_dtSystemDateTime.Year.ToString() Then
                    drRow(2) = m_dtListDataSource(nTableIndex).Rows(nFieldPointIndex)(4).ToString().Substring(5)
                Else
                    drRow(2) = m_dtListDataSource(nTableIndex).Rows(nFieldPointIndex)(4).ToString().Substring(2)
                End If
            Else
                drRow(2) = m_dtListDataSource(nTableIndex).Rows(nFieldPointIndex)(4).ToString()
            End If
        End If

    End Sub
End Class
End Namespace

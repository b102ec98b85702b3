' Lays out and draws a paged sheet of order records on top of PrintSpecialTable. InitPrintData
' flattens the OrderRecordDataTable in dtDataSource into dsDataSource, and the base printing pass
' calls the overridden hooks PrintRecord, PrintColumnNameLine, PrintRecordLine and
' ReInitFirstRecord for pages and records. Print or PrintPreview then gives the page and line
' positions gathered during printing to GetPrintLocation, which writes them back into columns 2 to
' 6 of the source rows. Neighbouring rows that share a positive column 0 are joined by a bracket
' beside column 4, and m_ePreSignType carries the last bracket piece from one record to the next.
' SetContinuePrint and SetPrintSomePages must be called before printing, and Reset clears the
' state between runs.
Imports System.Drawing.Printing

Imports EMRS.DataModel

Namespace CommonLib
''' <summary>
''' 打印医嘱记录
''' </summary>
Public Class PrintRecordSheet
    Inherits CommonLib.PrintSpecialTable

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Partial-page mode: while m_bPrintSomePages is set, InitPrintData keeps rows that carry
    ''' continue info and passes m_nPageFrom..m_nPageTo with their saved locations to the base
    ''' class, instead of dropping those rows.
    ''' </summary>
    Private m_bPrintSomePages As Boolean = False 'True, 表示打印部分页
    Private m_nPageFrom As Integer '打印部分页的起始页码
    Private m_nPageTo As Integer  '打印部分页的终止页码 

    ''' <summary>
    ''' 是否需要打印新起开头一行的标记。
    ''' </summary>
    Public ReadOnly Property bIsNeedPrintFirstRecord() As Boolean
        Get
            ' Set only by PrintRecord, when the first record of a continued print needs more rows
            ' than the previous sheet image left for it; it stays True until Reset.
            Return Me.m_bIsNeedPrintFirstRecord
        End Get
    End Property
    ''' <summary>
    ''' Shadows rather than overrides, so the image is stored only when the call goes through a
    ''' PrintRecordSheet reference; passing no image leaves m_clsLastOrderSheetImage Nothing, which
    ''' turns off the first-record stretching in PrintRecord.
    ''' </summary>
    Public Shadows Sub SetContinuePrint(ByVal nPageNumber As Integer, ByVal nLineNumber As Integer, ByVal eContinuePrintType As PrintType.Enum_ContinuePrintType, Optional ByVal nStartPrintPage As Integer = Nothing, Optional ByVal nStartPrintLine As Integer = Nothing, Optional ByVal clsLastOrderSheetImage As IHDOrderSheetImage = Nothing)
        MyBase.SetContinuePrint(nPageNumber, nLineNumber, eContinuePrintType, nStartPrintPage, nStartPrintLine)
        Me.m_clsLastOrderSheetImage = clsLastOrderSheetImage
    End Sub
    ''' <summary>
    ''' Only records the range; the base SetPrintSomePages is called from InitPrintData because it
    ''' also needs the location list built from the source rows, so this must come before Print,
    ''' PrintPreview or VirtualPrint.
    ''' </summary>
    Public Shadows Sub SetPrintSomePages(ByVal nPageFrom As Integer, ByVal nPageTo As Integer)
        Me.m_bPrintSomePages = True

        Me.m_nPageFrom = nPageFrom
        Me.m_nPageTo = nPageTo
    End Sub

    ''' <summary>
    ''' Returns to full-page mode and clears the bracket and first-record state so a new run starts
    ''' with no carried-over sign; the page range fields keep their values but are ignored while
    ''' m_bPrintSomePages is False.
    ''' </summary>
    Public Shadows Sub Reset()
        MyBase.Reset()
        Me.m_bPrintSomePages = False

        Me.m_ePreSignType = PrintType.Enum_SignType.NoSign
        Me.m_bIsNeedPrintFirstRecord = False
    End Sub

    ''' <summary>
    ''' Runs the base print into two fresh lists, one location per printed record and one per
    ''' continue-info entry, then writes those positions back into the source and replaces
    ''' dtOrderRecord with a copy of it.
    ''' </summary>
    Public Overloads Sub Print(ByRef dtOrderRecord As OrderRecordDataTable)
        Try
            Dim clsListRecordPrintLocation As New List(Of PrintType.PrintLocation)
            Dim clsListContinueInfoLocation As New List(Of PrintType.RecurPrintLocation)
            Print(clsListRecordPrintLocation, clsListContinueInfoLocation)
            '整理打印位置
            GetPrintLocation(clsListRecordPrintLocation, clsListContinueInfoLocation, dtOrderRecord)
        Catch ex As PrintType.PrintException
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as Print, but positions are written back only when bFinishPrint reports that
    ''' printing completed; a PrintException passes through unchanged and any other error is wrapped
    ''' in one.
    ''' </summary>
    Public Overloads Sub PrintPreview(ByVal Owner As System.Windows.Forms.IWin32Window, ByRef bFinishPrint As Boolean, ByRef dtOrderRecord As OrderRecordDataTable)
        Try
            Dim clsListRecordPrintLocation As New List(Of PrintType.PrintLocation)
            Dim clsListContinueInfoLocation As New List(Of PrintType.RecurPrintLocation)

            PrintPreview(Owner, bFinishPrint, clsListRecordPrintLocation, clsListContinueInfoLocation)
            If bFinishPrint Then
                '整理打印位置
                GetPrintLocation(clsListRecordPrintLocation, clsListContinueInfoLocation, dtOrderRecord)
            End If
        Catch ex As PrintType.PrintException
            Throw ex
        Catch ex As Exception
            Throw New PrintType.PrintException("打印预览失败！", ex)
        End Try
    End Sub

    '预打印
    Public Overloads Sub VirtualPrint()
        ' Builds the print data and runs one page pass with no PrintPageEventArgs;
        ' PrintColumnNameLine and PrintRecordLine return at once when ev is Nothing, so this pass
        ' draws none of this class's lines.
        InitPrintData()
        MyBase.InitPrint()
        MyBase.PrintPage(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Source table in its own column layout: columns 0 and 1 are matched against order and
    ''' sub-order numbers, 2 to 5 hold start page, start line, end page and end line, 6 holds
    ''' continue info, and 7 onward feed the printed cells in InitPrintData.
    ''' </summary>
    Private m_dtDataSource As New OrderRecordDataTable()
    Public Property dtDataSource() As OrderRecordDataTable
        Set(ByVal value As OrderRecordDataTable)
            Me.m_dtDataSource = value
        End Set
        Get
            Return m_dtDataSource
        End Get
    End Property

    ''' <summary>
    ''' Ordered list consulted when a group may run past the edge of the data source: the position
    ''' of the order matching a row's columns 0 and 1 tells whether that row continues a group. It
    ''' has effect only with more than one entry.
    ''' </summary>
    Private m_clsOtherListOrder As New IHDOrderList
    ''' <summary>
    '''长期医嘱
    ''' </summary>
    Public Property clsOtherListOrder() As IHDOrderList
        Set(ByVal value As IHDOrderList)
            Me.m_clsOtherListOrder = value
        End Set
        Get
            Return Me.m_clsOtherListOrder
        End Get
    End Property
    ''' <summary>
    ''' Length of the horizontal ticks at the top and bottom of a group bracket; the bracket's
    ''' vertical strokes are drawn this far right of the column-4 edge.
    ''' </summary>
    Private m_nOrderFlagWidth As Integer = 7
#Region "打印临时医嘱标记"
    ''' <summary>
    ''' Bracket piece drawn for the previous record; PrintRecordLine reads it to turn a second
    ''' consecutive top piece into a middle piece and overwrites it after every record.
    ''' </summary>
    Private m_ePreSignType As PrintType.Enum_SignType = PrintType.Enum_SignType.NoSign

#End Region

    ''' <summary>
    ''' Lets the base print the row. Then, only for the first record of a continued print with a
    ''' previous sheet image, it widens nPrintedRowCount so the record fills at least the rows it
    ''' used last time. It moves the page row count and the start position down by the same amount,
    ''' and flags the record when even the old space cannot hold it.
    ''' </summary>
    Protected Overrides Function PrintRecord(ByVal drPrintRow As System.Data.DataRow, ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByRef nPrintedRowCount As Integer, Optional ByVal clsPrintLocation As PrintType.PrintLocation = Nothing) As Boolean
        Dim bResult As Boolean = MyBase.PrintRecord(drPrintRow, ev, nPrintedRowCount)
        If MyBase.bContinuePrint AndAlso Not m_clsLastOrderSheetImage Is Nothing Then
            Dim nLastStartPageNO, nLastPageNO, nLastStartLineNO, nLastLineNO As Integer
            ' Missing values in the image count as 0.
            nLastStartPageNO = m_clsLastOrderSheetImage.nStartPageNO.GetValueOrDefault
            nLastPageNO = m_clsLastOrderSheetImage.nPageNo.GetValueOrDefault
            nLastStartLineNO = m_clsLastOrderSheetImage.nStartLineNO.GetValueOrDefault
            nLastLineNO = m_clsLastOrderSheetImage.nLineNo.GetValueOrDefault
            Dim nLastPrintedRowCount As Integer = nPrintedRowCount
            ' Only the first record of this run overlaps the space reserved on the previous sheet.
            If Me.nRecordIndex = 0 Then
                If nLastStartPageNO = nLastPageNO Then
                    '上一区段内打印的,
                    If Me.nPrintPageNumber = nLastStartPageNO Then
                        '且是开始页
                        If nLastLineNO - nLastStartLineNO + 1 > nPrintedRowCount Then
                            nPrintedRowCount = nLastLineNO - nLastStartLineNO + 1
                        End If
                    End If
                Else
                    If nLastLineNO - (Me.nPrintedRowNumber - nPrintedRowCount) > nPrintedRowCount Then
                        nPrintedRowCount = nLastLineNO - (Me.nPrintedRowNumber - nPrintedRowCount)
                    End If
                End If
                ' Only the difference is added; it is zero when no stretching happened.
                Me.nPrintedRowNumber += (nPrintedRowCount - nLastPrintedRowCount)
                Dim ptStartPos As PointF = Me.ptPrintStartPos
                ' Each extra row moves the start position down by one font height plus the row
                ' spacing, the same row pitch the line drawing uses.
                ptStartPos.Y += (nPrintedRowCount - nLastPrintedRowCount) * (Me.ftFont.Height + Me.sRowDistance)
                Me.ptPrintStartPos = ptStartPos
                Dim nLastPageMaxCanPrintedRowNumber As Integer
                If nLastStartPageNO = nLastPageNO Then
                    nLastPageMaxCanPrintedRowNumber = nLastLineNO - nLastStartLineNO + 1
                Else
                    nLastPageMaxCanPrintedRowNumber = Me.nRowCountPerPage * (nLastPageNO - nLastStartPageNO) - nLastStartLineNO + nLastLineNO + 1
                End If

                ' Callers can read this through bIsNeedPrintFirstRecord after printing.
                If nPrintedRowCount > nLastPageMaxCanPrintedRowNumber Then
                    '上一区段内存在行是放不下的
                    Me.m_bIsNeedPrintFirstRecord = True
                End If
            End If
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' 是否连续打印时，形式的数据行超过了前一页。
    ''' 如果超过那么应该打印当前行。
    ''' </summary>
    Private m_bIsNeedPrintFirstRecord As Boolean = False

    ''' <summary>
    ''' Set by the caller. In InitPrintData it makes source row 0 a marker row, so the blanking of
    ''' repeated values in the first two cells compares from row 2 on instead of from row 1.
    ''' </summary>
    Private m_bContinuePrintCrossPage As Boolean = False
    ''' <summary>
    ''' 是否跨日打印
    ''' </summary>
    Public Property bContinuePrintCrossPage() As Boolean
        Set(ByVal value As Boolean)
            Me.m_bContinuePrintCrossPage = value
        End Set
        Get
            Return m_bContinuePrintCrossPage
        End Get
    End Property
    ''' <summary>
    ''' Replaced on every SetContinuePrint call, including by Nothing.
    ''' </summary>
    Private m_clsLastOrderSheetImage As New EMRS.DataModel.IHDOrderSheetImage
    ''' <summary>
    ''' Draws the header grid: a rule at nColumnStartPos, a rule below the header block, and a
    ''' divider after each column except the last. Column widths are fractions of the print width,
    ''' so fRightX tracks their running sum; once it reaches 1, later columns form a second band
    ''' laid out from the left margin again.
    ''' </summary>
    Protected Overrides Sub PrintColumnNameLine(ByVal ev As PrintPageEventArgs, ByVal nMaxRowNumber As Integer)
        If ev Is Nothing Then
            Return
        End If

        Dim nBorderWidth As Single

        Dim fRightX As Single
        Dim ptStart As New PointF
        Dim ptEnd As New PointF


        ' X of the right border; a divider that lands exactly on it is skipped.
        nBorderWidth = Me.ptPrintStartPos.X + Me.szPrintSize.Width

        ptStart.X = Me.ptPrintStartPos.X
        ptStart.Y = CSng(Me.nColumnStartPos)
        ptEnd.X = Me.ptPrintStartPos.X + Me.szPrintSize.Width
        ptEnd.Y = ptStart.Y
        ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)

        ' Header block height is nMaxRowNumber header lines plus nDistance. Example: font height
        ' 12, 2 lines and nDistance 4 put this rule 28 below the top rule.
        ptStart.Y += Me.clsColumnHeads.ftFont.Height * nMaxRowNumber + Me.clsColumnHeads.nDistance
        ptEnd.Y = ptStart.Y
        ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)


        ptStart.Y = Me.nColumnStartPos
        ' First-band dividers span only the header block.
        ptEnd.Y = Me.nColumnStartPos + Me.clsColumnHeads.ftFont.Height * nMaxRowNumber + Me.clsColumnHeads.nDistance

        ptStart.X = Me.ptPrintStartPos.X
        fRightX = 0
        For i As Integer = 0 To Me.clsColumnHeads.clsListColumnHead.Count - 2
            ' An exact sum of 1 means the previous column ended at the right border. The top rule
            ' is drawn again, plus a rule one header line and half a gap down that starts the
            ' second band. The comparison is exact, so this happens only when the widths add up to
            ' precisely 1.
            If fRightX = 1 Then
                ptStart.X = Me.ptPrintStartPos.X
                ptStart.Y = Me.nColumnStartPos
                ptEnd.X = Me.ptPrintStartPos.X + Me.szPrintSize.Width
                ptEnd.Y = ptStart.Y
                ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)

                ptStart.Y += Me.clsColumnHeads.ftFont.Height + Me.clsColumnHeads.nDistance / 2
                ptEnd.Y = ptStart.Y
                ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
            End If

            ptStart.X += Me.clsColumnHeads.clsListColumnHead(i).sWidth * Me.szPrintSize.Width
            ptEnd.X = ptStart.X
            ' Second-band dividers run from below the first header line down by nRowCountPerPage -
            ' 1 header pitches, and their X restarts at the left margin using the width beyond 1.
            ' Example: fRightX 1.2 and a column 0.1 wide put the divider at 0.3 of the print
            ' width.
            If fRightX >= 1 Then
                ptStart.Y = Me.nColumnStartPos + Me.clsColumnHeads.ftFont.Height + Me.clsColumnHeads.nDistance / 2
                ptEnd.Y = Me.nColumnStartPos + (Me.nRowCountPerPage - 1) * (Me.clsColumnHeads.ftFont.Height + Me.clsColumnHeads.nDistance)

                ptStart.X = Me.ptPrintStartPos.X + (Me.clsColumnHeads.clsListColumnHead(i).sWidth + fRightX - 1) * Me.szPrintSize.Width
                ptEnd.X = Me.ptPrintStartPos.X + (Me.clsColumnHeads.clsListColumnHead(i).sWidth + fRightX - 1) * Me.szPrintSize.Width
            End If
            ' Skipped only when both ends sit on the right border.
            If (ptEnd.X <> nBorderWidth OrElse ptStart.X <> nBorderWidth) Then
                ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
            End If
            ' Added after drawing, so during column i the sum covers columns 0 to i - 1.
            fRightX += Me.clsColumnHeads.clsListColumnHead(i).sWidth
        Next

    End Sub
    ''' <summary>
    ''' 打印一条记录所特有的线。
    ''' </summary>
    ''' <param name="ev"></param>
    ''' <param name="nPrintedRowNumber"></param>
    ''' <param name="bRecordPrinted"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub PrintRecordLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nPrintedRowNumber As Integer, ByVal bRecordPrinted As Boolean, Optional ByVal bNeedPrintLine As Boolean = True)
        ' ptPrintStartPos is expected to be already below the record, and the record's top is
        ' found by subtracting one row pitch per row. The parameter nPrintedRowNumber is the rows
        ' this record took, while Me.nPrintedRowNumber is the rows used on the page so far. The
        ' method draws the record's grid lines, then picks the bracket piece.
        If ev Is Nothing Then
            Return
        End If

        ' A record that took no rows has nothing to outline or bracket.
        If nPrintedRowNumber = 0 Then
            Return
        End If
        Dim nBorderWidth As Single
        Dim ptStart As PointF
        Dim ptEnd As PointF
        Dim ptSignStart As PointF

        nBorderWidth = Me.ptPrintStartPos.X + Me.szPrintSize.Width

        If bNeedPrintLine Then
            '画以上一段内容与下一段内容的分隔线
            '理由：打印某一天的某一时间段的数据的要求。
            Dim bNeedPrintHLine As Boolean = False
            ' A closing rule is needed when the record did not finish here, when the page is full,
            ' or at the last record. In partial-page mode it is also needed when the next record's
            ' saved start page is later than this record's end page; that test reads entry
            ' nRecordIndex + 1 only after the last-record case has been ruled out.
            If Not bRecordPrinted OrElse Me.nPrintedRowNumber = Me.nRowCountPerPage OrElse Me.nRecordIndex = Me.dsDataSource.Tables(0).Rows.Count - 1 Then '在连续打印时，每日的最后一页不打印分隔线。
                bNeedPrintHLine = True
            ElseIf Me.m_bPrintSomePages Then '第一行是新起一行打始的标记，不占用空间。只打印当前页的。(最后一页有可能不满一页，最好打印所有行，以免有缺漏。)
                '如果当前记录不是这个区段的最后保存一行，（即第一行）则要打印，上一页的行数。
                If Me.clsListRecurPrintLocation(Me.nRecordIndex).clsLocation.nEndPageNo < Me.clsListRecurPrintLocation(Me.nRecordIndex + 1).clsLocation.nStartPageNo Then
                    bNeedPrintHLine = True
                End If
            End If
            If bNeedPrintHLine Then '在最后一行后面应该打印所有的分隔线。
                If Not bRecordPrinted Then
                    ' Unfinished record: the rule goes at the current position.
                    ptStart = Me.ptPrintStartPos
                    ptEnd = New PointF(ptStart.X + Me.szPrintSize.Width, ptStart.Y)
                Else
                    ptStart.X = Me.ptPrintStartPos.X
                    ' Otherwise it goes at the page bottom, past the rows still free. Example: 40
                    ' rows per page with 35 used puts it 5 row pitches down.
                    ptStart.Y = Me.ptPrintStartPos.Y + (Me.ftFont.Height + Me.sRowDistance) * (Me.nRowCountPerPage - Me.nPrintedRowNumber)
                    ptEnd = New PointF(ptStart.X + Me.szPrintSize.Width, ptStart.Y)
                End If

                ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
            End If
            '画垂直线
            ptStart.X = Me.ptPrintStartPos.X()
            ' Vertical lines run from the record's top to the closing rule when one is drawn, or
            ' else to the current position.
            ptStart.Y = Me.ptPrintStartPos.Y - nPrintedRowNumber * (Me.ftFont.Height + Me.sRowDistance) '记录所占用的总行数
            If bNeedPrintHLine Then
                ptEnd.Y = Me.ptPrintStartPos.Y + (Me.ftFont.Height + Me.sRowDistance) * (Me.nRowCountPerPage - Me.nPrintedRowNumber)
            Else
                ptEnd.Y = Me.ptPrintStartPos.Y
            End If
            For i As Integer = 0 To Me.clsColumnHeads.clsListColumnHead.Count - 2
                ptStart.X += Me.clsColumnHeads.clsListColumnHead(i).sWidth * Me.szPrintSize.Width
                ptEnd.X = ptStart.X
                If (ptEnd.X <> nBorderWidth OrElse ptStart.X <> nBorderWidth) Then
                    ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
                End If
            Next
        End If


        ' Source rows are indexed by strListContinuePrint.Count + nRecordIndex because
        ' InitPrintData leaves continue-info rows out of the print table. This assumes those rows
        ' come first, as GetPrintLocation also assumes when it writes positions back.
        Dim bIsBeforeRecordSecondOrTheFiveColumnSame As Boolean = False

        ' With a previous row, the record continues a group when both rows have the same column 0
        ' and that value is a positive integer.
        If Me.strListContinuePrint.Count + Me.nRecordIndex - 1 >= 0 Then

            If Me.m_dtDataSource.Rows(Me.strListContinuePrint.Count + Me.nRecordIndex - 1).Item(0).ToString = Me.m_dtDataSource.Rows(Me.strListContinuePrint.Count + Me.nRecordIndex).Item(0).ToString AndAlso CInt(Me.m_dtDataSource.Rows(Me.strListContinuePrint.Count + Me.nRecordIndex).Item(0).ToString) > 0 Then
                bIsBeforeRecordSecondOrTheFiveColumnSame = True
            End If
        Else
            ' For the first source row, a column 1 value above 1 means it continues a group from
            ' before; a value that does not convert counts as 1, which means not continuing.
            Dim nOrderType As Integer
            Try
                nOrderType = CInt(Me.m_dtDataSource.Rows(Me.strListContinuePrint.Count + Me.nRecordIndex).Item(1))
            Catch ex As Exception
                nOrderType = 1
            End Try
            If nOrderType > 1 Then
                bIsBeforeRecordSecondOrTheFiveColumnSame = True
            End If
        End If


        Dim bIsNextRecordSecondOrTheFiveColumnSame As Boolean = False

        ' The same test against the following row decides whether the group goes on after this
        ' record.
        If Me.strListContinuePrint.Count + Me.nRecordIndex + 1 <= Me.dtDataSource.Rows.Count - 1 Then
            If Me.m_dtDataSource.Rows(Me.strListContinuePrint.Count + Me.nRecordIndex + 1).Item(0).ToString = Me.m_dtDataSource.Rows(Me.strListContinuePrint.Count + Me.nRecordIndex).Item(0).ToString AndAlso CInt(Me.m_dtDataSource.Rows(Me.strListContinuePrint.Count + Me.nRecordIndex).Item(0).ToString) > 0 Then
                bIsNextRecordSecondOrTheFiveColumnSame = True
            End If
        End If

        ' The last source row cannot look ahead, so its place in m_clsOtherListOrder decides: the
        ' first entry means the group continues after it, the last entry means it continues one
        ' from before, and any other position means both. With no match, the earlier results
        ' stand.
        If Me.strListContinuePrint.Count + Me.nRecordIndex = Me.dtDataSource.Rows.Count - 1 AndAlso Me.m_clsOtherListOrder.Count > 1 Then

            Dim drOrder As DataRow = Me.m_dtDataSource.Rows(Me.strListContinuePrint.Count + Me.nRecordIndex)
            Dim i As Integer = 0
            For Each clsOrder As EMRS.DataModel.IHDOrder In Me.m_clsOtherListOrder
                If clsOrder.nOrderNo = CDbl(drOrder(0).ToString) And clsOrder.nOrderSubNo = CDbl(drOrder(1).ToString) Then
                    If i = 0 Then
                        bIsNextRecordSecondOrTheFiveColumnSame = True
                        Exit For
                    ElseIf i = Me.m_clsOtherListOrder.Count - 1 Then
                        bIsBeforeRecordSecondOrTheFiveColumnSame = True
                        Exit For
                    Else
                        bIsBeforeRecordSecondOrTheFiveColumnSame = True
                        bIsNextRecordSecondOrTheFiveColumnSame = True
                        Exit For
                    End If
                End If
                i += 1
            Next
        End If
        ' Any text still left in this record's row of the print table marks the record as
        ' unfinished, which turns a bottom piece into a middle piece below.
        If nRecordIndex <= dsPrintTables.Tables(nTableIndex).Rows.Count - 1 Then
            For j_Print As Integer = 0 To dsPrintTables.Tables(nTableIndex).Columns.Count - 1
                If dsPrintTables.Tables(nTableIndex).Rows(Me.nRecordIndex).Item(j_Print).ToString <> String.Empty Then
                    bRecordPrinted = False
                    Exit For
                End If
            Next
        End If

        '当不是跨页也不是跨页打印时，要添加粗线
        '打印粗线
        Dim nMeetNoAt As Integer

        ' A group start gets a top piece, or a middle piece if the previous record already drew a
        ' top. Inside a group the piece is middle, a finished group end gets bottom, and a lone
        ' record gets none.
        Dim ePrintSignType As PrintType.Enum_SignType = PrintType.Enum_SignType.NoSign
        If (Not bIsBeforeRecordSecondOrTheFiveColumnSame) AndAlso bIsNextRecordSecondOrTheFiveColumnSame Then
            '处理每一个区段的第一行
            If Me.m_ePreSignType = PrintType.Enum_SignType.TopSign Then '表示它不是某一对比区段的第一条
                ePrintSignType = PrintType.Enum_SignType.MiddleSign
            Else
                ePrintSignType = PrintType.Enum_SignType.TopSign '表示它是某一对比区段的第一条
            End If
        ElseIf bIsBeforeRecordSecondOrTheFiveColumnSame AndAlso bIsNextRecordSecondOrTheFiveColumnSame Then
            ePrintSignType = PrintType.Enum_SignType.MiddleSign
        ElseIf bIsBeforeRecordSecondOrTheFiveColumnSame AndAlso Not bIsNextRecordSecondOrTheFiveColumnSame Then
            '前一条的2.3.4.5列重同名。当前一条没有打印时
            If bRecordPrinted Then
                ePrintSignType = PrintType.Enum_SignType.BottomSign  '处理最后一个区段占用空间的行数达到最大值
            Else
                ePrintSignType = PrintType.Enum_SignType.MiddleSign
            End If
        Else
            ePrintSignType = PrintType.Enum_SignType.NoSign
        End If

        '如果标记了“第一行不合并”。而且是第一行。而且正在续打 

        If Me.bContinuePrint AndAlso Me.eContinuePrintType = PrintType.Enum_ContinuePrintType.Reform_ContinuePrint AndAlso Not bContinueInfoPrinted Then
            ' In a reformed continue print, nothing is bracketed until the continue info has been
            ' printed.
            ePrintSignType = PrintType.Enum_SignType.NoSign
        End If



        Dim bNotPrint As Boolean = False   '如果纸张太小的情况下，只表示有没有打下去

        ' Bracket X is the left edge of column 4, found by adding the widths of columns 0 to 3; Y
        ' is the record's top.
        ptSignStart.X = Me.ptPrintStartPos.X
        For i_ As Integer = 0 To 3
            ptSignStart.X += Me.clsListColumnStyle(i_).sWidth * Me.szPrintSize.Width
        Next

        ptSignStart.Y = Me.ptPrintStartPos.Y - nPrintedRowNumber * (Me.ftFont.Height + Me.sRowDistance)
        ' Width 2 makes the bracket heavier than the grid lines drawn with Pens.Black.
        Using penSign As System.Drawing.Pen = New Pen(System.Drawing.Color.Black, 2)
        ' Single-pass loop; every path reaches the Exit While after the sign is stored.
        While True

            Select Case ePrintSignType
                Case PrintType.Enum_SignType.TopSign
                    Dim bMeetX As Boolean = True '如果后面的行是短行，而且其中的标记己打印过。
                    ' nListStringRightLoc gives, per row, how far the printed text reaches. If it
                    ' covers every row of the record and the last row's text reaches the bracket
                    ' X, the top piece is dropped. Otherwise nMeetNoAt becomes the first row whose
                    ' text ends left of the bracket, or the list count if no row does. With no
                    ' list it stays 0.
                    If Not Me.nListStringRightLoc Is Nothing AndAlso Me.nListStringRightLoc.Count > 0 Then
                        If ptSignStart.X <= Me.nListStringRightLoc.Item(Me.nListStringRightLoc.Count - 1) AndAlso Me.nListStringRightLoc.Count = nPrintedRowNumber Then
                            bMeetX = False
                        End If

                        For nMeetNoAt = 0 To Me.nListStringRightLoc.Count - 1
                            If ptSignStart.X > Me.nListStringRightLoc.Item(nMeetNoAt) Then
                                '当前行与上一行冲突了。不打印
                                Exit For
                            End If
                        Next

                    End If

                    ' A dropped top is stored as NoSign, so the next record can still open a fresh
                    ' top.
                    If Not bMeetX Then
                        '不打印
                        ePrintSignType = PrintType.Enum_SignType.NoSign
                        Exit Select
                    End If

                    ' The top tick sits half a row pitch into row nMeetNoAt and runs
                    ' m_nOrderFlagWidth to the right.
                    ptStart = New PointF(ptSignStart.X, ptSignStart.Y + (Me.sRowDistance + Me.ftFont.Height) * (nMeetNoAt + 0.5))
                    ptEnd = New PointF(ptSignStart.X + Me.m_nOrderFlagWidth, ptStart.Y)

                    bNotPrint = False
                    ' Any point in ptListNotPrintLocation within one font height of this Y
                    ' suppresses the stroke; the same test guards every later stroke.
                    For Each pf As PointF In Me.ptListNotPrintLocation
                        If Math.Abs(pf.Y - ptStart.Y) < Me.ftFont.Height Then
                            bNotPrint = True
                            Exit For
                        End If
                    Next

                    If Me.bPrintRow AndAlso Not bNotPrint Then
                        ev.Graphics.DrawLine(penSign, ptStart, ptEnd)
                    End If

                    ' The vertical stroke starts one unit above the tick so the two strokes join,
                    ' then runs half a font height down.
                    ptStart = New PointF(ptEnd.X, ptEnd.Y - 1)
                    ptEnd.Y = CSng(ptEnd.Y + Me.ftFont.Height / 2)

                    If Me.bPrintRow AndAlso Not bNotPrint Then
                        ev.Graphics.DrawLine(penSign, ptStart, ptEnd)
                    End If
                    ' Each later row gets a stroke one font height long, starting one row spacing
                    ' below the previous stroke's end, which leaves the gaps between rows open.
                    ' These strokes do not check bPrintRow.
                    For j As Integer = nMeetNoAt + 1 To nPrintedRowNumber - 1
                        ptStart = New PointF(ptEnd.X, ptEnd.Y + Me.sRowDistance)  '这是上一点
                        ptEnd = New PointF(ptStart.X, ptStart.Y + Me.ftFont.Height) '这是本次点

                        bNotPrint = False
                        For Each pf As PointF In Me.ptListNotPrintLocation
                            If Math.Abs(pf.Y - ptStart.Y) < Me.ftFont.Height Then
                                bNotPrint = True

                                Exit For
                            End If
                        Next

                        If bNotPrint Then
                            Continue For
                        End If

                        ev.Graphics.DrawLine(penSign, ptStart, ptEnd)

                    Next
                Case PrintType.Enum_SignType.MiddleSign
                    For i As Integer = 0 To nPrintedRowNumber - 1
                        ' Middle piece: one stroke per row, starting half a row spacing below the
                        ' row's top. A stroke is skipped where that row's text reaches the
                        ' bracket.
                        ptStart = New PointF(ptSignStart.X + Me.m_nOrderFlagWidth, ptSignStart.Y + Me.sRowDistance / 2 + i * (Me.ftFont.Height + Me.sRowDistance))
                        ptEnd = New PointF(ptStart.X, ptStart.Y + Me.ftFont.Height) '这是本次点
                        bNotPrint = False
                        For Each pf As PointF In Me.ptListNotPrintLocation
                            If Math.Abs(pf.Y - ptStart.Y) < Me.ftFont.Height Then
                                bNotPrint = True

                                Exit For
                            End If
                        Next

                        If bNotPrint Then
                            Continue For
                        End If

                        If Not Me.nListStringRightLoc Is Nothing AndAlso i < Me.nListStringRightLoc.Count AndAlso ptStart.X <= Me.nListStringRightLoc.Item(i) Then
                            Continue For
                        End If

                        ' The stroke on the final row is drawn only when bPrintRow is set.
                        If i = nPrintedRowNumber - 1 Then
                            If Me.bPrintRow Then
                                ev.Graphics.DrawLine(penSign, ptStart, ptEnd)
                            End If
                        Else
                            ev.Graphics.DrawLine(penSign, ptStart, ptEnd)
                        End If

                    Next

                Case PrintType.Enum_SignType.BottomSign
                    ' Bottom piece: middle strokes for all rows but the last, then a short stroke
                    ' and a left-pointing tick on the last row.
                    If nPrintedRowNumber >= 2 Then
                        For i As Integer = 0 To nPrintedRowNumber - 2
                            ptStart = New PointF(ptSignStart.X + Me.m_nOrderFlagWidth, ptSignStart.Y + Me.sRowDistance / 2 + i * (Me.ftFont.Height + Me.sRowDistance))
                            ptEnd = New PointF(ptStart.X, ptStart.Y + Me.ftFont.Height) '这是本次点
                            bNotPrint = False
                            For Each pf As PointF In Me.ptListNotPrintLocation
                                If Math.Abs(pf.Y - ptStart.Y) < Me.ftFont.Height Then
                                    bNotPrint = True

                                    Exit For
                                End If
                            Next

                            If bNotPrint Then
                                Continue For
                            End If

                            If Not Me.nListStringRightLoc Is Nothing AndAlso i < Me.nListStringRightLoc.Count AndAlso ptStart.X <= Me.nListStringRightLoc.Item(i) Then
                                Continue For
                            End If

                            ev.Graphics.DrawLine(penSign, ptStart, ptEnd)
                        Next
                        ' Continues from the end of the last computed stroke, even if that stroke
                        ' was skipped.
                        ptStart = New PointF(ptEnd.X, ptEnd.Y + Me.sRowDistance) '这是本次点
                    Else
                        ' For a one-row record, the last row is also the first.
                        ptStart = New PointF(ptSignStart.X + Me.m_nOrderFlagWidth, ptSignStart.Y + Me.sRowDistance / 2)
                    End If
                    ' Half a font height plus 2 goes just past the row's middle, where the tick is
                    ' drawn.
                    ptEnd = New PointF(ptStart.X, CSng(ptStart.Y + Me.ftFont.Height / 2 + 2))
                    bNotPrint = False
                    For Each pf As PointF In Me.ptListNotPrintLocation
                        If Math.Abs(pf.Y - ptStart.Y) < Me.ftFont.Height Then
                            bNotPrint = True
                            Exit For
                        End If
                    Next

                    If Me.bPrintRow AndAlso Not bNotPrint Then
                        ev.Graphics.DrawLine(penSign, ptStart, ptEnd)
                    End If

                    ptEnd.Y -= 1

                    ' The tick runs back to the column-4 edge, one unit above the stroke end so
                    ' the two meet.
                    ptStart = New PointF(ptEnd.X - Me.m_nOrderFlagWidth, ptEnd.Y)
                    If Me.bPrintRow AndAlso Not bNotPrint Then
                        ev.Graphics.DrawLine(penSign, ptStart, ptEnd)
                    End If
            End Select
            ' Stored even when NoSign, because only a top piece directly before a record turns
            ' that record's top into a middle piece.
            m_ePreSignType = ePrintSignType
            Exit While
        End While
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds dsDataSource from dtDataSource with one print row per kept source row: 13 columns
    ''' for the long-term type and 10 otherwise. Repeated values are blanked. Continue-info rows are
    ''' either gathered in strListContinuePrint or, in partial-page mode, turned into saved
    ''' locations.
    ''' </summary>
    Protected Overloads Overrides Sub InitPrintData()
        bPrintPageCount = False '不打印总页数
        Dim clsListContinueInfoLocation As New List(Of PrintType.RecurPrintLocation)
        Dim dt As New DataTable()
        Dim dr As DataRow

        '初始化列
        If String.Compare(CStr(Me.htStaticContent.Item("Type")), "长期") = 0 Then
            For i As Integer = 0 To 12
                dt.Columns.Add()
            Next
        Else
            For i As Integer = 0 To 9
                dt.Columns.Add()
            Next
        End If
        ' Cleared on each build so the offset used by PrintRecordLine and ReInitFirstRecord counts
        ' only this run's skipped rows.
        Me.strListContinuePrint.Clear()
        For i As Integer = 0 To Me.dtDataSource.Rows.Count - 1
            ' Partial-page mode keeps every row and records its saved span with its continue info;
            ' normal mode drops rows whose column 6 is not empty.
            If m_bPrintSomePages Then
                Dim clsLocation As New PrintType.PrintLocation
                clsLocation.nStartPageNo = Me.dtDataSource.Rows(i).Item(2)
                clsLocation.nStartLineNo = Me.dtDataSource.Rows(i).Item(3)
                clsLocation.nEndPageNo = Me.dtDataSource.Rows(i).Item(4)
                clsLocation.nEndLineNo = Me.dtDataSource.Rows(i).Item(5)
                clsListContinueInfoLocation.Add(New PrintType.RecurPrintLocation(clsLocation, Me.dtDataSource.Rows(i).Item(6).ToString))
            Else
                If Not String.IsNullOrEmpty(Me.dtDataSource.Rows(i).Item(6).ToString) Then
                    '如果是连续打印
                    Me.strListContinuePrint.Add(CStr(Me.dtDataSource.Rows(i).Item(6)))
                    Continue For
                End If
            End If

            dr = dt.NewRow
            ' If the source has no more rows than nContinueBeginIndex, cells 0 and 1 stay unset.
            Dim nContinueBeginIndex As Integer = 0
            If m_bContinuePrintCrossPage Then
                nContinueBeginIndex = 1
            End If
            If Me.dtDataSource.Rows.Count > nContinueBeginIndex Then
                '第一行是标记行。请不要影响数据。
                If i > nContinueBeginIndex AndAlso Me.dtDataSource.Rows(i).Item(7).ToString = Me.dtDataSource.Rows(i - 1).Item(7).ToString Then
                    dr.Item(0) = String.Empty
                Else
                    ' Cell 0 is column 7 without its first two characters when it is longer than
                    ' two; it is blanked when equal to the previous row's column 7.
                    If Me.dtDataSource.Rows(i).Item(7).ToString.Length > 2 Then
                        dr.Item(0) = Me.dtDataSource.Rows(i).Item(7).ToString.Substring(2)
                    Else
                        dr.Item(0) = Me.dtDataSource.Rows(i).Item(7)
                    End If
                End If

                ' Cell 1 keeps at most the first five characters of column 8, so a seven-character
                ' value loses its last two; it is blanked only when both columns 7 and 8 repeat.
                If i > nContinueBeginIndex AndAlso Me.dtDataSource.Rows(i).Item(7).ToString = Me.dtDataSource.Rows(i - 1).Item(7).ToString AndAlso Me.dtDataSource.Rows(i).Item(8).ToString = Me.dtDataSource.Rows(i - 1).Item(8).ToString Then
                    dr.Item(1) = String.Empty
                Else
                    If Me.dtDataSource.Rows(i).Item(8).ToString.Length > 5 Then
                        dr.Item(1) = Me.dtDataSource.Rows(i).Item(8).ToString.Substring(0, 5)
                    Else
                        dr.Item(1) = Me.dtDataSource.Rows(i).Item(8)
                    End If
                End If
            End If

            dr.Item(2) = Me.dtDataSource.Rows(i).Item(9).ToString
            dr.Item(3) = Me.dtDataSource.Rows(i).Item(10)
            dr.Item(4) = String.Empty
            Dim bIsOtherLongOrder As Boolean = False
            ' Row 0 has no previous row, so its order's place in m_clsOtherListOrder decides: any
            ' position after the first marks it as continuing an earlier group.
            If i = 0 AndAlso Me.m_clsOtherListOrder.Count > 1 Then
                Dim drOrder As DataRow = Me.m_dtDataSource.Rows(0)
                Dim j As Integer = 0
                For Each clsOrder As EMRS.DataModel.IHDOrder In Me.m_clsOtherListOrder
                    If clsOrder.nOrderNo = CDbl(drOrder(0).ToString) And clsOrder.nOrderSubNo = CDbl(drOrder(1).ToString) Then
                        If j > 0 Then
                            bIsOtherLongOrder = True
                            Exit For
                        Else
                            Exit For
                        End If
                    End If
                    j += 1
                Next
            End If
            ' AndAlso binds tighter than OrElse, so this reads as (same column 0 as the previous
            ' row) or bIsOtherLongOrder. A continuing row keeps only cell 7; cells 5, 6 and 8 are
            ' blank and cells 9 onward stay unset.
            If i > 0 AndAlso Me.dtDataSource.Rows(i).Item(0).ToString = Me.dtDataSource.Rows(i - 1).Item(0).ToString OrElse bIsOtherLongOrder Then
                dr.Item(5) = String.Empty
                dr.Item(6) = String.Empty
                dr.Item(7) = Me.dtDataSource.Rows(i).Item(13).ToString
                dr.Item(8) = Me.dtDataSource.Rows(i).Item(14).ToString
                dr.Item(8) = String.Empty

            Else
                dr.Item(5) = Me.dtDataSource.Rows(i).Item(11)
                dr.Item(6) = Me.dtDataSource.Rows(i).Item(12)
                dr.Item(7) = Me.dtDataSource.Rows(i).Item(13).ToString
                dr.Item(8) = Me.dtDataSource.Rows(i).Item(14).ToString
                ' Without a Type entry, a non-continuing row is not added to the print table.
                If Me.htStaticContent.ContainsKey("Type") Then
                    If String.Compare(CStr(Me.htStaticContent.Item("Type")), "长期") = 0 Then
                        dr.Item(9) = Me.dtDataSource.Rows(i).Item(16)
                        dr.Item(10) = Me.dtDataSource.Rows(i).Item(17)
                        dr.Item(11) = Me.dtDataSource.Rows(i).Item(18).ToString
                        dr.Item(12) = Me.dtDataSource.Rows(i).Item(19).ToString
                    Else
                        dr.Item(9) = Me.dtDataSource.Rows(i).Item(15)
                    End If
                Else
                    Continue For
                End If

            End If

            dt.Rows.Add(dr)
        Next


        ' The base now sees this single table only.
        Me.dsDataSource.Tables.Clear()
        Me.dsDataSource.Merge(dt)

        ' The base gets the range together with the locations gathered above.
        If Me.m_bPrintSomePages Then
            MyBase.SetPrintSomePages(Me.m_nPageFrom, Me.m_nPageTo, clsListContinueInfoLocation)
        End If

    End Sub

    ''' <summary>
    ''' 再初始化首行数据。
    ''' </summary>
    ''' <param name="drRow"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub ReInitFirstRecord(ByRef drRow As System.Data.DataRow)
        '调整最后一行数据。将当前数据赋值给前一行.
        Dim nIndex As Integer = Me.nRecordIndex
        ' Refills cells 0 and 1 of a page's first row from the source, without the repeat
        ' blanking, so a page does not open with blanks. The source index is nRecordIndex plus the
        ' skipped continue-info rows, plus one when bCrossPage is set; past the last row nothing
        ' changes.
        If Me.bCrossPage Then
            nIndex += 1
        End If
        nIndex += Me.strListContinuePrint.Count
        If nIndex <= Me.dtDataSource.Rows.Count - 1 Then
            If Me.dtDataSource.Rows(nIndex).Item(7).ToString.Length > 2 Then
                drRow.Item(0) = Me.dtDataSource.Rows(nIndex).Item(7).ToString.Substring(2)
            Else
                drRow.Item(0) = Me.dtDataSource.Rows(nIndex).Item(7)
            End If
            If Me.dtDataSource.Rows(nIndex).Item(8).ToString.Length > 5 Then
                drRow.Item(1) = Me.dtDataSource.Rows(nIndex).Item(8).ToString.Substring(0, 5)
            Else
                drRow.Item(1) = Me.dtDataSource.Rows(nIndex).Item(8)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves overflowing or non-positive line numbers onto the neighbouring page, then writes each
    ''' span into columns 2 to 6. Continue-info entries fill the first rows of dtDataSource and
    ''' record entries the rows after them. With nothing collected, the caller's table is emptied
    ''' instead.
    ''' </summary>
    Private Overloads Sub GetPrintLocation(ByVal clsListRecordLocation As List(Of PrintType.PrintLocation), ByVal clsListContinueInfoLocation As List(Of PrintType.RecurPrintLocation), ByRef dtOrderRecord As OrderRecordDataTable)
        If clsListRecordLocation.Count = 0 AndAlso clsListContinueInfoLocation.Count = 0 Then
            dtOrderRecord.Rows.Clear()
            Return
        End If
        For i As Integer = 0 To clsListContinueInfoLocation.Count - 1
            Dim clsLocation As PrintType.PrintLocation = clsListContinueInfoLocation.Item(i).clsLocation
            If clsLocation.nStartLineNo > Me.nRowCountPerPage Then
                clsLocation.nStartPageNo += clsLocation.nStartLineNo \ Me.nRowCountPerPage
                clsLocation.nStartLineNo = clsLocation.nStartLineNo Mod Me.nRowCountPerPage
            ElseIf clsLocation.nStartPageNo > 1 AndAlso clsLocation.nStartLineNo <= 0 Then
                clsLocation.nStartPageNo -= 1
                clsLocation.nStartLineNo = Me.nRowCountPerPage + clsLocation.nStartLineNo
            End If

            If clsLocation.nEndLineNo > Me.nRowCountPerPage Then
                clsLocation.nEndPageNo += clsLocation.nEndLineNo \ Me.nRowCountPerPage
                clsLocation.nEndLineNo = clsLocation.nEndLineNo Mod Me.nRowCountPerPage
            ElseIf clsLocation.nEndPageNo > 1 AndAlso clsLocation.nEndLineNo <= 0 Then
                clsLocation.nEndPageNo -= 1
                clsLocation.nEndLineNo = Me.nRowCountPerPage + clsLocation.nEndLineNo
            End If

            clsLocation = Nothing

            ' Row i gets the entry's span and its continue info.
            Me.m_dtDataSource.Rows(i).Item(2) = clsListContinueInfoLocation.Item(i).clsLocation.nStartPageNo
            Me.m_dtDataSource.Rows(i).Item(3) = clsListContinueInfoLocation.Item(i).clsLocation.nStartLineNo
            Me.m_dtDataSource.Rows(i).Item(4) = clsListContinueInfoLocation.Item(i).clsLocation.nEndPageNo
            Me.m_dtDataSource.Rows(i).Item(5) = clsListContinueInfoLocation.Item(i).clsLocation.nEndLineNo
            Me.m_dtDataSource.Rows(i).Item(6) = clsListContinueInfoLocation.Item(i).strContinueInfo
        Next
        For i As Integer = 0 To clsListRecordLocation.Count - 1
            Dim clsLocation As PrintType.PrintLocation = clsListRecordLocation.Item(i)
            If clsLocation.nStartLineNo > Me.nRowCountPerPage Then
                clsLocation.nStartPageNo += clsLocation.nStartLineNo \ Me.nRowCountPerPage
                clsLocation.nStartLineNo = clsLocation.nStartLineNo Mod Me.nRowCountPerPage
            ElseIf clsLocation.nStartPageNo > 1 AndAlso clsLocation.nStartLineNo <= 0 Then
                clsLocation.nStartPageNo -= 1
                clsLocation.nStartLineNo = Me.nRowCountPerPage + clsLocation.nStartLineNo
            End If

            If clsLocation.nEndLineNo > Me.nRowCountPerPage Then
                clsLocation.nEndPageNo += clsLocation.nEndLineNo \ Me.nRowCountPerPage
                clsLocation.nEndLineNo = clsLocation.nEndLineNo Mod Me.nRowCountPerPage
            ElseIf clsLocation.nEndPageNo > 1 AndAlso clsLocation.nEndLineNo <= 0 Then
                clsLocation.nEndPageNo -= 1
                clsLocation.nEndLineNo = Me.nRowCountPerPage + clsLocation.nEndLineNo
            End If

            clsLocation = Nothing

            ' Record rows are offset by the number of continue-info entries and get an empty
            ' column 6, so the next InitPrintData will not treat them as continue-info rows.
            Me.m_dtDataSource.Rows(i + clsListContinueInfoLocation.Count).Item(2) = clsListRecordLocation.Item(i).nStartPageNo
            Me.m_dtDataSource.Rows(i + clsListContinueInfoLocation.Count).Item(3) = clsListRecordLocation.Item(i).nStartLineNo
            Me.m_dtDataSource.Rows(i + clsListContinueInfoLocation.Count).Item(4) = clsListRecordLocation.Item(i).nEndPageNo
            Me.m_dtDataSource.Rows(i + clsListContinueInfoLocation.Count).Item(5) = clsListRecordLocation.Item(i).nEndLineNo
            Me.m_dtDataSource.Rows(i + clsListContinueInfoLocation.Count).Item(6) = String.Empty
        Next

        ' The caller receives a copy of the whole source table, not a reference to it.
        dtOrderRecord = CType(Me.m_dtDataSource.Copy, OrderRecordDataTable)
    End Sub

End Class
End Namespace

' Prints laboratory test reports on top of the PrintSpecialTable base, each report being a header
' block of patient details, a two-column grid of up to twelve item rows and a signature footer.
' InitPrintData copies ten result columns from dtDataSource into the table the base prints, one
' printed row per source row and in the same order, so PrintRecord can read the header and footer
' fields from dtDataSource at the same nRecordIndex. For each row, PrintRecord decides whether a
' new report starts, draws that report's header and frame, moves the shared start position below
' the column headings and then hands the row to the base. Column-name and per-row-line printing
' from the base are overridden to do nothing, so the frame drawn here stands in their place.
' m_nReportItems and m_nPageReports carry state between PrintRecord calls across rows and pages.
Namespace CommonLib
Public Class PrintLabTestReport
    Inherits PrintSpecialTable
#Region "data members"
    Const CONST_STRING_COLUMN As String = "#COLUMN#"
    Const CONST_STRING_SEPERATOR As String = "#SEPERATOR#"
    ''' <summary>
    ''' Columns 0 to 16 of a source row feed the header and footer, columns 17 to 28 feed the item
    ''' cells, and column 29 is the key whose change starts a new report; both InitPrintData and
    ''' PrintRecord reach them by position.
    ''' </summary>
    Private m_dtDataSource As New PrintLabTestReportDataTable
    '实际报告头计数,用以解决一个医嘱多个标本的情况,暂定为一个医嘱两个标本
    Private m_nReportNo As Integer = 0
    '报告开始索引号,用以打印表头时取项目信息
    Private m_nReportItems As Integer = 0
    '每页可打印的报告项目
    Private m_nPageItems As Integer = 12
    '每页打印的报告数,用以控制去除后几页多余的空白报告
    Private m_nPageReports As Integer = 0
    '报告标题
    Private m_strReportTitle As String = "检验报告单"
    '报告项的标识带的宽度
    Private m_nOrderFlagWidth As Integer = 7

    Private m_ePreSignType As PrintType.Enum_SignType = PrintType.Enum_SignType.NoSign
#End Region

#Region "people update"
    ''' <summary>
    ''' Reads and writes pass straight through to MyBase.bPrintLine; the override changes nothing
    ''' about its value.
    ''' </summary>
    Public Overloads Property bPrintLine() As Boolean
        Get
            Return MyBase.bPrintLine
        End Get
        Set(ByVal Value As Boolean)
            MyBase.bPrintLine = Value
        End Set
    End Property

    ''' <summary>
    ''' Left empty so the base draws no column-name row; PrintRecord draws its own headings inside
    ''' each report's frame instead.
    ''' </summary>
    Protected Overrides Sub PrintColumnNameLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nMaxRowNumber As Integer)
        '去除列名

        Exit Sub
    End Sub

#End Region

#Region "report"
    Public Property strReportTitle() As String
        Get
            Return Me.m_strReportTitle
        End Get
        Set(ByVal Value As String)
            Me.m_strReportTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' The public setter lets a caller seed the start index, but PrintRecord overwrites it whenever
    ''' column 29 changes, and its value is the base for the twelve-item modulo.
    ''' </summary>
    Public Property nReportItems() As Integer
        Get
            Return Me.m_nReportItems
        End Get
        Set(ByVal Value As Integer)
            Me.m_nReportItems = Value
        End Set
    End Property

    ''' <summary>
    ''' Slot count per report, used for the blank-slot skip and the frame height, while the
    ''' new-report test in PrintRecord uses a literal 12, so both must agree.
    ''' </summary>
    Public ReadOnly Property nPageItems() As Integer
        Get
            Return Me.m_nPageItems
        End Get
    End Property

    Public Property dtDataSource() As PrintLabTestReportDataTable
        Get
            Return Me.m_dtDataSource
        End Get
        Set(ByVal Value As PrintLabTestReportDataTable)
            Me.m_dtDataSource = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the base's dsDataSource as a single table of ten unnamed columns, so its cells are
    ''' reached by position only.
    ''' </summary>
    Protected Overrides Sub InitPrintData()
        Dim i As Integer
        Dim dr As DataRow
        Dim dtPrint As DataTable = Nothing

        ' Clearing first keeps a repeated call from leaving an older table beside the new one.
        Me.dsDataSource.Tables.Clear()
        '初始化要打印的数据表
        dtPrint = New DataTable
        ' Ten cells form two side-by-side groups of five, matching the ten headings PrintRecord
        ' draws (code, item, result, reference, unit, twice).
        For i = 1 To 10
            dtPrint.Columns.Add()
        Next

        ' One printed row per source row in the same order, which PrintRecord depends on to look
        ' up header fields in m_dtDataSource by nRecordIndex; an empty source gives an empty
        ' table.
        For i = 0 To Me.m_dtDataSource.Rows.Count - 1
            dr = dtPrint.NewRow
            ' Source columns 17 to 19, 21 to 25, 27 and 28 go to cells 0 to 9; columns 20 and 26
            ' are skipped.
            dr.Item(0) = Me.m_dtDataSource.Rows(i).Item(17)
            dr.Item(1) = Me.m_dtDataSource.Rows(i).Item(18)
            dr.Item(2) = Me.m_dtDataSource.Rows(i).Item(19)
            '去除检验单位
            dr.Item(3) = Me.m_dtDataSource.Rows(i).Item(21)
            dr.Item(4) = Me.m_dtDataSource.Rows(i).Item(22)
            dr.Item(5) = Me.m_dtDataSource.Rows(i).Item(23)
            dr.Item(6) = Me.m_dtDataSource.Rows(i).Item(24)
            dr.Item(7) = Me.m_dtDataSource.Rows(i).Item(25)
            dr.Item(8) = Me.m_dtDataSource.Rows(i).Item(27)
            '新增单位信息，便于计算

            dr.Item(9) = Me.m_dtDataSource.Rows(i).Item(28)
            dtPrint.Rows.Add(dr)
        Next

        Me.dsDataSource.Tables.Add(dtPrint)
    End Sub

    '在表头之后打印基本信息
    Protected Overrides Function PrintRecord(ByVal drPrintRow As System.Data.DataRow, ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByRef nPrintedRowCount As Integer, Optional ByVal clsPrintLocation As PrintType.PrintLocation = Nothing) As Boolean
        Dim bRtn As Boolean
        Dim i As Integer
        ' Fonts are created on each call and disposed on both return paths below.
        Dim fontTitle As New System.Drawing.Font("宋体", 12, FontStyle.Bold)
        Dim fontRegularBold As New System.Drawing.Font("宋体", 10.5F, FontStyle.Bold)
        Dim font As New System.Drawing.Font("宋体", 9)
        Dim ptCurrent As System.Drawing.PointF
        Dim nColumn2Distance As Integer
        Dim nColumn3Distance As Integer
        Dim nColumn4Distance As Integer

        ptCurrent = New System.Drawing.PointF
        ' Offsets from the left start for the second, third and fourth columns of the
        ' patient-detail rows.
        nColumn2Distance = 160
        nColumn3Distance = 320
        nColumn4Distance = 480
        If (Not ev Is Nothing) Then
            ' A header is drawn for the first record, after twelve items since the report began,
            ' for the first row of a page after the first, or when column 29 differs from the
            ' previous row. The index-0 test must stay first, because OrElse then skips the
            ' Rows(nRecordIndex - 1) lookups.
            If ((Me.nRecordIndex = 0) OrElse (((Me.nRecordIndex - Me.m_nReportItems) Mod 12) = 0) OrElse ((Me.nPrintPageNumber > 1) AndAlso (Me.nPrintedRowNumber = 0)) OrElse (Me.m_dtDataSource.Rows(Me.nRecordIndex - 1).Item(29) <> Me.m_dtDataSource.Rows(Me.nRecordIndex).Item(29))) Then
                ptCurrent.X = ptPrintStartPos.X
                ptCurrent.Y = ptPrintStartPos.Y
                ' Only a change of column 29 closes the previous report early; a twelve-item
                ' rollover keeps m_nReportItems, so the modulo goes on counting from the same
                ' start.
                If (Me.nRecordIndex > 0 AndAlso Me.m_dtDataSource.Rows(Me.nRecordIndex - 1).Item(29) <> Me.m_dtDataSource.Rows(Me.nRecordIndex).Item(29)) Then
                    If ((Me.nRecordIndex - Me.m_nReportItems) Mod 12) <> 0 Then
                        ' Moves down past the previous report's unused slots: a report starting at
                        ' index 0 whose key changes at index 5 used 5 Mod 12 = 5 slots, so the
                        ' header drops 12 - 5 = 7 rows.
                        ptCurrent.Y = ptCurrent.Y + (ftFont.Height + sRowDistance) * (Me.nPageItems - ((Me.nRecordIndex - Me.m_nReportItems) Mod Me.nPageItems))
                    End If
                    ' The new report's items are counted from this record.
                    Me.m_nReportItems = Me.nRecordIndex
                End If
                ' Counts the headers on the current page; the fourth one is not drawn.
                Me.m_nPageReports += 1
                If (Me.m_nPageReports > 3) Then
                    '不再打印空白医嘱
                    Me.m_nPageReports = 0
                    ' Reports the page's rows as used up and resets the counter; this record then
                    ' goes to the base with no header drawn.
                    Me.nPrintedRowNumber = Me.nRowCountPerPage
                    ' Because nPrintedRowNumber was just set equal to nRowCountPerPage, the offset
                    ' added here is zero rows.
                    Me.ptPrintStartPos = New PointF(ptPrintStartPos.X, ptPrintStartPos.Y + (ftFont.Height + sRowDistance) * ((Me.nRowCountPerPage) - (Me.nPrintedRowNumber)))
                    fontTitle.Dispose()
                    fontRegularBold.Dispose()
                    font.Dispose()
                    Return MyBase.PrintRecord(drPrintRow, ev, nPrintedRowCount, Nothing)
                ElseIf (Me.m_nPageReports > 1) Then
                    ptCurrent.Y = ptCurrent.Y + (Me.ftFont.Height + Me.sRowDistance)
                    ptCurrent.Y = ptCurrent.Y + (Me.ftFont.Height + Me.sRowDistance)
                End If
                Me.m_nReportNo += 1

                ' From the start point the layout is one row down to the title, two more to the
                ' first of three patient-detail rows, then one row each down to the column-heading
                ' row.
                ptCurrent.Y = ptCurrent.Y + (Me.ftFont.Height + Me.sRowDistance)
                '先不限制有患者姓名信息才打印
                ev.Graphics.DrawString(m_strReportTitle, fontTitle, Brushes.Black, New PointF(ptCurrent.X + 200, ptCurrent.Y))
                ptCurrent.Y = ptCurrent.Y + (Me.ftFont.Height + Me.sRowDistance)
                ptCurrent.Y = ptCurrent.Y + (Me.ftFont.Height + Me.sRowDistance)

                ' Patient fields come from source columns 0 to 11, four per row, placed at offsets
                ' 0, nColumn2Distance, nColumn3Distance and nColumn4Distance.
                ev.Graphics.DrawString(String.Format("姓名：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(0)), font, Brushes.Black, ptCurrent)
                ev.Graphics.DrawString(String.Format("类型：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(1)), font, Brushes.Black, New PointF(ptCurrent.X + nColumn2Distance, ptCurrent.Y))
                ev.Graphics.DrawString(String.Format("床号：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(2)), font, Brushes.Black, New PointF(ptCurrent.X + nColumn3Distance, ptCurrent.Y))
                ev.Graphics.DrawString(String.Format("标本类型：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(3)), font, Brushes.Black, New PointF(ptCurrent.X + nColumn4Distance, ptCurrent.Y))
                ptCurrent.Y = ptCurrent.Y + (Me.ftFont.Height + Me.sRowDistance)
                ev.Graphics.DrawString(String.Format("性别：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(4)), font, Brushes.Black, ptCurrent)
                '显示门诊号或住院号，此处处理需特别注意编程
                ev.Graphics.DrawString(String.Format("ID号：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(5)), font, Brushes.Black, New PointF(ptCurrent.X + nColumn2Distance, ptCurrent.Y))

                ev.Graphics.DrawString(String.Format("费别：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(6)), font, Brushes.Black, New PointF(ptCurrent.X + nColumn3Distance, ptCurrent.Y))
                ev.Graphics.DrawString(String.Format("送检时间：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(7)), font, Brushes.Black, New PointF(ptCurrent.X + nColumn4Distance, ptCurrent.Y))

                ptCurrent.Y = ptCurrent.Y + (Me.ftFont.Height + Me.sRowDistance)
                ev.Graphics.DrawString(String.Format("年龄：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(8)), font, Brushes.Black, ptCurrent)
                '这里打印的是科室中文名称，入院科室号=分部+病区+科室
                ev.Graphics.DrawString(String.Format("科室：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(9)), font, Brushes.Black, New PointF(ptCurrent.X + nColumn2Distance, ptCurrent.Y))
                '诊断为住院诊断
                ev.Graphics.DrawString(String.Format("诊断：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(10)), font, Brushes.Black, New PointF(ptCurrent.X + nColumn3Distance, ptCurrent.Y))

                ev.Graphics.DrawString(String.Format("备注：{0}", Me.m_dtDataSource.Rows(nRecordIndex).Item(11)), font, Brushes.Black, New PointF(ptCurrent.X + nColumn4Distance, ptCurrent.Y))

                ptCurrent.Y = ptCurrent.Y + (ftFont.Height + sRowDistance)

                '第一条横线
                ev.Graphics.DrawLine(System.Drawing.Pens.Black, New PointF(ptCurrent.X, ptCurrent.Y - (sRowDistance / 2)), New PointF(ptCurrent.X + szPrintSize.Width, ptCurrent.Y - (sRowDistance / 2)))
                '第二条横线
                ev.Graphics.DrawLine(System.Drawing.Pens.Black, New PointF(ptCurrent.X, ptCurrent.Y + (ftFont.Height) + (sRowDistance / 2)), New PointF(ptCurrent.X + szPrintSize.Width, ptCurrent.Y + (ftFont.Height) + (sRowDistance / 2)))

                ' ptCurrent.X grows by the previous column's sWidth times the print width, e.g.
                ' widths 0.1 and 0.2 on a width of 700 put the third heading 70 + 140 = 210 units
                ' right of the start.
                For i = 0 To clsColumnHeads.clsListColumnHead.Count - 1
                    If (i > 0) Then
                        ptCurrent.X = ptCurrent.X + clsColumnHeads.clsListColumnHead(i - 1).sWidth * szPrintSize.Width
                    End If

                    ' Each label is centred in its column by a hand-tuned subtraction; indexes 0
                    ' to 4 and 5 to 9 give the same five labels for the two halves, and any column
                    ' past 9 gets none.
                    Select Case i
                        Case 0
                            ev.Graphics.DrawString("代号", fontTitle, Brushes.Black, New PointF(ptCurrent.X + (clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width / 2) - 12, ptCurrent.Y))
                        Case 2
                            ev.Graphics.DrawString("结果", fontTitle, Brushes.Black, New PointF(ptCurrent.X + (clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width / 2) - 29, ptCurrent.Y))
                        Case 1
                            ev.Graphics.DrawString("项目", fontTitle, Brushes.Black, New PointF(ptCurrent.X + (clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width / 2) - 39, ptCurrent.Y))
                        Case 3
                            ev.Graphics.DrawString("参考值", fontTitle, Brushes.Black, New PointF(ptCurrent.X + (clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width / 2) - 28, ptCurrent.Y))
                        Case 4
                            ev.Graphics.DrawString("单位", fontTitle, Brushes.Black, New PointF(ptCurrent.X + (clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width / 2) - 19, ptCurrent.Y))

                            '第五组
                        Case 5
                            ev.Graphics.DrawString("代号", fontTitle, Brushes.Black, New PointF(ptCurrent.X + (clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width / 2) - 15, ptCurrent.Y))
                        Case 7
                            ev.Graphics.DrawString("结果", fontTitle, Brushes.Black, New PointF(ptCurrent.X + (clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width / 2) - 19, ptCurrent.Y))
                        Case 6
                            ev.Graphics.DrawString("项目", fontTitle, Brushes.Black, New PointF(ptCurrent.X + (clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width / 2) - 39, ptCurrent.Y))
                        Case 8
                            ev.Graphics.DrawString("参考值", fontTitle, Brushes.Black, New PointF(ptCurrent.X + (clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width / 2) - 28, ptCurrent.Y))
                        Case 9
                            ev.Graphics.DrawString("单位", fontTitle, Brushes.Black, New PointF(ptCurrent.X + (clsColumnHeads.clsListColumnHead(i).sWidth * szPrintSize.Width / 2) - 19, ptCurrent.Y))

                    End Select
                Next

                ' Charges six rows of the page's row count to the header block.
                Me.nPrintedRowNumber += 6
                ' Moves the shared start position to the row under the column headings, where the
                ' item rows begin.
                Me.ptPrintStartPos = New PointF(Me.ptPrintStartPos.X, ptCurrent.Y + (Me.ftFont.Height + Me.sRowDistance))


                ptCurrent.X = Me.ptPrintStartPos.X
                ' Jumps past the heading row and all m_nPageItems slots to the frame's bottom
                ' however many items the report has, 13 rows with twelve slots, so the divider and
                ' third rule below always span the full block.
                ptCurrent.Y = ptCurrent.Y + (Me.ftFont.Height + Me.sRowDistance) * (Me.m_nPageItems + 1)
                '打印竖线(用于分离双栏内容)
                ev.Graphics.DrawLine(System.Drawing.Pens.Black, New PointF(ptCurrent.X + (Me.szPrintSize.Width / 2), ptCurrent.Y - (Me.ftFont.Height + Me.sRowDistance) * Me.m_nPageItems), New PointF(ptCurrent.X + (Me.szPrintSize.Width / 2), ptCurrent.Y))

                '打印第三条横线
                ev.Graphics.DrawLine(System.Drawing.Pens.Black, New PointF(ptCurrent.X, ptCurrent.Y + (Me.sRowDistance / 2)), New PointF(ptCurrent.X + Me.szPrintSize.Width, ptCurrent.Y + sRowDistance / 2))

                '重新确立打印坐标
                ptCurrent.Y = ptCurrent.Y + (Me.ftFont.Height / 2)

                ' The footer sits half a font height below the third line. The apply time is column 7,
                ' the same value shown as the submission time in the header.
                ev.Graphics.DrawString(String.Format("送检医生：{0}", Me.m_dtDataSource.Rows(Me.nRecordIndex).Item(12)), font, Brushes.Black, New PointF(ptCurrent.X, ptCurrent.Y))
                ev.Graphics.DrawString(String.Format("申请时间：{0}", Me.m_dtDataSource.Rows(Me.nRecordIndex).Item(7)), font, Brushes.Black, New PointF(ptCurrent.X + 100, ptCurrent.Y))
                ev.Graphics.DrawString(String.Format("报告日期：{0}", Me.m_dtDataSource.Rows(Me.nRecordIndex).Item(14)), font, Brushes.Black, New PointF(ptCurrent.X + 280, ptCurrent.Y))

                ev.Graphics.DrawString(String.Format("送检员：{0}", Me.m_dtDataSource.Rows(Me.nRecordIndex).Item(15)), font, Brushes.Black, New PointF(ptCurrent.X + 460, ptCurrent.Y))
                ev.Graphics.DrawString(String.Format("复核员：{0}", Me.m_dtDataSource.Rows(Me.nRecordIndex).Item(16)), font, Brushes.Black, New PointF(ptCurrent.X + 560, ptCurrent.Y))

            End If
        End If

        fontTitle.Dispose()
        fontRegularBold.Dispose()
        font.Dispose()
        ' Both paths end in the base PrintRecord with Nothing as the location, so a
        ' clsPrintLocation passed in is not forwarded.
        bRtn = MyBase.PrintRecord(drPrintRow, ev, nPrintedRowCount, Nothing)
        Return bRtn
    End Function

    '根据情况是否打印横线
    Protected Overrides Sub PrintRecordLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nPrintedRowCount As Integer, ByVal bRecordPrinted As Boolean, Optional ByVal bNeedPrintLine As Boolean = True)
        ' Left empty so no line is drawn under each item row; the rules drawn in PrintRecord are
        ' the only lines a report gets.
        Exit Sub
    End Sub
#End Region

End Class
End Namespace

' Prints a two-column reminder list on top of PrintTable and closes it with a footer.
' InitPrintData copies the rows of dtDataSource into a new two-column table and merges the result
' into dsDataSource, which the base class prints from. When the row count is a multiple of 40, or
' leaves 38 or 39 rows in the last 40-row block, it first inserts blank filler rows.
' PrintColumnNameLine draws the rules around the header. PrintRecordLine draws the count, creator
' and creation date after the last record, so strCreator and dtCreateDate should be set before
' printing.
Imports System.Drawing

Namespace CommonLib
Public Class RemindDataTable
    Inherits DataTable

    ''' <summary>
    ''' Creates the two columns that InitPrintData reads by position 0 and 1.
    ''' </summary>
    Public Sub New()
        Columns.Add(0)
        Columns.Add(1)
    End Sub
End Class

Public Class PrintRemind
    Inherits PrintTable
    Private m_dtDataSource As New RemindDataTable
    Private m_nRemindCount As Nullable(Of Integer)
    Private m_strCreator As String
    Private m_dtCreateDate As Nullable(Of Date)


    Property nRemindCount() As Nullable(Of Integer)
        Get
            Return m_nRemindCount
        End Get
        Set(ByVal val As Nullable(Of Integer))
            m_nRemindCount = val
        End Set
    End Property
    Property strCreator() As String
        Get
            Return m_strCreator
        End Get
        Set(ByVal val As String)
            m_strCreator = val
        End Set
    End Property
    Property dtCreateDate() As Nullable(Of Date)
        Get
            Return m_dtCreateDate
        End Get
        Set(ByVal val As Nullable(Of Date))
            m_dtCreateDate = val
        End Set
    End Property

    Property dtDataSource() As RemindDataTable
        Get
            Return m_dtDataSource
        End Get
        Set(ByVal val As RemindDataTable)
            m_dtDataSource = val
        End Set
    End Property

    ''' <summary>
    ''' Draws a 2-unit rule just above the header and a thin default-pen rule below it. The gap is
    ''' the header font height times nMaxRowNumber plus clsColumnHeads.nDistance: with height 20,
    ''' two header rows and distance 4, the lower rule sits 44 units down.
    ''' </summary>
    Protected Overrides Sub PrintColumnNameLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nMaxRowNumber As Integer)
        If ev Is Nothing Then
            Exit Sub
        End If
        Dim p As New Pen(Color.Black, 2) '宽度 2
        Dim ptStart As PointF
        Dim ptEnd As PointF
        ptStart.X = ptPrintStartPos.X '表格起点
        ptStart.Y = nColumnStartPos - 3 '列名起点
        ptEnd.X = ptPrintStartPos.X + szPrintSize.Width '表格终点
        ptEnd.Y = ptStart.Y
        '打印列名上面那条线
        ev.Graphics.DrawLine(p, ptStart, ptEnd)

        ptStart.Y = ptStart.Y + (clsColumnHeads.ftFont.Height * nMaxRowNumber + clsColumnHeads.nDistance)
        ptEnd.Y = ptStart.Y
        '打印列名下面那根粗线
        ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
        p.Dispose()
    End Sub
 
    ''' <summary>
    ''' Does not call the base version, so no per-record separator is drawn here. It only adds the
    ''' footer after the last record of the current table, and only when at least one row was
    ''' printed on the page.
    ''' </summary>
    Protected Overrides Sub PrintRecordLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nPrintedRowNumber As Integer, ByVal bRecordPrinted As Boolean, Optional ByVal bNeedPrintLine As Boolean = True)
        '打印完数据后,每页的最后一行打印总数,和制表人,制表日期
        If ev Is Nothing Then
            Exit Sub
        End If
        If nPrintedRowNumber = 0 Then
            Exit Sub
        End If
        If nRecordIndex = dsPrintTables.Tables(nTableIndex).Rows.Count - 1 Then '只有最后一条记录才需要打印总人数,制表人
            If bRecordPrinted AndAlso Not ev Is Nothing Then '如果已经打印过记录了,并且不是将要取消的打印预览,此时才需要打印总人数,制表人
                Dim ftTemp As New Font("宋体", 12)
                ' The count comes from dtDataSource, so filler rows added in InitPrintData are not
                ' counted.
                Dim strTemp As String = "合计" + Space(6) + "提醒条数：" & Me.dtDataSource.Rows.Count
                Dim ptTemp As PointF

                Dim PenTemp As New Pen(Color.Black, 2) '宽度 2
                Dim ptStartTemp As PointF
                Dim ptEndTemp As PointF

                ptTemp.X = ptPrintStartPos.X + 2
                ' The footer starts one row height (font height plus row distance) below the
                ' current print position.
                ptTemp.Y = Me.ptPrintStartPos.Y + (ftFont.Height + sRowDistance)

                '打印总人数
                ev.Graphics.DrawString(strTemp, ftTemp, Brushes.Black, ptTemp)
                ptStartTemp.X = ptPrintStartPos.X
                ' The rule sits 1 unit under the measured height of the total line, and the
                ' creator line starts 5 units under the rule.
                ptStartTemp.Y = ptTemp.Y + ev.Graphics.MeasureString(strTemp, ftTemp).Height + 1
                ptEndTemp.X = ptPrintStartPos.X + szPrintSize.Width
                ptEndTemp.Y = ptStartTemp.Y
                ev.Graphics.DrawLine(PenTemp, ptStartTemp, ptEndTemp)
                '打印制表人和制表时间
                strTemp = "制表人：" + Me.m_strCreator + Space(40) + "制表日期："
                ' Without a date, the date label is printed with nothing after it.
                If Me.m_dtCreateDate.HasValue = True Then
                    strTemp = strTemp + Me.m_dtCreateDate.Value.ToString("yyyy年MM月dd日")
                End If
                ptTemp.X = ptPrintStartPos.X + 1
                ptTemp.Y = ptStartTemp.Y + 5
                ev.Graphics.DrawString(strTemp, ftTemp, Brushes.Black, ptTemp)
                ftTemp.Dispose()
                PenTemp.Dispose()
            End If
        End If
    End Sub

    Protected Overrides Sub InitPrintData()
        bPrintPageCount = True
        bDoTrim = False

        '每页打印40条
        Dim row As DataRow
        Dim dtTemp As New DataTable

        For nIndex As Integer = 0 To 1
            dtTemp.Columns.Add()
        Next

        ' Only the first two columns of each source row are copied.
        For nIndex As Integer = 0 To dtDataSource.Rows.Count - 1
            row = dtTemp.NewRow
            row(0) = dtDataSource.Rows(nIndex).Item(0)
            row(1) = dtDataSource.Rows(nIndex).Item(1)
            dtTemp.Rows.Add(row)
        Next
        ' InsertAt at Count - 1 keeps the last real row last. For 40 rows, one blank goes in
        ' before it, giving 41 rows, so the last row starts a new block. 41 Mod 40 is 1, so the
        ' next check adds nothing. An empty table is skipped by the first condition.
        If dtTemp.Rows.Count > 0 AndAlso dtTemp.Rows.Count Mod 40 = 0 Then
            row = dtTemp.NewRow
            row(0) = Space(6)
            dtTemp.Rows.InsertAt(row, dtTemp.Rows.Count - 1)
        End If
        ' For a remainder of 38 or 39, the loop runs 40 - remainder + 1 times. So 38 rows gain 3
        ' blanks and 39 gain 2, both ending at 41. Filler rows set only column 0, to six spaces.
        If dtTemp.Rows.Count Mod 40 > 37 Then
            For nIndex As Integer = 0 To 40 - dtTemp.Rows.Count Mod 40
                row = dtTemp.NewRow
                row(0) = Space(6)
                dtTemp.Rows.InsertAt(row, dtTemp.Rows.Count - 1)
            Next
        End If

        ' The table is cleared before the merge, so only this run's rows reach the base class.
        dsDataSource.Tables.Clear()
        dsDataSource.Merge(dtTemp)
    End Sub
End Class
End Namespace

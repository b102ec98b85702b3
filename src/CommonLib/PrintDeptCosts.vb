' Prints a department cost list from an eleven-column table, then a summary block. Callers fill
' dtDataSource and set the optional visit count, cost, receivable, creator and date properties
' before printing. InitPrintData copies the rows into a fresh table and pads it with blank rows so
' the row count never lands on, or within two rows of, a multiple of 40. It then merges the result
' into the inherited dsDataSource. PrintColumnNameLine frames the headings with a thick and a thin
' rule. PrintRecordLine draws the totals, a rule and a creator line after the last record of the
' current table.
Option Explicit On
Option Strict On
Imports System.Drawing.Printing
Namespace CommonLib
''' <summary>
''' 科室费用数据表
''' </summary>
''' <remarks></remarks>
Public Class DeptCostsDataTable
    Inherits DataTable
    ''' <summary>
    ''' 列定义
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Creates eleven string columns named "0" to "10". InitPrintData reads them by position 0
        ' to 10, so the count must stay in step with it.
        For I As Integer = 0 To 10
            Me.Columns.Add(CStr(I))
        Next
    End Sub
End Class
''' <summary>
''' 打印科室费用
''' </summary>
''' <remarks></remarks>
Public Class PrintDeptCosts
    Inherits PrintTable

    '数据表
    Private m_dtDataSource As New DeptCostsDataTable

    '人次
    Private m_nPatientCount As Nullable(Of Integer)
    '费用
    Private m_dTotalCosts As Nullable(Of Double)
    '应收费用
    Private m_dTotalCharges As Nullable(Of Double)
    '制表人
    Private m_strCreator As String
    '制表日期
    Private m_dtCreateDate As Nullable(Of Date)

    ''' <summary>
    ''' 人次
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property nPatientCount() As Nullable(Of Integer)
        Get
            Return m_nPatientCount
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_nPatientCount = value
        End Set
    End Property

    ''' <summary>
    ''' 费用
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property dTotalCosts() As Nullable(Of Double)
        Get
            Return Me.m_dTotalCosts
        End Get
        Set(ByVal value As Nullable(Of Double))
            Me.m_dTotalCosts = value
        End Set
    End Property

    ''' <summary>
    ''' 应收费用
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property dTotalCharges() As Nullable(Of Double)
        Get
            Return Me.m_dTotalCharges
        End Get
        Set(ByVal value As Nullable(Of Double))
            Me.m_dTotalCharges = value
        End Set
    End Property

    ''' <summary>
    ''' 制表人
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property strCreator() As String
        Get
            Return Me.m_strCreator
        End Get
        Set(ByVal value As String)
            Me.m_strCreator = value
        End Set
    End Property

    ''' <summary>
    ''' 制表日期
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property dtCreateDate() As Nullable(Of Date)
        Get
            Return Me.m_dtCreateDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            Me.m_dtCreateDate = value
        End Set
    End Property

    ''' <summary>
    ''' 数据表
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property dtDataSource() As DeptCostsDataTable
        Get
            Return Me.m_dtDataSource
        End Get
        Set(ByVal value As DeptCostsDataTable)
            Me.m_dtDataSource = value
        End Set
    End Property

    ''' <summary>
    ''' 打印列标题
    ''' </summary>
    ''' <param name="ev"></param>
    ''' <param name="nMaxRowNumber"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub PrintColumnNameLine(ByVal ev As PrintPageEventArgs, ByVal nMaxRowNumber As Integer)
        If ev Is Nothing Then Return

        ' A thick rule 2 units wide is drawn 3 units above nColumnStartPos, across the full print
        ' width from ptPrintStartPos.X.
        Dim penGrid As New Pen(Color.Black, 2)
        Dim ptDest As PointF, ptSource As PointF

        ptSource.X = Me.ptPrintStartPos.X
        ptSource.Y = Me.nColumnStartPos - 3
        ptDest.X = ptPrintStartPos.X + Me.szPrintSize.Width
        ptDest.Y = ptSource.Y
        ev.Graphics.DrawLine(penGrid, ptSource, ptDest)

        ' The thin rule goes below every heading row plus the heading gap. For example, a font
        ' height of 15 with 2 heading rows and nDistance 4 places it 34 units below the thick
        ' rule.
        ptSource.Y += Me.clsColumnHeads.ftFont.Height * nMaxRowNumber + Me.clsColumnHeads.nDistance
        ptDest.Y = ptSource.Y
        ev.Graphics.DrawLine(Pens.Black, ptSource, ptDest)
        ' Only the pen created here is disposed. Pens.Black is a shared system pen and must not be
        ' disposed.
        penGrid.Dispose()
    End Sub

    ''' <summary>
    ''' 打印行
    ''' </summary>
    ''' <param name="ev"></param>
    ''' <param name="nPrintedRowNumber"></param>
    ''' <param name="bRecordPrinted"></param>
    ''' <param name="bNeedPrintLine"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub PrintRecordLine(ByVal ev As PrintPageEventArgs, ByVal nPrintedRowNumber As Integer, ByVal bRecordPrinted As Boolean, Optional ByVal bNeedPrintLine As Boolean = True)
        If ev IsNot Nothing Then
            ' A call that printed no row draws nothing.
            If nPrintedRowNumber = 0 Then Return
            ' The summary is drawn only when the current record is the last row of the table being
            ' printed, and only if that record was actually printed.
            If Me.nRecordIndex = Me.dsPrintTables.Tables(nTableIndex).Rows.Count - 1 Then
                If bRecordPrinted AndAlso Not ev Is Nothing Then
                    Dim fontTotal As New Font("宋体", 12)
                    Dim strTotal As String = "合计" & Space(6) & "人次："
                    ' Each nullable total is appended only when set, so an unset value leaves its
                    ' label with nothing after it.
                    If Me.m_nPatientCount.HasValue Then strTotal &= Me.m_nPatientCount.Value.ToString()
                    strTotal &= Space(16) & "费用："
                    If Me.m_dTotalCosts.HasValue Then strTotal &= Me.m_dTotalCosts.Value.ToString()
                    strTotal &= Space(6) & "应收费用："
                    If Me.m_dTotalCharges.HasValue Then strTotal &= Me.m_dTotalCharges.Value.ToString()
                    Dim ptText As PointF
                    ptText.X = Me.ptPrintStartPos.X + 2
                    ' The summary text is placed one row height, the font height plus
                    ' sRowDistance, below ptPrintStartPos.Y.
                    ptText.Y = Me.ptPrintStartPos.Y + (Me.ftFont.Height + Me.sRowDistance)
                    ev.Graphics.DrawString(strTotal, fontTotal, Brushes.Black, ptText)

                    Dim penLine As New Pen(Color.Black, 2)
                    Dim ptDest2, ptSource2 As PointF
                    ptSource2.X = ptPrintStartPos.X
                    ' The measured height of the summary text places the thick rule 1 unit under
                    ' that text.
                    ptSource2.Y = ptText.Y + ev.Graphics.MeasureString(strTotal, fontTotal).Height + 1
                    ptDest2.X = ptPrintStartPos.X + szPrintSize.Width
                    ptDest2.Y = ptSource2.Y
                    ev.Graphics.DrawLine(penLine, ptSource2, ptDest2)
                    penLine.Dispose()

                    strTotal = "制表人：" & Me.m_strCreator & Space(50) & "制表日期："
                    ' An unset date prints the label alone. A set date uses the year-month-day
                    ' pattern with Chinese unit characters.
                    If Me.m_dtCreateDate.HasValue Then strTotal &= Me.m_dtCreateDate.Value.ToString("yyyy年MM月dd日")
                    ptText.X = Me.ptPrintStartPos.X + 1
                    ptText.Y = ptSource2.Y + 5
                    ev.Graphics.DrawString(strTotal, fontTotal, Brushes.Black, ptText)
                    ' The font is created on each call that draws the summary and is released
                    ' here.
                    fontTotal.Dispose()

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' 初始化打印数据
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitPrintData()

        Me.bPrintPageCount = False
        Me.bDoTrim = False
        Dim drTemp As DataRow, I As Integer
        ' The columns get default names, so the copy is filled by position and not by name.
        Dim dtPrint As New DataTable
        For I = 0 To 10
            dtPrint.Columns.Add()
        Next

        Dim J As Integer
        For J = 0 To dtDataSource.Rows.Count - 1
            drTemp = dtPrint.NewRow
            ' Each source row must have at least eleven columns. DeptCostsDataTable guarantees
            ' this, but a replacement table with fewer columns would fail here.
            drTemp(0) = dtDataSource.Rows(J)(0)
            drTemp(1) = dtDataSource.Rows(J)(1)
            drTemp(2) = dtDataSource.Rows(J)(2)
            drTemp(3) = dtDataSource.Rows(J)(3)
            drTemp(4) = dtDataSource.Rows(J)(4)
            drTemp(5) = dtDataSource.Rows(J)(5)
            drTemp(6) = dtDataSource.Rows(J)(6)
            drTemp(7) = dtDataSource.Rows(J)(7)
            drTemp(8) = dtDataSource.Rows(J)(8)
            drTemp(9) = dtDataSource.Rows(J)(9)
            drTemp(10) = dtDataSource.Rows(J)(10)
            dtPrint.Rows.Add(drTemp)
        Next
        ' An exact multiple of 40 rows gets one blank row inserted before the last record. For
        ' example, 40 rows become 41, with the last record now at position 41. Empty input is
        ' skipped.
        If dtPrint.Rows.Count > 0 AndAlso dtPrint.Rows.Count Mod 40 = 0 Then
            drTemp = dtPrint.NewRow
            drTemp(0) = Space(6)
            dtPrint.Rows.InsertAt(drTemp, dtPrint.Rows.Count - 1)
        End If
        Dim K As Integer
        ' When 38 or 39 rows are left over, blank rows are inserted before the last record. The
        ' loop bound is evaluated once, so 38 gets three rows and 39 gets two. Both reach 41, and
        ' 78 reaches 81. After the branch above the count ends in 1, so both branches never run
        ' together.
        If dtPrint.Rows.Count Mod 40 > 37 Then
            For K = 0 To 40 - (dtPrint.Rows.Count Mod 40)
                drTemp = dtPrint.NewRow
                drTemp(0) = Space(6)
                dtPrint.Rows.InsertAt(drTemp, dtPrint.Rows.Count - 1)
            Next
        End If
        Me.dsDataSource.Tables.Clear()
        ' Merge copies the schema and rows into the dataset. Unlike Tables.Add, it does not make
        ' dtPrint itself a member.
        Me.dsDataSource.Merge(dtPrint)
    End Sub

End Class
End Namespace

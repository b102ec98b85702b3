' Prints an operation application list as a table through PrintTable hooks, and declares plain
' data tables whose columns are named by index. InitPrintData copies all 21 columns of
' dtDataSource unchanged into dsDataSource and turns page counts on. The line hooks add an extra
' rule above the header and draw each row's underline and vertical rules. They leave the underline
' open under the second column when the next row's column 1 is blank. At the page end they draw a
' closing line and a signature footer built from strCollectUser and dtCreateDate.
Imports System.Drawing.Printing

Namespace CommonLib
    Public Class PrintOperApply
        Inherits PrintTable

        ''' <summary>
        ''' Empty 21-column table until set. InitPrintData reads columns 0 to 20 by index, so any
        ''' table assigned here needs at least 21 columns.
        ''' </summary>
        Private m_dtDataSource As New OperApplyDataTable
        Private m_strCollectMethod As String
        Private m_strCollectUser As String
        ''' <summary>
        ''' Optional; the footer leaves the print time blank when this has no value.
        ''' </summary>
        Private m_dtCreateDate As Nullable(Of DateTime)

        Public Property strCollectMethod() As String
            Get
                Return m_strCollectMethod
            End Get
            Set(ByVal value As String)
                m_strCollectMethod = value
            End Set
        End Property

        Public Property strCollectUser() As String
            Get
                Return m_strCollectUser
            End Get
            Set(ByVal value As String)
                m_strCollectUser = value
            End Set
        End Property

        Public Property dtCreateDate() As Nullable(Of DateTime)
            Get
                Return m_dtCreateDate
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                m_dtCreateDate = value
            End Set
        End Property

        Public Property dtDataSource() As OperApplyDataTable
            Get
                Return Me.m_dtDataSource
            End Get
            Set(ByVal value As OperApplyDataTable)
                Me.m_dtDataSource = value
            End Set
        End Property

        Protected Overrides Sub PrintColumnNameLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nMaxRowNumber As Integer)
            If ev Is Nothing Then
                Exit Sub
            End If
            Dim pt1Point As PointF
            Dim pt2Point As PointF

            pt1Point.X = Me.ptPrintStartPos.X
            ' Extra rule 8 units above the header, across the full width. The base method then
            ' draws the rest of the header grid.
            pt1Point.Y = Me.nColumnStartPos - 8
            pt2Point.X = Me.ptPrintStartPos.X + Me.szPrintSize.Width
            pt2Point.Y = pt1Point.Y
            ev.Graphics.DrawLine(Pens.Black, pt1Point, pt2Point)

            MyBase.PrintColumnNameLine(ev, nMaxRowNumber)
        End Sub

        Protected Overrides Sub PrintRecordLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nPrintedRowNumber As Integer, ByVal bRecordPrinted As Boolean, Optional ByVal bNeedPrintLine As Boolean = True)
            Dim bEndOfPage As Boolean
            Dim pt1Point As PointF
            Dim pt2Point As PointF

            If ev Is Nothing Then
                Exit Sub
            End If
            If nPrintedRowNumber = 0 Then
                Exit Sub
            End If
            bEndOfPage = False
            ' The page ends when the last data record has been printed, or when the row-count
            ' field reaches nRowCountPerPage.
            If nRecordIndex = dsDataSource.Tables(nTableIndex).Rows.Count - 1 AndAlso bRecordPrinted Then
                bEndOfPage = True
            Else
                If Me.nPrintedRowNumber = Me.nRowCountPerPage Then
                    bEndOfPage = True
                Else
                    bEndOfPage = False
                End If
            End If
            ' Before the page end, a blank column 1 in the next row keeps the underline off the
            ' second column, so that cell reads as spanning both rows.
            If nRecordIndex + 1 <= dsPrintTables.Tables(nTableIndex).Rows.Count - 1 AndAlso Not bEndOfPage Then
                If String.IsNullOrEmpty(CType(dsPrintTables.Tables(nTableIndex).Rows(nRecordIndex + 1).Item(1), String)) Then
                    pt2Point.X = Me.ptPrintStartPos.X
                    pt2Point.Y = Me.ptPrintStartPos.Y
                    ' Short underline segment below the first column only.
                    pt1Point.X = Me.ptPrintStartPos.X + Me.clsListColumnStyle.Item(0).sWidth * Me.szPrintSize.Width
                    pt1Point.Y = pt2Point.Y
                    ev.Graphics.DrawLine(Pens.Black, pt2Point, pt1Point)
                    ' The main underline restarts after the first two columns. For example, widths
                    ' 0.1 and 0.2 on a 600-wide area start it 180 past the left edge, and it runs
                    ' to the right edge.
                    For i As Integer = 0 To 1
                        pt2Point.X = pt2Point.X + Me.clsListColumnStyle.Item(i).sWidth * Me.szPrintSize.Width
                    Next
                    pt1Point.X = Me.ptPrintStartPos.X + Me.szPrintSize.Width
                Else
                    pt2Point = Me.ptPrintStartPos
                    pt1Point.X = Me.ptPrintStartPos.X + Me.szPrintSize.Width
                    pt1Point.Y = pt2Point.Y
                End If
            Else
                ' At the page end, or on the last row, the underline spans the full width.
                pt2Point = Me.ptPrintStartPos
                pt1Point.X = Me.ptPrintStartPos.X + Me.szPrintSize.Width
                pt1Point.Y = pt2Point.Y
            End If
            ev.Graphics.DrawLine(Pens.Black, pt2Point, pt1Point)      '画每行下划线
            pt2Point.X = Me.ptPrintStartPos.X
            ' Verticals cover the rows printed so far: nPrintedRowNumber rows of font height plus
            ' row spacing above the current bottom.
            pt2Point.Y = Me.ptPrintStartPos.Y - nPrintedRowNumber * (Me.ftFont.Height + Me.sRowDistance)
            pt1Point.X = pt2Point.X
            pt1Point.Y = Me.ptPrintStartPos.Y
            ev.Graphics.DrawLine(Pens.Black, pt2Point, pt1Point)
            ' Boundaries are running sums of fractional column widths, all drawn with the normal
            ' pen.
            For nColCount As Integer = 0 To Me.clsListColumnStyle.Count - 1
                pt2Point.X = pt2Point.X + Me.clsListColumnStyle.Item(nColCount).sWidth * Me.szPrintSize.Width
                pt1Point.X = pt2Point.X
                ev.Graphics.DrawLine(Pens.Black, pt2Point, pt1Point)
            Next
            If bEndOfPage Then
                pt2Point.X = Me.ptPrintStartPos.X
                ' The closing line sits where a full page's rows would end. For example, 30 per
                ' page, 28 printed, height 12 and spacing 3 give 2*15+3 = 33 below the current
                ' bottom.
                pt2Point.Y = Me.ptPrintStartPos.Y + (Me.nRowCountPerPage - Me.nPrintedRowNumber) * (Me.ftFont.Height + Me.sRowDistance) + Me.sRowDistance
                pt1Point.X = pt2Point.X + Me.szPrintSize.Width
                pt1Point.Y = pt2Point.Y
                ev.Graphics.DrawLine(Pens.Black, pt2Point, pt1Point)
                Dim ft2Font As New Font("宋体", 10)
                Dim pt1FPoint As New PointF
                Dim strTemp As String
                pt1FPoint.X = pt2Point.X
                ' Footer text starts 5 units below the closing line.
                pt1FPoint.Y = pt2Point.Y + 5

                ' An empty user is replaced by six spaces so the signature blank keeps its width.
                ' This writes the field, so strCollectUser returns the spaces afterwards.
                If String.IsNullOrEmpty(Me.m_strCollectUser) Then
                    Me.m_strCollectUser = Space(6)
                End If
                ' Footer line: the collecting user, two signature blanks padded with spaces, then
                ' the print-time label.
                strTemp = "汇总人：" + m_strCollectUser + Space(18) + "住院总签名：" + Space(24) + "主任签名：" + Space(28) + "打印时间："
                If Me.m_dtCreateDate.HasValue() Then
                    ' The print time is formatted to the minute.
                    strTemp = strTemp + Me.m_dtCreateDate.Value.ToString("yyyy-MM-dd HH:mm")
                End If

                ev.Graphics.DrawString(strTemp, ft2Font, Brushes.Black, pt1FPoint)
                ' The footer font is created at each page end and disposed after drawing.
                ft2Font.Dispose()
            End If
        End Sub

        Protected Overrides Sub InitPrintData()
            ' This sheet prints page counts; bDoTrim is cleared.
            Me.bPrintPageCount = True
            Me.bDoTrim = False

            Dim dRow As DataRow
            Dim dt As New DataTable
            ' Target table with 21 default-named columns; values are copied by index, not by
            ' column name.
            For count As Integer = 0 To 20
                dt.Columns.Add()
            Next
            For i As Integer = 0 To Me.dtDataSource.Rows.Count - 1
                dRow = dt.NewRow
                dRow(0) = Me.dtDataSource.Rows(i)(0)
                dRow(1) = Me.dtDataSource.Rows(i)(1)
                dRow(2) = Me.dtDataSource.Rows(i)(2)
                dRow(3) = Me.dtDataSource.Rows(i)(3)
                dRow(4) = Me.dtDataSource.Rows(i)(4)
                dRow(5) = Me.dtDataSource.Rows(i)(5)
                dRow(6) = Me.dtDataSource.Rows(i)(6)
                dRow(7) = Me.dtDataSource.Rows(i)(7)
                dRow(8) = Me.dtDataSource.Rows(i)(8)
                dRow(9) = Me.dtDataSource.Rows(i)(9)
                dRow(10) = Me.dtDataSource.Rows(i)(10)
                dRow(11) = Me.dtDataSource.Rows(i)(11)
                dRow(12) = Me.dtDataSource.Rows(i)(12)
                dRow(13) = Me.dtDataSource.Rows(i)(13)
                dRow(14) = Me.dtDataSource.Rows(i)(14)
                dRow(15) = Me.dtDataSource.Rows(i)(15)
                dRow(16) = Me.dtDataSource.Rows(i)(16)
                dRow(17) = Me.dtDataSource.Rows(i)(17)
                dRow(18) = Me.dtDataSource.Rows(i)(18)
                dRow(19) = Me.dtDataSource.Rows(i)(19)
                dRow(20) = Me.dtDataSource.Rows(i)(20)

                dt.Rows.Add(dRow)
            Next
            ' Replaces any earlier tables in dsDataSource with the copied table.
            Me.dsDataSource.Tables.Clear()
            Me.dsDataSource.Merge(dt)
        End Sub
    End Class

    ''' <summary>
    ''' String columns named by their indices 0 to 20, matching the indexes InitPrintData reads.
    ''' </summary>
    Public Class OperApplyDataTable
        Inherits DataTable
        Sub New()
            Columns.Add(CStr(0))
            Columns.Add(CStr(1))
            Columns.Add(CStr(2))
            Columns.Add(CStr(3))
            Columns.Add(CStr(4))
            Columns.Add(CStr(5))
            Columns.Add(CStr(6))
            Columns.Add(CStr(7))
            Columns.Add(CStr(8))
            Columns.Add(CStr(9))
            Columns.Add(CStr(10))
            Columns.Add(CStr(11))
            Columns.Add(CStr(12))
            Columns.Add(CStr(13))
            Columns.Add(CStr(14))
            Columns.Add(CStr(15))
            Columns.Add(CStr(16))
            Columns.Add(CStr(17))
            Columns.Add(CStr(18))
            Columns.Add(CStr(19))
            Columns.Add(CStr(20))
        End Sub
    End Class

    ''' <summary>
    ''' Same pattern with 14 string columns named 0 to 13.
    ''' </summary>
    Public Class OrderBookDataTable
        Inherits DataTable
        Sub New()
            Columns.Add(CStr(0))
            Columns.Add(CStr(1))
            Columns.Add(CStr(2))
            Columns.Add(CStr(3))
            Columns.Add(CStr(4))
            Columns.Add(CStr(5))
            Columns.Add(CStr(6))
            Columns.Add(CStr(7))
            Columns.Add(CStr(8))
            Columns.Add(CStr(9))
            Columns.Add(CStr(10))
            Columns.Add(CStr(11))
            Columns.Add(CStr(12))
            Columns.Add(CStr(13))
        End Sub
    End Class
End Namespace

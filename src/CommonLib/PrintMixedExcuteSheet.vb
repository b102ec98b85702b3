' Prints a mixed execution sheet as a table by overriding PrintTable hooks. InitPrintData copies
' dtDataSource into an 11-column table and puts it into dsDataSource. While copying, it blanks
' cells that repeat the row above, so that groups read as merged cells. PrintColumnNameLine frames
' the header. PrintRecordLine draws each row's underline, vertical rules and a closing line at the
' page end. It reads which leading cells of the next row are blank so it can leave those spans
' open. In both drawing hooks, the boundary after the second column uses a thicker pen.
Imports System.Drawing.Printing

Namespace CommonLib
    Public Class PrintMixedExcuteSheet
        Inherits PrintTable

        ''' <summary>
        ''' Starts as an empty table, so InitPrintData produces no rows unless the property is set.
        ''' The source is read by index and needs at least 12 columns, because column 11 is used as
        ''' a grouping key.
        ''' </summary>
        Private m_dtDataSource As New MixedExcuteSheetDataTable

        Public Property dtDataSource() As MixedExcuteSheetDataTable
            Get
                Return m_dtDataSource
            End Get
            Set(ByVal value As MixedExcuteSheetDataTable)
                m_dtDataSource = value
            End Set
        End Property

        ''' <summary>
        ''' 子类重写此方法
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub PrintColumnNameLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nMaxRowNumber As Integer)
            ' Draws nothing when there is no page to draw on.
            If ev Is Nothing Then
                Exit Sub
            End If
            ' This 1.5-width pen is used only for the rule after the second column, which sets the
            ' first two columns apart. It is disposed at the end of the method.
            Dim bdPen As New System.Drawing.Pen(Color.Black, 1.5)
            Dim pt2Point As PointF
            Dim pt1Point As PointF
            pt1Point.X = Me.ptPrintStartPos.X
            ' Extra rule 13 units above the header row, spanning the full print width.
            pt1Point.Y = Me.nColumnStartPos - 13
            pt2Point.X = Me.ptPrintStartPos.X + Me.szPrintSize.Width
            pt2Point.Y = pt1Point.Y
            ev.Graphics.DrawLine(Pens.Black, pt1Point, pt2Point)

            pt1Point.X = Me.ptPrintStartPos.X
            pt1Point.Y = Me.nColumnStartPos
            pt2Point.X = pt1Point.X + Me.szPrintSize.Width
            pt2Point.Y = pt1Point.Y
            ev.Graphics.DrawLine(Pens.Black, pt1Point, pt2Point)          'top
            ' The header bottom lies one font height per header text line, plus the header
            ' spacing, below the top. For example, height 12, two lines and nDistance 4 give 28
            ' below nColumnStartPos.
            pt1Point.Y = pt1Point.Y + (Me.clsColumnHeads.ftFont.Height * nMaxRowNumber + Me.clsColumnHeads.nDistance)
            pt2Point.Y = pt1Point.Y
            ev.Graphics.DrawLine(Pens.Black, pt1Point, pt2Point)          'bottom
            pt1Point.X = ptPrintStartPos.X
            pt1Point.Y = Me.nColumnStartPos
            pt2Point.X = pt1Point.X
            pt2Point.Y = pt1Point.Y + Me.clsColumnHeads.ftFont.Height * nMaxRowNumber + Me.clsColumnHeads.nDistance
            ev.Graphics.DrawLine(Pens.Black, pt1Point, pt2Point)          'left

            ' Column widths are fractions of the print width, so each boundary is the running sum
            ' of sWidth times szPrintSize.Width. pt1Point keeps the top Y and pt2Point the bottom
            ' Y, so each vertical spans the whole header. Index 1 is the boundary after the second
            ' column.
            For nRowCount As Integer = 0 To Me.clsColumnHeads.clsListColumnHead.Count - 1
                pt1Point.X = pt1Point.X + Me.clsColumnHeads.clsListColumnHead(nRowCount).sWidth * Me.szPrintSize.Width
                pt2Point.X = pt1Point.X
                If nRowCount = 1 Then
                    ev.Graphics.DrawLine(bdPen, pt1Point, pt2Point)
                Else
                    ev.Graphics.DrawLine(Pens.Black, pt1Point, pt2Point)
                End If
            Next
            bdPen.Dispose()
        End Sub

        ''' <summary>
        ''' 子类重写此方法
        ''' </summary>
        ''' <param name="ev"></param>
        ''' <param name="nPrintedRowNumber"></param>
        ''' <param name="bRecordPrinted"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub PrintRecordLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nPrintedRowNumber As Integer, ByVal bRecordPrinted As Boolean, _
        Optional ByVal bNeedPrintLine As Boolean = True)
            Dim bEndOfPage As Boolean
            Dim bdPen As System.Drawing.Pen
            Dim pt1Point As PointF
            Dim pt2Point As PointF
            If ev Is Nothing Then
                Exit Sub
            End If
            ' A call with no printed rows draws nothing.
            If nPrintedRowNumber = 0 Then
                Exit Sub
            End If
            bEndOfPage = False
            ' The page ends when the last data record has been printed, or when the row-count
            ' field (not the parameter) reaches nRowCountPerPage. Only then is the closing bottom
            ' line drawn.
            If nRecordIndex = dsDataSource.Tables(nTableIndex).Rows.Count - 1 AndAlso bRecordPrinted Then
                bEndOfPage = True
            Else
                If Me.nPrintedRowNumber = Me.nRowCountPerPage Then
                    bEndOfPage = True
                Else
                    bEndOfPage = False
                End If
            End If
            bdPen = New System.Drawing.Pen(Color.Black, 1.5)

            ' Before the page end, when a following row exists, the underline below this row is
            ' shortened according to which leading cells of the next row are blank. This keeps
            ' vertically merged groups open. ptPrintStartPos.Y serves as the bottom of the current
            ' row.
            If nRecordIndex + 1 <= dsPrintTables.Tables(nTableIndex).Rows.Count - 1 AndAlso Not bEndOfPage Then
                ' InitPrintData blanks column 4 together with columns 0 and 1 when column 11
                ' repeats. Here the underline then covers only columns 5 to 7, from the sum of the
                ' first five widths to the sum of the first eight.
                If String.IsNullOrEmpty(CType(dsPrintTables.Tables(nTableIndex).Rows(nRecordIndex + 1).Item(4), String)) Then '下一行是新科室
                    pt2Point.X = Me.ptPrintStartPos.X
                    pt1Point.X = Me.ptPrintStartPos.X
                    For i As Integer = 0 To 4
                        pt2Point.X = pt2Point.X + Me.clsListColumnStyle.Item(i).sWidth * Me.szPrintSize.Width
                    Next

                    For i As Integer = 0 To 7
                        pt1Point.X = pt1Point.X + Me.clsListColumnStyle.Item(i).sWidth * Me.szPrintSize.Width
                    Next
                    pt2Point.Y = Me.ptPrintStartPos.Y
                    pt1Point.Y = pt2Point.Y
                ElseIf String.IsNullOrEmpty(CType(dsPrintTables.Tables(nTableIndex).Rows(nRecordIndex + 1).Item(2), String)) Then '使用单位为空行
                    pt2Point.X = Me.ptPrintStartPos.X
                    For i As Integer = 0 To 2
                        pt2Point.X = pt2Point.X + Me.clsListColumnStyle.Item(i).sWidth * Me.szPrintSize.Width
                    Next
                    pt2Point.Y = Me.ptPrintStartPos.Y
                    pt1Point.X = Me.ptPrintStartPos.X + Me.szPrintSize.Width
                    pt1Point.Y = pt2Point.Y
                ElseIf String.IsNullOrEmpty(CType(dsPrintTables.Tables(nTableIndex).Rows(nRecordIndex + 1).Item(1), String)) Then
                    pt2Point.X = Me.ptPrintStartPos.X
                    For i As Integer = 0 To 1
                        pt2Point.X = pt2Point.X + Me.clsListColumnStyle.Item(i).sWidth * Me.szPrintSize.Width
                    Next
                    pt2Point.Y = Me.ptPrintStartPos.Y
                    pt1Point.X = Me.ptPrintStartPos.X + Me.szPrintSize.Width
                    pt1Point.Y = pt2Point.Y
                Else
                    ' No blank leading cells, so the underline spans the full width.
                    pt2Point = Me.ptPrintStartPos
                    pt1Point.X = Me.ptPrintStartPos.X + Me.szPrintSize.Width
                    pt1Point.Y = pt2Point.Y
                End If
            Else
                ' At the page end, or with no following row, the underline spans the full width.
                pt2Point = Me.ptPrintStartPos
                pt1Point.X = Me.ptPrintStartPos.X + Me.szPrintSize.Width
                pt1Point.Y = pt2Point.Y
            End If
            ev.Graphics.DrawLine(Pens.Black, pt2Point, pt1Point)      '画每行下划线
            pt2Point.X = Me.ptPrintStartPos.X
            ' Verticals rise from the current bottom by nPrintedRowNumber rows of font height plus
            ' row spacing. For example, 3 rows at height 12 with spacing 3 reach 45 units up.
            pt2Point.Y = Me.ptPrintStartPos.Y - nPrintedRowNumber * (Me.ftFont.Height + Me.sRowDistance)
            pt1Point.X = pt2Point.X
            pt1Point.Y = Me.ptPrintStartPos.Y
            ev.Graphics.DrawLine(Pens.Black, pt2Point, pt1Point)
            ' Uses the same running-sum boundaries as the header, with the thick pen after the
            ' second column to match it.
            For nColCount As Integer = 0 To Me.clsListColumnStyle.Count - 1
                pt2Point.X = pt2Point.X + Me.clsListColumnStyle.Item(nColCount).sWidth * Me.szPrintSize.Width
                pt1Point.X = pt2Point.X
                If nColCount = 1 Then
                    ev.Graphics.DrawLine(bdPen, pt2Point, pt1Point)
                Else
                    ev.Graphics.DrawLine(Pens.Black, pt2Point, pt1Point)
                End If
            Next
            bdPen.Dispose()
            If bEndOfPage Then
                pt2Point.X = Me.ptPrintStartPos.X
                ' The closing line sits where a full page's rows would end. For example, 30 rows
                ' per page, 25 printed, height 12 and spacing 3 give 5*15+3 = 78 below the current
                ' bottom.
                pt2Point.Y = Me.ptPrintStartPos.Y + (Me.nRowCountPerPage - Me.nPrintedRowNumber) * (Me.ftFont.Height + Me.sRowDistance) + Me.sRowDistance
                pt1Point.X = pt2Point.X + Me.szPrintSize.Width
                pt1Point.Y = pt2Point.Y
                ev.Graphics.DrawLine(Pens.Black, pt2Point, pt1Point)
            End If
        End Sub

        Protected Overrides Sub InitPrintData()
            ' Turns page counts off and clears bDoTrim for this sheet.
            Me.bPrintPageCount = False
            Me.bDoTrim = False

            Dim dRow As DataRow
            Dim dt As New DataTable
            ' Plain 11-column target with default names; cells are set by index.
            For count As Integer = 0 To 10
                dt.Columns.Add()
            Next
            For i As Integer = 0 To Me.dtDataSource.Rows.Count - 1
                dRow = dt.NewRow
                ' A row continues the previous group when its column 1 is not blank and columns 0
                ' and 1 equal those of the source row above. Its group cells are then printed
                ' blank. The comparison uses the previous source row, so rows (A,X),(A,X),(A,X)
                ' print A and X only once.
                If i > 0 AndAlso Not String.IsNullOrEmpty(CStr(Me.dtDataSource.Rows(i)(1))) AndAlso Me.dtDataSource.Rows(i)(0) = Me.dtDataSource.Rows(i - 1)(0) AndAlso Me.dtDataSource.Rows(i)(1) = Me.dtDataSource.Rows(i - 1)(1) Then
                    dRow(0) = String.Empty
                    dRow(1) = String.Empty
                    ' Column 2 is blanked on its own repeat, but only inside a continuing group of
                    ' columns 0 and 1.
                    If Not String.IsNullOrEmpty(CStr(Me.dtDataSource.Rows(i)(2))) AndAlso Me.dtDataSource.Rows(i)(2) = Me.dtDataSource.Rows(i - 1)(2) Then
                        dRow(2) = String.Empty
                    Else
                        dRow(2) = Me.dtDataSource.Rows(i)(2)
                    End If
                    ' Column 11 is a key and is not copied. When it repeats, columns 3, 4, 8, 9
                    ' and 10 are blanked together, which PrintRecordLine detects through the blank
                    ' column 4.
                    If Not String.IsNullOrEmpty(CStr(Me.dtDataSource.Rows(i)(11))) AndAlso Me.dtDataSource.Rows(i)(11) = Me.dtDataSource.Rows(i - 1)(11) Then
                        dRow(3) = String.Empty
                        dRow(4) = String.Empty
                        dRow(8) = String.Empty
                        dRow(9) = String.Empty
                        dRow(10) = String.Empty
                    Else
                        dRow(3) = Me.dtDataSource.Rows(i)(3)
                        dRow(4) = Me.dtDataSource.Rows(i)(4)
                        dRow(8) = Me.dtDataSource.Rows(i)(8)
                        dRow(9) = Me.dtDataSource.Rows(i)(9)
                        dRow(10) = Me.dtDataSource.Rows(i)(10)
                    End If

                Else
                    ' First row, or the start of a new group: every group column is copied.
                    dRow(0) = Me.dtDataSource.Rows(i)(0)
                    dRow(1) = Me.dtDataSource.Rows(i)(1)
                    dRow(2) = Me.dtDataSource.Rows(i)(2)
                    dRow(3) = Me.dtDataSource.Rows(i)(3)
                    dRow(4) = Me.dtDataSource.Rows(i)(4)
                    dRow(8) = Me.dtDataSource.Rows(i)(8)
                    dRow(9) = Me.dtDataSource.Rows(i)(9)
                    dRow(10) = Me.dtDataSource.Rows(i)(10)
                End If
                ' Columns 5 to 7 are copied on every row, so each row shows its own values there.
                dRow(5) = Me.dtDataSource.Rows(i)(5)
                dRow(6) = Me.dtDataSource.Rows(i)(6)
                dRow(7) = Me.dtDataSource.Rows(i)(7)
                dt.Rows.Add(dRow)
            Next
            ' Replaces whatever tables dsDataSource held with the prepared table.
            Me.dsDataSource.Tables.Clear()
            Me.dsDataSource.Merge(dt)
        End Sub

        ''' <summary>
        ''' Left empty, so no change is made to the first record here.
        ''' </summary>
        Protected Overrides Sub ReInitFirstRecord(ByRef drRow As DataRow)

        End Sub
    End Class
End Namespace

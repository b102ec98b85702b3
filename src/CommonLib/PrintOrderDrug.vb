' Prints a drug order table through the PrintTable base class, using the OrderDrugDataTable
' assigned to dtDataSource. InitPrintData must run before printing. It copies the source rows into
' an eleven-column table, blanking values that repeat the previous row, and makes that copy the
' contents of dsDataSource. While printing, PrintColumnNameLine rules the header band.
' PrintRecordLine draws a closing line and a centred page label after the last record or on a full
' page.
Imports System.Drawing.Printing
Imports System.Drawing

Namespace CommonLib
    Public Class PrintOrderDrug
        Inherits PrintTable
        Private m_dtDataSource As New OrderDrugDataTable
        Public Sub New()
            MyBase.new()
        End Sub

        Public Property dtDataSource() As OrderDrugDataTable
            Get
                Return m_dtDataSource
            End Get
            Set(ByVal value As OrderDrugDataTable)
                m_dtDataSource = value
            End Set
        End Property
        Protected Overrides Sub PrintColumnNameLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, _
                                                    ByVal nMaxRowNumber As Integer)
            If ev Is Nothing Then
                Exit Sub
            End If

            Dim ptStartPos, ptEndPos As PointF

            ' print border line before the header line of the table.
            ptStartPos.X = ptPrintStartPos.X
            ptStartPos.Y = nColumnStartPos
            ptEndPos.X = ptStartPos.X + szPrintSize.Width
            ptEndPos.Y = ptStartPos.Y
            ev.Graphics.DrawLine(Pens.Black, ptStartPos, ptEndPos)
            ptStartPos.Y = ptStartPos.Y + clsColumnHeads.ftFont.Height * nMaxRowNumber + clsColumnHeads.nDistance
            ptEndPos.Y = ptStartPos.Y
            ev.Graphics.DrawLine(Pens.Black, ptStartPos, ptEndPos)
        End Sub
        Protected Overrides Sub PrintRecordLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, _
                                                ByVal nPrintedRowNumber As Integer, _
                                                ByVal bRecordPrinted As Boolean, _
                                                Optional ByVal bNeedPrintLine As Boolean = True)
            Dim bPrintBottomLine As Boolean
            If ev Is Nothing Then
                Exit Sub
            End If

            ' The parameter only decides whether to continue; the position below uses the
            ' inherited Me.nPrintedRowNumber.
            If nPrintedRowNumber = 0 Then
                Exit Sub
            End If

            ' judge if need to print bottomline following each row ,add the bottom line for each patient items cause it`s may not fill a page

            bPrintBottomLine = False
            ' Both sides of And are evaluated; the line closes the table when the current index is
            ' the last row of the printed table and that record was fully printed.
            If nRecordIndex = dsDataSource.Tables(nTableIndex).Rows.Count - 1 And bRecordPrinted = True Then
                ' check if it is the last record
                bPrintBottomLine = True
            Else
                If Me.nPrintedRowNumber = nRowCountPerPage Then ' the record in a page is more than record printed.
                    bPrintBottomLine = True
                Else
                    ' else don`t print line ...
                    bPrintBottomLine = False
                End If
            End If

            If bPrintBottomLine Then
                Dim ptStartPos, ptEndPos As PointF

                ptStartPos.X = ptPrintStartPos.X
                ' With nRowCountPerPage 40, Me.nPrintedRowNumber 30, font height 12 and
                ' sRowDistance 4, Y is start + 9.5 * 16 + 4 = start + 156.
                ptStartPos.Y = ptPrintStartPos.Y + (nRowCountPerPage - Me.nPrintedRowNumber - 0.5) * (ftFont.Height + sRowDistance) + sRowDistance
                ptEndPos.X = ptStartPos.X + szPrintSize.Width
                ptEndPos.Y = ptStartPos.Y
                ev.Graphics.DrawLine(Pens.Black, ptStartPos, ptEndPos)

                Dim szPage As String = "第" + CType(nPrintPageNumber, String) + "页"

                ' Centres the page label by subtracting half its measured width from the midpoint
                ' of the print width; the next line puts it 3 units below the bottom line.
                ptEndPos.X = ptPrintStartPos.X + szPrintSize.Width / 2 - ev.Graphics.MeasureString(szPage, ftFont).Width / 2
                ptEndPos.Y = ptPrintStartPos.Y + (nRowCountPerPage - Me.nPrintedRowNumber - 0.5) * (ftFont.Height + sRowDistance) + sRowDistance + 3

                ev.Graphics.DrawString(szPage, ftFont, Brushes.Black, ptEndPos)
            End If
        End Sub
        Protected Overrides Sub InitPrintData()
            bPrintPageCount = False
            bDoTrim = False

            ' if  drug name and dose are all same , so just print one of them 
            Dim m_dtDataSourceTmp As New DataTable
            For i As Integer = 0 To 10
                m_dtDataSourceTmp.Columns.Add()
            Next

            For i As Integer = 0 To dtDataSource.Rows.Count - 1
                Dim drRowNew As DataRow = m_dtDataSourceTmp.NewRow
                ' OrElse stops row i - 1 from being read for the first row. When columns 0 and 2
                ' match the previous row, columns 0 to 2 are blanked. If column 11 also matches,
                ' columns 3 and 7 to 10 are blanked as well. So three rows with equal columns 0, 2
                ' and 11 print once in full, then twice showing only columns 4 to 6.
                If i <= 0 OrElse dtDataSource.Rows(i)(0) <> dtDataSource.Rows(i - 1)(0) OrElse _
                    dtDataSource.Rows(i)(2) <> dtDataSource.Rows(i - 1)(2) Then
                    drRowNew(0) = dtDataSource.Rows(i)(0)
                    drRowNew(1) = dtDataSource.Rows(i)(1)
                    drRowNew(2) = dtDataSource.Rows(i)(2)
                    drRowNew(3) = dtDataSource.Rows(i)(3)
                    drRowNew(7) = dtDataSource.Rows(i)(7)
                    drRowNew(8) = dtDataSource.Rows(i)(8)
                    drRowNew(9) = dtDataSource.Rows(i)(9)
                    drRowNew(10) = dtDataSource.Rows(i)(10)
                Else
                    ' if same drugnames , so dose 

                    drRowNew(0) = String.Empty
                    drRowNew(1) = String.Empty
                    drRowNew(2) = String.Empty

                    ' if only same dose , so drugname
                    If dtDataSource.Rows(i)(11) = dtDataSource.Rows(i - 1)(11) Then
                        drRowNew(3) = String.Empty
                        drRowNew(7) = String.Empty
                        drRowNew(8) = String.Empty
                        drRowNew(9) = String.Empty
                        drRowNew(10) = String.Empty
                    Else
                        drRowNew(3) = dtDataSource.Rows(i)(3)
                        drRowNew(7) = dtDataSource.Rows(i)(7)
                        drRowNew(8) = dtDataSource.Rows(i)(8)
                        drRowNew(9) = dtDataSource.Rows(i)(9)
                        drRowNew(10) = dtDataSource.Rows(i)(10)
                    End If
                End If

                ' Columns 4 to 6 are copied for every row, whether or not it repeats.
                drRowNew(4) = dtDataSource.Rows(i)(4)
                drRowNew(5) = dtDataSource.Rows(i)(5)
                drRowNew(6) = dtDataSource.Rows(i)(6)

                m_dtDataSourceTmp.Rows.Add(drRowNew)
            Next

            ' Clearing before Merge leaves the reshaped table as the only table in dsDataSource.
            dsDataSource.Tables.Clear()
            dsDataSource.Merge(m_dtDataSourceTmp)

        End Sub

        ''' <summary>
        ''' Empty body, so nothing here changes drRow.
        ''' </summary>
        Protected Overrides Sub ReInitFirstRecord(ByRef drRow As DataRow)

        End Sub
    End Class
End Namespace

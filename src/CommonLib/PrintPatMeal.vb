' Prints a patient meal table taken from a grid instead of a DataTable. InitPrintData copies the
' first four cell values of every dgvPatMeal row into a four-column table that replaces the tables
' of dsDataSource, with page counting on and trimming off. PrintColumnNameLine rules the header
' band, and PrintRecordLine draws one closing line after the last record or when the page is full.
' The container constructor adds the instance to a container, so it is disposed along with that
' container.
Imports System.ComponentModel

Imports System.Drawing.Printing
Imports System.Drawing

Namespace CommonLib
    Public Class PrintPatMeal
        Inherits PrintTable
        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New(ByVal container As IContainer)
            ' MyClass.New runs this class's parameterless constructor, so components exists before
            ' the container registration.
            MyClass.New()

            If container IsNot Nothing Then
                container.Add(Me)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.

        End Sub
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub


        ''' <summary>
        ''' Starts as an empty grid, so printing without assigning dgvPatMeal produces no rows.
        ''' </summary>
        Private m_dgvPatMeal As New VicoDataGridView
        Private m_dtReportDate As String
        Private m_strWardName As String

        Public Property dtReportDate() As String
            Get
                Return m_dtReportDate
            End Get
            Set(ByVal value As String)
                m_dtReportDate = value
            End Set
        End Property
        Public Property strWardName() As String
            Get
                Return m_strWardName
            End Get
            Set(ByVal value As String)
                m_strWardName = value
            End Set
        End Property

        Public Property dgvPatMeal() As VicoDataGridView
            Get
                Return m_dgvPatMeal
            End Get
            Set(ByVal value As VicoDataGridView)
                m_dgvPatMeal = value
            End Set
        End Property

        ''' <summary>
        ''' Draws two full-width lines around the header, the first at nColumnStartPos and the
        ''' second lower by header font height times nMaxRowNumber plus nDistance.
        ''' </summary>
        Protected Overrides Sub PrintColumnNameLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, _
                                                   ByVal nMaxRowNumber As Integer)
            If ev Is Nothing Then
                Exit Sub
            End If

            Dim ptStartPos, ptEndPos As PointF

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
            If ev Is Nothing Then
                Exit Sub
            End If
            Dim bPrintBottomLine As Boolean

            bPrintBottomLine = False
            ' Both conditions are evaluated; a line is wanted after the fully printed last record,
            ' or when Me.nPrintedRowNumber equals nRowCountPerPage.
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


                ' With 40 rows per page, Me.nPrintedRowNumber 30, font height 12 and sRowDistance
                ' 4, Y = start + 10 * 16 = start + 160; when the two counts are equal, the line
                ' stays at the print start Y.
                If Me.nPrintedRowNumber < nRowCountPerPage Then
                    ptStartPos.Y = ptPrintStartPos.Y + (nRowCountPerPage - Me.nPrintedRowNumber) * (ftFont.Height + sRowDistance)
                Else
                    ptStartPos.Y = ptPrintStartPos.Y
                End If
                ptStartPos.X = ptPrintStartPos.X
                ptEndPos.X = ptStartPos.X + szPrintSize.Width
                ptEndPos.Y = ptStartPos.Y
                ev.Graphics.DrawLine(Pens.Black, ptStartPos, ptEndPos)
            End If

        End Sub

        Protected Overrides Sub InitPrintData()
            Dim drRow As DataRow
            bPrintPageCount = True
            bDoTrim = False

            Dim m_dtDataSourceTmp As New DataTable
            For i As Integer = 0 To 3
                m_dtDataSourceTmp.Columns.Add()
            Next

            ' Only cells 0 to 3 are read, each copied unchanged into the matching column.
            For i As Integer = 0 To dgvPatMeal.Rows.Count - 1
                drRow = m_dtDataSourceTmp.NewRow
                drRow(0) = dgvPatMeal.Rows(i).Cells(0).Value
                drRow(1) = dgvPatMeal.Rows(i).Cells(1).Value
                drRow(2) = dgvPatMeal.Rows(i).Cells(2).Value
                drRow(3) = dgvPatMeal.Rows(i).Cells(3).Value
                m_dtDataSourceTmp.Rows.Add(drRow)
            Next

            ' Clearing before Merge leaves the copied grid data as the only table in dsDataSource.
            dsDataSource.Tables.Clear()
            dsDataSource.Merge(m_dtDataSourceTmp)
        End Sub
    End Class
End Namespace

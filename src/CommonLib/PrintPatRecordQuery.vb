' Prints patient record query results. PatRecordQueryDataTable supplies a sixteen-column source.
' InitPrintData copies eleven of those columns into an untyped table that replaces the tables of
' dsDataSource, with page counting and trimming turned off.
Imports System.Drawing.Printing

Namespace CommonLib
    Public Class PatRecordQueryDataTable
        Inherits DataTable
        Public Sub New()
            ' The integer arguments become the column names "0" to "15"; InitPrintData reads them
            ' by position.
            Columns.Add(0)
            Columns.Add(1)
            Columns.Add(2)
            Columns.Add(3)
            Columns.Add(4)
            Columns.Add(5)
            Columns.Add(6)
            Columns.Add(7)
            Columns.Add(8)
            Columns.Add(9)
            Columns.Add(10)
            Columns.Add(11)
            Columns.Add(12)
            Columns.Add(13)
            Columns.Add(14)
            Columns.Add(15)

        End Sub
    End Class

    Public Class PrintPatRecordQuery
        Inherits PrintTable
        Private m_dtDataSource As New PatRecordQueryDataTable
        Public Sub New()
            MyBase.new()
        End Sub
        Public Property dtDataSource() As PatRecordQueryDataTable
            Get
                Return m_dtDataSource
            End Get
            Set(ByVal value As PatRecordQueryDataTable)
                m_dtDataSource = value
            End Set
        End Property
        Protected Overrides Sub InitPrintData()
            Dim drRow As DataRow
            bPrintPageCount = False
            bDoTrim = False

            Dim m_dtDataSourceTmp As New DataTable
            For i As Integer = 0 To 10
                m_dtDataSourceTmp.Columns.Add()
            Next

            For i As Integer = 0 To dtDataSource.Rows.Count - 1
                drRow = m_dtDataSourceTmp.NewRow
                ' Source columns 0 to 5 keep their positions, and columns 6 to 8 and 14 to 15 are
                ' dropped. Columns 9 to 13 move down three places, so source column 9 prints as
                ' column 6 and column 13 as column 10.
                drRow(0) = dtDataSource.Rows(i)(0)
                drRow(1) = dtDataSource.Rows(i)(1)
                drRow(2) = dtDataSource.Rows(i)(2)
                drRow(3) = dtDataSource.Rows(i)(3)
                drRow(4) = dtDataSource.Rows(i)(4)
                drRow(5) = dtDataSource.Rows(i)(5)
                drRow(6) = dtDataSource.Rows(i)(9)
                drRow(7) = dtDataSource.Rows(i)(10)
                drRow(8) = dtDataSource.Rows(i)(11)
                drRow(9) = dtDataSource.Rows(i)(12)
                drRow(10) = dtDataSource.Rows(i)(13)
                m_dtDataSourceTmp.Rows.Add(drRow)
            Next

            ' Clearing before Merge leaves the copied table as the only table in dsDataSource.
            dsDataSource.Tables.Clear()
            dsDataSource.Merge(m_dtDataSourceTmp)
        End Sub
    End Class
End Namespace

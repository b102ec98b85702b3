' Prints a patient balance table. PatBalanceDataTable supplies a six-column source. InitPrintData
' copies those six columns, row by row, into an untyped table that replaces the tables of
' dsDataSource, with page counting and trimming turned off.
Imports System.Drawing.Printing
Namespace CommonLib
    Public Class PatBalanceDataTable
        Inherits DataTable

        Public Sub New()
            ' Each integer argument becomes the column name, so the columns are named "0" to "5";
            ' InitPrintData reads them by position.
            Columns.Add(0)
            Columns.Add(1)
            Columns.Add(2)
            Columns.Add(3)
            Columns.Add(4)
            Columns.Add(5)

        End Sub
    End Class

    Public Class PrintPatBalance
        Inherits PrintTable
        Private m_dtDataSource As New PatBalanceDataTable
        Public Sub New()
            MyBase.new()
        End Sub
        Public Property dtDataSource() As PatBalanceDataTable
            Get
                Return m_dtDataSource
            End Get
            Set(ByVal value As PatBalanceDataTable)
                m_dtDataSource = value
            End Set
        End Property
        Protected Overrides Sub InitPrintData()
            Dim drRow As DataRow
            bPrintPageCount = False
            bDoTrim = False

            Dim m_dtDataSourceTmp As New DataTable
            For i As Integer = 0 To 5
                m_dtDataSourceTmp.Columns.Add()
            Next

            For i As Integer = 0 To dtDataSource.Rows.Count - 1
                drRow = m_dtDataSourceTmp.NewRow
                drRow(0) = dtDataSource.Rows(i)(0)
                drRow(1) = dtDataSource.Rows(i)(1)
                drRow(2) = dtDataSource.Rows(i)(2)
                drRow(3) = dtDataSource.Rows(i)(3)
                drRow(4) = dtDataSource.Rows(i)(4)
                drRow(5) = dtDataSource.Rows(i)(5)
                m_dtDataSourceTmp.Rows.Add(drRow)
            Next

            ' Clearing before Merge leaves the copied table as the only table in dsDataSource.
            dsDataSource.Tables.Clear()
            dsDataSource.Merge(m_dtDataSourceTmp)
        End Sub
    End Class
End Namespace

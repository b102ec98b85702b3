' Stand-in for Microsoft.Office.Interop.Excel: Excel is a host program that can't be had here. The
' types and members ExcelOperation uses, keeping every cell value written so that a caller can
' read it back through the same objects.
Namespace Microsoft.Office.Interop.Excel
    Public Enum XlWBATemplate
        xlWBATWorksheet = -4167
    End Enum

    Public Class Application
        Public Property Visible As Boolean
        Public Property UserControl As Boolean = True
        Public ReadOnly Property Workbooks As New Workbooks()
    End Class

    Public Class Workbooks
        Inherits List(Of _Workbook)

        ''' <summary>Adds a workbook; xlWBATWorksheet gives it one worksheet.</summary>
        Public Overloads Function Add(Optional ByVal Template As Object = Nothing) As _Workbook
            Dim wb As New _Workbook()
            wb.Worksheets.Add(New _Worksheet())
            MyBase.Add(wb)
            Return wb
        End Function
    End Class

    Public Class _Workbook
        Public Property Saved As Boolean
        Public ReadOnly Property Worksheets As New Sheets()
    End Class

    Public Class Sheets
        Private ReadOnly m_lstSheets As New List(Of _Worksheet)

        ''' <summary>The sheet at a 1-based index.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return m_lstSheets(CInt(Index) - 1)
            End Get
        End Property

        Friend Sub Add(ByVal sheet As _Worksheet)
            m_lstSheets.Add(sheet)
        End Sub
    End Class

    Public Class _Worksheet
        ''' <summary>The values written, by cell address such as "B3".</summary>
        Friend ReadOnly Cells As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>The cells from Cell1 to Cell2 (or Cell1 alone), addressed as "A1".</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Return New Range(Me, CStr(Cell1), If(Cell2 Is Nothing, CStr(Cell1), CStr(Cell2)))
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly m_sheet As _Worksheet
        Private ReadOnly m_nRow1, m_nCol1, m_nRow2, m_nCol2 As Integer

        Friend Sub New(ByVal sheet As _Worksheet, ByVal strCell1 As String, ByVal strCell2 As String)
            m_sheet = sheet
            Parse(strCell1, m_nRow1, m_nCol1)
            Parse(strCell2, m_nRow2, m_nCol2)
        End Sub

        ''' <summary>
        ''' One value for a single cell. Setting an array fills the range's cells row by row from
        ''' its first cell, as far as both reach; setting one value fills every cell.
        ''' </summary>
        Public Property Value2 As Object
            Get
                If m_nRow1 = m_nRow2 AndAlso m_nCol1 = m_nCol2 Then Return CellValue(m_nRow1, m_nCol1)
                Dim values(m_nRow2 - m_nRow1, m_nCol2 - m_nCol1) As Object
                For r As Integer = m_nRow1 To m_nRow2
                    For c As Integer = m_nCol1 To m_nCol2
                        values(r - m_nRow1, c - m_nCol1) = CellValue(r, c)
                    Next
                Next
                Return values
            End Get
            Set(ByVal value As Object)
                Dim items As Object() = If(TypeOf value Is Array AndAlso Not TypeOf value Is String, DirectCast(value, Array).Cast(Of Object)().ToArray(), Nothing)
                Dim i As Integer = 0
                For r As Integer = m_nRow1 To m_nRow2
                    For c As Integer = m_nCol1 To m_nCol2
                        If items Is Nothing Then
                            m_sheet.Cells(Address(r, c)) = value
                        ElseIf i < items.Length Then
                            m_sheet.Cells(Address(r, c)) = items(i)
                            i += 1
                        End If
                    Next
                Next
            End Set
        End Property

        Private Function CellValue(ByVal r As Integer, ByVal c As Integer) As Object
            Dim v As Object = Nothing
            m_sheet.Cells.TryGetValue(Address(r, c), v)
            Return v
        End Function

        Private Shared Function Address(ByVal r As Integer, ByVal c As Integer) As String
            Dim strCol As String = String.Empty
            Do While c > 0
                strCol = ChrW(AscW("A"c) + (c - 1) Mod 26) & strCol
                c = (c - 1) \ 26
            Loop
            Return strCol & r.ToString()
        End Function

        Private Shared Sub Parse(ByVal strCell As String, ByRef nRow As Integer, ByRef nCol As Integer)
            Dim i As Integer = 0
            nCol = 0
            Do While i < strCell.Length AndAlso Char.IsLetter(strCell(i))
                nCol = nCol * 26 + (AscW(Char.ToUpperInvariant(strCell(i))) - AscW("A"c) + 1)
                i += 1
            Loop
            nRow = Integer.Parse(strCell.Substring(i))
        End Sub
    End Class
End Namespace

' Sets up a DataTable that already has 31 columns, numbered 0 to 30, so rows can be filled by
' position as soon as it is constructed.
Namespace CommonLib
Public Class PrintLabTestReportDataTable
    Inherits DataTable

    ''' <summary>
    ''' Each integer becomes the column's name as a string, and the columns are added in order, so
    ''' column i has both ordinal i and the name i.
    ''' </summary>
    Public Sub New()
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
        Columns.Add(16)
        Columns.Add(17)
        Columns.Add(18)
        Columns.Add(19)
        Columns.Add(20)
        Columns.Add(21)
        Columns.Add(22)
        Columns.Add(23)
        Columns.Add(24)
        Columns.Add(25)
        Columns.Add(26)
        Columns.Add(27)
        Columns.Add(28)
        Columns.Add(29)
        Columns.Add(30)


    End Sub

End Class
End Namespace

Namespace CommonLib
''' <summary>
''' Sets up a DataTable with twenty columns named "0" to "19", in a fixed order that code reading
''' columns by position must match.
''' </summary>
Public Class OrderRecordDataTable
    Inherits DataTable
    Sub New()
        ' Columns are added by name only, so each gets the Add default type of String.
        Me.Columns.Add(CStr(0))
        Me.Columns.Add(CStr(1))
        Me.Columns.Add(CStr(2))
        Me.Columns.Add(CStr(3))
        Me.Columns.Add(CStr(4))
        Me.Columns.Add(CStr(5))
        Me.Columns.Add(CStr(6))
        Me.Columns.Add(CStr(7))
        Me.Columns.Add(CStr(8))
        Me.Columns.Add(CStr(9))
        Me.Columns.Add(CStr(10))
        Me.Columns.Add(CStr(11))
        Me.Columns.Add(CStr(12))
        Me.Columns.Add(CStr(13))
        Me.Columns.Add(CStr(14))
        Me.Columns.Add(CStr(15))
        ' Columns "18" and "19" come before "16" and "17", so index 16 is column "18" and index 18
        ' is column "16".
        Me.Columns.Add(CStr(18))
        ' Adding "19" right after "18" puts it at index 17, so name and index match only for
        ' columns "0" to "15".
        Me.Columns.Add(CStr(19))
        Me.Columns.Add(CStr(16))
        Me.Columns.Add(CStr(17))
    End Sub
End Class

End Namespace

' Defines an empty data table with ten string columns named "0" through "9".
Option Explicit On
Option Strict On
Imports System.Drawing.Printing
Namespace CommonLib
Public Class ExecuteSheetDataTable
    Inherits DataTable
    Public Sub New()
        For I As Integer = 0 To 9
            Me.Columns.Add(CStr(I))
        Next
    End Sub
End Class

End Namespace

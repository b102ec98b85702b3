' Value type that bundles a sheet's index and name with a data type and a field name; the
' constructor fills all four fields at once.
Namespace CommonLib
Public Structure ActiveCellInfo
    Dim SheetIndex As Integer
    Dim SheetName As String
    Dim DataType As DataType
    Dim FeildName As String

    Public Sub New(ByVal pSheetIndex As Integer, ByVal pSheetName As String, ByVal pDataType As DataType, ByVal pFeildName As String)
        SheetIndex = pSheetIndex
        SheetName = pSheetName
        DataType = pDataType
        FeildName = pFeildName
    End Sub
End Structure
End Namespace

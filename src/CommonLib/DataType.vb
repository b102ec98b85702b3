Namespace CommonLib
''' <summary>
''' 数据类型：合计、中央、地方 (the kind of figures a sheet cell holds, see ActiveCellInfo)
''' </summary>
Public Enum DataType
    合计
    中央
    地方
End Enum
End Namespace

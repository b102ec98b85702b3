Namespace CommonLib
Public Class MixedExcuteSheetDataTable
    Inherits DataTable

    Public Sub New()
        ' Column names are the strings "0" to "12", so each column has the same name as its index.
        Me.Columns.Add(CStr(0)) '医嘱执行时间
        Me.Columns.Add(CStr(1)) '标本类型
        Me.Columns.Add(CStr(2)) '患者标识
        Me.Columns.Add(CStr(3)) '床号
        Me.Columns.Add(CStr(4)) '护士确认医嘱时间
        Me.Columns.Add(CStr(5)) '医嘱优先级
        Me.Columns.Add(CStr(6)) '护士核对医嘱时间签名
        Me.Columns.Add(CStr(7)) '作业类型
        Me.Columns.Add(CStr(8)) '租别码
        Me.Columns.Add(CStr(9)) '进程状态
        Me.Columns.Add(CStr(10)) '医嘱组号
        '增加一个输出每个打印文件路径的字段
        Me.Columns.Add(CStr(11))
        '增加住院号输出
        Me.Columns.Add(CStr(12))

    End Sub

End Class
End Namespace

' Checks text values against a length limit, counted in characters when bIsUnicode is True and
' otherwise in bytes of the system default encoding. The DataRowView and DataRow overloads also
' write the trimmed text back when it fits and normalise blank text, while the string overload
' only checks. The Sub overload can also cut an over-long value down to the limit.
Namespace CommonLib
Public Class clsValidate
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' 验证数据表的值是否满足长度要求，如果满足，设置为原字符串相同的值；如果不满足，则不修改，函数返回false
    ''' </summary>
    Public Shared Function MaxLengthValidate(ByRef drv As DataRowView, ByVal col As String, ByVal nMaxLength As Integer, ByVal bIsUnicode As Boolean) As Boolean
        Dim bIsMax As Boolean = True
        If IsDBNull(drv(col)) = False Then
            ' Non-string values are converted with CType, so a number is measured by its text
            ' form.
            Dim s As String = CType(drv(col), String)
            If s.Trim <> "" Then
                If bIsUnicode = True Then
                    If s.Trim.Length > nMaxLength Then
                        bIsMax = False
                    Else
                        drv(col) = s.Trim
                    End If
                Else
                    If System.Text.Encoding.Default.GetBytes(s.Trim).Length > nMaxLength Then
                        bIsMax = False
                    Else
                        drv(col) = s.Trim
                    End If
                End If
            Else
                drv(col) = ""
            End If
        End If
        Return bIsMax
    End Function
    Public Shared Function MaxLengthValidate(ByVal str As String, ByVal nMaxLength As Integer, ByVal bIsUnicode As Boolean) As Boolean
        Dim bIsMax As Boolean = True
        ' Nothing counts as valid, nothing is written back, and leading and trailing spaces are
        ' ignored when measuring.
        If str IsNot Nothing AndAlso IsDBNull(str) = False Then
            Dim s As String = str
            If s.Trim <> "" Then
                If bIsUnicode = True Then
                    If s.Trim.Length > nMaxLength Then
                        bIsMax = False
                    End If
                Else
                    If System.Text.Encoding.Default.GetBytes(s.Trim).Length > nMaxLength Then
                        bIsMax = False
                    End If
                End If
            End If
        End If
        Return bIsMax
    End Function

    ''' <summary>
    ''' Same as the DataRowView overload, except that blank text becomes DBNull when the column
    ''' allows nulls and an empty string otherwise.
    ''' </summary>
    Public Shared Function MaxLengthValidate(ByRef dr As DataRow, ByVal col As String, ByVal nMaxLength As Integer, ByVal bIsUnicode As Boolean) As Boolean
        Dim bIsMax As Boolean = True
        If IsDBNull(dr(col)) = False Then
            Dim s As String = CType(dr(col), String)
            If s.Trim <> "" Then
                If bIsUnicode = True Then
                    If s.Trim.Length > nMaxLength Then
                        bIsMax = False
                    Else
                        dr(col) = s.Trim
                    End If
                Else
                    If System.Text.Encoding.Default.GetBytes(s.Trim).Length > nMaxLength Then
                        bIsMax = False
                    Else
                        dr(col) = s.Trim
                    End If
                End If
            Else
                If dr.Table.Columns(col).AllowDBNull Then
                    dr(col) = DBNull.Value
                Else
                    dr(col) = ""
                End If
            End If
        End If
        Return bIsMax
    End Function
    ''' <summary>
    ''' 验证数据表的值是否满足长度要求
    ''' 如果满足，设置为原字符串相同的值
    ''' 如果不满足，有数据截取的参数，则截取到最大长度；否则，不截取，不修改
    ''' </summary>
    Public Shared Sub MaxLengthValidate(ByRef dr As DataRow, ByVal col As String, ByVal nMaxLength As Integer, ByVal bIsUnicode As Boolean, ByVal bUpdate As Boolean)
        Try
            If IsDBNull(dr(col)) = False Then
                Dim s As String = CType(dr(col), String)
                If s.Trim <> "" Then
                    If bIsUnicode = True Then
                        If s.Trim.Length > nMaxLength Then
                            If bUpdate = True Then
                                ' Example: trimmed abcdef with nMaxLength 4 is stored as abcd.
                                dr(col) = s.Trim.Substring(0, nMaxLength)
                            End If
                        Else
                            dr(col) = s.Trim
                        End If
                    Else
                        If System.Text.Encoding.Default.GetBytes(s.Trim).Length > nMaxLength Then
                            If bUpdate = True Then
                                ' Byte mode keeps the whole characters that fit in nMaxLength
                                ' bytes of the default encoding.
                                dr(col) = GlobalFunc.SubByteString(s.Trim, nMaxLength)
                            End If
                        Else
                            dr(col) = s.Trim
                        End If
                    End If
                Else
                    If dr.Table.Columns(col).AllowDBNull Then
                        dr(col) = DBNull.Value
                    Else
                        dr(col) = ""
                    End If
                End If
            End If
        Catch ee As System.Exception
            clsLog.WriteLog("clsValidate.MaxLengthValidate(ByRef dr As System.Data.DataRow, ByVal col As String, ByVal nMaxLength As Integer, ByVal bIsUnicode As Boolean, ByVal bUpdate As Boolean)异常，原因是：" & ee.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shared wrappers over the Visual Basic IsNumeric and IsDate runtime checks.
    ''' </summary>
    Public Shared Function IsNumericObj(ByVal obj As Object) As Boolean
        Return IsNumeric(obj)
    End Function
    Public Shared Function IsDateObj(ByVal obj As Object) As Boolean
        Return IsDate(obj)
    End Function
End Class
End Namespace

' Builds area-level summary datasets from the yearly base report tables, and saves edited
' base-report data back by report type. GetBaseSpliceDataSet2009 first reads empty result sets to
' learn each table's columns. It then loads a list of columns to leave out from T_XTSZ and
' rewrites every JB table query as SUM aggregates, filtered by area, school, affiliation, school
' category and reported-data type. For 基表1 and 基表2 it adds a query for a net
' expenditure-minus-income figure, which it returns through objCDS. SaveBaseDataSet picks a
' year-specific saver, and the 2008 and 2009 savers build per-school or per-area select statements
' for the dataset's tables and pass only the changed rows to UpDateDataSet.
Imports System.Text.RegularExpressions
Imports ICSharpCode
Imports System.Windows.Forms

Namespace CommonLib
Partial Public Class clsLogic

    ''' <summary>
    ''' Returns a dataset whose tables follow the order of sTables, or Nothing on an unknown type, a
    ''' query error, or a missing or null BNCFDZD setting. sXXLBDM and sLSGXDM accept a single code,
    ''' a comma list or a pattern containing %.
    ''' </summary>
    Private Function GetBaseSpliceDataSet2009(ByVal pBaseType As BaseTabe, ByVal sYear As String, ByVal sDQDM As String, ByVal sXXLBDM As String, ByVal sLSGXDM As String, ByVal sXXDM As String, ByRef objCDS As Object) As DataSet
        ' objCDS is cleared first so that it stays Nothing on every early return, and also when
        ' the net query finds no row or a null sum.
        objCDS = Nothing
        Dim myOleDataAcc As New DataAcc.OleDataAcc(m_sConn)
        Dim ds As DataSet = Nothing
        Dim sStrSQLs() As String
        Dim sTables() As String

        ' Each case pairs table names with "where 1 <> 1" queries, which return no rows, only
        ' column schemas. Those schemas later decide which SUM columns are built. Index 0 (T_XX or
        ' T_DQ) has no "_JB" in its name, so it is never rewritten and stays an empty schema table
        ' in the result.
        Select Case pBaseType
            Case BaseTabe.基表1
                sTables = New String() {"T_XX_" & sYear, "T_JB1_1_" & sYear, "T_JB1_2_" & sYear, "T_JB1_3_" & sYear, "T_JB1_4_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where 1 <> 1", _
                                            "select * from " & sTables(1) & " where 1 <> 1 order by PSJLX", _
                                            "select * from " & sTables(2) & " where 1 <> 1 order by PSJLX,PFL", _
                                            "select * from " & sTables(3) & " where 1 <> 1 order by PSJLX,PFL", _
                                            "select * from " & sTables(4) & " where 1 <> 1 order by PSJLX,PFL"}
            Case BaseTabe.基表2
                sTables = New String() {"T_XX_" & sYear, "T_JB2_1_" & sYear, "T_JB2_2_" & sYear, "T_JB2_3_" & sYear, "T_JB2_4_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where 1 <> 1", _
                                            "select * from " & sTables(1) & " where 1 <> 1 order by PSJLX", _
                                            "select * from " & sTables(2) & " where 1 <> 1 order by PSJLX", _
                                            "select * from " & sTables(3) & " where 1 <> 1 order by PSJLX,PFL", _
                                            "select * from " & sTables(4) & " where 1 <> 1 order by PSJLX,PFL"}
            Case BaseTabe.基表3
                sTables = New String() {"T_XX_" & sYear, "T_JB3_1_" & sYear, "T_JB3_2_" & sYear, "T_JB3_3_" & sYear, "T_JB3_4_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where 1 <> 1", _
                                            "select * from " & sTables(1) & " where 1 <> 1 order by PSJLX", _
                                            "select * from " & sTables(2) & " where 1 <> 1 order by PSJLX", _
                                            "select * from " & sTables(3) & " where 1 <> 1 order by PSJLX,PFL", _
                                            "select * from " & sTables(4) & " where 1 <> 1 order by PSJLX,PFL"}
            Case BaseTabe.基表4
                sTables = New String() {"T_DQ_" & sYear, "T_JB4_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where 1 <> 1", _
                                            "select * from " & sTables(1) & " where 1 <> 1 order by PSJLX"}
            Case BaseTabe.基表5
                sTables = New String() {"T_DQ_" & sYear, "T_JB5_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where 1 <> 1", _
                                            "select * from " & sTables(1) & " where 1 <> 1 order by PSJLX"}
            Case Else
                ' An unknown type logs the message and releases the data access object before
                ' returning Nothing.
                clsLog.WriteLog("错误的参数，基表类型不正确。")
                myOleDataAcc.Dispose()
                Return Nothing
        End Select

        ' First fetch, used only for schemas. ds.Tables(i) lines up by index with sTables(i), and
        ' the column loop below relies on that.
        ds = myOleDataAcc.GetDataSet(sStrSQLs, sTables)
        If myOleDataAcc.ErroMessage.Trim <> "" Then
            clsLog.WriteLog(myOleDataAcc)
            myOleDataAcc.Dispose()
            Return Nothing
        End If

        ' BNCFDZD in T_XTSZ holds the exclude-field list. A missing or null value aborts the whole
        ' summary instead of summing every column.
        Dim objValue As Object = myOleDataAcc.GetOnlyOneValue("select BNCFDZD from T_XTSZ")
        If IsNothing(objValue) OrElse IsDBNull(objValue) Then
            clsLog.WriteLog(myOleDataAcc)
            myOleDataAcc.Dispose()
            Return Nothing
        End If

        '汇总时，哪些字段需要过滤掉
        Dim FilterColumnList As New ArrayList
        ' Only the text before the first "|" is used, split on commas. Blank entries are dropped
        ' and names are uppercased to match the uppercased column names compared below. For
        ' example, "POID,PXXDM|X" gives POID and PXXDM, and the X after "|" is ignored.
        Dim sList() As String = objValue.ToString().Split("|")
        Dim strList As String() = sList(0).Split(",")
        Dim i As Integer
        For i = 0 To strList.Length - 1
            If strList(i).Trim <> "" Then
                FilterColumnList.Add(strList(i).ToUpper())
            End If
        Next

        '汇总数据
        Dim FieldIndex As Integer = 0
        Dim FieldName As String = ""
        ' sSqlWhere is indexed like sStrSQLs. Only the JB entries are filled, and only those are
        ' read later.
        Dim sSqlWhere(sStrSQLs.Length - 1) As String

        For i = 0 To sTables.Length - 1
            ' Only JB tables become aggregate queries. sStrSQLs(i) is reset to a single space so
            ' the SUM column list can be appended to it.
            If sTables(i).ToUpper.IndexOf("_JB") > -1 Then
                sStrSQLs(i) = " "
                sSqlWhere(i) = " WHERE 1 = 1 "
                For FieldIndex = 0 To ds.Tables(i).Columns.Count - 1
                    FieldName = ds.Tables(i).Columns(FieldIndex).ColumnName.ToUpper()
                    If FilterColumnList.Contains(FieldName) = False Then  ''不是过滤要汇总的字段
                        sStrSQLs(i) &= "SUM(" & FieldName & ") AS " & FieldName & ","
                    End If
                Next

                ' Trim removes the leading space and Substring drops the trailing comma. At least
                ' one column must survive the filter for the length minus one to be valid.
                sStrSQLs(i) = sStrSQLs(i).Trim.Substring(0, sStrSQLs(i).Trim.Length - 1) ''不要最后一个逗号
                sStrSQLs(i) &= " FROM " & sTables(i) & " "

                ' The area code is a prefix match. An empty code or "00" adds no area condition,
                ' so every area is summed. For example, sDQDM "3201" gives PDQDM LIKE '3201%'.
                If sDQDM.Trim <> "" AndAlso sDQDM.Trim <> "00" Then
                    sSqlWhere(i) &= " AND PDQDM LIKE '" & sDQDM.Trim.Replace("'", "''") & "%' "
                End If

                ' The single-school condition is applied only for 基表1; the other types ignore
                ' sXXDM.
                If sXXDM.Trim <> "" AndAlso (pBaseType = BaseTabe.基表1) Then
                    sSqlWhere(i) &= " AND PXXDM = '" & sXXDM.Trim.Replace("'", "''") & "' "
                End If

                If sLSGXDM.Trim <> "" Then
                    ' The comma test uses > 0, so a value that starts with a comma is not treated
                    ' as a list. It falls through to the % test or to the exact match.
                    If sLSGXDM.IndexOf(",") > 0 Then ''多个隶属关系，且带有,
                        Dim strLSGX As String() = sLSGXDM.Split(",")
                        Dim sLSGXNames As String = ""
                        Dim j As Integer
                        For j = 0 To strLSGX.Length - 1
                            If strLSGX(j).Trim <> "" Then
                                ' Each list item is trimmed and padded to two characters before
                                ' quoting. For example, "1,12" becomes in('1 ','12').
                                sLSGXNames &= ",'" & strLSGX(j).Trim.PadRight(2, " ").Replace("'", "''") & "'"
                            End If
                        Next
                        ' Strips the comma in front of the first item. If every item was blank,
                        ' the list stays empty and the clause becomes "in()".
                        If sLSGXNames.Trim <> "" AndAlso sLSGXNames.StartsWith(",") Then
                            sLSGXNames = sLSGXNames.Substring(1)
                        End If
                        sSqlWhere(i) &= " AND PLSGXDM in(" & sLSGXNames & ") "
                    ElseIf sLSGXDM.IndexOf("%") > -1 Then ''含有%字符
                        ' A % pattern is used as given, without padding, so "1%" matches any
                        ' affiliation code starting with 1.
                        sSqlWhere(i) &= " AND PLSGXDM like '" & sLSGXDM.Trim().Replace("'", "''") & "' "
                    Else   ''一个隶属关系, 不带有，符号
                        sSqlWhere(i) &= " AND PLSGXDM = '" & sLSGXDM.Trim.PadRight(2, " ").Replace("'", "''") & "' "
                    End If
                End If
                ' Same three forms as the affiliation filter, but school category codes are padded
                ' to four characters. For example, "21" becomes '21  '.
                If sXXLBDM.Trim <> "" Then
                    If sXXLBDM.IndexOf(",") > 0 Then ''多个学校类别，且带有,
                        Dim strLSGX As String() = sXXLBDM.Split(",")
                        Dim sLSGXNames As String = ""
                        Dim j As Integer
                        For j = 0 To strLSGX.Length - 1
                            If strLSGX(j).Trim <> "" Then
                                sLSGXNames &= ",'" & strLSGX(j).Trim.PadRight(4, " ").Replace("'", "''") & "'"
                            End If
                        Next
                        If sLSGXNames.Trim <> "" AndAlso sLSGXNames.StartsWith(",") Then
                            sLSGXNames = sLSGXNames.Substring(1)
                        End If
                        sSqlWhere(i) &= " AND PXXLBDM in(" & sLSGXNames & ") "
                    ElseIf sXXLBDM.IndexOf("%") > -1 Then ''含有%字符
                        sSqlWhere(i) &= " AND PXXLBDM like '" & sXXLBDM.Trim().Replace("'", "''") & "' "
                    Else   ''一个学校类别, 不带有，符号
                        sSqlWhere(i) &= " AND PXXLBDM = '" & sXXLBDM.Trim.PadRight(4, " ").Replace("'", "''") & "' "
                    End If
                End If

                ' Tables without a PSJLX column get no data-type condition at all.
                If ds.Tables(i).Columns.Contains("PSJLX") Then ''数据类型只选择上报数据
                    sSqlWhere(i) &= " AND PSJLX like  '1%' "
                End If
            End If
        Next

        Dim sJYSR As String = ""
        Dim sJYZC As String = ""
        Dim sTable As String = ""

        ' Wraps the column lists into full statements. For 基表1, table 1 yields one total row and
        ' tables 2 to 4 yield one row per PFL. For 基表2 and 基表3, tables 1 and 2 are single rows and
        ' tables 3 and 4 are grouped by PFL. For 基表4 and 基表5 only table 1 is aggregated.
        Select Case pBaseType
            Case BaseTabe.基表1
                sStrSQLs(1) = "SELECT " & sStrSQLs(1) & sSqlWhere(1)
                sStrSQLs(2) = "SELECT PFL, " & sStrSQLs(2) & sSqlWhere(2) & " GROUP BY PFL ORDER BY PFL"
                sStrSQLs(3) = "SELECT PFL, " & sStrSQLs(3) & sSqlWhere(3) & " GROUP BY PFL ORDER BY PFL"
                sStrSQLs(4) = "SELECT PFL, " & sStrSQLs(4) & sSqlWhere(4) & " GROUP BY PFL ORDER BY PFL"

                ' sJYSR, sJYZC and sTable name the income column, expenditure column and source
                ' table for the net query below. They stay empty for 基表3, which gets no net query.
                sJYSR = "PJYSR"
                sJYZC = "PJYZC"
                sTable = "T_JB1_2_" & sYear   ''用于查询办学效益的
            Case BaseTabe.基表2, BaseTabe.基表3
                sStrSQLs(1) = "SELECT " & sStrSQLs(1) & sSqlWhere(1)  ''合计
                sStrSQLs(2) = "SELECT " & sStrSQLs(2) & sSqlWhere(2)  ''本市区
                sStrSQLs(3) = "SELECT PFL, " & sStrSQLs(3) & sSqlWhere(3) & " GROUP BY PFL ORDER BY PFL"  ''本级
                sStrSQLs(4) = "SELECT PFL, " & sStrSQLs(4) & sSqlWhere(4) & " GROUP BY PFL ORDER BY PFL"  ''不算
                sJYSR = "PJYSR"
                sJYZC = "PFJYZC"
                sTable = "T_JB2_2_" & sYear   ''用于查询办学效益的
            Case BaseTabe.基表4, BaseTabe.基表5
                sStrSQLs(1) = "SELECT " & sStrSQLs(1) & sSqlWhere(1)
            Case Else

        End Select

        ''2008-03-09 增加计算办学效益
        Select Case pBaseType
            Case BaseTabe.基表1, BaseTabe.基表2
                ' ReDim Preserve grows both arrays by one, so the net query becomes the last
                ' table, named "cds". The code after the fetch finds it by that last index.
                ReDim Preserve sTables(sTables.Length)
                ReDim Preserve sStrSQLs(sStrSQLs.Length)
                sTables(sTables.Length - 1) = "cds"
                Dim sSql As String = ""

                ' The null-handling function is chosen from the shared database type, so a null
                ' income or expenditure counts as zero instead of making that row's difference
                ' null.
                If DataAcc.OleDataAcc.dbType = DataAcc.DBConnInfo.enumConnType.MySql Then
                    sSql = "select sum(IFNULL(" & sJYZC & ",0) - IFNULL(" & sJYSR & ",0)) from " & sTable
                ElseIf DataAcc.OleDataAcc.dbType = DataAcc.DBConnInfo.enumConnType.Access Then
                    sSql = "select sum(iif(" & sJYZC & " is null,0," & sJYZC & ") - iif(" & sJYSR & " is null,0," & sJYSR & ")) from " & sTable
                Else
                    sSql = "select sum(ISNULL(" & sJYZC & ",0) - ISNULL(" & sJYSR & ",0)) from " & sTable
                End If
                ' Reuses the WHERE clause built for index 2, which is T_JB1_2 or T_JB2_2, the same
                ' table as sTable, so the net figure covers the same area and category filters.
                ' For example, rows (expenditure 100, income 60) and (expenditure null, income 20)
                ' sum to 40 + (-20) = 20.
                sSql &= sSqlWhere(2) & " and PJYSR_ZC = 0"

                ' For 基表1 the net figure is further limited to rows whose PFL is '1'.
                If pBaseType = BaseTabe.基表1 Then
                    sSql &= " and PFL = '1' "
                End If

                sStrSQLs(sStrSQLs.Length - 1) = sSql
        End Select

        ' The second fetch replaces the schema-only dataset with the aggregated rows, reusing the
        ' same connection object.
        ds = myOleDataAcc.GetDataSet(sStrSQLs, sTables)

        Select Case pBaseType
            Case BaseTabe.基表1, BaseTabe.基表2 ''计算办学效益
                If Not IsNothing(ds) Then
                    ' The scalar is read from the last table, and that table is then removed so
                    ' the returned dataset holds only the report tables, in their original order.
                    Dim myDataTable As DataTable = ds.Tables(ds.Tables.Count - 1)
                    If myDataTable.Rows.Count > 0 AndAlso Not IsDBNull(myDataTable.Rows(0).Item(0)) Then
                        objCDS = myDataTable.Rows(0).Item(0)
                    End If
                    ds.Tables.Remove(myDataTable)
                End If
        End Select

        ' The error check comes after the cds table is handled, so any failed fetch still returns
        ' Nothing to the caller.
        If myOleDataAcc.ErroMessage.Trim <> "" Then
            clsLog.WriteLog(myOleDataAcc)
            myOleDataAcc.Dispose()
            Return Nothing
        End If

        myOleDataAcc.Dispose()
        myOleDataAcc = Nothing
        Return ds
    End Function

  
    ''' <summary>
    ''' The year string picks the saver, and any year not listed falls to the 2011 saver. sYear is
    ''' passed through because the table names carry the year. The 2008 and 2009 savers do not read
    ''' bPassed.
    ''' </summary>
    Public Function SaveBaseDataSet(ByVal ds As DataSet, ByVal pBaseType As BaseTabe, ByVal sYear As String, ByVal sAreaOID As String, Optional ByVal sSchoolOID As String = "", Optional ByVal bPassed As Boolean = False) As Boolean
        Select Case sYear
            Case "2011"
                Return SaveBaseDataSet2011(ds, pBaseType, sYear, sAreaOID, sSchoolOID, bPassed) ''保存2006的时候,sYear也需要传参数.
            Case "2010"
                Return SaveBaseDataSet2010(ds, pBaseType, sYear, sAreaOID, sSchoolOID, bPassed) ''保存2006的时候,sYear也需要传参数.
            Case "2009"
                Return SaveBaseDataSet2009(ds, pBaseType, sYear, sAreaOID, sSchoolOID, bPassed) ''保存2006的时候,sYear也需要传参数.
            Case "2008"
                Return SaveBaseDataSet2008(ds, pBaseType, sYear, sAreaOID, sSchoolOID, bPassed) ''保存2006的时候,sYear也需要传参数.
            Case Else
                Return SaveBaseDataSet2011(ds, pBaseType, sYear, sAreaOID, sSchoolOID, bPassed) ''保存2006的时候,sYear也需要传参数.
        End Select
    End Function

    ''' <summary>
    ''' Saves the 2008 layout, where school-level types 基表1 to 基表3 have four tables each and
    ''' area-level types 基表4 and 基表5 have one. Returns True only when the data access layer reports
    ''' no error message.
    ''' </summary>
    Private Function SaveBaseDataSet2008(ByVal ds As DataSet, ByVal pBaseType As BaseTabe, ByVal sYear As String, ByVal sAreaOID As String, Optional ByVal sSchoolOID As String = "", Optional ByVal bPassed As Boolean = False) As Boolean
        Dim myOleDataAcc As New DataAcc.OleDataAcc(m_sConn)
        Dim sTables() As String
        Dim sStrSQLs() As String
        ' A null OID becomes empty, and single quotes are doubled before the value is placed
        ' inside the quoted WHERE value.
        sSchoolOID = If(sSchoolOID, "").Replace("'", "''")
        sAreaOID = If(sAreaOID, "").Replace("'", "''")

        ' School-level types select rows by school OID across T_XX and the JB tables. 基表4 and 基表5
        ' select by area OID from their single JB table.
        Select Case pBaseType
            Case BaseTabe.基表1
                sTables = New String() {"T_XX_" & sYear, "T_JB1_1_" & sYear, "T_JB1_2_" & sYear, "T_JB1_3_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(1) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(2) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(3) & " where POID = '" & sSchoolOID & "'"}
            Case BaseTabe.基表2
                sTables = New String() {"T_XX_" & sYear, "T_JB2_1_" & sYear, "T_JB2_2_" & sYear, "T_JB2_3_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(1) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(2) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(3) & " where POID = '" & sSchoolOID & "'"}
            Case BaseTabe.基表3
                sTables = New String() {"T_XX_" & sYear, "T_JB3_1_" & sYear, "T_JB3_2_" & sYear, "T_JB3_3_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(1) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(2) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(3) & " where POID = '" & sSchoolOID & "'"}

            Case BaseTabe.基表4
                sTables = New String() {"T_JB4_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where POID = '" & sAreaOID & "'"}

            Case BaseTabe.基表5
                sTables = New String() {"T_JB5_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where POID = '" & sAreaOID & "'"}

            Case Else
                clsLog.WriteLog("错误的参数，基表类型不正确。")
                Return False
        End Select

        ' Only GetChanges is sent, so unchanged rows are not written again. Success is judged
        ' solely by an empty ErroMessage, and a failure is logged before returning False.
        myOleDataAcc.UpDateDataSet(ds.GetChanges(), sStrSQLs, sTables)
        If myOleDataAcc.ErroMessage.Trim = "" Then
            Return True
        Else
            clsLog.WriteLog(myOleDataAcc)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same as the 2008 saver, except that 基表1 to 基表3 also include their _4 table, making five
    ''' tables each.
    ''' </summary>
    Private Function SaveBaseDataSet2009(ByVal ds As DataSet, ByVal pBaseType As BaseTabe, ByVal sYear As String, ByVal sAreaOID As String, Optional ByVal sSchoolOID As String = "", Optional ByVal bPassed As Boolean = False) As Boolean
        Dim myOleDataAcc As New DataAcc.OleDataAcc(m_sConn)
        Dim sTables() As String
        Dim sStrSQLs() As String
        sSchoolOID = If(sSchoolOID, "").Replace("'", "''")
        sAreaOID = If(sAreaOID, "").Replace("'", "''")

        Select Case pBaseType
            Case BaseTabe.基表1
                sTables = New String() {"T_XX_" & sYear, "T_JB1_1_" & sYear, "T_JB1_2_" & sYear, "T_JB1_3_" & sYear, "T_JB1_4_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(1) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(2) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(3) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(4) & " where POID = '" & sSchoolOID & "'"}
            Case BaseTabe.基表2
                sTables = New String() {"T_XX_" & sYear, "T_JB2_1_" & sYear, "T_JB2_2_" & sYear, "T_JB2_3_" & sYear, "T_JB2_4_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(1) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(2) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(3) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(4) & " where POID = '" & sSchoolOID & "'"}
            Case BaseTabe.基表3
                sTables = New String() {"T_XX_" & sYear, "T_JB3_1_" & sYear, "T_JB3_2_" & sYear, "T_JB3_3_" & sYear, "T_JB3_4_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(1) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(2) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(3) & " where POID = '" & sSchoolOID & "'", _
                                         "select * from " & sTables(4) & " where POID = '" & sSchoolOID & "'"}
            Case BaseTabe.基表4
                sTables = New String() {"T_JB4_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where POID = '" & sAreaOID & "'"}

            Case BaseTabe.基表5
                sTables = New String() {"T_JB5_" & sYear}
                sStrSQLs = New String() {"select * from " & sTables(0) & " where POID = '" & sAreaOID & "'"}

            Case Else
                clsLog.WriteLog("错误的参数，基表类型不正确。")
                Return False
        End Select

        ' Only the changed rows are handed over. An empty ErroMessage means success; otherwise the
        ' error is logged and False is returned.
        myOleDataAcc.UpDateDataSet(ds.GetChanges(), sStrSQLs, sTables)
        If myOleDataAcc.ErroMessage.Trim = "" Then
            Return True
        Else
            clsLog.WriteLog(myOleDataAcc)
            Return False
        End If
    End Function

End Class
End Namespace

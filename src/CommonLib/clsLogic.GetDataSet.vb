Imports DataAcc

Namespace CommonLib
Partial Public Class clsLogic

#Region "GetBaseDataSet2011"

    ''' <summary>
    ''' Builds one table name per slot as sTabPre + base name + "_" + sYear, and one "select *" per
    ''' name filtered by POID. Both arrays are passed to GetDataSet together, so query i and name i
    ''' must stay at the same index. For example, sTabPre "" and sYear "2011" give T_JB1_2_2011 at
    ''' index 2 for type 1. An unknown pBaseType, or a non-empty ErroMessage after the read, is
    ''' logged and returns Nothing.
    ''' </summary>
    Private Function GetBaseDataSet2011(ByVal pBaseType As BaseTabe, ByVal sYear As String, ByVal sAreaOID As String, ByVal sSchoolOID As String, ByVal sTabPre As String) As DataSet
        Dim dsBase As DataSet = Nothing
        Dim OleDA As New OleDataAcc(m_sConn)
        Dim strAJB1 As String()
        Dim strATABLEJBNAME As String()
        Dim strSelectS1 As String()
        Dim strAJB2 As String()
        Dim strSelectS2 As String()
        Dim strAJB3 As String()
        Dim strSelectS3 As String()
        Dim strAJB4 As String()
        Dim strSelectS4 As String()
        Dim strAJB5 As String()
        Dim strSelectS5 As String()
        Dim strAJBbc1 As String()
        Dim strSelectSbc1 As String()
        Dim strAJBbc2 As String()
        Dim strSelectSbc2 As String()

        ' Doubles each single quote so the OID stays inside the quoted literal, for example a'b
        ' becomes a''b; Nothing is passed through unchanged. sYear and sTabPre are concatenated as
        ' given.
        sAreaOID = If(sAreaOID Is Nothing, Nothing, sAreaOID.Replace("'", "''"))
        sSchoolOID = If(sSchoolOID Is Nothing, Nothing, sSchoolOID.Replace("'", "''"))

        With OleDA
            Select Case pBaseType
                Case pBaseType.基表1
                    ' Index 0 is the T_XX table, read with the same school OID as the four JB1
                    ' detail tables at indices 1 to 4.
                    strAJB1 = {sTabPre & "T_XX_" & sYear, sTabPre & "T_JB1_1_" & sYear, sTabPre & "T_JB1_2_" & sYear, sTabPre & "T_JB1_3_" & sYear, sTabPre & "T_JB1_4_" & sYear}
                    ' Each query lines up by index with strAJB1; the detail tables come back
                    ' ordered by PSJLX, and indices 2 to 4 also by PFL.
                    strSelectS1 = {"select * from " & strAJB1(0) & " where POID = '" & sSchoolOID & "'", _
                                   "select * from " & strAJB1(1) & " where POID = '" & sSchoolOID & "' order by PSJLX", _
                                   "select * from " & strAJB1(2) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL", _
                                   "select * from " & strAJB1(3) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL", _
                                   "select * from " & strAJB1(4) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"}
                    strATABLEJBNAME = strAJB1
                    dsBase = .GetDataSet(strSelectS1, strATABLEJBNAME)
                Case pBaseType.基表2
                    strAJB2 = {sTabPre & "T_XX_" & sYear, sTabPre & "T_JB2_1_" & sYear, sTabPre & "T_JB2_2_" & sYear, sTabPre & "T_JB2_3_" & sYear, sTabPre & "T_JB2_4_" & sYear}
                    strSelectS2 = {"select * from " & strAJB2(0) & " where POID = '" & sSchoolOID & "'", _
                                   "select * from " & strAJB2(1) & " where POID = '" & sSchoolOID & "' order by PSJLX", _
                                   "select * from " & strAJB2(2) & " where POID = '" & sSchoolOID & "' order by PSJLX", _
                                   "select * from " & strAJB2(3) & " where POID = '" & sSchoolOID & "' order by PSJLX, PFL", _
                                   "select * from " & strAJB2(4) & " where POID = '" & sSchoolOID & "' order by PSJLX, PFL"}
                    strATABLEJBNAME = strAJB2
                    dsBase = .GetDataSet(strSelectS2, strATABLEJBNAME)
                Case pBaseType.基表3
                    strAJB3 = {sTabPre & "T_XX_" & sYear, sTabPre & "T_JB3_1_" & sYear, sTabPre & "T_JB3_2_" & sYear, sTabPre & "T_JB3_3_" & sYear, sTabPre & "T_JB3_4_" & sYear}
                    strSelectS3 = {"select * from " & strAJB3(0) & " where POID = '" & sSchoolOID & "'", _
                                   "select * from " & strAJB3(1) & " where POID = '" & sSchoolOID & "' order by PSJLX", _
                                   "select * from " & strAJB3(2) & " where POID = '" & sSchoolOID & "' order by PSJLX", _
                                   "select * from " & strAJB3(3) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL", _
                                   "select * from " & strAJB3(4) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"}
                    strATABLEJBNAME = strAJB3
                    dsBase = .GetDataSet(strSelectS3, strATABLEJBNAME)

                Case pBaseType.基表4
                    ' Types 4 and 5 filter by sAreaOID on the T_DQ table plus one JB table;
                    ' sSchoolOID is not used in these branches.
                    strAJB4 = {sTabPre & "T_DQ_" & sYear, sTabPre & "T_JB4_" & sYear}
                    strSelectS4 = {"select * from " & strAJB4(0) & " where POID = '" & sAreaOID & "'", _
                                  "select * from " & strAJB4(1) & " where POID = '" & sAreaOID & "' order by PSJLX"}

                    strATABLEJBNAME = strAJB4
                    dsBase = .GetDataSet(strSelectS4, strATABLEJBNAME)
                Case pBaseType.基表5
                    strAJB5 = {sTabPre & "T_DQ_" & sYear, sTabPre & "T_JB5_" & sYear}
                    strSelectS5 = {"select * from " & strAJB5(0) & " where POID = '" & sAreaOID & "'", _
                                    "select * from " & strAJB5(1) & " where POID = '" & sAreaOID & "' order by PSJLX"}
                    strATABLEJBNAME = strAJB5
                    dsBase = .GetDataSet(strSelectS5, strATABLEJBNAME)
                ' The two supplementary types read the T_XX row by school OID plus one JBBC table,
                ' so each yields a two-table DataSet.
                Case pBaseType.基补1表
                    strAJBbc1 = {sTabPre & "T_XX_" & sYear, sTabPre & "T_JBBC1_" & sYear}
                    strSelectSbc1 = {"select * from " & strAJBbc1(0) & " where POID = '" & sSchoolOID & "'", _
                                                       "select * from " & strAJBbc1(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"}
                    strATABLEJBNAME = strAJBbc1
                    dsBase = .GetDataSet(strSelectSbc1, strATABLEJBNAME)
                Case pBaseType.基补2表
                    strAJBbc2 = {sTabPre & "T_XX_" & sYear, sTabPre & "T_JBBC2_" & sYear}
                    strSelectSbc2 = {"select * from " & strAJBbc2(0) & " where POID = '" & sSchoolOID & "'", _
                                                       "select * from " & strAJBbc2(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"}
                    strATABLEJBNAME = strAJBbc2
                    dsBase = .GetDataSet(strSelectSbc2, strATABLEJBNAME)
                Case Else
                    ' Every pBaseType value not listed above ends here: it is logged, the accessor
                    ' is released and the caller gets Nothing.
                    clsLog.WriteLog("错误的参数，基表类型不正确。")
                    OleDA.Dispose()
                    Return Nothing
            End Select

            ' A non-empty ErroMessage means the read failed; the caller then gets Nothing rather
            ' than whatever dsBase holds.
            If .ErroMessage.Trim <> "" Then
                clsLog.WriteLog(OleDA)
                OleDA.Dispose()
                Return Nothing
            End If
        End With
        ' Reached only on success; each early return above disposes the accessor itself.
        OleDA.Dispose()
        OleDA = Nothing

        Return dsBase
    End Function

#End Region

#Region "GetBaseDataSet  取基础表的数据集，不拼接"

    ''' <summary>
    ''' 取基础表的数据集，不拼接
    ''' </summary>
    ''' <param name="pBaseType"></param>
    ''' <param name="sYear"></param>
    ''' <param name="sDQDM"></param>
    ''' <param name="sXXLBDM">如果该参数是有效数字类型，如1234，则把表的FXXLBDM字段理解为等于1234； 
    ''' 如果该参数是有效数字类型加%结尾，如12%，则把表的FXXLBDM字段理解为like12%； 
    ''' 如果该参数是有效数字类型数组，则把表的FXXLBDM字段理解为in(1234,1235,3465 )；
    ''' 如果该参数是空字符串，则不关注字段FXXLBDM。</param>
    ''' <param name="sLSGXDM">1,2,3表时，一定是隶属关系代码，4，5表时是管辖的代码。</param>
    ''' <param name="sXXDM">字符串时，只支持jb123表。其他表方法内自动过滤掉条件。</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' ’直接切换所有字段，所有表都一样，共同字段的数据能共享切换。
    ''' 暂时不不支持一个业务中，表结构不一样的动态数据切换，
    ''' 来支持不同年份的表结构差异，如个别年份的新增字段等。
    ''' 如果能规划好字段永不更改，则好办。
    ''' 
    ''' 数据是以dataset形式返回，与原数据显示sql语句一一对应。
    ''' 然而，需要把数据转换成三个数据表的拼接形式，因为条件查询代码等量级的数据，如1000个县，数据量较大，
    ''' 如果用1000个sql生成的1000个dataset或者一次性一个dataset里多个table再转换到一个大表，则需要大量的时间和内存，
    ''' 需优化处理25个表的查询性能，包括sql生成的简化
    ''' 包括采用分步聚合统计减少笛卡尔积的生成，包括不含统计的查询。
    ''' 三个数据表的拼接时，可以直接对应生成的数据表的列不用考虑列信息，但是，在替换列标题时，
    ''' 需要考虑把原数据表的列标题赋值给拼接的数据表的列头，字段的改名，由于有字段添加，要事先查出所有列的标题，
    ''' 包括汇总字段的不同，如原数据表里相同的，在拼接表里则不相同。
    ''' </remarks>
    Public Function GetBaseSpliceDataSet(ByVal pBaseType As BaseTabe, ByVal sYear As String, _
                                                    ByVal sDQDM As String, _
                                                    ByVal sXXLBDM As String, _
                                                    ByVal sLSGXDM As String, _
                                                    ByVal sXXDM As String, ByRef objCDS As Object) As DataSet
        ' Routes "2008" to the 2008 builder; "2009" and every other year, including an empty
        ' string, go to GetBaseSpliceDataSet2009.
        Select Case sYear
            Case "2008"
                Return GetBaseSpliceDataSet2008(pBaseType, sYear, sDQDM, sXXLBDM, sLSGXDM, sXXDM, objCDS)
            Case "2009"
                Return GetBaseSpliceDataSet2009(pBaseType, sYear, sDQDM, sXXLBDM, sLSGXDM, sXXDM, objCDS)
            Case Else
                Return GetBaseSpliceDataSet2009(pBaseType, sYear, sDQDM, sXXLBDM, sLSGXDM, sXXDM, objCDS)
        End Select

    End Function

#Region "GetBaseSpliceDataSet2008"

    ''' <summary>
    ''' Fetches the tables twice. The first fetch uses "where 1 &lt;&gt; 1" queries, which return no
    ''' rows but give each table's column list. Each JB query is then rebuilt as a filtered SUM
    ''' aggregate and run in a second fetch. For types 1 and 2, one more scalar query is appended as
    ''' table "cds". Its value goes out through objCDS, and that table is removed before the DataSet
    ''' is returned.
    ''' </summary>
    Private Function GetBaseSpliceDataSet2008(ByVal pBaseType As BaseTabe, ByVal sYear As String, _
                                                    ByVal sDQDM As String, _
                                                    ByVal sXXLBDM As String, _
                                                    ByVal sLSGXDM As String, _
                                                    ByVal sXXDM As String, ByRef objCDS As Object) As DataSet
        ' Cleared first so the caller sees Nothing unless the cds query later yields a non-null
        ' value.
        objCDS = Nothing
        Dim dsBase As DataSet = Nothing
        Dim OleDA As New OleDataAcc(m_sConn)
        Dim arr, arrTableJBName As String()
        ' Holds upper-cased column names that must not be wrapped in SUM; filled from the T_XX
        ' setting.
        Dim alNoSumField As ArrayList      '不参与求和的字段
        Dim nFlag As Integer = -1
        Dim obj As Object
        Dim sFieldName As String
        Dim arrInPara() As String
        Dim intR As Integer
        Dim sJyszc, sJysr As String
        Dim arrWhere() As String
        Dim intS As Integer
        Dim sLSGXDMIN, sXXLBDMIN, sB As String
        Dim arrLSGXDM() As String
        Dim arrXXLBDM() As String
        Dim ii, iii As Integer
        Dim strTableJBName, strSelectS As String()
        Dim strAll() As String

        ' Quotes are doubled for use in string literals. The filter code below calls Trim on all
        ' four values, so callers are expected to pass non-Nothing strings.
        sDQDM = If(sDQDM Is Nothing, Nothing, sDQDM.Replace("'", "''"))
        sXXLBDM = If(sXXLBDM Is Nothing, Nothing, sXXLBDM.Replace("'", "''"))
        sLSGXDM = If(sLSGXDM Is Nothing, Nothing, sLSGXDM.Replace("'", "''"))
        sXXDM = If(sXXDM Is Nothing, Nothing, sXXDM.Replace("'", "''"))

        With OleDA
            Select Case pBaseType
                Case BaseTabe.基表1
                    ' These table names carry no prefix, and each JB type here has three detail
                    ' tables rather than the four used in GetBaseDataSet2011.
                    strAll = {"T_XX_" & sYear, "T_JB1_1_" & sYear, "T_JB1_2_" & sYear, "T_JB1_3_" & sYear}
                    strTableJBName = strAll
                    ' "1 <> 1" returns zero rows but still yields the columns, which the loop
                    ' below enumerates to build the SUM list.
                    strAll = _
                        {"select * from " & strTableJBName(0) & " where 1 <> 1", _
                         "select * from " & strTableJBName(1) & " where 1 <> 1 order by PSJLX", _
                         "select * from " & strTableJBName(2) & " where 1 <> 1 order by PSJLX,PFL", _
                         "select * from " & strTableJBName(3) & " where 1 <> 1 order by PSJLX,PFL"}
                    strSelectS = strAll
                    arrTableJBName = strTableJBName
                    arr = strSelectS

                Case BaseTabe.基表2
                    strAll = {"T_XX_" & sYear, "T_JB2_1_" & sYear, "T_JB2_2_" & sYear, "T_JB2_3_" & sYear}
                    strTableJBName = strAll
                    strAll = _
                        {"select * from " & strTableJBName(0) & " where 1 <> 1", _
                         "select * from " & strTableJBName(1) & " where 1 <> 1 order by PSJLX", _
                         "select * from " & strTableJBName(2) & " where 1 <> 1 order by PSJLX", _
                         "select * from " & strTableJBName(3) & " where 1 <> 1 order by PSJLX, PFL"}
                    strSelectS = strAll
                    arrTableJBName = strTableJBName
                    arr = strSelectS

                Case BaseTabe.基表3
                    strAll = {"T_XX_" & sYear, "T_JB3_1_" & sYear, "T_JB3_2_" & sYear, "T_JB3_3_" & sYear}
                    strTableJBName = strAll
                    strAll = _
                        {"select * from " & strTableJBName(0) & " where 1 <> 1", _
                         "select * from " & strTableJBName(1) & " where 1 <> 1 order by PSJLX", _
                         "select * from " & strTableJBName(2) & " where 1 <> 1 order by PSJLX", _
                         "select * from " & strTableJBName(3) & " where 1 <> 1 order by PSJLX,PFL"}
                    strSelectS = strAll
                    arrTableJBName = strTableJBName
                    arr = strSelectS

                Case BaseTabe.基表4
                    strAll = {"T_DQ_" & sYear, "T_JB4_" & sYear}
                    strTableJBName = strAll
                    strAll = _
                       {"select * from " & strTableJBName(0) & " where 1 <> 1", _
                        "select * from " & strTableJBName(1) & " where 1 <> 1 order by PSJLX"}
                    strSelectS = strAll
                    arr = strSelectS
                    arrTableJBName = strTableJBName
                Case BaseTabe.基表5
                    strAll = {"T_DQ_" & sYear, "T_JB5_" & sYear}
                    strTableJBName = strAll
                    strAll = _
                        {"select * from " & strTableJBName(0) & " where 1 <> 1", _
                        "select * from " & strTableJBName(1) & " where 1 <> 1 order by PSJLX"}
                    strSelectS = strAll
                    arr = strSelectS
                    arrTableJBName = strTableJBName
                Case Else
                    clsLog.WriteLog("错误的参数，基表类型不正确。")
                    OleDA.Dispose()
                    Return Nothing
            End Select
            ' First fetch, schema only. Index i of dsBase.Tables matches index i of arr and
            ' arrTableJBName, and the loop below depends on that.
            dsBase = .GetDataSet(arr, arrTableJBName)
            If .ErroMessage.Trim <> "" Then
                clsLog.WriteLog(OleDA)
                OleDA.Dispose()
                Return Nothing
            End If

            '取得系统设置中不参与求和的字段
            obj = .GetOnlyOneValue("select BNCFDZD from T_XTSZ")
            ' Without the setting the no-sum list cannot be built, so the method gives up before
            ' building any aggregate query.
            If IsNothing(obj) OrElse IsDBNull(obj) Then
                clsLog.WriteLog(OleDA)
                OleDA.Dispose()
                Return Nothing
            End If
            alNoSumField = New ArrayList
            ' Only the text before the first "|" is used, split on commas, with blank entries
            ' dropped. For example, "PXXDM,PDQDM|X" yields PXXDM and PDQDM.
            arrInPara = obj.ToString.Split("|")(0).Split(",")
            For intS = 0 To arrInPara.Length - 1
                If arrInPara(intS).Trim <> "" Then
                    alNoSumField.Add(arrInPara(intS).ToUpper)
                End If
            Next
            nFlag = 0
            sFieldName = ""

            '创建三个指针数组，一个是SQL语句，一个是表，还有一个是Dataset的表名集合属性，通过自动同步数组内组元素的维数关系，同样下标的三个数组位置，存放同一个表对应的SQL和DataTable及表名
            '循环所有数据表或指定数据表，如小学生表，然后从数据集中取到所有联对应的表信息
            '1、取得所有的表
            '2、取每个表的所有字段
            '3、从所有表中找出要删除汇总的字段 全部放在一个数组中
            '4、循环所有表 
            '    4-1每个表中 循环所有字段  
            '           判断每个字段是否在要删除汇总的字段表中  
            '           删除后的字段 ，添加到所查表的SELECT字段列表中 逗号隔开 
            '           都循环完后，删除该SELECT的最后一个逗号 
            '           查找该表对应的表名（事先定义好，并与表的顺序一致），查找该表对应的where权限条件，并组合SQL查询语句  处理的表，要给该表的 组合SQL查询语句（含所有选择字段和条件的SQL语句）赋值，防止继续循环查询
            'End For

            '前提：所有的JB表都有 PXXLBDM 标识字段，用于取得查询学校类别的内容，具有该字段的才行。

            ' 添加到所有JB表的WHERE条件
            '每个表一个条件 WHERE 1 = 1 不用SQL添加，用该数组记录下来，在每个表的WHERE处添加，这样有判断表的逻辑，可以避免里层循环修饰字段带来的麻烦

            '2009-7-31
            ' 本年预算收入调整数 - 文教支出中社会力量办教育支出 <> 0，不等于0就不插入到CDS表

            ReDim arrWhere(arr.Length - 1)
            ' Only names containing "_JB" are rewritten. Index 0 (T_XX or T_DQ) keeps its "1 <> 1"
            ' query, so the second fetch returns it empty again.
            For intR = 0 To arrTableJBName.Length - 1

                If arrTableJBName(intR).ToUpper.IndexOf("_JB") > -1 Then
                    ' Reset to a single space so the SUM list can be built with &=; the later Trim
                    ' drops that space again.
                    arr(intR) = " "   '保证需要自己添加的SQL不影响
                    arrWhere(intR) = " WHERE 1 = 1 " '保证需要自己添加的SQL不影响
                    ' 获取全部字段
                    For nFlag = 0 To dsBase.Tables(intR).Columns.Count - 1

                        ' 循环所有字段，将字段累加到 SELECT 后面 这个SELECT后面的SQL包括一个求和字段的多个字段的求和 及 减法
                        sFieldName = dsBase.Tables(intR).Columns(nFlag).ColumnName.ToUpper

                        ' 如果不是要删除汇总的字段
                        If Not alNoSumField.Contains(sFieldName) Then
                            ' Each summed column keeps its own name through the alias, so the
                            ' aggregated table has the same column names as the base table.
                            arr(intR) &= "SUM(" & sFieldName & ") AS " & sFieldName & ","
                        End If
                    Next  '循环字段

                    ' 去掉最后的逗号
                    arr(intR) = arr(intR).Trim.Substring(0, arr(intR).Trim.Length - 1)

                    ' 获取对应的表，组合查询语句
                    arr(intR) &= " FROM " & arrTableJBName(intR) & " "

                    '给不同的表 组织不同的的WHERE语句WHERE语句 就是权限条件
                    If sDQDM.Trim <> "" AndAlso sDQDM.Trim <> "00" Then
                        ' A blank or "00" area code means no area filter. Otherwise it is a prefix
                        ' match, for example "37" becomes PDQDM LIKE '37%'.
                        arrWhere(intR) &= " AND PDQDM LIKE '" & sDQDM.Trim & "%' "
                    End If
                    ' The school code filter applies only to type 1 and is ignored for the other
                    ' types.
                    If sXXDM.Trim <> "" AndAlso pBaseType = BaseTabe.基表1 Then
                        arrWhere(intR) &= " AND PXXDM = '" & sXXDM.Trim & "' "
                    End If
                    If sLSGXDM.Trim <> "" Then
                        ' The test is IndexOf > 0, so a comma in first position does not select
                        ' the IN form. For example, ",1" has no "%" and becomes PLSGXDM = ',1'.
                        If sLSGXDM.IndexOf(",") > 0 Then ' 如果是字符串，且包含，用in
                            arrLSGXDM = sLSGXDM.Split(",")
                            ' 生成 in 所需的条件
                            sLSGXDMIN = ""
                            For iii = 0 To arrLSGXDM.Length - 1
                                If arrLSGXDM(iii).Trim <> "" Then
                                    ' Each code is right-padded to two characters, for example
                                    ' "1,21" becomes '1 ','21'.
                                    sLSGXDMIN &= ",'" & arrLSGXDM(iii).Trim.PadRight(2, " ") & "'"
                                End If
                            Next
                            ' Drops the leading comma that the loop puts before every entry.
                            If sLSGXDMIN.Trim <> "" AndAlso sLSGXDMIN.StartsWith(",") Then
                                sLSGXDMIN = sLSGXDMIN.Substring(1)
                            End If
                            arrWhere(intR) &= " AND PLSGXDM in(" & sLSGXDMIN & ") "

                        Else
                            If sLSGXDM.IndexOf("%") > -1 Then ' 不包含，包含% like
                                ' A LIKE pattern is used as typed, without padding, for example
                                ' "1%".
                                arrWhere(intR) &= " AND PLSGXDM like '" & sLSGXDM.Trim & "' "
                            Else '不包含 不包含% = 
                                ' A single code is padded the same way as the IN list, for example
                                ' "1" becomes '1 '.
                                arrWhere(intR) &= " AND PLSGXDM = '" & sLSGXDM.Trim.PadRight(2, " ") & "' "
                            End If

                        End If

                    End If
                    '按学校类别代码查询
                    If sXXLBDM.Trim <> "" Then
                        ' Uses the same IN, LIKE or equals choice as sLSGXDM, but pads to a width
                        ' of four.
                        If sXXLBDM.IndexOf(",") > 0 Then ' 如果是字符串，且包含，用in
                            arrXXLBDM = sXXLBDM.Split(",")
                            ' 生成 in 所需的条件
                            sXXLBDMIN = ""
                            For ii = 0 To arrXXLBDM.Length - 1
                                If arrXXLBDM(ii).Trim <> "" Then
                                    ' For example, "21,31" becomes '21  ','31  ' in the IN list.
                                    sXXLBDMIN &= ",'" & arrXXLBDM(ii).Trim.PadRight(4, " ") & "'"
                                End If
                            Next
                            If sXXLBDMIN.Trim <> "" AndAlso sXXLBDMIN.StartsWith(",") Then
                                sXXLBDMIN = sXXLBDMIN.Substring(1)
                            End If
                            arrWhere(intR) &= " AND PXXLBDM in(" & sXXLBDMIN & ") "

                        Else
                            If sXXLBDM.IndexOf("%") > -1 Then ' 不包含，包含% like
                                ' For example, "12%" becomes PXXLBDM like '12%', unpadded.
                                arrWhere(intR) &= " AND PXXLBDM like '" & sXXLBDM.Trim & "' "
                            Else '不包含 不包含% = 
                                arrWhere(intR) &= " AND PXXLBDM = '" & sXXLBDM.Trim.PadRight(4, " ") & "' "
                            End If
                        End If
                    End If

                    ' 含有PSJLX字段的表才加该条件
                    If dsBase.Tables(intR).Columns.Contains("PSJLX") = True Then
                        ' Only JB tables that have a PSJLX column are limited to rows whose PSJLX
                        ' starts with 1.
                        arrWhere(intR) &= " AND PSJLX like  '1%' "
                    End If
                End If
            Next

            sJyszc = ""
            sJysr = ""
            sB = ""
            Select Case pBaseType
                Case BaseTabe.基表1
                    ' For every type, table 1 has no GROUP BY, so it sums to a single row over the
                    ' filtered rows.
                    arr(1) = "SELECT " & arr(1) & arrWhere(1)

                    ' Tables 2 and 3 of type 1 are grouped by PFL, giving one summed row per PFL
                    ' value, in PFL order.
                    arr(2) = "SELECT PFL, " & arr(2) & arrWhere(2) & " GROUP BY PFL ORDER BY PFL"

                    arr(3) = "SELECT PFL, " & arr(3) & arrWhere(3) & " GROUP BY PFL ORDER BY PFL"
                    ' These name the two columns that the cds query subtracts and the table it
                    ' reads; they are used only for types 1 and 2.
                    sJysr = "PJYSR"
                    sJyszc = "PJYZC"
                    ' sB gets no prefix, like the other table names in this method.
                    sB = "T_JB1_2_" & sYear

                ' For types 2 and 3, table 2 is a single total row and only table 3 is grouped by
                ' PFL.
                Case BaseTabe.基表2, BaseTabe.基表3
                    arr(1) = "SELECT " & arr(1) & arrWhere(1)
                    arr(2) = "SELECT " & arr(2) & arrWhere(2)
                    arr(3) = "SELECT PFL, " & arr(3) & arrWhere(3) & " GROUP BY PFL ORDER BY PFL"
                    sJysr = "PJYSR"
                    sJyszc = "PFJYZC"
                    sB = "T_JB2_2_" & sYear
                ' Types 4 and 5 have a single JB table, at index 1.
                Case BaseTabe.基表4, BaseTabe.基表5
                    arr(1) = "SELECT " & arr(1) & arrWhere(1)
            End Select

            Select Case pBaseType
                Case BaseTabe.基表1, BaseTabe.基表2 '如果是第一个JB表，给数据集添加一个空的DataTable缓存 求取的本年预算收入调整数,
                    ' Both arrays grow by one slot together so the extra query and its name "cds"
                    ' stay at the same index.
                    Array.Resize(arrTableJBName, arrTableJBName.Length + 1)
                    Array.Resize(arr, arr.Length + 1)
                    arrTableJBName(arrTableJBName.Length - 1) = "cds"
                    Dim sCDS As String = ""
                    ' 支出 - 收入
                    If OleDataAcc.dbType = DBConnInfo.enumConnType.MySQL Then
                        ' Sums sJyszc minus sJysr per row, treating null as 0, with the null
                        ' function chosen by provider. For example, rows (10, 4) and (null, 3)
                        ' give 6 + (-3) = 3.
                        sCDS &= "select sum(IFNULL(" & sJyszc & ",0) - IFNULL(" & sJysr & ",0)) from " & sB
                    ElseIf OleDataAcc.dbType = DBConnInfo.enumConnType.Acess Then
                        sCDS &= "select sum(iif(" & sJyszc & " is null,0," & sJyszc & ") - iif(" & sJysr & " is null,0," & sJysr & ")) from " & sB
                    Else
                        sCDS &= "select sum(ISNULL(" & sJyszc & ",0) - ISNULL(" & sJysr & ",0)) from " & sB
                    End If

                    ' Reuses the filter built for index 2, so the cds value covers the same area,
                    ' category and PSJLX rows as table 2, plus PJYSR_ZC = 0.
                    sCDS &= arrWhere(2) & " and PJYSR_ZC = 0"
                    ' 预算收入临时调整数等于  指材中市县的数  把现在职中都求和的分出来

                    If pBaseType = BaseTabe.基表1 Then
                        ' For type 1, the cds value is further limited to rows with PFL = '1'.
                        sCDS &= " and PFL = '1' "
                    End If
                    arr(arr.Length - 1) = sCDS

            End Select

            ' Second fetch. It replaces the schema-only dsBase with the aggregated results, plus
            ' the cds table for types 1 and 2.
            dsBase = .GetDataSet(arr, arrTableJBName)

            '取出最后一个表CDS的值，并从数据集中删除该表
            Select Case pBaseType
                Case BaseTabe.基表1, BaseTabe.基表2
                    If Not IsNothing(dsBase) Then
                        ' The cds query was appended last, so its result is the last table. A
                        ' value is copied only when there is a row and its first cell is not
                        ' DBNull.
                        Dim dtCDS As DataTable = dsBase.Tables(dsBase.Tables.Count - 1)
                        If dtCDS.Rows.Count > 0 AndAlso Not IsDBNull(dtCDS.Rows(0)(0)) Then
                            objCDS = dtCDS.Rows(0)(0)
                        End If
                        ' The cds table is removed so the caller receives only the base tables, in
                        ' the same order as arrTableJBName.
                        dsBase.Tables.Remove(dtCDS)
                    End If
            End Select

            ' The error check comes after the cds step. On failure the caller gets Nothing, though
            ' objCDS may already have been set.
            If .ErroMessage.Trim <> "" Then
                clsLog.WriteLog(OleDA)
                OleDA.Dispose()
                Return Nothing
            End If
        End With
        ' Reached only on success; each earlier return disposes the accessor before leaving.
        OleDA.Dispose()
        OleDA = Nothing

        Return dsBase
    End Function

#End Region

#End Region

End Class
End Namespace

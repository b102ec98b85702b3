Imports DataAcc
Imports FarPoint.Win.Spread
Namespace CommonLib
Partial Public Class clsLogic

#Region "数据校验"
    ''' <summary>
    ''' Writes the pending edits in a DataSet back to the year-suffixed base tables chosen by
    ''' pBaseType. It builds two parallel arrays, one of table names and one of select statements,
    ''' and passes them with only the changed rows to OleDataAcc.UpDateDataSet. Success is judged by
    ''' the accessor's error message being blank. An unrecognised base type, or a failed update, is
    ''' logged and returns False.
    ''' </summary>
    Private Function SaveBaseDataSet2010(ByVal ds As DataSet, ByVal pBaseType As BaseTabe _
                                        , ByVal sYear As String, ByVal sAreaOID As String _
                                        , Optional ByVal sSchoolOID As String = "" _
                                        , Optional ByVal bPassed As Boolean = False) As Boolean

        ' A new accessor is created on each call from the class's connection string m_sConn, so
        ' nothing is shared between saves.
        Dim da As OleDataAcc = New OleDataAcc(Me.m_sConn)

        ' Doubling apostrophes keeps each OID inside the quoted literal of the WHERE clauses built
        ' below. For example, O'1 becomes O''1. Both OIDs are escaped because different cases
        ' filter on different ones.
        sSchoolOID = Replace(sSchoolOID, "'", "''")
        sAreaOID = Replace(sAreaOID, "'", "''")

        ' Only one branch of the Select fills its per-type array. Afterwards sJBs and sTables
        ' point at sSQL and that name array, so statement i always pairs with table name i.
        Dim sJBs() As String
        Dim sJB1s() As String
        Dim sJB2s() As String
        Dim sJB3s() As String
        Dim sJB4s() As String
        Dim sJB5s() As String
        Dim sJBBC1s() As String
        Dim sJBBC2s() As String

        Dim sTables() As String
        Dim sSQL() As String

        ' 基表1 to 基表3 and both 基补 cases filter by school OID. 基表4 and 基表5 filter by area OID
        ' instead, so for those two the optional sSchoolOID is not used.
        Select Case pBaseType
            Case BaseTabe.基表1
                ' The shared T_XX_ table comes first, followed by the four numbered tables. For
                ' example, sYear "2010" gives T_XX_2010, T_JB1_1_2010 … T_JB1_4_2010. The five
                ' statements follow in the same order.
                sJB1s = New String() {"T_XX_" & sYear, "T_JB1_1_" & sYear, "T_JB1_2_" & sYear, "T_JB1_3_" & sYear, "T_JB1_4_" & sYear}
                sSQL = New String() {"select * from " & sJB1s(0) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB1s(1) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB1s(2) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB1s(3) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB1s(4) & " where POID = '" & sSchoolOID & "'"}
                ' sJBs holds the select statements, not table names. It is passed as the second
                ' argument to UpDateDataSet, with sTables as the third.
                sJBs = sSQL
                sTables = sJB1s
            Case BaseTabe.基表2
                sJB2s = New String() {"T_XX_" & sYear, "T_JB2_1_" & sYear, "T_JB2_2_" & sYear, "T_JB2_3_" & sYear, "T_JB2_4_" & sYear}
                sSQL = New String() {"select * from " & sJB2s(0) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB2s(1) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB2s(2) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB2s(3) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB2s(4) & " where POID = '" & sSchoolOID & "'"}
                sJBs = sSQL
                sTables = sJB2s
            Case BaseTabe.基表3
                sJB3s = New String() {"T_XX_" & sYear, "T_JB3_1_" & sYear, "T_JB3_2_" & sYear, "T_JB3_3_" & sYear, "T_JB3_4_" & sYear}
                sSQL = New String() {"select * from " & sJB3s(0) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB3s(1) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB3s(2) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB3s(3) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB3s(4) & " where POID = '" & sSchoolOID & "'"}
                sJBs = sSQL
                sTables = sJB3s
            Case BaseTabe.基表4
                ' The single-table case gives one statement and one name, filtered by the area
                ' OID.
                sJB4s = New String() {"T_JB4_" & sYear}
                sSQL = New String() {"select * from " & sJB4s(0) & " where POID = '" & sAreaOID & "'"}
                sJBs = sSQL
                sTables = sJB4s
            Case BaseTabe.基表5
                sJB5s = New String() {"T_JB5_" & sYear}
                sSQL = New String() {"select * from " & sJB5s(0) & " where POID = '" & sAreaOID & "'"}
                sJBs = sSQL
                sTables = sJB5s
            Case BaseTabe.基补1表
                ' The supplement case uses two tables: the shared T_XX_ table, then the supplement
                ' table itself.
                sJBBC1s = New String() {"T_XX_" & sYear, "T_JBBC1_" & sYear}
                sSQL = New String() {"select * from " & sJBBC1s(0) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJBBC1s(1) & " where POID = '" & sSchoolOID & "'"}
                sJBs = sSQL
                sTables = sJBBC1s

            Case BaseTabe.基补2表
                sJBBC2s = New String() {"T_XX_" & sYear, "T_JBBC2_" & sYear}
                sSQL = New String() {"select * from " & sJBBC2s(0) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJBBC2s(1) & " where POID = '" & sSchoolOID & "'"}
                sJBs = sSQL
                sTables = sJBBC2s
            ' Any other enum value is logged and returns False before the database is touched.
            Case Else
                clsLog.WriteLog("错误的参数，基表类型不正确。")
                Return False
        End Select

        ' GetChanges passes only added, modified or deleted rows. When the DataSet has no pending
        ' changes, GetChanges returns Nothing instead of an empty set.
        da.UpDateDataSet(ds.GetChanges, sJBs, sTables)
        ' Failure is detected through the accessor's ErroMessage property, not an exception. A
        ' message that is empty or only whitespace counts as success.
        If da.ErroMessage.Trim = "" Then
            Return True
        Else
            ' The accessor object itself is handed to the log writer, which reports the failure.
            clsLog.WriteLog(da)
            Return False
        End If
    End Function
    ''' <summary>
    ''' Saves DataSet edits for the 2011 variant using the same steps as SaveBaseDataSet2010. It
    ''' selects table and statement arrays by base type, updates only the changed rows, and reports
    ''' success through the accessor's error message. Its table sets and filters match the 2010
    ''' method case for case. The two are separate code, so editing one leaves the other unchanged.
    ''' </summary>
    Private Function SaveBaseDataSet2011(ByVal ds As DataSet, ByVal pBaseType As BaseTabe _
                                            , ByVal sYear As String, ByVal sAreaOID As String _
                                            , Optional ByVal sSchoolOID As String = "" _
                                         , Optional ByVal bPassed As Boolean = False) As Boolean

        Dim da As OleDataAcc = New OleDataAcc(Me.m_sConn)

        ' Apostrophes are doubled so the OIDs stay inside their quoted literals. sYear is
        ' concatenated into table names as given.
        sSchoolOID = Replace(sSchoolOID, "'", "''")
        sAreaOID = Replace(sAreaOID, "'", "''")

        Dim sJBs() As String
        Dim sJB1s() As String
        Dim sJB2s() As String
        Dim sJB3s() As String
        Dim sJB4s() As String
        Dim sJB5s() As String
        Dim sJBBC1s() As String
        Dim sJBBC2s() As String

        Dim sTables() As String
        Dim sSQL() As String

        ' The school-versus-area filter split is the same as in the 2010 method. For example,
        ' sYear "2011" with 基表2 produces T_XX_2011 and T_JB2_1_2011 through T_JB2_4_2011.
        Select Case pBaseType
            Case BaseTabe.基表1
                sJB1s = New String() {"T_XX_" & sYear, "T_JB1_1_" & sYear, "T_JB1_2_" & sYear, "T_JB1_3_" & sYear, "T_JB1_4_" & sYear}
                sSQL = New String() {"select * from " & sJB1s(0) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB1s(1) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB1s(2) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB1s(3) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB1s(4) & " where POID = '" & sSchoolOID & "'"}
                sJBs = sSQL
                sTables = sJB1s
            Case BaseTabe.基表2
                sJB2s = New String() {"T_XX_" & sYear, "T_JB2_1_" & sYear, "T_JB2_2_" & sYear, "T_JB2_3_" & sYear, "T_JB2_4_" & sYear}
                sSQL = New String() {"select * from " & sJB2s(0) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB2s(1) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB2s(2) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB2s(3) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB2s(4) & " where POID = '" & sSchoolOID & "'"}
                sJBs = sSQL
                sTables = sJB2s
            Case BaseTabe.基表3
                sJB3s = New String() {"T_XX_" & sYear, "T_JB3_1_" & sYear, "T_JB3_2_" & sYear, "T_JB3_3_" & sYear, "T_JB3_4_" & sYear}
                sSQL = New String() {"select * from " & sJB3s(0) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB3s(1) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB3s(2) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB3s(3) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJB3s(4) & " where POID = '" & sSchoolOID & "'"}
                sJBs = sSQL
                sTables = sJB3s
            Case BaseTabe.基表4
                ' Only one table, filtered by area OID.
                sJB4s = New String() {"T_JB4_" & sYear}
                sSQL = New String() {"select * from " & sJB4s(0) & " where POID = '" & sAreaOID & "'"}
                sJBs = sSQL
                sTables = sJB4s
            Case BaseTabe.基表5
                sJB5s = New String() {"T_JB5_" & sYear}
                sSQL = New String() {"select * from " & sJB5s(0) & " where POID = '" & sAreaOID & "'"}
                sJBs = sSQL
                sTables = sJB5s
            Case BaseTabe.基补1表
                ' The shared T_XX_ table precedes the T_JBBC1_ table, and the statement order
                ' matches.
                sJBBC1s = New String() {"T_XX_" & sYear, "T_JBBC1_" & sYear}
                sSQL = New String() {"select * from " & sJBBC1s(0) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJBBC1s(1) & " where POID = '" & sSchoolOID & "'"}
                sJBs = sSQL
                sTables = sJBBC1s

            Case BaseTabe.基补2表
                sJBBC2s = New String() {"T_XX_" & sYear, "T_JBBC2_" & sYear}
                sSQL = New String() {"select * from " & sJBBC2s(0) & " where POID = '" & sSchoolOID & "'", _
                                     "select * from " & sJBBC2s(1) & " where POID = '" & sSchoolOID & "'"}
                sJBs = sSQL
                sTables = sJBBC2s
            ' An unknown base type is logged and returns False without creating any update.
            Case Else
                clsLog.WriteLog("错误的参数，基表类型不正确。")
                Return False
        End Select

        ' Only the changed rows are sent. The statement array and the table-name array are passed
        ' together, index-aligned.
        da.UpDateDataSet(ds.GetChanges, sJBs, sTables)
        ' A blank error message after trimming means the update succeeded.
        If da.ErroMessage.Trim = "" Then
            Return True
        Else
            clsLog.WriteLog(da)
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns True for every grid and base type, without reading any cell of fpGrid.
    ''' </summary>
    Public Function VerifyBaseTable(ByVal fpGrid As FpSpread, ByVal pBaseType As BaseTabe) As Boolean
        Return True
    End Function

#End Region

End Class
End Namespace

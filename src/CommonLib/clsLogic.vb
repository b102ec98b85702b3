Imports DataAcc
Imports FarPoint.Win.Spread

Namespace CommonLib
Partial Public Class clsLogic

    ''' <summary>
    ''' OLE DB connection string given to the constructor; every base-data builder below opens its
    ''' own OleDataAcc with it, and each return path in those builders disposes that object.
    ''' </summary>
    Private m_sConn As String = ""

    ''' <summary>
    ''' The string is stored as given and is not checked or opened here, so a bad connection string
    ''' shows up only when a builder first queries.
    ''' </summary>
    Public Sub New(ByVal sOleDBConn As String)
        m_sConn = sOleDBConn
    End Sub

    ''' <summary>
    ''' Copies values from a DataRow into the listed sheet cells. Each cell's Note text is used as
    ''' the name of the DataRow column to read. SetData does the same walk in the other direction,
    ''' so the two stay symmetric only while both use the same Note-to-column mapping.
    ''' </summary>
    Public Sub BindData(ByVal fpSheet As SheetView, ByVal cellInfos As SheetEditableCellInfo, ByVal dr As DataRow)
        ' A Nothing cell list makes the call a silent no-op. A Nothing sheet or row also exits
        ' quietly before any cell is touched, so callers get no error signal either way.
        If Not IsNothing(cellInfos) Then
            If IsNothing(fpSheet) Then Exit Sub
            If IsNothing(dr) Then Exit Sub

            Dim i As Integer
            Dim cell As Cell
            With fpSheet
                Dim sColName As String = ""

                ' Walks each editable position by its row and col pair. An empty Cells array skips
                ' the loop and leaves the sheet unchanged.
                For i = 0 To cellInfos.Cells.Length - 1
                    cell = .Cells(cellInfos.Cells(i).row, cellInfos.Cells(i).col)
                    ' A cell with no Note maps to the empty column name. That normally matches no
                    ' column, so the cell is left untouched.
                    sColName = IIf(IsNothing(cell.Note), "", cell.Note)
                    ' Cells whose Note names no column of this row's table are skipped rather than
                    ' raising. For example, a Note of "ABC" is copied only when dr.Table has a
                    ' column "ABC". Any DBNull in that column is assigned to the cell as it
                    ' stands.
                    If dr.Table.Columns.Contains(sColName) Then
                        cell.Value = dr(sColName)
                    End If
                    cell = Nothing
                Next

            End With
        End If
    End Sub

    ''' <summary>
    ''' Writes the sheet back into the DataRow, the reverse of BindData. It uses the same
    ''' Note-as-column-name lookup and the same silent exits for a Nothing sheet, row or cell list.
    ''' </summary>
    Public Sub SetData(ByVal fpSheet As SheetView, ByVal cellInfos As SheetEditableCellInfo, ByVal dr As DataRow)
        If Not IsNothing(cellInfos) Then
            If IsNothing(fpSheet) Then Exit Sub
            If IsNothing(dr) Then Exit Sub

            Dim i As Integer
            Dim cell As Cell
            With fpSheet
                Dim sColName As String = ""

                ' Only the positions in cellInfos are written back. Sheet cells not listed there
                ' never reach the row, even if they carry a matching Note.
                For i = 0 To cellInfos.Cells.Length - 1
                    cell = .Cells(cellInfos.Cells(i).row, cellInfos.Cells(i).col)
                    ' Cells with no Note resolve to the empty name and are normally skipped by the
                    ' Contains test below.
                    sColName = IIf(IsNothing(cell.Note), "", cell.Note)
                    If dr.Table.Columns.Contains(sColName) Then
                        ' An empty cell is stored as DBNull rather than Nothing, which is the null
                        ' form a DataRow column accepts. A cell holding an empty string is not
                        ' Nothing, so it is written as that string, not as DBNull.
                        If IsNothing(cell.Value) Then
                            dr(sColName) = System.DBNull.Value
                        Else
                            dr(sColName) = cell.Value
                        End If
                    End If
                    cell = Nothing
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Convenience overload: the school OID defaults to the empty string, and the table prefix is
    ''' always empty. With an empty school OID, the school-filtered queries match only rows whose
    ''' POID is the empty string.
    ''' </summary>
    Public Function GetBaseDataSet(ByVal pBaseType As BaseTabe, ByVal sYear As String, ByVal sAreaOID As String, Optional ByVal sSchoolOID As String = "") As System.Data.DataSet
        Return GetBaseDataSet(pBaseType, sYear, sAreaOID, sSchoolOID, "")
    End Function

    ''' <summary>
    ''' Picks the year-specific builder by exact string match on sYear. The year is also passed on,
    ''' because every builder appends it to the table names it queries.
    ''' </summary>
    Public Function GetBaseDataSet(ByVal pBaseType As BaseTabe, ByVal sYear As String, ByVal sAreaOID As String, ByVal sSchoolOID As String, ByVal sTabPre As String) As System.Data.DataSet
        ' The match is on the literal text. " 2010" or "10" does not match "2010" and falls to the
        ' default branch.
        Select Case sYear
            Case "2011"
                Return GetBaseDataSet2011(pBaseType, sYear, sAreaOID, sSchoolOID, sTabPre)
            Case "2010"
                Return GetBaseDataSet2010(pBaseType, sYear, sAreaOID, sSchoolOID, sTabPre)
            Case "2009"
                Return GetBaseDataSet2009(pBaseType, sYear, sAreaOID, sSchoolOID, sTabPre)
            Case "2008"
                Return GetBaseDataSet2008(pBaseType, sYear, sAreaOID, sSchoolOID, sTabPre)
            ' Any year not listed, such as "2012" or the empty string, is routed to the 2011
            ' builder. The given year is still passed on, so the 2011 layout is used with table
            ' names ending in that year, e.g. "_2012".
            Case Else
                Return GetBaseDataSet2011(pBaseType, sYear, sAreaOID, sSchoolOID, sTabPre)
        End Select
    End Function

    ''' <summary>
    ''' Builds the 2008 layout. Each base-table type maps to a fixed list of table names and one
    ''' SELECT per table, and the whole set is fetched through a single OleDataAcc. The result is
    ''' Nothing for an unknown type or when the access object reports an error.
    ''' </summary>
    Private Function GetBaseDataSet2008(ByVal pBaseType As BaseTabe, ByVal sYear As String, ByVal sAreaOID As String, ByVal sSchoolOID As String, ByVal sTabPre As String) As System.Data.DataSet
        ' Single quotes in both OIDs are doubled because the values are concatenated inside quoted
        ' SQL literals below. A value such as O'1 becomes O''1 in the query text.
        sAreaOID = Replace(sAreaOID, "'", "''")
        sSchoolOID = Replace(sSchoolOID, "'", "''")

        ' A fresh access object is created per call from the stored connection string. It is
        ' disposed on every return path shown, so no connection state is shared between calls.
        Dim dtAccess As New OleDataAcc(m_sConn)
        Dim ds As System.Data.DataSet = Nothing
        With dtAccess
            ' Only 基表1 to 基表5 are handled in 2008. Any other value, including the 基补 types, ends
            ' in Case Else and returns Nothing.
            Select Case pBaseType
                ' 基表1 reads the school table T_XX plus three detail tables. Each name is prefix +
                ' base + year, so an empty prefix and year "2008" give T_XX_2008, T_JB1_1_2008,
                ' T_JB1_2_2008 and T_JB1_3_2008.
                Case BaseTabe.基表1
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_XX_" & sYear, _
                                                  sTabPre & "T_JB1_1_" & sYear, _
                                                  sTabPre & "T_JB1_2_" & sYear, _
                                                  sTabPre & "T_JB1_3_" & sYear}

                    ' The query array is declared with upper bound 3, giving four entries that
                    ' pair by index with the four table names. GetDataSet receives both arrays, so
                    ' they must stay the same length and in the same order.
                    Dim sSqls(3) As String
                    ' The school table query is filtered on POID by the school OID and has no
                    ' ORDER BY, so its row order is whatever the database returns.
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sSchoolOID & "'"
                    ' The detail tables are sorted by PSJLX, and the later ones by PSJLX then PFL,
                    ' so rows reach the sheet in a stable order.
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(2) = "select * from " & ssourceTables(2) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"
                    sSqls(3) = "select * from " & ssourceTables(3) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"

                    ' The query and name arrays go in together. Its outcome is judged only by
                    ' ErroMessage afterwards, not by whether ds is Nothing.
                    ds = .GetDataSet(sSqls, ssourceTables)
                ' 基表2 uses the same four-table shape as 基表1, but its second detail table is sorted
                ' by PSJLX alone rather than PSJLX and PFL.
                Case BaseTabe.基表2
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_XX_" & sYear, _
                                                  sTabPre & "T_JB2_1_" & sYear, _
                                                  sTabPre & "T_JB2_2_" & sYear, _
                                                  sTabPre & "T_JB2_3_" & sYear}

                    Dim sSqls(3) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sSchoolOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(2) = "select * from " & ssourceTables(2) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(3) = "select * from " & ssourceTables(3) & " where POID = '" & sSchoolOID & "' order by PSJLX, PFL"

                    ds = .GetDataSet(sSqls, ssourceTables)
                Case BaseTabe.基表3
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_XX_" & sYear, _
                                                  sTabPre & "T_JB3_1_" & sYear, _
                                                  sTabPre & "T_JB3_2_" & sYear, _
                                                  sTabPre & "T_JB3_3_" & sYear}

                    Dim sSqls(3) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sSchoolOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(2) = "select * from " & ssourceTables(2) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(3) = "select * from " & ssourceTables(3) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"

                    ds = .GetDataSet(sSqls, ssourceTables)
                ' 基表4 and 基表5 are area-level. They read the area table T_DQ and one detail table,
                ' and both queries filter POID by the area OID instead of the school OID.
                Case BaseTabe.基表4
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_DQ_" & sYear, _
                                                  sTabPre & "T_JB4_" & sYear}

                    Dim sSqls(1) As String
                    ' Here the area OID, not the school OID, fills POID. For these types, an empty
                    ' area OID matches only rows whose POID is the empty string.
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sAreaOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sAreaOID & "' order by PSJLX"

                    ds = .GetDataSet(sSqls, ssourceTables)
                Case BaseTabe.基表5
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_DQ_" & sYear, _
                                                  sTabPre & "T_JB5_" & sYear}

                    Dim sSqls(1) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sAreaOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sAreaOID & "' order by PSJLX"

                    ds = .GetDataSet(sSqls, ssourceTables)
                ' An unrecognised type is logged, the access object is disposed, and Nothing is
                ' returned before any query runs.
                Case Else
                    clsLog.WriteLog("错误的参数，基表类型不正确。")
                    dtAccess.Dispose()
                    Return Nothing
            End Select

            ' Any non-blank error text from the access object discards the dataset. The whole
            ' access object is handed to the logger, and Nothing is returned, so callers must
            ' check for Nothing rather than partial data.
            If (dtAccess.ErroMessage.Trim() <> "") Then
                clsLog.WriteLog(dtAccess)
                dtAccess.Dispose()
                Return Nothing
            End If

        End With
        ' Normal exit: the access object is disposed, and the dataset fetched through it is still
        ' returned.
        dtAccess.Dispose()
        dtAccess = Nothing

        Return ds
    End Function


    ''' <summary>
    ''' The 2009 layout matches 2008 except that 基表1 to 基表3 each gain a fourth detail table, suffix
    ''' _4. The query array grows to five entries to match.
    ''' </summary>
    Private Function GetBaseDataSet2009(ByVal pBaseType As BaseTabe, ByVal sYear As String, ByVal sAreaOID As String, ByVal sSchoolOID As String, ByVal sTabPre As String) As System.Data.DataSet
        sAreaOID = Replace(sAreaOID, "'", "''")
        sSchoolOID = Replace(sSchoolOID, "'", "''")

        Dim dtAccess As New OleDataAcc(m_sConn)
        Dim ds As System.Data.DataSet = Nothing
        With dtAccess
            Select Case pBaseType
                ' For 基表1, tables _2, _3 and _4 are all ordered by PSJLX then PFL. Index 0 is
                ' still the unordered school table.
                Case BaseTabe.基表1
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_XX_" & sYear, _
                                                  sTabPre & "T_JB1_1_" & sYear, _
                                                  sTabPre & "T_JB1_2_" & sYear, _
                                                  sTabPre & "T_JB1_3_" & sYear, _
                                                  sTabPre & "T_JB1_4_" & sYear}

                    ' The upper bound of 4 gives five queries, aligned by index with the five
                    ' table names above.
                    Dim sSqls(4) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sSchoolOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(2) = "select * from " & ssourceTables(2) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"
                    sSqls(3) = "select * from " & ssourceTables(3) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"
                    sSqls(4) = "select * from " & ssourceTables(4) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"

                    ds = .GetDataSet(sSqls, ssourceTables)
                Case BaseTabe.基表2
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_XX_" & sYear, _
                                                  sTabPre & "T_JB2_1_" & sYear, _
                                                  sTabPre & "T_JB2_2_" & sYear, _
                                                  sTabPre & "T_JB2_3_" & sYear, _
                                                  sTabPre & "T_JB2_4_" & sYear}

                    Dim sSqls(4) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sSchoolOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(2) = "select * from " & ssourceTables(2) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(3) = "select * from " & ssourceTables(3) & " where POID = '" & sSchoolOID & "' order by PSJLX, PFL"
                    sSqls(4) = "select * from " & ssourceTables(4) & " where POID = '" & sSchoolOID & "' order by PSJLX, PFL"

                    ds = .GetDataSet(sSqls, ssourceTables)
                Case BaseTabe.基表3
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_XX_" & sYear, _
                                                  sTabPre & "T_JB3_1_" & sYear, _
                                                  sTabPre & "T_JB3_2_" & sYear, _
                                                  sTabPre & "T_JB3_3_" & sYear, _
                                                  sTabPre & "T_JB3_4_" & sYear}

                    Dim sSqls(4) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sSchoolOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(2) = "select * from " & ssourceTables(2) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(3) = "select * from " & ssourceTables(3) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"
                    sSqls(4) = "select * from " & ssourceTables(4) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"

                    ds = .GetDataSet(sSqls, ssourceTables)
                ' The area-level types are unchanged from 2008: T_DQ plus a single detail table,
                ' filtered by the area OID.
                Case BaseTabe.基表4
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_DQ_" & sYear, _
                                                  sTabPre & "T_JB4_" & sYear}

                    Dim sSqls(1) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sAreaOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sAreaOID & "' order by PSJLX"

                    ds = .GetDataSet(sSqls, ssourceTables)
                Case BaseTabe.基表5
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_DQ_" & sYear, _
                                                  sTabPre & "T_JB5_" & sYear}

                    Dim sSqls(1) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sAreaOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sAreaOID & "' order by PSJLX"

                    ds = .GetDataSet(sSqls, ssourceTables)
                ' As in 2008, the 基补 types are not handled for 2009 and return Nothing after
                ' logging.
                Case Else
                    clsLog.WriteLog("错误的参数，基表类型不正确。")
                    dtAccess.Dispose()
                    Return Nothing
            End Select

            ' The error check and cleanup are the same as in 2008, so any reported error yields
            ' Nothing for the whole set.
            If (dtAccess.ErroMessage.Trim() <> "") Then
                clsLog.WriteLog(dtAccess)
                dtAccess.Dispose()
                Return Nothing
            End If

        End With
        dtAccess.Dispose()
        dtAccess = Nothing

        Return ds
    End Function

    ''' <summary>
    ''' The 2010 layout repeats the 2009 tables for 基表1 to 基表5 and adds the two 基补 types. It is the
    ''' only builder shown that accepts them.
    ''' </summary>
    Private Function GetBaseDataSet2010(ByVal pBaseType As BaseTabe, ByVal sYear As String, ByVal sAreaOID As String, ByVal sSchoolOID As String, ByVal sTabPre As String) As System.Data.DataSet
        sAreaOID = Replace(sAreaOID, "'", "''")
        sSchoolOID = Replace(sSchoolOID, "'", "''")

        Dim dtAccess As New OleDataAcc(m_sConn)
        Dim ds As System.Data.DataSet = Nothing
        With dtAccess
            Select Case pBaseType
                ' Same five school-level tables as 2009, with the same sort keys per index.
                Case BaseTabe.基表1
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_XX_" & sYear, _
                                                  sTabPre & "T_JB1_1_" & sYear, _
                                                  sTabPre & "T_JB1_2_" & sYear, _
                                                  sTabPre & "T_JB1_3_" & sYear, _
                                                  sTabPre & "T_JB1_4_" & sYear}

                    Dim sSqls(4) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sSchoolOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(2) = "select * from " & ssourceTables(2) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"
                    sSqls(3) = "select * from " & ssourceTables(3) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"
                    sSqls(4) = "select * from " & ssourceTables(4) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"

                    ds = .GetDataSet(sSqls, ssourceTables)
                Case BaseTabe.基表2
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_XX_" & sYear, _
                                                  sTabPre & "T_JB2_1_" & sYear, _
                                                  sTabPre & "T_JB2_2_" & sYear, _
                                                  sTabPre & "T_JB2_3_" & sYear, _
                                                  sTabPre & "T_JB2_4_" & sYear}

                    Dim sSqls(4) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sSchoolOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(2) = "select * from " & ssourceTables(2) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(3) = "select * from " & ssourceTables(3) & " where POID = '" & sSchoolOID & "' order by PSJLX, PFL"
                    sSqls(4) = "select * from " & ssourceTables(4) & " where POID = '" & sSchoolOID & "' order by PSJLX, PFL"

                    ds = .GetDataSet(sSqls, ssourceTables)
                Case BaseTabe.基表3
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_XX_" & sYear, _
                                                  sTabPre & "T_JB3_1_" & sYear, _
                                                  sTabPre & "T_JB3_2_" & sYear, _
                                                  sTabPre & "T_JB3_3_" & sYear, _
                                                  sTabPre & "T_JB3_4_" & sYear}

                    Dim sSqls(4) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sSchoolOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(2) = "select * from " & ssourceTables(2) & " where POID = '" & sSchoolOID & "' order by PSJLX"
                    sSqls(3) = "select * from " & ssourceTables(3) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"
                    sSqls(4) = "select * from " & ssourceTables(4) & " where POID = '" & sSchoolOID & "' order by PSJLX,PFL"

                    ds = .GetDataSet(sSqls, ssourceTables)
                Case BaseTabe.基表4
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_DQ_" & sYear, _
                                                  sTabPre & "T_JB4_" & sYear}

                    Dim sSqls(1) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sAreaOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sAreaOID & "' order by PSJLX"

                    ds = .GetDataSet(sSqls, ssourceTables)
                Case BaseTabe.基表5
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_DQ_" & sYear, _
                                                  sTabPre & "T_JB5_" & sYear}

                    Dim sSqls(1) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sAreaOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sAreaOID & "' order by PSJLX"

                    ds = .GetDataSet(sSqls, ssourceTables)
                ' 基补1表 pairs the school table with the single T_JBBC1 table. Both queries are
                ' filtered by the school OID, and the detail table is ordered by PSJLX.
                Case BaseTabe.基补1表
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_XX_" & sYear, _
                                                  sTabPre & "T_JBBC1_" & sYear}

                    Dim sSqls(1) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sSchoolOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"

                    ds = .GetDataSet(sSqls, ssourceTables)
                ' 基补2表 mirrors 基补1表, using T_JBBC2 in place of T_JBBC1.
                Case BaseTabe.基补2表
                    Dim ssourceTables() As String
                    ssourceTables = New String() {sTabPre & "T_XX_" & sYear, _
                                                  sTabPre & "T_JBBC2_" & sYear}

                    Dim sSqls(1) As String
                    sSqls(0) = "select * from " & ssourceTables(0) & " where POID = '" & sSchoolOID & "'"
                    sSqls(1) = "select * from " & ssourceTables(1) & " where POID = '" & sSchoolOID & "' order by PSJLX"

                    ds = .GetDataSet(sSqls, ssourceTables)
                ' Only types outside 基表1 to 基表5 and the two 基补 types reach this branch for 2010.
                Case Else
                    clsLog.WriteLog("错误的参数，基表类型不正确。")
                    dtAccess.Dispose()
                    Return Nothing
            End Select

            ' Error text from any of the queries discards the whole dataset, the same as in the
            ' other years.
            If (dtAccess.ErroMessage.Trim() <> "") Then
                clsLog.WriteLog(dtAccess)
                dtAccess.Dispose()
                Return Nothing
            End If

        End With
        dtAccess.Dispose()
        dtAccess = Nothing

        ' The returned dataset holds one table per entry of ssourceTables, fetched in that array's
        ' order.
        Return ds
    End Function


End Class
End Namespace

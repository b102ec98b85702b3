' Pops up a paged pick-list of dictionary entries (input code, name, code) at a given screen point
' and reports the user's choice through the DictItemSelected event. Entries come from one of four
' sources: a shared per-index cache of code configurations (filled by LoadDicts or on demand by
' GetDict), a clinic or drug-stock service call, or a list the caller supplies. Each ShowDict
' variant copies the entries into m_dtblDict and into a working copy, m_dtblFiltedDict. FiltDict
' rebuilds the working copy from typed input, and ShowFirstPage, PageUp and PageDown render eight
' of its rows at a time, so the current page plus the list index locates a row. GetDictItem reads
' that row back for the Enter key, the OK button and double-clicks. Filtering and paging have
' nothing to show until a Show call has filled the tables.
Imports EMRS.DataModel
Imports IHDWSAccess


Namespace CommonLib
Public Class ComboDictionaryForm

#Region "窗体私有变量"
    ''' <summary>
    ''' Holds the item GetDictItem last built; each call replaces it with a new instance.
    ''' </summary>
    Private m_stFoundDictInfo As IHDItemInfo      '找到的字典信息
    ''' <summary>
    ''' Set to 6060 at construction and on cancel, 6062 when a Show call cannot load entries, and 0
    ''' when an item is picked. This class writes it but never reads it.
    ''' </summary>
    Private m_nReturnCode As Integer
    ''' <summary>
    ''' Full, unfiltered entry list with the string columns added in the constructor. FiltDict
    ''' always filters from this table, never from the filtered one.
    ''' </summary>
    Private m_dtblDict As New DataTable   '字典表的备份
    ''' <summary>
    ''' Rows that are paged and shown. Copy or Clone replaces the whole table, so it keeps the same
    ''' columns as m_dtblDict. A row's index is page * 8 + list index.
    ''' </summary>
    Private m_dtblFiltedDict As New DataTable  '过滤后，用于显示的表
    ''' <summary>
    ''' Zero-based page into m_dtblFiltedDict. Each page holds eight rows.
    ''' </summary>
    Private m_nCurrentPage As Integer     '当前页码
    ''' <summary>
    ''' Shared by every instance, so a code index fetched once is reused by all forms. The
    ''' constructor creates it, so LoadDicts needs at least one form to have been constructed first.
    ''' </summary>
    Public Shared m_dictDictionaries As Dictionary(Of IHDEnumOuterCodingIndex, IHDCodeConfig)
#End Region

#Region "字典窗体级事件"
    ''' <summary>
    ''' Raised with the chosen item and False on confirm, or with an empty item and True on cancel.
    ''' The form does not hide itself; the handler decides what happens next.
    ''' </summary>
    Public Event DictItemSelected(ByVal dictInfo As IHDItemInfo, ByVal bCanceled As Boolean)
#End Region

#Region "字典窗体外观属性"
    ''' <summary>
    ''' When True, dragging Panel2 with the left button moves the form.
    ''' </summary>
    Public Property bAllowDragDictionary() As Boolean
        Get
            Return m_bAllowDragDictionary
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowDragDictionary = Value
        End Set
    End Property
    Private m_bAllowDragDictionary As Boolean = False
#End Region

#Region "窗体初始化与加载"
    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        m_stFoundDictInfo = New IHDItemInfo
        If m_dictDictionaries Is Nothing Then
            m_dictDictionaries = New Dictionary(Of IHDEnumOuterCodingIndex, IHDCodeConfig)
        End If

        m_dtblDict.Columns.Add("InputCode")
        m_dtblDict.Columns.Add("ItemName")
        m_dtblDict.Columns.Add("ItemCode")

        m_nReturnCode = 6060
        m_nCurrentPage = 0

        ' Lets the form's KeyDown handler see arrow, paging and Enter keys before the focused
        ' control does.
        Me.KeyPreview = True
        ' Manual placement makes the form honour the Location that the Show calls assign.
        Me.StartPosition = FormStartPosition.Manual

        DoubleBuffered = True
    End Sub

#Region "窗体快捷键"
    ''' <summary>
    ''' Up and Down wrap around within the visible page and never turn pages. For example, with 8
    ''' items shown and index 7 selected, Down selects 0. Enter and Space confirm only when an item
    ''' is selected; Escape always cancels.
    ''' </summary>
    Public Sub DictionaryForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            ' Comma and period act as page keys alongside PageUp and PageDown.
            Case Keys.PageUp, Keys.Oemcomma        '向上翻
                Me.PageUp()
                e.Handled = True
            Case Keys.PageDown, Keys.OemPeriod '向下翻
                Me.PageDown()
                e.Handled = True
            Case Keys.Up
                If Me.lst_Items.Items.Count > 0 Then
                    ' From the first item, or with nothing selected, Up wraps to the last visible
                    ' item.
                    If 0 = Me.lst_Items.SelectedIndex Then
                        Me.lst_Items.SelectedIndex = Me.lst_Items.Items.Count - 1
                    ElseIf Me.lst_Items.SelectedIndex = -1 Then
                        Me.lst_Items.SelectedIndex = Me.lst_Items.Items.Count - 1
                    Else
                        Me.lst_Items.SelectedIndex = Me.lst_Items.SelectedIndex - 1
                    End If
                    e.Handled = True
                Else
                    e.Handled = True
                End If
            Case Keys.Down
                If Me.lst_Items.Items.Count > 0 Then
                    ' From the last item, or with nothing selected, Down wraps to the first item.
                    If Me.lst_Items.Items.Count - 1 = Me.lst_Items.SelectedIndex Then
                        Me.lst_Items.SelectedIndex = 0
                    ElseIf Me.lst_Items.SelectedIndex = -1 Then
                        Me.lst_Items.SelectedIndex = 0
                    Else
                        Me.lst_Items.SelectedIndex = Me.lst_Items.SelectedIndex + 1
                    End If
                    e.Handled = True
                Else
                    e.Handled = True
                End If

            Case Keys.Home
                ' Home returns to page 0. It does nothing on an empty filtered list, but the key
                ' is still consumed.
                If m_dtblFiltedDict.Rows.Count > 0 Then
                    ShowFirstPage()
                End If
                e.Handled = True
            Case Keys.Enter, Keys.Space
                ' With no selection there is no row for GetDictItem to read, so no event is
                ' raised.
                If Me.lst_Items.SelectedIndex = -1 Then
                    e.Handled = True
                    Exit Sub
                End If
                m_nReturnCode = 0
                RaiseEvent DictItemSelected(GetDictItem(), False)
                e.Handled = True
            Case Keys.Escape
                m_nReturnCode = 6060
                RaiseEvent DictItemSelected(New IHDItemInfo, True)
                e.Handled = True
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Preselects the first row in case the list was filled before the form first loaded.
    ''' </summary>
    Private Sub DictionaryForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.lst_Items.Items.Count > 0 Then
            Me.lst_Items.SelectedIndex = 0
        End If
    End Sub
#End Region

#Region "加载所有字典---应用程序初始化时候调用"
    ''' <summary>
    ''' Preloads code configurations into the shared cache. Indexes already cached are skipped, so
    ''' duplicates in the list cost nothing. A web-service error removes the placeholder entry so
    ''' that a later GetDict can try again. Other exceptions from the fetch are not caught here.
    ''' </summary>
    Public Shared Sub LoadDicts(ByVal lstOuterCodingIndexs As List(Of IHDEnumOuterCodingIndex))
        For Each nCodeIndex As Integer In lstOuterCodingIndexs
            Dim eOuterCodingIndex As IHDEnumOuterCodingIndex
            Try
                eOuterCodingIndex = CType(nCodeIndex, IHDEnumOuterCodingIndex)
            Catch ex As Exception
                Continue For
            End Try
            ' An empty config is added first; GetCodeConfig then fills in place the instance that
            ' is stored in the cache.
            If m_dictDictionaries.ContainsKey(eOuterCodingIndex) = False Then
                Dim sttmp As New IHDCodeConfig
                Try
                    m_dictDictionaries.Add(eOuterCodingIndex, sttmp)
                Catch ex As Exception
                    Continue For
                End Try
                Try
                    GlobalType.IHDObject.clsDictAdmin.GetCodeConfig(eOuterCodingIndex, m_dictDictionaries(eOuterCodingIndex))
                Catch exWS As CIHDWSException
                    Try
                        ' Dropping the half-built entry keeps the ContainsKey checks from treating
                        ' a failed fetch as cached.
                        m_dictDictionaries.Remove(eOuterCodingIndex)
                    Catch exRm As Exception
                        Continue For
                    End Try
                End Try
            End If
        Next
    End Sub

#End Region

#Region "显示字典"
    ''' <summary>
    ''' Coded-dictionary variant. It loads through GetDict, returns the outer code length (0 when
    ''' unset) as the maximum input length, and shows page 0 at ptLocation, owned by owner. It
    ''' returns False and sets 6062 if loading fails.
    ''' </summary>
    Public Function ShowDict(ByVal eOuterCodingIndex As IHDEnumOuterCodingIndex, ByVal ptLocation As Point, _
                            ByVal owner As IWin32Window, ByRef nMaxInputLength As Integer) As Boolean
        If GetDict(eOuterCodingIndex) = True Then
            nMaxInputLength = m_dictDictionaries(eOuterCodingIndex).nOuterCodeLength.GetValueOrDefault()
            ShowFirstPage()
            Me.Location = ptLocation
            Me.Show(owner)
        Else
            m_nReturnCode = 6062
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 显示科室字典
    ''' </summary>
    ''' <param name="ptLocation"></param>
    ''' <param name="owner"></param>
    ''' <param name="nMaxInputLength"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private m_lstClinicIndex As IHDDictAndLength
    ''' <summary>
    ''' Clinic-department variant. It asks the config service on every call instead of using the
    ''' cache. Any exception, or an empty result, returns False with 6062.
    ''' </summary>
    Public Function ShowDict(ByVal ptLocation As Point, ByVal owner As IWin32Window, ByRef nMaxInputLength As Integer) As Boolean
        m_lstClinicIndex = New IHDDictAndLength()
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            GlobalType.IHDObject.clsConfigAdmin.GetClinicIndexDeptInfo(m_lstClinicIndex)
        Catch ex As Exception
            m_nReturnCode = 6062
            Return False
        End Try

        If m_lstClinicIndex.clsListDict.Count < 1 Then
            m_nReturnCode = 6062
            Return False
        End If

        ' Both tables are cleared before reloading so that entries from an earlier Show do not
        ' linger. LoadDataRow with True appends each row as already accepted.
        m_dtblDict.Rows.Clear()
        m_dtblFiltedDict.Rows.Clear()
        For Each tmpDictInfo As IHDDict In m_lstClinicIndex.clsListDict
            m_dtblDict.LoadDataRow(New Object() {tmpDictInfo.strInputCode, tmpDictInfo.strItemName, _
                                   tmpDictInfo.strItemCode}, True)
        Next
        ' The working table starts as a full copy, so the whole list is shown until FiltDict runs.
        m_dtblFiltedDict = m_dtblDict.Copy()

        nMaxInputLength = m_lstClinicIndex.nOuterCodeLength.GetValueOrDefault()
        ShowFirstPage()
        Me.Location = ptLocation
        Me.Show(owner)
        Windows.Forms.Cursor.Current = Cursors.Default
        Return True
    End Function

    ''' <summary>
    ''' 药房字典
    ''' </summary>
    ''' <param name="ptLocation"></param>
    ''' <param name="owner"></param>
    ''' <param name="nMaxInputLength"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private m_lstDrugStock As IHDDictAndLength
    ''' <summary>
    ''' Drug-stock variant with the same flow, keyed by strDrugStock. A null or empty key returns
    ''' False before any service call.
    ''' </summary>
    Public Function ShowDict(ByVal ptLocation As Point, ByVal owner As IWin32Window, ByVal strDrugStock As String _
                             , ByRef nMaxInputLength As Integer) As Boolean
        If String.IsNullOrEmpty(strDrugStock) Then
            m_nReturnCode = 6062
            Return False
        End If

        m_lstDrugStock = New IHDDictAndLength()
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            GlobalType.IHDObject.clsConfigAdmin.GetDrugStockInfo(strDrugStock, m_lstDrugStock)
        Catch ex As Exception
            m_nReturnCode = 6062
            Return False
        End Try

        If m_lstDrugStock.clsListDict.Count < 1 Then
            m_nReturnCode = 6062
            Return False
        End If

        m_dtblDict.Rows.Clear()
        m_dtblFiltedDict.Rows.Clear()
        For Each tmpDictInfo As IHDDict In m_lstDrugStock.clsListDict
            m_dtblDict.LoadDataRow(New Object() {tmpDictInfo.strInputCode, tmpDictInfo.strItemName, _
                                   tmpDictInfo.strItemCode}, True)
        Next
        m_dtblFiltedDict = m_dtblDict.Copy()

        nMaxInputLength = m_lstDrugStock.nOuterCodeLength.GetValueOrDefault()
        ShowFirstPage()
        Me.Location = ptLocation
        Me.Show(owner)
        Windows.Forms.Cursor.Current = Cursors.Default
        Return True
    End Function

    ''' <summary>
    ''' 显示自定义字典
    ''' </summary>
    ''' <param name="ptLocation"></param>
    ''' <param name="owner"></param>
    ''' <param name="lstCustomDict"></param>
    ''' <param name="nMaxInputLength"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShowCustomDict(ByVal ptLocation As Point, ByVal owner As IWin32Window _
                             , ByVal lstCustomDict As List(Of IHDDict), ByRef nMaxInputLength As Integer) As Boolean
        ' A null or empty caller list returns False with 6062. The maximum input length is fixed
        ' at 10 because the list carries no code length.
        If lstCustomDict Is Nothing Then
            m_nReturnCode = 6062
            Return False
        End If

        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If lstCustomDict.Count < 1 Then
            m_nReturnCode = 6062
            Return False
        End If

        m_dtblDict.Rows.Clear()
        m_dtblFiltedDict.Rows.Clear()
        For Each tmpDictInfo As IHDDict In lstCustomDict
            m_dtblDict.LoadDataRow(New Object() {tmpDictInfo.strInputCode, tmpDictInfo.strItemName, _
                                   tmpDictInfo.strItemCode}, True)
        Next
        m_dtblFiltedDict = m_dtblDict.Copy()
        nMaxInputLength = 10
        ShowFirstPage()
        Me.Location = ptLocation
        Me.Show(owner)
        Windows.Forms.Cursor.Current = Cursors.Default
        Return True
    End Function

#End Region

#Region "获得找到的字典信息"
    ''' <summary>
    ''' Maps the selection back to its row as page * 8 + list index; for example, page 2 and index 3
    ''' gives row 19. DBNull columns come back as empty strings.
    ''' </summary>
    Public Function GetDictItem() As IHDItemInfo
        m_stFoundDictInfo = New IHDItemInfo
        '找到的当前页的索引和所有项目中的索引
        Dim nGridViewIndex As Integer = m_nCurrentPage * 8 + Me.lst_Items.SelectedIndex

        ' nGridViewIndex is -1 only on page 0 with no selection, so this check covers that case
        ' alone; the callers test SelectedIndex themselves first.
        If -1 <> nGridViewIndex Then
            If Me.m_dtblFiltedDict.Rows(nGridViewIndex).Item("InputCode") IsNot DBNull.Value Then
                m_stFoundDictInfo.strInputCode = CType(m_dtblFiltedDict.Rows(nGridViewIndex).Item("InputCode"), String)
            Else
                m_stFoundDictInfo.strInputCode = String.Empty
            End If
            If m_dtblFiltedDict.Rows(nGridViewIndex).Item("ItemName") IsNot DBNull.Value Then
                m_stFoundDictInfo.strItemName = CType(m_dtblFiltedDict.Rows(nGridViewIndex).Item("ItemName"), String)
            Else
                m_stFoundDictInfo.strItemName = String.Empty
            End If

            If m_dtblFiltedDict.Rows(nGridViewIndex).Item("ItemCode") IsNot DBNull.Value Then
                m_stFoundDictInfo.strItemCode = CType(m_dtblFiltedDict.Rows(nGridViewIndex).Item("ItemCode"), String)
            Else
                m_stFoundDictInfo.strItemCode = String.Empty
            End If
        End If

        Return m_stFoundDictInfo
    End Function
#End Region 'Completed

#Region "获得所有可用项目"
    ''' <summary>
    ''' Makes sure the cache holds the code index, fetching it on first use just as LoadDicts does,
    ''' then refills both tables from its item list. It returns False when the add or the fetch
    ''' fails. After a web-service error the placeholder is removed so a later call can retry.
    ''' </summary>
    Private Function GetDict(ByVal eOuterCodingIndex As IHDEnumOuterCodingIndex) As Boolean
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If m_dictDictionaries.ContainsKey(eOuterCodingIndex) = False Then
            Dim stTmpCodeConfig As New IHDCodeConfig
            Try
                m_dictDictionaries.Add(eOuterCodingIndex, stTmpCodeConfig)
            Catch ex As Exception
                Return False
            End Try
            Try
                GlobalType.IHDObject.clsDictAdmin.GetCodeConfig(eOuterCodingIndex, m_dictDictionaries(eOuterCodingIndex))
            Catch exWS As CIHDWSException
                Try
                    m_dictDictionaries.Remove(eOuterCodingIndex)
                Catch ex As Exception
                    Return False
                End Try
                Return False
            End Try
        End If

        '清空字典表记录
        m_dtblDict.Rows.Clear()
        m_dtblFiltedDict.Rows.Clear()

        ' Items come from the cached config, so repeated shows of the same index need no service
        ' call.
        For Each tmpItemInfo As IHDItemInfo In m_dictDictionaries(eOuterCodingIndex).clsListItemInfo
            m_dtblDict.LoadDataRow(New Object() {tmpItemInfo.strInputCode, tmpItemInfo.strItemName, _
                                   tmpItemInfo.strItemCode}, True)
        Next
        m_dtblFiltedDict = m_dtblDict.Copy()
        Windows.Forms.Cursor.Current = Cursors.Default
        Return True
    End Function

#End Region 'Completed

#Region "显示第一页"
    ''' <summary>
    ''' Resets to page 0 and shows up to eight rows: 5 rows show 5, and 20 rows show 8.
    ''' </summary>
    Private Sub ShowFirstPage()
        Dim tmpItemCount As Integer = 8
        If m_dtblFiltedDict.Rows.Count < tmpItemCount Then
            tmpItemCount = m_dtblFiltedDict.Rows.Count
        End If
        m_nCurrentPage = 0
        ShowItems(tmpItemCount)
        If Me.lst_Items.Items.Count > 0 Then
            Me.lst_Items.SelectedIndex = 0
        End If
    End Sub

#End Region '' Completed

#Region "显示指定个数的项目到列表框"
    ''' <summary>
    ''' Fills both lists in step, one line per row of the current page, so index i in either list is
    ''' row 8 * page + i. nItemCount must not run past the end of the table; every caller derives it
    ''' from the row count or from a full earlier page.
    ''' </summary>
    Private Sub ShowItems(ByVal nItemCount As Integer)
        Dim strShowText As String
        lst_Items.Items.Clear()

        lst_ExtraInfo.Items.Clear()
        For i As Integer = 0 To nItemCount - 1
            strShowText = Convert.ToString(Me.m_dtblFiltedDict.Rows(8 * m_nCurrentPage + i).Item("ItemName"))
            ' Names are shortened to 43 bytes for display; the tooltip in MouseMove shows the full
            ' name.
            Me.lst_Items.Items.Add(SetShowedText(strShowText, 43))


            Dim strInputCode As String = Convert.ToString(m_dtblFiltedDict.Rows(8 * m_nCurrentPage + i).Item("InputCode"))
            ' For an input code containing "[", the extra column shows the text after the last "["
            ' followed by "%". For example, "ABC[12" becomes "12%". Codes without "[" show a blank
            ' line so the two lists stay aligned.
            If strInputCode.Contains("[") Then
                strInputCode = strInputCode.Substring(strInputCode.LastIndexOf("["))
                strInputCode = strInputCode.TrimStart("[") & "%"
            Else
                strInputCode = String.Empty

            End If
            lst_ExtraInfo.Items.Add(strInputCode)
        Next
    End Sub
#End Region 'Completed

#Region "过滤字典"
    ''' <summary>
    ''' Empty input restores the full list. Otherwise matches are ranked: the exact input code
    ''' first, then codes that start with the input, then codes that contain it elsewhere. The three
    ''' filters exclude each other, so no row repeats. For example, "ab" lists "ab", then "abc",
    ''' then "xab".
    ''' </summary>
    Public Sub FiltDict(ByVal strInputCode As String)
        If String.IsNullOrEmpty(strInputCode) Then
            m_dtblFiltedDict = m_dtblDict.Copy
            ShowFirstPage()
            Exit Sub
        End If

        Dim lstRowsFindedDict As List(Of DataRow) = New List(Of DataRow)

        ' The equality test compares literally and needs only quote doubling; LIKE patterns also
        ' need their wildcard characters bracketed by EscapeLikeValue.
        Dim strFilterValue As String = strInputCode.Replace("'", "''")
        Dim strLikeValue As String = EscapeLikeValue(strInputCode)
        Dim strThisString As String = String.Format("InputCode = '{0}'", strFilterValue)
        Dim strBeginString As String = String.Format("InputCode Like '{1}%' and InputCode <>'{0}'", strFilterValue, strLikeValue)
        Dim strMiddleString As String = String.Format("InputCode Like '%{1}%' and InputCode Not Like '{1}%' and InputCode <>'{0}'", strFilterValue, strLikeValue)

        ' Select on an empty table is skipped; the result is still an empty filtered table.
        If (m_dtblDict.Rows.Count > 0) Then
            lstRowsFindedDict.AddRange(m_dtblDict.Select(strThisString))
            lstRowsFindedDict.AddRange(m_dtblDict.Select(strBeginString))
            lstRowsFindedDict.AddRange(m_dtblDict.Select(strMiddleString))
        End If


        ' Clone copies only the schema, so ImportRow fills an empty table with the ranked rows in
        ' order.
        m_dtblFiltedDict = m_dtblDict.Clone
        If lstRowsFindedDict IsNot Nothing Then
            For Each dr As DataRow In lstRowsFindedDict
                m_dtblFiltedDict.ImportRow(dr)
            Next
        End If
        ShowFirstPage()
        If Me.lst_Items.Items.Count > 0 Then
            Me.lst_Items.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Wraps DataColumn expression wildcards and brackets in [] so they match literally, and
    ''' doubles single quotes. For example, "a%b'" becomes "a[%]b''".
    ''' </summary>
    Private Function EscapeLikeValue(ByVal strValue As String) As String
        Dim sbValue As New System.Text.StringBuilder()
        For Each ch As Char In strValue
            Select Case ch
                Case "["c, "]"c, "*"c, "%"c
                    sbValue.Append("[").Append(ch).Append("]")
                Case "'"c
                    sbValue.Append("''")
                Case Else
                    sbValue.Append(ch)
            End Select
        Next
        Return sbValue.ToString()
    End Function
#End Region 'Completed

#Region "向上翻页"
    ''' <summary>
    ''' Every page before the current one is full, so PageUp always shows eight rows. On page 0 it
    ''' only resets the selection.
    ''' </summary>
    Private Sub PageUp()
        If m_nCurrentPage > 0 Then
            m_nCurrentPage -= 1
            ShowItems(8)
        End If
        If Me.lst_Items.Items.Count > 0 Then
            Me.lst_Items.SelectedIndex = 0
        End If
    End Sub
#End Region ' Completed

#Region "向下翻页"
    Private Sub PageDown()
        Dim nItemCount As Integer = 8
        ' Rounds the page count up: 17 rows gives Fix(16/8)+1 = 3 pages, and the last page holds
        ' 17 Mod 8 = 1 row. 16 rows gives 2 pages with Mod 0, meaning a full last page. Zero rows
        ' gives 1 page, so nothing moves.
        Dim nTotalPageCount As Integer = Fix((m_dtblFiltedDict.Rows.Count - 1) / nItemCount) + 1
        Dim nItemNumberInLastPage As Integer = m_dtblFiltedDict.Rows.Count Mod nItemCount

        ' Pages before the second-to-last turn to a full page. Stepping onto the last page uses
        ' the last page's own row count. On the last page nothing happens.
        If m_nCurrentPage < nTotalPageCount - 2 Then
            '如果当前页码小于总页码数-2
            '就翻页，显示一整页
            m_nCurrentPage += 1
            ShowItems(8)
        ElseIf m_nCurrentPage = nTotalPageCount - 2 Then
            '如果当前页码等于总页码数-2
            '先要判断一下最后一页的数目是否为零
            If nItemNumberInLastPage = 0 Then
                '如果最后一页总数是零
                '就是说最后一页的数量和每页项目数是一样的
                nItemNumberInLastPage = nItemCount
            End If
            '翻页，设置nItemCount是nItemNumberInLastPage
            m_nCurrentPage += 1
            ShowItems(nItemNumberInLastPage)
        End If
        If Me.lst_Items.Items.Count > 0 Then
            Me.lst_Items.SelectedIndex = 0
        End If
    End Sub
#End Region

#Region "格式化字典提示内容"
    Private Function SetShowedText(ByVal strShowText As String, ByVal nMaxLength As Integer) As String
        ' Length is measured in bytes of the system default code page, not in characters. Longer
        ' names keep the whole characters of their first nMaxLength - 2 bytes, leaving room for
        ' the ellipsis, for example 50 bytes becomes at most 41 bytes plus "…".
        Dim arrShowedTextBytes As Byte() = System.Text.Encoding.Default.GetBytes(strShowText)
        If arrShowedTextBytes.Length > nMaxLength Then
            strShowText = GlobalFunc.SubByteString(strShowText, nMaxLength - 2) + "…"
        End If
        Return strShowText
    End Function

#End Region

#Region "字典窗体事件处理"

    ''' <summary>
    ''' Uses the same no-selection guard as the Enter key.
    ''' </summary>
    Private Sub sbtn_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtn_OK.Click
        If Me.lst_Items.SelectedIndex = -1 Then
            Exit Sub
        End If
        m_nReturnCode = 0
        RaiseEvent DictItemSelected(GetDictItem(), False)
    End Sub

    ''' <summary>
    ''' Both lists share this handler so a row can be double-clicked in either one; only the left
    ''' button confirms.
    ''' </summary>
    Private Sub lst_Items_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst_Items.MouseDoubleClick, lst_ExtraInfo.MouseDoubleClick
        If Me.lst_Items.SelectedIndex = -1 Then
            Exit Sub
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            m_nReturnCode = 0
            RaiseEvent DictItemSelected(GetDictItem(), False)
        End If
    End Sub

    ''' <summary>
    ''' Cancel raises an empty item with True, matching Escape.
    ''' </summary>
    Private Sub btn_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtn_Cancel.Click
        m_nReturnCode = 6060
        RaiseEvent DictItemSelected(New IHDItemInfo(), True)
    End Sub

    Private Sub sbtn_PageUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtn_PageUp.Click
        Me.PageUp()
    End Sub

    Private Sub sbtn_PageDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sbtn_PageDown.Click
        Me.PageDown()
    End Sub

    Private Sub lst_Items_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Items.MouseLeave, lst_ExtraInfo.MouseLeave
        Me.tlt_Dictionary.RemoveAll()
    End Sub

    Private Sub lst_Items_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst_Items.MouseMove, lst_ExtraInfo.MouseMove
        ' Assumes the eight rows sit at the bottom of the list, so the spare height above them is
        ' subtracted before dividing by ItemHeight. For example, height 140 and ItemHeight 16
        ' leaves 12 spare; e.Y 44 gives Int(32/16) = row 2.
        Dim nElseTopHeight As Integer = Me.lst_Items.Height - Me.lst_Items.ItemHeight * 8
        Dim nSelectedItemIndex As Integer = Int((e.Y - nElseTopHeight) / Me.lst_Items.ItemHeight)
        If nSelectedItemIndex < Me.lst_Items.Items.Count And nSelectedItemIndex > -1 Then
            ' The row is looked up on the current page of the filtered table so the tooltip shows
            ' the name before it was shortened.
            Me.tlt_Dictionary.SetToolTip(CType(sender, Control), Convert.ToString(Me.m_dtblFiltedDict.Rows(8 * m_nCurrentPage + nSelectedItemIndex).Item("ItemName")))
        End If
    End Sub

    ''' <summary>
    ''' Last screen position of the mouse during a drag. Each move shifts the form by the distance
    ''' from this point, then updates it.
    ''' </summary>
    Private m_ptMouseCurrrnetPos As System.Drawing.Point
    Private m_ptMouseNewPos As System.Drawing.Point
    Private m_ptFormNewPos As System.Drawing.Point
    Private Sub Panel2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso m_bAllowDragDictionary Then
            m_ptMouseCurrrnetPos = System.Windows.Forms.Control.MousePosition
        End If
    End Sub

    Private Sub Panel2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left AndAlso m_bAllowDragDictionary Then
            m_ptMouseNewPos = System.Windows.Forms.Control.MousePosition
            ' Both positions are in screen coordinates, so moving the form under the cursor does
            ' not skew the offset.
            m_ptFormNewPos.X = (m_ptMouseNewPos.X - m_ptMouseCurrrnetPos.X) + Me.Location.X
            m_ptFormNewPos.Y = (m_ptMouseNewPos.Y - m_ptMouseCurrrnetPos.Y) + Me.Location.Y

            Me.Location = m_ptFormNewPos
            m_ptMouseCurrrnetPos = m_ptMouseNewPos
        End If
    End Sub

#End Region

#Region "输入码附加信息"
    ''' <summary>
    ''' Shows or hides the extra-info column beside the item list.
    ''' </summary>
    Public Property ShowExtraInfo() As Boolean
        Get
            Return lst_ExtraInfo.Visible
        End Get
        Set(ByVal Value As Boolean)
            lst_ExtraInfo.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the extra-info list on the same row. The bounds check skips rows the other list lacks.
    ''' </summary>
    Private Sub lst_Items_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_Items.SelectedIndexChanged
        If lst_Items.SelectedIndex >= 0 AndAlso lst_Items.SelectedIndex < lst_ExtraInfo.Items.Count Then
            lst_ExtraInfo.SelectedIndex = lst_Items.SelectedIndex
        End If
    End Sub

    Private Sub lst_ExtraInfo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lst_ExtraInfo.SelectedIndexChanged
        If lst_ExtraInfo.SelectedIndex >= 0 AndAlso lst_ExtraInfo.SelectedIndex < lst_Items.Items.Count Then
            lst_Items.SelectedIndex = lst_ExtraInfo.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Detaches the other list's handler while copying the selection across, so the copy does not
    ''' trigger that handler; it is attached again afterwards.
    ''' </summary>
    Private Sub lst_ExtraInfo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst_ExtraInfo.MouseDown
        RemoveHandler lst_Items.SelectedIndexChanged, AddressOf lst_Items_SelectedIndexChanged
        If lst_ExtraInfo.SelectedIndex >= 0 AndAlso lst_ExtraInfo.SelectedIndex < lst_Items.Items.Count Then
            lst_Items.SelectedIndex = lst_ExtraInfo.SelectedIndex
        End If
        AddHandler lst_Items.SelectedIndexChanged, AddressOf lst_Items_SelectedIndexChanged
    End Sub

    Private Sub lst_Items_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst_Items.MouseDown
        RemoveHandler lst_ExtraInfo.SelectedIndexChanged, AddressOf lst_ExtraInfo_SelectedIndexChanged
        If lst_Items.SelectedIndex >= 0 AndAlso lst_Items.SelectedIndex < lst_ExtraInfo.Items.Count Then
            lst_ExtraInfo.SelectedIndex = lst_Items.SelectedIndex
        End If
        AddHandler lst_ExtraInfo.SelectedIndexChanged, AddressOf lst_ExtraInfo_SelectedIndexChanged
    End Sub
#End Region

End Class
End Namespace

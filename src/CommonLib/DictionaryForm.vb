' Provides a modal lookup dialog where the user picks one item from a coded dictionary by typing
' an input code. A caller calls ShowDict, which loads the item list for a coding index into
' m_dtblDict and shows the form. The list comes from a shared cache that
' clsDictAdmin.GetCodeConfig fills on first use. Typing narrows m_dtblFiltedDict, and the list box
' shows that table eight rows at a time from m_nCurrentPage. After ShowDict returns, the caller
' reads the choice with GetDictItem, which depends on the page and selection the dialog left
' behind.
Imports EMRS.DataModel

Namespace CommonLib
Public Class DictionaryForm

#Region "DllImports"

#End Region

#Region "Constants"

#End Region

#Region "Properties"
#End Region

#Region "Member Variables"
    ''' <summary>
    ''' Returned by GetDictItem; when no row is selected its fields keep whatever they held before.
    ''' </summary>
    Private m_stFoundDictInfo As IHDItemInfo
    Private m_ptDictLocation As Point
    ''' <summary>
    ''' Result handed back by ShowDict: 0 when the user confirms a selection, 6060 on cancel or any
    ''' other close, 6062 when GetDict fails.
    ''' </summary>
    Private m_nReturnCode As Integer
    ''' <summary>
    ''' Full item list for the current coding index, with columns InputCode, ItemName, ItemCode.
    ''' </summary>
    Private m_dtblDict As DataTable = New DataTable
    ''' <summary>
    ''' Filtered view that all paging, tooltip, label and GetDictItem index arithmetic read from,
    ''' never m_dtblDict directly.
    ''' </summary>
    Private m_dtblFiltedDict As DataTable = New DataTable
    ''' <summary>
    ''' Zero-based page; list item i maps to filtered row 8 * m_nCurrentPage + i.
    ''' </summary>
    Private m_nCurrentPage As Integer
    ''' <summary>
    ''' Shared across all instances, so each coding index is fetched at most once unless its fetch
    ''' fails.
    ''' </summary>
    Private Shared m_dictDictionaries As Dictionary(Of IHDEnumOuterCodingIndex, IHDCodeConfig)
#End Region

#Region "Public Functions"

    Public Sub New()
        InitializeComponent()

        Me.m_ptDictLocation = New Point()
        Me.m_stFoundDictInfo = New IHDItemInfo()

        If m_dictDictionaries Is Nothing Then
            m_dictDictionaries = New Dictionary(Of IHDEnumOuterCodingIndex, IHDCodeConfig)
        End If

        m_dtblDict.Columns.Add("InputCode")
        m_dtblDict.Columns.Add("ItemName")
        m_dtblDict.Columns.Add("ItemCode")
        Me.etxt_Input.ImeMode = ImeMode.Disable
        Me.etxt_Input.Focus()
        ' Lets the form's KeyDown see navigation keys before the focused input box does, so paging
        ' and selection work while typing.
        Me.KeyPreview = True
        ' Default so that closing the window without choosing reports the cancel code.
        Me.m_nReturnCode = 6060
        Me.m_nCurrentPage = 0
        DoubleBuffered = True
    End Sub

#End Region

#Region "Event Procedure"

    ''' <summary>
    ''' Up and Down wrap within the visible page only, because the list holds just that page; with 8
    ''' items, Down on index 7 goes to 0. Comma and period act as page keys.
    ''' </summary>
    Private Sub DictionaryForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.PageUp, Keys.Oemcomma
                PageUp()
                e.Handled = True
            Case Keys.PageDown, Keys.OemPeriod
                PageDown()
                e.Handled = True
            Case Keys.Up
                If Me.lst_Items.Items.Count > 0 Then
                    If 0 = Me.lst_Items.SelectedIndex Then
                        Me.lst_Items.SelectedIndex = Me.lst_Items.Items.Count - 1
                    ElseIf -1 = Me.lst_Items.SelectedIndex Then
                        Me.lst_Items.SelectedIndex = 0
                    Else
                        Me.lst_Items.SelectedIndex -= 1
                    End If
                    e.Handled = True
                Else
                    e.Handled = True
                End If
            Case Keys.Down
                If Me.lst_Items.Items.Count > 0 Then
                    If Me.lst_Items.Items.Count - 1 = Me.lst_Items.SelectedIndex Then
                        Me.lst_Items.SelectedIndex = 0
                    ElseIf -1 = Me.lst_Items.SelectedIndex Then
                        Me.lst_Items.SelectedIndex = 0
                    Else
                        Me.lst_Items.SelectedIndex += 1
                    End If
                    e.Handled = True
                Else
                    e.Handled = True
                End If
            Case Keys.Home
                ' Reset before ShowFirstPage because ShowItems offsets rows by m_nCurrentPage.
                m_nCurrentPage = 0
                If 0 < Me.m_dtblFiltedDict.Rows.Count Then
                    ShowFirstPage()
                End If
            Case Keys.Enter, Keys.Space
                If -1 = Me.lst_Items.SelectedIndex Then
                    Return
                End If
                ' Setting DialogResult closes the modal dialog and ends ShowDialog in ShowDict.
                Me.m_nReturnCode = 0
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case Keys.Escape
                Me.m_nReturnCode = 6060
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End Select
    End Sub

    Private Sub DictionaryForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Applied at Load because ShowDict stores the location before ShowDialog; the list is
        ' already filled by GetDict, so the first item can be preselected.
        Me.Location = m_ptDictLocation
        If Me.lst_Items.Items.Count > 0 Then
            Me.lst_Items.SelectedIndex = 0
        End If
    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns 0, 6060 or 6062 as held in m_nReturnCode; the dialog is shown only when the
    ''' dictionary loaded.
    ''' </summary>
    Public Function ShowDict(ByVal eOuterCodingIndex As IHDEnumOuterCodingIndex, ByVal ptLocation As Point) As Integer
        m_nCurrentPage = 0
        If GetDict(eOuterCodingIndex) Then
            m_ptDictLocation = ptLocation
            ' Caps the input box at the dictionary's outer code length, with 0 used when that
            ' length is unset.
            GlobalFunc.SetDBMaxLenth(etxt_Input, VicoLib.ExtendedTextbox.KeystrokeOption.KeystrokeAlphabet, m_dictDictionaries(eOuterCodingIndex).nOuterCodeLength.GetValueOrDefault())
            ShowDialog()
        Else
            m_nReturnCode = 6062
        End If
        Return m_nReturnCode
    End Function

    Public Function GetDictItem() As IHDItemInfo
        ' Converts the on-page selection into an absolute row; page 2 with item 3 selected reads
        ' filtered row 19.
        Dim index As Integer = m_nCurrentPage * 8 + Me.lst_Items.SelectedIndex
        If -1 <> index Then
            m_stFoundDictInfo.strInputCode = Convert.ToString(Me.m_dtblFiltedDict.Rows(index)("InputCode"))
            m_stFoundDictInfo.strItemName = Convert.ToString(Me.m_dtblFiltedDict.Rows(index)("ItemName"))
            m_stFoundDictInfo.strItemCode = Convert.ToString(Me.m_dtblFiltedDict.Rows(index)("ItemCode"))
        End If
        Return m_stFoundDictInfo
    End Function

    Private Function GetDict(ByVal eOuterCodingIndex As IHDEnumOuterCodingIndex) As Boolean
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' An empty config is added to the cache first so GetCodeConfig fills the cached object in
        ' place.
        If Not m_dictDictionaries.ContainsKey(eOuterCodingIndex) Then
            Dim codeConfig As New IHDCodeConfig
            Try
                m_dictDictionaries.Add(eOuterCodingIndex, codeConfig)
            Catch ex As Exception
                Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Return False
            End Try
            Try
                GlobalType.IHDObject.clsDictAdmin.GetCodeConfig(eOuterCodingIndex, m_dictDictionaries(eOuterCodingIndex))
            Catch ex As IHDWSAccess.CIHDWSException
                Try
                    m_dictDictionaries.Remove(eOuterCodingIndex)
                Catch excep As Exception
                    Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    Return False
                End Try
                Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Return False
            End Try
        End If

        ' Tables are rebuilt from the cached config on every call, without fetching again.
        m_dtblDict.Rows.Clear()
        m_dtblFiltedDict.Rows.Clear()

        For Each stItemInfo As IHDItemInfo In m_dictDictionaries(eOuterCodingIndex).clsListItemInfo
            m_dtblDict.LoadDataRow(New Object() {stItemInfo.strInputCode, stItemInfo.strItemName, stItemInfo.strItemCode}, True)
        Next
        ' Filtering starts unrestricted, so the first page shows the whole dictionary.
        m_dtblFiltedDict = m_dtblDict.Copy
        ShowFirstPage()

        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Return True
    End Function

    ''' <summary>
    ''' Shows min(8, row count) rows from the current page offset; callers set m_nCurrentPage to 0
    ''' first.
    ''' </summary>
    Private Sub ShowFirstPage()
        Dim nPageSize As Integer = 8
        If Me.m_dtblFiltedDict.Rows.Count < nPageSize Then
            nPageSize = Me.m_dtblFiltedDict.Rows.Count
        End If
        ShowItems(nPageSize)
    End Sub

    ''' <summary>
    ''' Callers must ensure nItemCount rows exist past the page offset. Items are numbered 1..n and
    ''' trimmed to 43 bytes.
    ''' </summary>
    Private Sub ShowItems(ByVal nItemCount As Integer)
        Me.lst_Items.Items.Clear()
        Dim m_strShowText As String
        For i As Integer = 0 To nItemCount - 1
            m_strShowText = (i + 1).ToString + "：" & Me.m_dtblFiltedDict.Rows(8 * m_nCurrentPage + i)("ItemName")
            Me.lst_Items.Items.Add(SetShowedText(m_strShowText, 43))
        Next
    End Sub

    Private Sub etxt_Input_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles etxt_Input.TextChanged
        Dim strTemp As String = Me.etxt_Input.Text.Trim.ToUpper
        ' Any non-word character, such as the hyphen in "A-1", beeps and empties the list but
        ' leaves m_dtblFiltedDict unchanged.
        If System.Text.RegularExpressions.Regex.IsMatch(strTemp, "[\W]") Then
            Beep()
            Me.lst_Items.Items.Clear()
            Return
        End If
        FiltDict(Me.etxt_Input.Text)
    End Sub

    ''' <summary>
    ''' Ranks matches as exact code first, then prefix, then substring; the three conditions are
    ''' disjoint, so no row appears twice. For input "AB", rows "AB", "ABC" and "XAB" come out in
    ''' that order. Empty input restores the full list.
    ''' </summary>
    Private Sub FiltDict(ByVal strInputCode As String)
        m_nCurrentPage = 0
        If String.IsNullOrEmpty(strInputCode) Then
            Me.m_dtblFiltedDict = m_dtblDict.Copy
            ShowFirstPage()
            Return
        End If
        Dim filteredDict As New List(Of DataRow)
        Dim str1 As String = String.Format("InputCode = '{0}'", strInputCode)
        Dim str2 As String = String.Format("InputCode Like '{0}%' and InputCode <>'{0}'", strInputCode)
        Dim str3 As String = String.Format("InputCode Like '%{0}%' and InputCode Not Like '{0}%' and InputCode <>'{0}'", strInputCode)
        If m_dtblDict.Rows.Count > 0 Then
            filteredDict.AddRange(m_dtblDict.Select(str1))
            filteredDict.AddRange(m_dtblDict.Select(str2))
            filteredDict.AddRange(m_dtblDict.Select(str3))
        End If
        ' Clone copies only the schema, so the ranked rows can be imported in order.
        Me.m_dtblFiltedDict = m_dtblDict.Clone
        For Each dr As DataRow In filteredDict
            Me.m_dtblFiltedDict.ImportRow(dr)
        Next
        ShowFirstPage()

        If Me.lst_Items.Items.Count > 0 Then
            Me.lst_Items.SelectedIndex = 0
        End If
        m_nCurrentPage = 0
    End Sub

    ''' <summary>
    ''' On the first page nothing is redrawn, but the selection still moves to the first item.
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

    Private Sub PageDown()
        Dim pageSize As Integer = 8
        ' pageCount is the ceiling of rows/8. With 20 rows, Fix(19/8)+1 = 3 pages and 4 rows on
        ' the last. With 16 rows the remainder is 0, so the last page is treated as full. With 0
        ' rows, pageCount is 1 and neither branch runs.
        Dim pageCount As Integer = Fix((Me.m_dtblFiltedDict.Rows.Count - 1) / pageSize) + 1
        Dim numInLastPage As Integer = Me.m_dtblFiltedDict.Rows.Count Mod pageSize
        ' Pages before the second-to-last advance to a full page; from the second-to-last, the
        ' move goes to the partial last page; on the last page nothing happens.
        If m_nCurrentPage < pageCount - 2 Then
            m_nCurrentPage += 1
            ShowItems(8)
        ElseIf m_nCurrentPage = pageCount - 2 Then
            If 0 = numInLastPage Then
                numInLastPage = pageSize
            End If
            m_nCurrentPage += 1
            ShowItems(numInLastPage)
        End If
        If Me.lst_Items.Items.Count > 0 Then
            Me.lst_Items.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' The length is counted in bytes of the system default encoding. A 50-byte text with a limit
    ''' of 43 keeps the whole characters of its first 41 bytes plus an ellipsis.
    ''' </summary>
    Private Function SetShowedText(ByVal strShowText As String, ByVal nMaxLength As Integer) As String
        Dim strbytes() As Byte = System.Text.Encoding.Default.GetBytes(strShowText)
        If strbytes.Length > nMaxLength Then
            strShowText = GlobalFunc.SubByteString(strShowText, nMaxLength - 2) + "…"
        End If
        Return strShowText
    End Function

#End Region

    ''' <summary>
    ''' Same confirmation rule as Enter or Space: a selection is required.
    ''' </summary>
    Private Sub sbtn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtn_OK.Click
        If -1 = Me.lst_Items.SelectedIndex Then
            Return
        End If
        Me.m_nReturnCode = 0
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub lst_Items_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst_Items.MouseDoubleClick
        If -1 = Me.lst_Items.SelectedIndex Then
            Return
        End If
        ' Only a left double-click confirms.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.m_nReturnCode = 0
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtn_Cancel.Click
        Me.m_nReturnCode = 6060
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub sbtn_PageUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtn_PageUp.Click
        PageUp()
    End Sub

    Private Sub sbtn_PageDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtn_PageDown.Click
        PageDown()
    End Sub

    Private Sub lst_Items_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_Items.MouseLeave
        ' Clears the hover tooltip so it does not linger once the pointer leaves the list.
        Me.tlt_Dictionary.RemoveAll()
    End Sub

    Private Sub lst_Items_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lst_Items.MouseMove
        Dim m_nListTop As Integer = 0
        Dim m_nMouseInItemIndex As Integer
        Dim m_strToolTipText As String
        ' Assumes eight item slots aligned to the list's bottom. With Height 130 and ItemHeight
        ' 16, the offset is 2, and e.Y 35 gives Int(33/16) = 2, the third item. Points above the
        ' offset give negative indexes, which the check below ignores.
        m_nListTop = Me.lst_Items.Height - Me.lst_Items.ItemHeight * 8
        m_nMouseInItemIndex = Int((e.Y - m_nListTop) / Me.lst_Items.ItemHeight)

        If m_nMouseInItemIndex < Me.lst_Items.Items.Count And m_nMouseInItemIndex > -1 Then
            m_strToolTipText = Me.m_dtblFiltedDict.Rows(8 * m_nCurrentPage + m_nMouseInItemIndex)("ItemName")
            Me.tlt_Dictionary.SetToolTip(Me.lst_Items, m_strToolTipText)
        End If
    End Sub

    Private Sub lst_Items_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_Items.SelectedIndexChanged
        ' Shows the selected row's full name in the label, trimmed to 28 bytes instead of the
        ' list's 43.
        If Me.lst_Items.SelectedItem IsNot Nothing Then
            Dim strName As String = Me.m_dtblFiltedDict.Rows(8 * m_nCurrentPage + Me.lst_Items.SelectedIndex)("ItemName")
            Me.lbl_ItemName.Text = SetShowedText(strName, 28)
        End If
    End Sub
End Class
End Namespace

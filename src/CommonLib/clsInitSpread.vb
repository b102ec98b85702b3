' Wraps a FarPoint FpSpread grid so that focus and keyboard movement can be held to a per-sheet
' list of editable cells, and so that a list of problem cells can be highlighted and stepped
' through. The constructors copy each cell's Note into its Tag and build the editable-cell list
' for every sheet. The list is built either from chosen rows in a given order or from every cell,
' and the active cell is then placed on the first entry. The grid's KeyUp and MouseUp handlers
' read and update each sheet's current position in that list, and Up and Down also use the ordered
' row lists. SetModifyActiveCells colours problem cells located through m_FindCellInfos, which the
' caller must fill first, and F7 walks that list through SetSpreadActiveCell.
Imports FarPoint.Win.Spread
Imports FarPoint.Win

Namespace CommonLib
Public Class clsInitSpread
    ''' <summary>
    ''' Declared WithEvents so the KeyUp and MouseUp handlers below are wired to the wrapped grid;
    ''' every method reads sheets and the active cell through it.
    ''' </summary>
    Private WithEvents m_fpGrid As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' One entry per sheet, sized in the constructors; each holds the editable cells in visit order
    ''' plus the index of the one currently focused, which the key and mouse handlers move.
    ''' </summary>
    Private m_EditableInfo() As SheetEditableCellInfo
    ''' <summary>
    ''' Stays Nothing with the one-argument constructor, which makes the Up and Down handling do
    ''' nothing; that handling indexes this array by sheet index.
    ''' </summary>
    Private m_GridOrderEditRows() As GridEditRowInfo  '按照顺序录入的结果
    ''' <summary>
    ''' When True, the handlers keep the active cell on entries of m_EditableInfo; when False, Up
    ''' and Down do nothing and the other keys only start or stop editing.
    ''' </summary>
    Private m_bOnlyEditableCellCanFocus As Boolean = False
    ''' <summary>
    ''' Read only in InitSpread: True keeps unlocked cells with a non-blank Note, False keeps every
    ''' unlocked cell that is visited.
    ''' </summary>
    Private m_bAllNoteCellCanEdit As Boolean = False   '所有有注释的单元格是否都可编辑，当此项为True时，有关联的单元格添加到可编辑单元格集合，反之相反，有关联的单元格不添加到可编辑单元格集合
    ''' <summary>
    ''' Problem cells left after SetModifyActiveCells filters its input; Nothing when none remain,
    ''' which is what P_CanCellChange reports.
    ''' </summary>
    Private m_ModifyCellsInfo() As ActiveCellInfo '问题列表
    ''' <summary>
    ''' Position in m_ModifyCellsInfo last focused, -1 when the list is empty; F7 advances it with
    ''' wrap-around.
    ''' </summary>
    Private m_nModifyCellsInfoIndex As Integer = -1

    ''' <summary>
    ''' Returns the ordered row list passed to the constructor, not the per-sheet editable cell
    ''' lists held in m_EditableInfo.
    ''' </summary>
    Public ReadOnly Property EditableInfo() As GridEditRowInfo()
        Get
            Return m_GridOrderEditRows
        End Get
    End Property

    ''' <summary>
    ''' Collects every cell whose Tag is non-blank, row by row in the order given and left to right
    ''' within a row. It therefore only finds cells after InitSpread or FromNoteToTag has copied
    ''' Notes into Tags. The result array grows by one per hit; if nothing qualifies, its Cells are
    ''' never allocated, and duplicate row numbers yield duplicate entries.
    ''' </summary>
    Public Function GetEditableCellsByRows(ByVal nSheetIndex As Integer, ByVal rows() As Integer) As SheetEditableCellInfo
        Dim Sheet As FarPoint.Win.Spread.SheetView = m_fpGrid.Sheets(nSheetIndex)
        Dim i, j, k As Integer
        For Each i In rows
            For j = 0 To Sheet.ColumnCount - 1
                If Not IsNothing(Sheet.Cells(i, j).Tag) AndAlso Sheet.Cells(i, j).Tag.ToString.Trim <> "" Then
                    ' Side effect of collecting: a tagged cell using NumberCellType gets its
                    ' minimum value set to 0.
                    If TypeOf Sheet.Cells(i, j).CellType Is FarPoint.Win.Spread.CellType.NumberCellType Then CType(Sheet.Cells(i, j).CellType, FarPoint.Win.Spread.CellType.NumberCellType).MinimumValue = 0
                    ' The first hit allocates one slot, later hits grow the array by one with
                    ' Preserve, and k is always the new last slot.
                    If IsNothing(GetEditableCellsByRows.Cells) Then
                        ReDim GetEditableCellsByRows.Cells(0)
                    Else
                        ReDim Preserve GetEditableCellsByRows.Cells(UBound(GetEditableCellsByRows.Cells) + 1)
                    End If
                    k = UBound(GetEditableCellsByRows.Cells)
                    GetEditableCellsByRows.Cells(k).row = i
                    GetEditableCellsByRows.Cells(k).col = j
                    GetEditableCellsByRows.Cells(k).FieldName = m_fpGrid.Sheets(nSheetIndex).Cells(i, j).Tag
                End If
            Next
        Next
        Sheet = Nothing
    End Function

    ''' <summary>
    ''' Column-major twin of GetEditableCellsByRows: for each column given it scans rows top to
    ''' bottom, so the same cells come out in a different order, with the same NumberCellType side
    ''' effect.
    ''' </summary>
    Public Function GetEditableCellsByCols(ByVal nSheetIndex As Integer, ByVal cols() As Integer) As SheetEditableCellInfo
        Dim Sheet As FarPoint.Win.Spread.SheetView = m_fpGrid.Sheets(nSheetIndex)
        Dim i, j, k As Integer
        For Each i In cols
            For j = 0 To Sheet.RowCount - 1
                If Not IsNothing(Sheet.Cells(j, i).Tag) AndAlso Sheet.Cells(j, i).Tag.ToString.Trim <> "" Then
                    If TypeOf Sheet.Cells(j, i).CellType Is FarPoint.Win.Spread.CellType.NumberCellType Then CType(Sheet.Cells(j, i).CellType, FarPoint.Win.Spread.CellType.NumberCellType).MinimumValue = 0
                    If IsNothing(GetEditableCellsByCols.Cells) Then
                        ReDim GetEditableCellsByCols.Cells(0)
                    Else
                        ReDim Preserve GetEditableCellsByCols.Cells(UBound(GetEditableCellsByCols.Cells) + 1)
                    End If
                    k = UBound(GetEditableCellsByCols.Cells)
                    GetEditableCellsByCols.Cells(k).row = j
                    GetEditableCellsByCols.Cells(k).col = i
                    GetEditableCellsByCols.Cells(k).FieldName = m_fpGrid.Sheets(nSheetIndex).Cells(j, i).Tag
                End If
            Next
        Next
        Sheet = Nothing
    End Function

    ''' <summary>
    ''' Copies a Note into the Tag only where the Note is non-blank, so existing Tags on cells with
    ''' blank Notes are kept; this prepares rows for GetEditableCellsByRows.
    ''' </summary>
    Public Sub FromNoteToTag(ByVal nSheetIndex As Integer, ByVal rows() As Integer)
        Dim Sheet As FarPoint.Win.Spread.SheetView = m_fpGrid.Sheets(nSheetIndex)
        Dim i, j As Integer
        For Each i In rows
            For j = 0 To Sheet.ColumnCount - 1
                If Not IsNothing(Sheet.Cells(i, j).Note) AndAlso Sheet.Cells(i, j).Note.ToString.Trim <> "" Then Sheet.Cells(i, j).Tag = Sheet.Cells(i, j).Note
            Next
        Next
        Sheet = Nothing
    End Sub

    ''' <summary>
    ''' Replaces the problem list. It resets old highlights to white, drops entries for two field
    ''' names, colours pink every remaining cell that getCell can locate, and activates the first
    ''' one located. Example: entries for fields A, PLSGXDM and B keep A and B; if only B's cell is
    ''' found, B becomes active and the index becomes 1.
    ''' </summary>
    Public Sub SetModifyActiveCells(ByVal pActiveCells() As ActiveCellInfo)

        ' This early reset is overwritten further down; the final check is what leaves -1 for an
        ' empty list.
        If IsNothing(pActiveCells) OrElse pActiveCells.Length = 0 Then
            m_nModifyCellsInfoIndex = -1
        End If

        Dim i As Integer
        Dim bSelected As Boolean = False

        '### 如新传入的对象有效则 将原有的恢复原色  ###
        If Not IsNothing(m_ModifyCellsInfo) AndAlso m_ModifyCellsInfo.Length > 0 Then
            Dim g_Spread As FarPoint.Win.Spread.FpSpread = m_fpGrid
            Dim pSheet As FarPoint.Win.Spread.SheetView
            Dim pCell As FarPoint.Win.Spread.Cell
            Dim strFieldName As String = ""
            ' Old cells are located again through getCell, so a cell whose Note no longer matches
            ' is not reset to white.
            For i = 0 To m_ModifyCellsInfo.Length - 1
                strFieldName = m_ModifyCellsInfo(i).FeildName
                pSheet = g_Spread.Sheets(m_ModifyCellsInfo(i).SheetIndex)
                pCell = getCell(m_ModifyCellsInfo(i).SheetIndex, m_ModifyCellsInfo(i).DataType, strFieldName)
                If Not IsNothing(pCell) Then
                    pCell.BackColor = System.Drawing.Color.White
                End If
                pSheet = Nothing
            Next
            g_Spread = Nothing
        End If


        '### 更改传入参数 取消管理单位的 和 工业园的 做过处理的  标色及问题 ###
        If Not IsNothing(pActiveCells) Then
            Dim oResult As New ArrayList()
            Dim pActiveCellInfo As ActiveCellInfo
            Dim strFieldName As String = ""
            For Each pActiveCellInfo In pActiveCells
                strFieldName = pActiveCellInfo.FeildName
                If IsNothing(strFieldName) Then strFieldName = ""
                ' The comparison is trimmed and upper-cased, so any casing or padding of these two
                ' names is filtered out; a Nothing field name is treated as empty and kept.
                If strFieldName.Trim.ToUpper = "PLSGXDM" OrElse strFieldName.Trim.ToUpper = "PXXLBDM" Then

                Else
                    oResult.Add(pActiveCellInfo)
                End If
            Next
            ' An empty array passed in also ends here as Nothing, so P_CanCellChange reports True
            ' only for a non-empty list.
            If oResult.Count > 0 Then
                Dim result() As ActiveCellInfo = New ActiveCellInfo(oResult.Count - 1) {}
                oResult.CopyTo(result)
                m_ModifyCellsInfo = result
            Else
                m_ModifyCellsInfo = Nothing
            End If
        Else
            m_ModifyCellsInfo = pActiveCells
        End If
        '### 更改传入参数 取消管理单位的 和 工业园的 做过处理的  标色及问题  ###


        '### 第一个显示的问题  2011-06-29
        If Not IsNothing(m_ModifyCellsInfo) AndAlso m_ModifyCellsInfo.Length > 0 Then
            ' Starts at 0 so F7 has a valid position even when getCell locates none of the cells.
            m_nModifyCellsInfoIndex = 0
            Dim g_Spread As FarPoint.Win.Spread.FpSpread = m_fpGrid
            Dim pSheet As FarPoint.Win.Spread.SheetView
            Dim pCell As FarPoint.Win.Spread.Cell
            Dim strFieldName As String = ""
            For i = 0 To m_ModifyCellsInfo.Length - 1
                strFieldName = m_ModifyCellsInfo(i).FeildName
                pSheet = g_Spread.Sheets(m_ModifyCellsInfo(i).SheetIndex)
                pCell = getCell(m_ModifyCellsInfo(i).SheetIndex, m_ModifyCellsInfo(i).DataType, strFieldName)
                If Not IsNothing(pCell) Then
                    pCell.BackColor = Drawing.Color.Pink
                    ' Only the first located cell switches the active sheet and cell and sets the
                    ' index, so the first F7 press moves to the entry after it.
                    If bSelected = False Then
                        bSelected = True
                        m_nModifyCellsInfoIndex = i
                        m_fpGrid.ActiveSheetIndex = m_ModifyCellsInfo(i).SheetIndex
                        m_fpGrid.ActiveSheet.SetActiveCell(pCell.Row.Index, pCell.Column.Index)
                    End If
                End If
                pSheet = Nothing
            Next
            g_Spread = Nothing
            '### 第一个显示的问题  2011-06-29
        End If

        '如果无问题的时候  将索引赋为-1
        If IsNothing(m_ModifyCellsInfo) OrElse m_ModifyCellsInfo.Length = 0 Then
            m_nModifyCellsInfoIndex = -1
        End If
    End Sub


    ''' <summary>
    ''' True exactly when the last SetModifyActiveCells call kept at least one problem entry.
    ''' </summary>
    Public ReadOnly Property P_CanCellChange() As Boolean
        Get
            If Not IsNothing(m_ModifyCellsInfo) Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Private so the class cannot be built without a grid.
    ''' </summary>
    Private Sub New()
        'This Form can`t be created
    End Sub
    ''' <summary>
    ''' Without ordered rows, InitSpread scans every row of every sheet and both flags stay False,
    ''' so navigation is not restricted.
    ''' </summary>
    Public Sub New(ByVal fpGrid As FarPoint.Win.Spread.FpSpread)
        m_fpGrid = fpGrid
        m_GridOrderEditRows = Nothing
        ' Must be sized before InitSpread, which appends into m_EditableInfo(sheet index).
        ReDim m_EditableInfo(m_fpGrid.Sheets.Count - 1)
        InitSpread()
    End Sub
    ''' <summary>
    ''' Fields are set before InitSpread because it reads the row order and the note flag; the focus
    ''' flag is read later by the handlers.
    ''' </summary>
    Public Sub New(ByVal fpGrid As FarPoint.Win.Spread.FpSpread, ByVal OderEditRows() As GridEditRowInfo, Optional ByVal bOnlyEditableCellCanFocus As Boolean = False, Optional ByVal bAllNoteCellCanEdit As Boolean = False)
        m_fpGrid = fpGrid
        m_GridOrderEditRows = OderEditRows
        m_bAllNoteCellCanEdit = bAllNoteCellCanEdit
        m_bOnlyEditableCellCanFocus = bOnlyEditableCellCanFocus
        ReDim m_EditableInfo(m_fpGrid.Sheets.Count - 1)
        InitSpread()
    End Sub

    ''' <summary>
    ''' Resolves a field name to a cell. The data type picks one of three row lists in
    ''' m_FindCellInfos(nIndex).FCellInfos (DataType.合计 index 0, DataType.中央 1, DataType.地方 2).
    ''' Those rows are scanned left to right for the first cell whose Note equals sFeild, ignoring
    ''' case and surrounding spaces, and Nothing is returned if none matches. m_FindCellInfos must
    ''' already be filled for that sheet.
    ''' </summary>
    Private Function getCell(ByVal nIndex As Integer, ByVal dType As DataType, ByVal sFeild As String) As FarPoint.Win.Spread.Cell
        Dim pSheet As FarPoint.Win.Spread.SheetView = m_fpGrid.Sheets(nIndex)
        Dim sindexs() As Integer


        Select Case dType
            Case DataType.合计
                sindexs = m_FindCellInfos(nIndex).FCellInfos(0).nRows
            Case DataType.中央
                sindexs = m_FindCellInfos(nIndex).FCellInfos(1).nRows
            Case DataType.地方
                sindexs = m_FindCellInfos(nIndex).FCellInfos(2).nRows
        End Select

        Dim i As Integer
        Dim j As Integer
        For Each i In sindexs
            For j = 0 To pSheet.ColumnCount - 1
                If Not IsNothing(pSheet.Cells(i, j).Note) AndAlso CType(pSheet.Cells(i, j).Note, String).Trim.ToLower = sFeild.Trim.ToLower Then
                    Return pSheet.Cells(i, j)
                End If
            Next
        Next
        pSheet = Nothing
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds each sheet's editable list and copies Notes into Tags. With ordered rows, only the
    ''' listed rows are visited, in list order and left to right within each row, so that order
    ''' becomes the Tab and Enter order. Without them, every cell of every sheet is visited. Any
    ''' exception goes to clsManageException, and the lists built so far are kept.
    ''' </summary>
    Private Sub InitSpread()
        Try
            Dim nSheetIndex As Integer
            If Not IsNothing(m_GridOrderEditRows) Then
                Dim pGridEditRowInfo As GridEditRowInfo
                With m_fpGrid
                    ' Several entries for the same sheet append to that sheet's single list.
                    For Each pGridEditRowInfo In m_GridOrderEditRows
                        With .Sheets(pGridEditRowInfo.SheetIndex)
                            Dim i As Integer
                            Dim j As Integer
                            For Each i In pGridEditRowInfo.Rows
                                For j = 0 To .Columns.Count - 1
                                    ' The Tag copy and the clearing of a cell showing × are
                                    ' guarded so that one failing cell does not stop the scan.
                                    Try
                                        .Cells(i, j).Tag = .Cells(i, j).Note
                                        If .Cells(i, j).Text.Trim = "×" Then .Cells(i, j).Text = ""
                                    Catch ex As Exception

                                    End Try
                                    If .Cells(i, j).Locked = False Then
                                        ' With the flag set, only unlocked cells with a non-blank
                                        ' Note are kept; otherwise every unlocked cell is kept,
                                        ' even one with an empty Note.
                                        If m_bAllNoteCellCanEdit Then
                                            If Not IsNothing(.Cells(i, j).Note) AndAlso .Cells(i, j).Note.Trim <> "" Then
                                                ' Grow by one: allocate a single slot when the list
                                                ' is empty, otherwise ReDim Preserve to the old
                                                ' length, then fill the new last slot.
                                                If IsNothing(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells) OrElse m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells.Length = 0 OrElse IsNothing(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(0)) Then
                                                    ReDim m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(0)
                                                Else
                                                    ReDim Preserve m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells.Length)
                                                End If
                                                m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells.Length - 1).row = i
                                                m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells.Length - 1).col = j
                                                m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells.Length - 1).FieldName = .Cells(i, j).Note
                                            End If

                                        Else
                                            If IsNothing(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells) OrElse m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells.Length = 0 OrElse IsNothing(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(0)) Then
                                                ReDim m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(0)
                                            Else
                                                ReDim Preserve m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells.Length)
                                            End If
                                            m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells.Length - 1).row = i
                                            m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells.Length - 1).col = j
                                            m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells.Length - 1).FieldName = .Cells(i, j).Note
                                        End If

                                    Else
                                        ' Locked cells lose their Note here but keep the Tag
                                        ' copied above, so getCell cannot find them while
                                        ' GetEditableCellsByRows still can.
                                        .Cells(i, j).Note = ""
                                    End If
                                Next
                            Next
                            ' Resets this sheet's position to its first editable cell and focuses
                            ' it; this repeats after each entry for the same sheet.
                            If Not IsNothing(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells) AndAlso m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells.Length > 0 AndAlso Not IsNothing(m_EditableInfo(pGridEditRowInfo.SheetIndex).Cells(0)) Then
                                m_EditableInfo(pGridEditRowInfo.SheetIndex).SheetCurrentEditableCellIndex = 0
                                Dim tempIndex As Integer = pGridEditRowInfo.SheetIndex
                                Dim row, col As Integer
                                row = m_EditableInfo(tempIndex).Cells(m_EditableInfo(pGridEditRowInfo.SheetIndex).SheetCurrentEditableCellIndex).row
                                col = m_EditableInfo(tempIndex).Cells(m_EditableInfo(pGridEditRowInfo.SheetIndex).SheetCurrentEditableCellIndex).col
                                .SetActiveCell(row, col, True)
                            End If
                        End With
                    Next
                End With
            Else
                With m_fpGrid
                    For nSheetIndex = 0 To .Sheets.Count - 1
                        With .Sheets(nSheetIndex)
                            Dim i As Integer
                            Dim j As Integer
                            For i = 0 To .RowCount - 1
                                For j = 0 To .Columns.Count - 1
                                    ' This branch copies Tags for every cell but neither clears ×
                                    ' text nor wipes the Notes of locked cells.
                                    .Cells(i, j).Tag = .Cells(i, j).Note
                                    If .Cells(i, j).Locked = False Then
                                        If m_bAllNoteCellCanEdit Then
                                            If Not IsNothing(.Cells(i, j).Note) AndAlso .Cells(i, j).Note.Trim <> "" Then
                                                If IsNothing(m_EditableInfo(nSheetIndex).Cells) OrElse m_EditableInfo(nSheetIndex).Cells.Length = 0 OrElse IsNothing(m_EditableInfo(nSheetIndex).Cells(0)) Then
                                                    ReDim m_EditableInfo(nSheetIndex).Cells(0)
                                                Else
                                                    ReDim Preserve m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).Cells.Length)
                                                End If
                                                m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).Cells.Length - 1).row = i
                                                m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).Cells.Length - 1).col = j
                                                m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).Cells.Length - 1).FieldName = .Cells(i, j).Note
                                            End If

                                        Else
                                            If IsNothing(m_EditableInfo(nSheetIndex).Cells) OrElse m_EditableInfo(nSheetIndex).Cells.Length = 0 OrElse IsNothing(m_EditableInfo(nSheetIndex).Cells(0)) Then
                                                ReDim m_EditableInfo(nSheetIndex).Cells(0)
                                            Else
                                                ReDim Preserve m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).Cells.Length)
                                            End If
                                            m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).Cells.Length - 1).row = i
                                            m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).Cells.Length - 1).col = j
                                            m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).Cells.Length - 1).FieldName = .Cells(i, j).Note
                                        End If
                                    End If
                                Next
                            Next
                            ' Same first-cell focusing as in the ordered branch, done once per
                            ' sheet.
                            If Not IsNothing(m_EditableInfo(nSheetIndex).Cells) AndAlso m_EditableInfo(nSheetIndex).Cells.Length > 0 AndAlso Not IsNothing(m_EditableInfo(nSheetIndex).Cells(0)) Then
                                m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex = 0
                                Dim tempIndex As Integer = nSheetIndex
                                Dim row, col As Integer
                                row = m_EditableInfo(tempIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).row
                                col = m_EditableInfo(tempIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).col
                                .SetActiveCell(row, col, True)
                            End If
                        End With
                    Next
                End With
            End If

        Catch ex As Exception
            clsManageException.ManageException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Focuses a problem cell for F7. The sheet comes from the index, or from SheetName when the
    ''' index is out of range, and the last sheet with that name wins. Within the sheet's list,
    ''' DataType.合计 takes the first cell whose FieldName matches exactly, DataType.中央 the second and
    ''' DataType.地方 the third. Example: matches at positions 4, 17 and 30 give 4, 17 and 30
    ''' respectively. With only two matches, a DataType.地方 entry switches the sheet but leaves the
    ''' cell unchanged.
    ''' </summary>
    Private Sub SetSpreadActiveCell(ByVal cellInfo As ActiveCellInfo)
        Dim i As Integer
        If IsNothing(cellInfo.SheetIndex) OrElse cellInfo.SheetIndex < 0 OrElse cellInfo.SheetIndex > m_fpGrid.Sheets.Count - 1 Then
            For i = 0 To m_fpGrid.Sheets.Count - 1
                If m_fpGrid.Sheets(i).SheetName = cellInfo.SheetName Then
                    cellInfo.SheetIndex = i
                End If
            Next
        End If
        ' If no sheet name matched, the index stays invalid and nothing is focused.
        If Not cellInfo.SheetIndex <= -1 AndAlso cellInfo.SheetIndex < m_fpGrid.Sheets.Count Then
            m_fpGrid.ActiveSheetIndex = cellInfo.SheetIndex
            Dim nDataTypeRepeatIndex As Short = 0
            Dim nModifyCellsInfoIndex As Integer = -1
            Dim j As Integer
            ' The three cases differ only in which match count stops the scan.
            Select Case cellInfo.DataType
                Case DataType.合计
                    For j = 0 To UBound(m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells)
                        If m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells(j).FieldName = cellInfo.FeildName Then
                            nDataTypeRepeatIndex = nDataTypeRepeatIndex + 1
                            If nDataTypeRepeatIndex = 1 Then
                                nModifyCellsInfoIndex = j
                                Exit For
                            End If
                        End If
                    Next
                    If nModifyCellsInfoIndex > -1 Then
                        m_EditableInfo(m_fpGrid.ActiveSheetIndex).SheetCurrentEditableCellIndex = nModifyCellsInfoIndex
                        Dim row, col As Integer
                        row = m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells(nModifyCellsInfoIndex).row
                        col = m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells(nModifyCellsInfoIndex).col
                        m_fpGrid.ActiveSheet.SetActiveCell(row, col)
                    End If
                Case DataType.中央
                    For j = 0 To UBound(m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells)
                        If m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells(j).FieldName = cellInfo.FeildName Then
                            nDataTypeRepeatIndex = nDataTypeRepeatIndex + 1
                            If nDataTypeRepeatIndex = 2 Then
                                nModifyCellsInfoIndex = j
                                Exit For
                            End If
                        End If
                    Next
                    If nModifyCellsInfoIndex > -1 Then
                        m_EditableInfo(m_fpGrid.ActiveSheetIndex).SheetCurrentEditableCellIndex = nModifyCellsInfoIndex
                        Dim row, col As Integer
                        row = m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells(nModifyCellsInfoIndex).row
                        col = m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells(nModifyCellsInfoIndex).col
                        m_fpGrid.ActiveSheet.SetActiveCell(row, col)
                    End If
                Case DataType.地方
                    For j = 0 To UBound(m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells)
                        If m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells(j).FieldName = cellInfo.FeildName Then
                            nDataTypeRepeatIndex = nDataTypeRepeatIndex + 1
                            If nDataTypeRepeatIndex = 3 Then
                                nModifyCellsInfoIndex = j
                                Exit For
                            End If
                        End If
                    Next
                    If nModifyCellsInfoIndex > -1 Then
                        m_EditableInfo(m_fpGrid.ActiveSheetIndex).SheetCurrentEditableCellIndex = nModifyCellsInfoIndex
                        Dim row, col As Integer
                        row = m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells(nModifyCellsInfoIndex).row
                        col = m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells(nModifyCellsInfoIndex).col
                        m_fpGrid.ActiveSheet.SetActiveCell(row, col)
                    End If

            End Select


        End If
    End Sub

    ''' <summary>
    ''' Moves focus after a key. Enter, Tab and Right step forward through the editable list, while
    ''' Left and Shift+Tab step back. Up and Down search other listed rows for a cell under the
    ''' current column, and F7 goes to the next problem cell. Stepping and row search happen only
    ''' when m_bOnlyEditableCellCanFocus is set, and errors go to clsManageException.
    ''' </summary>
    Public Sub fpGrid_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_fpGrid.KeyUp

        Try


            If e.KeyCode = Keys.Enter OrElse _
             (e.KeyCode = Keys.Tab AndAlso e.Shift = False) OrElse _
             e.KeyCode = Keys.Right Then
                If m_bOnlyEditableCellCanFocus AndAlso Not IsNothing(m_EditableInfo(m_fpGrid.ActiveSheetIndex)) Then
                    Dim nSheetIndex As Integer = m_fpGrid.ActiveSheetIndex
                    If Not IsNothing(m_EditableInfo(nSheetIndex).Cells) Then
                        ' Wraps past the end: with 5 cells, index 4 becomes 0.
                        m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex = IIf(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex + 1 >= UBound(m_EditableInfo(nSheetIndex).Cells) + 1, 0, m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex + 1)
                        m_fpGrid.ActiveSheet.SetActiveCell(m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).row, m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).col, True)
                    End If
                End If

                ' Enter and Tab open the newly focused cell for editing; Right closes any editor.
                If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab Then
                    m_fpGrid.StartCellEditing(e, False)
                Else
                    m_fpGrid.StopCellEditing()
                End If
            ElseIf e.KeyCode = Keys.Left OrElse (e.KeyCode = Keys.Tab AndAlso e.Shift = True) Then
                If m_bOnlyEditableCellCanFocus AndAlso Not IsNothing(m_EditableInfo(m_fpGrid.ActiveSheetIndex)) Then
                    Dim nSheetIndex As Integer = m_fpGrid.ActiveSheetIndex
                    If Not IsNothing(m_EditableInfo(nSheetIndex).Cells) Then
                        ' Wraps below zero: index 0 becomes the last index.
                        m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex = IIf(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex = 0, UBound(m_EditableInfo(nSheetIndex).Cells), m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex - 1)
                        m_fpGrid.ActiveSheet.SetActiveCell(m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).row, m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).col, True)
                    End If
                End If
                ' Only Shift+Tab reaches this test as Tab, and it opens the editor; Left closes
                ' it.
                If e.KeyCode = Keys.Tab Then
                    m_fpGrid.StartCellEditing(e, False)
                Else
                    m_fpGrid.StopCellEditing()
                End If
            ElseIf e.KeyCode = Keys.Down Then
                If m_bOnlyEditableCellCanFocus Then   '光标测试无法进入可编辑的单元格
                    If Not IsNothing(m_EditableInfo(m_fpGrid.ActiveSheetIndex)) Then
                        Dim nSheetIndex As Integer
                        nSheetIndex = m_fpGrid.ActiveSheetIndex
                        ' Needs the ordered rows; m_GridOrderEditRows is indexed by the active
                        ' sheet index, so entry n must describe sheet n.
                        If Not IsNothing(m_EditableInfo(nSheetIndex).Cells) AndAlso Not IsNothing(m_GridOrderEditRows) Then
                            Dim sRow, sCol, sNextRow, idx As Integer
                            sRow = m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).row
                            sCol = m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).col
                            Dim tempIndex As Integer = m_fpGrid.ActiveSheetIndex
                            idx = Array.IndexOf(m_GridOrderEditRows(tempIndex).Rows, sRow)
                            ' The next candidate is the next physical row, not the next listed
                            ' one, and it wraps to the first listed row after the last. Example:
                            ' listed rows {3, 4, 7} starting from row 4 try 5, 6, 7, then 3, and
                            ' stop back at 4.
                            If sRow = m_GridOrderEditRows(tempIndex).Rows(UBound(m_GridOrderEditRows(tempIndex).Rows)) Then
                                sNextRow = m_GridOrderEditRows(tempIndex).Rows(0)
                            Else
                                sNextRow = m_GridOrderEditRows(tempIndex).Rows(idx) + 1
                            End If
                            Dim nStartIndex As Integer = m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex
                            Dim bSearched As Boolean = (sNextRow <> sRow)
                            ' Each listed candidate row is scanned in list order, and every entry
                            ' is made active in turn so that ActiveCell.ColumnSpan is that entry's
                            ' span. The first entry on the row whose span reaches the starting
                            ' column wins.
                            Do Until sNextRow = sRow
                                If Array.IndexOf(m_GridOrderEditRows(m_fpGrid.ActiveSheetIndex).Rows, sNextRow) > -1 Then
                                    Dim i As Integer
                                    For i = 0 To UBound(m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells)
                                        m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex = i
                                        m_fpGrid.ActiveSheet.SetActiveCell(m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).row, m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).col, True)
                                        If m_EditableInfo(nSheetIndex).Cells(i).col + _
                                           Me.m_fpGrid.ActiveSheet.ActiveCell.ColumnSpan - 1 >= sCol AndAlso _
                                           m_EditableInfo(nSheetIndex).Cells(i).row = sNextRow Then
                                            Exit Do
                                        End If
                                    Next
                                    ' No match on this row: the active cell stays on the last list
                                    ' entry while the search moves on.
                                    With m_GridOrderEditRows(m_fpGrid.ActiveSheetIndex)
                                        If sNextRow = .Rows(UBound(.Rows)) Then
                                            sNextRow = .Rows(0)
                                        Else
                                            sNextRow = sNextRow + 1
                                        End If
                                    End With
                                Else
                                    With m_GridOrderEditRows(m_fpGrid.ActiveSheetIndex)
                                        If sNextRow = .Rows(UBound(.Rows)) Then
                                            sNextRow = .Rows(0)
                                        Else
                                            sNextRow = sNextRow + 1
                                        End If
                                    End With
                                End If
                            Loop
                            ' A full circle without a match restores the starting index and cell.
                            ' bSearched is False only when the sole listed row is the current one
                            ' and nothing was scanned.
                            If bSearched AndAlso sNextRow = sRow Then
                                m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex = nStartIndex
                                m_fpGrid.ActiveSheet.SetActiveCell(sRow, sCol, True)
                            End If
                        End If
                    End If
                End If
            ElseIf e.KeyCode = Keys.Up Then
                ' Mirror of Down: candidates move to the previous physical row, wrapping from the
                ' first listed row to the last, and the same span test picks the cell.
                If m_bOnlyEditableCellCanFocus Then
                    If Not IsNothing(m_EditableInfo(m_fpGrid.ActiveSheetIndex)) Then
                        Dim nSheetIndex As Integer = m_fpGrid.ActiveSheetIndex
                        If Not IsNothing(m_EditableInfo(nSheetIndex).Cells) AndAlso Not IsNothing(m_GridOrderEditRows) Then
                            Dim sRow, sNextRow, sNextCol, idx As Integer
                            sRow = m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).row
                            sNextCol = m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).col

                            Dim tempIndex As Integer = m_fpGrid.ActiveSheetIndex
                            idx = Array.IndexOf(m_GridOrderEditRows(tempIndex).Rows, sRow)
                            If sRow = m_GridOrderEditRows(tempIndex).Rows(0) Then
                                sNextRow = m_GridOrderEditRows(tempIndex).Rows(UBound(m_GridOrderEditRows(tempIndex).Rows))
                            Else
                                sNextRow = m_GridOrderEditRows(tempIndex).Rows(idx) - 1
                            End If
                            Do Until sNextRow = sRow
                                If Array.IndexOf(m_GridOrderEditRows(m_fpGrid.ActiveSheetIndex).Rows, sNextRow) > -1 Then
                                    Dim i As Integer
                                    For i = 0 To UBound(m_EditableInfo(m_fpGrid.ActiveSheetIndex).Cells)
                                        m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex = i
                                        m_fpGrid.ActiveSheet.SetActiveCell(m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).row, m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).col, True)
                                        If m_EditableInfo(nSheetIndex).Cells(i).col + _
                                           Me.m_fpGrid.ActiveSheet.ActiveCell.ColumnSpan - 1 >= sNextCol AndAlso _
                                           m_EditableInfo(nSheetIndex).Cells(i).row = sNextRow Then
                                            Exit Do
                                        End If
                                    Next
                                    With m_GridOrderEditRows(m_fpGrid.ActiveSheetIndex)
                                        If sNextRow = .Rows(0) Then
                                            sNextRow = .Rows(UBound(.Rows))
                                        Else
                                            sNextRow = sNextRow - 1
                                        End If
                                    End With
                                Else
                                    With m_GridOrderEditRows(m_fpGrid.ActiveSheetIndex)
                                        If sNextRow = .Rows(0) Then
                                            sNextRow = .Rows(UBound(.Rows))
                                        Else
                                            sNextRow = sNextRow - 1
                                        End If
                                    End With
                                End If
                            Loop
                        End If
                    End If
                End If
            ElseIf e.KeyCode = Keys.F7 Then              ' 每次按下F7移动到下一个问题所在的单元格
                If Not IsNothing(m_ModifyCellsInfo) AndAlso m_ModifyCellsInfo.Length > 0 Then

                    ' Wraps to 0 past the last entry or from -1. Example: with 3 entries, index 2
                    ' becomes 0.
                    If m_nModifyCellsInfoIndex < 0 OrElse m_nModifyCellsInfoIndex >= m_ModifyCellsInfo.Length - 1 Then
                        m_nModifyCellsInfoIndex = 0
                    Else
                        m_nModifyCellsInfoIndex = m_nModifyCellsInfoIndex + 1
                    End If
                    ' Focus goes through SetSpreadActiveCell, which finds cells by FieldName in
                    ' the editable list, while highlighting used getCell and Notes.
                    SetSpreadActiveCell(m_ModifyCellsInfo(m_nModifyCellsInfoIndex))


                End If
            End If
        Catch ex As Exception
            clsManageException.ManageException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps mouse focus on editable cells: a click on a listed cell makes it current, and a click
    ''' elsewhere snaps back to the current list entry.
    ''' </summary>
    Private Sub fpGrid_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_fpGrid.MouseUp
        Try
            If m_bOnlyEditableCellCanFocus Then
                If Not IsNothing(m_EditableInfo) Then

                    Dim bSelected As Boolean = False
                    Dim nSheetIndex As Integer = m_fpGrid.ActiveSheetIndex
                    If Not IsNothing(m_EditableInfo(nSheetIndex).Cells) Then
                        Dim i As Integer
                        For i = 0 To UBound(m_EditableInfo(nSheetIndex).Cells)
                            If m_EditableInfo(nSheetIndex).Cells(i).row = m_fpGrid.ActiveSheet.ActiveCell.Row.Index AndAlso m_EditableInfo(nSheetIndex).Cells(i).col = m_fpGrid.ActiveSheet.ActiveCell.Column.Index Then
                                bSelected = True
                                m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex = i
                                Exit For
                            End If
                        Next
                        If bSelected = False Then
                            m_fpGrid.ActiveSheet.SetActiveCell(m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).row, m_EditableInfo(nSheetIndex).Cells(m_EditableInfo(nSheetIndex).SheetCurrentEditableCellIndex).col, True)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            clsManageException.ManageException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Per-sheet row lists by data type, read only by getCell; the caller assigns it, and it must
    ''' be set before SetModifyActiveCells runs.
    ''' </summary>
    Public m_FindCellInfos() As FindSheetInfo


End Class
End Namespace

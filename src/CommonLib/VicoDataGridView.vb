' A DataGridView subclass that fixes the grid's look, paints its own column headers, and sets up
' the editing controls of several custom column types each time editing starts.
' EditingControlShowing sends each cell type to a Process method, which copies column settings
' into the editor, binds lists and moves column event subscriptions onto the column being edited.
' For dynamic combo columns, RefreshComboBoxEditingControl is attached when editing starts and
' detached in CellEndEdit. ComboBoxSelectedIndexChangedHandler writes a picked item back to the
' cell, and CurrentCellDirtyStateChanged commits it at once. ProcessCmdKey remaps Enter,
' Shift+Enter, Up, Down and the clipboard keys, and swallows Delete and Escape when no cell is
' being edited.
Imports VicoLib
Namespace CommonLib
Public Class VicoDataGridView
    Inherits DataGridView

    ''' <summary>
    ''' Row height and column width are left to the caller. Header height is fixed at 24 pixels, and
    ''' neither users nor auto-size may change it. Deleting rows through the grid is also turned
    ''' off.
    ''' </summary>
    Public Sub New()
        Me.BackgroundColor = Color.FromArgb(244, 244, 246)
        Me.RowsDefaultCellStyle.SelectionBackColor = Color.FromArgb(116, 132, 155)
        ' The header font set here is what CellPainting draws header text with. It falls back to a
        ' 10.5-point font only if this style's Font is Nothing.
        Me.ColumnHeadersDefaultCellStyle.Font = New Font("SimSun", 12, FontStyle.Regular)
        Me.DefaultCellStyle.Font = New Font("SimSun", 10.5, FontStyle.Regular)
        Me.AllowUserToDeleteRows = False
        Me.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.ColumnHeadersHeight = 24
        Me.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        Me.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        '考虑到数据量大的情况下，控件闪烁和延迟太大，使用双缓冲解决方案
        Me.DoubleBuffered = True
    End Sub
#Region "Api"
    ''' <summary>
    ''' Finds a child window of a given window class. ProcessDynamicComboBoxEditingControl uses it
    ''' to reach the "Edit" text box inside the combo editor.
    ''' </summary>
    <Runtime.InteropServices.DllImport("user32.dll")> _
    Private Shared Function FindWindowEx(ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr

    End Function
#End Region

#Region "Property"
    Private m_isEnterKeyPressed As Boolean = False
    Private m_isLeftKeyPressed As Boolean = False
    Private m_isRightKeyPressed As Boolean = False
    Public Property IsEnterKeyPressed() As Boolean
        Get
            Return m_isEnterKeyPressed
        End Get
        Set(ByVal value As Boolean)
            m_isEnterKeyPressed = value
        End Set
    End Property

    Public Property IsLeftKeyPressed() As Boolean
        Get
            Return m_isLeftKeyPressed
        End Get
        Set(ByVal value As Boolean)
            m_isLeftKeyPressed = value
        End Set
    End Property

    Public Property IsRightKeyPressed() As Boolean
        Get
            Return m_isRightKeyPressed
        End Get
        Set(ByVal value As Boolean)
            m_isRightKeyPressed = value
        End Set
    End Property
    ''' <summary>
    ''' Fill colour for every header cell painted in CellPainting, including the top-left corner
    ''' cell. Only CellPainting reads it, so setting the property changes nothing until the header
    ''' is repainted.
    ''' </summary>
    Private m_columnHeaderBackColor = Color.FromArgb(200, 203, 210)
    Public Property ColumnHeaderBackColor() As Color
        Get
            Return m_columnHeaderBackColor
        End Get
        Set(ByVal value As Color)
            m_columnHeaderBackColor = value
        End Set
    End Property
    Private m_columnHeaderForeColor = Color.Black
    Public Property ColumnHeaderForeColor() As Color
        Get
            Return m_columnHeaderForeColor
        End Get
        Set(ByVal value As Color)
            m_columnHeaderForeColor = value
        End Set
    End Property

    Private m_bMouseRightClickSelectRow As Boolean = False
    ''' <summary>
    ''' When True, VicoDataGridView_MouseClick moves the current cell to a right-clicked data cell.
    ''' Header cells are never selected this way.
    ''' </summary>
    Public Property MouseRightClickSelectRow() As Boolean
        Get
            Return m_bMouseRightClickSelectRow
        End Get
        Set(ByVal value As Boolean)
            m_bMouseRightClickSelectRow = value
        End Set
    End Property
    ''' <summary>
    ''' 当使用快捷键钻测，是否接受Esc键退出，不进行保存
    ''' </summary>
    Private m_bProcessEscAndEnter As Boolean = True
    ''' <summary>
    ''' Read by ProcessCmdKey. When False, both Escape and Enter go straight to the base handler,
    ''' which skips the Escape swallowing and the Enter-as-Tab remapping.
    ''' </summary>
    Public Property ProcessEscAndEnter() As Boolean
        Get
            Return m_bProcessEscAndEnter
        End Get
        Set(ByVal value As Boolean)
            m_bProcessEscAndEnter = value
        End Set
    End Property

    ''' <summary>
    ''' Applied in CellPainting to both sides of the header text rectangle. A negative value widens
    ''' the rectangle on each side by its size. With the default -3, a header 80 pixels wide at
    ''' X=100 gets a text area 86 pixels wide starting at X=97.
    ''' </summary>
    Private m_nHeaderTextLeftMargin As Integer = -3
    ''' <summary>
    ''' 获取或设置绘制列标题时,文本左侧边距
    ''' </summary>
    <System.ComponentModel.Description("获取或设置绘制列标题时,文本左侧边距")> _
    Public Property HeaderTextLeftMargin() As Integer
        Get
            Return m_nHeaderTextLeftMargin
        End Get
        Set(ByVal value As Integer)
            m_nHeaderTextLeftMargin = value
        End Set
    End Property

    Private m_bClickMultiSelect As Boolean = False '是否支持单击多选  为了 手术室手术安全核查
    ''' <summary>
    ''' 是否支持单击多选（模拟Ctrl多选效果）
    ''' </summary>
    <System.ComponentModel.Description("是否支持单击多选（模拟Ctrl多选效果）")> _
    Public Property ClickMultiSelect() As Boolean
        Get
            Return m_bClickMultiSelect
        End Get
        Set(ByVal value As Boolean)
            m_bClickMultiSelect = value
        End Set
    End Property

    ''' <summary>
    ''' Win32 virtual key code for the Ctrl key, and the keybd_event flags for pressing and
    ''' releasing it. OnCellMouseDown uses these to fake a held Ctrl key.
    ''' </summary>
    Private Const VK_CONTROL = &H11
    Private Const KEYEVENTF_KEYDOWN = &H0
    Private Const KEYEVENTF_KEYUP = &H2

    ''' <summary>
    ''' keybd_event injects a synthetic key event into the system input stream. MapVirtualKey with
    ''' map type 0 turns the virtual key into the scan code that keybd_event expects.
    ''' </summary>
    Private Declare Sub keybd_event Lib "user32.dll" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As UInteger, ByVal dwExtraInfo As UInteger)
    Private Declare Function MapVirtualKey Lib "user32.dll" (ByVal wCode As Byte, ByVal wMap As Integer) As Byte

#End Region

#Region "private method"
    ''' <summary>
    ''' Returns the top-left point where the text should be drawn inside border. The text is
    ''' measured with a 2000 by 2000 layout limit. Example: border X=10, Width=100 and text width 40
    ''' gives x = 10 + (100 - 40) / 2 = 40. When the text is at least as wide or tall as the border,
    ''' that axis falls back to the border's X or Y instead of going negative.
    ''' </summary>
    Private Function GetTextPosition(ByVal border As Rectangle, ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal alignment As ContentAlignment) As Point
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim sizeSrc As SizeF = New SizeF
        Dim sizeF2000x2000 As SizeF = New SizeF(2000, 2000)
        sizeSrc = g.MeasureString(text, font, sizeF2000x2000)
        Select Case alignment
            Case ContentAlignment.MiddleCenter
                If sizeSrc.Width >= border.Width Then
                    x = border.X
                Else
                    x = CInt(border.X + (border.Width - sizeSrc.Width) / 2)
                End If
                If sizeSrc.Height >= border.Height Then
                    y = border.Y
                Else
                    y = CInt(border.Y + (border.Height - sizeSrc.Height) / 2)
                End If
                Return New Point(x, y)
            Case ContentAlignment.MiddleRight
                ' Right alignment does no clamping. Text wider than the border gets an x left of
                ' border.X.
                x = CInt(border.X + border.Width - sizeSrc.Width)
                If sizeSrc.Height >= border.Height Then
                    y = border.Y
                Else
                    y = CInt(border.Y + (border.Height - sizeSrc.Height) / 2)
                End If
                Return New Point(x, y)
            ' Every alignment other than MiddleRight is treated exactly like MiddleCenter.
            Case Else
                If sizeSrc.Width >= border.Width Then
                    x = border.X
                Else
                    x = CInt(border.X + (border.Width - sizeSrc.Width) / 2)
                End If
                If sizeSrc.Height >= border.Height Then
                    y = border.Y
                Else
                    y = CInt(border.Y + (border.Height - sizeSrc.Height) / 2)
                End If
                Return New Point(x, y)
        End Select
    End Function
    ''' <summary>
    ''' Reads a public instance property by name through reflection. It returns Nothing when the
    ''' object or the name is Nothing, or when the type has no such property. Both CellFormatting
    ''' and the combo handlers use it to read DisplayMember and ValueMember values from list items
    ''' of any type.
    ''' </summary>
    Private Function GetMemberValue(ByVal objCurrent As Object, ByVal propName As String) As Object
        Dim vlue As Object
        If objCurrent Is Nothing Then
            Return Nothing
        End If
        If propName Is Nothing Then
            Return Nothing
        End If
        Dim prti As Reflection.PropertyInfo = Nothing
        ' Type.GetProperty matches the name with case sensitivity. A DisplayMember or ValueMember
        ' that differs from the property only in case therefore yields Nothing.
        prti = objCurrent.GetType().GetProperty(propName)
        If prti Is Nothing Then
            Return Nothing
        End If
        vlue = prti.GetValue(objCurrent, Nothing)
        Return vlue
    End Function
#End Region

#Region "Handle Event"
    ''' <summary>
    ''' Undoes the AddHandler done in ProcessDynamicComboBoxEditingControl. After editing ends,
    ''' value changes on the column no longer push text into the shared editing control.
    ''' </summary>
    Private Sub VicoDataGridView_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Me.CellEndEdit
        If TypeOf Me.Columns(e.ColumnIndex) Is DataGridViewDynamicComboBoxColumn Then
            RemoveHandler CType(Me.Columns(e.ColumnIndex), DataGridViewDynamicComboBoxColumn).ValueChanged, AddressOf RefreshComboBoxEditingControl
        End If
    End Sub

    ''' <summary>
    ''' For dynamic combo cells, it keeps CurrentCellObjectValue and CurrentItem in line with the
    ''' displayed text each time the cell is formatted. cell.Value holds the display text, and these
    ''' two fields hold the matching ValueMember value and source item.
    ''' </summary>
    Private Sub VicoDataGridView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles Me.CellFormatting
        If e.RowIndex >= 0 Then
            If e.ColumnIndex < 0 Then
                Exit Sub
            End If
            Dim colType As Type = Nothing
            colType = Me.Columns(e.ColumnIndex).GetType
            Dim cellType As Type = Nothing
            ' This is an exact type test. A class derived from DataGridViewDynamicComboBoxColumn
            ' does not pass it, so its cells get no default value and no lookup.
            If colType IsNot GetType(DataGridViewDynamicComboBoxColumn) Then
                Exit Sub
            End If
            Dim cell As DataGridViewDynamicComboBoxCell = TryCast(Me.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewDynamicComboBoxCell)
            If cell Is Nothing Then
                Exit Sub
            End If
            If cell.OwningDynamicComboBoxColumn Is Nothing Then
                Exit Sub
            End If
            ' An empty cell takes the column's DefaultValue, but only when that value is neither
            ' Nothing nor an empty string. Because this happens during formatting, it writes into
            ' the underlying value the first time the cell is painted.
            If cell.Value Is Nothing OrElse cell.Value Is DBNull.Value Then
                If cell.OwningDynamicComboBoxColumn.DefaultValue IsNot Nothing AndAlso cell.OwningDynamicComboBoxColumn.DefaultValue <> String.Empty Then
                    cell.Value = cell.OwningDynamicComboBoxColumn.DefaultValue
                End If
            End If
            If cell.OwningDynamicComboBoxColumn.DataSource Is Nothing Then
                Exit Sub
            End If
            Dim memberValueDisplayLastOne As Object = Nothing
            cell.CurrentCellObjectValue = Nothing
            cell.CurrentItem = Nothing
            ' Both fields are cleared first so they never keep a stale match. The loop stops at
            ' the first item whose display value equals cell.Value, and Object.Equals requires the
            ' same type. A cell holding the string "1" does not match an item whose display
            ' property is the Integer 1. If nothing matches, both fields stay Nothing.
            For Each oItem As Object In cell.OwningDynamicComboBoxColumn.DataSource
                memberValueDisplayLastOne = Me.GetMemberValue(oItem, cell.OwningDynamicComboBoxColumn.DisplayMember)
                If Object.Equals(cell.Value, memberValueDisplayLastOne) Then
                    cell.CurrentCellObjectValue = Me.GetMemberValue(oItem, cell.OwningDynamicComboBoxColumn.ValueMember)
                    cell.CurrentItem = oItem
                    Exit Sub
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' A handler for the owning column's ValueChanged event while a cell of that column is being
    ''' edited. It only rewrites the editor's text when the change belongs to the row the editor is
    ''' on. Nothing or DBNull clears the text.
    ''' </summary>
    Private Sub RefreshComboBoxEditingControl(ByVal sender As Object, ByVal e As ValueChangedEventArgs)
        If e.Cell Is Nothing Then
            Exit Sub
        End If
        If e.ComboBoxEditingControl Is Nothing Then
            Exit Sub
        End If
        If e.ComboBoxEditingControl.EditingControlRowIndex = e.Cell.RowIndex Then
            If e.Value Is Nothing OrElse e.Value Is DBNull.Value Then
                CType(e.ComboBoxEditingControl, DataGridViewDynamicComboxEditingControl).Text = String.Empty
            Else
                CType(e.ComboBoxEditingControl, DataGridViewDynamicComboxEditingControl).Text = e.Value.ToString
            End If
        End If
    End Sub


    ''' <summary>
    ''' The row that was current before the last CurrentCellChanged. It is kept so that row's cells
    ''' can be repainted once the row is no longer current.
    ''' </summary>
    Dim m_clsPreviousRow As DataGridViewRow = Nothing
    ''' <summary>
    ''' Prepares the combo editor, which the grid reuses for every dynamic combo cell, so every
    ''' setting is reset here for the cell about to be edited. Order matters: the
    ''' SelectedIndexChanged handler is detached before the list is rebound and the selection is
    ''' restored, and reattached only at the end. Without this, the index changes caused by binding
    ''' would be written back into the cell as if the user had picked them.
    ''' </summary>
    Private Sub ProcessDynamicComboBoxEditingControl(ByVal cell As DataGridViewDynamicComboBoxCell, ByVal ctl As DataGridViewDynamicComboxEditingControl)
        If cell Is Nothing Then
            Exit Sub
        End If
        If ctl Is Nothing Then
            Exit Sub
        End If
        If cell.OwningDynamicComboBoxColumn Is Nothing Then
            Exit Sub
        End If
        ' BeforeEditingControlShowing is raised before any setting is applied. Listeners can
        ' change the column, for example its DataSource, and still see that change used below.
        cell.OwningDynamicComboBoxColumn.RaiseBeforeEditingControlShowing(ctl, New BeforeEditingControlShowingEventArgs(cell))
        ' The handler is first removed from every dynamic combo column, which is harmless where it
        ' isn't attached. It is then added only to the owning column, so moving the edit between
        ' columns never leaves the editor listening to two columns.
        For Each oCol As DataGridViewColumn In cell.DataGridView.Columns
            If TypeOf oCol Is DataGridViewDynamicComboBoxColumn Then
                RemoveHandler CType(oCol, DataGridViewDynamicComboBoxColumn).ValueChanged, AddressOf RefreshComboBoxEditingControl
            End If
        Next
        AddHandler cell.OwningDynamicComboBoxColumn.ValueChanged, AddressOf RefreshComboBoxEditingControl

        ' A non-editable column uses DropDownList, where only list items can be chosen. An
        ' editable column uses DropDown with free text, limited by the numeric and length rules
        ' copied from the column.
        If cell.OwningDynamicComboBoxColumn.Editable = False Then
            CType(ctl, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList
            ctl.TextLanguage = cell.OwningDynamicComboBoxColumn.TextLanguage
        Else
            CType(ctl, ComboBox).DropDownStyle = ComboBoxStyle.DropDown
            With cell.OwningDynamicComboBoxColumn
                ctl.DecimalPoint = .DecimalPoint
                ctl.KeyStrokes = .KeyStrokes
                ctl.MinusSign = .MinusSign
                ctl.MaxByteLength = .MaxByteLength
                ctl.MaximumNum = .MaximumNum
                ctl.MinimumNum = .MinimumNum
                ctl.TextLanguage = .TextLanguage
            End With
        End If
        ctl.IsInDataGridView = True
        ' The combo's inner Edit window is subclassed only when FindWindowEx finds one. That
        ' window exists only in DropDown style, so for DropDownList the handle is zero and nothing
        ' is assigned.
        Dim SubLHandle As SubclassHWND = New SubclassHWND(CType(ctl, ExtendedComboBox))
        Dim EditL As IntPtr = FindWindowEx(CType(ctl, CommonLib.DataGridViewDynamicComboxEditingControl).Handle, New IntPtr(0), "Edit", Nothing)
        If EditL <> IntPtr.Zero Then
            SubLHandle.AssignHandle(EditL)
        End If

        '设置数据源
        RemoveHandler CType(ctl, ComboBox).SelectedIndexChanged, AddressOf ComboBoxSelectedIndexChangedHandler
        ' The previous cell's binding is cleared before the new one is set. If neither source
        ' below qualifies, the editor stays empty.
        CType(ctl, ComboBox).DataSource = Nothing
        CType(ctl, ComboBox).DisplayMember = Nothing
        CType(ctl, ComboBox).ValueMember = Nothing
        CType(ctl, ComboBox).Items.Clear()
        Dim selectedIndex As Integer = -1
        ' The column's list takes priority over the cell's own list. Either list is used only when
        ' its DisplayMember is not empty.
        If cell.OwningDynamicComboBoxColumn.DataSource IsNot Nothing AndAlso String.IsNullOrEmpty(cell.OwningDynamicComboBoxColumn.DisplayMember) = False Then
            CType(ctl, ComboBox).DataSource = cell.OwningDynamicComboBoxColumn.DataSource
            CType(ctl, ComboBox).DisplayMember = cell.OwningDynamicComboBoxColumn.DisplayMember
            CType(ctl, ComboBox).ValueMember = cell.OwningDynamicComboBoxColumn.ValueMember
        ElseIf cell.DataSource IsNot Nothing AndAlso String.IsNullOrEmpty(cell.DisplayMember) = False Then
            CType(ctl, ComboBox).DataSource = cell.DataSource
            CType(ctl, ComboBox).DisplayMember = cell.DisplayMember
            CType(ctl, ComboBox).ValueMember = cell.ValueMember
        End If

        '设置显示
        CType(ctl, ComboBox).SelectedIndex = -1
        ' The selection is reset before the matching index is searched for. With no match and no
        ' value, the editor therefore shows nothing from the previous cell.
        CType(ctl, ComboBox).SelectedIndex = -1
        If cell.Value IsNot Nothing AndAlso cell.Value IsNot DBNull.Value Then
            Dim ix As Integer = 0
            Dim memberValueDisplay As Object
            ' Items are matched by their display member against cell.Value with Equals, so the
            ' types must agree. The index of the first match becomes the selection. This search
            ' runs only when a list with a DisplayMember is bound.
            If (CType(ctl, ComboBox).DataSource IsNot Nothing AndAlso String.IsNullOrEmpty(CType(ctl, ComboBox).DisplayMember) = False) Then
                For Each oItem As Object In CType(ctl, ComboBox).Items
                    memberValueDisplay = Me.GetMemberValue(oItem, CType(ctl, ComboBox).DisplayMember)
                    If cell.Value.Equals(memberValueDisplay) Then
                        selectedIndex = ix
                        Exit For
                    Else
                        ix += 1
                    End If
                Next
            End If
        End If
        If selectedIndex >= 0 Then
            CType(ctl, ComboBox).SelectedIndex = selectedIndex
        Else
            ' No list item matched, but the cell has a value. An editable combo shows the value as
            ' free text. A DropDownList cannot show text that isn't one of its items, so the value
            ' goes to StatusText instead.
            If cell.Value IsNot Nothing AndAlso cell.Value IsNot DBNull.Value Then
                If CType(ctl, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then
                    CType(ctl, ComboBox).Text = cell.Value.ToString
                ElseIf CType(ctl, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList Then
                    ctl.StatusText = cell.Value.ToString
                End If
            Else
                ctl.StatusText = String.Empty
                CType(ctl, ComboBox).Text = String.Empty
            End If
        End If
        ' Reattaching here means that only later selection changes, made by the user or by code
        ' after setup, reach ComboBoxSelectedIndexChangedHandler.
        AddHandler CType(ctl, ComboBox).SelectedIndexChanged, AddressOf ComboBoxSelectedIndexChangedHandler

    End Sub

    ''' <summary>
    ''' The grid reuses one text box editor across cells, so every input rule, the alignment and the
    ''' editability are copied from the owning column on each edit start. A value of Nothing or
    ''' DBNull shows as empty text.
    ''' </summary>
    Private Sub ProcessExtendedTextBoxEditingControl(ByVal cell As DataGridViewExtendedTextBoxCell, ByVal ctl As DataGridViewExtendedTextBoxEditingControl)
        If cell Is Nothing Then
            Exit Sub
        End If
        If ctl Is Nothing Then
            Exit Sub
        End If
        If cell.OwningExtendedTextBoxColumn Is Nothing Then
            Exit Sub
        End If

        With cell.OwningExtendedTextBoxColumn
            ctl.DecimalPoint = .DecimalPoint
            ctl.KeyStrokes = .KeyStrokes
            ctl.MinusSign = .MinusSign
            ctl.MaxByteLength = .MaxByteLength
            ctl.MaximumNum = .MaximumNum
            ctl.MinimumNum = .MinimumNum
            ctl.TextLanguage = .TextLanguage
            ctl.TextAlign = .TextAlign
            ctl.Editable = .Editable
            ctl.AllowRightMenu = .AllowRightMenu
        End With
        If cell.Value IsNot Nothing AndAlso cell.Value IsNot DBNull.Value Then
            ctl.Text = cell.Value.ToString
        Else
            ctl.Text = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Prepares the dictionary text box editor for a shortcut cell. It copies the lookup settings
    ''' from the owning column, shows the cell value as DictionaryText, and then moves the editor's
    ''' five events so they are raised only through the owning column. It exits early when the cell,
    ''' the editor or the owning column is Nothing.
    ''' </summary>
    Private Sub ProcessShortCutTextBoxEditingControl(ByVal cell As DataGridViewShortCutCell, ByVal ctl As DataGridViewShortCutTextBoxEditingControl)
        If cell Is Nothing Then
            Exit Sub
        End If
        If ctl Is Nothing Then
            Exit Sub
        End If
        If cell.OwningShortCutColumn Is Nothing Then
            Exit Sub
        End If
        Dim sct As DataGridViewShortCutColumn = cell.OwningShortCutColumn
        With sct
            ' m_bLeaving is cleared so the reused editor doesn't start the new edit still marked
            ' as leaving from the previous cell. A column that is not Editable makes the
            ' dictionary read-only.
            ctl.m_bLeaving = False
            ctl.DictionaryReadOnly = Not .Editable
            ctl.MaxByteLength = .MaxByteLength
            ctl.DictionaryType = .DictionaryType
            ctl.ClinicIndex = .ClinicIndex
            ctl.DictionaryHotkeyOnly = .DictionaryHotkeyOnly
            ctl.DrugStock = .DrugStock
            ctl.FromDrugStock = .FromDrugStock
            ctl.CustomDict = .CustomDict
            ctl.ShowExtraInfo = .ShowExtraInfo
        End With
        ' Nothing and DBNull both show as empty dictionary text.
        If cell.Value IsNot Nothing AndAlso cell.Value IsNot DBNull.Value Then
            ctl.DictionaryText = cell.Value.ToString
        Else
            ctl.DictionaryText = String.Empty
        End If
        ctl.UseGotFocusHaveText = sct.UseGotFocusHaveText
        ctl.UseGotFocusNotHaveText = sct.UseGotFocusNotHaveText
        ctl.ptCustomLocation = sct.ptCustomLocation
        ctl.AppPath = sct.AppPath

        ctl.AllowDragDictionary = sct.AllowDragDictionary
        '订阅或取消订阅最新事件
        For Each oCol As DataGridViewColumn In cell.DataGridView.Columns
            ' Removing a handler that was never added does nothing. Clearing the handlers of every
            ' shortcut column and then adding the current column's below keeps exactly one set
            ' attached, however often the editor moves between columns.
            If TypeOf oCol Is DataGridViewShortCutColumn Then
                With CType(oCol, DataGridViewShortCutColumn)
                    RemoveHandler ctl.DictionaryReadOnlyChanged, AddressOf .RaiseDictionaryReadOnlyChanged
                    RemoveHandler ctl.DictionaryTextChanged, AddressOf .RaiseDictionaryTextChanged
                    RemoveHandler ctl.LoadDictFailed, AddressOf .RaiseLoadDictFailed
                    RemoveHandler ctl.BeforeDropDown, AddressOf .RaiseBeforeDropDown
                    RemoveHandler ctl.DictItemSelected, AddressOf .RaiseDictItemSelected
                End With
            End If
        Next
        AddHandler ctl.DictItemSelected, AddressOf sct.RaiseDictItemSelected
        AddHandler ctl.DictionaryReadOnlyChanged, AddressOf sct.RaiseDictionaryReadOnlyChanged
        AddHandler ctl.DictionaryTextChanged, AddressOf sct.RaiseDictionaryTextChanged
        AddHandler ctl.LoadDictFailed, AddressOf sct.RaiseLoadDictFailed
        AddHandler ctl.BeforeDropDown, AddressOf sct.RaiseBeforeDropDown
    End Sub

    ''' <summary>
    ''' Follows the same steps as ProcessShortCutTextBoxEditingControl for continue-input cells,
    ''' with one difference. Only four events are moved between columns here, because BeforeDropDown
    ''' is not wired for this editor.
    ''' </summary>
    Private Sub ProcessContinueInputComboDictEditingControl(ByVal cell As DataGridViewContinueInputCell, ByVal ctl As DataGridViewContinueInputComboDictEditingControl)
        If cell Is Nothing Then
            Exit Sub
        End If
        If ctl Is Nothing Then
            Exit Sub
        End If
        If cell.OwningContinueInputColumn Is Nothing Then
            Exit Sub
        End If
        ' m_bLeaving is cleared for the new edit, and a column that is not Editable makes the
        ' dictionary read-only.
        Dim sct As DataGridViewContinueInputColumn = cell.OwningContinueInputColumn
        With sct
            ctl.m_bLeaving = False
            ctl.DictionaryReadOnly = Not .Editable
            ctl.MaxByteLength = .MaxByteLength
            ctl.DictionaryType = .DictionaryType
            ctl.ClinicIndex = .ClinicIndex
            ctl.DictionaryHotkeyOnly = .DictionaryHotkeyOnly
            ctl.DrugStock = .DrugStock
            ctl.FromDrugStock = .FromDrugStock
            ctl.CustomDict = .CustomDict
            ctl.ShowExtraInfo = .ShowExtraInfo
        End With
        If cell.Value IsNot Nothing AndAlso cell.Value IsNot DBNull.Value Then
            ctl.DictionaryText = cell.Value.ToString
        Else
            ctl.DictionaryText = String.Empty
        End If
        ctl.UseGotFocusHaveText = sct.UseGotFocusHaveText
        ctl.UseGotFocusNotHaveText = sct.UseGotFocusNotHaveText
        ctl.ptCustomLocation = sct.ptCustomLocation
        ctl.AppPath = sct.AppPath

        ctl.AllowDragDictionary = sct.AllowDragDictionary
        '订阅或取消订阅最新事件
        For Each oCol As DataGridViewColumn In cell.DataGridView.Columns
            ' The handlers of every continue-input column are removed before the owning column's
            ' handlers are added. This stops events from repeating when the shared editor has
            ' served other columns.
            If TypeOf oCol Is DataGridViewContinueInputColumn Then
                With CType(oCol, DataGridViewContinueInputColumn)
                    RemoveHandler ctl.DictionaryReadOnlyChanged, AddressOf .RaiseDictionaryReadOnlyChanged
                    RemoveHandler ctl.DictionaryTextChanged, AddressOf .RaiseDictionaryTextChanged
                    RemoveHandler ctl.LoadDictFailed, AddressOf .RaiseLoadDictFailed
                    RemoveHandler ctl.DictItemSelected, AddressOf .RaiseDictItemSelected
                End With
            End If
        Next
        AddHandler ctl.DictItemSelected, AddressOf sct.RaiseDictItemSelected
        AddHandler ctl.DictionaryReadOnlyChanged, AddressOf sct.RaiseDictionaryReadOnlyChanged
        AddHandler ctl.DictionaryTextChanged, AddressOf sct.RaiseDictionaryTextChanged
        AddHandler ctl.LoadDictFailed, AddressOf sct.RaiseLoadDictFailed
    End Sub

    ''' <summary>
    ''' Takes the text colours from the row's default style and the date format from the owning
    ''' column. The owning column has to be a DataGridViewCalendarColumn, because lc is used without
    ''' a check.
    ''' </summary>
    Private Sub ProcessCalendarEditingControl(ByVal cell As DataGridViewCalendarCell, ByVal ctl As DataGridViewCalendarEditingControl)
        If cell Is Nothing Then
            Exit Sub
        End If
        If ctl Is Nothing Then
            Exit Sub
        End If
        If cell.RowIndex >= 0 Then
            ctl.TextForeColor = Me.Rows(cell.RowIndex).DefaultCellStyle.ForeColor
            ctl.TextBackColor = Me.Rows(cell.RowIndex).DefaultCellStyle.BackColor
        End If
        ' The editor's current Value is read before Format is assigned and written back
        ' afterwards, so the date the editor holds stays the same across the format change.
        Dim dtLast As DateTime = ctl.Value
        Dim lc As DataGridViewCalendarColumn = TryCast(cell.OwningColumn, DataGridViewCalendarColumn)
        ctl.Format = lc.DateFormat
        ctl.Value = dtLast
        ctl.RightMenuEnable = lc.RightMenuEnable
    End Sub
    ''' <summary>
    ''' Runs each time the grid shows an editor. Every editor first takes the row's default colours.
    ''' The cell type then selects the matching Process method, and cell types not listed get only
    ''' the colours.
    ''' </summary>
    Private Sub VicoDataGridView_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles Me.EditingControlShowing
        Dim cell As DataGridViewCell = Me.CurrentCell
        Dim ctl As Control = e.Control
        If cell Is Nothing Then
            Exit Sub
        End If
        If ctl Is Nothing Then
            Exit Sub
        End If
        If cell.RowIndex >= 0 Then
            ctl.ForeColor = Me.Rows(cell.RowIndex).DefaultCellStyle.ForeColor
            ctl.BackColor = Me.Rows(cell.RowIndex).DefaultCellStyle.BackColor
        End If
        ' Cell types are compared by simple name, not by Type. A subclass with a different name
        ' gets no special setup. A same-named type from another namespace passes the test, but
        ' TryCast then gives Nothing and the Process method exits at once.
        Dim cellTypeName As String = cell.GetType.Name
        If cellTypeName = GetType(DataGridViewDynamicComboBoxCell).Name Then
            Me.ProcessDynamicComboBoxEditingControl(TryCast(cell, DataGridViewDynamicComboBoxCell), TryCast(ctl, DataGridViewDynamicComboxEditingControl))
        ElseIf cellTypeName = GetType(DataGridViewExtendedTextBoxCell).Name Then
            Me.ProcessExtendedTextBoxEditingControl(TryCast(cell, DataGridViewExtendedTextBoxCell), TryCast(ctl, DataGridViewExtendedTextBoxEditingControl))
        ElseIf cellTypeName = GetType(DataGridViewShortCutCell).Name Then
            Me.ProcessShortCutTextBoxEditingControl(TryCast(cell, DataGridViewShortCutCell), TryCast(ctl, DataGridViewShortCutTextBoxEditingControl))
        ElseIf cellTypeName = GetType(DataGridViewContinueInputCell).Name Then
            Me.ProcessContinueInputComboDictEditingControl(TryCast(cell, DataGridViewContinueInputCell), TryCast(ctl, DataGridViewContinueInputComboDictEditingControl))
        ElseIf cellTypeName = GetType(DataGridViewCalendarCell).Name Then
            Me.ProcessCalendarEditingControl(TryCast(cell, DataGridViewCalendarCell), TryCast(ctl, DataGridViewCalendarEditingControl))
        End If

    End Sub

    ''' <summary>
    ''' Runs when the combo editor's selection changes after setup. It looks up the chosen text in
    ''' the column's list and in the cell's own list, stores the results on the cell, sets
    ''' cell.Value to the text and marks the cell dirty. CurrentCellDirtyStateChanged then commits
    ''' the value right away, and the column raises its selection event with the row, column, index,
    ''' text and looked-up values.
    ''' </summary>
    Private Sub ComboBoxSelectedIndexChangedHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim prvRowIx As Integer = -1
        Dim prvColIx As Integer = -1
        Dim prvIndex As Integer = -1
        Dim prvText As String = Nothing
        Dim prvValue As Object = Nothing
        Dim curRowIx As Integer = -1
        Dim curColIx As Integer = -1
        Dim curRowIndex As Integer = -1
        Dim curValue As Object = Nothing
        Dim curItem As Object = Nothing
        Dim curValueFromCellSource As Object = Nothing
        Dim curItemFromCellSource As Object = Nothing

        Dim ctl As ComboBox = TryCast(sender, ComboBox)
        Dim cell As DataGridViewDynamicComboBoxCell = TryCast(Me.CurrentCell, DataGridViewDynamicComboBoxCell)
        If cell Is Nothing Then
            Exit Sub
        End If
        If ctl Is Nothing Then
            Exit Sub
        End If
        If cell.OwningDynamicComboBoxColumn Is Nothing Then
            Exit Sub
        End If
        ' When the combo shows an item's type name, which is what the default ToString produces
        ' while no display member is in effect, the selection is ignored. This keeps a type name
        ' from being written into the cell.
        If ctl.SelectedItem IsNot Nothing AndAlso ctl.Text = ctl.SelectedItem.GetType.FullName Then
            Exit Sub
        End If
        prvRowIx = cell.RowIndex
        prvColIx = cell.ColumnIndex
        prvIndex = ctl.SelectedIndex
        prvText = ctl.Text
        ' Empty text skips both lookups, so the stored values and items become Nothing. The column
        ' list and the cell list are both searched independently, and each search stops at the
        ' first item whose display value, as a string, equals the text.
        If String.IsNullOrEmpty(prvText) = False Then
            If (cell.OwningDynamicComboBoxColumn.DataSource IsNot Nothing AndAlso String.IsNullOrEmpty(cell.OwningDynamicComboBoxColumn.DisplayMember) = False) Then
                Dim memberValueDisplayLastOne As Object = Nothing
                For Each oItem As Object In cell.OwningDynamicComboBoxColumn.DataSource
                    memberValueDisplayLastOne = Me.GetMemberValue(oItem, cell.OwningDynamicComboBoxColumn.DisplayMember)
                    If memberValueDisplayLastOne IsNot Nothing AndAlso memberValueDisplayLastOne.ToString = prvText Then
                        prvValue = Me.GetMemberValue(oItem, cell.OwningDynamicComboBoxColumn.ValueMember)
                        curItem = oItem
                        Exit For
                    End If
                Next
            End If
            If (cell.DataSource IsNot Nothing AndAlso String.IsNullOrEmpty(cell.DisplayMember) = False) Then
                Dim memberValueDisplayLastOne As Object = Nothing
                For Each oItem As Object In cell.DataSource
                    memberValueDisplayLastOne = Me.GetMemberValue(oItem, cell.DisplayMember)
                    If memberValueDisplayLastOne IsNot Nothing AndAlso memberValueDisplayLastOne.ToString = prvText Then
                        curValueFromCellSource = Me.GetMemberValue(oItem, cell.ValueMember)
                        curItemFromCellSource = oItem
                        Exit For
                    End If
                Next
            End If
        End If
        ' String.Equals(Object) is True only when cell.Value is a String with the same characters.
        ' A non-string value with the same text still counts as changed and is replaced by the
        ' text.
        If prvText.Equals(cell.Value) = False Then
            cell.CurrentCellObjectValue = prvValue
            cell.CurrentItem = curItem
            cell.CurrentCellObjectValueFromCellSource = curValueFromCellSource
            cell.CurrentItemFromCellSource = curItemFromCellSource
            cell.Value = prvText
            ' Marking the cell dirty raises CurrentCellDirtyStateChanged, whose handler calls
            ' CommitEdit. The chosen text therefore reaches the cell before the selection event
            ' below is raised.
            Me.NotifyCurrentCellDirty(True)
            cell.OwningDynamicComboBoxColumn.RaiseVicoDataGridViewComboBoxSelectedIndexChanged(ctl, New VicoDataGridViewComboBoxSelectedIndexChangedEventArgs(prvRowIx, prvColIx, prvIndex, prvText, prvValue, curItem _
                                                                                      , curValueFromCellSource, curItemFromCellSource))
        End If
    End Sub

    ''' <summary>
    ''' Paints only header-row cells, that is the column headers and the top-left corner, and sets
    ''' Handled so the default header painting never runs. Data cells, including row headers, are
    ''' left to the base class.
    ''' </summary>
    Private Sub VicoDataGridView_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles Me.CellPainting
        If e.RowIndex >= 0 Then
            Exit Sub
        End If

        Dim rectBKAll, rectColH As Rectangle
        Dim font As Font = Me.ColumnHeadersDefaultCellStyle.Font
        ' If ColumnHeadersDefaultCellStyle.Font is Nothing, a 10.5-point font is made for this
        ' paint instead.
        If font Is Nothing Then
            font = New Font("SimSun", 10.5, FontStyle.Regular)
        End If

        ' The fill stops one pixel short of the right edge. That last column of pixels is then
        ' drawn as a grid-coloured line, which acts as the separator between headers.
        rectBKAll = New Rectangle(e.CellBounds.X, e.CellBounds.Y, e.CellBounds.Width - 1, e.CellBounds.Height)
        Using bkBrush As New SolidBrush(m_columnHeaderBackColor)
            e.Graphics.FillRectangle(bkBrush, rectBKAll)
        End Using

        Using gridPen As New Pen(Me.GridColor, 1)
            e.Graphics.DrawLine(gridPen, e.CellBounds.Right - 1, e.CellBounds.Y, e.CellBounds.Right - 1, e.CellBounds.Bottom)
        End Using

        ' The corner cell (column -1) and hidden columns get only the background and separator.
        ' Text is drawn only for visible columns.
        If e.ColumnIndex >= 0 AndAlso Me.Columns(e.ColumnIndex).Visible Then
            Dim Brs As Brush = New SolidBrush(Me.m_columnHeaderForeColor)
            Dim sf As StringFormat = New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            ' Header text is centred both ways. Unless the header style asks for wrapping, it
            ' stays on one line.
            If e.CellStyle.WrapMode <> DataGridViewTriState.True Then
                sf.FormatFlags = StringFormatFlags.NoWrap
            End If
            ' The text rectangle is moved down 2 pixels and widened on both sides by
            ' HeaderTextLeftMargin, so the centred text keeps the same centre.
            rectColH = e.CellBounds
            rectColH.Y = rectColH.Y + 2
            rectColH.X = rectColH.X + m_nHeaderTextLeftMargin
            rectColH.Width = rectColH.Width + m_nHeaderTextLeftMargin * -1 * 2
            e.Graphics.DrawString(Me.Columns(e.ColumnIndex).HeaderText, font, Brs, rectColH, sf)
            Brs.Dispose()
            sf.Dispose()
        End If
        ' Handled is set even for the corner cell, so the base class paints no part of the header
        ' row.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Commits any change as soon as the current cell becomes dirty, rather than when the cell is
    ''' left. ComboBoxSelectedIndexChangedHandler depends on this to have a picked value stored
    ''' right away.
    ''' </summary>
    Private Sub VicoDataGridView_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CurrentCellDirtyStateChanged
        If Me.IsCurrentCellDirty Then
            Me.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    ''' <summary>
    ''' Checks numeric range for columns that implement IDoubleValueScale with DecimalOnly
    ''' keystrokes. Setting Cancel keeps the user in the cell. Empty, Nothing and DBNull values
    ''' always pass, and so do all other columns.
    ''' </summary>
    Private Sub VicoDataGridView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles Me.CellValidating
        If e.ColumnIndex < 0 Then
            Exit Sub
        End If
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        '在创建datagridview的自定义列时 提示
        If Me.EditingControl IsNot Nothing AndAlso TypeOf Me.EditingControl Is DataGridViewCalendarEditingControl Then
            ' A calendar editor pushes its value through UpdateValue before validation goes on.
            ' Any exception from that call is ignored.
            Try
                CType(Me.EditingControl, DataGridViewCalendarEditingControl).UpdateValue()
            Catch ex As Exception

            End Try
        End If
        If e.FormattedValue Is Nothing Then
            Exit Sub
        End If
        If e.FormattedValue Is DBNull.Value Then
            Exit Sub
        End If
        If e.FormattedValue.ToString = String.Empty Then
            Exit Sub
        End If
        Dim clm As DataGridViewColumn = Me.Columns(e.ColumnIndex)
        If clm Is Nothing Then
            Exit Sub
        End If
        ' Example: with MinimumNum 0 and MaximumNum 100, "150" is cancelled and "42.5" passes.
        ' Text that fails to parse is cancelled in the Catch block. newDoubleValue then stays 0
        ' for the range check below, and Cancel remains True either way.
        If TypeOf clm Is IDoubleValueScale Then
            Dim clm1 As IDoubleValueScale = CType(clm, IDoubleValueScale)
            If clm1.KeyStrokes <> ExtendedTextbox.KeystrokeOption.DecimalOnly Then
                Exit Sub
            End If
            Dim newDoubleValue As Double = 0

            ' Double.Parse reads the text with the current culture's number format.
            Try
                newDoubleValue = Double.Parse(e.FormattedValue.ToString)
            Catch ex As Exception
                e.Cancel = True
            End Try

            If newDoubleValue < clm1.MinimumNum OrElse newDoubleValue > clm1.MaximumNum Then
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Invalidates every cell of the row that just stopped being current and of the row that is
    ''' current now, so both rows are repainted with their new state.
    ''' </summary>
    Private Sub VicoDataGridView_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CurrentCellChanged
        If m_clsPreviousRow IsNot Nothing Then
            For i As Integer = 0 To ColumnCount - 1
                Me.InvalidateCell(m_clsPreviousRow.Cells(i))
            Next
        End If
        ' The previous row is recorded before the Nothing check. When no row is current, the
        ' stored row becomes Nothing and no row is repainted next time.
        m_clsPreviousRow = CurrentRow
        If CurrentRow Is Nothing Then
            Exit Sub
        End If
        For i As Integer = 0 To ColumnCount - 1
            Me.InvalidateCell(CurrentRow.Cells(i))
        Next
    End Sub

    ''' <summary>
    ''' Only a right click on a data cell moves the current cell, and only while
    ''' MouseRightClickSelectRow is True. Clicks on headers or on empty space are ignored.
    ''' </summary>
    Private Sub VicoDataGridView_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If m_bMouseRightClickSelectRow Then
            Dim hti As HitTestInfo = Me.HitTest(e.X, e.Y)
            If hti Is Nothing Then
                Exit Sub
            End If
            If hti.ColumnIndex < 0 Then
                Exit Sub
            End If
            If hti.RowIndex < 0 Then
                Exit Sub
            End If
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Me.CurrentCell = Me.Rows(hti.RowIndex).Cells(hti.ColumnIndex)
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Handles keys before the editor or the grid sees them. Returning True consumes a key, and
    ''' calling the base method passes it on. The shortcut event branches below don't return, so
    ''' after raising their event the key goes on through the rest of this method.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        '过滤DataGridView编辑状态
        If keyData = Keys.Delete Then
            If Me.EditingControl Is Nothing Then
                Return True
            Else
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
        End If

        ' With ProcessEscAndEnter True, Escape is swallowed when no cell is being edited and
        ' passed on while editing, where the base handler cancels the edit. With it False, Escape
        ' always goes to the base handler.
        If keyData = Keys.Escape Then
            If ProcessEscAndEnter Then
                If Me.EditingControl Is Nothing Then
                    Return True
                Else
                    Return MyBase.ProcessCmdKey(msg, keyData)
                End If
            Else
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
        End If

        '如果时下拉式列表，可直接按首字母选择
        '可使得按A,B,E等字母或中文代码时都有效
        If TypeOf Me.EditingControl Is DataGridViewDynamicComboxEditingControl AndAlso CType(Me.EditingControl, DataGridViewDynamicComboxEditingControl).DropDownStyle = ComboBoxStyle.DropDownList AndAlso (keyData = Keys.A _
        OrElse keyData = Keys.B OrElse keyData = Keys.E OrElse keyData = Keys.H OrElse keyData = Keys.I OrElse keyData = Keys.D OrElse keyData = Keys.C OrElse keyData = Keys.F OrElse keyData = Keys.G OrElse keyData = Keys.Z _
        OrElse keyData = Keys.D0 OrElse keyData = Keys.D1 OrElse keyData = Keys.F9 OrElse keyData = Keys.Enter) Then
            ' For a DropDownList combo editor, the listed letters, digits, F9 and Enter raise the
            ' column's ShortcutKeyPressed event, which carries the grid's name, the cell and the
            ' key. Enter then still reaches the Enter handling below.
            If Me.CurrentCell Is Nothing OrElse TypeOf Me.CurrentCell IsNot DataGridViewDynamicComboBoxCell Then
            Else
                CType(Me.CurrentCell, DataGridViewDynamicComboBoxCell).OwningDynamicComboBoxColumn.RaiseShortcutKeyPressed(Me.EditingControl _
           , New ShortcutKeyPressedEventArgs(Me.Name, CType(Me.CurrentCell, DataGridViewDynamicComboBoxCell), keyData))
            End If
        End If


        ' F2 in an extended text box editor raises the owning column's ShortcutKeyPressed event,
        ' and the key then carries on through the checks below.
        If Me.EditingControl IsNot Nothing AndAlso TypeOf Me.EditingControl Is DataGridViewExtendedTextBoxEditingControl AndAlso keyData = Keys.F2 Then
            If Me.CurrentCell Is Nothing OrElse TypeOf Me.CurrentCell IsNot DataGridViewExtendedTextBoxCell Then
            Else
                CType(Me.CurrentCell, DataGridViewExtendedTextBoxCell).OwningExtendedTextBoxColumn.RaiseShortcutKeyPressed(Me.EditingControl _
                , New ShortcutKeyPressedEventArgs(Me.Name, CType(Me.CurrentCell, DataGridViewExtendedTextBoxCell), keyData))
            End If
        End If


        ' The arrow, Enter and Shift+Enter branches below all read CurrentCell.RowIndex, so
        ' without a current cell the key goes straight to the base handler.
        If Me.CurrentCell Is Nothing Then
            Return MyBase.ProcessCmdKey(msg, keyData)
        End If
        ' While a combo editor is active or a dictionary list is open, Up is left to the control
        ' so it moves within the list. Otherwise it moves to the same column one row up. On the
        ' first row it falls through to the base handler.
        If keyData = Keys.Up Then
            If Me.EditingControl IsNot Nothing AndAlso ((TypeOf Me.EditingControl Is DataGridViewDynamicComboxEditingControl) OrElse (TypeOf Me.EditingControl Is DataGridViewShortCutTextBoxEditingControl AndAlso CType(Me.EditingControl, DataGridViewShortCutTextBoxEditingControl).DictionaryListVisible) OrElse (TypeOf Me.EditingControl Is DataGridViewContinueInputComboDictEditingControl AndAlso CType(Me.EditingControl, DataGridViewContinueInputComboDictEditingControl).DictionaryListVisible)) Then
                Return MyBase.ProcessCmdKey(msg, keyData)
            Else
                ' The key is consumed even when setting CurrentCell throws, for example when the
                ' edit can't be committed. In that case the current cell stays where it is.
                If Me.CurrentCell.RowIndex > 0 Then
                    Try
                        Me.CurrentCell = Me.Rows(Me.CurrentCell.RowIndex - 1).Cells(Me.CurrentCell.ColumnIndex)
                    Catch ex As Exception
                    End Try
                    Return True
                End If
            End If
        End If
        ' Mirrors the Up branch. On the last row (RowIndex = RowCount - 1) Down falls through to
        ' the base handler instead of moving.
        If keyData = Keys.Down Then
            If Me.EditingControl IsNot Nothing AndAlso ((TypeOf Me.EditingControl Is DataGridViewDynamicComboxEditingControl) OrElse (TypeOf Me.EditingControl Is DataGridViewShortCutTextBoxEditingControl AndAlso CType(Me.EditingControl, DataGridViewShortCutTextBoxEditingControl).DictionaryListVisible) OrElse (TypeOf Me.EditingControl Is DataGridViewContinueInputComboDictEditingControl AndAlso CType(Me.EditingControl, DataGridViewContinueInputComboDictEditingControl).DictionaryListVisible)) Then
                Return MyBase.ProcessCmdKey(msg, keyData)
            Else
                If Me.CurrentCell.RowIndex < Me.RowCount - 1 Then
                    Try
                        Me.CurrentCell = Me.Rows(Me.CurrentCell.RowIndex + 1).Cells(Me.CurrentCell.ColumnIndex)
                    Catch ex As Exception

                    End Try
                    Return True
                End If
            End If
        End If
        ' With ProcessEscAndEnter True, Enter is turned into a keystroke sent to the focused
        ' control. It becomes a space while a dictionary list is open and Tab otherwise, so Enter
        ' moves to the next cell the way Tab does. SendWait blocks until the keystroke has been
        ' processed.
        If keyData = Keys.Enter Then
            If ProcessEscAndEnter Then
                If Me.EditingControl IsNot Nothing AndAlso ((TypeOf Me.EditingControl Is DataGridViewShortCutTextBoxEditingControl AndAlso CType(Me.EditingControl, DataGridViewShortCutTextBoxEditingControl).DictionaryListVisible) OrElse (TypeOf Me.EditingControl Is DataGridViewContinueInputComboDictEditingControl AndAlso CType(Me.EditingControl, DataGridViewContinueInputComboDictEditingControl).DictionaryListVisible)) Then
                    SendKeys.SendWait(" ")
                    Return True
                End If
                SendKeys.SendWait(("{tab}"))
                Return True
            Else
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
        End If
        ' Shift+Enter moves back one cell by sending Shift+Tab. At the first cell, row 0 column 0,
        ' it is left to the base handler.
        If keyData = (Keys.Shift Or Keys.Enter) Then
            If Me.CurrentCell.RowIndex = 0 AndAlso Me.CurrentCell.ColumnIndex = 0 Then
                Return MyBase.ProcessCmdKey(msg, keyData)
            End If
            SendKeys.SendWait("+{tab}")
            Return True
        End If
        ' Ctrl+C copies the calendar editor's date as "yyyy-MM-dd HH:mm", or the dictionary
        ' editor's DictionaryText. The casts require the editors to derive from ExtentCalendar and
        ' ComboDictionary. If a cast or the clipboard call fails, the exception is ignored and the
        ' key goes to the base handler.
        If keyData = (Keys.Control Or Keys.C) Then
            If Me.EditingControl IsNot Nothing Then
                If TypeOf Me.EditingControl Is DataGridViewCalendarEditingControl Then
                    Try
                        Dim tmpECal As ExtentCalendar = CType(Me.EditingControl, ExtentCalendar)
                        Clipboard.SetDataObject(tmpECal.Value.ToString("yyyy-MM-dd HH:mm"))
                        Return True
                    Catch ex As Exception

                    End Try
                ElseIf TypeOf Me.EditingControl Is DataGridViewShortCutTextBoxEditingControl Then
                    Try
                        Dim tmpC As ComboDictionary = CType(Me.EditingControl, ComboDictionary)
                        Clipboard.SetDataObject(tmpC.DictionaryText)
                        Return True
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If
        ' Ctrl+V sets the calendar only when the clipboard text parses as a date. Otherwise, or
        ' when an exception occurs, the key goes on to the base handler. For a dictionary editor,
        ' the clipboard text becomes both DictionaryText and the editor's Text.
        If keyData = (Keys.Control Or Keys.V) Then
            If Me.EditingControl IsNot Nothing Then
                If TypeOf Me.EditingControl Is DataGridViewCalendarEditingControl Then
                    Try
                        Dim tmpECal As ExtentCalendar = CType(Me.EditingControl, ExtentCalendar)
                        Dim tmpDT As DateTime
                        If DateTime.TryParse(Clipboard.GetText, tmpDT) Then
                            tmpECal.Value = tmpDT
                            Return True
                        End If
                    Catch ex As Exception

                    End Try
                ElseIf TypeOf Me.EditingControl Is DataGridViewShortCutTextBoxEditingControl Then
                    Try
                        Dim tmpC As ComboDictionary = CType(Me.EditingControl, ComboDictionary)
                        tmpC.DictionaryText = Clipboard.GetText
                        Me.EditingControl.Text = tmpC.DictionaryText
                        Return True
                    Catch ex As Exception

                    End Try
                End If
            End If
        End If
        ' Every key not consumed above gets the default DataGridView handling.
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' The base method is not called, so the grid raises no Enter event and does nothing of its own
    ''' when it receives focus.
    ''' </summary>
    Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Mono makes a form's BindingContext on its first use and then rebinds the grid, which ends an
    ''' edit under way (a combo editor binding its list is such a use), so it is made here first.
    ''' </summary>
    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        MyBase.OnHandleCreated(e)
        ' Only the getter's side effect matters here. The local variable is never read.
        Dim clsBindingContext As BindingContext = Me.BindingContext
    End Sub

    ''' <summary>
    ''' Changes to the ReadOnly state alone are dropped: no RowStateChanged event is raised and the
    ''' base handling is skipped. Every other state change goes to the base class as usual.
    ''' </summary>
    Protected Overrides Sub OnRowStateChanged(ByVal rowIndex As Integer, ByVal e As System.Windows.Forms.DataGridViewRowStateChangedEventArgs)
        If e.StateChanged = DataGridViewElementStates.ReadOnly Then
            Exit Sub
        End If
        MyBase.OnRowStateChanged(rowIndex, e)
    End Sub

    ''' <summary>
    ''' Mirrors OnRowStateChanged for columns. ColumnStateChanged is suppressed only when the
    ''' changed state is ReadOnly.
    ''' </summary>
    Protected Overrides Sub OnColumnStateChanged(ByVal e As System.Windows.Forms.DataGridViewColumnStateChangedEventArgs)
        If e.StateChanged = DataGridViewElementStates.ReadOnly Then
            Exit Sub
        End If
        MyBase.OnColumnStateChanged(e)
    End Sub

    ''' <summary>
    ''' When a row's height changes while a dynamic combo editor is shown, the editor is invalidated
    ''' so it repaints to match the new row size.
    ''' </summary>
    Private Sub VicoDataGridView_RowHeightChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles Me.RowHeightChanged
        If Me.EditingControl Is Nothing Then
            Exit Sub
        End If
        If TypeOf Me.EditingControl Is DataGridViewDynamicComboxEditingControl Then
            CType(Me.EditingControl, DataGridViewDynamicComboxEditingControl).Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' While ClickMultiSelect is True, a synthetic Ctrl key-down is injected and pumped with
    ''' DoEvents before the base class handles the mouse down, and released afterwards. The base
    ''' class therefore sees Ctrl as held, and a plain click adds to or removes from the selection.
    ''' If the key-up step is skipped, Ctrl stays logically pressed for the whole system.
    ''' </summary>
    Protected Overrides Sub OnCellMouseDown(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        If m_bClickMultiSelect Then
            keybd_event(VK_CONTROL, MapVirtualKey(VK_CONTROL, 0), KEYEVENTF_KEYDOWN, 0)
            Application.DoEvents()
        End If
        MyBase.OnCellMouseDown(e)
        If m_bClickMultiSelect Then
            keybd_event(VK_CONTROL, MapVirtualKey(VK_CONTROL, 0), KEYEVENTF_KEYUP, 0)
            Application.DoEvents()
        End If
    End Sub
End Class
End Namespace

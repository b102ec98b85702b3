' A pop-up editor for grid cell text that can hold superscript and subscript characters, with a
' picker for special characters. It can also run embedded as a control. ShowInputBox stores the
' cell and grid, and Load (through GetGlobalInfo) uses them to place the box under the cell and
' read its initial text and byte limit. In the stored "format" string, ◇ goes before a superscript
' character and ◆ before a subscript one. TransFormatToRTF turns those markers into rich-text
' offsets, and TransTextToFormat rebuilds them. PerformOK captures the text and checks its byte
' length: over the limit it flashes a warning, otherwise it closes with OK and ShowInputBox writes
' the result back to the cell.
Imports VicoLib
Imports MDPLib.SpecialChars
Imports System.Text
Imports System.ComponentModel


Namespace CommonLib
Public Class ExtendedInputBox
    Inherits VicoForm

#Region "API"

    Public Enum HookType As Integer
        WH_MOUSE = 7
        WH_MOUSE_LL = 14
    End Enum

    Public Const WM_LBUTTONDOWN As Integer = &H201
    Public Const WM_LBUTTONDBLCLK As Integer = &H203
    Public Const WM_RBUTTONDOWN As Integer = &H204
    Public Const WM_RBUTTONDBLCLK As Integer = &H206
    Public Const WM_MBUTTONDBLCLK As Integer = &H209
    Public Const WM_MOUSEWHEEL As Integer = &H20A

    ''' <summary>
    ''' Fills the point with the caret position in the client coordinates of the window that owns
    ''' the caret, and HotKeyProcess uses it to place the character list.
    ''' </summary>
    Declare Function GetCaretPos Lib "user32.dll" (ByRef lpPoint As PointAPI) As Long
    ''' <summary>
    ''' Two 32-bit integers in the same order as the Win32 POINT structure, so GetCaretPos can write
    ''' into it by reference.
    ''' </summary>
    Public Structure PointAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure

#End Region

#Region "成员变量"

    Private Enum Script As Integer
        SuperScript = 1
        SubScript = 2
    End Enum

    ''' <summary>
    ''' Selects which representation is loaded from and saved to the cell Tag: Between is the marker
    ''' format string, RTF is rich text, and Normal keeps only the plain text.
    ''' </summary>
    Public Enum ValueType As Integer
        Between
        RTF
        Normal
    End Enum

    ''' <summary>
    ''' Records one script marker found by TransFormatToRTF: whether it means superscript or
    ''' subscript, and its index in the marker string, counting earlier markers.
    ''' </summary>
    Private Structure CharPos
        Dim nType As Script
        Dim nPosStart As Integer
        Dim nPosEnd As Integer
    End Structure

    ''' <summary>
    ''' Screen position for the dialog. The default point (0,0) is read by Load as "not set", which
    ''' centres the dialog on its parent instead.
    ''' </summary>
    Private m_pLocation As Point
    Private m_ptCurCaret, m_ptPreCaret As PointAPI
    ''' <summary>
    ''' The Input fields hold the value the dialog opened with, and the matching Text/RTF fields
    ''' hold what GetInputBoxValue captured. HasEdit compares each pair.
    ''' </summary>
    Private m_strRTFInput As String = String.Empty
    Private m_strFormatInput As String = String.Empty
    Private m_strText As String = String.Empty
    Private m_strFormatText As String = String.Empty
    Private m_strRTF As String = String.Empty
    Private m_vtType As ValueType = ValueType.Between
    ''' <summary>
    ''' Byte limit checked by PerformOK and the flicker timer. GetGlobalInfo replaces it with the
    ''' column's MaxByteLength when a cell is attached.
    ''' </summary>
    Private m_nMaxLength As Integer = 4096
    ''' <summary>
    ''' Counts flicker timer ticks so the over-length check runs again only after about twenty
    ''' blinks.
    ''' </summary>
    Private m_nTickCount As Integer = 0
    Private m_CharListBox As New CharListBox
    Private m_dgvParent As VicoDataGridView = Nothing
    Private m_celParent As DataGridViewExtendedTextBoxCell = Nothing
    Private m_bHideBtnSpecial As Boolean = False
    Private m_bHideBtnScript As Boolean = False
    ''' <summary>
    ''' Global mouse hook created in Load when not in control mode and stopped in FormClosing. Its
    ''' clicks decide whether to close popups or commit the dialog.
    ''' </summary>
    Private WithEvents MyMouseHook As MouseHook
    Private m_bControlMode As Boolean = False


#End Region

#Region "属性"

    ''' <summary>
    ''' Hiding Panel2 lets Panel1 fill the form, so the text box takes over the button row's space.
    ''' </summary>
    Public Property ButtonsVisible() As Boolean
        Get
            Return Me.Panel2.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.Panel2.Visible = value
            If Me.Panel2.Visible Then
                Me.Panel1.Dock = DockStyle.None
            Else
                Me.Panel1.Dock = DockStyle.Fill
            End If
        End Set
    End Property


    Public Property ReadOnlyTxt() As Boolean
        Get
            Return Me.txtInput.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            Me.txtInput.ReadOnly = value
        End Set
    End Property


    ''' <summary>
    ''' Must be set before the form loads, because Load reads the flag to attach the context menu
    ''' and to skip the mouse hook. Control mode hides OK and Cancel and moves the special-character
    ''' button to the right edge where Cancel ended. It then puts the script button 3 pixels to its
    ''' left and turns off tab stops.
    ''' </summary>
    Public WriteOnly Property ControlMode() As Boolean
        Set(ByVal value As Boolean)
            m_bControlMode = value
            If m_bControlMode Then
                Me.sbtn_OK.Hide()
                Me.sbtn_Cancel.Hide()
                Me.sbtn_Special.Anchor = AnchorStyles.Right
                Me.dBtnScript.Anchor = AnchorStyles.Right
                Me.sbtn_Special.Location = New Point(Me.sbtn_Cancel.Location.X + Me.sbtn_Cancel.Width - Me.sbtn_Special.Width, 3)
                Me.dBtnScript.Location = New Point(Me.sbtn_Special.Location.X - dBtnScript.Width - 3, 3)
                Me.txtInput.TabStop = False
                Me.dBtnScript.TabStop = False
                Me.sbtn_Special.TabStop = False
                Me.sbtn_OK.TabStop = False
                Me.sbtn_Cancel.TabStop = False
            Else
                Me.sbtn_OK.Show()
                Me.sbtn_Cancel.Show()
                Me.sbtn_Special.Anchor = AnchorStyles.Left
                Me.dBtnScript.Anchor = AnchorStyles.Left
                Me.sbtn_Special.Location = New Point(78, 3)
                Me.dBtnScript.Location = New Point(3, 3)
                Me.txtInput.TabStop = True
                Me.dBtnScript.TabStop = True
                Me.sbtn_Special.TabStop = True
                Me.sbtn_OK.TabStop = True
                Me.sbtn_Cancel.TabStop = True
            End If
        End Set
    End Property


    ''' <summary>
    ''' Between compares the captured format string with the one loaded, and RTF compares rich text.
    ''' For Normal no case matches, so the property returns the Boolean default False.
    ''' </summary>
    Public ReadOnly Property HasEdit() As Boolean
        Get
            Select Case m_vtType
                Case ExtendedInputBox.ValueType.Between
                    If m_strFormatText.Equals(m_strFormatInput) Then
                        Return False
                    Else
                        Return True
                    End If
                Case ExtendedInputBox.ValueType.RTF
                    If m_strRTF.Equals(m_strRTFInput) Then
                        Return False
                    Else
                        Return True
                    End If
            End Select
        End Get
    End Property


    Public Property ValueNormal() As String
        Get
            Return m_strText
        End Get
        Set(ByVal value As String)
            m_strText = value
        End Set
    End Property


    Public Property ValueFormat() As String
        Get
            Return m_strFormatText
        End Get
        Set(ByVal value As String)
            m_strFormatText = value
        End Set
    End Property


    Public Property ValueRTF() As String
        Get
            Return m_strRTF
        End Get
        Set(ByVal value As String)
            m_strRTF = value
        End Set
    End Property


    ''' <summary>
    ''' GetGlobalInfo overwrites this at load time when the dialog is opened for a cell, so it takes
    ''' effect only when no cell is attached.
    ''' </summary>
    Public WriteOnly Property MaxLength() As Integer
        Set(ByVal value As Integer)
            m_nMaxLength = value
        End Set
    End Property


    ''' <summary>
    ''' Read by ShowInputBox before the dialog opens. Load then resets both Hide flags to False, so
    ''' they must be set again before each ShowInputBox call.
    ''' </summary>
    Public Property HideBtnSpecial() As Boolean
        Get
            Return m_bHideBtnSpecial
        End Get
        Set(ByVal value As Boolean)
            m_bHideBtnSpecial = value
        End Set
    End Property

    Public Property HideBtnScript() As Boolean
        Get
            Return m_bHideBtnScript
        End Get
        Set(ByVal value As Boolean)
            m_bHideBtnScript = value
        End Set
    End Property

    ''' <summary>
    ''' Clamps the point so the whole form stays on the first screen in Screen.AllScreens. For
    ''' example, with a 1920-pixel-wide screen and a 400-pixel form, an X of 1700 becomes 1520, and
    ''' a negative X becomes 0.
    ''' </summary>
    Public Property posLocation() As Point
        Get
            Return m_pLocation
        End Get
        Set(ByVal value As Point)
            If value.X + Width > Screen.AllScreens(0).Bounds.Width Then
                value.X = Screen.AllScreens(0).Bounds.Width - Width
            ElseIf value.X < 0 Then
                value.X = 0
            End If

            If value.Y + Height > Screen.AllScreens(0).Bounds.Height Then
                value.Y = Screen.AllScreens(0).Bounds.Height - Height
            ElseIf value.Y < 0 Then
                value.Y = 0
            End If

            m_pLocation = value
        End Set
    End Property


    ''' <summary>
    ''' Null and empty both become String.Empty, so HasEdit can compare with Equals without a null
    ''' check.
    ''' </summary>
    Public Property InputRTF() As String
        Get
            Return m_strRTFInput
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                m_strRTFInput = String.Empty
            Else
                m_strRTFInput = value
            End If
        End Set
    End Property


    Public Property InputFormat() As String
        Get
            Return m_strFormatInput
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                m_strFormatInput = String.Empty
            Else
                m_strFormatInput = value
            End If
        End Set
    End Property

    Public Property Type() As ValueType
        Get
            Return m_vtType
        End Get
        Set(ByVal value As ValueType)
            m_vtType = value
        End Set
    End Property

#End Region

#Region "主窗体事件"

    ''' <summary>
    ''' Load has to run after ShowInputBox has set the cell and grid, because GetGlobalInfo reads
    ''' the position, initial text and limit from them. Only after that does the text box get filled
    ''' according to the value type.
    ''' </summary>
    Private Sub ExtendedInputBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '如果是控件模式的话

        If m_bControlMode Then
            Me.txtInput.ContextMenuStrip = menuRightContext
        End If
        '从Tag中获取输入的格式指针
        GetGlobalInfo()
        '设置按钮的显示隐藏
        m_bHideBtnSpecial = False
        m_bHideBtnScript = False

        '初始化输入文本框
        With Me.txtInput
            Dim nHandle As IntPtr = .Handle
            ' Reading Handle forces the rich text box's window to be created before its font, text
            ' and selection are set below.
            nHandle.ToInt32()
            .AutoWordSelection = False
            .Font = New Font("Verdana", 10.5)
            .Text = String.Empty
            .AllowDrop = True
        End With
        '初始化警告标签
        With lblWarn
            .Visible = False
            ' The warning label sits over the top-left corner of the text box and takes its
            ' background colour. When the flicker timer toggles its visibility, it blinks over the
            ' text.
            .Location = New Point(txtInput.Location.X + 1, txtInput.Location.Y + 1)
            .Width = txtInput.Width - 20
            .Font = New Font("Arial", 10.5)
            .ForeColor = Color.Red
            .BackColor = Me.txtInput.BackColor
            .Text = "输入字符长度超出限制，请修改后再保存！"
        End With
        '初始化上下标下拉按钮的上下标菜单
        Me.dBtnScript.Text = "上下标"
        '设置显示位置
        If m_pLocation = Nothing Then
            Me.StartPosition = FormStartPosition.CenterParent
        Else
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = m_pLocation
        End If
        Me.KeyPreview = True
        '填充文本到输入框，并设置焦点位置
        Select Case m_vtType
            Case ExtendedInputBox.ValueType.Between
                ' Marker text is turned back into offset formatting before the caret moves to the
                ' end. With empty input the caret goes to the start.
                If Not String.IsNullOrEmpty(m_strFormatInput) AndAlso m_strFormatInput.Length > 0 Then
                    TransFormatToRTF(m_strFormatInput)
                    Me.txtInput.Focus()
                    Me.ActiveControl = Me.txtInput
                    Me.txtInput.Select(Me.txtInput.TextLength, 0)
                Else
                    Me.txtInput.Focus()
                    Me.ActiveControl = Me.txtInput
                    Me.txtInput.Select(0, 0)
                End If
            Case ExtendedInputBox.ValueType.RTF
                If Not String.IsNullOrEmpty(m_strRTFInput) AndAlso m_strRTFInput.Length > 0 Then
                    ' Input that the rich text box will not take as RTF is shown as plain text
                    ' instead of aborting the load.
                    Try
                        Me.txtInput.Rtf = m_strRTFInput
                    Catch ex As Exception
                        Me.txtInput.Text = m_strRTFInput
                    End Try
                    Me.txtInput.Focus()
                    Me.ActiveControl = Me.txtInput
                    Me.txtInput.Select(Me.txtInput.TextLength, 0)
                Else
                    Me.txtInput.Focus()
                    Me.ActiveControl = Me.txtInput
                    Me.txtInput.Select(0, 0)
                End If
            Case ExtendedInputBox.ValueType.Normal
                Me.txtInput.Focus()
                Me.ActiveControl = Me.txtInput
                Me.txtInput.Select(Me.txtInput.TextLength, 0)
        End Select
        '初始化特殊符号框
        m_CharListBox.TextBox = Me.txtInput
        m_CharListBox.Parent = Me
        m_CharListBox.ShowAsForm = True
        m_CharListBox.OwnerForm = Me
        '设置鼠标挂钩
        Try
            If Not m_bControlMode Then
                MyMouseHook = New MouseHook(False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Setting SelectionStart to 0 and then to the text length leaves the caret after the last
    ''' character once the dialog is visible.
    ''' </summary>
    Private Sub ExtendedInputBox_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Me.txtInput.SelectionStart = 0
        Me.txtInput.SelectionStart = Me.txtInput.TextLength
    End Sub

    Private Sub ExtendedInputBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' KeyPreview lets the form see keys before the text box. Escape first closes an open
        ' character list and cancels the dialog only when no list is showing.
        Select Case e.KeyCode
            Case Keys.Escape
                If m_CharListBox.Visible Then
                    m_CharListBox.Hide()
                Else
                    Me.sbtn_Cancel.PerformClick()
                End If
            Case Keys.Enter
        End Select
    End Sub

    Private Sub ExtendedInputBox_KeyUp(ByVal sender As System.Object, ByVal e As KeyEventArgs) Handles MyBase.KeyUp
        Select Case e.KeyCode
            Case Keys.F9 : Me.sbtn_OK.PerformClick()
        End Select
    End Sub

    Private Sub ExtendedInputBox_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If MyMouseHook IsNot Nothing Then
                MyMouseHook.Stop()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub sbtn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtn_OK.Click
        Me.PerformOK()
    End Sub

    Private Sub sbtn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtn_Cancel.Click
        ' The timer is stopped before closing so the warning does not keep blinking after the
        ' dialog is cancelled.
        Me.tmFlicker.Enabled = False
        Me.tmFlicker.Stop()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Whitespace-only selections are ignored. A selection that is already raised (positive offset)
    ''' goes back to 10.5 pt with no offset. Otherwise it becomes 7 pt raised by 5, which
    ''' TransTextToFormat later saves as a ◇ marker.
    ''' </summary>
    Private Sub miSuperScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSuperScript.Click
        If txtInput.SelectedText.Trim.Length = 0 Then Exit Sub
        If txtInput.SelectionCharOffset > 0 Then
            txtInput.SelectionFont = New Font("Verdana", 10.5)
            txtInput.SelectionCharOffset = 0
            miSuperScript.Checked = False
        Else
            txtInput.SelectionFont = New Font("Verdana", 7)
            txtInput.SelectionCharOffset = 5
            miSuperScript.Checked = True
            miSubScript.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the superscript toggle: a negative offset is cleared, otherwise the selection
    ''' becomes 7 pt lowered by 3, which TransTextToFormat saves as a ◆ marker.
    ''' </summary>
    Private Sub miSubScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miSubScript.Click
        If txtInput.SelectedText.Trim.Length = 0 Then Exit Sub
        If txtInput.SelectionCharOffset < 0 Then
            txtInput.SelectionFont = New Font("Verdana", 10.5)
            txtInput.SelectionCharOffset = 0
            miSubScript.Checked = False
        Else
            txtInput.SelectionFont = New Font("Verdana", 7)
            txtInput.SelectionCharOffset = -3
            miSubScript.Checked = True
            miSuperScript.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' A click while SelectedRtf is non-empty resets the selection to normal script. Otherwise it
    ''' opens the script menu just below the button, unless the menu is already showing.
    ''' </summary>
    Private Sub dBtnScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dBtnScript.Click
        If txtInput.SelectedRtf.Length > 0 Then
            txtInput.SelectionFont = New Font("Verdana", 10.5)
            txtInput.SelectionCharOffset = 0
            miSubScript.Checked = False
            miSuperScript.Checked = False
        Else
            If Me.menuScript.Visible Then Exit Sub
            Me.menuScript.Show(Me.dBtnScript, Me.dBtnScript.ClientRectangle.Location.X, Me.dBtnScript.ClientRectangle.Location.Y + Me.dBtnScript.Height - 2)
        End If
    End Sub

    Private Sub ExtendedInputBox_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If m_CharListBox.Visible Then Exit Sub
    End Sub

#End Region

#Region "输入框事件"

    ''' <summary>
    ''' Each tick toggles the warning. Starting from 0 the length is checked again on the 20th tick.
    ''' If the text is still over the limit, the timer restarts. Because the counter is reset to 0
    ''' and then incremented to 1, later checks come every 19 ticks.
    ''' </summary>
    Private Sub tmFlicker_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmFlicker.Tick
        lblWarn.Visible = (Not lblWarn.Visible)
        If m_nTickCount = 19 Then
            m_nTickCount = 0
            tmFlicker.Enabled = False
            tmFlicker.Stop()
            GetInputBoxValue()
            ' Counts bytes in the system default encoding, and markers are included. The limit
            ' therefore applies to the stored format string, not to the visible text.
            Dim nLen As Integer = Encoding.Default.GetByteCount(m_strFormatText)
            If nLen > m_nMaxLength Then
                tmFlicker.Enabled = True
                tmFlicker.Start()
            Else
                lblWarn.Visible = False
            End If
        End If
        m_nTickCount += 1
    End Sub

    Private Sub sbtn_Special_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbtn_Special.Click
        HotKeyProcess()
    End Sub

    ''' <summary>
    ''' Returning to the text box to edit stops the blinking warning and resets the tick count.
    ''' </summary>
    Private Sub txtInput_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInput.GotFocus
        If tmFlicker.Enabled Then
            tmFlicker.Enabled = False
            tmFlicker.Stop()
            m_nTickCount = 0
            lblWarn.Visible = False
        End If
    End Sub
    ''' 快捷键
    ''' <summary>
    ''' 快捷键
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtInput_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtInput.KeyDown
        ' Ctrl+Enter commits. Shift+F11 and Shift+F12 toggle superscript and subscript, but only
        ' when text is selected, through the same menu handlers as the mouse.
        If e.Control AndAlso e.KeyCode = Keys.Enter Then PerformOK()
        If e.Shift AndAlso e.KeyCode = Keys.F11 AndAlso Me.txtInput.SelectedText.Length > 0 Then
            Me.miSuperScript.PerformClick()
        End If
        If e.Shift AndAlso e.KeyCode = Keys.F12 AndAlso Me.txtInput.SelectedText.Length > 0 Then
            Me.miSubScript.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' A click moves the selection, so the menu check marks no longer describe it and are cleared.
    ''' </summary>
    Private Sub txtInput_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtInput.MouseDown
        miSuperScript.Checked = False
        miSubScript.Checked = False
    End Sub

#End Region

#Region "鼠标挂钩"

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)

        ' Paints the border and the gradient divider; see DrawRec.
        DrawRec(pevent.Graphics)
    End Sub
    ''' <summary>
    ''' Clicks only. A click outside an open script menu closes the menu. Otherwise a click outside
    ''' an open character list closes the list. With neither open, a click outside the dialog
    ''' commits it through PerformOK, which still refuses values over the byte limit.
    ''' </summary>
    Private Sub MyMouseHook_OnMouseActivity(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyMouseHook.OnMouseActivity
        If e.Clicks > 0 Then
            If menuScript.Visible Then
                If Not menuScript.Bounds.Contains(e.Location) Then
                    menuScript.Hide()
                End If
            ElseIf m_CharListBox.Visible Then
                If Not m_CharListBox.Bounds.Contains(e.Location) Then
                    m_CharListBox.Hide()
                End If
            Else
                If Not Me.Bounds.Contains(e.Location) Then
                    Me.PerformOK()
                End If
            End If
        End If
    End Sub
#End Region

#Region "构造函数"

    Public Sub New()
        InitializeComponent()
        ' Double buffering reduces flicker when the border and divider are redrawn.
        Me.DoubleBuffered = True
    End Sub

#End Region

#Region "公开方法"

    ''' <summary>
    ''' On OK the cell Tag receives the stored form for the current value type (marker string, RTF,
    ''' or plain text). Value always receives the plain text, and the cell is set read-only. On
    ''' Cancel the cell is left unchanged.
    ''' </summary>
    Public Function ShowInputBox(ByRef celParent As DataGridViewExtendedTextBoxCell, ByRef dgvParent As VicoDataGridView) As DialogResult
        m_celParent = celParent
        m_dgvParent = dgvParent

        '设置按钮的显示隐藏
        If m_bHideBtnSpecial Then
            Me.sbtn_Special.Visible = False
        Else
            Me.sbtn_Special.Visible = True
        End If
        If m_bHideBtnScript Then
            Me.dBtnScript.Visible = False
        Else
            Me.dBtnScript.Visible = True
        End If

        '显示输入框
        Dim dr As DialogResult = Me.ShowDialog()
        If dr = Windows.Forms.DialogResult.OK Then
            Select Case m_vtType
                Case ExtendedInputBox.ValueType.Between
                    celParent.Tag = ValueFormat
                Case ExtendedInputBox.ValueType.RTF
                    celParent.Tag = ValueRTF
                Case Else
                    celParent.Tag = ValueNormal
            End Select
            celParent.Value = ValueNormal
            celParent.ReadOnly = True
        End If

        Return dr
    End Function

    ''' <summary>
    ''' 设置上下标格式显示（传入的值应该是没有经过任何处理的，保存至数据库的值）
    ''' </summary>
    ''' <param name="strContent"></param>
    ''' <remarks></remarks>
    Public Sub SetValueFormat(ByVal strContent As String)
        ' Converting an empty string first sets the text box to empty, which removes any old
        ' script formatting before the new markers are applied. The caret then goes to the end.
        If Not String.IsNullOrEmpty(strContent) Then
            TransFormatToRTF(String.Empty)
            TransFormatToRTF(strContent)
            Me.txtInput.Select(Me.txtInput.Text.Length, 0)
        Else
            TransFormatToRTF(String.Empty)
        End If
    End Sub

    ''' <summary>
    ''' 返回特殊格式化的值（带有特殊组合字符的文本，需要存入数据库）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetValueFormat() As String
        ' The result depends on the formatting currently in txtInput, not only on the string
        ' passed in.
        Return TransTextToFormat(txtInput.Text)
    End Function

#End Region

#Region "私有方法"

    ''' <summary>
    ''' Runs only when ShowInputBox has supplied both the grid and the cell. Any exception, such as
    ''' a column that is not the extended text box type, is swallowed, and the earlier position,
    ''' input and limit are kept.
    ''' </summary>
    Private Sub GetGlobalInfo()
        If Not m_dgvParent Is Nothing AndAlso Not m_celParent Is Nothing Then
            Try
                Dim pCell As Point = m_dgvParent.GetCellDisplayRectangle(m_celParent.ColumnIndex, m_celParent.RowIndex, True).Location
                ' Adding the row height puts the dialog just below the cell rather than over it.
                ' The point is then converted to screen coordinates and clamped to the first
                ' screen in the same way as posLocation.
                pCell.Y += m_dgvParent.Rows(m_celParent.RowIndex).Height
                pCell = m_dgvParent.PointToScreen(pCell)
                If pCell.X + Me.Width > Screen.AllScreens(0).Bounds.Width Then
                    pCell.X = Screen.AllScreens(0).Bounds.Width - Me.Width
                ElseIf pCell.X < 0 Then
                    pCell.X = 0
                End If
                If pCell.Y + Me.Height > Screen.AllScreens(0).Bounds.Height Then
                    pCell.Y = Screen.AllScreens(0).Bounds.Height - Me.Height
                ElseIf pCell.Y < 0 Then
                    pCell.Y = 0
                End If
                m_pLocation = pCell
                ' Only Between and RTF read an initial value from the Tag. In Normal mode the text
                ' box starts empty.
                Select Case m_vtType
                    Case ExtendedInputBox.ValueType.Between
                        If Not m_celParent.Tag Is Nothing Then
                            m_strFormatInput = m_celParent.Tag.ToString()
                        Else
                            m_strFormatInput = String.Empty
                        End If
                    Case ExtendedInputBox.ValueType.RTF
                        If Not m_celParent.Tag Is Nothing Then
                            m_strRTFInput = m_celParent.Tag.ToString()
                        Else
                            m_strRTFInput = String.Empty
                        End If
                End Select
                m_nMaxLength = CType(m_dgvParent.Columns(m_celParent.ColumnIndex), DataGridViewExtendedTextBoxColumn).MaxByteLength
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the three Value fields from the text box. An empty box gives three empty strings,
    ''' which keeps HasEdit and the byte count working without null checks.
    ''' </summary>
    Private Sub GetInputBoxValue()
        If txtInput.TextLength > 0 Then
            m_strText = txtInput.Text
            m_strRTF = txtInput.Rtf
            m_strFormatText = TransTextToFormat(txtInput.Text)
        Else
            m_strText = String.Empty
            m_strRTF = String.Empty
            m_strFormatText = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Always captures the current text first, so the Value properties are up to date even when the
    ''' length check fails. Over the limit, the dialog stays open and the warning starts blinking.
    ''' Otherwise DialogResult is set to OK, which closes a modal dialog.
    ''' </summary>
    Private Sub PerformOK()
        GetInputBoxValue()
        Dim nLen As Integer = Encoding.Default.GetByteCount(m_strFormatText)
        If nLen > m_nMaxLength Then
            lblWarn.BringToFront()
            tmFlicker.Enabled = True
            tmFlicker.Start()
        Else
            tmFlicker.Enabled = False
            tmFlicker.Stop()
            m_nTickCount = 0
            lblWarn.Visible = False
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Copies txtInput's rich text into a separate box and walks the characters one at a time. Each
    ''' character is selected and gets a ◇ prefix if its offset is positive or a ◆ prefix if
    ''' negative. For example, "H2O" with a lowered "2" becomes "H◆2O". The index goes with
    ''' strInput, so strInput should be txtInput.Text.
    ''' </summary>
    Private Function TransTextToFormat(ByVal strInput As String) As String
        Dim sbResult As New System.Text.StringBuilder
        Dim sbTemp As New SpecialInputBox
        ' The wait cursor covers the per-character selection loop, which can be slow on long text.
        Me.Cursor = Cursors.WaitCursor
        sbTemp.Rtf = Me.txtInput.Rtf
        sbTemp.SelectionStart = 0
        For nIndex As Integer = 0 To strInput.Length - 1
            sbTemp.SelectionLength = 1
            sbTemp.SelectionStart = nIndex
            If sbTemp.SelectionCharOffset > 0 Then
                sbResult.Append("◇"c)
                sbResult.Append(strInput.Substring(nIndex, 1))
            ElseIf sbTemp.SelectionCharOffset < 0 Then
                sbResult.Append("◆"c)
                sbResult.Append(strInput.Substring(nIndex, 1))
            Else
                sbResult.Append(strInput.Substring(nIndex, 1))
            End If
        Next
        Me.Cursor = Cursors.Default
        sbTemp.Dispose()
        sbTemp = Nothing
        Return sbResult.ToString
    End Function

    ''' <summary>
    ''' Removes both markers and keeps every other character, so "x◇2" becomes "x2". Null or empty
    ''' input gives an empty string.
    ''' </summary>
    Public Function TransFormatToText(ByVal strInput As String) As String
        If String.IsNullOrEmpty(strInput) Then
            Return String.Empty
        End If
        Dim sbResult As New System.Text.StringBuilder
        For nIndex As Integer = 0 To strInput.Length - 1
            If strInput(nIndex) = "◇"c Then
                Continue For
            ElseIf strInput(nIndex) = "◆"c Then
                Continue For
            Else
                sbResult.Append(strInput(nIndex))
            End If
        Next
        Return sbResult.ToString
    End Function

    ''' <summary>
    ''' First pass: markers are removed from the text, and each marker's index in the original
    ''' string is recorded. Second pass: the character after each marker is found by subtracting the
    ''' number of markers before it. For "x◇2◆i", the markers are at 1 and 3 and the text is "x2i".
    ''' Index 1 raises "2", and 3−1=2 lowers "i".
    ''' </summary>
    Private Sub TransFormatToRTF(ByVal strInput As String)
        Dim bSubScript As Boolean = False
        Dim bSuperScript As Boolean = False
        Dim tmpCharPos As CharPos
        Dim lstCharPos As New List(Of CharPos)
        Dim sbResult As New System.Text.StringBuilder
        For nIndex As Integer = 0 To strInput.Length - 1
            If strInput(nIndex) = "◆"c Then
                tmpCharPos = New CharPos
                tmpCharPos.nType = Script.SubScript
                tmpCharPos.nPosStart = nIndex
                lstCharPos.Add(tmpCharPos)
            ElseIf strInput(nIndex) = "◇"c Then
                tmpCharPos = New CharPos
                tmpCharPos.nType = Script.SuperScript
                tmpCharPos.nPosStart = nIndex
                lstCharPos.Add(tmpCharPos)
            Else
                sbResult.Append(strInput(nIndex))
            End If
        Next
        ' Setting Text replaces all content, so any earlier script formatting is lost before the
        ' recorded markers are applied.
        Me.txtInput.Text = sbResult.ToString()
        For nIndex As Integer = 0 To lstCharPos.Count - 1
            tmpCharPos = lstCharPos(nIndex)
            If tmpCharPos.nPosStart > 0 Then
                Me.txtInput.SelectionStart = tmpCharPos.nPosStart - nIndex
            Else
                Me.txtInput.SelectionStart = 0
            End If
            ' Only the one character after each marker is formatted, so runs of script text need
            ' one marker per character. TransTextToFormat writes them that way.
            Me.txtInput.SelectionLength = 1
            If tmpCharPos.nType = Script.SubScript Then
                Me.txtInput.SelectionCharOffset = -3
                Me.txtInput.SelectionFont = New Font("Verdana", 7)
            ElseIf tmpCharPos.nType = Script.SuperScript Then
                Me.txtInput.SelectionFont = New Font("Verdana", 7)
                Me.txtInput.SelectionCharOffset = 5
            End If
        Next
        lstCharPos = Nothing
        sbResult = Nothing
    End Sub

    Private Sub DrawRec(ByRef g As Graphics)
        Dim rc As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Dim lbMode As Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
        Dim lgb As New Drawing2D.LinearGradientBrush(New System.Drawing.Point(3, Me.Panel1.Height + Panel1.Location.Y + 3), New System.Drawing.Point(Me.Panel1.Width + 3, Me.Panel1.Height + Panel1.Location.Y + 3), Me.BackColor, Color.Orange)
        Dim Pen1 As New Pen(Color.DarkGray, 1)
        Dim Pen2 As New Pen(Color.Orange, 1)
        g.DrawRectangle(Pen1, rc)
        g.FillRectangle(lgb, New Rectangle(4, Panel1.Height + Panel1.Location.Y + 3, Panel1.Width - 1, 1))
        Pen1.Dispose()
        Pen2.Dispose()
        lgb.Dispose()
    End Sub

    ''' <summary>
    ''' Focusing the text box first makes the caret belong to it, so GetCaretPos gives the insertion
    ''' point where the character list is then shown.
    ''' </summary>
    Private Sub HotKeyProcess()
        Me.txtInput.Focus()
        Me.ActiveControl = Me.txtInput
        GetCaretPos(m_ptCurCaret)
        m_CharListBox.Location = New Point(m_ptCurCaret.X, m_ptCurCaret.Y)
        m_CharListBox.Show()
    End Sub

#End Region

#Region "菜单事件"

    Private Sub menu_Undo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_Undo.Click
        Me.txtInput.Undo()
    End Sub

    Private Sub menu_Redo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_Redo.Click
        Me.txtInput.Redo()
    End Sub

    Private Sub menu_Clip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_Cut.Click
        Me.txtInput.Cut()
    End Sub

    Private Sub menu_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_Copy.Click
        Me.txtInput.Copy()
    End Sub

    Private Sub menu_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_Paste.Click
        Me.txtInput.Paste()
    End Sub

    Private Sub menu_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_Delete.Click
        ' Replacing the selection with an empty string deletes it without putting it on the
        ' clipboard, unlike Cut.
        Me.txtInput.SelectedText = String.Empty
    End Sub

    Private Sub menu_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_SelectAll.Click
        Me.txtInput.SelectAll()
    End Sub
    ''' <summary>
    ''' 过去快捷菜单
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub menuRightContext_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles menuRightContext.Opening

        If txtInput.CanUndo Then
            menu_Undo.Enabled = True
        Else
            menu_Undo.Enabled = False
        End If
        If txtInput.CanRedo Then
            menu_Redo.Enabled = True
        Else
            menu_Redo.Enabled = False
        End If
        If String.IsNullOrEmpty(txtInput.Text) OrElse txtInput.SelectedText = txtInput.Text Then
            menu_SelectAll.Enabled = False
        Else
            menu_SelectAll.Enabled = True
        End If
        If String.IsNullOrEmpty(Clipboard.GetText) Then
            menu_Paste.Enabled = False
        Else
            menu_Paste.Enabled = True
        End If

        If String.IsNullOrEmpty(txtInput.SelectedText) Then
            menu_Cut.Enabled = False
            menu_Copy.Enabled = False
            menu_Delete.Enabled = False
        Else
            menu_Cut.Enabled = True
            menu_Copy.Enabled = True
            menu_Delete.Enabled = True
        End If
        If txtInput.ReadOnly Then
            menu_Undo.Enabled = False
            menu_Redo.Enabled = False
            menu_Cut.Enabled = False
            menu_Paste.Enabled = False
            menu_Delete.Enabled = False
        End If

    End Sub

#End Region

#Region "状态事件"
    ''' <summary>
    ''' When the box runs embedded as a control, focus entering it goes straight to the text box.
    ''' </summary>
    Private Sub ExtendedInputBox_Enter(sender As Object, e As System.EventArgs) Handles Me.Enter
        If m_bControlMode Then
            txtInput.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Raises the form's own TextChanged event on every edit, so a host that embeds the box can
    ''' react to changes.
    ''' </summary>
    Private Sub txtInput_TextChanged(sender As Object, e As System.EventArgs) Handles txtInput.TextChanged
        MyBase.OnTextChanged(e)
    End Sub

#End Region

End Class
End Namespace

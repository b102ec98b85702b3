' Wraps a text box in a user control that opens a pop-up dictionary list (ComboDictionaryForm) for
' choosing a coded item, and copies the chosen item's name back into the text box. The list opens
' on focus, on F9 or on the keyboard picture click, and its source is chosen from the clinic
' index, a drug stock, a custom list or the dictionary type. While it is open, typing filters the
' list and navigation keys are forwarded to it. A timer hides it when the user clicks elsewhere.
' On hide, the text-length limit and IME state are restored, the shared keyboard process is ended,
' and a dragged list position may be saved to SystemSetting.xml.
Imports EMRS.DataModel
Imports EMRS.DataModel.IHDModel
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Diagnostics
Imports System.IO
Imports CommonLib

Namespace CommonLib
Public Class ComboDictionary

    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Win32 IMM calls used on hide to read the text box's IME conversion mode and switch
    ''' full-width shape off.
    ''' </summary>
    Private Declare Function ImmGetConversionStatus Lib "imm32.dll" (ByVal himc As Int32, ByRef lpdw As Int32, ByRef lpdw2 As Int32) As Int32
    Private Declare Function ImmGetContext Lib "imm32.dll" (ByVal hwnd As Int32) As Int32
    Private Declare Function ImmSimulateHotKey Lib "imm32.dll" (ByVal hwnd As Int32, ByVal dw As Int32) As Int32
    Private Declare Function ImmReleaseContext Lib "imm32.dll" (ByVal hwnd As Int32, ByVal himc As Int32) As Int32
    ''' <summary>
    ''' Conversion-mode bit for full-width shape, tested against the status returned by
    ''' ImmGetConversionStatus.
    ''' </summary>
    Const IME_CMODE_FULLSHAPE As Integer = &H8
    Const IME_CHOTKEY_SHAPE_TOGGLE As Integer = &H11

    ''' <summary>
    ''' Pop-up list form, created once in the constructor and then shown and hidden repeatedly. Its
    ''' Visible state decides how typing, keys and focus are handled throughout this control.
    ''' </summary>
    Private WithEvents formDict As ComboDictionaryForm

    Dim m_eDictionaryStyle As IHDEnumOuterCodingIndex
    ''' <summary>
    ''' Shared across all instances, so closing one control's parent form or hiding any list ends
    ''' the same process.
    ''' </summary>
    Shared m_processOSK As Process  '单例。
    Private m_strOSKPath As String
    Private m_nInputLength As Integer
    Private m_nMaxByteLength As Integer
    ''' <summary>
    ''' Set after an item is chosen or the choice is cancelled. GotFocus will not reopen the list
    ''' and KeyPress drops spaces until Leave or ShowDictionary clears it.
    ''' </summary>
    Private m_bGotDictItem As Boolean
    Private m_frmParent As Form
    Private m_bHotkeyOnly As Boolean
    ''' <summary>
    ''' Text to restore when the list is closed without a choice. It is refreshed by DictionaryText,
    ''' by a successful selection and whenever the list becomes visible.
    ''' </summary>
    Private m_strInitialText As String
    ''' <summary>
    ''' GotFocus does not open the list while this is True. It is Friend, so other code in the
    ''' assembly may set it.
    ''' </summary>
    Friend m_bLeaving As Boolean
    ''' <summary>
    ''' True only between a focus-triggered open and the next mouse click, so that one click selects
    ''' all text instead of placing the caret.
    ''' </summary>
    Private m_bShowing As Boolean
    Protected m_bInDataGridView As Boolean

    Private m_bClinciIndex As Boolean
    '用于判断是否显示商品信息
    Private m_bFromDrugStock As Boolean
    '当是商品信息时，记录下当前选中的商品库
    Private m_strCurDrugStock As String
    '用于记录自定义的字典码表，不在IHDEnumOuterCodingIndex枚举定义内的字典
    Private m_lstCustomDict As System.Collections.Generic.List(Of EMRS.DataModel.IHDDict)
    Private m_bUseGotFocusHaveText As Boolean = True
    Private m_bUseGotFocusNotHaveText As Boolean = True

    Private m_ptCustomLocation As Nullable(Of Point)

    Public Event DictItemSelected As DictItemSelectedHandler
    Public Event LoadDictFailed As LoadDictFailedHandler
    Public Event DictionaryReadOnlyChanged As DictionaryReadOnlyChangedHandler
    Public Event DictionaryTextChanged As DictionaryTextChangedHandler
    Public Event BeforeDropDown As BeforeDropDownHandler

    Private m_strAppPath As String
    Public Property AppPath() As String
        Get
            Return m_strAppPath
        End Get
        Set(ByVal value As String)
            m_strAppPath = value
        End Set
    End Property

    Private m_bAllowDragDictionary As Boolean = False
    Public Property AllowDragDictionary() As Boolean
        Get
            Return m_bAllowDragDictionary
        End Get
        Set(ByVal value As Boolean)
            m_bAllowDragDictionary = value
        End Set
    End Property

    Public Property ShowSoftKeyboard() As Boolean
        Get
            Return Me.pbx_VirtualKeyBoard.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.pbx_VirtualKeyBoard.Visible = value
        End Set
    End Property
    <System.ComponentModel.Description("Extension Property: whether show ExtraInfo.")> _
    Public Property ShowExtraInfo() As Boolean
        Get
            Return Me.formDict.ShowExtraInfo
        End Get
        Set(ByVal value As Boolean)
            Me.formDict.ShowExtraInfo = value
        End Set
    End Property
    <System.ComponentModel.Description("Extension Property: Set the type Of the Dictionary.")> _
    Public Property DictionaryType() As EMRS.DataModel.IHDEnumOuterCodingIndex
        Get
            Return Me.m_eDictionaryStyle
        End Get
        Set(ByVal value As EMRS.DataModel.IHDEnumOuterCodingIndex)
            Me.m_eDictionaryStyle = value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Control whether the text in the combodictionary can be changed or not.")> _
    Public Property DictionaryReadOnly() As Boolean
        Get
            Return Me.etxt_Input.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            Me.etxt_Input.ReadOnly = value
            If value Then
                Me.etxt_Input.ShortcutsEnabled = False
            ElseIf Me.m_bHotkeyOnly Then
                Me.etxt_Input.ShortcutsEnabled = False
            Else
                Me.etxt_Input.ShortcutsEnabled = True
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Sets Byte's Length the combodictionary can Aceept.")> _
    Public Property MaxByteLength() As Integer
        Get
            Return Me.m_nMaxByteLength
        End Get
        Set(ByVal value As Integer)
            Me.m_nMaxByteLength = value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: The text associated with the cpmbodictionary.")> _
    Public Property DictionaryText() As String
        Get
            Return Me.etxt_Input.Text
        End Get
        Set(ByVal value As String)
            Me.m_strInitialText = value
            Me.etxt_Input.Text = value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: It's temporary.")> _
    Public Property ClinicIndex() As Boolean
        Get
            Return Me.m_bClinciIndex
        End Get
        Set(ByVal value As Boolean)
            Me.m_bClinciIndex = value
            If value Then
                Me.FromDrugStock = False
                Me.m_lstCustomDict = Nothing
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: It's temporary.")> _
    Public Property FromDrugStock() As Boolean
        Get
            Return Me.m_bFromDrugStock
        End Get
        Set(ByVal value As Boolean)
            Me.m_bFromDrugStock = value
            If value Then
                Me.ClinicIndex = False
                Me.m_lstCustomDict = Nothing
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property DrugStock() As String
        Get
            Return Me.m_strCurDrugStock
        End Get
        Set(ByVal value As String)
            If Me.m_bFromDrugStock Then
                Me.m_strCurDrugStock = value
            Else
                Me.m_strCurDrugStock = String.Empty
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property CustomDict() As System.Collections.Generic.List(Of EMRS.DataModel.IHDDict)
        Get
            Return Me.m_lstCustomDict
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of EMRS.DataModel.IHDDict))
            Me.m_lstCustomDict = value
            If Not (value Is Nothing) Then
                Me.FromDrugStock = False
                Me.ClinicIndex = False
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Represents whether the list of dictionary is visible.")> _
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property DictionaryListVisible() As Boolean
        Get
            Return formDict.Visible
        End Get
    End Property

    <System.ComponentModel.Description("Extension Property: Set whether the dictionary is editaable only by manual.")> _
    Public Property DictionaryHotkeyOnly() As Boolean
        Get
            Return Me.m_bHotkeyOnly
        End Get
        Set(ByVal value As Boolean)
            Me.m_bHotkeyOnly = value
            If value Then
                Me.etxt_Input.ShortcutsEnabled = False
            ElseIf Me.etxt_Input.ReadOnly Then
                Me.etxt_Input.ShortcutsEnabled = False
            Else
                Me.etxt_Input.ShortcutsEnabled = True
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Set whether show the dictionary list when control got focus what have content.")> _
    Public Property UseGotFocusHaveText() As Boolean
        Get
            Return Me.m_bUseGotFocusHaveText
        End Get
        Set(ByVal value As Boolean)
            Me.m_bUseGotFocusHaveText = value
        End Set
    End Property
    <System.ComponentModel.Description("Extension Property: Set whether show the dictionary list when control got focus what not have content.")> _
    Public Property UseGotFocusNotHaveText() As Boolean
        Get
            Return Me.m_bUseGotFocusNotHaveText
        End Get
        Set(ByVal value As Boolean)
            Me.m_bUseGotFocusNotHaveText = value
        End Set
    End Property
    <System.ComponentModel.Description("Extension Property: Set the dictionary list location.")> _
    Public Property ptCustomLocation() As Nullable(Of Point)
        Get
            Return Me.m_ptCustomLocation
        End Get
        Set(ByVal value As Nullable(Of Point))
            Me.m_ptCustomLocation = value
        End Set
    End Property

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        Me.InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        '新增代码。
        Me.formDict = New ComboDictionaryForm
        ' m_bAllowDragDictionary is still False here. The form's flag is synced again each time
        ' the list becomes visible.
        Me.formDict.bAllowDragDictionary = m_bAllowDragDictionary
        ' Assigning Nothing to an enum field gives it the enum's default value.
        Me.m_eDictionaryStyle = Nothing
        Me.m_nMaxByteLength = 10000
        Me.m_bLeaving = False
        Me.m_bShowing = False
        Me.m_bInDataGridView = False
        Me.DoubleBuffered = True

    End Sub

    ''' <summary>
    ''' On first load, walks ParentForm links up to the outermost form. It then hooks that form's
    ''' closing, to end the keyboard process, and its moving, to hide the list. Because the hook is
    ''' guarded by m_frmParent being Nothing, it is attached only once.
    ''' </summary>
    Private Sub ComboDictionary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Me.m_frmParent Is Nothing Then
            Me.m_frmParent = Me.FindForm
            If Not (Me.m_frmParent Is Nothing) Then
                Do While Not (Me.m_frmParent.ParentForm Is Nothing)
                    Me.m_frmParent = Me.m_frmParent.ParentForm
                Loop
            End If
            If Not (Me.m_frmParent Is Nothing) Then
                AddHandler Me.m_frmParent.FormClosed, AddressOf Dictionary_Closed
                AddHandler Me.m_frmParent.LocationChanged, AddressOf ComboDictionary_LocationChanged
            End If
        End If

        m_strOSKPath = Environment.SystemDirectory & "\Osk.exe"
        ' Keeps an empty path when Osk.exe is absent from the system directory.
        If Not File.Exists(m_strOSKPath) Then
            m_strOSKPath = String.Empty
        End If

    End Sub

    Private Sub Dictionary_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        KillProcessOSK()
    End Sub

    ''' <summary>
    ''' Moving the parent form would leave the list stranded at its old screen position, so the list
    ''' is hidden and the text restored as if cancelled.
    ''' </summary>
    Private Sub ComboDictionary_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.formDict.Visible Then
            Me.formDict.Hide()
            Me.etxt_Input.Text = Me.m_strInitialText
        End If
    End Sub

    '关闭消息键盘。
    Public Shared Sub KillProcessOSK()

        ' Does nothing when no process was stored or it has already exited. A failing Kill is
        ' logged rather than thrown.
        If Not (m_processOSK Is Nothing OrElse m_processOSK.HasExited) Then
            Try
                m_processOSK.Kill()
            Catch ex As Exception
                GlobalFunc.WriteExceptionToLog(ex)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Opens the list on focus unless the control is read-only, a choice was just made, the list is
    ''' already open or m_bLeaving is set. The two UseGotFocus flags then filter by whether the text
    ''' box is empty. For example, with UseGotFocusHaveText False and text "abc", nothing opens.
    ''' </summary>
    Private Sub etxt_Input_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles etxt_Input.GotFocus
        If Me.DictionaryReadOnly Then
            Exit Sub
        ElseIf Me.m_bGotDictItem Then
            Exit Sub
        ElseIf Me.formDict.Visible Then
            Exit Sub
        ElseIf Me.m_bLeaving Then
            Exit Sub
        End If
        If Not Me.m_bUseGotFocusNotHaveText Then
            If String.IsNullOrEmpty(Me.etxt_Input.Text) Then
                Exit Sub
            End If
        End If
        If Not Me.m_bUseGotFocusHaveText Then
            If Not String.IsNullOrEmpty(Me.etxt_Input.Text) Then
                Exit Sub
            End If
        End If

        ' BeforeDropDown subscribers can veto the drop-down. If bCancel is True after the event,
        ' the list stays closed.
        Dim bCancel As Boolean = False
        RaiseEvent BeforeDropDown(Me, bCancel)
        If bCancel Then
            Exit Sub
        End If

        Me.ShowDictionary()
        Me.m_bShowing = True

    End Sub

    Private Sub etxt_Input_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles etxt_Input.KeyDown

        Dim bCancel As Boolean = False

        ' MyBase.OnKeyDown passes each key on to subscribers of this control's own KeyDown event.
        ' Navigation and confirm keys go to the list instead while it is open.
        Select Case e.KeyCode
            ' F9 opens the list on demand, through the same BeforeDropDown veto as focus, unless
            ' the control is read-only.
            Case Keys.F9
                If Not (Me.DictionaryReadOnly) Then
                    bCancel = False
                    RaiseEvent BeforeDropDown(Me, bCancel)
                    If bCancel Then
                        MyBase.OnKeyDown(e)
                        Exit Sub
                    End If
                    Me.ShowDictionary()
                End If
                MyBase.OnKeyDown(e)
                Exit Sub
            Case Keys.PageUp, Keys.Up, Keys.PageDown, Keys.Down, Keys.Home, Keys.Oemcomma, Keys.OemPeriod, _
                     Keys.Enter, Keys.Space, Keys.Escape
                If Me.formDict.Visible Then
                    Me.formDict.DictionaryForm_KeyDown(Me.formDict, e)
                Else
                    MyBase.OnKeyDown(e)
                End If
            Case Keys.Back, Keys.Delete
                ' In hotkey-only mode with the list closed, Back or Delete clears the whole text
                ' instead of one character.
                If Not Me.formDict.Visible AndAlso Me.m_bHotkeyOnly Then
                    Me.etxt_Input.Text = String.Empty
                    e.Handled = True
                End If
                MyBase.OnKeyDown(e)
            Case Else
                MyBase.OnKeyDown(e)
        End Select

    End Sub

    Private Sub etxt_Input_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles etxt_Input.KeyPress
        ' Hotkey-only mode blocks typed characters while the list is closed, so text can change
        ' only through a list choice or the Back/Delete clearing.
        If Not Me.formDict.Visible AndAlso Me.m_bHotkeyOnly Then
            e.Handled = True
        End If

        ' A space right after a choice is dropped, since space is one of the keys the open list
        ' handles.
        If Me.m_bGotDictItem AndAlso e.KeyChar = " "c Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Picks a screen point, opens the list from the first source that applies, then focuses the
    ''' text box and starts the outside-click timer. Sources are tried in order: clinic index, drug
    ''' stock, non-empty custom list, then DictionaryType. If the source fails to load,
    ''' LoadDictFailed is raised and the text box and timer are left unchanged.
    ''' </summary>
    Private Sub ShowDictionary()
        If Not (Me.formDict.Visible) Then
            Dim ptLocation As Point
            If Me.ptCustomLocation.HasValue Then

                If m_bAllowDragDictionary Then
                    Dim strPath As String
                    Dim strValueX As String
                    Dim strValueY As String
                    Dim xmlParser As XMLParser


                    ' Reads the position saved by formDict_VisibleChanged. Missing values or a
                    ' CInt failure fall back to ptCustomLocation.
                    strPath = AppPath + "/SystemSetting.xml"
                    Try
                        xmlParser = New XMLParser
                        xmlParser.LoadFile(strPath)

                        strValueX = xmlParser.GetAttribContent("/SystemSetting/Dictionary/LocationX", "value")
                        strValueY = xmlParser.GetAttribContent("/SystemSetting/Dictionary/LocationY", "value")
                        If Not String.IsNullOrEmpty(strValueX) AndAlso Not String.IsNullOrEmpty(strValueY) Then
                            ptLocation = New Point(CInt(strValueX), CInt(strValueY))
                        Else
                            ptLocation = Me.ptCustomLocation.Value
                        End If
                    Catch ex As Exception
                        ptLocation = Me.ptCustomLocation.Value

                    End Try
                Else
                    ptLocation = Me.ptCustomLocation.Value
                End If

            Else
                ' Default placement is just under the text box, one pixel to the left, in screen
                ' coordinates.
                ptLocation = Me.etxt_Input.PointToScreen(New Point(-1, Me.etxt_Input.Height - 2))
            End If
            ' If the list would run past the bottom of the first screen in Screen.AllScreens, it
            ' is placed above this control instead, 2 pixels clear of its top edge.
            If ptLocation.Y + Me.formDict.Height > System.Windows.Forms.Screen.AllScreens(0).Bounds.Height Then
                ptLocation = Me.PointToScreen(New Point(-1, 0 - Me.formDict.Height - 2))
            End If
            ' Shifts the list left by its overflow. For a screen 1920 wide, X = 1800 and width
            ' 300, the overflow is 180, so X becomes 1620. A negative X is clamped to 0.
            If ptLocation.X + Me.formDict.Width > System.Windows.Forms.Screen.AllScreens(0).Bounds.Width Then
                ptLocation = New System.Drawing.Point(ptLocation.X - ((ptLocation.X + Me.formDict.Width) - System.Windows.Forms.Screen.AllScreens(0).Bounds.Width), ptLocation.Y)
            ElseIf ptLocation.X < 0 Then
                ptLocation = New System.Drawing.Point(0, ptLocation.Y)
            End If

            If Me.m_bClinciIndex Then
                If Not (Me.formDict.ShowDict(ptLocation, Me.m_frmParent, Me.m_nInputLength)) Then
                    RaiseEvent LoadDictFailed(Me)
                    Exit Sub
                End If
            ElseIf Me.m_bFromDrugStock Then
                If Not (Me.formDict.ShowDict(ptLocation, Me.m_frmParent, Me.m_strCurDrugStock, _
                                             Me.m_nInputLength)) Then
                    RaiseEvent LoadDictFailed(Me)
                    Exit Sub
                End If
            ElseIf (Me.m_lstCustomDict IsNot Nothing) AndAlso (Me.m_lstCustomDict.Count > 0) Then
                If Not (Me.formDict.ShowCustomDict(ptLocation, Me.m_frmParent, Me.m_lstCustomDict, Me.m_nInputLength)) Then
                    RaiseEvent LoadDictFailed(Me)
                    Exit Sub
                End If
            Else
                If Not (Me.formDict.ShowDict(Me.m_eDictionaryStyle, ptLocation, Me.m_frmParent, _
                                             Me.m_nInputLength)) Then
                    RaiseEvent LoadDictFailed(Me)
                    Exit Sub
                End If
            End If

            Me.etxt_Input.Focus()
            Me.etxt_Input.SelectAll()
            ' While the list is open, typing is used as a filter code, so IME input is disabled.
            ' The hide handler switches it back on.
            Me.etxt_Input.ImeMode = System.Windows.Forms.ImeMode.Disable

            ' Clears the after-choice flag so that a fresh choice is needed, and starts polling
            ' for clicks outside the list.
            Me.m_bGotDictItem = False
            Me.timer_DictionaryShowed.Enabled = True
        End If

    End Sub

    Public Sub SelectAll()
        If Not (Me.etxt_Input Is Nothing) AndAlso Not (Me.etxt_Input.IsDisposed) Then
            Me.etxt_Input.SelectAll()
        End If

    End Sub

    Private Sub etxt_Input_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles etxt_Input.MouseClick

        ' The first click after a focus-triggered open selects all text, so the next keystroke
        ' replaces the filter. This is skipped when m_bInDataGridView is set.
        If Me.formDict.Visible AndAlso Me.m_bShowing AndAlso Not Me.m_bInDataGridView Then
            Me.etxt_Input.SelectAll()
            Me.m_bShowing = False
        End If

    End Sub

    Private Sub etxt_Input_ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles etxt_Input.ReadOnlyChanged

        RaiseEvent DictionaryReadOnlyChanged(Me, e)

        ' Making the control read-only while the list is open cancels the list, restoring the text
        ' and ending the keyboard process.
        If Me.etxt_Input.ReadOnly AndAlso Me.formDict.Visible Then
            Me.formDict.Hide()
            Me.etxt_Input.Text = Me.m_strInitialText
            If (Not (m_processOSK Is Nothing)) AndAlso (Not (m_processOSK.HasExited)) Then
                m_processOSK.Kill()
            End If
        End If

    End Sub

    Private Sub ComboDictionary_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        ' Disabling forces read-only. Enabling again does not undo it.
        If Not (Me.Enabled) Then
            Me.DictionaryReadOnly = True
        End If

    End Sub

    Private Sub etxt_Input_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles etxt_Input.TextChanged

        ' With the list closed, edits are reported through DictionaryTextChanged. With it open,
        ' they filter the list and are not reported.
        If Not (Me.formDict.Visible) Then
            RaiseEvent DictionaryTextChanged(Me, e)
        ElseIf Me.formDict.Visible Then
            Dim strTemp As String = Me.etxt_Input.Text.Trim.ToUpper
            ' After trimming, any character that is not a word character (letter, digit or
            ' underscore) beeps and empties the list instead of filtering. For example, "A B"
            ' fails because of its inner space.
            If System.Text.RegularExpressions.Regex.IsMatch(strTemp, "[\W]") Then
                Beep()
                Me.formDict.lst_Items.Items.Clear()
                Exit Sub
            End If

            ' Filters with the untrimmed text as typed. The upper-cased copy is used only for the
            ' check above.
            Me.formDict.FiltDict(Me.etxt_Input.Text)
        End If
    End Sub

    ''' <summary>
    ''' Handles both outcomes from the list: a cancel restores the remembered text, and a choice
    ''' writes the item name. The list is hidden before the text is set, so the change is reported
    ''' through DictionaryTextChanged rather than re-filtering the list.
    ''' </summary>
    Private Sub formDict_DictItemSelected(ByVal dictInfo As EMRS.DataModel.IHDItemInfo, ByVal bCanceled As Boolean) Handles formDict.DictItemSelected

        Me.m_bGotDictItem = True
        If bCanceled Then
            Me.etxt_Input.Text = Me.m_strInitialText
            If Not (Me.formDict Is Nothing) Then
                Me.formDict.Hide()
            End If
        Else
            If Not (Me.formDict Is Nothing) Then
                Me.formDict.Hide()
            End If

            Me.etxt_Input.Text = dictInfo.strItemName
            ' Makes the chosen name the new restore point for later cancels, before notifying
            ' subscribers.
            Me.m_strInitialText = Me.etxt_Input.Text
            RaiseEvent DictItemSelected(Me, dictInfo)
        End If

    End Sub

    ''' <summary>
    ''' Polled while the list is open. A left-button press outside both this control and the list,
    ''' while another form is active, counts as a cancel. Nothing is checked while the keyboard
    ''' process is running.
    ''' </summary>
    Private Sub timer_DictionaryShowed_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timer_DictionaryShowed.Tick

        If Me.formDict Is Nothing Then
            Exit Sub
        ElseIf (Not (m_processOSK Is Nothing)) AndAlso (Not (m_processOSK.HasExited)) Then
            Exit Sub
        End If

        If System.Windows.Forms.Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
            If Not System.Windows.Forms.Form.ActiveForm Is Nothing Then
                If Not Form.ActiveForm.Name.ToString = Me.formDict.Name.ToString Then
                    Dim p As Point
                    p = New Point

                    p = System.Windows.Forms.Control.MousePosition
                    ' Screen rectangles use inclusive left/top and exclusive right/bottom edges.
                    ' For a control at (100,200) sized 150×24, clicks with X from 100 to 249 and Y
                    ' from 200 to 223 count as inside.
                    If p.X >= Me.PointToScreen(New Point(0, 0)).X AndAlso p.X < Me.PointToScreen(New Point(Me.Width, 0)).X AndAlso _
                       p.Y >= Me.PointToScreen(New Point(0, 0)).Y AndAlso p.Y < Me.PointToScreen(New Point(0, Me.Height)).Y Then
                    ElseIf p.X >= Me.formDict.PointToScreen(New Point(0, 0)).X AndAlso p.X < Me.formDict.PointToScreen(New Point(Me.formDict.Width, 0)).X AndAlso _
                           p.Y >= Me.formDict.PointToScreen(New Point(0, 0)).Y AndAlso p.Y < Me.formDict.PointToScreen(New Point(0, Me.formDict.Height)).Y Then
                    Else
                        Me.formDict.Hide()
                        Me.etxt_Input.Text = Me.m_strInitialText
                    End If
                End If
            End If

        End If
    End Sub

    Private Sub formDict_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles formDict.FormClosing

        ' Closing the list from its caption hides it and closes the parent form instead. Closes
        ' for other reasons go ahead unchanged.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.formDict.Hide()
            Me.m_frmParent.Close()
        End If

    End Sub

    Private Sub formDict_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles formDict.VisibleChanged
        ' On show, the text box gets the list-specific length limit and the current text is saved
        ' for cancels. On hide, the general limit from MaxByteLength comes back and the timer
        ' stops.
        If Me.formDict.Visible Then
            GlobalFunc.SetDBMaxLenth(Me.etxt_Input, _
                                        VicoLib.ExtendedTextbox.KeystrokeOption.CustomMaxLength, Me.m_nInputLength)
            Me.m_strInitialText = Me.etxt_Input.Text
            Me.formDict.bAllowDragDictionary = Me.m_bAllowDragDictionary

        Else
            GlobalFunc.SetDBMaxLenth(Me.etxt_Input, _
                                        VicoLib.ExtendedTextbox.KeystrokeOption.All, Me.m_nMaxByteLength)
            Me.timer_DictionaryShowed.Enabled = False

            Me.etxt_Input.ImeMode = System.Windows.Forms.ImeMode.On


            ' Drops the select-all made on opening and puts the caret after the last character.
            Me.etxt_Input.SelectionLength = 0
            Me.etxt_Input.SelectionStart = Me.etxt_Input.Text.Length

            Dim intHwnd As System.IntPtr = Me.etxt_Input.Handle

            Dim intConversion As Int32
            Dim intTemp As Int32
            ' The input context is released right after reading its status. The toggle hotkey is
            ' sent only when the full-width shape bit is set, so half-width mode is not flipped
            ' on.
            Dim intHimc As Int32 = ImmGetContext(intHwnd)
            ImmGetConversionStatus(intHimc, intConversion, intTemp)
            ImmReleaseContext(intHwnd, intHimc)
            If (intConversion And IME_CMODE_FULLSHAPE) > 0 Then

                ImmSimulateHotKey(intHwnd, IME_CHOTKEY_SHAPE_TOGGLE)
            End If
            KillProcessOSK()

            ' Saves where the list was last shown, so a dragged position is reused next time. If
            ' LocationX cannot be set, the element is assumed missing, and the Dictionary element
            ' with LocationX and LocationY children is added. Any exception, such as a missing
            ' file, is caught so that hiding completes.
            If Me.ptCustomLocation.HasValue AndAlso m_bAllowDragDictionary Then
                Dim strPath As String
                Dim xmlParser As XMLParser
                Dim listAttributes As ArrayList
                Dim structAttributes As GlobalType.Struct_XMLAttrib

                strPath = AppPath + "/SystemSetting.xml"
                Try
                    xmlParser = New XMLParser
                    xmlParser.LoadFile(strPath)
                    If Not xmlParser.SetAttribContent("/SystemSetting/Dictionary/LocationX", "value", CStr(Me.formDict.Location.X)) Then
                        xmlParser.AddChildEle("/SystemSetting", "Dictionary", "")
                        structAttributes = New GlobalType.Struct_XMLAttrib
                        structAttributes.strName = "value"
                        structAttributes.strValue = CStr(Me.formDict.Location.X)
                        listAttributes = New ArrayList
                        listAttributes.Add(structAttributes)
                        xmlParser.AddChildEle("/SystemSetting/Dictionary", "LocationX", "", listAttributes)

                        structAttributes = New GlobalType.Struct_XMLAttrib
                        structAttributes.strName = "value"
                        structAttributes.strValue = CStr(Me.formDict.Location.Y)
                        listAttributes = New ArrayList
                        listAttributes.Add(structAttributes)
                        xmlParser.AddChildEle("/SystemSetting/Dictionary", "LocationY", "", listAttributes)
                    Else
                        xmlParser.SetAttribContent("/SystemSetting/Dictionary/LocationY", "value", CStr(Me.formDict.Location.Y))
                    End If

                    xmlParser.SaveFile(strPath)
                Catch ex As Exception

                End Try

            End If
        End If

    End Sub

    ''' <summary>
    ''' Leaving the control cancels any open list and clears the after-choice flag, so the next
    ''' focus can open the list again.
    ''' </summary>
    Private Sub ComboDictionary_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave

        Me.m_bGotDictItem = False

        If Me.formDict.Visible Then
            Me.formDict.Hide()
            Me.etxt_Input.Text = Me.m_strInitialText
        End If
    End Sub

    ''' <summary>
    ''' Unlike focus and F9, this click opens the list without raising BeforeDropDown.
    ''' </summary>
    Private Sub pbx_VirtualKeyBoard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbx_VirtualKeyBoard.Click
        If Me.DictionaryReadOnly Then
            Exit Sub
        End If
        Me.ShowDictionary()
    End Sub

End Class
End Namespace

' Implements a collapsible navigation entry made of a name label, an arrow label and an embedded
' NavActItemControl that holds its actions. ImageIndex stores the state: 0 is expanded, 1 is
' collapsed and -1 means no arrow. Clicking the name or the arrow toggles the entry through
' ShowList and raises ClickTreeBarItem and then Click. Clicks on the inner control or on Panel1
' raise only Click. In every case the item itself is the sender, so listeners can tell entries
' apart. ChangeStatus highlights the name label for selection.
Imports CommonLib.GlobalEnum
Imports System.Drawing
Imports System.Windows.Forms

Namespace CommonLib
Public Class TreeBarItem

    Public Event OnActTBIClick As NameLableClick '显示具体的窗体
    Public Event OnBtnClick As BtnClick
    Public Event ClickTreeBarItem(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Public Event Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

#Region "--变量--"
    Private m_strItemText As String
    ''' <summary>
    ''' Starting at -1 means no arrow is shown, and clicks do not toggle until ImageIndex is set to
    ''' 0 or 1.
    ''' </summary>
    Private m_nIndex As Integer = -1
    Private m_bHaveActSelected As Boolean = False
    Private m_blnIsLoadData As Boolean = False
#End Region

#Region "-- 属性 --"
    ''' <summary>
    ''' Returns Panel1's current height.
    ''' </summary>
    Public ReadOnly Property HideHeight As Integer
        Get
            Return Me.Panel1.Height
        End Get
    End Property

    Public Property ItemText() As String
        Get
            Return m_strItemText
        End Get
        Set(ByVal value As String)
            m_strItemText = value
            Me.lblItemName.Text = m_strItemText
        End Set
    End Property

    Public Property ImageIndex() As Integer
        Get
            Return m_nIndex
        End Get
        Set(ByVal value As Integer)
            m_nIndex = value
            ' Values other than 0, 1 and -1 are stored but leave the arrow image unchanged.
            Select Case value
                Case 0
                    lbl_ItemSizeChange.Image = My.Resources.NaviButtonExtend_2
                Case 1
                    lbl_ItemSizeChange.Image = My.Resources.NaviButtonExtend_1
                Case -1
                    lbl_ItemSizeChange.Image = Nothing
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Only stored here; nothing in this class reads it.
    ''' </summary>
    Public Property HaveActSelected() As Boolean
        Get
            Return m_bHaveActSelected
        End Get
        Set(ByVal value As Boolean)
            m_bHaveActSelected = value
        End Set
    End Property

    '是否已加载数据
    Public Property IsLoadData() As Boolean
        Get
            Return m_blnIsLoadData
        End Get
        Set(ByVal value As Boolean)
            m_blnIsLoadData = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the inner control so callers can fill it. ShowList also goes through this property.
    ''' </summary>
    Public ReadOnly Property NavActItemControl As NavActItemControl
        Get
            Return Me.ctlNavActItem
        End Get
    End Property
#End Region


    Private Sub lbl_ItemSizeChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_ItemSizeChange.Click
        ' Index 0 means the entry is expanded, so a click collapses it. For example, index 0 leads
        ' to ShowList(False), which hides the control, shows the collapsed arrow and sets the
        ' index to 1.
        If m_nIndex = 0 Then
            ShowList(False)
        ElseIf m_nIndex = 1 Then
            ShowList(True)
        End If
        RaiseEvent ClickTreeBarItem(Me, e)
        RaiseEvent Click(Me, e)
    End Sub

    ''' <summary>
    ''' The inner control is always shown or hidden. The arrow and m_nIndex change only when an
    ''' arrow image exists, so an entry at -1 stays at -1 with no arrow.
    ''' </summary>
    Public Sub ShowList(ByVal blnAll As Boolean)
        If blnAll Then
            Me.NavActItemControl.ShowControl()
            If Me.lbl_ItemSizeChange.Image IsNot Nothing Then
                Me.lbl_ItemSizeChange.Image = My.Resources.NaviButtonExtend_2
                m_nIndex = 0
            End If
        Else
            Me.NavActItemControl.HideControl()
            If Me.lbl_ItemSizeChange.Image IsNot Nothing Then
                Me.lbl_ItemSizeChange.Image = My.Resources.NaviButtonExtend_1
                m_nIndex = 1
            End If
        End If
    End Sub


    Private Sub lblItemName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblItemName.Click
        ' Toggles exactly as an arrow click does, so either label opens or closes the entry.
        If m_nIndex = 0 Then
            ShowList(False)
        ElseIf m_nIndex = 1 Then
            ShowList(True)
        End If
        RaiseEvent ClickTreeBarItem(Me, e)
        RaiseEvent Click(Me, e)
    End Sub

    Public Sub ChangeStatus(ByVal eStatus As Enum_ButtonStatus)
        Select Case eStatus
            Case Enum_ButtonStatus.Normal
                Me.lblItemName.BackColor = Color.Transparent
            Case Enum_ButtonStatus.Selected
                ' A fixed highlight colour marks the selected entry. Invalid changes nothing and
                ' leaves the current colour in place.
                Me.lblItemName.BackColor = Color.FromArgb(255, 160, 78)
            Case Enum_ButtonStatus.Invalid

        End Select
        Refresh()
    End Sub

    Private Sub ctlNavActItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctlNavActItem.Click
        ' Only Click is raised here, so ClickTreeBarItem listeners see name and arrow clicks
        ' alone.
        RaiseEvent Click(Me, e)
    End Sub

    Private Sub Panel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.Click
        RaiseEvent Click(Me, e)
    End Sub

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.DoubleBuffered = True
    End Sub
End Class
End Namespace

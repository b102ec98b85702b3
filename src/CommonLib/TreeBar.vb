' Implements a collapsible header bar that shows visit text, a diagnosis line and a hospital name
' in labels, with a toggle label above a table of action controls. Clicking the toggle, visit-info
' or diagnosis label raises TreeStatusButtonClick and then Click, with the bar as sender. The bar
' never collapses itself; the owner answers those events by calling ShowAll or HideAll. HideAll
' shrinks the bar to the visit-info panel's height, which HideHeight reports. AddItemList fills
' the action table that this collapsing hides.
Option Explicit On

Imports CommonLib.GlobalEnum
Imports System.Drawing
Imports System.Windows.Forms

Namespace CommonLib
Public Class TreeBar

    Public Event TreeStatusButtonClick(ByVal sender As TreeBar)
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)

#Region "--变量--"
    Private m_strVisitInfo As String
    ''' <summary>
    ''' The bar only stores and returns this flag and never sets it.
    ''' </summary>
    Private m_blnIsLoadClass As Boolean = False
    Private m_bIsClinicVisit As Boolean = False
    Private m_strDiagnose As String
    Dim _strPatientID As String = String.Empty


#End Region

#Region "-- 属性 --"
    '是否是门诊行
    Public Property IsClinicVisit() As Boolean
        Get
            IsClinicVisit = m_bIsClinicVisit
        End Get
        Set(ByVal value As Boolean)
            m_bIsClinicVisit = value
        End Set
    End Property
    '是否已加载数据
    Public Property IsLoadClass() As Boolean
        Get
            Return m_blnIsLoadClass
        End Get
        Set(ByVal value As Boolean)
            m_blnIsLoadClass = value
        End Set
    End Property
    '就诊信息
    Public Property VisitView() As String
        Get
            Return m_strVisitInfo
        End Get
        Set(ByVal value As String)
            m_strVisitInfo = value
            ' The setter pushes the text straight into the label, so the label always mirrors the
            ' last value set.
            lbl_VisitInfo.Text = m_strVisitInfo
        End Set
    End Property
    '就诊诊断
    Public Property Diagnose() As String
        Get
            Return m_strDiagnose
        End Get
        Set(ByVal value As String)
            m_strDiagnose = value
            ' The label gets a fixed prefix while the getter returns the raw value: setting "X"
            ' shows "诊断：X" but Diagnose still returns "X".
            Me.lbl_Diagnose.Text = "诊断：" & m_strDiagnose
        End Set
    End Property

    Public Property strPatientID As String
        Get
            Return _strPatientID
        End Get
        Set(ByVal value As String)
            _strPatientID = value
        End Set
    End Property

    ''' <summary>
    ''' Hospital has no backing field, so it reads and writes the label text directly.
    ''' </summary>
    Public Property Hospital As String
        Get
            Return Me.lbl_Hospital.Text
        End Get
        Set(ByVal value As String)
            Me.lbl_Hospital.Text = value
        End Set
    End Property

#End Region

    Private Sub lblChangeTreeStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblChangeTreeStatus.Click
        ' TreeStatusButtonClick is raised before Click, so its handlers run first.
        RaiseEvent TreeStatusButtonClick(Me)
        RaiseEvent Click(Me, e)
    End Sub

    Public Sub AddItemList(ByVal items As List(Of Control))
        ' Controls are appended in list order. A Nothing list throws when ToArray is called.
        Me.TLP_Act.Controls.AddRange(items.ToArray())
    End Sub

    ''' <summary>
    ''' This is the height HideAll collapses the bar to.
    ''' </summary>
    Public ReadOnly Property HideHeight As Integer
        Get
            Return Me.pnl_VisitInfo.Height
        End Get
    End Property

    Public Sub ShowAll()
        ' AutoSize is turned on for the table, the panel and the bar so each grows back to fit its
        ' content. The arrow image then switches to the expanded glyph.
        Me.TLP_Act.AutoSize = True
        Me.pnl_ClinicVisit.AutoSize = True
        Me.AutoSize = True
        Me.lblChangeTreeStatus.Image = My.Resources.NaviButtonExtend_2
    End Sub

    Public Sub HideAll()
        ' AutoSize must be off before heights are set, or auto-sizing would override the fixed
        ' heights below.
        Me.TLP_Act.AutoSize = False
        Me.pnl_ClinicVisit.AutoSize = False
        Me.AutoSize = False
        ' The table is set to zero height, and the panel and bar are cut to the visit-info height,
        ' so only the header row stays visible.
        Me.TLP_Act.Height = 0
        Me.pnl_ClinicVisit.Height = Me.pnl_VisitInfo.Height
        Me.Height = Me.pnl_VisitInfo.Height
        Me.lblChangeTreeStatus.Image = My.Resources.NaviButtonExtend_1
    End Sub

    Private Sub lbl_VisitInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_VisitInfo.Click
        RaiseEvent TreeStatusButtonClick(Me)
        RaiseEvent Click(Me, e)
    End Sub

    Private Sub lbl_Diagnose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Diagnose.Click
        RaiseEvent TreeStatusButtonClick(Me)
        RaiseEvent Click(Me, e)

    End Sub

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.DoubleBuffered = True
    End Sub

    Public Sub SetTitleBackImage(ByVal IsSelected As Boolean)
        If IsSelected Then
            Me.pnl_VisitInfo.BackgroundImage = My.Resources.NaviBackColorSelected
        Else
            Me.pnl_VisitInfo.BackgroundImage = My.Resources.NaviBackColorNoSelected
        End If
        ' Refresh repaints at once so the new background shows immediately.
        Refresh()
    End Sub

End Class
End Namespace

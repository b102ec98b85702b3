' A ComboBox that swaps in its own colours and font while it has focus and can treat Enter as Tab.
' GotFocus saves the current look and applies the focus look, and LostFocus puts the saved look
' back. The saved font also serves as the flag that tells the two handlers whether a save is
' pending. EnabledChanged reuses the saved back colour, and the focus handlers leave controls with
' the Simple drop-down style alone.
Option Strict Off

Namespace CommonLib
''' <summary>将增加了焦点变色功能，决定回车键是否相当于Tab键的功能的ComboBox</summary>
Partial Public Class ComboBoxEx

#Region " Windows 窗体设计器生成的代码 "

    ''' <summary>
    ''' Designer constructor: it runs the parameterless constructor first, so InitializeComponent
    ''' has already run when the control joins the container.
    ''' </summary>
    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Windows.Forms 类撰写设计器支持所必需的
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器支持该调用。
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' The focus look defaults to the system tooltip back colour, normal window text and the
    ''' default control font.
    ''' </summary>
    Private m_clrFocusBackColor As System.Drawing.Color = SystemColors.Info
    Private m_clrFocusForeColor As System.Drawing.Color = SystemColors.WindowText
    Private m_fntFocusFont As System.Drawing.Font = Control.DefaultFont

    ''' <summary>
    ''' These hold the colours and font that LostFocus and EnabledChanged restore; GotFocus
    ''' captures them again whenever no font is held.
    ''' </summary>
    Private m_clrOldBackColor As System.Drawing.Color = BackColor
    Private m_clrOldForeColor As System.Drawing.Color = ForeColor
    Private m_fntOldFont As System.Drawing.Font = Nothing

    <System.ComponentModel.Description("得到焦点时的背景颜色")> Public Property FocusBackColor() As System.Drawing.Color
        Get
            Return m_clrFocusBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_clrFocusBackColor = Value
        End Set
    End Property

    <System.ComponentModel.Description("得到焦点时的前景颜色")> Public Property FocusForeColor() As System.Drawing.Color
        Get
            Return m_clrFocusForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_clrFocusForeColor = Value
        End Set
    End Property

    <System.ComponentModel.Description("得到焦点时的字体")> Public Property FocusFont() As System.Drawing.Font
        Get
            Return m_fntFocusFont
        End Get
        Set(ByVal Value As System.Drawing.Font)
            m_fntFocusFont = Value
        End Set
    End Property

    Private m_bReturnEqualTab As Boolean = True
    <System.ComponentModel.Description("决定回车键是否相当于TAB键"), System.ComponentModel.DefaultValue(True)> Public Property ReturnEqualTab() As Boolean
        Get
            Return m_bReturnEqualTab
        End Get
        Set(ByVal Value As Boolean)
            m_bReturnEqualTab = Value
        End Set
    End Property

    Private Sub ComboBoxEx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        If Enabled And DropDownStyle <> ComboBoxStyle.Simple Then
            ' A held font means GotFocus saved the original look; clearing it afterwards lets the
            ' next GotFocus save afresh.
            If Not m_fntOldFont Is Nothing Then
                BackColor = m_clrOldBackColor
                ForeColor = m_clrOldForeColor
                Font = m_fntOldFont
                m_fntOldFont = Nothing
            End If
        End If
    End Sub

    Private Sub ComboBoxEx_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If Enabled And DropDownStyle <> ComboBoxStyle.Simple Then
            ' Saving only when nothing is held stops a second GotFocus, arriving before LostFocus,
            ' from recording the focus colours as the originals.
            If m_fntOldFont Is Nothing Then
                m_clrOldBackColor = BackColor
                m_clrOldForeColor = ForeColor
                m_fntOldFont = Font
            End If

            BackColor = m_clrFocusBackColor
            ForeColor = m_clrFocusForeColor
            Font = m_fntFocusFont
        End If
    End Sub

    Private Sub ComboBoxEx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' With ReturnEqualTab on, Enter moves focus forward to the next tab-stop control,
        ' searching nested containers and wrapping at the end; with no owning form it falls back
        ' to sending a Tab keystroke.
        If e.KeyCode = Keys.Enter Then
            If m_bReturnEqualTab Then
                Dim frmOwner As System.Windows.Forms.Form = FindForm()
                If frmOwner Is Nothing Then
                    System.Windows.Forms.SendKeys.Send("{TAB}")
                Else
                    frmOwner.SelectNextControl(Me, True, True, True, True)
                End If
            End If
        End If
    End Sub

    Private Sub ComboBoxEx_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.EnabledChanged
        ' A disabled control shows the system Control colour; re-enabling restores the saved back
        ' colour, which is either the value read when the field was initialised or the one
        ' captured on the last GotFocus.
        If Enabled = False Then
            BackColor = System.Drawing.SystemColors.Control
        Else
            BackColor = m_clrOldBackColor
        End If
    End Sub
End Class
End Namespace

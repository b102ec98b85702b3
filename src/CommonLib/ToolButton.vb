' A user control that draws a label with a background image and text colour picked from a button
' type and a button status, and re-raises the label's clicks as its own Click event. ButtonType
' and ButtonStatus both write into lblButton, and the status setter reads the stored type. So set
' the type before the status. Text and Font are held on lblButton itself.
Namespace CommonLib
Public Class ToolButton

#Region "Constructor"

    ''' <summary>
    ''' Double buffering keeps the control from flickering when the label image is swapped.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        '在 InitializeComponent() 调用之后添加任何初始化。
        DoubleBuffered = True
    End Sub

#End Region

#Region "Button Click Event"

    ''' <summary>
    ''' Raised only from lblButton_Click, with this control as the sender.
    ''' </summary>
    Public Event Click(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Font"
    ''' <summary>
    ''' The font lives on lblButton, so reading and writing it go straight to the label.
    ''' </summary>
    Public Overrides Property Font() As Font
        Get
            Return lblButton.Font
        End Get
        Set(ByVal value As Font)
            lblButton.Font = value
        End Set
    End Property
#End Region

#Region "Button Text"

    ' Fields
    Private m_strText As String = ""

    ' Properties
    Public Property ButtonText() As String
        Get
            Return m_strText
        End Get
        Set(ByVal Value As String)
            ' The getter returns this field, so text written directly to lblButton.Text is not
            ' reported back.
            m_strText = Value
            lblButton.Text = m_strText
        End Set
    End Property

#End Region

#Region "Button Type"

    ''' <summary>
    ''' Stored as an Integer holding Enum_ButtonType values, so any integer is accepted.
    ''' </summary>
    Private m_nButtonType As Integer = GlobalEnum.Enum_ButtonType.General

    Public Property ButtonType() As Integer
        Get
            Return m_nButtonType
        End Get
        Set(ByVal Value As Integer)
            m_nButtonType = Value
            ' This shows the normal look for the type but leaves m_nButtonStatus as it was. A
            ' value outside both cases is stored with no visual change.
            Select Case Value

                Case GlobalEnum.Enum_ButtonType.General
                    lblButton.Image = My.Resources.btnValid
                    lblButton.ForeColor = SystemColors.ControlText
                Case GlobalEnum.Enum_ButtonType.Clinic
                    lblButton.Image = My.Resources.btnClinicValid
                    lblButton.ForeColor = SystemColors.ControlText
            End Select


        End Set
    End Property

#End Region

#Region "Button Status"

    ' Fields
    Private m_nButtonStatus As GlobalEnum.Enum_ButtonStatus = GlobalEnum.Enum_ButtonStatus.Normal

    ' Properties
    Public Property ButtonStatus() As GlobalEnum.Enum_ButtonStatus
        Get
            Return m_nButtonStatus
        End Get
        Set(ByVal Value As GlobalEnum.Enum_ButtonStatus)
            ' The look depends on the stored type. For example, Clinic with Selected gets the same
            ' image as Normal, while General with Selected gets btnSelect. For any other type
            ' value, only the status is stored.
            Select Case m_nButtonType
                Case GlobalEnum.Enum_ButtonType.General
                    Select Case Value
                        Case GlobalEnum.Enum_ButtonStatus.Normal
                            lblButton.Image = My.Resources.btnValid
                            lblButton.ForeColor = SystemColors.ControlText
                        Case GlobalEnum.Enum_ButtonStatus.Selected
                            lblButton.Image = My.Resources.btnSelect
                            lblButton.ForeColor = SystemColors.ControlText
                        Case GlobalEnum.Enum_ButtonStatus.Invalid
                            lblButton.Image = My.Resources.btnInvalid
                            lblButton.ForeColor = SystemColors.GrayText
                    End Select
                Case GlobalEnum.Enum_ButtonType.Clinic
                    Select Case Value
                        Case GlobalEnum.Enum_ButtonStatus.Normal
                            lblButton.Image = My.Resources.btnClinicValid
                            lblButton.ForeColor = SystemColors.ControlText
                        Case GlobalEnum.Enum_ButtonStatus.Selected
                            lblButton.Image = My.Resources.btnClinicValid
                            lblButton.ForeColor = SystemColors.ControlText
                        Case GlobalEnum.Enum_ButtonStatus.Invalid
                            lblButton.Image = My.Resources.btnClinicInvalid
                            lblButton.ForeColor = Color.FromArgb(100, 100, 100)
                    End Select
            End Select
            m_nButtonStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Refresh repaints at once after the image change instead of waiting for the next paint.
    ''' </summary>
    Public Sub ChangeStatus(ByVal eStatus As GlobalEnum.Enum_ButtonStatus)
        ButtonStatus = eStatus
        Refresh()
    End Sub

#End Region


    Private Sub lblButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblButton.Click
        ' Clicks land on the label that covers the control, so they are forwarded here with Me as
        ' the sender.
        RaiseEvent Click(Me, e)
    End Sub
End Class

End Namespace

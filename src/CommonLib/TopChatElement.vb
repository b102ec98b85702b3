' Draws the header for one chart series: its name, a symbol for the kind of vital sign, and a
' six-step scale from the upper limit down to the lower limit, all in one color. Setting the name
' also picks the symbol. Setting either limit refills the scale, but only once both limits hold a
' value.
Namespace CommonLib
Public Class TopChatElement

    Enum SignShape
        Breath
        Pulse
        Temperature
        Other
    End Enum

    ''' <summary>
    ''' The getter reads only the name label's color, while the setter recolors all eight labels.
    ''' </summary>
    Public Property ShowColor() As System.Drawing.Color
        Get
            Return lblTypeName.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            lblTypeName.ForeColor = value
            lblSignShape.ForeColor = value
            lblScale1.ForeColor = value
            lblScale2.ForeColor = value
            lblScale3.ForeColor = value
            lblScale4.ForeColor = value
            lblScale5.ForeColor = value
            lblScale6.ForeColor = value
        End Set
    End Property

    Public Property strTypeName() As String
        Get
            ' Tag holds the full name because Text may be shortened below.
            Return lblTypeName.Tag
        End Get
        Set(ByVal value As String)
            lblTypeName.Text = value
            lblTypeName.Tag = value

            ' A name longer than three characters shows its first two characters plus "...", and
            ' the full name moves into the tooltip. RemoveAll clears every tooltip on this
            ' ToolTip, not just the name label's.
            If lblTypeName.Text.Length > 3 Then
                lblTypeName.Text = lblTypeName.Text.Substring(0, 2) & "..."
                ToolTip1.SetToolTip(lblTypeName, value)
            Else
                ToolTip1.RemoveAll()
            End If

            ' Matching uses the full value, so shortening the display text does not change the
            ' symbol.
            Select Case value
                Case "体温", "体温_口表", "体温_腋表", "体温_肛表"
                    eSignShape = SignShape.Temperature
                Case "脉搏"
                    eSignShape = SignShape.Pulse
                Case "呼吸"
                    eSignShape = SignShape.Breath
                Case Else
                    eSignShape = SignShape.Other
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Pulse and Other draw the same dot. Temperature shows three marks, and Breath uses a smaller
    ''' bold square placed 3 px lower.
    ''' </summary>
    Private WriteOnly Property eSignShape() As SignShape
        Set(ByVal value As SignShape)
            Select Case value
                Case SignShape.Breath
                    lblSignShape.Text = "■"
                    lblSignShape.Font = New Drawing.Font("Verdana", 5.75, Drawing.FontStyle.Bold)
                    lblSignShape.Location = New Point(-2, 22)
                Case SignShape.Pulse
                    lblSignShape.Text = "●"
                    lblSignShape.Font = New Drawing.Font("Verdana", 9)
                    lblSignShape.Location = New Point(-2, 19)
                Case SignShape.Temperature
                    lblSignShape.Text = "● x o"
                    lblSignShape.Font = New Drawing.Font("Verdana", 9)
                    lblSignShape.Location = New Point(-2, 19)
                Case SignShape.Other
                    lblSignShape.Text = "●"
                    lblSignShape.Font = New Drawing.Font("Verdana", 9)
                    lblSignShape.Location = New Point(-2, 19)
            End Select
        End Set
    End Property

    Private m_UpLimit As Double?
    Public Property UpLimit() As Double?
        Get
            Return m_UpLimit
        End Get
        Set(ByVal value As Double?)
            m_UpLimit = value
            setScale()
        End Set
    End Property

    Private m_LowLimit As Double? = Nothing
    Public Property LowLimit() As Double?
        Get
            Return m_LowLimit
        End Get
        Set(ByVal value As Double?)
            m_LowLimit = value
            setScale()
        End Set
    End Property

    Private Sub setScale()
        ' Until both limits are set, the scale labels keep their previous text.
        If m_UpLimit.HasValue = False Then Exit Sub
        If m_LowLimit.HasValue = False Then Exit Sub

        Dim uLim As Double = m_UpLimit
        Dim lLim As Double = m_LowLimit

        ' With UpLimit 42 and LowLimit 32 the step is 2, giving labels 42, 40, 38, 36, 34, 32.
        Dim sStep As Double = (uLim - lLim) / 5

        ' Trailing zeros and then a bare point are trimmed, so "37.50" becomes "37.5" and "40.00"
        ' becomes "40".
        lblScale1.Text = uLim.ToString("#0.00").TrimEnd("0").TrimEnd("0").TrimEnd(".")
        lblScale2.Text = (uLim - sStep).ToString("#0.00").TrimEnd("0").TrimEnd("0").TrimEnd(".")
        lblScale3.Text = (uLim - sStep * 2).ToString("#0.00").TrimEnd("0").TrimEnd("0").TrimEnd(".")
        lblScale4.Text = (uLim - sStep * 3).ToString("#0.00").TrimEnd("0").TrimEnd("0").TrimEnd(".")
        lblScale5.Text = (uLim - sStep * 4).ToString("#0.00").TrimEnd("0").TrimEnd("0").TrimEnd(".")
        lblScale6.Text = (uLim - sStep * 5).ToString("#0.00").TrimEnd("0").TrimEnd("0").TrimEnd(".")

    End Sub

    Public Sub New()
        InitializeComponent()
        ' Double buffering keeps the panel from flickering while its labels repaint.
        DoubleBuffered = True
    End Sub

End Class
End Namespace

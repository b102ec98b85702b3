' Shows one line of text in a label, cutting it with "..." when it is too wide, and shows a
' separate hint while the pointer is over it. The full text is kept in m_strText, and the label's
' Paint decides what the label actually displays, so the Text setter only invalidates. Clicks on
' the label are re-raised as ControlClick with this control as sender.
Namespace CommonLib
Public Class LabelControl
    Inherits System.Windows.Forms.UserControl

#Region "Business Code"
    Private m_strText As String
    Private m_strTipText As String
    Private m_tpTip As New ToolTip
    Public Event ControlClick(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Overrides Property Text() As String
        Get
            Return m_strText
        End Get
        Set(ByVal value As String)
            ' Setting Text repaints the label, which picks up the new value in its Paint.
            m_strText = value
            lblText.Invalidate()
        End Set
    End Property

    Public Property TipText() As String
        Get
            Return m_strTipText
        End Get
        Set(ByVal value As String)
            m_strTipText = value
        End Set
    End Property

    Private Sub lblText_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles lblText.Paint
        Dim g As Graphics = e.Graphics
        ' The text fits as it is, so it is shown whole.
        If (g.MeasureString(m_strText, lblText.Font).Width <= lblText.Width) Then
            lblText.Text = m_strText
            Exit Sub
        End If
        Dim str As String = String.Empty
        ' Drops characters from the end until the prefix plus "..." fits. If even "..." alone is
        ' too wide, the loop ends with an empty prefix and only "..." is shown.
        For i As Integer = m_strText.Length - 1 To 0 Step -1
            str = m_strText.Substring(0, i)
            If (g.MeasureString(str & "...", lblText.Font).Width <= lblText.Width) Then
                Exit For
            End If
        Next
        lblText.Text = str & "..."
    End Sub

    Private Sub lblText_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblText.MouseEnter
        lblText.BackColor = SystemColors.ButtonFace
        m_tpTip.Active = True
        m_tpTip.ShowAlways = True
        ' The hint stays up for as long as 30 seconds; ShowAlways lets it appear even when the
        ' form isn't active.
        m_tpTip.AutoPopDelay = 30000
        m_tpTip.SetToolTip(lblText, m_strTipText)
    End Sub

    Private Sub lblText_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblText.MouseLeave
        ' Deactivating hides the hint until the next enter turns it back on.
        m_tpTip.Active = False
        lblText.BackColor = System.Drawing.SystemColors.ButtonHighlight
    End Sub

    Private Sub lblText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblText.Click
        RaiseEvent ControlClick(Me, e)
    End Sub

    Private Sub LabelControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' This control creates the ToolTip, so it disposes of it too.
        m_tpTip.Dispose()
    End Sub

#End Region

    Public Sub New()
        InitializeComponent()
        Me.DoubleBuffered = True
    End Sub

End Class
End Namespace

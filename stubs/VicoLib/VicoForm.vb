' Stand-in for VicoLib, an outside UI library that can't be had: the skinned form frame that
' CommonLib's dialogs derive from, and its message box, with only the members CommonLib uses.
Namespace VicoLib
    ''' <summary>A borderless form with a title strip on top and a strip at the bottom.</summary>
    Public Class VicoForm
        Inherits Form

        Public Enum FormTypes
            Normal
            DoubleBuffer
        End Enum

        Protected Friend WithEvents pnl_MainTop As New Panel With {.Name = "pnl_MainTop", .Dock = DockStyle.Top, .Height = 7}
        Protected Friend WithEvents pnl_MainTopMiddle As New Panel With {.Name = "pnl_MainTopMiddle", .Dock = DockStyle.Fill}
        Protected Friend WithEvents pnl_MainTopRight As New Panel With {.Name = "pnl_MainTopRight", .Dock = DockStyle.Right, .Width = 8}
        Protected Friend WithEvents pnl_MainBottom As New Panel With {.Name = "pnl_MainBottom", .Dock = DockStyle.Bottom, .Height = 8}
        Protected Friend WithEvents pnl_MainBottomMiddle As New Panel With {.Name = "pnl_MainBottomMiddle", .Dock = DockStyle.Fill}
        Protected Friend WithEvents pnl_MainBottomRight As New Panel With {.Name = "pnl_MainBottomRight", .Dock = DockStyle.Right, .Width = 8}
        Private m_eFormType As FormTypes = FormTypes.Normal

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            pnl_MainTop.Controls.Add(pnl_MainTopMiddle)
            pnl_MainTop.Controls.Add(pnl_MainTopRight)
            pnl_MainBottom.Controls.Add(pnl_MainBottomMiddle)
            pnl_MainBottom.Controls.Add(pnl_MainBottomRight)
            Controls.Add(pnl_MainTop)
            Controls.Add(pnl_MainBottom)
        End Sub

        ''' <summary>The caption drawn in the title strip (and the window text).</summary>
        Public Property TitleText As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
                pnl_MainTopMiddle.Invalidate()
            End Set
        End Property

        Public Property FormType As FormTypes
            Get
                Return m_eFormType
            End Get
            Set(ByVal value As FormTypes)
                m_eFormType = value
                DoubleBuffered = (value = FormTypes.DoubleBuffer)
            End Set
        End Property

        Private Sub pnl_MainTopMiddle_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnl_MainTopMiddle.Paint
            TextRenderer.DrawText(e.Graphics, TitleText, Font, New Point(4, 6), ForeColor)
        End Sub
    End Class

    ''' <summary>A message box in the VicoForm frame.</summary>
    Public Class VicoMessageBox
        Inherits VicoForm

        ''' <summary>When False, callers answer for the box instead of showing it (unattended runs).</summary>
        Public Shared Property bShowMessageBox As Boolean = True

        Public Sub New(ByVal Owner As Form, ByVal Prompt As String, ByVal Details As String, ByVal Title As String,
                       ByVal Buttons As MessageBoxButtons, ByVal Icons As MessageBoxIcon, ByVal DefaultButton As MessageBoxDefaultButton)
            Me.Owner = Owner
            pnl_MainTop.Height = 30
            TitleText = Title
            StartPosition = If(Owner Is Nothing, FormStartPosition.CenterScreen, FormStartPosition.CenterParent)
            ClientSize = New Size(360, 170)
            Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
            Dim results As DialogResult() = ButtonResults(Buttons)
            For i As Integer = results.Length - 1 To 0 Step -1
                Dim btn As New Button With {.Text = results(i).ToString(), .DialogResult = results(i)}
                pnlButtons.Controls.Add(btn)
                If i = CInt(DefaultButton) \ &H100 Then AcceptButton = btn
            Next
            Controls.Add(New TextBox With {.Name = "txtDetails", .Text = Details, .Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .Visible = Not String.IsNullOrEmpty(Details)})
            Controls.Add(New Label With {.Name = "lblPrompt", .Text = Prompt, .Dock = DockStyle.Top, .Height = 40})
            Controls.Add(pnlButtons)
            pnl_MainTop.SendToBack()
        End Sub

        Private Shared Function ButtonResults(ByVal Buttons As MessageBoxButtons) As DialogResult()
            Select Case Buttons
                Case MessageBoxButtons.OKCancel : Return {DialogResult.OK, DialogResult.Cancel}
                Case MessageBoxButtons.YesNo : Return {DialogResult.Yes, DialogResult.No}
                Case MessageBoxButtons.YesNoCancel : Return {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
                Case MessageBoxButtons.RetryCancel : Return {DialogResult.Retry, DialogResult.Cancel}
                Case MessageBoxButtons.AbortRetryIgnore : Return {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore}
                Case Else : Return {DialogResult.OK}
            End Select
        End Function
    End Class
End Namespace

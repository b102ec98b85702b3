Namespace CommonLib
''' <summary>
''' ExtendedInputBox's mouse hook: raises OnMouseActivity for every mouse message of the
''' application (a message filter), with the position in screen coordinates and Clicks 1 for a
''' button press, 2 for a double click and 0 for a move or wheel. Only the application's own
''' messages are seen, whatever bInstallGlobal says. Stop ends it.
''' </summary>
Public Class MouseHook
    Implements IMessageFilter

    Private Const WM_MOUSEMOVE As Integer = &H200
    Private Const WM_MOUSELAST As Integer = &H20E

    Public Event OnMouseActivity As MouseEventHandler

    Private m_bStarted As Boolean

    Public Sub New(ByVal bInstallGlobal As Boolean)
        Application.AddMessageFilter(Me)
        m_bStarted = True
    End Sub

    Public Sub [Stop]()
        If m_bStarted Then
            Application.RemoveMessageFilter(Me)
            m_bStarted = False
        End If
    End Sub

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
        If m.Msg < WM_MOUSEMOVE OrElse m.Msg > WM_MOUSELAST Then Return False
        Dim nClicks As Integer = 0
        Dim eButton As MouseButtons = MouseButtons.None
        Select Case m.Msg
            Case ExtendedInputBox.WM_LBUTTONDOWN : nClicks = 1 : eButton = MouseButtons.Left
            Case ExtendedInputBox.WM_RBUTTONDOWN : nClicks = 1 : eButton = MouseButtons.Right
            Case &H207 : nClicks = 1 : eButton = MouseButtons.Middle
            Case ExtendedInputBox.WM_LBUTTONDBLCLK : nClicks = 2 : eButton = MouseButtons.Left
            Case ExtendedInputBox.WM_RBUTTONDBLCLK : nClicks = 2 : eButton = MouseButtons.Right
            Case ExtendedInputBox.WM_MBUTTONDBLCLK : nClicks = 2 : eButton = MouseButtons.Middle
        End Select
        Dim pt As Point = Control.MousePosition
        RaiseEvent OnMouseActivity(Me, New MouseEventArgs(eButton, nClicks, pt.X, pt.Y, 0))
        Return False
    End Function
End Class
End Namespace

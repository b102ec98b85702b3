' Hosts another program's top-level window inside this control. SetEmbedProcess starts the program
' and waits until it is idle. It then takes the program's main window handle and reparents that
' window under this control's handle. After that, OnSizeChanged keeps the window stretched to the
' control's size. The started process and the window handle are the shared state, and EndProcess
' kills and releases the process before each new embed and when the control is disposed.
Imports System.Runtime.InteropServices
Namespace CommonLib
Public Class EmbedPanel
    Private Const SWP_NOOWNERZORDER As Integer = &H200
    Private Const SWP_NOREDRAW As Integer = &H8
    Private Const SWP_NOZORDER As Integer = &H4
    Private Const SWP_SHOWWINDOW As Integer = &H40
    Private Const WS_EX_MDICHILD As Integer = &H40
    Private Const SWP_FRAMECHANGED As Integer = &H20
    Private Const SWP_NOACTIVATE As Integer = &H10
    Private Const SWP_ASYNCWINDOWPOS As Integer = &H4000
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const GWL_STYLE As Integer = (-16)
    Private Const WS_VISIBLE As Integer = &H10000000
    Private Const WM_CLOSE As Integer = &H10
    Private Const WS_CHILD As Integer = &H40000000
    ''' <summary>
    ''' Process owned by this control; EndProcess kills and disposes it, and it is Nothing when no
    ''' program has been started or after it was ended.
    ''' </summary>
    Private m_process As Process = Nothing
    ''' <summary>
    ''' Main window handle of the embedded program; stays IntPtr.Zero until the first embed
    ''' succeeds, which OnSizeChanged checks before moving it.
    ''' </summary>
    Private appWin As IntPtr
    <DllImport("user32.dll", ExactSpelling:=True, CharSet:=CharSet.Unicode, SetLastError:=True)> Private Shared Function GetWindowThreadProcessId(ByVal hWnd As Long, ByVal lpdwProcessId As Long) As Long
    End Function


    <DllImport("user32.dll", SetLastError:=True)> Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <DllImport("user32.dll", SetLastError:=True)> Private Shared Function SetParent(ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As Long
    End Function

    <DllImport("user32.dll", EntryPoint:="GetWindowLongA", SetLastError:=True)> Private Shared Function GetWindowLong( _
      ByVal hwnd As IntPtr, _
      ByVal nIndex As Integer) As Long
    End Function

    <DllImport("user32.dll", EntryPoint:="SetWindowLongA", SetLastError:=True)> Private Shared Function SetWindowLong( _
      ByVal hwnd As IntPtr, _
      ByVal nIndex As Integer, _
      ByVal dwNewLong As Integer) As Integer
    End Function

    <DllImport("user32.dll", SetLastError:=True)> _
    Private Shared Function SetWindowPos(ByVal hwnd As IntPtr, ByVal hWndInsertAfter As Long, ByVal x As Long, ByVal y As Long, ByVal cx As Long, ByVal cy As Long, ByVal wFlags As Long) As Long
    End Function

    <DllImport("user32.dll", SetLastError:=True)> _
    Private Shared Function MoveWindow(ByVal hwnd As IntPtr, _
    ByVal x As Integer, _
    ByVal y As Integer, _
    ByVal cx As Integer, _
    ByVal cy As Integer, _
    ByVal repaint As Boolean) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="PostMessageA", SetLastError:=True)> _
    Private Shared Function PostMessage( _
    ByVal hwnd As IntPtr, _
    ByVal Msg As UInt32, _
    ByVal wParam As Long, _
    ByVal lParam As Long) As Boolean
    End Function
    ''' <summary>
    ''' Each call ends the process started before, starts a new process and replaces the stored
    ''' process and window handle with the new ones.
    ''' </summary>
    Public Sub SetEmbedProcess(ByVal exeName As String, Optional ByVal args As String = Nothing, Optional ByVal nWaitingMSecond As Integer = 0)
        Try
            ' Ends the previously started program first, so this control owns at most one process
            ' at a time.
            EndProcess()
            m_process = New Process()
            m_process.StartInfo.FileName = exeName
            m_process.StartInfo.Arguments = args
            ' Starting minimized keeps the program's window from appearing at normal size on the
            ' desktop before it is moved into this control.
            m_process.StartInfo.WindowStyle = ProcessWindowStyle.Minimized
            Try
                m_process.Start()
            Catch
                m_process.Dispose()
                m_process = Nothing
                Throw
            End Try
            ' Waiting until the program's message loop is idle gives it time to create its main
            ' window, so MainWindowHandle is read after that window exists.
            m_process.WaitForInputIdle()
            appWin = m_process.MainWindowHandle
        Catch ex As Exception
            Throw ex
        End Try
        ' Makes the program's window a child of this control; reading Me.Handle creates the
        ' control's handle if it does not exist yet.
        SetParent(appWin, Me.Handle)
        If nWaitingMSecond > 0 Then
            System.Threading.Thread.Sleep(nWaitingMSecond)
        End If
        ' Replaces the whole window style with WS_VISIBLE alone, dropping the caption, border and
        ' all other style bits so only the program's content shows.
        SetWindowLong(appWin, GWL_STYLE, WS_VISIBLE)
        ' Fills the control from its top-left corner at the control's current size.
        MoveWindow(appWin, 0, 0, Me.Width, Me.Height, True)
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        ' Skipped until a window has been embedded; after that the embedded window follows every
        ' resize of the control.
        If appWin <> IntPtr.Zero Then
            MoveWindow(appWin, 0, 0, Me.Width, Me.Height, True)
        End If
        MyBase.OnSizeChanged(e)
    End Sub

    Private Sub EmbedPanel_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        EndProcess()
    End Sub

    ''' <summary>
    ''' Kills the program only if it is still running, then releases and clears the process; a
    ''' second call finds Nothing and does nothing.
    ''' </summary>
    Private Sub EndProcess()
        If Not m_process Is Nothing Then
            If Not m_process.HasExited Then
                m_process.Kill()
            End If
            m_process.Dispose()
            m_process = Nothing
        End If
    End Sub

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.DoubleBuffered = True
    End Sub
End Class
End Namespace

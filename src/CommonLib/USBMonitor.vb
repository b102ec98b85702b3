' Watches for device changes and for two registered window messages that report a key being pushed
' or pulled, and raises OnUSBKeyChanged for each. USBMonitor takes a window handle (the active
' form's or one the caller gives) and creates a _USBMonitor. That object builds its own native
' window titled "MessageServer" and sends each message to the monitor's TriggerEvents. The
' monitor's Enabled flag gates only WM_DEVICECHANGE. The two registered messages raise the event
' whether or not the monitor is enabled. Dispose destroys or releases the internal window once.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace CommonLib
''' <summary>
''' Thrown by the USBMonitor constructors when no usable window handle is available.
''' </summary>
Public Class USBMonitorException
    Inherits System.ApplicationException
    Public Sub New(ByVal szMessage As String)

        MyBase.New(szMessage)

    End Sub

End Class


Friend Class _USBMonitor
    Inherits System.Windows.Forms.NativeWindow

    Private fMonitor As USBMonitor

    Private WINDOWTITLE_SERVER As String = "MessageServer"
    ''' <summary>
    ''' The Windows device-change notification message.
    ''' </summary>
    Private Const WM_DEVICECHANGE As Integer = &H219

    Private MSG_PUSH_KEY As String = "PUSH USBKEY"
    Private MSG_PULL_KEY As String = "PULL KEY"

    <DllImport("user32.dll", EntryPoint:="RegisterWindowMessage")> _
    Public Shared Function RegisterWindowMessage(ByVal lpString As String) As IntPtr
    End Function
    ''' <summary>
    ''' Zero until the matching property first registers the message.
    ''' </summary>
    Private m_MSG_PUSH_KEYMessageId As IntPtr
    Private m_MSG_PULL_KEYMessageId As IntPtr

    Public Sub New(ByVal aMonitor As USBMonitor)

        fMonitor = aMonitor
        Dim cp As New CreateParams

        cp.Caption = WINDOWTITLE_SERVER
        CreateHandle(cp)

    End Sub


    Protected Overrides Sub WndProc(ByRef aMessage As System.Windows.Forms.Message)

        ' Device changes raise the event with no key ID and False, so handlers cannot tell an
        ' insertion from a removal in this case.
        If aMessage.Msg = WM_DEVICECHANGE AndAlso fMonitor.Enabled Then
            fMonitor.TriggerEvents()
        ElseIf aMessage.Msg = MSG_PUSH_KEYMessageId.ToInt32 Then
            ' The key ID is WParam formatted as a decimal number.
            fMonitor.TriggerEvents(aMessage.WParam.ToString, True)
        ElseIf aMessage.Msg = MSG_PULL_KEYMessageId.ToInt32 Then
            fMonitor.TriggerEvents(aMessage.WParam.ToString, False)
        End If
        ' Every message still reaches the default processing, including the ones handled above.
        MyBase.WndProc(aMessage)

    End Sub
    Public ReadOnly Property MSG_PUSH_KEYMessageId() As IntPtr
        Get
            Dim id As IntPtr = IntPtr.Zero
            ' RegisterWindowMessage returns zero on failure, so a failed registration is tried
            ' again on the next read. A given string always yields the same ID within a session.
            If id.Equals(m_MSG_PUSH_KEYMessageId) Then
                m_MSG_PUSH_KEYMessageId = RegisterWindowMessage(MSG_PUSH_KEY)
            End If
            Return m_MSG_PUSH_KEYMessageId
        End Get
    End Property
    Public ReadOnly Property MSG_PULL_KEYMessageId() As IntPtr
        Get
            Dim id As IntPtr = IntPtr.Zero
            If id.Equals(m_MSG_PULL_KEYMessageId) Then
                m_MSG_PULL_KEYMessageId = RegisterWindowMessage(MSG_PULL_KEY)
            End If
            Return m_MSG_PULL_KEYMessageId
        End Get

    End Property

End Class

Public Class USBMonitor
    Implements IDisposable

    ''' <summary>
    ''' USBKeyID is Nothing for plain device-change notifications.
    ''' </summary>
    Public Event OnUSBKeyChanged(ByVal USBKeyID As String, ByVal bInserted As Boolean)

    Private m_Internal As _USBMonitor
    Private m_Handle As IntPtr
    Private m_bDisposed As Boolean
    Private m_bEnabled As Boolean
    Public Property Enabled() As Boolean
        Get
            Return m_bEnabled
        End Get
        Set(ByVal Value As Boolean)
            ' Enabling from False sets the flag. It attaches m_Handle only when the internal
            ' window has no handle yet. Setting the current value again does nothing.
            If Not m_bEnabled Then
                If Value Then
                    If m_Internal.Handle = IntPtr.Zero Then
                        m_Internal.AssignHandle(m_Handle)
                    End If
                    m_bEnabled = True
                End If
            End If
            If m_bEnabled Then
                If Not Value Then
                    m_bEnabled = False
                End If
            End If
        End Set
    End Property

    Public Sub New()

        ' Form.ActiveForm is Nothing when no form of this application is active, for example when
        ' another program has focus.
        If Form.ActiveForm Is Nothing Then
            Throw New USBMonitorException("There is no active form!")
        Else
            m_Handle = Form.ActiveForm.Handle
        End If
        Initialize()

    End Sub

    Public Sub New(ByVal aHandle As IntPtr)

        If aHandle = IntPtr.Zero Then
            Throw New USBMonitorException("Invalid handle!")
        Else
            m_Handle = aHandle
        End If
        Initialize()

    End Sub

    Private Sub Initialize()

        m_Internal = New _USBMonitor(Me)
        m_bDisposed = False
        m_bEnabled = False

        ' m_bEnabled was just set to False so that this assignment takes the enabling branch.
        Me.Enabled = True

    End Sub

    Friend Sub TriggerEvents()
        RaiseEvent OnUSBKeyChanged(Nothing, False)
    End Sub
    Friend Sub TriggerEvents(ByVal USBKeyID As String, ByVal bInserted As Boolean)
        RaiseEvent OnUSBKeyChanged(USBKeyID, bInserted)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

    ''' <summary>
    ''' Runs only once. m_bDisposed is set even when there was no handle, so later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal aDisposing As Boolean)

        If Not m_bDisposed Then
            If Not m_Internal.Handle = IntPtr.Zero Then
                Try
                    m_Internal.DestroyHandle()
                Catch ex As InvalidCastException
                    ' Mono destroys only a control's window; there the window is released instead.
                    m_Internal.ReleaseHandle()
                End Try
                ' Drops the reference only after the window is destroyed or released.
                m_Internal = Nothing
            End If
        End If
        m_bDisposed = True

    End Sub

End Class
End Namespace

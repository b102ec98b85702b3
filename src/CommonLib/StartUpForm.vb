' Shows a startup progress bar and label while files load, with a 200 ms timer moving the bar
' toward the ceiling of the current loading stage. Callers on any thread assign StatusInfo. The
' setter reruns itself on the UI thread, raises the bar to the old stage's ceiling, then stores
' the new stage and sets its label text. Each timer tick adds one to the bar until it reaches that
' ceiling, unless the shared pause flag is set. The shared Instanced flag is True from Load until
' FormClosed.
Imports System.Threading
Imports System.Timers

Namespace CommonLib

Public Partial Class StartUpForm

    ' 属性声明 -------------------------------------------------------------------

    Public Property StatusInfo() As GlobalType.Structure_StartUpStatusInfo
        Get
            '----------------
            Return Me.m_stStatusInfo
            '----------------
        End Get
        Set(ByVal oValue As GlobalType.Structure_StartUpStatusInfo)

            If (Me.InvokeRequired = True) Then
                ' Invoke blocks the calling thread until the setter has rerun on the UI thread.
                ' Exit Property keeps the calling thread from also touching the controls.
                Me.Invoke(New System.Action(Of GlobalType.Structure_StartUpStatusInfo)(Sub(v) Me.StatusInfo = v), New Object() {oValue})
                Exit Property
            End If

            ' 为保证滚动条始终向前滚动，才换文件，强制到预设的最大值
            If (Me.psb_StartUpInfo.Value < Me.StatusInfo.CurMaxPercent) Then

                If (Me.psb_StartUpInfo.InvokeRequired = True) Then
                    '----------------------------------------
                    Me.Invoke(New SetProgressValueHandler(AddressOf Me.SetProgressValue), New Object() {Me.StatusInfo.CurMaxPercent})
                    '----------------------------------------
                End If

                ' Reads the old stage's ceiling before oValue replaces it, so a stage the timer
                ' had not finished counting shows as complete. Example: bar at 37, old ceiling 50,
                ' new ceiling 80 gives a jump to 50, then 30 ticks (about 6 s) up to 80.
                Me.psb_StartUpInfo.Value = Me.m_stStatusInfo.CurMaxPercent ' 能保证100%的进度更新

            End If
            ' end of if

            Me.m_stStatusInfo = oValue

            ' 重置标签
            If (String.IsNullOrEmpty(Me.m_stStatusInfo.FileName) = True) Then
                ' An empty or Nothing FileName shows the general initialization message instead of
                ' a file name.
                Me.lbl_StartUpInfo.Text = "正在进行初始化，请稍候..."
            Else
                Me.lbl_StartUpInfo.Text = "正在加载" & Me.m_stStatusInfo.FileName & "文件，请稍候..."
            End If
            ' end of if

        End Set
    End Property ' StatusInfo()


    ''' <summary>
    ''' Shared by all instances. While True, the timer adds nothing, but assigning StatusInfo can
    ''' still raise the bar.
    ''' </summary>
    Public Shared Property PauseStartUpForm() As Boolean
        Get
            Return StartUpForm.m_bPause
        End Get
        Set(ByVal value As Boolean)
            StartUpForm.m_bPause = value
        End Set
    End Property

    ''' <summary>
    ''' True between this form's Load and FormClosed events.
    ''' </summary>
    Public Shared ReadOnly Property Instanced() As Boolean
        Get
            Return StartUpForm.m_bInstanced
        End Get
    End Property


    ' 事件处理 -------------------------------------------------------------------


    Private Sub StartUpForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Shows the version of the running application's assembly.
        Me.lbl_VersionInfo.Text = String.Concat("Version ",
                                    My.Application.Info.Version.ToString())

        StartUpForm.m_bInstanced = True
        StartUpForm.m_bPause = False

        ' One step per 200 ms tick means the bar gains at most 5 units a second.
        Me.timer_StartUpForm.Interval = 200.0
        ' Makes Elapsed marshal through the form's Invoke, which is why the handler may touch
        ' controls directly.
        Me.timer_StartUpForm.SynchronizingObject = Me
        Me.timer_StartUpForm.Start()

    End Sub ' StartUpForm_Load()


    Private Sub StartUpForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' Cleared before the timer is closed. Close stops further Elapsed events and frees the
        ' timer.
        StartUpForm.m_bInstanced = False

        ' 销毁定时器
        Me.timer_StartUpForm.Close()

    End Sub ' StartUpForm_FormClosed()


    ''' <summary>
    ''' SynchronizingObject is set to the form, so this handler runs on the UI thread, not a
    ''' thread-pool thread.
    ''' </summary>
    Private Sub timer_StartUpForm_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timer_StartUpForm.Elapsed

        ' A paused form keeps its bar where it is.
        If (StartUpForm.m_bPause = True) Then Exit Sub

        ' 记住一定要小于才加?
        ' 防止在临界值附近像“过山车”一样
        If (Me.psb_StartUpInfo.Value < Me.m_stStatusInfo.CurMaxPercent) Then

            ' 自动加1
            Me.psb_StartUpInfo.Value += 1

            ' Each Update call runs on the UI thread. Any exception
            ' is swallowed, so a failed repaint just skips a frame.
            Try
                ' Update paints invalidated regions at once instead of waiting for a queued paint
                ' message.
                Me.Update()

                Me.psb_StartUpInfo.Update()
            Catch oEx As Exception

            End Try
        End If

    End Sub ' timer_StartUpForm_Elapsed()


    ''' <summary>
    ''' An out-of-range value makes the ProgressBar throw ArgumentOutOfRangeException. The catch
    ''' leaves the bar unchanged.
    ''' </summary>
    Public Sub SetProgressValue(ByVal nValue As Integer)

        Try
            Me.psb_StartUpInfo.Value = nValue
        Catch oEx As Exception

        End Try

    End Sub ' SetProgressValue()


    ' 内部变量 -------------------------------------------------------------------

    Private m_stStatusInfo As GlobalType.Structure_StartUpStatusInfo = Nothing

    Private Shared m_bPause As Boolean
    Private Shared m_bInstanced As Boolean


    ' 构造函数 -------------------------------------------------------------------

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.DoubleBuffered = True


    End Sub ' New()

    ''' <summary>
    ''' This is a System.Timers.Timer rather than a Forms timer. It does not run until Load starts
    ''' it.
    ''' </summary>
    Private WithEvents timer_StartUpForm As New System.Timers.Timer

    ''' <summary>
    ''' The StatusInfo setter uses this delegate to marshal a bar value through Invoke.
    ''' </summary>
    Private Delegate Sub SetProgressValueHandler(ByVal nValue As Integer)

End Class


End Namespace
' end of Namespace

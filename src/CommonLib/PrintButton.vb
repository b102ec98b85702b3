Namespace CommonLib
''' <summary>
''' 打印按钮
''' </summary>
Public Class PrintButton

    ''' <summary>
    ''' 打印事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="ePrintType"></param>
    Public Event Print(ByVal sender As Object, ByVal ePrintType As GlobalEnum.Enum_PrintType)

    Public Property ShowText() As String
        Get
            ' Reads dbtnPrint.Text directly, so this control keeps no copy of its own.
            Return Me.dbtnPrint.Text
        End Get
        Set(ByVal value As String)
            Me.dbtnPrint.Text = value
        End Set
    End Property

    ''' <summary>
    ''' 直接打印按钮鼠标点击事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dbtnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dbtnPrint.Click
        ' Clicking the button itself always prints directly. Choosing a printer is offered only
        ' through menuPrint, which is attached as the button's ContextMenuStrip.
        RaiseEvent Print(Me, GlobalEnum.Enum_PrintType.PrintOnly)
    End Sub

    ''' <summary>
    ''' 直接打印菜单项鼠标点击事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miPrintOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPrintOnly.Click
        RaiseEvent Print(Me, GlobalEnum.Enum_PrintType.PrintOnly)
    End Sub

    ''' <summary>
    ''' 选择打印机菜单项鼠标点击事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub miPrinterFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles miPrinterFirst.Click
        ' This is the only place PrinterFirst is raised.
        RaiseEvent Print(Me, GlobalEnum.Enum_PrintType.PrinterFirst)
    End Sub

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        InitializeComponent()
        Me.DoubleBuffered = True
    End Sub

End Class
End Namespace

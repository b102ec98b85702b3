Imports VicoLib
Imports System.Windows.Forms

Namespace CommonLib
''' <summary>
''' 报告打印适配器，使用者直接创建该窗体，作为主窗体的子窗体显示，完成打印任务
''' </summary>
''' <remarks></remarks>
Public Class ReportPrintForm
    Inherits VicoForm

    Private m_oXMLReportOCX As AxMedXML2Lib.AxMedXML2

    ''' <summary>
    ''' 打印窗体的实例，使用者通过该接口的属性和方法完成报告打印
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Try
            m_oXMLReportOCX = New AxMedXML2Lib.AxMedXML2
            DirectCast(m_oXMLReportOCX, System.ComponentModel.ISupportInitialize).BeginInit()
            m_oXMLReportOCX.Enabled = True

            Me.Controls.Add(m_oXMLReportOCX)
            DirectCast(m_oXMLReportOCX, System.ComponentModel.ISupportInitialize).EndInit()
        Catch exp As Exception
            WriteExceptionToLog(exp)
        End Try

        If m_oXMLReportOCX.Created Then
            ' 设置报告打印控件不可编辑
            m_oXMLReportOCX.Editable = 0
        Else
            ' 控件无法加载，则去掉该控件
            Me.Controls.Remove(m_oXMLReportOCX)
        End If

        ' 采用双缓冲减少窗体频闪
        Me.DoubleBuffered = True
    End Sub

    ''' <summary>
    ''' 获取控件的状态，若有效，则可使用
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return m_oXMLReportOCX.Created
        End Get
    End Property

    Private m_strLastError As String = String.Empty
    ''' <summary>
    ''' 获取控件的最后报错情况
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LastError() As String
        Get
            Return m_strLastError
        End Get
    End Property

    ''' <summary>
    ''' 打印XML文件，若有出错，则需要通过LastError接口获取错误描述
    ''' </summary>
    ''' <param name="strXMLAbsolutePath">整理好的XML绝对地址</param>
    ''' <param name="strXSLAbsolutePath">XML对应的样式表绝对地址</param>
    ''' <returns>0-正常 其他-异常</returns>
    ''' <remarks></remarks>
    Public Function Print(ByVal strXMLAbsolutePath As String, ByVal strXSLAbsolutePath As String) As Integer
        ' Either file missing returns 6890 before the control is used, with LastError describing
        ' the missing file.
        m_strLastError = String.Empty
        If Not System.IO.File.Exists(strXMLAbsolutePath) OrElse Not System.IO.File.Exists(strXSLAbsolutePath) Then
            m_strLastError = "XML或XSL文件不存在"
            Return 6890
        End If

        Try
            ' The steps run in order: open, show, print. Each stops at its first failure with its
            ' own code, 6881 for open, 6883 for show and 6884 for print.
            If 0 <> m_oXMLReportOCX.OpenReport(strXMLAbsolutePath, strXSLAbsolutePath) Then
                m_strLastError = "打开报告失败"
                Return 6881
            End If
            If 0 <> m_oXMLReportOCX.ShowReport() Then
                m_strLastError = "显示报告失败"
                Return 6883
            End If
            ' Only a return of 1 counts as a print failure. Any other value from Print(0) falls
            ' through to 0.
            If 1 = m_oXMLReportOCX.Print(0) Then
                m_strLastError = "打印报告失败"
                Return 6884
            End If
        Catch exp As Exception
            ' LastError is cleared at the start of each call, so after a later success it is
            ' empty.
            m_strLastError = exp.Message
            Return 6882
        End Try

        Return 0
    End Function

    ''' <summary>
    ''' 设置打印机
    ''' </summary>
    ''' <param name="strPrinterName">打印机名称</param>
    ''' <returns>设置是否成功</returns>
    ''' <remarks></remarks>
    Public Function SetPrinter(ByVal strPrinterName As String) As Boolean
        Try
            ' True only for a 0 result. An exception from the control is swallowed and reported as
            ' False.
            If 0 = m_oXMLReportOCX.SetPrinter(strPrinterName) Then
                Return True
            End If
        Catch exp As Exception
            Return False
        End Try

        Return False
    End Function

End Class
End Namespace

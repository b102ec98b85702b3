' Prints or previews the tables of a DataSet as ruled grids whose layout comes from an XML format
' file: paper, margins, header columns, per-column body styles and free text with $P{name}
' placeholders. Print and PrintPreview first call InitPrintData so a subclass can supply data,
' then may run PrintPage once with no Graphics to count pages, and then hand the PrintDocument
' over to real printing or to the preview form. Each page runs InitPageSettings, static content,
' header text, header rules and then records. PrintRecord cuts printed text out of a copy of the
' data, so a record cut off at the page end continues on the next page. Table, record, page and
' line counters in shared fields carry state from page to page.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Xml
Imports System.Data
Imports CommonLib.PrintType

Namespace CommonLib
''' <summary>
''' 通用打印表格类
''' </summary>
Public Class PrintTable

    ''' <summary>系数，用于单位转换</summary>
    Private Const Coefficient_FromCM_ToPixel As Single = 39.37 'mm-》》inch inch：英寸  mm：毫米 (1 inch 等于 25.4 mm

#Region "常用变量定义"
    ''' <summary>XML格式文件路径</summary>
    Private m_strXMLPath As String
    ''' <summary>静态内容替换的参数名</summary>
    ''' <remarks>key值区分大小写</remarks>
    Private m_htStaticContent As New Hashtable
    ''' <summary>可打印区域上下左右的边距</summary>
    Private m_mMargins As New Margins
    ''' <summary>表格的主标题(每张表格前面的标题)</summary>
    Private m_strListTitle As New List(Of String)
    ''' <summary>
    ''' Entry n fills the "Title" placeholder while table n prints; tables beyond the end of the
    ''' list keep whatever "Title" already holds.
    ''' </summary>
    Protected Overridable Property strListTitle As List(Of String)
        Get
            Return m_strListTitle
        End Get
        Set(ByVal value As List(Of String))
            m_strListTitle = value
        End Set
    End Property
    ''' <summary>表格的副标题(每张表格后面的静态的)</summary>
    Private m_clsListStaticContent As New List(Of FormatedContent)
    ''' <summary>表格的头部列名的样式</summary>
    Private m_clsColumnHeads As New ColumnHeads
    Protected ReadOnly Property clsColumnHeads As ColumnHeads
        Get
            Return m_clsColumnHeads
        End Get
    End Property
    ''' <summary>表格体部的样式的集合</summary>
    Private m_clsListColumnStyle As New List(Of ColumnStyle)
    Protected ReadOnly Property clsListColumnStyle As List(Of ColumnStyle)
        Get
            Return m_clsListColumnStyle
        End Get
    End Property
    ''' <summary>是否打印表头</summary>
    Private m_bPrintTitle As Boolean = True '是否打印列名
    ''' <summary>
    ''' No member of this class assigns the backing field after its True initialiser. Static content
    ''' is therefore drawn, and GetColumnHeads reads StartPosition rather than NoTitleStartPosition.
    ''' </summary>
    Protected ReadOnly Property bPrintTitle As Boolean
        Get
            Return m_bPrintTitle
        End Get
    End Property
    ''' <summary>是否画线</summary>
    Private m_bPrintLine As Boolean = False
    Protected Overridable Property bPrintLine As Boolean
        Get
            Return m_bPrintLine
        End Get
        Set(ByVal value As Boolean)
            m_bPrintLine = value
        End Set
    End Property
    ''' <summary>装订线的位置</summary>
    Private m_eStartPageBindLine As Enum_BindLine = Enum_BindLine.Left '装订线的位置
    ''' <summary>判断奇偶页边距是否改变，用于打印左右装订页面</summary>
    Private m_bChangeMarge As Boolean? '判断奇偶页边距是否改变，用于打印左右装订页面
    ''' <summary>表格的内容</summary>
    Private m_dsDataSource As New DataSet
    ''' <summary>
    ''' Printing never changes this set. InitPrint copies it into dsPrintTables, and only that copy
    ''' has its cells trimmed and cut, so every count, preview or print starts again from the full
    ''' data.
    ''' </summary>
    Protected Property dsDataSource As DataSet
        Get
            Return m_dsDataSource
        End Get
        Set(ByVal value As DataSet)
            m_dsDataSource = value
        End Set
    End Property
    ''' <summary>实际要使用的表格的内容</summary>
    Private m_dsPrintTables As New DataSet
    ''' <summary>
    ''' Working copy made by InitPrint. PrintRecord writes trimmed and partly printed cell text back
    ''' into it, so its cells always hold the text still waiting to be printed.
    ''' </summary>
    Protected ReadOnly Property dsPrintTables As DataSet
        Get
            Return m_dsPrintTables
        End Get
    End Property

    ''' <summary>列名的起始位置</summary>
    Private m_nColumnStartPos As Integer
    ''' <summary>
    ''' Top of the header block, read from the format file in centimetres times the coefficient and
    ''' then shifted by PrintableArea.Top in InitPrintSetting.
    ''' </summary>
    Protected ReadOnly Property nColumnStartPos As Integer
        Get
            Return m_nColumnStartPos
        End Get
    End Property
    ''' <summary>表格内容的字体样式</summary>
    Private m_ftFont As New Font("宋体", 10.5)
    ''' <summary>
    ''' Body font from the PageSetting node. Its Height plus sRowDistance is the vertical step from
    ''' one text line to the next.
    ''' </summary>
    Protected ReadOnly Property ftFont As Font
        Get
            Return m_ftFont
        End Get
    End Property
    ''' <summary>单行打印时各行字符串右边的位置</summary>
    Private m_nListStringRightLoc As New List(Of Integer)
    ''' <summary>
    ''' Filled during one PrintRecord call by WithinOneLine cells: the right-edge X of each such
    ''' line, later compared with the X of the next column to decide whether that column can share
    ''' the line.
    ''' </summary>
    Protected ReadOnly Property nListStringRightLoc As List(Of Integer)
        Get
            Return m_nListStringRightLoc
        End Get
    End Property
    ''' <summary>起始页码</summary>
    Private m_nStartPageNumber As Integer = 1 '起始页码
    ''' <summary>起始打印后边的 页码</summary>
    Private m_nStartPrintPage As Integer = 0
    Protected Property nStartPrintPage As Integer
        Get
            Return m_nStartPrintPage
        End Get
        Set(ByVal value As Integer)
            m_nStartPrintPage = value
        End Set
    End Property
    ''' <summary>起始打印后边的 行号</summary>
    Private m_nStartPrintLine As Integer = 0
    Protected Property nStartPrintLine As Integer
        Get
            Return m_nStartPrintLine
        End Get
        Set(ByVal value As Integer)
            m_nStartPrintLine = value
        End Set
    End Property
    ''' <summary>当前打印页码</summary>
    Private m_nPrintPageNumber As Integer
    ''' <summary>
    ''' Page number shown to the reader. It starts at nStartPageNumber, ProcessChangePage increments
    ''' it, and it starts over for each new table; m_nPrintPageIndex, by contrast, counts every page
    ''' generated.
    ''' </summary>
    Protected Property nPrintPageNumber As Integer
        Get
            Return m_nPrintPageNumber
        End Get
        Set(ByVal value As Integer)
            m_nPrintPageNumber = value
        End Set
    End Property
    ''' <summary>表格序号</summary>
    Private m_nTableIndex As Integer
    ''' <summary>
    ''' Current table in dsPrintTables; it also selects the title and the TotalPageNumber entry used
    ''' for that table.
    ''' </summary>
    Protected ReadOnly Property nTableIndex As Integer
        Get
            Return m_nTableIndex
        End Get
    End Property
    ''' <summary>表格中的记录序号</summary>
    Private m_nRecordIndex As Integer
    ''' <summary>
    ''' Next record to lay out. It stays on a split record until PrintRecord reports that record
    ''' complete.
    ''' </summary>
    Protected ReadOnly Property nRecordIndex As Integer
        Get
            Return m_nRecordIndex
        End Get
    End Property
    ''' <summary>打印起始位置</summary>
    Private m_ptPrintStartPos As PointF
    ''' <summary>
    ''' X is the page's left origin, set for each page by InitPageSettings. Y is the top of the next
    ''' record: PrintColumnName resets it under the headers on each page, and PrintRecord moves it
    ''' down.
    ''' </summary>
    Protected Property ptPrintStartPos As PointF
        Get
            Return m_ptPrintStartPos
        End Get
        Set(ByVal value As PointF)
            m_ptPrintStartPos = value
        End Set
    End Property
    ''' <summary>没有打印的 位置集合</summary>
    Private m_ptListNotPrintLocation As New List(Of PointF)
    ''' <summary>
    ''' Holds the output point of each line skipped by the start page/line rule. InitPrint clears
    ''' it, and so does ProcessChangePage when a page change is confirmed.
    ''' </summary>
    Protected Property ptListNotPrintLocation As List(Of PointF)
        Get
            Return m_ptListNotPrintLocation
        End Get
        Set(ByVal value As List(Of PointF))
            m_ptListNotPrintLocation = value
        End Set
    End Property
    ''' <summary>可打印的宽度和高度</summary>
    Private m_szPrintSize As SizeF = New SizeF
    ''' <summary>
    ''' Paper size minus the margins, in the same units. Every column width is a fraction of its
    ''' Width.
    ''' </summary>
    Protected ReadOnly Property szPrintSize As SizeF
        Get
            Return m_szPrintSize
        End Get
    End Property
    ''' <summary>每页可打印的行数(没有除去表格体部的样式的起始位置)</summary>
    Private m_nRowCountPerPage As Integer
    ''' <summary>
    ''' Lines per page from RowsPerPage, or 35 when missing or invalid. It drives both the row-gap
    ''' calculation and the page-full test in PrintRecord.
    ''' </summary>
    Protected ReadOnly Property nRowCountPerPage As Integer
        Get
            Return m_nRowCountPerPage
        End Get
    End Property
    ''' <summary>两行间的距离</summary>
    Private m_sRowDistance As Single
    ''' <summary>
    ''' Extra space between text lines, chosen so that nRowCountPerPage lines fill the space below
    ''' the headers.
    ''' </summary>
    Protected ReadOnly Property sRowDistance As Single
        Get
            Return m_sRowDistance
        End Get
    End Property
    ''' <summary>已打印的行数</summary>
    Private m_nPrintedRowNumber As Integer
    ''' <summary>
    ''' Lines already used on the current page. InitPageSettings resets it and PrintRecord increases
    ''' it.
    ''' </summary>
    Protected Property nPrintedRowNumber As Integer
        Get
            Return m_nPrintedRowNumber
        End Get
        Set(ByVal value As Integer)
            m_nPrintedRowNumber = value
        End Set
    End Property
    ''' <summary>所要打印的各页的页码(因为不同的表格在最后一页的行数不同，所以可能要打印的页数不同，需要记录每个表格所占的页码)</summary>
    Private m_nListPageNumber As New List(Of Integer)
    ''' <summary>是否跨页打印</summary>
    Private m_bCrossPage As Boolean
    ''' <summary>
    ''' PrintRecord sets this when a record used lines but still has text left. InitPageSettings
    ''' reads it to choose the row passed to ReInitFirstRecord.
    ''' </summary>
    Protected Property bCrossPage As Boolean
        Get
            Return m_bCrossPage
        End Get
        Set(ByVal value As Boolean)
            m_bCrossPage = value
        End Set
    End Property

    ''' <summary>是否打印页面</summary>
    Private m_bPrintPage As Boolean = True
    ''' <summary>
    ''' False while the current page lies outside the dialog's From/To range. Drawing is then
    ''' skipped, but layout still advances so that later pages stay in step.
    ''' </summary>
    Protected Property bPrintPage As Boolean
        Get
            Return m_bPrintPage
        End Get
        Set(ByVal value As Boolean)
            m_bPrintPage = value
        End Set
    End Property
    ''' <summary>是否打印行 </summary>
    Private m_bPrintRow As Boolean = True
    ''' <summary>
    ''' Records whether the last line was drawn or only recorded as skipped. ProcessChangePage ends
    ''' a physical sheet only when this is True.
    ''' </summary>
    Protected ReadOnly Property bPrintRow As Boolean
        Get
            Return m_bPrintRow
        End Get
    End Property

    ''' <summary>是否在预览时显示页数</summary>
    Private m_bPrintPageCount As Boolean = True
    ''' <summary>
    ''' When True, Print and PrintPreview run a counting pass first. That pass supplies the
    ''' per-table totals behind TotalPageNumber and the page count given to the preview.
    ''' </summary>
    Protected Property bPrintPageCount As Boolean
        Get
            Return m_bPrintPageCount
        End Get
        Set(ByVal value As Boolean)
            m_bPrintPageCount = value
        End Set
    End Property
    ''' <summary>换行时需要特殊处理的标点符号</summary>
    Private m_cListSpectialChar As New List(Of Char)
    ''' <summary>是否去掉数据库中的空格</summary>
    Private m_bDoTrim As Boolean = True
    ''' <summary>
    ''' When True, PrintRecord writes each cell back trimmed into the working copy before measuring
    ''' it.
    ''' </summary>
    Protected Property bDoTrim As Boolean
        Get
            Return m_bDoTrim
        End Get
        Set(ByVal value As Boolean)
            m_bDoTrim = value
        End Set
    End Property
    ''' <summary>打印页的序号</summary>
    Private m_nPrintPageIndex As Integer = 0
#End Region

#Region "打印过程中用到的类"
    ''' <summary>用于打印输出的设置</summary>
    Private m_pdPrintDocument As New PrintDocument
    ''' <summary>打印预览</summary>
    Public m_ppdPreviewDialog As New PrintPreviewForm
    ''' <summary>打印选择</summary>
    Private m_pdPrintDialog As New PrintDialog
    ''' <summary>用于计算打印内容尺寸的图形</summary>
    Private m_gGraphics As Graphics
    ''' <summary>
    ''' Surface used for all text measurement, so widths come out the same in the counting pass,
    ''' where no page Graphics exists, as in real printing.
    ''' </summary>
    Protected ReadOnly Property gGraphics As Graphics
        Get
            Return m_gGraphics
        End Get
    End Property
#End Region

#Region "事件"
    ''' <summary>询问用户是否进行换页</summary>
    ''' <param name="bChangePage">是否换页</param>
    Public Event QueryChangePage(ByRef bChangePage As Boolean)

    ''' <summary>如果用户进行换页操作初始化数据完成后，询问用户是否要继续打印(没有打印的记录)</summary>
    ''' <param name="bCallPrintRecordLine">是否调用 PrintRecordLine 方法</param>
    ''' <param name="bPrintRecordLine">表格底部的线是否打印</param>
    Public Event QueryPrintRecordLine(ByRef bCallPrintRecordLine As Boolean, ByRef bPrintRecordLine As Boolean)
#End Region

    ''' <summary>
    ''' 构造函数 初始化打印类
    ''' </summary>
    Public Sub New()

        '调用用于打印输出设置的对象中的Print方法时，依次出发此对象的三个方法
        AddHandler m_pdPrintDocument.BeginPrint, AddressOf Me.BeginPrint '初始化打印数据
        ' Each PrintDocument.Print call raises BeginPrint once, then PrintPage for each page while
        ' HasMorePages is True, then EndPrint.
        AddHandler m_pdPrintDocument.PrintPage, AddressOf Me.PrintPage '打印操作方法
        ' EndPrint only turns a cancelled job into a PrintException. The StandardPrintController
        ' set next prints without the default status dialog.
        AddHandler m_pdPrintDocument.EndPrint, AddressOf Me.EndPrint  '判断是否退出打印

        '设置打印对话框不出现任何状态操作窗口
        m_pdPrintDocument.PrintController = New StandardPrintController
        ' Fills the punctuation list that PrintRecord uses so that an overflowing punctuation mark
        ' stays on the line it closes instead of starting the next one.
        AddSpecialChar()

    End Sub

#Region "打印操作方法"
    ''' <summary>
    ''' 格式文件，格式文件路径
    ''' </summary>
    Public Property strXMLPath() As String
        Get
            Return m_strXMLPath
        End Get
        Set(ByVal value As String)
            m_strXMLPath = value
        End Set
    End Property

    ''' <summary>
    ''' 静态内容替换的参数名 key值区分大小写
    ''' </summary>
    Public Property htStaticContent() As Hashtable
        Get
            Return m_htStaticContent
        End Get
        Set(ByVal value As Hashtable)
            m_htStaticContent = value
        End Set
    End Property

    ''' <summary>
    ''' 装订线的位置
    ''' </summary>
    Public Property eStartPageBindLine() As Enum_BindLine
        Get
            Return m_eStartPageBindLine
        End Get
        Set(ByVal value As Enum_BindLine)
            m_eStartPageBindLine = value
        End Set
    End Property

    ''' <summary>判断奇偶页边距是否改变，用于打印左右装订页面</summary>
    Public Property bChangeMarge() As Boolean?
        Get
            Return m_bChangeMarge
        End Get
        Set(ByVal value As Boolean?)
            m_bChangeMarge = value
        End Set
    End Property

    ''' <summary>起始页码</summary>
    Public Property nStartPageNumber As Integer
        Get
            Return m_nStartPageNumber
        End Get
        Set(ByVal value As Integer)
            m_nStartPageNumber = value
        End Set
    End Property

    ''' <summary>设置默认打印机</summary>
    ''' <param name="strPrinterName">打印机名</param>
    Public Sub SetPrinter(ByVal strPrinterName As String)
        ' The same name goes to both the document and the preview form. GetPrintSetting later
        ' searches this printer's PaperSizes, so set the printer before printing.
        m_pdPrintDocument.PrinterSettings.PrinterName = strPrinterName
        m_ppdPreviewDialog.strDefaultPrinter = strPrinterName
    End Sub

    ''' <summary>
    ''' Passes the flag and the optional message unchanged to the preview form's SetPrintValid.
    ''' </summary>
    Public Sub SetPreviewPrint(ByVal bPrintValid As Boolean, _
                               Optional ByVal strUnValidCaution As String = Nothing)
        m_ppdPreviewDialog.SetPrintValid(bPrintValid, strUnValidCaution)
    End Sub

    ''' <summary>异常事件</summary>
    ''' <param name="ex">异常</param>
    Public Event ExceptionEvent(ByVal ex As System.Exception)

    ''' <summary>
    ''' 打印表格
    ''' </summary>
    ''' <remarks>
    ''' 1.打印的流程:在PrintType中定义了一些类，通过对这些类的属性进行设置来改变最终的打印效果
    ''' 2.该打印类是通用打印类，其他的打印类要继承自该类，在继承类中进行定制化设置，然后使用ShowDaiog显示
    '''   继承转中的PrintPage方法一定要传入正确的参数，PrintPage方法中一定要调用基类的PrintPage方法
    ''' </remarks>
    Public Overridable Sub Print()
        ' The order matters. InitPrintData lets a subclass fill dsDataSource, and the optional
        ' counting pass then works on a copy of it. PrintDocument.Print then raises BeginPrint,
        ' whose InitPrint re-reads the format and copies the data again before real pages are
        ' drawn. Failures are not thrown to the caller; they arrive through ExceptionEvent,
        ' wrapped in a PrintException unless they already are one.
        Try
            '打印前的初始化工作
            InitPrintData()
            '是否进行页数的统计
            If bPrintPageCount Then GetPageCount()

            '调用用于打印输出设置的对象中的Print方法时，依次出发此对象的三个方法
            '调用PrintDocument对象的Print()时将触发PrintDocument的BeginPrint、PrintPage和EndPrint事件
            m_pdPrintDocument.Print()
        Catch ex As PrintException
            RaiseEvent ExceptionEvent(ex)
        Catch ex As Exception
            RaiseEvent ExceptionEvent(New PrintException("打印失败！", ex))
        End Try
    End Sub

    ''' <summary>打印预览</summary>
    Public Sub PrintPreview(ByVal Owner As IWin32Window, Optional ByRef bFinishPrint As Boolean = False, Optional ByVal bIfReset As Boolean = True)
        ' Unlike Print, this throws PrintException. After counting, InitPrintSetting re-reads the
        ' format so the document's settings are current. m_nPrintPageIndex, left at the page total
        ' by the counting pass, becomes the preview's page limit. With bIfReset False an already
        ' open preview is reloaded instead of shown modally, and bFinishPrint returns the form's
        ' flag in both cases.
        Try
            '打印前的初始化工作
            InitPrintData()
            '是否进行页数的统计
            If bPrintPageCount Then GetPageCount()
            '读取配置文件信息(样式文件设置)
            InitPrintSetting()
            With m_ppdPreviewDialog
                .StartPosition = FormStartPosition.CenterScreen
                .MaximizeBox = False
                .Width = Screen.PrimaryScreen.Bounds.Width
                .Height = Screen.PrimaryScreen.Bounds.Height
                '将该打印类的输出设置传入打印预览窗体，这样配置相同省去了用户再次设置的麻烦
                .pdDocument = m_pdPrintDocument
                .nMaxPage = m_nPrintPageIndex
                If bIfReset Then
                    .ShowDialog(Owner)
                Else
                    .ReLoad()
                End If
                bFinishPrint = m_ppdPreviewDialog.bFinishPrint
            End With
        Catch ex As PrintException
            Throw ex
        Catch ex As Exception
            Throw New PrintException("打印预览失败！", ex)
        End Try
    End Sub

    ''' <summary>
    ''' 释放资源
    ''' </summary>
    Public Sub Dispose()
        ' Releases the fonts, measurement graphics, print document, dialogs and static-content
        ' items this object holds; each check skips a member that is Nothing.
        If m_clsColumnHeads IsNot Nothing Then m_clsColumnHeads.Dispose()
        If m_ftFont IsNot Nothing Then m_ftFont.Dispose()
        If m_gGraphics IsNot Nothing Then m_gGraphics.Dispose()
        If m_pdPrintDocument IsNot Nothing Then m_pdPrintDocument.Dispose()
        If m_ppdPreviewDialog IsNot Nothing Then m_ppdPreviewDialog.Dispose()
        If m_pdPrintDialog IsNot Nothing Then m_pdPrintDialog.Dispose()
        For Each model As FormatedContent In m_clsListStaticContent
            If model IsNot Nothing Then model.Dispose()
        Next
    End Sub
#End Region

#Region "打印操作(内部)方法"
    ''' <summary>
    ''' 读取配置文件信息(样式文件设置)
    ''' </summary>
    Private Sub ReadXMLFile()

        Dim XmlDoc As New XmlDocument
        ' With no resolver, Load does not fetch any external DTD or entity that the file refers
        ' to.
        XmlDoc.XmlResolver = Nothing
        Try
            ' Every load failure, whether a missing file or malformed XML, becomes the same
            ' PrintException.
            XmlDoc.Load(m_strXMLPath)
        Catch ex As Exception
            Throw New PrintException("读取样式文件出错，请确认样式文件的路径是否正确！")
        End Try

        ' The root element, also when an XML declaration or a comment comes before it.
        Dim RootNode As XmlNode = XmlDoc.DocumentElement
        Dim nodes As XmlNodeList = RootNode.ChildNodes

        ' Clearing first stops repeated reads from duplicating content, since InitPrintSetting
        ' runs for counting, for preview and in BeginPrint. Title, PageNumber and each
        ' StaticContent child all become FormatedContent items for PrintStaticContent. Node names
        ' not listed here are ignored.
        m_clsListStaticContent.Clear()
        For Each node As XmlNode In nodes
            Select Case node.Name
                Case "PrintSetting"
                    GetPrintSetting(node) '获取打印设置
                Case "Title"
                    m_clsListStaticContent.Add(GetFormatedContent(node))  '获取静态内容设置
                Case "PageNumber"
                    m_clsListStaticContent.Add(GetFormatedContent(node))  '获取静态内容设置

                ' GetMargins reads the current bind-line setting, so eStartPageBindLine must be
                ' set before the format is read.
                Case "Margins"
                    '设置可打印区域(页面上下左右边距)
                    m_mMargins = GetMargins(node)
                Case "StaticContent"
                    For Each subNode As XmlNode In node.ChildNodes
                        m_clsListStaticContent.Add(GetFormatedContent(subNode))  '获取静态内容设置
                    Next
                Case "ColumnHeads"
                    GetColumnHeads(node) '获取列名设置
                Case "PageSetting"
                    GetPageSetting(node) '获取页面的设置信息

            End Select
        Next

    End Sub

    ''' <summary>
    ''' 获取打印设置
    ''' </summary>
    ''' <param name="node">打印设置节点</param>
    Private Sub GetPrintSetting(ByVal node As XmlNode)
        Try
            ' Any failure in this block, such as a missing Papersize attribute or a non-numeric
            ' size, falls back to a paper named A4 if the printer offers one. A name not found
            ' among the printer's sizes leaves the paper unchanged. Custom example: Width 21 gives
            ' 21 × 39.37 = 826.77, stored as 827 because PaperSize dimensions are integers.
            Dim paperName As String = node.Attributes("Papersize").Value
            If paperName = "自定义大小" Then '自定义打印纸张
                m_pdPrintDocument.DefaultPageSettings.PaperSize = New PaperSize
                m_pdPrintDocument.DefaultPageSettings.PaperSize.PaperName = paperName
                m_pdPrintDocument.DefaultPageSettings.PaperSize.Width = CSng(node.Attributes("Width").Value) * Coefficient_FromCM_ToPixel
                m_pdPrintDocument.DefaultPageSettings.PaperSize.Height = CSng(node.Attributes("Height").Value) * Coefficient_FromCM_ToPixel

            Else
                '从系统中选择打印纸张
                For Each s As PaperSize In m_pdPrintDocument.PrinterSettings.PaperSizes
                    If s.PaperName = paperName Then
                        m_pdPrintDocument.DefaultPageSettings.PaperSize = s
                        Exit For

                    End If
                Next
            End If
        Catch ex As Exception
            For Each s As PaperSize In m_pdPrintDocument.PrinterSettings.PaperSizes
                If s.PaperName = "A4" Then
                    m_pdPrintDocument.DefaultPageSettings.PaperSize = s
                    Exit For

                End If
            Next
        End Try

        Try
            ' CBool accepts strings such as "True" or "False". A missing or unconvertible value
            ' gives portrait.
            m_pdPrintDocument.DefaultPageSettings.Landscape = CBool(node.Attributes("Landscape").Value)
        Catch ex As Exception
            m_pdPrintDocument.DefaultPageSettings.Landscape = False
        End Try


        Try
            ' Falls back to a single copy when the attribute is missing or not an integer.
            m_pdPrintDocument.PrinterSettings.Copies = CInt(node.Attributes("Copies").Value)
        Catch ex As Exception
            m_pdPrintDocument.PrinterSettings.Copies = 1
        End Try

    End Sub

    ''' <summary>获取页边距</summary>
    ''' <param name="node">页边距节点</param>
    Private Function GetMargins(ByVal node As XmlNode) As Margins
        ' Each side is a centimetre attribute times the coefficient, and each missing or invalid
        ' side defaults to 39. Example: Left 2.5 gives 98.425, stored as 98 in the integer Margins
        ' property.
        Dim _margins As New Margins
        '上下左右边距
        Try
            _margins.Left = CSng(node.Attributes("Left").Value) * Coefficient_FromCM_ToPixel
        Catch ex As Exception
            _margins.Left = 39
        End Try
        Try
            _margins.Right = CSng(node.Attributes("Right").Value) * Coefficient_FromCM_ToPixel
        Catch ex As Exception
            _margins.Right = 39
        End Try
        ' For a right binding the two values are swapped after reading, so the format's Left value
        ' is applied on the right. InitPageSettings then alternates them when double-page printing
        ' is on.
        If m_eStartPageBindLine = Enum_BindLine.Right Then
            Dim nMargins As Integer = _margins.Left
            _margins.Left = _margins.Right
            _margins.Right = nMargins
        End If
        Try
            _margins.Top = CSng(node.Attributes("Top").Value) * Coefficient_FromCM_ToPixel
        Catch ex As Exception
            _margins.Top = 39
        End Try
        Try
            _margins.Bottom = CSng(node.Attributes("Bottom").Value) * Coefficient_FromCM_ToPixel
        Catch ex As Exception
            _margins.Bottom = 39
        End Try

        Return _margins
    End Function

    ''' <summary>
    ''' 获取列名设置
    ''' </summary>
    ''' <param name="node">列名设置节点</param>
    Private Sub GetColumnHeads(ByVal node As XmlNode)
        Try
            ' A missing Style, Font or Size attribute, or a non-numeric Size, makes the header
            ' font fall back to 宋体 10.5.
            If node.Attributes("Style").Value.ToUpper = "BOLD" Then
                m_clsColumnHeads.ftFont = New Font(node.Attributes("Font").Value, _
                                               CSng(node.Attributes("Size").Value), FontStyle.Bold) '列名字体 粗体打印

            Else
                m_clsColumnHeads.ftFont = New Font(node.Attributes("Font").Value, _
                                                   CSng(node.Attributes("Size").Value))
            End If
        Catch ex As Exception
            m_clsColumnHeads.ftFont = New Font("宋体", 10.5)
        End Try
        m_clsColumnHeads.sbBrush = New SolidBrush(Color.Black)
        ' m_bPrintTitle chooses which attribute gives the top of the header block; either one
        ' defaults to 39 when missing.
        If m_bPrintTitle Then
            Try
                m_nColumnStartPos = CSng(node.Attributes("StartPosition").Value) * Coefficient_FromCM_ToPixel '打印开始的位置
            Catch ex As Exception
                m_nColumnStartPos = 39
            End Try

        Else
            Try
                m_nColumnStartPos = CSng(node.Attributes("NoTitleStartPosition").Value) * Coefficient_FromCM_ToPixel
            Catch ex As Exception
                m_nColumnStartPos = 39
            End Try
        End If

        Dim nHeight As Integer = 0
        Try
            ' Height is the whole header band. The part beyond the font height becomes nDistance,
            ' padding that PrintColumnName places half above the text. Example: Height 1 gives 39
            ' (39.37 stored as an Integer); with a font height of 14, nDistance is 25. A missing,
            ' zero or too-small height gives 10.
            nHeight = CSng(node.Attributes("Height").Value) * Coefficient_FromCM_ToPixel
        Catch ex As Exception
            nHeight = 0
        End Try
        If nHeight - m_clsColumnHeads.ftFont.Height > 0 Then
            m_clsColumnHeads.nDistance = nHeight - m_clsColumnHeads.ftFont.Height
        Else
            m_clsColumnHeads.nDistance = 10 '列名前边的间隔
        End If


        Dim nColor As String
        Dim _color As Color
        Try
            nColor = node.Attributes("Color").Value
            _color = GetColor(nColor)
        Catch ex As Exception
            _color = Color.Black
        End Try
        ' Replaces the black brush set above. GetColor also returns black for a malformed colour
        ' string.
        m_clsColumnHeads.sbBrush = New SolidBrush(_color)

        ' Each child becomes one header column. Width is a fraction of the printable width
        ' (default 1), and once the running total of widths reaches 1, PrintColumnName moves later
        ' headers onto a second band.
        m_clsColumnHeads.clsListColumnHead.Clear()
        For Each subNode As XmlNode In node.ChildNodes
            Dim ch As New ColumnHead
            ch.strText = subNode.InnerText
            Try
                ch.sWidth = subNode.Attributes("Width").Value
            Catch ex As Exception
                ch.sWidth = 1
            End Try
            Try
                Select Case subNode.Attributes("Alignment").Value.ToUpper
                    Case "LEFT"
                        ch.eAlign = Enum_TextAlign.Left
                    Case "CENTER"
                        ch.eAlign = Enum_TextAlign.Center
                    Case "RIGHT"
                        ch.eAlign = Enum_TextAlign.Right
                    Case "NONE"
                        ch.eAlign = Enum_TextAlign.None
                    Case Else
                        ch.eAlign = Enum_TextAlign.None
                End Select
            Catch ex As Exception
                ch.eAlign = Enum_TextAlign.None
            End Try
            m_clsColumnHeads.clsListColumnHead.Add(ch)

        Next

    End Sub

    ''' <summary>
    ''' 获取页面的设置信息
    ''' </summary>
    ''' <param name="node">页面设置节点</param>
    Private Sub GetPageSetting(ByVal node As XmlNode)
        '设置每页打印的行数
        Try
            ' RowsPerPage falls back to 35 when missing or not an integer.
            m_nRowCountPerPage = CInt(node.Attributes("RowsPerPage").Value)
        Catch ex As Exception

            m_nRowCountPerPage = 35
        End Try


        ' Style is read without a fallback here, so the PageSetting node needs a Style attribute.
        ' A bad Font or Size falls back to the default font only in the non-bold branch.
        If node.Attributes("Style").Value.ToUpper = "BOLD" Then
            m_ftFont = New Font(node.Attributes("Font").Value, _
                                           CSng(node.Attributes("Size").Value), FontStyle.Bold) '设置表格字体的大小和样式

        Else
            Try
                m_ftFont = New Font(node.Attributes("Font").Value, _
                                               CSng(node.Attributes("Size").Value))
            Catch ex As Exception
                m_ftFont = New Font("宋体", 10.5)
            End Try
        End If
        ' A bChangeMarge value set before reading, or left by an earlier read, takes priority over
        ' DoublePagePrint. Only TRUE, in any letter case, turns on alternating margins.
        If Not m_bChangeMarge.HasValue Then
            Dim bIfChangeMarge As String
            Try
                bIfChangeMarge = node.Attributes("DoublePagePrint").Value
            Catch ex As Exception
                bIfChangeMarge = "FALSE"
            End Try


            Select Case bIfChangeMarge.ToUpper()
                Case "TRUE"
                    m_bChangeMarge = True '是否打印左右装订页面
                Case "FALSE"
                    m_bChangeMarge = False ''是否打印上下装订页面
                Case Else
                    m_bChangeMarge = False ''是否打印上下装订页面
            End Select
        End If
        ' One ColumnStyle is made per child. PrintRecord matches them to data columns by position,
        ' so there must be at least as many styles as the table has columns. Width is a fraction
        ' of the printable width and defaults to 0.1.
        m_clsListColumnStyle.Clear()
        For Each subNode As XmlNode In node.ChildNodes '列名
            Dim cs As New ColumnStyle
            Try
                cs.sWidth = CSng(subNode.Attributes("Width").Value)
            Catch ex As Exception
                cs.sWidth = 0.1
            End Try
            Dim Print_BlockMode As String
            Try
                Print_BlockMode = subNode.Attributes("PrintMode").Value
            Catch ex As Exception
                Print_BlockMode = "1"
            End Try

            ' PrintMode codes: 1, or any unknown value, wraps onto new lines; 2 shrinks the font
            ' to fit one line; 3 and 5 print only the first line and drop the rest; 4 wraps and
            ' indents later lines by two spaces.
            Select Case Print_BlockMode
                Case "1" '系统默认的 换行打印
                    cs.ePrintMode = Enum_PrintMode.NewLine
                Case "2"
                    cs.ePrintMode = Enum_PrintMode.ShrinkFont '设置字体，使其收缩在一定范围之内
                Case "3"  'VitalSign 专用
                    cs.ePrintMode = Enum_PrintMode.CutOffString
                Case "4"
                    cs.ePrintMode = Enum_PrintMode.IndentFromSecondLine
                Case "5"
                    cs.ePrintMode = Enum_PrintMode.CutOffString
                Case Else
                    cs.ePrintMode = Enum_PrintMode.NewLine
            End Select
            ' sLargeWidth, the one-line limit used by WithinOneLine, is read only for that mode;
            ' every other mode gets 0.
            If cs.ePrintMode = Enum_PrintMode.WithinOneLine Then
                Try
                    cs.sLargeWidth = CSng(subNode.Attributes("LargeWidth").Value)
                Catch ex As Exception
                    cs.sLargeWidth = 0.1
                End Try

            Else
                cs.sLargeWidth = 0
            End If
            Try
                Select Case subNode.Attributes("Alignment").Value.ToUpper
                    Case "LEFT"
                        cs.eAlign = Enum_TextAlign.Left
                    Case "CENTER"
                        cs.eAlign = Enum_TextAlign.Center
                    Case "RIGHT"
                        cs.eAlign = Enum_TextAlign.Right
                    Case "NONE"
                        cs.eAlign = Enum_TextAlign.None
                    Case Else
                        cs.eAlign = Enum_TextAlign.None
                End Select
            Catch ex As Exception
                cs.eAlign = Enum_TextAlign.None
            End Try
            Dim nColor As String
            Dim _color As Color
            Try
                nColor = subNode.Attributes("Color").Value
                _color = GetColor(nColor)
            Catch ex As Exception
                _color = Color.Black
            End Try
            '设置在一定范围之内的字体颜色
            cs.sbBrush = New SolidBrush(_color)

            m_clsListColumnStyle.Add(cs)

        Next
    End Sub

    ''' <summary>
    ''' 获取字符串颜色
    ''' </summary>
    ''' <param name="strColor">xx,xx,xx</param>
    ''' <returns>颜色，格式不正确时为黑色</returns>
    Private Function GetColor(ByVal strColor As String) As Color
        ' Expects exactly three comma-separated integers, which Color.FromArgb takes as red, green
        ' and blue. Each value is clamped to 0 to 255, and any part that does not convert gives
        ' black. Example: "300,-5,128" becomes (255, 0, 128).
        Dim array() As String = strColor.Split(","c)
        If array.Length <> 3 Then Return Color.Black
        Dim nA, nR, nG As Integer
        Try
            nA = CInt(array(0))
        Catch ex As Exception
            Return Color.Black
        End Try
        If nA < 0 Then nA = 0
        If nA > 255 Then nA = 255
        Try
            nR = CInt(array(1))
        Catch ex As Exception
            Return Color.Black
        End Try
        If nR < 0 Then nR = 0
        If nR > 255 Then nR = 255
        Try
            nG = CInt(array(2))
        Catch ex As Exception
            Return Color.Black
        End Try
        If nG < 0 Then nG = 0
        If nG > 255 Then nG = 255
        Dim _color As New Color
        _color = Color.FromArgb(nA, nR, nG)
        Return _color
    End Function

    ''' <summary>
    ''' 获取静态内容设置
    ''' </summary>
    ''' <param name="node">静态内容节点</param>
    ''' <returns>静态内容设置</returns>
    Private Function GetFormatedContent(ByVal node As XmlNode) As FormatedContent
        ' Left and Top are centimetre offsets that default to 0. Left is used only for alignment
        ' None and for checked lists, and Top is measured from the top margin. A positive
        ' BottomLineWidth adds an underline of that length. Type 1 makes a checked list; any other
        ' value is plain text.
        Dim content As New FormatedContent
        content.strText = node.InnerText
        Try
            content.nLeft = CSng(node.Attributes("Left").Value) * Coefficient_FromCM_ToPixel '打印开始的位置
        Catch ex As Exception
            content.nLeft = 0
        End Try
        Try
            content.nTop = CSng(node.Attributes("Top").Value) * Coefficient_FromCM_ToPixel '打印开始的位置
        Catch ex As Exception
            content.nTop = 0
        End Try
        Try
            Select Case node.Attributes("Alignment").Value.ToUpper
                Case "LEFT"
                    content.eAlign = Enum_TextAlign.Left
                Case "CENTER"
                    content.eAlign = Enum_TextAlign.Center
                Case "RIGHT"
                    content.eAlign = Enum_TextAlign.Right
                Case "NONE"
                    content.eAlign = Enum_TextAlign.None
                Case Else
                    content.eAlign = Enum_TextAlign.None
            End Select
        Catch ex As Exception
            content.eAlign = Enum_TextAlign.None
        End Try
        Try
            If node.Attributes("Style").Value.ToUpper = "BOLD" Then
                content.ftFont = New Font(node.Attributes("Font").Value, _
                                               CSng(node.Attributes("Size").Value), FontStyle.Bold) '粗体打印

            Else
                content.ftFont = New Font(node.Attributes("Font").Value, _
                                                  CSng(node.Attributes("Size").Value))
            End If
        Catch ex As Exception
            content.ftFont = New Font("宋体", 10.5)
        End Try
        Dim nColor As String
        Dim _color As Color
        Try
            nColor = node.Attributes("Color").Value
            _color = GetColor(nColor)
        Catch ex As Exception
            _color = Color.Black
        End Try
        content.sbBrush = New SolidBrush(_color)
        Try
            content.nBottomLineLength = CSng(node.Attributes("BottomLineWidth").Value) * Coefficient_FromCM_ToPixel
        Catch ex As Exception
            content.nBottomLineLength = 0
        End Try
        Try
            Select Case CInt(node.Attributes("Type").Value)
                Case 0  '固定text
                    content.eType = Enum_StaticContent.StringType
                Case 1 '选项框
                    content.eType = Enum_StaticContent.CheckedList
                Case Else
                    content.eType = Enum_StaticContent.StringType
            End Select
        Catch ex As Exception
            content.eType = Enum_StaticContent.StringType
        End Try

        Return content
    End Function

    ''' <summary>将格式文件中含有特殊标记的地方将标记替换为内容</summary>
    ''' <param name="strInput">格式文件中的内容</param>
    ''' <param name="strParameterName">特殊标记中的name 例如 $P{Name}</param>
    ''' <returns>替换后的内容</returns>
    Private Function GetParameterValues(ByVal strInput As String, ByRef strParameterName As String) As String
        '字义说明给后来者
        'strOut:输出要打印的文字
        'nIndex:标识字符标记开始符号"$P"第一个字符"$"的位置
        'nStart:标题字符串的第一个字符的位置
        Dim strOut As String = ""
        ' Scans for "$P{name}" markers, copies the text between them and replaces each marker with
        ' htStaticContent(name).ToString. A missing or Nothing value removes the marker. A "$P"
        ' not followed by "{" is dropped and the scan continues after it. Example: "No. $P{Id} of
        ' $P{Total}" with Id = 3 and no Total key gives "No. 3 of ". The ByRef argument returns
        ' the name of the last marker found.
        Dim nStart As Integer = 0
        Dim nIndex As Integer = strInput.IndexOf("$P", nStart)
        strParameterName = String.Empty
        Do While nIndex <> -1
            strOut = strOut & strInput.Substring(nStart, nIndex - nStart)
            '将格式文件中含有特殊标记的地方将标记替换为内容
            If strInput.Substring(nIndex + 2, 1).Equals("{") AndAlso strInput.IndexOf("}", nIndex + 2) <> -1 Then
                ' The name is the text between "{" and the next "}", trimmed. It is looked up with
                ' the Hashtable's default comparison, which is case-sensitive.
                strParameterName = strInput.Substring(nIndex + 3, strInput.IndexOf("}", nIndex + 2) - nIndex - 3).Trim

                If m_htStaticContent.ContainsKey(strParameterName) AndAlso m_htStaticContent.Item(strParameterName) IsNot Nothing Then
                    strOut = strOut & m_htStaticContent.Item(strParameterName).ToString
                End If
                nStart = strInput.IndexOf("}", nIndex + 2) + 1
            Else
                nStart = nIndex + 2
            End If
            nIndex = strInput.IndexOf("$P", nStart)
        Loop
        strOut = strOut & strInput.Substring(nStart)

        Return strOut
    End Function

    ''' <summary>
    ''' Hook run first by Print and PrintPreview, before any counting, so a subclass can prepare
    ''' dsDataSource, titles and parameters.
    ''' </summary>
    Protected Overridable Sub InitPrintData()

    End Sub

    ''' <summary>获取页总数</summary>
    Private Sub GetPageCount()
        ' Runs the whole layout once with no Graphics. InitPrint resets the state, then
        ' PrintPage(Nothing, Nothing) recurses through ProcessChangePage until every table is laid
        ' out. This leaves m_nListPageNumber holding each table's last page number and
        ' m_nPrintPageIndex holding the number of pages. Nothing is drawn, because every drawing
        ' path checks ev.
        Try
            m_nListPageNumber.Clear()
            Me.InitPrint()
            Me.PrintPage(Nothing, Nothing)
        Catch ex As PrintException
            Throw ex
        Catch ex As Exception
            Throw New PrintException("打印失败！", ex)
        End Try
    End Sub

    ''' <summary>重新初始化第一条记录 并 针对不同的报告重新设置数据</summary>
    ''' <param name="drRow">第一条记录</param>
    Protected Overridable Sub ReInitFirstRecord(ByRef drRow As DataRow)

    End Sub

    ''' <summary>开始打印标题、静态内容、列名 和 结尾的横竖直线</summary>
    ''' <param name="ev">打印页事件参数</param>
    Protected Overridable Sub PrintPage(ByVal sender As Object, ByVal ev As PrintPageEventArgs)

        ' The order is required. InitPageSettings resets the page's line count and X origin,
        ' PrintColumnName resets ptPrintStartPos.Y to just under the headers, and only then can
        ' PrintDynamicContent place records. m_nPrintPageIndex counts every generated page from 1;
        ' with a SomePages range, pages before FromPage or after ToPage are laid out with drawing
        ' suppressed.
        InitPageSettings()
        m_nPrintPageIndex += 1
        If ev IsNot Nothing Then
            If ev.PageSettings.PrinterSettings.PrintRange = PrintRange.SomePages _
                        AndAlso (m_nPrintPageIndex < ev.PageSettings.PrinterSettings.FromPage _
                            Or m_nPrintPageIndex > ev.PageSettings.PrinterSettings.ToPage) Then
                m_bPrintPage = False
            End If
        End If
        PrintStaticContent(ev) '打印标题
        ' PrintColumnName fills this with the line count of the tallest header, so the header
        ' rules enclose wrapped headers.
        Dim nMaxRow As Integer '为了打印列名时有多行的情况
        PrintColumnName(ev, nMaxRow) '列名
        PrintColumnNameLine(ev, nMaxRow) '画线
        PrintDynamicContent(ev)
    End Sub

    ''' <summary>在开始时执行InitPrint() 以初始化</summary>
    ''' <param name="sender">事件源</param>
    ''' <param name="ev">打印事件参数</param>
    Private Sub BeginPrint(ByVal sender As Object, ByVal ev As PrintEventArgs)
        Try
            ' Resets layout and data for the real print. On failure the job is marked cancelled
            ' and the exception is rethrown to the caller of PrintDocument.Print.
            Me.InitPrint()
        Catch ex As Exception
            ev.Cancel = True '用户取消打印时触发
            Throw ex
        End Try
    End Sub

    Private Sub EndPrint(ByVal sender As Object, ByVal ev As PrintEventArgs)
        If ev.Cancel Then
            Throw New PrintException("用户取消打印操作！")
        End If
    End Sub

    ''' <summary>打印前对类进行的预设置</summary>
    Protected Overridable Sub InitPrintSetting()
        '解析XML样式文件
        ReadXMLFile()

        '1.检查打印机
        If m_pdPrintDocument.PrinterSettings.IsValid = False Then
            ' Checked after the format is read, so a paper setting from the file is already
            ' applied when the printer turns out to be invalid.
            Throw New PrintException("打印机连接失败，请检查打印机！")
        End If

        '2.设置可打印区域 开始
        '可打印区域的宽和高
        Try
            m_gGraphics = m_pdPrintDocument.PrinterSettings.CreateMeasurementGraphics '设置用于计算所打印内容的宽度和高度的图形
        Catch ex As NotImplementedException
            ' Mono has no printer measurement graphics: a 100 dpi bitmap's graphics measure in the same 1/100 inch.
            Dim bmpMeasure As New Bitmap(1, 1) : bmpMeasure.SetResolution(100, 100) : m_gGraphics = Graphics.FromImage(bmpMeasure)
        Catch ex As Exception
            Throw New PrintException("打印失败，请检查打印机！") '连接主机和打印机的线路没有接好
        End Try
        ' Landscape swaps the paper's width and height, and the margins are then subtracted.
        ' Example: 827 × 1169 in portrait with 79 on every side leaves 669 × 1011.
        If m_pdPrintDocument.DefaultPageSettings.Landscape Then '横向
            m_szPrintSize.Height = m_pdPrintDocument.DefaultPageSettings.PaperSize.Width '可打印区域的高
            m_szPrintSize.Width = m_pdPrintDocument.DefaultPageSettings.PaperSize.Height     '可打印区域的宽
        Else
            m_szPrintSize.Height = m_pdPrintDocument.DefaultPageSettings.PaperSize.Height '可打印区域的高
            m_szPrintSize.Width = m_pdPrintDocument.DefaultPageSettings.PaperSize.Width '可打印区域的宽
        End If
        m_szPrintSize.Height -= (m_mMargins.Top + m_mMargins.Bottom)
        ' After the margins are removed, PrintColumnName runs without Graphics only to set
        ' ptPrintStartPos.Y under the headers. The row gap is then the space down to the bottom
        ' margin divided by the row count, minus one font height. Example: height 1011, start Y
        ' 250, top margin 79 and 35 rows give (1011 − 250 + 79) / 35 = 24, and a font height of 17
        ' leaves a gap of 7.
        m_szPrintSize.Width -= (m_mMargins.Left + m_mMargins.Right)
        '设置打印表格列名的位置
        Me.PrintColumnName(Nothing, Nothing) '获取列名的 起始位置(要用到实际的列名先初始化该列名)

        '3.设置每页行数和行间距
        m_sRowDistance = (szPrintSize.Height - ptPrintStartPos.Y + m_mMargins.Top) / m_nRowCountPerPage - m_ftFont.Height

        ' Subtracting PrintableArea.Top converts page coordinates to the page Graphics, whose
        ' origin is the printable area. The shift does not pile up across calls when the format
        ' has a ColumnHeads node, because ReadXMLFile then sets m_nColumnStartPos afresh each
        ' time.
        m_nColumnStartPos = m_nColumnStartPos - (m_pdPrintDocument.PrinterSettings.DefaultPageSettings.PrintableArea.Top)

        '判断每行之间的距离是否足够
        If m_sRowDistance < 0 Then
            ' A negative gap means the requested lines per page do not fit below the headers.
            Throw New PrintException("每页能打印的记录设置过大，请重新设置！")
        End If
    End Sub

    ''' <summary>初始化打印数据</summary>
    Protected Overridable Sub InitPrint()
        ' Everything a run depends on is reset here, so counting and real printing start from the
        ' same state. The data is copied because PrintRecord uses up cell text. m_nListPageNumber
        ' is cleared only in GetPageCount, so lookups by table index read the counting pass's
        ' totals.
        InitPrintSetting()

        m_ptListNotPrintLocation.Clear()

        '初始化变量
        m_dsPrintTables = m_dsDataSource.Copy
        m_nTableIndex = 0
        m_nRecordIndex = 0
        m_nPrintPageNumber = m_nStartPageNumber
        m_nPrintPageIndex = 0
        m_bCrossPage = False
        ' InitPageSettings also sets m_bPrintPage back to True for each page.
        m_bPrintPage = True
        m_ppdPreviewDialog.Width = Screen.PrimaryScreen.Bounds.Width
        m_ppdPreviewDialog.Height = Screen.PrimaryScreen.Bounds.Height

    End Sub

    ''' <summary>初始化每页的设置</summary>
    Protected Overridable Sub InitPageSettings()
        '初始化行号
        nPrintedRowNumber = 0
        ' Every page is drawn unless PrintPage then finds it outside the page range.
        m_bPrintPage = True

        '3.设置打印起始位置
        If m_bChangeMarge.HasValue Then
            If m_bChangeMarge Then
                ' Odd and even are counted from nStartPageNumber within each table: the first,
                ' third and later odd pages use the left margin as the X origin, and the others
                ' use the right margin. Example: start 1 and page 2 give (2 − 1 + 1) Mod 2 = 0, so
                ' the right margin is used.
                If (m_nPrintPageNumber - m_nStartPageNumber + 1) Mod 2 = 1 Then
                    '是奇数页，实际意思为：左面装订的时候
                    m_ptPrintStartPos.X = m_mMargins.Left - m_pdPrintDocument.PrinterSettings.DefaultPageSettings.PrintableArea.Left
                Else
                    '是偶数页，实际意思为：右面装订的时候
                    m_ptPrintStartPos.X = m_mMargins.Right - m_pdPrintDocument.PrinterSettings.DefaultPageSettings.PrintableArea.Left
                End If
            Else
                m_ptPrintStartPos.X = m_mMargins.Left - m_pdPrintDocument.PrinterSettings.DefaultPageSettings.PrintableArea.Left
            End If
        Else
            m_ptPrintStartPos.X = m_mMargins.Left - m_pdPrintDocument.PrinterSettings.DefaultPageSettings.PrintableArea.Left
        End If

        '4.重新初始化第一条记录 并 针对不同的报告重新设置数据
        If nPrintPageNumber > 1 Then
            '重新设置数据
            Dim drRow As DataRow = dsPrintTables.Tables(nTableIndex).NewRow()
            ' Once nPrintPageNumber exceeds 1, a subclass receives a row to rework. After a split
            ' record (bCrossPage) it is the row after the current index if one exists, otherwise
            ' the record at the current index. When the index is past the table's end, it is the
            ' detached row made by NewRow.
            If bCrossPage Then
                If nRecordIndex + 1 < dsPrintTables.Tables(nTableIndex).Rows.Count Then
                    drRow = dsPrintTables.Tables(nTableIndex).Rows(nRecordIndex + 1)
                End If
            Else
                If nRecordIndex < dsPrintTables.Tables(nTableIndex).Rows.Count Then
                    drRow = dsPrintTables.Tables(nTableIndex).Rows(nRecordIndex)
                End If
            End If
            ReInitFirstRecord(drRow)
        End If
    End Sub

    '获取列名中最多的行数，然后从列名的最下边打印表格
    Protected Overridable Sub PrintColumnName(ByVal ev As PrintPageEventArgs, ByRef nMaxRowCount As Integer)

        ' Lays out header text column by column, wrapping each header within its column width;
        ' with ev Nothing it only measures. Its main result is ptPrintStartPos.Y, set at the end
        ' to the header top plus nDistance plus the tallest header's lines, which is where the
        ' first record starts. nMaxRowCount returns that line count, at least 1.
        Dim ptPrintColumn As New PointF
        Dim ptOrgin As PointF
        Dim szSize As SizeF
        Dim strPrint As String = String.Empty
        Dim nOffset As Integer
        nMaxRowCount = 1
        ptOrgin.X = ptPrintStartPos.X
        '根据列名位置及列宽计算并输出各列的列名

        Dim nIsFirstColumn As Single = 0
        For i As Integer = 0 To m_clsColumnHeads.clsListColumnHead.Count - 1
            Dim nRowCount As Integer = 0

            '修改列名下边的横线向下
            ptPrintColumn.Y = m_nColumnStartPos + clsColumnHeads.nDistance / 2

            ' nIsFirstColumn sums the widths of the columns already placed. When the sum is
            ' exactly 1, X returns to the left edge; once it is 1 or more, headers start one font
            ' line lower, forming a second band. Example: with widths 0.5, 0.5, 0.4 and 0.6, the
            ' third and fourth headers sit on the second line and begin at the left edge.
            If i > 0 Then
                ptOrgin.X += m_clsColumnHeads.clsListColumnHead(i - 1).sWidth * m_szPrintSize.Width
                If nIsFirstColumn = 1 Then
                    ptOrgin.X = ptPrintStartPos.X
                End If

                If nIsFirstColumn >= 1 Then
                    nRowCount = 1
                    ptPrintColumn.Y = m_nColumnStartPos + clsColumnHeads.nDistance / 2 + m_clsColumnHeads.ftFont.Height
                    ptOrgin.Y = ptPrintStartPos.Y + m_clsColumnHeads.ftFont.Height
                End If

            End If

            '得到显示的文本内容(将列名中含有特殊标记的地方将标记替换为内容)
            '示例 <column width="2">名前：$P{documentProperty}</column>
            '输出 名前：张三
            strPrint = GetParameterValues(m_clsColumnHeads.clsListColumnHead(i).strText, strPrint)
            '向下打印直到全部打印完
            Do While strPrint.Length > 0
                '找到显示不超过单元格宽度的最大字符个数

                For nOffset = strPrint.Length To 0 Step -1
                    ' Tries the longest prefix first and shortens it by one character until it
                    ' fits the column. Each fitting prefix is drawn on its own line and removed,
                    ' so a long header wraps downward. If even one character is too wide, the rest
                    ' of the header is dropped.
                    Dim tempStr As String = strPrint.Substring(0, nOffset)
                    If m_gGraphics.MeasureString(tempStr, m_clsColumnHeads.ftFont).Width _
                        <= m_clsColumnHeads.clsListColumnHead(i).sWidth * m_szPrintSize.Width Then
                        '显示的字符不超过单元格显示宽度
                        Select Case m_clsColumnHeads.clsListColumnHead(i).eAlign
                            Case Enum_TextAlign.Left
                                ptPrintColumn.X = ptOrgin.X
                            ' Centring offsets by half the spare width. Example: a column 175 wide
                            ' and text 75 wide give X origin + 50.
                            Case Enum_TextAlign.Center
                                szSize = gGraphics.MeasureString(tempStr, m_clsColumnHeads.ftFont)
                                ptPrintColumn.X = ptOrgin.X + ((m_clsColumnHeads.clsListColumnHead(i).sWidth * m_szPrintSize.Width - szSize.Width) / 2)
                            Case Enum_TextAlign.Right
                                szSize = gGraphics.MeasureString(tempStr, m_clsColumnHeads.ftFont)
                                ptPrintColumn.X = ptOrgin.X + ((m_clsColumnHeads.clsListColumnHead(i).sWidth * m_szPrintSize.Width - szSize.Width))
                            Case Enum_TextAlign.None
                                ptPrintColumn.X = ptOrgin.X
                        End Select
                        strPrint = strPrint.Substring(tempStr.Length)
                        If Not ev Is Nothing AndAlso m_bPrintPage Then ev.Graphics.DrawString(tempStr, m_clsColumnHeads.ftFont, m_clsColumnHeads.sbBrush, ptPrintColumn)
                        ptPrintColumn.Y += m_clsColumnHeads.ftFont.Height
                        nRowCount += 1
                        Exit For
                    Else
                        '打印显示长度不够时去掉一个字符
                        If tempStr.Length = 1 Then strPrint = String.Empty '不够一个字符的空间时
                    End If
                Next

            Loop
            If nRowCount > nMaxRowCount Then
                nMaxRowCount = nRowCount
            End If
            '累计列宽，用于判断列名是否换行
            nIsFirstColumn += m_clsColumnHeads.clsListColumnHead(i).sWidth

        Next
        '修改列名的下边到列名最终打印完的结尾处的起始位置的y值
        m_ptPrintStartPos.Y = m_nColumnStartPos + m_clsColumnHeads.ftFont.Height * nMaxRowCount + m_clsColumnHeads.nDistance '修改列名的下边到列名的结尾处
    End Sub

    ''' <summary>列名所在的上边、下边、左边的横线或垂直线</summary>
    ''' <param name="ev">打印页事件参数</param>
    ''' <param name="nMaxRowCount">列名的最大行数</param>
    ''' <remarks>根据列名位置及列宽计算并输出各列的列名的线</remarks>
    Protected Overridable Sub PrintColumnNameLine(ByVal ev As PrintPageEventArgs, ByVal nMaxRowCount As Integer)

        ' Draws the header box: top and bottom rules across the printable width, a left rule, and
        ' a rule at the right edge of each column. It uses the same height formula as
        ' PrintColumnName so the box matches the text. It is skipped in the counting pass.
        If ev Is Nothing Then Exit Sub '为打印预览时能正确显示页数，而打印操作

        Dim ptBegin, ptEnd As PointF

        '画上边的横线
        ptBegin.X = ptPrintStartPos.X '起始位置
        ptBegin.Y = m_nColumnStartPos '起始位置

        ptEnd.X = ptBegin.X + m_szPrintSize.Width 'X坐标结尾位置
        ptEnd.Y = ptBegin.Y
        ev.Graphics.DrawLine(Pens.Black, ptBegin, ptEnd)

        '列名的下边的横线
        ptBegin.Y += m_clsColumnHeads.ftFont.Height * nMaxRowCount + m_clsColumnHeads.nDistance '列名下边的横线的起始位置
        ptEnd.Y = ptBegin.Y
        ev.Graphics.DrawLine(Pens.Black, ptBegin, ptEnd)

        '画第一根竖线
        ptBegin.X = ptPrintStartPos.X '某列名开始的左边的X值
        ptBegin.Y = m_nColumnStartPos '列名的Y起始值
        ptEnd.X = ptBegin.X 'X坐标结尾位置
        ptEnd.Y = ptBegin.Y + m_clsColumnHeads.ftFont.Height * nMaxRowCount + m_clsColumnHeads.nDistance '结尾的Y值
        ev.Graphics.DrawLine(Pens.Black, ptBegin, ptEnd)

        '画其他垂直线，一个列名有一根线，如果某列名有了跨行的情况，依然打印一根竖起的线，因为一个列名就是一个类，在表格中位置已经固定
        For i As Integer = 0 To m_clsColumnHeads.clsListColumnHead.Count - 1
            ptBegin.X += m_clsColumnHeads.clsListColumnHead(i).sWidth * m_szPrintSize.Width '某列名的左边的X值
            ptEnd.X = ptBegin.X 'X坐标结尾位置
            ev.Graphics.DrawLine(Pens.Black, ptBegin, ptEnd)


        Next

    End Sub

    ''' <summary>打印标题和静态内容</summary>
    ''' <param name="ev">打印页事件参数</param>
    Private Sub PrintStaticContent(ByVal ev As PrintPageEventArgs)
        ' Refreshes the Title, PageNumber and TotalPageNumber parameters for the current table and
        ' page, overwriting any caller values under those keys, then draws every static item.
        ' Nothing happens in the counting pass or on pages outside the range.
        Dim ptPrint As New PointF
        Dim szSize As SizeF
        Dim strParameterName As String
        If m_bPrintTitle Then '是否需要打印列名和标题
            If ev Is Nothing Then Exit Sub '为打印预览时能正确显示页数，而打印操作
            If Not m_bPrintPage Then Exit Sub
            strParameterName = String.Empty
            If m_strListTitle.Count > 0 AndAlso m_nTableIndex < m_strListTitle.Count Then
                If m_htStaticContent.ContainsKey("Title") Then
                    m_htStaticContent("Title") = m_strListTitle(m_nTableIndex)
                Else
                    m_htStaticContent.Add("Title", m_strListTitle(m_nTableIndex))
                End If
            End If

            If m_htStaticContent.ContainsKey("PageNumber") Then
                m_htStaticContent("PageNumber") = m_nPrintPageNumber
            Else
                m_htStaticContent.Add("PageNumber", m_nPrintPageNumber)
            End If

            ' m_nListPageNumber gains an entry only when a table finishes, so a table's total
            ' exists only after a counting pass or once that table has been laid out.
            If m_nTableIndex < m_nListPageNumber.Count Then
                If m_htStaticContent.ContainsKey("TotalPageNumber") Then
                    m_htStaticContent("TotalPageNumber") = m_nListPageNumber(m_nTableIndex)
                Else
                    m_htStaticContent.Add("TotalPageNumber", m_nListPageNumber(m_nTableIndex))
                End If
            End If
            For Each content As FormatedContent In m_clsListStaticContent
                If content.eType = Enum_StaticContent.StringType Then

                    Dim strText As String = GetParameterValues(content.strText, strParameterName)
                    ' Left, Centre and Right align across the whole printable width and ignore the
                    ' Left offset; None adds the Left offset to the page's X origin. Example:
                    ' width 669 and text 200 wide, centred, give X origin + 234.5.
                    Select Case content.eAlign
                        Case Enum_TextAlign.Left
                            ptPrint.X = m_ptPrintStartPos.X
                        Case Enum_TextAlign.Center
                            szSize = m_gGraphics.MeasureString(strText, content.ftFont)
                            ptPrint.X = m_ptPrintStartPos.X + (m_szPrintSize.Width - szSize.Width) / 2
                        Case Enum_TextAlign.Right
                            szSize = m_gGraphics.MeasureString(strText, content.ftFont)
                            ptPrint.X = m_ptPrintStartPos.X + m_szPrintSize.Width - szSize.Width
                        Case Enum_TextAlign.None

                            ptPrint.X = content.nLeft + m_ptPrintStartPos.X
                        Case Else

                    End Select
                    ' Top is measured from the top margin; subtracting PrintableArea.Top converts
                    ' it to the page Graphics' origin.
                    ptPrint.Y = content.nTop + m_mMargins.Top - m_pdPrintDocument.PrinterSettings.DefaultPageSettings.PrintableArea.Top
                    ev.Graphics.DrawString(strText, content.ftFont, content.sbBrush, ptPrint)
                ElseIf content.eType = Enum_StaticContent.CheckedList Then
                    Dim clsList As CheckedList = New CheckedList()
                    Dim strText As String = GetParameterValues(content.strText, strParameterName)
                    ' The placeholder's value must be a CheckedList; any other type sets clsList
                    ' to Nothing, and the item is not drawn. Layout is the text before "$P", then
                    ' each option followed by an 8-unit gap, with a large check mark drawn 10 up
                    ' and 10 left over checked options, then the text after "}" with the last gap
                    ' taken back.
                    If m_htStaticContent.ContainsKey(strParameterName) AndAlso m_htStaticContent(strParameterName) IsNot Nothing Then
                        Try
                            clsList = CType(m_htStaticContent(strParameterName), CheckedList)
                        Catch ex As Exception
                            clsList = Nothing
                        End Try

                    End If
                    If clsList IsNot Nothing Then
                        ptPrint.X = content.nLeft + m_ptPrintStartPos.X
                        ptPrint.Y = content.nTop + m_mMargins.Top - m_pdPrintDocument.PrinterSettings.DefaultPageSettings.PrintableArea.Top
                        If content.strText.IndexOf("$P") <> -1 Then
                            Dim strLeft As String = content.strText.Substring(0, content.strText.IndexOf("$P"))

                            ev.Graphics.DrawString(strLeft, content.ftFont, content.sbBrush, ptPrint)
                            ptPrint.X += ev.Graphics.MeasureString(strLeft, content.ftFont).Width
                        End If

                        For Each strL As String In clsList.strList

                            ev.Graphics.DrawString(strL, content.ftFont, content.sbBrush, ptPrint)
                            If clsList.strCheckedList.Contains(strL) Then
                                Using ftCheck As New Font("宋体", 22)
                                    ev.Graphics.DrawString("√", ftCheck, content.sbBrush, New PointF(ptPrint.X - 10, ptPrint.Y - 10))
                                End Using
                            End If
                            ptPrint.X += ev.Graphics.MeasureString(strL, content.ftFont).Width + 8
                        Next
                        If content.strText.IndexOf("}") <> -1 Then
                            Dim strRight As String = content.strText.Substring(content.strText.IndexOf("}") + 1)
                            ptPrint.X -= 8
                            ev.Graphics.DrawString(strRight, content.ftFont, content.sbBrush, ptPrint)
                            ptPrint.X += ev.Graphics.MeasureString(strRight, content.ftFont).Width
                        End If
                    End If
                End If


                ' The underline starts at the final ptPrint.X, one font height below the text's
                ' top. For plain text that is the text's left edge; for a checked list it is the
                ' end of the drawn text.
                If content.nBottomLineLength > 0 Then
                    Dim ptStart As New PointF(ptPrint.X, ptPrint.Y + content.ftFont.Height)
                    Dim ptEnd As New PointF(ptStart.X + content.nBottomLineLength, ptStart.Y)
                    ev.Graphics.DrawLine(Pens.Black, ptStart, ptEnd)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' 处理换页　换页时，要执行的操作(询问是否继续操作，得到答案后执行 PrintPage 方法)
    ''' </summary>
    Private Sub ProcessChangePage(ByVal ev As PrintPageEventArgs) '換页前すべき行動
        '1.页数加1 此时表示已经换页了
        m_nPrintPageNumber += 1

        '询问是否需要 换页
        If ev IsNot Nothing Then
            ' Runs after m_nPrintPageNumber has been advanced. In the counting pass it lays out
            ' the next page straight away by recursion. When printing, QueryChangePage may decline
            ' the change; in that case, or when the last line was not drawn, or the page is
            ' outside the range, the next page is laid out within the same PrintPage call, so no
            ' sheet is ended. Otherwise HasMorePages requests another page unless a SomePages
            ' range has reached ToPage.
            Dim bChangePage As Boolean = True
            RaiseEvent QueryChangePage(bChangePage)
            If bChangePage Then '如果换页清空不需要打印的位置信息
                m_ptListNotPrintLocation.Clear()
            End If

            If bChangePage AndAlso Me.bPrintRow AndAlso m_bPrintPage Then

                If ev.PageSettings.PrinterSettings.PrintRange = PrintRange.SomePages AndAlso _
                    m_nPrintPageIndex >= ev.PageSettings.PrinterSettings.ToPage Then
                    ev.HasMorePages = False
                Else
                    ev.HasMorePages = True
                End If

            Else
                '2.开始在第二页打印列名、标题、静态内容
                PrintPage(Nothing, ev)
            End If
        Else
            PrintPage(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>打印表格记录(连续打印和跨页打印)</summary>
    ''' <param name="ev">打印页事件参数</param>
    Protected Overridable Sub PrintDynamicContent(ByVal ev As PrintPageEventArgs)
        '1.表列设置
        While m_nTableIndex <= m_dsPrintTables.Tables.Count - 1

            '首先应该考虑的是从第二张表开始的情况: 当第一张表没有被完全被刚才剩下的空间打印完的情况
            Dim nPrintedRowCount As Integer

            ' Continues from the m_nTableIndex and m_nRecordIndex left by the previous page. The
            ' index moves on only when PrintRecord reports the record complete, so a split record
            ' resumes on the next page from its remaining text. QueryPrintRecordLine lets a
            ' handler skip or change the rules under each record; both flags default to True.
            While m_nRecordIndex <= m_dsPrintTables.Tables(m_nTableIndex).Rows.Count - 1
                Dim bShow As Boolean
                Dim bCalledPrintRecordLine As Boolean = True
                Dim bPrintPageSplitLine As Boolean = True

                '打印一条记录，返回结果为是否打印完所有内容(根据剩下的空间判断)
                bShow = PrintRecord(m_dsPrintTables.Tables(m_nTableIndex).Rows(m_nRecordIndex), ev, nPrintedRowCount)
                RaiseEvent QueryPrintRecordLine(bCalledPrintRecordLine, bPrintPageSplitLine)
                If bCalledPrintRecordLine Then
                    PrintRecordLine(ev, nPrintedRowCount, bShow, bPrintPageSplitLine)
                End If
                If Not bShow Then '一条记录没有完全被打印完时
                    '3.换页
                    ProcessChangePage(ev)
                    Exit Sub
                End If

                m_nRecordIndex += 1
            End While
            '直到一个表格已经打印完
            m_nListPageNumber.Add(m_nPrintPageNumber) '保存上张表总共所占的页数
            ' A finished table records its last page number as its total. The next table starts on
            ' a new page numbered nStartPageNumber, because ProcessChangePage adds 1 to
            ' nStartPageNumber − 1. After the last table nothing sets HasMorePages, so the job
            ' ends.
            If m_nTableIndex < m_dsPrintTables.Tables.Count - 1 Then
                m_nTableIndex += 1
                m_nRecordIndex = 0
                m_nPrintPageNumber = m_nStartPageNumber - 1
                '3.换页
                ProcessChangePage(ev)
                Exit Sub
            Else
                Exit While
            End If

        End While
    End Sub

    ''' <summary>
    ''' 打印一条记录
    ''' </summary>
    ''' <param name="drPrintRow">一行记录</param>
    ''' <param name="ev">打印页事件参数</param>
    ''' <param name="nPrintedRowCount">返回的是选中记录中行数最大的 记录所占的行数 (一条记录可能会占多行，返回最大的行数)</param>
    ''' <param name="clsPrintLocation">指定打印的位置</param>
    ''' <returns>代表该行是否完全被打印完</returns>
    Protected Overridable Function PrintRecord(ByVal drPrintRow As DataRow, _
                                               ByVal ev As PrintPageEventArgs, _
                                               ByRef nPrintedRowCount As Integer, _
                                               Optional ByVal clsPrintLocation As PrintLocation = Nothing) As Boolean

        ' Lays out one record on the current page, column by column, and returns True once every
        ' cell is empty. Printed text is cut from the row's cells, so a False result leaves the
        ' remainder for the next page. nPrintedRowCount returns the lines used by the tallest
        ' cell, and the method also advances m_nPrintedRowNumber and ptPrintStartPos.Y by that
        ' many lines.
        Dim nOffset As Integer = 0 '在第一行 中搜索最大字符串 的变量
        Dim strPrint As String = String.Empty
        Dim bIsFirstLine As Boolean = False '是否是第一行

        nPrintedRowCount = 0
        Dim nPrintIndex As Integer = 0
        m_nListStringRightLoc.Clear()
        For i As Integer = 0 To drPrintRow.Table.Columns.Count - 1
            '循环一行中的多列
            Dim ptOutput As PointF
            ' Styles are looked up by column position, so clsListColumnStyle needs an entry for
            ' every data column.
            Dim sbBrush As SolidBrush = m_clsListColumnStyle(i).sbBrush

            If m_bDoTrim Then drPrintRow(i) = drPrintRow(i).ToString.Trim '删除数据库中可能存在的空格

            '设置每一单位的起始位置
            If i = 0 Then
                ptOutput.X = m_ptPrintStartPos.X
            Else
                ptOutput.X = ptOutput.X + m_szPrintSize.Width * m_clsListColumnStyle(i - 1).sWidth
            End If

            ' After a WithinOneLine cell pushes later columns one line down, the next non-empty
            ' column moves back up if it starts to the right of where that one-line text ended.
            ' Example: one-line text ending at X 300 lets a column starting at 320 share its line,
            ' while a column at 280 stays below.
            If bIsFirstLine Then
                If Not String.IsNullOrEmpty(drPrintRow(i).ToString) Then
                    '此处判断本行中的数据所在的列是否需要向右缩进
                    If m_nListStringRightLoc.Count > 0 AndAlso ptOutput.X > m_nListStringRightLoc(m_nListStringRightLoc.Count - 1) Then
                        nPrintIndex -= 1
                    End If
                    bIsFirstLine = False
                End If


            End If
            Dim nIndex As Integer = nPrintIndex
            ' Each cell starts half a row gap below the record's top, on line nPrintIndex; each
            ' later line steps down by the font height plus the gap.
            ptOutput.Y = m_ptPrintStartPos.Y + m_sRowDistance / 2 + (m_ftFont.Height + m_sRowDistance) * nPrintIndex
            ' Each pass prints one line of the cell and removes it from the cell. The loop stops
            ' when the cell is empty, when the page's line limit is reached, or when the line
            ' falls outside clsPrintLocation.
            While drPrintRow(i).ToString.Length > 0

                '依次打印每一个字符串，直到打印完
                If m_nPrintedRowNumber + nIndex >= m_nRowCountPerPage Then
                    '判断行数是否已经超过一页中能够容纳的行数,大于等于时为 没有空间了
                    Exit While
                End If

                '根据要打印的 位置信息 判断是否应该打印当前的行
                If clsPrintLocation IsNot Nothing Then
                    ' With a location, lines are produced only from page nStartPageNo to
                    ' nEndPageNo, and on the end page only at line indexes below nEndLineNo.
                    If m_nPrintPageNumber < clsPrintLocation.nStartPageNo OrElse _
                        m_nPrintPageNumber > clsPrintLocation.nEndPageNo OrElse _
                        m_nPrintPageNumber = clsPrintLocation.nEndPageNo AndAlso _
                        m_nPrintedRowNumber + nIndex >= clsPrintLocation.nEndLineNo Then

                        Exit While '停止继续打印，结果应该是刚好打印到指定的位置
                    End If
                End If

                Select Case m_clsListColumnStyle(i).ePrintMode

                    ' Finds the first prefix wider than the column. A line feed reached first ends
                    ' the line and stays in the printed text. An overflowing ordinary character
                    ' moves to the next line, but an overflowing punctuation mark from
                    ' AddSpecialChar stays on this line, together with a following line feed.
                    ' Example: a column 120 wide with "ABCD" at 118 and "ABCDE" at 145 prints
                    ' "ABCD" and leaves "E"; if E were "，", the line would be "ABCD，". If nothing
                    ' overflows, the whole text prints.
                    Case Enum_PrintMode.NewLine, _
                        Enum_PrintMode.IndentFromSecondLine, _
                         Enum_PrintMode.CutOffString

                        '原来的一行可能会分为跨页的多行，从第二行开始缩进一个空的距离
                        '得到第一行的列中 能打印的最大的字符串:每次循环得到一个，并判断该字符串不大于单元格中能放的宽度
                        For nOffset = 1 To drPrintRow(i).ToString.Length
                            strPrint = drPrintRow(i).ToString.Substring(0, nOffset)
                            If drPrintRow(i).ToString.Chars(nOffset - 1) = vbLf Then
                                strPrint = drPrintRow(i).ToString.Substring(0, nOffset)
                                Exit For
                            ElseIf m_gGraphics.MeasureString(strPrint, m_ftFont).Width > m_szPrintSize.Width * m_clsListColumnStyle(i).sWidth Then

                                If Not m_cListSpectialChar.Contains(drPrintRow(i).ToString.Chars(nOffset - 1)) Then
                                    '如果不是标点符号
                                    If nOffset > 1 Then
                                        strPrint = drPrintRow(i).ToString.Substring(0, nOffset - 1)
                                    Else
                                        strPrint = String.Empty
                                        ' A first character wider than the column empties the
                                        ' cell, so the record can still finish.
                                        drPrintRow(i) = String.Empty
                                    End If


                                Else
                                    '如果是标点符号

                                    If drPrintRow(i).ToString.Length > nOffset AndAlso drPrintRow(i).ToString.Chars(nOffset) = vbLf Then
                                        strPrint = drPrintRow(i).ToString.Substring(0, nOffset + 1)
                                    End If


                                End If


                                Exit For
                            End If
                        Next

                        '将字符串打印到打印设备
                        '起始打印页不为0且已到起始行时，或已超过起始打印页时打印
                        If Not ev Is Nothing AndAlso m_bPrintPage AndAlso _
                            ((nStartPrintPage > 0 And nStartPrintLine > 0 AndAlso m_nPrintPageNumber = nStartPrintPage And m_nPrintedRowNumber + nIndex >= nStartPrintLine) _
                             OrElse m_nPrintPageNumber > nStartPrintPage) Then
                            ' m_bPrintRow keeps the result of the last line; ProcessChangePage
                            ' will not end a sheet after a line that was only recorded.
                            ev.Graphics.DrawString(strPrint, m_ftFont, sbBrush, ptOutput)
                            m_bPrintRow = True '用于打印横线
                        ElseIf nStartPrintPage > 0 And nStartPrintLine > 0 Then
                            '保存未打印的位置
                            m_bPrintRow = False '用于打印横线
                            m_ptListNotPrintLocation.Add(ptOutput)
                        End If


                        ' CutOffString discards whatever follows the first line.
                        ' IndentFromSecondLine adds two spaces in front of any remainder, and
                        ' those spaces count in the next line's width test.
                        If m_clsListColumnStyle(i).ePrintMode = Enum_PrintMode.CutOffString Then
                            drPrintRow(i) = String.Empty
                        Else
                            drPrintRow(i) = drPrintRow(i).ToString.Substring(strPrint.Length)
                        End If

                        If m_clsListColumnStyle(i).ePrintMode = Enum_PrintMode.IndentFromSecondLine Then
                            If drPrintRow(i).ToString <> String.Empty Then
                                drPrintRow(i) = Space(2) + drPrintRow(i).ToString
                            End If
                        End If

                    Case Enum_PrintMode.ShrinkFont '无论长度是多少，只打印一行，大于长度时缩小字体
                        ' Reduces the size in steps of 0.05 from the base size until the whole
                        ' text fits the column, stopping at 1. The text is then drawn on one line
                        ' with its alignment, and the cell is emptied. Example: base 10.5 tries
                        ' 10.45, then 10.4, and so on. Each trial font is disposed before the next
                        ' one is made.
                        Dim frOutput As Font = New Font(m_ftFont.FontFamily, m_ftFont.Size)
                        strPrint = drPrintRow(i).ToString
                        For font_size As Single = m_ftFont.Size To 1 Step -0.05
                            '设置输出的文本最大能够完全显示
                            frOutput.Dispose()
                            frOutput = New Font(m_ftFont.FontFamily, font_size)
                            If m_gGraphics.MeasureString(strPrint, frOutput).Width <= m_szPrintSize.Width * m_clsListColumnStyle(i).sWidth Then Exit For
                        Next
                        Dim ptString As New PointF
                        Dim szStr As SizeF = m_gGraphics.MeasureString(strPrint, frOutput)
                        ptString = ptOutput
                        Select Case m_clsListColumnStyle(i).eAlign
                            Case Enum_TextAlign.Center
                                ptString.X = ptOutput.X + ((m_szPrintSize.Width * m_clsListColumnStyle(i).sWidth - szStr.Width) / 2)
                            Case Enum_TextAlign.Right
                                ptString.X = ptOutput.X + ((m_szPrintSize.Width * m_clsListColumnStyle(i).sWidth - szStr.Width))
                        End Select
                        '起始打印页不为0且已到起始行时，或已超过起始打印页时打印
                        If Not ev Is Nothing AndAlso m_bPrintPage AndAlso _
                            ((nStartPrintPage > 0 And nStartPrintLine > 0 AndAlso m_nPrintPageNumber = nStartPrintPage And m_nPrintedRowNumber + nIndex >= nStartPrintLine) _
                             OrElse m_nPrintPageNumber > nStartPrintPage) Then
                            ev.Graphics.DrawString(strPrint, frOutput, sbBrush, ptString)
                            m_bPrintRow = True '用于打印横线
                        ElseIf nStartPrintPage > 0 And nStartPrintLine > 0 Then
                            '保存未打印的位置
                            m_bPrintRow = False '用于打印横线
                            m_ptListNotPrintLocation.Add(ptOutput)
                        End If

                        drPrintRow(i) = drPrintRow(i).ToString.Substring(strPrint.Length)
                        frOutput.Dispose()

                    Case Enum_PrintMode.WithinOneLine
                        '循环只寻找一行的字符，不能跨行
                        '只要能显示完全即可(当不能再显示一个字符时，置空)
                        Dim nTestOffset As Integer
                        Dim nWidth As Integer
                        ' Takes the longest prefix whose width fits within sLargeWidth of the
                        ' printable width, measured before "@" is turned into a space. Its right
                        ' edge is recorded, and nPrintIndex moves down so that later columns start
                        ' below it. If not even one character fits, the cell is emptied and the
                        ' loop ends.
                        For nTestOffset = drPrintRow(i).ToString.Length To 0 Step -1
                            strPrint = drPrintRow(i).ToString.Substring(0, nTestOffset)
                            nWidth = m_gGraphics.MeasureString(strPrint, m_ftFont).Width
                            strPrint = strPrint.Replace("@", " ") '如果有 @ 处理成一个空格
                            If nWidth <= m_szPrintSize.Width * m_clsListColumnStyle(i).sLargeWidth Then
                                '显示的字符不超过单元格显示宽度
                                '起始打印页不为0且已到起始行时，或已超过起始打印页时打印
                                If Not ev Is Nothing AndAlso m_bPrintPage AndAlso _
                                    ((nStartPrintPage > 0 And nStartPrintLine > 0 AndAlso m_nPrintPageNumber = nStartPrintPage And m_nPrintedRowNumber + nIndex >= nStartPrintLine) _
                                     OrElse m_nPrintPageNumber > nStartPrintPage) Then
                                    ev.Graphics.DrawString(strPrint, m_ftFont, sbBrush, ptOutput)
                                    m_bPrintRow = True '画行的行的状态
                                ElseIf nStartPrintPage > 0 And nStartPrintLine > 0 Then
                                    '保存未打印的位置
                                    m_bPrintRow = False '用于打印横线
                                    m_ptListNotPrintLocation.Add(ptOutput)
                                End If

                                drPrintRow(i) = drPrintRow(i).ToString.Substring(0 + strPrint.Length)
                                m_nListStringRightLoc.Add(nWidth + ptOutput.X)
                                bIsFirstLine = True
                                nPrintIndex += 1
                                Exit For
                            Else
                                '打印显示长度不够时去掉一个字符

                                If nTestOffset = 1 Then
                                    '该行没有数据可打印
                                    drPrintRow(i) = String.Empty
                                    Exit While

                                End If
                            End If

                        Next

                End Select

                ' nIndex counts the lines this cell used, starting from nPrintIndex; the largest
                ' value over all cells becomes nPrintedRowCount.
                nIndex += 1
                ptOutput.Y += m_ftFont.Height + m_sRowDistance

                If nIndex > nPrintedRowCount Then
                    nPrintedRowCount = nIndex
                End If

            End While
        Next
        '如果前边的page不足，则加上page
        If clsPrintLocation IsNot Nothing Then
            Dim nStartPageNo, nStartLineNo, nEndPageNo, nEndLineNo As Integer
            nStartPageNo = clsPrintLocation.nStartPageNo
            nStartLineNo = clsPrintLocation.nStartLineNo
            nEndPageNo = clsPrintLocation.nEndPageNo
            nEndLineNo = clsPrintLocation.nEndLineNo
            If nStartPageNo = nEndPageNo Then
                If m_nPrintPageNumber = nStartPageNo Then
                    If (nEndLineNo - nStartLineNo + 1) > nPrintedRowCount Then
                        nPrintedRowCount = nEndLineNo - nStartLineNo + 1
                    End If
                End If

            Else
                If m_nPrintPageNumber = nStartPageNo Then
                    If (m_nRowCountPerPage - nStartLineNo + 1) > nPrintedRowCount Then
                        nPrintedRowCount = m_nRowCountPerPage - nStartLineNo + 1
                    End If
                ElseIf m_nPrintPageNumber = nEndPageNo Then
                    If nEndLineNo > nPrintedRowCount Then
                        nPrintedRowCount = nEndLineNo
                    End If
                End If

            End If
        End If

        ' Advancing the page's line count and the Y origin here is what positions the next record
        ' and the rule under this one.
        m_nPrintedRowNumber += nPrintedRowCount    '计算已经打印的总行数
        m_ptPrintStartPos.Y += nPrintedRowCount * (m_ftFont.Height + m_sRowDistance)


        '输出该行中的所有的单元格中没有数据时可以退出了
        '指示是否可以从下一行把数据继续寻找出来打印
        Dim bIsBlankOrNothing As Boolean = True
        ' The record counts as complete only when every cell is now empty.
        For i As Integer = 0 To drPrintRow.Table.Columns.Count - 1
            If drPrintRow(i).ToString.Length > 0 Then
                bIsBlankOrNothing = False
                Exit For
            End If
        Next


        ' A location that continues onto a later page keeps the record incomplete; ending exactly
        ' at the current line count on this page marks it complete.
        If Not clsPrintLocation Is Nothing Then
            If clsPrintLocation.nEndPageNo > m_nPrintPageNumber Then
                bIsBlankOrNothing = False
            ElseIf clsPrintLocation.nEndPageNo = m_nPrintPageNumber AndAlso _
                clsPrintLocation.nEndLineNo = m_nPrintedRowNumber Then
                bIsBlankOrNothing = True
            End If
        End If

        ' A record that is incomplete but used no lines does not count as split, so
        ' InitPageSettings treats it as not yet started.
        If bIsBlankOrNothing = False AndAlso nPrintedRowCount > 0 Then
            m_bCrossPage = True    '跨页状态
        Else
            m_bCrossPage = False '完全打印状态
        End If

        Return bIsBlankOrNothing
    End Function

    ''' <summary>打印最后一行的下边的横线</summary>
    ''' <param name="ev">打印页事件参数</param>
    ''' <param name="nPrintedRowCount">已打印的行数</param>
    ''' <param name="bRecordPrinted">记录是否打印完</param>
    Protected Overridable Sub PrintRecordLine(ByVal ev As PrintPageEventArgs, _
                                              ByVal nPrintedRowCount As Integer, _
                                              ByVal bRecordPrinted As Boolean, _
                                              Optional ByVal bNeedPrintLine As Boolean = True)
        ' Runs after PrintRecord has moved ptPrintStartPos.Y below the record. It draws a rule
        ' along that Y, then the left edge and each column's right edge, from the record's top
        ' nPrintedRowCount lines higher down to that rule.
        If ev Is Nothing Then Exit Sub '为打印预览时能正确显示页数，而打印操作

        Dim ptBegin As New PointF
        Dim ptEnd As New PointF
        ptBegin = m_ptPrintStartPos
        ptEnd.X = ptBegin.X + m_szPrintSize.Width
        ptEnd.Y = ptBegin.Y
        ev.Graphics.DrawLine(Pens.Black, ptBegin, ptEnd)
        ptBegin.X = m_ptPrintStartPos.X
        ptBegin.Y = m_ptPrintStartPos.Y - nPrintedRowCount * (m_ftFont.Height + m_sRowDistance)
        ptEnd.X = ptBegin.X
        ptEnd.Y = m_ptPrintStartPos.Y
        ev.Graphics.DrawLine(Pens.Black, ptBegin, ptEnd)
        For i As Integer = 0 To m_clsListColumnStyle.Count - 1
            ptBegin.X += m_clsListColumnStyle(i).sWidth * m_szPrintSize.Width
            ptEnd.X = ptBegin.X
            ev.Graphics.DrawLine(Pens.Black, ptBegin, ptEnd)
        Next

    End Sub

    ''' <summary>添加分页特殊字符</summary>
    Private Sub AddSpecialChar()
        ' Full-width and ASCII closing punctuation plus one character given by its code.
        ' PrintRecord lets these characters overhang a column edge instead of starting a new line.
        m_cListSpectialChar.Add("，"c)
        m_cListSpectialChar.Add("。"c)
        m_cListSpectialChar.Add("："c)
        m_cListSpectialChar.Add("；"c)
        m_cListSpectialChar.Add("、"c)
        m_cListSpectialChar.Add("！"c)
        m_cListSpectialChar.Add("？"c)
        m_cListSpectialChar.Add(Convert.ToChar(8221))
        m_cListSpectialChar.Add("）"c)
        m_cListSpectialChar.Add(","c)
        m_cListSpectialChar.Add("."c)
        m_cListSpectialChar.Add(":"c)
        m_cListSpectialChar.Add(";"c)
        m_cListSpectialChar.Add("!"c)
        m_cListSpectialChar.Add("?"c)
        m_cListSpectialChar.Add(""""c)
        m_cListSpectialChar.Add(")"c)
    End Sub

#End Region

End Class
End Namespace

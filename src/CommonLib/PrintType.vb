' Defines the settings passed between the report-printing code: enums for binding side,
' continuation mode, how a cell's text is fitted, where signatures sit, content kind and
' alignment, plus plain data classes built from them. FormatedContent, ColumnHeads and ColumnStyle
' each create their own black SolidBrush when constructed, and the first two also create their own
' Font. Only FormatedContent and ColumnHeads release these, through an explicit Dispose.
' PrintLocation holds a start and end page/line pair, RecurPrintLocation pairs one with
' continuation text, and PrintException carries print failures, optionally wrapping the original
' exception.
Imports VicoLib

Namespace CommonLib
''' <summary>
''' Because this is a VB module, its nested enums and classes are promoted to the CommonLib
''' namespace, so callers can write CommonLib.ColumnStyle without naming PrintType.
''' </summary>
Public Module PrintType
    '绑定线--类型定义
    Public Enum Enum_BindLine
        ''' <summary>
        ''' Numbering starts at 1 here and in every enum below, so an enum field left at its default
        ''' value 0 matches no named member.
        ''' </summary>
        Left = 1                    '左绑定线
        Right = 2                    '右绑定线
    End Enum

    '续打类型--类型定义
    Public Enum Enum_ContinuePrintType
        Common_ContinuePrint = 1    '普通续打
        ''' <summary>
        ''' Callers must check for this value separately from Common_ContinuePrint, since it also
        ''' calls for the report header to be printed.
        ''' </summary>
        Reform_ContinuePrint = 2    '就诊信息续打，需要增加报告单单头信息
    End Enum

    '单元格内容打印类型
    Public Enum Enum_PrintMode
        NewLine = 1                     '换行打印
        ShrinkFont = 2                  '缩小字体打印
        WithinOneLine = 3               '在一行内，超过宽度的缩小字体
        IndentFromSecondLine = 4        '缩进打印
        CutOffString = 5                '截断字符串
    End Enum

    '签名列表类型
    Public Enum Enum_SignType
        TopSign = 1                     '签名列表排在单元格顶部
        MiddleSign = 2                  '签名列表排在单元格中间
        BottomSign = 3                  '签名列表排在单元格底部
        NoSign = 4                      '签名列表无签名
    End Enum

    '内容类型
    Public Enum Enum_StaticContent
        StringType = 1                     '普通文本
        CheckedList = 2                     '复选列表
    End Enum
    '文字的对齐方式--类型定义
    Public Enum Enum_TextAlign
        Left = 1                        '左对齐
        Center = 2                        '居中
        Right = 3                       '右对齐
        ''' <summary>
        ''' None (4) is an explicit choice and differs from an unassigned field, which holds 0.
        ''' </summary>
        None = 4                        '不设置对齐方式
    End Enum

    '结果判定列表
    Public Class CheckedList
        ''' <summary>
        ''' Both lists are created with the object, so a new CheckedList never returns Nothing until
        ''' a caller assigns Nothing through a setter.
        ''' </summary>
        Private m_strList As New List(Of String)       '按照顺序存储判定结果列表
        Private m_strCheckedList As New List(Of String)    '存储选中的判定结果
        ''' <summary>
        ''' 按照顺序存储判定结果列表
        ''' </summary>
        Public Property strList() As List(Of String)
            Get
                ' The live list is returned rather than a copy, so items a caller adds or removes
                ' change this object directly.
                Return Me.m_strList
            End Get
            Set(ByVal value As List(Of String))
                Me.m_strList = value
            End Set
        End Property
        ''' <summary>
        ''' 存储选中的判定结果
        ''' </summary>
        Public Property strCheckedList() As List(Of String)
            Get
                Return Me.m_strCheckedList
            End Get
            Set(ByVal value As List(Of String))
                Me.m_strCheckedList = value
            End Set
        End Property
    End Class

    '打印内容的格式
    Public Class FormatedContent
        Private m_strText As String                       '内容
        ''' <summary>
        ''' Nothing here sets a default alignment, so a new instance holds 0 rather than Left or
        ''' None until eAlign is assigned.
        ''' </summary>
        Private m_eAlign As Enum_TextAlign                '结果对齐方式
        Private m_nLeft As Integer                        '文字起始左坐标
        Private m_nTop As Integer                         '文字起始上坐标
        ''' <summary>
        ''' Font(String, Single) measures the size in points, so the default is 10.5 pt; every
        ''' instance builds its own Font, which Dispose later releases.
        ''' </summary>
        Private m_ftFont As New Font("宋体", 10.5)     '字体
        Private m_sbBrush As New SolidBrush(Color.Black)   '颜色
        ''' <summary>
        ''' Integer with a default of 0, so unless it is set, no underline length is given.
        ''' </summary>
        Private m_nBottomLineLength As Integer            '文字下方线段的长度
        Private m_eType As Enum_StaticContent                     '内容类型

        ''' <summary>
        ''' 内容
        ''' </summary>
        Public Property strText() As String
            Get
                Return Me.m_strText
            End Get
            Set(ByVal value As String)
                Me.m_strText = value
            End Set
        End Property
        ''' <summary>
        ''' 结果对齐方式
        ''' </summary>
        Public Property eAlign() As Enum_TextAlign
            Get
                Return Me.m_eAlign
            End Get
            Set(ByVal value As Enum_TextAlign)
                Me.m_eAlign = value
            End Set
        End Property
        ''' <summary>
        ''' 文字起始左坐标
        ''' </summary>
        Public Property nLeft() As Integer
            Get
                Return Me.m_nLeft
            End Get
            Set(ByVal value As Integer)
                Me.m_nLeft = value
            End Set
        End Property
        ''' <summary>
        ''' 文字起始上坐标
        ''' </summary>
        Public Property nTop() As Integer
            Get
                Return Me.m_nTop
            End Get
            Set(ByVal value As Integer)
                Me.m_nTop = value
            End Set
        End Property
        ''' <summary>
        ''' 字体
        ''' </summary>
        Public Property ftFont() As Font
            Get
                Return Me.m_ftFont
            End Get
            Set(ByVal value As Font)
                ' Assigning a font hands it to this object, because Dispose will release whatever
                ' font is held at that time, including one shared with other objects.
                Me.m_ftFont = value
            End Set
        End Property
        ''' <summary>
        ''' 颜色
        ''' </summary>
        Public Property sbBrush() As SolidBrush
            Get
                Return Me.m_sbBrush
            End Get
            Set(ByVal value As SolidBrush)
                Me.m_sbBrush = value
            End Set
        End Property
        ''' <summary>
        ''' 文字下方线段的长度
        ''' </summary>
        Public Property nBottomLineLength() As Integer
            Get
                Return Me.m_nBottomLineLength
            End Get
            Set(ByVal value As Integer)
                Me.m_nBottomLineLength = value
            End Set
        End Property
        ''' <summary>
        ''' 内容类型
        ''' </summary>
        Public Property eType() As Enum_StaticContent
            Get
                Return Me.m_eType
            End Get
            Set(ByVal value As Enum_StaticContent)
                Me.m_eType = value
            End Set
        End Property

        ''' <summary>
        ''' Dispose is an ordinary method and the class does not implement IDisposable, so a Using
        ''' block will not call it; callers must call Dispose themselves once drawing is finished.
        ''' </summary>
        Public Sub Dispose()
            ' These checks matter because either setter can store Nothing; without them, Dispose
            ' would throw NullReferenceException.
            If Not Me.m_ftFont Is Nothing Then
                Me.m_ftFont.Dispose()
            End If
            If Not Me.m_sbBrush Is Nothing Then
                Me.m_sbBrush.Dispose()
            End If
        End Sub
    End Class

    '表格的列头
    Public Class ColumnHead
        Private m_strText As String                         '内容
        ''' <summary>
        ''' Single, so widths can be fractional drawing units.
        ''' </summary>
        Private m_sWidth As Single                          '宽度
        Private m_eAlign As Enum_TextAlign                  '居中或是左对齐（包括粗体的位置）

        ''' <summary>
        ''' 内容
        ''' </summary>
        Public Property strText() As String
            Get
                Return Me.m_strText
            End Get
            Set(ByVal value As String)
                Me.m_strText = value
            End Set
        End Property
        ''' <summary>
        ''' 宽度
        ''' </summary>
        Public Property sWidth() As Single
            Get
                Return Me.m_sWidth
            End Get
            Set(ByVal value As Single)
                Me.m_sWidth = value
            End Set
        End Property
        ''' <summary>
        ''' 居中或是左对齐（包括粗体的位置）
        ''' </summary>
        Public Property eAlign() As Enum_TextAlign
            Get
                Return Me.m_eAlign
            End Get
            Set(ByVal value As Enum_TextAlign)
                Me.m_eAlign = value
            End Set
        End Property
    End Class

    '所有列头的设置
    Public Class ColumnHeads
        Private m_ftFont As New Font("宋体", 10.5)          '字体
        Private m_sbBrush As New SolidBrush(Color.Black)    '颜色
        Private m_clsListColumnHead As New List(Of ColumnHead)   '用于存储所有的列头信息
        ''' <summary>
        ''' It defaults to 0, which gives no extension past the border lines; for example, a value
        ''' of 5 lengthens each end of the top line by 5.
        ''' </summary>
        Private m_nDistance As Integer                      '上部线段左右两端在边线的基础上延伸的长度
        ''' <summary>
        ''' 用于存储所有的列头信息
        ''' </summary>
        Public Property clsListColumnHead() As List(Of ColumnHead)
            Get
                Return Me.m_clsListColumnHead
            End Get
            Set(ByVal value As List(Of ColumnHead))
                Me.m_clsListColumnHead = value
            End Set
        End Property
        ''' <summary>
        ''' 字体
        ''' </summary>
        Public Property ftFont() As Font
            Get
                Return Me.m_ftFont
            End Get
            Set(ByVal value As Font)
                ' As in FormatedContent, Dispose releases whichever font is held when it runs, so
                ' a font assigned here becomes this object's to release.
                Me.m_ftFont = value
            End Set
        End Property
        ''' <summary>
        ''' 颜色
        ''' </summary>
        Public Property sbBrush() As SolidBrush
            Get
                Return Me.m_sbBrush
            End Get
            Set(ByVal value As SolidBrush)
                Me.m_sbBrush = value
            End Set
        End Property
        ''' <summary>
        ''' 上部线段左右两端在边线的基础上延伸的长度
        ''' </summary>
        Public Property nDistance() As Integer
            Get
                Return Me.m_nDistance
            End Get
            Set(ByVal value As Integer)
                Me.m_nDistance = value
            End Set
        End Property
        '释放掉画笔、字体
        Public Sub Dispose()
            ' The check lets Dispose run without error after either setter has stored Nothing.
            If Not Me.m_ftFont Is Nothing Then
                Me.m_ftFont.Dispose()
            End If
            If Not Me.m_sbBrush Is Nothing Then
                Me.m_sbBrush.Dispose()
            End If
        End Sub
    End Class

    '各个内容的样式
    Public Class ColumnStyle
        Private m_sWidth As Single                          '单元格宽度
        Private m_sLargeWidth As Single                     '跨列宽度，默认等于单元格宽度
        Private m_ePrintMode As Enum_PrintMode              '打印方式
        Private m_eAlign As Enum_TextAlign                  '文字对齐方式
        ''' <summary>
        ''' The brush is created per instance, but ColumnStyle has no Dispose, so releasing it is up
        ''' to the code that uses the style.
        ''' </summary>
        Private m_sbBrush As New SolidBrush(Color.Black)    '画笔

        ''' <summary>
        ''' 单元格宽度
        ''' </summary>
        Public Property sWidth() As Single
            Get
                Return Me.m_sWidth
            End Get
            Set(ByVal value As Single)
                Me.m_sWidth = value
            End Set
        End Property
        ''' <summary>
        ''' 跨列宽度，默认等于单元格宽度
        ''' </summary>
        Public Property sLargeWidth() As Single
            Get
                Return Me.m_sLargeWidth
            End Get
            Set(ByVal value As Single)
                Me.m_sLargeWidth = value
            End Set
        End Property
        ''' <summary>
        ''' 打印方式
        ''' </summary>
        Public Property ePrintMode() As Enum_PrintMode
            Get
                Return Me.m_ePrintMode
            End Get
            Set(ByVal value As Enum_PrintMode)
                Me.m_ePrintMode = value
            End Set
        End Property
        ''' <summary>
        ''' 文字对齐方式
        ''' </summary>
        Public Property eAlign() As Enum_TextAlign
            Get
                Return Me.m_eAlign
            End Get
            Set(ByVal value As Enum_TextAlign)
                Me.m_eAlign = value
            End Set
        End Property
        ''' <summary>
        ''' 画笔（默认为黑色的）
        ''' </summary>
        Public Property sbBrush() As SolidBrush
            Get
                Return Me.m_sbBrush
            End Get
            Set(ByVal value As SolidBrush)
                Me.m_sbBrush = value
            End Set
        End Property
    End Class
    '打印起止位置
    Public Class PrintLocation
        ''' <summary>
        ''' These are public fields rather than properties, so callers read and write them directly
        ''' with no checks.
        ''' </summary>
        Public nStartPageNo As Integer                '打印起始页码
        Public nStartLineNo As Integer                '打印起始行码
        Public nEndPageNo As Integer                    '打印结束页码
        Public nEndLineNo As Integer                    '打印结束行码

        ''' <summary>
        ''' Sets all four positions to 0, the same values an Integer field already holds by default.
        ''' </summary>
        Public Sub New()
            Me.nStartPageNo = 0
            Me.nStartLineNo = 0
            Me.nEndPageNo = 0
            Me.nEndLineNo = 0
        End Sub
        ''' <summary>
        ''' Arguments are stored in the order given (start page, start line, end page, end line),
        ''' with no check that the start comes before the end.
        ''' </summary>
        Public Sub New(ByVal nStartPageNo As Integer, ByVal nStartLineNo As Integer, ByVal nEndPageNo As Integer, ByVal nEndLineNo As Integer)
            Me.nStartPageNo = nStartPageNo
            Me.nStartLineNo = nStartLineNo
            Me.nEndPageNo = nEndPageNo
            Me.nEndLineNo = nEndLineNo
        End Sub
    End Class

    '续打
    Public Class RecurPrintLocation
        Private m_clsLocation As PrintLocation                '打印的起止位置
        Private m_strContinueInfo As String                   '续打信息
        ''' <summary>
        ''' 打印起止位置
        ''' </summary>
        Public Property clsLocation() As PrintLocation
            Get
                Return Me.m_clsLocation
            End Get
            Set(ByVal value As PrintLocation)
                Me.m_clsLocation = value
            End Set
        End Property
        ''' <summary>
        ''' 续打信息
        ''' </summary>
        Public Property strContinueInfo() As String
            Get
                Return Me.m_strContinueInfo
            End Get
            Set(ByVal value As String)
                Me.m_strContinueInfo = value
            End Set
        End Property
        ''' <summary>
        ''' Fills clsLocation with an all-zero PrintLocation so it is never Nothing after this
        ''' constructor, while strContinueInfo stays Nothing.
        ''' </summary>
        Public Sub New()
            Me.m_clsLocation = New PrintLocation
        End Sub
        ''' <summary>
        ''' The PrintLocation reference is kept as is, not copied, so later changes to the caller's
        ''' object show here; Nothing is accepted for either argument.
        ''' </summary>
        Public Sub New(ByVal clsLocation As PrintLocation, ByVal strContinuePrintInfo As String)
            Me.m_clsLocation = clsLocation
            Me.m_strContinueInfo = strContinuePrintInfo
        End Sub
    End Class

    '打印出现异常时抛出的错误
    ''' <summary>
    ''' 打印错误：自定义异常
    ''' </summary>
    Public Class PrintException
        Inherits Exception

        ''' <summary>
        ''' 使用报错提示字符串来生成异常
        ''' </summary>
        Public Sub New(ByVal strPrompt As String)
            ' The prompt becomes the exception's Message.
            MyBase.New(strPrompt)
        End Sub

        ''' <summary>
        ''' 使用报错提示字符串以及内部异常生成异常
        ''' </summary>
        Public Sub New(ByVal strPrompt As String, ByVal innerException As Exception)
            ' Passing the caught exception keeps it available through InnerException, together
            ' with its own stack trace.
            MyBase.New(strPrompt, innerException)
        End Sub

    End Class
End Module
End Namespace

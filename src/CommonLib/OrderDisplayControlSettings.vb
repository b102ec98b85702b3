' Holds the drawing settings for an order display, with defaults set by field initializers and the
' constructor. Each setter checks its value and throws a plain Exception instead of storing a
' value outside its range. Nothing here calls back into a control, so a changed value only has an
' effect where other code reads it again.
Imports System.Drawing

Namespace CommonLib
Public Class OrderDisplayControlSettings

    ''' <summary>
    ''' Field initializers run before this body, so both lists already exist when AddRange fills
    ''' each of them with ten colors.
    ''' </summary>
    Public Sub New()
        ColorList.AddRange(New Color() {Color.FromArgb(86, 150, 86), _
                                        Color.FromArgb(215, 195, 140), _
                                        Color.FromArgb(140, 188, 185), _
                                        Color.FromArgb(233, 202, 217), _
                                        Color.FromArgb(180, 180, 180), _
                                        Color.FromArgb(180, 155, 140), _
                                        Color.FromArgb(180, 195, 230), _
                                        Color.FromArgb(215, 140, 140), _
                                        Color.FromArgb(205, 225, 170), _
                                        Color.FromArgb(250, 210, 130)})
        OrderTextColorList.AddRange(New Color() {Color.FromArgb(86, 150, 86), _
                                                 Color.FromArgb(155, 135, 80), _
                                                 Color.FromArgb(112, 165, 165), _
                                                 Color.FromArgb(177, 100, 137), _
                                                 Color.FromArgb(120, 120, 120), _
                                                 Color.FromArgb(140, 100, 100), _
                                                 Color.FromArgb(100, 130, 200), _
                                                 Color.FromArgb(190, 110, 110), _
                                                 Color.FromArgb(126, 155, 70), _
                                                 Color.FromArgb(240, 168, 36)})
    End Sub

    ''' <summary>
    ''' Zero is accepted and only negative values throw, so the count can be switched down to none.
    ''' </summary>
    Private m_maxTimeLineCount As Integer = 10
    Public Property MaxTimeLineCount() As Integer
        Get
            Return m_maxTimeLineCount
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then
                Throw New Exception("值不能小于零")
            End If
            m_maxTimeLineCount = value
        End Set
    End Property

    ''' <summary>
    ''' The allowed range of 2 to 10 stays below the maximum height's range of 11 to 30, so any
    ''' accepted pair keeps the minimum smaller than the maximum, for example 10 and 11.
    ''' </summary>
    Private m_timeLineMinHeight As Integer = 2
    Public Property TimeLineMinHeight() As Integer
        Get
            Return m_timeLineMinHeight
        End Get
        Set(ByVal value As Integer)
            If value < 2 OrElse value > 10 Then
                Throw New Exception("值不能小于2或大于10")
            End If
            m_timeLineMinHeight = value
        End Set
    End Property

    Private m_timeLineMaxHeight As Integer = 20
    Public Property TimeLineMaxHeight() As Integer
        Get
            Return m_timeLineMaxHeight
        End Get
        Set(ByVal value As Integer)
            If value < 11 OrElse value > 30 Then
                Throw New Exception("值不能小于11或大于30")
            End If
            m_timeLineMaxHeight = value
        End Set
    End Property

    ''' <summary>
    ''' The setter refuses Nothing and empty lists. The getter returns the stored list itself, so
    ''' items added or removed through it are seen by every reader and are never checked by the
    ''' setter.
    ''' </summary>
    Private m_colorList As New List(Of Color)
    Public Property ColorList() As List(Of Color)
        Get
            Return m_colorList
        End Get
        Set(ByVal value As List(Of Color))
            If value Is Nothing OrElse value.Count = 0 Then
                Throw New Exception("值不能为空或颜色个数不能为零")
            End If
            m_colorList = value
        End Set
    End Property

    ''' <summary>
    ''' The same checks as ColorList apply here. The two lists are replaced independently, so after
    ''' a set their counts may differ from each other.
    ''' </summary>
    Private m_orderTextColorList As New List(Of Color)
    Public Property OrderTextColorList() As List(Of Color)
        Get
            Return m_orderTextColorList
        End Get
        Set(ByVal value As List(Of Color))
            If value Is Nothing OrElse value.Count = 0 Then
                Throw New Exception("值不能为空或颜色个数不能为零")
            End If
            m_orderTextColorList = value
        End Set
    End Property

    ''' <summary>
    ''' As with MaxTimeLineCount, zero is allowed and only negative values throw.
    ''' </summary>
    Private m_leftRegionWidth As Integer = 80
    Public Property LeftRegionWidth() As Integer
        Get
            Return m_leftRegionWidth
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then
                Throw New Exception("值不能小于零")
            End If
            m_leftRegionWidth = value
        End Set
    End Property

    ''' <summary>
    ''' The check uses Color equality, so only a value equal to Color.Transparent is refused. A
    ''' color built with FromArgb and an alpha of zero is not equal to it and is stored.
    ''' </summary>
    Private m_textColor As Color = Color.Black
    Public Property TextColor() As Color
        Get
            Return m_textColor
        End Get
        Set(ByVal value As Color)
            If value = Color.Transparent Then
                Throw New Exception("文本颜色不能为透明")
            End If
            m_textColor = value
        End Set
    End Property

    ''' <summary>
    ''' Neither font setter checks its value, so Nothing is stored as given.
    ''' </summary>
    Private m_valueFont As Font = New Font("宋体", 9)
    Public Property ValueFont() As Font
        Get
            Return m_valueFont
        End Get
        Set(ByVal value As Font)
            m_valueFont = value
        End Set
    End Property

    Private m_textFont As Font = New Font("宋体", 10.5F)
    Public Property TextFont() As Font
        Get
            Return m_textFont
        End Get
        Set(ByVal value As Font)
            m_textFont = value
        End Set
    End Property

    ''' <summary>
    ''' The test uses less than or equal, so 0 throws while any positive value, such as 0.5, is
    ''' stored.
    ''' </summary>
    Private m_tempOrderDisplayWidth As Single = 10.0F
    Public Property TempOrderDisplayWidth() As Single
        Get
            Return m_tempOrderDisplayWidth
        End Get
        Set(ByVal value As Single)
            If value <= 0 Then
                Throw New Exception("值不能小于等于零")
            End If
            m_tempOrderDisplayWidth = value
        End Set
    End Property

End Class
End Namespace

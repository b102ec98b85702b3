' Stand-in for VicoLib, an outside UI library that can't be had: its skinned buttons, progress bar
' and date input, with only the members CommonLib uses.
Imports System.Globalization

Namespace VicoLib
    ''' <summary>A flat button that takes its hover, active and disabled colours from its properties.</summary>
    Public Class SkinButton
        Inherits Button

        Public Enum BtnType
            Normal
            Main
        End Enum

        Public Property ButtonType As BtnType = BtnType.Normal
        Public Property ActiveColor As Color = Color.Silver
        Public Property HoverColor As Color = Color.Gold
        Public Property DisabledColor As Color = Color.DimGray

        Public Sub New()
            FlatStyle = FlatStyle.Flat
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            FlatAppearance.BorderColor = HoverColor
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            FlatAppearance.BorderColor = ActiveColor
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            ForeColor = If(Enabled, SystemColors.ControlText, DisabledColor)
            MyBase.OnEnabledChanged(e)
        End Sub
    End Class

    ''' <summary>A SkinButton with an arrow part on its right that drops its ContextMenuStrip down under it.</summary>
    Public Class DropDownButton
        Inherits SkinButton

        Private Const ArrowWidth As Integer = 16

        Private m_bOnArrow As Boolean

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            ' The click the button raises as the left button comes up over the arrow opens the menu.
            m_bOnArrow = e.Button = MouseButtons.Left AndAlso e.X >= Width - ArrowWidth
            MyBase.OnMouseUp(e)
            m_bOnArrow = False
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            If m_bOnArrow AndAlso ContextMenuStrip IsNot Nothing Then
                ContextMenuStrip.Show(Me, New Point(0, Height))
            Else
                MyBase.OnClick(e)
            End If
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim x As Integer = Width - ArrowWidth \ 2 - 4
            Dim y As Integer = Height \ 2 - 2
            e.Graphics.FillPolygon(If(Enabled, Brushes.Black, Brushes.Gray), {New Point(x, y), New Point(x + 8, y), New Point(x + 4, y + 4)})
        End Sub
    End Class

    ''' <summary>A progress bar from ProgressMinimun to 100 drawn in ProgressBarForeColor.</summary>
    Public Class VicoProgressBar
        Inherits Control

        Private m_nValue As Integer
        Private m_nMinimum As Integer

        Public Property ProgressBarForeColor As Color = Color.SteelBlue

        Public Property ProgressMinimun As Integer
            Get
                Return m_nMinimum
            End Get
            Set(ByVal value As Integer)
                m_nMinimum = value
                If m_nValue < value Then m_nValue = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property Maximum As Integer
            Get
                Return 100
            End Get
        End Property

        ''' <summary>Throws ArgumentOutOfRangeException outside ProgressMinimun..100, as a ProgressBar does.</summary>
        Public Property Value As Integer
            Get
                Return m_nValue
            End Get
            Set(ByVal value As Integer)
                If value < m_nMinimum OrElse value > Maximum Then Throw New ArgumentOutOfRangeException(NameOf(value))
                m_nValue = value
                Invalidate()
            End Set
        End Property

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim nSpan As Integer = Math.Max(1, Maximum - m_nMinimum)
            Using br As New SolidBrush(ProgressBarForeColor)
                e.Graphics.FillRectangle(br, 0, 0, CInt(Width * (m_nValue - m_nMinimum) / nSpan), Height)
            End Using
        End Sub
    End Class

    ''' <summary>The masked text part of ExtentCalendar.</summary>
    Public Class ExtendedMaskedTextBox
        Inherits MaskedTextBox

        ''' <summary>Whether the right-click menu opens.</summary>
        Public Property RightMenuEnable As Boolean = True

        Protected Overrides Sub WndProc(ByRef m As Message)
            ' &H7B is WM_CONTEXTMENU.
            If m.Msg = &H7B AndAlso Not RightMenuEnable Then Return
            MyBase.WndProc(m)
        End Sub
    End Class

    ''' <summary>
    ''' A date input: a masked text box that takes typed dates and a DateTimePicker that picks
    ''' them. Date.MinValue in Value stands for an empty input.
    ''' </summary>
    Public Class ExtentCalendar
        Inherits UserControl

        Public Enum FormatOption
            DateOnly
            DateAndTime
        End Enum

        Public Event ValueChanged As EventHandler

        Private WithEvents m_txtDate As New ExtendedMaskedTextBox With {.Dock = DockStyle.Fill, .PromptChar = " "c}
        Private WithEvents m_dtpDate As New DateTimePicker With {.Dock = DockStyle.Right, .Width = 18}
        Private m_dtValue As Date = Date.MinValue
        Private m_eFormat As FormatOption
        Private m_bUpdating As Boolean

        Public Sub New()
            Controls.Add(m_txtDate)
            Controls.Add(m_dtpDate)
            Height = m_txtDate.Height
            Format = FormatOption.DateOnly
        End Sub

        Public Property MinDate As Date = Date.MinValue
        Public Property MaxDate As Date = Date.MaxValue

        Public ReadOnly Property DateTimePicker As DateTimePicker
            Get
                Return m_dtpDate
            End Get
        End Property

        Public ReadOnly Property MskTxtDate As ExtendedMaskedTextBox
            Get
                Return m_txtDate
            End Get
        End Property

        Public Property Format As FormatOption
            Get
                Return m_eFormat
            End Get
            Set(ByVal value As FormatOption)
                m_eFormat = value
                m_txtDate.Mask = If(value = FormatOption.DateAndTime, "0000-00-00 00:00", "0000-00-00")
                ShowValue()
            End Set
        End Property

        Public Property Value As Date
            Get
                Return m_dtValue
            End Get
            Set(ByVal value As Date)
                If value <> Date.MinValue AndAlso m_eFormat = FormatOption.DateOnly Then value = value.Date
                Dim bChanged As Boolean = (value <> m_dtValue)
                m_dtValue = value
                ShowValue()
                If bChanged Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property TextForeColor As Color
            Get
                Return m_txtDate.ForeColor
            End Get
            Set(ByVal value As Color)
                m_txtDate.ForeColor = value
            End Set
        End Property

        Public Property TextBackColor As Color
            Get
                Return m_txtDate.BackColor
            End Get
            Set(ByVal value As Color)
                m_txtDate.BackColor = value
            End Set
        End Property

        Public Sub SelectAll()
            m_txtDate.SelectAll()
        End Sub

        ''' <summary>Takes the typed text into Value: a complete date within MinDate..MaxDate, else empty.</summary>
        Public Sub GetValue()
            Dim dt As Date
            If m_txtDate.MaskCompleted AndAlso Date.TryParseExact(m_txtDate.Text, DateFormatText(), CultureInfo.InvariantCulture, DateTimeStyles.None, dt) AndAlso dt >= MinDate AndAlso dt <= MaxDate Then
                Value = dt
            Else
                Value = Date.MinValue
            End If
        End Sub

        Private Function DateFormatText() As String
            Return If(m_eFormat = FormatOption.DateAndTime, "yyyy-MM-dd HH:mm", "yyyy-MM-dd")
        End Function

        Private Sub ShowValue()
            m_bUpdating = True
            m_txtDate.Text = If(m_dtValue = Date.MinValue, String.Empty, m_dtValue.ToString(DateFormatText(), CultureInfo.InvariantCulture))
            If m_dtValue >= m_dtpDate.MinDate AndAlso m_dtValue <= m_dtpDate.MaxDate Then m_dtpDate.Value = m_dtValue
            m_bUpdating = False
        End Sub

        Private Sub m_txtDate_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_txtDate.TextChanged
            If Not m_bUpdating AndAlso m_txtDate.MaskCompleted Then GetValue()
        End Sub

        Private Sub m_dtpDate_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_dtpDate.ValueChanged
            If Not m_bUpdating Then Value = m_dtpDate.Value
        End Sub
    End Class
End Namespace

' Defines a cell type that edits through DataGridViewExtendedTextBoxEditingControl, and a column
' that holds that control's input settings (keystrokes, sign, decimal point, numeric range, byte
' length, language, alignment, editability, right-click menu). The column's CellTemplate setter
' accepts only this cell type or Nothing. Clone copies every setting and subscribes this column to
' the clone's ShortcutKeyPressed event. Shortcut events raised on a copy reach handlers on the
' original only if they carry a cell.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports VicoLib

Namespace CommonLib
Public Class DataGridViewExtendedTextBoxCell
    Inherits DataGridViewCustomEditCell
    ''' <summary>
    ''' Shared, so every cell returns the same Type; the grid creates the control it shows while
    ''' editing the cell from this type.
    ''' </summary>
    Private Shared defaultEditType As Type = GetType(DataGridViewExtendedTextBoxEditingControl)
    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return defaultEditType
        End Get
    End Property

    ''' <summary>
    ''' TryCast yields Nothing when the cell sits in a column of another type, so callers must check
    ''' the result before use.
    ''' </summary>
    Friend ReadOnly Property OwningExtendedTextBoxColumn() As DataGridViewExtendedTextBoxColumn
        Get
            Return TryCast(Me.OwningColumn, DataGridViewExtendedTextBoxColumn)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

End Class

Public Class DataGridViewExtendedTextBoxColumn
    Inherits DataGridViewColumn
    Implements IDoubleValueScale

    Private _meKeystrokeOption As ExtendedTextbox.KeystrokeOption
    Private _mbDecimalPoint As Boolean
    Private _mbMinusSign As Boolean
    Private _mbThousandsSeparator As Boolean
    Private m_nMaxByteLength As Integer
    Private m_dMinimumNum As Double
    Private m_dMaximumNum As Double
    Private m_textAlign As HorizontalAlignment
    Private _meTextLanguage As ExtendedTextbox.TextLanguageOption
    ''' <summary>
    ''' Text cells start editable with the right-click menu off; the editing control starts with the
    ''' same defaults.
    ''' </summary>
    Private m_editable As Boolean = True
    Private m_bAllowRightMenu As Boolean = False

    Public Event ShortcutKeyPressed As ShortcutKeyPressedHandler

    Public Property Editable() As Boolean
        Get
            Return m_editable
        End Get
        Set(ByVal value As Boolean)
            m_editable = value
        End Set
    End Property

    Public Property TextAlign() As HorizontalAlignment
        Get
            Return m_textAlign
        End Get
        Set(ByVal Value As HorizontalAlignment)
            m_textAlign = Value
        End Set
    End Property

    <Description("Extension Property: Sets whether or not one decimal point is accepted when the _Keystrokes property is set to NumbersOnly")> Public Property DecimalPoint() As Boolean
        Get
            Return _mbDecimalPoint
        End Get
        Set(ByVal value As Boolean)
            _mbDecimalPoint = value
        End Set
    End Property

    <Description("Extension Property: Sets which subset of keystrokes is accepted by the textbox" & vbCrLf & vbCrLf & "All - all keystrokes like standard textbox" & vbCrLf & "LettersOnly - a-z, A-Z, space" & vbCrLf & "NumbersOnly - 0-9 plus minus sign, decimal point, thousands separator when allowed" & vbCrLf & "NoSpecialChar - a-z, A-Z, 0-9, space" & vbCrLf & "PhoneChar - 0-9, (), -, space")> Public Property KeyStrokes() As ExtendedTextbox.KeystrokeOption Implements IDoubleValueScale.KeyStrokes
        Get
            Return _meKeystrokeOption
        End Get
        Set(ByVal value As ExtendedTextbox.KeystrokeOption)
            _meKeystrokeOption = value
        End Set
    End Property

    <Description("Extension Property: Sets whether or not one minus sign is accepted in the first character position when the _Keystrokes property is set to NumbersOnly")> Public Property MinusSign() As Boolean
        Get
            Return _mbMinusSign
        End Get
        Set(ByVal value As Boolean)
            _mbMinusSign = value
        End Set
    End Property

    <Description("Extension Property: Sets Byte's Length the Control can Aceept")> Public Property MaxByteLength() As Integer
        Get
            Return m_nMaxByteLength
        End Get
        Set(ByVal value As Integer)
            m_nMaxByteLength = value
        End Set
    End Property

    <Description("Extension Property: Sets Maximun Number the Control can Aceept")> Public Property MaximumNum() As Double Implements IDoubleValueScale.MaximumNum
        Get
            Return m_dMaximumNum
        End Get
        Set(ByVal value As Double)
            Me.m_dMaximumNum = value
        End Set
    End Property

    <Description("Extension Property: Sets Minimum Number the Control can Aceept")> Public Property MinimumNum() As Double Implements IDoubleValueScale.MinimumNum
        Get
            Return m_dMinimumNum
        End Get
        Set(ByVal value As Double)
            Me.m_dMinimumNum = value
        End Set

    End Property

    <Description("Extension Property: Sets which language is accepted by the text.")> Public Property TextLanguage() As ExtendedTextbox.TextLanguageOption
        Get
            Return _meTextLanguage
        End Get
        Set(ByVal value As ExtendedTextbox.TextLanguageOption)
            _meTextLanguage = value
        End Set
    End Property

    <Description("Extension Property: Sets whether right button is allowed.")> Public Property AllowRightMenu() As Boolean
        Get
            Return m_bAllowRightMenu
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowRightMenu = Value
        End Set
    End Property

    ''' <summary>
    ''' Base Clone copies only DataGridViewColumn state. A property left out here falls back to the
    ''' constructor default in the copy. Example: with TextAlign set to Right, the copy keeps Right
    ''' only because of the next line.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim result As DataGridViewExtendedTextBoxColumn = CType(MyBase.Clone(), DataGridViewExtendedTextBoxColumn)
        result.TextAlign = TextAlign
        result.DecimalPoint = DecimalPoint
        result.KeyStrokes = KeyStrokes
        result.MinusSign = MinusSign
        result.MaximumNum = MaximumNum
        result.MinimumNum = MinimumNum
        result.Editable = Editable
        result.MaxByteLength = MaxByteLength
        result.TextLanguage = TextLanguage
        result.AllowRightMenu = AllowRightMenu
        ' The copy's shortcut events are handed to this column's Raise method, so subscribers of
        ' the original also receive them.
        AddHandler result.ShortcutKeyPressed, AddressOf Me.RaiseShortcutKeyPressed
        Return result
    End Function

    ''' <summary>
    ''' Hidden from the property grid and designer serialization. Assigning any other cell type
    ''' throws InvalidCastException, while Nothing is let through.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            If Not value Is Nothing AndAlso Not TypeOf value Is DataGridViewExtendedTextBoxCell Then
                Throw New InvalidCastException("Value provided for CellTemplate must be of type DataGridViewExtendedTextBoxCell or derive from it.")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' The base constructor already installs one template; the next line replaces it with a fresh
    ''' instance through the type-checked setter.
    ''' </summary>
    Public Sub New()
        MyBase.New(New DataGridViewExtendedTextBoxCell())
        Me.CellTemplate = New DataGridViewExtendedTextBoxCell()
        _mbDecimalPoint = True
        _mbMinusSign = True
        _mbThousandsSeparator = False
        m_nMaxByteLength = 32767
        m_dMinimumNum = -100000000.0
        m_dMaximumNum = 100000000.0
        _meKeystrokeOption = ExtendedTextbox.KeystrokeOption.All
        m_textAlign = HorizontalAlignment.Left
        _meTextLanguage = ExtendedTextbox.TextLanguageOption.All
    End Sub

    ''' <summary>
    ''' Events that carry no cell are dropped before subscribers see them.
    ''' </summary>
    Friend Sub RaiseShortcutKeyPressed(ByVal sender As Object, ByVal e As ShortcutKeyPressedEventArgs)
        If e.ExtendedtextboxCell Is Nothing Then
            Return
        End If
        RaiseEvent ShortcutKeyPressed(sender, e)
    End Sub

End Class
End Namespace

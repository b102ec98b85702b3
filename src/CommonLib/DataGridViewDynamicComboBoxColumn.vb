' A text-box-based grid column whose template cell is DataGridViewDynamicComboBoxCell, and which
' holds input rules (keystroke set, sign, decimal point, numeric range, byte length, language) and
' list settings (DataSource, DisplayMember, ValueMember, DefaultValue, Editable). Clone copies
' every one of these properties and subscribes this column to the clone's events. An event raised
' on a clone therefore reaches handlers attached to the original. The Raise methods filter events
' before passing them on: no selection, no editing cell, or a read-only cell stops them.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports VicoLib

Namespace CommonLib
Public Class DataGridViewDynamicComboBoxColumn
    Inherits DataGridViewTextBoxColumn
    Implements IDoubleValueScale

    Private _meKeystrokeOption As ExtendedTextbox.KeystrokeOption
    Private _mbDecimalPoint As Boolean
    Private _mbMinusSign As Boolean
    Private _mbThousandsSeparator As Boolean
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

    ''' <summary>
    ''' Defaults to 32767 in the constructor.
    ''' </summary>
    Private m_nMaxByteLength As Integer
    <Description("Extension Property: Sets Byte's Length the Control can Aceept")> Public Property MaxByteLength() As Integer
        Get
            Return m_nMaxByteLength
        End Get
        Set(ByVal value As Integer)
            m_nMaxByteLength = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor starts the range at -100000000 to 100000000; the setters do not check that
    ''' MinimumNum stays below MaximumNum.
    ''' </summary>
    Private m_dMinimumNum As Double
    Private m_dMaximumNum As Double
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

    Private _meTextLanguage As ExtendedComboBox.TextLanguageOption
    Public Property TextLanguage() As ExtendedComboBox.TextLanguageOption
        Get
            Return _meTextLanguage
        End Get
        Set(ByVal value As ExtendedComboBox.TextLanguageOption)
            _meTextLanguage = value
        End Set
    End Property

    ''' <summary>
    ''' MyBase.Clone copies only base column state, so each custom property must be copied here.
    ''' Example: with MaximumNum set to 500, the clone gets 500; dropping that copy would leave it
    ''' at the constructor's 100000000.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim result As DataGridViewDynamicComboBoxColumn = DirectCast(MyBase.Clone(), DataGridViewDynamicComboBoxColumn)
        result.DecimalPoint = DecimalPoint
        result.KeyStrokes = KeyStrokes
        result.MinusSign = MinusSign
        result.MaximumNum = MaximumNum
        result.MinimumNum = MinimumNum
        result.Editable = Editable
        result.MaxByteLength = MaxByteLength
        ' Only the IList reference is assigned, so the original and the clone share one list
        ' object.
        result.DataSource = DataSource
        result.DisplayMember = DisplayMember
        result.ValueMember = ValueMember
        result.DefaultValue = DefaultValue
        result.TextLanguage = TextLanguage
        ' Each clone event is routed to this column's Raise method, which raises this column's own
        ' event of the same name. Cloning a clone extends the chain back to the first column.
        AddHandler result.VicoDataGridViewComboBoxSelectedIndexChanged, AddressOf Me.RaiseVicoDataGridViewComboBoxSelectedIndexChanged
        AddHandler result.BeforeEditingControlShowing, AddressOf Me.RaiseBeforeEditingControlShowing
        AddHandler result.ValueChanged, AddressOf Me.RaiseValueChanged
        AddHandler result.ShortcutKeyPressed, AddressOf Me.RaiseShortcutKeyPressed
        Return result
    End Function

    Public Sub New()
        MyBase.New
        ' New rows build their cells from this template, so every cell in the column is a
        ' DataGridViewDynamicComboBoxCell unless the template is replaced.
        Me.CellTemplate = New DataGridViewDynamicComboBoxCell
        _mbDecimalPoint = True
        _mbMinusSign = True
        _mbThousandsSeparator = False
        m_nMaxByteLength = 32767

        m_dMinimumNum = -100000000.0
        m_dMaximumNum = 100000000.0

        _meKeystrokeOption = ExtendedTextbox.KeystrokeOption.All
        _meTextLanguage = ExtendedComboBox.TextLanguageOption.All
    End Sub

    ''' <summary>
    ''' The list settings start as Nothing, and Editable starts False here, unlike the extended text
    ''' box column, where it starts True.
    ''' </summary>
    Private m_defaultValue As String = Nothing
    Private m_listDataSource As System.Collections.IList = Nothing
    Private m_displayMember As String = Nothing
    Private m_valueMember As String = Nothing
    Private m_editable As Boolean = False
    Public Property Editable() As Boolean
        Get
            Return m_editable
        End Get
        Set(ByVal value As Boolean)
            m_editable = value
        End Set
    End Property

    Public Property DataSource() As System.Collections.IList
        Get
            Return m_listDataSource
        End Get
        Set(ByVal Value As System.Collections.IList)
            m_listDataSource = Value
        End Set
    End Property

    Public Property DisplayMember() As String
        Get
            Return m_displayMember
        End Get
        Set(ByVal Value As String)
            m_displayMember = Value
        End Set
    End Property

    Public Property ValueMember() As String
        Get
            Return m_valueMember
        End Get
        Set(ByVal Value As String)
            m_valueMember = Value
        End Set
    End Property

    Public Property DefaultValue() As String
        Get
            Return m_defaultValue
        End Get
        Set(ByVal value As String)
            m_defaultValue = value
        End Set
    End Property

    Public Event BeforeEditingControlShowing As BeforeEditingControlShowingHandler
    Public Event VicoDataGridViewComboBoxSelectedIndexChanged As VicoDataGridViewComboBoxSelectedIndexChangedHandler

    ''' <summary>
    ''' Friend, so only code in this assembly can subscribe.
    ''' </summary>
    Friend Event ValueChanged As ValueChangedHandler
    Public Event ShortcutKeyPressed As ShortcutKeyPressedHandler

    ''' <summary>
    ''' A SelectedIndex of -1 (nothing selected) is dropped, so subscribers only ever see an actual
    ''' selection.
    ''' </summary>
    Friend Sub RaiseVicoDataGridViewComboBoxSelectedIndexChanged( _
        ByVal sender As Object, _
        ByVal e As VicoDataGridViewComboBoxSelectedIndexChangedEventArgs)
        If e.SelectedIndex = -1 Then
            Return
        End If
        RaiseEvent VicoDataGridViewComboBoxSelectedIndexChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Events without an editing cell are swallowed here and never reach subscribers.
    ''' </summary>
    Friend Sub RaiseBeforeEditingControlShowing( _
        ByVal sender As Object, _
        ByVal e As BeforeEditingControlShowingEventArgs)
        If e.EditingCell Is Nothing Then
            Return
        End If
        RaiseEvent BeforeEditingControlShowing(sender, e)
    End Sub

    Friend Sub RaiseValueChanged(ByVal sender As Object, ByVal e As ValueChangedEventArgs)
        RaiseEvent ValueChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Checked in order: a missing cell returns before ReadOnly is read, and read-only cells never
    ''' trigger shortcut handlers.
    ''' </summary>
    Friend Sub RaiseShortcutKeyPressed(ByVal sender As Object, ByVal e As ShortcutKeyPressedEventArgs)
        If e.EditingCell Is Nothing Then
            Return
        End If

        If e.EditingCell.ReadOnly = True Then
            Return
        End If

        RaiseEvent ShortcutKeyPressed(sender, e)
    End Sub
End Class
End Namespace

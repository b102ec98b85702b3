' Defines a grid column whose cells are edited through a dictionary-backed text box. The column
' holds the settings that its cells and editing control read: keystroke filtering, numeric limits,
' byte length, and the dictionary type, source and focus behaviour. ClinicIndex and FromDrugStock
' switch each other off through their setters, and a non-null CustomDict clears both. The Friend
' Raise methods let other classes in the assembly raise the column's public events, and
' RaiseBeforeDropDown wraps a drop-down request so handlers can cancel it. Clone copies every
' setting in an order that suits those setters, and it routes the copy's public events back
' through this instance.
Imports System.Security.Permissions
Imports VicoLib

Namespace CommonLib
Public Class DataGridViewShortCutColumn
    Inherits DataGridViewColumn

    Private _meKeystrokeOption As ExtendedTextbox.KeystrokeOption = Nothing
    Private _mbDecimalPoint As Boolean = True
    Private _mbMinusSign As Boolean = True
    Private _mbThousandsSeparator As Boolean = False

    ''' <summary>
    ''' Numeric bounds for accepted input default to minus and plus one hundred million.
    ''' </summary>
    Private m_dMinimumNum As Double = -100000000
    Private m_dMaximumNum As Double = 100000000
    Private m_textAlign As HorizontalAlignment = HorizontalAlignment.Left

    Private m_bEditable As Boolean = False

    ''' <summary>
    ''' Defaults to Short.MaxValue, which is 32767.
    ''' </summary>
    Private m_nMaxByteLength As Integer = Short.MaxValue

    Private m_bClinciIndex As Boolean
    Private m_sDictionaryText As String
    Private m_eDictionaryStyle As EMRS.DataModel.IHDEnumOuterCodingIndex
    Private m_bHotkeyOnly As Boolean
    Private m_bFromDrugStock As Boolean
    ''' <summary>
    ''' The drug stock name stays empty unless FromDrugStock was True at the moment DrugStock was
    ''' assigned.
    ''' </summary>
    Private m_strCurDrugStock As String
    Private m_lstCustomDict As Generic.List(Of EMRS.DataModel.IHDDict)
    Private m_bUseGotFocusHaveText As Boolean = True
    Private m_bUseGotFocusNotHaveText As Boolean = True
    ''' <summary>
    ''' Nothing here means no custom list location has been set.
    ''' </summary>
    Private m_ptCustomLocation As System.Nullable(Of Point)
    Private m_strAppPath As String
    Private m_bAllowDragDictionary As Boolean = False
    Private m_bShowExtraInfo As Boolean = False

#Region "Event Handler"
    ''' <summary>
    ''' Each public event is raised only through its Friend Raise method below, so other classes in
    ''' the assembly can trigger it without access to RaiseEvent.
    ''' </summary>
    Public Event DictItemSelected As DictItemSelectedHandler
    Public Event LoadDictFailed As LoadDictFailedHandler
    Public Event DictionaryReadOnlyChanged As DictionaryReadOnlyChangedHandler
    Public Event DictionaryTextChanged As DictionaryTextChangedHandler
    Friend Event BeforeDropDown As BeforeDropDownHandler
    Public Event BeforeDictionaryDropDown As BeforeDictionaryShowingHandler


    Friend Sub RaiseDictItemSelected(ByVal sender As Object, ByVal dictInfo As EMRS.DataModel.IHDItemInfo)
        RaiseEvent DictItemSelected(sender, dictInfo)
    End Sub

    Friend Sub RaiseLoadDictFailed(ByVal sender As Object)
        RaiseEvent LoadDictFailed(sender)
    End Sub

    Friend Sub RaiseDictionaryReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DictionaryReadOnlyChanged(sender, e)
    End Sub

    Friend Sub RaiseDictionaryTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DictionaryTextChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Only a DataGridViewShortCutTextBoxEditingControl sender is handled. It is packed with its
    ''' row index and the incoming cancel flag into BeforeDictionaryShowingEventArgs, and handlers
    ''' may change Cancel. The result is written back through the ByRef flag. For any other sender
    ''' no event is raised and bCancel keeps the value the caller passed.
    ''' </summary>
    Friend Sub RaiseBeforeDropDown(ByVal sender As Object, ByRef bCancel As Boolean)
        If TypeOf sender Is DataGridViewShortCutTextBoxEditingControl Then
            Dim ev As New BeforeDictionaryShowingEventArgs( _
                       DirectCast(sender, DataGridViewShortCutTextBoxEditingControl), _
                       DirectCast(sender, DataGridViewShortCutTextBoxEditingControl).EditingControlRowIndex, _
                       bCancel)

            RaiseBeforeDictionaryDropDown(sender, ev)
            bCancel = ev.Cancel
        End If
    End Sub

    Friend Sub RaiseBeforeDictionaryDropDown(ByVal sender As Object, ByVal e As BeforeDictionaryShowingEventArgs)
        RaiseEvent BeforeDictionaryDropDown(sender, e)
    End Sub
#End Region

    Public Property TextAlign() As HorizontalAlignment
        Get
            Return m_textAlign
        End Get

        Set(ByVal value As HorizontalAlignment)
            m_textAlign = value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Sets whether or not one decimal point is accepted when the _Keystrokes property is set to NumbersOnly")> _
  Public Property DecimalPoint() As Boolean
        Get
            Return _mbDecimalPoint
        End Get
        Set(ByVal Value As Boolean)
            _mbDecimalPoint = Value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Sets which subset of keystrokes is accepted by the textbox" & vbCrLf & vbCrLf & _
                "All - all keystrokes like standard textbox" & vbCrLf & _
                "LettersOnly - a-z, A-Z, space" & vbCrLf & _
                "NumbersOnly - 0-9 plus minus sign, decimal point, thousands separator when allowed" & vbCrLf & _
                "NoSpecialChar - a-z, A-Z, 0-9, space" & vbCrLf & _
                "PhoneChar - 0-9, (), -, space")> _
    Public Property KeyStrokes() As ExtendedTextbox.KeystrokeOption
        Get
            Return _meKeystrokeOption
        End Get
        Set(ByVal Value As ExtendedTextbox.KeystrokeOption)
            _meKeystrokeOption = Value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Sets whether or not one minus sign is accepted in the first character position when the _Keystrokes property is set to NumbersOnly")> _
Public Property MinusSign() As Boolean
        Get
            Return _mbMinusSign
        End Get
        Set(ByVal Value As Boolean)
            _mbMinusSign = Value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Sets Maximun Number the Control can Aceept")> _
Public Property MaximumNum() As Double
        Get
            Return m_dMaximumNum
        End Get
        Set(ByVal Value As Double)
            m_dMaximumNum = Value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Sets Minimum Number the Control can Aceept")> _
Public Property MinimumNum() As Double
        Get
            Return m_dMinimumNum
        End Get
        Set(ByVal Value As Double)
            m_dMinimumNum = Value
        End Set
    End Property

    Public Property Editable() As Boolean
        Get
            Return Me.m_bEditable
        End Get
        Set(ByVal value As Boolean)
            Me.m_bEditable = value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Set the type Of the Dictionary.")> _
    Public Property DictionaryType() As EMRS.DataModel.IHDEnumOuterCodingIndex
        Get
            Return m_eDictionaryStyle
        End Get
        Set(ByVal value As EMRS.DataModel.IHDEnumOuterCodingIndex)
            m_eDictionaryStyle = value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Sets Byte's Length the combodictionary can Aceept.")> _
    Public Property MaxByteLength() As Integer
        Get
            Return m_nMaxByteLength
        End Get
        Set(ByVal Value As Integer)
            m_nMaxByteLength = Value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: The text associated with the cpmbodictionary.")> _
    Public Property DictionaryText() As String
        Get
            Return Me.m_sDictionaryText
        End Get
        Set(ByVal value As String)
            m_sDictionaryText = value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: It's temporary.")>
    Public Property ClinicIndex() As Boolean
        Get
            Return m_bClinciIndex
        End Get
        Set(ByVal Value As Boolean)
            m_bClinciIndex = Value
            ' Turning clinic indexing on switches off the drug-stock source and drops any custom
            ' list; turning it off changes nothing else.
            If (Value) Then
                ' Assigning False here cannot loop back, because FromDrugStock only touches
                ' ClinicIndex when it is given True.
                Me.FromDrugStock = False
                Me.m_lstCustomDict = Nothing
            End If
        End Set
    End Property

    Public Property DictionaryHotkeyOnly() As Boolean
        Get
            Return m_bHotkeyOnly
        End Get

        Set(ByVal value As Boolean)
            m_bHotkeyOnly = value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: It's temporary.")>
    Public Property FromDrugStock() As Boolean
        Get
            Return Me.m_bFromDrugStock
        End Get
        Set(ByVal value As Boolean)
            Me.m_bFromDrugStock = value

            ' Only True clears the other flag, so the two setters never keep calling each other.
            ' Any stored DrugStock name is left as it was.
            If (value = True) Then
                Me.ClinicIndex = False
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property DrugStock() As String
        Get
            Return Me.m_strCurDrugStock
        End Get
        Set(ByVal value As String)
            ' The name is kept only while FromDrugStock is True; otherwise it is replaced by an
            ' empty string. Turning FromDrugStock on later does not bring back a value discarded
            ' this way.
            If (Me.m_bFromDrugStock) Then
                Me.m_strCurDrugStock = value
            Else
                Me.m_strCurDrugStock = String.Empty
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property CustomDict() As Generic.List(Of EMRS.DataModel.IHDDict)
        Get
            Return Me.m_lstCustomDict
        End Get
        Set(ByVal value As Generic.List(Of EMRS.DataModel.IHDDict))
            Me.m_lstCustomDict = value
            ' A non-null list becomes the source by clearing both other flags, while assigning
            ' Nothing leaves them unchanged. The list is stored by reference, so later changes
            ' made by the caller to the same list are seen here.
            If (value IsNot Nothing) Then
                Me.FromDrugStock = False
                Me.ClinicIndex = False
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Set whether show the extrainfo of the dictionary list.")>
    Public Property ShowExtraInfo() As Boolean
        Get
            Return Me.m_bShowExtraInfo
        End Get

        Set(ByVal value As Boolean)
            m_bShowExtraInfo = value
        End Set
    End Property


    <System.ComponentModel.Description("Extension Property: Set whether show the dictionary list when control got focus what have content.")>
    Public Property UseGotFocusHaveText() As Boolean
        Get
            Return Me.m_bUseGotFocusHaveText
        End Get
        Set(ByVal value As Boolean)
            Me.m_bUseGotFocusHaveText = value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Set whether show the dictionary list when control got focus what not have content.")>
    Public Property UseGotFocusNotHaveText() As Boolean
        Get
            Return Me.m_bUseGotFocusNotHaveText
        End Get
        Set(ByVal value As Boolean)
            Me.m_bUseGotFocusNotHaveText = value
        End Set
    End Property

    <System.ComponentModel.Description("Extension Property: Set the dictionary list location.")>
    Public Property ptCustomLocation() As System.Nullable(Of Point)
        Get
            Return Me.m_ptCustomLocation
        End Get
        Set(ByVal value As System.Nullable(Of Point))
            Me.m_ptCustomLocation = value
        End Set
    End Property


    Public Property AppPath() As String
        Get
            Return Me.m_strAppPath
        End Get
        Set(ByVal value As String)
            Me.m_strAppPath = value
        End Set
    End Property

    Public Property AllowDragDictionary() As Boolean
        Get
            Return m_bAllowDragDictionary
        End Get
        Set(ByVal value As Boolean)
            m_bAllowDragDictionary = value
        End Set
    End Property


    Public Overrides Function Clone() As Object
        ' MyBase.Clone creates the copy with the base column settings. The settings of this class
        ' are then copied through the public properties, so their setters run on the copy.
        Dim dataColumn As DataGridViewShortCutColumn = DirectCast(MyBase.Clone(), DataGridViewShortCutColumn)
        dataColumn.TextAlign = Me.TextAlign
        dataColumn.DecimalPoint = Me.DecimalPoint
        dataColumn.KeyStrokes = Me.KeyStrokes
        dataColumn.MinusSign = Me.MinusSign
        dataColumn.MaximumNum = Me.MaximumNum
        dataColumn.MinimumNum = Me.MinimumNum
        dataColumn.Editable = Me.Editable
        dataColumn.DictionaryType = Me.DictionaryType
        dataColumn.MaxByteLength = Me.MaxByteLength
        dataColumn.DictionaryText = Me.DictionaryText
        dataColumn.ClinicIndex = Me.ClinicIndex
        dataColumn.DictionaryHotkeyOnly = Me.DictionaryHotkeyOnly
        dataColumn.CustomDict = Me.CustomDict
        ' Order matters here. FromDrugStock must be set before DrugStock, because the DrugStock
        ' setter discards the name while FromDrugStock is False. CustomDict is assigned after
        ' ClinicIndex, so a True ClinicIndex, which nulls the list, cannot wipe out the copied
        ' list.
        dataColumn.FromDrugStock = Me.FromDrugStock
        dataColumn.DrugStock = Me.DrugStock
        dataColumn.UseGotFocusHaveText = Me.UseGotFocusHaveText
        dataColumn.UseGotFocusNotHaveText = Me.UseGotFocusNotHaveText
        dataColumn.ptCustomLocation = Me.ptCustomLocation
        dataColumn.AppPath = Me.AppPath
        dataColumn.AllowDragDictionary = Me.AllowDragDictionary
        dataColumn.ShowExtraInfo = Me.ShowExtraInfo
        ' The copy's events are bound to this instance's Raise methods. Anything raised on the
        ' copy is therefore raised again on the original column, and the original's subscribers
        ' receive it.
        AddHandler dataColumn.DictItemSelected, AddressOf RaiseDictItemSelected
        AddHandler dataColumn.LoadDictFailed, AddressOf RaiseLoadDictFailed
        AddHandler dataColumn.DictionaryReadOnlyChanged, AddressOf RaiseDictionaryReadOnlyChanged
        AddHandler dataColumn.DictionaryTextChanged, AddressOf RaiseDictionaryTextChanged
        AddHandler dataColumn.BeforeDictionaryDropDown, AddressOf RaiseBeforeDictionaryDropDown
        Return dataColumn
    End Function

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), System.ComponentModel.Browsable(False)> _
     Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Nothing is accepted and passed on. Any other cell type throws InvalidCastException,
            ' so a non-null template is always a DataGridViewShortCutCell.
            If value IsNot Nothing AndAlso Not (TypeOf value Is DataGridViewShortCutCell) Then
                Throw New System.InvalidCastException("Value provided for CellTemplate must be of type DataGridViewShortCutCell or derive from it.")
            End If
            MyBase.CellTemplate = value

        End Set
    End Property

    Public Sub New()
        ' A new DataGridViewShortCutCell becomes the initial cell template, which the grid copies
        ' for each new cell in this column.
        MyBase.New(New DataGridViewShortCutCell())
    End Sub

End Class
End Namespace

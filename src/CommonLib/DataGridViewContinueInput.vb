' Provides a DataGridView column whose cells are edited through a dictionary combo editing
' control, plus the event-args class and delegate that let handlers cancel that control's
' dictionary drop-down. The cell tells the grid which editing control type to host. The column
' stores the settings for that control and re-raises the control's events as its own public events
' through Friend Raise methods. RaiseBeforeDropDown wraps the editing control and its row in
' BeforeContinueInputDictionaryShowingEventArgs, so a handler's Cancel value flows back to the
' caller through a ByRef flag. The ClinicIndex, FromDrugStock and CustomDict setters switch each
' other off, so the order in which they are assigned matters.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports VicoLib

Imports EMRS.DataModel

Namespace CommonLib
''' <summary>
''' Cell type used as the column's template; when a cell enters edit mode, the grid reads EditType
''' to decide which editing control to host.
''' </summary>
Public Class DataGridViewContinueInputCell
    Inherits DataGridViewCustomEditCell

    ''' <summary>
    ''' Shared, so every cell of this type reports the same editing control type without allocating
    ''' per cell.
    ''' </summary>
    Private Shared defaultEditType As Type = GetType(DataGridViewContinueInputComboDictEditingControl)

    ''' <summary> 
    ''' Default constructor 
    ''' </summary> 
    Public Sub New()
    End Sub

    ''' <summary> 
    ''' Overriden method returns DataGridViewContinueInputComboDictEditingControl type 
    ''' </summary> 
    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return defaultEditType
        End Get
    End Property

    ''' <summary> 
    ''' Property shortcut 
    ''' </summary> 
    Friend ReadOnly Property OwningContinueInputColumn() As DataGridViewContinueInputColumn
        Get
            ' TryCast yields Nothing instead of throwing when the cell is not in a column or its
            ' column is a different DataGridViewColumn type, so callers must check for Nothing.
            Return TryCast(MyBase.OwningColumn, DataGridViewContinueInputColumn)
        End Get
    End Property
End Class

''' <summary>
''' Carries the editing control that is about to show its dictionary, that control's row and a
''' Cancel flag that handlers may set to stop the drop-down.
''' </summary>
Public Class BeforeContinueInputDictionaryShowingEventArgs
    Private m_clsComboDictionary As DataGridViewContinueInputComboDictEditingControl = Nothing
    Property ComboDictionary() As DataGridViewContinueInputComboDictEditingControl
        Get
            Return m_clsComboDictionary
        End Get
        Set(ByVal value As DataGridViewContinueInputComboDictEditingControl)
            m_clsComboDictionary = value
        End Set
    End Property

    ''' <summary>
    ''' Stays -1 unless the constructor or setter supplies a row.
    ''' </summary>
    Private m_nRowIndex As Int32 = -1
    Property RowIndex() As Int32
        Get
            Return m_nRowIndex
        End Get
        Set(ByVal value As Int32)
            m_nRowIndex = value
        End Set
    End Property

    ''' <summary>
    ''' RaiseBeforeDropDown reads this back after the event, so a handler that sets it to True
    ''' cancels the drop-down.
    ''' </summary>
    Private m_bCancel As Boolean = False
    Property Cancel() As Boolean
        Get
            Return m_bCancel
        End Get
        Set(ByVal value As Boolean)
            m_bCancel = value
        End Set
    End Property

    ''' <summary>
    ''' RaiseBeforeDropDown seeds bCancel with the caller's current flag, so a handler that does
    ''' nothing leaves the caller's decision unchanged.
    ''' </summary>
    Sub New(ByVal clsComboDictionary As DataGridViewContinueInputComboDictEditingControl, ByVal nRowIndex As Int32, ByVal bCancel As Boolean)
        m_clsComboDictionary = clsComboDictionary
        m_nRowIndex = nRowIndex
        m_bCancel = bCancel
    End Sub

End Class

Public Delegate Sub BeforeContinueInputDictionaryShowingHandler(ByVal sender As Object, ByVal e As BeforeContinueInputDictionaryShowingEventArgs)

''' <summary>
''' Grid column that creates DataGridViewContinueInputCell cells and holds the dictionary and
''' keystroke settings for their editing control.
''' </summary>
Public Class DataGridViewContinueInputColumn
    Inherits DataGridViewColumn
    Public Event DictItemSelected As DictItemSelectedHandler
    Public Event LoadDictFailed As LoadDictFailedHandler
    Public Event DictionaryReadOnlyChanged As DictionaryReadOnlyChangedHandler
    Public Event DictionaryTextChanged As DictionaryTextChangedHandler

    Friend Event BeforeDropDown As BeforeDropDownHandler
    Public Event BeforeContinueInputDictionaryDropDown As BeforeContinueInputDictionaryShowingHandler

    ''' <summary>
    ''' These Friend methods let editing controls in this assembly raise the column's events; each
    ''' one passes the sender and arguments through unchanged.
    ''' </summary>
    Friend Sub RaiseDictItemSelected(ByVal sender As Object, ByVal dictInfo As IHDItemInfo)
        RaiseEvent DictItemSelected(sender, dictInfo)
    End Sub

    Friend Sub RaiseLoadDictFailed(ByVal sender As Object)
        RaiseEvent LoadDictFailed(sender)
    End Sub

    Friend Sub RaiseDictionaryReadOnlyChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent DictionaryReadOnlyChanged(sender, e)
    End Sub

    Friend Sub RaiseDictionaryTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent DictionaryTextChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Acts only when the sender is the dictionary editing control; for any other sender the event
    ''' is not raised and bCancel keeps its value. For example, if the control is editing row 3 with
    ''' bCancel False and a handler sets e.Cancel to True, bCancel returns True.
    ''' </summary>
    Friend Sub RaiseBeforeDropDown(ByVal sender As Object, ByRef bCancel As Boolean)
        If TypeOf sender Is DataGridViewContinueInputComboDictEditingControl Then
            Dim clsEventArgs As New BeforeContinueInputDictionaryShowingEventArgs(CType(sender, DataGridViewContinueInputComboDictEditingControl), CType(sender, DataGridViewContinueInputComboDictEditingControl).EditingControlRowIndex, bCancel)
            Me.RaiseBeforeDictionaryDropDown(sender, clsEventArgs)
            bCancel = clsEventArgs.Cancel
        End If
    End Sub

    Friend Sub RaiseBeforeDictionaryDropDown(ByVal sender As Object, ByVal e As BeforeContinueInputDictionaryShowingEventArgs)
        RaiseEvent BeforeContinueInputDictionaryDropDown(sender, e)
    End Sub

    ''' <summary>
    ''' Starts from the base clone, copies every setting and then hooks the clone's events to this
    ''' column's Raise methods. Events raised on the copy are therefore raised again by this column.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim dataGridViewColumn As DataGridViewContinueInputColumn = (DirectCast(MyBase.Clone, DataGridViewContinueInputColumn))
        dataGridViewColumn.TextAlign = Me.TextAlign
        dataGridViewColumn.DecimalPoint = Me.DecimalPoint
        dataGridViewColumn.KeyStrokes = Me.KeyStrokes
        dataGridViewColumn.MinusSign = Me.MinusSign
        dataGridViewColumn.MaximumNum = Me.MaximumNum
        dataGridViewColumn.MinimumNum = Me.MinimumNum
        dataGridViewColumn.Editable = Me.Editable
        ' DictionaryType is copied before the source flags below, whose setters may clear each
        ' other.
        dataGridViewColumn.DictionaryType = Me.DictionaryType
        dataGridViewColumn.MaxByteLength = Me.MaxByteLength
        dataGridViewColumn.DictionaryText = Me.DictionaryText
        ' ClinicIndex is set before FromDrugStock and CustomDict. A True value from either of
        ' those later setters turns ClinicIndex back off, just as it does on the source column.
        dataGridViewColumn.ClinicIndex = Me.ClinicIndex
        dataGridViewColumn.DictionaryHotkeyOnly = Me.DictionaryHotkeyOnly
        dataGridViewColumn.FromDrugStock = Me.FromDrugStock
        ' DrugStock must come after FromDrugStock because its setter keeps the value only while
        ' FromDrugStock is True. Setting it earlier would store an empty string.
        dataGridViewColumn.DrugStock = Me.DrugStock
        ' Assigns the same List reference, so the clone and this column share one custom
        ' dictionary list.
        dataGridViewColumn.CustomDict = Me.CustomDict
        dataGridViewColumn.UseGotFocusHaveText = Me.UseGotFocusHaveText
        dataGridViewColumn.UseGotFocusNotHaveText = Me.UseGotFocusNotHaveText
        dataGridViewColumn.ptCustomLocation = Me.ptCustomLocation
        dataGridViewColumn.AppPath = Me.AppPath
        dataGridViewColumn.AllowDragDictionary = Me.AllowDragDictionary
        dataGridViewColumn.ShowExtraInfo = Me.ShowExtraInfo
        ' Each handler is added to the clone and points at this column, so a handler attached to
        ' the original still hears events raised on the copy.
        AddHandler dataGridViewColumn.DictItemSelected, AddressOf Me.RaiseDictItemSelected
        AddHandler dataGridViewColumn.LoadDictFailed, AddressOf Me.RaiseLoadDictFailed
        AddHandler dataGridViewColumn.DictionaryReadOnlyChanged, AddressOf Me.RaiseDictionaryReadOnlyChanged
        AddHandler dataGridViewColumn.DictionaryTextChanged, AddressOf Me.RaiseDictionaryTextChanged
        AddHandler dataGridViewColumn.BeforeContinueInputDictionaryDropDown, AddressOf Me.RaiseBeforeDictionaryDropDown
        Return dataGridViewColumn
    End Function

#Region "New Properties"

#Region "Public"

    ''' <summary>
    ''' Has no initializer, so it starts at the enum's zero value.
    ''' </summary>
    Private m_textAlign As HorizontalAlignment
    Property TextAlign() As HorizontalAlignment
        Get
            Return m_textAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            m_textAlign = value
        End Set
    End Property

#End Region

#Region "Extension Properties"
    ''' <summary>
    ''' The four keystroke-related fields default to accepting all keys, with a decimal point and a
    ''' minus sign allowed.
    ''' </summary>
    Private _mbDecimalPoint As Boolean = True
    <System.ComponentModel.Description("Extension Property: Sets whether or not one decimal point is accepted when the _Keystrokes property is set to NumbersOnly")> _
    Public Property DecimalPoint() As Boolean
        Get
            Return _mbDecimalPoint
        End Get
        Set(ByVal Value As Boolean)
            _mbDecimalPoint = Value
        End Set
    End Property

    Private _meKeystrokeOption As VicoLib.ExtendedTextbox.KeystrokeOption = ExtendedTextbox.KeystrokeOption.All
    <System.ComponentModel.Description("Extension Property: Sets which subset of keystrokes is accepted by the textbox" & vbCrLf & vbCrLf & "All - all keystrokes like standard textbox" & vbCrLf & "LettersOnly - a-z, A-Z, space" & vbCrLf & "NumbersOnly - 0-9 plus minus sign, decimal point, thousands separator when allowed" & vbCrLf & "NoSpecialChar - a-z, A-Z, 0-9, space" & vbCrLf & "PhoneChar - 0-9, (), -, space")> _
    Public Property KeyStrokes() As ExtendedTextbox.KeystrokeOption
        Get
            Return _meKeystrokeOption
        End Get
        Set(ByVal Value As ExtendedTextbox.KeystrokeOption)
            _meKeystrokeOption = Value
        End Set
    End Property

    Private _mbMinusSign As Boolean = True
    <System.ComponentModel.Description("Extension Property: Sets whether or not one minus sign is accepted in the first character position when the _Keystrokes property is set to NumbersOnly")> _
    Public Property MinusSign() As Boolean
        Get
            Return _mbMinusSign
        End Get
        Set(ByVal Value As Boolean)
            _mbMinusSign = Value
        End Set
    End Property

    Private _mbThousandsSeparator As Boolean = False

    ''' <summary>
    ''' The default accepted numeric range runs from -100,000,000 to 100,000,000. Each bound is
    ''' stored as given, independently of the other.
    ''' </summary>
    Private m_dMaximumNum As Double = 100000000.0#
    <System.ComponentModel.Description("Extension Property: Sets Maximun Number the Control can Aceept")> _
    Property MaximumNum() As Double
        Get
            Return m_dMaximumNum
        End Get
        Set(ByVal value As Double)
            m_dMaximumNum = value
        End Set
    End Property

    Private m_dMinimumNum As Double = -100000000.0#
    <System.ComponentModel.Description("Extension Property: Sets Minimum Number the Control can Aceept")> _
    Property MinimumNum() As Double
        Get
            Return m_dMinimumNum
        End Get
        Set(ByVal value As Double)
            m_dMinimumNum = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False and is copied by Clone.
    ''' </summary>
    Private m_bEditable As Boolean = False
    Property Editable() As Boolean
        Get
            Return m_bEditable
        End Get
        Set(ByVal value As Boolean)
            m_bEditable = value
        End Set
    End Property

    Private m_eDictionaryStyle As IHDEnumOuterCodingIndex
    <System.ComponentModel.Description("Extension Property: Set the type Of the Dictionary.")> _
    Public Property DictionaryType() As IHDEnumOuterCodingIndex
        Get
            Return m_eDictionaryStyle
        End Get
        Set(ByVal Value As IHDEnumOuterCodingIndex)
            m_eDictionaryStyle = Value
        End Set
    End Property

    Private m_nMaxByteLength As Integer = 32767
    <System.ComponentModel.Description("Extension Property: Sets Byte's Length the combodictionary can Aceept.")> _
    Public Property MaxByteLength() As Integer
        Get
            Return m_nMaxByteLength
        End Get
        Set(ByVal Value As Integer)
            m_nMaxByteLength = Value
        End Set
    End Property

    Private m_sDictionaryText As String
    <System.ComponentModel.Description("Extension Property: The text associated with the cpmbodictionary.")> _
    Public Property DictionaryText() As String
        Get
            Return m_sDictionaryText
        End Get
        Set(ByVal Value As String)
            m_sDictionaryText = Value
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, so the flag starts False.
    ''' </summary>
    Private m_bClinciIndex As Boolean
    <System.ComponentModel.Description("Extension Property: It's temporary.")> _
    Public Property ClinicIndex() As Boolean
        Get
            Return m_bClinciIndex
        End Get
        Set(ByVal Value As Boolean)
            m_bClinciIndex = Value
            ' Turning this on clears FromDrugStock through its property and drops the custom list
            ' by writing the field directly, so the CustomDict setter logic does not run. Turning
            ' it off changes nothing else.
            If Value Then
                ' The FromDrugStock setter acts only on True, so passing False here cannot loop
                ' back into ClinicIndex.
                FromDrugStock = False
                m_lstCustomDict = Nothing
            End If
        End Set
    End Property

    Private m_bHotkeyOnly As Boolean
    Public Property DictionaryHotkeyOnly() As Boolean
        Get
            Return m_bHotkeyOnly
        End Get
        Set(ByVal value As Boolean)
            m_bHotkeyOnly = value
        End Set
    End Property

    Private m_bFromDrugStock As Boolean
    <System.ComponentModel.Description("Extension Property: It's temporary.")> _
    Public Property FromDrugStock() As Boolean
        Get
            Return m_bFromDrugStock
        End Get
        Set(ByVal Value As Boolean)
            m_bFromDrugStock = Value
            ' Turning this on clears ClinicIndex but leaves CustomDict as it is. Turning it off
            ' does not clear DrugStock.
            If Value Then
                ClinicIndex = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer property grid.
    ''' </summary>
    Private m_strCurDrugStock As String
    <Browsable(False)> _
    Public Property DrugStock() As String
        Get
            Return m_strCurDrugStock
        End Get
        Set(ByVal value As String)
            ' The flag is checked only at assignment time. For example, with FromDrugStock False,
            ' assigning a stock name stores String.Empty, and enabling FromDrugStock afterwards
            ' does not restore that name.
            If m_bFromDrugStock Then
                m_strCurDrugStock = value
            Else
                m_strCurDrugStock = String.Empty
            End If
        End Set
    End Property

    Private m_lstCustomDict As List(Of IHDDict)
    <Browsable(False)> _
    Public Property CustomDict() As List(Of IHDDict)
        Get
            Return m_lstCustomDict
        End Get
        Set(ByVal Value As List(Of IHDDict))
            m_lstCustomDict = Value
            ' A non-null list turns off both other dictionary sources. Assigning Nothing leaves
            ' them as they were.
            If Not Value Is Nothing Then
                FromDrugStock = False
                ClinicIndex = False
            End If
        End Set
    End Property

    Private m_bShowExtraInfo As Boolean = False
    <System.ComponentModel.Description("Extension Property: Set whether show the extrainfo of the dictionary list.")> _
    Public Property ShowExtraInfo() As Boolean
        Get
            Return m_bShowExtraInfo
        End Get
        Set(ByVal Value As Boolean)
            m_bShowExtraInfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Both got-focus options default to True.
    ''' </summary>
    Private m_bUseGotFocusHaveText As Boolean = True
    <System.ComponentModel.Description("Extension Property: Set whether show the dictionary list when control got focus what have content.")> _
    Public Property UseGotFocusHaveText() As Boolean
        Get
            Return m_bUseGotFocusHaveText
        End Get
        Set(ByVal Value As Boolean)
            m_bUseGotFocusHaveText = Value
        End Set
    End Property

    Private m_bUseGotFocusNotHaveText As Boolean = True
    <System.ComponentModel.Description("Extension Property: Set whether show the dictionary list when control got focus what not have content.")> _
    Public Property UseGotFocusNotHaveText() As Boolean
        Get
            Return m_bUseGotFocusNotHaveText
        End Get
        Set(ByVal Value As Boolean)
            m_bUseGotFocusNotHaveText = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds Nothing until a location is assigned.
    ''' </summary>
    Private m_ptCustomLocation As Nullable(Of Point)
    <System.ComponentModel.Description("Extension Property: Set the dictionary list location.")> _
    Public Property ptCustomLocation() As Nullable(Of Point)
        Get
            Return m_ptCustomLocation
        End Get
        Set(ByVal Value As Nullable(Of Point))
            m_ptCustomLocation = Value
        End Set
    End Property

    Private m_strAppPath As String
    Public Property AppPath() As String
        Get
            Return m_strAppPath
        End Get
        Set(ByVal Value As String)
            m_strAppPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False and is copied by Clone.
    ''' </summary>
    Private m_bAllowDragDictionary As Boolean = False
    Public Property AllowDragDictionary() As Boolean
        Get
            Return m_bAllowDragDictionary
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowDragDictionary = Value
        End Set
    End Property

#End Region

#End Region

#Region "Override Properties"
    ''' <summary>
    ''' Returns or sets the cell template used to create new cells.
    ''' </summary>
    ''' <value>A DataGridViewCell that represents the template from which new cells are cloned.</value>
    ''' <exception cref="System.InvalidCastException">When set to a DataGridViewCell that is not of type DataGridViewContinueInputCell.</exception>
    <DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Hidden), _
     Browsable(False)> _
    Public Overrides Property CellTemplate() As System.Windows.Forms.DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridViewCell)
            ' Nothing is accepted, as is any cell of this type or a type derived from it. Any
            ' other cell type throws before the base template is replaced.
            If value IsNot Nothing AndAlso Not (TypeOf value Is DataGridViewContinueInputCell) Then
                Throw New InvalidCastException("Value provided for CellTemplate must be of type DataGridViewContinueInputCell or derive from it.")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
#End Region
    Public Sub New()
        ' The base column clones this template cell for every new row, so every cell in the column
        ' is a DataGridViewContinueInputCell.
        MyBase.New(New DataGridViewContinueInputCell())
    End Sub
End Class
End Namespace

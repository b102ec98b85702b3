' An ExtendedTextbox adapted to serve as a DataGridView editing control. Its Text is the formatted
' value, and each text change marks the control changed and flags the grid's current cell as
' dirty. When Editable is False, key handling is swallowed before the base text box sees it. When
' AllowRightMenu is False, window message &H7B is filtered out in WndProc.
Imports System
Imports System.Windows.Forms
Imports VicoLib

Namespace CommonLib
Public Class DataGridViewExtendedTextBoxEditingControl
    Inherits ExtendedTextbox
    Implements IDataGridViewEditingControl

    Public Sub New()
        MyBase.New()
    End Sub

    Private dataGridViewControl As DataGridView
    ''' <summary>
    ''' Set True on every text change and exposed through EditingControlValueChanged, where the grid
    ''' reads and resets it.
    ''' </summary>
    Private valueIsChanged As Boolean = False
    ''' <summary>
    ''' Holds whatever row index the grid assigns; nothing in this control reads it.
    ''' </summary>
    Private rowIndexNum As Integer
    Private m_editable As Boolean = True
    Private m_bAllowRightMenu As Boolean = False

    Friend Property Editable() As Boolean
        Get
            Return m_editable
        End Get
        Set(ByVal value As Boolean)
            m_editable = value
        End Set
    End Property

    ''' <summary>
    ''' Non-string values are ignored, leaving the current Text unchanged.
    ''' </summary>
    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Me.Text
        End Get
        Set(ByVal value As Object)
            If TypeOf value Is String Then
                Me.Text = CStr(value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The context argument is not used, so every context gets the same raw Text.
    ''' </summary>
    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.Text
    End Function

    ''' <summary>
    ''' Only the font is taken from the cell style; colors and alignment are left as they are.
    ''' </summary>
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
    End Sub

    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndexNum
        End Get
        Set(ByVal value As Integer)
            rowIndexNum = value
        End Set
    End Property

    ''' <summary>
    ''' Claims every key, so keys the grid could use for moving between cells, such as the arrows,
    ''' go to the text box instead.
    ''' </summary>
    Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        Return True
    End Function

    ''' <summary>
    ''' With selectAll False, the existing selection and caret are left untouched.
    ''' </summary>
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        If selectAll = True Then
            Me.SelectAll()
        End If
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return dataGridViewControl
        End Get
        Set(ByVal value As DataGridView)
            dataGridViewControl = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return valueIsChanged
        End Get
        Set(ByVal value As Boolean)
            valueIsChanged = value
        End Set
    End Property

    Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    ''' <summary>
    ''' Runs alongside OnTextChanged, which sets the same flag.
    ''' </summary>
    Private Sub HandleValueChanged(ByVal sender As Object, ByVal eventargs As EventArgs) Handles Me.TextChanged
        valueIsChanged = True

    End Sub
    ''' <summary>
    ''' When not editable, KeyDown and KeyPress are marked handled and the base class never runs.
    ''' Typing has no effect, but code can still change Text.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        If m_editable = False Then
            e.Handled = True
            Return
        End If
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If m_editable = False Then
            e.Handled = True
            Return
        End If
        MyBase.OnKeyPress(e)
    End Sub

    Public Property AllowRightMenu() As Boolean
        Get
            Return m_bAllowRightMenu
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowRightMenu = Value
        End Set
    End Property

    ''' <summary>
    ''' Every other message passes through; only &amp;H7B is dropped, and only while AllowRightMenu
    ''' is False.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m_bAllowRightMenu Then
            MyBase.WndProc(m)
        Else
            If m.Msg <> &H7B Then
                MyBase.WndProc(m)
            End If
        End If
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)

        ' Inform the DataGridView of text change
        valueIsChanged = True
        ' With no grid attached the call throws, and the method returns once the base
        ' OnTextChanged has run, so TextChanged subscribers are still notified in that case.
        Try
            EditingControlDataGridView.NotifyCurrentCellDirty(True)
        Catch ex As Exception
            MyBase.OnTextChanged(e)
            Return
        End Try
        MyBase.OnTextChanged(e)
        ' When the whole text is selected, the caret collapses to the end. Example: "abc" fully
        ' selected (SelectionLength 3 = TextLength 3) leaves length 0 and the caret at 3, so the
        ' next keystroke appends instead of replacing everything.
        If m_editable = True Then
            If Me.SelectionLength = Me.TextLength Then
                Me.SelectionLength = 0
                Me.SelectionStart = Me.TextLength
            End If
        End If

    End Sub


End Class
End Namespace

' Hosts the dictionary combo control inside a DataGridView cell by implementing
' IDataGridViewEditingControl on top of ComboDictionary. The grid reads and writes the cell's
' formatted value as DictionaryText and assigns the row index and owning grid. It asks
' EditingControlValueChanged whether an edit is pending. A DictionaryTextChanged event sets that
' flag and marks the current cell dirty so the grid knows to commit.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace CommonLib
Public Class DataGridViewShortCutTextBoxEditingControl
    Inherits ComboDictionary
    Implements IDataGridViewEditingControl
    Private dataGridViewControl As DataGridView
    Private valueIsChanged As Boolean = False
    Private rowIndexNum As Integer

    Public Sub New()
        MyBase.New()
        Me.m_bInDataGridView = True
    End Sub
    Private Sub HandleValueChanged(ByVal sender As Object, ByVal eventargs As EventArgs) Handles Me.DictionaryTextChanged
        valueIsChanged = True
        Try
            ' The grid reference is only assigned once the grid attaches the control, so a text
            ' change before that would throw on Nothing. The Catch swallows the error, and only
            ' the local flag is set in that case.
            Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub DataGridViewShortCutTextBoxEditingControl_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        ' The flag is set on every Leave and is never cleared in this class.
        Me.m_bLeaving = True

    End Sub

    ''' <summary>
    ''' 控件选择的dictionary的值改变的时候、设置DrupDictionary的属性改变的时候，如：性别、Img、科室等
    ''' 这里将给数据表的单元格设置控件选择内容
    ''' </summary>
    Public Property EditingControlFormattedValue() As Object Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Me.DictionaryText
        End Get
        Set(ByVal value As Object)
            ' Values that are not strings, including Nothing, are ignored and leave the current
            ' text in place.
            If (TypeOf value Is String) Then

                Me.DictionaryText = CStr(value)
            End If
        End Set
    End Property

    Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.DictionaryText
    End Function

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        ' Only the font is taken from the cell style; its colours, alignment and padding are not
        ' applied.
        Me.Font = dataGridViewCellStyle.Font
    End Sub

    Public Property EditingControlRowIndex() As Integer Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndexNum
        End Get
        Set(ByVal value As Integer)
            rowIndexNum = value
        End Set
    End Property

    Public Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey

        ' Claiming every key stops the grid from using arrow and paging keys for cell navigation
        ' while this control is editing.
        Return True
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
        If selectAll Then
            Me.SelectAll()
        End If
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' False means the grid neither moves nor resizes the control when its value changes.
            Return False
        End Get
    End Property

    Public Property EditingControlDataGridView() As System.Windows.Forms.DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return dataGridViewControl
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridView)
            dataGridViewControl = value
        End Set
    End Property


    Public Property EditingControlValueChanged() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return valueIsChanged
        End Get
        Set(ByVal value As Boolean)
            valueIsChanged = value
        End Set
    End Property

    Public ReadOnly Property EditingPanelCursor() As System.Windows.Forms.Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

End Class
End Namespace

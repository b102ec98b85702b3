' Hosts the inherited ComboDictionary as the editing control of a DataGridView cell, mapping the
' cell's formatted value to and from DictionaryText. The grid attaches itself through
' EditingControlDataGridView and sets the row index. Each DictionaryTextChanged event raises the
' change flag and marks the current cell dirty, so the grid commits the new text. Leaving the
' control sets an inherited leaving flag.
Imports System.Windows.Forms
Imports System.Drawing
Imports CommonLib.DictionaryDefine
Imports CommonLib

Namespace CommonLib
Public Class DataGridViewContinueInputComboDictEditingControl
    Inherits ComboDictionary
    Implements IDataGridViewEditingControl


    Private dataGridViewControl As DataGridView
    ''' <summary>
    ''' Set only by HandleValueChanged and read or reset by the grid through
    ''' EditingControlValueChanged.
    ''' </summary>
    Private valueIsChanged As Boolean = False
    Private rowIndexNum As Integer

    Public Sub New()
        ' Set in the constructor, so the inherited flag already holds before the grid first uses
        ' the control.
        Me.m_bInDataGridView = True
    End Sub

#Region "IDataGridViewEditingControl Interface"

    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return DictionaryText
        End Get
        Set(ByVal value As Object)
            ' Non-string values such as Nothing are ignored, so the shown text stays as it was.
            If TypeOf value Is String Then
                Me.DictionaryText = CStr(value)
            End If
        End Set
    End Property


    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return DictionaryText
    End Function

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

    Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        ' True for every key, whatever the grid wants, so arrow keys, Enter and the like reach the
        ' combo and not grid navigation.
        Return True
    End Function


    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        If selectAll Then
            Me.SelectAll()
        End If
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' The grid keeps the control where it is when the value changes.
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

#End Region


    Private Sub HandleValueChanged(ByVal sender As Object, ByVal eventargs As EventArgs) Handles Me.DictionaryTextChanged
        ' The flag is raised before notifying, so the grid reads True from
        ' EditingControlValueChanged while it handles the dirty notice.
        Me.valueIsChanged = True
        ' Any exception is swallowed, including the one raised when no grid is attached yet and
        ' EditingControlDataGridView is Nothing.
        Try
            ' Let the DataGridView know about the value change
            Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DataGridViewContinueInputComboDictEditingControl_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        ' Only sets the inherited field; the control takes no other action on Leave.
        m_bLeaving = True
    End Sub
End Class


End Namespace

' Declares a grid cell that edits through DataGridViewShortCutTextBoxEditingControl and can reach
' its owning column when that column is a DataGridViewShortCutColumn.
Imports System.Windows.Forms

Namespace CommonLib
Public Class DataGridViewShortCutCell
    Inherits DataGridViewCustomEditCell
    Private Shared defaultEditType As Type = GetType(DataGridViewShortCutTextBoxEditingControl)
    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return defaultEditType
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing if the cell belongs to a column of any other type.
    ''' </summary>
    Friend ReadOnly Property OwningShortCutColumn() As DataGridViewShortCutColumn
        Get
            Return TryCast(Me.OwningColumn, DataGridViewShortCutColumn)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

End Class
End Namespace

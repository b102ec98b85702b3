Namespace CommonLib
''' <summary>
''' A text box cell edited through a control of its own EditType. Mono's DataGridViewTextBoxCell
''' puts its own text box in place of any other editing control when it initializes it, so that
''' step runs only on .NET; on Mono the grid has already made and placed the cell's own control.
''' </summary>
Public Class DataGridViewCustomEditCell
    Inherits DataGridViewTextBoxCell

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
    End Sub
End Class
End Namespace

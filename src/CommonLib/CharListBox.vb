Namespace CommonLib
''' <summary>
''' ExtendedInputBox's special character list. A character chosen by click or Enter goes into
''' TextBox at its selection, and the list hides. It starts hidden.
''' </summary>
Public Class CharListBox
    Inherits ListBox

    Private Shared ReadOnly s_strChars As String() = {"℃", "°", "±", "×", "÷", "≤", "≥", "≠", "≈", "√", "∞", "‰", "%", "μ", "α", "β", "γ", "δ", "Ⅰ", "Ⅱ", "Ⅲ", "Ⅳ", "Ⅴ", "①", "②", "③", "④", "⑤", "↑", "↓", "→", "←", "☆", "★", "○", "●", "△", "▲", "□", "■"}

    ''' <summary>
    ''' The text box the chosen character goes into.
    ''' </summary>
    Public Property TextBox As SpecialInputBox

    ''' <summary>
    ''' When set, the list floats above the other controls of its parent while shown.
    ''' </summary>
    Public Property ShowAsForm As Boolean

    ''' <summary>
    ''' The form whose text box gets the focus back after a character is chosen.
    ''' </summary>
    Public Property OwnerForm As Form

    Public Sub New()
        Me.Visible = False
        Me.Size = New Size(60, 160)
        Me.Items.AddRange(s_strChars)
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible AndAlso Me.ShowAsForm Then Me.BringToFront()
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        InsertSelected()
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.Enter Then
            InsertSelected()
        ElseIf e.KeyCode = Keys.Escape Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Puts the selected character into TextBox in place of its selection.
    ''' </summary>
    Public Sub InsertSelected()
        If Me.SelectedItem Is Nothing OrElse Me.TextBox Is Nothing Then Return
        Me.TextBox.SelectedText = CStr(Me.SelectedItem)
        Me.Hide()
        If Me.OwnerForm IsNot Nothing Then Me.OwnerForm.ActiveControl = Me.TextBox
        Me.TextBox.Focus()
    End Sub
End Class
End Namespace

' A menu item that ignores the requested vertical position and stacks itself by its index in the
' owner.
Namespace CommonLib
Public Class DrararenToolStripMenuItem
    Inherits ToolStripMenuItem

    Public Sub New()
    End Sub

    Protected Overloads Overrides Sub SetBounds(ByVal bounds As System.Drawing.Rectangle)
        If Me.Owner Is Nothing Then
            Exit Sub
        End If
        If bounds.Y < 0 OrElse bounds.Y > Me.Owner.Height Then
            GlobalFunc.WriteLogEntry("菜单" & Me.Text & "位置出错：" & bounds.ToString & Date.Now.ToString)
        End If
        Dim i As Integer = 0

        For i = 0 To Me.Owner.Items.Count - 1
            If Me.Owner.Items.Item(i) Is Me Then
                If i = 0 Then
                    bounds.Y = 2
                Else
                    ' This assumes equal item heights: index 3 with a 22-pixel predecessor gives 2
                    ' + 3 × 22 = 68.
                    bounds.Y = 2 + i * Me.Owner.Items.Item(i - 1).Height
                End If

                Exit For
            End If
        Next
        MyBase.SetBounds(bounds)
    End Sub

End Class
End Namespace

' Test helper: shows a control on a form under Xvfb and reads back what it drew on the screen.
Public Module Ui
    Public Function Host(ctl As Control, Optional size As Size = Nothing) As Form
        Dim f As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0), .ClientSize = If(size.IsEmpty, New Size(ctl.Width + 20, ctl.Height + 20), size)}
        f.Controls.Add(ctl)
        f.Show()
        Pump()
        Return f
    End Function

    Public Sub Pump()
        For i = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
    End Sub

    Public Function Snap(ctl As Control) As Bitmap
        ctl.Refresh()
        Pump()
        Dim bmp As New Bitmap(ctl.Width, ctl.Height)
        Using g = Graphics.FromImage(bmp)
            g.CopyFromScreen(ctl.PointToScreen(Point.Empty), Point.Empty, ctl.Size)
        End Using
        Return bmp
    End Function
End Module

' The library's one short example: it does the host application's part and opens one form
' that hosts CommonLib's own controls.
Module Program
    <STAThread>
    Sub Main(args As String())
        Application.EnableVisualStyles()
        Dim f As New Form With {.Text = "CommonLib example", .Size = New Size(900, 600)}
        f.Controls.Add(New TimeView With {.ColNum = 6, .Dock = DockStyle.Top})
        If args.Contains("--once") Then AddHandler f.Shown, Sub() f.Close()
        Application.Run(f)
    End Sub
End Module

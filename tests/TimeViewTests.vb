Imports CommonLib

Public Class TimeViewTests
    <Fact>
    Public Sub TimeViewDrawsOneGridLineForEachColumn()
        Dim tv As New TimeView With {.ColNum = 6, .Size = New Size(90, 17)}
        Using f = Host(tv), bmp = Snap(tv)
            Assert.Equal(Color.Silver.ToArgb(), bmp.GetPixel(15, 16).ToArgb())
            Assert.Equal(Color.Silver.ToArgb(), bmp.GetPixel(75, 16).ToArgb())
            Assert.NotEqual(Color.Silver.ToArgb(), bmp.GetPixel(20, 16).ToArgb())
        End Using
    End Sub
End Class

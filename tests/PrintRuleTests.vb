' Print preview and the rules printing rests on: template reading and its fallbacks,
' margins and the bind line, page ranges and page counting.
Public Class PrintRuleTests
    ''' <summary>A caller's own table print, which also reads back where a page's rows start.</summary>
    Private Class TablePrint
        Inherits PrintTable
        Public Sub New(ParamArray rows As String())
            Dim tbl As New DataTable
            tbl.Columns.Add("a")
            For Each r In rows
                tbl.Rows.Add(r)
            Next
            dsDataSource.Tables.Add(tbl)
        End Sub

        ''' <summary>The left edge of the rows on page nPage, in the printable area.</summary>
        Public Function StartX(Optional nPage As Integer = 1) As Single
            InitPrint()
            nPrintPageNumber = nPage
            InitPageSettings()
            Return ptPrintStartPos.X
        End Function
    End Class

    <Fact>
    Public Sub PrintPreviewFormShowsThePageCountAndPrintsAPageRange()
        VicoLib.VicoMessageBox.bShowMessageBox = False
        Dim doc As New TablePrint("第1行", "第2行", "第3行", "第4行", "第5行")
        doc.strXMLPath = Template("分页预览", 1, 2)
        Dim strPages As String = Nothing
        Dim strText As String = PrintedText(Sub() AnswerDialogs(Sub() doc.PrintPreview(Nothing),
            Function(f)
                strPages = CType(Field(f, "txtToPage"), ToolStripTextBox).Text
                CType(Field(f, "txtFromPage"), ToolStripTextBox).Text = "2"
                CType(Field(f, "txtToPage"), ToolStripTextBox).Text = "2"
                CType(Field(f, "menu_PrintRange"), ToolStripMenuItem).PerformClick()
                Return False
            End Function)).Replace(" ", "")
        Assert.Equal("3", strPages)
        Assert.Contains("分页预览", strText)
        Assert.Contains("第3行", strText)
        Assert.DoesNotContain("第1行", strText)
        Assert.DoesNotContain("第5行", strText)
        Assert.True(doc.m_ppdPreviewDialog.bFinishPrint)
    End Sub

    <Fact>
    Public Sub MarginsFollowTheBindLineAndTheDoublePageSetting()
        Dim doc As New TablePrint("行")
        doc.strXMLPath = Template("装订", 1, strMargins:="<Margins Left=""1"" Right=""3"" Top=""1"" Bottom=""1""/>")
        Dim xLeftBound As Single = doc.StartX()
        ' A template that begins with an XML declaration is read the same.
        Dim declared As New TablePrint("行") With {.strXMLPath = Path.Combine(TempDir(), "declared.xml")}
        File.WriteAllText(declared.strXMLPath, "<?xml version=""1.0"" encoding=""utf-8""?>" & File.ReadAllText(doc.strXMLPath))
        Assert.Equal(xLeftBound, declared.StartX())
        doc.eStartPageBindLine = PrintType.Enum_BindLine.Right
        Dim xRightBound As Single = doc.StartX()
        ' Binding on the right swaps the template's left (1 cm) and right (3 cm) margins.
        Assert.Equal(118 - 39, CInt(xRightBound - xLeftBound))
        ' Printing on both sides moves even pages to the other margin.
        doc.eStartPageBindLine = PrintType.Enum_BindLine.Left
        doc.bChangeMarge = True
        Assert.Equal(xLeftBound, doc.StartX(1))
        Assert.Equal(xRightBound, doc.StartX(2))
    End Sub

    <Fact>
    Public Sub TemplateReadingFallsBackToDefaultsAndReportsWhatItCannotUse()
        Dim doc As New TablePrint("行")
        doc.strXMLPath = Template("无边距", 1, strMargins:="")
        Dim xNoMargins As Single = doc.StartX()
        doc.strXMLPath = Template("坏边距", 1, strMargins:="<Margins Left=""x"" Right=""x"" Top=""x"" Bottom=""x""/>")
        ' Without a Margins node the margins stay at 1 inch (100); an unreadable value gives 1 cm (39).
        Assert.Equal(100 - 39, CInt(xNoMargins - doc.StartX()))

        Dim errors As New List(Of String)
        AddHandler doc.ExceptionEvent, Sub(ex) errors.Add(ex.Message)
        doc.strXMLPath = Path.Combine(TempDir(), "missing.xml")
        doc.Print()
        doc.strXMLPath = Template("行数过多", 1, 500)
        doc.Print()
        Assert.Equal({"读取样式文件出错，请确认样式文件的路径是否正确！", "每页能打印的记录设置过大，请重新设置！"}, errors.ToArray())
    End Sub
End Class

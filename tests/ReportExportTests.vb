' XML report printing through ReportPrintForm, and the Excel exports.
Public Class ReportExportTests
    <Fact>
    Public Sub ReportPrintFormPrintsAnXmlReportWithItsStyleSheet()
        ' The report and its XSLT sheet are written to a temporary folder; the sheet turns
        ' report/title into a heading and report/patient into a 病人： line, which is the text
        ' checked in the PDF.
        Dim strDir As String = TempDir()
        Dim strXml As String = Path.Combine(strDir, "report.xml")
        Dim strXsl As String = Path.Combine(strDir, "report.xsl")
        File.WriteAllText(strXml, "<report><title>出院小结</title><patient>张三</patient></report>")
        File.WriteAllText(strXsl, "<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"">" &
            "<xsl:template match=""/""><html><body><h1><xsl:value-of select=""report/title""/></h1><p>病人：<xsl:value-of select=""report/patient""/></p></body></html></xsl:template></xsl:stylesheet>")
        Using frm As New ReportPrintForm
            Assert.True(frm.IsValid)
            ' SetPrinter answers whether the named printer was found: the PDF printer is, an
            ' unknown name is not.
            Assert.True(frm.SetPrinter("PDF"))
            Assert.False(frm.SetPrinter("NoSuchPrinter"))
            Dim nResult As Integer = -1
            ' The lambda keeps Print's return value so it can be checked once PrintedText has
            ' collected the output; 0 is the success code.
            Dim strText As String = PrintedText(Sub() nResult = frm.Print(strXml, strXsl))
            Assert.Equal(0, nResult)
            Assert.Contains("出院小结", strText)
            Assert.Contains("病人：张三", strText)
            ' A missing report file and a style sheet that cannot load each return their own
            ' non-zero code, so the two failures can be told apart.
            Assert.Equal(6890, frm.Print(strXml & ".missing", strXsl))
            ' A style sheet that does not load stops at opening the report.
            File.WriteAllText(strXsl, "not xsl")
            Assert.Equal(6881, frm.Print(strXml, strXsl))
        End Using
    End Sub

    <Fact>
    Public Sub ExcelOperationExportsEachKindOfRecordToItsRows()
        Dim excel As New ExcelOperation
        ' NewWorkSheet has to run before Export; an ExcelOperation without it returns 1, as the
        ' last check shows.
        Assert.True(excel.NewWorkSheet())
        Dim results As New List(Of GlobalType.LabResult) From {New GlobalType.LabResult With {.ItemName = "血糖", .ReprtDate = "2024-01-02", .Result = "5.6", .Specimen = "血"}}
        ' The second argument is the sheet row to write: the lab result fills A2 to D2 with item
        ' name, report date, result and specimen in that order, and the record below goes to row
        ' 3.
        Assert.Equal(0, excel.Export(results, 2))
        Dim recs As New IHDCancelSubmitMrRecList From {New IHDCancelSubmitMrRec With {.strInpNo = "Z1", .strPatientId = "P1", .strPatientName = "李四", .strOperator = "王五"}}
        Assert.Equal(0, excel.Export(recs, 3))
        Dim sheet = CType(Field(excel, "worksheet"), Microsoft.Office.Interop.Excel._Worksheet)
        Assert.Equal({"血糖", "2024-01-02", "5.6", "血"}, CType(sheet.Range("A2", "D2").Value2, Object(,)).Cast(Of Object)().ToArray())
        ' In the cancelled-record row the patient name lands in column C and the operator in
        ' column F.
        Assert.Equal("李四", sheet.Range("C3").Value2)
        Assert.Equal("王五", sheet.Range("F3").Value2)
        Assert.True(CType(Field(excel, "workbook"), Microsoft.Office.Interop.Excel._Workbook).Saved)
        ' Without a worksheet the export fails with 1.
        Assert.Equal(1, New ExcelOperation().Export(results, 1))
    End Sub

    <Fact>
    Public Sub ExportExcelWritesTheGridAsTabSeparatedText()
        ' AllowUserToAddRows is turned off so the grid holds only the one data row the expected
        ' lines account for.
        Dim grid As New DataGridView With {.AllowUserToAddRows = False}
        grid.Columns.Add("a", "床号")
        grid.Columns.Add("b", "姓名")
        grid.Rows.Add("3床", "张三")
        Dim strFile As String = Path.Combine(TempDir(), "out.xls")
        ' The save dialog is answered with the file name and its Save button.
        AnswerDialogs(Sub() GlobalFunc.ExportExcel(grid), Function(f)
                                                              ' The file name box is the combo box whose text
                                                              ' starts empty; it is given the target path before
                                                              ' Save is clicked.
                                                              AllControls(f).OfType(Of ComboBox)().Single(Function(c) c.Text = "").Text = strFile
                                                              AllControls(f).OfType(Of Button)().Single(Function(b) b.Text = "Save").PerformClick()
                                                              Return True
                                                          End Function)
        ' The output is read back as GBK, the encoding the Chinese header texts must be in for
        ' these comparisons to match.
        Dim lines As String() = File.ReadAllLines(strFile, Text.Encoding.GetEncoding("GBK"))
        ' The first line is the file's own path between two tabs, then come the header texts, then
        ' each row's cells; every cell, the last one included, is followed by a tab.
        Assert.Equal(vbTab & strFile & vbTab, lines(0))
        Assert.Equal("床号" & vbTab & "姓名" & vbTab, lines(1))
        Assert.Equal("3床" & vbTab & "张三" & vbTab, lines(2))
    End Sub


    ''' <summary>
    ''' Walks the control tree depth first, yielding each control before its children, so controls
    ''' nested inside panels of a dialog are found too.
    ''' </summary>
    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function
End Class

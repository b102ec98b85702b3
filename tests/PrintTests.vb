' PrintTable and each document printed to the PDF printer on data the test makes.
Public Class PrintTests
    ''' <summary>A caller's own table print: PrintTable is made to be inherited, with its data set by the subclass.</summary>
    Private Class TablePrint
        Inherits PrintTable
        ''' <summary>
        ''' The caller's table is added to the data set that PrintTable inherits, so the subclass
        ''' alone decides which columns and rows get printed.
        ''' </summary>
        Public Sub New(tbl As DataTable)
            dsDataSource.Tables.Add(tbl)
        End Sub
    End Class

    ''' <summary>Prints a document and finds its title and a row's text in the PDF.</summary>
    Private Shared Sub AssertPrinted(doc As PrintTable, strTitle As String, strRow As String)
        ' Title and row are both looked for in the same printed text, so a page that shows its
        ' title but drops the row data still fails.
        Dim strText As String = PrintedText(doc, strTitle)
        Assert.Contains(strTitle, strText)
        Assert.Contains(strRow, strText)
    End Sub

    <Fact>
    Public Sub PrintTablePrintsTitleHeadAndRowsFromTheTemplate()
        ' Two plain columns are enough here; the heading text 明细 checked below is in none of this
        ' data, so it can only come from the template.
        Dim tbl As New DataTable
        tbl.Columns.Add("a") : tbl.Columns.Add("b")
        tbl.Rows.Add("阿司匹林", "100mg")
        Dim strText As String = PrintedText(New TablePrint(tbl), "用药清单", 2)
        Assert.Contains("用药清单", strText)
        Assert.Contains("明细", strText)
        Assert.Contains("阿司匹林", strText)
        Assert.Contains("100mg", strText)
    End Sub

    <Fact>
    Public Sub PrintDeptCostsPrintsTheRowsAndTotals()
        ' The patient count, total and creator are set as properties, not as rows; finding 345.5
        ' in the output shows the printed total follows dTotalCosts.
        Dim doc As New PrintDeptCosts With {.nPatientCount = 12, .dTotalCosts = 345.5, .strCreator = "张会计"}
        ' Row adds one filled row whose cells carry their column's text, such as C0 for column 0,
        ' which the assertions look for.
        Row(doc.dtDataSource)
        Dim strText As String = PrintedText(doc, "科室费用", 11)
        Assert.Contains("科室费用", strText)
        Assert.Contains("C0", strText)
        Assert.Contains("345.5", strText)
        ' A report without rows still prints.
        Assert.Contains("科室费用", PrintedText(New PrintDeptCosts, "科室费用", 11))
    End Sub

    <Fact>
    Public Sub PrintPatBalancePrintsItsRows()
        Dim doc As New PrintPatBalance
        Row(doc.dtDataSource)
        AssertPrinted(doc, "病人余额", "C5")
    End Sub

    <Fact>
    Public Sub PrintPatRecordQueryPrintsItsRows()
        Dim doc As New PrintPatRecordQuery
        Row(doc.dtDataSource)
        AssertPrinted(doc, "病历查询", "C0")
    End Sub

    <Fact>
    Public Sub PrintCancelSubmitMrRecPrintsItsRows()
        Dim doc As New PrintCancelSubmitMrRec
        Row(doc.dtDataSource)
        AssertPrinted(doc, "撤销提交", "C5")
    End Sub

    <Fact>
    Public Sub PrintOperApplyPrintsItsRows()
        Dim doc As New PrintOperApply With {.strCollectUser = "李护士"}
        Row(doc.dtDataSource)
        AssertPrinted(doc, "手术申请", "C0")
    End Sub

    <Fact>
    Public Sub PrintOrderDrugPrintsItsRows()
        Dim doc As New PrintOrderDrug
        Row(doc.dtDataSource)
        AssertPrinted(doc, "医嘱摆药", "C0")
    End Sub

    <Fact>
    Public Sub PrintMixedExcuteSheetPrintsItsRows()
        Dim doc As New PrintMixedExcuteSheet
        Row(doc.dtDataSource)
        AssertPrinted(doc, "配液单", "C0")
    End Sub

    <Fact>
    Public Sub PrintLabTestReportPrintsItsRows()
        Dim doc As New PrintLabTestReport With {.strReportTitle = "血常规"}
        Row(doc.dtDataSource)
        ' The title checked is 检验报告 even though strReportTitle is 血常规, and the body cell C17 shows
        ' the row reached the page.
        Dim strText As String = PrintedText(doc, "检验报告")
        Assert.Contains("检验报告", strText)
        Assert.Contains("C17", strText)
        ' The footer shows the report time (column 14) and the tester (column 15).
        Assert.Contains("C14", strText)
        Assert.Contains("C15", strText)

    End Sub

    <Fact>
    Public Sub PrintOrderBookPrintsItsRows()
        Dim doc As New PrintOrderBook
        Row(doc.dtDataSource)
        AssertPrinted(doc, "医嘱本", "C2")
    End Sub

    <Fact>
    Public Sub PrintExecuteSheetPrintsEachSheet()
        FreshStore()
        Dim doc As New PrintExecuteSheet
        Dim sheet As New ExecuteSheetDataTable
        Row(sheet)
        ' Sheets are handed over as a list of tables rather than one table; with a single sheet in
        ' the list its C2 cell must still be printed.
        doc.dtListDataSource.Add(sheet)
        Dim strText As String = PrintedText(doc, "执行单")
        Assert.Contains("执行单", strText)
        Assert.Contains("C2", strText)
    End Sub

    <Fact>
    Public Sub PrintRecordSheetPrintsTheOrdersAndRecordsWhereEachLanded()
        Dim doc As New PrintRecordSheet
        ' Column 6 holds continue-print text; a row with none is an order line.
        Row(doc.dtDataSource)(6) = ""
        ' The Type entry is filled by hand in htStaticContent while the layout comes from the
        ' 长期医嘱单 template, whose title is what the output is checked for.
        doc.htStaticContent("Type") = "临时"
        doc.strXMLPath = Template("长期医嘱单")
        Dim dtRecord As OrderRecordDataTable = doc.dtDataSource
        ' This document prints through its own Print overload that takes the record table, so
        ' PrintedText receives the call itself instead of the document and a title.
        Dim strText As String = PrintedText(Sub() doc.Print(dtRecord))
        Assert.Contains("长期医嘱单", strText)
        Assert.Contains("C7", strText)
        Assert.Contains("C9", strText)

    End Sub

    <Fact>
    Public Sub PrintFlowFlatisticPrintsTheWardCounts()
        Dim doc As New PrintFlowFlatistic With {.strBRS = "42", .strBW = "3", .strBZ = "1", .strYYS = "40", .strZJS = "2", .strXR = "1", .strZR = "1",
            .strJSS = "0", .strCY = "0", .strZY = "0", .strZK = "0", .strSW = "0", .strKCS = "5", .strNANC = "2", .strNVC = "3", .strBX = "0"}

        ' One serious patient is added beside the counts; its ID P100 in the output shows the list
        ' is printed, and 病人数 must come from the layout since no value set here holds it.
        doc.clsListSeriousPatientAdd.Add(New PatientCondition With {.strPatientId = "P100", .strPatientName = "王五"})
        Dim strText As String = PrintedText(doc, "病区日报", 8)
        Assert.Contains("病区日报", strText)
        Assert.Contains("病人数", strText)
        Assert.Contains("P100", strText)
    End Sub

    <Fact>
    Public Sub PrintPatMealPrintsTheGridRows()
        ' PrintPatMeal reads a grid instead of a table, so a four-column grid with one row is
        ' built, and 流食 from its third cell is checked in the output.
        Dim grid As New VicoDataGridView
        For i = 0 To 3
            grid.Columns.Add("c" & i, "c" & i)
        Next
        grid.Rows.Add("1床", "赵六", "流食", "少盐")
        Dim doc As New PrintPatMeal With {.dgvPatMeal = grid, .strWardName = "一病区"}
        Dim strText As String = PrintedText(doc, "病人膳食", 4)
        Assert.Contains("病人膳食", strText)
        Assert.Contains("流食", strText)
    End Sub

    <Fact>
    Public Sub PrintRemindPrintsItsRows()

        ' A count of one matches the single row added next; the bare PrintRemind printed
        ' afterwards sets neither a count nor rows and must still print its title.
        Dim doc As New PrintRemind With {.nRemindCount = 1, .strCreator = "赵医生"}
        Row(doc.dtDataSource)
        AssertPrinted(doc, "提醒列表", "C0")
        ' A list without rows still prints.
        Assert.Contains("提醒列表", PrintedText(New PrintRemind, "提醒列表"))

    End Sub
End Class

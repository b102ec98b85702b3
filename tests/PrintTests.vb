' Jobs 19 to 34: PrintTable and each document printed to the PDF printer on data the test makes.
Public Class PrintTests
    ''' <summary>A caller's own table print: PrintTable is made to be inherited, with its data set by the subclass.</summary>
    Private Class TablePrint
        Inherits PrintTable
        Public Sub New(tbl As DataTable)
            dsDataSource.Tables.Add(tbl)
        End Sub
    End Class

    <Fact>
    Public Sub PrintTablePrintsTitleHeadAndRowsFromTheTemplate()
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
        Dim doc As New PrintDeptCosts With {.nPatientCount = 12, .dTotalCosts = 345.5, .strCreator = "张会计"}
        Row(doc.dtDataSource)
        Dim strText As String = PrintedText(doc, "科室费用", 11)
        Assert.Contains("科室费用", strText)
        Assert.Contains("C0", strText)
        Assert.Contains("345.5", strText)
    End Sub

    <Fact>
    Public Sub PrintPatBalancePrintsItsRows()
        Dim doc As New PrintPatBalance
        Row(doc.dtDataSource)
        Dim strText As String = PrintedText(doc, "病人余额")
        Assert.Contains("病人余额", strText)
        Assert.Contains("C5", strText)
    End Sub

    <Fact>
    Public Sub PrintPatRecordQueryPrintsItsRows()
        Dim doc As New PrintPatRecordQuery
        Row(doc.dtDataSource)
        Dim strText As String = PrintedText(doc, "病历查询")
        Assert.Contains("病历查询", strText)
        Assert.Contains("C0", strText)
    End Sub

    <Fact>
    Public Sub PrintCancelSubmitMrRecPrintsItsRows()
        Dim doc As New PrintCancelSubmitMrRec
        Row(doc.dtDataSource)
        Dim strText As String = PrintedText(doc, "撤销提交")
        Assert.Contains("撤销提交", strText)
        Assert.Contains("C5", strText)
    End Sub

    <Fact>
    Public Sub PrintOperApplyPrintsItsRows()
        Dim doc As New PrintOperApply With {.strCollectUser = "李护士"}
        Row(doc.dtDataSource)
        Dim strText As String = PrintedText(doc, "手术申请")
        Assert.Contains("手术申请", strText)
        Assert.Contains("C0", strText)
    End Sub

    <Fact>
    Public Sub PrintOrderDrugPrintsItsRows()
        Dim doc As New PrintOrderDrug
        Row(doc.dtDataSource)
        Dim strText As String = PrintedText(doc, "医嘱摆药")
        Assert.Contains("医嘱摆药", strText)
        Assert.Contains("C0", strText)
    End Sub

    <Fact>
    Public Sub PrintMixedExcuteSheetPrintsItsRows()
        Dim doc As New PrintMixedExcuteSheet
        Row(doc.dtDataSource)
        Dim strText As String = PrintedText(doc, "配液单")
        Assert.Contains("配液单", strText)
        Assert.Contains("C0", strText)
    End Sub

    <Fact>
    Public Sub PrintLabTestReportPrintsItsRows()
        Dim doc As New PrintLabTestReport With {.strReportTitle = "血常规"}
        Row(doc.dtDataSource)
        Dim strText As String = PrintedText(doc, "检验报告")
        Assert.Contains("检验报告", strText)
        Assert.Contains("C17", strText)

    End Sub

    <Fact>
    Public Sub PrintRemindPrintsItsRows()
        Dim doc As New PrintRemind With {.nRemindCount = 1, .strCreator = "赵医生"}
        Row(doc.dtDataSource)
        Dim strText As String = PrintedText(doc, "提醒列表")
        Assert.Contains("提醒列表", strText)
        Assert.Contains("C0", strText)

    End Sub
End Class

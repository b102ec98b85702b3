' The patient info panel and the history prescriptions panel, on records put in the
' server stand-in's store.
Public Class PanelTests
    <Fact>
    Public Sub InfoControlListsTheWardsAndShowsThePatientInABed()
        Dim store = FreshStore()
        store.DeptInfos.Add(New IHDDeptInfo With {.strDeptCode = "W1", .strDeptName = "内科一病区"})
        store.DeptInfos.Add(New IHDDeptInfo With {.strDeptCode = "W2", .strDeptName = "外科一病区"})
        ' Bed 3 holds the patient; bed 4 has a different status and no patient record, and it is
        ' used below as the empty bed.
        store.BedInfos.Add(New IHDBedInfo With {.strWardCode = "W1", .strBedLabel = "3", .nBedNo = 3, .chBedStatus = "1"c})
        store.BedInfos.Add(New IHDBedInfo With {.strWardCode = "W1", .strBedLabel = "4", .nBedNo = 4, .chBedStatus = "0"c})
        store.InPatBasicInfos.Add(New IHDInPatBasicInfo With {.strPatientID = "P300", .nVisitID = 1, .strWardCode = "W1", .nBedNo = 3, .strDiagnosis = "肺炎", .strDoctorInCharge = "钱医生"})
        store.PatBasicInfos.Add(New IHDPatBasicInfo With {.strPatientID = "P300", .strName = "孙七", .strSex = "女"})
        ' The pathway status row ties the patient's visit to the tooltip text asserted below.
        store.PathwayStatuses.Add(New CIHDPathwayStatusRow With {.strPatientID = "P300", .strVisitID = "1", .strStatus = "5"})
        ' The ward list is Shared, so it is cleared to stop a list cached by an earlier test from
        ' being reused.
        InfoControl.clsListWardInfo = Nothing
        Dim info As New InfoControl With {.bCPEnable = True}
        Dim changes As New List(Of String)
        ' Records the patient ID on each change of the current patient; an empty patient adds "".
        ' bChanged is left as is.
        AddHandler info.CurPatChangingEvent, Sub(pat, visit, ByRef bChanged) changes.Add(pat.strPatientID)
        Using f = Host(info, New Size(900, 120))
            ' Switches the panel to its in-patient layout with ward W1 preselected.
            info.SetShowStyle(GlobalEnum.Enum_CurVisitType.In_Patient, "W1")
            Dim wards As ComboBox = Field(info, "cmbInPDept")
            Assert.Equal({"内科一病区", "外科一病区"}, wards.Items.Cast(Of IHDDeptInfo)().Select(Function(d) d.strDeptName).ToArray())
            Assert.Equal("W1", wards.SelectedValue)
            Dim bed As TextBox = Field(info, "txtInPBedLabel")
            ' The typed carriage return acts as Enter and starts the bed lookup.
            TypeText(bed, "3" & vbCr)
            Assert.Equal("P300", CType(Field(info, "lblInPPatID"), Label).Text)
            Assert.Equal("孙七", CType(Field(info, "lblInPName"), Label).Text)
            Assert.Equal("肺炎", CType(Field(info, "lblInPDiagnosis"), Label).Text)
            Assert.Equal("临床路径：进行中", CType(Field(info, "tlpInfo"), ToolTip).GetToolTip(Field(info, "pbCPStatus")))
            ' An empty bed (6692) and a bed not in the ward (6691) both offer an empty patient and clear the labels.
            bed.Text = "" : TypeText(bed, "4" & vbCr)
            Assert.Equal("", CType(Field(info, "lblInPName"), Label).Text)
            bed.Text = "" : TypeText(bed, "99" & vbCr)
            ' Three changes: P300, then an empty patient for bed 4 and another for bed 99.
            Assert.Equal({"P300", "", ""}, changes.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub HisPrescPanelListsThePatientsEarlierPrescriptions()
        Dim store = FreshStore()
        ' The date is relative to today, so these records always fall before the current visit.
        Dim dtOld As Date = Date.Today.AddDays(-10)
        store.ClinicRecs.Add(New IHDClinicRec With {.strPatientID = "P400", .strName = "周八", .dtVisitDate = dtOld, .nVisitNO = 3})
        store.ClinicRecs.Add(New IHDClinicRec With {.strPatientID = "P400", .strName = "周八", .dtVisitDate = Date.Today, .nVisitNO = 9})
        ' A second patient on the same old date checks that prescriptions are filtered by patient.
        store.ClinicRecs.Add(New IHDClinicRec With {.strPatientID = "P500", .strName = "吴九", .dtVisitDate = dtOld, .nVisitNO = 4})
        store.OutpPrescs.Add(New IHDOutpPresc With {.dtVisitDate = dtOld, .nVisitNO = 3, .nPrescNO = 1, .strDrugName = "布洛芬", .strPrescClass = "1", .dAmount = 2, .dCost = 12.5D, .eChargeItemClass = IHDEnumChargeItemClass.成药})
        store.OutpPrescs.Add(New IHDOutpPresc With {.dtVisitDate = dtOld, .nVisitNO = 3, .nPrescNO = 1, .strDrugName = "维生素C", .eChargeItemClass = IHDEnumChargeItemClass.成药})
        ' The prescription of the current visit, which must not be listed.
        store.OutpPrescs.Add(New IHDOutpPresc With {.dtVisitDate = Date.Today, .nVisitNO = 9, .nPrescNO = 2, .strDrugName = "当前处方药"})
        store.OutpPrescs.Add(New IHDOutpPresc With {.dtVisitDate = dtOld, .nVisitNO = 4, .nPrescNO = 5, .strDrugName = "阿莫西林"})
        Dim panel As New HisPrescPanel
        ' Maps prescription class "1" to 西药, which appears in the ItemClass column.
        panel.SetPrescClass(New IHDOutpPrescClassList From {New IHDOutpPrescClass With {.strPrescClass = "1", .strPrescAlias = "西药"}})
        Using f = Host(panel, New Size(800, 300))
            panel.UpdateHisOrders(New GlobalType.Struct_OUTPVisitInfo With {.strPatientID = "P400", .strName = "周八", .dtVisitDate = Date.Today, .nVisitNO = 9})
            Dim grid As DataGridView = Field(panel, "m_dgViewHisOrders")
            ' The column index is looked up through the column field so the test does not rely on
            ' column order.
            Dim nDrugName As Integer = CType(Field(panel, "DrugName"), DataGridViewColumn).Index
            ' The current visit is left out.
            Assert.Equal({"布洛芬", "维生素C"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(nDrugName).Value).ToArray())
            Assert.Equal("西药", grid.Rows(0).Cells(CType(Field(panel, "ItemClass"), DataGridViewColumn).Index).Value)
            ' The cost 12.5 is shown with two decimals.
            Assert.Equal("12.50", grid.Rows(0).Cells(CType(Field(panel, "Cost"), DataGridViewColumn).Index).Value)
            ' Picking one 成药 row picks its whole prescription; the next patient's list still loads.
            grid.ClearSelection()
            grid.Rows(0).Selected = True
            ' Row 1 shares visit 3 and prescription 1 with row 0, so it gets selected along with
            ' it.
            Assert.True(grid.Rows(1).Selected)
            ' P500's old visit 4 is still listed, because the current visit passed in is number 1.
            panel.UpdateHisOrders(New GlobalType.Struct_OUTPVisitInfo With {.strPatientID = "P500", .strName = "吴九", .dtVisitDate = Date.Today, .nVisitNO = 1})
            Assert.Equal({"阿莫西林"}, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(nDrugName).Value).ToArray())
        End Using
        ' The query is logged as the history prescription business.
        Assert.All(store.BusinessLogs, Sub(l) Assert.Equal(CInt(GlobalType.IHDEnumBusinessTypes.历史处方查询_2), l.nBusinessType))
    End Sub
End Class

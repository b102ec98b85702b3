' The server-backed helpers of GlobalFunc and GlobalType, against records put in the
' server stand-in's store.
Public Class ServerHelperTests
    ''' <summary>
    ''' Puts one patient in the store twice over, as a basic record and as an in-patient record for
    ''' visit nVisit in bed 3 of ward W1, and returns the in-patient record so a check can read it.
    ''' </summary>
    Private Shared Function Patient(store As CIHDStoreData, strID As String, nVisit As Integer) As IHDInPatBasicInfo
        store.PatBasicInfos.Add(New IHDPatBasicInfo With {.strPatientID = strID, .strName = "张三", .strSex = "男", .chSexCode = "1"c, .dtDateOfBirth = New Date(1980, 5, 20)})
        Dim inPat As New IHDInPatBasicInfo With {.strPatientID = strID, .nVisitID = nVisit, .strWardCode = "W1", .nBedNo = 3, .strBedLabel = "3床",
            .strDeptName = "内科", .strDiagnosis = "肺炎", .dtBirthDate = New Date(1980, 5, 20), .eNursingClass = IHDEnumNursingClass.二级护理, .ePatCondition = IHDEnumPatientStatus.一般}
        store.InPatBasicInfos.Add(inPat)
        Return inPat
    End Function

    <Fact>
    Public Sub GetPatientInfoAndInPVisitInfoReadTheStoredPatientAndCurrentVisit()
        ' FreshStore returns the store the helpers read from, and the patient added to it is in
        ' hospital on visit 2.
        Patient(FreshStore(), "P001", 2)
        Dim stPat As GlobalType.Struct_PatientInfo = Nothing
        Dim stVisit As GlobalType.Struct_VisitInfo = Nothing
        Assert.True(GlobalFunc.GetPatientInfo("P001", stPat))
        Assert.Equal("张三", stPat.strName)
        ' The sex code is stored as the character 1 and read back as the string 1.
        Assert.Equal("1", stPat.strSexCode)
        ' Visit 2 matches the in-patient record, so it is the current visit, and bed label and
        ' condition come from that record, the condition as display text.
        Assert.True(GlobalFunc.GetInPVisitInfo("", "P001", 2, stVisit))
        Assert.True(stVisit.IsCurVisit)
        Assert.Equal("3床", stVisit.struINPVisitInfo.strBedLabel)
        Assert.Equal("一般", stVisit.struINPVisitInfo.strPatientCondition)
        ' With no record status stored, the current visit reports its record as not committed.
        Assert.False(stVisit.struINPVisitInfo.bMRCommit)
        Assert.False(GlobalFunc.GetPatientInfo("NOBODY", stPat))
    End Sub

    <Fact>
    Public Sub GetInPVisitInfoReadsAPastVisitFromTheHistoryWithItsRecordStatus()
        Dim store = FreshStore()
        Patient(store, "P002", 3)
        ' Visit 1 exists only in the visit history; birth and discharge there are ten years apart
        ' to the day, the tenth birthday, which gives an age of 9.
        store.PatVisitInfos.Add(New IHDPatVisitInfo With {.strPatientID = "P002", .nVisitID = 1, .strInpNo = "Z9", .ePatAdmCondition = IHDEnumPatAdmCondition.病重,
            .dtDateOfBirth = New Date(2000, 1, 10), .dtDischargeDateTime = New Date(2010, 1, 10), .strDeptDischargeFromName = "外科"})
        ' A 病例登记 status row for this visit keeps bMRCommit False.
        store.MRIndexStatuses.Add(New CIHDMRIndexStatusRow With {.strPatientID = "P002", .nVisitID = 1, .eStatus = IHDEnumMRIndexStatus.病例登记})
        Dim stVisit As GlobalType.Struct_VisitInfo = Nothing
        Assert.True(GlobalFunc.GetInPVisitInfo("", "P002", 1, stVisit))
        Assert.False(stVisit.IsCurVisit)
        Assert.Equal("Z9", stVisit.struINPVisitInfo.strINP_NO)
        Assert.Equal("外科", stVisit.struINPVisitInfo.strEmrDeptName)
        Assert.Equal(9, stVisit.struINPVisitInfo.nAge)
        Assert.False(stVisit.struINPVisitInfo.bMRCommit)
        ' A visit that is neither current nor in the history fails.
        Assert.False(GlobalFunc.GetInPVisitInfo("", "P002", 7, stVisit))
    End Sub

    <Fact>
    Public Sub GetOutPVisitInfoReadsTheClinicRecordAndItsWaitingQueueEntry()
        Dim store = FreshStore()
        Dim dtVisit As Date = Date.Today
        ' Clinic record and queue entry are linked by visit number 12; the queue entry's time, 9
        ' hours into the same day, still matches.
        store.ClinicRecs.Add(New IHDClinicRec With {.strPatientID = "P003", .strName = "李四", .dtVisitDate = dtVisit, .nVisitNO = 12, .strVisitDept = "门诊内科"})
        store.WaitQueueInfos.Add(New IHDWaitQueueInfo With {.nVisitNO = 12, .dtVisitDate = dtVisit.AddHours(9), .strQueueName = "内科一诊室", .nQueueSequence = 4, .eState = IHDEnumWaitQueueState.inDiagnose})
        Dim stVisit As GlobalType.Struct_VisitInfo = Nothing
        Assert.True(GlobalFunc.GetOutPVisitInfo("", dtVisit, 12, stVisit))
        ' The visit, dated today, reads as current and as a clinic visit, with queue name and
        ' state taken from the queue entry.
        Assert.True(stVisit.IsClinicVisit)
        Assert.True(stVisit.IsCurVisit)
        Assert.Equal("内科一诊室", stVisit.struOUTPVisitInfo.strQueueName)
        Assert.Equal(IHDEnumWaitQueueState.inDiagnose, stVisit.struOUTPVisitInfo.eStatus)
        ' The same visit number on another day has no clinic record.
        Assert.False(GlobalFunc.GetOutPVisitInfo("", dtVisit.AddDays(-1), 12, stVisit))
    End Sub

    <Fact>
    Public Sub SaveOutpTreatRecordsPricesAndStoresTheTreatmentsUnderANewSerialNumber()
        Dim store = FreshStore()
        ' Worked prices: a basic price of 5 and an outgoing price of 6 with a charge amount of 2,
        ' for a treatment of amount 1, are stored as cost 10 and charges 12.
        store.ClinicVSCharges.Add(New CIHDClinicVSChargeRow With {.strChargeType = "自费", .eClinicItemClass = IHDEnumClinicItemClass.处置, .strItemCode = "T1",
            .clsCharge = New IHDClinicVSCharge With {.dBasicPrice = 5D, .dPriceout = 6D, .nAmount = 2}})
        Dim stOut As New GlobalType.Struct_OUTPVisitInfo With {.strPatientID = "P004", .strChargeType = "自费", .nVisitNO = 5, .dtVisitDate = Date.Today}
        Dim stUser As New GlobalType.Struct_UserInfo With {.strUserName = "王医生", .strDeptCode = "D1"}
        Dim treats As New IHDOutpTreatList From {New IHDOutpTreat With {.strItemCode = "T1", .strItemName = "换药", .eClinicItemClass = IHDEnumClinicItemClass.处置, .nAmount = 1}}
        Assert.True(GlobalFunc.SaveOutpTreatRecords(Nothing, stOut, stUser, Date.Now, treats))
        Dim second As New IHDOutpTreatList From {New IHDOutpTreat With {.strItemCode = "T2", .strItemName = "雾化"}}
        ' The second save uses item T2, which has no charge row, and still succeeds.
        Assert.True(GlobalFunc.SaveOutpTreatRecords(Nothing, stOut, stUser, Date.Now, second))

        ' The store is reloaded from its file so the checks below see what was written, not
        ' objects still held in memory.
        CIHDStore.Load(CIHDStore.FilePath)
        Dim saved = CIHDStore.Data
        Assert.Equal(10D, saved.OutpTreats(0).dCost)
        Assert.Equal(12D, saved.OutpTreats(0).dCharges)
        Assert.Equal(2, saved.OutpOrders.Count)
        ' Each save writes one order header under a serial number of its own, and that save's
        ' treatments carry the same number.
        Assert.NotEqual(saved.OutpOrders(0).strSerialNO, saved.OutpOrders(1).strSerialNO)
        Assert.Equal(saved.OutpOrders(1).strSerialNO, saved.OutpTreats(1).strSerialNO)
        Assert.Equal("王医生", saved.OutpOrders(0).strDoctor)
        ' Each save is logged as business 6 (treatments) and 10 (order header), both successful.
        Assert.Equal({6, 10, 6, 10}, saved.BusinessLogs.Select(Function(l) l.nBusinessType).ToArray())
        Assert.True(saved.BusinessLogs.All(Function(l) l.bSuccessed = True))
        ' Nothing to save, or more than 99 rows, saves nothing.
        Assert.False(GlobalFunc.SaveOutpTreatRecords(Nothing, stOut, stUser, Date.Now, New IHDOutpTreatList))
        Dim many As New IHDOutpTreatList
        many.AddRange(Enumerable.Range(1, 100).Select(Function(i) New IHDOutpTreat()))
        Assert.False(GlobalFunc.SaveOutpTreatRecords(Nothing, stOut, stUser, Date.Now, many))
    End Sub

    <Fact>
    Public Sub InsertDocOrderNumbersNewOrdersAfterTheHighestStoredOne()
        Dim store = FreshStore()
        ' The stored order is number 7; the two new orders take 8 and 9 and the later single order
        ' takes 10, so each call counts on from the highest number stored, its own earlier saves
        ' included.
        store.DocOrders.Add(New IHDDocOrder With {.strPatientID = "P005", .nVisitID = 1, .nOrderNo = 7, .nOrderSubNo = 1})
        Dim acts As New IHDActIndexInfoList
        Dim orders As New IHDDocOrderList From {New IHDDocOrder With {.strPatientID = "P005", .nVisitID = 1}, New IHDDocOrder With {.strPatientID = "P005", .nVisitID = 1}}
        Assert.True(GlobalFunc.InsertDocOrder(Nothing, orders, Date.Now, Nothing, Nothing, Nothing, acts))
        Dim more As New IHDDocOrderList From {New IHDDocOrder With {.strPatientID = "P005", .nVisitID = 1}}
        Assert.True(GlobalFunc.InsertDocOrder(Nothing, more, Date.Now, Nothing, Nothing, Nothing, acts))
        CIHDStore.Load(CIHDStore.FilePath)
        Assert.Equal({7, 8, 9, 10}, CIHDStore.Data.DocOrders.Select(Function(o) o.nOrderNo.Value).ToArray())
    End Sub

    <Fact>
    Public Sub UpdatePatIllStatusAndNurseLevelChangesTheStoredInPatient()
        Patient(FreshStore(), "P006", 1)
        ' Condition 病危 and level 特护 are written as the matching enum values, 特护 becoming 特级护理.
        Assert.True(GlobalFunc.UpdatePatIllStatusAndNurseLevel(Nothing, "P006", "病危", "特护"))
        Dim info As New IHDInPatBasicInfo
        GlobalType.IHDObject.clsPatientInfoAdmin.GetInPatBasicInfo("", New IHDInPatQry With {.strPatientID = "P006"}, info)
        Assert.Equal(IHDEnumPatientStatus.病危, info.ePatCondition)
        Assert.Equal(IHDEnumNursingClass.特级护理, info.eNursingClass)
        ' The Roman-numeral spelling of a level is written too.
        Assert.True(GlobalFunc.UpdatePatIllStatusAndNurseLevel(Nothing, "P006", "", "Ⅱ级护理"))
        GlobalType.IHDObject.clsPatientInfoAdmin.GetInPatBasicInfo("", New IHDInPatQry With {.strPatientID = "P006"}, info)
        Assert.Equal(IHDEnumNursingClass.二级护理, info.eNursingClass)
        ' Unknown spellings leave both as they were; nothing to change returns False.
        Assert.True(GlobalFunc.UpdatePatIllStatusAndNurseLevel(Nothing, "P006", "危重", "四级"))
        GlobalType.IHDObject.clsPatientInfoAdmin.GetInPatBasicInfo("", New IHDInPatQry With {.strPatientID = "P006"}, info)
        Assert.Equal(IHDEnumPatientStatus.病危, info.ePatCondition)
        Assert.False(GlobalFunc.UpdatePatIllStatusAndNurseLevel(Nothing, "P006", "", ""))
        ' A patient not in hospital is a server error, and the update fails.
        Assert.False(GlobalFunc.UpdatePatIllStatusAndNurseLevel(Nothing, "P999", "病重", ""))
    End Sub

    <Fact>
    Public Sub GetIsInHospitalAndMRCommitStatusFollowTheStore()
        Dim store = FreshStore()
        Patient(store, "P007", 4)
        Dim bIn As Boolean
        ' Visit 4 is the stored in-patient visit, so the patient counts as in hospital; visit 3
        ' succeeds but reports not in hospital, and visit 0 fails.
        Assert.True(GlobalFunc.GetIsInHospitalStatus("P007", 4, bIn))
        Assert.True(bIn)
        Assert.True(GlobalFunc.GetIsInHospitalStatus("P007", 3, bIn))
        Assert.False(bIn)
        Assert.False(GlobalFunc.GetIsInHospitalStatus("P007", 0, bIn))
        Assert.True(GlobalFunc.GetIsInHospitalStatus(Date.Now, bIn))
        Assert.True(bIn)
        Dim bCommit As Boolean
        ' For past visit 3 with no status row the record counts as committed; adding a 病例登记 row
        ' turns that to not committed.
        Assert.True(GlobalFunc.GetMRCommitStatus("P007", 3, bCommit))
        Assert.True(bCommit)
        store.MRIndexStatuses.Add(New CIHDMRIndexStatusRow With {.strPatientID = "P007", .nVisitID = 3, .eStatus = IHDEnumMRIndexStatus.病例登记})
        Assert.True(GlobalFunc.GetMRCommitStatus("P007", 3, bCommit))
        Assert.False(bCommit)
    End Sub

    <Fact>
    Public Sub SetMSLoginInfoRegistersTheClientUnderTheUsersDepartmentOrWard()
        Dim store = FreshStore()
        ' A user with a department registers under its name and a user without one under the ward
        ' name; clients keep the order they were registered in.
        GlobalFunc.SetMSLoginInfo(Nothing, New GlobalType.Struct_UserInfo With {.strDBUser = "doc1", .strDeptName = "内科"})
        GlobalFunc.SetMSLoginInfo(Nothing, New GlobalType.Struct_UserInfo With {.strDBUser = "nurse1", .strWardName = "一病区"})
        Assert.Equal({"doc1:内科", "nurse1:一病区"}, store.Clients.Select(Function(c) c.Code & ":" & c.Dept).ToArray())
        Dim dtNow As Date
        ' The server time must lie within one minute of the local clock.
        Assert.True(GlobalFunc.GetSystemDateTime(dtNow))
        Assert.InRange(dtNow, Date.Now.AddMinutes(-1), Date.Now.AddMinutes(1))
    End Sub

    <Fact>
    Public Sub TraceRecordClassClosesAnOpenBusinessBeforeStartingTheNext()
        Dim store = FreshStore()
        ' Starting business 10 while 6 is open closes 6 as successful although no EndBusiness was
        ' called for it; the first EndBusiness(False) closes 10 as failed, and the second logs
        ' nothing more.
        GlobalType.TraceRecordClass.BeginBusiness(6, "P008")
        GlobalType.TraceRecordClass.BeginBusiness(10, "P008")
        GlobalType.TraceRecordClass.EndBusiness(False)
        GlobalType.TraceRecordClass.EndBusiness(False)
        Assert.Equal({"6:True", "10:False"}, store.BusinessLogs.Select(Function(l) l.nBusinessType & ":" & l.bSuccessed.ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub UpdateRemindWritesTheActsAndTheirEMRReminders()
        Dim store = FreshStore()
        ' A 24-hour time line for the ADM_RECORD record type sets when the reminder falls due.
        store.TimeLines.Add(New IHDTimeLine With {.strEMRTypeID = "ADM_RECORD", .nEMRRecTimeLine = 24})
        Dim updated As IHDActIndexInfoList = Nothing
        ' The handler is kept in a variable so the Finally block removes exactly this one from the
        ' shared event and leaves no handler behind for later code.
        Dim handler As GlobalFunc.ActUpdatedEventHandler = Sub(list) updated = list
        AddHandler GlobalFunc.ActUpdated, handler
        Try
            Dim dtAct As New Date(2024, 3, 1, 8, 0, 0)
            ' The 300-character title shows the stored copy being cut to 250.
            Dim acts As New IHDActIndexInfoList From {New IHDActIndexInfo With {.strActCode = "DISCHARGE", .strActSubClassCode = "ADM_RECORD", .strActKeyWord = "出院记录",
                .strObjectID = "P009", .nVisitID = 2, .dtActTime = dtAct, .strIndex1 = "赵医生", .strActTitle = New String("长"c, 300)}}
            GlobalFunc.UpdateRemind(acts, Nothing, True)
            ' The list raised by ActUpdated holds the very object that was stored.
            Assert.Same(updated(0), store.ActIndexInfos(0))
            Assert.Equal(250, store.ActIndexInfos(0).strActTitle.Length)
            Dim r = store.Reminds.Single()
            ' The reminder goes to the user named in strIndex1 and falls due 24 hours after the
            ' act time.
            Assert.Equal("赵医生", r.strRemindUserName)
            Assert.Equal(dtAct.AddHours(24), r.dtRemindDateTime.Value)
            ' Updating the same act replaces it instead of adding another.
            GlobalFunc.UpdateRemind(acts, Nothing, False)
            Assert.Single(store.ActIndexInfos)
        Finally
            RemoveHandler GlobalFunc.ActUpdated, handler
        End Try
    End Sub

    <Fact>
    Public Sub AServerErrorSurfacesAsCIHDWSExceptionWithItsMessage()
        FreshStore()
        ' GetCodeConfig for the 膳食 index throws CIHDWSException after FreshStore.
        Dim ex = Assert.Throws(Of CIHDWSException)(Sub() GlobalType.IHDObject.clsDictAdmin.GetCodeConfig(IHDEnumOuterCodingIndex.膳食, New IHDCodeConfig))
        Dim strText As String = GlobalFunc.GetIHDWSExceptionString(ex)
        ' The formatted text carries the exception's message after 错误信息： and ends that part with a
        ' carriage return; Nothing gives an empty string.
        Assert.Contains("错误信息：" & ex.Message & Chr(13), strText)
        Assert.Equal("", GlobalFunc.GetIHDWSExceptionString(Nothing))
    End Sub
End Class

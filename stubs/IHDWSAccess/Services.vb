' Stand-in for IHDWSAccess, the hospital server's service client, which can't be had: the CIHD*
' service objects CommonLib builds, each doing its work on the in-process store (Store.vb), with
' only the members CommonLib calls.
Imports EMRS.DataModel
Imports IHDMessage.DataModel

Namespace IHDWSAccess
    ''' <summary>The logged-in user's session that every service object is given.</summary>
    Public Class CIHDUserSession
    End Class

    ''' <summary>What every service object holds: the session it was made with.</summary>
    Public MustInherit Class CIHDService
        Protected ReadOnly m_clsUserSession As CIHDUserSession

        Protected Sub New(ByVal clsUserSession As CIHDUserSession)
            m_clsUserSession = clsUserSession
        End Sub

        Protected Shared ReadOnly Property Store As CIHDStoreData
            Get
                Return CIHDStore.Data
            End Get
        End Property
    End Class

    Public Class CIHDBase
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession, ByVal strParam As String)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDBedAdmin
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        Public Sub SearchBedInfoList(ByVal bedInfoQry As IHDBedInfoQry, ByRef bedInfoLst As IHDBedInfoList)
            CIHDStore.Fill(bedInfoLst, CIHDStore.Find(Store.BedInfos, bedInfoQry))
        End Sub
    End Class

    Public Class CIHDBusinessLog
        Inherits CIHDService
        Private m_clsCurrent As CIHDBusinessLogRow

        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        ''' <summary>Opens a log entry for a piece of business on a patient.</summary>
        Public Sub BeginBusiness(ByVal nBusinessType As Integer, ByVal strPatientID As String)
            m_clsCurrent = New CIHDBusinessLogRow With {.nBusinessType = nBusinessType, .strPatientID = strPatientID, .dtBegin = Date.Now}
            Store.BusinessLogs.Add(m_clsCurrent)
            CIHDStore.Save()
        End Sub

        ''' <summary>Closes the entry opened last with its outcome.</summary>
        Public Sub EndBusiness(ByVal bSuccessed As Boolean)
            If m_clsCurrent Is Nothing Then Throw New CIHDWSException("没有进行中的业务")
            m_clsCurrent.dtEnd = Date.Now
            m_clsCurrent.bSuccessed = bSuccessed
            m_clsCurrent = Nothing
            CIHDStore.Save()
        End Sub
    End Class

    Public Class CIHDClinicalPathway
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        ''' <summary>The pathway status of a visit; left as it was where the visit is on no pathway.</summary>
        Public Sub QueryPatientPathwayStatus(ByVal strPatientID As String, ByVal strVisitID As String, ByRef strStatus As String)
            Dim row As CIHDPathwayStatusRow = Store.PathwayStatuses.FirstOrDefault(Function(r) r.strPatientID = strPatientID AndAlso r.strVisitID = strVisitID)
            If row IsNot Nothing Then strStatus = row.strStatus
        End Sub
    End Class

    Public Class CIHDConfigAdmin
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        Public Sub GetClinicIndexDeptInfo(ByRef lstClinicIndex As IHDDictAndLength)
            CIHDStore.CopyTo(Store.ClinicIndexDepts, lstClinicIndex)
        End Sub

        ''' <summary>The drug dictionary of a drug stock; an unknown stock gives an empty dictionary.</summary>
        Public Sub GetDrugStockInfo(ByVal strDrugStock As String, ByRef lstDrugStock As IHDDictAndLength)
            Dim row As CIHDDrugStockRow = Store.DrugStocks.FirstOrDefault(Function(r) r.strDrugStock = strDrugStock)
            CIHDStore.CopyTo(If(row Is Nothing, New IHDDictAndLength With {.clsListDict = New List(Of IHDDict)}, row.clsDict), lstDrugStock)
        End Sub

        Public Sub GetClinicVSCharge(ByVal strChargeType As String, ByVal eClinicItemClass As IHDEnumClinicItemClass, ByVal strItemCode As String, ByRef hClinicVSChargeList As IHDClinicVSChargeList)
            CIHDStore.Fill(hClinicVSChargeList, From r In Store.ClinicVSCharges
                                                Where r.strChargeType = strChargeType AndAlso r.eClinicItemClass = eClinicItemClass AndAlso r.strItemCode = strItemCode
                                                Select r.clsCharge)
        End Sub
    End Class

    Public Class CIHDDiagTreatAdmin
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        ''' <summary>The next outpatient order serial number: one above the highest stored.</summary>
        Public Sub FetchNewOutpOrderSeriesNo(ByRef strSerialNO As String)
            Dim nMax As Long = 0
            For Each strNo As String In Store.OutpOrders.Select(Function(o) o.strSerialNO).Concat(Store.OutpTreats.Select(Function(t) t.strSerialNO))
                Dim n As Long
                If Long.TryParse(strNo, n) AndAlso n > nMax Then nMax = n
            Next
            strSerialNO = (nMax + 1).ToString("D10")
        End Sub

        Public Sub InsertOutpTreatList(ByVal oListTreatment As IHDOutpTreatList)
            If oListTreatment Is Nothing OrElse oListTreatment.Any(Function(t) String.IsNullOrEmpty(t.strSerialNO)) Then Throw New CIHDWSException("处置记录缺少流水号")
            Store.OutpTreats.AddRange(oListTreatment)
            CIHDStore.Save()
        End Sub

        Public Sub InsertOutpOrders(ByVal clsOutpOrder As IHDOutpOrder)
            If clsOutpOrder Is Nothing OrElse String.IsNullOrEmpty(clsOutpOrder.strSerialNO) OrElse String.IsNullOrEmpty(clsOutpOrder.strPatientID) Then Throw New CIHDWSException("处方主记录缺少流水号或病人ID")
            Store.OutpOrders.Add(clsOutpOrder)
            CIHDStore.Save()
        End Sub

        ''' <summary>The clinic records that fit the query; returns 0 when some were found, else 1.</summary>
        Public Function GetClinicRecords(ByVal strHospitalID As String, ByVal hClinicRecListQry As IHDClinicRecQry, ByRef hClinicRecList As IHDClinicRecList) As Integer
            CIHDStore.Fill(hClinicRecList, CIHDStore.Find(Store.ClinicRecs, hClinicRecListQry))
            Return If(hClinicRecList.Count > 0, 0, 1)
        End Function

        ''' <summary>The prescriptions of every visit (date and number) in the query list.</summary>
        Public Sub SearchOutpPrescs(ByVal lPreOrdPrescQryList As IHDPrescsQryList, ByRef lstOutpFees As IHDOutpPrescList)
            If lPreOrdPrescQryList Is Nothing Then Throw New CIHDWSException("查询条件为空")
            CIHDStore.Fill(lstOutpFees, Store.OutpPrescs.Where(Function(p) lPreOrdPrescQryList.Any(Function(q) CIHDStore.Matches(q, p))))
        End Sub
    End Class

    Public Class CIHDDictAdmin
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        ''' <summary>Fills the given config with a stored dictionary; an unknown dictionary raises CIHDWSException.</summary>
        Public Sub GetCodeConfig(ByVal eOuterCodingIndex As IHDEnumOuterCodingIndex, ByRef clsCodeConfig As IHDCodeConfig)
            Dim row As CIHDDictionaryRow = Store.Dictionaries.FirstOrDefault(Function(r) r.eOuterCodingIndex = eOuterCodingIndex)
            If row Is Nothing Then Throw New CIHDWSException("字典不存在：" & eOuterCodingIndex.ToString())
            CIHDStore.CopyTo(row.clsCodeConfig, clsCodeConfig)
        End Sub

        Public Sub GetDBSysDate(ByRef dtToday As DateTime)
            dtToday = DateTime.Now
        End Sub

        Public Sub SearchDeptList(ByVal deptInfoQry As IHDDeptInfoQry, ByRef clsListDeptInfo As IHDDeptInfoList)
            CIHDStore.Fill(clsListDeptInfo, CIHDStore.Find(Store.DeptInfos, deptInfoQry))
        End Sub
    End Class

    Public Class CIHDDrug
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        ''' <summary>The stock entries of a drug in a storage; returns 0 when it can be supplied, 1 when not.</summary>
        Public Function GetDrugMixedInfo(ByVal mQry As IHDDrugInfoQry, ByRef lstDrugInfoMixed As IHDDrugMixedInfoList) As Integer
            CIHDStore.Fill(lstDrugInfoMixed, CIHDStore.Find(Store.DrugMixedInfos, mQry))
            Return If(lstDrugInfoMixed.Count > 0, 0, 1)
        End Function
    End Class

    Public Class CIHDMessage
        ''' <summary>Registers a client with the message service; a client without a code is refused.</summary>
        Public Function ClientEnter(ByVal clsClientInfo As IHDClientInfo) As Boolean
            If clsClientInfo Is Nothing OrElse String.IsNullOrEmpty(clsClientInfo.Code) Then Return False
            CIHDStore.Data.Clients.RemoveAll(Function(c) c.Code = clsClientInfo.Code)
            CIHDStore.Data.Clients.Add(clsClientInfo)
            CIHDStore.Save()
            Return True
        End Function
    End Class

    Public Class CIHDOrderDisp
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        ''' <summary>The highest order number of a visit, 0 where it has none.</summary>
        Public Sub GetPatMaxDocOrderNo(ByVal strPatientID As String, ByVal nVisitID As Integer, ByRef nMaxOrderNo As Integer)
            nMaxOrderNo = Store.DocOrders.Where(Function(o) o.strPatientID = strPatientID AndAlso o.nVisitID.GetValueOrDefault = nVisitID) _
                                         .Select(Function(o) o.nOrderNo.GetValueOrDefault).DefaultIfEmpty(0).Max()
        End Sub

        ''' <summary>Stores new doctor orders; an order already stored under its number is refused.</summary>
        Public Sub InsertDoctorOrderList(ByVal clsListInsertDocOrder As IHDDocOrderList)
            For Each o As IHDDocOrder In clsListInsertDocOrder
                If String.IsNullOrEmpty(o.strPatientID) OrElse o.nVisitID Is Nothing OrElse o.nOrderNo Is Nothing Then Throw New CIHDWSException("医嘱缺少病人、就诊或医嘱号")
                If Store.DocOrders.Any(Function(s) s.strPatientID = o.strPatientID AndAlso Nullable.Equals(s.nVisitID, o.nVisitID) AndAlso Nullable.Equals(s.nOrderNo, o.nOrderNo) AndAlso Nullable.Equals(s.nOrderSubNo, o.nOrderSubNo)) Then
                    Throw New CIHDWSException("医嘱号重复：" & o.nOrderNo.ToString())
                End If
            Next
            Store.DocOrders.AddRange(clsListInsertDocOrder)
            CIHDStore.Save()
        End Sub
    End Class

    Public Class CIHDPatientInfo
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        ''' <summary>Fills the given object with the in-patient record that fits the query; it stays empty where none does.</summary>
        Public Sub GetInPatBasicInfo(ByVal strHospitalID As String, ByVal hInPatQry As IHDInPatQry, ByRef hInPatBasicInfo As IHDInPatBasicInfo)
            Dim found As IHDInPatBasicInfo = CIHDStore.Find(Store.InPatBasicInfos, hInPatQry).FirstOrDefault()
            If found IsNot Nothing Then CIHDStore.CopyTo(found, hInPatBasicInfo)
        End Sub

        ''' <summary>Writes an in-patient record back over the stored one of the same patient.</summary>
        Public Sub UpdateInPatBasicInfo(ByVal clsInPatBasicInfo As IHDInPatBasicInfo)
            Dim stored As IHDInPatBasicInfo = Store.InPatBasicInfos.FirstOrDefault(Function(p) clsInPatBasicInfo IsNot Nothing AndAlso p.strPatientID = clsInPatBasicInfo.strPatientID)
            If stored Is Nothing Then Throw New CIHDWSException("在院病人不存在")
            CIHDStore.CopyTo(clsInPatBasicInfo, stored)
            CIHDStore.Save()
        End Sub

        Public Sub GetPatBasicInfo(ByVal hPatBasicInfoQry As IHDPatBasicQry, ByRef hPatBasicInfoList As IHDPatBasicInfoList)
            CIHDStore.Fill(hPatBasicInfoList, CIHDStore.Find(Store.PatBasicInfos, hPatBasicInfoQry))
        End Sub

        Public Sub GetPatVisitInfo(ByVal strHospitalID As String, ByVal hPatVisitInfoQry As IHDPatVisitQry, ByRef hPatVisitInfoList As IHDPatVisitInfoList)
            CIHDStore.Fill(hPatVisitInfoList, CIHDStore.Find(Store.PatVisitInfos, hPatVisitInfoQry))
        End Sub
    End Class

    Public Class CIHDRecord
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        ''' <summary>The medical record index status of a visit; Nothing where none is stored.</summary>
        Public Sub GetMRIndexStatus(ByVal strPatientID As String, ByVal nVisitID As Integer, ByRef eMRIndexStatus As Nullable(Of IHDEnumMRIndexStatus))
            Dim row As CIHDMRIndexStatusRow = Store.MRIndexStatuses.FirstOrDefault(Function(r) r.strPatientID = strPatientID AndAlso r.nVisitID = nVisitID)
            eMRIndexStatus = If(row Is Nothing, New Nullable(Of IHDEnumMRIndexStatus)(), row.eStatus)
        End Sub
    End Class

    Public Class CIHDRemind
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        Public Sub GetEMRTimeLine(ByVal strEMRTypeID As String, ByRef IHDEMRDictList As IHDTimeLineList)
            CIHDStore.Fill(IHDEMRDictList, Store.TimeLines.Where(Function(t) t.strEMRTypeID = strEMRTypeID))
        End Sub
    End Class

    Public Class CIHDWaitQueueAdmin
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub

        ''' <summary>The waiting-queue entries of a visit number registered from dtVisitDateFrom up to (not including) dtVisitDateTo.</summary>
        Public Sub SearchWaitQueueInfoList(ByVal hWaitQueueInfoQry As IHDWaitQueueQry, ByRef hWaitQueueInfoList As IHDWaitQueueInfoList)
            CIHDStore.Fill(hWaitQueueInfoList, Store.WaitQueueInfos.Where(Function(w) Nullable.Equals(w.nVisitNO, hWaitQueueInfoQry.nVisitNO) AndAlso w.dtVisitDate.HasValue AndAlso
                                                                          w.dtVisitDate.Value >= hWaitQueueInfoQry.dtVisitDateFrom AndAlso w.dtVisitDate.Value < hWaitQueueInfoQry.dtVisitDateTo))
        End Sub
    End Class

    ''' <summary>The index of a patient's activities (acts).</summary>
    Public Class CIHDActIndex
        ''' <summary>Adds the acts, replacing a stored act of the same code, object and indexes.</summary>
        Public Sub UpdateActIndexList(ByVal clsActList As IHDActIndexInfoList)
            For Each a As IHDActIndexInfo In clsActList
                CIHDStore.Data.ActIndexInfos.RemoveAll(Function(s) s.strActCode = a.strActCode AndAlso s.strObjectID = a.strObjectID AndAlso s.strIndex1 = a.strIndex1 AndAlso s.strIndex2 = a.strIndex2)
                CIHDStore.Data.ActIndexInfos.Add(a)
            Next
            CIHDStore.Save()
        End Sub
    End Class

    ''' <summary>The reminders raised by activities.</summary>
    Public Class CIHDActRemind
        ''' <summary>Adds the reminders, replacing a stored one of the same patient, visit and remind index.</summary>
        Public Sub UpdateRemindList(ByVal clsRemindList As IHDRemindList)
            For Each r As IHDRemind In clsRemindList
                If String.IsNullOrEmpty(r.strPatientID) Then Throw New CIHDWSException("提醒缺少病人ID")
                CIHDStore.Data.Reminds.RemoveAll(Function(s) s.strPatientID = r.strPatientID AndAlso Nullable.Equals(s.nVisitID, r.nVisitID) AndAlso s.strRemindIndex = r.strRemindIndex)
                CIHDStore.Data.Reminds.Add(r)
            Next
            CIHDStore.Save()
        End Sub
    End Class

    ' The service objects below are built by CommonLib, which calls none of their members.

    Public Class CIHDADT
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDBlood
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDChargeInfo
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDDataBrowse
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDDiagInfo
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDDoctorAdmin
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDExam
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDNurseDisp
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDOperation
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDOrderPrice
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDOutpPresc
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDPatMedrec
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDPresc
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDStatInfo
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDSystemPolicy
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDTempletAdmin
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDTest
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDToRegister
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class

    Public Class CIHDUserAdmin
        Inherits CIHDService
        Public Sub New(ByVal clsUserSession As CIHDUserSession)
            MyBase.New(clsUserSession)
        End Sub
    End Class
End Namespace

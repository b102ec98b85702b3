' Stand-in for the hospital server's data model (EMRS.DataModel, IHDMessage.DataModel and
' BodyTempratureControl), outside assemblies that can't be had: the data classes, lists and enums
' CommonLib uses, with only the members it uses. They round-trip through XmlSerializer, because the
' server stand-in (IHDWSAccess) keeps its store in an XML file.

Namespace EMRS.DataModel
    Public Enum IHDEnumChargeItemClass
        药品
        中药
        化验
        检查
        治疗
        手术
        麻醉
        血费
        材料
        床位
        护理
        膳食
        其它
        西药
        成药
    End Enum

    Public Enum IHDEnumClinicItemClass
        处置
        护理
        膳食
        检查
        检验
        手术
        麻醉
        其他
        药物
    End Enum

    Public Enum IHDEnumDeptClinicAttr
        Clinic
    End Enum

    Public Enum IHDEnumDeptOutpOrInp
        Inpatient
    End Enum

    Public Enum IHDEnumMRIndexStatus
        病例登记
    End Enum

    Public Enum IHDEnumNursingClass
        特级护理
        一级护理
        二级护理
        三级护理
    End Enum

    Public Enum IHDEnumOperationResultStatus
        申请取消
        申请失败
        收到申请
        手术申请中
        取消失败
        进入手术室
        手术中
        手术取消
        手术结束
        其它
        已预约
        取消中
        手术已确认
        离开手术室
        进入复苏室
        离开复苏室
    End Enum

    Public Enum IHDEnumOrderClass
        药疗
        中药
        处置
        护理
        膳食
        检查
        检验
        手术
        麻醉
        其他
    End Enum

    Public Enum IHDEnumOrderRepeatIndicator
        临时
        长期
    End Enum

    Public Enum IHDEnumOrderStatus
        已停止
        已执行
    End Enum

    Public Enum IHDEnumOuterCodingIndex
        西药1
        中成药
        化验费
        检查费
        治疗费
        手术费
        一般诊疗
        血费
        材料费
        床位
        护理费
        膳食费
        其他
        治疗
        化验
        中医治疗
        检查
        估价材料
        手术
        膳食
    End Enum

    Public Enum IHDEnumPatAdmCondition
        病危
        病重
        一般
    End Enum

    Public Enum IHDEnumPatientStatus
        病危
        病重
        一般
    End Enum

    Public Enum IHDEnumRemindType
        电子病历文件提醒
    End Enum

    Public Enum IHDEnumResultStatus
        申请取消
        收到申请
        申请中
        已到检
        执行取消
        完成报告
        其他
        已执行
        执行中
        初步报告
        已预约
        确认报告
        申请失败
        取消中
        取消失败
    End Enum

    Public Enum IHDEnumWaitQueueState
        候诊
        inDiagnose
    End Enum

    Public Class IHDActIndexInfo
        Public Property strActTitle As String
        Public Property strActLocation As String
        Public Property strActDepict As String
        Public Property strActStatusDepict As String
        Public Property strObjectID As String
        Public Property dtActTime As Nullable(Of Date)
        Public Property dtVisitDate As Nullable(Of Date)
        Public Property nVisitID As Nullable(Of Integer)
        Public Property strActCode As String
        Public Property strIndex1 As String
        Public Property strActSubClassCode As String
        Public Property strActKeyWord As String
        Public Property strActStatusCode As String
        Public Property strObject As String
        Public Property strSubjectID As String
        Public Property strSubject As String
        Public Property strIndex2 As String
        Public Property dtActRecordTime As Date
        Public Property dtActLastModifyTime As Date
    End Class

    Public Class IHDActIndexInfoList
        Inherits List(Of IHDActIndexInfo)
    End Class

    Public Class IHDActIndexTempList
    End Class

    Public Class IHDBedInfo
        Public Property chBedStatus As Nullable(Of Char)
        Public Property nBedNo As Integer
        Public Property strWardCode As String
        Public Property strBedLabel As String
    End Class

    Public Class IHDBedInfoList
        Inherits List(Of IHDBedInfo)
    End Class

    Public Class IHDBedInfoQry
        Public Property strWardCode As String
        Public Property strBedLabel As String
        Public Property bSkipDataFilter As Boolean
    End Class

    Public Class IHDCancelSubmitMrRec
        Public Property strInpNo As String
        Public Property strPatientId As String
        Public Property strPatientName As String
        Public Property strSubmitDept As String
        Public Property strSubmitDoctor As String
        Public Property strOperator As String
    End Class

    Public Class IHDCancelSubmitMrRecList
        Inherits List(Of IHDCancelSubmitMrRec)
    End Class

    Public Class IHDClinicRec
        Public Property dtRegisteringDate As Date
        Public Property dtVisitDate As Nullable(Of Date)
        Public Property nAge As Integer
        Public Property nVisitNO As Nullable(Of Integer)
        Public Property nSerialNO As Integer
        Public Property strChargeType As String
        Public Property strClinicType As String
        Public Property strDeptName As String
        Public Property strIdentity As String
        Public Property strInsuranceType As String
        Public Property strName As String
        Public Property strPatientID As String
        Public Property strVisitDept As String
        Public Property strSex As String
        Public Property strDoctor As String
    End Class

    Public Class IHDClinicRecList
        Inherits List(Of IHDClinicRec)
    End Class

    Public Class IHDClinicRecQry
        Public Property dtVisitDate As Nullable(Of Date)
        Public Property nVisitNO As Nullable(Of Integer)
        Public Property strPatientID As String
        Public Property strName As String
    End Class

    Public Class IHDClinicVSCharge
        Public Property dBasicPrice As Nullable(Of Decimal)
        Public Property nAmount As Nullable(Of Integer)
        Public Property dPriceout As Nullable(Of Decimal)
    End Class

    Public Class IHDClinicVSChargeList
        Inherits List(Of IHDClinicVSCharge)
    End Class

    Public Class IHDCodeConfig
        Public Property nOuterCodeLength As Nullable(Of Integer)
        Public Property clsListItemInfo As List(Of IHDItemInfo)
    End Class

    Public Class IHDDeleteRemind
        Public Property dtStartDateTime As Nullable(Of Date)
        Public Property eListRemindType As List(Of IHDEnumRemindType)
        Public Property nListVisitID As List(Of Integer)
        Public Property strPatientID As String
        Public Property strRemindIndex As String
        Public Property lRemindID As Nullable(Of Long)
    End Class

    Public Class IHDDeptInfo
        Public Property strDeptCode As String
        Public Property strDeptName As String
        Public Property eDeptClinicAttr As IHDEnumDeptClinicAttr
        Public Property eDeptOutpOrInp As IHDEnumDeptOutpOrInp
    End Class

    Public Class IHDDeptInfoList
        Inherits List(Of IHDDeptInfo)
    End Class

    Public Class IHDDeptInfoQry
        Public Property eDeptClinicAttr As IHDEnumDeptClinicAttr
        Public Property eDeptOutpOrInp As IHDEnumDeptOutpOrInp
    End Class

    Public Class IHDDict
        Public Property strInputCode As String
        Public Property strItemName As String
        Public Property strItemCode As String
    End Class

    Public Class IHDDictAndLength
        Public Property clsListDict As List(Of IHDDict)
        Public Property nOuterCodeLength As Nullable(Of Integer)
    End Class

    Public Class IHDDocOrder
        Public Property dDosage As Nullable(Of Decimal)
        Public Property strDosageUnits As String
        Public Property strFrequency As String
        Public Property strAdministration As String
        Public Property eRepeatIndicator As Nullable(Of IHDEnumOrderRepeatIndicator)
        Public Property strFreqDetail As String
        Public Property nDrugBillingAttr As Nullable(Of Integer)
        Public Property strPatientID As String
        Public Property nVisitID As Nullable(Of Integer)
        Public Property nOrderNo As Nullable(Of Integer)
        Public Property nOrderSubNo As Nullable(Of Integer)
    End Class

    Public Class IHDDocOrderList
        Inherits List(Of IHDDocOrder)
    End Class

    Public Class IHDDrugInfoQry
        Public Property strDrugCode As String
        Public Property strStorage As String
    End Class

    Public Class IHDDrugMixedInfo
        Public Property strFirmID As String
        Public Property strPriceDrugSpec As String
        Public Property strUnits As String
        Public Property strDrugCode As String
        Public Property strStorage As String
    End Class

    Public Class IHDDrugMixedInfoList
        Inherits List(Of IHDDrugMixedInfo)
    End Class

    Public Class IHDExecuteOrder
    End Class

    Public Class IHDGroupOrderList
    End Class

    Public Class IHDInHosPresc
        Public Property clsListPrescItem As Object
        Public Property dtPrescDate As Date
        Public Property nPrescSource As Integer
        Public Property nPrescType As Integer
        Public Property nRepetition As Integer
        Public Property nVisitId As Integer
        Public Property strDispensary As String
        Public Property strDispensaryName As String
        Public Property strExecuteStatus As String
        Public Property strMemo As String
        Public Property strOrderNo As String
        Public Property strPatientId As String
        Public Property strPrescAttr As String
        Public Property strPrescNo As String
        Public Property strPrescRibedByDept As String
        Public Property strPrescRibedByDoct As String
    End Class

    Public Class IHDInHosPrescList
        Inherits List(Of IHDInHosPresc)
    End Class

    Public Class IHDInHospitalOrderList
    End Class

    Public Class IHDInPatBasicInfo
        Public Property eNursingClass As IHDEnumNursingClass
        Public Property ePatCondition As IHDEnumPatientStatus
        Public Property strDoctorInCharge As String
        Public Property nVisitID As Nullable(Of Integer)
        Public Property nBedNo As Integer
        Public Property strBedLabel As String
        Public Property strDeptCode As String
        Public Property strDiagnosis As String
        Public Property strWardCode As String
        Public Property strInpNo As String
        Public Property strMaritalStatus As String
        Public Property strOccupation As String
        Public Property strServiceAgency As String
        Public Property dPrepayments As Decimal
        Public Property dTotalCharges As Decimal
        Public Property dTotalCosts As Decimal
        Public Property dtAdmissionDateTime As Date
        Public Property dtAdmWardDateTime As Date
        Public Property dtOperatingDate As Date
        Public Property dtBirthDate As Nullable(Of Date)
        Public Property strAlergyDrugs As String
        Public Property dBodyHeight As Decimal
        Public Property dBodyWeight As Decimal
        Public Property chMaritalStatusCode As Nullable(Of Char)
        Public Property strOccupationName As String
        Public Property strDeptName As String
        Public Property strWardCodeName As String
        Public Property strPatientClass As String
        Public Property strPatientClassName As String
        Public Property strPatientID As String
    End Class

    Public Class IHDInPatQry
        Public Property strPatientID As String
        Public Property strWardCode As String
        Public Property nBedNo As Integer
    End Class

    Public Class IHDInpPresc
        Public Property eChargeItemClass As IHDEnumChargeItemClass
        Public Property dAmount As Decimal
        Public Property dCharges As Decimal
        Public Property dCosts As Decimal
        Public Property dDosage As Nullable(Of Decimal)
        Public Property eChargeIndicator As Object
        Public Property nItemNo As Integer
        Public Property nPrescNo As Integer
        Public Property nProvidedIndicator As Integer
        Public Property nRepetition As Integer
        Public Property nVisitId As Integer
        Public Property strAdministration As String
        Public Property strDispensary As String
        Public Property strDispensaryName As String
        Public Property strDosageUnits As String
        Public Property strDrugCode As String
        Public Property strDrugNmae As String
        Public Property strDrugSpec As String
        Public Property strFirmId As String
        Public Property strFrequency As String
        Public Property strMemo As String
        Public Property strPrescClass As String
        Public Property strPrescId As String
        Public Property strPatientId As String
        Public Property strUnits As String
    End Class

    Public Class IHDInpPrescList
        Inherits List(Of IHDInpPresc)
    End Class

    Public Class IHDItemInfo
        Public Property strItemName As String
        Public Property strInputCode As String
        Public Property strItemCode As String
    End Class

    Public Class IHDMediaLibraryInfo
    End Class

    Public Class IHDOrder
        Public Property dDosage As Nullable(Of Decimal)
        Public Property strDosageUnits As String
        Public Property strAdministration As String
        Public Property eRepeatIndicator As Nullable(Of IHDEnumOrderRepeatIndicator)
        Public Property strFreqDetail As String
        Public Property nDrugBillingAttr As Nullable(Of Integer)
        Public Property nOrderNo As Nullable(Of Integer)
        Public Property dtStartDateTime As Nullable(Of Date)
        Public Property nOrderSubNo As Nullable(Of Integer)
        Public Property strPerformSchedule As String
        Public Property strPatientID As String
        Public Property nVisitID As Nullable(Of Integer)
        Public Property eOrderStatus As IHDEnumOrderStatus
        Public Property dtStopDateTime As Nullable(Of Date)
        Public Property dtStopOrderDateTime As Nullable(Of Date)
        Public Property strStopNurse As String
    End Class

    Public Class IHDOrderCostList
    End Class

    Public Class IHDOrderList
        Inherits List(Of IHDOrder)
    End Class

    Public Class IHDOrderSheetImage
        Public Property nStartPageNO As Nullable(Of Integer)
        Public Property nPageNo As Nullable(Of Integer)
        Public Property nStartLineNO As Nullable(Of Integer)
        Public Property nLineNo As Nullable(Of Integer)
    End Class

    Public Class IHDOutpOrder
        Public Property strSerialNO As String
        Public Property strPatientID As String
        Public Property strOrderedBy As String
        Public Property nVisitNO As Nullable(Of Integer)
        Public Property dtVisitDate As Nullable(Of Date)
        Public Property strDoctor As String
        Public Property dtOrderDate As Date
    End Class

    Public Class IHDOutpPresc
        Public Property dAmount As Nullable(Of Decimal)
        Public Property dCharges As Decimal
        Public Property dCost As Nullable(Of Decimal)
        Public Property dDosage As Nullable(Of Decimal)
        Public Property dtVisitDate As Nullable(Of Date)
        Public Property eChargeItemClass As Nullable(Of IHDEnumChargeItemClass)
        Public Property nChargeIndicator As Integer
        Public Property nItemNO As Integer
        Public Property nPrescNO As Nullable(Of Integer)
        Public Property nProvidedIndicator As Integer
        Public Property nRepetition As Nullable(Of Integer)
        Public Property nVisitNO As Nullable(Of Integer)
        Public Property strAdministration As String
        Public Property strDispensary As String
        Public Property strDispensaryName As String
        Public Property strDosageUnits As String
        Public Property strDrugCode As String
        Public Property strDrugName As String
        Public Property strDrugSpec As String
        Public Property strFirmID As String
        Public Property strFrequency As String
        Public Property strMeno As String
        Public Property strPrescClass As String
        Public Property strPrescID As String
        Public Property strSerialNO As String
        Public Property strUnits As String
    End Class

    Public Class IHDOutpPrescClass
        Public Property strPrescAlias As String
        Public Property strPrescClass As String
    End Class

    Public Class IHDOutpPrescClassList
        Inherits List(Of IHDOutpPrescClass)
    End Class

    Public Class IHDOutpPrescList
        Inherits List(Of IHDOutpPresc)
    End Class

    Public Class IHDOutpTreat
        Public Property strSerialNO As String
        Public Property nItemNO As Nullable(Of Integer)
        Public Property eClinicItemClass As Nullable(Of IHDEnumClinicItemClass)
        Public Property strItemCode As String
        Public Property dCost As Decimal
        Public Property dCharges As Decimal
        Public Property strItemName As String
        Public Property nAmount As Nullable(Of Integer)
    End Class

    Public Class IHDOutpTreatList
        Inherits List(Of IHDOutpTreat)
    End Class

    Public Class IHDPatBasicInfo
        Public Property strPatientID As String
        Public Property strName As String
        Public Property strNamePhonetic As String
        Public Property strSex As String
        Public Property strNation As String
        Public Property dtDateOfBirth As Nullable(Of Date)
        Public Property strBirthPlaceName As String
        Public Property strIdentity As String
        Public Property strChargeType As String
        Public Property strPhoneNumberHome As String
        Public Property strMailingAddress As String
        Public Property strZipCode As String
        Public Property strIDNO As String
        Public Property strNationCode As String
        Public Property strCityzenShipName As String
        Public Property strCityzenShip As String
        Public Property strUnitInContr As String
        Public Property strBirthPlace As String
        Public Property chSexCode As Nullable(Of Char)
    End Class

    Public Class IHDPatBasicInfoList
        Inherits List(Of IHDPatBasicInfo)
    End Class

    Public Class IHDPatBasicQry
        Public Property strPatientID As String
    End Class

    Public Class IHDPatDiagnosisList
    End Class

    Public Class IHDPatExamItem
        Public Property dCosts As Decimal
        Public Property strExamItem As String
    End Class

    Public Class IHDPatVisitInfo
        Public Property ePatAdmCondition As IHDEnumPatAdmCondition
        Public Property nVisitID As Nullable(Of Integer)
        Public Property strDoctorInCharge As String
        Public Property strInpNo As String
        Public Property strMaritalStatus As String
        Public Property strOccupation As String
        Public Property strServiceAgency As String
        Public Property dTotalPayments As Decimal
        Public Property dTotalCosts As Decimal
        Public Property dtAdmissionDateTime As Date
        Public Property dtDischargeDateTime As Nullable(Of Date)
        Public Property strDeptDischargeFrom As String
        Public Property strDeptDischargeFromName As String
        Public Property dtDateOfBirth As Nullable(Of Date)
        Public Property strAlergyDrugs As String
        Public Property dBodyHeight As Decimal
        Public Property dBodyWeight As Decimal
        Public Property strMaritalStatusCode As String
        Public Property strOccuPationName As String
        Public Property strPatientClass As String
        Public Property strPatientID As String
    End Class

    Public Class IHDPatVisitInfoList
        Inherits List(Of IHDPatVisitInfo)
    End Class

    Public Class IHDPatVisitQry
        Public Property strPatientID As String
        Public Property nVisitID As Nullable(Of Integer)
    End Class

    Public Class IHDPrescsQry
        Public Property dtVisitDate As Nullable(Of Date)
        Public Property nVisitNO As Nullable(Of Integer)
    End Class

    Public Class IHDPrescsQryList
        Inherits List(Of IHDPrescsQry)
    End Class

    Public Class IHDRemind
        Public Property dtRemindDateTime As Nullable(Of Date)
        Public Property dtStartDateTime As Nullable(Of Date)
        Public Property dtVisitDate As Nullable(Of Date)
        Public Property eRemindType As Nullable(Of IHDEnumRemindType)
        Public Property lRemindID As Nullable(Of Long)
        Public Property nDeleteFlag As Integer
        Public Property nRepeatInterval As Integer
        Public Property nVisitID As Nullable(Of Integer)
        Public Property nVisitNo As Integer
        Public Property strDeleteUserID As String
        Public Property strDeleteUserName As String
        Public Property strPatientID As String
        Public Property strRemindDepict As String
        Public Property strRemindIndex As String
        Public Property strRemindTypeName As String
        Public Property strRemindUserID As String
        Public Property strRemindUserName As String
    End Class

    Public Class IHDRemindCaptionList
    End Class

    Public Class IHDRemindList
        Inherits List(Of IHDRemind)
    End Class

    Public Class IHDTimeLine
        Public Property nEMRRecTimeLine As Integer
        Public Property strEMRTypeID As String
    End Class

    Public Class IHDTimeLineList
        Inherits List(Of IHDTimeLine)
    End Class

    Public Class IHDWaitQueueInfo
        Public Property strQueueName As String
        Public Property nQueueSequence As Nullable(Of Integer)
        Public Property dtRegisterDate As Nullable(Of Date)
        Public Property strRegisterDept As String
        Public Property eState As Nullable(Of IHDEnumWaitQueueState)
        Public Property nVisitNO As Nullable(Of Integer)
        Public Property dtVisitDate As Nullable(Of Date)
    End Class

    Public Class IHDWaitQueueInfoList
        Inherits List(Of IHDWaitQueueInfo)
    End Class

    Public Class IHDWaitQueueQry
        Public Property dtVisitDateFrom As Date
        Public Property dtVisitDateTo As Date
        Public Property nVisitNO As Nullable(Of Integer)
    End Class

End Namespace

Namespace IHDMessage.DataModel
    Public Class IHDClientInfo
        Public Property Code As String
        Public Property Dept As String
    End Class

End Namespace

Namespace BodyTempratureControl
    Public Class VitalSignSheetSetting
    End Class

End Namespace

' Collects the shared enumerations in one module, so code in the namespace can name them without
' the module prefix; OutputTimeStyle sits outside the module. Most of these enums give their first
' member an explicit value of 1. Enum_Business_Type, Enum_PatList, Enum_ShowForm and
' OutputTimeStyle give none, so they count up from 0. A new enum variable holds 0, so it matches
' no member in the types that start at 1 but equals the first member in those that start at 0.
Namespace CommonLib
Public Module GlobalEnum

    ''' <summary>
    ''' 病历归档状态
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Enum_MRStatus
        ''' <summary>
        ''' 住院未归档
        ''' </summary>
        ''' <remarks></remarks>
        InP_NotArchive = 1
        ''' <summary>
        ''' 住院未整理
        ''' </summary>
        ''' <remarks></remarks>
        InP_UnArranged = 2
        ''' <summary>
        ''' 门诊未归档
        ''' </summary>
        ''' <remarks></remarks>
        OutP_NotArchive = 3
        ''' <summary>
        ''' 学习型
        ''' </summary>
        ''' <remarks></remarks>
        LearningP = 4
    End Enum


    ''' <summary>
    ''' 当前就诊类别
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Enum_CurVisitType
        ''' <summary>
        ''' 住院
        ''' </summary>
        ''' <remarks></remarks>
        In_Patient = 1
        ''' <summary>
        ''' 门诊
        ''' </summary>
        ''' <remarks></remarks>
        Out_Patient = 2
    End Enum


    ''' <summary>
    ''' 按钮类型 (ToolButton's look: a general button or a clinic button)
    ''' </summary>
    Public Enum Enum_ButtonType
        General = 1
        Clinic = 2
    End Enum

    ''' <summary>
    ''' 按钮显示状态
    ''' </summary>
    ''' <remarks>实现选项效果</remarks>
    Public Enum Enum_ButtonStatus
        ''' <summary>
        ''' The values are plain sequential numbers, not bit flags, so states must not be combined
        ''' with Or: Normal Or Selected gives 3, which equals Invalid.
        ''' </summary>
        Normal = 1
        Selected = 2
        Invalid = 3
    End Enum


    ''' <summary>
    ''' Values run from 1 to 25 without gaps, so a member added after MedicalCaseAssess takes 26
    ''' unless it is given another number.
    ''' </summary>
    Public Enum Enum_Action
        Summary = 1 '出院小结
        VitalSigns = 2 '生命体征
        NurseOrders = 3 '护嘱
        ExamApply = 4 '检查申请
        LabTestApply = 5 '检验申请
        BloodApply = 6 '输血申请
        OperationApply = 7 '手术申请
        ExamQuery = 8 '检查查询
        OperationQuery = 9
        LabTestQuery = 10
        CountFee = 11 '预交金计算
        ChangeBed = 12 '转床
        NewIn = 13 '新住院
        LeaveHospital = 14 '离院
        TransferIn = 15 '转入
        TransferOut = 16 '转出
        NurseInPPatInfo = 17 '护士在院病人查询
        DocOrders = 18 '医嘱
        DocTransOut = 19 '医生转出
        Submit = 20 'MR信息查询 
        DocPatInfo = 21 '医生在院病人查询
        EMRRecord = 22
        CPBind = 23 '已加入CP
        CPManager = 24 'CP管理
        ''' <summary>
        ''' 医疗机构运行一年的主要医疗质量指标
        ''' </summary>
        ''' <remarks></remarks>
        MedicalCaseAssess = 25 '病例文书考核（根并发症表显示自动展示【3.7 医疗机构因医疗事故或医禀纠纷引起并经县级以上卫生部门依法认定的重大医疗过失的行政处理和刑事处罚的情况。】）
    End Enum


    ''' <summary>
    ''' No member has an explicit value, so each is its position from 0:
    ''' ClinicOrders_OutpPrescs_Query is 0, ClinicOrders_New_Record is 10 and Summary_Save is 57.
    ''' Inserting or reordering a member shifts every later number, so any code that stores or
    ''' compares these as integers would see different values.
    ''' </summary>
    Public Enum Enum_Business_Type
        ClinicOrders_OutpPrescs_Query
        ClinicOrders_OutpPrescs_Save
        ClinicOrders_OutpPrescs_Update
        ClinicOrders_OutpPrescs_Delete
        ClinicOrders_OutpPrescs_Print

        ClinicOrders_OutpTreats_Query
        ClinicOrders_OutpTreats_Save
        ClinicOrders_OutpTreats_Update
        ClinicOrders_OutpTreats_Delete
        ClinicOrders_OutpTreats_Print

        ClinicOrders_New_Record

        OperationApply_Query_OperationsRecord
        OperationApply_Operation_Save
        OperationApply_Operation_CancelLation
        OperationApply_OperationOrder_Print

        ExamApply_Query_ExamRecord
        ExamApply_Apply_Save
        ExamApply_Apply_Cancel
        ExamApply_Apply_Print

        ExamQuery_Query_ExamRecord
        ExamQuery_Apply_Cancel
        ExamQuery_Apply_Print

        LabTestApply_Query_LabTestRecord
        LabTestApply_Apply_Save
        LabTestApply_Apply_Delete
        LabTestApply_Apply_Print

        LabTestReport_Print

        Summary_Query
        Summary_Update_PatVisitInfo
        Summary_Update_DiagnosisInfo
        Summary_Update_DiagCompInfo
        Summary_Update_OperationInfo
        Summary_Obverse_Print
        Summary_Reverse_Print
        VitalSignInput_VitalSigns_View
        VitalSignInput_VitalSigns_Save

        BloodApply_Apply_ViewList
        BloodApply_Apply_View
        BloodApply_Apply_Create
        BloodApply_Apply_Save
        BloodApply_Apply_Cancel
        BloodApply_Apply_Print

        OrderRelated_Order_View
        OrderRelated_Order_New
        OrderRelated_Order_Delete
        OrderRelated_Order_CancelBatchCopy
        OrderRelated_Order_Save
        OrderRelated_Order_Print
        OrderRelated_OrderCost_Save

        OperationQuery_Query_OperationRecord
        OperationQuery_Operation_CancelLation
        OperationQuery_Operation_Print

        InHospitalApply_Apply_View
        InHospitalApply_Apply_New
        InHospitalApply_Apply_Modify

        InHospitalOrders_DoctorOrder_Save


        ClinicOrders_OutpTreatsAndPresc_Save

        Summary_Save
    End Enum

    ''' <summary>
    ''' 个人权限
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Enum_UserPower
        ''' <summary>
        ''' The numbers 1 to 3 are explicit, so reordering these lines does not change them.
        ''' </summary>
        NURSWS = 1      '护士
        DOCTWS = 2      '医生
        ODOCTOR = 3     '门诊医生
    End Enum


    ''' <summary>
    ''' NursePatList is 0, DoctorPatList 1 and ClinicPatList 2, so a variable that is never assigned
    ''' is NursePatList.
    ''' </summary>
    Public Enum Enum_PatList
        ''' <summary>
        ''' 病人列表---护士
        ''' </summary>
        ''' <remarks></remarks>
        NursePatList
        ''' <summary>
        ''' 病人列表---医生
        ''' </summary>
        ''' <remarks></remarks>
        DoctorPatList
        ''' <summary>
        ''' 病人列表---门诊
        ''' </summary>
        ''' <remarks></remarks>
        ClinicPatList
    End Enum

    ''' <summary>
    ''' PatList is 0 and Navigation 1, so the default value selects PatList.
    ''' </summary>
    Public Enum Enum_ShowForm
        PatList
        Navigation
    End Enum

    Public Enum Enum_ShowPage
        ''' <summary>
        ''' Only VisitQuery is numbered and each later member adds one, so EventLabel is 2, Summary
        ''' 10 and PPTBrowse 21. A member inserted in the middle renumbers every page after it.
        ''' </summary>
        VisitQuery = 1
        EventLabel
        IntegView
        NaviBrowse
        ClinicRecord
        ClinicOrder
        Exam
        InPOrder
        LabTest
        Summary
        VitalSigns
        DTDetail
        Operation
        VitalSignSheetPreview
        CommonTendRecord
        SpecialTendRecord
        CriticalTendPlan
        IntensiveCare
        PicBrowse
        VideoBrowse
        PPTBrowse
    End Enum


    ''' <summary>
    ''' 单号单据打印
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Enum_PrintType
        ''' <summary>
        ''' 立即打印
        ''' </summary>
        ''' <remarks></remarks>
        PrintOnly = 1
        ''' <summary>
        ''' 页面设计
        ''' </summary>
        ''' <remarks></remarks>
        PrinterFirst = 2
    End Enum
End Module

''' <summary>
''' DateTime is 0, Ticks 1 and None 2, so an unassigned value selects DateTime rather than None.
''' </summary>
Public Enum OutputTimeStyle
    DateTime
    Ticks
    None
End Enum
End Namespace

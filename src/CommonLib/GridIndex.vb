Namespace CommonLib
#Region "表格下标"

''' <summary>
''' Members are zero-based grid column positions in declaration order, e.g. OrderNo = 0,
''' OrderContent = 6, Check = 13. Inserting or reordering a member shifts every later index.
''' </summary>
Public Enum Enum_OrderBookColumn
    OrderNo
    OrderSubNo
    StartDate
    StartTime
    BedLable
    Name
    OrderContent
    Dosage
    Administration
    Frequence
    Doctor
    Nurse
    FinishTime
    Check
End Enum

''' <summary>
''' Values start at 0 and rise by one, so PatientId = 0, Amount = 6 and OperatorNo = 10, giving
''' eleven positions.
''' </summary>
Public Enum Enum_DeptCostsColumn
    PatientId
    InpNo
    PatName
    ItemName
    ItemSpec
    Units
    Amount
    Costs
    Charges
    BillingDateTime
    OperatorNo
End Enum

''' <summary>
''' Sixteen positions run from PatientID = 0 through Diagnosis = 12 to AlergyDrugs = 15.
''' </summary>
Public Enum Enum_PatRecordQueryColumn
    PatientID
    InPNo
    VisitID
    Name
    Sex
    Age
    Identify
    MailingAddress
    ZipCode
    AdmissionDateTime
    DeptName
    DischargeDateTime
    Diagnosis
    TreatResult
    DateOfBirth
    AlergyDrugs
End Enum

''' <summary>
''' BedNo = 0 and ChargeType = 5.
''' </summary>
Public Enum Enum_PatBalanceColumn
    BedNo
    PatName
    PatID
    Identity
    LeftCosts
    ChargeType
End Enum

''' <summary>
''' InpNo is 0 here but 1 in Enum_DeptCostsColumn, so a value from one enum cannot stand in for the
''' same name in another.
''' </summary>
Public Enum Enum_CancelSubmitMrRecColumn
    InpNo
    PatientID
    PatientName
    SubmitDept
    SubmitDoctor
    Operater
End Enum

''' <summary>
''' Shares names with Enum_OrderBookColumn at other values, for example OrderContent = 5 here
''' against 6 there and StartDate = 4 against 2.
''' </summary>
Public Enum Enum_ExecuteSheetColumn
    OrderNo
    OrderSubNo
    BedLable
    Name
    StartDate
    OrderContent
    Dosage
    Administration
    ExecuteTime
    Frequence
    NBillingAttr
End Enum

''' <summary>
''' OrderNo = 11 and OrderSubNo = 12 come last.
''' </summary>
Public Enum Enum_MixedExcuteSheetColumn
    BedNo
    PatName
    ExceteType
    RepeatIndicator
    StartDateTime
    ItemName
    Dosage
    Units
    PerformSchedule
    Frequency
    Administration
    OrderNo
    OrderSubNo
End Enum

''' <summary>
''' Twenty positions: OrderContent = 9, StopDateTime = 15 and StopNurseName = 19.
''' </summary>
Public Enum Enum_OrderRecordColumn
    OrderNo
    OrderSubNo
    StartPageNo
    StartLineNo
    EndPageNo
    EndLineNo
    ContinueInfo
    StartDate
    StartTime
    OrderContent
    Dosage
    Administration
    Frequence
    DoctorName
    NurseName
    StopDateTime
    StopDate
    StopTime
    StopDoctorName
    StopNurseName
End Enum

''' <summary>
''' OrderNo = 11 and OrderSubNo = 12, the same values as in Enum_MixedExcuteSheetColumn, although
''' the earlier members differ.
''' </summary>
Public Enum Enum_OrderDrugColumn
    BedNo
    PatName
    PatID
    RepeatIndicator
    OrderText
    Dosage
    Units
    Frequency
    LayIndicator
    StartDateTime
    StopDateTime
    OrderNo
    OrderSubNo
End Enum

''' <summary>
''' Each result item spans six positions, so ItemCode1 = 17 and ItemCode2 = 23. ReportNo follows at
''' 29 and WorkID at 30.
''' </summary>
Public Enum Enum_PrintLabTestReportColumn
    PatientName
    PatientType
    BedLabel
    Specimen
    Sex
    PatientId
    ChargeType
    ApplyTime
    Age
    PerformedByName
    Diagnosis
    ReportName
    Applyman
    ExecuteDate
    ReportTime
    Testman
    Verifier
    ItemCode1
    ItemName1
    Result1
    Sign1
    ReferenceValue1
    Units1
    ItemCode2
    ItemName2
    Result2
    Sign2
    ReferenceValue2
    Units2
    ReportNo
    WorkID
End Enum

''' <summary>
''' Twenty-one positions from ItemNo = 0 to Memo = 20, with the three assistants at 15, 16 and 17.
''' </summary>
Public Enum Enum_OperApplyColumn
    ItemNo
    Dept
    BedNo
    Name
    PatID
    Sex
    Age
    Doctor
    Diag
    OperDate
    OperDept
    OperRoom
    OperName
    Scale
    MainDoctor
    Assistant1
    Assistant2
    Assistant3
    Anesthesia
    Infect
    Memo
End Enum

''' <summary>
''' Positions run from MealName = 0 to NurseLevel = 3.
''' </summary>
Public Enum Enum_Column
    MealName
    BedNo
    Name
    NurseLevel
End Enum

''' <summary>
''' RemindType = 0 and RemindContent = 1.
''' </summary>
Public Enum Enum_RemindColumn
    RemindType
    RemindContent
End Enum
#End Region

End Namespace

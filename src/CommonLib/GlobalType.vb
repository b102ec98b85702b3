' Defines the shared data shapes the client passes between its forms: user and hospital context,
' patient and visit records with validity checks, prescription and treatment edit tags, chart and
' timeline items, print and system settings, and lab result rows. Most types are plain holders
' whose properties only read and write a backing field; the real logic sits in a few IsValid
' checks, Reset routines, CloneMyself copies and list lookups. IHDObject builds one user session
' object during its shared initialization and hands that same instance to most of the service
' wrappers it creates, so their calls share one login context. TraceRecordClass and RemindList
' keep process-wide shared state: a flag that pairs business-log begin and end calls, and a
' reminder list whose changes are announced through a shared event.
Imports IHDWSAccess.IHDAct
Imports IHDWSAccess.IHDClinic
Imports IHDWSAccess.IHDComm
Imports IHDWSAccess.IHDExtended
Imports IHDWSAccess.IHDInpat
Imports IHDWSAccess.IHDNurse
Imports IHDWSAccess.IHDOutp
Imports IHDWSAccess.IHDOutDocOperation
Imports IHDWSAccess.IHDPatient
Imports EMRS.IHDASAccess
Imports IHDWSAccess
Imports IHDMSAccess

Namespace CommonLib
''' <summary>
''' Because GlobalType is a Module, its nested types are promoted to the CommonLib namespace, so
''' code that imports CommonLib can write Struct_PatientInfo or IHDObject without the GlobalType
''' prefix. Renaming or moving a type out of the module changes how every caller must qualify it.
''' </summary>
Public Module GlobalType
    ''' <summary>
    ''' Department and ward pair for an inpatient doctor group. As a structure it is copied on
    ''' assignment, so changing a field on a copy never reaches the instance it came from; a default
    ''' instance has all four strings set to Nothing.
    ''' </summary>
    Public Structure Struct_INPDoctorGroupInfo
        Public strDeptCode As String '科室编码
        Public strDeptName As String '科室名称
        Public strWardCode As String '病区编码
        Public strWardName As String '病区名称
        ''' <summary>
        ''' Arguments are positional and all four are strings, so swapping a code and a name
        ''' compiles without complaint and only shows up as wrong data; keep the order department
        ''' code, department name, ward code, ward name.
        ''' </summary>
        Public Sub New(ByVal DeptCode As String, _
                       ByVal DeptName As String, _
                       ByVal WardCode As String, _
                       ByVal WardName As String)
            strDeptCode = DeptCode
            strDeptName = DeptName
            strWardCode = WardCode
            strWardName = WardName
        End Sub
    End Structure

    ''' <summary>
    ''' Hospital identity held once for the client. Being a value type, each holder of a
    ''' Struct_LocalHospitalInfo owns its own copy, so updating the name in one place does not
    ''' update copies already handed out.
    ''' </summary>
    Public Structure Struct_LocalHospitalInfo
        Public strHospitalCode As String '医院编码
        Public strHospitalName As String '医院名称, 防止不同医生登录时取不同名称
        Public strViceHospitalName As String '副院名称
    End Structure

    ''' <summary>
    ''' Login context of the current user, combining identity, database user, department, ward and
    ''' password in one value. Assigning it copies every field, so forms that took a copy at startup
    ''' do not see later department or ward changes unless they read the struct again.
    ''' </summary>
    Public Structure Struct_UserInfo
        Public strUserID As String '用户编码
        Public strDBUser As String '数据库用户
        Public strUserName As String '用户名

        Public strDeptCode As String '科室编码
        Public strDeptName As String '科室名称

        Public strWardCode As String '病区编码
        Public strWardName As String '病区名称

        Public strPassword As String '密码
        Public strContainer As String
    End Structure

    ''' <summary>
    ''' Expand is zero, so an Enum_ShowStatus field that was never assigned reads as Expand rather
    ''' than Collapse.
    ''' </summary>
    Public Enum Enum_ShowStatus
        Expand = 0
        Collapse = 1
    End Enum

    ''' <summary>
    ''' Demographic record for a patient. Birth date is nullable so an unknown date stays
    ''' distinguishable from a real date; most other fields are plain strings, where Nothing and
    ''' empty both mean absent to the IsValid check below.
    ''' </summary>
    Public Structure Struct_PatientInfo
        Public strPatientID As String '病人标识
        Public strName As String '病人名称
        Public strSex As String '性别
        Public strSexCode As String
        Public dtDateOfBirth As System.Nullable(Of Date) '出生日期
        Public strIdentity As String '证件号码
        Public strMailingAddress As String '通迅地址
        Public strZipCode As String '邮编
        Public strBirthPlace As String '籍贯
        Public strBirthPlaceCode As String '籍贯 code
        Public strChargeType As String '付费方式
        Public strNation As String '民族
        Public strNationCode As String '民族code
        Public strNamePhonetic As String '姓名拼音
        Public strPhoneNumber As String '联系电话
        Public strIdNo As String
        Public strCityShipName As String '城镇户籍
        Public strUnit_in_contract As String '现工作单位
        Public strCityShipNamecode As String '城镇户籍 code
        ''' <summary>
        ''' Only the patient identifier decides validity; a record with an ID but no name, sex or
        ''' birth date still counts as valid. For example strPatientID = "" returns False, while
        ''' strPatientID set and every other field Nothing returns True.
        ''' </summary>
        Public Function IsValid() As Boolean
            If String.IsNullOrEmpty(Me.strPatientID) = True Then
                Return False
            End If

            Return True
        End Function
    End Structure


    ''' <summary>
    ''' Wraps one visit that is either outpatient or inpatient; both nested structures are always
    ''' present as value types, but only the one selected by IsClinicVisit is meant to carry data.
    ''' </summary>
    Public Structure Struct_VisitInfo
        Public IsClinicVisit As Boolean '是否门诊的次

        Public IsCurVisit As Boolean '是否是最近一次在院（未出院）的次

        Public struINPVisitInfo As Struct_INPVisitInfo
        Public struOUTPVisitInfo As Struct_OUTPVisitInfo

        ''' <summary>
        ''' Delegates to the nested check chosen by IsClinicVisit and ignores the other one. With
        ''' IsClinicVisit = True and a filled inpatient part but an empty outpatient part, the
        ''' result is False because the inpatient data is never looked at.
        ''' </summary>
        Public Function IsValid() As Boolean
            If Me.IsClinicVisit = True Then
                If Me.struOUTPVisitInfo.IsValid = False Then Return False
            Else
                If Me.struINPVisitInfo.IsValid = False Then Return False
            End If

            Return True
        End Function
    End Structure

    ''' <summary>
    ''' Inpatient visit details. Many numeric and date fields are Nullable so that a value not yet
    ''' loaded stays separate from a real zero or a real date, while the Emr department and ward
    ''' fields hold a choice made inside the record screens rather than the one taken from staff
    ''' data.
    ''' </summary>
    Public Structure Struct_INPVisitInfo
        Public nVisitID As Integer '住院流水号
        Public strWardCode As String '病区号
        Public strDecpCode As String '科室号
        Public nBedNo As System.Nullable(Of Integer) '床位号
        Public strBedLabel As String
        Public dtAdmWardDateTime As System.Nullable(Of Date) '入科时间
        Public strDiagnosis As String '诊断
        Public strPatientCondition As String '病情
        Public eNursingClass As System.Nullable(Of EMRS.DataModel.IHDEnumNursingClass) '护理级别
        Public dtOperatingDate As System.Nullable(Of Date) '手术时间
        Public strDoctorInCharge As String '主管医生
        Public dblPrepayments As System.Nullable(Of Double) '预交费用
        Public dblTotalCosts As System.Nullable(Of Double) '费用总览
        Public dblTotalCharges As System.Nullable(Of Double) '发生费用
        Public dtAdmissionDateTime As System.Nullable(Of Date) '入院时间
        Public dtDischargeDateTime As System.Nullable(Of Date) '出院时间
        Public strINP_NO As String     '病历号
        Public nAge As System.Nullable(Of Integer)
        Public strAge As String     '年龄
        Public strMaritalStatus As String '婚姻状态
        Public strMaritalStatusCode As String    '婚姻状态代码
        Public strServiceAgency As String '工作单位
        Public strOccupation As String '职业
        Public strOccupationName As String '职业名称
        Public blnHasSensitiveHis As Boolean  '有无保密病情
        Public dBodyHeight As System.Nullable(Of Double)   '身高
        Public dBodyWeight As System.Nullable(Of Double) '体重
        Public bMRCommit As Boolean  '病程记录是否处于提交状态
        Public bIsLearnMR As Boolean  '是否实习生病历
        Public strDeptName As String  '病人科室名称
        Public strWardName As String '病人病区名称
        Public strEmrDeptCode As String '病人的学科代码，在病历中一天里的入出转操作中由用户自己选择，而不是人事管理找出
        Public strEmrDeptName As String '病人的学科名称，在病历中一天里的入出转操作中由用户自己选择，而不是人事管理找出
        Public strEmrWardCode As String '病人的学科代码对应的病区代码，在病历中一天里的入出转操作中由用户自己选择，而不是人事管理找出
        Public strEmrWardName As String '病人的学科病区名称，在病历中一天里的入出转操作中由用户自己选择，而不是人事管理找出
        Public nCPIndicator As System.Nullable(Of Integer)
        Public strPatientClass As String
        Public strPatientClassName As String
        Public strAlergyDrugs As String
        ''' <summary>
        ''' A default instance has nVisitID = 0, so an inpatient visit that was never filled fails
        ''' here; any positive ID passes regardless of the other fields.
        ''' </summary>
        Public Function IsValid() As Boolean
            If Me.nVisitID <= 0 Then Return False

            Return True
        End Function
    End Structure

    ''' <summary>
    ''' Outpatient visit details. Unlike the inpatient structure, dtVisitDate and dtRegisterDate are
    ''' plain Date values, so an unset date reads as DateTime.MinValue and IsValid uses that as the
    ''' empty marker.
    ''' </summary>
    Public Structure Struct_OUTPVisitInfo
        Public strName As String '就诊人
        Public nVisitNO As Integer '就诊号
        Public strPatientID As String '挂号号
        Public strClinicType As String '就诊类型
        Public dtVisitDate As Date '就诊时间
        Public nSerialNO As System.Nullable(Of Integer) '就诊序号
        Public strIdentity As String '证件号码
        Public strChargeType As String '付费方式
        Public strSex As String '性别
        Public nAge As System.Nullable(Of Integer) '年龄
        Public strInsuranceType As String '保险类型
        Public strDeptName As String  '科室名称
        Public dtRegisteringDate As Nullable(Of Date)           '就诊日期，用于排队诊台，刚进入诊室，就诊日期等于挂号日期，但取不到挂号日期，所以先用本属性顶替
        Public strQueueName As String   '（门诊）队列名称
        Public nQueueSequence As Integer '序列号
        Public dtRegisterDate As Date '挂号时间
        Public strRegisterDept As String '挂号操作员
        Public eStatus As EMRS.DataModel.IHDEnumWaitQueueState   '状态
        Public strUnitName As String   '工作单位
        Public strDoctor As String  '接诊医生
        ''' <summary>
        ''' All three checks must pass. For example ID "P1", visit date unset (MinValue) and visit
        ''' number 5 returns False at the date check; the same record with a real date and visit
        ''' number 0 returns False at the number check.
        ''' </summary>
        Public Function IsValid() As Boolean
            If String.IsNullOrEmpty(Me.strPatientID) = True Then Return False
            If Me.dtVisitDate = System.DateTime.MinValue Then Return False
            ' Only zero is rejected, so a negative visit number passes this check.
            If Me.nVisitNO = CType(0, Integer) Then Return False

            Return True
        End Function
    End Structure
    '临床项目与输入项目字典
    Public Class ChargeInputInfoClass

        ''' <summary>
        ''' Pairs a dictionary name with a charge item class and an outer coding index. The
        ''' parameterless constructor leaves the name as Nothing and both enums at their zero
        ''' member.
        ''' </summary>
        Private strDictName As String

        Private eChargeItemClass As EMRS.DataModel.IHDEnumChargeItemClass

        Private eOuterCodingIndex As EMRS.DataModel.IHDEnumOuterCodingIndex


        Public Sub New()

        End Sub

        ''' <summary>
        ''' Fills all three fields at once; the properties below allow the same values to be changed
        ''' afterwards, so the object stays mutable after construction.
        ''' </summary>
        Public Sub New(ByVal strName As String, ByVal eItemClass As EMRS.DataModel.IHDEnumChargeItemClass, ByVal eIndex As EMRS.DataModel.IHDEnumOuterCodingIndex)
            Me.strDictName = strName
            Me.eChargeItemClass = eItemClass
            Me.eOuterCodingIndex = eIndex
        End Sub

        Property DictName() As String
            Get
                Return Me.strDictName
            End Get
            Set(ByVal value As String)
                Me.strDictName = value
            End Set
        End Property

        Public Property ChargeItemClass() As EMRS.DataModel.IHDEnumChargeItemClass
            Get
                Return eChargeItemClass
            End Get
            Set(ByVal value As EMRS.DataModel.IHDEnumChargeItemClass)
                eChargeItemClass = value
            End Set
        End Property
        Property OuterCodingIndex() As EMRS.DataModel.IHDEnumOuterCodingIndex
            Get
                Return Me.eOuterCodingIndex

            End Get
            Set(ByVal value As EMRS.DataModel.IHDEnumOuterCodingIndex)
                eOuterCodingIndex = value

            End Set
        End Property
    End Class
    ''' <summary>
    ''' Maps a dictionary name to an outer coding index and a clinic item class, the clinic-side
    ''' counterpart of ChargeInputInfoClass.
    ''' </summary>
    Public Class ClinicTreatInputDict

        Private strDictName As String

        Private eEnumDictClass As EMRS.DataModel.IHDEnumOuterCodingIndex

        Private eClinicItemClass As EMRS.DataModel.IHDEnumClinicItemClass


        Property DictName() As String
            Get
                Return Me.strDictName
            End Get
            Set(ByVal value As String)
                Me.strDictName = value
            End Set
        End Property
        Property DictClass() As EMRS.DataModel.IHDEnumOuterCodingIndex
            Get
                Return Me.eEnumDictClass
            End Get
            Set(ByVal value As EMRS.DataModel.IHDEnumOuterCodingIndex)
                Me.eEnumDictClass = value
            End Set
        End Property
        Public Property ClinicItemClass() As EMRS.DataModel.IHDEnumClinicItemClass
            Get
                Return eClinicItemClass
            End Get
            Set(ByVal value As EMRS.DataModel.IHDEnumClinicItemClass)
                eClinicItemClass = value
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The argument order is name, dictionary class, clinic class, which is not the order the
        ''' fields are assigned in; callers must follow the parameter list, not the field layout.
        ''' </summary>
        Public Sub New(ByVal strName As String, ByVal eDictClass As EMRS.DataModel.IHDEnumOuterCodingIndex, ByVal eClinicClass As EMRS.DataModel.IHDEnumClinicItemClass)
            Me.strDictName = strName
            Me.eClinicItemClass = eClinicClass
            eEnumDictClass = eDictClass
        End Sub


    End Class

    '警示处方窗口下处方处理基础类
    Public Class PrescTag
        ''' <summary>
        ''' Edit state for one outpatient prescription line shown in the warning prescription
        ''' window. Index starts at -1 to mean the tag is not yet placed in a data list, PriceUnits
        ''' starts at 1.0 and the two cost fields at 0.0, so a fresh tag prices to zero until costs
        ''' are set.
        ''' </summary>
        Private m_bIsModified As Boolean = False '是否已修改
        Private m_bIsNewAdded As Boolean = False '是否是新增加的
        Private m_oIHDPresc As New EMRS.DataModel.IHDOutpPresc '门诊处方
        Private m_nIndex As Integer = -1 '标识处方在数据列表中的位置
        Private m_oIHDDrugMixedList As New EMRS.DataModel.IHDDrugMixedInfoList   '处方的背景医嘱
        Private m_bNewPresc As Boolean = False '是否是一个新处方
        Private m_nPrescNo As Integer = 0 '处方号
        Private m_strDispensary As String = String.Empty
        Private m_bIsModifyPrescNo As Boolean = False '是否修改了处方号
        Private m_bIsChineseMedical As Boolean = False '是否关联中药方剂
        Private m_dUnitCost As Double = 0.0 '单位成本
        Private m_dUnitCharge As Double = 0.0 '单位收费
        Private m_dUnit As Double = 1.0 '取价单位
        ''' <summary>
        ''' Builds an independent tag: scalar flags are copied through the properties, a new
        ''' prescription object is created and filled field by field, and a new mixed list is made.
        ''' Fields of IHDOutpPresc not named below are left at the new object's defaults, so adding
        ''' a field to that data type needs a matching line here or the clone will silently lose it.
        ''' </summary>
        Public Function CloneMyself() As PrescTag
            Dim oPresc As New PrescTag
            oPresc.ModifyePrescNo = Me.ModifyePrescNo
            oPresc.Modified = Me.Modified
            oPresc.NewAdded = Me.NewAdded
            oPresc.Index = Me.Index
            oPresc.NewPresc = Me.NewPresc
            oPresc.PrescNo = Me.PrescNo
            oPresc.Dispensary = Me.Dispensary
            oPresc.ChineseMedical = Me.ChineseMedical
            oPresc.UnitCost = Me.UnitCost
            oPresc.UnitCharge = Me.UnitCharge
            oPresc.PriceUnits = Me.PriceUnits


            ' A fresh object is created instead of sharing Me.IHDPresc, so later edits to the
            ' clone's prescription fields do not alter the source tag's prescription.
            oPresc.IHDPresc = New EMRS.DataModel.IHDOutpPresc
            oPresc.IHDPresc.dAmount = Me.IHDPresc.dAmount
            oPresc.IHDPresc.dCharges = Me.IHDPresc.dCharges
            oPresc.IHDPresc.dCost = Me.IHDPresc.dCost
            oPresc.IHDPresc.dDosage = Me.IHDPresc.dDosage
            oPresc.IHDPresc.dtVisitDate = Me.IHDPresc.dtVisitDate
            oPresc.IHDPresc.eChargeItemClass = Me.IHDPresc.eChargeItemClass
            oPresc.IHDPresc.nChargeIndicator = Me.IHDPresc.nChargeIndicator
            oPresc.IHDPresc.nItemNO = Me.IHDPresc.nItemNO
            oPresc.IHDPresc.nPrescNO = Me.IHDPresc.nPrescNO
            oPresc.IHDPresc.nProvidedIndicator = Me.IHDPresc.nProvidedIndicator
            oPresc.IHDPresc.nRepetition = Me.IHDPresc.nRepetition
            oPresc.IHDPresc.nVisitNO = Me.IHDPresc.nVisitNO
            oPresc.IHDPresc.strAdministration = Me.IHDPresc.strAdministration
            oPresc.IHDPresc.strDispensary = Me.IHDPresc.strDispensary
            oPresc.IHDPresc.strDispensaryName = Me.IHDPresc.strDispensaryName
            oPresc.IHDPresc.strDosageUnits = Me.IHDPresc.strDosageUnits
            oPresc.IHDPresc.strDrugCode = Me.IHDPresc.strDrugCode
            oPresc.IHDPresc.strDrugName = Me.IHDPresc.strDrugName
            oPresc.IHDPresc.strDrugSpec = Me.IHDPresc.strDrugSpec
            oPresc.IHDPresc.strFirmID = Me.IHDPresc.strFirmID
            oPresc.IHDPresc.strFrequency = Me.IHDPresc.strFrequency
            oPresc.IHDPresc.strMeno = Me.IHDPresc.strMeno
            oPresc.IHDPresc.strPrescClass = Me.IHDPresc.strPrescClass
            oPresc.IHDPresc.strPrescID = Me.IHDPresc.strPrescID
            oPresc.IHDPresc.strSerialNO = Me.IHDPresc.strSerialNO
            oPresc.IHDPresc.strUnits = Me.IHDPresc.strUnits

            ' The list object itself is new, so adding or removing entries on the clone does not
            ' change the source list; the entries placed into it are the ones AddRange receives
            ' from the source list.
            oPresc.IHDDrugMixedList = New EMRS.DataModel.IHDDrugMixedInfoList
            oPresc.IHDDrugMixedList.AddRange(Me.IHDDrugMixedList)
            Return oPresc
        End Function

        ''' <summary>
        ''' The property name is spelled ModifyePrescNo; callers, including CloneMyself, must use
        ''' that exact spelling.
        ''' </summary>
        Public Property ModifyePrescNo() As Boolean
            Get
                Return Me.m_bIsModifyPrescNo
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsModifyPrescNo = Value
            End Set
        End Property

        Public Property Modified() As Boolean
            Get
                Return Me.m_bIsModified
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsModified = Value
            End Set
        End Property

        Public Property NewAdded() As Boolean
            Get
                Return Me.m_bIsNewAdded
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsNewAdded = Value
            End Set
        End Property

        ''' <summary>
        ''' The setter replaces the reference; anyone still holding the old prescription object
        ''' keeps editing that old object, not the one now in the tag.
        ''' </summary>
        Public Property IHDPresc() As EMRS.DataModel.IHDOutpPresc
            Get
                Return Me.m_oIHDPresc
            End Get
            Set(ByVal Value As EMRS.DataModel.IHDOutpPresc)
                Me.m_oIHDPresc = Value
            End Set
        End Property

        Public Property Index() As Integer
            Get
                Return Me.m_nIndex
            End Get
            Set(ByVal Value As Integer)
                Me.m_nIndex = Value
            End Set
        End Property

        ''' <summary>
        ''' Replaces the whole list reference, unlike TreatmentTag.ChargeItemList which refills its
        ''' existing list.
        ''' </summary>
        Public Property IHDDrugMixedList() As EMRS.DataModel.IHDDrugMixedInfoList
            Get
                Return Me.m_oIHDDrugMixedList
            End Get
            Set(ByVal value As EMRS.DataModel.IHDDrugMixedInfoList)
                Me.m_oIHDDrugMixedList = value
            End Set
        End Property

        Public Property NewPresc() As Boolean
            Get
                Return Me.m_bNewPresc
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bNewPresc = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept separately from IHDPresc.nPrescNO; CloneMyself copies both, and nothing in this
        ''' class keeps them in step.
        ''' </summary>
        Public Property PrescNo() As Integer
            Get
                Return Me.m_nPrescNo
            End Get
            Set(ByVal Value As Integer)
                Me.m_nPrescNo = Value
            End Set
        End Property

        Public Property Dispensary() As String
            Get
                Return Me.m_strDispensary
            End Get
            Set(ByVal Value As String)
                Me.m_strDispensary = Value
            End Set
        End Property
        '是否关联中药方剂
        Public Property ChineseMedical() As Boolean
            Get
                Return Me.m_bIsChineseMedical
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsChineseMedical = Value
            End Set
        End Property
        '单位成本
        Public Property UnitCost() As Double
            Get
                Return Me.m_dUnitCost
            End Get
            Set(ByVal Value As Double)
                Me.m_dUnitCost = Value
            End Set
        End Property
        '单位收费
        Public Property UnitCharge() As Double
            Get
                Return Me.m_dUnitCharge
            End Get
            Set(ByVal Value As Double)
                Me.m_dUnitCharge = Value
            End Set
        End Property
        '取价单位
        Public Property PriceUnits() As Double
            Get
                Return Me.m_dUnit
            End Get
            Set(ByVal Value As Double)
                Me.m_dUnit = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Edit state for one outpatient treatment line and its charge item links. m_nIndex has no
    ''' initializer, so a fresh tag reports Index 0, which is also a valid list position; unlike
    ''' PrescTag, a not-yet-placed treatment cannot be told apart by its index alone.
    ''' </summary>
    Public Class TreatmentTag

        Private m_bIsModified As Boolean = False '是否已修改
        Private m_bIsNewAdded As Boolean = False '是否是新增加的
        Private m_oIHDTreat As New EMRS.DataModel.IHDOutpTreat '治疗对象
        Private m_oChargeItemList As New EMRS.DataModel.IHDClinicVSChargeList '治疗对象与收费项目关系列表
        Private m_nIndex As Integer                  '标识处方在数据列表中的位置

        Public Property Modified() As Boolean
            Get
                Return Me.m_bIsModified
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsModified = Value
            End Set
        End Property

        Public Property NewAdded() As Boolean
            Get
                Return Me.m_bIsNewAdded
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsNewAdded = Value
            End Set
        End Property

        Public Property IHDTreat() As EMRS.DataModel.IHDOutpTreat
            Get
                Return Me.m_oIHDTreat
            End Get
            Set(ByVal Value As EMRS.DataModel.IHDOutpTreat)
                Me.m_oIHDTreat = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter hands out the live list, so callers can modify it in place.
        ''' </summary>
        Public Property ChargeItemList() As EMRS.DataModel.IHDClinicVSChargeList
            Get
                Return Me.m_oChargeItemList
            End Get
            Set(ByVal value As EMRS.DataModel.IHDClinicVSChargeList)
                ' The setter keeps the existing list object and refills it instead of storing the
                ' new reference, so any code that fetched ChargeItemList earlier still holds the
                ' list that now has the new contents. Clear runs before AddRange, so the old
                ' entries are gone before the new ones are added.
                Me.m_oChargeItemList.Clear()
                Me.m_oChargeItemList.AddRange(value)
            End Set
        End Property

        Public Property Index() As Integer
            Get
                Return Me.m_nIndex
            End Get
            Set(ByVal Value As Integer)
                Me.m_nIndex = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Bed card data for one patient bed on the ward view. chBedSexType is a string and chBedStatus
    ''' a Char, each using the code values listed in their own comments.
    ''' </summary>
    Public Structure Struct_BedCardInfo
        Public strPatientName As String                 '病人姓名
        Public strSex As String                         '病人性别
        Public strAge As String                         '病人年龄
        Public strPatientID As String                   '病人标识
        Public nVisitID As Integer                      '住院流水号
        Public strInPNo As String                       '住院号
        Public bAlergy As Boolean                       '病人皮试结果，无药物过敏为No or False ；皮试有药物过敏时为Yes or True
        Public ePatientCondition As System.Nullable(Of EMRS.DataModel.IHDEnumPatientStatus)         '病人病情
        Public dtAdmissionDateTime As System.Nullable(Of Date)              '入院时间（住院日期）
        Public dtDischargeDateTime As System.Nullable(Of Date)              '出院时间
        Public strInPDays As String                     '住院天数
        Public dtOperatingDate As System.Nullable(Of Date)                  '手术时间
        Public strRequestDoctorID As String             '责任医生
        Public strDoctorInCharge As String              '主管医生
        Public eNursingClass As System.Nullable(Of EMRS.DataModel.IHDEnumNursingClass)              '护理级别
        Public nBedNo As Integer                        '床位好
        Public strBedLabel As String                    '床位标记
        Public strWardCode As String                    '病区代码
        Public strDeptCode As String                    '科室代码
        Public chBedSexType As String  '('0'男 '1'女 '2'混合 '9'未定)(String)
        Public chBedStatus As Char  '0空床，1占用（入住），2预住，9关闭
        Public eMRStatus As System.Nullable(Of GlobalEnum.Enum_MRStatus)                              'A 待写入院病历　B 留观待写入院病历　入院未出院 C　归档病历　D　门诊病历（入院转住院） E　入院未写病历   F　出院未归档    G　入院已归档  H　门诊病历（入院未转住院）+J
        Public clsListRemindCaption As EMRS.DataModel.IHDRemindCaptionList
        Public clsListDiagnosis As EMRS.DataModel.IHDPatDiagnosisList
        Public strChargeType As String
        Public nCPIndicator As System.Nullable(Of Integer)        '是否有临床路径 0为没有 1为有
        Public strInfection As String  '感染：'YANG,BB,MAO,XXX'
        ''' <summary>
        ''' Returns the card to an empty bed: strings become empty, nullable fields and list
        ''' references become Nothing, bed sex type becomes "9" and status '0'. strChargeType,
        ''' nCPIndicator and strInfection are not touched here, so they keep whatever the previous
        ''' patient set unless the caller clears them.
        ''' </summary>
        Public Sub Reset()
            strPatientName = String.Empty
            strSex = String.Empty
            strAge = String.Empty
            strPatientID = String.Empty
            nVisitID = 0
            strInPNo = String.Empty
            bAlergy = False
            ePatientCondition = Nothing
            dtAdmissionDateTime = Nothing
            dtDischargeDateTime = Nothing
            strInPDays = String.Empty
            dtOperatingDate = Nothing
            strRequestDoctorID = String.Empty
            strDoctorInCharge = String.Empty
            eNursingClass = Nothing
            nBedNo = 0
            strBedLabel = String.Empty
            strWardCode = String.Empty
            strDeptCode = String.Empty
            ' "9" is the undetermined bed sex code from the field's own comment, chosen here
            ' instead of an empty string.
            chBedSexType = "9"
            chBedStatus = "0"c
            eMRStatus = Nothing
            clsListRemindCaption = Nothing
            clsListDiagnosis = Nothing

        End Sub
    End Structure


    ''' <summary>
    ''' Ward and department pair for a virtual ward; Reset clears both to empty strings rather than
    ''' Nothing.
    ''' </summary>
    Public Structure Struct_VirtualWardInfo
        Public strWardCode As String                    '病区代码
        Public strDeptCode As String                    '科室代码
        Public Sub Reset()
            strWardCode = String.Empty
            strDeptCode = String.Empty
        End Sub
    End Structure
    Public Structure Struct_CurInPPatInfo
        Public strPatientID As String                    '当前病人的病人ID标识代码
        Public nVisitID As String                        '当前病人的次  
        Public Sub Reset()
            strPatientID = String.Empty
            nVisitID = 0
        End Sub
    End Structure

    ''' <summary>
    ''' One time span on an order timeline. EndTime is nullable so an open-ended span can be stored,
    ''' and IndexList is a Visual Basic Collection, whose items are numbered from 1 rather than 0.
    ''' </summary>
    Public Class TimeSegment                                                                '单个时间段数据结构
        Private m_bIsRepeatOrder As Boolean                                                  '是否是重复医嘱（用，隔开  例：用，隔开1,2,3时间段，说明下达了重复医嘱）
        Private m_dtStartTime As DateTime                                                   '开始时间
        Private m_dtEndTime As Nullable(Of DateTime)                                '持续时间
        Private m_dValue As Double                                                          '事件值
        Private m_strUnit As String                                                       '单位
        Private m_strIndexList As New Collection

        Public Property IsRepeatOrder() As Boolean
            Get
                Return m_bIsRepeatOrder
            End Get
            Set(ByVal value As Boolean)
                m_bIsRepeatOrder = value
            End Set
        End Property


        ''' <summary>
        ''' StartTime is a plain DateTime, so an unset segment starts at DateTime.MinValue.
        ''' </summary>
        Public Property StartTime() As DateTime
            Get
                Return m_dtStartTime
            End Get
            Set(ByVal Value As DateTime)
                m_dtStartTime = Value
            End Set
        End Property
        Public Property EndTime() As Nullable(Of DateTime)
            Get
                Return m_dtEndTime
            End Get
            Set(ByVal Value As Nullable(Of DateTime))
                m_dtEndTime = Value
            End Set
        End Property
        Public Property Value() As Double
            Get
                Return m_dValue
            End Get
            Set(ByVal Value As Double)
                m_dValue = Value
            End Set
        End Property
        ''' <summary>
        ''' The setter swaps the collection reference; a new segment starts with its own empty
        ''' Collection, never a shared one.
        ''' </summary>
        Public Property IndexList() As Collection
            Get
                Return m_strIndexList
            End Get
            Set(ByVal value As Collection)
                m_strIndexList = value
            End Set
        End Property
        Public Property Unit() As String
            Get
                Return m_strUnit
            End Get
            Set(ByVal Value As String)
                m_strUnit = Value
            End Set
        End Property
    End Class

    '时间线数据结构（相同医嘱的时间段集合）
    Public Class TimeLine
        ''' <summary>
        ''' Groups the time segments that belong to one order text. A new TimeLine starts with its
        ''' own empty list, and assigning TimeSegmentList replaces that list outright.
        ''' </summary>
        Private m_strOrderText As String
        Private m_clsListTimeSegment As New List(Of TimeSegment)

        Public Sub New()

        End Sub

        Public Property OrderText() As String
            Get
                Return m_strOrderText
            End Get
            Set(ByVal Value As String)
                m_strOrderText = Value
            End Set
        End Property

        Public Property TimeSegmentList() As List(Of TimeSegment)
            Get
                Return m_clsListTimeSegment
            End Get
            Set(ByVal value As List(Of TimeSegment))
                m_clsListTimeSegment = value
            End Set
        End Property
    End Class

    '时间窗口实体定义
    Public Class NaviActItem
        ''' <summary>
        ''' One entry in the time window navigation. ActIndexInfo starts as a fresh object while the
        ''' media library reference starts as Nothing, so code reading clsMediaLib must handle the
        ''' missing case.
        ''' </summary>
        Private m_strActShowInfo As String                          '活动编码对应的显示信息
        Private m_strToolTip As String
        Private m_clsActIndex As New EMRS.DataModel.IHDActIndexInfo
        Private m_clsMediaLib As EMRS.DataModel.IHDMediaLibraryInfo = Nothing

        Public Property ActShowInfo() As String
            Get
                Return m_strActShowInfo
            End Get
            Set(ByVal Value As String)
                m_strActShowInfo = Value
            End Set
        End Property
        Public Property ToolTip() As String
            Get
                Return Me.m_strToolTip
            End Get
            Set(ByVal value As String)
                Me.m_strToolTip = value
            End Set
        End Property
        Public Property ActIndexInfo() As EMRS.DataModel.IHDActIndexInfo
            Get
                Return m_clsActIndex
            End Get
            Set(ByVal Value As EMRS.DataModel.IHDActIndexInfo)
                m_clsActIndex = Value
            End Set
        End Property

        Public Property clsMediaLib() As EMRS.DataModel.IHDMediaLibraryInfo
            Get
                Return m_clsMediaLib
            End Get
            Set(ByVal Value As EMRS.DataModel.IHDMediaLibraryInfo)
                m_clsMediaLib = Value
            End Set
        End Property
    End Class

    '趋势图
    Public Class TrendChartElement
        ''' <summary>
        ''' One point of a trend chart. Assigning Nothing to a Double, Point or Color field gives
        ''' its default value, so data and time start at 0, the point at (0,0) and the point colour
        ''' at Color.Empty; the nullable line colour and width start without a value.
        ''' </summary>
        Private m_EleData As Double = Nothing   '具体的值
        Private m_EleTime As Double = Nothing   '这个值所对应的时间
        Private m_EleTemperatureType As Nullable(Of Double)  '是哪一种体温（肛温，口温，腋温，无意义）
        Private m_ElePoint As Drawing.Point = Nothing '点坐标
        Private m_PointColor As Drawing.Color = Nothing '点颜色
        Private m_LineColor As Nullable(Of Drawing.Color)    '从前一点到现有这点的线条的颜色
        Private m_DrawWidth As Nullable(Of Integer)  '线与点的直径

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets value, time and temperature type through the properties; screen point, colours and
        ''' width are left for the drawing code to set later.
        ''' </summary>
        Sub New(ByVal dEleData As Double, ByVal dEleTime As Double, ByVal dEleTemperatureType As Nullable(Of Double))
            Me.EleData = dEleData
            Me.EleTime = dEleTime
            Me.EleTemperatureType = dEleTemperatureType
        End Sub

        Public Property EleData() As Double
            Get
                Return Me.m_EleData
            End Get
            Set(ByVal Value As Double)
                Me.m_EleData = Value
            End Set
        End Property

        ''' <summary>
        ''' EleTime is a Double rather than a date, so whatever time scale it uses is decided by the
        ''' code that fills it.
        ''' </summary>
        Public Property EleTime() As Double
            Get
                Return Me.m_EleTime
            End Get
            Set(ByVal Value As Double)
                Me.m_EleTime = Value
            End Set
        End Property

        Public Property EleTemperatureType() As Double?
            Get
                Return Me.m_EleTemperatureType
            End Get
            Set(ByVal Value As Nullable(Of Double))
                Me.m_EleTemperatureType = Value
            End Set
        End Property
        Public Property ElePoint() As Drawing.Point
            Get
                Return Me.m_ElePoint
            End Get
            Set(ByVal value As Drawing.Point)
                Me.m_ElePoint = value
            End Set
        End Property

        Public Property PointColor() As Drawing.Color
            Get
                Return Me.m_PointColor
            End Get
            Set(ByVal value As Drawing.Color)
                Me.m_PointColor = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing here means no line colour was given for the segment leading into this point; the
        ''' drawing code decides what to do then.
        ''' </summary>
        Public Property LineColor() As Nullable(Of Drawing.Color)
            Get
                Return Me.m_LineColor
            End Get
            Set(ByVal value As Nullable(Of Drawing.Color))
                Me.m_LineColor = value
            End Set
        End Property

        ''' <summary>
        ''' The getter falls back to 1 when no width was set, so callers never receive a value
        ''' without content even though the type is nullable. Setting Nothing and reading back
        ''' yields 1; setting 3 yields 3.
        ''' </summary>
        Public Property DrawWidth() As Nullable(Of Integer)
            Get
                Return Me.m_DrawWidth.GetValueOrDefault(1)
            End Get
            Set(ByVal value As Nullable(Of Integer))
                Me.m_DrawWidth = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' One chart series: its points, a type key, a colour and limit values. UpLimit and LowLimit
    ''' start at 0 because Nothing on a Double is 0, so a series whose limits were never set has
    ''' both limits at 0.
    ''' </summary>
    Public Class TrendChartItem
        Private m_listTrendChartElement As New List(Of TrendChartElement)
        Private m_ItemType As String
        Private m_Color As Drawing.Color = Nothing
        Private m_UpLimit As Double = Nothing           '上限值
        Private m_LowLimit As Double = Nothing          '下限值

        Public Property TrendChartElementList() As List(Of TrendChartElement)
            Get
                Return m_listTrendChartElement
            End Get
            Set(ByVal value As List(Of TrendChartElement))
                m_listTrendChartElement = value
            End Set
        End Property


        Public Property ItemType() As String
            Get
                Return m_ItemType
            End Get
            Set(ByVal value As String)
                m_ItemType = value
            End Set
        End Property

        Public Property Color() As Drawing.Color
            Get
                Return m_Color
            End Get
            Set(ByVal value As Drawing.Color)
                m_Color = value
            End Set
        End Property


        Public Property UpLimit() As Double
            Get
                Return m_UpLimit
            End Get
            Set(ByVal value As Double)
                m_UpLimit = value
            End Set
        End Property

        Public Property LowLimit() As Double
            Get
                Return m_LowLimit
            End Get
            Set(ByVal value As Double)
                m_LowLimit = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A list of chart series that can also be looked up by ItemType text, in addition to the
    ''' integer index inherited from List.
    ''' </summary>
    Public Class TrendChartItemList
        Inherits Global.System.Collections.Generic.List(Of TrendChartItem)

        ''' <summary>
        ''' Linear scan that stops at the first series whose ItemType equals strType. Visual Basic
        ''' string equality treats Nothing and "" as equal, so ContainsType("") is True when any
        ''' series has ItemType Nothing.
        ''' </summary>
        Public Function ContainsType(ByVal strType As String) As Boolean
            Dim item As TrendChartItem

            For Each item In Me
                If strType = item.ItemType Then Return True
            Next

            Return False
        End Function

        ''' <summary>
        ''' String-keyed default property beside the inherited integer one: list("BP") looks up by
        ''' type, list(0) by position. Inside, Me.Item(nIndex) takes an Integer and so resolves to
        ''' the inherited indexer, not to this one. It returns the first match or Nothing when none
        ''' matches, so callers must check for Nothing; duplicate types beyond the first are
        ''' unreachable through this lookup.
        ''' </summary>
        Default Public Overloads ReadOnly Property Item(ByVal strType As String) As TrendChartItem
            Get
                Dim nIndex As Integer
                For nIndex = 0 To Me.Count - 1 Step 1
                    If Me.Item(nIndex).ItemType = strType Then
                        Return Me.Item(nIndex)
                    End If
                Next
                Return Nothing
            End Get
        End Property

    End Class
    '不同的医生个人的各项病历join管理信息
    Public Structure Struct_MRDiffInfo
        ''' <summary>
        ''' Medical record status for one responsible doctor on a patient.
        ''' </summary>
        Public strRequestDoctorID As String         '责任医生ID
        Public eMEStatus As GlobalEnum.Enum_MRStatus                                 'A 待写入院病历　B 留观待写入院病历　入院未出院 C　归档病历　D　门诊病历（入院转住院） E　入院未写病历   F　出院未归档    G　入院已归档  (H门诊病历（入院未转住院）+J)

        ''' <summary>
        ''' Resetting sets the status to InP_NotArchive, not to the enum's zero member, so a reset
        ''' value and a never-assigned value of eMEStatus can differ.
        ''' </summary>
        Public Sub Reset()
            strRequestDoctorID = String.Empty

            eMEStatus = GlobalEnum.Enum_MRStatus.InP_NotArchive
        End Sub
    End Structure


    '医嘱加费用，为输入医嘱提供素材
    Public Class ClassOrderAndCost
        ''' <summary>
        ''' An order paired with its cost lines as input material for order entry. The order starts
        ''' as a new object but the cost list starts as Nothing, so callers must create it before
        ''' adding costs.
        ''' </summary>
        Public clsOrder As EMRS.DataModel.IHDOrder = New EMRS.DataModel.IHDOrder()
        Public clsListOrderCost As EMRS.DataModel.IHDOrderCostList
    End Class

    'DataGrid ComboxColumn时用到数据源
    Public Class DynComboBoxDataSource
        ''' <summary>
        ''' Holds only the display and value member names used when binding a grid combo box column;
        ''' the data itself is supplied elsewhere.
        ''' </summary>
        Sub New()

        End Sub
        Private m_DisplayMember As String
        Property DisplayMember() As String
            Get
                Return m_DisplayMember
            End Get
            Set(ByVal value As String)
                m_DisplayMember = value
            End Set
        End Property
        Private m_ValueMember As String
        Property ValueMember() As String
            Get
                Return m_ValueMember
            End Get
            Set(ByVal value As String)
                m_ValueMember = value
            End Set
        End Property


    End Class

    ''' <summary>
    ''' Typed list of OrderSerialNoEntry items with no members of its own beyond those of List.
    ''' </summary>
    Public Class OrderSerialNoEntryList
        Inherits List(Of OrderSerialNoEntry)


    End Class

    ''' <summary>
    ''' Identifies one order execution by patient, visit, order number, sub-number and perform
    ''' schedule. There is no parameterless constructor, so every entry must be created with all
    ''' five values, though the properties still allow changes afterwards.
    ''' </summary>
    Public Class OrderSerialNoEntry
        Public Property PatientId() As String
            Get
                Return Me.m_strPatientId
            End Get
            Set(ByVal value As String)
                Me.m_strPatientId = value
            End Set
        End Property
        Private m_strPatientId As String
        Public Property VisitId() As Integer
            Get
                Return Me.m_nVisitId
            End Get
            Set(ByVal value As Integer)
                Me.m_nVisitId = value
            End Set
        End Property
        Private m_nVisitId As Integer
        Public Property OrderNo() As Integer
            Get
                Return Me.m_nOrderNo
            End Get
            Set(ByVal value As Integer)
                Me.m_nOrderNo = value
            End Set
        End Property
        Private m_nOrderNo As Integer
        Public Property OrderSubNo() As Integer
            Get
                Return Me.m_nOrderSubNo
            End Get
            Set(ByVal value As Integer)
                Me.m_nOrderSubNo = value
            End Set
        End Property
        Private m_nOrderSubNo As Integer

        Public Property PerformSchedule() As String
            Get
                Return Me.m_strPerformSchedule
            End Get
            Set(ByVal value As String)
                Me.m_strPerformSchedule = value
            End Set
        End Property
        Private m_strPerformSchedule As String

        Public Sub New(ByVal patientId As String, _
                        ByVal visitId As Integer, _
                        ByVal orderNo As Integer, _
                        ByVal orderSubNo As Integer, _
                       ByVal strPerformSchedule As String)
            Me.m_strPatientId = patientId
            Me.m_nVisitId = visitId
            Me.m_nOrderNo = orderNo
            Me.m_nOrderSubNo = orderSubNo
            Me.m_strPerformSchedule = strPerformSchedule
        End Sub
    End Class

    ''' <summary>
    ''' Three order cost permissions for new, modify and delete, all starting False, so a fresh
    ''' instance grants nothing until they are set.
    ''' </summary>
    Public Class OrderCostsRights
        Private m_bNewOrderCost As Boolean = False
        Public Property NewOrderCostsRight() As Boolean
            Get
                Return Me.m_bNewOrderCost
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bNewOrderCost = Value
            End Set
        End Property
        Private m_bModifyOrderCost As Boolean = False
        Public Property ModifyOrderCostsRight() As Boolean
            Get
                Return Me.m_bModifyOrderCost
            End Get
            Set(ByVal value As Boolean)
                Me.m_bModifyOrderCost = value
            End Set
        End Property

        Private m_bDelOrderCost As Boolean = False
        Public Property DelOrderCostsRight() As Boolean
            Get
                Return Me.m_bDelOrderCost
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bDelOrderCost = Value
            End Set
        End Property

        ''' <summary>
        ''' Sets all three rights back to False; the method name is spelled ResertRights.
        ''' </summary>
        Public Sub ResertRights()
            Me.m_bNewOrderCost = False
            Me.m_bModifyOrderCost = False
            Me.m_bDelOrderCost = False
        End Sub
    End Class
    '输入医嘱  集体医嘱输入码定义
    Public Class InPDeptGroupOrder
        ''' <summary>
        ''' A department code with its group order list used as input codes during order entry. The
        ''' constructor gives a ready empty list.
        ''' </summary>
        Public strDeptCode As String    '科室编码
        Public clslstGroupOrder As EMRS.DataModel.IHDGroupOrderList
        Public Sub New()
            clslstGroupOrder = New EMRS.DataModel.IHDGroupOrderList()
        End Sub

        ''' <summary>
        ''' Clear sets the list to Nothing rather than emptying it, so after Clear the list must be
        ''' recreated before anything is added to clslstGroupOrder.
        ''' </summary>
        Public Sub Clear()
            strDeptCode = String.Empty
            clslstGroupOrder = Nothing
        End Sub
    End Class

    '输入医嘱  子医嘱加费用，为输入医嘱提供素材
    Public Class ClassExecuteOrderAndCosts
        ''' <summary>
        ''' Same pairing as ClassOrderAndCost but for a sub-order: the execute order starts as a new
        ''' object and the cost list starts as Nothing.
        ''' </summary>
        Public clsExecuteOrder As EMRS.DataModel.IHDExecuteOrder = New EMRS.DataModel.IHDExecuteOrder()
        Public clsListOrderCost As EMRS.DataModel.IHDOrderCostList
    End Class

    '每一个体征项目的信息
    Public Structure Struct_ExamItemInfo
        ''' <summary>
        ''' One vital-sign item: the shared item data plus the name of its extended subclass.
        ''' </summary>
        Public oIHDPatExamItem As EMRS.DataModel.IHDPatExamItem  '每一个体征项目的基类信息
        Public strExamSubClass As String '每一个体征项目的扩展子类名称
        ''' <summary>
        ''' Reset gives the item a brand-new data object, so any other copy of this structure keeps
        ''' pointing at the old one.
        ''' </summary>
        Public Sub Reset()
            Me.oIHDPatExamItem = New EMRS.DataModel.IHDPatExamItem()
            Me.strExamSubClass = String.Empty
        End Sub
    End Structure
    '体格检查细项
    Public Structure Struct_ExamApplyInfo
        ''' <summary>
        ''' One physical examination request with its item list. Copying the structure copies the
        ''' list reference, so two copies share one list until Reset gives this one a new list.
        ''' </summary>
        Public strExamNo As String '数据实体
        Public strExamClass As String '数据实体
        Public strReqPhysician As String '数据实体
        Public strReqDateTime As String '数据实体
        Public lstExamItemInfo As List(Of Struct_ExamItemInfo)
        ''' <summary>
        ''' The four header strings become empty and the item list becomes a new empty list, so
        ''' after Reset lstExamItemInfo is never Nothing.
        ''' </summary>
        Public Sub Reset()
            Me.strExamNo = String.Empty
            Me.strExamClass = String.Empty
            Me.strReqPhysician = String.Empty
            Me.strReqDateTime = String.Empty
            Me.lstExamItemInfo = New List(Of Struct_ExamItemInfo)
        End Sub
    End Structure
    '事件：PASS - 跟踪监测
    Public Structure struct_PASSPatientInfo
        ''' <summary>
        ''' Patient data for the PASS tracking and monitoring calls. Identifiers are strings and
        ''' only birthday is a Date, whose unset value is DateTime.MinValue.
        ''' </summary>
        Public strPatientID As String  '病人的患者编号
        Public strVisitID As String    '病人次
        Public strName As String  '病人的姓名
        Public strSex As String  '病人的性别
        Public dtBirthday As Date  '病人的出生日期
        Public strWeight As String '病人的体重
        Public strHeight As String '病人的身高
        Public strDepartmentID As String '病人的科室代码
        Public strDepartmentName As String '病人的科室名称
        Public strDoctorID As String '病人的医生编号
        Public strDoctorName As String '病人的医生名称
        Public strLeaveHospitalDate As String '病人的离院日期（正常出院日期）
        ''' <summary>
        ''' Without a patient ID the record is invalid at once; with one, visit, name, sex and a
        ''' real birthday are all required. Weight, height, department, doctor and leave date are
        ''' never checked, so a record missing them still passes. Example: ID "A1", visit "1", name
        ''' and sex set, birthday MinValue returns False.
        ''' </summary>
        Public Function IsValid() As Boolean
            If String.IsNullOrEmpty(Me.strPatientID) = False Then
                If String.IsNullOrEmpty(Me.strVisitID) = True Then Return False
                If String.IsNullOrEmpty(Me.strName) = True Then Return False
                If String.IsNullOrEmpty(Me.strSex) = True Then Return False
                If Me.dtBirthday = System.DateTime.MinValue Then Return False
            Else
                Return False
            End If
            Return True
        End Function
    End Structure
    ''' <summary>
    ''' Minimal drug data for the PASS calls.
    ''' </summary>
    Public Structure struct_PASSDrugInfo
        Public strDrugCode As String  '药物编码
        Public strDrugName As String  '药物名称
        Public strDoseUnit As String  '单位剂量单位
        Public strRouteName As String  '给药途径名称
        ''' <summary>
        ''' Code and name are both required; dose unit and route are optional. Either one empty or
        ''' Nothing gives False.
        ''' </summary>
        Public Function IsValid() As Boolean
            If String.IsNullOrEmpty(Me.strDrugCode) = True OrElse String.IsNullOrEmpty(Me.strDrugName) = True Then
                Return False
            Else
                Return True
            End If
        End Function
    End Structure
    'PASS - 查询处方信息
    Public Structure struct_PASSRecipeInfo
        ''' <summary>
        ''' One prescribed order for the PASS prescription query. Frequency counts are plain
        ''' Integers, so their unset value is 0.
        ''' </summary>
        Public strOrderUniqueCode As String  '医嘱唯一编码（仅从上一欢迎页面中获取到的后台数据）；修改时：医嘱唯一编码+!
        Public strDrugCode As String  '药物编码
        Public strDrugName As String  '药物名称
        Public strSingleDose As String  '单次剂量(数值)
        Public strDoseUnit As String  '单次剂量单位
        Public nFreq_Counter As Integer  '单位时间内给药频率
        Public nFreq_Interval As Integer  '给药时间频率
        Public strFreq_Interval_Unit As String  '给药时间频率单位
        Public dtStartOrderDate As Date  '医嘱开始时间
        Public dtStopOrderDate As Date  '医嘱停止时间
        Public strRouteName As String  '给药途径名称
        Public strGroupTag As String  '成组标记
        Public strOrderType As String  'ORDERTYPE（0--长期医嘱（分条打印，不复核）;1--长期医嘱（合并打印，不复核）;2--临时医嘱;3--嘱托）
        Public strDoctorID As String  '医生编号
        Public strDoctorName As String  '医生名字
        ''' <summary>
        ''' Requires the order unique code first, then every listed text field and a start date
        ''' other than MinValue. nFreq_Counter, nFreq_Interval, the stop date and the doctor ID are
        ''' not checked, so a zero frequency or an unset stop date still passes, while an empty
        ''' strDoctorName fails.
        ''' </summary>
        Public Function IsValid() As Boolean
            If String.IsNullOrEmpty(Me.strOrderUniqueCode) = False Then
                If String.IsNullOrEmpty(Me.strDrugCode) = True Then Return False
                If String.IsNullOrEmpty(Me.strDrugName) = True Then Return False
                If String.IsNullOrEmpty(Me.strSingleDose) = True Then Return False
                If String.IsNullOrEmpty(Me.strDoseUnit) = True Then Return False
                If String.IsNullOrEmpty(Me.strFreq_Interval_Unit) = True Then Return False
                If Me.dtStartOrderDate = System.DateTime.MinValue Then Return False
                If String.IsNullOrEmpty(Me.strRouteName) = True Then Return False
                If String.IsNullOrEmpty(Me.strGroupTag) = True Then Return False
                If String.IsNullOrEmpty(Me.strOrderType) = True Then Return False
                If String.IsNullOrEmpty(Me.strDoctorName) = True Then Return False
            Else
                Return False
            End If

            Return True
        End Function
    End Structure
    ''' <summary>
    ''' Variant of the PASS prescription record with a frequency string and a prescription date.
    ''' </summary>
    Public Structure struct_PASSRecipeInfoDT
        Public strOrderUniqueCode As String  '医嘱唯一编码（仅从上一欢迎页面中获取到的后台数据）；修改时：医嘱唯一编码+!
        Public strOrderType As String  'ORDERTYPE（0--长期医嘱（分条打印，不复核）;1--长期医嘱（合并打印，不复核）;2--临时医嘱;3--嘱托）
        Public strGroupTag As String  '成组标记
        Public strDrugCode As String  '药物编码
        Public strDrugName As String  '药物名称
        Public strSingleDose As String  '单次剂量（数值）
        Public strFrequency As String
        Public nFreq_Counter As Integer    '给药持续天数
        Public strDoseUnit As String       '单次剂量单位
        Public strRouteName As String      '给药途径名称
        Public dtStartOrderDateTime As DateTime    '医嘱开始时间
        Public dtStopOrderDateTime As DateTime   ' 医嘱停止时间

        Public dtPrescriptionDateTime As DateTime  '处方日期
        ''' <summary>
        ''' Same pattern as struct_PASSRecipeInfo.IsValid but without the frequency unit and doctor
        ''' name checks; frequency, stop date and prescription date are never checked, so only the
        ''' start date must be set.
        ''' </summary>
        Public Function IsValid() As Boolean
            If String.IsNullOrEmpty(Me.strOrderUniqueCode) = False Then
                If String.IsNullOrEmpty(Me.strDrugCode) = True Then Return False
                If String.IsNullOrEmpty(Me.strDrugName) = True Then Return False
                If String.IsNullOrEmpty(Me.strSingleDose) = True Then Return False
                If String.IsNullOrEmpty(Me.strDoseUnit) = True Then Return False
                If Me.dtStartOrderDateTime = System.DateTime.MinValue Then Return False
                If String.IsNullOrEmpty(Me.strRouteName) = True Then Return False
                If String.IsNullOrEmpty(Me.strGroupTag) = True Then Return False
                If String.IsNullOrEmpty(Me.strOrderType) = True Then Return False
            Else
                Return False
            End If
            Return True
        End Function
    End Structure
    '病人提醒信息管理
    Public Class RemindList
        ''' <summary>
        ''' Process-wide reminder list shared by every form; because the field is Shared and public,
        ''' any code can change it directly, and only RemoveItemFromRemindList raises the change
        ''' event.
        ''' </summary>
        Public Shared g_lstRemindInfo As New EMRS.DataModel.IHDRemindList

        ''' <summary>
        ''' Shared event without arguments; handlers must read g_lstRemindInfo themselves to learn
        ''' the new count.
        ''' </summary>
        Public Shared Event UpdateRemindCount()

        ''' <summary>
        ''' With the default ID 0 nothing is removed and the event is raised, which gives callers a
        ''' way to ask for a count refresh without a removal.
        ''' </summary>
        Public Shared Sub RemoveItemFromRemindList(Optional ByVal lRemindID As Long = 0)
            If lRemindID = 0 Then
                RaiseEvent UpdateRemindCount()
                Exit Sub
            End If

            Dim oRemindItem As EMRS.DataModel.IHDRemind

            ' Items whose lRemindID has no value are skipped, so they can never be removed by this
            ' routine.
            For Each oRemindItem In g_lstRemindInfo
                If oRemindItem.lRemindID IsNot Nothing Then
                    If oRemindItem.lRemindID.Value = lRemindID Then
                        ' Exit Sub follows the removal straight away, so the loop never asks the
                        ' enumerator for another item after the list has changed. Only the first
                        ' item with the matching ID is removed; if no item matches, the event is
                        ' not raised.
                        g_lstRemindInfo.Remove(oRemindItem)

                        RaiseEvent UpdateRemindCount()
                        Exit Sub
                    End If
                End If
            Next
        End Sub
    End Class
    '打印机信息表
    Public Class PrinterSettingInfo
        ''' <summary>
        ''' One printer setting: printer name, what it prints, the default printer and whether the
        ''' user may change it.
        ''' </summary>
        Private m_strPrintName As String
        Public Property strPrintName() As String
            Get
                Return Me.m_strPrintName
            End Get
            Set(ByVal value As String)
                Me.m_strPrintName = value
            End Set
        End Property

        Private m_strPrintContent As String
        Public Property strPrintContent() As String
            Get
                Return Me.m_strPrintContent
            End Get
            Set(ByVal value As String)
                Me.m_strPrintContent = value
            End Set
        End Property

        Private m_strDefaultPrinter As String
        Public Property strDefaultPrinter() As String
            Get
                Return Me.m_strDefaultPrinter
            End Get
            Set(ByVal value As String)
                Me.m_strDefaultPrinter = value
            End Set
        End Property

        Private m_bCanModified As Boolean
        Public Property bCanModified() As Boolean
            Get
                Return Me.m_bCanModified
            End Get
            Set(ByVal value As Boolean)
                Me.m_bCanModified = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Holds only a printer name.
    ''' </summary>
    Public Class PrinterInfo
        Private m_strName As String
        Public Property strName() As String
            Get
                Return Me.m_strName
            End Get
            Set(ByVal value As String)
                Me.m_strName = value
            End Set
        End Property
    End Class
    '按照执行科室输出text(护士站中打印输出时，按照子医嘱的执行科室进行分开的输出设置）
    Public Class ExecutePathSetting
        ''' <summary>
        ''' Output paths for one order type, used when nurse station printing is split by the
        ''' executing department of sub-orders. The path list starts empty and the setter replaces
        ''' it outright.
        ''' </summary>
        Private m_strOrderType As String = String.Empty
        Public Property strOrderType() As String
            Get
                Return Me.m_strOrderType
            End Get
            Set(ByVal value As String)
                Me.m_strOrderType = value
            End Set
        End Property

        Private m_strListExecutePath As New List(Of String)
        Public Property strListExecutePath() As List(Of String)
            Get
                Return Me.m_strListExecutePath
            End Get
            Set(ByVal value As List(Of String))
                Me.m_strListExecutePath = value
            End Set
        End Property
    End Class

    '打印输出时的排序内容 
    Public Class OrderPrintSortSetting
        ''' <summary>
        ''' One sort setting for printed orders: a name, the ordered content keys and the execute
        ''' path settings, each list starting empty so it can be added to without a Nothing check.
        ''' </summary>
        Private m_strName As String = String.Empty
        Public Property strName() As String
            Get
                Return Me.m_strName
            End Get
            Set(ByVal value As String)
                Me.m_strName = value
            End Set
        End Property
        Private m_strListOrderContent As New List(Of String)
        Public Property strListOrderContent() As List(Of String)
            Get
                Return Me.m_strListOrderContent
            End Get
            Set(ByVal value As List(Of String))
                Me.m_strListOrderContent = value
            End Set
        End Property
        Private m_clsListExecutePath As New List(Of ExecutePathSetting)
        Public Property clsListExecutePathSetting() As List(Of ExecutePathSetting)
            Get
                Return Me.m_clsListExecutePath
            End Get
            Set(ByVal value As List(Of ExecutePathSetting))
                Me.m_clsListExecutePath = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' One extended vital sign name with a flag for whether it has been entered today; the name
    ''' starts as an empty string and the flag as False.
    ''' </summary>
    Public Class VitalSignExtra
        Private m_strName As String = String.Empty
        Public Property strVitalSignExtraName() As String
            Get
                Return Me.m_strName
            End Get
            Set(ByVal value As String)
                Me.m_strName = value
            End Set
        End Property
        Private m_bInputToday As Boolean = False
        Public Property bInputToday() As Boolean
            Get
                Return Me.m_bInputToday
            End Get
            Set(ByVal value As Boolean)
                Me.m_bInputToday = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Client-wide settings loaded from a settings file: refresh intervals, print sorts,
    ''' dispensaries, stock places, layout positions and more. Most list fields start as Nothing,
    ''' and layout sizes are kept as strings that the reading code must parse.
    ''' </summary>
    Public Structure Struct_SysSetting
        Public nIntegViewRepeatTime As Integer
        Public nNaviBrowseRepeatTime As Integer
        Public nOutpWaitQueueRepeatTime As Integer
        Public nInpWaitQueueRepeatTime As Integer
        Public nOrderTranscribRemindRepeatTime As Integer
        Public nMRRecordRemindRepeatTime As Integer
        Public dtOverCycleRemindTime As String
        Public nEveryPersonRemindCount As Integer
        Public nLastWeekRemindRepeatTime As Integer
        '瓶签/输液卡打印
        Public bPrintLine As Boolean
        '是否出院必须检出模式(LeaveHosp:弹出警告，CheckDisch:出院时,强制检出;)
        Public bHasCheckOutWhenDisCharge As Object
        '生命体征起点
        Public strVitalSignsStartPoint As String
        Public strBedCardType As String
        '医嘱执行单、瓶签的排序设置
        Public clsListExecuteSheetSort As List(Of OrderPrintSortSetting)
        Public clsListOrderLabelSort As List(Of OrderPrintSortSetting)   '瓶签排序设置
        Public lststrBedLbl As List(Of String)
        Public bIsAllBedLbl As Boolean
        Public bCheckDrug As Boolean   '是否门诊药房配药
        Public bFileLoaded As Boolean
        Public lstoPrescFileStyle As List(Of PrescFileStyle) '医生系统 处方格式
        Public inputLanguage As Windows.Forms.InputLanguage
        Public lststDispensary As List(Of struct_Dispensary) '药房

        Public lststStockIn As List(Of struct_Stock)    '库存

        '护士站
        Public lststNurseStockIn As List(Of struct_Stock)
        Public strDefaultStorage As String 'EnumInventoryType.Medicine
        Public strDefaultStorageIn As String '护士站使用  EnumInventoryType.Medicine
        Public strDefaultPrescType As String
        Public clsListVitalSignName As List(Of VitalSignExtra) '体征扩展属性
        Public bManageDrugCabinet As Boolean
        Public strLayDrugDispensaryCode As String
        Public strLayDrugDispensaryName As String
        Public bBilling As Boolean
        Public clsListPrinterInfo As List(Of PrinterSettingInfo)
        '用于体温图表变量
        Public clsVitalSignSheetSetting As BodyTempratureControl.VitalSignSheetSetting
        '''''''''DataGrid位置
        Public strLabLocationX As String
        Public strLabLocationY As String
        Public strLabWidth As String
        Public strLabHeight As String
        Public strLeftControlWidth As String
        ''''''''''''''''''''''''''
        Public bCallPatLink As Boolean
        '是否自动刷新 相信不只是护士站界面会用到
        Public nRefreshIntaval As Integer
        Public nRemindIntaval As Integer '提醒刷新间隔
        '是否刷新医嘱拒绝情况 相信不只是护士站界面会用到
        Public nRefreshPerformInteval As Integer
        '''''''''临床路径位置''''''
        Public strClinicRecLocationX As String
        Public strClinicRecLocationY As String
        Public strClinicRecWidth As String
        Public strClinicRecHeight As String
        Public strClinicRecLeftControlWidth As String
        Public strConstrainChargeType As String
        Public bIsOrderSubmit As Boolean   '门诊输入医嘱，输入项目时是否自动提交，待调用的CDSS文件
        ''''''临床医学影像信息系统设置
        Public strMedocInfectID As String
        '''''住院输入处方，完毕医嘱是否需要隐藏
        Public strPrintHospitalTag As String
        Public IsUsedSpecialCare As Boolean
        Public strListVitalSignSheetSetting As List(Of String)
        ''' <summary>
        ''' Validity depends only on bFileLoaded; no other field is checked, so a struct marked
        ''' loaded counts as valid even when its lists are Nothing.
        ''' </summary>
        Public Function IsValid() As Boolean
            If Me.bFileLoaded Then
                Return True
            End If
            Return False
        End Function
    End Structure
    ''' <summary>
    ''' 业务日志类型：the business-log type numbers of GlobalEnum.Enum_Business_Type under the names
    ''' the business log shows.
    ''' </summary>
    Public Enum IHDEnumBusinessTypes
        历史处方查询_2 = GlobalEnum.Enum_Business_Type.ClinicOrders_OutpPrescs_Query
    End Enum
    ''' <summary>
    ''' Pairs business-log begin and end calls through a shared flag so at most one business is open
    ''' at a time from this class.
    ''' </summary>
    Public Class TraceRecordClass

        ''' <summary>
        ''' True only between a BeginBusiness whose log call succeeded and the matching successful
        ''' EndBusiness.
        ''' </summary>
        Private Shared m_bIsRecording As Boolean = False

        ''' <summary>
        ''' Starting a new business while one is open first closes the old one, with the default
        ''' success value True, before opening the new one.
        ''' </summary>
        Public Shared Sub BeginBusiness(ByVal nBusinessType As Integer, Optional ByVal strPatientID As String = "")
            If m_bIsRecording = True Then
                EndBusiness()
            End If

            ' Only the service exception type is caught here; when it occurs the method returns
            ' with the flag still False, so the following EndBusiness does nothing. Any other
            ' exception type propagates to the caller.
            Try
                IHDObject.clsBusinessLog.BeginBusiness(nBusinessType, strPatientID)
            Catch ex As CIHDWSException
                Return
            End Try

            m_bIsRecording = True
        End Sub

        ''' <summary>
        ''' Does nothing when no business is open, so calling it twice or without a prior begin is
        ''' harmless to the log.
        ''' </summary>
        Public Shared Sub EndBusiness(Optional ByVal bSuccessed As Boolean = True)
            If m_bIsRecording = False Then Return

            ' Any exception from the log call is swallowed and the method returns before clearing
            ' the flag, so the business still counts as open and the next BeginBusiness will try
            ' to end it again.
            Try
                IHDObject.clsBusinessLog.EndBusiness(bSuccessed)
            Catch ex As Exception
                Return
            End Try

            m_bIsRecording = False
        End Sub
    End Class
    ''' <summary>
    ''' A prescription ID with its outpatient prescription lines; the list starts empty and the
    ''' setter replaces it.
    ''' </summary>
    Public Class PrescOrder
        Private m_strPrescID As String = String.Empty
        Private m_oIHDPrescList As New EMRS.DataModel.IHDOutpPrescList()

        Public Property PrescID() As String
            Get
                Return Me.m_strPrescID
            End Get
            Set(ByVal Value As String)
                Me.m_strPrescID = Value
            End Set
        End Property

        Public Property PrescList() As EMRS.DataModel.IHDOutpPrescList
            Get
                Return Me.m_oIHDPrescList
            End Get
            Set(ByVal Value As EMRS.DataModel.IHDOutpPrescList)
                Me.m_oIHDPrescList = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' One prescription print style with the data file name that records its settings.
    ''' </summary>
    Public Class PrescFileStyle
        Private m_strStyleName As String = String.Empty
        Private m_strStyleDesc As String = String.Empty
        Private m_nIndicator As Integer = 0
        Private m_strDateFileName As String = String.Empty '记录数据到那个文件中
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Chains to the parameterless constructor first, then overwrites all four fields; when the
        ''' last two arguments are omitted the indicator is 0 and the data file name is
        ''' "PrescStypeFile.xml".
        ''' </summary>
        Sub New(ByVal strFileName As String, ByVal strStyleDesc As String, Optional ByVal nIndicator As Integer = 0, Optional ByVal strDateFileName As String = "PrescStypeFile.xml")
            Me.New()
            Me.m_strStyleName = strFileName
            Me.m_strStyleDesc = strStyleDesc
            Me.m_nIndicator = nIndicator
            Me.m_strDateFileName = strDateFileName
        End Sub

        Public Property StyleName() As String
            Get
                Return Me.m_strStyleName
            End Get
            Set(ByVal Value As String)
                Me.m_strStyleName = Value
            End Set
        End Property
        Public Property StyleDesc() As String
            Get
                Return Me.m_strStyleDesc
            End Get
            Set(ByVal Value As String)
                Me.m_strStyleDesc = Value
            End Set
        End Property
        Public Property Indicator() As Integer
            Get
                Return Me.m_nIndicator
            End Get
            Set(ByVal Value As Integer)
                Me.m_nIndicator = Value
            End Set
        End Property
        Public Property DateFileName() As String
            Get
                Return Me.m_strDateFileName
            End Get
            Set(ByVal Value As String)
                Me.m_strDateFileName = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' The input language field is Shared while the property a is per instance, so every instance
    ''' reads and writes the same value. The property is typed Object and the setter assigns it into
    ''' an InputLanguage field, so a value of another type fails at run time when set.
    ''' </summary>
    Public Class SystemSettingInputLanguage
        Public Shared m_SystemSettingInputLanguage As Windows.Forms.InputLanguage
        Public Property a() As Object
            Get
                Return m_SystemSettingInputLanguage

            End Get
            Set(ByVal Value As Object)
                m_SystemSettingInputLanguage = Value

            End Set
        End Property


    End Class

    ''' <summary>
    ''' Identifiers and type of an electronic record document. DocOperateTiem set to Nothing means
    ''' DateTime.MinValue, which is how an unset operation time reads.
    ''' </summary>
    Public Class EMRDocInfo
        Public DocID As String = String.Empty
        Public OldDocID As String = String.Empty
        Public DocKeyWord As String = String.Empty
        Public DocTypeID As String = String.Empty
        Public DocTypeName As String = String.Empty
        Public DocOperateTiem As DateTime = Nothing
    End Class

    '住院处方处理基础类
    Public Class InpPrescTag
        ''' <summary>
        ''' Edit state for one inpatient prescription line, with the same defaults as PrescTag:
        ''' Index -1 until placed in a list and PriceUnits 1.0.
        ''' </summary>
        Private m_bIsModified As Boolean = False '是否已修改
        Private m_bIsNewAdded As Boolean = False '是否是新增加的
        Private m_oIHDPresc As New EMRS.DataModel.IHDInpPresc '住院处方
        Private m_nIndex As Integer = -1 '标识处方在数据列表中的位置
        Private m_oIHDDrugMixedList As New EMRS.DataModel.IHDDrugMixedInfoList   '处方的背景医嘱
        Private m_bNewPresc As Boolean = False '是否是一个新处方
        Private m_nPrescNo As Integer = 0 '处方号
        Private m_strDispensary As String = String.Empty
        Private m_bIsModifyPrescNo As Boolean = False '是否修改了处方号
        Private m_bIsChineseMedical As Boolean = False '是否关联中药方剂
        Private m_dUnitCost As Double = 0.0 '单位成本
        Private m_dUnitCharge As Double = 0.0 '单位收费
        Private m_dUnit As Double = 1.0 '取价单位
        ''' <summary>
        ''' Same copy pattern as PrescTag.CloneMyself but for IHDInpPresc, whose field names differ
        ''' (dCosts, eChargeIndicator, strDrugNmae, strMemo), so the two clone routines cannot share
        ''' code. Any IHDInpPresc field not copied below starts at its default on the clone.
        ''' </summary>
        Public Function CloneMyself() As InpPrescTag
            Dim oPresc As New InpPrescTag
            oPresc.ModifyePrescNo = Me.ModifyePrescNo
            oPresc.Modified = Me.Modified
            oPresc.NewAdded = Me.NewAdded
            oPresc.Index = Me.Index
            oPresc.NewPresc = Me.NewPresc
            oPresc.PrescNo = Me.PrescNo
            oPresc.Dispensary = Me.Dispensary
            oPresc.ChineseMedical = Me.ChineseMedical
            oPresc.UnitCost = Me.UnitCost
            oPresc.UnitCharge = Me.UnitCharge
            oPresc.PriceUnits = Me.PriceUnits

            ' A new prescription object keeps edits on the clone away from the source tag's
            ' prescription.
            oPresc.IHDPresc = New EMRS.DataModel.IHDInpPresc
            oPresc.IHDPresc.eChargeItemClass = Me.IHDPresc.eChargeItemClass
            oPresc.IHDPresc.dAmount = Me.IHDPresc.dAmount
            oPresc.IHDPresc.dCharges = Me.IHDPresc.dCharges
            oPresc.IHDPresc.dCosts = Me.IHDPresc.dCosts
            oPresc.IHDPresc.dDosage = Me.IHDPresc.dDosage
            oPresc.IHDPresc.eChargeIndicator = Me.IHDPresc.eChargeIndicator
            oPresc.IHDPresc.nItemNo = Me.IHDPresc.nItemNo
            oPresc.IHDPresc.nPrescNo = Me.IHDPresc.nPrescNo
            oPresc.IHDPresc.nProvidedIndicator = Me.IHDPresc.nProvidedIndicator
            oPresc.IHDPresc.nRepetition = Me.IHDPresc.nRepetition
            oPresc.IHDPresc.nVisitId = Me.IHDPresc.nVisitId
            oPresc.IHDPresc.strAdministration = Me.IHDPresc.strAdministration
            oPresc.IHDPresc.strDispensary = Me.IHDPresc.strDispensary
            oPresc.IHDPresc.strDispensaryName = Me.IHDPresc.strDispensaryName
            oPresc.IHDPresc.strDosageUnits = Me.IHDPresc.strDosageUnits
            oPresc.IHDPresc.strDrugCode = Me.IHDPresc.strDrugCode
            oPresc.IHDPresc.strDrugNmae = Me.IHDPresc.strDrugNmae
            oPresc.IHDPresc.strDrugSpec = Me.IHDPresc.strDrugSpec
            oPresc.IHDPresc.strFirmId = Me.IHDPresc.strFirmId
            oPresc.IHDPresc.strFrequency = Me.IHDPresc.strFrequency
            oPresc.IHDPresc.strMemo = Me.IHDPresc.strMemo
            oPresc.IHDPresc.strPrescClass = Me.IHDPresc.strPrescClass
            oPresc.IHDPresc.strPrescId = Me.IHDPresc.strPrescId
            oPresc.IHDPresc.strPatientId = Me.IHDPresc.strPatientId
            oPresc.IHDPresc.strUnits = Me.IHDPresc.strUnits

            ' A new list object, so adding or removing entries on the clone leaves the source list
            ' unchanged.
            oPresc.IHDDrugMixedList = New EMRS.DataModel.IHDDrugMixedInfoList
            oPresc.IHDDrugMixedList.AddRange(Me.IHDDrugMixedList)
            Return oPresc
        End Function

        Public Property ModifyePrescNo() As Boolean
            Get
                Return Me.m_bIsModifyPrescNo
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsModifyPrescNo = Value
            End Set
        End Property

        Public Property Modified() As Boolean
            Get
                Return Me.m_bIsModified
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsModified = Value
            End Set
        End Property

        Public Property NewAdded() As Boolean
            Get
                Return Me.m_bIsNewAdded
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsNewAdded = Value
            End Set
        End Property

        Public Property IHDPresc() As EMRS.DataModel.IHDInpPresc
            Get
                Return Me.m_oIHDPresc
            End Get
            Set(ByVal Value As EMRS.DataModel.IHDInpPresc)
                Me.m_oIHDPresc = Value
            End Set
        End Property

        Public Property Index() As Integer
            Get
                Return Me.m_nIndex
            End Get
            Set(ByVal Value As Integer)
                Me.m_nIndex = Value
            End Set
        End Property

        Public Property IHDDrugMixedList() As EMRS.DataModel.IHDDrugMixedInfoList
            Get
                Return Me.m_oIHDDrugMixedList
            End Get
            Set(ByVal value As EMRS.DataModel.IHDDrugMixedInfoList)
                Me.m_oIHDDrugMixedList = value
            End Set
        End Property

        Public Property NewPresc() As Boolean
            Get
                Return Me.m_bNewPresc
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bNewPresc = Value
            End Set
        End Property

        Public Property PrescNo() As Integer
            Get
                Return Me.m_nPrescNo
            End Get
            Set(ByVal Value As Integer)
                Me.m_nPrescNo = Value
            End Set
        End Property

        Public Property Dispensary() As String
            Get
                Return Me.m_strDispensary
            End Get
            Set(ByVal Value As String)
                Me.m_strDispensary = Value
            End Set
        End Property
        '是否关联中药方剂
        Public Property ChineseMedical() As Boolean
            Get
                Return Me.m_bIsChineseMedical
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsChineseMedical = Value
            End Set
        End Property
        '单位成本
        Public Property UnitCost() As Double
            Get
                Return Me.m_dUnitCost
            End Get
            Set(ByVal Value As Double)
                Me.m_dUnitCost = Value
            End Set
        End Property
        '单位收费
        Public Property UnitCharge() As Double
            Get
                Return Me.m_dUnitCharge
            End Get
            Set(ByVal Value As Double)
                Me.m_dUnitCharge = Value
            End Set
        End Property
        '取价单位
        Public Property PriceUnits() As Double
            Get
                Return Me.m_dUnit
            End Get
            Set(ByVal Value As Double)
                Me.m_dUnit = Value
            End Set
        End Property
    End Class

    '住院处方（院内处方）处理基础类
    Public Class InHosPrescTag
        ''' <summary>
        ''' Edit state for one in-hospital prescription, which carries its own drug, dosage and
        ''' package details in addition to the wrapped data object. Here PrescNo is a string and
        ''' starts as Nothing, unlike the integer prescription numbers of the other tags.
        ''' </summary>
        Private m_bIsModified As Boolean = False '是否已修改
        Private m_bIsNewAdded As Boolean = False '是否是新增加的
        Private m_dPrescDate As DateTime = Nothing '处方日期
        Private m_strMemo As String = ""
        Private m_strDiagnose As String = ""
        Private m_strMajorRequire As String = ""
        Private m_oIHDInHosPresc As New EMRS.DataModel.IHDInHosPresc
        Private m_nIndex As Integer = -1 '标识处方在数据列表中的位置
        Private m_oIHDDrugMixedList As New EMRS.DataModel.IHDDrugMixedInfoList   '处方的背景医嘱
        Private m_bNewPresc As Boolean = False '是否是一个新处方
        Private m_strPrescNo As String = Nothing '处方号
        Private m_strDrugName As String = Nothing
        Private m_strDrugCode As String = Nothing
        Private m_strDrugSpec As String = Nothing
        Private m_strFirmId As String = Nothing
        Private m_nQuantity As Double = 0
        Private m_strPackageUnits As String = 0
        Private m_nAmountPerPackage As Double = 0
        Private m_strDispensary As String = String.Empty
        Private m_strPackageSpec As String
        Private m_nDosage As Double = 0
        Private m_strDosageUnits As String = Nothing
        Private m_strAdministration As String = Nothing
        Private m_strFrequency As String = Nothing
        Private m_bIsModifyPrescNo As Boolean = False '是否修改了处方号
        Private m_bIsChineseMedical As Boolean = False '是否关联中药方剂
        Private m_dUnitCost As Double = 0.0 '单位成本
        Private m_dUnitCharge As Double = 0.0 '单位收费
        Private m_dUnit As Double = 1.0 '取价单位
        ''' <summary>
        ''' Copies every tag property and then rebuilds the wrapped prescription field by field,
        ''' followed by a new mixed list. Any property added to InHosPrescTag or IHDInHosPresc needs
        ''' its own line here, or the clone will quietly keep the default.
        ''' </summary>
        Public Function CloneMyself() As InHosPrescTag
            Dim oPresc As New InHosPrescTag
            oPresc.ModifyePrescNo = Me.ModifyePrescNo
            oPresc.Modified = Me.Modified
            oPresc.NewAdded = Me.NewAdded
            oPresc.Index = Me.Index
            oPresc.NewPresc = Me.NewPresc
            oPresc.PrescNo = Me.PrescNo
            oPresc.Dispensary = Me.Dispensary
            oPresc.ChineseMedical = Me.ChineseMedical
            oPresc.UnitCost = Me.UnitCost
            oPresc.UnitCharge = Me.UnitCharge
            oPresc.PriceUnits = Me.PriceUnits
            oPresc.Memo = Me.Memo
            oPresc.PrescDate = Me.PrescDate
            oPresc.Diagnose = Me.Diagnose
            oPresc.MajorRequire = Me.MajorRequire
            oPresc.DrugName = Me.DrugName
            oPresc.DrugCode = Me.DrugCode
            oPresc.DrugSpec = Me.DrugSpec
            oPresc.FirmId = Me.FirmId
            oPresc.Quantity = Me.Quantity
            oPresc.PackageUnits = Me.PackageUnits
            oPresc.AmountPerPackage = Me.AmountPerPackage
            oPresc.PackageSpec = Me.PackageSpec
            oPresc.Dosage = Me.Dosage
            oPresc.DosageUnits = Me.DosageUnits
            oPresc.Administration = Me.Administration
            oPresc.Frequency = Me.Frequency

            oPresc.IHDInHosPresc = New EMRS.DataModel.IHDInHosPresc
            ' The item list is assigned as it stands rather than rebuilt the way the mixed list is
            ' rebuilt below, so whether clone and source end up sharing it depends on the type of
            ' clsListPrescItem.
            oPresc.IHDInHosPresc.clsListPrescItem = Me.IHDInHosPresc.clsListPrescItem
            oPresc.IHDInHosPresc.dtPrescDate = Me.IHDInHosPresc.dtPrescDate
            oPresc.IHDInHosPresc.nPrescSource = Me.IHDInHosPresc.nPrescSource
            oPresc.IHDInHosPresc.nPrescType = Me.IHDInHosPresc.nPrescType
            oPresc.IHDInHosPresc.nRepetition = Me.IHDInHosPresc.nRepetition
            oPresc.IHDInHosPresc.nVisitId = Me.IHDInHosPresc.nVisitId
            oPresc.IHDInHosPresc.strDispensary = Me.IHDInHosPresc.strDispensary
            oPresc.IHDInHosPresc.strDispensaryName = Me.IHDInHosPresc.strDispensaryName
            oPresc.IHDInHosPresc.strExecuteStatus = Me.IHDInHosPresc.strExecuteStatus
            oPresc.IHDInHosPresc.strMemo = Me.IHDInHosPresc.strMemo
            oPresc.IHDInHosPresc.strOrderNo = Me.IHDInHosPresc.strOrderNo
            oPresc.IHDInHosPresc.strPatientId = Me.IHDInHosPresc.strPatientId
            oPresc.IHDInHosPresc.strPrescAttr = Me.IHDInHosPresc.strPrescAttr
            oPresc.IHDInHosPresc.strPrescNo = Me.IHDInHosPresc.strPrescNo
            oPresc.IHDInHosPresc.strPrescRibedByDept = Me.IHDInHosPresc.strPrescRibedByDept
            oPresc.IHDInHosPresc.strPrescRibedByDoct = Me.IHDInHosPresc.strPrescRibedByDoct

            oPresc.IHDDrugMixedList = New EMRS.DataModel.IHDDrugMixedInfoList
            oPresc.IHDDrugMixedList.AddRange(Me.IHDDrugMixedList)
            Return oPresc
        End Function

        Public Property ModifyePrescNo() As Boolean
            Get
                Return Me.m_bIsModifyPrescNo
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsModifyPrescNo = Value
            End Set
        End Property

        Public Property Modified() As Boolean
            Get
                Return Me.m_bIsModified
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsModified = Value
            End Set
        End Property

        Public Property NewAdded() As Boolean
            Get
                Return Me.m_bIsNewAdded
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsNewAdded = Value
            End Set
        End Property

        Public Property AmountPerPackage() As Double
            Get
                Return Me.m_nAmountPerPackage
            End Get
            Set(ByVal Value As Double)
                Me.m_nAmountPerPackage = Value
            End Set
        End Property

        Public Property IHDInHosPresc() As EMRS.DataModel.IHDInHosPresc
            Get
                Return Me.m_oIHDInHosPresc
            End Get
            Set(ByVal Value As EMRS.DataModel.IHDInHosPresc)
                Me.m_oIHDInHosPresc = Value
            End Set
        End Property

        Public Property Index() As Integer
            Get
                Return Me.m_nIndex
            End Get
            Set(ByVal Value As Integer)
                Me.m_nIndex = Value
            End Set
        End Property

        Public Property IHDDrugMixedList() As EMRS.DataModel.IHDDrugMixedInfoList
            Get
                Return Me.m_oIHDDrugMixedList
            End Get
            Set(ByVal value As EMRS.DataModel.IHDDrugMixedInfoList)
                Me.m_oIHDDrugMixedList = value
            End Set
        End Property

        Public Property NewPresc() As Boolean
            Get
                Return Me.m_bNewPresc
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bNewPresc = Value
            End Set
        End Property

        Public Property PrescNo() As String
            Get
                Return Me.m_strPrescNo
            End Get
            Set(ByVal Value As String)
                Me.m_strPrescNo = Value
            End Set
        End Property

        Public Property Dispensary() As String
            Get
                Return Me.m_strDispensary
            End Get
            Set(ByVal Value As String)
                Me.m_strDispensary = Value
            End Set
        End Property

        Public Property PrescDate() As DateTime
            Get
                Return Me.m_dPrescDate
            End Get
            Set(ByVal Value As DateTime)
                Me.m_dPrescDate = Value
            End Set
        End Property

        Public Property Diagnose() As String
            Get
                Return Me.m_strDiagnose
            End Get
            Set(ByVal Value As String)
                Me.m_strDiagnose = Value
            End Set
        End Property

        Public Property MajorRequire() As String
            Get
                Return Me.m_strMajorRequire
            End Get
            Set(ByVal Value As String)
                Me.m_strMajorRequire = Value
            End Set
        End Property

        Public Property DrugName() As String
            Get
                Return Me.m_strDrugName
            End Get
            Set(ByVal Value As String)
                Me.m_strDrugName = Value
            End Set
        End Property

        Public Property DrugCode() As String
            Get
                Return Me.m_strDrugCode
            End Get
            Set(ByVal Value As String)
                Me.m_strDrugCode = Value
            End Set
        End Property

        Public Property DrugSpec() As String
            Get
                Return Me.m_strDrugSpec
            End Get
            Set(ByVal Value As String)
                Me.m_strDrugSpec = Value
            End Set
        End Property

        Public Property FirmId() As String
            Get
                Return Me.m_strFirmId
            End Get
            Set(ByVal Value As String)
                Me.m_strFirmId = Value
            End Set
        End Property

        Public Property Quantity() As Double
            Get
                Return Me.m_nQuantity
            End Get
            Set(ByVal Value As Double)
                Me.m_nQuantity = Value
            End Set
        End Property

        Public Property PackageUnits() As String
            Get
                Return Me.m_strPackageUnits
            End Get
            Set(ByVal Value As String)
                Me.m_strPackageUnits = Value
            End Set
        End Property

        Public Property PackageSpec() As String
            Get
                Return Me.m_strPackageSpec
            End Get
            Set(ByVal Value As String)
                Me.m_strPackageSpec = Value
            End Set
        End Property

        Public Property Dosage() As Double
            Get
                Return Me.m_nDosage
            End Get
            Set(ByVal Value As Double)
                Me.m_nDosage = Value
            End Set
        End Property

        Public Property DosageUnits() As String
            Get
                Return Me.m_strDosageUnits
            End Get
            Set(ByVal Value As String)
                Me.m_strDosageUnits = Value
            End Set
        End Property

        Public Property Administration() As String
            Get
                Return Me.m_strAdministration
            End Get
            Set(ByVal Value As String)
                Me.m_strAdministration = Value
            End Set
        End Property

        Public Property Frequency() As String
            Get
                Return Me.m_strFrequency
            End Get
            Set(ByVal Value As String)
                Me.m_strFrequency = Value
            End Set
        End Property

        Public Property Memo() As String
            Get
                Return Me.m_strMemo
            End Get
            Set(ByVal Value As String)
                Me.m_strMemo = Value
            End Set
        End Property
        '是否关联中药方剂
        Public Property ChineseMedical() As Boolean
            Get
                Return Me.m_bIsChineseMedical
            End Get
            Set(ByVal Value As Boolean)
                Me.m_bIsChineseMedical = Value
            End Set
        End Property
        '单位成本
        Public Property UnitCost() As Double
            Get
                Return Me.m_dUnitCost
            End Get
            Set(ByVal Value As Double)
                Me.m_dUnitCost = Value
            End Set
        End Property
        '单位收费
        Public Property UnitCharge() As Double
            Get
                Return Me.m_dUnitCharge
            End Get
            Set(ByVal Value As Double)
                Me.m_dUnitCharge = Value
            End Set
        End Property
        '取价单位
        Public Property PriceUnits() As Double
            Get
                Return Me.m_dUnit
            End Get
            Set(ByVal Value As Double)
                Me.m_dUnit = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' An inpatient prescription ID with two separate lists, one of inpatient prescription lines
    ''' and one of in-hospital prescriptions; both start empty and the setters replace them.
    ''' </summary>
    Public Class InpPrescOrder
        Private m_strPrescID As String = String.Empty
        Private m_oIHDPrescList As New EMRS.DataModel.IHDInpPrescList()
        Private m_oIHDHosPrescList As New EMRS.DataModel.IHDInHosPrescList()

        Public Property PrescID() As String
            Get
                Return Me.m_strPrescID
            End Get
            Set(ByVal Value As String)
                Me.m_strPrescID = Value
            End Set
        End Property

        Public Property PrescList() As EMRS.DataModel.IHDInpPrescList
            Get
                Return Me.m_oIHDPrescList
            End Get
            Set(ByVal Value As EMRS.DataModel.IHDInpPrescList)
                Me.m_oIHDPrescList = Value
            End Set
        End Property

        Public Property PrescHosList() As EMRS.DataModel.IHDInHosPrescList
            Get
                Return Me.m_oIHDHosPrescList
            End Get
            Set(ByVal Value As EMRS.DataModel.IHDInHosPrescList)
                Me.m_oIHDHosPrescList = Value
            End Set
        End Property
    End Class

#Region "IHDObject object"

    ''' <summary>
    ''' Process-wide access point for the service wrappers. All objects are created by the class's
    ''' shared initialization, so the first use of any IHDObject member builds them all together,
    ''' and an exception in any constructor leaves the whole class unusable for the rest of the
    ''' process.
    ''' </summary>
    Public Class IHDObject
        ''' <summary>
        ''' Must stay the first field: shared field initializers run in declaration order, and the
        ''' fields below pass g_clsCurUserSession to their constructors; moving it lower would hand
        ''' them Nothing. Every wrapper built with it shares this one session object.
        ''' </summary>
        Private Shared g_clsCurUserSession As New CIHDUserSession '当前登录用户的会话
        ''' <summary>
        ''' The base wrapper is the only one given a second argument, an empty string, alongside the
        ''' session.
        ''' </summary>
        Private Shared g_clsBaseAdmin As New CIHDBase(g_clsCurUserSession, String.Empty)
        ''' <summary>
        ''' Created without the session, unlike most wrappers here.
        ''' </summary>
        Private Shared g_clsActIndex As New CIHDActIndex
        Private Shared g_clsBusinessLog As New CIHDBusinessLog(g_clsCurUserSession) 'CIHDBusinessLog
        Private Shared g_clsDataBrowse As New CIHDDataBrowse(g_clsCurUserSession) 'CIHDDataBrowse
        Private Shared g_clsRemind As New CIHDRemind(g_clsCurUserSession) 'CIHDRemind
        ''' <summary>
        ''' Also built without the session, as are g_clsClientInfo and g_clsMessage below.
        ''' </summary>
        Private Shared g_clsActRemind As New CIHDActRemind()
        Private Shared g_clsClientInfo As New IHDMessage.DataModel.IHDClientInfo 'IHDMessage
        Private Shared g_clsMessage As New CIHDMessage
        Private Shared g_clsBloodAdmin As New CIHDBlood(g_clsCurUserSession) 'CIHDBlood
        Private Shared g_clsDrugAdmin As New CIHDDrug(g_clsCurUserSession) 'CIHDDrug
        Private Shared g_clsExamAdmin As New CIHDExam(g_clsCurUserSession) 'CIHDExam 
        Private Shared g_clsOperationAdmin As New CIHDOperation(g_clsCurUserSession) 'CIHDOperation
        Private Shared g_clsOrderPriceAdmin As New CIHDOrderPrice(g_clsCurUserSession) 'CIHDOrderPrice
        Private Shared g_clsTestAdmin As New CIHDTest(g_clsCurUserSession) 'CIHDTest
        Private Shared g_clsConfigAdmin As New CIHDConfigAdmin(g_clsCurUserSession) 'CIHDConfigAdmin
        Private Shared g_clsDictAdmin As New CIHDDictAdmin(g_clsCurUserSession) 'CIHDDictAdmin
        Private Shared g_clsDoctorAdmin As New CIHDDoctorAdmin(g_clsCurUserSession) 'CIHDDoctorAdmin
        Private Shared g_clsSystemPolicyAdmin As New CIHDSystemPolicy(g_clsCurUserSession) 'CIHDSystemPolicy
        Private Shared g_clsUserAdmin As New CIHDUserAdmin(g_clsCurUserSession) 'CIHDUserAdmin
        Private Shared g_clsDiagInfoAdmin As New CIHDDiagInfo(g_clsCurUserSession)
        Private Shared g_clsRecordAdmin As New CIHDRecord(g_clsCurUserSession) 'CIHDRecord
        Private Shared g_clsPrescAdmin As New CIHDPresc(g_clsCurUserSession) 'CIHDPresc
        Private Shared g_clsBedAdmin As New CIHDBedAdmin(g_clsCurUserSession) 'CIHDBedAdmin
        Private Shared g_clsNurseAdmin As New CIHDNurseDisp(g_clsCurUserSession) 'CIHDNurseDisp
        Private Shared g_clsOrderAdmin As New CIHDOrderDisp(g_clsCurUserSession) 'CIHDOrderDisp
        Private Shared g_clsDiagTreatAdmin As New CIHDDiagTreatAdmin(g_clsCurUserSession) 'CIHDDiagTreatAdmin
        Private Shared g_clsTempleteAdmin As New CIHDTempletAdmin(g_clsCurUserSession) 'CIHDTempletAdmin
        Private Shared g_clsWaitQueueAdmin As New CIHDWaitQueueAdmin(g_clsCurUserSession) 'CIHDWaitQueueAdmin 
        Private Shared g_clsOutpPresc As New CIHDOutpPresc(g_clsCurUserSession) 'CIHDOutpPresc
        Private Shared g_clsPatMedrec As New CIHDPatMedrec(g_clsCurUserSession) 'CIHDPatMedrec
        Private Shared g_clsToRegister As New CIHDToRegister(g_clsCurUserSession) 'CIHDToRegister
        Private Shared g_clsADTAdmin As New CIHDADT(g_clsCurUserSession) 'CIHDADT
        Private Shared g_clsChargeInfoAdmin As New CIHDChargeInfo(g_clsCurUserSession) 'CIHDChargeInfo
        Private Shared g_clsPatientInfoAdmin As New CIHDPatientInfo(g_clsCurUserSession) 'CIHDPatientInfo
        Private Shared g_clsStatInfoAdmin As New CIHDStatInfo(g_clsCurUserSession)
        Private Shared g_clsClinicalPathwayAdmin As New CIHDClinicalPathway(g_clsCurUserSession) ' CIHDClinicalPathway

        ''' <summary>
        ''' Returns the shared session itself, so changes made through it are seen by every wrapper
        ''' built with it.
        ''' </summary>
        Public Shared ReadOnly Property clsUserSession() As CIHDUserSession
            Get
                Return g_clsCurUserSession
            End Get
        End Property
        Public Shared ReadOnly Property clsBaseAdmin() As CIHDBase
            Get
                Return g_clsBaseAdmin
            End Get
        End Property
        Public Shared ReadOnly Property clsActIndex() As CIHDActIndex
            Get
                Return g_clsActIndex
            End Get
        End Property

        ''' <summary>
        ''' Used by TraceRecordClass to open and close business log entries.
        ''' </summary>
        Public Shared ReadOnly Property clsBusinessLog() As CIHDBusinessLog
            Get
                Return g_clsBusinessLog
            End Get
        End Property

        Public Shared ReadOnly Property clsDataBrowse() As CIHDDataBrowse
            Get
                Return g_clsDataBrowse
            End Get
        End Property

        Public Shared ReadOnly Property clsRemind() As CIHDRemind
            Get
                Return g_clsRemind
            End Get
        End Property

        Public Shared ReadOnly Property clsActRemind() As CIHDActRemind
            Get
                Return g_clsActRemind
            End Get
        End Property

        ''' <summary>
        ''' The only settable property in this class; assigning a new client info object replaces it
        ''' for all later readers.
        ''' </summary>
        Public Shared Property clsClientInfo() As IHDMessage.DataModel.IHDClientInfo
            Get
                Return g_clsClientInfo
            End Get
            Set(ByVal Value As IHDMessage.DataModel.IHDClientInfo)
                g_clsClientInfo = Value
            End Set
        End Property

        Public Shared ReadOnly Property clsMessage() As CIHDMessage
            Get
                Return g_clsMessage
            End Get
        End Property

        Public Shared ReadOnly Property clsBloodAdmin() As CIHDBlood
            Get
                Return g_clsBloodAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsDrugAdmin() As CIHDDrug
            Get
                Return g_clsDrugAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsExamAdmin() As CIHDExam
            Get
                Return g_clsExamAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsOperationAdmin() As CIHDOperation
            Get
                Return g_clsOperationAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsOrderPriceAdmin() As CIHDOrderPrice
            Get
                Return g_clsOrderPriceAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsTestAdmin() As CIHDTest
            Get
                Return g_clsTestAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsConfigAdmin() As CIHDConfigAdmin
            Get
                Return g_clsConfigAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsDictAdmin() As CIHDDictAdmin
            Get
                Return g_clsDictAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsDoctorAdmin() As CIHDDoctorAdmin
            Get
                Return g_clsDoctorAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsSystemPolicyAdmin() As CIHDSystemPolicy
            Get
                Return g_clsSystemPolicyAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsUserAdmin() As CIHDUserAdmin
            Get
                Return g_clsUserAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsClinicalPathwayAdmin() As CIHDClinicalPathway
            Get
                Return g_clsClinicalPathwayAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsDiagInfoAdmin() As CIHDDiagInfo
            Get
                Return g_clsDiagInfoAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsRecordAdmin() As CIHDRecord
            Get
                Return g_clsRecordAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsPrescAdmin() As CIHDPresc
            Get
                Return g_clsPrescAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsBedAdmin() As CIHDBedAdmin
            Get
                Return g_clsBedAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsNurseAdmin() As CIHDNurseDisp
            Get
                Return g_clsNurseAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsOrderAdmin() As CIHDOrderDisp
            Get
                Return g_clsOrderAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsDiagTreatAdmin() As CIHDDiagTreatAdmin
            Get
                Return g_clsDiagTreatAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsTempleteAdmin() As CIHDTempletAdmin
            Get
                Return g_clsTempleteAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsWaitQueueAdmin() As CIHDWaitQueueAdmin
            Get
                Return g_clsWaitQueueAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsOutpPresc() As CIHDOutpPresc
            Get
                Return g_clsOutpPresc
            End Get
        End Property

        Public Shared ReadOnly Property clsPatMedrec() As CIHDPatMedrec
            Get
                Return g_clsPatMedrec
            End Get
        End Property

        Public Shared ReadOnly Property clsToRegister() As CIHDToRegister
            Get
                Return g_clsToRegister
            End Get
        End Property

        Public Shared ReadOnly Property clsADTAdmin() As CIHDADT
            Get
                Return g_clsADTAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsChargeInfoAdmin() As CIHDChargeInfo
            Get
                Return g_clsChargeInfoAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsPatientInfoAdmin() As CIHDPatientInfo
            Get
                Return g_clsPatientInfoAdmin
            End Get
        End Property

        Public Shared ReadOnly Property clsStatInfoAdmin() As CIHDStatInfo
            Get
                Return g_clsStatInfoAdmin
            End Get
        End Property

    End Class
#End Region

    ''' <summary>
    ''' Three index strings for an activity, with no validation or defaults of their own.
    ''' </summary>
    Public Structure Struct_ActIndexInfo
        Public strIndex1 As String
        Public strIndex2 As String
        Public strIndex3 As String
    End Structure

    Public Structure Struct_Clinic_Label
        Public strClinicLabel As String
        Public strClinicDept As String
        Public strTimeDesc As String
    End Structure

    ''' <summary>
    ''' Drug usage amounts: amount and dosage as Double, repetition as Integer (spelled
    ''' nReprtition), dosage unit as text.
    ''' </summary>
    Public Structure Struct_Drug_Usage
        Public dAmount As Double
        Public nReprtition As Integer
        Public dDosage As Double
        Public strDosageUnit As String
    End Structure
    ''' <summary>
    ''' Compact visit marker. The dates are plain DateTime values, so unset ones read as
    ''' DateTime.MinValue.
    ''' </summary>
    Public Structure Struct_VisitFlag
        Public IsClinicVisit As Boolean
        Public IsCurVisit As Boolean
        Public VisitID As Integer
        Public VisitDate As DateTime
        Public VisitEndingDate As DateTime
    End Structure

    ''' <summary>
    ''' A name and value pair for one XML attribute.
    ''' </summary>
    Public Structure Struct_XMLAttrib
        Public strName As String
        Public strValue As String
    End Structure

    '待估数据类型
    Public Structure Structure_StartUpStatusInfo

        '文件名称
        Public FileName As String

        '累计进度
        Public CurMaxPercent As Integer

    End Structure
    '药房信息
    Public Structure struct_Dispensary
        ''' <summary>
        ''' Dispensary code, name, group and type; cDispGroup is a Char, so its default is the null
        ''' character rather than a space.
        ''' </summary>
        Public strDispCode As String  '开单时若未选择发药部门，则自动返回该发药部门编码
        Public strDispName As String
        Public cDispGroup As Char
        Public strDispType As String
    End Structure
    '事件：PASS - 处方警示信息
    Public Structure struct_PASSWarnLevel
        ''' <summary>
        ''' Links a grid row to a warning level and an order unique code; the level values are the
        ''' ones listed in the field's own comment.
        ''' </summary>
        Public nRowIndex As Integer
        Public nWarnLevel As Integer  '需警示医嘱的警示级别：0--不判断警示级别，全部警示；1--仅警示中及以上级别；2--仅警示高级别
        Public strOrderUniqueCode As String 'PASS救治返回的信息中，用O标识的医嘱唯一编码
    End Structure
    '药库信息
    Public Structure struct_Stock
        ''' <summary>
        ''' Stock place with code, name and type, the same text fields as struct_Dispensary without
        ''' the group.
        ''' </summary>
        Public strDispCode As String
        Public strDispName As String
        Public strDispType As String
    End Structure

#Region "Result 医生-报告单"
    ''' <summary>
    ''' One lab report line for the doctor view. Every field, the report date included, is a string,
    ''' so sorting or comparing dates here compares text, not time.
    ''' </summary>
    Public Class LabResult
        ''' <summary>
        ''' 单项的名称
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strItemName As String
        Public Property ItemName() As String
            Get
                Return Me.m_strItemName
            End Get
            Set(ByVal value As String)
                Me.m_strItemName = value
            End Set
        End Property

        ''' <summary>
        ''' 报告日期
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strReprtDate As String
        Public Property ReprtDate() As String
            Get
                Return Me.m_strReprtDate
            End Get
            Set(ByVal value As String)
                Me.m_strReprtDate = value
            End Set
        End Property

        ''' <summary>
        ''' 提示值
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strResult As String
        Public Property Result() As String
            Get
                Return Me.m_strResult
            End Get
            Set(ByVal value As String)
                Me.m_strResult = value
            End Set
        End Property

        ''' <summary>
        ''' 标本
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strSpecimen As String
        Public Property Specimen() As String
            Get
                Return Me.m_strSpecimen
            End Get
            Set(ByVal value As String)
                Me.m_strSpecimen = value
            End Set
        End Property
    End Class
#End Region

#Region "Test -检验结果"
    ''' <summary>
    ''' One lab test result row. Values, limits and times are all strings, so checking a result
    ''' against its limits requires the caller to parse them first; an empty or non-numeric limit
    ''' has no meaning to this class.
    ''' </summary>
    Public Class LabTestResult

        ''' <summary>
        ''' 检验申请单号
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strTestNo As String
        Public Property TestNo() As String
            Get
                Return Me.m_strTestNo

            End Get
            Set(ByVal value As String)
                Me.m_strTestNo = value
            End Set
        End Property

        '''<summary>
        ''' 检验（子）项目编号
        '''</summary>
        '''<remarks></remarks>
        Private m_strItemNo As String
        Public Property ItemNo() As String
            Get
                Return Me.m_strItemNo
            End Get
            Set(ByVal value As String)
                Me.m_strItemNo = value
            End Set
        End Property

        ''' <summary>
        '''  检验（子）项目代码
        '''</summary>
        '''<remarks></remarks>
        Private m_strItemCode As String
        Public Property ItemCode() As String
            Get
                Return Me.m_strItemCode
            End Get
            Set(ByVal value As String)
                Me.m_strItemCode = value
            End Set
        End Property



        ''' <summary>
        ''' 检验（子）项目名称
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strItemName As String
        Public Property ItemName() As String
            Get
                Return Me.m_strItemName
            End Get
            Set(ByVal value As String)
                Me.m_strItemName = value
            End Set
        End Property

        ''' <summary>
        ''' 检验结果
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strResult As String
        Public Property Result() As String
            Get
                Return Me.m_strResult
            End Get
            Set(ByVal value As String)
                Me.m_strResult = value
            End Set
        End Property

        ''' <summary>
        ''' 单位
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strUnits As String
        Public Property Units() As String
            Get
                Return Me.m_strUnits
            End Get
            Set(ByVal value As String)
                Me.m_strUnits = value
            End Set
        End Property

        ''' <summary>
        ''' 下限参考值
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strLowerLimit As String
        ''' <summary>
        ''' Lower and upper reference limits are stored as received; nothing here ensures the lower
        ''' limit is below the upper one.
        ''' </summary>
        Public Property LowerLimit() As String
            Get
                Return Me.m_strLowerLimit
            End Get
            Set(ByVal value As String)
                Me.m_strLowerLimit = value
            End Set
        End Property

        '''<summary>
        ''' 上限参考值
        '''</summary>
        '''<remarks></remarks>
        Private m_strUpperLimit As String
        Public Property UpperLimit() As String
            Get
                Return Me.m_strUpperLimit
            End Get
            Set(ByVal value As String)
                Me.m_strUpperLimit = value
            End Set
        End Property

        ''' <summary>
        ''' 检验（子）项目检验时间
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strResultDateTime As String
        ''' <summary>
        ''' Result time, report time and request time are separate strings with no format enforced,
        ''' so consumers must agree on one format before comparing them.
        ''' </summary>
        Public Property ResultDateTime() As String
            Get
                Return Me.m_strResultDateTime
            End Get
            Set(ByVal value As String)
                Me.m_strResultDateTime = value
            End Set
        End Property

        ''' <summary>
        ''' 异常标志
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strAbnormalIndicator As String
        Public Property AbnormalIndicator() As String
            Get
                Return Me.m_strAbnormalIndicator
            End Get
            Set(ByVal value As String)
                Me.m_strAbnormalIndicator = value
            End Set
        End Property

        ''' <summary>
        ''' 打印序号
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strPrintOrder As String
        ''' <summary>
        ''' Print order is a string, so "10" sorts before "9" unless the caller converts it to a
        ''' number first.
        ''' </summary>
        Public Property PrintOrder() As String
            Get
                Return Me.m_strPrintOrder
            End Get
            Set(ByVal value As String)
                Me.m_strPrintOrder = value
            End Set
        End Property

        ''' <summary>
        '''  检验结果发布日期
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strResultRptDateTime As String
        Public Property ResultRptDateTime() As String
            Get
                Return Me.m_strResultRptDateTime
            End Get
            Set(ByVal value As String)
                Me.m_strResultRptDateTime = value
            End Set
        End Property

        ''' <summary>
        ''' 标本说明
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strNoteForSpecimen As String
        Public Property NoteForSpecimen() As String
            Get
                Return Me.m_strNoteForSpecimen
            End Get
            Set(ByVal value As String)
                Me.m_strNoteForSpecimen = value
            End Set
        End Property


        ''' <summary>
        ''' 检验（子）项目申请时间
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strReqDateTime As String
        Public Property ReqDateTime() As String
            Get
                Return Me.m_strReqDateTime
            End Get
            Set(ByVal value As String)
                Me.m_strReqDateTime = value
            End Set
        End Property

    End Class
#End Region
End Module
End Namespace

' Provides the shared helpers of the client. It reads patient, visit, clinic and status data from
' the web-service objects held by IHDObject into the caller's structures, converts between service
' enums or codes and the Chinese display strings used by grids and dialogs, and shortens or wraps
' text for act index entries. Most service wrappers return a Boolean and pass their result ByRef,
' turning a CIHDWSException into False, and some also tell the user through MeDNAMsgBox.
' GetInPVisitInfo and GetOutPVisitInfo combine several helpers here, such as the server date, the
' age calculations and the medical record commit status, into one visit structure. UpdateRemind
' hands acts to UpdateRemindInfo, which shortens them with FormatActData, builds reminders with
' GetEMRRemind and raises ActUpdated once the writes succeed. Module-level state is small:
' bWriteLog gates both log writers, and swList holds the running stopwatches of StartSW and
' StopSW.
Imports EMRS.DataModel
Imports IHDWSAccess
Imports CommonLib.GlobalType
Imports System.Xml
Imports System.Text
Imports System.IO
Imports VicoLib
Imports Microsoft.Office.Interop
Imports System.Reflection
Imports System.Collections

Namespace CommonLib
''' <summary>
''' As a Module, every member is shared for the whole process, so bWriteLog, swList and the
''' ActUpdated event have one instance seen by all forms and threads, and callers use the members
''' without qualifying them.
''' </summary>
Public Module GlobalFunc

#Region "Public Properties"
    ''' <summary>
    ''' Read by WriteExceptionToLog and WriteLogEntry before they touch the log; setting it to False
    ''' turns both into no-ops, while message boxes and StopSW, which writes its own file, are not
    ''' affected.
    ''' </summary>
    Public bWriteLog As Boolean = True ' 默认录入调试日志信息
#End Region

#Region "Common"
    ''' <summary>
    ''' Asks the dictionary service for the database server's clock, so every caller here that works
    ''' out "today" (visit ages, the current clinic day) follows the server rather than the
    ''' workstation. On a service exception the error text is built and dropped and False is
    ''' returned; callers must then not rely on dtToday.
    ''' </summary>
    Public Function GetSystemDateTime(ByRef dtToday As DateTime) As Boolean
        Try
            IHDObject.clsDictAdmin.GetDBSysDate(dtToday)
        Catch e As IHDWSAccess.CIHDWSException
            GetIHDWSExceptionString(e)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads one switch from MainForm.xml, resolved against the process's current working directory
    ''' rather than the executable's folder, so the result depends on where the process was started.
    ''' The element /configuration/appSettings/&lt;AttribName&gt; is looked up and its value
    ''' attribute decides the ByRef flag.
    ''' </summary>
    Public Sub Getxml(ByRef bool As Boolean, ByVal AttribName As String)
        Dim objXml As New XMLParser
        Dim sXmlPath As String
        sXmlPath = My.Computer.FileSystem.CurrentDirectory & "\MainForm.xml"

        objXml.LoadFile(sXmlPath)
        ' The comparison is exact and case-sensitive: "true" gives True, while "True", "TRUE" or
        ' any other text gives False.
        If (objXml.GetAttribContent("/configuration/appSettings/" + AttribName, "value") = "true") Then
            bool = True
        Else
            bool = False
        End If

    End Sub

#Region "MeDNA Message Box"
    ''' <summary>MeDNAMessageBox消息提示，目的是为了样式的统一</summary>
    ''' <param name="Prompt">消息正文</param>
    ''' <param name="Details">消息内容信息</param>
    ''' <param name="Buttons">按钮样式</param>
    ''' <param name="Icons">图标</param>
    ''' <param name="Title">窗体标题</param>
    ''' <param name="DefaultButton">默认选择按钮</param>
    Public Function MeDNAMsgBox(
            ByVal Prompt As String,
            Optional ByVal Details As String = Nothing,
            Optional ByVal Buttons As System.Windows.Forms.MessageBoxButtons = System.Windows.Forms.MessageBoxButtons.OK,
            Optional ByVal Icons As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.Information,
            Optional ByVal Title As String = "集成医疗终端",
            Optional ByVal DefaultButton As System.Windows.Forms.MessageBoxDefaultButton = System.Windows.Forms.MessageBoxDefaultButton.Button1) As DialogResult
        ' Convenience overload without an owner; it forwards Nothing as Owner, so the dialog has
        ' no owner form, and all other arguments pass through unchanged.
        Return MeDNAMsgBox(Nothing, Prompt, Details, Buttons, Icons, Title, DefaultButton)
    End Function

    ''' <summary>
    ''' Shows the shared styled dialog modally and returns the user's choice. While it is up, the
    ''' startup splash is paused and the wait cursor is lifted, and both are restored before
    ''' returning. When VicoMessageBox.bShowMessageBox is False nothing is shown and a fixed answer
    ''' is returned instead, which lets the caller continue without waiting for input.
    ''' </summary>
    Public Function MeDNAMsgBox(
            ByVal Owner As System.Windows.Forms.Form,
            ByVal Prompt As String,
            Optional ByVal Details As String = Nothing,
            Optional ByVal Buttons As System.Windows.Forms.MessageBoxButtons = System.Windows.Forms.MessageBoxButtons.OK,
            Optional ByVal Icons As System.Windows.Forms.MessageBoxIcon = System.Windows.Forms.MessageBoxIcon.Information,
            Optional ByVal Title As String = "集成医疗终端",
            Optional ByVal DefaultButton As System.Windows.Forms.MessageBoxDefaultButton = System.Windows.Forms.MessageBoxDefaultButton.Button1) As DialogResult
        ' The constructor takes Title before Buttons, Icons and DefaultButton, unlike this
        ' method's own parameter order; keep that mapping when adding arguments. The dialog object
        ' is created even when it will not be shown.
        Dim frmMessage As New VicoLib.VicoMessageBox(Owner, Prompt, Details, Title, Buttons, Icons, DefaultButton)
        Dim dr As System.Windows.Forms.DialogResult
        Dim isWaiting As Boolean = False
        ' StartUpForm is only touched once it exists; the pause set here is matched by the reset
        ' after the dialog, so the two blocks must stay paired.
        If StartUpForm.Instanced Then
            StartUpForm.PauseStartUpForm = True
        End If
        ' The application-wide wait cursor state is saved and switched off so the dialog gets a
        ' normal pointer even when called in the middle of a busy operation; the saved value, not
        ' simply False, is put back at the end.
        isWaiting = System.Windows.Forms.Application.UseWaitCursor
        System.Windows.Forms.Application.UseWaitCursor = False
        ' With dialogs suppressed, the returned answer is the non-confirming one for each button
        ' set: OK for OK, Cancel for OKCancel, No for YesNo and YesNoCancel. Any other button set
        ' matches no case and dr keeps its default, DialogResult.None.
        If VicoMessageBox.bShowMessageBox Then
            dr = frmMessage.ShowDialog()
        Else
            Select Case Buttons
                Case MessageBoxButtons.OK
                    dr = DialogResult.OK
                Case MessageBoxButtons.OKCancel
                    dr = DialogResult.Cancel
                Case MessageBoxButtons.YesNoCancel, MessageBoxButtons.YesNo
                    dr = DialogResult.No
            End Select
        End If
        ' Disposed in both paths because the dialog is constructed before the suppression check;
        ' ShowDialog does not dispose a modal form when it closes.
        If frmMessage IsNot Nothing Then
            frmMessage.Dispose()
        End If
        If StartUpForm.Instanced Then
            StartUpForm.PauseStartUpForm = False
        End If
        ' Restores the cursor state captured before the dialog, so a caller that had set
        ' UseWaitCursor gets it back.
        System.Windows.Forms.Application.UseWaitCursor = isWaiting
        Return dr
    End Function

#End Region

#Region "Nullable"
    ''' <summary>
    ''' Nullable-to-text helper: a value is rendered with ToString under the current culture and an
    ''' empty nullable gives String.Empty, so 7 becomes "7" and Nothing becomes "". The Long and
    ''' Double overloads follow the same rule; for Double the decimal separator follows the current
    ''' culture.
    ''' </summary>
    Public Sub NullableToString(ByVal Var As Integer?, ByRef Ret As String)
        If Var.HasValue Then
            Ret = Var.Value.ToString()
        Else
            Ret = String.Empty
        End If
    End Sub

    Public Sub NullableToString(ByVal Var As Long?, ByRef Ret As String)
        If Var.HasValue Then
            Ret = Var.Value.ToString()
        Else
            Ret = String.Empty
        End If
    End Sub

    Public Sub NullableToString(ByVal Var As Double?, ByRef Ret As String)
        If Var.HasValue Then
            Ret = Var.Value.ToString()
        Else
            Ret = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Inverse of NullableToString: Nothing and "" both give an empty nullable; any other text goes
    ''' through CInt, which rounds fractions to the nearest even integer ("2.5" gives 2, "3.5" gives
    ''' 4) and throws to the caller for non-numeric text such as "abc".
    ''' </summary>
    Public Sub StringToNullable(ByVal Var As String, ByRef Ret As Integer?)
        If Var IsNot Nothing Then
            If Var = String.Empty Then
                Ret = New Integer?()
            Else
                Ret = CInt(Var)
            End If
        Else
            Ret = New Integer?()
        End If
    End Sub

    ''' <summary>
    ''' Same rule with CLng; "12.5" becomes 12, and text outside the Long range throws an
    ''' OverflowException to the caller.
    ''' </summary>
    Public Sub StringToNullable(ByVal Var As String, ByRef Ret As Long?)
        If Var IsNot Nothing Then
            If Var = String.Empty Then
                Ret = New Long?()
            Else
                Ret = CLng(Var)
            End If
        Else
            Ret = New Long?()
        End If
    End Sub

    ''' <summary>
    ''' Same rule with CDbl, which parses with the current culture, so "1,5" and "1.5" can read
    ''' differently depending on the regional settings.
    ''' </summary>
    Public Sub StringToNullable(ByVal Var As String, ByRef Ret As Double?)
        If (Var IsNot Nothing) Then
            If (Var = String.Empty) Then
                Ret = New Double?()
            Else
                Ret = CDbl(Var)
            End If
        Else
            Ret = New Double?()
        End If
    End Sub
#End Region

#Region "IHDWSException"
    ''' <summary>
    ''' Returns String.Empty for Nothing; otherwise four labelled lines (source, failing method,
    ''' message, stack trace), each ended by a bare carriage return Chr(13) rather than CR+LF. The
    ''' service wrappers below pass the result as the Details text of MeDNAMsgBox.
    ''' </summary>
    Public Function GetIHDWSExceptionString(ByVal ex As CIHDWSException) As String
        GetIHDWSExceptionString = String.Empty
        If ex IsNot Nothing Then
            Dim strExceptionInfo As String = "工程：{0}" & Chr(13) & "方法：{1}" & Chr(13) & "错误信息：{2}" & Chr(13) & "堆栈跟踪：{3}" & Chr(13)
            GetIHDWSExceptionString = String.Format(strExceptionInfo, ex.Source, ex.TargetSite, ex.Message, ex.StackTrace)
        End If
    End Function

    ''' <summary>
    ''' Same layout as GetIHDWSExceptionString for any Exception; WriteExceptionToLog builds the
    ''' identical text inline, so a format change belongs in all three places.
    ''' </summary>
    Public Function GetExceptionString(ByVal ex As Exception) As String
        GetExceptionString = String.Empty
        If ex IsNot Nothing Then
            Dim strExceptionInfo As String = "工程：{0}" & Chr(13) & "方法：{1}" & Chr(13) & "错误信息：{2}" & Chr(13) & "堆栈跟踪：{3}" & Chr(13)
            GetExceptionString = String.Format(strExceptionInfo, ex.Source, ex.TargetSite, ex.Message, ex.StackTrace)
        End If
    End Function

#End Region

#Region "Exam"
    ''' <summary>
    ''' Distinguishes two empty cases: a missing status yields "未定义", while a value outside the
    ''' listed members yields String.Empty. Each listed member returns its own enum name as text, so
    ''' renaming an enum member does not change the display unless the string here changes too.
    ''' </summary>
    Public Function GetExamResultStatusString(ByVal eResultStatus As IHDEnumResultStatus?) As String
        If eResultStatus Is Nothing Then Return "未定义"

        Select Case eResultStatus.Value
            Case IHDEnumResultStatus.申请取消
                Return "申请取消"
            Case IHDEnumResultStatus.收到申请
                Return "收到申请"
            Case IHDEnumResultStatus.申请中
                Return "申请中"
            Case IHDEnumResultStatus.已到检
                Return "已到检"
            Case IHDEnumResultStatus.执行取消
                Return "执行取消"
            Case IHDEnumResultStatus.完成报告
                Return "完成报告"
            Case IHDEnumResultStatus.其他
                Return "其他"
            Case IHDEnumResultStatus.已执行
                Return "已执行"
            Case IHDEnumResultStatus.执行中
                Return "执行中"
            Case IHDEnumResultStatus.初步报告
                Return "初步报告"
            Case IHDEnumResultStatus.已预约
                Return "已预约"
            Case IHDEnumResultStatus.确认报告
                Return "确认报告"
            Case IHDEnumResultStatus.申请失败
                Return "申请失败"
            Case IHDEnumResultStatus.取消中
                Return "取消中"
            Case IHDEnumResultStatus.取消失败
                Return "取消失败"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Not nullable, unlike the exam status mapper; each named member returns its own name, and a
    ''' number outside them returns String.Empty.
    ''' </summary>
    Public Function GetOperResultStatusString(ByVal eIHDEnum As IHDEnumOperationResultStatus) As String
        Select Case eIHDEnum
            Case IHDEnumOperationResultStatus.申请取消
                Return "申请取消"
            Case IHDEnumOperationResultStatus.申请失败
                Return "申请失败"
            Case IHDEnumOperationResultStatus.收到申请
                Return "收到申请"
            Case IHDEnumOperationResultStatus.手术申请中
                Return "手术申请中"
            Case IHDEnumOperationResultStatus.取消失败
                Return "取消失败"
            Case IHDEnumOperationResultStatus.进入手术室
                Return "进入手术室"
            Case IHDEnumOperationResultStatus.手术中
                Return "手术中"
            Case IHDEnumOperationResultStatus.手术取消
                Return "手术取消"
            Case IHDEnumOperationResultStatus.手术结束
                Return "手术结束"
            Case IHDEnumOperationResultStatus.其它
                Return "其它"
            Case IHDEnumOperationResultStatus.已预约
                Return "已预约"
            Case IHDEnumOperationResultStatus.取消中
                Return "取消中"
            Case IHDEnumOperationResultStatus.手术已确认
                Return "手术已确认"
            Case IHDEnumOperationResultStatus.离开手术室
                Return "离开手术室"
            Case IHDEnumOperationResultStatus.进入复苏室
                Return "进入复苏室"
            Case IHDEnumOperationResultStatus.离开复苏室
                Return "离开复苏室"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Returns True only for 取消失败, 收到申请 and 手术申请中; every other state, including 已预约 and 取消中,
    ''' returns False, so a new state must be added to the first Case to become cancellable.
    ''' </summary>
    Public Function IsOperationCanCancelLation(ByVal eStatus As IHDEnumOperationResultStatus) As Boolean
        Select Case eStatus
            Case IHDEnumOperationResultStatus.取消失败, IHDEnumOperationResultStatus.收到申请, IHDEnumOperationResultStatus.手术申请中
                Return True
            Case Else
                Return False
        End Select
    End Function

#End Region

#Region "PatInfo"
    ''' <summary>
    ''' An empty nullable and any unnamed value both give String.Empty; GetPatConditionEnum is its
    ''' inverse, so the three texts here must match those there for a round trip.
    ''' </summary>
    Public Function GetPatConditionString(ByVal ePatCondition As IHDEnumPatientStatus?) As String
        If ePatCondition.HasValue = False Then Return String.Empty
        Select Case ePatCondition.Value
            Case IHDEnumPatientStatus.病危
                Return "病危"
            Case IHDEnumPatientStatus.病重
                Return "病重"
            Case IHDEnumPatientStatus.一般
                Return "一般"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Exact, case-sensitive text match; Nothing, "" and any other text, including padded text such
    ''' as " 病危", return an empty nullable rather than throwing.
    ''' </summary>
    Public Function GetPatConditionEnum(ByVal strPatientStatus As String) As IHDEnumPatientStatus?
        Select Case strPatientStatus
            Case "病危"
                Return IHDEnumPatientStatus.病危
            Case "病重"
                Return IHDEnumPatientStatus.病重
            Case "一般"
                Return IHDEnumPatientStatus.一般
            Case Else
                Return New IHDEnumPatientStatus?()
        End Select
    End Function

    ''' <summary>
    ''' Gives the same three texts as GetPatConditionString but reads the admission-condition enum;
    ''' GetInPVisitInfo uses it for past visits, whose records carry this enum instead of the
    ''' current condition.
    ''' </summary>
    Public Function GetAdmConditionString(ByVal ePatAdmCondition As IHDEnumPatAdmCondition?) As String
        If ePatAdmCondition.HasValue = False Then Return String.Empty
        Select Case ePatAdmCondition.Value
            Case IHDEnumPatAdmCondition.病危
                Return "病危"
            Case IHDEnumPatAdmCondition.病重
                Return "病重"
            Case IHDEnumPatAdmCondition.一般
                Return "一般"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Looks the patient up by ID and copies the first returned record into stPatientInfo. A
    ''' service exception or an empty list returns False before any field is written, so the
    ''' structure keeps its prior contents. Several targets take a differently named source:
    ''' strBirthPlace gets the birthplace name and strBirthPlaceCode gets strBirthPlace,
    ''' strCityShipNamecode gets strCityzenShip, and strPhoneNumber gets the home number.
    ''' </summary>
    Public Function GetPatientInfo(ByVal strPatientID As String, ByRef stPatientInfo As Struct_PatientInfo) As Boolean
        Dim hPatBasicInfoQry As New IHDPatBasicQry
        Dim hPatBasicInfoList As New IHDPatBasicInfoList
        hPatBasicInfoQry.strPatientID = strPatientID
        Try
            IHDObject.clsPatientInfoAdmin.GetPatBasicInfo(hPatBasicInfoQry, hPatBasicInfoList)
        Catch e As CIHDWSException
            Return False
        End Try
        If hPatBasicInfoList.Count = 0 Then
            Return False
        Else
            stPatientInfo.strPatientID = hPatBasicInfoList(0).strPatientID
            stPatientInfo.strName = hPatBasicInfoList(0).strName
            stPatientInfo.strNamePhonetic = hPatBasicInfoList(0).strNamePhonetic 'Ver 20130306
            stPatientInfo.strSex = hPatBasicInfoList(0).strSex
            stPatientInfo.strNation = hPatBasicInfoList(0).strNation
            stPatientInfo.dtDateOfBirth = hPatBasicInfoList(0).dtDateOfBirth
            stPatientInfo.strBirthPlace = hPatBasicInfoList(0).strBirthPlaceName
            stPatientInfo.strIdentity = hPatBasicInfoList(0).strIdentity
            stPatientInfo.strChargeType = hPatBasicInfoList(0).strChargeType
            stPatientInfo.strPhoneNumber = hPatBasicInfoList(0).strPhoneNumberHome
            stPatientInfo.strMailingAddress = hPatBasicInfoList(0).strMailingAddress
            stPatientInfo.strZipCode = hPatBasicInfoList(0).strZipCode
            stPatientInfo.strIdNo = hPatBasicInfoList(0).strIDNO
            stPatientInfo.strNationCode = hPatBasicInfoList(0).strNationCode
            stPatientInfo.strCityShipName = hPatBasicInfoList(0).strCityzenShipName
            stPatientInfo.strCityShipNamecode = hPatBasicInfoList(0).strCityzenShip
            stPatientInfo.strUnit_in_contract = hPatBasicInfoList(0).strUnitInContr '病案计算机管理
            stPatientInfo.strBirthPlaceCode = hPatBasicInfoList(0).strBirthPlace
            ' chSexCode is a nullable character; its value becomes a one-character string, and a
            ' missing code becomes String.Empty, so the field never keeps a stale value.
            If hPatBasicInfoList(0).chSexCode IsNot Nothing Then
                stPatientInfo.strSexCode = CType(hPatBasicInfoList(0).chSexCode.Value, String)
            Else
                stPatientInfo.strSexCode = String.Empty
            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns True when allergy text is present and is not "无" after trimming: "青霉素" gives True,
    ''' while Nothing, "", "   " and " 无 " give False. The result feeds blnHasSensitiveHis in both
    ''' branches of GetInPVisitInfo.
    ''' </summary>
    Public Function GetAlergyDrugs(ByVal strAlergy As String) As Boolean
        If strAlergy Is Nothing _
          OrElse strAlergy.Trim() = String.Empty _
          OrElse strAlergy.Trim() = "无" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Fills stVisitInfo for one inpatient visit in two ways. The patient's current in-hospital
    ''' record is fetched first; if its visit ID equals nVisitID, that record is used (IsCurVisit
    ''' True, age against the server date). Otherwise the history record for nVisitID is used
    ''' (IsCurVisit False, age at discharge, bed and ward fields cleared). For past visits the
    ''' medical record commit flag is then read too. A service failure, a missing history record or
    ''' a failed commit check returns False.
    ''' </summary>
    Public Function GetInPVisitInfo(ByVal strHospitalID As String, ByVal strPatientID As String, ByVal nVisitID As Integer, ByRef stVisitInfo As Struct_VisitInfo) As Boolean
        ' 取病人基本就诊信息
        Dim hInPatQry As New IHDInPatQry
        ' Starts as an empty object; if the service leaves nVisitID empty because the patient has
        ' no current admission, the history branch below is taken.
        Dim hInPatBasicInfo As New IHDInPatBasicInfo
        hInPatQry.strPatientID = strPatientID
        Dim dtToday As Date
        Try
            IHDObject.clsPatientInfoAdmin.GetInPatBasicInfo(strHospitalID, hInPatQry, hInPatBasicInfo)
        Catch e As CIHDWSException
            Return False
        End Try
        ' The branch choice: a different or missing current visit ID means nVisitID is a past
        ' visit. Example: with current visit 3, nVisitID 2 takes the history lookup, while
        ' nVisitID 3 uses the current record.
        If hInPatBasicInfo.nVisitID Is Nothing OrElse hInPatBasicInfo.nVisitID.Value <> nVisitID Then
            Dim hPatVisitInfoQry As New IHDPatVisitQry
            Dim hPatVisitInfoList As New IHDPatVisitInfoList
            hPatVisitInfoQry.strPatientID = strPatientID
            hPatVisitInfoQry.nVisitID = nVisitID
            Try
                IHDObject.clsPatientInfoAdmin.GetPatVisitInfo(strHospitalID, hPatVisitInfoQry, hPatVisitInfoList)
            Catch e As CIHDWSException
                Return False
            End Try
            ' An empty history list returns False before stVisitInfo is touched.
            If hPatVisitInfoList.Count = 0 Then Return False
            stVisitInfo.IsCurVisit = False
            ' History records lack nursing class, bed, ward, diagnosis, total charges, ward
            ' admission time and operating date, so these are set empty explicitly; stVisitInfo is
            ' ByRef and would otherwise keep the values of whatever visit it held before.
            stVisitInfo.struINPVisitInfo.eNursingClass = New IHDEnumNursingClass?()
            stVisitInfo.struINPVisitInfo.strPatientCondition = GetAdmConditionString(hPatVisitInfoList(0).ePatAdmCondition)
            stVisitInfo.struINPVisitInfo.nBedNo = New Integer?()
            stVisitInfo.struINPVisitInfo.nVisitID = hPatVisitInfoList(0).nVisitID
            stVisitInfo.struINPVisitInfo.strBedLabel = String.Empty
            stVisitInfo.struINPVisitInfo.strDecpCode = String.Empty
            stVisitInfo.struINPVisitInfo.strDiagnosis = String.Empty
            stVisitInfo.struINPVisitInfo.strDoctorInCharge = hPatVisitInfoList(0).strDoctorInCharge
            stVisitInfo.struINPVisitInfo.strWardCode = String.Empty
            stVisitInfo.struINPVisitInfo.strINP_NO = hPatVisitInfoList(0).strInpNo
            stVisitInfo.struINPVisitInfo.strMaritalStatus = hPatVisitInfoList(0).strMaritalStatus
            stVisitInfo.struINPVisitInfo.strOccupation = hPatVisitInfoList(0).strOccupation
            stVisitInfo.struINPVisitInfo.strServiceAgency = hPatVisitInfoList(0).strServiceAgency
            ' Prepayments come from dTotalPayments here but from dPrepayments in the current-visit
            ' branch, so the same field holds a differently sourced amount depending on
            ' IsCurVisit.
            stVisitInfo.struINPVisitInfo.dblPrepayments = hPatVisitInfoList(0).dTotalPayments
            stVisitInfo.struINPVisitInfo.dblTotalCharges = New Double?()
            stVisitInfo.struINPVisitInfo.dblTotalCosts = hPatVisitInfoList(0).dTotalCosts
            stVisitInfo.struINPVisitInfo.dtAdmissionDateTime = hPatVisitInfoList(0).dtAdmissionDateTime
            stVisitInfo.struINPVisitInfo.dtDischargeDateTime = hPatVisitInfoList(0).dtDischargeDateTime
            stVisitInfo.struINPVisitInfo.dtAdmWardDateTime = New Date?()
            stVisitInfo.struINPVisitInfo.dtOperatingDate = New Date?()

            ' The EMR department and ward both take the discharge department, so the two code and
            ' name pairs are identical for past visits; the current-visit branch leaves these four
            ' fields as they were.
            stVisitInfo.struINPVisitInfo.strEmrDeptCode = hPatVisitInfoList(0).strDeptDischargeFrom
            stVisitInfo.struINPVisitInfo.strEmrDeptName = hPatVisitInfoList(0).strDeptDischargeFromName
            stVisitInfo.struINPVisitInfo.strEmrWardCode = hPatVisitInfoList(0).strDeptDischargeFrom
            stVisitInfo.struINPVisitInfo.strEmrWardName = hPatVisitInfoList(0).strDeptDischargeFromName

            ' Age is measured at discharge, so it stays fixed for a closed visit; both dates are
            ' needed, else nAge is empty and strAge is "". Example: 120 calendar months apart,
            ' with the discharge day after the birth day, gives nAge 10 and strAge "10岁0月".
            If hPatVisitInfoList(0).dtDateOfBirth IsNot Nothing AndAlso hPatVisitInfoList(0).dtDischargeDateTime IsNot Nothing Then
                stVisitInfo.struINPVisitInfo.nAge = GetIntegerOfAge(hPatVisitInfoList(0).dtDateOfBirth.Value, hPatVisitInfoList(0).dtDischargeDateTime.Value)
                stVisitInfo.struINPVisitInfo.strAge = GetStringOfAge(hPatVisitInfoList(0).dtDateOfBirth.Value, hPatVisitInfoList(0).dtDischargeDateTime.Value)
            Else
                stVisitInfo.struINPVisitInfo.nAge = New Integer?()
                stVisitInfo.struINPVisitInfo.strAge = String.Empty
            End If

            'Ver 20130313 过滤敏感试验阳性
            ' 查找药物过敏信息
            stVisitInfo.struINPVisitInfo.blnHasSensitiveHis = GetAlergyDrugs(hPatVisitInfoList(0).strAlergyDrugs)

            stVisitInfo.struINPVisitInfo.dBodyHeight = hPatVisitInfoList(0).dBodyHeight
            stVisitInfo.struINPVisitInfo.dBodyWeight = hPatVisitInfoList(0).dBodyWeight
            stVisitInfo.struINPVisitInfo.strMaritalStatusCode = hPatVisitInfoList(0).strMaritalStatusCode

            stVisitInfo.struINPVisitInfo.strOccupationName = hPatVisitInfoList(0).strOccuPationName
            stVisitInfo.struINPVisitInfo.strDeptName = String.Empty
            stVisitInfo.struINPVisitInfo.strWardName = String.Empty
            stVisitInfo.struINPVisitInfo.strAlergyDrugs = hPatVisitInfoList(0).strAlergyDrugs
            stVisitInfo.struINPVisitInfo.strPatientClass = hPatVisitInfoList(0).strPatientClass
            ' nCPIndicator is reset to 0 in both branches.
            stVisitInfo.struINPVisitInfo.nCPIndicator = 0
        Else
            ' Current admission: values come from the live in-patient record, which also carries
            ' ward, bed and nursing data.
            stVisitInfo.IsCurVisit = True
            stVisitInfo.struINPVisitInfo.eNursingClass = hInPatBasicInfo.eNursingClass
            stVisitInfo.struINPVisitInfo.strPatientCondition = GetPatConditionString(hInPatBasicInfo.ePatCondition)
            stVisitInfo.struINPVisitInfo.nBedNo = hInPatBasicInfo.nBedNo
            stVisitInfo.struINPVisitInfo.nVisitID = hInPatBasicInfo.nVisitID
            stVisitInfo.struINPVisitInfo.strBedLabel = hInPatBasicInfo.strBedLabel
            stVisitInfo.struINPVisitInfo.strDecpCode = hInPatBasicInfo.strDeptCode
            stVisitInfo.struINPVisitInfo.strDiagnosis = hInPatBasicInfo.strDiagnosis
            stVisitInfo.struINPVisitInfo.strDoctorInCharge = hInPatBasicInfo.strDoctorInCharge
            stVisitInfo.struINPVisitInfo.strWardCode = hInPatBasicInfo.strWardCode
            stVisitInfo.struINPVisitInfo.strINP_NO = hInPatBasicInfo.strInpNo
            stVisitInfo.struINPVisitInfo.strMaritalStatus = hInPatBasicInfo.strMaritalStatus
            stVisitInfo.struINPVisitInfo.strOccupation = hInPatBasicInfo.strOccupation
            stVisitInfo.struINPVisitInfo.strServiceAgency = hInPatBasicInfo.strServiceAgency
            stVisitInfo.struINPVisitInfo.dblPrepayments = hInPatBasicInfo.dPrepayments
            stVisitInfo.struINPVisitInfo.dblTotalCharges = hInPatBasicInfo.dTotalCharges
            stVisitInfo.struINPVisitInfo.dblTotalCosts = hInPatBasicInfo.dTotalCosts
            stVisitInfo.struINPVisitInfo.dtAdmissionDateTime = hInPatBasicInfo.dtAdmissionDateTime
            ' A patient still admitted has no discharge time, so it is cleared to Nothing instead
            ' of keeping a value from an earlier visit.
            stVisitInfo.struINPVisitInfo.dtDischargeDateTime = Nothing
            stVisitInfo.struINPVisitInfo.dtAdmWardDateTime = hInPatBasicInfo.dtAdmWardDateTime
            stVisitInfo.struINPVisitInfo.dtOperatingDate = hInPatBasicInfo.dtOperatingDate
            ' Age here is measured against the server's date; if the birth date is missing or the
            ' server date cannot be read, the age fields are blanked but the call still succeeds.
            If hInPatBasicInfo.dtBirthDate IsNot Nothing AndAlso GetSystemDateTime(dtToday) Then
                stVisitInfo.struINPVisitInfo.nAge = GetIntegerOfAge(hInPatBasicInfo.dtBirthDate.Value, dtToday)
                stVisitInfo.struINPVisitInfo.strAge = GetStringOfAge(hInPatBasicInfo.dtBirthDate.Value, dtToday)
            Else
                stVisitInfo.struINPVisitInfo.nAge = New Integer?()
                stVisitInfo.struINPVisitInfo.strAge = String.Empty
            End If
            'Ver 20130313 过滤敏感试验阳性
            ' 查找药物过敏信息
            stVisitInfo.struINPVisitInfo.blnHasSensitiveHis = GetAlergyDrugs(hInPatBasicInfo.strAlergyDrugs)

            stVisitInfo.struINPVisitInfo.dBodyHeight = hInPatBasicInfo.dBodyHeight
            stVisitInfo.struINPVisitInfo.dBodyWeight = hInPatBasicInfo.dBodyWeight
            ' The marital status code is a nullable character; it becomes a one-character string,
            ' or String.Empty when missing.
            If hInPatBasicInfo.chMaritalStatusCode Is Nothing Then
                stVisitInfo.struINPVisitInfo.strMaritalStatusCode = String.Empty
            Else
                stVisitInfo.struINPVisitInfo.strMaritalStatusCode = CType(hInPatBasicInfo.chMaritalStatusCode.Value, String)
            End If
            stVisitInfo.struINPVisitInfo.strOccupationName = hInPatBasicInfo.strOccupationName
            stVisitInfo.struINPVisitInfo.strDeptName = hInPatBasicInfo.strDeptName
            stVisitInfo.struINPVisitInfo.strWardName = hInPatBasicInfo.strWardCodeName
            stVisitInfo.struINPVisitInfo.strAlergyDrugs = hInPatBasicInfo.strAlergyDrugs
            stVisitInfo.struINPVisitInfo.strPatientClass = hInPatBasicInfo.strPatientClass
            stVisitInfo.struINPVisitInfo.strPatientClassName = hInPatBasicInfo.strPatientClassName '社保 2012-08-13
            stVisitInfo.struINPVisitInfo.nCPIndicator = 0
        End If
        ' bIsLearnMR is reset for every visit read here.
        stVisitInfo.struINPVisitInfo.bIsLearnMR = False
        ' A current admission is treated as not committed without asking the service. For a past
        ' visit GetMRCommitStatus decides, and its failure fails the whole call even though the
        ' visit fields above are already written into stVisitInfo.
        If stVisitInfo.IsCurVisit Then
            stVisitInfo.struINPVisitInfo.bMRCommit = False
        Else
            If GetMRCommitStatus(strPatientID, nVisitID, stVisitInfo.struINPVisitInfo.bMRCommit) = False Then
                Return False
            End If
        End If
        ' Marks the structure as an inpatient visit; GetOutPVisitInfo sets the same flag to True,
        ' so the flag tells which sub-structure the last call filled.
        stVisitInfo.IsClinicVisit = False
        Return True
    End Function

    ''' <summary>
    ''' Fills the outpatient part of stVisitInfo from the clinic record found by visit date and
    ''' visit number (the patient ID is not part of the query), using the first record returned. It
    ''' then searches the wait queue for that visit number within the visit's calendar day; a hit
    ''' marks the visit as current and overrides the queue fields. Returns False on any service
    ''' error, an empty clinic list or a failed server date read.
    ''' </summary>
    Public Function GetOutPVisitInfo(ByVal strHospitalID As String, ByVal dtVisitDate As DateTime, ByVal nVisitID As Integer, ByRef stVisitInfo As Struct_VisitInfo) As Boolean
        Dim hClinicRecListQry As New IHDClinicRecQry
        Dim hClinicRecList As New IHDClinicRecList
        hClinicRecListQry.dtVisitDate = dtVisitDate
        hClinicRecListQry.nVisitNO = nVisitID
        Try
            IHDObject.clsDiagTreatAdmin.GetClinicRecords(strHospitalID, hClinicRecListQry, hClinicRecList)
        Catch e As CIHDWSException
            Return False
        End Try
        If (hClinicRecList.Count = 0) Then Return False
        stVisitInfo.IsCurVisit = False
        ' Defaults kept when the visit is not found in the queue: register date DateTime.MinValue,
        ' status 候诊, queue sequence 0 and no queue name.
        stVisitInfo.struOUTPVisitInfo.dtRegisterDate = New Date()

        stVisitInfo.struOUTPVisitInfo.dtRegisteringDate = hClinicRecList(0).dtRegisteringDate '挂号时间 2012-8-13

        ' A missing visit date becomes DateTime.MinValue, which the queue search below then uses
        ' as its day.
        If hClinicRecList(0).dtVisitDate IsNot Nothing Then
            stVisitInfo.struOUTPVisitInfo.dtVisitDate = CType(hClinicRecList(0).dtVisitDate, Date)
        Else
            stVisitInfo.struOUTPVisitInfo.dtVisitDate = New Date
        End If
        stVisitInfo.struOUTPVisitInfo.eStatus = IHDEnumWaitQueueState.候诊
        stVisitInfo.struOUTPVisitInfo.nAge = hClinicRecList(0).nAge
        stVisitInfo.struOUTPVisitInfo.nQueueSequence = 0
        ' A missing visit number becomes 0, and that 0 is what the queue search below filters on.
        If hClinicRecList(0).nVisitNO IsNot Nothing Then
            stVisitInfo.struOUTPVisitInfo.nVisitNO = CType(hClinicRecList(0).nVisitNO, Integer?)
        Else
            stVisitInfo.struOUTPVisitInfo.nVisitNO = 0
        End If
        stVisitInfo.struOUTPVisitInfo.nSerialNO = hClinicRecList(0).nSerialNO
        stVisitInfo.struOUTPVisitInfo.strChargeType = hClinicRecList(0).strChargeType
        stVisitInfo.struOUTPVisitInfo.strClinicType = hClinicRecList(0).strClinicType
        stVisitInfo.struOUTPVisitInfo.strDeptName = hClinicRecList(0).strDeptName
        stVisitInfo.struOUTPVisitInfo.strIdentity = hClinicRecList(0).strIdentity
        stVisitInfo.struOUTPVisitInfo.strInsuranceType = hClinicRecList(0).strInsuranceType
        stVisitInfo.struOUTPVisitInfo.strName = hClinicRecList(0).strName
        stVisitInfo.struOUTPVisitInfo.strPatientID = hClinicRecList(0).strPatientID
        stVisitInfo.struOUTPVisitInfo.strQueueName = Nothing
        stVisitInfo.struOUTPVisitInfo.strRegisterDept = hClinicRecList(0).strVisitDept
        stVisitInfo.struOUTPVisitInfo.strSex = hClinicRecList(0).strSex

        stVisitInfo.struOUTPVisitInfo.strDoctor = hClinicRecList(0).strDoctor '医生 2012-8-13
        stVisitInfo.struOUTPVisitInfo.strUnitName = String.Empty '病人单位 2012/8/14

        Dim dtToday As New Date
        If GetSystemDateTime(dtToday) = False Then
            Return False
        End If

        Dim hWaitQueueInfoQry As New IHDWaitQueueQry
        Dim hWaitQueueInfoList As New IHDWaitQueueInfoList
        ' The search window is the visit's whole calendar day, from midnight to the next midnight.
        ' Example: a visit at 14:30 searches from 00:00 that day up to 00:00 the following day,
        ' together with the visit number.
        hWaitQueueInfoQry.dtVisitDateFrom = stVisitInfo.struOUTPVisitInfo.dtVisitDate.Date
        hWaitQueueInfoQry.dtVisitDateTo = stVisitInfo.struOUTPVisitInfo.dtVisitDate.Date.AddDays(1)
        hWaitQueueInfoQry.nVisitNO = stVisitInfo.struOUTPVisitInfo.nVisitNO
        Try
            IHDObject.clsWaitQueueAdmin.SearchWaitQueueInfoList(hWaitQueueInfoQry, hWaitQueueInfoList)
        Catch e As CIHDWSException
            Return False
        End Try
        ' No queue entry leaves IsCurVisit False and keeps the defaults set above.
        If hWaitQueueInfoList.Count = 0 Then
            ' 已离诊的病人
            ' 2012-04-01 Ver 取消离诊信息
        Else
            stVisitInfo.IsCurVisit = True
            stVisitInfo.struOUTPVisitInfo.strQueueName = hWaitQueueInfoList(0).strQueueName 'BUG #1088 2011-08-11 已在列队中的病人
            ' Each queue value is copied only when present, so a missing sequence, register date
            ' or state keeps the default assigned earlier in this method.
            If hWaitQueueInfoList(0).nQueueSequence IsNot Nothing Then
                stVisitInfo.struOUTPVisitInfo.nQueueSequence = hWaitQueueInfoList(0).nQueueSequence
            End If
            If hWaitQueueInfoList(0).dtRegisterDate IsNot Nothing Then
                stVisitInfo.struOUTPVisitInfo.dtRegisterDate = CType(hWaitQueueInfoList(0).dtRegisterDate, Date)
            End If
            stVisitInfo.struOUTPVisitInfo.strRegisterDept = hWaitQueueInfoList(0).strRegisterDept
            If hWaitQueueInfoList(0).eState IsNot Nothing Then
                stVisitInfo.struOUTPVisitInfo.eStatus = CType(hWaitQueueInfoList(0).eState, IHDEnumWaitQueueState)
            End If
        End If

        ' Marks an outpatient visit; GetInPVisitInfo sets the flag to False.
        stVisitInfo.IsClinicVisit = True '门诊 

        Return True
    End Function
#End Region

#End Region

#Region "OrderClass/Repeat Indicator/Billing Type"

    ''' <summary>
    ''' Any value not listed falls back to "药疗", the initial value; FormatDisplayValueToOrderClass
    ''' uses the same fallback, so unknown values round-trip to 药疗.
    ''' </summary>
    Public Function FormatOrderclassToDispalyValue(ByVal eOrderClass As IHDEnumOrderClass) As String
        Dim strOderClass As String = "药疗"
        Select Case eOrderClass
            Case IHDEnumOrderClass.药疗
                strOderClass = "药疗"
            Case IHDEnumOrderClass.中药
                strOderClass = "中药"
            Case IHDEnumOrderClass.处置
                strOderClass = "处置"
            Case IHDEnumOrderClass.护理
                strOderClass = "护理"
            Case IHDEnumOrderClass.膳食
                strOderClass = "膳食"
            Case IHDEnumOrderClass.检查
                strOderClass = "检查"
            Case IHDEnumOrderClass.检验
                strOderClass = "检验"
            Case IHDEnumOrderClass.手术
                strOderClass = "手术"
            Case IHDEnumOrderClass.麻醉
                strOderClass = "麻醉"
            Case IHDEnumOrderClass.其他
                strOderClass = "其他"
        End Select
        Return strOderClass
    End Function

    ''' <summary>
    ''' Exact text match; empty, Nothing or unknown text all yield 药疗, the value set before the
    ''' Select.
    ''' </summary>
    Public Function FormatDisplayValueToOrderClass(ByVal strOrderClass As String) As IHDEnumOrderClass
        Dim eOderClass As New IHDEnumOrderClass()
        eOderClass = IHDEnumOrderClass.药疗
        Select Case strOrderClass
            Case "药疗"
                eOderClass = IHDEnumOrderClass.药疗
            Case "中药"
                eOderClass = IHDEnumOrderClass.中药
            Case "处置"
                eOderClass = IHDEnumOrderClass.处置
            Case "护理"
                eOderClass = IHDEnumOrderClass.护理
            Case "膳食"
                eOderClass = IHDEnumOrderClass.膳食
            Case "检查"
                eOderClass = IHDEnumOrderClass.检查
            Case "检验"
                eOderClass = IHDEnumOrderClass.检验
            Case "手术"
                eOderClass = IHDEnumOrderClass.手术
            Case "麻醉"
                eOderClass = IHDEnumOrderClass.麻醉
            Case "其他"
                eOderClass = IHDEnumOrderClass.其他
        End Select
        Return eOderClass
    End Function

    ''' <summary>
    ''' Only 临时 is shown as "临时"; every other value, including any new member, is shown as "长期".
    ''' </summary>
    Public Function FormatRepeatIndicatorToDisplayValue(ByVal eRepeatIndicator As IHDEnumOrderRepeatIndicator) As String
        Dim strRepeatIndicator As String = "长期"
        If eRepeatIndicator = IHDEnumOrderRepeatIndicator.临时 Then
            strRepeatIndicator = "临时"
        Else
            strRepeatIndicator = "长期"
        End If
        Return strRepeatIndicator
    End Function

    ''' <summary>
    ''' Only the exact text "临时" maps to 临时; anything else, including "" or padded text, maps to 长期.
    ''' </summary>
    Public Function FormatDisplayValueToRepeatIndicator(ByVal strRepeatIndicator As String) As IHDEnumOrderRepeatIndicator
        Dim eRepeatIndicator As New IHDEnumOrderRepeatIndicator
        eRepeatIndicator = IHDEnumOrderRepeatIndicator.长期
        If strRepeatIndicator = "临时" Then
            eRepeatIndicator = IHDEnumOrderRepeatIndicator.临时
        Else
            eRepeatIndicator = IHDEnumOrderRepeatIndicator.长期
        End If
        Return eRepeatIndicator
    End Function

    ''' <summary>
    ''' A missing value matches no case and gives a single space " ". Doctor orders know 0 (" ") and
    ''' 1 ("自"); other orders also know 2 ("不摆药"), so 2 on a doctor order is shown as " ".
    ''' </summary>
    Public Function FormatDrugBillingAttrToDisplayValue(ByVal nDrugBillingAttr As Integer?, ByVal bDocOrder As Boolean) As String
        Dim strDrugBillingAttrValue As String = " "
        If bDocOrder Then
            Select Case nDrugBillingAttr
                Case 0
                    strDrugBillingAttrValue = " "
                Case 1
                    strDrugBillingAttrValue = "自"
            End Select
        Else
            Select Case nDrugBillingAttr
                Case 0
                    strDrugBillingAttrValue = " "
                Case 1
                    strDrugBillingAttrValue = "自"
                Case 2
                    strDrugBillingAttrValue = "不摆药"
            End Select
        End If

        Return strDrugBillingAttrValue
    End Function

    ''' <summary>
    ''' Not a mirror of the display mapper: for doctor orders anything but exactly one space gives
    ''' 1, so "" or "不摆药" become 1. For other orders only the three known texts are recognised and
    ''' anything else gives 0.
    ''' </summary>
    Public Function FormatDisplayValueToDrugBillingAttr(ByVal strDrugBillingAttr As String, ByVal bDocOrder As Boolean) As Integer
        Dim nBillingAttr As Integer = 0
        If bDocOrder Then
            If strDrugBillingAttr = " " Then
                nBillingAttr = 0
            Else
                nBillingAttr = 1
            End If
        Else
            If strDrugBillingAttr = " " Then
                nBillingAttr = 0
            ElseIf strDrugBillingAttr = "自" Then
                nBillingAttr = 1
            ElseIf strDrugBillingAttr = "不摆药" Then
                nBillingAttr = 2
            End If
        End If
        Return nBillingAttr
    End Function

    ''' <summary>
    ''' Codes 0, 2 and 3 have their own texts; 1, any other number and a missing value all display
    ''' as "计价". Since FormatDisplayValueToBillingAttr maps "计价" back to 0, a stored 1 does not
    ''' survive a display round trip.
    ''' </summary>
    Public Function FormatBillingAttrToDisplayValue(ByVal nBillingAttr As Integer?) As String
        Dim strBillAttrValue As String = "计价"
        Select Case nBillingAttr
            Case 0
                strBillAttrValue = "计价"
            Case 2
                strBillAttrValue = "手工计价"
            Case 3
                strBillAttrValue = "不计价"
            Case Else
                strBillAttrValue = "计价"
        End Select
        Return strBillAttrValue
    End Function

    ''' <summary>
    ''' Unknown text, including "" and Nothing, gives 0.
    ''' </summary>
    Public Function FormatDisplayValueToBillingAttr(ByVal strBillingAttr As String) As Integer
        Dim nBillAttr As Integer = 0
        Select Case strBillingAttr
            Case "计价"
                nBillAttr = 0
            Case "手工计价"
                nBillAttr = 2
            Case "不计价"
                nBillAttr = 3
            Case Else
                nBillAttr = 0
        End Select
        Return nBillAttr
    End Function

#End Region

#Region "InitOrderClass"

    ''' <summary>
    ''' Maps an order class text to the outer coding index used for dictionary lookups. Empty text
    ''' asks the user to choose an order class first and unknown text reports a missing dictionary;
    ''' both show a dialog owned by frmOwner and return False with eOuterCodingIndex unchanged.
    ''' Several classes map to an index with another name, and this table differs from
    ''' GetOuterCodingIndexByItemName, which maps charge item names.
    ''' </summary>
    Public Function GetOuterCodingIndexByOrderClass(ByVal frmOwner As Form, ByVal strOrderClass As String, ByRef eOuterCodingIndex As IHDEnumOuterCodingIndex) As Boolean
        If strOrderClass = String.Empty Then
            MeDNAMsgBox(frmOwner, "请先选择医嘱类别！", Nothing, , , , )
            Return False
        End If
        Select Case strOrderClass
            Case "药疗"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.西药1 '西药
            Case "中药"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.中成药 '中成药
            Case "处置"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.治疗 '治疗
            Case "检验"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.化验 '化验
            Case "护理"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.中医治疗 '中医治疗
            Case "检查"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.检查 '检查
            Case "麻醉"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.一般诊疗 '麻醉
            Case "其他"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.估价材料 '估价材料
            Case "手术"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.手术
            Case "膳食"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.膳食
            Case Else
                MeDNAMsgBox(frmOwner, "无法找到对应医嘱类别字典！", Nothing, , , , )
                Return False
        End Select
        Return True
    End Function

#End Region

#Region "医嘱执行计划"

    Public Function SetOrderPerformSchedule(ByVal frmOwner As Form, ByRef clsListOrder As IHDOrderList) As OrderSerialNoEntryList
        Dim orderSerialNoEntryList As New OrderSerialNoEntryList()
        Return orderSerialNoEntryList
    End Function

    Public Sub SetOrderPerformSchedule(ByRef clsListOrder As IHDInHospitalOrderList)

    End Sub
#End Region


#Region "医嘱频率"

    ''' <summary>
    ''' Locks or unlocks the "频次" cell of one grid row by repeat indicator: for "长期" the cell
    ''' becomes editable, for any other text it is emptied and made read-only. A missing grid or an
    ''' index past the last row leaves everything unchanged; the column must be named exactly "频次".
    ''' </summary>
    Public Sub SetOrderBookFrequencyProperty(ByVal strRepeatValue As String, ByVal nIndex As Integer, ByRef vdgrd_OrdersBook As VicoDataGridView)
        If vdgrd_OrdersBook Is Nothing Then Return
        If vdgrd_OrdersBook.Rows.Count - 1 < nIndex Then Return
        If strRepeatValue = "长期" Then
            vdgrd_OrdersBook.Rows(nIndex).Cells("频次").ReadOnly = False
        Else
            vdgrd_OrdersBook.Rows(nIndex).Cells("频次").Value = String.Empty
            vdgrd_OrdersBook.Rows(nIndex).Cells("频次").ReadOnly = True
        End If
    End Sub

#End Region


#Region "判断时间格式"

    ''' <summary>
    ''' Normalises free-typed time text. Full-width colon and digits are turned into ASCII and the
    ''' text is trimmed. Text under 16 bytes in the default encoding is then completed towards an
    ''' hh:mm shape: a single digit becomes "0d:00", an all-digit number gains ":00", and text with
    ''' a colon gets missing or single minute digits and a single hour digit padded. Values are not
    ''' range-checked, so "25" gives "25:00". Empty or Nothing input returns "".
    ''' </summary>
    Public Function JudgeTimeFormate(ByVal timeStr As String) As String
        If String.IsNullOrEmpty(timeStr) Then
            timeStr = String.Empty
            Return timeStr
        End If
        timeStr = timeStr.Replace("：", ":")
        timeStr = timeStr.Replace(ChrW(12288), Chr(32))
        timeStr = timeStr.Trim()
        If timeStr.Contains("０") Then timeStr = timeStr.Replace("０", "0")
        If timeStr.Contains("１") Then timeStr = timeStr.Replace("１", "1")
        If timeStr.Contains("２") Then timeStr = timeStr.Replace("２", "2")
        If timeStr.Contains("３") Then timeStr = timeStr.Replace("３", "3")
        If timeStr.Contains("４") Then timeStr = timeStr.Replace("４", "4")
        If timeStr.Contains("５") Then timeStr = timeStr.Replace("５", "5")
        If timeStr.Contains("６") Then timeStr = timeStr.Replace("６", "6")
        If timeStr.Contains("７") Then timeStr = timeStr.Replace("７", "7")
        If timeStr.Contains("８") Then timeStr = timeStr.Replace("８", "8")
        If timeStr.Contains("９") Then timeStr = timeStr.Replace("９", "9")
        Dim strBack, strTemp As String
        Dim nheadLen As Integer = 0
        Dim connotationList As New System.Collections.ArrayList()
        ' connotationList holds the ten one-character strings "0" to "9", so Contains tests
        ' whether a single-character substring is a decimal digit.
        For nCounter As Integer = 0 To 9
            connotationList.Add("" & nCounter & "")
        Next

        ' Only text shorter than 16 bytes in the default code page is reworked; longer text is
        ' returned normalised but otherwise unchanged. strBack keeps the normalised input so it
        ' can be returned if padding pushes the result past 16 bytes.
        If 16 > System.Text.Encoding.Default.GetByteCount(timeStr) Then
            strBack = timeStr
            ' ""
            ' "1"
            ' "12"
            If timeStr.Contains(":") = False Then
                ' A single digit gets a leading zero and ":00": "5" becomes "05:00".
                If connotationList.Contains(timeStr) Then
                    timeStr = "0" & timeStr & ":00"
                Else
                    ' "11-"
                    ' "1111"
                    ' "1/1/"
                    ' "1111/"
                    Try
                        ''不抛出异常则说明正确。
                        Dim nTest As Integer = CInt(timeStr)
                        ' CInt succeeding means the text is numeric; ":00" is added only if it
                        ' also starts and ends with a digit, so "12" becomes "12:00" and "1111"
                        ' becomes "1111:00", while "-5" stays as it is, and "1/1" too, because
                        ' CInt throws on it.
                        If connotationList.Contains(timeStr.Substring(timeStr.Length - 1)) AndAlso connotationList.Contains(timeStr.Substring(0, 1)) Then timeStr = timeStr & ":00"
                    Catch ex As Exception
                        ''有其他符号均错误
                    End Try

                End If

            Else
                ' "11:11"
                ' "1:11"
                ' "130/7/13 5:30"
                ' "97/8/13 5:30"
                ' "8/13 5:30"
                ' "5:30"
                nheadLen = timeStr.IndexOf(":")
                ' A trailing colon gets "00": "11:" becomes "11:00". Both branches add the same
                ' two characters at the end, whether or not the trailing colon is also the first
                ' colon.
                If timeStr.EndsWith(":") Then ''判断末尾是否为:
                    If nheadLen = timeStr.Length - 1 Then
                        timeStr = timeStr.Insert(nheadLen + 1, "00")
                    Else
                        timeStr = timeStr & "00"
                    End If

                End If
                ' Exactly one character after the last colon gets a zero before it: "11:5" becomes
                ' "11:05".
                If timeStr.LastIndexOf(":") = timeStr.Length - 2 Then
                    timeStr = timeStr.Insert(timeStr.Length - 1, "0")
                End If
                ''判断:字符后是否为数字，不全为数字在:后添加0。
                If connotationList.Contains(timeStr.Substring(nheadLen + 1, 1)) = False Then
                    ' If the character after the first colon is not a digit, a zero is inserted
                    ' right after the colon.
                    timeStr = timeStr.Insert(nheadLen + 1, "0")
                End If
                ' The same test one position further on; the zero is again inserted directly after
                ' the colon, so the non-digit character moves one place right.
                If connotationList.Contains(timeStr.Substring(nheadLen + 2, 1)) = False Then
                    timeStr = timeStr.Insert(nheadLen + 1, "0")
                End If
                ''判断:字符前是否为全数字，不全为数字在:字符前添加0.
                strTemp = timeStr.Substring(0, nheadLen)
                ' An hour part of one character gets a zero in front, since the insert position is
                ' 0: "9:05" becomes "09:05".
                If strTemp.Length = 1 Then
                    timeStr = timeStr.Insert(strTemp.Length - 1, "0")
                ElseIf strTemp.Length > 1 Then
                    ' For a longer prefix the character two places before the colon is checked; if
                    ' it is not a digit, the hour is a single digit after a date or separator and
                    ' gets a zero: "8/13 5:30" becomes "8/13 05:30".
                    If connotationList.Contains(strTemp.Substring(strTemp.Length - 2, 1)) = False Then
                        timeStr = timeStr.Insert(strTemp.Length - 1, "0")
                    End If
                End If
                ' Padding can push mixed date-time text past 16 bytes; then the normalised input
                ' saved in strBack is returned instead of the padded text.
                If System.Text.Encoding.Default.GetByteCount(timeStr) > 16 Then
                    Return strBack
                End If
            End If

        End If
        ' Worked example: "９：５" becomes "9:5" after normalisation, then "9:05" from the single
        ' minute digit, then "09:05" from the single hour digit.
        Return timeStr
    End Function


#End Region

    ''' <summary>此函数的作用是过滤无效的临时医嘱，过滤标准为：已停止且不需要摆药的临时医嘱（却需摆药的临时医嘱在摆药确认之后执行）</summary>
    ''' <param name="clsOrder"></param>
    ''' <returns></returns>
    ''' <remarks>添加于2012/07/31</remarks>
    Public Function FilterInvalidateCollateOrder(ByVal clsOrder As IHDOrder) As Boolean
        ' Returns False for a missing order, one lacking patient ID, visit ID, order number or sub
        ' number, a status of 已停止, or a status of 已执行 without all of stop time, stop-order time
        ' and stop nurse; every other order returns True. Or is used instead of OrElse, so all
        ' three stop fields are read; a Nothing nurse compares equal to String.Empty in VB.
        If clsOrder Is Nothing Then
            Return False
        End If
        If String.IsNullOrEmpty(clsOrder.strPatientID) OrElse clsOrder.nVisitID Is Nothing OrElse clsOrder.nOrderNo Is Nothing OrElse clsOrder.nOrderSubNo Is Nothing Then
            Return False
        End If
        If clsOrder.eOrderStatus = IHDEnumOrderStatus.已停止 Then '已经停止的停嘱
            Return False
        End If
        If clsOrder.eOrderStatus = IHDEnumOrderStatus.已执行 Then
            If clsOrder.dtStopDateTime Is Nothing Or clsOrder.dtStopOrderDateTime Is Nothing Or clsOrder.strStopNurse = String.Empty Then
                Return False
            End If
        End If
        Return True
    End Function


#Region "ClassConverter"

    ''' <summary>
    ''' Unlike the order-class mappers above, "中药" has no case of its own and falls through to 药物,
    ''' as does any unknown text.
    ''' </summary>
    Public Function GetClinicItemClassByOrderClass(ByVal strOrderClass As String) As IHDEnumClinicItemClass
        Dim ePatConsumableClass As New IHDEnumClinicItemClass()
        Select Case strOrderClass
            Case "药疗"
                ePatConsumableClass = IHDEnumClinicItemClass.药物
            Case "处置"
                ePatConsumableClass = IHDEnumClinicItemClass.处置
            Case "护理"
                ePatConsumableClass = IHDEnumClinicItemClass.护理
            Case "膳食"
                ePatConsumableClass = IHDEnumClinicItemClass.膳食
            Case "检查"
                ePatConsumableClass = IHDEnumClinicItemClass.检查
            Case "检验"
                ePatConsumableClass = IHDEnumClinicItemClass.检验
            Case "手术"
                ePatConsumableClass = IHDEnumClinicItemClass.手术
            Case "麻醉"
                ePatConsumableClass = IHDEnumClinicItemClass.麻醉
            Case "其他"
                ePatConsumableClass = IHDEnumClinicItemClass.其他
            Case Else
                ePatConsumableClass = IHDEnumClinicItemClass.药物 ' UD 2012/07/26 BugID:1527
        End Select

        Return ePatConsumableClass
    End Function

    ''' <summary>
    ''' Unknown text, including "", gives 材料; GetChargeItemNameByChargeItemClass uses the same
    ''' fallback, so unknown values round-trip as 材料.
    ''' </summary>
    Public Function GetChargeItemClassByChargeItemName(ByVal strChargeItemName As String) As IHDEnumChargeItemClass
        Dim eChargeItemClass As New IHDEnumChargeItemClass()
        Select Case strChargeItemName
            Case "药品"
                eChargeItemClass = IHDEnumChargeItemClass.药品
            Case "中药"
                eChargeItemClass = IHDEnumChargeItemClass.中药
            Case "化验"
                eChargeItemClass = IHDEnumChargeItemClass.化验
            Case "检查"
                eChargeItemClass = IHDEnumChargeItemClass.检查
            Case "治疗"
                eChargeItemClass = IHDEnumChargeItemClass.治疗
            Case "手术"
                eChargeItemClass = IHDEnumChargeItemClass.手术
            Case "麻醉"
                eChargeItemClass = IHDEnumChargeItemClass.麻醉
            Case "血费"
                eChargeItemClass = IHDEnumChargeItemClass.血费
            Case "材料"
                eChargeItemClass = IHDEnumChargeItemClass.材料
            Case "床位"
                eChargeItemClass = IHDEnumChargeItemClass.床位
            Case "护理"
                eChargeItemClass = IHDEnumChargeItemClass.护理
            Case "膳食"
                eChargeItemClass = IHDEnumChargeItemClass.膳食
            Case "其它"
                eChargeItemClass = IHDEnumChargeItemClass.其它
            Case Else
                eChargeItemClass = IHDEnumChargeItemClass.材料
        End Select

        Return eChargeItemClass
    End Function

    ''' <summary>
    ''' Each named member returns its own name; any other value is shown as "材料".
    ''' </summary>
    Public Function GetChargeItemNameByChargeItemClass(ByVal eChargeItemClass As IHDEnumChargeItemClass) As String
        Dim strChargeItemName As String = String.Empty
        Select Case eChargeItemClass
            Case IHDEnumChargeItemClass.药品
                strChargeItemName = "药品"
            Case IHDEnumChargeItemClass.中药
                strChargeItemName = "中药"
            Case IHDEnumChargeItemClass.化验
                strChargeItemName = "化验"
            Case IHDEnumChargeItemClass.检查
                strChargeItemName = "检查"
            Case IHDEnumChargeItemClass.治疗
                strChargeItemName = "治疗"
            Case IHDEnumChargeItemClass.手术
                strChargeItemName = "手术"
            Case IHDEnumChargeItemClass.麻醉
                strChargeItemName = "麻醉"
            Case IHDEnumChargeItemClass.血费
                strChargeItemName = "血费"
            Case IHDEnumChargeItemClass.材料
                strChargeItemName = "材料"
            Case IHDEnumChargeItemClass.床位
                strChargeItemName = "床位"
            Case IHDEnumChargeItemClass.护理
                strChargeItemName = "护理"
            Case IHDEnumChargeItemClass.膳食
                strChargeItemName = "膳食"
            Case IHDEnumChargeItemClass.其它
                strChargeItemName = "其它"
            Case Else
                strChargeItemName = "材料"
        End Select
        Return strChargeItemName
    End Function

#End Region

#Region "GetOuterCodeIndexByItemName"

    ''' <summary>
    ''' Maps a charge item name, trimmed first, to the outer coding index; most names map to the fee
    ''' variants here rather than to the indexes used by GetOuterCodingIndexByOrderClass.
    ''' strItemName must not be Nothing, since Trim is called on it. Unknown names return False with
    ''' eOuterCodingIndex unchanged and no dialog.
    ''' </summary>
    Public Function GetOuterCodingIndexByItemName(ByVal strItemName As String, ByRef eOuterCodingIndex As IHDEnumOuterCodingIndex) As Boolean
        Select Case strItemName.Trim
            Case "药品"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.西药1 '西药
            Case "中药"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.中成药 '中成药
            Case "化验"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.化验费
            Case "检查"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.检查费
            Case "治疗"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.治疗费
            Case "手术"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.手术费
            Case "麻醉"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.一般诊疗 '麻醉
            Case "血费"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.血费
            Case "材料"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.材料费
            Case "床位"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.床位
            Case "护理"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.护理费
            Case "膳食"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.膳食费
            Case "其它"
                eOuterCodingIndex = IHDEnumOuterCodingIndex.其他
            Case Else
                Return False
        End Select
        Return True
    End Function

#End Region

#Region "医嘱描述与病情护理等级"

    ''' <summary>
    ''' Builds the one-line description of a doctor order from dosage, units, frequency,
    ''' administration, repeat indicator, frequency detail and drug billing text, each followed by a
    ''' full-width comma, except that dosage is joined straight to its units. Example: 0.5, "g",
    ''' "bid", "口服", long-term, no detail, billing 1 gives "0.5g，bid，口服，长期，自". eRepeatIndicator must
    ''' hold a value, as .Value is read.
    ''' </summary>
    Public Sub ForActDepict(ByRef strActDepict As String, ByVal clsDocOrder As IHDDocOrder)
        If clsDocOrder Is Nothing Then
            strActDepict = String.Empty
            Return
        End If
        strActDepict = String.Empty
        If clsDocOrder.dDosage IsNot Nothing Then
            strActDepict = clsDocOrder.dDosage.Value.ToString
        End If
        ' VB's <> treats Nothing as equal to String.Empty, so Nothing fields are skipped just like
        ' empty ones.
        If clsDocOrder.strDosageUnits <> String.Empty Then
            strActDepict = strActDepict & clsDocOrder.strDosageUnits & "，"
        End If
        If clsDocOrder.strFrequency <> String.Empty Then
            strActDepict = strActDepict & clsDocOrder.strFrequency & "，"
        End If
        If clsDocOrder.strAdministration <> String.Empty Then
            strActDepict = strActDepict & clsDocOrder.strAdministration & "，"
        End If
        strActDepict = strActDepict & FormatRepeatIndicatorToDisplayValue(clsDocOrder.eRepeatIndicator.Value) & "，"
        If clsDocOrder.strFreqDetail <> String.Empty Then
            strActDepict = strActDepict & clsDocOrder.strFreqDetail & "，"
        End If
        ' A missing billing attribute becomes 0, whose text is a single space; the Trim below
        ' removes it, leaving the description ending in "，".
        strActDepict = strActDepict & FormatDrugBillingAttrToDisplayValue(clsDocOrder.nDrugBillingAttr.GetValueOrDefault, True)
        strActDepict = strActDepict.Trim()
    End Sub

    ''' <summary>
    ''' Same construction for a general order, with three differences: a comma follows the dosage,
    ''' frequency is not included, and the billing text uses the non-doctor table, so 2 becomes
    ''' "不摆药". Example: 2, "片", "口服", temporary, no detail, billing 2 gives "2，片，口服，临时，不摆药".
    ''' </summary>
    Public Sub FormatActDepict(ByRef strActDepict As String, ByVal clsOrder As IHDOrder)
        If clsOrder Is Nothing Then
            strActDepict = String.Empty
            Return
        End If
        strActDepict = String.Empty
        If clsOrder.dDosage IsNot Nothing Then
            strActDepict = clsOrder.dDosage.Value.ToString & "，"
        End If
        If clsOrder.strDosageUnits <> String.Empty Then
            strActDepict = strActDepict & clsOrder.strDosageUnits & "，"
        End If
        If clsOrder.strAdministration <> String.Empty Then
            strActDepict = strActDepict & clsOrder.strAdministration & "，"
        End If
        strActDepict = strActDepict & FormatRepeatIndicatorToDisplayValue(clsOrder.eRepeatIndicator.Value) & "，"
        If clsOrder.strFreqDetail <> String.Empty Then
            strActDepict = strActDepict & clsOrder.strFreqDetail & "，"
        End If
        strActDepict = strActDepict & FormatDrugBillingAttrToDisplayValue(clsOrder.nDrugBillingAttr.GetValueOrDefault, False)
        strActDepict = strActDepict.Trim()
    End Sub

    ''' <summary>
    ''' Reads a performed order text. If the trimmed text is exactly 病危, 病重 or 一般, it is returned as
    ''' strIllStatus with bIllStatusOrder True. Separately, its first four characters are matched
    ''' against the nursing level names, or the whole text against "特护". Outputs with no match keep
    ''' the values passed in; only bIllStatusOrder is set in every case. Example: "一级护理(长期)" sets
    ''' strNurseLevel to "一级护理" and bIllStatusOrder to False. PerformOrderText must not be Nothing.
    ''' </summary>
    Public Sub GetIllStatusAndNurseLevel(ByVal PerformOrderText As String, ByRef bIllStatusOrder As Boolean, ByRef strIllStatus As String, ByRef strNurseLevel As String)
        Dim strText As String = PerformOrderText.Trim()
        Select Case strText
            Case "病危", "病重", "一般"
                strIllStatus = strText
                bIllStatusOrder = True
            Case Else
                bIllStatusOrder = False
        End Select
        If strText.ToCharArray().Length >= 4 Then
            strText = strText.Substring(0, 4)
            Select Case strText
                Case "特别护理", "特级护理", "特殊护理", "一级护理", "Ⅰ级护理", "二级护理", "Ⅱ级护理", "三级护理", "Ⅲ级护理"
                    strNurseLevel = strText
            End Select
        ElseIf strText.ToCharArray().Length = 2 AndAlso strText = "特护" Then
            strNurseLevel = strText
        End If
    End Sub

    ''' <summary>
    ''' Writes a recognised illness state and nursing level to the patient's current in-patient
    ''' record: it reads the record with an empty hospital ID, changes only the fields whose text is
    ''' recognised, and writes the whole record back. An empty patient ID, or both texts empty,
    ''' returns False without a service call; a service error shows a message and returns False.
    ''' Text outside the lists leaves that field as read.
    ''' </summary>
    Public Function UpdatePatIllStatusAndNurseLevel(ByVal frmOwner As Form, ByVal strPatID As String, ByVal strIllStatus As String, ByVal strNurseLevel As String) As Boolean
        If strPatID = String.Empty Then
            Return False
        End If
        If strIllStatus <> String.Empty OrElse strNurseLevel <> String.Empty Then
            Try
                Dim clsInPatQry As New IHDInPatQry
                clsInPatQry.strPatientID = strPatID
                Dim clsInPatBasicInfo As New IHDInPatBasicInfo
                IHDObject.clsPatientInfoAdmin.GetInPatBasicInfo(String.Empty, clsInPatQry, clsInPatBasicInfo)
                Select Case strNurseLevel
                    Case "特别护理", "特级护理", "特殊护理", "特护"
                        clsInPatBasicInfo.eNursingClass = IHDEnumNursingClass.特级护理
                    Case "一级护理", "Ⅰ级护理"
                        clsInPatBasicInfo.eNursingClass = IHDEnumNursingClass.一级护理
                    Case "二级护理", "Ⅱ级护理"
                        clsInPatBasicInfo.eNursingClass = IHDEnumNursingClass.二级护理
                    Case "三级护理", "Ⅲ级护理"
                        clsInPatBasicInfo.eNursingClass = IHDEnumNursingClass.三级护理
                End Select
                Select Case strIllStatus
                    Case "病危"
                        clsInPatBasicInfo.ePatCondition = IHDEnumPatientStatus.病危
                    Case "病重"
                        clsInPatBasicInfo.ePatCondition = IHDEnumPatientStatus.病重
                    Case "一般"
                        clsInPatBasicInfo.ePatCondition = IHDEnumPatientStatus.一般
                End Select
                IHDObject.clsPatientInfoAdmin.UpdateInPatBasicInfo(clsInPatBasicInfo)
            Catch ex As CIHDWSException
                MeDNAMsgBox(frmOwner, "更新病人病情、护理等级失败！", GetIHDWSExceptionString(ex))
                Return False
            End Try
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Applies the same text mapping as UpdatePatIllStatusAndNurseLevel to an object in memory,
    ''' with no service call. A missing object is created only when at least one text is non-empty;
    ''' the same instance is returned and also passed back through clsInPatBasicInfo. With both
    ''' texts empty the input, possibly Nothing, comes back unchanged.
    ''' </summary>
    Public Function GetPatIllStatusAndNurseLevel(ByVal strIllStatus As String, ByVal strNurseLevel As String, ByRef clsInPatBasicInfo As IHDInPatBasicInfo) As Object
        If strIllStatus <> String.Empty OrElse strNurseLevel <> String.Empty Then
            If clsInPatBasicInfo Is Nothing Then
                clsInPatBasicInfo = New IHDInPatBasicInfo
            End If
            Select Case strNurseLevel
                Case "特别护理", "特级护理", "特殊护理", "特护"
                    clsInPatBasicInfo.eNursingClass = IHDEnumNursingClass.特级护理
                Case "一级护理", "Ⅰ级护理"
                    clsInPatBasicInfo.eNursingClass = IHDEnumNursingClass.一级护理
                Case "二级护理", "Ⅱ级护理"
                    clsInPatBasicInfo.eNursingClass = IHDEnumNursingClass.二级护理
                Case "三级护理", "Ⅲ级护理"
                    clsInPatBasicInfo.eNursingClass = IHDEnumNursingClass.三级护理
            End Select
            Select Case strIllStatus
                Case "病危"
                    clsInPatBasicInfo.ePatCondition = IHDEnumPatientStatus.病危
                Case "病重"
                    clsInPatBasicInfo.ePatCondition = IHDEnumPatientStatus.病重
                Case "一般"
                    clsInPatBasicInfo.ePatCondition = IHDEnumPatientStatus.一般
            End Select
        End If
        Return clsInPatBasicInfo
    End Function

#End Region

#Region "Sort Docorder/InpOrder By StartDateTime"

    ''' <summary>
    ''' Comparison for List.Sort. If any start time, order number or sub number is missing, the pair
    ''' counts as equal. When both orders are temporary and both have a perform schedule, they are
    ''' ordered by start day, then by the first-letter string of the schedule, then order and sub
    ''' number; otherwise by full start time, order and sub number. Example: two temporary orders on
    ''' the same day whose schedules give "A…" and "B…" sort in that order whatever their times of
    ''' day.
    ''' </summary>
    Public Function SortOrderByStartDateTime(ByVal clsOrder1 As IHDOrder, ByVal clsOrder2 As IHDOrder) As Integer  ' UD 2012/07/12 BugID:1420
        If clsOrder1.dtStartDateTime Is Nothing OrElse clsOrder2.dtStartDateTime Is Nothing OrElse clsOrder1.nOrderNo Is Nothing OrElse clsOrder2.nOrderNo Is Nothing OrElse clsOrder1.nOrderSubNo Is Nothing OrElse clsOrder2.nOrderSubNo Is Nothing Then
            Return 0
        End If
        ' A mixed pair (one temporary, one long-term), or a pair with a missing indicator, takes
        ' the full-timestamp comparison below.
        If clsOrder1.eRepeatIndicator IsNot Nothing AndAlso clsOrder1.eRepeatIndicator = IHDEnumOrderRepeatIndicator.临时 AndAlso clsOrder2.eRepeatIndicator IsNot Nothing AndAlso clsOrder2.eRepeatIndicator = IHDEnumOrderRepeatIndicator.临时 Then
            If String.IsNullOrEmpty(clsOrder1.strPerformSchedule) OrElse String.IsNullOrEmpty(clsOrder2.strPerformSchedule) Then
                Return 0
            Else
                ' Dates formatted as yyyy-MM-dd compare correctly as strings, so this compares
                ' calendar days and ignores the time of day.
                If (clsOrder1.dtStartDateTime.Value.ToString("yyyy-MM-dd") < clsOrder2.dtStartDateTime.Value.ToString("yyyy-MM-dd")) Then
                    Return -1
                ElseIf (clsOrder1.dtStartDateTime.Value.ToString("yyyy-MM-dd") > clsOrder2.dtStartDateTime.Value.ToString("yyyy-MM-dd")) Then
                    Return 1
                ElseIf (GlobalFunc.GetChineseFirstSpell(clsOrder1.strPerformSchedule) < GlobalFunc.GetChineseFirstSpell(clsOrder2.strPerformSchedule)) Then
                    Return -1
                ElseIf (GlobalFunc.GetChineseFirstSpell(clsOrder1.strPerformSchedule) > GlobalFunc.GetChineseFirstSpell(clsOrder2.strPerformSchedule)) Then
                    Return 1
                ElseIf (clsOrder1.nOrderNo < clsOrder2.nOrderNo) Then
                    Return -1
                ElseIf (clsOrder1.nOrderNo > clsOrder2.nOrderNo) Then
                    Return 1
                ElseIf (clsOrder1.nOrderSubNo < clsOrder2.nOrderSubNo) Then
                    Return -1
                ElseIf (clsOrder1.nOrderSubNo > clsOrder2.nOrderSubNo) Then
                    Return 1
                Else
                    Return 0
                End If
            End If
        Else
            If (clsOrder1.dtStartDateTime.Value < clsOrder2.dtStartDateTime.Value) Then
                Return -1
            ElseIf (clsOrder1.dtStartDateTime.Value > clsOrder2.dtStartDateTime.Value) Then
                Return 1
            ElseIf (clsOrder1.nOrderNo < clsOrder2.nOrderNo) Then
                Return -1
            ElseIf (clsOrder1.nOrderNo > clsOrder2.nOrderNo) Then
                Return 1
            ElseIf (clsOrder1.nOrderSubNo < clsOrder2.nOrderSubNo) Then
                Return -1
            ElseIf (clsOrder1.nOrderSubNo > clsOrder2.nOrderSubNo) Then
                Return 1
            Else
                Return 0
            End If
        End If
    End Function

#End Region

#Region "Common Methods For UIDesigner And Remind Module to call"

    ''' <summary>
    ''' Scrolls a grid so nRowIndex is the first visible row. Returns False for a missing or empty
    ''' grid, an index outside 0 to Count-1, or when no row is fully displayed, for example while
    ''' the grid is too small to show one. The setter can still throw, for instance for a hidden
    ''' row; that is caught and reported as False.
    ''' </summary>
    Public Function SetFirstDisplayRowIndex(ByRef dgr As VicoDataGridView, ByVal nRowIndex As Integer) As Boolean
        If dgr Is Nothing Then Return False
        If dgr.Rows.Count = 0 OrElse nRowIndex < 0 OrElse nRowIndex > dgr.Rows.Count - 1 Then
            Return False
        End If
        If dgr.DisplayedRowCount(False) <= 0 Then Return False
        Try
            dgr.FirstDisplayedScrollingRowIndex = nRowIndex
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Raised by UpdateRemindInfo with the already-shortened act list, only after the act index and
    ''' any reminders were written without a service error. As a module event, handlers attach with
    ''' AddHandler GlobalFunc.ActUpdated.
    ''' </summary>
    Public Event ActUpdated(ByVal oIHDActInfo As IHDActIndexInfoList)

    ''' <summary>
    ''' Copies every reminder field from clsIn to clsOut, creating clsOut when it is Nothing. A
    ''' missing clsIn leaves clsOut untouched, and eRemindType is copied only when set, so clsOut
    ''' otherwise keeps its own type.
    ''' </summary>
    Private Sub IHDRemindConvert(ByVal clsIn As IHDRemind, ByRef clsOut As IHDRemind)
        If clsIn Is Nothing Then
            Return
        End If
        If clsOut Is Nothing Then
            clsOut = New IHDRemind
        End If
        clsOut.dtRemindDateTime = clsIn.dtRemindDateTime
        clsOut.dtStartDateTime = clsIn.dtStartDateTime
        clsOut.dtVisitDate = clsIn.dtVisitDate
        If clsIn.eRemindType IsNot Nothing Then
            clsOut.eRemindType = clsIn.eRemindType.Value
        End If
        clsOut.lRemindID = clsIn.lRemindID
        clsOut.nDeleteFlag = clsIn.nDeleteFlag
        clsOut.nRepeatInterval = clsIn.nRepeatInterval
        clsOut.nVisitID = clsIn.nVisitID
        clsOut.nVisitNo = clsIn.nVisitNo
        clsOut.strDeleteUserID = clsIn.strDeleteUserID
        clsOut.strDeleteUserName = clsIn.strDeleteUserName
        clsOut.strPatientID = clsIn.strPatientID
        clsOut.strRemindDepict = clsIn.strRemindDepict
        clsOut.strRemindIndex = clsIn.strRemindIndex
        clsOut.strRemindTypeName = clsIn.strRemindTypeName
        clsOut.strRemindUserID = clsIn.strRemindUserID
        clsOut.strRemindUserName = clsIn.strRemindUserName

    End Sub

    ''' <summary>
    ''' Copies a delete request; the type and visit lists are rebuilt as new List instances, so
    ''' later changes to clsIn's lists do not show up in clsOut. Both source lists must be non-null.
    ''' </summary>
    Private Sub IHDRemindConvert(ByVal clsIn As IHDDeleteRemind, ByRef clsOut As IHDDeleteRemind)
        If clsIn Is Nothing Then
            Return
        End If
        If (clsOut Is Nothing) Then
            clsOut = New IHDDeleteRemind
        End If
        clsOut.dtStartDateTime = clsIn.dtStartDateTime
        Dim eItem As New List(Of IHDEnumRemindType)
        For i As Integer = 0 To clsIn.eListRemindType.Count - 1
            eItem.Add(clsIn.eListRemindType.Item(i))
        Next
        clsOut.eListRemindType = eItem

        Dim nList As New List(Of Integer)
        For i As Integer = 0 To clsIn.nListVisitID.Count - 1
            nList.Add(clsIn.nListVisitID.Item(i))
        Next
        clsOut.nListVisitID = nList

        clsOut.strPatientID = clsIn.strPatientID
        clsOut.strRemindIndex = clsIn.strRemindIndex
        clsOut.lRemindID = clsIn.lRemindID
    End Sub

    ''' <summary>
    ''' Writes the given acts only when the list has entries; oIHDActInfoUpdateList must not be
    ''' Nothing. With bInsertOrderRemind a reminder is also written for each act.
    ''' </summary>
    Public Sub UpdateRemind(ByVal oIHDActInfoUpdateList As IHDActIndexInfoList, ByVal clsActIndexTempList As IHDActIndexTempList, Optional ByVal bInsertOrderRemind As Boolean = False)
        Dim strError As String = ""

        If oIHDActInfoUpdateList.Count > 0 Then ' 有需要添加或修改的，立即添加、修改
            UpdateRemindInfo(oIHDActInfoUpdateList, strError, bInsertOrderRemind)
        End If
    End Sub

    ''' <summary>
    ''' Writes the acts, shortened by FormatActData, to the act index (a stored act with the same
    ''' code, object and indexes is replaced), and with bInsertOrderRemind also the EMR reminder of
    ''' each act (GetEMRRemind, with the act's sub class code as EMR type). ActUpdated then tells the
    ''' listeners. A service error is returned in strError, and nothing is raised.
    ''' </summary>
    Private Sub UpdateRemindInfo(ByVal oIHDActInfoUpdateList As IHDActIndexInfoList, ByRef strError As String, ByVal bInsertOrderRemind As Boolean)
        Dim clsActList As IHDActIndexInfoList = FormatActData(oIHDActInfoUpdateList)
        Try
            IHDObject.clsActIndex.UpdateActIndexList(clsActList)
            ' The act index is written before any reminder; if the reminder write then fails, the
            ' index changes stay on the server, strError is set and ActUpdated is not raised.
            If bInsertOrderRemind Then
                Dim clsRemindList As New IHDRemindList
                For Each oActInfo As IHDActIndexInfo In clsActList
                    Dim clsRemind As New IHDRemind
                    ' The act's sub class code serves as EMR type ID and its keyword as the name
                    ' in the reminder text; IsRepeat False means no repeat interval is set.
                    GetEMRRemind(oActInfo.strActSubClassCode, oActInfo.strActKeyWord, oActInfo, False, clsRemind)
                    clsRemindList.Add(clsRemind)
                Next
                IHDObject.clsActRemind.UpdateRemindList(clsRemindList)
            End If
        Catch ex As CIHDWSException
            strError = GetIHDWSExceptionString(ex)
            Return
        End Try
        RaiseEvent ActUpdated(clsActList)
    End Sub

    ' 不包括电子病历的集成视图活动单元的格式处理
    Public Function FormatActData(ByRef clsActInfoList As IHDActIndexInfoList) As IHDActIndexInfoList
        Dim clsReturnValue As New IHDActIndexInfoList
        For Each clsActInfo As IHDActIndexInfo In clsActInfoList
            If clsActInfo Is Nothing Then
                Continue For
            End If
            If clsActInfo.strActTitle IsNot Nothing AndAlso System.Text.Encoding.Default.GetByteCount(clsActInfo.strActTitle) > 500 Then
                ' "……" is two characters, so 250 - 2 = 248 characters are kept; with two-byte
                ' characters that is 496 bytes plus 4 for the ellipsis, 500 in all.
                clsActInfo.strActTitle = clsActInfo.strActTitle.Substring(0, (250 - "……".Length)) & "……"
            End If
            If clsActInfo.strActLocation IsNot Nothing AndAlso System.Text.Encoding.Default.GetByteCount(clsActInfo.strActLocation) > 100 Then
                clsActInfo.strActLocation = clsActInfo.strActLocation.Substring(0, (50 - "……".Length)) & "……"
            End If
            If clsActInfo.strActDepict IsNot Nothing AndAlso System.Text.Encoding.Default.GetByteCount(clsActInfo.strActDepict) > 500 Then
                clsActInfo.strActDepict = clsActInfo.strActDepict.Substring(0, (250 - "……".Length)) & "……"
            End If
            If clsActInfo.strActStatusDepict IsNot Nothing AndAlso System.Text.Encoding.Default.GetByteCount(clsActInfo.strActStatusDepict) > 500 Then
                ' The status text is a run of entries ending in "；". The head up to and including
                ' the second "；" is kept, then "……", then the tail starting at the first "；" found
                ' within the last nLenth characters. nLenth is (496 - head bytes) \ 2: a 40-byte
                ' head leaves (496 - 40) \ 2 = 228 characters of tail to search.
                Dim nPos As Integer = clsActInfo.strActStatusDepict.IndexOf("；")
                Dim nPos2 As Integer = clsActInfo.strActStatusDepict.IndexOf("；", nPos + 1)
                Dim strFirstPart As String = clsActInfo.strActStatusDepict.Substring(0, nPos2 + 1)
                Dim nLenth As Integer = ((500 - "……".Length * 2) - (System.Text.Encoding.Default.GetByteCount(strFirstPart))) \ 2
                Dim strTailPart As String = clsActInfo.strActStatusDepict.Substring(clsActInfo.strActStatusDepict.Length - nLenth)
                Dim nPosTail As Integer = strTailPart.IndexOf("；")
                clsActInfo.strActStatusDepict = strFirstPart & "……" & strTailPart.Substring(nPosTail)
            End If
            clsReturnValue.Add(clsActInfo)
        Next clsActInfo
        Return clsReturnValue
    End Function

    ''' <summary>
    ''' Wraps text into lines of 34 width units joined by CR+LF. Each character adds its index to
    ''' lstAscPos once, and a character whose Asc code falls outside 0 to 255 adds it twice, so it
    ''' counts as two units. Lines break at every 34th entry. Example: 40 single-byte characters
    ''' give 40 entries, hence 34 characters, CR+LF, then the last 6; text of 34 or fewer units is
    ''' returned unchanged.
    ''' </summary>
    Public Function ArrangeActDepictText(ByVal strOrig As String) As String
        Dim nLenth As Integer = 34
        Dim nSubLenth As Integer
        Dim lstAscPos = New ArrayList()
        Dim strReturnValue As String = ""
        For i As Integer = 0 To strOrig.Length - 1
            If Asc(strOrig.Chars(i)) > 255 Or Asc(strOrig.Chars(i)) < 0 Then
                lstAscPos.Add(i)
            End If
            lstAscPos.Add(i)

        Next
        If lstAscPos.Count > nLenth Then
            For i As Integer = 0 To lstAscPos.Count \ nLenth
                If (i + 1) * nLenth >= lstAscPos.Count Then
                    ' Last chunk: from the character at entry i*34 through the last character.
                    nSubLenth = lstAscPos(lstAscPos.Count - 1) - lstAscPos(i * nLenth) + 1
                    strReturnValue = strReturnValue & strOrig.Substring(lstAscPos(i * nLenth), nSubLenth)
                    Exit For
                Else

                    ' Full chunk: the characters between the entries at i*34 and (i+1)*34. A
                    ' two-unit character whose two entries straddle that boundary starts the next
                    ' chunk, so the current line then holds 33 units.
                    nSubLenth = lstAscPos((i + 1) * nLenth) - lstAscPos(i * nLenth)
                    strReturnValue = strReturnValue & strOrig.Substring(lstAscPos(i * nLenth), nSubLenth) & Chr(13) & Chr(10)
                End If

            Next
        Else
            strReturnValue = strOrig
        End If
        Return strReturnValue
    End Function

    ''' <summary>
    ''' Same shortening rules as FormatActData, applied to separate strings passed ByRef, for
    ''' callers that hold the texts outside an IHDActIndexInfo.
    ''' </summary>
    Public Sub FormatActTempData(ByRef strActTitle As String, ByRef strActLocation As String, ByRef strActDepict As String, ByRef strActStatusDepict As String)
        If strActTitle IsNot Nothing AndAlso System.Text.Encoding.Default.GetByteCount(strActTitle) > 500 Then
            strActTitle = strActTitle.Substring(0, (250 - "……".Length)) & "……"
        End If
        If strActLocation IsNot Nothing AndAlso System.Text.Encoding.Default.GetByteCount(strActLocation) > 100 Then
            strActLocation = strActLocation.Substring(0, (50 - "……".Length)) & "……"
        End If
        If strActDepict IsNot Nothing AndAlso System.Text.Encoding.Default.GetByteCount(strActDepict) > 500 Then
            strActDepict = strActDepict.Substring(0, (250 - "……".Length)) & "……"
        End If
        If strActStatusDepict IsNot Nothing AndAlso System.Text.Encoding.Default.GetByteCount(strActStatusDepict) > 500 Then
            Dim nPos As Integer = strActStatusDepict.IndexOf("；")
            Dim nPos2 As Integer = strActStatusDepict.IndexOf("；", nPos + 1)
            Dim strFirstPart As String = strActStatusDepict.Substring(0, nPos2 + 1)
            Dim nLenth As Integer = ((500 - "……".Length * 2) - (System.Text.Encoding.Default.GetByteCount(strFirstPart))) \ 2
            Dim strTailPart As String = strActStatusDepict.Substring(strActStatusDepict.Length - nLenth)
            Dim nPosTail As Integer = strTailPart.IndexOf("；")
            strActStatusDepict = strFirstPart & "……" & strTailPart.Substring(nPosTail)
        End If
    End Sub
#Region "Set TexetBox and Combobox Property for Ver2.4.0"
    ''' <summary>
    ''' Sets input filtering and byte limit on a text box; unlike the grid column setters below, it
    ''' has no Nothing check, so ctrlTxt must exist.
    ''' </summary>
    Public Sub SetDBMaxLenth(ByRef ctrlTxt As VicoLib.ExtendedTextbox, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer)
        ctrlTxt.KeyStrokes = eKeyStrokes
        ctrlTxt.MaxByteLength = nMaxByteLength
    End Sub

    ''' <summary>
    ''' Here the decimal point flag comes before the minus sign flag; the grid column overloads take
    ''' them in the opposite order.
    ''' </summary>
    Public Sub SetDBMaxLenth(ByRef ctrlTxt As VicoLib.ExtendedTextbox, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer, _
                ByVal blnHasDecimalPoint As Boolean, ByVal blnHasMinusSign As Boolean)
        ctrlTxt.KeyStrokes = eKeyStrokes
        ctrlTxt.MaxByteLength = nMaxByteLength
        ctrlTxt.DecimalPoint = blnHasDecimalPoint
        ctrlTxt.MinusSign = blnHasMinusSign
    End Sub

    Public Sub SetDBMaxLenth(ByRef ctrlTxt As VicoLib.ExtendedTextbox, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer, _
                                 ByVal blnHasDecimalPoint As Boolean, ByVal blnHasMinusSign As Boolean, ByVal dMinimumNum As Double, ByVal dMaximumNum As Double)
        ctrlTxt.KeyStrokes = eKeyStrokes
        ctrlTxt.MaxByteLength = nMaxByteLength
        ctrlTxt.DecimalPoint = blnHasDecimalPoint
        ctrlTxt.MinusSign = blnHasMinusSign
        ctrlTxt.MinimumNum = dMinimumNum
        ctrlTxt.MaximumNum = dMaximumNum
    End Sub

    ''' <summary>
    ''' Grid column version of the text box setter; a Nothing column is ignored. The longer
    ''' overloads add sign, decimal and range settings, with bMinusSign before bDecimalPoint.
    ''' </summary>
    Public Sub SetDataGridViewETextBoxColumnProperty(ByRef dgrdvetextboxColumn As DataGridViewExtendedTextBoxColumn, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer)
        If dgrdvetextboxColumn Is Nothing Then
            Return
        End If
        dgrdvetextboxColumn.KeyStrokes = eKeyStrokes
        dgrdvetextboxColumn.MaxByteLength = nMaxByteLength
    End Sub

    Public Sub SetDataGridViewETextBoxColumnProperty(ByRef dgrdvetextboxColumn As DataGridViewExtendedTextBoxColumn, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer, _
                ByVal bMinusSign As Boolean, ByVal bDecimalPoint As Boolean)
        If dgrdvetextboxColumn Is Nothing Then
            Return
        End If
        dgrdvetextboxColumn.KeyStrokes = eKeyStrokes
        dgrdvetextboxColumn.MaxByteLength = nMaxByteLength
        dgrdvetextboxColumn.MinusSign = bMinusSign
        dgrdvetextboxColumn.DecimalPoint = bDecimalPoint
    End Sub

    Public Sub SetDataGridViewETextBoxColumnProperty(ByRef dgrdvetextboxColumn As DataGridViewExtendedTextBoxColumn, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer, _
            ByVal bMinusSign As Boolean, ByVal bDecimalPoint As Boolean, ByVal dMinimumNum As Double, ByVal dMaximumNum As Double)
        If dgrdvetextboxColumn Is Nothing Then
            Return
        End If
        dgrdvetextboxColumn.KeyStrokes = eKeyStrokes
        dgrdvetextboxColumn.MaxByteLength = nMaxByteLength
        dgrdvetextboxColumn.MinusSign = bMinusSign
        dgrdvetextboxColumn.DecimalPoint = bDecimalPoint
        dgrdvetextboxColumn.MinimumNum = dMinimumNum
        dgrdvetextboxColumn.MaximumNum = dMaximumNum
    End Sub

    ''' <summary>
    ''' Same settings for a shortcut column; a Nothing column is ignored, and the longer overloads
    ''' also take minus sign before decimal point.
    ''' </summary>
    Public Sub SetDataGridViewShortCutColumnProperty(ByRef dgrdvShortCutColumn As DataGridViewShortCutColumn, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer)
        If dgrdvShortCutColumn Is Nothing Then
            Return
        End If
        dgrdvShortCutColumn.KeyStrokes = eKeyStrokes
        dgrdvShortCutColumn.MaxByteLength = nMaxByteLength
    End Sub

    Public Sub SetDataGridViewShortCutColumnProperty(ByRef dgrdvShortCutColumn As DataGridViewShortCutColumn, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer, _
               ByVal bMinusSign As Boolean, ByVal bDecimalPoint As Boolean)
        If dgrdvShortCutColumn Is Nothing Then
            Return
        End If
        dgrdvShortCutColumn.KeyStrokes = eKeyStrokes
        dgrdvShortCutColumn.MaxByteLength = nMaxByteLength
        dgrdvShortCutColumn.MinusSign = bMinusSign
        dgrdvShortCutColumn.DecimalPoint = bDecimalPoint
    End Sub

    Public Sub SetDataGridViewShortCutColumnProperty(ByRef dgrdvShortCutColumn As DataGridViewShortCutColumn, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer, _
           ByVal bMinusSign As Boolean, ByVal bDecimalPoint As Boolean, ByVal dMinimumNum As Double, ByVal dMaximumNum As Double)
        If dgrdvShortCutColumn Is Nothing Then
            Return
        End If
        dgrdvShortCutColumn.KeyStrokes = eKeyStrokes
        dgrdvShortCutColumn.MaxByteLength = nMaxByteLength
        dgrdvShortCutColumn.MinusSign = bMinusSign
        dgrdvShortCutColumn.DecimalPoint = bDecimalPoint
        dgrdvShortCutColumn.MinimumNum = dMinimumNum
        dgrdvShortCutColumn.MaximumNum = dMaximumNum
    End Sub

    ''' <summary>
    ''' Same settings for a dynamic combo box column; a Nothing column is ignored.
    ''' </summary>
    Public Sub SetDataGridViewDynamicComboBoxColumnProperty(ByRef dgrdvDynamicCmbColumn As DataGridViewDynamicComboBoxColumn, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer)
        If dgrdvDynamicCmbColumn Is Nothing Then
            Return
        End If
        dgrdvDynamicCmbColumn.KeyStrokes = eKeyStrokes
        dgrdvDynamicCmbColumn.MaxByteLength = nMaxByteLength
    End Sub

    Public Sub SetDataGridViewDynamicComboBoxColumnProperty(ByRef dgrdvDynamicCmbColumn As DataGridViewDynamicComboBoxColumn, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer, _
                                                          ByVal bMinusSign As Boolean, ByVal bDecimalPoint As Boolean)
        If dgrdvDynamicCmbColumn Is Nothing Then
            Return
        End If
        dgrdvDynamicCmbColumn.KeyStrokes = eKeyStrokes
        dgrdvDynamicCmbColumn.MaxByteLength = nMaxByteLength
        dgrdvDynamicCmbColumn.MinusSign = bMinusSign
        dgrdvDynamicCmbColumn.DecimalPoint = bDecimalPoint
    End Sub

    Public Sub SetDataGridViewDynamicComboBoxColumnProperty(ByRef dgrdvDynamicCmbColumn As DataGridViewDynamicComboBoxColumn, ByVal eKeyStrokes As VicoLib.ExtendedTextbox.KeystrokeOption, ByVal nMaxByteLength As Integer, _
           ByVal bMinusSign As Boolean, ByVal bDecimalPoint As Boolean, ByVal dMinimumNum As Double, ByVal dMaximumNum As Double)
        If dgrdvDynamicCmbColumn Is Nothing Then
            Return
        End If
        dgrdvDynamicCmbColumn.KeyStrokes = eKeyStrokes
        dgrdvDynamicCmbColumn.MaxByteLength = nMaxByteLength
        dgrdvDynamicCmbColumn.MinusSign = bMinusSign
        dgrdvDynamicCmbColumn.DecimalPoint = bDecimalPoint
        dgrdvDynamicCmbColumn.MinimumNum = dMinimumNum
        dgrdvDynamicCmbColumn.MaximumNum = dMaximumNum
    End Sub
    'Ver5.0
    Public Function ConvertStrToInt(ByVal strInteger As String, ByRef nInt As Integer, ByRef strError As String) As Boolean
        ' Converts user input to Integer: empty or Nothing gives 0 and True. CInt rounds fractions
        ' to even ("2.5" gives 2); non-numeric text puts the invalid-data message and out-of-range
        ' text the range message into strError, both returning False. strError is cleared first,
        ' so it is "" on success.
        strError = String.Empty
        If String.IsNullOrEmpty(strInteger) = True Then
            nInt = 0
            Return True
        End If
        Try
            nInt = CInt(strInteger)
        Catch ex As InvalidCastException
            strError = "您输入的数据不合法，请重新输入！"
            Return False
        Catch ex As OverflowException
            strError = "您输入的数值超出了有效范围，请重新输入！"
            Return False
        Catch ex As Exception
            strError = "未知数据错误，请重新输入！"
            Return False
        End Try

        Return True
    End Function

    Public Function ConvertStrToDouble(ByVal strDouble As String, ByRef dDouble As Double, ByRef strError As String) As Boolean
        ' Same contract with CDbl, which follows the current culture's number format; empty input
        ' gives 0.0 and True.
        strError = String.Empty
        If String.IsNullOrEmpty(strDouble) = True Then
            dDouble = 0
            Return True
        End If
        Try
            dDouble = CDbl(strDouble)
        Catch ex As InvalidCastException
            strError = "您输入的数据不合法，请重新输入！"
            Return False
        Catch ex As OverflowException
            strError = "您输入的数值超出了有效范围，请重新输入！"
            Return False
        Catch ex As Exception
            strError = "未知数据错误，请重新输入！"
            Return False
        End Try

        Return True
    End Function

#End Region

    ''' <summary>
    ''' Orders reminders for Sort with Nothing first, then reminders without a time, then by time
    ''' with the latest first: 10:00 against 09:00 returns -1, putting 10:00 ahead.
    ''' </summary>
    Private Function CompareRemindTime(ByVal x As IHDRemind, ByVal y As IHDRemind) As Integer
        If (x Is Nothing AndAlso y Is Nothing) Then
            Return 0
        ElseIf (x Is Nothing AndAlso y IsNot Nothing) Then
            Return -1
        ElseIf (x IsNot Nothing AndAlso y Is Nothing) Then
            Return 1
        ElseIf (Not x.dtRemindDateTime.HasValue AndAlso Not y.dtRemindDateTime.HasValue) Then
            Return 0
        ElseIf (Not x.dtRemindDateTime.HasValue AndAlso y.dtRemindDateTime.HasValue) Then
            Return -1
        ElseIf (x.dtRemindDateTime.HasValue AndAlso Not y.dtRemindDateTime.HasValue) Then
            Return 1
        Else
            If (x.dtRemindDateTime.Value > y.dtRemindDateTime.Value) Then
                Return -1
            ElseIf (x.dtRemindDateTime.Value < y.dtRemindDateTime.Value) Then
                Return 1
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Keeps at most ncount reminders per patient, the latest ones. The list is sorted latest
    ''' first, each patient's reminders are numbered 1, 2, 3 in that order, and those numbered above
    ''' ncount are removed. Example: ncount 2 and one patient with reminders at 9:00, 10:00 and
    ''' 11:00 keeps 11:00 and 10:00. An ncount of 0 or less removes every reminder. Order among
    ''' equal times is not fixed, as List.Sort is not stable.
    ''' </summary>
    Public Sub SortRemindList(ByRef clsListRemind As IHDRemindList, ByVal ncount As Integer)

        ' sort by startime
        Dim nActNo(clsListRemind.Count - 1) As Integer
        Dim bSorted(clsListRemind.Count - 1) As Boolean
        Dim nActNoCurr As Integer = 1
        For i As Integer = 0 To clsListRemind.Count - 1
            nActNo(i) = 1
            bSorted(i) = False
        Next
        clsListRemind.Sort(AddressOf CompareRemindTime)
        Dim strRegNoCurr As String
        For i As Integer = 0 To clsListRemind.Count - 1
            ' bSorted marks entries already numbered in an earlier patient's group, so each
            ' patient is numbered once, starting from that patient's latest reminder.
            If bSorted(i) = False Then
                bSorted(i) = True
                nActNoCurr = 1
                nActNo(i) = nActNoCurr
                strRegNoCurr = clsListRemind(i).strPatientID
                For j As Integer = i + 1 To clsListRemind.Count - 1
                    If i <> j And clsListRemind(j).strPatientID = strRegNoCurr Then
                        nActNoCurr += 1
                        nActNo(j) = nActNoCurr
                        bSorted(j) = True
                    End If
                Next
            End If
        Next
        ' Removal runs from the end so RemoveAt does not shift the indexes still to be checked
        ' against nActNo.
        For i As Integer = clsListRemind.Count - 1 To 0 Step -1
            If nActNo(i) > ncount Then
                clsListRemind.RemoveAt(i)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills clsRemind as an EMR file reminder for one act: start time, visit and patient come from
    ''' the act, the EMR type ID becomes strRemindIndex, and the name plus act time forms the
    ''' description. The first configured time line sets the reminder time to act time plus
    ''' nEMRRecTimeLine hours, e.g. an act at 08:00 with 24 gives 08:00 the next day. For
    ''' "DEPT_ADMISSION" the remind user is the current doctor in charge, for "DISCHARGE" the act's
    ''' strIndex1. Service errors are swallowed, so clsRemind keeps whatever was set before the
    ''' failure.
    ''' </summary>
    Private Sub GetEMRRemind(ByVal strEMRTypeID As String, ByVal strEMRTypeName As String, ByVal oActInfo As IHDActIndexInfo, ByVal IsRepeat As Boolean, ByRef clsRemind As IHDRemind)
        Dim IHDEMRDictList As New IHDTimeLineList
        Dim clsBasicInfo As New IHDInPatBasicInfo
        Dim clsPatientInfoQry As New IHDInPatQry
        clsPatientInfoQry.strPatientID = oActInfo.strObjectID
        Dim clsReminList As New IHDRemindList
        clsRemind.dtStartDateTime = oActInfo.dtActTime
        clsRemind.dtVisitDate = oActInfo.dtVisitDate
        clsRemind.eRemindType = IHDEnumRemindType.电子病历文件提醒
        clsRemind.nVisitID = oActInfo.nVisitID
        clsRemind.strPatientID = oActInfo.strObjectID
        clsRemind.nDeleteFlag = 0
        clsRemind.strRemindIndex = strEMRTypeID
        Try
            ' '那个配置好像都没有入院病程与出院小结，应该还没有配置
            IHDObject.clsRemind.GetEMRTimeLine(strEMRTypeID, IHDEMRDictList)
            If oActInfo.strActCode = "DEPT_ADMISSION" Then
                IHDObject.clsPatientInfoAdmin.GetInPatBasicInfo(String.Empty, clsPatientInfoQry, clsBasicInfo)
                clsRemind.strRemindUserName = clsBasicInfo.strDoctorInCharge
            ElseIf oActInfo.strActCode = "DISCHARGE" Then
                clsRemind.strRemindUserName = oActInfo.strIndex1
            End If
            clsRemind.strRemindDepict = strEMRTypeName & "，" & oActInfo.dtActTime.ToString
            If IHDEMRDictList.Count > 0 Then
                clsRemind.dtRemindDateTime = oActInfo.dtActTime.Value.AddHours(IHDEMRDictList(0).nEMRRecTimeLine)
                ' Only with IsRepeat is the same hour count stored as the repeat interval;
                ' UpdateRemindInfo passes False. Without a configured time line the reminder time
                ' stays unset.
                If IsRepeat Then
                    clsRemind.nRepeatInterval = IHDEMRDictList(0).nEMRRecTimeLine
                End If
            End If
        Catch ex As CIHDWSException
        End Try
    End Sub
#End Region

#Region "操作病人处置项目"
    ''' <summary>
    ''' Saves one outpatient treatment batch in fixed steps: size checks, a new serial number from
    ''' the server, per-item numbering and pricing, the treatment rows, then the order master row
    ''' sharing that serial number. The list is ByRef and keeps the serial numbers, item numbers,
    ''' cost and charges written into it. Each failure except the empty list shows a message and
    ''' returns False; a failure at the last step leaves the treatment rows already saved.
    ''' </summary>
    Public Function SaveOutpTreatRecords(ByVal frmOwner As Form, _
       ByVal stOutpVisitInfo As Struct_OUTPVisitInfo, _
       ByVal stUserInfo As Struct_UserInfo, _
       ByVal dtDate As Date, _
       ByRef oListTreatment As IHDOutpTreatList) As Boolean ' BUG #1090 2011-08-11
        '1、检查是否有待保存的记录
        If oListTreatment.Count <= 0 Then
            Return False
        End If
        '2、检查是否记录数大于99条，超出则要求先保存并保存成功后再
        If oListTreatment.Count > 99 Then
            MeDNAMsgBox(frmOwner, "处置记录数量太多，不能保存，请重新编辑处置！", "允许一次保存的处置记录最多为99条！")
            Return False
        End If
        '3、新建处方主记录并从服务器获取处方流水号
        Dim clsOutpOrder As IHDOutpOrder
        Dim strSerialNO As String = String.Empty
        Try
            IHDObject.clsDiagTreatAdmin.FetchNewOutpOrderSeriesNo(strSerialNO)
        Catch e As IHDWSAccess.CIHDWSException
            MeDNAMsgBox(frmOwner, "获取医嘱流水号失败，不能完成保存！", GetIHDWSExceptionString(e))
            Return False
        End Try
        '4、获取每项处置的总金额
        If oListTreatment IsNot Nothing AndAlso oListTreatment.Count > 0 Then
            ' Item numbers run from 1 to Count, so the 99-row limit checked above keeps them at
            ' most 99.
            For i As Integer = 0 To oListTreatment.Count - 1
                oListTreatment.Item(i).strSerialNO = strSerialNO
                oListTreatment.Item(i).nItemNO = i + 1 ' BUGID:1446 2011-06-30
                ' UD 2012/07/30 BugID:1544
                'bug #1734 Ver3.4.23 取消标准计价 直接读取具体的处置计价 2012-09-07
                If oListTreatment.Item(i).eClinicItemClass Is Nothing Then
                    ' Items without a clinic item class keep their serial and item number but get
                    ' no cost or charges from this loop.
                    Continue For
                End If
                Dim hClinicVSChargeList As New IHDClinicVSChargeList 'BUG #1733 Ver3.4.21 2012-08-20
                Try
                    ' 获取诊疗项目计价
                    IHDObject.clsConfigAdmin.GetClinicVSCharge(stOutpVisitInfo.strChargeType, CType(oListTreatment.Item(i).eClinicItemClass, IHDEnumClinicItemClass), _
                                                               oListTreatment.Item(i).strItemCode, hClinicVSChargeList) 'bug #1734 Ver3.4.23 2012-09-07
                Catch ex As IHDWSAccess.CIHDWSException
                    MeDNAMsgBox(frmOwner, "查询处置计价失败！", GetIHDWSExceptionString(ex))
                    Return False
                End Try

                Dim dCostDouble As Double = 0
                Dim dChargesDouble As Double = 0
                ' Cost sums base price times amount and charges sum selling price times amount
                ' over all price lines; a missing amount counts as 0. Example: lines of 10 × 2 and
                ' 5 × 1 give dCost 25.
                For Each hClinicVSCharge As IHDClinicVSCharge In hClinicVSChargeList
                    If hClinicVSCharge.dBasicPrice IsNot Nothing Then
                        dCostDouble = dCostDouble + hClinicVSCharge.dBasicPrice.Value * hClinicVSCharge.nAmount.GetValueOrDefault
                    End If
                    If hClinicVSCharge.dPriceout IsNot Nothing Then
                        dChargesDouble = dChargesDouble + hClinicVSCharge.dPriceout.Value * hClinicVSCharge.nAmount.GetValueOrDefault
                    End If
                Next hClinicVSCharge

                oListTreatment.Item(i).dCost = dCostDouble  'BUG #1733 Ver3.4.21 2012-08-20
                oListTreatment.Item(i).dCharges = dChargesDouble 'BUG #1733 Ver3.4.21 2012-08-20

            Next i
        End If
        '5、保存处置记录
        Try
            ' Each insert is bracketed by BeginBusiness, with a numeric business code and the
            ' patient, and EndBusiness with the outcome; the failure path calls EndBusiness(False)
            ' before returning, so every Begin has a matching End.
            TraceRecordClass.BeginBusiness(6, stOutpVisitInfo.strPatientID)
            IHDObject.clsDiagTreatAdmin.InsertOutpTreatList(oListTreatment)
            TraceRecordClass.EndBusiness(True)
        Catch e As IHDWSAccess.CIHDWSException
            MeDNAMsgBox(frmOwner, "保存处置信息失败！", GetIHDWSExceptionString(e))
            TraceRecordClass.EndBusiness(False)
            Return False
        End Try

        '6、保存处方记录
        clsOutpOrder = New IHDOutpOrder
        ' The master row reuses strSerialNO, linking it to the treatment rows saved above;
        ' strOrderedBy takes the user's department code.
        clsOutpOrder.strSerialNO = strSerialNO
        clsOutpOrder.strPatientID = stOutpVisitInfo.strPatientID
        clsOutpOrder.strOrderedBy = stUserInfo.strDeptCode
        clsOutpOrder.nVisitNO = stOutpVisitInfo.nVisitNO
        clsOutpOrder.dtVisitDate = stOutpVisitInfo.dtVisitDate
        clsOutpOrder.strDoctor = stUserInfo.strUserName
        clsOutpOrder.dtOrderDate = dtDate
        Try
            TraceRecordClass.BeginBusiness(10, stOutpVisitInfo.strPatientID)
            IHDObject.clsDiagTreatAdmin.InsertOutpOrders(clsOutpOrder)
            TraceRecordClass.EndBusiness(True)
        Catch e As IHDWSAccess.CIHDWSException
            MeDNAMsgBox(frmOwner, "保存处方主记录失败！不能完成保存！", GetIHDWSExceptionString(e))
            TraceRecordClass.EndBusiness(False)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Builds one act index entry per treatment, with no service call, and appends it to the
    ''' caller's list; it returns True in every case. The indexes read strSerialNO and nItemNO,
    ''' which SaveOutpTreatRecords writes into the list, so this should run after that save for them
    ''' to be filled. The amount is written as text into the description, a missing amount as "0".
    ''' </summary>
    Public Function SaveOutpTreatRecordEvents(ByVal frmOwner As Form, _
        ByVal oListTreatment As IHDOutpTreatList, _
        ByVal stPatientInfo As Struct_PatientInfo, _
        ByVal stOutpVisitInfo As Struct_OUTPVisitInfo, _
        ByVal dtDate As Date, _
        ByVal stUserInfo As Struct_UserInfo, _
        ByRef oIHDActNewTreatInfoList As IHDActIndexInfoList) As Boolean
        For i As Integer = 0 To oListTreatment.Count - 1
            Dim oActInfoTreatment As New IHDActIndexInfo
            oActInfoTreatment.strActSubClassCode = "TREATMENT"
            oActInfoTreatment.strActCode = "OP_TREATMENT"
            oActInfoTreatment.strActKeyWord = "处置"
            oActInfoTreatment.strActTitle = oListTreatment(i).strItemName
            oActInfoTreatment.strActDepict = oListTreatment(i).nAmount.GetValueOrDefault
            oActInfoTreatment.strActStatusCode = "VALID"
            ' The status text ends with "；", the separator FormatActData searches for when it
            ' shortens long status texts.
            oActInfoTreatment.strActStatusDepict = dtDate.ToString & "录入，" & stUserInfo.strUserName & "；"
            oActInfoTreatment.strObjectID = stPatientInfo.strPatientID
            oActInfoTreatment.strObject = stPatientInfo.strName
            oActInfoTreatment.strSubjectID = stUserInfo.strDBUser
            oActInfoTreatment.strSubject = stUserInfo.strUserName
            oActInfoTreatment.strActLocation = stUserInfo.strDeptName
            oActInfoTreatment.strIndex1 = oListTreatment(i).strSerialNO
            oActInfoTreatment.strIndex2 = oListTreatment(i).nItemNO.GetValueOrDefault
            oActInfoTreatment.dtVisitDate = stOutpVisitInfo.dtVisitDate
            oActInfoTreatment.nVisitID = stOutpVisitInfo.nVisitNO
            oActInfoTreatment.dtActTime = dtDate
            oActInfoTreatment.dtActRecordTime = dtDate
            oActInfoTreatment.dtActLastModifyTime = dtDate
            oIHDActNewTreatInfoList.Add(oActInfoTreatment)
        Next i
        Dim strErrorString As String = String.Empty

        Return True
    End Function
#End Region

#Region "插入医嘱表"

    ''' <summary>
    ''' An empty or missing list returns True without doing anything. Otherwise the first order must
    ''' carry patient and visit IDs; the highest order number for that visit is read, and the orders
    ''' are numbered on from it with sub number 1 before the list is inserted. Example: a highest
    ''' number of 12 and three orders gives 13, 14 and 15. All orders are numbered against the first
    ''' order's visit.
    ''' </summary>
    Public Function InsertDocOrder(ByVal frmOwner As Form, _
                                    ByVal clsListInsertDocOrder As IHDDocOrderList, _
                                    ByVal dtServerTime As DateTime, _
                                    ByVal stVisitInfo As Struct_VisitInfo, _
                                    ByVal stPatInfo As Struct_PatientInfo, _
                                    ByVal stUserInfo As Struct_UserInfo, _
                                    ByRef clsLstInsertActIndex As IHDActIndexInfoList) As Boolean ' BUG #1090 2011-08-11

        If Not clsListInsertDocOrder Is Nothing AndAlso clsListInsertDocOrder.Count > 0 Then
            If String.IsNullOrEmpty(clsListInsertDocOrder(0).strPatientID) = False AndAlso clsListInsertDocOrder(0).nVisitID Is Nothing = False Then
                '获取最大医嘱号
                Dim nMaxOrderNo As Integer = 0
                Try
                    IHDObject.clsOrderAdmin.GetPatMaxDocOrderNo(clsListInsertDocOrder(0).strPatientID, clsListInsertDocOrder(0).nVisitID.Value, nMaxOrderNo)
                Catch ex As CIHDWSException
                    MeDNAMsgBox(frmOwner, "获取最大医嘱号失败，无法插入医嘱表！", GetIHDWSExceptionString(ex))
                    Return False
                End Try

                For i = 0 To clsListInsertDocOrder.Count - 1
                    clsListInsertDocOrder.Item(i).nOrderNo = nMaxOrderNo + 1 + i
                    clsListInsertDocOrder.Item(i).nOrderSubNo = 1
                Next

                Try
                    IHDObject.clsOrderAdmin.InsertDoctorOrderList(clsListInsertDocOrder)
                Catch ex As CIHDWSException
                    MeDNAMsgBox(frmOwner, "插入医嘱表失败！", GetIHDWSExceptionString(ex))
                    Return False
                End Try

            Else
                MeDNAMsgBox(frmOwner, "该病人就诊信息错误，无法插入医嘱表！")
                Return False
            End If

        End If
        Return True
    End Function

#End Region

#Region "Change Long Date To Short"

    ''' <summary>
    ''' Renders a date as year from its third character on, then month and day without zero padding,
    ''' then the time of day, which TimeSpan.ToString gives as hh:mm:ss with a fraction when there
    ''' are sub-second ticks. Any exception yields String.Empty.
    ''' </summary>
    Public Function ChangeLongDateToShort(ByVal dtLongDate As DateTime) As String
        Dim strShortDate As String = String.Empty
        Try
            strShortDate = dtLongDate.Year.ToString.Substring(2) & "-" & dtLongDate.Month.ToString _
                & "-" & dtLongDate.Day & " " & dtLongDate.TimeOfDay.ToString
        Catch e As Exception
        End Try
        Return strShortDate
    End Function

#End Region

#Region "Age Business"
    ''' <summary>
    ''' Age text between two dates: the same day gives "0岁0月0天", a later birth or an unset date
    ''' gives "". Whole months come from DateDiff, minus one when the target day is not after the
    ''' birth day. Under one year the text has years, months and days; from 1 to 13 years, years and
    ''' months; from 14 years, years only.
    ''' </summary>
    Public Function GetStringOfAge(ByVal dtBirthDay As DateTime, ByVal dtTimeTo As DateTime) As String
        Dim strAge As String = String.Empty

        ' DateTime = Nothing compares with DateTime.MinValue, so an unset date returns "".
        If dtBirthDay = Nothing OrElse dtTimeTo = Nothing Then
            Return strAge
        End If

        If DateDiff(DateInterval.Day, dtBirthDay, dtTimeTo) < 0 Then
            Return strAge
        ElseIf DateDiff(DateInterval.Day, dtBirthDay, dtTimeTo) = 0 Then
            strAge = "0岁0月0天"
            Return strAge
        End If
        Dim nYear As Integer = 0
        Dim nMonth As Integer = 0
        Dim nDay As Integer = 0
        ' DateDiff counts calendar month boundaries crossed, whatever the day, so the day
        ' comparison below corrects it.
        Dim nMonthBetween As Integer = DateDiff(DateInterval.Month, dtBirthDay, dtTimeTo)

        If dtTimeTo.Day > dtBirthDay.Day Then
            nYear = Fix(nMonthBetween / 12)
            nMonth = nMonthBetween Mod 12
            ' Example: born on the 10th, target on the 25th of the same month: 0 months, so 0
            ' years, 0 months and 25 - 10 - 1 = 14 days, "0岁0月14天".
            If nYear < 1 Then
                'Ver3.4.0 出入转科界面 天数计算错误问题，对于医嘱和病程，必须取整，而出入转科这种信息要求精确到天
                nDay = dtTimeTo.Day - dtBirthDay.Day - 1
                strAge = nYear.ToString & "岁" & nMonth.ToString & "月" & nDay.ToString & "天"
            ElseIf nYear >= 1 AndAlso nYear < 14 Then
                strAge = nYear.ToString & "岁" & nMonth.ToString & "月"
            Else
                strAge = nYear.ToString & "岁"
            End If
        Else
            ' Target day on or before the birth day means the last month is not complete, so one
            ' is taken off.
            nMonthBetween = nMonthBetween - 1
            nYear = Fix(nMonthBetween / 12)
            nMonth = nMonthBetween Mod 12
            If nYear < 1 Then
                ' 当前时间的上一个月的天数
                Dim nDaysOfLastMonth As Integer = Date.DaysInMonth(dtTimeTo.AddMonths(-1).Year, dtTimeTo.AddMonths(-1).Month)
                ' Example: born on the 20th, target on the 5th of the next month, previous month
                ' of 30 days: DateDiff 1 becomes 0 months, and days are 30 - 20 + 5 - 1 = 14,
                ' "0岁0月14天".
                nDay = nDaysOfLastMonth - dtBirthDay.Day + dtTimeTo.Day - 1
                strAge = nYear.ToString & "岁" & nMonth.ToString & "月" & nDay.ToString & "天"
            ElseIf nYear >= 1 AndAlso nYear < 14 Then
                strAge = nYear.ToString & "岁" & nMonth.ToString & "月"
            Else
                strAge = nYear.ToString & "岁"
            End If
        End If

        Return strAge
    End Function

    ''' <summary>
    ''' Whole years between two dates, or an empty value for an unset date or a target before the
    ''' birth. A month counts only once the target day is after the birth day, so on the anniversary
    ''' day itself the age is still one less: 144 calendar months with equal days gives 143 months,
    ''' 11 years.
    ''' </summary>
    Public Function GetIntegerOfAge(ByVal dtBirthDay As DateTime, ByVal dtTimeTo As DateTime) As Integer?
        If dtBirthDay = Nothing OrElse dtTimeTo = Nothing Then
            Return New Integer?
        End If
        If DateDiff(DateInterval.Day, dtBirthDay, dtTimeTo) < 0 Then
            Return New Integer?
        ElseIf DateDiff(DateInterval.Day, dtBirthDay, dtTimeTo) = 0 Then
            Return 0
        End If
        Dim nYear As Integer = 0
        Dim nMonthBetween As Integer = DateDiff(DateInterval.Month, dtBirthDay, dtTimeTo)
        If dtTimeTo.Day <= dtBirthDay.Day Then
            nMonthBetween = nMonthBetween - 1
        End If
        nYear = Fix(nMonthBetween / 12)
        Return nYear
    End Function
#End Region

#Region "Verify isInHospital or not"
    ''' <summary>
    ''' Tells whether nVisitID is the patient's current admission. The return value says whether the
    ''' check could run: an empty ID, a visit ID of 0 or less, or a service error gives False with
    ''' bIsInHospital untouched.
    ''' </summary>
    Public Function GetIsInHospitalStatus(ByVal strPatientID As String, ByVal nVisitID As Integer, ByRef bIsInHospital As Boolean) As Boolean
        If String.IsNullOrEmpty(strPatientID) OrElse nVisitID <= 0 Then
            Return False
        End If
        Dim hInPatQry As New IHDInPatQry
        Dim hInPatBasicInfo As New IHDInPatBasicInfo
        hInPatQry.strPatientID = strPatientID
        Try
            ' 取病人基本就诊信息
            IHDObject.clsPatientInfoAdmin.GetInPatBasicInfo(String.Empty, hInPatQry, hInPatBasicInfo)
        Catch e As CIHDWSException
            Return False
        End Try
        If hInPatBasicInfo.nVisitID IsNot Nothing AndAlso hInPatBasicInfo.nVisitID.Value = nVisitID Then
            bIsInHospital = True ' 当前
        Else
            bIsInHospital = False ' 既往
        End If
        Return True
    End Function
    ' 门诊就诊历史病历创建时间未定，需要验证病历是门诊还是住院病历。
    Public Function GetIsInHospitalStatus(ByVal dtVisitDate As DateTime, ByRef bIsInHospital As Boolean) As Boolean
        ' Date overload: the visit counts as current when its calendar day equals the server's
        ' day. The Now value is replaced by the server date; if that read fails, False is returned
        ' and bIsInHospital is untouched.
        Dim dtToday As DateTime = Now
        If GetSystemDateTime(dtToday) Then
            If dtToday.Date = dtVisitDate.Date Then
                bIsInHospital = True
                ' 当前就诊
            Else
                bIsInHospital = False
            End If
        Else
            Return False
        End If
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Only the status 病例登记 means not committed; any other status, and also no status at all, sets
    ''' bMRCommit True. The return value reports whether the check ran: bad input or a service error
    ''' returns False with bMRCommit untouched.
    ''' </summary>
    Public Function GetMRCommitStatus(ByVal strPatientID As String, ByVal nVisitID As Integer, ByRef bMRCommit As Boolean) As Boolean
        If String.IsNullOrEmpty(strPatientID) OrElse nVisitID <= 0 Then
            Return False
        End If
        Dim eMRIndexStatus As IHDEnumMRIndexStatus? = Nothing
        Try
            IHDObject.clsRecordAdmin.GetMRIndexStatus(strPatientID, nVisitID, eMRIndexStatus)
        Catch e As IHDWSAccess.CIHDWSException
            Return False
        End Try
        If eMRIndexStatus IsNot Nothing Then
            If eMRIndexStatus = IHDEnumMRIndexStatus.病例登记 Then
                bMRCommit = False ' 病历未提交
            Else
                bMRCommit = True ' 病历已经提交
            End If
        Else
            bMRCommit = True ' 默认病历已经提交
        End If
        Return True
    End Function

#Region "GetInpBillClass&ItemName"
    '住院MR诊断编码录入之收费项目录入，获取收费项目类别
    Public Function FormatInpBillClassToDispalyValue(ByVal eInpBillClass As IHDEnumChargeItemClass) As String
        ' Display texts for inpatient charge classes: 药品 is shown as "西药" and 其它 as "其他", and
        ' unnamed values fall back to "检查".
        Dim sInpBillClass As String = "检查" '检查
        Select Case eInpBillClass
            Case IHDEnumChargeItemClass.药品
                sInpBillClass = "西药"
            Case IHDEnumChargeItemClass.中药
                sInpBillClass = "中药"
            Case IHDEnumChargeItemClass.化验
                sInpBillClass = "化验"
            Case IHDEnumChargeItemClass.检查
                sInpBillClass = "检查"
            Case IHDEnumChargeItemClass.治疗
                sInpBillClass = "治疗"
            Case IHDEnumChargeItemClass.手术
                sInpBillClass = "手术"
            Case IHDEnumChargeItemClass.麻醉
                sInpBillClass = "麻醉"
            Case IHDEnumChargeItemClass.血费
                sInpBillClass = "血费"
            Case IHDEnumChargeItemClass.材料
                sInpBillClass = "材料"
            Case IHDEnumChargeItemClass.床位
                sInpBillClass = "床位"
            Case IHDEnumChargeItemClass.护理
                sInpBillClass = "护理"
            Case IHDEnumChargeItemClass.膳食
                sInpBillClass = "膳食"
            Case IHDEnumChargeItemClass.其它
                sInpBillClass = "其他"
        End Select

        Return sInpBillClass
    End Function

    Public Function FormatDisplayValueToInpBillClass(ByVal strInpBillClass As String) As IHDEnumChargeItemClass
        ' Inverse: "西药" maps to 药品 and "其他" to 其它; the text "其它" itself is not recognised and,
        ' like any unknown text, falls back to 检查.
        Dim eInpBillClass As New IHDEnumChargeItemClass
        eInpBillClass = IHDEnumChargeItemClass.检查 '检查
        Select Case strInpBillClass
            Case "西药"
                eInpBillClass = IHDEnumChargeItemClass.药品
            Case "中药"
                eInpBillClass = IHDEnumChargeItemClass.中药
            Case "化验"
                eInpBillClass = IHDEnumChargeItemClass.化验
            Case "检查"
                eInpBillClass = IHDEnumChargeItemClass.检查
            Case "治疗"
                eInpBillClass = IHDEnumChargeItemClass.治疗
            Case "手术"
                eInpBillClass = IHDEnumChargeItemClass.手术
            Case "麻醉"
                eInpBillClass = IHDEnumChargeItemClass.麻醉
            Case "麻醉"
                eInpBillClass = IHDEnumChargeItemClass.麻醉
            Case "血费"
                eInpBillClass = IHDEnumChargeItemClass.血费
            Case "材料"
                eInpBillClass = IHDEnumChargeItemClass.材料
            Case "床位"
                eInpBillClass = IHDEnumChargeItemClass.床位
            Case "护理"
                eInpBillClass = IHDEnumChargeItemClass.护理
            Case "膳食"
                eInpBillClass = IHDEnumChargeItemClass.膳食
            Case "其他"
                eInpBillClass = IHDEnumChargeItemClass.其它
        End Select
        Return eInpBillClass
    End Function
#End Region

    ''' <summary>
    ''' Codes 0 to 4 have texts, with 3 as "禁用" and 4 as "高危"; the negative codes and any other
    ''' number show "未被监测".
    ''' </summary>
    Public Function FormatWarnLevelToDisplayValue(ByVal nWarnLevel As Integer) As String
        Dim strWarnLevel As String = "未被监测"
        Select Case nWarnLevel
            Case 0
                strWarnLevel = "通过"
            Case 1
                strWarnLevel = "警告"
            Case 2
                strWarnLevel = "危险"
            Case 4
                strWarnLevel = "高危"
            Case 3
                strWarnLevel = "禁用"
            Case -1
                strWarnLevel = "未被监测"
            Case -2
                strWarnLevel = "未被监测"
            Case -3
                strWarnLevel = "未被监测"
        End Select
        Return strWarnLevel
    End Function

    ''' <summary>
    ''' Logs an exception with the same four-line text as GetExceptionString plus the local time,
    ''' only when bWriteLog is True. A Nothing ex throws inside the Try and is swallowed, so nothing
    ''' is written.
    ''' </summary>
    Public Sub WriteExceptionToLog(ByVal ex As Exception)
        ' 写入异常信息到日志文件
        If bWriteLog = True Then
            Dim strExceptionInfo As String = String.Empty
            Try
                Dim strExcepDetail As String = "工程：{0}" & Chr(13) & "方法：{1}" & Chr(13) & "错误信息：{2}" & Chr(13) & "堆栈跟踪：{3}" & Chr(13)
                strExceptionInfo = String.Format(strExcepDetail, ex.Source, ex.TargetSite, ex.Message, ex.StackTrace)
                ' The log writer is set up again on every call: one file per day, in the EmrsLog
                ' folder next to the executable. Logging errors are ignored. Mono's writer does not
                ' create its CustomLocation folder, so it is made first; it keeps the file open and
                ' another thread's writer cannot share it, so the writer is closed after each entry.
                IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\EmrsLog")
                My.Application.Log.DefaultFileLogWriter.Location = Microsoft.VisualBasic.Logging.LogFileLocation.Custom
                My.Application.Log.DefaultFileLogWriter.CustomLocation = My.Application.Info.DirectoryPath & "\EmrsLog"
                My.Application.Log.DefaultFileLogWriter.LogFileCreationSchedule = Microsoft.VisualBasic.Logging.LogFileCreationScheduleOption.Daily
                ' WriteException receives the exception itself plus the formatted text and current
                ' time as additional information, at Error severity.
                My.Application.Log.WriteException(ex, TraceEventType.Error, strExceptionInfo & DateTime.Now.ToString)
                My.Application.Log.DefaultFileLogWriter.Flush()
                My.Application.Log.DefaultFileLogWriter.Close()
            Catch e As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Writes one free-text entry to the same daily log folder when bWriteLog is True; errors are
    ''' ignored.
    ''' </summary>
    Public Sub WriteLogEntry(ByVal strLogEntry As String)
        ' 写入日志信息
        If bWriteLog = True Then
            Try
                ' Mono's log writer does not create its CustomLocation folder, so it is made first;
                ' it is closed after the entry, as another thread's writer cannot share the open file.
                IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\EmrsLog")
                My.Application.Log.DefaultFileLogWriter.Location = Microsoft.VisualBasic.Logging.LogFileLocation.Custom
                My.Application.Log.DefaultFileLogWriter.CustomLocation = My.Application.Info.DirectoryPath & "\EmrsLog"
                My.Application.Log.DefaultFileLogWriter.LogFileCreationSchedule = Microsoft.VisualBasic.Logging.LogFileCreationScheduleOption.Daily
                ' WriteEntry without a severity logs at Information level.
                My.Application.Log.WriteEntry(strLogEntry)
                My.Application.Log.DefaultFileLogWriter.Flush()
                My.Application.Log.DefaultFileLogWriter.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub
    ' 2011-08-04
    Public Function FormatUnit(ByVal strUnit As String) As String
        ' Strips leading digits to leave the unit name, testing one character at a time with
        ' Convert.ToInt16, whose exception ends the loop. The last character is never tested:
        ' "250mg" gives "mg", "ml" stays "ml", "123" gives "3". strUnit must not be Nothing.
        If strUnit.Length > 1 Then
            While strUnit.Length > 1
                Try
                    Convert.ToInt16(strUnit.Substring(0, 1))
                    strUnit = strUnit.Substring(1)
                Catch ex As Exception
                    Return strUnit
                End Try
            End While
            Return strUnit
        Else
            Return strUnit
        End If
    End Function
    ' 2011-08-04
    Public Function GetUnitsNum(ByVal strUnit As String) As Double
        ' Companion of FormatUnit that returns the leading digits as a number, or 1 when there are
        ' none or the text has one character: "250mg" gives 250, "ml" gives 1, "5" gives 1 and
        ' "123" gives 12. Only digits are collected, so "0.5g" gives 0.
        Dim nCurrentUnit As String = String.Empty
        If strUnit.Length > 1 Then
            While strUnit.Length > 1
                Try
                    Convert.ToInt16(strUnit.Substring(0, 1))
                    nCurrentUnit = nCurrentUnit & strUnit.Substring(0, 1)
                    strUnit = strUnit.Substring(1)
                Catch ex As Exception
                    If String.IsNullOrEmpty(nCurrentUnit) Then
                        Return 1
                    Else
                        Return Convert.ToDouble(nCurrentUnit)
                    End If
                End Try
            End While
            If String.IsNullOrEmpty(nCurrentUnit) Then
                Return 1
            Else
                Return Convert.ToDouble(nCurrentUnit)
            End If
        Else
            Return 1
        End If
    End Function

    'Ver 20130306，取汉字的首字母
    Public Function GetChineseFirstSpell(ByVal strText As String) As String
        ' Builds a letter string by passing each character through getSpell;
        ' SortOrderByStartDateTime compares perform schedules with it. strText must not be
        ' Nothing.
        Dim strReturnVal As String = String.Empty
        For i As Integer = 0 To strText.Length - 1
            strReturnVal = strReturnVal & getSpell(strText.Substring(i, 1))
        Next
        Return strReturnVal
    End Function

    ''' <summary>
    ''' Encodes one character with the system's default code page. A single-byte result returns the
    ''' character as it is. For a multi-byte result the first two bytes form a number (first × 256 +
    ''' second), which is looked up in 26 ascending lower bounds with 55290 closing the last range;
    ''' range i returns the letter "A" + i, and a number outside every range returns "*". Where two
    ''' bounds are equal, the range between them is empty and its letter is never returned.
    ''' </summary>
    Private Function getSpell(ByVal cnChar As String) As String
        Dim arrCN As Byte() = Encoding.Default.GetBytes(cnChar)
        If arrCN.Length > 1 Then
            Dim intCN As Integer = CInt(arrCN(0)) * 256 + arrCN(1)
            Dim areaGB() As Integer = {45217, 45253, 45761, 46318, 46826, 47010, 47297, 47614, 48119, 48119, _
                         49062, 49324, 49896, 50371, 50614, 50622, 50906, 51387, 51446, 52218, _
                         52698, 52698, 52698, 52980, 53689, 54481}
            For i As Integer = 0 To 25
                Dim areaGBLast As Integer
                If 25 = i Then
                    areaGBLast = 55290
                Else
                    areaGBLast = areaGB(i + 1)
                End If
                If areaGB(i) <= intCN AndAlso intCN < areaGBLast Then
                    Return Encoding.Default.GetString(New Byte() {CByte(65 + i)})
                End If
            Next i
            Return "*"
        Else
            Return cnChar
        End If
    End Function
    ''' <summary>
    ''' 初始化网络硬盘的用户信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Ver 20140729 用户登录的时候，需要初始化本机的网络硬盘信息</remarks>
    Public Function SetNetDiskUserInfo() As Boolean
        ' Reads NetDiskSetting.xml from the executable's folder and, for each child of the
        ' NetDiskSetting root element, takes its path, user and password attributes, decrypts the
        ' password with SymmetricMethod and passes the three to setUserInfo. Any exception, such
        ' as a missing file, a missing attribute or one from decryption, returns False, with
        ' earlier entries already processed. setUserInfo's result is not checked, so True only
        ' means the file was walked.
        Try
            Dim strDirectory As String = Application.ExecutablePath.Substring(0, Application.ExecutablePath.LastIndexOf("\") + 1)
            Dim xmlSetting As New System.Xml.XmlDocument
            xmlSetting.Load(strDirectory & "\NetDiskSetting.xml")
            Dim nodeSetting As XmlElement
            For i As Integer = 0 To xmlSetting.ChildNodes.Count - 1
                If TypeOf xmlSetting.ChildNodes(i) Is XmlDeclaration Then
                    Continue For
                End If
                If xmlSetting.ChildNodes(i).Name = "NetDiskSetting" Then
                    nodeSetting = DirectCast(xmlSetting.ChildNodes(i), XmlElement)
                    For j As Integer = 0 To nodeSetting.ChildNodes.Count - 1
                        Dim strPath As String = nodeSetting.ChildNodes.Item(j).Attributes.ItemOf("path").Value
                        Dim strUser As String = nodeSetting.ChildNodes.Item(j).Attributes.ItemOf("user").Value
                        Dim strPassword As String = nodeSetting.ChildNodes.Item(j).Attributes.ItemOf("password").Value
                        Dim objSymmetricMethod As SymmetricMethod = New SymmetricMethod
                        strPassword = objSymmetricMethod.Decrypto(strPassword)
                        setUserInfo(strPath, strUser, strPassword)
                    Next
                End If
            Next
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 设置本地的硬盘设置信息
    ''' </summary>
    ''' <param name="strPath">硬盘路径</param>
    ''' <param name="strUser">用户名</param>
    ''' <param name="strPassword">密码</param>
    ''' <returns></returns>
    ''' <remarks>Ver 20140729 设置本地的硬盘设置信息</remarks>
    Private Function setUserInfo(ByVal strPath As String, ByVal strUser As String, ByVal strPassword As String) As Boolean
        ' Runs the system's net.exe "use" command with path, password and user, each stripped of
        ' double quotes so it stays inside its quoted argument. The process starts hidden with
        ' redirected streams and is sent "exit"; the method does not wait for the command, and
        ' Close in Finally only releases the Process object. It returns False only when starting
        ' the process throws.
        setUserInfo = True
        Dim p As New Process()
        Try
            Dim cmdString As String = String.Format("use ""{0}"" ""{1}"" /user:""{2}""", strPath.Replace("""", ""), strPassword.Replace("""", ""), strUser.Replace("""", ""))
            p.StartInfo.FileName = Environment.SystemDirectory & "\net.exe"
            p.StartInfo.Arguments = cmdString
            p.StartInfo.UseShellExecute = False
            p.StartInfo.RedirectStandardInput = True
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.RedirectStandardError = True
            p.StartInfo.CreateNoWindow = True
            p.Start()
            p.StandardInput.WriteLine("exit")
        Catch
            setUserInfo = False
        Finally
            p.Close()
        End Try
    End Function

    ''' <summary>
    ''' 临时变量Stopwatch变量
    ''' </summary>
    Private swList As New List(Of Stopwatch)
    ''' <summary>
    ''' 开始实时监控一个程序耗时
    ''' </summary>
    Public Sub StartSW()
        ' Pushes a new running stopwatch; StopSW stops and removes the most recent one, so nested
        ' timings must be stopped in reverse order of starting. The list is module-wide and shared
        ' by all threads. swTemp is typed Object, so its calls are bound at run time.
        Dim swTemp As Object = New Stopwatch
        swTemp.Reset()
        swList.Add(swTemp)
        swTemp.Start()
    End Sub
    ''' <summary>
    ''' 停止记录，并输出到文本文件
    ''' </summary>
    ''' <param name="strMessage">需要输出到文本问价的内容</param>
    Public Sub StopSW(ByVal strMessage As String)
        ' With no running stopwatch it returns at once. Otherwise the latest one is stopped, and
        ' an entry of timestamp, message and elapsed milliseconds, then a blank line, is appended
        ' to C:\Emrslog.txt in the default encoding regardless of bWriteLog; write errors are
        ' ignored and the stopwatch is removed either way.
        If swList.Count <= 0 Then
            Return
        End If
        Dim swTemp As Object = swList(swList.Count - 1)
        swTemp.Stop()
        Dim strPath As String = "C:\Emrslog.txt"

        Dim bty As Byte() = Encoding.Default.GetBytes(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & ControlChars.NewLine & strMessage & ControlChars.NewLine & "耗时：" & swTemp.ElapsedMilliseconds.ToString() & "ms" & ControlChars.NewLine & ControlChars.NewLine)
        Dim fileStream As FileStream
        Try
            fileStream = New FileStream(strPath, FileMode.Append, FileAccess.Write, FileShare.Write)
            fileStream.Write(bty, 0, bty.Length)
            fileStream.Close()
        Catch
            '写log出错，不做任何处理
        End Try
        swList.Remove(swTemp)
    End Sub

    ''' <summary>
    ''' Cuts a string to at most nLen bytes without splitting a character: each character counts 2
    ''' if it takes more than one byte in the default code page, else 1, and counting stops before
    ''' the character that would exceed nLen. Example: "ab中文c" with nLen 5 counts 1, 2, 4, then 6
    ''' &gt; 5, giving "ab中". Strings of nLen bytes or fewer come back unchanged.
    ''' </summary>
    Public Function SubByteString(ByVal strSource As String, ByVal nLen As Integer) As String
        Dim strReturnVal As String = String.Empty
        Dim nStrSourceLength, nStrStrSourceLen, nSubByteLen, nResL As Integer
        nStrSourceLength = System.Text.Encoding.Default.GetByteCount(strSource)
        nStrStrSourceLen = strSource.Length
        nSubByteLen = 0
        nResL = 0
        If nStrSourceLength > nLen Then '总字节数大于截取的字节数，才会进行截取操作
            For i = 0 To nStrStrSourceLen
                If System.Text.Encoding.Default.GetBytes(strSource.ToCharArray(i, 1)).Length > 1 Then
                    '如果汉字,相当于是两位的字节数（这里没有判断全角的英文）
                    nSubByteLen = nSubByteLen + 2
                Else '非汉字相等于一位字节数
                    nSubByteLen = nSubByteLen + 1
                End If
                If nSubByteLen > nLen Then
                    '当截取总字节数大于需要截取字节数的时候，停止循环进行截取操作
                    Exit For
                End If
                nResL = nResL + 1
            Next
            strReturnVal = strSource.Substring(0, nResL)
        Else '总字节数小于截取的字节数，则返回源字符串
            strReturnVal = strSource
        End If
        Return strReturnVal
    End Function

    ''' <summary>
    ''' Exports a grid as tab-separated text in the default encoding to a file the user names; the
    ''' content is plain text whatever the .xls name. The first line holds the path between tabs,
    ''' then the headers, then one line per row with each cell followed by a tab. Cancelling the
    ''' dialog leaves the path empty and nothing is written; a name not ending exactly in ".xls" or
    ''' ".XLS" is silently ignored. Any write error is reported as the file being in use.
    ''' </summary>
    Public Sub ExportExcel(ByVal dgv As DataGridView)
        Dim strOriginalFileName As String = String.Empty
        Dim strFilePath As String = String.Empty
        Dim fstrmOriginal As System.IO.FileStream = Nothing
        Dim stWriter As System.IO.StreamWriter
        Dim strLine As String
        Dim i, j As Integer
        Dim strTmp As String
        Dim strTmp1 As String

        Dim sfd As SaveFileDialog = New SaveFileDialog
        sfd.AddExtension = True
        sfd.DefaultExt = "xls"
        sfd.Filter = "Excel文件(*.xls)|*.xls"
        sfd.Title = "文件另存为"
        If (sfd.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            strFilePath = sfd.FileName
        End If

        strOriginalFileName = Right(strFilePath, 4)

        If Not String.IsNullOrEmpty(strOriginalFileName) Then
            If strOriginalFileName <> ".xls" AndAlso strOriginalFileName <> ".XLS" Then
                Return
            End If
            Try
                fstrmOriginal = New System.IO.FileStream(strFilePath, IO.FileMode.Create)
                stWriter = New System.IO.StreamWriter(fstrmOriginal, System.Text.Encoding.Default)

                '写标题 
                stWriter.WriteLine(vbTab & strFilePath & vbTab)
                strLine = ""
                For i = 0 To dgv.ColumnCount - 1
                    strTmp = dgv.Columns(i).HeaderText
                    stWriter.Write(strTmp + vbTab)
                Next
                ' The header line ends with CR+LF, while each data row below ends with a bare LF.
                stWriter.Write(vbNewLine)
                '写内容 
                For i = 0 To dgv.RowCount - 1

                    For j = 0 To dgv.ColumnCount - 1

                        ' DBNull cells become ""; other values are converted to text implicitly,
                        ' and a Nothing value adds only the tab.
                        If IsDBNull(dgv.Rows(i).Cells(j).Value) Then
                            strTmp1 = String.Empty
                        Else
                            strTmp1 = dgv.Rows(i).Cells(j).Value
                        End If
                        stWriter.Write(strTmp1 + vbTab)
                    Next
                    stWriter.Write(vbLf)
                Next
                stWriter.Close()
                fstrmOriginal.Close()
            Catch ex As Exception
                If fstrmOriginal IsNot Nothing Then fstrmOriginal.Close()
                GlobalFunc.MeDNAMsgBox("该文件正在使用，请关闭文件再保存！")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Replaces IHDObject.clsClientInfo with a new record for the logged-in user (code from the
    ''' database user, department from the department name or, when that is empty, the ward name)
    ''' and registers it with the message service. A False answer and any exception both show the
    ''' same warning; no result is returned to the caller.
    ''' </summary>
    Public Sub SetMSLoginInfo(ByVal owner As Object, ByVal stUserInfo As Struct_UserInfo)
        Try
            IHDObject.clsClientInfo = New IHDMessage.DataModel.IHDClientInfo
            IHDObject.clsClientInfo.Code = stUserInfo.strDBUser
            If String.IsNullOrEmpty(stUserInfo.strDeptName) Then
                IHDObject.clsClientInfo.Dept = stUserInfo.strWardName
            Else
                IHDObject.clsClientInfo.Dept = stUserInfo.strDeptName
            End If
            If Not IHDObject.clsMessage.ClientEnter(IHDObject.clsClientInfo) Then
                GlobalFunc.MeDNAMsgBox(owner, "用户主机注册失败，可能无法即时刷新集成视图和就诊导航数据！")
            End If
        Catch ex As Exception
            GlobalFunc.MeDNAMsgBox(owner, "用户主机注册失败，可能无法即时刷新集成视图和就诊导航数据！")
        End Try
    End Sub

End Module
End Namespace

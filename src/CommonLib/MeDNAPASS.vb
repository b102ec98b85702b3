' Wraps two native drug-checking libraries behind one object. The nested CPASS class declares
' entry points in DIFPassDll.dll and dtywzxUI.dll and forwards each call unchanged. MeDNAPASS
' picks a vendor by PASSFactory, formats patient, drug and order data into the strings those entry
' points expect, and tracks whether setup succeeded. Callers set PASSFactory and then call Init,
' which sets the valid flag read by IsValid and Quit. The patient and query-drug setters send
' command 402 before passing new data, and SetRecipeInfo pushes one order per list item with dates
' as yyyy-MM-dd and frequency as a times/days string.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports CommonLib.GlobalFunc
Imports CommonLib.GlobalType

Namespace CommonLib
    ''' <summary>
    ''' Pass交互通用类
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MeDNAPASS

#Region "成员声明"
        ''' <summary>
        ''' PASS用用户密码
        ''' </summary>
        ''' <remarks></remarks>
        Public Class CPASS
            ''' <summary>
            ''' Declared with Visual Basic's Declare, so strings are marshalled as ANSI. The buffer
            ''' is ByRef here, but InitPassDT receives it ByVal, so anything written back stops at
            ''' InitPassDT's local copy and only the function result reaches its caller.
            ''' </summary>
            Declare Function dtywzxUI Lib "dtywzxUI.dll" (ByVal l_code As Int32, ByVal l_param As Int32, ByRef s_buffer As String) As String

            ''' <summary>
            ''' Each DIFPassDll entry point below is private and marshals strings as ANSI. The rest
            ''' of the program reaches them only through the public forwarders further down, and
            ''' each forwarder returns the native integer unchanged.
            ''' </summary>
            <DllImport("DIFPassDll.dll", EntryPoint:="PassInit", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassInit(strUserName As String, strDepartmentName As String, nWorkStationType As Integer) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassGetState", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassGetState(strQueryItemNo As String) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassSetControlParam", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassSetControlParam(nSaveCheckResult As Integer, nAllowAllegen As Integer, nCheckMode As Integer, nDisqMode As Integer, nUseDiposeIdea As Integer) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassSetPatientInfo", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassSetPatientInfo(strPatientID As String, strVisitID As String, strName As String, strSex As String, strBirthday As String, strWeight As String, strHeight As String _
                                  , strDepartment As String, strDoctor As String, strLeaveHospitalDate As String) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassSetAllergenInfo", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassSetAllergenInfo(strAllergenIndex As String, strAllergenCode As String, strAllergenDesc As String, strAllergenType As String, strReaction As String) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassSetMedCond", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassSetMedCond(strMedCondIndex As String, strMedCondCode As String, strMedCondDesc As String, strMedCondType As String, strStartDate As String, strEndDate As String) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassSetQueryDrug", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassSetQueryDrug(strDrugCode As String, strDrugName As String, strDoseUnit As String, strRouteName As String) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassSetFloatWinPos", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassSetFloatWinPos(nLeft As Integer, nTop As Integer, nRight As Integer, nBottome As Integer) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassSetRecipeInfo", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassSetRecipeInfo(strOrderUniqueCode As String, strDrugCode As String, strDrugName As String, strSingleDose As String, strDoseUnit As String _
                              , strFrequency As String, strStartOrderDate As String, strStopOrderDate As String, strRouteName As String _
                              , strGroupTag As String, strOrderType As String, strOrderDoctor As String) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassDoCommand", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassDoCommand(nCommandNo As Integer) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassGetWarn", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassGetWarn(strDrugUniqueCode As String) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassSetWarnDrug", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassSetWarnDrug(strDrugUniqueCode As String) As Integer
            End Function

            <DllImport("DIFPassDll.dll", EntryPoint:="PassQuit", CharSet:=CharSet.Ansi, SetLastError:=True)>
            Private Shared Function PassQuit() As Integer
            End Function

            ''' <summary>
            ''' 用于获得DT_Pass处方级界面文本
            ''' </summary>
            ''' <param name="l_code"></param>
            ''' <param name="l_param"></param>
            ''' <param name="s_buffer"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function InitPassDT(ByVal l_code As Int32, ByVal l_param As Int32, ByVal s_buffer As String) As String
                ' Passes the three values straight to dtywzxUI. Init uses this with code 3 for
                ' vendor "1", and CallPassDT exposes it for any other code.
                Return dtywzxUI(l_code, l_param, s_buffer)
            End Function

            Public Function InitPass(strUser As String, strDepartment As String, nWorkStationType As Integer) As Integer
                Return PassInit(strUser, strDepartment, nWorkStationType)
            End Function

            Public Function GetState(strQueryItemNo As String) As Integer
                Return PassGetState(strQueryItemNo)
            End Function

            Public Function SetControlParam(nSaveCheckResult As Integer, nAllowAllegen As Integer, nCheckMode As Integer, nDisqMode As Integer, nUseDiposeIdea As Integer) As Integer
                Return PassSetControlParam(nSaveCheckResult, nAllowAllegen, nCheckMode, nDisqMode, nUseDiposeIdea)
            End Function

            Public Function SetPatientInfo(strPatientID As String, strVisitNum As String, strName As String, strSex As String, strBirthday As String, strWeight As String, strHeight As String _
                                  , strDepartment As String, strDoctor As String, strLeaveHospitalDate As String) As Integer
                Return PassSetPatientInfo(strPatientID, strVisitNum, strName, strSex, strBirthday, strWeight, strHeight, _
                                          strDepartment, strDoctor, strLeaveHospitalDate)
            End Function

            Public Function SetAllergenInfo(strAllergenIndex As String, strAllergenCode As String, strAllergenDesc As String, strAllergenType As String, strReaction As String) As Integer
                Return PassSetAllergenInfo(strAllergenIndex, strAllergenCode, strAllergenDesc, strAllergenType, strReaction)
            End Function

            Public Function SetMedCond(strMedCondIndex As String, strMedCondCode As String, strMedCondDesc As String, strMedCondType As String, strStartDate As String, strEndDate As String) As Integer
                Return PassSetMedCond(strMedCondIndex, strMedCondCode, strMedCondDesc, strMedCondType, strStartDate, strEndDate)
            End Function

            Public Function SetQueryDrug(strDrugCode As String, strDrugName As String, strDoseUnit As String, strRouteName As String) As Integer
                Return PassSetQueryDrug(strDrugCode, strDrugName, strDoseUnit, strRouteName)
            End Function

            Public Function SetFloatWinPos(nLeft As Integer, nTop As Integer, nRight As Integer, nBottome As Integer) As Integer
                Return PassSetFloatWinPos(nLeft, nTop, nRight, nBottome)
            End Function

            Public Function SetRecipeInfo(strOrderUniqueCode As String, strDrugCode As String, strDrugName As String, strSingleDose As String, strDoseUnit As String _
                              , strFrequency As String, strStartOrderDate As String, strStopOrderDate As String, strRouteName As String _
                              , strGroupTag As String, strOrderType As String, strOrderDoctor As String) As Integer
                Return PassSetRecipeInfo(strOrderUniqueCode, strDrugCode, strDrugName, strSingleDose, strDoseUnit _
                              , strFrequency, strStartOrderDate, strStopOrderDate, strRouteName _
                              , strGroupTag, strOrderType, strOrderDoctor)
            End Function

            Public Function DoCommand(nCommandNo As Integer) As Integer
                Return PassDoCommand(nCommandNo)
            End Function

            Public Function GetWarn(strDrugUniqueCode As String) As Integer
                Return PassGetWarn(strDrugUniqueCode)
            End Function

            Public Function SetWarnDrug(strDrugUniqueCode As String) As Integer
                Return PassSetWarnDrug(strDrugUniqueCode)
            End Function

            Public Function QuitPass() As Integer
                Return PassQuit()
            End Function
        End Class

        ''' <summary>
        ''' PASS用接口
        ''' </summary>
        ''' <remarks></remarks>
        Dim m_clsPass As New CPASS
        ''' <summary>
        ''' Pass当前是否可用
        ''' </summary>
        ''' <remarks></remarks>
        Private m_bPASSValid As Boolean = False

        ''' <summary>
        ''' Vendor selector read by Init: "0" takes the DIFPassDll path, "1" takes the dtywzxUI
        ''' path, and any other value makes Init call neither library. It defaults to "0" and must
        ''' be set before Init, because changing it afterwards does not run setup again.
        ''' </summary>
        Private m_factory As String = "0"
        ''' <summary>
        ''' PASS厂商（目前有丁香园、东软）
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PASSFactory() As String
            Get
                Return m_factory
            End Get
            Set(ByVal value As String)
                m_factory = value
            End Set
        End Property
#End Region

#Region "属性"
        ''' <summary>
        ''' Pass当前是否可用(初始化成功标志)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsValid() As Boolean
            Get
                ' Only Init writes this flag and Quit leaves it set. None of the data-setting
                ' methods below consult it, so callers must check it themselves before sending
                ' data.
                Return Me.m_bPASSValid
            End Get
        End Property
#End Region

#Region "方法"
        ''' <summary>
        ''' 初始化PASS
        ''' </summary>
        ''' <param name="strUserID">当前用户工号</param>
        ''' <param name="strUserName">当前用户名</param>
        ''' <param name="strDepartmentID">当前科室ID</param>
        ''' <param name="strDepartmentName">当前科室名</param>
        ''' <returns>是否初始化成功</returns>
        ''' <remarks></remarks>
        Public Function Init(ByVal strUserID As String, ByVal strUserName As String, ByVal strDepartmentID As String, ByVal strDepartmentName As String) As Boolean
            Dim nInit As Integer = 1 '返回初始化结果
            Dim strUser As String
            Dim strDepartment As String
            ' User and department reach PassInit as "ID\Name" pairs, so ID "1001" and name "Admin"
            ' give "1001\Admin"; SetPatientInfo and SetRecipeInfo join their pairs with "/"
            ' instead.
            strUser = strUserID & "\" & strUserName
            strDepartment = strDepartmentID & "\" & strDepartmentName
            Try
                WriteLogEntry("正在初始化Pass：" & Date.Now.ToString)
                ' Only vendor "0" goes through the three-step DIFPassDll setup: init, enabled
                ' check, then control parameters. The sequence stops at the first failure and
                ' leaves the flag False.
                If PASSFactory = "0" Then
                    ' The value 10 is passed as the workstation type, and a return of 0 is the
                    ' only result treated as failure.
                    nInit = m_clsPass.InitPass(strUser, strDepartment, 10)
                    If nInit = 0 Then
                        Me.m_bPASSValid = False
                        Return False
                    End If
                    ' Goes through this class's GetState, so any non-zero answer for "PASSENABLE"
                    ' counts as enabled.
                    If Not GetState("PASSENABLE") Then
                        Me.m_bPASSValid = False
                        Return False
                    End If
                    ' The control parameter values are fixed here and the call's result is not
                    ' read, so Init still ends with the flag set whatever this call returns.
                    m_clsPass.SetControlParam(1, 2, 0, 2, 1)
                ElseIf PASSFactory = "1" Then
                    ' The dtywzxUI result is discarded, so vendor "1" is marked valid whenever the
                    ' call returns without throwing.
                    m_clsPass.InitPassDT(3, 0, String.Empty)
                End If
                WriteLogEntry("初始化Pass返回：" & Date.Now.ToString)
            Catch ex As Exception
                ' A native failure raised as an exception, such as the DLL not being found, lands
                ' here: it is logged, the flag is cleared and Init reports False.
                WriteExceptionToLog(ex)
                Me.m_bPASSValid = False
                Return False
            End Try

            ' Reached by every vendor value that does not fail above, including values other than
            ' "0" and "1", which make no native call at all.
            Me.m_bPASSValid = True
            Return True
        End Function

        Public Function CallPassDT(ByVal l_code As Int32, ByVal l_param As Int32, ByVal s_buffer As String) As String
            ' Unlike Init, this checks neither PASSFactory nor the valid flag before calling
            ' dtywzxUI.
            Return m_clsPass.InitPassDT(l_code, l_param, s_buffer)
        End Function

        ''' <summary>
        ''' 传入诊疗室检查核对患者信息
        ''' </summary>
        ''' <remarks></remarks>
        Public Function SetPatientInfo(ByVal stPassPatInfo As struct_PASSPatientInfo) As Boolean
            '信息重置
            m_clsPass.DoCommand(402)
            ' The reset above runs before this check, so an invalid patient still sends command
            ' 402. SetQueryDrugInfo checks first and resets after.
            If Not stPassPatInfo.IsValid Then
                Return False
            End If

            ' Each optional field that is Nothing becomes an empty string, so the native call gets
            ' an empty ANSI string rather than a null pointer. For the department and doctor parts
            ' this makes no difference to the joined result, because & already treats Nothing as
            ' empty.
            If String.IsNullOrEmpty(stPassPatInfo.strWeight) Then
                stPassPatInfo.strWeight = String.Empty
            End If
            If String.IsNullOrEmpty(stPassPatInfo.strHeight) Then
                stPassPatInfo.strHeight = String.Empty
            End If
            If String.IsNullOrEmpty(stPassPatInfo.strDepartmentID) Then
                stPassPatInfo.strDepartmentID = String.Empty
            End If
            If String.IsNullOrEmpty(stPassPatInfo.strDepartmentName) Then
                stPassPatInfo.strDepartmentName = String.Empty
            End If
            If String.IsNullOrEmpty(stPassPatInfo.strDoctorID) Then
                stPassPatInfo.strDoctorID = String.Empty
            End If
            If String.IsNullOrEmpty(stPassPatInfo.strDoctorName) Then
                stPassPatInfo.strDoctorName = String.Empty
            End If
            If String.IsNullOrEmpty(stPassPatInfo.strLeaveHospitalDate) Then
                stPassPatInfo.strLeaveHospitalDate = String.Empty
            End If

            Dim strDepartment As String
            Dim strDoctor As String
            ' Department and doctor are each sent as one "ID/Name" string: ID "03" with an empty
            ' name gives "03/", and both parts missing gives "/".
            strDepartment = stPassPatInfo.strDepartmentID & "/" & stPassPatInfo.strDepartmentName
            strDoctor = stPassPatInfo.strDoctorID & "/" & stPassPatInfo.strDoctorName

            ' Birthday goes out as yyyy-MM-dd, for example 1980-05-07. Patient ID, visit ID, name
            ' and sex are passed as given, and the native result code is dropped.
            m_clsPass.SetPatientInfo(stPassPatInfo.strPatientID, stPassPatInfo.strVisitID, _
                                     stPassPatInfo.strName, stPassPatInfo.strSex, _
                                     stPassPatInfo.dtBirthday.ToString("yyyy-MM-dd"), stPassPatInfo.strWeight, _
                                     stPassPatInfo.strHeight, strDepartment, strDoctor, stPassPatInfo.strLeaveHospitalDate)

            ' True only means the patient passed IsValid and the native call returned; it says
            ' nothing about what the library did with the data.
            Return True
        End Function

        ''' <summary>
        ''' 管理病人过敏信息和病史
        ''' </summary>
        ''' <remarks></remarks>
        Public Function ManageAllergenAndMedCondInfo() As Integer
            ' Sends command 22 and returns the library's result unchanged, without checking the
            ' valid flag or any patient state first.
            Return Me.m_clsPass.DoCommand(22)
        End Function


        Public Function SetQueryDrugInfo(ByVal stDrugInfo As struct_PASSDrugInfo) As Boolean
            ' An invalid drug returns before the reset, so whatever query drug was set before
            ' stays in place.
            If Not stDrugInfo.IsValid Then
                Return False
            End If

            m_clsPass.DoCommand(402) '信息重置
            ' All four drug fields are passed as given and the return code is dropped, so True
            ' means only that the struct was valid.
            m_clsPass.SetQueryDrug(stDrugInfo.strDrugCode, stDrugInfo.strDrugName, stDrugInfo.strDoseUnit, stDrugInfo.strRouteName)

            Return True
        End Function

        ''' <summary>
        ''' 设置浮动窗口的范围(默认五行7个按钮)
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetFloatWinPos(ByVal ptTopLeft As Point, _
                                  ByVal ptBottomRight As Point)
            ' The two corners become left, top, right and bottom in that order, so (10,20) and
            ' (300,400) give 10, 20, 300, 400. The coordinates are not checked or swapped, and the
            ' result is dropped.
            m_clsPass.SetFloatWinPos(ptTopLeft.X, ptTopLeft.Y, ptBottomRight.X, ptBottomRight.Y)
        End Sub

        ''' <summary>
        ''' 关闭PASS进程
        ''' </summary>
        ''' <remarks></remarks>
        Public Function Quit() As Boolean
            Try
                ' QuitPass is called only after a successful Init. The flag is not cleared
                ' afterwards, so a second Quit calls it again.
                If m_bPASSValid Then
                    m_clsPass.QuitPass()
                End If
            Catch ex As Exception
                ' A native failure raised as an exception is logged and reported as False rather
                ' than passed to the caller.
                WriteExceptionToLog(ex)
                Return False
            End Try

            Return True
        End Function

        ''' <summary>
        ''' 设置Pass检查处方列表
        ''' </summary>
        ''' <param name="clsRecipeInfoList">待检查信息处方列表</param>
        ''' <remarks></remarks>
        Public Function SetRecipeInfo(ByVal clsRecipeInfoList As List(Of struct_PASSRecipeInfo)) As Boolean
            ' An empty list returns True without touching the library. The list must not be
            ' Nothing, because Count is read directly.
            If clsRecipeInfoList.Count <= 0 Then
                Return True
            End If
            Dim stRecipeInfo As struct_PASSRecipeInfo
            Dim strFrequency As String
            Dim strDoctor As String
            Dim strStartOrderDate As String
            Dim strStopOrderDate As String


            ' Makes one native call per item, in list order. No reset command is sent here, unlike
            ' SetPatientInfo and SetQueryDrugInfo.
            For i As Integer = 0 To clsRecipeInfoList.Count - 1
                stRecipeInfo = clsRecipeInfoList(i)
                ' Each item starts at "0/0", which is what gets sent for an unknown unit or for an
                ' hour or minute interval of 0. Because of Trim, the unit must not be Nothing.
                strFrequency = "0/0"
                '周（5/7）、日（2/1）、小时（4/24）、分钟（1/24）
                Select Case stRecipeInfo.strFreq_Interval_Unit.Trim
                    Case "周"
                        ' Weeks are turned into days, so 3 times every 2 weeks gives "3/14", and
                        ' an interval of 0 gives "3/0".
                        strFrequency = stRecipeInfo.nFreq_Counter.ToString & "/" & (stRecipeInfo.nFreq_Interval * 7).ToString
                    Case "日"
                        ' Counter and interval pass through unchanged, so twice every 1 day gives
                        ' "2/1" and once every 3 days gives "1/3".
                        strFrequency = stRecipeInfo.nFreq_Counter.ToString & "/" & stRecipeInfo.nFreq_Interval.ToString
                    Case "小时"
                        ' Over a day, Int truncates to whole days: once every 48 hours gives
                        ' "1/2", and once every 36 hours gives "1/1". Only the times side carries
                        ' the counter, so twice every 48 hours gives "2/2".
                        If stRecipeInfo.nFreq_Interval > 24 Then
                            strFrequency = stRecipeInfo.nFreq_Counter.ToString & "/" & _
                                Int(stRecipeInfo.nFreq_Interval / 24).ToString
                        ElseIf stRecipeInfo.nFreq_Interval <> 0 Then
                            ' Up to a day, doses per day are truncated: once every 8 hours gives
                            ' "3/1", and once every 5 hours gives "4/1". Twice every 8 hours gives
                            ' "6/1".
                            strFrequency = (Int(24 / stRecipeInfo.nFreq_Interval) * stRecipeInfo.nFreq_Counter).ToString & "/" & _
                                    "1"
                        End If

                    ' Minutes become whole doses per 1440-minute day: once every 30 minutes gives
                    ' "48/1", and once every 7 minutes gives Int(205.7) = 205, so "205/1". There
                    ' is no branch for intervals above a day here, so once every 2880 minutes
                    ' gives "0/1".
                    Case "分钟"
                        If stRecipeInfo.nFreq_Interval <> 0 Then
                            strFrequency = (Int(1440 / stRecipeInfo.nFreq_Interval) * stRecipeInfo.nFreq_Counter).ToString & "/" & _
                                "1"
                        End If

                End Select
                strDoctor = String.Empty
                ' The doctor is joined as "ID/Name", the same way SetPatientInfo builds it.
                strDoctor = stRecipeInfo.strDoctorID & "/" & stRecipeInfo.strDoctorName
                ' The start date is always formatted, so a start date left at Date.MinValue is
                ' sent as 0001-01-01; only the stop date gets the check below.
                strStartOrderDate = stRecipeInfo.dtStartOrderDate.ToString("yyyy-MM-dd")
                strStopOrderDate = String.Empty
                ' A stop date equal to Date.MinValue is sent as an empty string, and any other
                ' value is sent as yyyy-MM-dd.
                If stRecipeInfo.dtStopOrderDate <> Date.MinValue Then
                    strStopOrderDate = stRecipeInfo.dtStopOrderDate.ToString("yyyy-MM-dd")
                End If
                ' Order code, drug fields, dose, route, group tag and order type pass through
                ' unchanged. Only frequency, dates and doctor are rebuilt, and each call's result
                ' is dropped.
                m_clsPass.SetRecipeInfo(stRecipeInfo.strOrderUniqueCode, stRecipeInfo.strDrugCode, stRecipeInfo.strDrugName _
                                  , stRecipeInfo.strSingleDose, stRecipeInfo.strDoseUnit, strFrequency, strStartOrderDate _
                                  , strStopOrderDate, stRecipeInfo.strRouteName _
                                  , stRecipeInfo.strGroupTag, stRecipeInfo.strOrderType, strDoctor)
            Next

            ' True is returned whatever the individual native calls returned, since none of their
            ' codes is read.
            Return True
        End Function

        Public Function GetWarn(ByVal strOrderUniqueCode As String) As Integer
            ' Returns the library's warning value for the given order code unchanged and leaves
            ' its meaning to the caller.
            Return m_clsPass.GetWarn(strOrderUniqueCode)
        End Function

        Public Function DoCommand(ByVal nCommandNo As Integer) As Integer
            ' Forwards any command number. SetPatientInfo, SetQueryDrugInfo and
            ' ManageAllergenAndMedCondInfo make the same native call with fixed numbers.
            Return m_clsPass.DoCommand(nCommandNo)
        End Function

        Public Function GetState(strQueryItemNo As String) As Boolean
            ' Only 0 maps to False, and any other result, including a negative one, counts as
            ' True. Init relies on this to decide whether "PASSENABLE" is on.
            If m_clsPass.GetState(strQueryItemNo) = 0 Then
                Return False
            Else
                Return True
            End If
        End Function
#End Region
    End Class
End Namespace

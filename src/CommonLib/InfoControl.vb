' Shows the current patient's basic details in either an outpatient or an inpatient panel, and
' lets the user switch inpatients by choosing a ward and typing a bed label. SetShowStyle must run
' before LoadPatientData, because LoadPatientData drops any visit whose kind does not match the
' chosen style. A bed lookup runs from the Enter key or the query button. It resolves bed, then
' patient, then visit, and raises CurPatChangingEvent so the host can veto through bChanged before
' the labels change. A ward change goes through the same event and reselects the old ward when
' vetoed. A clinical-pathway icon is shown when bCPEnable is set.
Imports System.Windows.Forms
Imports EMRS.DataModel
Imports IHDWSAccess

Namespace CommonLib
Public Class InfoControl

    ''' <summary>
    ''' Shared by every instance and filled once by GetWardList. It is assigned before the query
    ''' runs, so later calls skip the query whatever its outcome.
    ''' </summary>
    Public Shared clsListWardInfo As EMRS.DataModel.IHDDeptInfoList

    ''' <summary>
    ''' Raised before the shown patient switches. bChanged is ByRef, so a handler that sets it False
    ''' keeps the current patient. An empty or Nothing patient ID with visit 0 or Nothing means "no
    ''' patient", for example after an unknown bed or a ward change.
    ''' </summary>
    Public Event CurPatChangingEvent(ByVal stPatientInfo As GlobalType.Struct_PatientInfo, ByVal stVisitInfo As GlobalType.Struct_VisitInfo, ByRef bChanged As Boolean)

    ''' <summary>
    ''' Selects the visible panel. LoadPatientData compares it with the visit kind, and the Load
    ''' handler checks it before wiring the ward combo.
    ''' </summary>
    Private m_eShowStyle As GlobalEnum.Enum_CurVisitType = GlobalEnum.Enum_CurVisitType.In_Patient
    ''' <summary>
    ''' m_strWardCode is the ward used for bed lookups. The two Old values are what gets restored
    ''' when a handler vetoes: the old bed label goes back into the textbox and the old ward is
    ''' reselected in the combo.
    ''' </summary>
    Private m_strWardCode As String = String.Empty, m_strOldBedLabel As String = String.Empty, m_strOldWardCode As String = String.Empty
    ''' <summary>
    ''' Outermost form found on Load, used as the owner of every message box.
    ''' </summary>
    Private m_frmParent As Form
    ''' <summary>
    ''' Passed to GetInPVisitInfo during bed lookups and replaced on each LoadPatientData call.
    ''' </summary>
    Private m_strHospitalID As String = String.Empty

    ''' <summary>
    ''' Win32 LockWindowUpdate stops redraw of the given window handle, and passing 0 releases it.
    ''' Each path releases the lock before showing a dialog so the dialog can paint.
    ''' </summary>
    Protected Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As Integer) As Integer

#Region "对外公开接口"
    Public Property ButtonForeColor() As Color
        Get
            Return Me.btnQuery.ForeColor
        End Get
        Set(ByVal value As Color)
            Me.btnQuery.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Outpatient mode only swaps panels and clears labels. Inpatient mode also limits the bed
    ''' textbox to 8 bytes, binds the ward list and selects the given ward, or no ward when it is
    ''' empty. Current and old ward are both set to the argument, so a later veto restores this
    ''' ward.
    ''' </summary>
    Public Sub SetShowStyle(ByVal eShowStyle As GlobalEnum.Enum_CurVisitType, Optional ByVal strWardCode As String = Nothing)
        If eShowStyle = GlobalEnum.Enum_CurVisitType.Out_Patient Then
            Me.pnlInPInfo.Visible = False
            Me.pnlOutPInfo.Dock = DockStyle.Fill
            Me.pnlOutPInfo.Visible = True
            Me.ClearOutPInfo()
        Else
            Me.txtInPBedLabel.KeyStrokes = VicoLib.ExtendedTextbox.KeystrokeOption.AllKeystrokes
            Me.txtInPBedLabel.MaxByteLength = 8
            Me.pnlOutPInfo.Visible = False
            Me.pnlInPInfo.Dock = DockStyle.Fill
            Me.pnlInPInfo.Visible = True
            Me.ClearInPInfo()

            Me.GetWardList()
            Me.m_strWardCode = strWardCode
            Me.m_strOldWardCode = Me.m_strWardCode
            If Not String.IsNullOrEmpty(Me.m_strWardCode) Then
                Me.cmbInPDept.SelectedValue = Me.m_strWardCode
            Else
                Me.cmbInPDept.SelectedIndex = -1
            End If
            Me.ActiveControl = Me.txtInPBedLabel
        End If

        ' Stored last, so the ward selection above still sees the previous style.
        Me.m_eShowStyle = eShowStyle
    End Sub

    ''' <summary>
    ''' 获取患者数据提供显示
    ''' </summary>
    ''' <param name="stPatientInfo"></param>
    ''' <param name="stVisitInfo"></param>
    ''' <remarks></remarks>
    Public Sub LoadPatientData(ByVal stPatientInfo As GlobalType.Struct_PatientInfo, ByVal stVisitInfo As GlobalType.Struct_VisitInfo, _
                               Optional ByVal bShowWithOutBedNo As Boolean = False, Optional ByVal strHospitalID As String = Nothing)
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        m_strHospitalID = strHospitalID
        ' The visit kind must match the panel. For example, a clinic visit arriving while the
        ' style is In_Patient returns here with nothing changed.
        If (stVisitInfo.IsClinicVisit AndAlso Me.m_eShowStyle = GlobalEnum.Enum_CurVisitType.In_Patient) _
        OrElse (Not stVisitInfo.IsClinicVisit AndAlso Me.m_eShowStyle = GlobalEnum.Enum_CurVisitType.Out_Patient) Then
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If
        If stVisitInfo.IsClinicVisit Then
            Me.lblOutPPatID.Text = stPatientInfo.strPatientID
            Me.lblOutPName.Text = stPatientInfo.strName
            Me.lblOutPSex.Text = stPatientInfo.strSex
            If stVisitInfo.struOUTPVisitInfo.nAge.HasValue Then
                Me.lblOutPAge.Text = stVisitInfo.struOUTPVisitInfo.nAge.Value & "岁"
            Else
                Me.lblOutPAge.Text = String.Empty
            End If
            Me.lblOutPInsuranceType.Text = stVisitInfo.struOUTPVisitInfo.strInsuranceType
            Me.lblOutPIndentify.Text = stVisitInfo.struOUTPVisitInfo.strIdentity
            Me.lblOutPChargeType.Text = stVisitInfo.struOUTPVisitInfo.strChargeType
            Me.lblOutPDoctor.Text = stVisitInfo.struOUTPVisitInfo.strDoctor
            ' bChanged starts False and is not read afterwards, so handlers cannot veto a load
            ' made through this method.
            Dim bChanged As Boolean
            RaiseEvent CurPatChangingEvent(stPatientInfo, stVisitInfo, bChanged)
        Else
            ' The ward combo moves only for a valid current visit. Otherwise the previous ward
            ' stays selected.
            If stPatientInfo.IsValid AndAlso stVisitInfo.IsValid AndAlso stVisitInfo.IsCurVisit Then
                If Not String.IsNullOrEmpty(stVisitInfo.struINPVisitInfo.strWardCode) Then
                    ' If the ward differs and a patient is already shown, this fires
                    ' cmbInPDeptChanged. That raises the event with an empty patient and clears
                    ' the labels before they are refilled below.
                    Me.cmbInPDept.SelectedValue = stVisitInfo.struINPVisitInfo.strWardCode
                    Me.m_strWardCode = stVisitInfo.struINPVisitInfo.strWardCode
                Else
                    Me.cmbInPDept.SelectedIndex = -1
                    Me.m_strWardCode = String.Empty
                End If
            End If
            ' Labels and the pathway icon are refreshed for the current visit, or for any visit
            ' when bShowWithOutBedNo is True.
            If stVisitInfo.IsCurVisit OrElse bShowWithOutBedNo Then
                getCPStatus(stPatientInfo.strPatientID, stVisitInfo.struINPVisitInfo.nVisitID)
                Me.txtInPBedLabel.Text = stVisitInfo.struINPVisitInfo.strBedLabel
                Me.lblInPPatID.Text = stPatientInfo.strPatientID
                Me.lblInPName.Text = stPatientInfo.strName
                Me.lblInPSex.Text = stPatientInfo.strSex
                Me.lblInPAge.Text = stVisitInfo.struINPVisitInfo.strAge
                Me.lblInPIndentify.Text = stPatientInfo.strIdentity
                Me.lblInPChargeType.Text = stPatientInfo.strChargeType
                Me.lblInPNo.Text = stVisitInfo.struINPVisitInfo.strINP_NO
                Me.lblInPDiagnosis.Text = stVisitInfo.struINPVisitInfo.strDiagnosis
                Me.lblInPDoctor.Text = stVisitInfo.struINPVisitInfo.strDoctorInCharge
                Dim bChanged As Boolean
                RaiseEvent CurPatChangingEvent(stPatientInfo, stVisitInfo, bChanged)
            End If
            Me.ActiveControl = Me.txtInPBedLabel
            Me.txtInPBedLabel.SelectAll()
            ' Records what is now shown as the baseline that ChangeInPPatient and
            ' cmbInPDeptChanged restore on a veto.
            Me.m_strOldWardCode = Me.m_strWardCode
            Me.m_strOldBedLabel = stVisitInfo.struINPVisitInfo.strBedLabel
            ' Forces an immediate repaint, because the wait cursor shows while the UI thread is
            ' still busy.
            Me.Update()
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Shadows Control.Focus. In inpatient mode the caret goes straight into the bed textbox, ready
    ''' for typing.
    ''' </summary>
    Public Overloads Sub Focus()
        If Me.m_eShowStyle = GlobalEnum.Enum_CurVisitType.In_Patient Then
            Me.txtInPBedLabel.Focus()
        Else
            MyBase.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Unlike ClearInPInfo, this also empties the bed label and the ward selection, but it leaves
    ''' the pathway icon. Any exception from resetting the combo is swallowed so that the labels are
    ''' still cleared.
    ''' </summary>
    Public Sub ClearInPInfoForPublic()
        txtInPBedLabel.Text = String.Empty
        Try
            Me.cmbInPDept.SelectedIndex = -1
        Catch ex As Exception
        End Try

        lblInPPatID.Text = String.Empty
        lblInPName.Text = String.Empty
        lblInPSex.Text = String.Empty
        lblInPAge.Text = String.Empty
        lblInPIndentify.Text = String.Empty
        lblInPChargeType.Text = String.Empty
        lblInPNo.Text = String.Empty
        lblInPDiagnosis.Text = String.Empty
        lblInPDoctor.Text = String.Empty
    End Sub

    ''' <summary>
    ''' 在会诊申请时不能更改病人
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DisableChangePatient()
        ' Blocks every route to a new patient: the ward combo, the query button, and the Enter key
        ' in the bed textbox.
        Me.cmbInPDept.Enabled = False
        Me.btnQuery.Visible = False
        Me.txtInPBedLabel.Enabled = False
    End Sub
#End Region

#Region "事件"
    ''' <summary>
    ''' Walks ParentForm up to the outermost form for use as the message-box owner. The combo
    ''' handler is attached by AddHandler instead of Handles so that cmbInPDeptChanged can detach it
    ''' while it reselects a ward.
    ''' </summary>
    Private Sub InfoControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Me.m_frmParent Is Nothing Then
            Me.m_frmParent = Me.FindForm
            While Me.m_frmParent.ParentForm IsNot Nothing
                Me.m_frmParent = Me.m_frmParent.ParentForm
            End While
        End If

        If m_eShowStyle = GlobalEnum.Enum_CurVisitType.In_Patient Then
            AddHandler cmbInPDept.SelectedIndexChanged, AddressOf cmbInPDeptChanged
        End If
    End Sub
#End Region

#Region "私有函数"
    ''' <summary>
    ''' 清空住院基本信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearInPInfo()
        Me.lblInPPatID.Text = String.Empty
        Me.lblInPName.Text = String.Empty
        Me.lblInPSex.Text = String.Empty
        Me.lblInPAge.Text = String.Empty
        Me.lblInPIndentify.Text = String.Empty
        Me.lblInPChargeType.Text = String.Empty
        Me.lblInPNo.Text = String.Empty
        Me.lblInPDiagnosis.Text = String.Empty
        Me.lblInPDoctor.Text = String.Empty
        ' Also removes the pathway icon, which ClearInPInfoForPublic leaves in place.
        Me.pbCPStatus.BackgroundImage = Nothing
    End Sub

    ''' <summary>
    ''' 清空门诊基本信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ClearOutPInfo()
        Me.lblOutPPatID.Text = String.Empty
        Me.lblOutPName.Text = String.Empty
        Me.lblOutPSex.Text = String.Empty
        Me.lblOutPAge.Text = String.Empty
        Me.lblOutPInsuranceType.Text = String.Empty
        Me.lblOutPIndentify.Text = String.Empty
        Me.lblOutPChargeType.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Returns 0 when the bed is occupied, with patient ID and visit ID filled through ByRef. It
    ''' returns 6691 when no bed matches the ward and label, 6692 when the bed has no status or a
    ''' status other than "1", and 6690 after a service error has already been shown. Only the first
    ''' matching bed is used.
    ''' </summary>
    Private Function GetInPBasInfo(ByRef strPatientID As String, ByRef nVisitID As Integer?) As Integer
        Try
            Dim bedInfoQry As EMRS.DataModel.IHDBedInfoQry = New EMRS.DataModel.IHDBedInfoQry
            Dim bedInfoLst As New EMRS.DataModel.IHDBedInfoList

            bedInfoQry.strWardCode = Me.m_strWardCode
            bedInfoQry.strBedLabel = Me.txtInPBedLabel.Text
            bedInfoQry.bSkipDataFilter = False
            GlobalType.IHDObject.clsBedAdmin.SearchBedInfoList(bedInfoQry, bedInfoLst)
            If bedInfoLst.Count = 0 Then Return 6691

            If bedInfoLst(0).chBedStatus.HasValue Then
                ' Only status "1" leads to the patient lookup. Any other status falls through to
                ' 6692, which ChangeInPPatient reports as an empty bed.
                If bedInfoLst(0).chBedStatus.Value = "1" Then
                    Dim inPatQry As EMRS.DataModel.IHDInPatQry = New EMRS.DataModel.IHDInPatQry
                    Dim inPatBasicInfo As EMRS.DataModel.IHDInPatBasicInfo = New EMRS.DataModel.IHDInPatBasicInfo

                    inPatQry.strWardCode = Me.m_strWardCode
                    inPatQry.nBedNo = bedInfoLst(0).nBedNo
                    GlobalType.IHDObject.clsPatientInfoAdmin.GetInPatBasicInfo(String.Empty, inPatQry, inPatBasicInfo)
                    strPatientID = inPatBasicInfo.strPatientID
                    nVisitID = inPatBasicInfo.nVisitID
                    ' A visit ID of Nothing is passed as 0.
                    getCPStatus(strPatientID, nVisitID.GetValueOrDefault)

                    Return 0
                End If
            End If

            Return 6692
        Catch ex As CIHDWSException
            GlobalFunc.MeDNAMsgBox(Me.m_frmParent, "查询在院病人基本信息失败！", GlobalFunc.GetIHDWSExceptionString(ex), MessageBoxButtons.OK, MessageBoxIcon.Information, "集成医疗终端", MessageBoxDefaultButton.Button1)
            Return 6690
        End Try
    End Function

    ''' <summary>
    ''' 切换在院病人
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeInPPatient()
        ' Checks the input, looks up the bed, asks handlers through the event, and then either
        ' applies or reverts. For example, an unknown label in a chosen ward gives 6691 and raises
        ' the event with an empty patient. If bChanged stays True, the labels are cleared and a
        ' message is shown; if it is False, the textbox gets m_strOldBedLabel back.
        If String.IsNullOrEmpty(Me.txtInPBedLabel.Text) Then
            Me.txtInPBedLabel.Focus()
            Exit Sub
        End If
        If String.IsNullOrEmpty(Me.m_strWardCode) Then
            GlobalFunc.MeDNAMsgBox(Me.m_frmParent, "请先选择要查询的病房！", Nothing, MessageBoxButtons.OK, MessageBoxIcon.Information, "集成医疗终端", MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        Dim nVisitID As Integer?, strPatientID As String = String.Empty
        Dim stPatientInfo As GlobalType.Struct_PatientInfo = Nothing, stVisitInfo As GlobalType.Struct_VisitInfo = Nothing
        ' Starts True, so a change is accepted when no handler is attached or a handler leaves it
        ' untouched.
        Dim bChanged As Boolean = True
        Dim nResult As Integer = GetInPBasInfo(strPatientID, nVisitID)

        Select Case nResult
            ' The error was already reported, so nothing changes, not even focus or selection.
            Case 6690
                Exit Sub
            Case 6691
                stPatientInfo.strPatientID = String.Empty
                stVisitInfo.struINPVisitInfo.nVisitID = 0
                RaiseEvent CurPatChangingEvent(stPatientInfo, stVisitInfo, bChanged)
            Case 6692
                stPatientInfo.strPatientID = String.Empty
                stVisitInfo.struINPVisitInfo.nVisitID = 0
                RaiseEvent CurPatChangingEvent(stPatientInfo, stVisitInfo, bChanged)
            Case 0
                ' Returns without raising the event when the bed gives no patient ID or either
                ' lookup fails, so the display keeps the previous patient.
                If String.IsNullOrEmpty(strPatientID) Then Exit Sub
                If Not GlobalFunc.GetPatientInfo(strPatientID, stPatientInfo) Then Exit Sub
                '门诊住院信息添加Hospital Id
                If Not GlobalFunc.GetInPVisitInfo(Me.m_strHospitalID, strPatientID, nVisitID, stVisitInfo) Then Exit Sub
                RaiseEvent CurPatChangingEvent(stPatientInfo, stVisitInfo, bChanged)
        End Select


        If bChanged Then
            ' Freezes redraw while several labels change together. Each branch unlocks itself.
            InfoControl.LockWindowUpdate(Me.Handle.ToInt32)
            If nResult = 6691 Then
                Me.ClearInPInfo()
                InfoControl.LockWindowUpdate(0)
                GlobalFunc.MeDNAMsgBox(Me.m_frmParent, "输入的床号不存在，请重新输入！", Nothing, MessageBoxButtons.OK, MessageBoxIcon.Information, "集成医疗终端", MessageBoxDefaultButton.Button1)
            ElseIf nResult = 6692 Then
                Me.ClearInPInfo()
                InfoControl.LockWindowUpdate(0)
                GlobalFunc.MeDNAMsgBox(Me.m_frmParent, "该床为空床，请重新输入！", Nothing, MessageBoxButtons.OK, MessageBoxIcon.Information, "集成医疗终端", MessageBoxDefaultButton.Button1)
            ElseIf nResult = 0 Then
                Me.lblInPPatID.Text = stPatientInfo.strPatientID
                Me.lblInPName.Text = stPatientInfo.strName
                Me.lblInPSex.Text = stPatientInfo.strSex
                Me.lblInPAge.Text = stVisitInfo.struINPVisitInfo.strAge
                Me.lblInPIndentify.Text = stPatientInfo.strIdentity
                Me.lblInPChargeType.Text = stPatientInfo.strChargeType
                Me.lblInPNo.Text = stVisitInfo.struINPVisitInfo.strINP_NO
                Me.lblInPDiagnosis.Text = stVisitInfo.struINPVisitInfo.strDiagnosis
                Me.lblInPDoctor.Text = stVisitInfo.struINPVisitInfo.strDoctorInCharge
                Me.m_strOldBedLabel = stVisitInfo.struINPVisitInfo.strBedLabel
                InfoControl.LockWindowUpdate(0)
            End If
        Else
            ' Vetoed: only the bed label is restored. The labels and the ward are already in their
            ' previous state.
            Me.txtInPBedLabel.Text = Me.m_strOldBedLabel
        End If

        ' The caret returns to the bed label with its text selected, so the next bed can be typed
        ' straight over it.
        Me.txtInPBedLabel.Focus()
        Me.txtInPBedLabel.SelectAll()
    End Sub

    ''' <summary>
    ''' 获取病房列表
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetWardList()
        ' Loads the clinic inpatient departments once for all instances.
        If clsListWardInfo Is Nothing Then
            Dim deptInfoQry As New IHDDeptInfoQry
            clsListWardInfo = New IHDDeptInfoList

            deptInfoQry.eDeptClinicAttr = IHDEnumDeptClinicAttr.Clinic
            deptInfoQry.eDeptOutpOrInp = IHDEnumDeptOutpOrInp.Inpatient
            Try
                GlobalType.IHDObject.clsDictAdmin.SearchDeptList(deptInfoQry, clsListWardInfo)
            Catch ex As CIHDWSException
                GlobalFunc.MeDNAMsgBox(Me.m_frmParent, "获取病房列表失败！", GlobalFunc.GetIHDWSExceptionString(ex), MessageBoxButtons.OK, MessageBoxIcon.Information, "集成医疗终端", MessageBoxDefaultButton.Button1)
                ' Returns before binding, so after a failed load the combo stays unbound in this
                ' call.
                Return
            End Try
        End If

        ' The members are set before DataSource, so SelectedValue yields strDeptCode.
        ' SetShowStyle, LoadPatientData and m_strWardCode all depend on that.
        cmbInPDept.DisplayMember = "strDeptName"
        cmbInPDept.ValueMember = "strDeptCode"
        cmbInPDept.DataSource = clsListWardInfo
    End Sub
#End Region

#Region "事件"
    ''' <summary>
    ''' 输入框按下回车键
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtInPBedLabel_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInPBedLabel.KeyPress
        ' Character 13 is Enter, which runs the same lookup as the query button.
        If Asc(e.KeyChar) = 13 Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.ChangeInPPatient()
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub btnQuery_Click(sender As Object, e As EventArgs) Handles btnQuery.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.ChangeInPPatient()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' With no patient shown, the new ward is adopted silently and the bed label cleared. Otherwise
    ''' handlers are asked first with an empty patient. The handler is detached during the event and
    ''' the revert so that resetting SelectedValue to the old ward does not re-enter this method. It
    ''' is reattached at the end.
    ''' </summary>
    Private Sub cmbInPDeptChanged(ByVal sender As Object, ByVal e As EventArgs)
        If String.IsNullOrEmpty(Me.lblInPPatID.Text) Then
            ' SelectedValue is Nothing when no item is selected, and then the ward code becomes
            ' Nothing.
            Me.m_strWardCode = Me.cmbInPDept.SelectedValue
            Me.m_strOldWardCode = Me.m_strWardCode
            Me.txtInPBedLabel.Text = String.Empty
            Exit Sub
        End If

        Dim stPatientInfo As GlobalType.Struct_PatientInfo = New GlobalType.Struct_PatientInfo
        Dim stVisitInfo As GlobalType.Struct_VisitInfo = New GlobalType.Struct_VisitInfo
        Dim bChanged As Boolean = True

        ' Nothing patient and visit IDs tell handlers that the display is about to be emptied.
        stPatientInfo.strPatientID = Nothing
        stVisitInfo.struINPVisitInfo.nVisitID = Nothing
        RemoveHandler cmbInPDept.SelectedIndexChanged, AddressOf cmbInPDeptChanged
        RaiseEvent CurPatChangingEvent(stPatientInfo, stVisitInfo, bChanged)
        If bChanged Then
            InfoControl.LockWindowUpdate(Me.Handle.ToInt32)
            m_strWardCode = Me.cmbInPDept.SelectedValue
            m_strOldWardCode = Me.m_strWardCode
            Me.txtInPBedLabel.Text = String.Empty
            Me.ClearInPInfo()
            InfoControl.LockWindowUpdate(0)
        Else
            Me.cmbInPDept.SelectedValue = Me.m_strOldWardCode
            If Me.txtInPBedLabel.Focused Then
                cmbInPDept.Focus()
            End If
        End If
        AddHandler cmbInPDept.SelectedIndexChanged, AddressOf cmbInPDeptChanged
    End Sub

    ''' <summary>
    ''' After a ward is picked from the list, the caret returns to the bed textbox for typing.
    ''' </summary>
    Private Sub cmbInPDept_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbInPDept.DropDownClosed
        Me.txtInPBedLabel.Focus()
    End Sub

#End Region

    ''' <summary>
    ''' Raised on every click of the pathway icon. bCPStatusButtonAllowClick changes only the
    ''' cursor, not whether the event fires.
    ''' </summary>
    Public Event CPStatusButtonClicked()
    Private _bCPEnable As Boolean = False
    Private _bCPStatusButtonAllowClick As Boolean = False

    ''' <summary>
    ''' Shows or hides the icon and gates getCPStatus. While False, no pathway query is made.
    ''' </summary>
    Public Property bCPEnable As Boolean
        Get
            Return _bCPEnable
        End Get
        Set(value As Boolean)
            _bCPEnable = value
            Me.pbCPStatus.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Untyped, so it is an Object property. A truthy value shows a hand cursor over the icon.
    ''' </summary>
    Public Property bCPStatusButtonAllowClick
        Get
            Return _bCPStatusButtonAllowClick
        End Get
        Set(value)
            _bCPStatusButtonAllowClick = value
            If value Then
                Me.pbCPStatus.Cursor = Cursors.Hand
            Else
                Me.pbCPStatus.Cursor = Cursors.Default
            End If
        End Set
    End Property

    Private Sub pbCPStatus_Click(sender As Object, e As EventArgs) Handles pbCPStatus.Click
        RaiseEvent CPStatusButtonClicked()
    End Sub

    ''' <summary>
    ''' Queries the pathway status and updates the icon and tooltip. The status starts as "4", which
    ''' means no icon with the "not introduced" tooltip, unless the query changes it. Any exception
    ''' sets "-1", which gives no icon and an empty tooltip.
    ''' </summary>
    Private Sub getCPStatus(strPatientID As String, nVisitID As Integer)
        If Not _bCPEnable Then Exit Sub

        Dim strStatus As String = "4"
        Try
            GlobalType.IHDObject.clsClinicalPathwayAdmin.QueryPatientPathwayStatus(strPatientID, nVisitID.ToString, strStatus)
        Catch ex As Exception
            strStatus = "-1"
        End Try
        pbCPStatus.BackgroundImage = getCPIndicatorIcon(strStatus)
        tlpInfo.SetToolTip(pbCPStatus, getCPIndicatorResult(strStatus))
    End Sub

    ''' <summary>
    ''' 外部给出状态
    ''' </summary>
    ''' <param name="strStatus">状态码</param>
    ''' <remarks></remarks>
    Public Sub setCPStatus(strStatus As String)
        ' Lets the host push a status without a query. The string is converted implicitly to
        ' Integer, so "5" shows the in-progress icon, and non-numeric text throws an
        ' InvalidCastException.
        pbCPStatus.BackgroundImage = getCPIndicatorIcon(strStatus)
        tlpInfo.SetToolTip(pbCPStatus, getCPIndicatorResult(strStatus))
    End Sub


    ''' <summary>
    ''' Codes 2, 3 and 5 map to resource images. Code 4 and all other codes give no image.
    ''' </summary>
    Private Function getCPIndicatorIcon(nStatus As Integer) As Image
        Dim bmp_CpStatus As Image
        Select Case nStatus
            Case 2
                bmp_CpStatus = My.Resources.pathFinished
            Case 3
                bmp_CpStatus = My.Resources.pathExit
            Case 4
                bmp_CpStatus = Nothing
            Case 5
                bmp_CpStatus = My.Resources.pathProgressing
            Case Else
                bmp_CpStatus = Nothing
        End Select
        Return bmp_CpStatus
    End Function

    ''' <summary>
    ''' Tooltip text for the same codes. Code 4 has text even though it has no icon, and unknown
    ''' codes give an empty tooltip.
    ''' </summary>
    Private Function getCPIndicatorResult(nStatus As Integer) As String
        Dim strTips As String
        Select Case nStatus
            Case 2
                strTips = "临床路径：已完成"
            Case 3
                strTips = "临床路径：已退出"
            Case 4
                strTips = "临床路径：未引入"
            Case 5
                strTips = "临床路径：进行中"
            Case Else
                strTips = String.Empty
        End Select
        Return strTips
    End Function

    Public Sub New()
        InitializeComponent()
        ' Double buffering reduces flicker while many labels are rewritten at once.
        Me.DoubleBuffered = True
    End Sub


End Class

End Namespace

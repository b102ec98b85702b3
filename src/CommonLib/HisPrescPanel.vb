' Shows a patient's earlier outpatient prescriptions in a grid and lets the user copy chosen rows
' into the current visit. The caller first supplies class aliases through SetPrescClass and sets
' m_strDispensary and m_bIsCDrug. UpdateHisOrders then lists the patient's visits, drops visits
' still being diagnosed, fetches their prescription lines and fills the grid. Rows of one
' prescription share a colour, and each row's Tag holds its IHDOutpPresc. Selecting a 成药 row pulls
' in the rest of its prescription while m_bSelectChangeActive is True. The Transcribe button or a
' double-click runs LoadHisPresc, which checks each selected row against the current drug
' catalogue and raises TranscribeHistoryOrders with the rows that pass.
Imports EMRS.DataModel
Imports IHDWSAccess

Namespace CommonLib
Public Class HisPrescPanel

    Public Enum HisOrdersDgViewColum
        OrderTime
        ItemClass
        DrugName
        DrugSpec
        FirmName
        Amount
        Units
        Repetition
        Dosage
        DosageUnits
        Administration
        Frequency
        Cost
        Dispensary
    End Enum

    ''' <summary>
    ''' TranscribeHistoryOrders is raised by LoadHisPresc with the rows that passed every check, and
    ''' HidePanel is raised by the Return button just before the panel hides itself.
    ''' </summary>
    Public Delegate Sub TranscribeHistoryOrdersEventHandler(ByVal listHisOrders As List(Of IHDOutpPresc))
    Public Event TranscribeHistoryOrders As TranscribeHistoryOrdersEventHandler
    Public Delegate Sub AddHisOrdersAsTemplateEventHandler()
    Public Event AddHisOrdersAsTemplate As AddHisOrdersAsTemplateEventHandler
    Public Delegate Sub HidePanelEventHandler()
    Public Event HidePanel As HidePanelEventHandler
    ''' <summary>
    ''' Maps a prescription class code to its class record, so the grid can show strPrescAlias
    ''' instead of the raw code, and is filled by SetPrescClass.
    ''' </summary>
    Private m_dictPrescClass As New Dictionary(Of String, IHDOutpPrescClass)

    ''' <summary>
    ''' Owner window for every message box, and is resolved in the Load handler to the outermost
    ''' parent form.
    ''' </summary>
    Private m_frmParent As Form

    ''' <summary>
    ''' A single style object shared by every shaded row, and the grouping code in UpdateHisOrders
    ''' compares against it by reference to alternate the shading per prescription.
    ''' </summary>
    Private m_dgrdvBlackCellStyle As New DataGridViewCellStyle

    ''' <summary>
    ''' Set by the caller before transcribing: LoadHisPresc queries stock in m_strDispensary and
    ''' accepts 成药 rows only when m_bIsCDrug is True, and 西药 rows only when it is False.
    ''' </summary>
    Public m_strDispensary As String
    Public m_bIsCDrug As Boolean

    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        m_dgrdvBlackCellStyle.BackColor = MEDNA_CONST_TEXT_CLINICORDER_DATAGRIDVIEW_PRESC_BACKCOLOR
        Me.DoubleBuffered = True
    End Sub

    ''' <summary>
    ''' The same Enabled flag also gates double-click transcription in
    ''' m_dgViewHisOrders_CellDoubleClick, so a False here blocks both routes.
    ''' </summary>
    Public Sub SetEditable(ByVal bEditable As Boolean)
        m_sbtnTranscribe.Enabled = bEditable
    End Sub

    ''' <summary>
    ''' Rebuilds the code-to-class map from scratch, and when a code appears twice the first entry
    ''' wins. Call it before UpdateHisOrders, or every class cell stays empty.
    ''' </summary>
    Public Sub SetPrescClass(ByVal lstPrescClass As IHDOutpPrescClassList)
        m_dictPrescClass.Clear()
        For i As Integer = 0 To lstPrescClass.Count - 1
            If String.IsNullOrEmpty(lstPrescClass.Item(i).strPrescClass) OrElse m_dictPrescClass.ContainsKey(lstPrescClass.Item(i).strPrescClass) Then
                Continue For
            End If
            m_dictPrescClass.Add(lstPrescClass.Item(i).strPrescClass, lstPrescClass.Item(i))
        Next

    End Sub

    ''' <summary>
    ''' Clears the selection row by row before raising HidePanel and hiding, so the panel reopens
    ''' with nothing selected.
    ''' </summary>
    Private Sub m_sbtnReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_sbtnReturn.Click
        For i As Integer = 0 To m_dgViewHisOrders.RowCount - 1
            If m_dgViewHisOrders.Rows(i).Selected Then
                m_dgViewHisOrders.Rows(i).Selected = False
            End If
        Next
        RaiseEvent HidePanel()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Both guards stop early with an information box, so LoadHisPresc only runs when at least one
    ''' row is selected.
    ''' </summary>
    Private Sub m_sbtnTranscribe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_sbtnTranscribe.Click


        If m_dgViewHisOrders.Rows.Count = 0 Then
            GlobalFunc.MeDNAMsgBox(m_frmParent, _
                                    "没有任何可选择的历史处方！", Nothing, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information, _
                                    "集成医疗终端", _
                                    MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        If m_dgViewHisOrders.SelectedRows.Count <= 0 Then
            GlobalFunc.MeDNAMsgBox(m_frmParent, _
                                    "请先选择要转录的历史处方再执行转录操作！", Nothing, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information, _
                                    "集成医疗终端", _
                                    MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        LoadHisPresc()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Refills the grid for the given visit and leaves it empty when nothing qualifies. It first
    ''' lists all clinic records for the patient's ID and name, then keeps visits that are not in
    ''' diagnosis, then queries all their prescription lines in one call.
    ''' </summary>
    Public Sub UpdateHisOrders(ByVal stVisitInfo As Struct_OUTPVisitInfo)
        Dim ndtServer As DateTime

        ' Mono raises SelectionChanged while Rows.Clear removes the rows, so grouping is off meanwhile
        ' (as in VisibleChanged) and back as it was afterwards.
        Dim bSelectChangeActive As Boolean = m_bSelectChangeActive
        m_bSelectChangeActive = False
        Me.m_dgViewHisOrders.Rows.Clear()
        m_bSelectChangeActive = bSelectChangeActive

        Dim nGetRecresult As Integer = -1
        Dim lstOutpFees As IHDOutpPrescList

        lstOutpFees = New IHDOutpPrescList()
        Dim qryRec As New IHDClinicRecQry
        qryRec.strPatientID = stVisitInfo.strPatientID
        qryRec.strName = stVisitInfo.strName
        Dim lstClinicRec As New IHDClinicRecList
        Try
            ' Any CIHDWSException here aborts the refresh after the grid has already been cleared,
            ' so a failure leaves the panel empty.
            nGetRecresult = IHDObject.clsDiagTreatAdmin.GetClinicRecords(String.Empty, qryRec, lstClinicRec)
        Catch ex As CIHDWSException
            GlobalFunc.MeDNAMsgBox(m_frmParent, _
                                    "获取历次就诊信息失败！", Nothing, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information, _
                                    "集成医疗终端", _
                                    MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try
        Dim lPreOrdPrescQryList As New IHDPrescsQryList

        For i As Integer = 0 To lstClinicRec.Count - 1
            ' Skips the visit passed in unless its own status is inDiagnose.
            If lstClinicRec.Item(i).dtVisitDate = stVisitInfo.dtVisitDate And lstClinicRec.Item(i).nVisitNO = stVisitInfo.nVisitNO And stVisitInfo.eStatus <> IHDEnumWaitQueueState.inDiagnose Then
                Continue For
            End If

            ' Server time is fetched once per remaining record, and a single failure ends the
            ' whole refresh with no rows added.
            If GlobalFunc.GetSystemDateTime(ndtServer) = False Then
                MeDNAMsgBox(m_frmParent, "获取服务器时间失败！", Nothing, MessageBoxButtons.OK, MessageBoxIcon.Information, "集成医疗终端", MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' A visit from today may still be open at another desk, so its live status is read
            ' again. For example, a record dated today whose fresh status is inDiagnose is
            ' skipped, while the same record from yesterday is queried without this check.
            If lstClinicRec.Item(i).dtVisitDate.GetValueOrDefault.Date = ndtServer.Date Then
                Dim strtempVisitinfo As New Struct_VisitInfo
                GetOutPVisitInfo(String.Empty, lstClinicRec.Item(i).dtVisitDate.GetValueOrDefault, lstClinicRec.Item(i).nVisitNO.GetValueOrDefault, strtempVisitinfo)
                If strtempVisitinfo.struOUTPVisitInfo.eStatus = IHDEnumWaitQueueState.inDiagnose Then
                    Continue For
                End If
            End If


            Dim lTmpPreOrdQry As New IHDPrescsQry

            lTmpPreOrdQry.dtVisitDate = CDate(lstClinicRec.Item(i).dtVisitDate)
            lTmpPreOrdQry.nVisitNO = CInt(lstClinicRec.Item(i).nVisitNO)

            lPreOrdPrescQryList.Add(lTmpPreOrdQry)
        Next

        ' No qualifying visits means no service call, and the grid stays empty.
        If lPreOrdPrescQryList.Count <= 0 Then Exit Sub

        Try
            ' BeginBusiness is paired with EndBusiness(True) on success, or EndBusiness(False) in
            ' the handler below.
            GlobalType.TraceRecordClass.BeginBusiness(GlobalType.IHDEnumBusinessTypes.历史处方查询_2, stVisitInfo.strPatientID)
            IHDObject.clsDiagTreatAdmin.SearchOutpPrescs(lPreOrdPrescQryList, lstOutpFees)
            GlobalType.TraceRecordClass.EndBusiness(True)
        Catch ex As CIHDWSException
            GlobalFunc.MeDNAMsgBox(m_frmParent, _
                                    "查询历史处方失败！", GlobalFunc.GetIHDWSExceptionString(ex), _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Information, _
                                    "集成医疗终端", _
                                    MessageBoxDefaultButton.Button1)
            GlobalType.TraceRecordClass.EndBusiness(False)
            Exit Sub
        End Try

        ' The grid was cleared at the top, so row i is the row just added for lstOutpFees(i), and
        ' the index-based cell writes rely on that.
        For i As Integer = 0 To lstOutpFees.Count - 1
            m_dgViewHisOrders.Rows.Add()
            m_dgViewHisOrders.Rows(i).Cells(0).Value = CStr(lstOutpFees(i).dtVisitDate.GetValueOrDefault)
            Dim strItemClass As String = String.Empty
            ' The class cell is written only for a non-empty code, and a code missing from
            ' m_dictPrescClass shows as an empty string.
            If Not String.IsNullOrEmpty(lstOutpFees(i).strPrescClass) Then
                If m_dictPrescClass.ContainsKey(lstOutpFees(i).strPrescClass) Then
                    strItemClass = m_dictPrescClass.Item(lstOutpFees(i).strPrescClass).strPrescAlias
                End If
                m_dgViewHisOrders.Rows(i).Cells(ItemClass.Index).Value = strItemClass
            End If
            m_dgViewHisOrders.Rows(i).Cells(DrugName.Index).Value = lstOutpFees(i).strDrugName
            m_dgViewHisOrders.Rows(i).Cells(DrugSpec.Index).Value = lstOutpFees(i).strDrugSpec
            m_dgViewHisOrders.Rows(i).Cells(FrimName.Index).Value = lstOutpFees(i).strFirmID
            m_dgViewHisOrders.Rows(i).Cells(Amount.Index).Value = CStr(lstOutpFees(i).dAmount.GetValueOrDefault)
            m_dgViewHisOrders.Rows(i).Cells(Units.Index).Value = lstOutpFees(i).strUnits
            m_dgViewHisOrders.Rows(i).Cells(Repetition.Index).Value = CStr(lstOutpFees(i).nRepetition.GetValueOrDefault)
            m_dgViewHisOrders.Rows(i).Cells(Dosage.Index).Value = CStr(lstOutpFees(i).dDosage.GetValueOrDefault)
            m_dgViewHisOrders.Rows(i).Cells(DosageUnits.Index).Value = lstOutpFees(i).strDosageUnits

            m_dgViewHisOrders.Rows(i).Cells(Administration.Index).Value = lstOutpFees(i).strAdministration
            m_dgViewHisOrders.Rows(i).Cells(Frequency.Index).Value = lstOutpFees(i).strFrequency
            ' Cost is shown with two decimals, so 3.5 becomes "3.50" and a missing cost becomes
            ' "0.00".
            m_dgViewHisOrders.Rows(i).Cells(Cost.Index).Value = lstOutpFees(i).dCost.GetValueOrDefault.ToString("0.00")
            ' A 西药 line dispensed from a pharmacy whose name contains "中药房" gets "(成药)" appended.
            ' For example, "中药房" is shown as "中药房(成药)".
            If lstOutpFees(i).eChargeItemClass.GetValueOrDefault = IHDEnumChargeItemClass.西药 AndAlso Not String.IsNullOrEmpty(lstOutpFees(i).strDispensaryName) AndAlso lstOutpFees(i).strDispensaryName.Contains("中药房") Then
                m_dgViewHisOrders.Rows(i).Cells(Dispensary.Index).Value = lstOutpFees(i).strDispensaryName & "(成药)"
            Else
                m_dgViewHisOrders.Rows(i).Cells(Dispensary.Index).Value = lstOutpFees(i).strDispensaryName
            End If

            ' The Tag is the only link from a row back to its record, and both SelectionChanged
            ' and LoadHisPresc read it.
            m_dgViewHisOrders.Rows(i).Tag = lstOutpFees(i)

            ' Colours the rows by prescription. A row with the same prescription number, visit
            ' number and visit date as the previous row copies that row's style. Otherwise it
            ' becomes shaded unless the previous row was shaded. For prescriptions A, A, B, C, row
            ' 1 copies row 0 (plain), row 2 is shaded, and row 3 stays plain because row 2 is
            ' shaded.
            If i > 0 Then
                If lstOutpFees(i).nPrescNO.HasValue AndAlso lstOutpFees(i - 1).nPrescNO.HasValue Then
                    If lstOutpFees(i).nPrescNO.Value = lstOutpFees(i - 1).nPrescNO.Value AndAlso _
                        lstOutpFees(i).nVisitNO.GetValueOrDefault = lstOutpFees(i - 1).nVisitNO.GetValueOrDefault AndAlso _
                        lstOutpFees(i).dtVisitDate.GetValueOrDefault = lstOutpFees(i - 1).dtVisitDate.GetValueOrDefault Then

                        m_dgViewHisOrders.Rows(i).DefaultCellStyle = m_dgViewHisOrders.Rows(i - 1).DefaultCellStyle
                        Continue For
                    End If

                End If
                If m_dgViewHisOrders.Rows(i - 1).DefaultCellStyle IsNot m_dgrdvBlackCellStyle Then
                    m_dgViewHisOrders.Rows(i).DefaultCellStyle = m_dgrdvBlackCellStyle
                End If
            End If

        Next

    End Sub

   
    ''' <summary>
    ''' Walks up the ParentForm chain so message boxes are owned by the top-level form rather than
    ''' an inner child form.
    ''' </summary>
    Private Sub HisPrescPanel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_dgViewHisOrders.ClearSelection()
        If m_frmParent Is Nothing Then
            m_frmParent = Me.FindForm
            While m_frmParent.ParentForm IsNot Nothing
                m_frmParent = m_frmParent.ParentForm
            End While
        End If
    End Sub

    ''' <summary>
    ''' Clearing the selection on show would otherwise pass through the grouping handler, so the
    ''' flag is dropped around it. Turning it on here is also what first enables grouping, since the
    ''' field starts False.
    ''' </summary>
    Private Sub HisPrescPanel_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then
            m_bSelectChangeActive = False
            m_dgViewHisOrders.ClearSelection()
            m_bSelectChangeActive = True
        End If
    End Sub

    ''' <summary>
    ''' Gates m_dgViewHisOrders_SelectionChanged. It stays False until the panel is first shown and
    ''' is switched off briefly around programmatic selection changes.
    ''' </summary>
    Dim m_bSelectChangeActive As Boolean
    ''' <summary>
    ''' For each selected 成药 row, walks up and then down from that row, selecting neighbours until
    ''' the prescription number, visit date or visit number differs. This works because
    ''' UpdateHisOrders places the lines of one prescription next to each other. For example,
    ''' clicking the middle line of a three-line 成药 prescription selects all three lines.
    ''' </summary>
    Private Sub m_dgViewHisOrders_SelectionChanged(sender As Object, e As EventArgs) Handles m_dgViewHisOrders.SelectionChanged
        If m_bSelectChangeActive = False Then Exit Sub
        If m_dgViewHisOrders.SelectedRows.Count = 0 Then Exit Sub
        For i As Integer = 0 To m_dgViewHisOrders.SelectedRows.Count - 1
            Dim itemOrder As IHDOutpPresc = CType(m_dgViewHisOrders.SelectedRows(i).Tag, IHDOutpPresc)
            If itemOrder Is Nothing Then Continue For
            If itemOrder.eChargeItemClass.GetValueOrDefault = IHDEnumChargeItemClass.成药 Then

                Dim j As Integer
                For j = m_dgViewHisOrders.SelectedRows(i).Index - 1 To 0 Step -1
                    Dim itmTmp As IHDOutpPresc = CType(m_dgViewHisOrders.Rows(j).Tag, IHDOutpPresc)

                    If itemOrder.nPrescNO.GetValueOrDefault <> itmTmp.nPrescNO.GetValueOrDefault Then Exit For
                    If itemOrder.dtVisitDate.GetValueOrDefault <> itmTmp.dtVisitDate.GetValueOrDefault Then Exit For
                    If itemOrder.nVisitNO.GetValueOrDefault <> itmTmp.nVisitNO.GetValueOrDefault Then Exit For
                    m_dgViewHisOrders.Rows(j).Selected = True
                Next

                For j = m_dgViewHisOrders.SelectedRows(i).Index + 1 To m_dgViewHisOrders.Rows.Count - 1
                    Dim itmTmp As IHDOutpPresc = CType(m_dgViewHisOrders.Rows(j).Tag, IHDOutpPresc)
                    If itemOrder.nPrescNO.GetValueOrDefault <> itmTmp.nPrescNO.GetValueOrDefault Then Exit For
                    If itemOrder.dtVisitDate.GetValueOrDefault <> itmTmp.dtVisitDate.GetValueOrDefault Then Exit For
                    If itemOrder.nVisitNO.GetValueOrDefault <> itmTmp.nVisitNO.GetValueOrDefault Then Exit For
                    m_dgViewHisOrders.Rows(j).Selected = True

                Next

            End If
        Next
    End Sub

    ''' <summary>
    ''' A double-click on the header row (index -1) is ignored. Otherwise it transcribes the whole
    ''' current selection, not only the clicked row.
    ''' </summary>
    Private Sub m_dgViewHisOrders_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles m_dgViewHisOrders.CellDoubleClick
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        If m_sbtnTranscribe.Enabled = False Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        LoadHisPresc()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Checks every selected, tagged row in grid order. A row is rejected with a message if its
    ''' class does not match m_bIsCDrug, the drug query fails, the drug is reported unavailable, or
    ''' no catalogue entry in m_strDispensary matches its firm, spec and unit. The event is raised
    ''' even when every row was rejected, so the handler can receive an empty list.
    ''' </summary>
    Private Sub LoadHisPresc()
        Dim lstHisOrder As New IHDOutpPrescList
        For i As Integer = 0 To m_dgViewHisOrders.Rows.Count - 1
            If m_dgViewHisOrders.Rows(i).Tag IsNot Nothing Then
                If m_dgViewHisOrders.Rows(i).Selected Then
                    Dim lstDrugInfoMixed As New IHDDrugMixedInfoList
                    Dim ntemp As Integer = -1
                    Dim mQry As New IHDDrugInfoQry
                    mQry.strDrugCode = CType(m_dgViewHisOrders.Rows(i).Tag, IHDOutpPresc).strDrugCode

                    ' Classes other than 成药 and 西药 pass this check whatever m_bIsCDrug holds.
                    If CType(m_dgViewHisOrders.Rows(i).Tag, IHDOutpPresc).eChargeItemClass.GetValueOrDefault = IHDEnumChargeItemClass.成药 AndAlso Not m_bIsCDrug Then
                        GlobalFunc.MeDNAMsgBox(m_frmParent, _
                                               "药品" & CType(m_dgViewHisOrders.Rows(i).Tag, IHDOutpPresc).strDrugName & _
                                               "所在处方与当前选中药房类别不一致，不能转录！", Nothing, _
                                               MessageBoxButtons.OK, _
                                               MessageBoxIcon.Information, _
                                               "集成医疗终端", _
                                               MessageBoxDefaultButton.Button1)
                        Continue For
                    ElseIf CType(m_dgViewHisOrders.Rows(i).Tag, IHDOutpPresc).eChargeItemClass.GetValueOrDefault = IHDEnumChargeItemClass.西药 AndAlso m_bIsCDrug Then
                        GlobalFunc.MeDNAMsgBox(m_frmParent, _
                                               "药品" & CType(m_dgViewHisOrders.Rows(i).Tag, IHDOutpPresc).strDrugName & _
                                               "所在处方与当前选中药房类别不一致，不能转录！", Nothing, _
                                               MessageBoxButtons.OK, _
                                               MessageBoxIcon.Information, _
                                               "集成医疗终端", _
                                               MessageBoxDefaultButton.Button1)
                        Continue For
                    End If
                    mQry.strStorage = m_strDispensary
                    Try
                        ntemp = IHDObject.clsDrugAdmin.GetDrugMixedInfo(mQry, lstDrugInfoMixed)

                    Catch ex As CIHDWSException
                        GlobalFunc.MeDNAMsgBox(m_frmParent, _
                                                  "获取药品信息失败！", GlobalFunc.GetIHDWSExceptionString(ex), _
                                                  MessageBoxButtons.OK, _
                                                  MessageBoxIcon.Information, _
                                                  "集成医疗终端", _
                                                  MessageBoxDefaultButton.Button1)
                        Continue For
                    End Try
                    Dim itemOrder As New IHDOutpPresc
                    itemOrder = CType(m_dgViewHisOrders.Rows(i).Tag, IHDOutpPresc)

                    ' A return value of 1 from GetDrugMixedInfo is treated as "not available", and
                    ' the row is skipped.
                    If ntemp = 1 Then
                        GlobalFunc.MeDNAMsgBox(m_frmParent, _
                                                   "药品" & CType(m_dgViewHisOrders.Rows(i).Tag, IHDOutpPresc).strDrugName & _
                                                   "不可供！", Nothing, _
                                                   MessageBoxButtons.OK, _
                                                   MessageBoxIcon.Information, _
                                                   "集成医疗终端", _
                                                   MessageBoxDefaultButton.Button1)
                        Continue For
                    End If

                    ' Stays True until a catalogue entry matches firm, spec and unit exactly, and
                    ' a True value rejects the row.
                    Dim bStartDrug As Boolean = True
                    ' For 成药 the catalogue unit first goes through FormatUnit, so a catalogue unit
                    ' "12粒" becomes "粒" and matches a stored unit "粒". Other classes compare the
                    ' units as they are.
                    If itemOrder.eChargeItemClass.GetValueOrDefault = IHDEnumChargeItemClass.成药 Then
                        For j As Integer = 0 To lstDrugInfoMixed.Count - 1
                            If lstDrugInfoMixed(j).strFirmID = itemOrder.strFirmID AndAlso _
                               lstDrugInfoMixed(j).strPriceDrugSpec = itemOrder.strDrugSpec AndAlso _
                               FormatUnit(lstDrugInfoMixed(j).strUnits) = itemOrder.strUnits Then
                                bStartDrug = False
                                Exit For
                            End If
                        Next
                    Else
                        For j As Integer = 0 To lstDrugInfoMixed.Count - 1
                            If lstDrugInfoMixed(j).strFirmID = itemOrder.strFirmID AndAlso _
                              lstDrugInfoMixed(j).strPriceDrugSpec = itemOrder.strDrugSpec AndAlso _
                              lstDrugInfoMixed(j).strUnits = itemOrder.strUnits Then
                                bStartDrug = False
                                Exit For
                            End If
                        Next
                    End If

                    If bStartDrug Then
                        GlobalFunc.MeDNAMsgBox(m_frmParent, _
                                               "药品" & CType(m_dgViewHisOrders.Rows(i).Tag, IHDOutpPresc).strDrugName & _
                                               "的规格、厂家、或单位信息已经改变，不能转录！", Nothing, _
                                               MessageBoxButtons.OK, _
                                               MessageBoxIcon.Information, _
                                               "集成医疗终端", _
                                               MessageBoxDefaultButton.Button1)

                    Else
                        lstHisOrder.Add(CType(m_dgViewHisOrders.Rows(i).Tag, IHDOutpPresc))
                    End If
                End If
            End If
        Next
        RaiseEvent TranscribeHistoryOrders(lstHisOrder)
    End Sub

    ''' <summary>
    ''' Strips leading digits one character at a time, but always keeps the last character, so "10片"
    ''' becomes "片" and "12" becomes "2". It stops at the first character Convert.ToInt16 cannot
    ''' parse. A Nothing unit is returned as it is.
    ''' </summary>
    Private Function FormatUnit(ByVal strUnit As String) As String

        ' The loop needs more than one character left, so the last character is never stripped,
        ' and Convert.ToInt16 throwing on a non-digit is what ends the stripping.
        While strUnit IsNot Nothing AndAlso strUnit.Length > 1
            Try
                Convert.ToInt16(strUnit.Substring(0, 1))
                strUnit = strUnit.Substring(1)
            Catch ex As Exception
                Return strUnit
            End Try
        End While
        Return strUnit
    End Function
End Class
End Namespace

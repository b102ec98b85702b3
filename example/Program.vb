' The library's one short example: it does the host application's part (the server stand-in's
' sample data in IHDStore.xml beside the program, a logged-in user) and opens one form that hosts
' CommonLib's own classes. --once closes the form as soon as it is shown; --print prints the meal
' list first.
Imports EMRS.DataModel

''' <summary>
''' Main and MainForm exist only to drive this example, so they are built in code with no designer
''' file.
''' </summary>
Module Program
    <STAThread>
    Sub Main(args As String())
        Application.EnableVisualStyles()
        ' strWardCode picks the ward whose beds fill the meal list, and strUserName goes into the
        ' form's title.
        Dim user As New GlobalType.Struct_UserInfo With {.strUserID = "1001", .strDBUser = "doctor1", .strUserName = "赵医生",
            .strDeptCode = "0101", .strDeptName = "内科", .strWardCode = "W01", .strWardName = "内科一病区"}
        Dim form As New MainForm(user)
        GlobalFunc.SetMSLoginInfo(form, user)
        ' Shown handlers run in the order they are added, so with --print the printing finishes
        ' before the close below is queued.
        If args.Contains("--print") Then AddHandler form.Shown, Sub() form.PrintMeals()
        ' --print implies --once. BeginInvoke posts Close to the message queue, so the form closes
        ' only after every Shown handler has returned.
        If args.Contains("--once") OrElse args.Contains("--print") Then AddHandler form.Shown, Sub() form.BeginInvoke(New Action(AddressOf form.Close))
        Application.Run(form)
    End Sub
End Module

Public Class MainForm
    Inherits Form

    Private ReadOnly m_info As New InfoControl With {.Dock = DockStyle.Top, .Height = 70, .bCPEnable = True}
    Private ReadOnly m_diet As New ComboDictionary With {.DictionaryType = IHDEnumOuterCodingIndex.膳食, .Location = New Point(90, 8), .Width = 160}
    Private ReadOnly m_grid As New VicoDataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
    Private ReadOnly m_tree As New TreeBar With {.Dock = DockStyle.Left, .Width = 200}
    Private ReadOnly m_chart As New TemperatureChart With {.Dock = DockStyle.Bottom, .Height = 190}
    Private ReadOnly m_print As New PrintButton With {.Location = New Point(270, 8), .ShowText = "打印(&P)"}

    Public Sub New(user As GlobalType.Struct_UserInfo)
        Text = "CommonLib 示例 - " & user.strUserName
        Size = New Size(1100, 720)
        Dim bar As New Panel With {.Dock = DockStyle.Top, .Height = 40}
        bar.Controls.AddRange({New Label With {.Text = "膳食：", .Location = New Point(40, 12), .AutoSize = True}, m_diet, m_print})
        ' WinForms docks the last-added control first, so m_info takes the very top, bar sits
        ' under it, then the chart takes the bottom and the tree the left. m_grid must stay first
        ' in this list so that Fill gets only the space left over.
        Controls.AddRange({m_grid, m_tree, m_chart, bar, m_info})

        ' The patient in the ward's first bed is shown as the current patient.
        m_info.SetShowStyle(GlobalEnum.Enum_CurVisitType.In_Patient, user.strWardCode)
        Dim stPatient As GlobalType.Struct_PatientInfo = Nothing
        Dim stVisit As GlobalType.Struct_VisitInfo = Nothing
        ' Both lookups must succeed. Otherwise the info bar and the tree header stay empty, but
        ' the rest of the form still loads.
        If GlobalFunc.GetPatientInfo("P0001", stPatient) AndAlso GlobalFunc.GetInPVisitInfo("", "P0001", 1, stVisit) Then
            m_info.LoadPatientData(stPatient, stVisit)
            m_tree.VisitView = "住院 " & stVisit.struINPVisitInfo.strINP_NO
            m_tree.Diagnose = stVisit.struINPVisitInfo.strDiagnosis
        End If
        ' ShowAll comes after AddItemList, once the items are in place.
        m_tree.AddItemList(New List(Of Control) From {New LabelControl With {.Text = "入院记录", .Height = 24}, New LabelControl With {.Text = "首次病程", .Height = 24}})
        m_tree.ShowAll()

        ' The meal list: one row per patient of the ward, in each of the library's column types.
        m_grid.Columns.Add(New DataGridViewExtendedTextBoxColumn With {.HeaderText = "床号", .Editable = False})
        m_grid.Columns.Add(New DataGridViewDynamicComboBoxColumn With {.HeaderText = "姓名", .Editable = True})
        m_grid.Columns.Add(New DataGridViewShortCutColumn With {.HeaderText = "膳食", .DictionaryType = IHDEnumOuterCodingIndex.膳食, .Editable = True, .Width = 160})
        m_grid.Columns.Add(New DataGridViewContinueInputColumn With {.HeaderText = "治疗", .DictionaryType = IHDEnumOuterCodingIndex.治疗, .Editable = True, .Width = 160})
        m_grid.Columns.Add(New DataGridViewCalendarColumn With {.HeaderText = "日期", .DateFormat = DataGridViewCalendarColumn.FormatOption.DateOnly})
        ' The result of GetInPatBasicInfo is not checked. A bed whose patient GetPatientInfo
        ' cannot find simply adds no row.
        For Each bed In {"1", "2"}
            Dim inPat As New IHDInPatBasicInfo
            GlobalType.IHDObject.clsPatientInfoAdmin.GetInPatBasicInfo("", New IHDInPatQry With {.strWardCode = user.strWardCode, .nBedNo = CInt(bed)}, inPat)
            Dim stPat As GlobalType.Struct_PatientInfo = Nothing
            ' Values go in column order: bed, name, meal, an empty treatment, and today's date as
            ' yyyy-MM-dd text.
            If GlobalFunc.GetPatientInfo(inPat.strPatientID, stPat) Then m_grid.Rows.Add(bed, stPat.strName, "普食", "", Date.Today.ToString("yyyy-MM-dd"))
        Next

        ' Sample vital signs for the chart.
        Dim pulse As New GlobalType.TrendChartItem With {.ItemType = "脉搏", .UpLimit = 140, .LowLimit = 40, .Color = Color.Red}
        Dim temp As New GlobalType.TrendChartItem With {.ItemType = "体温", .UpLimit = 42, .LowLimit = 35, .Color = Color.Blue}
        For i = 0 To 5
            ' For i = 0..5, pulse runs 76, 79, …, 91 and temperature runs 36.5, 36.7, …, 37.5. The
            ' second argument is 2, 8, 14, 20, 26, 32 for both.
            pulse.TrendChartElementList.Add(New GlobalType.TrendChartElement(76 + i * 3, i * 6 + 2, Nothing) With {.PointColor = Color.Red, .LineColor = Color.Red})
            temp.TrendChartElementList.Add(New GlobalType.TrendChartElement(36.5 + i * 0.2, i * 6 + 2, 0) With {.PointColor = Color.Blue, .LineColor = Color.Blue})
        Next
        ' The list order, temperature before pulse, is the order passed on to SetTopChartItem.
        m_chart.ItemList = New GlobalType.TrendChartItemList From {temp, pulse}
        m_chart.SetTopChartItem(m_chart.ItemList)

        AddHandler m_print.Print, Sub(s, kind)
                                      ' Only PrintOnly goes through PrintMeals and its error
                                      ' message box. Every other kind previews a new document with
                                      ' no ExceptionEvent handler attached.
                                      If kind = GlobalEnum.Enum_PrintType.PrintOnly Then PrintMeals() Else MealPrint().PrintPreview(Me)
                                  End Sub
    End Sub

    ''' <summary>The meal list as a PrintPatMeal document with the style template beside the program.</summary>
    Private Function MealPrint() As PrintPatMeal
        ' A new document is built on each call, and its ward name is this fixed text whatever the
        ' user's ward is.
        Return New PrintPatMeal With {.dgvPatMeal = m_grid, .strWardName = "内科一病区",
            .strXMLPath = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PatMealStyle.xml")}
    End Function

    Public Sub PrintMeals()
        Dim doc As PrintPatMeal = MealPrint()
        ' Errors raised by the document are shown in a message box owned by this form rather than
        ' thrown.
        AddHandler doc.ExceptionEvent, Sub(ex) GlobalFunc.MeDNAMsgBox(Me, ex.Message)
        doc.Print()
    End Sub
End Class

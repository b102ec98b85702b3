' The start-up splash, message boxes, the order display, the charts,
' the navigation bar and the small controls, driven as a caller would under Xvfb.
Public Class ControlTests
    ''' <summary>
    ''' Tests the splash screen in three parts: its status label for a status with a file name and
    ''' for one without, how its progress bar catches up between targets, and whether
    ''' PauseStartUpForm is set only while a message box is open.
    ''' </summary>
    <Fact>
    Public Sub StartUpFormAdvancesWithStatusUpdatesAndAMessageBoxPausesIt()
        FreshStore()
        Using frm As New StartUpForm
            frm.Show()
            Pump()
            Assert.True(StartUpForm.Instanced)
            ' With FileName set, the label names the file being loaded. The next status has no
            ' FileName, and its label falls back to the general initialising text asserted below.
            frm.StatusInfo = New GlobalType.Structure_StartUpStatusInfo With {.FileName = "Dict.xml", .CurMaxPercent = 30}
            Assert.Equal("正在加载Dict.xml文件，请稍候...", CType(Field(frm, "lbl_StartUpInfo"), Label).Text)
            ' A new status first moves the bar to the previous target, so it never goes backwards.
            frm.StatusInfo = New GlobalType.Structure_StartUpStatusInfo With {.CurMaxPercent = 60}
            ' Right after the second status, the bar stands at 30, the first status's target. It
            ' is neither 0 nor the new target of 60.
            Dim bar As VicoLib.VicoProgressBar = Field(frm, "psb_StartUpInfo")
            Assert.Equal(30, bar.Value)
            Assert.Equal("正在进行初始化，请稍候...", CType(Field(frm, "lbl_StartUpInfo"), Label).Text)
            ' The timer then creeps one percent per 200 ms towards the target, on the form's thread.
            For i = 1 To 7
                Pump()
            Next
            ' Seven pumps are not relied on to reach 60 exactly. Only the range 31 to 60 is
            ' checked, which shows that at least one step was taken and the target was not passed.
            Assert.InRange(bar.Value, 31, 60)
            Dim bPausedDuringBox As Boolean
            ' bShowMessageBox is shared and outlives each test, and another test switches it off.
            ' It is switched on here so that a real box opens.
            VicoLib.VicoMessageBox.bShowMessageBox = True
            ' The callback runs while the box is open, so it reads PauseStartUpForm at that moment
            ' and not before or after the box.
            AnswerDialogs(Sub() GlobalFunc.MeDNAMsgBox("提示"), Function(f)
                                                                   bPausedDuringBox = StartUpForm.PauseStartUpForm
                                                                   Return False
                                                               End Function)
            Assert.True(bPausedDuringBox)
            Assert.False(StartUpForm.PauseStartUpForm, "released after the box")
        End Using
    End Sub

    ''' <summary>
    ''' Tests MeDNAMsgBox in two modes. When shown, it returns the result the dialog was given and
    ''' carries its own caption. When switched off, it answers by itself. MsgBoxNoLengthLim must
    ''' show very long details without cutting them.
    ''' </summary>
    <Fact>
    Public Sub MessageBoxesAnswerForTheButtonsShownOrSuppressed()
        VicoLib.VicoMessageBox.bShowMessageBox = True
        Dim dr As DialogResult
        ' The only title caught is 集成医疗终端, a text that is not among the arguments, so the box
        ' supplies that caption itself. Setting f.DialogResult in the callback is what closes the
        ' box with Yes.
        Dim titles = AnswerDialogs(Sub() dr = GlobalFunc.MeDNAMsgBox(Nothing, "保存吗？", "细节", MessageBoxButtons.YesNo), Function(f)
                                                                                                               f.DialogResult = DialogResult.Yes
                                                                                                               Return True
                                                                                                           End Function)
        Assert.Equal(DialogResult.Yes, dr)
        Assert.Equal({"集成医疗终端"}, titles.ToArray())
        ' Switched off, the boxes answer for themselves: Cancel for OK/Cancel, No for Yes/No.
        VicoLib.VicoMessageBox.bShowMessageBox = False
        Assert.Equal(DialogResult.Cancel, GlobalFunc.MeDNAMsgBox("x", Nothing, MessageBoxButtons.OKCancel))
        ' YesNoCancel answers No, not Cancel, so with three buttons the suppressed answer is still
        ' the negative one.
        Assert.Equal(DialogResult.No, GlobalFunc.MeDNAMsgBox("x", Nothing, MessageBoxButtons.YesNoCancel))
        ' A 2000-character prompt is used, and the check is that the rich text box holds all 2000.
        ' Clicking btnOK from the callback closes the modal dialog so that ShowDialog returns.
        Using box As New MsgBoxNoLengthLim(New String("长"c, 2000))
            Dim strShown As String = Nothing
            AnswerDialogs(Sub() box.ShowDialog(), Function(f)
                                                      strShown = CType(Field(f, "RiTxtBx_Details"), RichTextBox).Text
                                                      CType(Field(f, "btnOK"), Button).PerformClick()
                                                      Return True
                                                  End Function)
            Assert.Equal(2000, strShown.Length)
        End Using
    End Sub

    ''' <summary>
    ''' Tests ComboBoxEx focus colours. It takes FocusBackColor while focused, returns to its
    ''' earlier colour when Enter moves focus on, and shows the system Control colour once disabled.
    ''' </summary>
    <Fact>
    Public Sub ComboBoxExShowsItsFocusColourAndEnterMovesOn()
        Dim combo As New ComboBoxEx With {.FocusBackColor = Color.Yellow, .Location = New Point(0, 0)}
        Dim other As New TextBox With {.Location = New Point(0, 40)}
        Using f = Host(combo, New Size(200, 100))
            f.Controls.Add(other)
            f.ActiveControl = other
            Pump()
            ' The colour is read while the text box holds focus, as the baseline that leaving the
            ' combo box must restore.
            Dim clrBefore As Color = combo.BackColor
            f.ActiveControl = combo
            Pump()
            Assert.Equal(Color.Yellow, combo.BackColor)
            ' OnKeyDown is protected, so it is called by name to send Enter without real keyboard
            ' input.
            Invoke(combo, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Pump()
            ' The text box is the only other control on the form, so that is where Enter must move
            ' focus.
            Assert.Same(other, f.ActiveControl)
            Assert.Equal(clrBefore, combo.BackColor)
            combo.Enabled = False
            ' No Pump comes before this check, so the disabled colour must be applied as soon as
            ' Enabled changes.
            Assert.Equal(SystemColors.Control, combo.BackColor)
        End Using
    End Sub

    ''' <summary>
    ''' Tests OrderDisplayControl. Hovering over a segment shows its value followed by its unit as
    ''' the tooltip, for example 2 and 片 giving 2片. Only a click inside a segment raises
    ''' TimeSegmentClick.
    ''' </summary>
    <Fact>
    Public Sub OrderDisplayControlRaisesTheClickedSegmentsOrders()
        FreshStore()
        Dim ctl As New OrderDisplayControl With {.Size = New Size(600, 60), .ShowDateList = New List(Of Date) From {Date.Today.AddDays(-1), Date.Today}}
        ' The segment runs from 8:00 yesterday to 6:00 today, so it crosses both dates in
        ' ShowDateList.
        Dim seg As New GlobalType.TimeSegment With {.StartTime = Date.Today.AddDays(-1).AddHours(8), .EndTime = Date.Today.AddHours(6), .IsRepeatOrder = True, .Value = 2, .Unit = "片"}
        seg.IndexList.Add("O1")
        Dim line As New GlobalType.TimeLine With {.OrderText = "阿司匹林"}
        line.TimeSegmentList.Add(seg)
        Dim clicked As New List(Of Object)
        AddHandler ctl.TimeSegmentClick, Sub(s, e) clicked.Add(e.IndexList(1))
        Using f = Host(ctl, New Size(620, 80))
            ctl.LoadTimeLineInfo(New List(Of GlobalType.TimeLine) From {line})
            ' The first line's first segment render gives the laid-out position. The mouse aims at
            ' its centre: Location plus half the Width and half the Height.
            Dim render As Object = CType(Field(CType(Field(ctl, "m_clsListTimeLineRender"), IList)(0), "TimeSegmentRenderList"), IList)(0)
            Dim loc As PointF = Field(render, "Location")
            Dim pt As New Point(CInt(loc.X + CSng(Field(render, "Width")) / 2), CInt(loc.Y + CSng(Field(render, "Height")) / 2))
            Invoke(ctl, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, pt.X, pt.Y, 0))
            Assert.Equal("2片", CType(Field(render, "m_toolTip"), ToolTip).GetToolTip(ctl))
            Invoke(ctl, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
            ' The second click at (1, 1) falls outside the segment and must raise nothing, so
            ' clicked ends with a single O1.
            Invoke(ctl, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        End Using
        Assert.Equal({"O1"}, clicked.ToArray())
    End Sub

    <Fact>
    Public Sub TrendChartsPlotTheValuesSet()
        Dim chart As New TrendChart With {.Size = New Size(420, 160)}
        Dim item As New GlobalType.TrendChartItem With {.ItemType = "脉搏", .UpLimit = 140, .LowLimit = 40, .Color = Color.Red}
        item.TrendChartElementList.Add(New GlobalType.TrendChartElement(90, 3, Nothing) With {.PointColor = Color.Red})
        chart.ItemList.Add(item)
        Using f = Host(chart)
            Using bmp = Snap(chart)
                ' Column 3 of 42 across 420 is x 30; 90 between 140 and 40 is half of five 20-pixel rows below row 2.
                Assert.Equal(New Point(30, 90), item.TrendChartElementList(0).ElePoint)
                ' The pixel at ElePoint in the snapshot must be the element's red, which shows
                ' that the point is drawn where ElePoint says.
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(30, 90).ToArgb())
            End Using
        End Using

        Dim lab As New LabResultTrendChart With {.Size = New Size(400, 250), .TypeTitle = "血糖", .UpperLimit = 6.1, .LowerLimit = 3.9}
        lab.SetTrendData(New List(Of LabResultTrendChart.TrendData) From {
            New LabResultTrendChart.TrendData With {.dtRecordDate = New Date(2024, 1, 1), .dReord = 5},
            New LabResultTrendChart.TrendData With {.dtRecordDate = New Date(2024, 1, 2), .dReord = 7}})
        Using f = Host(lab)
            Using bmp = Snap(lab)
                Dim pts As Point() = Field(lab, "m_TrendPoints")
                ' The earlier, lower value sits left of and below the later one, each with a red point.
                Assert.True(pts(0).X < pts(1).X AndAlso pts(0).Y > pts(1).Y)
                Dim pic As Control = Field(lab, "PictureBox1")
                ' The trend points are in PictureBox1's coordinates. They are converted through
                ' screen coordinates into the chart's own coordinates before the pixel is read
                ' from the chart's snapshot.
                Dim ptOnChart As Point = lab.PointToClient(pic.PointToScreen(pts(1)))
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(ptOnChart.X, ptOnChart.Y).ToArgb())
            End Using
            ' The title is built from TypeTitle 血糖 followed by 变化趋势图.
            Assert.Equal("血糖变化趋势图", CType(Field(lab, "lbl_Title"), Label).Text)
        End Using
    End Sub

    ''' <summary>
    ''' Tests SetTopChartItem. It must record the item names in order, add one TopChatElement per
    ''' item, label each scale from the upper limit down to the lower one, and place the elements
    ''' left to right.
    ''' </summary>
    <Fact>
    Public Sub TemperatureChartShowsItsItemsInTheTopStrip()
        Using chart As New TemperatureChart
            Dim items As New GlobalType.TrendChartItemList From {
                New GlobalType.TrendChartItem With {.ItemType = "体温", .UpLimit = 42, .LowLimit = 35, .Color = Color.Blue},
                New GlobalType.TrendChartItem With {.ItemType = "脉搏", .UpLimit = 140, .LowLimit = 40, .Color = Color.Red}}
            chart.SetTopChartItem(items)
            Assert.Equal({"体温", "脉搏"}, chart.ItemNameList.ToArray())
            Dim top As TopChart = Field(chart, "TopChart1")
            Dim elements = top.Controls.OfType(Of TopChatElement)().ToList()
            Assert.Equal(2, elements.Count)
            ' lblScale1 carries the upper limit and lblScale6 the lower one, 42 and 35 for the
            ' first item.
            Assert.Equal("42", CType(Field(elements(0), "lblScale1"), Label).Text)
            Assert.Equal("35", CType(Field(elements(0), "lblScale6"), Label).Text)
            Assert.Equal(Color.Red, elements(1).ShowColor)
            ' The second element starts at or after the first one's right edge, so the elements do
            ' not overlap.
            Assert.True(elements(1).Left >= elements(0).Right)
        End Using
    End Sub

    <Fact>
    Public Sub TopChatElementNamesTheItemAndSpreadsItsScale()
        Using el As New TopChatElement
            Dim strBefore As String = CType(Field(el, "lblScale2"), Label).Text
            ' One limit alone changes nothing; both spread the scale in five steps.
            el.UpLimit = 140
            Assert.Equal(strBefore, CType(Field(el, "lblScale2"), Label).Text)
            el.LowLimit = 40
            ' From 140 to 40 in five steps is 100 / 5 = 20 a step, giving 140, 120, 100, 80, 60
            ' and 40.
            Assert.Equal({"140", "120", "100", "80", "60", "40"}, Enumerable.Range(1, 6).Select(Function(i) CType(Field(el, "lblScale" & i), Label).Text).ToArray())
            ' The label shows a shortened name, yet strTypeName still returns the full name it was
            ' given.
            el.strTypeName = "体温_腋表"
            Assert.Equal("体温...", CType(Field(el, "lblTypeName"), Label).Text)
            Assert.Equal("体温_腋表", el.strTypeName)
            Assert.Equal("● x o", CType(Field(el, "lblSignShape"), Label).Text)
        End Using
    End Sub

    ''' <summary>
    ''' Six columns over 90 pixels are 15 pixels each, so silver lines are expected at x 15 through
    ''' 75, and x 20 falls between two lines.
    ''' </summary>
    <Fact>
    Public Sub TimeViewDrawsOneGridLineForEachColumn()
        Dim tv As New TimeView With {.ColNum = 6, .Size = New Size(90, 17)}
        Using f = Host(tv), bmp = Snap(tv)
            Assert.Equal(Color.Silver.ToArgb(), bmp.GetPixel(15, 0).ToArgb())
            Assert.Equal(Color.Silver.ToArgb(), bmp.GetPixel(75, 0).ToArgb())
            Assert.NotEqual(Color.Silver.ToArgb(), bmp.GetPixel(20, 0).ToArgb())
        End Using
        ' A paint before ColNum is set draws nothing and does not fail.
        Using bmp As New Bitmap(90, 17), g = Graphics.FromImage(bmp)
            ' The paint handler is called directly, with a null sender and a bitmap's Graphics, so
            ' no hosting form is needed.
            Invoke(New TimeView, "PictureBox1_Paint", Nothing, New PaintEventArgs(g, New Rectangle(0, 0, 90, 17)))
        End Using
    End Sub

    <Fact>
    Public Sub TreeBarAndTreeBarItemShowAndHideTheirItems()
        Dim bar As New TreeBar With {.Width = 200}
        Using f = Host(bar, New Size(220, 400))
            bar.AddItemList(New List(Of Control) From {New Label With {.Text = "入院", .Height = 30}, New Label With {.Text = "手术", .Height = 30}})
            bar.ShowAll()
            Pump()
            ' The height after ShowAll, with two 30-pixel labels added, is the expanded height.
            ' HideAll must shrink the bar to HideHeight, which is smaller.
            Dim shown As Integer = bar.Height
            bar.HideAll()
            Assert.Equal(bar.HideHeight, bar.Height)
            Assert.True(shown > bar.HideHeight)
            bar.Diagnose = "肺炎"
            ' Diagnose is shown with the prefix 诊断： in front of it.
            Assert.Equal("诊断：肺炎", CType(Field(bar, "lbl_Diagnose"), Label).Text)
        End Using
        Dim item As New TreeBarItem With {.Width = 200, .ImageIndex = 1}
        Using f = Host(item, New Size(220, 300))
            item.NavActItemControl.Controls.Add(New Label With {.Text = "医嘱", .Dock = DockStyle.Top, .Height = 40})
            Dim clicks As Integer = 0
            AddHandler item.ClickTreeBarItem, Sub(s, e) clicks += 1
            ' A click on the name toggles the list open, and again closed.
            Invoke(item, "lblItemName_Click", item, EventArgs.Empty)
            ' When open, the list takes the 40-pixel height of its one label and ImageIndex
            ' switches from 1 to 0. When closed, the height is 0 and the index is 1 again.
            Assert.Equal(40, item.NavActItemControl.Height)
            Assert.Equal(0, item.ImageIndex)
            Invoke(item, "lblItemName_Click", item, EventArgs.Empty)
            Assert.Equal(0, item.NavActItemControl.Height)
            Assert.Equal(1, item.ImageIndex)
            ' ClickTreeBarItem is raised on each toggle, on opening as well as on closing.
            Assert.Equal(2, clicks)
        End Using
    End Sub

    <Fact>
    Public Sub ButtonsChangeTheirLookWithTheirStatus()
        Dim tool As New ToolButton With {.ButtonType = GlobalEnum.Enum_ButtonType.General}
        Using f = Host(tool)
            tool.ButtonStatus = GlobalEnum.Enum_ButtonStatus.Invalid
            Dim lbl As Label = Field(tool, "lblButton")
            ' A General button set to Invalid greys its text with the system GrayText and still
            ' shows an image.
            Assert.Equal(SystemColors.GrayText, lbl.ForeColor)
            Assert.NotNull(lbl.Image)
            tool.ButtonType = GlobalEnum.Enum_ButtonType.Clinic
            ' The status is set again after switching to Clinic before the check. A Clinic button
            ' then uses the fixed grey (100, 100, 100) instead.
            tool.ButtonStatus = GlobalEnum.Enum_ButtonStatus.Invalid
            Assert.Equal(Color.FromArgb(100, 100, 100), lbl.ForeColor)
        End Using
        Dim printBtn As New PrintButton
        Dim kinds As New List(Of GlobalEnum.Enum_PrintType)
        AddHandler printBtn.Print, Sub(s, kind) kinds.Add(kind)
        Using f = Host(printBtn)
            ' A plain click on dbtnPrint raises Print with PrintOnly, and the menu item raises it
            ' with PrinterFirst, in that order.
            CType(Field(printBtn, "dbtnPrint"), Button).PerformClick()
            CType(Field(printBtn, "miPrinterFirst"), ToolStripMenuItem).PerformClick()
        End Using
        Assert.Equal({GlobalEnum.Enum_PrintType.PrintOnly, GlobalEnum.Enum_PrintType.PrinterFirst}, kinds.ToArray())
        Dim skin As New CommonLib.SkinButton With {.Text = "确定"}
        Using f = Host(skin)
            skin.Enabled = False
            Assert.False(skin.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub EveryImageResourceLoads()
        ' The images are found through the generated resources class. Its static non-public Bitmap
        ' properties are counted, and the count is pinned at 77, so adding or removing an image
        ' resource means updating this number.
        Dim resources As Type = GetType(ToolButton).Assembly.GetType("My.Resources.Resources")
        Dim images = resources.GetProperties(Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).Where(Function(p) p.PropertyType Is GetType(Bitmap)).ToList()
        Assert.Equal(77, images.Count)
        ' Each property's getter must return a bitmap, so any image that fails to load makes the
        ' test fail.
        Assert.All(images, Sub(p) Assert.NotNull(p.GetValue(Nothing, Nothing)))
    End Sub

    ''' <summary>
    ''' Tests several small controls. ExamApplySheet grows with its items, LabelControl cuts long
    ''' text, EmbedPanel starts a program and ends it, and DrararenToolStripMenuItem stacks its
    ''' items.
    ''' </summary>
    <Fact>
    Public Sub SmallControlsShowWhatTheyAreGiven()
        Dim icon As New IconControl With {.ActTitle = "手术", .ActDepict = "阑尾切除"}
        Dim lbl As New LabelControl With {.Text = "这是一段很长很长的病情说明文字", .TipText = "提示文字", .Width = 80}
        Dim sheet As New ExamApplySheet
        Dim info As New GlobalType.Struct_ExamApplyInfo
        info.Reset()
        info.strExamClass = "CT"
        info.lstExamItemInfo.Add(New GlobalType.Struct_ExamItemInfo With {.oIHDPatExamItem = New IHDPatExamItem With {.strExamItem = "头颅CT", .dCosts = 200}})
        For i = 1 To 8
            info.lstExamItemInfo.Add(New GlobalType.Struct_ExamItemInfo With {.oIHDPatExamItem = New IHDPatExamItem With {.strExamItem = "项目" & i, .dCosts = 1}})
        Next
        Dim nHeight As Integer = sheet.Height
        sheet.ExamApplyInfo = info
        ' The sheet grows to fit nine items and the total.
        Assert.True(sheet.Height > nHeight, "sheet grows")
        Using f = Host(icon)
            Assert.Equal("手术", icon.ActTitle)
        End Using
        Using f = Host(lbl)
            ' The label is rendered once before its shown text is read.
            Snap(lbl).Dispose()
            ' Text too long for the label is cut to what fits, followed by "...".
            Dim strShown As String = CType(Field(lbl, "lblText"), Label).Text
            Assert.EndsWith("...", strShown)
            ' The shown text, without its trailing dots, must be the start of the full text.
            Assert.StartsWith(strShown.TrimEnd("."c), lbl.Text)
        End Using
        Dim embed As New EmbedPanel
        Dim started As Process
        Using f = Host(embed)
            ' A program that does not exist makes SetEmbedProcess throw Win32Exception rather than
            ' fail without a sign.
            Assert.Throws(Of ComponentModel.Win32Exception)(Sub() embed.SetEmbedProcess("no-such-program-xyz"))
            ' sleep 30 would run for 30 seconds on its own. An exit within 5 seconds of disposing
            ' the host form therefore shows that the panel ended it.
            embed.SetEmbedProcess("sleep", "30")
            started = Process.GetProcessById(CType(Field(embed, "m_process"), Process).Id)
        End Using
        ' The program started in the panel ends with it.
        Assert.True(started.WaitForExit(5000), "process ends")
        ' A panel whose program could not start is disposed without error.
        Dim unstarted As New EmbedPanel
        Assert.Throws(Of ComponentModel.Win32Exception)(Sub() unstarted.SetEmbedProcess("no-such-program-xyz"))
        unstarted.Dispose()
        ' A menu item is stacked 2 + index × the height of the item above it.
        Dim strip As New ContextMenuStrip
        Dim items = Enumerable.Range(0, 4).Select(Function(i) New DrararenToolStripMenuItem With {.Text = "项" & i}).ToArray()
        strip.Items.AddRange(items)
        ' The strip is shown so that its items are laid out and their Bounds hold real positions.
        strip.Show(New Point(10, 10))
        Pump()
        Assert.Equal(2, items(0).Bounds.Y)
        ' For 22-pixel items, for example, the fourth item would sit at 2 + 3 × 22 = 68.
        Assert.Equal(2 + 3 * items(2).Height, items(3).Bounds.Y)
        strip.Close()
    End Sub
End Class

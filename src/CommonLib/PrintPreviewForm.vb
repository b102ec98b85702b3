' Wraps a print preview control in a dialog where the user can zoom, page through and lay out a
' PrintDocument, then print all of it, the page on screen, or a typed page range. Callers assign
' the document through pdDocument and set nMaxPage, strDefaultPrinter and the validity flag, then
' show the form or call ReLoad, which brings the view back to auto zoom, one page and the first
' page. Every print command checks the flag set by SetPrintValid first and shows its caution
' instead of printing when it is false. Printing then goes through PrintDocument, which sets
' printer and range, prints and records success in bFinishPrint. The page box and the navigation
' buttons all work on the control's zero-based StartPage, shown to the user one-based.
Imports System.Drawing.Printing
Imports VicoLib

Namespace CommonLib
Public Class PrintPreviewForm

    ''' <summary>
    ''' Raised from LabTiQu_Click with whatever text is in the bed number box, so handlers get a
    ''' string that may be empty or not a number.
    ''' </summary>
    Public Event nSendValue(ByVal nBedNo As String)

#Region "公共属性"

    ''' <summary>
    ''' Becomes True only after Document.Print returns without an exception; each print attempt,
    ''' Load and ReLoad set it back to False.
    ''' </summary>
    Private m_bFinishPrint As Boolean
    Private m_strDefaultPrinter As String
    ''' <summary>
    ''' While False, every print command shows m_strUnValidCaution and returns without printing.
    ''' Closing the form and ReLoad both set it back to True.
    ''' </summary>
    Private m_bPrintValid As Boolean = True
    Private m_strUnValidCaution As String
    ''' <summary>
    ''' Default for the "to page" box: 0 puts "1" in it, any other value is shown as it stands.
    ''' </summary>
    Private m_nMaxPage As Integer
    ' 仅用于Set，Set时可同时更改
    Public WriteOnly Property nBtnPrint() As Integer
        Set(ByVal value As Integer)
            ' The Integer converts to Boolean, so 0 disables the button and any other value
            ' enables it.
            sbtnPrint.Enabled = value
        End Set
    End Property

    ' 仅用于Set，Set时可同时更改
    Public WriteOnly Property nLabBedNo() As Integer
        Set(ByVal value As Integer)
            ' One value shows or hides the label, the text box and the clickable label together; 0
            ' hides all three, as FormClosed does.
            LabBedNo.Visible = value
            TextBedNo.Visible = value
            LabTiQu.Visible = value
        End Set
    End Property

    Public WriteOnly Property nTextBedNo() As Integer
        Set(ByVal value As Integer)
            ' The number is converted to text, so 12 shows as "12".
            TextBedNo.Text = value
        End Set
    End Property

    Public Property nMaxPage() As Integer
        Get
            Return m_nMaxPage
        End Get
        Set(ByVal value As Integer)
            m_nMaxPage = value
        End Set
    End Property

    Public Property bFinishPrint() As Boolean
        Get
            Return m_bFinishPrint
        End Get
        Set(ByVal value As Boolean)
            m_bFinishPrint = value
        End Set
    End Property

    Public Property strDefaultPrinter() As String
        Get
            Return m_strDefaultPrinter
        End Get
        Set(ByVal value As String)
            m_strDefaultPrinter = value
        End Set
    End Property

    ' 获取或设置文档，注意:设置文档时，先完成文档，然后再调用
    Public Property pdDocument() As PrintDocument
        Get
            ' Set this only after the document is complete, as noted above. Load and ReLoad read
            ' this document's printer settings, so it must not be Nothing by then.
            Return printPreviewControl.Document
        End Get
        Set(ByVal value As PrintDocument)
            printPreviewControl.Document = value
        End Set
    End Property

    ' 设定打印是否有效(不可打印时的审核状态等)
    Public Sub SetPrintValid(ByVal bPrintValid As Boolean, Optional ByVal strUnValidCaution As String = Nothing)
        ' ReLoad sets the flag back to True, so call this after ReLoad, or the caution is lost.
        Me.m_bPrintValid = bPrintValid
        Me.m_strUnValidCaution = strUnValidCaution

    End Sub

    Public Property bPrintButtonVisible() As Boolean
        Get
            Return sbtnPrint.Visible
        End Get
        Set(ByVal value As Boolean)
            sbtnPrint.Visible = value
        End Set
    End Property

    '重新加载预览页面
    Public Sub ReLoad()
        ' Unlike Load, ReLoad also clears the validity flag and invalidates the preview, so the
        ' pages are generated again from the current document.
        Me.m_bPrintValid = True
        printPreviewControl.InvalidatePreview()
        Me.m_bFinishPrint = False
        ' The tooltip names the printer stored on the document, not strDefaultPrinter, which
        ' PrintDocument uses when it actually prints.
        sbtnPrint.ToolTipText = String.Format("打印({0})", printPreviewControl.Document.PrinterSettings.PrinterName)

        sbtnZoom.PerformClick()

        ' The one-page layout must come before the jump to the first page so the page box ends up
        ' showing 1.
        btnOnePage.PerformClick()
        btnFirstPage.PerformClick()

        ' For example, nMaxPage 5 puts 5 in the to-page box and nMaxPage 0 puts 1.
        If m_nMaxPage = 0 Then
            txtToPage.Text = "1"
        Else
            txtToPage.Text = m_nMaxPage
        End If
    End Sub

#End Region

#Region " 窗口事件及菜单事件 "

    ''' <summary>
    ''' Repeats ReLoad's view setup for the first showing, but leaves the validity flag and the
    ''' preview cache as they are.
    ''' </summary>
    Private Sub PrintPreviewForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.m_bFinishPrint = False
        sbtnPrint.ToolTipText = String.Format("打印({0})", printPreviewControl.Document.PrinterSettings.PrinterName)
        sbtnZoom.PerformClick()

        btnOnePage.PerformClick()
        btnFirstPage.PerformClick()

        If m_nMaxPage = 0 Then
            txtToPage.Text = "1"
        Else
            txtToPage.Text = m_nMaxPage
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Restores the defaults so a later showing of the form starts enabled and valid, with the bed
    ''' number controls hidden.
    ''' </summary>
    Private Sub PrintPreviewForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.m_bPrintValid = True
        Me.sbtnPrint.Enabled = True
        Me.nLabBedNo = 0
        Me.printPreviewControl.InvalidatePreview()
    End Sub

#End Region

#Region "打印"
    Private Sub sbtnPrint_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Each print entry point repeats this same guard: invalid means a message and no print; a
        ' missing document means nothing happens.
        If Not Me.m_bPrintValid Then
            GlobalFunc.MeDNAMsgBox(m_strUnValidCaution, Nothing, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, "集成医疗终端", MessageBoxDefaultButton.Button1)
            Return
        End If
        If Not Me.printPreviewControl.Document Is Nothing Then
            Call PrintDocument(m_strDefaultPrinter, 0)
        End If
    End Sub

    Private Sub menu_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_Print.Click
        If Not Me.m_bPrintValid Then
            GlobalFunc.MeDNAMsgBox(m_strUnValidCaution, Nothing, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, "集成医疗终端", MessageBoxDefaultButton.Button1)
            Return
        End If
        If Not Me.printPreviewControl.Document Is Nothing Then
            Call PrintDocument(m_strDefaultPrinter, 0)
        End If
    End Sub

    ''' <summary>
    ''' Prints nothing itself; it hands the form and the current default printer name to
    ''' VicoFunc.SelectPrinter.
    ''' </summary>
    Private Sub menu_PrinerFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_PrinerFirst.Click
        If Not Me.m_bPrintValid Then
            GlobalFunc.MeDNAMsgBox(m_strUnValidCaution, Nothing, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, "集成医疗终端", MessageBoxDefaultButton.Button1)
            Return
        End If
        If Not Me.printPreviewControl.Document Is Nothing Then
            VicoFunc.SelectPrinter(Me, Me.m_strDefaultPrinter, "")
        End If
    End Sub

    ''' <summary>
    ''' nPrintType picks the range: 0 or any other value prints all pages, 1 prints the page number
    ''' box's page, 2 prints from the from-page box to the to-page box. Val gives 0 for empty or
    ''' non-numeric text.
    ''' </summary>
    Private Sub PrintDocument(ByVal strPrinter As String, Optional ByVal nPrintType As Integer = 0)
        Me.m_bFinishPrint = False
        Try
            ' Each print job goes to strDefaultPrinter, whatever printer the document carried. Nothing
            ' means the system's default printer, as in .NET; Mono would take it as no printer.
            Me.printPreviewControl.Document.PrinterSettings.PrinterName = If(strPrinter, New Printing.PrinterSettings().PrinterName)
            Select Case nPrintType
                Case 1
                    Me.printPreviewControl.Document.PrinterSettings.PrintRange = Printing.PrintRange.SomePages
                    ' FromPage and ToPage are both the typed page, so text "3" prints page 3
                    ' alone.
                    Me.printPreviewControl.Document.PrinterSettings.FromPage = Val(txtPageNumber.Text)
                    Me.printPreviewControl.Document.PrinterSettings.ToPage = Val(txtPageNumber.Text)
                Case 2
                    Me.printPreviewControl.Document.PrinterSettings.PrintRange = Printing.PrintRange.SomePages
                    ' For example, from "2" and to "4" print pages 2 through 4; the Leave handler
                    ' has already pulled From down when it was larger than To.
                    Me.printPreviewControl.Document.PrinterSettings.FromPage = Val(txtFromPage.Text)
                    Me.printPreviewControl.Document.PrinterSettings.ToPage = Val(txtToPage.Text)
                Case Else
                    Me.printPreviewControl.Document.PrinterSettings.PrintRange = Printing.PrintRange.AllPages
            End Select
            ' Mono's preview leaves its PreviewPrintController on the document: print for real again.
            If Me.printPreviewControl.Document.PrintController.IsPreview Then Me.printPreviewControl.Document.PrintController = New StandardPrintController()
            Me.printPreviewControl.Document.Print()
            ' Puts the range back so a later print or preview of the same document is not limited
            ' to the pages just printed.
            Me.printPreviewControl.Document.PrinterSettings.PrintRange = Printing.PrintRange.AllPages '恢复到默认打印所有页
        Catch ex As Exception
            ' On failure the message is shown and bFinishPrint stays False.
            GlobalFunc.MeDNAMsgBox(ex.Message, GlobalFunc.GetExceptionString(ex.InnerException), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, "集成医疗终端", MessageBoxDefaultButton.Button1)
            Exit Sub
        End Try

        ' Reached only when Print returned normally, so callers can read bFinishPrint to tell a
        ' completed job from a failed one.
        Me.m_bFinishPrint = True
    End Sub
#End Region

#Region "缩放"

    ''' <summary>
    ''' Checks only the given item and clears every other entry in the zoom drop-down, so one zoom
    ''' level appears selected at a time.
    ''' </summary>
    Private Sub CheckZoomMenu(ByVal menu_ToChecked As ToolStripMenuItem)
        Dim menu_EachItem As ToolStripMenuItem
        For Each menu_EachItem In Me.sbtnZoom.DropDownItems
            menu_EachItem.Checked = (menu_ToChecked Is menu_EachItem)
        Next
    End Sub

    ''' <summary>
    ''' Clicking the button face goes back to auto zoom, the same as the Auto menu entry.
    ''' </summary>
    Private Sub sbtnZoom_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        printPreviewControl.AutoZoom = True
        CheckZoomMenu(menu_AutoZoom)
    End Sub

    Private Sub menu_AutoZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_AutoZoom.Click
        printPreviewControl.AutoZoom = True
        CheckZoomMenu(menu_AutoZoom)
    End Sub

    Private Sub menu_Zoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
          Handles menu_Zoom1.Click, menu_Zoom2.Click, menu_Zoom3.Click, _
          menu_Zoom4.Click, menu_Zoom5.Click, menu_Zoom6.Click, menu_Zoom7.Click, menu_Zoom8.Click
        If Not (TypeOf sender Is ToolStripMenuItem) Then
            Return
        End If
        Dim menu_Item As ToolStripMenuItem
        menu_Item = CType(sender, ToolStripMenuItem)
        Dim dZoom As Double
        Try
            ' The item text is read as a percentage with its last character dropped: "75%" becomes
            ' 75 * 0.01 = 0.75. Text that does not parse leaves the zoom unchanged.
            dZoom = CDbl(menu_Item.Text.Substring(0, menu_Item.Text.Length - 1)) * 0.01
        Catch ex As Exception
            Exit Sub
        End Try

        printPreviewControl.Zoom = dZoom
        CheckZoomMenu(menu_Item)
    End Sub
#End Region

#Region "页面"

    ''' <summary>
    ''' Clears the checks on all six layout controls so the handler that runs next can check exactly
    ''' one of them.
    ''' </summary>
    Private Sub InitPageControl()
        Me.menu_Page1.Checked = False
        Me.menu_Page2.Checked = False
        Me.menu_Page3.Checked = False
        Me.btnOnePage.Checked = False
        Me.btnTwoPage.Checked = False
        Me.btnMultiPage.Checked = False
    End Sub

    Private Sub btnOnePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnePage.Click
        Me.printPreviewControl.Rows = 1
        Me.printPreviewControl.Columns = 1
        Call InitPageControl()
        Me.btnOnePage.Checked = True
        ' StartPage is zero-based while the box shows one-based numbers, so start page 0 shows as
        ' "1".
        txtPageNumber.Text = Me.printPreviewControl.StartPage + 1
    End Sub

    Private Sub btnTwoPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTwoPage.Click
        Me.printPreviewControl.Rows = 1
        Me.printPreviewControl.Columns = 2
        Call InitPageControl()
        Me.btnTwoPage.Checked = True
        txtPageNumber.Text = Me.printPreviewControl.StartPage + 1
    End Sub

    Private Sub btnMultiPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMultiPage.Click

        Dim locPoint As Point
        locPoint = New Point
        ' The page layout menu opens just below the tool strip, 125 pixels to the right of its
        ' left edge, in screen coordinates.
        locPoint.X = Me.toolStrip.PointToScreen(Point.Empty).X + 125
        locPoint.Y = Me.toolStrip.PointToScreen(Point.Empty).Y + Me.toolStrip.Height
        Me.contextMenuPage.Show(locPoint)

    End Sub

    Private Sub menu_Page_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_Page1.Click, _
    menu_Page2.Click, menu_Page3.Click
        Call InitPageControl()
        ' Each entry sets rows by columns: 2x2 shows 4 pages, 2x3 shows 6, 3x3 shows 9. The
        ' multi-page button is then checked whichever entry was picked.
        Select Case True
            Case sender Is Me.menu_Page1
                Me.printPreviewControl.Rows = 2
                Me.printPreviewControl.Columns = 2
                Me.menu_Page1.Checked = True

            Case sender Is Me.menu_Page2
                Me.printPreviewControl.Rows = 2
                Me.printPreviewControl.Columns = 3
                Me.menu_Page2.Checked = True

            Case sender Is Me.menu_Page3
                Me.printPreviewControl.Rows = 3
                Me.printPreviewControl.Columns = 3
                Me.menu_Page3.Checked = True

        End Select
        Me.btnMultiPage.Checked = True
        txtPageNumber.Text = Me.printPreviewControl.StartPage + 1
    End Sub

#End Region

#Region "翻页"

    Private Sub btnFirstPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirstPage.Click
        printPreviewControl.StartPage = 0
    End Sub

    Private Sub btnPreviousPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreviousPage.Click
        ' Stops at 0 so StartPage never goes negative.
        If printPreviewControl.StartPage > 0 Then
            printPreviewControl.StartPage -= 1
        End If
    End Sub

    Private Sub btnNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextPage.Click
        ' No upper bound is checked here; the page box is updated through StartPageChanged.
        printPreviewControl.StartPage += 1
    End Sub

    Private Sub btnLastPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLastPage.Click
        ' Sets a start page far beyond any expected page count to jump to the end of the preview.
        printPreviewControl.StartPage = 10000
    End Sub

    ''' <summary>
    ''' Keeps the page box in step with every StartPage change, including those from the navigation
    ''' buttons.
    ''' </summary>
    Private Sub printPreviewControl_StartPageChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles printPreviewControl.StartPageChanged
        txtPageNumber.Text = printPreviewControl.StartPage + 1
    End Sub

    Private Sub txtPageNumber_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPageNumber.KeyPress
        ' Digits and backspace (code 8) are let through; every other character, Enter (code 13)
        ' included, is swallowed.
        If Char.IsDigit(e.KeyChar) Then
            e.Handled = False
        ElseIf Asc(e.KeyChar) = 8 Then
            e.Handled = False
        ElseIf Asc(e.KeyChar) = 46 AndAlso e.KeyChar <> "." Then
            e.Handled = False
        Else
            e.Handled = True
        End If
        ' Enter jumps to the typed page: "4" sets StartPage to 3. Zero, a negative value or text
        ' that does not parse puts the current page back in the box.
        If Asc(e.KeyChar) = 13 Then
            Try
                Dim intPageIndex As Integer
                intPageIndex = CInt(txtPageNumber.Text)
                If intPageIndex >= 1 Then
                    printPreviewControl.StartPage = intPageIndex - 1
                Else
                    txtPageNumber.Text = printPreviewControl.StartPage + 1
                End If
            Catch ex As Exception
                txtPageNumber.Text = printPreviewControl.StartPage + 1
            End Try
            ' Selects the text so the next number typed replaces it.
            txtPageNumber.SelectAll()
        End If
    End Sub

    Private Sub txtPageNumber_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPageNumber.LostFocus
        ' Any edit not confirmed with Enter is dropped when focus leaves the box.
        txtPageNumber.Text = printPreviewControl.StartPage + 1
    End Sub

#End Region

#Region " 指定页打印 "

    ''' <summary>
    ''' Prints only the page whose number is in the page box (range type 1).
    ''' </summary>
    Private Sub menu_PrintCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_PrintCurrent.Click
        If Not Me.m_bPrintValid Then
            GlobalFunc.MeDNAMsgBox(m_strUnValidCaution, Nothing, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, "集成医疗终端", MessageBoxDefaultButton.Button1)
            Return
        End If
        If Not Me.printPreviewControl.Document Is Nothing Then
            Call PrintDocument(m_strDefaultPrinter, 1)
        End If
    End Sub

    ''' <summary>
    ''' Prints the range typed in the from-page and to-page boxes (range type 2).
    ''' </summary>
    Private Sub menu_PrintRange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_PrintRange.Click
        If Not Me.m_bPrintValid Then
            GlobalFunc.MeDNAMsgBox(m_strUnValidCaution, Nothing, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, "集成医疗终端", MessageBoxDefaultButton.Button1)
            Return
        End If
        If Not Me.printPreviewControl.Document Is Nothing Then
            Call PrintDocument(m_strDefaultPrinter, 2)
        End If
    End Sub

    ''' <summary>
    ''' Shared by both range boxes, with the same key filter as the page box but without the Enter
    ''' jump.
    ''' </summary>
    Private Sub txtFromPage_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFromPage.KeyPress, txtToPage.KeyPress
        If Char.IsDigit(e.KeyChar) Then
            e.Handled = False
        ElseIf Asc(e.KeyChar) = 8 Then
            e.Handled = False
        ElseIf Asc(e.KeyChar) = 46 AndAlso e.KeyChar <> "." Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtFromPage_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFromPage.Leave, txtToPage.Leave
        ' A non-numeric value sends focus back to the box that was left and shows a warning.
        If Not IsNumeric(CType(sender, ToolStripTextBox).Text) Then
            CType(sender, ToolStripTextBox).Focus()
            GlobalFunc.MeDNAMsgBox("请输入有效页数。", Nothing, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, "集成医疗终端", MessageBoxDefaultButton.Button1)
            Exit Sub

        End If

        ' When From is past To, From is lowered to match: from 7 and to 4 leave both at 4.
        If Val(txtFromPage.Text) > Val(txtToPage.Text) Then
            txtFromPage.Text = txtToPage.Text
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Clicking the label passes the current bed number text to nSendValue handlers.
    ''' </summary>
    Private Sub LabTiQu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabTiQu.Click
        RaiseEvent nSendValue(TextBedNo.Text)
    End Sub

#End Region


End Class
End Namespace

' Exports a spread grid to an .xls file chosen by the user, then reopens it through Excel
' automation to lock, colour, validate and lay out each sheet before saving. The grid is written
' first with SaveExcel, so the Excel pass only post-processes that file. The first four sheets
' become protected forms where only cells unlocked in the grid stay editable; any later sheet gets
' cell notes written in as formulas and is then hidden. The result is True only when SaveExcel
' succeeded and no later step reset it.
Option Explicit On

Imports System, System.Xml, System.Xml.Serialization, System.Runtime.InteropServices, System.IO, System.Drawing.Printing, System.Drawing, System.Text, System.Web.Mail, System.Web.HttpUtility, System.Security.Cryptography, Microsoft.VisualBasic, System.Data.OleDb
Imports ICSharpCode.SharpZipLib.Checksums, ICSharpCode.SharpZipLib.Core, ICSharpCode.SharpZipLib.Zip
Imports DataAcc.clsCommand
Imports DataAcc
Imports MessageTipLib.HotToolTipLib
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.TagBase
Imports FarPoint.Win.FarPointDrawing
Imports JarlControls.Controls
Imports JarlControls.Helper
Imports CommonLib
Imports CommonLib.clsGlobal
Imports CommonLib.clsLogic
Imports CommonLib.frmInputUsers
Imports CommonLib.clsData

Namespace CommonLib
Partial Public Class clsLogic

#Region "从其他系统拿过来的"
    Public Function TempSaveWithProtected(ByVal fpGrid As FpSpread, ByVal sFileName As String, Optional ByVal bIsLandscape As Boolean = False, Optional ByVal bIsA3 As Boolean = False, Optional ByVal intZoom As Integer = 0, Optional ByVal bAutoScaleWidth As Boolean = False, Optional ByVal bAutoScaleHeight As Boolean = False) As Boolean
        Dim ExcelApp, ExcelBook, ExcelSheet, ExcelSheet2, ExcelRange As Object
        Dim blnReturn As Boolean = False
        Try
            Dim sExcelPathWith As String = ""
            ' The dialog loop ends only with a non-empty path. Cancel returns False at once. If an
            ' existing file cannot be deleted, FileName is cleared and a message shown, so the
            ' empty path sends the user back to the dialog.
            Dim file As New SaveFileDialog()
            With file
                .DefaultExt = ".xls"
                .Filter = "*.xls|*.xls"
                .CheckPathExists = True
                .CheckPathExists = True
                .Title = "导出Excel"
                .FileName = sFileName
                Do While sExcelPathWith.Trim = ""
                    If .ShowDialog <> DialogResult.OK Then
                        Return False
                    End If

                    If System.IO.File.Exists(.FileName) Then
                        Try
                            System.IO.File.Delete(.FileName)
                        Catch ex As Exception
                            .FileName = ""
                            MsgBox("无法操作选中的文件，可能文件正在使用中，请重新选择文件。" & vbCr & "错误内容：" & ex.Message, 48, "错误")
                        End Try
                    End If
                    sExcelPathWith = .FileName
                Loop
            End With
            ' The dialog is released before the slow Excel work begins, because only the chosen
            ' path is needed from here on.
            file.Dispose()
            file = Nothing

            ''导出Excel
            If fpGrid.SaveExcel(sExcelPathWith, FarPoint.Win.Spread.Model.IncludeHeaders.ColumnHeadersCustomOnly) Then blnReturn = True

            Dim sExcelPathWithout As String = ""
            Try ''导出Excel
                Try
                    ' GetObject attaches to an Excel instance that is already running.
                    ' CreateObject starts a new one only when none is found.
                    ExcelApp = GetObject("Excel.Application")
                Catch
                    Try
                        ExcelApp = CreateObject("Excel.Application")
                    Catch err As Exception
                        Call clsManageException.ManageException(err)
                        MsgBox("导出Excel文件出错，Excel文件打印格式没有正确设置，可能是由于您没有安装Excel程序。" & vbCr & "您必须安装Excel文件才能正确导出。", 48, "错误")
                    End Try
                End Try
                ExcelBook = ExcelApp.Workbooks.Open(sExcelPathWith)

                ' intIndex starts at -1 and is incremented before it is used, so the first
                ' workbook sheet maps to grid sheet 0. Workbook sheets and grid sheets are matched
                ' by position.
                Dim intIndex As Integer = -1
                For Each ExcelSheet In ExcelBook.sheets
                    ' The first sheet is remembered so it can be reselected before saving, which
                    ' makes the workbook open on it.
                    If intIndex < 0 Then ExcelSheet2 = ExcelSheet
                    intIndex += 1
                    ExcelSheet.Select()
                    ' Sheets 0 to 3 become protected input forms. Every later sheet takes the Else
                    ' branch.
                    If intIndex < 4 Then
                        ExcelSheet.UnProtect()
                        ' The whole sheet is first filled grey and locked. The loop below then
                        ' unlocks and whitens only the cells that are unlocked in the grid.
                        ExcelSheet.Cells.Select()
                        With ExcelApp.Selection.Interior
                            .ColorIndex = 15
                            .PatternColorIndex = -4105
                        End With
                        ExcelApp.Selection.Locked = True
                        For rowIndex As Integer = 0 To fpGrid.Sheets(intIndex).RowCount - 1
                            For columnIndex As Integer = 0 To fpGrid.Sheets(intIndex).ColumnCount - 1
                                If Not fpGrid.Sheets(intIndex).Cells(rowIndex, columnIndex).Locked Then
                                    ' Grid indices are zero-based and Excel's are one-based. The
                                    ' extra row offset assumes the exported header takes exactly
                                    ' one row, so grid cell (0,0) lands on Excel cell (2,1).
                                    ExcelSheet.cells(rowIndex + 2, columnIndex + 1).Select()
                                    ExcelApp.Selection.Locked = False
                                    ''可编辑的单元格颜色为：白色
                                    With ExcelApp.Selection.Interior
                                        .ColorIndex = 2
                                        .Pattern = 1
                                        .PatternColorIndex = -4105
                                    End With
                                    ''限定Excel单元格的输入类别
                                    Try
                                        ' Number cells get whole-number validation with a
                                        ' greater-or-equal test against 0, matching the error
                                        ' text. Date cells get date validation from 1901-1-1
                                        ' upward. A failure here only marks the result False and
                                        ' moves on to the next cell.
                                        If TypeOf fpGrid.Sheets(intIndex).Cells(rowIndex, columnIndex).CellType Is FarPoint.Win.Spread.CellType.NumberCellType Then
                                            With ExcelApp.Selection.Validation
                                                .Delete()
                                                .Add(Type:=1, AlertStyle:=1, Operator:=7, Formula1:="0")
                                                .IgnoreBlank = True
                                                .InCellDropdown = True
                                                .InputTitle = ""
                                                .ErrorTitle = ""
                                                .ErrorTitle = "数据错误"
                                                .InputMessage = ""
                                                .ErrorMessage = "单元格只能输入0和正整数"
                                                .IMEMode = 0
                                                .ShowInput = True
                                                .ShowError = True
                                            End With
                                        ElseIf TypeOf fpGrid.Sheets(intIndex).Cells(rowIndex, columnIndex).CellType Is FarPoint.Win.Spread.CellType.DateTimeCellType Then
                                            With ExcelApp.Selection.Validation
                                                .Delete()
                                                .Add(Type:=4, AlertStyle:=1, Operator:=7, Formula1:="1901-1-1")
                                                .IgnoreBlank = True
                                                .InCellDropdown = True
                                                .InputTitle = ""
                                                .ErrorTitle = "数据错误"
                                                .InputMessage = ""
                                                .ErrorMessage = "单元格只能输入日期"
                                                .IMEMode = 0
                                                .ShowInput = True
                                                .ShowError = True
                                            End With
                                        End If
                                    Catch ex As Exception
                                        blnReturn = False
                                    End Try
                                End If
                            Next
                        Next
                        ExcelSheet.PageSetup.PrintHeadings = False
                        ExcelSheet.PageSetup.PrintGridlines = False
                        ExcelSheet.PageSetup.BlackAndWhite = False
                        ' Excel orientation 2 is landscape and 1 is portrait. Paper size 8 is A3
                        ' and 9 is A4.
                        If bIsLandscape Then
                            ExcelSheet.PageSetup.Orientation = 2
                        Else
                            ExcelSheet.PageSetup.Orientation = 1
                        End If
                        If bIsA3 Then
                            ExcelSheet.PageSetup.PaperSize = 8
                        Else
                            ExcelSheet.PageSetup.PaperSize = 9
                        End If
                        ' A non-zero zoom is clamped to Excel's range of 10 to 400, so 5 becomes
                        ' 10 and 500 becomes 400. A zoom of 0 turns zoom off (False) so that the
                        ' fit-to-one-page-wide or fit-to-one-page-tall flags can apply.
                        If intZoom <> 0 Then
                            If intZoom < 10 Then intZoom = 10
                            If intZoom > 400 Then intZoom = 400
                            ExcelSheet.PageSetup.Zoom = intZoom
                        Else
                            ExcelSheet.PageSetup.Zoom = False
                            If bAutoScaleWidth Then ExcelSheet.PageSetup.FitToPagesWide = 1
                            If bAutoScaleHeight Then ExcelSheet.PageSetup.FitToPagesTall = 1
                        End If

                        ''重新定义分页
                        If fpGrid.Sheets(intIndex).Cells(0, 0).Note IsNot Nothing AndAlso fpGrid.Sheets(intIndex).Cells(0, 0).Note.Trim.IndexOf("@@") = 0 Then
                            Dim sColumnName As String = fpGrid.Sheets(intIndex).Cells(0, 0).Note.Trim.Substring(2)
                            If sColumnName.Trim.Length > 0 Then
                                Dim strs() As String = sColumnName.Split(",")
                                ExcelSheet.ResetAllPageBreaks()
                                Dim PageBreakCout As Integer = 2
                                For P As Integer = 0 To fpGrid.Sheets(intIndex).ColumnCount - 1
                                    If fpGrid.Sheets(intIndex).Cells(Integer.Parse(strs(1)), P).Text.Trim = strs(PageBreakCout).Trim Then
                                        ' A break added at a cell falls to the left of that cell,
                                        ' so the matching column starts a new printed page.
                                        ExcelSheet.VPageBreaks.Add(ExcelSheet.Cells(1, P + 1))
                                        PageBreakCout = PageBreakCout + 1
                                        ' Scanning stops once every listed header has been
                                        ' matched. Headers are matched strictly in order, left to
                                        ' right.
                                        If PageBreakCout > strs.Length - 1 Then Exit For
                                    End If
                                Next
                            End If
                        End If

                        ExcelSheet.Range("A1").Select()
                        ' Protection is applied last, after all formatting, because a protected
                        ' sheet would reject the lock and validation changes made above.
                        ExcelSheet.Protect(Password:="SHEET_PROTECT_PASSWORD", DrawingObjects:=True, Contents:=True, Scenarios:=True)
                        ' A value of 1 limits selection to unlocked cells, so the user can move
                        ' only between editable cells.
                        ExcelSheet.EnableSelection = 1
                    Else

                        ' On sheets after the fourth, the scan looks from grid row 25 onward for a
                        ' row marked by a page-break note. The note is cleared so that the
                        ' note-to-formula pass below does not write the marker into the sheet.
                        Dim intStartRow As Integer = 0
                        For intRow As Integer = 25 To fpGrid.Sheets(intIndex).RowCount - 1
                            If fpGrid.Sheets(intIndex).Cells(intRow, 0).Note = "$分页符$" Then
                                intStartRow = intRow
                                fpGrid.Sheets(intIndex).Cells(intRow, 0).Note = ""
                                Exit For
                            End If
                        Next


                        ''重新定义分页
                        If intStartRow > 0 Then
                            ExcelSheet.cells(intStartRow + 2, fpGrid.Sheets(intIndex).ColumnCount).Select()
                            ' The marked grid row maps to Excel row intStartRow+2, so that row
                            ' begins a new page. The page setup that follows is applied only when
                            ' such a marker was found.
                            ExcelSheet.HPageBreaks.Add(ExcelSheet.Cells(intStartRow + 2, 1))

                            With ExcelSheet.PageSetup
                                .PrintTitleRows = ""
                                .PrintTitleColumns = ""
                            End With
                            ExcelSheet.PageSetup.PrintArea = ""
                            With ExcelSheet.PageSetup
                                .LeftHeader = ""
                                .CenterHeader = ""
                                .RightHeader = ""
                                .LeftFooter = ""
                                .CenterFooter = ""
                                .RightFooter = ""
                                .LeftMargin = ExcelApp.InchesToPoints(0)
                                .RightMargin = ExcelApp.InchesToPoints(0)
                                .TopMargin = ExcelApp.InchesToPoints(0)
                                .BottomMargin = ExcelApp.InchesToPoints(0)
                                .HeaderMargin = ExcelApp.InchesToPoints(0)
                                .FooterMargin = ExcelApp.InchesToPoints(0)
                                .PrintHeadings = False
                                .PrintGridlines = False
                                ' -4142 turns off the printing of comments. The block as a whole
                                ' sets zero margins, landscape, A4 and a fixed 55% zoom.
                                .PrintComments = -4142
                                .CenterHorizontally = False
                                .CenterVertically = False
                                .Orientation = 2
                                .Draft = False
                                .PaperSize = 9
                                .FirstPageNumber = 1
                                .Order = 2
                                .BlackAndWhite = False
                                .Zoom = 55
                                .PrintErrors = 0
                            End With
                        End If
                        Dim ft As New FarPoint.Win.Spread.CellType.GeneralCellType
                        For intRow As Integer = 0 To fpGrid.Sheets(intIndex).RowCount - 1
                            For intCol As Integer = 0 To fpGrid.Sheets(intIndex).ColumnCount - 1
                                ' Any other non-empty note is treated as an R1C1 formula and
                                ' written into the matching Excel cell. The grid cell's type is
                                ' switched to general as a side effect, which changes the caller's
                                ' grid.
                                If fpGrid.Sheets(intIndex).Cells(intRow, intCol).Note IsNot Nothing AndAlso fpGrid.Sheets(intIndex).Cells(intRow, intCol).Note.Length > 0 Then
                                    fpGrid.Sheets(intIndex).Cells(intRow, intCol).CellType = ft
                                    ExcelSheet.cells(intRow + 2, intCol + 1).FormulaR1C1 = fpGrid.Sheets(intIndex).Cells(intRow, intCol).Note
                                End If
                            Next
                        Next

                        ' These helper sheets are hidden once filled, so only the protected sheets
                        ' remain visible.
                        ExcelSheet.Visible = False
                    End If
                Next
                If ExcelSheet2 IsNot Nothing Then ExcelSheet2.Select()
                ' The workbook is saved in place to the path chosen earlier. That is why Finally
                ' closes it with False, discarding nothing that still matters.
                ExcelBook.Save()
            Catch err As Exception
                Call clsManageException.ManageException(err)
                blnReturn = False
            Finally
                If Not ExcelBook Is Nothing Then
                    ExcelBook.Close(False)
                    ExcelBook = Nothing
                End If
                If Not ExcelRange Is Nothing Then
                    ExcelRange.Close()
                    ExcelRange = Nothing
                End If
                If Not ExcelApp Is Nothing Then
                    ' Alerts are turned off before Quit so that Excel shows no prompt while it
                    ' closes.
                    ExcelApp.DisplayAlerts = False
                    ExcelApp.Quit()
                    ExcelApp = Nothing
                End If
            End Try
            If sExcelPathWithout.Trim.Length > 0 Then IO.File.Delete(sExcelPathWithout)
        Catch ex As Exception
            blnReturn = False
            MessageBox.Show("提示：操作失败，请重试或与管理员联系。", "提示信息")
            Call clsManageException.ManageException(ex)
        End Try
        Return blnReturn
    End Function

#End Region

End Class
End Namespace

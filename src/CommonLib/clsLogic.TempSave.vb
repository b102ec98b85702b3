' Exports an FpSpread grid to an .xls file, then drives Excel through late-bound COM to set print
' layout, optional vertical page breaks and the sheet name. The path comes from the caller or from
' a save dialog that repeats until a usable file is chosen. When sFileName is given, the formatted
' sheet is either appended to that existing workbook or the whole export is copied there, and the
' temporary export is deleted once Excel has closed it. TempSave is the same call with an empty
' sheet name.
Imports DataAcc
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Namespace CommonLib
Partial Public Class clsLogic


#Region "临时存储表格内容到Excel文件"


    ''' <summary>
    ''' Returns True once SaveExcel writes the file; errors in the Excel formatting block are logged
    ''' but leave the result True. Cancelling the dialog exits with the default False.
    ''' </summary>
    Public Function TempSave2(ByVal fpGrid As FpSpread, Optional ByVal sPath As String = _
        "", Optional ByVal bIsLandscape As Boolean = False, Optional ByVal bIsA3 As Boolean = _
        False, Optional ByVal intZoom As Integer = 0, Optional ByVal bAutoScaleWidth As Boolean = _
        False, Optional ByVal bAutoScaleHeight As Boolean = False, Optional ByVal sFileName As String = "", _
        Optional ByVal sSheetName As String = "") As Boolean
        ' Declared as Object so Excel is used through late-bound COM calls; the Finally block
        ' closes these and quits Excel.
        Dim xlApp As Object
        Dim xlBook As Object
        Dim xlBook2 As Object
        '页面设置
        Dim bReturnValue As Boolean = False
        Try
            Dim savDialog As SaveFileDialog
            Dim sFilePath As String = sPath
            Dim ii As Integer
            Dim ee As Exception
            If sFilePath.Trim = "" Then
                savDialog = New SaveFileDialog
                With savDialog
                    .DefaultExt = ".xls"
                    .Filter = "*.xls|*.xls"
                    .CheckPathExists = True
                    .Title = "导出Excel"
                    ' An existing file that cannot be deleted has its name cleared, so sFilePath
                    ' stays empty and the dialog opens again.
                    Do Until sFilePath.Trim <> ""
                        If .ShowDialog() <> DialogResult.OK Then
                            Exit Function
                        End If
                        If IO.File.Exists(.FileName) Then
                            Try
                                '删除已有的文件
                                IO.File.Delete(.FileName)
                            Catch ee
                                .FileName = ""
                                MsgBox("无法操作选中的文件，可能文件正在使用中，请重新选择文件。" + Chr(13) + "错误内容：" + ee.Message, MsgBoxStyle.Exclamation, "错误")
                            End Try
                        End If
                        sFilePath = .FileName
                    Loop
                End With
                savDialog.Dispose()
                savDialog = Nothing
            End If
            ' BothCustomOnly writes the grid's custom row and column headers into the file along
            ' with the cells.
            If fpGrid.SaveExcel(sFilePath, IncludeHeaders.BothCustomOnly) Then
                bReturnValue = True
            End If

            Dim sPath1 As String = ""
            Dim sPath2 As String
            Try
                Try
                    ' GetObject attaches to a running Excel, otherwise CreateObject starts one; if
                    ' both fail, xlApp stays Nothing and the Open call below throws into the ex3
                    ' handler.
                    xlApp = GetObject("Excel.Application")
                Catch
                    Try
                        xlApp = CreateObject("Excel.Application")
                    Catch ex2 As Exception
                        clsManageException.ManageException(ex2)
                        MsgBox("导出Excel文件出错，Excel文件打印格式没有正确设置，可能是由于您没有安装Excel程序。" + Chr(13) + "您必须安装Excel文件才能正确导出。", MsgBoxStyle.Exclamation, "错误")
                    End Try
                End Try
                xlBook = xlApp.Workbooks().Open(sFilePath)
                xlBook.ActiveSheet.Unprotect()
                '设置页面表头
                xlBook.ActiveSheet.PageSetup.PrintHeadings = False
                '去掉网格线
                xlBook.ActiveSheet.PageSetup.PrintGridlines = False
                '去掉黑色背景
                xlBook.ActiveSheet.PageSetup.BlackAndWhite = False
                If bIsLandscape = True Then
                    '横向
                    xlBook.ActiveSheet.PageSetup.Orientation = 2
                Else
                    '纵向
                    xlBook.ActiveSheet.PageSetup.Orientation = 1
                End If
                If bIsA3 = True Then
                    'A3页面
                    xlBook.ActiveSheet.PageSetup.PaperSize = 8
                Else
                    xlBook.ActiveSheet.PageSetup.PaperSize = 9
                End If
                '缩放
                If intZoom <> 0 Then
                    ' An explicit zoom is clamped to 10..400, so 5 becomes 10 and 500 becomes 400.
                    If intZoom < 10 Then
                        intZoom = 10
                    End If
                    If intZoom > 400 Then
                        intZoom = 400
                    End If
                    xlBook.ActiveSheet.PageSetup.Zoom = intZoom
                Else
                    ' With zoom zero, Zoom is set to False, so the FitToPagesWide and
                    ' FitToPagesTall settings take effect, each set to one page only when its flag
                    ' is on.
                    xlBook.ActiveSheet.PageSetup.Zoom = False
                    If bAutoScaleWidth Then
                        xlBook.ActiveSheet.PageSetup.FitToPagesWide = 1
                    End If
                    If bAutoScaleHeight Then
                        xlBook.ActiveSheet.PageSetup.FitToPagesTall = 1
                    End If
                End If
                Dim sPageBreak As String
                ' A page-break spec is read from the note of grid cell (0,0) when it starts with
                ' "@@": field 1 is a grid row and fields 2 onward are texts matched in column
                ' order, e.g. "@@x,3,A,B" scans row 3 and breaks before the first column reading
                ' "A", then the next reading "B".
                If fpGrid.ActiveSheet.Cells(0, 0).Note.Trim().IndexOf("@@") = 0 Then
                    sPageBreak = fpGrid.ActiveSheet.Cells(0, 0).Note.Trim().Substring(2)
                    If sPageBreak.Trim().Length > 0 Then
                        Dim arrPoint As String() = sPageBreak.Split(",")
                        xlBook.ActiveSheet.ResetAllPageBreaks()
                        Dim iIndex As Integer = 2
                        For ii = 0 To fpGrid.ActiveSheet.ColumnCount - 1
                            If fpGrid.ActiveSheet.Cells(Integer.Parse(arrPoint(1)), ii).Text.Trim() = arrPoint(iIndex).Trim Then
                                ' Excel cells are 1-based, so grid column ii is Excel column ii+1
                                ' and the break falls to its left.
                                xlBook.ActiveSheet.VPageBreaks().Add(xlBook.ActiveSheet.Cells(1, ii + 1))
                                iIndex = iIndex + 1
                                If iIndex > arrPoint.Length - 1 Then
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If

                '设置Sheet名称
                If sSheetName.Trim.Length > 0 Then
                    xlBook.ActiveSheet.Name = sSheetName
                Else
                    ' With no sheet name given, the file name up to its first dot is used. Names
                    ' over 31 characters become the first 23, "__", then the last 6, so a
                    ' 40-character name keeps characters 1–23 and 35–40.
                    sPath2 = System.IO.Path.GetFileName(sFilePath)
                    If sPath2.IndexOf(".") <> -1 Then
                        sPath2 = sPath2.Split(".")(0)
                    End If
                    'Sheet名称最长为31个字符。
                    If sPath2.Length > 31 Then
                        sPath2 = sPath2.Substring(0, 23) + "__" + Right(sPath2, 6)
                    End If
                    xlBook.ActiveSheet.Name = sPath2.Replace("：", "")
                End If
                '保存
                xlBook.Save()

                ' An existing target workbook first loses any sheet with the same name. The loop
                ' runs backward so deletions do not shift sheets not yet visited, and alerts are
                ' off to skip the delete prompt. The formatted cells are then pasted into a new
                ' last sheet.
                If IO.File.Exists(sFileName) Then

                    xlBook2 = xlApp.Workbooks().Open(sFileName)
                    xlApp.DisplayAlerts = False
                    Dim ii2 As Integer
                    For ii2 = xlBook2.Sheets.Count To 1 Step -1
                        If xlBook2.Sheets(ii2).Name = xlBook.ActiveSheet.Name Then
                            xlBook2.Sheets(ii2).Delete()
                        End If
                    Next
                    xlApp.DisplayAlerts = True

                    xlBook.ActiveSheet.Cells.Copy()
                    With xlBook2.Sheets().Add(After:=xlBook2.Sheets(xlBook2.Sheets().Count))
                        .Paste()
                        .Name = xlBook.ActiveSheet.Name
                    End With

                    xlBook.Save()
                    xlBook2.Save()

                    sPath1 = sFilePath
                    ' Exit Try skips the File.Copy branch but still runs the Finally cleanup.
                    Exit Try
                End If

                ' A target that does not exist yet receives a copy of the whole export, and the
                ' temporary export is marked for deletion. With no target name, the export at
                ' sFilePath is kept as the result.
                If sFileName.Trim.Length > 0 Then
                    System.IO.File.Copy(sFilePath, sFileName)
                    sPath1 = sFilePath
                End If

            Catch ex3 As Exception
                clsManageException.ManageException(ex3)
            Finally
                If Not (xlBook Is Nothing) Then
                    xlBook.Close()
                    xlBook = Nothing
                End If
                If Not (xlBook2 Is Nothing) Then
                    xlBook2.Close()
                    xlBook2 = Nothing
                End If
                If Not (xlApp Is Nothing) Then
                    ' Alerts are turned off so Quit does not stop on a save prompt.
                    xlApp.DisplayAlerts = False
                    xlApp.Quit()
                    xlApp = Nothing
                End If
            End Try
            ' Deletion waits until the workbooks are closed, since an open workbook keeps the file
            ' locked.
            If sPath1.Trim.Length > 0 Then
                System.IO.File.Delete(sPath1)
            End If
        Catch ex As Exception

            ' Only failures outside the Excel block reach here, such as dialog errors or the final
            ' delete.
            bReturnValue = False
            MessageBox.Show("提示：操作失败，请重试或与管理员联系。", "提示信息")
            clsManageException.ManageException(ex)
        End Try
        Return bReturnValue
    End Function
    '临时存储表格内容到Excel文件
    Public Function TempSave(ByVal fpGrid As FpSpread, Optional ByVal sPath As String = _
    "", Optional ByVal bIsLandscape As Boolean = False, Optional ByVal bIsA3 As Boolean = _
    False, Optional ByVal intZoom As Integer = 0, Optional ByVal bAutoScaleWidth As Boolean = _
    False, Optional ByVal bAutoScaleHeight As Boolean = False, Optional ByVal sFileName As String = "") As Boolean
        ' An empty sheet name makes the sheet take its name from the file.
        Return TempSave2(fpGrid, sPath, bIsLandscape, bIsA3, intZoom, bAutoScaleWidth, bAutoScaleHeight, sFileName, "")
    End Function

#End Region
End Class
End Namespace

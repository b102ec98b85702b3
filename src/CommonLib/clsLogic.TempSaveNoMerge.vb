' Exports a FarPoint Spread grid to an .xls file, asking for a path in a save dialog when none is
' given, then reopens the file through late-bound Excel automation to apply print settings:
' orientation, A3 or A4 paper, zoom or fit-to-page, and optional vertical page breaks described by
' a note in the grid's first cell. When sFileName is given, the formatted sheet is either pasted
' into that existing workbook, replacing a sheet of the same name, or copied there as a new file,
' and the intermediate export is then deleted. The Excel objects are closed and Excel is quit in a
' Finally block before that deletion. The Boolean result reports whether the grid save succeeded,
' and errors in the Excel stage are passed to clsManageException without changing it.
Imports System.Data.SqlClient
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Windows.Forms

Imports MessageTip

Namespace CommonLib
Partial Public Class clsLogic

#Region "本地保存"
    ''' <summary>
    ''' 保存数据到 Excel 文档中
    ''' 将Grid内容另存到本地的临时文件里
    ''' </summary>
    ''' <param name="fpGrid">Grid容器</param>
    ''' <param name="sPath">文件路径</param>
    ''' <param name="bIsLandscape">是否横向打印</param>
    ''' <param name="bIsA3">是否设置纸张大小为A3</param>
    ''' <param name="intZoom">缩放百分比</param>
    ''' <param name="bAutoScaleWidth">自动缩放为一页宽</param>
    ''' <param name="bAutoScaleHeight"> 自动缩放为一页高</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TempSaveNoMerge(ByVal fpGrid As FarPoint.Win.Spread.FpSpread, Optional ByVal sPath As String = "", Optional ByVal bIsLandscape As Boolean = False, Optional ByVal bIsA3 As Boolean = False, Optional ByVal intZoom As Integer = 0, Optional ByVal bAutoScaleWidth As Boolean = False, Optional ByVal bAutoScaleHeight As Boolean = False, Optional ByVal sFileName As String = "") As Boolean
        Dim bReturn As Boolean = False
        Try
            Dim sSavePath As String = sPath
            Dim dlg As SaveFileDialog
            Dim sTempFile As String
            If sSavePath.Trim() = "" Then
                dlg = New SaveFileDialog
                With dlg
                    .DefaultExt = ".xls"
                    .Filter = "*.xls|*.xls"
                    .CheckPathExists = True
                    .Title = "导出Excel"
                    ' Loops until a usable name is chosen: cancelling returns False, and when an
                    ' existing file cannot be deleted the name is cleared so the dialog opens
                    ' again.
                    While sSavePath.Trim() = ""
                        If Not (dlg.ShowDialog() = DialogResult.OK) Then
                            Return False
                        End If
                        If File.Exists(dlg.FileName) Then
                            Try
                                File.Delete(dlg.FileName)
                            Catch ex As Exception
                                dlg.FileName = ""
                                MsgBox("无法操作选中的文件，可能文件正在使用中，请重新选择文件。" & vbCr & "错误内容：" & ex.Message, MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "错误")
                            End Try
                        End If
                        sSavePath = dlg.FileName
                    End While
                End With
                dlg.Dispose()
                dlg = Nothing
            End If
            ' A False result leaves bReturn False, but the Excel steps below still run on this
            ' path.
            If fpGrid.SaveExcel(sSavePath, FarPoint.Win.Spread.Model.IncludeHeaders.ColumnHeadersCustomOnly) Then
                bReturn = True
            End If
            ' sTempFile names the file to delete at the end; it stays empty when the export at
            ' sSavePath is itself the final output.
            sTempFile = ""
            Dim AppEX As Object
            Dim workBook As Object
            Dim finalWorkbook As Object
            Try
                Try
                    ' 如果已经打开名为"Excel.Application"的应用程序，则使用 GetObject 函数获取现有实例。
                    AppEX = GetObject("Excel.Application")
                Catch
                    Try
                        ' 如果没有使用"Excel.Application"，则运行一个新的实例
                        AppEX = CreateObject("Excel.Application", "")
                    Catch ex1 As Exception
                        ' If Excel cannot be started, AppEX stays Nothing, so the Workbooks call
                        ' below raises into the handler further down and the file keeps no print
                        ' settings.
                        clsManageException.ManageException(ex1)
                        MsgBox("导出Excel文件出错，Excel文件打印格式没有正确设置，可能是由于您没有安装Excel程序。" & vbCr & "您必须安装Excel文件才能正确导出。", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "错误")
                    End Try
                End Try

                ' Every setting below applies only to the active sheet of the exported workbook.
                workBook = AppEX.Workbooks.Open(sSavePath)

                '取消工作表保护
                workBook.ActiveSheet.Unprotect()

                '将打印行列号设为否
                workBook.ActiveSheet.PageSetup.PrintHeadings = False

                '将打印网格线置为否
                workBook.ActiveSheet.PageSetup.PrintGridlines = False

                workBook.ActiveSheet.PageSetup.BlackAndWhite = False

                If bIsLandscape Then
                    '横向打印
                    workBook.ActiveSheet.PageSetup.Orientation = 2
                Else
                    '纵向打印
                    workBook.ActiveSheet.PageSetup.Orientation = 1
                End If

                If bIsA3 Then
                    '设置纸张大小A3
                    workBook.ActiveSheet.PageSetup.PaperSize = 8
                Else
                    '设置纸张大小A4
                    workBook.ActiveSheet.PageSetup.PaperSize = 9
                End If

                ' A nonzero zoom is clamped to 10..400, so 5 becomes 10 and 500 becomes 400; zero
                ' selects fit-to-page scaling instead.
                If intZoom <> 0 Then
                    If intZoom < 10 Then
                        intZoom = 10
                    End If
                    If intZoom > 400 Then
                        intZoom = 400
                    End If
                    '将工作表打印缩放页面百分比设为用户自定义值
                    workBook.ActiveSheet.PageSetup.Zoom = intZoom
                Else
                    '将工作表打印缩放页面百分比设为否
                    workBook.ActiveSheet.PageSetup.Zoom = False

                    '将工作表按页宽设为1
                    If bAutoScaleWidth Then
                        ' Zoom was set to False above, which Excel needs before FitToPages values
                        ' take effect.
                        workBook.ActiveSheet.PageSetup.FitToPagesWide() = 1
                    End If

                    '将工作表按页高设为1
                    If bAutoScaleHeight Then
                        workBook.ActiveSheet.PageSetup.FitToPagesTall() = 1
                    End If
                End If

                '自动分页
                If fpGrid.ActiveSheet.Cells(0, 0).Note.Trim().IndexOf("@@") = 0 Then
                    Dim arrSlice() As String
                    ' The text after "@@" is a comma list: item 1 is a grid row index, and items 2
                    ' onward are cell texts to look for in that row; item 0 is not read. For
                    ' example, "@@x,3,Qty,Total" breaks before the first column whose row 3 text
                    ' is Qty, then before the next column to its right reading Total.
                    Dim sValue As String = fpGrid.ActiveSheet.Cells(0, 0).Note.Trim().Substring(2)
                    If sValue.Trim().Length > 0 Then
                        arrSlice = sValue.Split(",")
                        ' Existing breaks are cleared, so only the breaks from the note remain.
                        workBook.ActiveSheet.ResetAllPageBreaks()
                        Dim j As Integer = 2
                        For index As Integer = 0 To fpGrid.ActiveSheet.ColumnCount - 1
                            ' Labels are matched in order, so each is found only to the right of
                            ' the previous match; the break goes before Excel column index+1
                            ' because Excel columns are 1-based while grid columns start at 0.
                            If fpGrid.ActiveSheet.Cells(Integer.Parse(arrSlice(1)), index).Text.Trim() = arrSlice(j).Trim() Then
                                workBook.ActiveSheet.VPageBreaks.Add(workBook.ActiveSheet.Cells(1, index + 1))
                                j = j + 1
                                If j > arrSlice.Length - 1 Then
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
                '保存工作表
                workBook.Save()

                ' An existing target workbook gets the formatted sheet merged in rather than
                ' overwritten.
                If File.Exists(sFileName) Then
                    finalWorkbook = AppEX.Workbooks.Open(sFileName)
                    AppEX.DisplayAlerts = False
                    ' Runs from the last sheet down because each Delete shifts the indices after
                    ' it; alerts are off so Excel does not ask to confirm the deletion.
                    For intIndex As Integer = finalWorkbook.Sheets.Count To 1 Step -1
                        If finalWorkbook.Sheets(intIndex).Name = workBook.ActiveSheet.Name Then
                            finalWorkbook.Sheets(intIndex).Delete()
                        End If
                    Next
                    AppEX.DisplayAlerts = True
                    workBook.ActiveSheet.Cells.Copy()
                    ' The same-named sheet had to be deleted first because sheet names must be
                    ' unique in a workbook, otherwise the rename below fails; the cells travel
                    ' through the clipboard into the newly added sheet.
                    With finalWorkbook.Sheets.Add
                        .Paste()
                        .Name = workBook.ActiveSheet.Name
                    End With
                    workBook.Save()
                    finalWorkbook.Save()
                    ' The export has now been merged, so it is marked for deletion.
                    sTempFile = sSavePath
                Else
                    ' A target path that does not exist yet receives a plain file copy; an empty
                    ' sFileName keeps the export as the result.
                    If sFileName.Trim().Length > 0 Then
                        File.Copy(sSavePath, sFileName)
                        sTempFile = sSavePath
                    End If
                End If
            Catch ex3 As Exception
                clsManageException.ManageException(ex3)
            Finally
                ' Runs even after a failure: both workbooks are closed and Excel is quit with
                ' alerts off, so no save prompt blocks it.
                If Not workBook Is Nothing Then
                    workBook.Close()
                    workBook = Nothing
                End If
                If Not finalWorkbook Is Nothing Then
                    finalWorkbook.Close()
                    finalWorkbook = Nothing
                End If
                If Not AppEX Is Nothing Then
                    AppEX.DisplayAlerts = False
                    AppEX.Quit()
                    AppEX = Nothing
                End If
            End Try
            ' The intermediate file is deleted only here, after Excel has quit and released it.
            If sTempFile.Trim().Length > 0 Then
                File.Delete(sTempFile)
            End If
        Catch ex4 As Exception
            ' Failures outside the Excel stage, such as in the dialog, SaveExcel or the final
            ' delete, report False.
            bReturn = False
            System.Windows.Forms.MessageBox.Show("提示：操作失败，请重试或与管理员联系。", "提示信息")
            clsManageException.ManageException(ex4)
        End Try
        Return bReturn
    End Function
#End Region

End Class
End Namespace

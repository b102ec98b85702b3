' Moves FarPoint Spread grid contents to and from files, binds data to sheet columns described by
' FIELDSNAMECODE arrays, checks text box input, and prints a grid. Exports ask for a path through
' a save dialog when none is given, then call the grid's SaveExcel. The HTML exports first write a
' temporary .xls and then drive Excel through late-bound COM to save it again with SaveAs. Most
' failures go to clsManageException.ManageException and come back as False rather than being
' rethrown. Two structures hold search results: a sheet index paired with row lists per data type.
Imports Microsoft.VisualBasic
Imports System
Imports System.Security.Cryptography
Imports System.IO

Imports DataAcc
Imports System.Data
Imports System.Web

Imports Microsoft.Win32
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.CellType


Imports CommonLib.clsLogic


Namespace CommonLib
Partial Public Class clsLogic

    ''' <summary>
    ''' Writes fpGrid to an .xls file, passing the ColumnHeadersCustomOnly header option to
    ''' SaveExcel. A blank or whitespace-only sPath opens a SaveFileDialog; cancelling leaves the
    ''' function with its default False. A Nothing sPath throws at Trim inside the Try and is
    ''' handled as a failure.
    ''' </summary>
    Public Function ExportExcelIncluderColumnHeader(ByVal fpGrid As FarPoint.Win.Spread.FpSpread, Optional ByVal sPath As String = "") As Boolean
        Dim ret As Boolean = False
        Try
            Select Case sPath.Trim
                Case Is = ""
                    Dim dlg As New SaveFileDialog
                    With dlg
                        .DefaultExt = ".xls"
                        .Filter = "*.xls|*.xls"
                        .CheckPathExists = True
                        .Title = "导出Excel"
                        ' Exit Function returns the function's implicit result, which is False
                        ' here, so a cancel looks the same to the caller as a failed save.
                        If Not (.ShowDialog = DialogResult.OK) Then Exit Function
                        sPath = .FileName
                    End With
                    dlg.Dispose()
                    dlg = Nothing
            End Select

            '如果文件已经存在，删除文件
            If System.IO.File.Exists(sPath) Then
                ' A read-only or locked file makes Delete throw, so the Catch shows the message
                ' box and the function returns False before anything is written.
                System.IO.File.Delete(sPath)
            End If

            ' ret turns True only when SaveExcel reports success; a plain False from SaveExcel
            ' returns False without the message box shown by the Catch.
            If fpGrid.SaveExcel(sPath, FarPoint.Win.Spread.Model.IncludeHeaders.ColumnHeadersCustomOnly) Then ret = True

        Catch ex As Exception
            ret = False
            ' This is the only export path in the file that shows a generic failure message from
            ' its Catch; OpenExcel below reports errors only to the exception handler.
            MessageBox.Show("提示：操作失败，请重试或与管理员联系。", "提示信息")
            Call clsManageException.ManageException(ex)
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Fills fpGrid with cell values from an .xls file, read through a separate spread. A path that
    ''' does not exist, or a file the spread cannot open, returns False and leaves the grid as it was.
    ''' </summary>
    Public Function OpenExcel(ByVal fpGrid As FarPoint.Win.Spread.FpSpread, Optional ByVal sPath As String = "") As Boolean
        Dim ret As Boolean = False
        Try
            Select Case sPath.Trim
                Case Is = ""

                    Dim dlg As New System.Windows.Forms.OpenFileDialog()
                    With dlg
                        .DefaultExt = ".xls"
                        .Filter = "*.xls|*.xls"
                        .CheckPathExists = True
                        .CheckFileExists = True
                        .Title = "打开Excell文件"
                        If Not (.ShowDialog = DialogResult.OK) Then Exit Function
                        sPath = .FileName
                    End With
                    dlg.Dispose()
                    dlg = Nothing
            End Select

            '如果文件存在
            If IO.File.Exists(sPath) Then
                ' The file is opened into a throwaway spread instead of fpGrid, so fpGrid keeps
                ' its own sheets, formatting and bindings and receives values only.
                Dim fp As New FarPoint.Win.Spread.FpSpread


                If Not (fp.OpenExcel(sPath)) Then
                    ret = False
                    fp.Dispose()
                    Return ret
                End If

                With fpGrid
                    Dim nCol As Integer
                    Dim nRow As Integer
                    Dim nSheet As Integer
                    ' The loop bounds come from fpGrid, not from the file. For example, if
                    ' fpGrid's sheet 0 has 10 rows and 3 columns, only that 10 x 3 block is copied
                    ' from the file's sheet 0, by position.
                    For nSheet = 0 To .Sheets.Count - 1
                        With .Sheets(nSheet)
                            For nRow = 0 To .RowCount - 1
                                For nCol = 0 To .ColumnCount - 1
                                    .Cells(nRow, nCol).Value = fp.Sheets(nSheet).Cells(nRow, nCol).Value
                                Next
                            Next
                        End With
                    Next
                End With

                fp.Dispose()
                fp = Nothing

                ret = True
            End If

        Catch ex As Exception
            ret = False
            ' Unlike the Excel export, no message is shown here; the caller sees only the False
            ' result.
            Call clsManageException.ManageException(ex)
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' 保存Excel文件
    ''' </summary>
    Public Function SaveExcelggg(ByVal fpGrid As FarPoint.Win.Spread.FpSpread, ByVal sPath As String) As Boolean

    End Function

    ''' <summary>
    ''' Saves fpGrid through a save dialog for .mht names, a temporary .xls, and Excel automation.
    ''' It returns True only after Excel's SaveAs finishes. A cancelled dialog, a failed SaveExcel,
    ''' or any Excel error gives False.
    ''' </summary>
    Public Function ExportHTML(ByVal fpGrid As FarPoint.Win.Spread.FpSpread) As Boolean

        Dim appExcel As Object

        Const xlWebArchive As Integer = 44        '导出网页的类型号 （后缀 .mht）

        Dim wkBook As Object
        Dim sSaveToFileName As String = ""       '保存的文件
        Dim sTmpFile As String = ""				    '用于保存的临时文件

        Dim dlg As New SaveFileDialog
        With dlg
            .DefaultExt = ".mht"
            .Filter = "*.mht|*.mht"
            .CheckPathExists = True
            .Title = "导出为网页文件(.mht)"
            If .ShowDialog = DialogResult.OK Then
                sSaveToFileName = .FileName
            End If
        End With
        dlg.Dispose()
        dlg = Nothing

        ' Len of an empty string is 0, and Nothing compares as 0 for an Integer, so a cancelled
        ' dialog (name still "") returns False here.
        If Len(sSaveToFileName) = Nothing Then
            Return False
        End If

        ' GetTempFileName creates a zero-byte file with a unique name. Deleting it keeps the name
        ' but leaves no file, so SaveExcel creates the .xls itself at that path.
        sTmpFile = System.IO.Path.GetTempFileName()			'获取临时文件
        System.IO.File.Delete(sTmpFile)			        '删除刚建立的空文件

        '先保存为普通的Excel文件
        Try
            If Not fpGrid.SaveExcel(sTmpFile) Then
                MsgBox("无法保存文件！", vbExclamation + vbOKOnly, "错误")
                Return False
            End If
        Catch ex As Exception
            Call clsManageException.ManageException(ex)
            Return False
        End Try

        Try
            Try
                ' If GetObject throws, the Catch falls back to CreateObject to start a new Excel
                ' instance.
                appExcel = GetObject("Excel.Application")
            Catch
                Try
                    appExcel = CreateObject("Excel.Application")
                Catch ex As Exception
                    Call clsManageException.ManageException(ex)
                    ' After this message appExcel is still Nothing. The late-bound call on the
                    ' next line then throws, the outer Catch logs it, and the function reaches its
                    ' end and returns its default False.
                    MsgBox("导出html文件出错，可能是由于您没有安装Excel程序。" & Chr(13) & "您必须安装Excel文件才能正确导出。", vbExclamation + vbOKOnly, "错误")
                End Try
            End Try

            ' appExcel and wkBook are declared As Object, so Workbooks.Open, SaveAs, Close and
            ' Quit are resolved at run time; a misspelled member fails only when it is called.
            wkBook = appExcel.Workbooks.Open(sTmpFile)

            wkBook.SaveAs(Filename:=sSaveToFileName, FileFormat:=xlWebArchive, CreateBackup:=False)

            ' Return inside Try still runs the Finally, so the workbook is closed and Excel quit
            ' on success as well as on failure.
            Return True
        Catch ex As Exception
            Call clsManageException.ManageException(ex)
        Finally
            ' The workbook is closed before Quit. Both checks guard against Nothing because either
            ' object may never have been assigned when an earlier step threw.
            If Not wkBook Is Nothing Then
                wkBook.Close()                         '关闭保存
                wkBook = Nothing
            End If
            If Not appExcel Is Nothing Then
                appExcel.Quit()                        '关闭Excel
                appExcel = Nothing
            End If
        End Try
    End Function


    ''' <summary>
    ''' Follows the same steps as ExportHTML, with three differences: the dialog asks for .htm,
    ''' SaveExcel includes custom column headers, and SaveAs also passes ReadOnlyRecommended False.
    ''' The saved format comes from the xlWebArchive constant, not from the .htm extension.
    ''' </summary>
    Public Function ExportHTMLIncludeColumnHeader(ByVal fpGrid As FarPoint.Win.Spread.FpSpread) As Boolean

        Dim appExcel As Object

        Const xlWebArchive As Integer = 44        '导出网页的类型号 （后缀 .mht）

        Dim wkBook As Object
        Dim sSaveToFileName As String = ""       '保存的文件
        Dim sTmpFile As String = ""				    '用于保存的临时文件

        Dim dlg As New SaveFileDialog
        With dlg
            .DefaultExt = ".htm"
            .Filter = "*.htm|*.htm"
            .CheckPathExists = True
            .Title = "导出为网页文件(.htm)"
            If .ShowDialog = DialogResult.OK Then
                sSaveToFileName = .FileName
            End If
        End With
        dlg.Dispose()
        dlg = Nothing

        ' A cancelled dialog leaves the name empty; Len returns 0, which equals Nothing as an
        ' Integer, so this returns False.
        If Len(sSaveToFileName) = Nothing Then
            Return False
        End If

        sTmpFile = System.IO.Path.GetTempFileName()			'获取临时文件
        System.IO.File.Delete(sTmpFile)			        '删除刚建立的空文件

        '先保存为普通的Excel文件
        Try
            If Not fpGrid.SaveExcel(sTmpFile, FarPoint.Win.Spread.Model.IncludeHeaders.ColumnHeadersCustomOnly) Then
                MsgBox("无法保存文件！", vbExclamation + vbOKOnly, "错误")
                Return False
            End If
        Catch ex As Exception
            Call clsManageException.ManageException(ex)
            Return False
        End Try

        Try
            Try
                appExcel = GetObject("Excel.Application")
            Catch
                Try
                    appExcel = CreateObject("Excel.Application")
                Catch ex As Exception
                    Call clsManageException.ManageException(ex)
                    MsgBox("导出html文件出错，可能是由于您没有安装Excel程序。" & Chr(13) & "您必须安装Excel文件才能正确导出。", vbExclamation + vbOKOnly, "错误")
                End Try
            End Try

            wkBook = appExcel.Workbooks.Open(sTmpFile)

            wkBook.SaveAs(Filename:=sSaveToFileName, FileFormat:=xlWebArchive, ReadOnlyRecommended:=False, CreateBackup:=False)

            Return True
        Catch ex As Exception
            Call clsManageException.ManageException(ex)
        Finally
            If Not wkBook Is Nothing Then
                wkBook.Close()                         '关闭保存
                wkBook = Nothing
            End If
            If Not appExcel Is Nothing Then
                appExcel.Quit()                        '关闭Excel
                appExcel = Nothing
            End If
        End Try
    End Function


    ''' <summary>
    ''' Shapes FpSheet to exactly Fields.Length columns and maps column i to data field
    ''' Fields(i).CODE before the data source is set. Labels, widths, locking, auto sort and
    ''' alignment are applied after binding.
    ''' </summary>
    Public Overloads Sub BindGrid(ByVal dt As DataTable, ByRef FpSheet As FarPoint.Win.Spread.SheetView, ByVal Fields() As FIELDSNAMECODE, Optional ByVal bEditAble As Boolean = False)
        '*****************GridViewer***********************
        '绑定数据
        '*************************************************

        Dim i, j As Integer

        With FpSheet
            .ColumnCount = Fields.Length

            For i = 0 To Fields.Length - 1
                .Columns(i).DataField = Fields(i).CODE    '绑定数据字段
            Next
            ' With a Nothing table, the source is cleared and RowCount is set to 0 so rows from an
            ' earlier binding do not stay on screen; the columns are still shaped and labelled
            ' below.
            If Not IsNothing(dt) Then
                With dt.DefaultView
                    ' Only editing follows bEditAble; delete and add-new are always turned off.
                    ' These flags are set on the table's shared DefaultView, so other users of
                    ' that view see them too.
                    .AllowEdit = bEditAble              '设定是否可修改，默认为不可修改
                    .AllowDelete = False
                    .AllowNew = False
                End With

                .DataSource = dt.DefaultView
            Else
                .DataSource = Nothing
                .RowCount = 0
            End If


            For j = 0 To Fields.Length - 1
                .Columns(j).Label = Fields(j).NAME                '绑定列名
                .Columns(j).Width = Fields(j).WIDTH               '设定列宽......
                ' Every column is locked whatever bEditAble says, so in the grid bEditAble changes
                ' only the view's AllowEdit flag.
                .Columns(j).Locked = True                '设定列是否可修改
                .Columns(j).AllowAutoSort = Fields(j).AllowAutoSort
                ' ALIGN codes are 0 left, 1 right, 2 center and 3 general. Any other value matches
                ' no Case and leaves the column's alignment unchanged.
                Select Case Fields(j).ALIGN
                    Case 0
                        .Columns(j).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left       '靠左
                    Case 1
                        .Columns(j).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right      '靠右
                    Case 2
                        .Columns(j).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center     '居中
                    Case 3
                        .Columns(j).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General    '默认
                End Select
            Next
        End With

    End Sub


    ''' <summary>
    ''' Shared overload that binds a caller-supplied DataView. The view is always made read-only,
    ''' including for other consumers of the same view object, and AllowAutoSort is not set here.
    ''' </summary>
    Public Overloads Shared Sub BindGrid(ByVal dv As DataView, ByRef FpSheet As FarPoint.Win.Spread.SheetView, ByVal Fields() As FIELDSNAMECODE)
        '*****************GridViewer***********************
        '绑定数据
        '*************************************************


        Dim i, j As Integer

        With FpSheet
            .ColumnCount = Fields.Length

            For i = 0 To Fields.Length - 1
                .Columns(i).DataField = Fields(i).CODE    '绑定数据字段
            Next
            If Not IsNothing(dv) Then
                With dv
                    .AllowEdit = False
                    .AllowDelete = False
                    .AllowNew = False
                End With

                .DataSource = dv
            Else
                .DataSource = Nothing
                .RowCount = 0
            End If


            For j = 0 To Fields.Length - 1
                .Columns(j).Label = Fields(j).NAME                '绑定列名
                .Columns(j).Width = Fields(j).WIDTH               '设定列宽......
                .Columns(j).Locked = True                '设定列是否可修改
                Select Case Fields(j).ALIGN
                    Case 0
                        .Columns(j).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left       '靠左
                    Case 1
                        .Columns(j).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right      '靠右
                    Case 2
                        .Columns(j).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center      '居中
                    Case 3
                        .Columns(j).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General       '默认
                End Select
            Next
        End With

    End Sub


    ' 函数名称  : ValidateTextBox
    Public Shared Function ValidateTextBox(ByVal ValidateControls() As VALIDATECONTROLINFO, _
                                           ByRef errProvider As System.Windows.Forms.ErrorProvider) As Boolean

        ' Checks the controls in array order and stops at the first failure: it shows a balloon,
        ' sets the ErrorProvider text and returns False, so later controls are not checked. A
        ' Nothing array, or one where every control passes, returns True.
        If Not IsNothing(ValidateControls) Then

            Dim balloon As New MessageTipLib.MessageBalloon
            Dim i, j As Integer

            For j = 0 To ValidateControls.Length - 1
                i = j

                ' Read-only and disabled text boxes are skipped entirely, so their errors are
                ' neither set nor cleared.
                If Not ValidateControls(i).txtBox.ReadOnly AndAlso ValidateControls(i).txtBox.Enabled Then

                    ' Passing a check shows an empty balloon and clears the ErrorProvider text,
                    ' which removes a message left by an earlier call.
                    If ValidateControls(i).IsNotNull Then
                        If ValidateControls(i).txtBox.Text.Trim = "" Then
                            balloon.Show(ValidateControls(j).txtBox, "提示信息", "这里不能为空！", Boffin.Windows.Controls.EnumErrorType.INFO, 10)

                            errProvider.SetError(ValidateControls(j).txtBox, "这里不能为空！")
                            Return False
                        Else
                            balloon.Show(ValidateControls(j).txtBox, "提示信息", "", Boffin.Windows.Controls.EnumErrorType.INFO, 10)
                            errProvider.SetError(ValidateControls(j).txtBox, "")
                        End If
                    End If

                    ' The type checks exclude each other in order: numeric first, then date only
                    ' when not numeric, then the byte length only when neither is set. Empty text
                    ' passes the numeric and date checks; only IsNotNull rejects it. For example,
                    ' IsNubernic with "12a" fails IsNumeric and shows "必须为数值！".
                    If ValidateControls(i).IsNubernic Then
                        If ValidateControls(i).txtBox.Text.Trim <> "" AndAlso Not IsNumeric(ValidateControls(i).txtBox.Text.Trim) Then
                            balloon.Show(ValidateControls(j).txtBox, "提示信息", "必须为数值！", Boffin.Windows.Controls.EnumErrorType.INFO, 10)
                            errProvider.SetError(ValidateControls(j).txtBox, "必须为数值！")
                            Return False
                        Else
                            balloon.Show(ValidateControls(j).txtBox, "提示信息", "", Boffin.Windows.Controls.EnumErrorType.INFO, 10)
                            errProvider.SetError(ValidateControls(j).txtBox, "")
                        End If
                    Else
                        If ValidateControls(i).IsDate Then
                            If ValidateControls(i).txtBox.Text.Trim <> "" AndAlso Not IsDate(ValidateControls(i).txtBox.Text.Trim) Then
                                balloon.Show(ValidateControls(j).txtBox, "提示信息", "日期格式不正确！", Boffin.Windows.Controls.EnumErrorType.INFO, 10)
                                errProvider.SetError(ValidateControls(j).txtBox, "日期格式不正确！")
                                Return False
                            Else
                                balloon.Show(ValidateControls(j).txtBox, "提示信息", "", Boffin.Windows.Controls.EnumErrorType.INFO, 10)
                                errProvider.SetError(ValidateControls(j).txtBox, "")
                            End If
                        Else
                            ' A MaxBytes of 0 or less turns off the length check. When it is
                            ' positive, the trimmed text and IsUnicode are passed to
                            ' clsValidate.MaxLengthValidate, which decides the count.
                            If ValidateControls(i).MaxBytes > 0 Then
                                If Not (clsValidate.MaxLengthValidate(ValidateControls(i).txtBox.Text.Trim, ValidateControls(i).MaxBytes, ValidateControls(i).IsUnicode)) Then
                                    balloon.Show(ValidateControls(j).txtBox, "提示信息", "输入的字符串太长，最大长度为" & ValidateControls(i).MaxBytes.ToString() & "个字节！", Boffin.Windows.Controls.EnumErrorType.INFO, 10)
                                    errProvider.SetError(ValidateControls(j).txtBox, "输入的字符串太长，最大长度为" & ValidateControls(i).MaxBytes.ToString() & "个字节！")
                                    Return False
                                Else
                                    balloon.Show(ValidateControls(j).txtBox, "提示信息", "", Boffin.Windows.Controls.EnumErrorType.INFO, 10)
                                    errProvider.SetError(ValidateControls(j).txtBox, "")
                                End If
                            End If
                        End If
                    End If
                End If
            Next

        End If

        Return True
    End Function

    ''' <summary>
    ''' Asks clsSystemConfig.GetPringDocumentSelect to fill a PrintDocument and prints fpGrid only
    ''' if it returns OK. The page settings come from getPrintInfo; only the printer name is taken
    ''' from the selected document.
    ''' </summary>
    Public Shared Sub PrintSpread(ByVal fpGrid As FarPoint.Win.Spread.FpSpread)
        Dim myPrintInfo As FarPoint.Win.Spread.PrintInfo
        Dim sName As String() = Nothing

        Dim nCount As Integer = 0
        For i As Integer = 0 To fpGrid.Sheets.Count - 1
            If fpGrid.Sheets(i).Visible Then nCount += 1
        Next

        ' When no sheet is visible, nCount is 0 and ReDim sName(-1) makes an empty array rather
        ' than failing.
        ReDim sName(nCount - 1)

        Dim j As Integer = 0
        For i As Integer = 0 To fpGrid.Sheets.Count - 1
            If fpGrid.Sheets(i).Visible Then
                sName(j) = fpGrid.Sheets(i).SheetName
                j += 1
            End If
        Next

        myPrintInfo = fpGrid.PrintInfo
        Dim pd As New Printing.PrintDocument()

        ' Any result other than OK leaves without printing.
        If DialogResult.OK <> clsSystemConfig.GetPringDocumentSelect(pd) Then Exit Sub

        myPrintInfo = getPrintInfo()
        myPrintInfo.PrinterName = pd.PrinterSettings.PrinterName
        fpGrid.PrintSheet(myPrintInfo)
        pd.Dispose()

    End Sub

    Public Shared Sub PrintSpread(ByVal fpGrid As FarPoint.Win.Spread.FpSpread, ByVal sSheetName As String(), ByVal printInfo As FarPoint.Win.Spread.PrintInfo)

    End Sub

End Class


''' <summary>
''' Pairs a DataType with an array of row indexes. The constructor stores the caller's array
''' reference, so later changes to that array show through this value.
''' </summary>
Public Structure FindCellInfo
    Public Dtype As DataType
    Public nRows() As Integer
    Public Sub New(ByVal pdType As DataType, ByVal pnRows() As Integer)
        Dtype = pdType
        nRows = pnRows
    End Sub

End Structure

''' <summary>
''' Pairs a sheet index with its FindCellInfo array. As a Structure it is copied by value, but
''' copies still share the same arrays.
''' </summary>
Public Structure FindSheetInfo
    Public nSheetIndex As Integer   'sheet  的下标
    Public FCellInfos() As FindCellInfo
    Public Sub New(ByVal pnSheetIndex As Integer, ByVal pFCellInfos() As FindCellInfo)
        nSheetIndex = pnSheetIndex
        FCellInfos = pFCellInfos
    End Sub
End Structure

End Namespace

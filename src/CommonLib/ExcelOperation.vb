' Drives a visible Excel instance through COM interop and writes lists of lab results or
' IHDCancelSubmitMrRecList entries into a new worksheet, one item per row. NewWorkSheet must
' succeed first, because it creates the application, workbook and worksheet that each Export
' overload keeps in fields and writes into. Each Export returns 0 on success, 1 when any exception
' interrupts the writing, and 2 when a COM error occurs while finishing. Rows written before a
' failure stay on the sheet.
Imports System.Runtime.InteropServices

Namespace CommonLib
Public Class ExcelOperation
    Private app As Microsoft.Office.Interop.Excel.Application
    Private workbooks As Microsoft.Office.Interop.Excel.Workbooks
    Private workbook As Microsoft.Office.Interop.Excel._Workbook
    Private sheets As Microsoft.Office.Interop.Excel.Sheets
    Private worksheet As Microsoft.Office.Interop.Excel._Worksheet


#Region "Public"
    Public Function NewWorkSheet() As Boolean
        Try
            ' Any exception here, such as Excel not being available, yields False. With
            ' xlWBATWorksheet the new workbook holds a single worksheet, and that sheet becomes
            ' the export target.
            app = New Microsoft.Office.Interop.Excel.Application
            If app Is Nothing Then
                Return False
            End If
            app.Visible = True
            workbooks = app.Workbooks
            workbook = workbooks.Add(Microsoft.Office.Interop.Excel.XlWBATemplate.xlWBATWorksheet)
            sheets = workbook.Worksheets
            worksheet = CType(sheets.Item(1), Microsoft.Office.Interop.Excel._Worksheet)
            If worksheet Is Nothing Then
                Return False
            End If
            Return True
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 外检结果导出：注意原有的外检结果格式的declare.vb中，将external_test_result.result、result_note设置为string型，
    ''' 否则部分化验结果无法导出到Excel中
    ''' </summary>
    Public Function Export(ByVal lstLabResult As Generic.List(Of GlobalType.LabResult), ByVal nStartLine As Integer) As Integer
        Dim range As Microsoft.Office.Interop.Excel.Range
        Dim sString() As String
        Dim i As Integer
        Try
            ' Item n of the list goes to sheet row nStartLine + n. With nStartLine = 2, the first
            ' item fills A2:D2 and the second fills A3:D3. A one-dimensional string array assigned
            ' to Value2 fills the range left to right.
            For i = 0 To lstLabResult.Count - 1
                range = worksheet.Range("A" & (nStartLine + i).ToString(), "D" & (nStartLine + i).ToString())
                ReDim sString(3)
                sString(0) = lstLabResult(i).ItemName
                sString(1) = lstLabResult(i).ReprtDate
                sString(2) = lstLabResult(i).Result
                sString(3) = lstLabResult(i).Specimen
                range.Value2 = sString

            Next
        Catch ex As System.Exception
            ' Any failure ends the loop and returns 1, including a missing worksheet when
            ' NewWorkSheet was not called or did not succeed.
            Return 1
        End Try
        Try
            ' Marking the workbook as saved means Excel will not prompt to save the exported data
            ' when it is closed.
            workbook.Saved = True
            app.UserControl = False
            Return 0
        Catch ex As System.Runtime.InteropServices.COMException
            Return 2
        End Try
    End Function

    Public Function Export(ByVal clsListLabTestResult As Generic.List(Of GlobalType.LabTestResult), _
                            ByVal nStartLine As Integer) As Integer
        Dim range As Microsoft.Office.Interop.Excel.Range
        Dim sString() As String
        Dim i As Integer
        Try
            For i = 0 To clsListLabTestResult.Count - 1
                ' Each row spans columns A to N, one column per field from TestNo through
                ' ReqDateTime.
                range = worksheet.Range("A" & (nStartLine + i).ToString(), "N" & (nStartLine + i).ToString())
                ReDim sString(14)
                sString(0) = clsListLabTestResult(i).TestNo
                sString(1) = clsListLabTestResult(i).ItemNo
                sString(2) = clsListLabTestResult(i).ItemCode
                sString(3) = clsListLabTestResult(i).ItemName
                sString(4) = clsListLabTestResult(i).Result
                sString(5) = clsListLabTestResult(i).Units
                sString(6) = clsListLabTestResult(i).LowerLimit
                sString(7) = clsListLabTestResult(i).UpperLimit
                sString(8) = clsListLabTestResult(i).ResultDateTime
                sString(9) = clsListLabTestResult(i).AbnormalIndicator
                sString(10) = clsListLabTestResult(i).PrintOrder
                sString(11) = clsListLabTestResult(i).ResultRptDateTime
                sString(12) = clsListLabTestResult(i).NoteForSpecimen
                sString(13) = clsListLabTestResult(i).ReqDateTime
                range.Value2 = sString
            Next
        Catch ex As System.Exception
            Return 1
        End Try
        Try
            workbook.Saved = True
            app.UserControl = False
            Return 0
        Catch ex As System.Runtime.InteropServices.COMException
            Return 2
        End Try
    End Function

    Public Function Export(ByVal clsCancelSubmitMrRecList As EMRS.DataModel.IHDCancelSubmitMrRecList, ByVal nStartLine As Integer) As Integer
        Dim range As Microsoft.Office.Interop.Excel.Range
        Dim sString() As String
        Dim i As Integer
        Try
            For i = 0 To clsCancelSubmitMrRecList.Count - 1
                ' Six fields per record go into columns A to F, starting at row nStartLine.
                range = worksheet.Range("A" & (nStartLine + i).ToString(), "F" & (nStartLine + i).ToString())
                ReDim sString(5)
                sString(0) = clsCancelSubmitMrRecList(i).strInpNo
                sString(1) = clsCancelSubmitMrRecList(i).strPatientId
                sString(2) = clsCancelSubmitMrRecList(i).strPatientName
                sString(3) = clsCancelSubmitMrRecList(i).strSubmitDept
                sString(4) = clsCancelSubmitMrRecList(i).strSubmitDoctor
                sString(5) = clsCancelSubmitMrRecList(i).strOperator
                range.Value2 = sString
            Next
        Catch ex As System.Exception
            Return 1
        End Try
        Try
            workbook.Saved = True
            app.UserControl = False
            Return 0
        Catch ex As System.Runtime.InteropServices.COMException
            Return 2
        End Try
    End Function
#End Region
End Class
End Namespace

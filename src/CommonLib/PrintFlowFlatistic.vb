' Builds and draws a printed patient-count summary sheet on top of PrintTable. InitPrintData turns
' the string properties and the four patient lists into one eight-column table in dsDataSource,
' and the overridden print hooks then draw that table row by row. The table has a fixed layout:
' five summary rows, three spacers and a header before the paired serious-patient lists, then
' three more spacers, a header and the paired transfer lists. PrintRecord decides what to draw by
' comparing nRecordIndex with these positions, so the lists must keep their counts between
' InitPrintData and printing. PrintRecord also widens column 6 for the serious-patient part and
' later restores it, keeping the saved width in m_sWidth.
Namespace CommonLib
Public Class PrintFlowFlatistic
    Inherits PrintTable

    ''' <summary>
    ''' InitPrintData copies each of these values unchanged into a value cell of the summary rows,
    ''' next to a fixed label in the cell before it.
    ''' </summary>
    Private m_strBRS As String
    Private m_strBW As String
    Private m_strBZ As String
    Private m_strYYS As String
    Private m_strZJS As String
    Private m_strXR As String
    Private m_strZR As String
    Private m_strJSS As String
    Private m_strCY As String
    Private m_strZY As String
    Private m_strZK As String
    Private m_strSW As String
    Private m_strKCS As String

    ''' <summary>
    ''' Unlike the fields above, these three get no cell of their own; InitPrintData appends each
    ''' one after a label and spaces inside column 6.
    ''' </summary>
    Private m_strNANC As String
    Private m_strNVC As String
    Private m_strBX As String

    ''' <summary>
    ''' The two serious lists fill rows side by side from row 9 on, and the two transfer lists do
    ''' the same after them. PrintRecord recomputes the transfer heading row from the two serious
    ''' counts, so these lists must keep the counts they had when InitPrintData ran.
    ''' </summary>
    Private m_clsListSeriousPatientAdd As List(Of PatientCondition) = New List(Of PatientCondition)
    Private m_clsListSeriousPatientCancel As List(Of PatientCondition) = New List(Of PatientCondition)
    Private m_clsListTransferPatientIn As List(Of PatientCondition) = New List(Of PatientCondition)
    Private m_clsListTransferPatientOut As List(Of PatientCondition) = New List(Of PatientCondition)

    Public Property clsListSeriousPatientAdd() As List(Of PatientCondition)
        Get
            Return m_clsListSeriousPatientAdd
        End Get
        Set(ByVal Value As List(Of PatientCondition))
            m_clsListSeriousPatientAdd = Value
        End Set
    End Property

    ''' <summary>
    ''' This property's name differs from its backing field by the doubled l; all code in this class
    ''' goes through the property.
    ''' </summary>
    Public Property clsListSeriousPatientCancell() As List(Of PatientCondition)
        Get
            Return m_clsListSeriousPatientCancel
        End Get
        Set(ByVal Value As List(Of PatientCondition))
            m_clsListSeriousPatientCancel = Value
        End Set
    End Property

    Public Property clsListTransferPatientIn() As List(Of PatientCondition)
        Get
            Return m_clsListTransferPatientIn
        End Get
        Set(ByVal Value As List(Of PatientCondition))
            m_clsListTransferPatientIn = Value
        End Set
    End Property

    Public Property clsListTransferPatientOut() As List(Of PatientCondition)
        Get
            Return m_clsListTransferPatientOut
        End Get
        Set(ByVal Value As List(Of PatientCondition))
            m_clsListTransferPatientOut = Value
        End Set
    End Property


    Public Property strBRS() As String
        Get
            Return m_strBRS
        End Get
        Set(ByVal Value As String)
            m_strBRS = Value
        End Set
    End Property

    Public Property strBW() As String
        Get
            Return m_strBW
        End Get
        Set(ByVal Value As String)
            m_strBW = Value
        End Set
    End Property

    Public Property strBZ() As String
        Get
            Return m_strBZ
        End Get
        Set(ByVal Value As String)
            m_strBZ = Value
        End Set
    End Property

    Public Property strYYS() As String
        Get
            Return m_strYYS
        End Get
        Set(ByVal Value As String)
            m_strYYS = Value
        End Set
    End Property

    Public Property strZJS() As String
        Get
            Return m_strZJS
        End Get
        Set(ByVal Value As String)
            m_strZJS = Value
        End Set
    End Property

    Public Property strXR() As String
        Get
            Return m_strXR
        End Get
        Set(ByVal Value As String)
            m_strXR = Value
        End Set
    End Property

    Public Property strZR() As String
        Get
            Return m_strZR
        End Get
        Set(ByVal Value As String)
            m_strZR = Value
        End Set
    End Property

    Public Property strJSS() As String
        Get
            Return m_strJSS
        End Get
        Set(ByVal Value As String)
            m_strJSS = Value
        End Set
    End Property

    Public Property strCY() As String
        Get
            Return m_strCY
        End Get
        Set(ByVal Value As String)
            m_strCY = Value
        End Set
    End Property

    Public Property strZY() As String
        Get
            Return m_strZY
        End Get
        Set(ByVal Value As String)
            m_strZY = Value
        End Set
    End Property

    Public Property strZK() As String
        Get
            Return m_strZK
        End Get
        Set(ByVal Value As String)
            m_strZK = Value
        End Set
    End Property

    Public Property strSW() As String
        Get
            Return m_strSW
        End Get
        Set(ByVal Value As String)
            m_strSW = Value
        End Set
    End Property

    Public Property strKCS() As String
        Get
            Return m_strKCS
        End Get
        Set(ByVal Value As String)
            m_strKCS = Value
        End Set
    End Property

    Public Property strNANC() As String
        Get
            Return m_strNANC
        End Get
        Set(ByVal Value As String)
            m_strNANC = Value
        End Set
    End Property

    Public Property strNVC() As String
        Get
            Return m_strNVC
        End Get
        Set(ByVal Value As String)
            m_strNVC = Value
        End Set
    End Property

    Public Property strBX() As String
        Get
            Return m_strBX
        End Get
        Set(ByVal Value As String)
            m_strBX = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds column 6's width as it was when row 0 was printed, so PrintRecord can restore it after
    ''' widening the column for the serious-patient rows; it stays 0 until row 0 is printed.
    ''' </summary>
    Private m_sWidth As Single = 0

    Protected Overrides Sub PrintColumnNameLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, ByVal nMaxRowNumber As Integer)
        '========================================================================
        ' 函数名:   PrintColumnNameLine
        ' 参数:     PrintPageEventArgs ev - 事件参数
        '           nMaxRowNumber As Integer
        ' 返回:     无
        '========================================================================
        If ev Is Nothing Then Return

        ' Draws a single black rule of width 2 across the full print width, 3 units above where
        ' the column area starts; no column names are drawn, and nMaxRowNumber is not used.
        Dim penSeperateLine As New Pen(Color.Black, 2)
        Dim ptStartPos, ptEndPos As PointF

        ptStartPos.X = Me.ptPrintStartPos.X
        ptStartPos.Y = Me.nColumnStartPos - 3
        ptEndPos.X = ptPrintStartPos.X + szPrintSize.Width
        ptEndPos.Y = ptStartPos.Y

        ev.Graphics.DrawLine(penSeperateLine, ptStartPos, ptEndPos)
        penSeperateLine.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the custom parts of a row itself, blanks the cells it has drawn and adjusts column 6's
    ''' width, then passes the row to MyBase.PrintRecord without a print location and returns that
    ''' call's result.
    ''' </summary>
    Protected Overrides Function PrintRecord(ByVal drPrintRow As System.Data.DataRow, _
                                             ByVal ev As System.Drawing.Printing.PrintPageEventArgs, _
                                             ByRef nPrintedRowCount As Integer, _
                                             Optional ByVal clsPrintLocation As PrintType.PrintLocation = Nothing) As Boolean
        ' Rows 0 to 4 are the summary rows built first by InitPrintData; each of their eight cells
        ' is drawn here at a position computed by hand.
        If nRecordIndex = 0 OrElse nRecordIndex = 1 OrElse nRecordIndex = 2 OrElse nRecordIndex = 3 OrElse nRecordIndex = 4 Then

            Dim ftMemberFont As Font
            ' Only row 0 gets its own bold font of size 10, which is disposed after the loop; the
            ' other rows reuse ftFont, which this method does not create and so does not dispose.
            If nRecordIndex = 0 Then
                ftMemberFont = New System.Drawing.Font(ftFont.FontFamily, 10, FontStyle.Bold)
            Else
                ftMemberFont = ftFont
            End If

            Dim ptLeftPos As New PointF
            Dim ptRIghtPos As New PointF

            '打印每行的前4列  
            ptLeftPos = ptPrintStartPos
            ptRIghtPos = ptPrintStartPos
            Dim nColumn As Integer
            ' Cells 0 to 3 are drawn at ptRIghtPos, which runs ahead of ptLeftPos: it gains column
            ' 0's width before cell 0 and column 1's width before cell 2. With start S, print
            ' width W and width fractions w0, w1, cell 0 lands at S+W·w0, cell 1 at S+2W·w0 and
            ' cell 2 at S+2W·w0+2W·w1. Cells 4 to 7 use ptLeftPos, the plain running total of the
            ' column widths, plus 22 from cell 4 on and 47 from cell 6 on.
            For nColumn = 0 To 7
                ' 描述：当为正常报告打印，不会改变列的宽度
                If nColumn = 0 Then
                    ptRIghtPos.X += Me.szPrintSize.Width * Me.clsListColumnStyle(0).sWidth
                End If
                If nColumn = 2 Then
                    ptRIghtPos.X += Me.szPrintSize.Width * Me.clsListColumnStyle(1).sWidth
                End If
                '调整第五个参数表题的起始位置
                If nColumn = 4 Then
                    ptLeftPos.X += 22
                End If
                '调整第七个参数表题的起始位置
                If nColumn = 6 Then
                    ptLeftPos.X += 25
                End If
                If nColumn = 0 OrElse nColumn = 1 OrElse nColumn = 2 OrElse nColumn = 3 Then
                    ev.Graphics.DrawString(drPrintRow(nColumn), ftMemberFont, Brushes.Black, ptRIghtPos)
                Else
                    ev.Graphics.DrawString(drPrintRow(nColumn), ftMemberFont, Brushes.Black, ptLeftPos)
                End If
                ptLeftPos.X += Me.szPrintSize.Width * Me.clsListColumnStyle(nColumn).sWidth
                ptRIghtPos.X += Me.szPrintSize.Width * Me.clsListColumnStyle(nColumn).sWidth
                '清空记录行内容，在正常打印一行记录之后。
                drPrintRow(nColumn) = Space(6)
            Next
            If nRecordIndex = 0 Then ftMemberFont.Dispose()
        End If


        ' The serious-patient block starts at row 9 and is as long as the longer serious list,
        ' followed by three spacers, the last of which is nStartRow. With 3 added and 5 cancelled,
        ' rows 9 to 13 hold patients and rows 14 to 16 are spacers, so nStartRow is 11 + 5 = 16
        ' and the transfer header is row 17.
        Dim nStartRow As Integer = 11

        '打印重病人员
        If clsListSeriousPatientAdd.Count > clsListSeriousPatientCancell.Count Then
            nStartRow = nStartRow + clsListSeriousPatientAdd.Count
        Else
            nStartRow = nStartRow + clsListSeriousPatientCancell.Count
        End If

        ' Row 7, the last spacer before the serious-patient header, carries the two list headings.
        ' The first sits at the left edge; the second is shifted by the widths of columns 0 to 3,
        ' so it starts over column 4.
        If nRecordIndex = 7 Then
            Dim ftMemberFont As New System.Drawing.Font(ftFont.FontFamily, 12, FontStyle.Bold Or FontStyle.Underline)
            Dim ptRePrintStartPos As New PointF
            '打印标题
            ptRePrintStartPos = ptPrintStartPos

            ev.Graphics.DrawString("新增危重病人列表", ftMemberFont, Brushes.Black, ptRePrintStartPos)

            Dim nColumn As Integer
            For nColumn = 0 To 3
                ptRePrintStartPos.X += Me.szPrintSize.Width * Me.clsListColumnStyle(nColumn).sWidth
            Next
            ev.Graphics.DrawString("取消危重病人列表", ftMemberFont, Brushes.Black, ptRePrintStartPos)
            ftMemberFont.Dispose()
        End If

        ' Places the transfer-list headings in the same way, on the last spacer before their
        ' header row.
        If nRecordIndex = nStartRow Then
            Dim ftMemberFont As New System.Drawing.Font(ftFont.FontFamily, 12, FontStyle.Bold Or FontStyle.Underline)
            Dim ptRePrintStartPos As New PointF
            '打印标题
            ptRePrintStartPos = ptPrintStartPos

            ev.Graphics.DrawString("入 科 病 人 列 表", ftMemberFont, Brushes.Black, ptRePrintStartPos)

            Dim nColumn As Integer
            For nColumn = 0 To 3
                ptRePrintStartPos.X += Me.szPrintSize.Width * Me.clsListColumnStyle(nColumn).sWidth
            Next
            ev.Graphics.DrawString("出 科 病 人 列 表", ftMemberFont, Brushes.Black, ptRePrintStartPos)
            ftMemberFont.Dispose()
        End If

        ' Rows 8 and nStartRow + 1 are the two column-header rows built by InitPrintData. They are
        ' drawn underlined at the plain column positions and then blanked, like the summary rows.
        If nRecordIndex = 8 OrElse nRecordIndex = (nStartRow + 1) Then
            Dim ftMemberFont As New System.Drawing.Font(ftFont.FontFamily, 10, FontStyle.Underline)
            Dim ptRePrintStartPos As New PointF
            ptRePrintStartPos = ptPrintStartPos

            Dim nColumn As Integer
            For nColumn = 0 To 7
                ev.Graphics.DrawString(drPrintRow(nColumn), ftMemberFont, Brushes.Black, ptRePrintStartPos)
                ptRePrintStartPos.X += Me.szPrintSize.Width * Me.clsListColumnStyle(nColumn).sWidth
                drPrintRow(nColumn) = Space(6)
            Next
            ftMemberFont.Dispose()
        End If

        ' Column 6 is widened by column 7's width from row 7 until nStartRow, so the
        ' condition-and-diagnosis text of the serious-patient rows gets the room of both columns.
        ' The change comes after the custom drawing above but before the base call, which
        ' therefore sees the new width for the current row. Because the width is saved at row 0,
        ' this instance must print row 0 before row 7.
        If nRecordIndex = 0 Then
            m_sWidth = clsListColumnStyle(6).sWidth
        ElseIf nRecordIndex = 7 Then
            clsListColumnStyle(6).sWidth = m_sWidth + clsListColumnStyle(7).sWidth
        ElseIf nRecordIndex = (nStartRow) Then
            clsListColumnStyle(6).sWidth = m_sWidth
        End If
        Return MyBase.PrintRecord(drPrintRow, ev, nPrintedRowCount, Nothing)
    End Function

    Protected Overrides Sub PrintRecordLine(ByVal ev As System.Drawing.Printing.PrintPageEventArgs, _
                                            ByVal nPrintedRowNumber As Integer, ByVal bRecordPrinted As Boolean, _
                                            Optional ByVal bNeedPrintLine As Boolean = True)
        '========================================================================
        ' 函数名:   PrintRecordLine
        ' 参数:     PrintPageEventArgs ev - 事件参数
        '           nPrintedRowNumber As Integer - 已打印的行数
        '           bRecordPrinted As Boolean - 是否打印下一行
        '                                       False: 该行数据是最后一行
        ' 返回:     无
        ' 功能:     打印表格的明细行
        '========================================================================
        Dim ptStartPos As PointF
        Dim ptEndPos As PointF

        If nRecordIndex = 4 AndAlso bRecordPrinted Then
            ptEndPos.X = ptPrintStartPos.X
            ptEndPos.Y = ptPrintStartPos.Y + 5
            ptStartPos.X = ptPrintStartPos.X + szPrintSize.Width
            ptStartPos.Y = ptEndPos.Y
            ev.Graphics.DrawLine(System.Drawing.Pens.Black, ptEndPos, ptStartPos)
        End If
    End Sub

    Protected Overrides Sub InitPrintData()
        Me.bPrintPageCount = False
        Me.bDoTrim = False

        ' The table has eight unnamed columns filled by position. Its row order is the layout
        ' PrintRecord depends on, so inserting or removing a row here shifts the positions 4, 7, 8
        ' and 11 used there.
        Dim dtPrintTable As New DataTable()
        Dim nColumn As Integer

        For nColumn = 0 To 7
            dtPrintTable.Columns.Add()
        Next

        Dim drNewRow As DataRow
        drNewRow = dtPrintTable.NewRow()

        ' In row 0, labels in columns 0, 2 and 4 alternate with values in columns 1, 3 and 5;
        ' column 6 joins a label, spaces and a value into one cell, and column 7 stays empty.
        drNewRow(0) = "病人数"
        drNewRow(1) = strBRS
        drNewRow(2) = "增加数"
        drNewRow(3) = strZJS
        drNewRow(4) = "减少数"
        drNewRow(5) = strJSS
        drNewRow(6) = "空床数   " + strKCS
        drNewRow(7) = String.Empty
        dtPrintTable.Rows.Add(drNewRow)

        drNewRow = dtPrintTable.NewRow()
        drNewRow(0) = "  病危"
        '将"病危"、"病重"、"原有数"前的空格数加多，为了在不修改其它代码的情况下容易使
        '文字整齐
        drNewRow(1) = strBW
        drNewRow(2) = "  新入"
        drNewRow(3) = strXR
        drNewRow(4) = "  出院"
        drNewRow(5) = strCY
        drNewRow(6) = "  男床   " + strNANC
        drNewRow(7) = String.Empty
        dtPrintTable.Rows.Add(drNewRow)

        drNewRow = dtPrintTable.NewRow()
        drNewRow(0) = "  病重"
        drNewRow(1) = strBZ
        drNewRow(2) = "  转入"
        drNewRow(3) = strZR
        drNewRow(4) = "  转院"
        drNewRow(5) = strZY
        drNewRow(6) = "  女床   " + strNVC
        drNewRow(7) = String.Empty
        dtPrintTable.Rows.Add(drNewRow)

        drNewRow = dtPrintTable.NewRow()
        drNewRow(0) = "原有数"
        drNewRow(1) = strYYS
        drNewRow(2) = String.Empty
        drNewRow(3) = String.Empty
        drNewRow(4) = "  转科"
        drNewRow(5) = strZK
        drNewRow(6) = "  不限   " + strBX
        drNewRow(7) = String.Empty
        dtPrintTable.Rows.Add(drNewRow)

        ' Row 4 holds only its column 4 label and value; PrintRecordLine draws its rule after this
        ' row.
        drNewRow = dtPrintTable.NewRow()
        drNewRow(0) = String.Empty
        drNewRow(1) = String.Empty
        drNewRow(2) = String.Empty
        drNewRow(3) = String.Empty
        drNewRow(4) = "  死亡"
        drNewRow(5) = strSW
        drNewRow(6) = String.Empty
        drNewRow(7) = String.Empty
        dtPrintTable.Rows.Add(drNewRow)

        ' Rows 5 to 7 are spacers with only column 7 set to six spaces; PrintRecord draws the
        ' serious-list headings on row 7.
        Dim n As Integer
        For n = 0 To 2
            drNewRow = dtPrintTable.NewRow()
            drNewRow(7) = Space(6)
            dtPrintTable.Rows.Add(drNewRow)
        Next

        ' Row 8 is the header of the serious-patient block, and PrintRecord draws it underlined;
        ' columns 1, 3 and 6 have no title.
        drNewRow = dtPrintTable.NewRow()
        drNewRow(0) = "病人ID"
        drNewRow(1) = String.Empty
        drNewRow(2) = "姓名"
        drNewRow(3) = String.Empty
        drNewRow(4) = "病人ID"
        drNewRow(5) = "姓名"
        drNewRow(6) = String.Empty
        drNewRow(7) = Space(6)
        dtPrintTable.Rows.Add(drNewRow)

        ' n ends as the last index used by the first loop, or stays -1 when the added list is
        ' empty, so the second loop continues the cancelled list where the pairing stopped. With 2
        ' added and 4 cancelled, two paired rows are built, then cancelled entries 2 and 3 get
        ' rows with the left half empty.
        n = -1
        Dim i As Integer
        For i = 0 To clsListSeriousPatientAdd.Count - 1
            drNewRow = dtPrintTable.NewRow()
            drNewRow(0) = Me.clsListSeriousPatientAdd(i).strPatientId
            drNewRow(1) = String.Empty
            drNewRow(2) = Me.clsListSeriousPatientAdd(i).strPatientName
            ' Column 3 carries the condition and the diagnosis separated by a space; when there is
            ' no cancelled entry at this index, columns 4 to 7 of the row are left unset.
            drNewRow(3) = Me.clsListSeriousPatientAdd(i).strPatientCondition + " " + Me.clsListSeriousPatientAdd(i).strDiagnosis
            If i < Me.clsListSeriousPatientCancell.Count Then
                drNewRow(4) = Me.clsListSeriousPatientCancell(i).strPatientId
                drNewRow(5) = Me.clsListSeriousPatientCancell(i).strPatientName
                drNewRow(6) = Me.clsListSeriousPatientCancell(i).strPatientCondition + " " + Me.clsListSeriousPatientCancell(i).strDiagnosis
                drNewRow(7) = String.Empty
            End If

            dtPrintTable.Rows.Add(drNewRow)
            n = i
        Next
        For i = n + 1 To clsListSeriousPatientCancell.Count - 1
            drNewRow = dtPrintTable.NewRow()
            drNewRow(0) = String.Empty
            drNewRow(1) = String.Empty
            drNewRow(2) = String.Empty
            drNewRow(3) = String.Empty
            drNewRow(4) = Me.clsListSeriousPatientCancell(i).strPatientId
            drNewRow(5) = Me.clsListSeriousPatientCancell(i).strPatientName
            drNewRow(6) = Me.clsListSeriousPatientCancell(i).strPatientCondition + " " + Me.clsListSeriousPatientCancell(i).strDiagnosis
            drNewRow(7) = String.Empty
            dtPrintTable.Rows.Add(drNewRow)
        Next


        ' These three spacers set only column 0; the last of them is the row PrintRecord treats as
        ' nStartRow.
        For n = 0 To 2
            drNewRow = dtPrintTable.NewRow()
            drNewRow(0) = Space(6)
            dtPrintTable.Rows.Add(drNewRow)
        Next

        ' This header of the transfer block is the row PrintRecord draws underlined as nStartRow +
        ' 1.
        drNewRow = dtPrintTable.NewRow()
        drNewRow(0) = "病人ID"
        drNewRow(1) = "床号"
        drNewRow(2) = "姓名"
        drNewRow(3) = "诊断"
        drNewRow(4) = "病人ID"
        drNewRow(5) = "姓名"
        drNewRow(6) = "诊断"
        drNewRow(7) = "结果"
        dtPrintTable.Rows.Add(drNewRow)

        ' Uses the same pairing as the serious lists: in and out entries share rows by index, and
        ' the longer list continues alone. Only out entries fill column 7.
        n = -1
        For i = 0 To clsListTransferPatientIn.Count - 1
            drNewRow = dtPrintTable.NewRow()
            drNewRow(0) = clsListTransferPatientIn(i).strPatientId
            drNewRow(1) = clsListTransferPatientIn(i).strBedLabel
            drNewRow(2) = clsListTransferPatientIn(i).strPatientName
            drNewRow(3) = clsListTransferPatientIn(i).strDiagnosis

            If i < clsListTransferPatientOut.Count Then
                drNewRow(4) = Me.clsListTransferPatientOut(i).strPatientId
                drNewRow(5) = Me.clsListTransferPatientOut(i).strPatientName
                drNewRow(6) = Me.clsListTransferPatientOut(i).strDiagnosis
                drNewRow(7) = Me.clsListTransferPatientOut(i).strResult
            End If


            dtPrintTable.Rows.Add(drNewRow)
            n = i
        Next
        For i = n + 1 To clsListTransferPatientOut.Count - 1
            drNewRow = dtPrintTable.NewRow()
            drNewRow(0) = String.Empty
            drNewRow(1) = String.Empty
            drNewRow(2) = String.Empty
            drNewRow(3) = String.Empty
            drNewRow(4) = clsListTransferPatientOut(i).strPatientId
            drNewRow(5) = clsListTransferPatientOut(i).strPatientName
            drNewRow(6) = clsListTransferPatientOut(i).strDiagnosis
            drNewRow(7) = clsListTransferPatientOut(i).strResult

            dtPrintTable.Rows.Add(drNewRow)
        Next

        ' Clearing the data set first means each call replaces the previous table rather than
        ' adding rows to it, so the printed data reflects the property values as of this call.
        Me.dsDataSource.Tables.Clear()
        Me.dsDataSource.Merge(dtPrintTable)
    End Sub
End Class
End Namespace

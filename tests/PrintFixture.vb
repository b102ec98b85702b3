' Test helpers for the print jobs: a style template written by the test, and the text of the PDF
' that a print sends to the CUPS PDF printer.
Imports System.Diagnostics

Public Module PrintFixture
    ''' <summary>The folder where the PDF printer puts its files.</summary>
    Public ReadOnly Property PdfDir As String
        Get
            Return Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        End Get
    End Property

    ''' <summary>A style template with a title, one column head and nColumns column styles: the first takes 0.4 of the width, the others share the rest.</summary>
    Public Function Template(strTitle As String, Optional nColumns As Integer = 25, Optional nRowsPerPage As Integer = 30, Optional strExtra As String = "",
                             Optional strMargins As String = "<Margins Left=""1.5"" Right=""1.5"" Top=""1.5"" Bottom=""1.5""/>") As String
        Dim strFile As String = Path.Combine(TempDir(), "style.xml")
        Dim strWidth As String = (0.6 / Math.Max(1, nColumns - 1)).ToString("0.####", Globalization.CultureInfo.InvariantCulture)
        File.WriteAllText(strFile,
            "<Print><PrintSetting Papersize=""A4"" Landscape=""False"" Copies=""1""/>" &
            strMargins &
            "<Title Alignment=""Center"" Top=""0"" Font=""宋体"" Size=""16"" Style=""Bold"">" & strTitle & "</Title>" & strExtra &
            "<ColumnHeads Font=""宋体"" Size=""9"" Style=""Regular"" StartPosition=""2"" Height=""0.8""><Column Width=""1"" Alignment=""Center"">明细</Column></ColumnHeads>" &
            "<PageSetting RowsPerPage=""" & nRowsPerPage & """ Font=""宋体"" Size=""9"" Style=""Regular"">" &
            "<Column Width=""0.4""/>" & String.Concat(Enumerable.Repeat("<Column Width=""" & strWidth & """/>", nColumns - 1)) & "</PageSetting></Print>")

        Return strFile
    End Function

    ''' <summary>Runs a print with an empty PDF folder and returns the text of the PDF it makes.</summary>
    Public Function PrintedText(print As Action) As String
        If Directory.Exists(PdfDir) Then
            For Each strOld In Directory.GetFiles(PdfDir)
                File.Delete(strOld)
            Next
        End If
        print()
        Dim strPdf As String = Nothing
        For i = 1 To 100
            Threading.Thread.Sleep(200)
            If Not Directory.Exists(PdfDir) Then Continue For
            strPdf = Directory.GetFiles(PdfDir, "*.pdf").FirstOrDefault()
            ' cups-pdf writes the file under a temporary name and renames it when done.
            If strPdf IsNot Nothing Then Exit For
        Next
        Assert.True(strPdf IsNot Nothing, "no PDF was printed")
        Threading.Thread.Sleep(300)
        Dim psi As New ProcessStartInfo("pdftotext", """" & strPdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Using p = Process.Start(psi)
            Dim strText As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return strText
        End Using
    End Function

    ''' <summary>Prints a document with a template of its own title and returns the PDF text; a print error fails the test.</summary>
    Public Function PrintedText(doc As PrintTable, strTitle As String, Optional nColumns As Integer = 25) As String
        doc.strXMLPath = Template(strTitle, nColumns)
        Dim failure As Exception = Nothing
        AddHandler doc.ExceptionEvent, Sub(ex) failure = ex
        Return PrintedText(Sub()
                               doc.Print()
                               If failure IsNot Nothing Then Throw New Exception("print failed", failure)
                           End Sub)

    End Function

    ''' <summary>A row for a table with the text "C0", "C1"... in its columns.</summary>
    Public Function Row(tbl As DataTable) As DataRow
        Dim r As DataRow = tbl.NewRow()
        For i = 0 To tbl.Columns.Count - 1
            r(i) = "C" & i
        Next
        tbl.Rows.Add(r)
        Return r
    End Function
End Module

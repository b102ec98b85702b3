' Stand-in for AxMedXML2Lib.AxMedXML2, an XML report renderer/printer ActiveX control that can't be
' had: a plain control that applies the report's XSL (System.Xml.Xsl), shows the result as text and
' prints it through a PrintDocument, with only the members ReportPrintForm uses.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

Namespace AxMedXML2Lib
    Public Class AxMedXML2
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly m_txtReport As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill}
        Private ReadOnly m_pdReport As New PrintDocument()
        Private m_lines As String() = {}
        Private m_nNextLine As Integer

        Public Sub New()
            Controls.Add(m_txtReport)
            AddHandler m_pdReport.PrintPage, AddressOf PrintReportPage
        End Sub

        ''' <summary>0 for a read-only report, else editable.</summary>
        Public Property Editable As Integer
            Get
                Return If(m_txtReport.ReadOnly, 0, 1)
            End Get
            Set(ByVal value As Integer)
                m_txtReport.ReadOnly = (value = 0)
            End Set
        End Property

        ''' <summary>Whether the report control was created (at EndInit), whether or not its form is shown yet.</summary>
        Public Shadows ReadOnly Property Created As Boolean
            Get
                Return IsHandleCreated AndAlso Not IsDisposed
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>Creates the control's window once it is set up, as an ActiveX host does.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            CreateHandle()
        End Sub

        ''' <summary>Applies the XSL to the XML; 0 on success, 1 when either can't be loaded or applied.</summary>
        Public Function OpenReport(ByVal strXMLAbsolutePath As String, ByVal strXSLAbsolutePath As String) As Integer
            Try
                Dim xsl As New XslCompiledTransform()
                xsl.Load(strXSLAbsolutePath)
                Dim sw As New StringWriter()
                xsl.Transform(strXMLAbsolutePath, Nothing, sw)
                m_lines = ReportLines(sw.ToString())
                Return 0
            Catch ex As Exception
                m_lines = {}
                Return 1
            End Try
        End Function

        ''' <summary>The report's text lines: the text of each markup node, or the lines of plain text.</summary>
        Private Shared Function ReportLines(ByVal strResult As String) As String()
            Dim doc As New XmlDocument()
            Try
                doc.LoadXml(strResult)
            Catch ex As XmlException
                Return strResult.Replace(vbCr, "").Split(ControlChars.Lf)
            End Try
            Return doc.SelectNodes("//text()").Cast(Of XmlNode)().Select(Function(n) n.Value.Trim()).Where(Function(s) s.Length > 0).ToArray()
        End Function

        Public Function ShowReport() As Integer
            m_txtReport.Lines = m_lines
            Return 0
        End Function

        ''' <summary>Prints the report on the current printer; 1 when printing fails.</summary>
        Public Function Print(ByVal nParam As Integer) As Integer
            Try
                m_nNextLine = 0
                m_pdReport.Print()
                Return 0
            Catch ex As Exception When TypeOf ex Is InvalidPrinterException OrElse TypeOf ex Is Win32Exception
                Return 1
            End Try
        End Function

        ''' <summary>0 when the printer is installed (and is then used), else 1.</summary>
        Public Function SetPrinter(ByVal strPrinterName As String) As Integer
            For Each strName As String In PrinterSettings.InstalledPrinters
                If strName = strPrinterName Then
                    m_pdReport.PrinterSettings.PrinterName = strPrinterName
                    Return 0
                End If
            Next
            Return 1
        End Function

        Private Sub PrintReportPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim y As Single = e.MarginBounds.Top
            Dim fLineHeight As Single = Font.GetHeight(e.Graphics)
            Do While m_nNextLine < m_lines.Length AndAlso y + fLineHeight <= e.MarginBounds.Bottom
                e.Graphics.DrawString(m_lines(m_nNextLine), Font, Brushes.Black, e.MarginBounds.Left, y)
                y += fLineHeight
                m_nNextLine += 1
            Loop
            e.HasMorePages = m_nNextLine < m_lines.Length
        End Sub
    End Class
End Namespace

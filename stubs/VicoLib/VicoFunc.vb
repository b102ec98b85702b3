' Stand-in for VicoLib, an outside UI library that can't be had: its printer choice helper and its
' symmetric decryption helper, with only the members CommonLib uses.
Imports System.Drawing.Printing
Imports System.Security.Cryptography
Imports System.Text

Namespace VicoLib
    Public NotInheritable Class VicoFunc
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Lets the user pick one of the installed printers (strPrinterName first chosen) and prints
        ''' the document of the owner's print preview on it. strParam is kept for the callers.
        ''' </summary>
        Public Shared Sub SelectPrinter(ByVal frmOwner As Form, ByVal strPrinterName As String, ByVal strParam As String)
            Dim ppc As PrintPreviewControl = FindPreview(frmOwner)
            If ppc Is Nothing OrElse ppc.Document Is Nothing Then Return
            Using dlg As New Form With {.Text = "选择打印机", .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(300, 70)}
                Dim cmb As New ComboBox With {.Name = "cmbPrinter", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(10, 10), .Width = 280}
                For Each strName As String In PrinterSettings.InstalledPrinters
                    cmb.Items.Add(strName)
                Next
                cmb.SelectedItem = If(String.IsNullOrEmpty(strPrinterName), New PrinterSettings().PrinterName, strPrinterName)
                Dim btnOK As New Button With {.Text = "确定", .DialogResult = DialogResult.OK, .Location = New Point(130, 40)}
                Dim btnCancel As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel, .Location = New Point(215, 40)}
                dlg.Controls.AddRange({cmb, btnOK, btnCancel})
                dlg.AcceptButton = btnOK
                dlg.CancelButton = btnCancel
                If dlg.ShowDialog(frmOwner) <> DialogResult.OK OrElse cmb.SelectedItem Is Nothing Then Return
                ppc.Document.PrinterSettings.PrinterName = CStr(cmb.SelectedItem)
            End Using
            ' The preview leaves its PreviewPrintController on the document (Mono): print for real.
            If ppc.Document.PrintController.IsPreview Then ppc.Document.PrintController = New StandardPrintController()
            ppc.Document.Print()
        End Sub

        Private Shared Function FindPreview(ByVal ctl As Control) As PrintPreviewControl
            If ctl Is Nothing Then Return Nothing
            If TypeOf ctl Is PrintPreviewControl Then Return DirectCast(ctl, PrintPreviewControl)
            For Each child As Control In ctl.Controls
                Dim found As PrintPreviewControl = FindPreview(child)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>Symmetric (AES) decryption of Base64 text, keyed by the appSettings value SymmetricKey.</summary>
    Public Class SymmetricMethod
        Public Function Decrypto(ByVal strSource As String) As String
            Using aes As Aes = Aes.Create()
                Dim key As Byte() = SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(If(Global.System.Configuration.ConfigurationManager.AppSettings("SymmetricKey"), String.Empty)))
                aes.Key = key
                aes.IV = key.Take(16).ToArray()
                Dim data As Byte() = Convert.FromBase64String(strSource)
                Using dec = aes.CreateDecryptor()
                    Return Encoding.UTF8.GetString(dec.TransformFinalBlock(data, 0, data.Length))
                End Using
            End Using
        End Function
    End Class
End Namespace

' Reports an exception to the user in a prompt box, logging every exception except an exact
' ApplicationException first.
Namespace CommonLib
''' <summary>
''' 异常管理
''' </summary>
Public Class clsManageException
    Public Shared Sub ManageException(ByVal ex As Exception)
        ' Any failure while reporting, including a Nothing argument, is swallowed by the outer
        ' Catch.
        Try
            Dim sExceptionType As String = ex.GetType.ToString
            ' Matching on the full type name means only an exact ApplicationException gets the
            ' unlogged prompt; derived types fall through to the general branch.
            Select Case sExceptionType
                Case "System.ApplicationException"
                    MessageBox.Show("提示：" & ex.Message, "提示信息")
                Case Else
                    CommonLib.clsLog.WriteLog(ex)
                    ' A thread abort is logged but never shown.
                    If ex.GetType.ToString = System.Type.GetType("System.Threading.ThreadAbortException").ToString Then
                        Exit Sub
                    Else
                        ' In both branches the message gets the 提示： prefix only if it does not
                        ' already start with it.
                        If ex.StackTrace = "" Then
                            If ex.Message.StartsWith("提示：") Then
                                MessageBox.Show(ex.Message, "提示信息")
                            Else
                                MessageBox.Show("提示：" & ex.Message, "提示信息")
                            End If
                        Else
                            If ex.Message.StartsWith("提示：") Then
                                MessageBox.Show(ex.Message, "提示信息")
                            Else
                                MessageBox.Show("提示：" & ex.Message, "提示信息")
                            End If
                        End If
                    End If
            End Select
        Catch ee As Exception

        End Try
    End Sub
End Class
End Namespace

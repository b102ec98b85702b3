' Appends timestamped entries to a daily text file in a "log" folder under the application's base
' directory, and creates the folder and file when they are missing. Plain messages go to the day's
' ".jyjfLog" file. Exceptions, messages with exceptions and OleDataAcc errors go to the day's
' ".jyjfLogAD" file. Each entry is a timestamp line, then the body, then a line of equals signs
' that separates it from the next. Every overload catches any exception from its own work, so a
' failure while logging is not passed to the caller.
Imports DataAcc

Namespace CommonLib
Public Class clsLog

    Public Overloads Shared Sub WriteLog(ByVal sLog As String)
        Try
            Dim sFile As String
            Dim tmpStreamWriter As IO.StreamWriter
            Dim sFolder As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log")
            ' The "yyyy-MM-dd" stamp gives one file per calendar day, and every entry of that day
            ' is appended to it. The "/" separator works because Windows file APIs accept it as
            ' well as "\".
            sFile = sFolder & "/" & Now.ToString("yyyy-MM-dd") & ".jyjfLog"


            '== 处理文件夹不存在的情况 ''
            If Not System.IO.Directory.Exists(sFolder) Then
                ' CreateDirectory also creates any missing parent folders.
                System.IO.Directory.CreateDirectory(sFolder)
            End If

            '== 处理文件不存在的情况 ''
            If Not (System.IO.File.Exists(sFile)) Then
                Dim FileStream As IO.FileStream

                ' The stream is closed at once, which releases the handle before the StreamWriter
                ' below opens the same path.
                FileStream = System.IO.File.Create(sFile)
                FileStream.Close()
                FileStream = Nothing

            End If

            ' The 1 widens to True for the append argument, so earlier entries of the day are kept
            ' and the new text goes at the end.
            tmpStreamWriter = New System.IO.StreamWriter(sFile, 1)
            ' This overload stamps to the second; the other overloads stamp only to the minute.
            tmpStreamWriter.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            tmpStreamWriter.WriteLine(sLog)

            tmpStreamWriter.WriteLine("==============================================================")

            ' Close flushes the buffered text to disk and releases the file for the next call.
            tmpStreamWriter.Close()
            tmpStreamWriter = Nothing
        Catch ex As Exception

        End Try


    End Sub

    Public Overloads Shared Sub WriteLog(ByVal sMsg As String, ByVal ex As Exception)
        Try
            Dim sFile As String
            Dim tmpStreamWriter As IO.StreamWriter
            Dim sFolder As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log")
            ' Exception entries go to the separate ".jyjfLogAD" file, so they are kept apart from
            ' the plain messages of ".jyjfLog".
            sFile = sFolder & "/" & Now.ToString("yyyy-MM-dd") & ".jyjfLogAD"

            '== 处理文件夹不存在的情况 ''
            If Not System.IO.Directory.Exists(sFolder) Then
                System.IO.Directory.CreateDirectory(sFolder)
            End If

            '== 处理文件不存在的情况 ''
            If Not (System.IO.File.Exists(sFile)) Then
                Dim FileStream As IO.FileStream

                FileStream = System.IO.File.Create(sFile)
                FileStream.Close()
                FileStream = Nothing

            End If

            tmpStreamWriter = New System.IO.StreamWriter(sFile, 1)
            tmpStreamWriter.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm"))

            ' A message that is blank or only whitespace is left out. Otherwise the message is
            ' written trimmed.
            If Not sMsg.Trim = "" Then
                tmpStreamWriter.WriteLine(sMsg.Trim)
            End If

            ' Exception.ToString gives the type, message, any inner exceptions and the stack
            ' trace.
            tmpStreamWriter.WriteLine(ex.ToString())

            tmpStreamWriter.WriteLine("==============================================================")

            tmpStreamWriter.Close()
            tmpStreamWriter = Nothing
        Catch Exp As Exception

        End Try
    End Sub

    Public Overloads Shared Sub WriteLog(ByVal ex As Exception)
        Try
            Dim sFile As String
            Dim tmpStreamWriter As IO.StreamWriter
            Dim sFolder As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log")
            sFile = sFolder & "/" & Now.ToString("yyyy-MM-dd") & ".jyjfLogAD"


            '== 处理文件夹不存在的情况 ''
            If Not System.IO.Directory.Exists(sFolder) Then
                System.IO.Directory.CreateDirectory(sFolder)
            End If

            '== 处理文件不存在的情况 ''
            If Not (System.IO.File.Exists(sFile)) Then
                Dim FileStream As IO.FileStream

                FileStream = System.IO.File.Create(sFile)
                FileStream.Close()
                FileStream = Nothing

            End If

            tmpStreamWriter = New System.IO.StreamWriter(sFile, 1)
            tmpStreamWriter.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm"))

            tmpStreamWriter.WriteLine(ex.ToString())

            tmpStreamWriter.WriteLine("==============================================================")

            tmpStreamWriter.Close()
            tmpStreamWriter = Nothing
        Catch Exp As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Logs the error details an OleDataAcc holds, rather than an exception object.
    ''' </summary>
    Public Overloads Shared Sub WriteLog(ByVal acc As OleDataAcc)
        Try
            Dim sFolder As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log")
            Dim sFile As String = sFolder & "/" & Now.ToString("yyyy-MM-dd") & ".jyjfLogAD"


            '== 处理文件夹不存在的情况 ''
            If Not System.IO.Directory.Exists(sFolder) Then
                System.IO.Directory.CreateDirectory(sFolder)
            End If

            '== 处理文件不存在的情况 ''
            If Not (System.IO.File.Exists(sFile)) Then
                Dim FileStream As IO.FileStream

                FileStream = System.IO.File.Create(sFile)
                FileStream.Close()
                FileStream = Nothing

            End If

            Dim tmpStreamWriter As New System.IO.StreamWriter(sFile, 1)
            tmpStreamWriter.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm"))
            ' In VB, "+" with a Nothing string acts as "&" does, so a null ErroMessage yields just
            ' "Message:".
            tmpStreamWriter.WriteLine("Message:" + acc.ErroMessage)

            ' VB treats a Nothing string as equal to "", so the stack trace line is skipped when
            ' StackTrace is null or empty.
            If acc.StackTrace <> "" Then
                tmpStreamWriter.WriteLine("ex.StackTrace:" + acc.StackTrace)
            End If

            tmpStreamWriter.WriteLine("==============================================================")

            tmpStreamWriter.Close()
            tmpStreamWriter = Nothing
        Catch ex As Exception
            Dim err As String
            err = ex.Message
        End Try


    End Sub

End Class
End Namespace

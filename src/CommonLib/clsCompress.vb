' Packs and unpacks archives in two ways: zip archives through SharpZipLib, and single files
' through a rar.exe expected in the application's base directory. The Compress and UnCompress
' wrappers and the shorter overloads all forward to the full RAR or zip methods with an empty
' password, and a blank password means no password. The RAR methods build a command line with
' QuoteArgument and swap any path containing spaces for its Windows short form through
' GetShortFileName. They then run rar in a hidden window and wait for it to finish.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Checksums
Imports ICSharpCode.SharpZipLib.Core
Imports System.Runtime.InteropServices

Namespace CommonLib
''' <summary>
''' 压缩类，使用C#压缩DLL
''' 压缩文件夹和文件
''' </summary>
Public Class clsCompress
    ''' <summary>
    ''' ANSI Win32 call that writes the short (8.3) form of a path into the supplied buffer and
    ''' returns its length, or 0 on failure.
    ''' </summary>
    Private Declare Function GetShortPathName Lib "kernel32.dll" Alias "GetShortPathNameA" ( _
     ByVal lpszLongPath As String, _
     ByVal lpszShortPath As String, _
     ByVal cchBuffer As Integer) As Integer

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' 压缩一个目录
    ''' </summary>
    ''' <param name="strPath">目录名</param>
    ''' <param name="strFilename">压缩包文件名</param>
    ''' <returns>成功or失败</returns>
    Public Function CompressDirectory(ByVal strPath As String, ByVal strFilename As String) As Boolean
        Return CompressDirectory(strPath, strFilename, "")
    End Function
    ''' <summary>
    ''' 压缩一个目录
    ''' </summary>
    ''' <param name="strPath">目录名</param>
    ''' <param name="strFilename">压缩包文件名</param>
    ''' <param name="strPassword">解压密码</param>
    ''' <returns>成功or失败</returns>
    Public Function CompressDirectory(ByVal strPath As String, ByVal strFilename As String, ByVal strPassword As String) As Boolean
        Dim fz As FastZip
        Dim s As String = strFilename
        ' This is a case-insensitive prefix test. When the archive would sit inside the folder
        ' being zipped, it is built in the temp folder under the same name and moved into place
        ' afterwards, so it is not packed into itself. Any old copy at the target is deleted first
        ' so the move can succeed. Example: for C:\Data and C:\Data\out.zip, the zip is first
        ' written as out.zip in the temp folder.
        If strFilename.ToLower.IndexOf(strPath.ToLower) = 0 Then   ' 将文件压缩到要压缩的目录中的情况
            Dim fi As New FileInfo(strFilename)
            s = Path.GetTempPath & fi.Name
            If File.Exists(strFilename) Then
                File.Delete(strFilename)
            End If
        End If
        fz = New FastZip
        If strPassword.Trim <> "" Then
            fz.Password = strPassword
        End If
        fz.CreateEmptyDirectories = True
        ' Recurses into subfolders with an empty file filter, and because CreateEmptyDirectories
        ' is set, empty folders are stored too.
        fz.CreateZip(s, strPath, True, "")
        fz = Nothing
        If s <> strFilename Then
            File.Move(s, strFilename)
        End If
        ' Returns True whenever it gets here; errors from zipping, deleting or moving are not
        ' caught and reach the caller.
        Return True
    End Function
    ''' <summary>
    ''' 解压缩zip
    ''' </summary>
    ''' <param name="strDirectory">目标文件夹</param>
    ''' <param name="strFilename">压缩文件名称</param>
    ''' <returns>是否成功</returns>
    Public Function UnCompressDirectory(ByVal strDirectory As String, ByVal strFilename As String) As Boolean
        Return UnCompressDirectory(strDirectory, strFilename, "")
    End Function
    ''' <summary>
    ''' 解压缩zip
    ''' </summary>
    ''' <param name="strDirectory">目标文件夹</param>
    ''' <param name="strFilename">文件名称</param>
    ''' <param name="sPassword">解压密码</param>
    ''' <returns>是否成功</returns>
    Public Function UnCompressDirectory(ByVal strDirectory As String, ByVal strFilename As String, ByVal sPassword As String) As Boolean
        Dim s As FileStream
        If Not IO.Directory.Exists(strDirectory) Then
            Directory.CreateDirectory(strDirectory)
        End If
        Dim oStream As Stream = Nothing
        s = Nothing
        Dim oUnZip As ZipInputStream = Nothing
        Try
            oStream = File.OpenRead(strFilename)
            oUnZip = New ZipInputStream(oStream)
            If sPassword.Trim <> "" Then
                oUnZip.Password = sPassword
            End If
            Dim strLocalFilename As String
            Dim objContent As ZipEntry = oUnZip.GetNextEntry
            While Not IsNothing(objContent)
                ' Only the file-name part of each entry is kept, so the archive is flattened into
                ' strDirectory. Files from different folders with the same name overwrite each
                ' other, and folder entries, whose file name is empty, are skipped.
                strLocalFilename = Path.GetFileName(objContent.Name)
                If Not Directory.Exists(strDirectory) Then
                    Directory.CreateDirectory(strDirectory)
                End If
                ' The trailing backslash is added once and then kept for every later entry.
                If strDirectory.EndsWith("\") = False Then
                    strDirectory &= "\"
                End If
                If strLocalFilename <> System.String.Empty Then
                    s = File.Create(strDirectory + strLocalFilename)
                    Dim iSize As Integer = 2048
                    Dim intData As Integer
                    ' VB array bounds are inclusive, so this buffer holds 2049 bytes; Read fills
                    ' up to that many per pass until it returns 0 at the end of the entry.
                    Dim arrData(iSize) As Byte
                    Do
                        intData = oUnZip.Read(arrData, 0, arrData.Length)
                        If intData <= 0 Then
                            Exit Do
                        Else
                            s.Write(arrData, 0, intData)
                        End If
                    Loop
                    s.Close()
                    s = Nothing
                End If
                objContent = oUnZip.GetNextEntry
            End While
            oUnZip.Close()
            oUnZip = Nothing
            Return True
        Catch ex As Exception
            clsLog.WriteLog(ex)
            Return False
        Finally
            If Not IsNothing(s) Then
                s.Close()
                s = Nothing
            End If
            If Not IsNothing(oUnZip) Then
                oUnZip.Close()
                oUnZip = Nothing
            End If
            If Not IsNothing(oStream) Then
                oStream.Close()
                oStream = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' 使用rar命令压缩一个文件
    ''' </summary>
    ''' <param name="strFile">要压缩的文件名（全路径）</param>
    ''' <returns>成功：True；失败：False</returns>
    Public Function Compress(ByVal strFile As String, ByVal sPWD As String) As Boolean
        Return CompressByRar("", strFile, sPWD)
    End Function
    Public Function Compress(ByVal strFile As String) As Boolean
        Return CompressByRar("", strFile)
    End Function
    ''' <summary>
    ''' 解压缩RAR主文件
    ''' </summary>
    ''' <param name="strDirectory">目标目录名</param>
    ''' <param name="strFilename">压缩包文件名</param>
    ''' <param name="sPWD">解压密码</param>
    ''' <returns>成功：True；失败：False</returns>
    Public Function UnCompress(ByVal strDirectory As String, ByVal strFilename As String, ByVal sPWD As String) As Boolean
        Return UnCompressByRar(strDirectory, strFilename, sPWD)
    End Function
    Public Function UnCompress(ByVal strDirectory As String, ByVal strFilename As String) As Boolean
        Return UnCompressByRar(strDirectory, strFilename)
    End Function
    ''' <summary>
    ''' Fills a 600-character buffer for the API and keeps the number of characters it returns; a
    ''' zero return gives an empty string, and anything from the first NUL onward is cut off.
    ''' </summary>
    Public Function GetShortFileName(ByVal LongFileName As String) As String
        Dim aa As String = New String("|"c, 600)
        Dim j As Integer
        Dim ret As Long
        Dim str As String
        ret = GetShortPathName(LongFileName, aa, Len(aa))
        str = Left(aa, CInt(ret))
        j = 0
        j = str.IndexOf(Chr(0))
        If j > 0 Then
            str = str.Substring(0, j)
        End If
        Return str
    End Function
    ''' <summary>
    ''' 使用rar命令压缩一个文件
    ''' </summary>
    ''' <param name="sDir">存放文件的文件夹</param>
    ''' <param name="strFile">要压缩的文件名（全路径）</param>
    ''' <returns>成功：True；失败：False</returns>
    Public Function CompressByRar(ByVal sDir As String, ByVal strFile As String) As Boolean
        Return CompressByRar(sDir, strFile, "")
    End Function
    ''' <summary>
    ''' 使用rar命令压缩一个文件
    ''' </summary>
    ''' <param name="sDir">存放文件的文件夹</param>
    ''' <param name="strFile">要压缩的文件名（全路径）</param>
    ''' <param name="sPWD">压缩密码</param>
    ''' <returns>成功：True；失败：False</returns>
    Public Function CompressByRar(ByVal sDir As String, ByVal strFile As String, ByVal sPWD As String) As Boolean
        Try
            ' The archive is always named after the source with .z appended, and any existing one
            ' is deleted first so that the existence check below only sees a fresh result.
            Dim defaultFileInfo As New FileInfo(strFile & ".z")
            If defaultFileInfo.Exists Then
                defaultFileInfo.Delete()
            End If
            Dim sParameters As String, sTargetFilename As String, sSourceFilename As String
            ' A path with spaces is passed in its short form; QuoteArgument still wraps every
            ' path.
            If strFile.IndexOf(" "c) >= 0 Then
                sSourceFilename = GetShortFileName(strFile)
            Else
                sSourceFilename = strFile
            End If
            sTargetFilename = strFile & ".z"
            If sPWD.Trim <> "" Then
                ' rar switches: a adds to an archive, -o+ overwrites existing files, -df deletes
                ' the source file once it is archived, -p sets the password, and -- ends the
                ' switches so that a name beginning with a dash is read as a file.
                sParameters = "a -o+ -df " & QuoteArgument("-p" & sPWD) & " -- " & QuoteArgument(sTargetFilename) & Space(1) & QuoteArgument(sSourceFilename)
            Else
                sParameters = "a -o+ -df -- " & QuoteArgument(sTargetFilename) & Space(1) & QuoteArgument(sSourceFilename)
            End If
            Dim oStartInfo As System.Diagnostics.ProcessStartInfo
            oStartInfo = New System.Diagnostics.ProcessStartInfo(System.AppDomain.CurrentDomain.BaseDirectory & "\rar.exe")
            oStartInfo.WindowStyle = ProcessWindowStyle.Hidden
            oStartInfo.Arguments = sParameters
            ' Waits with no time limit; the Using block disposes the process handle after rar
            ' exits.
            Using oRar As System.Diagnostics.Process = System.Diagnostics.Process.Start(oStartInfo)
                oRar.WaitForExit()
            End Using
            ' Success is judged by whether the archive exists, not by rar's exit code.
            If Not File.Exists(sTargetFilename) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' 解压缩RAR主文件
    ''' </summary>
    ''' <param name="strDirectory">目标目录名</param>
    ''' <param name="strFilename">压缩包文件名（全路径）</param>
    ''' <returns>成功：True；失败：False</returns>
    Public Function UnCompressByRar(ByVal strDirectory As String, ByVal strFilename As String) As Boolean
        Return UnCompressByRar(strDirectory, strFilename, "")
    End Function
    ''' <summary>
    ''' 解压缩RAR主文件
    ''' </summary>
    ''' <param name="strDirectory">目标目录名</param>
    ''' <param name="strFilename">压缩包文件名（全路径）</param>
    ''' <param name="sPWD">解压缩密码</param>
    ''' <returns>成功：True；失败：False</returns>
    Public Function UnCompressByRar(ByVal strDirectory As String, ByVal strFilename As String, ByVal sPWD As String) As Boolean
        Try
            Dim oProcess As New System.Diagnostics.Process
            Dim oStartInfo As System.Diagnostics.ProcessStartInfo
            Dim sparameters As String
            Dim sSourceFilename As String
            ' Same short-path substitution as CompressByRar.
            If strFilename.IndexOf(" "c) >= 0 Then
                sSourceFilename = GetShortFileName(strFilename)
            Else
                sSourceFilename = strFilename
            End If
            oStartInfo = New System.Diagnostics.ProcessStartInfo(System.AppDomain.CurrentDomain.BaseDirectory & "\rar.exe")
            If sPWD.Trim <> "" Then
                ' The e command extracts every file into one folder without its stored paths; -o+
                ' overwrites files already there.
                sparameters = "e -o+ " & QuoteArgument("-p" & sPWD) & " -- " & QuoteArgument(sSourceFilename)
            Else
                sparameters = "e -o+ -- " & QuoteArgument(sSourceFilename)
            End If
            ' With no destination given, rar extracts into the current directory inherited from
            ' this process.
            If strDirectory <> "" Then
                sparameters &= Space(1) & QuoteArgument(strDirectory)
            End If
            oStartInfo.WindowStyle = ProcessWindowStyle.Hidden
            oStartInfo.Arguments = sparameters
            Using oRar As System.Diagnostics.Process = System.Diagnostics.Process.Start(oStartInfo)
                oRar.WaitForExit()
                ' True only when rar exited with code 0.
                Return oRar.ExitCode = 0
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Quotes one argument under the Microsoft C runtime command-line rules, where backslashes are
    ''' literal unless they come before a quote. A run of backslashes before a quote is doubled and
    ''' gets one more escaping slash, and a trailing run is doubled before the closing quote.
    ''' Examples: a\"b becomes "a\\\"b", and C:\dir\ becomes "C:\dir\\".
    ''' </summary>
    Private Shared Function QuoteArgument(ByVal sValue As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim nSlashes As Integer = 0
        sb.Append(""""c)
        ' nSlashes counts pending backslashes until the next character decides how many to write.
        For Each c As Char In sValue
            If c = "\"c Then
                nSlashes += 1
            Else
                If c = """"c Then
                    sb.Append("\"c, nSlashes * 2 + 1)
                Else
                    sb.Append("\"c, nSlashes)
                End If
                nSlashes = 0
                sb.Append(c)
            End If
        Next
        sb.Append("\"c, nSlashes * 2)
        sb.Append(""""c)
        Return sb.ToString()
    End Function
End Class
End Namespace

' XMLParser, clsCompress, clsIniFile, GlobalAPI, USBMonitor, MeDNAPASS, and
' clsValidate, clsManageException and clsLog.
Imports System.Runtime.InteropServices

''' <summary>
''' The tests run against the real file system, the registry under the current user and the
''' program's own folder, and check each utility class through its public results rather than its
''' internals.
''' </summary>
Public Class UtilityTests
    <Fact>
    Public Sub XMLParserWritesReadsAndRemovesElementsAndAttributes()
        Dim strFile As String = Path.Combine(TempDir(), "style.xml")
        File.WriteAllText(strFile, "<root><item name=""a""/></root>")
        Dim xp As New XMLParser
        Assert.True(xp.LoadFile(strFile))
        Assert.True(xp.SetAttribContent("/root/item", "name", "b"))
        ' SetAttribContent only changes an attribute that already exists, so a name the element
        ' lacks gives False and adds nothing.
        Assert.False(xp.SetAttribContent("/root/item", "missing", "c"))
        Assert.True(xp.AddChildEle("/root", "note", "备注"))
        ' Saving over the same path and reading it back with a second parser proves the changes,
        ' including the non-ASCII text, reach the file.
        Assert.True(xp.SaveFile(strFile))

        Dim xp2 As New XMLParser
        Assert.True(xp2.LoadFile(strFile))
        Assert.Equal("b", xp2.GetAttribContent("/root/item", "name"))
        ' A path that matches no node gives Nothing rather than an error.
        Assert.Null(xp2.GetAttribContent("/root/none", "name"))
        Assert.Equal("备注", xp2.GetElementContent("/root/note"))
        ' The count is of the children of /root: the original item plus the added note make 2, and
        ' removing note leaves 1.
        Assert.Equal(2, xp2.GetNodeCount("/root"))
        Assert.True(xp2.RemoveAttrib("/root/item", "name"))
        Assert.Null(xp2.GetAttribContent("/root/item", "name"))
        Assert.True(xp2.RemoveChildEle("/root", "note"))
        Assert.Equal(1, xp2.GetNodeCount("/root"))
        ' A missing file makes LoadFile return False instead of throwing.
        Assert.False(xp2.LoadFile(strFile & ".missing"))
    End Sub

    <Fact>
    Public Sub ClsCompressZipsAFolderAndUnzipsItToEqualFiles()
        Dim strSource As String = TempDir()
        File.WriteAllText(Path.Combine(strSource, "a.txt"), "甲乙丙")
        Directory.CreateDirectory(Path.Combine(strSource, "sub"))
        ' A 5000-byte binary file in a subfolder checks that non-text data and nested files
        ' survive the round trip.
        File.WriteAllBytes(Path.Combine(strSource, "sub", "b.bin"), Enumerable.Range(0, 5000).Select(Function(i) CByte(i Mod 251)).ToArray())
        Dim strZip As String = Path.Combine(TempDir(), "pack.zip")
        Dim zip As New clsCompress
        Assert.True(zip.CompressDirectory(strSource, strZip, "pw"))
        Dim strTarget As String = TempDir()
        Assert.True(zip.UnCompressDirectory(strTarget, strZip, "pw"))
        Assert.Equal(File.ReadAllBytes(Path.Combine(strSource, "a.txt")), File.ReadAllBytes(Path.Combine(strTarget, "a.txt")))
        ' Folders in the archive are dropped: every file lands directly in the target.
        Assert.Equal(File.ReadAllBytes(Path.Combine(strSource, "sub", "b.bin")), File.ReadAllBytes(Path.Combine(strTarget, "b.bin")))
        ' A wrong password or a missing archive fails.
        Assert.False(zip.UnCompressDirectory(TempDir(), strZip, "wrong"))
        ' Without a password argument the call still compiles, so the password is optional, and a
        ' missing archive gives False.
        Assert.False(zip.UnCompressDirectory(TempDir(), strZip & ".missing"))
    End Sub

    <Fact>
    Public Sub ClsIniFileWritesAndReadsKeysOfARealIniFile()
        Dim strFile As String = Path.Combine(TempDir(), "setting.ini")
        ' The file uses bare LF line ends and a ';' comment line, so reading must cope with both.
        File.WriteAllText(strFile, "; 设置" & vbLf & "[Server]" & vbLf & "Host = old" & vbLf & "[Other]" & vbLf & "x=1" & vbLf)
        Dim ini As New clsIniFile(strFile)
        ' Section and key match whatever their case, and the spaces around '=' are dropped, so
        ' "Host = old" reads as "old".
        Assert.Equal("old", ini.IniReadValue("server", "HOST"))
        Assert.True(ini.IniWriteValue("Server", "Host", "127.0.0.1"))
        Assert.True(ini.IniWriteValue("Server", "Port", "8080"))
        ' Writing to a section that does not exist yet creates it.
        Assert.True(ini.IniWriteValue("New", "Name", "Ward1"))
        Dim ini2 As New clsIniFile(strFile)
        Assert.Equal("127.0.0.1", ini2.IniReadValue("Server", "Host"))
        Assert.Equal("8080", ini2.IniReadValue("Server", "Port"))
        Assert.Equal("1", ini2.IniReadValue("Other", "x"))
        Assert.Equal("Ward1", ini2.IniReadValue("New", "Name"))
        ' A missing key reads as an empty string, not Nothing.
        Assert.Equal("", ini2.IniReadValue("Server", "Missing"))
        ' Values longer than the 255-character buffer come back cut.
        ini2.IniWriteValue("Server", "Long", New String("x"c, 300))
        ' 300 characters go in and 254 come back: the 255-character buffer keeps one slot for the
        ' terminator.
        Assert.Equal(254, ini2.IniReadValue("Server", "Long").Length)
    End Sub

    <Fact>
    Public Sub GlobalAPIPointsThePdfPrinterAtAFolder()
        Dim strDir As String = TempDir()
        ' Pointing the printer at a folder writes its settings under VIRTUAL_PDFCREATOR in the
        ' current user's registry, which the next lines read directly.
        Assert.True(GlobalAPI.GetPDFCreatorInfo("out.pdf", strDir))
        Assert.True(GlobalAPI.IsExistPDFCreator())
        Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(GlobalAPI.VIRTUAL_PDFCREATOR)
            Assert.Equal(strDir, key.GetValue(GlobalAPI.AUTOSAVEDIRECTORY))
            ' The auto-save flag is stored as the string "1", not as a number.
            Assert.Equal("1", key.GetValue(GlobalAPI.USEAUTOSAVE))
        End Using
    End Sub

    ''' <summary>
    ''' Registering the same string again returns the id already registered in the session, so the
    ''' test can compare it with the monitor's id.
    ''' </summary>
    <DllImport("user32.dll")>
    Private Shared Function RegisterWindowMessage(ByVal lpString As String) As IntPtr
    End Function

    <Fact>
    Public Sub USBMonitorRaisesKeyMessagesAndDeviceChangesWhileEnabled()
        Using f As New Form, mon As New USBMonitor(f.Handle)
            Dim events As New List(Of String)
            AddHandler mon.OnUSBKeyChanged, Sub(id, bIn) events.Add(If(id, "-") & ":" & bIn.ToString())
            ' m_Internal is the NativeWindow that receives the messages, so its WndProc is driven
            ' directly without a real device.
            Dim win As Object = Field(mon, "m_Internal")
            Dim push As Integer = CType(Field(win, "MSG_PUSH_KEYMessageId"), IntPtr).ToInt32()
            Assert.Equal(push, RegisterWindowMessage("PUSH USBKEY").ToInt32())
            ' The WParam of 7 becomes the key id "7"; the push message reports True and the pull
            ' message reports False.
            Invoke(win, "WndProc", Message.Create(IntPtr.Zero, push, New IntPtr(7), IntPtr.Zero))
            Invoke(win, "WndProc", Message.Create(IntPtr.Zero, CType(Field(win, "MSG_PULL_KEYMessageId"), IntPtr).ToInt32(), New IntPtr(7), IntPtr.Zero))
            ' &H219 is WM_DEVICECHANGE, which raises the event with a Nothing id, shown as "-",
            ' and False.
            Invoke(win, "WndProc", Message.Create(IntPtr.Zero, &H219, IntPtr.Zero, IntPtr.Zero))
            mon.Enabled = False
            ' While Enabled is False the device change is ignored, so only three events are
            ' recorded.
            Invoke(win, "WndProc", Message.Create(IntPtr.Zero, &H219, IntPtr.Zero, IntPtr.Zero))
            Assert.Equal({"7:True", "7:False", "-:False"}, events.ToArray())
            ' Enabled again, the monitor keeps its own server window and does not take over the form's.
            mon.Enabled = True
            Assert.NotEqual(f.Handle, CType(win, NativeWindow).Handle)
        End Using
        ' A zero window handle is refused with USBMonitorException.
        Assert.Throws(Of USBMonitorException)(Function() New USBMonitor(IntPtr.Zero))
    End Sub

    <Fact>
    Public Sub MeDNAPASSInitialisesAndChecksAPrescription()
        Dim pass As New MeDNAPASS
        Assert.True(pass.Init("1001", "王医生", "D1", "内科"))
        Assert.True(pass.IsValid)
        ' Patient info with only an ID is rejected. The next call also fills visit, name, sex and
        ' birthday, and it is accepted.
        Assert.False(pass.SetPatientInfo(New GlobalType.struct_PASSPatientInfo With {.strPatientID = "P1"}))
        Assert.True(pass.SetPatientInfo(New GlobalType.struct_PASSPatientInfo With {.strPatientID = "P1", .strVisitID = "1", .strName = "张三", .strSex = "男", .dtBirthday = New Date(1980, 1, 1)}))
        Dim recipe As New GlobalType.struct_PASSRecipeInfo With {.strOrderUniqueCode = "O1", .strDrugCode = "D01", .strDrugName = "阿莫西林", .strSingleDose = "0.5", .strDoseUnit = "g",
            .nFreq_Counter = 1, .nFreq_Interval = 8, .strFreq_Interval_Unit = "小时", .dtStartOrderDate = Date.Today, .strRouteName = "口服", .strGroupTag = "1", .strOrderType = "0", .strDoctorName = "王医生"}
        Assert.True(pass.SetRecipeInfo(New List(Of GlobalType.struct_PASSRecipeInfo) From {recipe}))
        ' GetWarn gives 0 for this single plain order, found by its unique code "O1".
        Assert.Equal(0, pass.GetWarn("O1"))
        Assert.True(pass.Quit())
    End Sub

    <Fact>
    Public Sub ValidateAndLoggingWriteTheirLog()
        Dim strLogDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log")
        Dim strDay As String = Date.Now.ToString("yyyy-MM-dd")
        ' The log files are shared by the whole day, so a fresh GUID mark makes sure the
        ' assertions find this run's lines.
        Dim strMark As String = Guid.NewGuid().ToString("N")
        clsLog.WriteLog("plain " & strMark)
        ' ManageException both logs and shows exactly one dialog, which AnswerDialogs answers and
        ' reports by its text.
        Assert.Equal({"提示信息"}, AnswerDialogs(Sub() clsManageException.ManageException(New InvalidOperationException("managed " & strMark))))
        clsLog.WriteLog("with message " & strMark, New Exception("inner " & strMark))
        ' Plain messages go to the .jyjfLog file. Exception entries, both from ManageException and
        ' from WriteLog with an exception, go to .jyjfLogAD.
        Assert.Contains("plain " & strMark, File.ReadAllText(Path.Combine(strLogDir, strDay & ".jyjfLog")))
        Dim strAD As String = File.ReadAllText(Path.Combine(strLogDir, strDay & ".jyjfLogAD"))
        Assert.Contains("managed " & strMark, strAD)
        Assert.Contains("inner " & strMark, strAD)
        ' GlobalFunc's writers make the day's file under EmrsLog.
        GlobalFunc.WriteLogEntry("entry " & strMark)
        GlobalFunc.WriteExceptionToLog(New ArgumentException("fault " & strMark))
        ' Single requires exactly one log file for the day in EmrsLog, holding both the plain
        ' entry and the exception.
        Dim strEmrsLog As String = File.ReadAllText(Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EmrsLog"), "*" & strDay & ".log").Single())
        Assert.Contains("entry " & strMark, strEmrsLog)
        Assert.Contains("fault " & strMark, strEmrsLog)

        ' Lengths count GBK bytes unless Unicode is asked for.
        Assert.True(clsValidate.MaxLengthValidate("ab中", 4, False))
        Assert.False(clsValidate.MaxLengthValidate("ab中", 3, False))
        Assert.True(clsValidate.MaxLengthValidate("ab中", 3, True))
        Dim tbl As New DataTable
        tbl.Columns.Add("name", GetType(String))
        Dim row = tbl.Rows.Add("  中文  ")
        ' The DataRow overload trims the cell in place. "  中文  " becomes "中文", which is 4 GBK
        ' bytes and fits the limit of 4.
        Assert.True(clsValidate.MaxLengthValidate(row, "name", 4, False))
        Assert.Equal("中文", row("name"))
        Assert.True(clsValidate.IsNumericObj("12.5"))
        Assert.False(clsValidate.IsDateObj("不是日期"))
    End Sub

    <Fact>
    Public Sub SetNetDiskUserInfoReadsEachEntryOfTheSettingFile()
        ' The file is read where the code looks for it: the program folder cut at its last backslash.
        Dim strFile As String = Application.ExecutablePath.Substring(0, Application.ExecutablePath.LastIndexOf("\") + 1) & "\NetDiskSetting.xml"
        ' The password is AES-encrypted with a key hashed by SHA-256 from the SymmetricKey setting
        ' and an IV made of the key's first 16 bytes, then Base64-encoded. The first check passes
        ' only if the reader accepts this form.
        Dim key As Byte() = Security.Cryptography.SHA256.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(Configuration.ConfigurationManager.AppSettings("SymmetricKey")))
        Dim strPassword As String
        Using aes = Security.Cryptography.Aes.Create()
            Dim plain As Byte() = Text.Encoding.UTF8.GetBytes("口令1")
            strPassword = Convert.ToBase64String(aes.CreateEncryptor(key, key.Take(16).ToArray()).TransformFinalBlock(plain, 0, plain.Length))
        End Using
        Try
            File.WriteAllText(strFile, "<NetDiskSetting><disk path=""\\server\share"" user=""doc"" password=""" & strPassword & """/></NetDiskSetting>")
            Assert.True(GlobalFunc.SetNetDiskUserInfo())
            File.WriteAllText(strFile, "<NetDiskSetting><disk path=""\\server\share"" user=""doc""/></NetDiskSetting>")
            ' An entry without a password attribute makes the whole read return False.
            Assert.False(GlobalFunc.SetNetDiskUserInfo())
        Finally
            ' The file sits in the program folder, so it is deleted even when an assertion fails.
            File.Delete(strFile)
        End Try
    End Sub
End Class

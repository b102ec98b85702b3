' Test helpers: a fresh server store for each test, and forms shown under Xvfb whose drawing is
' read back from the screen.
Imports IHDWSAccess

Public Module Fixture
    ''' <summary>An empty server store in a file of its own; message boxes are answered, not shown.</summary>
    Public Function FreshStore() As CIHDStoreData
        VicoLib.VicoMessageBox.bShowMessageBox = False
        CIHDStore.Load(Path.Combine(Path.GetTempPath(), "ihdstore-" & Guid.NewGuid().ToString("N") & ".xml"))
        Return CIHDStore.Data
    End Function

    Public Function TempDir() As String
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "commonlib-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    Public Function Host(ctl As Control, Optional size As Size = Nothing) As Form
        Dim f As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0), .ClientSize = If(size.IsEmpty, New Size(ctl.Width + 20, ctl.Height + 20), size)}
        f.Controls.Add(ctl)
        f.Show()
        Pump()
        Return f
    End Function

    Public Sub Pump()
        For i = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
    End Sub

    Public Function Snap(ctl As Control) As Bitmap
        ctl.Refresh()
        Pump()
        Dim bmp As New Bitmap(ctl.Width, ctl.Height)
        Using g = Graphics.FromImage(bmp)
            g.CopyFromScreen(ctl.PointToScreen(Point.Empty), Point.Empty, ctl.Size)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Runs an action that shows modal dialogs, closing each dialog shortly after it opens with
    ''' its cancel result (or the result it is given); returns the titles of the dialogs closed.
    ''' </summary>
    Public Function AnswerDialogs(action As Action, Optional answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim before As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim closed As New List(Of String)
        Using t As New Timer With {.Interval = 150}
            AddHandler t.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                       If Not before.Contains(f) AndAlso f.Modal Then
                                           closed.Add(f.Text)
                                           If answer Is Nothing OrElse Not answer(f) Then f.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return closed
    End Function

    ''' <summary>Types text into a control as key strokes (WM_CHAR messages), as a user would.</summary>
    Public Sub TypeText(ctl As Control, strText As String)
        Dim xplat As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUI")
        Dim msgType As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.Msg")
        Dim send = xplat.GetMethod("SendMessage", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public, Nothing, {GetType(IntPtr), msgType, GetType(IntPtr), GetType(IntPtr)}, Nothing)
        For Each ch In strText
            send.Invoke(Nothing, {ctl.Handle, [Enum].ToObject(msgType, &H102), New IntPtr(AscW(ch)), New IntPtr(1)})
        Next
        Pump()
    End Sub

    ''' <summary>Reads a private or friend member of the library's objects.</summary>
    Public Function Field(obj As Object, name As String) As Object
        Dim t As Type = obj.GetType()
        Do While t IsNot Nothing
            Dim f = t.GetField(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
            If f IsNot Nothing Then Return f.GetValue(obj)
            Dim p = t.GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
            If p IsNot Nothing Then Return p.GetValue(obj, Nothing)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(obj.GetType().Name, name)
    End Function

    ''' <summary>Calls a private or friend method of the library's objects.</summary>
    Public Function Invoke(obj As Object, name As String, ParamArray args As Object()) As Object
        Dim t As Type = obj.GetType()
        Do While t IsNot Nothing
            Dim m = t.GetMethods(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.DeclaredOnly).FirstOrDefault(Function(x) x.Name = name AndAlso x.GetParameters().Length = args.Length)
            If m IsNot Nothing Then Return m.Invoke(obj, args)
            t = t.BaseType
        Loop
        Throw New MissingMethodException(obj.GetType().Name, name)
    End Function
End Module

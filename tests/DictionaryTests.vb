' The dictionary input and its popup, the dictionary dialog, and the extended input
' box, on dictionaries put in the server stand-in's store.
Public Class DictionaryTests
    ''' <summary>
    ''' Builds a code config with an outer code length of 6 and one item for each "input|name|code"
    ''' string, then appends it to the store as a dictionary row for the given coding index. For
    ''' example, "LS|流食|D01" gives input code LS, name 流食 and item code D01. A string with fewer
    ''' than three pipe-separated parts makes parts(2) throw.
    ''' </summary>
    Private Shared Sub AddDictionary(store As CIHDStoreData, e As IHDEnumOuterCodingIndex, ParamArray items As String())
        Dim cfg As New IHDCodeConfig With {.nOuterCodeLength = 6, .clsListItemInfo = New List(Of IHDItemInfo)}
        For Each strItem In items
            ' The split does no trimming, so any spaces around a part stay in the stored codes.
            Dim parts = strItem.Split("|"c)
            cfg.clsListItemInfo.Add(New IHDItemInfo With {.strInputCode = parts(0), .strItemName = parts(1), .strItemCode = parts(2)})
        Next
        store.Dictionaries.Add(New CIHDDictionaryRow With {.eOuterCodingIndex = e, .clsCodeConfig = cfg})
    End Sub

    ''' <summary>
    ''' Calls the input box's private KeyDown handler through reflection, with the inner text box as
    ''' sender, instead of sending a real key. It then pumps messages so the popup can show or hide
    ''' and the selection event can fire before the caller asserts.
    ''' </summary>
    Private Shared Sub PressKey(cd As ComboDictionary, key As Keys)
        Invoke(cd, "etxt_Input_KeyDown", Field(cd, "etxt_Input"), New KeyEventArgs(key))
        Pump()
    End Sub

    <Fact>
    Public Sub ComboDictionaryFindsAndSelectsAStoredDictionaryItem()
        ' Each test gets a new store, so dictionaries added by other tests cannot reach this
        ' lookup.
        Dim store = FreshStore()
        AddDictionary(store, IHDEnumOuterCodingIndex.膳食, "LS|流食|D01", "BLS|半流食|D02", "PF|普食|D03")
        ' An item without an input code is listed too.
        store.Dictionaries.Single().clsCodeConfig.clsListItemInfo.Add(New IHDItemInfo With {.strItemName = "禁食", .strItemCode = "D04"})
        ' DictionaryType decides which stored dictionary the control loads.
        Dim cd As New ComboDictionary With {.DictionaryType = IHDEnumOuterCodingIndex.膳食, .Size = New Size(150, 24)}
        Dim selected As New List(Of IHDItemInfo)
        ' Records every DictItemSelected raise; the Single() calls below fail if the selection
        ' fired zero times or more than once.
        AddHandler cd.DictItemSelected, Sub(s, item) selected.Add(item)
        Using f = Host(cd, New Size(300, 300))
            PressKey(cd, Keys.F9)
            Dim popup As ComboDictionaryForm = Field(cd, "formDict")
            Assert.True(popup.Visible)
            Dim lst As ListBox = Field(popup, "lst_Items")
            ' Four items: the three from AddDictionary plus the one added without an input code.
            Assert.Equal(4, lst.Items.Count)
            ' Typing filters by input code: the exact code first, then codes that contain it.
            CType(Field(cd, "etxt_Input"), TextBox).Text = "ls"
            ' Lowercase "ls" matches LS exactly and BLS by containment. PF and the item with no
            ' code drop out, which leaves two with LS first.
            Assert.Equal(2, lst.Items.Count)
            ' Enter takes the first listed item, LS, and closes the popup.
            PressKey(cd, Keys.Enter)
            Assert.Equal("流食", selected.Single().strItemName)
            Assert.Equal("D01", selected.Single().strItemCode)
            Assert.False(popup.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ComboDictionaryReadsClinicIndexAndDrugStockDictionariesAndReportsAnUnknownOne()
        Dim store = FreshStore()
        ' The clinic index list has its own code length, 4, apart from any coding-index
        ' dictionary.
        store.ClinicIndexDepts.nOuterCodeLength = 4
        store.ClinicIndexDepts.clsListDict.Add(New IHDDict With {.strInputCode = "NK", .strItemName = "内科", .strItemCode = "0101"})
        ' The drug stock row is found by its name; only a control whose DrugStock equals 西药房 reads
        ' this list.
        store.DrugStocks.Add(New CIHDDrugStockRow With {.strDrugStock = "西药房", .clsDict = New IHDDictAndLength With {.nOuterCodeLength = 8,
            .clsListDict = New List(Of IHDDict) From {New IHDDict With {.strInputCode = "AMXL", .strItemName = "阿莫西林", .strItemCode = "X001"}}}})
        ' Senders go into a set, so a control that raises LoadDictFailed more than once is counted
        ' once.
        Dim failed As New HashSet(Of Object)
        Dim names As New List(Of String)
        ' Four controls, in this order: the clinic index, a known drug stock, an unknown drug
        ' stock, and a dictionary type never added to the store.
        For Each cd In {New ComboDictionary With {.ClinicIndex = True}, New ComboDictionary With {.FromDrugStock = True, .DrugStock = "西药房"},
                        New ComboDictionary With {.FromDrugStock = True, .DrugStock = "无此药房"}, New ComboDictionary With {.DictionaryType = IHDEnumOuterCodingIndex.估价材料}}
            AddHandler cd.LoadDictFailed, Sub(s) failed.Add(s)
            AddHandler cd.DictItemSelected, Sub(s, item) names.Add(item.strItemName)
            Using f = Host(cd, New Size(300, 300))
                PressKey(cd, Keys.F9)
                ' Enter is pressed only when the popup actually opened; a failed load leaves it
                ' hidden, so those two controls select nothing.
                If CType(Field(cd, "formDict"), Form).Visible Then PressKey(cd, Keys.Enter)
            End Using
        Next
        ' The names follow the loop order, and only the first two controls produce one.
        Assert.Equal({"内科", "阿莫西林"}, names.ToArray())
        ' An unknown drug stock and a dictionary the server does not have both fail to load.
        Assert.Equal(2, failed.Count)
        ' The clinic index control also has FromDrugStock False, so this check alone would pass
        ' for it; the names assertion is what shows it loaded.
        Assert.True(failed.All(Function(s) CType(s, ComboDictionary).DrugStock = "无此药房" OrElse Not CType(s, ComboDictionary).FromDrugStock))
    End Sub

    <Fact>
    Public Sub ComboDictionaryLimitsTypedTextToTheCodeLengthThenToItsByteLength()
        ' FreshStore's result is used only to add the dictionary, which the control then reads
        ' from the shared store.
        AddDictionary(FreshStore(), IHDEnumOuterCodingIndex.中医治疗, "ZJ|针灸|Z01")
        ' MaxByteLength applies only while the popup is closed.
        Dim cd As New ComboDictionary With {.DictionaryType = IHDEnumOuterCodingIndex.中医治疗, .MaxByteLength = 5}
        Using f = Host(cd, New Size(300, 100))
            Dim box As TextBox = Field(cd, "etxt_Input")
            ' While the popup is open, input stops at the dictionary's code length (6 characters).
            PressKey(cd, Keys.F9)
            ' Eight characters are typed and six are kept: "zjabcd".
            TypeText(box, "zjabcdef")
            Assert.Equal("zjabcd", box.Text)
            ' Closed again, the text is limited by bytes, a Chinese character counting two in GBK.
            PressKey(cd, Keys.Escape)
            ' Setting Text directly bypasses the key-stroke limit, so the box can be cleared.
            box.Text = ""
            ' 中文 takes 4 bytes and "a" makes 5; "b" would make 6, so typing stops at "中文a".
            TypeText(box, "中文abc")
            Assert.Equal("中文a", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ExtendedInputBoxReturnsTypedTextWithASpecialCharacter()
        Dim grid As New VicoDataGridView
        grid.Columns.Add(New DataGridViewExtendedTextBoxColumn With {.MaxByteLength = 50})
        grid.Rows.Add()
        Dim cell As DataGridViewExtendedTextBoxCell = grid.Rows(0).Cells(0)
        Using gf = Host(grid, New Size(300, 200)), box As New ExtendedInputBox
            Dim dr = DialogResult.None
            ' ShowInputBox is modal, so the answer function runs from AnswerDialogs' timer while
            ' the dialog's message loop is active.
            AnswerDialogs(Sub() dr = box.ShowInputBox(cell, grid),
                Function(f)
                    Dim txt As RichTextBox = Field(f, "txtInput")
                    TypeText(txt, "T36.5")
                    ' The special button shows the character list that the next lines pick from.
                    CType(Field(f, "sbtn_Special"), Button).PerformClick()
                    Dim chars As ListBox = Field(f, "m_CharListBox")
                    Assert.True(chars.Visible)
                    chars.SelectedItem = "℃"
                    ' InsertSelected puts the chosen character into the text and hides the list.
                    Invoke(chars, "InsertSelected")
                    Assert.False(chars.Visible)
                    ' OK ends the dialog with its OK result; returning True tells AnswerDialogs
                    ' not to close it a second time.
                    CType(Field(f, "sbtn_OK"), Button).PerformClick()
                    Return True
                End Function)
            Assert.Equal(DialogResult.OK, dr)
            ' Both the cell's Value and its Tag receive the text, and the cell is expected to end
            ' up read-only.
            Assert.Equal("T36.5℃", cell.Value)
            Assert.Equal("T36.5℃", cell.Tag)
            Assert.True(cell.ReadOnly)
            ' The stored form marks superscript with ◇ and subscript with ◆.
            Assert.Equal("x23", box.TransFormatToText("x◇2◆3"))
        End Using
    End Sub

    <Fact>
    Public Sub DictionaryFormReturnsTheChosenItemAndTakesLettersOnly()

        Dim store = FreshStore()
        AddDictionary(store, IHDEnumOuterCodingIndex.手术, "AXQC|阑尾切除|S01", "DNQC|胆囊切除|S02")
        ' Ten diet items, SS1 to SS10, so the list is long enough for PageDown to move through it.
        AddDictionary(store, IHDEnumOuterCodingIndex.膳食, Enumerable.Range(1, 10).Select(Function(i) $"SS{i}|膳食{i}|D{i}").ToArray())
        Dim dlg As New DictionaryForm
        Dim strTyped As String = Nothing
        Dim nResult As Integer = -1
        ' ShowDict returns an integer result, and 0 means an item was chosen.
        Dim closed = AnswerDialogs(Sub() nResult = dlg.ShowDict(IHDEnumOuterCodingIndex.手术, New Point(10, 10)),
            Function(f)
                Dim box As TextBox = Field(f, "etxt_Input")
                ' The digit is refused and only letters go in, leaving "dn", which matches DNQC by
                ' containment.
                TypeText(box, "d1n")
                strTyped = box.Text
                ' The form's own KeyDown handler is called with the form as sender.
                Invoke(f, "DictionaryForm_KeyDown", f, New KeyEventArgs(Keys.Enter))
                Return True
            End Function)
        Assert.Equal("dn", strTyped)
        Assert.Equal(0, nResult)
        Assert.Equal("胆囊切除", dlg.GetDictItem().strItemName)
        ' The same dialog pages on through ten items, then opens again for 手术 from its first item.
        AnswerDialogs(Sub() dlg.ShowDict(IHDEnumOuterCodingIndex.膳食, Point.Empty),
            Function(f)
                ' PageDown followed by Down reaches 膳食10, the tenth item, before Enter picks it.
                For Each key In {Keys.PageDown, Keys.Down, Keys.Enter}
                    Invoke(f, "DictionaryForm_KeyDown", f, New KeyEventArgs(key))
                Next
                Return True
            End Function)
        Assert.Equal("膳食10", dlg.GetDictItem().strItemName)
        Dim items As New List(Of String)
        closed = AnswerDialogs(Sub() dlg.ShowDict(IHDEnumOuterCodingIndex.手术, Point.Empty),
            Function(f)
                ' The items are read while the dialog is open; returning False lets AnswerDialogs
                ' close it with its cancel result.
                items.AddRange(CType(Field(f, "lst_Items"), ListBox).Items.Cast(Of String)())
                Return False
            End Function)
        ' Exactly one modal dialog opened and was closed.
        Assert.Equal(1, closed.Count)
        ' Entries are numbered from 1 with a full-width colon. Reopening for 手术 lists both items
        ' again, without the earlier "dn" filter.
        Assert.Equal({"1：阑尾切除", "2：胆囊切除"}, items)
        ' A dictionary the server does not have gives 6062 without showing the dialog.
        Assert.Equal(6062, New DictionaryForm().ShowDict(IHDEnumOuterCodingIndex.血费, Point.Empty))
    End Sub
End Class

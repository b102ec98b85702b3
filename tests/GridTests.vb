' VicoDataGridView with each of the library's column types, each cell edited through
' its editing control, and ComboBoxEx.
Public Class GridTests
    ''' <summary>
    ''' Makes a cell in row 0 current and starts editing with its text selected. It pumps so the
    ''' editing control is created and shown, then returns it. BeginEdit returning False fails the
    ''' test.
    ''' </summary>
    Private Shared Function Edit(grid As VicoDataGridView, nColumn As Integer) As Control
        grid.CurrentCell = grid.Rows(0).Cells(nColumn)
        Assert.True(grid.BeginEdit(True))
        Pump()
        Return grid.EditingControl
    End Function

    <Fact>
    Public Sub EachColumnTypeTakesAValueThroughItsEditingControl()
        Dim store = FreshStore()
        ' One single-item config serves both dictionary rows, so columns 3 and 4 both find QD /
        ' 每日一次.
        Dim cfg As New IHDCodeConfig With {.nOuterCodeLength = 4, .clsListItemInfo = New List(Of IHDItemInfo) From {New IHDItemInfo With {.strInputCode = "QD", .strItemName = "每日一次", .strItemCode = "F1"}}}
        store.Dictionaries.Add(New CIHDDictionaryRow With {.eOuterCodingIndex = IHDEnumOuterCodingIndex.治疗, .clsCodeConfig = cfg})
        store.Dictionaries.Add(New CIHDDictionaryRow With {.eOuterCodingIndex = IHDEnumOuterCodingIndex.治疗费, .clsCodeConfig = cfg})
        ' With no new-row placeholder, row 0 is the only row.
        Dim grid As New VicoDataGridView With {.AllowUserToAddRows = False}
        grid.Columns.Add(New DataGridViewCalendarColumn With {.DateFormat = DataGridViewCalendarColumn.FormatOption.DateOnly})
        ' DecimalOnly with DecimalPoint lets through digits and a single point, up to 10 bytes.
        grid.Columns.Add(New DataGridViewExtendedTextBoxColumn With {.KeyStrokes = VicoLib.ExtendedTextbox.KeystrokeOption.DecimalOnly, .DecimalPoint = True, .MaxByteLength = 10})
        Dim kinds As New List(Of IHDDict) From {New IHDDict With {.strItemCode = "1", .strItemName = "长期"}, New IHDDict With {.strItemCode = "2", .strItemName = "临时"}}
        ' Editable False keeps the combo to its list; the cell ends up holding the display name,
        ' as asserted below.
        Dim combo As New DataGridViewDynamicComboBoxColumn With {.DataSource = kinds, .DisplayMember = "strItemName", .ValueMember = "strItemCode", .Editable = False}
        grid.Columns.Add(combo)
        grid.Columns.Add(New DataGridViewShortCutColumn With {.DictionaryType = IHDEnumOuterCodingIndex.治疗, .Editable = True})
        grid.Columns.Add(New DataGridViewContinueInputColumn With {.DictionaryType = IHDEnumOuterCodingIndex.治疗费, .Editable = True})
        grid.Rows.Add()
        Using f = Host(grid, New Size(700, 200))
            ' The first edit on a fresh form, ended with no pick, leaves the cell empty.
            Edit(grid, 2)
            Assert.True(grid.IsCurrentCellInEditMode)
            grid.EndEdit()
            ' If() turns a Nothing cell value into "" so the comparison works whichever empty
            ' value is left.
            Assert.Equal("", If(grid.Rows(0).Cells(2).Value, ""))
            ' The calendar's Value is committed to the cell when EndEdit runs.
            Dim cal As VicoLib.ExtentCalendar = Edit(grid, 0)
            cal.Value = New Date(2024, 5, 6)
            grid.EndEdit()
            Assert.Equal(New Date(2024, 5, 6), CDate(grid.Rows(0).Cells(0).Value))

            ' "12a.5." loses the letter and the second point, which leaves "12.5".
            TypeText(Edit(grid, 1), "12a.5.")
            grid.EndEdit()
            Assert.Equal("12.5", grid.Rows(0).Cells(1).Value)

            Dim cmb As ComboBox = Edit(grid, 2)
            cmb.SelectedIndex = 1
            grid.EndEdit()
            Assert.Equal("临时", grid.Rows(0).Cells(2).Value)
            ' Editing the combo must not disturb the decimal cell already committed.
            Assert.Equal("12.5", grid.Rows(0).Cells(1).Value)

            ' Columns 3 and 4 both host a ComboDictionary. F9 opens its popup and Enter takes the
            ' only item.
            For Each nColumn In {3, 4}
                Dim dict As ComboDictionary = Edit(grid, nColumn)
                Assert.NotNull(dict)
                Invoke(dict, "etxt_Input_KeyDown", Field(dict, "etxt_Input"), New KeyEventArgs(Keys.F9))
                Pump()
                Invoke(dict, "etxt_Input_KeyDown", Field(dict, "etxt_Input"), New KeyEventArgs(Keys.Enter))
                Pump()
                grid.EndEdit()
                Assert.Equal("每日一次", grid.Rows(0).Cells(nColumn).Value)
            Next
        End Using
    End Sub
End Class

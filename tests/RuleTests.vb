' The formatting and parsing rules in GlobalFunc.
Public Class RuleTests
    <Fact>
    Public Sub EachFormatAndGetPairRoundTrips()
        ' Every value of each enum is turned into its display text and back, and must come out
        ' unchanged.
        For Each e As IHDEnumOrderClass In [Enum].GetValues(GetType(IHDEnumOrderClass))
            Assert.Equal(e, GlobalFunc.FormatDisplayValueToOrderClass(GlobalFunc.FormatOrderclassToDispalyValue(e)))
        Next
        ' Text that matches no order class falls back to 药疗 instead of failing.
        Assert.Equal(IHDEnumOrderClass.药疗, GlobalFunc.FormatDisplayValueToOrderClass("不明"))
        For Each e As IHDEnumOrderRepeatIndicator In [Enum].GetValues(GetType(IHDEnumOrderRepeatIndicator))
            Assert.Equal(e, GlobalFunc.FormatDisplayValueToRepeatIndicator(GlobalFunc.FormatRepeatIndicatorToDisplayValue(e)))
        Next
        For Each n In {0, 1, 2}
            ' With the doctor-order flag off, 0, 1 and 2 each survive the round trip.
            Assert.Equal(n, GlobalFunc.FormatDisplayValueToDrugBillingAttr(GlobalFunc.FormatDrugBillingAttrToDisplayValue(n, False), False))
        Next
        ' For doctor orders only 0 and 1 are marked: 2 shows blank and comes back as 0.
        Assert.Equal(0, GlobalFunc.FormatDisplayValueToDrugBillingAttr(GlobalFunc.FormatDrugBillingAttrToDisplayValue(2, True), True))
        For Each n In {0, 2, 3}
            ' Billing attributes 0, 2 and 3 are the values checked to round-trip.
            Assert.Equal(n, GlobalFunc.FormatDisplayValueToBillingAttr(GlobalFunc.FormatBillingAttrToDisplayValue(n)))
        Next
        ' Only these four charge item classes are checked, both through the charge item name and
        ' through the inpatient bill class text.
        For Each e As IHDEnumChargeItemClass In {IHDEnumChargeItemClass.药品, IHDEnumChargeItemClass.化验, IHDEnumChargeItemClass.膳食, IHDEnumChargeItemClass.其它}
            Assert.Equal(e, GlobalFunc.GetChargeItemClassByChargeItemName(GlobalFunc.GetChargeItemNameByChargeItemClass(e)))
            Assert.Equal(e, GlobalFunc.FormatDisplayValueToInpBillClass(GlobalFunc.FormatInpBillClassToDispalyValue(e)))
        Next
        ' GetPatConditionEnum returns a nullable value, so .Value is read after 病重 is turned into
        ' text and back.
        Assert.Equal(IHDEnumPatientStatus.病重, GlobalFunc.GetPatConditionEnum(GlobalFunc.GetPatConditionString(IHDEnumPatientStatus.病重)).Value)
    End Sub

    <Fact>
    Public Sub OrderClassesMapToClinicItemsAndDictionaries()
        ' Order class text maps to a clinic item class; 中药 is grouped under 药物.
        Assert.Equal(IHDEnumClinicItemClass.检验, GlobalFunc.GetClinicItemClassByOrderClass("检验"))
        Assert.Equal(IHDEnumClinicItemClass.药物, GlobalFunc.GetClinicItemClassByOrderClass("中药"))
        Dim e As IHDEnumOuterCodingIndex
        ' The coding index comes back through the ByRef argument, while the return value reports
        ' whether the order class was recognised; empty text is not.
        Assert.True(GlobalFunc.GetOuterCodingIndexByOrderClass(Nothing, "检查", e))
        Assert.Equal(IHDEnumOuterCodingIndex.检查, e)
        VicoLib.VicoMessageBox.bShowMessageBox = False
        Assert.False(GlobalFunc.GetOuterCodingIndexByOrderClass(Nothing, "", e))
    End Sub

    <Fact>
    Public Sub AgesAreGivenInYearsMonthsAndDays()
        ' Worked cases: two months and ten days apart gives 0岁2月9天, and one month and twenty days
        ' apart gives 0岁1月19天.
        Assert.Equal("0岁2月9天", GlobalFunc.GetStringOfAge(New Date(2024, 1, 10), New Date(2024, 3, 20)))
        Assert.Equal("0岁1月19天", GlobalFunc.GetStringOfAge(New Date(2024, 3, 20), New Date(2024, 5, 10)))
        ' Past one year the days are dropped, as in 5岁3月, and at 40 only the years are shown.
        Assert.Equal("5岁3月", GlobalFunc.GetStringOfAge(New Date(2019, 1, 10), New Date(2024, 4, 20)))
        Assert.Equal("40岁", GlobalFunc.GetStringOfAge(New Date(1984, 1, 10), New Date(2024, 4, 20)))
        ' Equal dates give all zeros, while a birth date after the reference date gives an empty
        ' string instead of a negative age.
        Assert.Equal("0岁0月0天", GlobalFunc.GetStringOfAge(New Date(2024, 1, 10), New Date(2024, 1, 10)))
        Assert.Equal("", GlobalFunc.GetStringOfAge(New Date(2024, 1, 11), New Date(2024, 1, 10)))
        ' The birthday itself still gives the lower age.
        Assert.Equal(9, GlobalFunc.GetIntegerOfAge(New Date(2010, 5, 5), New Date(2020, 5, 5)).Value)
        ' One day past the tenth birthday the age becomes 10; a missing birth date gives Nothing.
        Assert.Equal(10, GlobalFunc.GetIntegerOfAge(New Date(2010, 5, 5), New Date(2020, 5, 6)).Value)
        Assert.Null(GlobalFunc.GetIntegerOfAge(Nothing, New Date(2020, 5, 6)))
    End Sub

    <Fact>
    Public Sub UnitsSplitIntoCountAndUnit()
        ' FormatUnit returns the unit text after the count: 10mg gives mg, and for the all-digit
        ' 12 the expected unit is 2.
        Assert.Equal("mg", GlobalFunc.FormatUnit("10mg"))
        Assert.Equal("2", GlobalFunc.FormatUnit("12"))
        ' GetUnitsNum reads the leading count: 10mg gives 10, while 12 and 片 both give 1.
        Assert.Equal(10.0, GlobalFunc.GetUnitsNum("10mg"))
        Assert.Equal(1.0, GlobalFunc.GetUnitsNum("12"))
        Assert.Equal(1.0, GlobalFunc.GetUnitsNum("片"))
    End Sub

    <Fact>
    Public Sub FirstSpellAndByteLengthFollowTheGbkEncoding()
        ' Each Chinese character becomes the upper-case initial of its reading, and letters and
        ' digits are kept, so 中国a1 gives ZGa1.
        Assert.Equal("ZGa1", GlobalFunc.GetChineseFirstSpell("中国a1"))
        ' Lengths count GBK bytes, two for each Chinese character: ab中文 is 6 bytes, so a limit of
        ' 3 stops before 中 instead of splitting it, and 4 keeps ab中.
        Assert.Equal("ab", GlobalFunc.SubByteString("ab中文", 3))
        Assert.Equal("ab中", GlobalFunc.SubByteString("ab中文", 4))
        Assert.Equal("ab中文", GlobalFunc.SubByteString("ab中文", 6))
    End Sub

    <Fact>
    Public Sub TimesAreNormalisedToHoursAndMinutes()
        ' A bare hour gains :00 and a leading zero; full-width digits and colons are read as
        ' ordinary ones, so ５：3 gives 05:03.
        Assert.Equal("05:00", GlobalFunc.JudgeTimeFormate("5"))
        Assert.Equal("12:00", GlobalFunc.JudgeTimeFormate("12"))
        Assert.Equal("05:03", GlobalFunc.JudgeTimeFormate("５：3"))
        Assert.Equal("05:00", GlobalFunc.JudgeTimeFormate("5:"))
        ' A date prefix is kept and only the time after it is padded; text ending in a date
        ' separator, such as 1/1/, comes back unchanged, and Nothing gives an empty string.
        Assert.Equal("8/13 05:30", GlobalFunc.JudgeTimeFormate("8/13 5:30"))
        Assert.Equal("1/1/", GlobalFunc.JudgeTimeFormate("1/1/"))
        Assert.Equal("", GlobalFunc.JudgeTimeFormate(Nothing))
    End Sub

    <Fact>
    Public Sub StringsConvertToNumbersOrGiveTheReason()
        Dim n As Integer, d As Double, strError As String = Nothing
        ' Empty text counts as 0 and succeeds; non-numeric text and a number too large for Integer
        ' both fail, each with its own message in strError.
        Assert.True(GlobalFunc.ConvertStrToInt("42", n, strError))
        Assert.Equal(42, n)
        Assert.True(GlobalFunc.ConvertStrToInt("", n, strError))
        Assert.Equal(0, n)
        Assert.False(GlobalFunc.ConvertStrToInt("4x", n, strError))
        Assert.Equal("您输入的数据不合法，请重新输入！", strError)
        Assert.False(GlobalFunc.ConvertStrToInt("99999999999", n, strError))
        Assert.Equal("您输入的数值超出了有效范围，请重新输入！", strError)
        Assert.True(GlobalFunc.ConvertStrToDouble("2.5", d, strError))
        Assert.Equal(2.5, d)
        Assert.False(GlobalFunc.ConvertStrToDouble("abc", d, strError))
        Assert.Equal("您输入的数据不合法，请重新输入！", strError)
    End Sub

    <Fact>
    Public Sub InvalidOrdersAreFilteredAndRemindersKeepTheNewestPerPatient()
        Dim ord As New IHDOrder With {.strPatientID = "P", .nVisitID = 1, .nOrderNo = 1, .nOrderSubNo = 1, .eOrderStatus = IHDEnumOrderStatus.已执行}
        ' An executed order without stop details is rejected; once stop time, stop order time and
        ' stop nurse are set it is accepted, and a stopped status rejects it again.
        Assert.False(GlobalFunc.FilterInvalidateCollateOrder(ord))
        ord.dtStopDateTime = Date.Now : ord.dtStopOrderDateTime = Date.Now : ord.strStopNurse = "护士"
        Assert.True(GlobalFunc.FilterInvalidateCollateOrder(ord))
        ord.eOrderStatus = IHDEnumOrderStatus.已停止
        Assert.False(GlobalFunc.FilterInvalidateCollateOrder(ord))
        Dim reminds As New IHDRemindList
        For i = 1 To 3
            reminds.Add(New IHDRemind With {.strPatientID = "A", .dtRemindDateTime = New Date(2024, 1, i)})
        Next
        reminds.Add(New IHDRemind With {.strPatientID = "B", .dtRemindDateTime = New Date(2023, 1, 1)})
        ' With a limit of 2, patient A keeps its two newest reminders, days 3 and 2, and drops day
        ' 1; B's single reminder stays, and each patient's reminders run newest first.
        GlobalFunc.SortRemindList(reminds, 2)
        Assert.Equal({"A:3", "A:2", "B:1"}, reminds.Select(Function(r) r.strPatientID & ":" & r.dtRemindDateTime.Value.Day).ToArray())
    End Sub
End Class

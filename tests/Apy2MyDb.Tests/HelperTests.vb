''' <summary>
''' Each test checks the return values of one group of helper functions: registry settings, hex and
''' byte text, colors, day and minute counts from fixed base dates, week offsets and message texts.
''' </summary>
Public Class HelperTests
    <Fact>
    Sub RegistryKeepsSettings()
        ' A fresh GUID name means no earlier run has set the value.
        Dim name As String = "T" & Guid.NewGuid().ToString("N")
        Assert.Equal("one", EnsureRegistryValue(name, "one"))
        ' EnsureRegistryValue writes its default only when the value is missing, and otherwise
        ' returns the stored one.
        Assert.Equal("one", EnsureRegistryValue(name, "two"))
        WriteRegistryValue(name, "three")
        Assert.Equal("three", EnsureRegistryValue(name, "two"))
        Assert.Equal("three", ReadRegistry(RootKeyPath, AppConfig.ProductName, name, "d"))
        Assert.Equal("d", ReadRegistry(RootKeyPath, AppConfig.ProductName, name & "x", "d"))
    End Sub

    <Fact>
    Sub BytesToTextListsDecimals()
        Assert.Equal("1 255 ", BytesToText({1, 255}))
    End Sub

    <Fact>
    Sub DayNumbersCountFromTheBase()
        ' ToDayNumber counts from 1 December 1983 as day 1.
        Assert.Equal(1US, ToDayNumber(#12/1/1983#))
        Assert.Equal(#5/6/2020#, FromDayNumber(ToDayNumber(#5/6/2020#)))
    End Sub

    <Fact>
    Sub HexConversions()
        Assert.Equal(511, ParseHexInt("01FF"))
        ' Only the first four hex digits count, so "01FF00" still gives 511, and empty text gives
        ' 0.
        Assert.Equal(511, ParseHexInt("01FF00"))
        Assert.Equal(0, ParseHexInt(""))
        Assert.Equal("0A", ByteToHex(10))
        Assert.Equal("00FF", IntToHex(255, 4))
        ' IntToHex(70000, 4) gives "FFFF", so a value too large for the width saturates.
        Assert.Equal("FFFF", IntToHex(70000, 4))
        Assert.Equal(New Byte() {1, 171}, HexToBytes("01ab"))
        Assert.Null(HexToBytes(""))
        ' Odd-length text and non-hex digits give Nothing, as empty text does.
        Assert.Null(HexToBytes("abc"))
        Assert.Null(HexToBytes("0g"))
    End Sub

    <Fact>
    Sub HtmlColorHasAlphaFirst()
        ' Colors come out as #AARRGGBB, with alpha first.
        Assert.Equal("#FFFF0000", ToHtmlColor(System.Drawing.Color.Red))
        Assert.Equal("#FF00FF00", ToHtmlColor(&HFF00FF00))
    End Sub

    <Fact>
    Sub MinuteBlocksAndDaysFromTheBase()
        Dim base As Date = #3/20/1997#
        ' Blocks are five minutes from 20 March 1997, so 12 minutes counts as 2 blocks and 2
        ' blocks add back 10 minutes.
        Assert.Equal(2, MinuteBlocksSince(base.AddMinutes(12)))
        Assert.Equal(base.AddMinutes(10), AddMinuteBlocks(2))
        ' DaysSince counts whole days, so 3 days and 5 hours gives 3.
        Assert.Equal(3, DaysSince(base.AddDays(3).AddHours(5)))
        Assert.Equal(base.AddDays(3), AddDays(3))
    End Sub

    <Fact>
    Sub WeekdayOffsetShiftsToTheSystemWeek()
        Assert.Equal(CByte(3), WeekdayOffset(3))
        Dim before As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim monday As Globalization.CultureInfo = CType(before.Clone(), Globalization.CultureInfo)
        ' With Monday as the first day of the week, WeekdayOffset(0) gives 6 and WeekdayOffset(1)
        ' gives 0, while under the default culture 3 stays 3.
        monday.DateTimeFormat.FirstDayOfWeek = DayOfWeek.Monday
        Threading.Thread.CurrentThread.CurrentCulture = monday
        Try
            Assert.Equal(CByte(6), WeekdayOffset(0))
            Assert.Equal(CByte(0), WeekdayOffset(1))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = before
        End Try
    End Sub

    <Fact>
    Sub MessageTexts()
        Assert.Equal("No database specified.", GetMessageText(1))
        Assert.Equal("Select item!", GetMessageText(100))
        Assert.Equal("ACTIVATION KEY", GetMessageText(105))
        ' Numbers of 0 or below give "", while 74 and 430 give Nothing.
        Assert.Equal("", GetMessageText(0))
        Assert.Equal("", GetMessageText(-3))
        Assert.Null(GetMessageText(74))
        Assert.Null(GetMessageText(430))
    End Sub
End Class

''' <summary>
''' Converts dates to and from counts of days or five-minute blocks after fixed base dates, and
''' converts between integers, bytes and hexadecimal text. IntToHex and ToHtmlColor build
''' fixed-width uppercase hex, and ParseHexInt reads a 16-bit value through HexToBytes.
''' </summary>
Public Module DateHelpers
    ''' <summary>
    ''' The day count must fit UInt16, so a date before the base or more than 65535 days after it
    ''' makes the conversion throw.
    ''' </summary>
    Function ToDayNumber(value As Date) As UInt16
        Return DateDiff("d", New DateTime(1983, 11, 30), value)
    End Function
    Function FromDayNumber(dayNumber As UInt16) As Date
        Return DateAdd(DateInterval.Day, dayNumber, New DateTime(1983, 11, 30))
    End Function
    Function ParseHexInt(hexText As String) As Int32
        Dim a0 As Byte() = HexToBytes(hexText, 4)
        ' Only the first four hex digits count: "1A2B" gives 26 * 256 + 43 = 6699.
        Return a0(0) * 256 + a0(1)
    End Function
    Function ByteToHex(value As Byte) As String
        Dim s1 = Hex(value)
        If s1.Length = 1 Then s1 = "0" & s1
        Return s1
    End Function

    Function IntToHex(ByVal iNumber As Integer, Optional ByVal iLenHex As Integer = 8) As String
        If iNumber >= (2 ^ (iLenHex * 4)) Then iNumber = (2 ^ (iLenHex * 4)) - 1

        Dim a1() As Byte = BitConverter.GetBytes(iNumber)
        Dim b1 As String = ""
        For i As Int32 = 0 To UBound(a1)
            b1 = ByteToHex(a1(i)) & b1
        Next

        ' BitConverter gives the bytes least significant first, so prepending each one yields
        ' eight big-endian digits, and Mid keeps the last iLenHex. For example, 255 becomes
        ' "000000FF" and then "FF"; 300 with two digits is first clamped to 255.
        Return Mid(b1, 9 - iLenHex)

    End Function
    Function HexToBytes(hexText As String, Optional hexLength As Integer = 0) As Byte()
        Dim ab() As Byte = Nothing
        hexText = UCase(hexText)
        If hexLength = 0 Then hexLength = Len(hexText)

        ' An empty text, an odd length or a character outside 0-9 and A-F (after upper-casing)
        ' leaves the result Nothing.
        If hexLength = 0 Then

        ElseIf hexLength Mod 2 > 0 Then
            ' must be divisible by 2
        Else
            'only 0-9 A-F allowed, no space
            For i As Integer = 1 To hexLength
                If InStr(1, "0123456789ABCDEF", Mid(hexText, i, 1)) = 0 Then Return ab
            Next
            ReDim ab(hexLength \ 2 - 1)


            ' When hexText is shorter than hexLength, the loop stops at its end and the remaining
            ' bytes stay zero.
            For i As Integer = 1 To Math.Min(hexLength, Len(hexText)) Step 2
                ab((i - 1) \ 2) = CByte("&h" & Mid(hexText, i, 2))
            Next
        End If
        HexToBytes = ab

    End Function

    Function ToHtmlColor(argb As Int32) As String
        ' Alpha comes first, so opaque red (&HFFFF0000, negative as Int32) gives "#FFFF0000".
        Return "#" & IntToHex(argb, 8)
    End Function
    Function ToHtmlColor(c As Color) As String
        Return ToHtmlColor(c.ToArgb)
    End Function

    Function MinuteBlocksSince(value As Date, Optional baseDate As Date = #3/20/1997#) As Int32 'in 5-min steps
        If Not IsDate(value) Then value = Now

        ' Integer division drops partial blocks: 12 minutes after the base gives 2.
        Return DateDiff("n", baseDate, value) \ 5

    End Function
    Function AddMinuteBlocks(blocks As Int32, Optional baseDate As Date = #3/20/1997#) As Date 'in 5-min steps

        Return DateAdd("n", blocks * 5, baseDate)

    End Function
    Function DaysSince(value As Date, Optional baseDate As Date = #3/20/1997#) As Int32
        If Not IsDate(value) Then value = Date.Now

        Return DateDiff("d", baseDate, value)

    End Function

    Function AddDays(days As Int32, Optional baseDate As Date = #3/20/1997#) As Date
        Return DateAdd("d", days, baseDate)
    End Function
    Function WeekdayOffset(dayNum As Byte) As Byte 'correction daynum->view
        ' Shifts a Sunday-based day number to the system's first day of week, and the +7 keeps the
        ' Mod non-negative. With Monday first, day 0 becomes 6.
        Return (dayNum + Weekday(DateTime.Now.Date, FirstDayOfWeek.System) - Weekday(DateTime.Now.Date, FirstDayOfWeek.Sunday) + 7) Mod 7
    End Function
End Module

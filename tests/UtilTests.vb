Imports DORTAZO.Common.Util

' D18: date and Shift_JIS string utilities
Public Class UtilTests

    <Fact>
    Public Sub DateSlashesAreAddedAndRemoved()
        Assert.Equal("2007/03/31", ST2DateUtil.ConvDateStringToWithSlash("20070331"))
        Assert.Equal("20070331", ST2DateUtil.ConvDateStringToRemoveSlash("2007/03/31"))
        ' A seven-character input is not a date and gives "".
        Assert.Equal("", ST2DateUtil.ConvDateStringToWithSlash("2007033"))
    End Sub

    <Fact>
    Public Sub DateArithmeticCrossesMonthAndYearEnds()
        Dim util As New ST2DateUtil
        ' January 31 plus one month is clamped to February's last day, the 29th in 2008.
        Assert.Equal("20080229", util.ChangeMonth("20080131", 1))
        Assert.Equal("20080101", util.ChangeDay("20071231", 1))
        ' A leap day plus one year becomes February 28, 2009.
        Assert.Equal("20090228", util.ChangeYear("20080229", 1))
        ' The open end 9999/99/99 is later than any date and equal to itself.
        Assert.Equal(1, ST2DateUtil.CompareDateTo("99999999", "20071231"))
        ' The slash form and the plain form of the open end compare equal.
        Assert.Equal(0, ST2DateUtil.CompareDateTo("9999/99/99", "99999999"))
    End Sub

    <Fact>
    Public Sub ShiftJisCountsDoubleByteCharactersTwice()
        ' In Shift_JIS, 'A' takes one byte and 'あ' two, so the total is 3.
        Assert.Equal(3, ST2StringUtil.GetByte("Aあ"))
        ' The limit is 4 bytes: あい fills exactly 4 and う starts the next piece.
        Assert.Equal(New String() {"あい", "う"}, ST2StringUtil.GetSplitByteString("あいう", 4))
        ' With a 3-byte limit, adding 漢 to AB would make 4 bytes. Each kanji also needs its own
        ' piece, since two would make 4.
        Assert.Equal(New String() {"AB", "漢", "字"}, ST2StringUtil.GetSplitByteString("AB漢字", 3))
        Assert.Equal(3, ST2NumUtil.GetByte("Aあ"))
        Assert.True(ST2StringUtil.IsSingleByteString("ABC"))
        Assert.False(ST2StringUtil.IsSingleByteString("Aあ"))
    End Sub

    <Fact>
    Public Sub NumbersAreConvertedAndTheirDigitsCountedWithoutTheSign()
        Dim intPos, intNeg As Integer
        ' The sign and the comma are not counted: 12,345 has 5 integer digits and .678 has 3
        ' fraction digits.
        Assert.True(ST2NumUtil.GetNumberOfLengthInfo("-12,345.678", intPos, intNeg))
        Assert.Equal({5, 3}, {intPos, intNeg})
        ' With no decimal point, the fraction count is 0.
        ST2NumUtil.GetNumberOfLengthInfo("-1,234", intPos, intNeg)
        Assert.Equal({4, 0}, {intPos, intNeg})
        Assert.Equal(-1234, ST2NumUtil.ConvStringToInt("-1,234"))
    End Sub

End Class

Imports System.Text

Public Class TypeChangeComTests
    Private ReadOnly tc As New TypeChangeCom()

    <Fact>
    Public Sub NullAndNonNumericGiveEmptyOrZero()
        ' DBNull gives an empty string, and text is trimmed. DBNull, Nothing and non-numeric text
        ' all give 0 for every numeric conversion.
        Assert.Equal("", tc.DBNull2Str(DBNull.Value))
        Assert.Equal("ab", tc.DBNull2Str(" ab "))
        For Each v As Object In {DBNull.Value, Nothing, "abc"}
            Assert.Equal(0, tc.DBNull2Int(v))
            Assert.Equal(0L, tc.DBNull2Lng(v))
            Assert.Equal(0D, tc.DBNull2Dec(v))
            Assert.Equal(0.0F, tc.DBNull2Single(v))
        Next
        Assert.Equal(1.25D, tc.DBNull2Dec("1.25"))
        Assert.Equal(0, tc.str2Int("x"))
        Assert.Equal(0L, tc.str2Lng(Nothing))
        Assert.Equal(0D, tc.str2Dec(""))
    End Sub

    ''' <summary>
    ''' Halves go to the even neighbour (2.5 to 2, 3.5 to 4, -2.5 to -2), as CInt and CLng do.
    ''' </summary>
    <Theory>
    <InlineData("2.5", 2)>
    <InlineData("3.5", 4)>
    <InlineData("-2.5", -2)>
    Public Sub HalvesRoundToEven(text As String, expected As Integer)
        Assert.Equal(expected, tc.DBNull2Int(text))
        Assert.Equal(CLng(expected), tc.DBNull2Lng(text))
        Assert.Equal(expected, tc.str2Int(text))
        Assert.Equal(CLng(expected), tc.str2Lng(text))
    End Sub

    <Theory>
    <InlineData(3, 4, "日本")>
    <InlineData(9, 5, "CD")>
    <InlineData(1, 0, " ")>
    <InlineData(11, 2, " ")>
    Public Sub Byte2StrDecodesShiftJisField(start As Integer, length As Integer, expected As String)
        ' In Shift_JIS "AB日本語CD" is 10 bytes, two per kanji, and start counts from 1: bytes 3 to 6
        ' are 日本, and 9 onward are CD, since length 5 is cut at the end. A zero length or a start
        ' past the end gives a single space.
        Dim data = Encoding.GetEncoding("shift_jis").GetBytes("AB日本語CD")
        Assert.Equal(expected, tc.byte2str(data, start, length))
    End Sub

    <Fact>
    Public Sub Byte2StrQuoteDoublesQuotes()
        Dim data = Encoding.ASCII.GetBytes("O'Neil")
        ' Length 10 runs past the 6 bytes and is cut there; the single quote comes back doubled.
        Assert.Equal("O''Neil", tc.byte2strQuote(data, 1, 10))
        Assert.Equal(" ", tc.byte2strQuote(data, 1, 0))
    End Sub

    <Theory>
    <InlineData(1, 5, "123")>
    <InlineData(7, 5, "12.34")>
    <InlineData(5, 2, "0")>
    <InlineData(7, 6, "0")>
    <InlineData(1, 0, "0")>
    <InlineData(12, 1, "0")>
    Public Sub Byte2NumberNeedsWholeField(start As Integer, length As Integer, expected As String)
        ' " 0123x12.34" is 11 bytes: (1,5) reads " 0123" as 123, and (7,5) reads "12.34". A field
        ' holding a non-digit, such as (5,2) "3x", or one running past the end (7,6), a zero
        ' length, or a start past the end gives 0.
        Dim data = Encoding.ASCII.GetBytes(" 0123x12.34")
        Dim dec = CDec(expected)
        Assert.Equal(dec, tc.byte2Dec(data, start, length))
        Assert.Equal(CInt(dec), tc.byte2Int(data, start, length))
        Assert.Equal(CLng(dec), tc.byte2Lng(data, start, length))
    End Sub
End Class

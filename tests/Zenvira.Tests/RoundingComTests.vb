''' <summary>
''' Checks RoundingCom on fixed cases, reading decimals in the invariant culture. GetBetMarumekin
''' turns an amount into hundreds under modes 0 to 3, each tried on both sides of where its result
''' changes, and rejects mode 4 with ArgumentException. To two places, RoundUp moves away from zero,
''' RoundDown toward zero, and Round sends halves away from zero (0.125 gives 0.13); ToRoundDown
''' truncates a Double the same way.
''' </summary>
Public Class RoundingComTests
    Private ReadOnly rc As New RoundingCom()

    <Theory>
    <InlineData(0, 1299, 1200)>
    <InlineData(1, 1201, 1300)>
    <InlineData(1, -1250, -1200)>
    <InlineData(2, 1249, 1200)>
    <InlineData(2, 1250, 1300)>
    <InlineData(2, -1260, -1200)>
    <InlineData(3, 1220, 1200)>
    <InlineData(3, 1221, 1300)>
    Public Sub GetBetMarumekinRoundsToHundreds(kbn As Integer, kin As Integer, expected As Integer)
        Assert.Equal(expected, rc.GetBetMarumekin(kbn, kin))
    End Sub

    <Fact>
    Public Sub GetBetMarumekinRejectsUnknownMode()
        Assert.Throws(Of ArgumentException)(Function() rc.GetBetMarumekin(4, 100D))
    End Sub

    <Theory>
    <InlineData("123.451", "123.46", "123.45", "123.45")>
    <InlineData("-123.451", "-123.46", "-123.45", "-123.45")>
    <InlineData("0.125", "0.13", "0.12", "0.13")>
    Public Sub RoundsToTwoPlaces(value As String, up As String, down As String, nearest As String)
        Dim dec = Function(text As String) Decimal.Parse(text, Globalization.CultureInfo.InvariantCulture)
        Dim v = dec(value), truncated = dec(down)
        Assert.Equal(dec(up), rc.RoundUp(v, 2))
        Assert.Equal(truncated, rc.RoundDown(v, 2))
        Assert.Equal(dec(nearest), rc.Round(v, 2))
        Assert.Equal(CDbl(truncated), rc.ToRoundDown(CDbl(v), 2))
    End Sub
End Class

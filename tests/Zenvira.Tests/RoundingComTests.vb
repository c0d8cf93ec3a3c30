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
        Dim v = Decimal.Parse(value, Globalization.CultureInfo.InvariantCulture)
        Assert.Equal(Decimal.Parse(up, Globalization.CultureInfo.InvariantCulture), rc.RoundUp(v, 2))
        Assert.Equal(Decimal.Parse(down, Globalization.CultureInfo.InvariantCulture), rc.RoundDown(v, 2))
        Assert.Equal(Decimal.Parse(nearest, Globalization.CultureInfo.InvariantCulture), rc.Round(v, 2))
        Assert.Equal(CDbl(Decimal.Parse(down, Globalization.CultureInfo.InvariantCulture)), rc.ToRoundDown(CDbl(v), 2))
    End Sub
End Class

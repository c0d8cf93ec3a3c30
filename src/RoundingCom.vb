''' <summary>
''' Rounds money amounts. GetBetMarumekin snaps an amount to hundreds by one of four modes. RoundUp,
''' RoundDown and Round work at a chosen number of decimal places. ToRoundDown truncates a Double by
''' converting it through Decimal. All methods are stateless and independent of each other.
''' </summary>
Public Class RoundingCom

    Public Sub New()

    End Sub

    '==============================================================================
    ' 処理概要   : 端数処理
    '                     前   引：1. pHasuShoriKbn ：端数処理単位（0-3）
    '                     ：2. pKin           ：取引金額
    '                     返す値：丸めた値
    '==============================================================================
    ''' <summary>
    '''                     前   引：1. pHasuShoriKbn ：端数処理単位（0-3）
    '''                     ：2. pKin           ：取引金額
    '''                     返す値：丸めた値
    ''' </summary>
    ''' <param name="pHasuShoriKbn">端数処理単位（0,1,2,3）</param>
    ''' <param name="pKin">金額 2:取引金額</param>
    ''' <returns>丸めた値</returns>
    Public Function GetBetMarumekin(ByVal pHasuShoriKbn As Integer, ByVal pKin As Decimal) As Integer

        Dim RtnKin As Integer = 0                       '端数処理区分によって丸めた値を返す

        Try
            ' Every mode works in units of 100. The result is converted to Integer, so amounts
            ' outside the Integer range raise an overflow.
            Select Case pHasuShoriKbn
                Case 0  '切り捨て
                    ' Fix truncates toward zero: 1299 gives 1200 and -1299 gives -1200.
                    RtnKin = Fix(pKin / 100) * 100
                Case 1  'すべて切り上げ
                    ' Ceiling goes toward positive infinity: 1201 gives 1300, while -1250 gives
                    ' -1200.
                    RtnKin = Math.Ceiling(pKin / 100) * 100
                Case 2  '四捨五入［ただし50以上は切り上げ］
                    ' Mod keeps the sign of pKin, so a negative amount's remainder is never 50 or
                    ' more. -150 therefore gives -100, while 150 gives 200.
                    If pKin Mod 100 < 50 Then
                        RtnKin = Fix(pKin / 100) * 100
                    Else
                        RtnKin = (Fix(pKin / 100) * 100) + 100
                    End If
                Case 3  '四捨五入［ただし21以上は切り上げ］
                    ' Same as mode 2 with a threshold of 21: 1220 gives 1200 and 1221 gives 1300.
                    If pKin Mod 100 < 21 Then
                        RtnKin = Fix(pKin / 100) * 100
                    Else
                        RtnKin = (Fix(pKin / 100) * 100) + 100
                    End If
                Case Else
                    Throw New ArgumentException("端数処理区分が不正です。pHasuShoriKbn=" & pHasuShoriKbn)
            End Select
        Catch ex As Exception
            Throw ex
        End Try

        Return RtnKin

    End Function

    ' 切り上げ： (123.456 → 123.46)
    Public Function RoundUp(value As Decimal, decimalPlaces As UInteger) As Decimal

        ' Math.Pow works in Double. Converting the result to Decimal overflows once decimalPlaces
        ' exceeds 28.
        Dim rate As Decimal = CType(Math.Pow(10, decimalPlaces), Decimal)
        If value < 0 Then
            ' Negative values are rounded on their absolute value and then negated again, so "up"
            ' means away from zero. For example, -1.231 at 2 places gives -1.24.
            Return Math.Ceiling(value * -1 * rate) / rate * -1
        End If

        Return Math.Ceiling(value * rate) / rate

    End Function

    ' 切り下げ： (123.456 → 123.45)
    Public Function RoundDown(value As Decimal, decimalPlaces As UInteger) As Decimal
        Dim rate As Decimal = CType(Math.Pow(10, decimalPlaces), Decimal)
        If value < 0 Then
            ' Likewise, negative values go toward zero here: -1.239 at 2 places gives -1.23.
            Return Math.Floor(value * -1 * rate) / rate * -1
        End If

        Return Math.Floor(value * rate) / rate

    End Function

    ' 四捨五入：(123.456 → 123.46)
    Public Function Round(value As Decimal, decimalPlaces As UInteger) As Decimal
        ' AwayFromZero makes 2.5 give 3 and -2.5 give -3, instead of the default rounding to even.
        Return Math.Round(value, CInt(decimalPlaces), MidpointRounding.AwayFromZero)
    End Function

    ' 切り捨て： (123.456 → 123.45)
    Public Function ToRoundDown(ByVal dValue As Double,
                                ByVal iDigits As Integer) As Double

        ' The Double is converted to Decimal before scaling. Fix then truncates toward zero, so
        ' -123.456 at 2 digits gives -123.45.
        Dim decValue As Decimal = CType(dValue, Decimal)
        Dim rate As Decimal = CType(Math.Pow(10, iDigits), Decimal)

        Return CType(Fix(decValue * rate) / rate, Double)
    End Function

End Class

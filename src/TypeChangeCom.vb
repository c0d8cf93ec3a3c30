''' <summary>
''' Converts loosely typed values into plain strings and numbers. The DBNull2* methods take database
''' field values, the byte2* methods cut fixed-position fields out of a byte record, the str2*
''' methods parse text, and int2Single and dec2Single convert numbers to Single. Input that is not
''' numeric, or out of bounds, gives a neutral result: an empty or single-space string, or zero. A
''' conversion that fails after IsNumeric accepts the value still reaches the caller, because every
''' Catch rethrows.
''' </summary>
Public Class TypeChangeCom

    Public Sub New()

    End Sub

    Public Function DBNull2Str(ByVal pMoji As Object) As String

        Dim ret As String = ""
        Try
            ' DBNull gives an empty string, and any other value gives its trimmed text. Plain
            ' Nothing is not DBNull, so it reaches ToString and raises NullReferenceException.
            If IsDBNull(pMoji) Then
                ret = ""
            Else
                ret = pMoji.ToString.Trim
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function DBNull2Int(ByVal pMoji As Object) As Integer

        Dim ret As Integer = 0
        Try
            If IsDBNull(pMoji) Then
                ret = 0
            Else
                ' IsNumeric accepts text such as "12.5" or " 7 ". CType then rounds to even, so
                ' "12.5" gives 12 and "13.5" gives 14. Numeric text beyond the Integer range
                ' throws OverflowException.
                If IsNumeric(pMoji) Then
                    ret = CType(pMoji, Integer)
                Else
                    ret = 0
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function DBNull2Lng(ByVal pMoji As Object) As Long

        Dim ret As Long = 0
        Try
            If IsDBNull(pMoji) Then
                ret = 0
            Else
                ' Same rules as DBNull2Int, at Long width.
                If IsNumeric(pMoji) Then
                    ret = CType(pMoji, Long)
                Else
                    ret = 0
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function DBNull2Dec(ByVal pMoji As Object) As Decimal

        Dim ret As Decimal = 0
        Try
            If IsDBNull(pMoji) Then
                ret = 0
            Else
                ' Fractional digits are kept, with no rounding: "12.75" gives 12.75.
                If IsNumeric(pMoji) Then
                    ret = CType(pMoji, Decimal)
                Else
                    ret = 0
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function DBNull2Single(ByVal pMoji As Object) As Single

        Dim ret As Single = 0
        Try
            If IsDBNull(pMoji) Then
                ret = 0
            Else
                ' Single holds about 7 significant digits, so 123456789 becomes 123456792.
                If IsNumeric(pMoji) Then
                    ret = CType(pMoji, Single)
                Else
                    ret = 0
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Decodes pLength bytes as Shift_JIS text, starting at the 1-based position pStart and
    ''' clipping at the end of the array. A length of zero or less, or a start past the end, gives a
    ''' single space rather than an empty string.
    ''' </summary>
    Public Function byte2str(ByVal pData() As Byte,
                             ByVal pStart As Integer,
                             ByVal pLength As Integer) As String

        Dim ret As String

        ret = " "
        Try
            If pLength > 0 Then
                ' pStart is 1-based. With a 10-byte array, pStart 10 is the last byte and pStart
                ' 11 gives the blank result. A pStart of 0 or less passes this check and makes
                ' GetString throw.
                If UBound(pData) + 1 >= pStart Then
                    ' Example: with 10 bytes, pStart 8 and pLength 5 ask for bytes 8 to 12. Since
                    ' 7 + 5 = 12 exceeds 10, the else branch takes 9 - 8 + 2 = 3 bytes, which are
                    ' bytes 8 to 10.
                    If (UBound(pData) + 1) >= (pStart - 1 + pLength) Then
                        ' A Shift_JIS character may take two bytes, so a field boundary that
                        ' splits such a pair does not decode to that character.
                        ret = Text.Encoding.GetEncoding("shift-jis").GetString(pData,
                                                                               pStart - 1,
                                                                               pLength)
                    Else
                        ret = Text.Encoding.GetEncoding("shift-jis").GetString(pData,
                                                                               pStart - 1,
                                                                               UBound(pData) - pStart + 2)
                    End If
                Else
                    ret = " "
                End If
            Else
                ret = " "
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function byte2strQuote(ByVal pData() As Byte, ByVal pStart As Integer, ByVal pLength As Integer) As String

        Dim ret As String

        ret = " "
        Try
            If pLength > 0 Then
                If UBound(pData) + 1 >= pStart Then
                    If (UBound(pData) + 1) >= (pStart - 1 + pLength) Then
                        ret = Text.Encoding.GetEncoding("shift-jis").GetString(pData, pStart - 1, pLength)
                    Else
                        ret = Text.Encoding.GetEncoding("shift-jis").GetString(pData, pStart - 1, UBound(pData) - pStart + 2)
                    End If
                Else
                    ret = " "
                End If
            Else
                ret = " "
            End If
            ' Doubling single quotes escapes the text for use inside a SQL string literal. The
            ' blank result passes through unchanged.
            ret = ret.Replace("'", "''")
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Reads a fixed-width field of single-byte digits and returns it as an Integer.
    ''' </summary>
    Public Function byte2Int(ByVal pData() As Byte,
                             ByVal pStart As Integer,
                             ByVal pLength As Integer) As Integer

        Dim ret As Integer
        Dim lMoji As String
        Dim ii As Integer

        ret = 0
        Try
            If pLength > 0 Then
                ' Unlike byte2str, a field that runs past the end of the array is not clipped but
                ' gives 0 outright.
                If (UBound(pData) + 1) >= (pStart - 1 + pLength) Then
                    lMoji = ""
                    For ii = 0 To pLength - 1
                        ' Chr maps each byte to one character. Example: with pStart 3 and pLength
                        ' 4, bytes 3 to 6 holding "0042" give 42.
                        lMoji = lMoji & Chr(pData(pStart + ii - 1))
                    Next ii
                    ' Space-padded text such as "  42" still passes IsNumeric. An all-space field
                    ' fails it and gives 0. Numeric text beyond the Integer range throws.
                    If IsNumeric(lMoji) Then
                        ret = CInt(lMoji)
                    Else
                        ret = 0
                    End If
                Else
                    ret = 0
                End If
            Else
                ret = 0
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function byte2Lng(ByVal pData() As Byte,
                             ByVal pStart As Integer,
                             ByVal pLength As Integer) As Long

        Dim ret As Long
        Dim lMoji As String
        Dim ii As Integer

        ret = 0
        Try
            If pLength > 0 Then
                ' Same slicing and checks as byte2Int; only the result width differs.
                If (UBound(pData) + 1) >= (pStart - 1 + pLength) Then
                    lMoji = ""
                    For ii = 0 To pLength - 1
                        lMoji = lMoji & Chr(pData(pStart + ii - 1))
                    Next ii
                    If IsNumeric(lMoji) Then
                        ret = CType(lMoji, Long)
                    Else
                        ret = 0
                    End If
                Else
                    ret = 0
                End If
            Else
                ret = 0
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function byte2Dec(ByVal pData() As Byte,
                             ByVal pStart As Integer,
                             ByVal pLength As Integer) As Decimal

        Dim ret As Decimal
        Dim lMoji As String
        Dim ii As Integer

        ret = 0
        Try
            If pLength > 0 Then
                If (UBound(pData) + 1) >= (pStart - 1 + pLength) Then
                    lMoji = ""
                    For ii = 0 To pLength - 1
                        lMoji = lMoji & Chr(pData(pStart + ii - 1))
                    Next ii
                    ' Decimal points in the field are kept, so "012.50" gives 12.50.
                    If IsNumeric(lMoji) Then
                        ret = CType(lMoji, Decimal)
                    Else
                        ret = 0
                    End If
                Else
                    ret = 0
                End If
            Else
                ret = 0
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function str2Int(ByVal pMoji As String) As Integer

        Dim ret As Integer = 0
        Try
            ' IsNumeric(Nothing) is False, so a null string gives 0. CInt rounds fractional text
            ' to even: "2.5" gives 2.
            If IsNumeric(pMoji) Then
                ret = CInt(pMoji)
            Else
                ret = 0
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function str2Lng(ByVal pMoji As String) As Long

        Dim ret As Long = 0
        Try
            If IsNumeric(pMoji) Then
                ret = CType(pMoji, Long)
            Else
                ret = 0
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function str2Dec(ByVal pMoji As String) As Decimal

        Dim ret As Decimal = 0
        Try
            If IsNumeric(pMoji) Then
                ' Fractional digits are kept as written; text beyond the Decimal range throws.
                ret = CDec(pMoji)
            Else
                ret = 0
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function str2Single(ByVal pMoji As String) As Single

        Dim ret As Single = 0
        Try
            If IsNumeric(pMoji) Then
                ' The String is assigned straight to a Single by implicit conversion, which
                ' compiles only with Option Strict Off.
                ret = pMoji
            Else
                ret = 0
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function int2Single(ByVal pValue As Integer) As Single

        Dim ret As Single = 0
        Try
            If IsNumeric(pValue) Then
                ' Integers above 2^24 may not fit exactly in a Single: 16777217 becomes 16777216.
                ret = pValue
            Else
                ret = 0
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

    Public Function dec2Single(ByVal pValue As Decimal) As Single

        Dim ret As Single = 0
        Try
            If IsNumeric(pValue) Then
                ' Conversion keeps about 7 significant digits: 1.23456789 becomes about 1.234568.
                ret = CType(pValue, Single)
            Else
                ret = 0
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ret

    End Function

End Class

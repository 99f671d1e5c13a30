Imports System.Runtime.InteropServices
Imports lybtrcom

Partial Public Class BtrieveTable16

#Region "Btrieve -> DB structures Translation"
    ''' <summary>
    ''' Fills pvFieldsIntern from pvFields, then copies it to the buffer at pPtr2. Every packed
    ''' field follows one pattern: format the value, read the sign from a leading "-", keep only the
    ''' digits, then write them right-aligned into the byte array, with the sign in the low nibble
    ''' of the last byte. The caller owns the buffer, which must be at least as large as the
    ''' marshaled structure. pPtr2 is read but never reassigned, despite ByRef. An exception
    ''' anywhere before the last line leaves the buffer untouched, though pvFieldsIntern may already
    ''' be partly overwritten.
    ''' </summary>
    Private Overloads Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' Index of the byte being written within the current field. Each field sets it to the byte
        ' just before its sign byte. It ends at -1, or at whatever the zero fill left, so no field
        ' may rely on the value the previous field left behind.
        Dim i As Integer
        ' Index into strConvert, shared by the strip loop, the pair loop and the leftover step of
        ' each field. The leftover step reads the value the pair loop left, whether that loop ran
        ' to its end or stopped on Exit For, so nothing may assign j between the two.
        Dim j As Integer

        ' Holds the formatted text of the field being packed, shrunk in place to its digits. Every
        ' numeric field overwrites it with a fresh ToString result, so no field sees another
        ' field's digits.
        Dim strConvert As String
        ' Value of the lower-order digit of a pair. It goes into the low four bits of the byte
        ' unchanged.
        Dim nibble1 As Integer
        ' Value of the higher-order digit of a pair, or of the last digit in the sign byte. It is
        ' moved into the high four bits by multiplying by 16. With digits 0 to 9 and a sign nibble
        ' of &HD, the largest byte built is 9 * 16 + 13 = 157, which CByte accepts.
        Dim nibble2 As Integer
        ' Sign nibble for the field being packed. It is chosen from the first character of
        ' strConvert and is added only to the sign byte, never to the digit bytes.
        Dim komma As Integer

        ' F0 gives a whole number, so any fraction is rounded by the format and not stored. The
        ' string is never empty, so Chars(0) below always exists.
        strConvert = pvFields.fldlkdatum.ToString("F0")
        ' &HD marks a negative value and &HC a positive one, the usual packed-decimal sign codes.
        ' Only a leading "-" counts, so zero is written as positive.
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        ' Walks from the end so that Remove does not shift characters that are still to be tested.
        ' Everything Cmmn_IsDigit rejects is dropped, which for F3 and F6 must include the decimal
        ' separator. Each character left over is read as one nibble below.
        For j = strConvert.Length - 1 To 0 Step -1
            ' VB evaluates the For bounds once, from the unstripped length. Each Remove drops the
            ' character at j, and j only goes down, so strConvert(j) always lies inside the
            ' shortened string on the next pass.
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        ' Packing starts at the rightmost digit, so the value ends up right-aligned in its field.
        j = strConvert.Length - 1
        ' i is the index of the byte just before the sign byte. RecordKey is therefore used as
        ' four bytes, indices 0 to 3.
        i = 2
        ' A formatted number contains at least one digit, so j is 0 or more here and Chars(j) is
        ' the lowest-order digit. For 12345 that is the 5.
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        ' This is the sign byte, with the last digit in the high nibble and the sign in the low
        ' nibble. For 12345 it becomes &H5C.
        pvFieldsIntern.RecordKey(3) = CByte(komma + (nibble2 * 16))
        ' Each pass packs two digits into byte i, digit j-1 in the high nibble and digit j in the
        ' low nibble. It then moves one byte left and two digits left.
        For j = strConvert.Length - 2 To 1 Step -2
            ' The loop stops once byte 0 has been filled. If it stops here, j still holds the
            ' index of the first digit not yet packed.
            If i < 0 Then Exit For
            ' Digit j, the lower-order one of the pair, goes to the low nibble. For 12345 the
            ' first pass reads the 4 here.
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            ' Because the loop stops at j = 1, j - 1 is never below 0. For 12345 the first pass
            ' reads the 3 here.
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            ' For 12345 this writes &H34 to byte 2, then &H12 to byte 1.
            pvFieldsIntern.RecordKey(i) = CByte(nibble1 + (nibble2 * 16))
            ' Lowering i after each write lets the test at the top of the next pass see that byte
            ' 0 is already filled.
            i -= 1
        Next
        ' After a full run VB leaves j one step past its last value. So j is 0 when one digit is
        ' left over and -1 when none is. After an Exit For, j still points at an unpacked digit.
        ' If a byte is left, that digit goes alone into the low nibble of byte i. Digits that find
        ' no byte are dropped without error, so the field silently keeps only the low-order digits.
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordKey(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            ' Lowering i here stops the zero fill below from wiping the digit just written.
            i -= 1
        End If
        ' Zeroes the leading bytes that were not reached above. Without this, a shorter value
        ' would keep whatever those bytes held before. Worked through: 12345 ends as 00 12 34 5C
        ' and 1234 as 00 01 23 4C. Every byte from 0 to the sign byte is written on each call.
        For i = i To 0 Step -1
            pvFieldsIntern.RecordKey(i) = &H0
        Next

        ' RecordFlag is a single byte, so it holds only the sign and one digit.
        strConvert = pvFields.fldlksortierung.ToString("F0")
        ' The sign is still read for this one-byte field. A negative value therefore keeps &HD
        ' even though there is room for only one digit.
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' With i = -1 the sign byte is index 0 and nothing lies before it. For a one-digit value j
        ' starts at -1, so the pair loop, the leftover step and the zero fill are all skipped.
        i = -1
        ' For a one-byte field this digit is all that is kept. 7 becomes &H7C, -3 becomes &H3D,
        ' and 12 becomes &H2C with the 1 lost.
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordFlag(0) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            ' With i at -1 this test holds on the first pass. A value of two or more digits
            ' therefore leaves the loop at once, with j = Length - 2 and nothing written.
            If i <= 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordFlag(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        ' i is still -1 here, because the pair loop cannot lower it. So this step never writes
        ' RecordFlag, and the zero fill below never runs for this field.
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordFlag(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordFlag(i) = &H0
        Next

        ' RecordCode is three bytes, indices 0 to 2.
        strConvert = pvFields.Ekarnr.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        ' For 7, j starts at 0. The pair loop and the leftover step then do nothing, and both
        ' leading bytes are zeroed, giving 00 00 7C.
        j = strConvert.Length - 1
        ' Pairs go into bytes 1 and 0, so five digits fit and 99999 is the largest magnitude.
        ' 123456 keeps only its low digits and is stored as 23 45 6C.
        i = 1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordCode(2) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            ' Exit For fires here only from seven digits on. A six-digit value ends the loop
            ' normally with j = 0 and i = -1, and its leading digit is then dropped by the i >= 0
            ' test.
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordCode(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        ' For 42 the pair loop never runs, so j stays 0 and the 4 lands in byte 1, giving 00 04
        ' 2C.
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordCode(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordCode(i) = &H0
        Next

        ' RecordDate is six bytes, indices 0 to 5.
        strConvert = pvFields.fldlksort.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Pairs fill bytes 4 down to 0, so eleven digits fit. 12345678 is stored as 00 01 23 45 67
        ' 8C: three pairs, then the 1 from the leftover step in byte 1, then a zeroed byte 0.
        i = 4
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordDate(5) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordDate(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordDate(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        ' For 0 nothing is packed before this loop. Bytes 4 down to 0 are all zeroed, and byte 5
        ' is &H0C.
        For i = i To 0 Step -1
            pvFieldsIntern.RecordDate(i) = &H0
        Next

        ' RecordSeries is two bytes. With i = 0 the pair loop fills only byte 0, so three digits
        ' fit.
        strConvert = pvFields.fldlkart1.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        i = 0
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        ' For 5 this byte is &H5C and byte 0 is zeroed below. For 1000 the last three digits 000
        ' fill the field as 00 0C and the 1 has no room, so the stored value is zero.
        pvFieldsIntern.RecordSeries(1) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordSeries(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordSeries(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordSeries(i) = &H0
        Next

        ' This has the same three-byte layout as Ekarnr.
        strConvert = pvFields.Ekarnr1.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' As with RecordCode, -123 packs as 00 12 3D. The 3 and the sign go here, the 1 and 2 go
        ' as one pair into byte 1, and byte 0 is zeroed.
        i = 1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordMarker(2) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordMarker(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordMarker(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordMarker(i) = &H0
        Next

        ' This has the same four-byte layout as fldlkdatum.
        strConvert = pvFields.fldlkdatum1.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Four bytes give seven digits, so 9999999 is the largest magnitude. 10000000 keeps only
        ' its seven low digits, all zeros, and is stored as 00 00 00 0C.
        i = 2
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordCounter(3) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordCounter(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordCounter(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordCounter(i) = &H0
        Next

        ' This has the same six-byte layout as fldlksort.
        strConvert = pvFields.fldlksort1.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Eleven digits fit. 123456789012 has twelve: five pairs fill bytes 4 to 0, the loop ends
        ' with j = 0 and i = -1, and the leading 1 is dropped, giving 23 45 67 89 01 2C.
        i = 4
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordStamp(5) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordStamp(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordStamp(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordStamp(i) = &H0
        Next

        ' This is two bytes, packed like fldlkart1.
        strConvert = pvFields.LagernrNum2.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Three digits fit, as for RecordSeries. 42 becomes 04 2C, because the pair loop is
        ' skipped and the leftover step puts the 4 into byte 0.
        i = 0
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordSlot(1) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordSlot(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordSlot(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordSlot(i) = &H0
        Next

        ' This is three bytes.
        strConvert = pvFields.Ekarnr2.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        i = 1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordBatch(2) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            ' For 98765 the first pass writes &H76 to byte 1 and the second writes &H98 to byte 0,
            ' so the field ends as 98 76 5C.
            pvFieldsIntern.RecordBatch(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordBatch(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordBatch(i) = &H0
        Next

        ' This is four bytes.
        strConvert = pvFields.fldlkdatum2.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        i = 2
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordRevision(3) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordRevision(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        ' For 123456 the pair loop writes 45 and 23 to bytes 2 and 1 and ends with j = 0. The 1
        ' then goes to byte 0, and the field is 01 23 45 6C with nothing left to zero.
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordRevision(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordRevision(i) = &H0
        Next

        ' This is six bytes.
        strConvert = pvFields.fldlksort2.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Eleven digits fit, so 99999999999 is the largest magnitude. A smaller value has its
        ' unused leading bytes zeroed by the last loop.
        i = 4
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordTimestamp(5) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordTimestamp(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordTimestamp(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordTimestamp(i) = &H0
        Next

        ' This is three bytes.
        strConvert = pvFields.Ekarnr3.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        ' For 100, j is 2. The sign byte gets the 0, one pair writes &H10 to byte 1, and byte 0 is
        ' zeroed, giving 00 10 0C.
        j = strConvert.Length - 1
        i = 1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordIndex(2) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordIndex(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordIndex(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordIndex(i) = &H0
        Next

        ' This is two bytes.
        strConvert = pvFields.LagernrNum3.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' For -999 the bytes are 99 9D. For 99 they are 09 9C, with the leading 9 coming from the
        ' leftover step.
        i = 0
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordCategory(1) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordCategory(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordCategory(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordCategory(i) = &H0
        Next

        ' This is four bytes.
        strConvert = pvFields.fldlkdatum3.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        i = 2
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        ' For 1234567 this byte is &H7C, and the pair loop writes 56, 34 and 12 to bytes 2, 1 and
        ' 0. It ends with j = -1 and i = -1, so the leftover step and the zero fill have nothing
        ' left to do.
        pvFieldsIntern.RecordTotal(3) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordTotal(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordTotal(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordTotal(i) = &H0
        Next

        ' This is a single byte holding the sign and one digit, like RecordFlag.
        strConvert = pvFields.fldlksortierung3.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Same one-byte layout as RecordFlag, so only the last digit is kept. -3 becomes &H3D, and
        ' 10 becomes &H0C.
        i = -1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordStatus(0) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i <= 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordStatus(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordStatus(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordStatus(i) = &H0
        Next

        ' This is six bytes.
        strConvert = pvFields.fldlksort3.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        i = 4
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.RecordReserve(5) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.RecordReserve(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        ' For 123456 the pair loop fills bytes 4 and 3 and stops with j = 0. The 1 then goes to
        ' byte 2 here, and the field ends as 00 00 01 23 45 6C.
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.RecordReserve(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.RecordReserve(i) = &H0
        Next

        ' From here on, each field has a marker that is set to 0 before the field is written. This
        ' routine writes no other value to any marker. The fields packed above have no marker.
        pvFieldsIntern.z_060_lkwsnr_nullable = 0
        ' WsnrPart is two bytes.
        strConvert = pvFields.Wsnr.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Three digits fit. 1234 is stored as 23 4C: the sign byte takes the 4, the single pair
        ' fills byte 0, and the 1 is dropped.
        i = 0
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.WsnrPart(1) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            ' Exit For fires only from five digits on. A four-digit value ends the loop normally
            ' with j = 0 and i = -1, and the leftover test then skips its leading digit.
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.WsnrPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.WsnrPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.WsnrPart(i) = &H0
        Next

        ' Unlike the packed fields, the text fields are neither formatted nor filtered: the
        ' characters go in as they are. A one-character value such as A is stored as A followed by
        ' one space.
        pvFieldsIntern.z_063_lkbediener_nullable = 0
        ' PadRight fills with spaces up to two characters but never shortens the text, so a longer
        ' fldlkbediener keeps its full length. A Nothing value throws here.
        pvFieldsIntern.BedienerCode = pvFields.fldlkbediener.PadRight(2).ToCharArray()

        ' Bdname is copied character for character, so a five-character name ends with twenty-five
        ' spaces.
        pvFieldsIntern.z_066_lkbdname_nullable = 0
        ' This is thirty characters, padded with spaces. The same rules as fldlkbediener apply.
        pvFieldsIntern.BdnameText = pvFields.Bdname.PadRight(30).ToCharArray()

        ' LagernrText is stored as text here, while LagernrNum2 and LagernrNum3 above went into
        ' packed fields.
        pvFieldsIntern.z_097_lklagernrx_nullable = 0
        ' This is two characters, padded with spaces.
        pvFieldsIntern.LagernrCode = pvFields.LagernrText.PadRight(2).ToCharArray()

        pvFieldsIntern.z_100_lkumvon_nullable = 0
        ' UmvonCode is two bytes.
        strConvert = pvFields.fldlkumvon.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Three digits fit. 250 becomes 25 0C, and 5 becomes 00 5C.
        i = 0
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.UmvonCode(1) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.UmvonCode(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.UmvonCode(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.UmvonCode(i) = &H0
        Next

        pvFieldsIntern.z_103_lkumbis_nullable = 0
        ' UmbisCode is two bytes.
        strConvert = pvFields.fldlkumbis.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Same layout as UmvonCode. -5 becomes 00 5D, with the zero fill covering byte 0.
        i = 0
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.UmbisCode(1) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.UmbisCode(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.UmbisCode(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.UmbisCode(i) = &H0
        Next

        pvFieldsIntern.z_106_lkgrund_nullable = 0
        ' This is thirty characters, padded with spaces.
        pvFieldsIntern.GrundText = pvFields.Grund.PadRight(30).ToCharArray()

        pvFieldsIntern.z_137_lkinterneskonto_nullable = 0
        ' This is two characters, padded with spaces.
        pvFieldsIntern.InternesKontoCode = pvFields.fldlkinterneskonto.PadRight(2).ToCharArray()

        pvFieldsIntern.z_140_lkuhrz_nullable = 0
        ' UhrzPart is three bytes.
        strConvert = pvFields.Uhrz.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' For 930 the field becomes 00 93 0C. The 0 and the sign go here, the 9 and 3 go as one
        ' pair into byte 1, and byte 0 is zeroed.
        i = 1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.UhrzPart(2) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.UhrzPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.UhrzPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.UhrzPart(i) = &H0
        Next

        pvFieldsIntern.z_144_lkpassw_nullable = 0
        ' PasswPart is a single byte, so only the sign and one digit fit.
        strConvert = pvFields.Passw.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' As with RecordFlag, only the last digit is kept. 1234 becomes &H4C, because the pair
        ' loop exits on its first pass.
        i = -1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.PasswPart(0) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i <= 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.PasswPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.PasswPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.PasswPart(i) = &H0
        Next

        pvFieldsIntern.z_146_lkekarbez_nullable = 0
        ' This is twenty characters, padded with spaces.
        pvFieldsIntern.EkarbezText = pvFields.Ekarbez.PadRight(20).ToCharArray()

        pvFieldsIntern.z_167_lkekbetragnetto_nullable = 0
        ' F3 keeps three decimals, and the separator is stripped afterwards. So the stored digits
        ' are the value times 1000, with no decimal point in the field: 12.5 is packed as the
        ' digits 12500. Further decimals are rounded by the format. The scale exists only in this
        ' format string, so changing F3 changes the stored magnitude. EkbetragPart is five bytes.
        strConvert = pvFields.fldlkekbetragnetto.ToString("F3")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            ' For -12.500 this strips the minus sign and the separator and leaves 12500. The sign
            ' is already held in komma from the test above.
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Five bytes give nine digits, so with three decimals the largest magnitude is 999999.999.
        ' -12.5 formats as -12.500 and packs as 00 00 12 50 0D.
        i = 3
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        ' For 12.5 this byte is &H0C: the last of the added decimal zeros, together with the sign.
        pvFieldsIntern.EkbetragPart(4) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.EkbetragPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.EkbetragPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.EkbetragPart(i) = &H0
        Next

        pvFieldsIntern.z_173_lkvkarnr_nullable = 0
        ' VkarnrPart is three bytes.
        strConvert = pvFields.Vkarnr.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Five digits fit. 12345 is stored as 12 34 5C, with no zero byte in front as RecordKey
        ' has.
        i = 1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.VkarnrPart(2) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.VkarnrPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.VkarnrPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.VkarnrPart(i) = &H0
        Next

        pvFieldsIntern.z_177_lkvkarbez_nullable = 0
        ' This is twenty characters, padded with spaces.
        pvFieldsIntern.VkarbezText = pvFields.Vkarbez.PadRight(20).ToCharArray()

        pvFieldsIntern.z_198_lkvkmenge_nullable = 0
        ' Uses three implied decimals, packed into four bytes. For example, 12.5 becomes 00 12 50
        ' 0C.
        strConvert = pvFields.Vkmenge.ToString("F3")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Seven digits at three decimals allow up to 9999.999. 12345.678 has eight digits, so it
        ' is stored as the digits 2345678, which at three decimals is 2345.678.
        i = 2
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.VkmengePart(3) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.VkmengePart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.VkmengePart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.VkmengePart(i) = &H0
        Next

        pvFieldsIntern.z_203_lkwebeleg_nullable = 0
        ' WebelegPart is six bytes.
        strConvert = pvFields.fldlkwebeleg.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Eleven digits fit. 1 is stored as 00 00 00 00 00 1C, with bytes 4 down to 0 all zeroed.
        i = 4
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.WebelegPart(5) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            ' Exit For fires only from thirteen digits on. Twelve digits end the loop with j = 0
            ' and i = -1, and the leftover test drops the first digit.
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.WebelegPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.WebelegPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.WebelegPart(i) = &H0
        Next

        pvFieldsIntern.z_210_lkdatensatznichtverw_nullable = 0
        ' This is a single byte holding the sign and one digit.
        strConvert = pvFields.fldlkdatensatznichtverw.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' As with RecordFlag, only the last digit survives, so 5 and 25 both become &H5C.
        i = -1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.DatensatzNichtVerwPart(0) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i <= 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.DatensatzNichtVerwPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.DatensatzNichtVerwPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.DatensatzNichtVerwPart(i) = &H0
        Next

        pvFieldsIntern.z_212_lkekeinheit_nullable = 0
        ' This is two characters, padded with spaces.
        pvFieldsIntern.EkeinheitCode = pvFields.fldlkekeinheit.PadRight(2).ToCharArray()

        pvFieldsIntern.z_215_lkekinhalt_nullable = 0
        ' Uses three implied decimals, packed into five bytes.
        strConvert = pvFields.fldlkekinhalt.ToString("F3")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' 0.001 gives the digits 0001 and the bytes 00 00 00 00 1C. The leading zeros of the digit
        ' string are packed like any other digit.
        i = 3
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.EkinhaltPart(4) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.EkinhaltPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.EkinhaltPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.EkinhaltPart(i) = &H0
        Next

        pvFieldsIntern.z_221_lktextgebinde_nullable = 0
        ' This is ten characters, padded with spaces.
        pvFieldsIntern.TextgebindeText = pvFields.fldlktextgebinde.PadRight(10).ToCharArray()

        pvFieldsIntern.z_232_lkekeinhprogebinde_nullable = 0
        ' This is three bytes.
        strConvert = pvFields.fldlkekeinhprogebinde.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' A value with a fraction is rounded by F0 first. So 12.7 is packed as 13, giving 00 01
        ' 3C.
        i = 1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.EkeinhProGebindePart(2) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.EkeinhProGebindePart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.EkeinhProGebindePart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.EkeinhProGebindePart(i) = &H0
        Next

        pvFieldsIntern.z_236_lkekme_nullable = 0
        ' The value comes from UnitOfMeasure and is stored as ten characters, padded with spaces.
        pvFieldsIntern.EkmeText = pvFields.UnitOfMeasure.PadRight(10).ToCharArray()

        pvFieldsIntern.z_247_lkeinheitoffen_nullable = 0
        ' This is two characters, padded with spaces.
        pvFieldsIntern.EinheitOffenCode = pvFields.fldlkeinheitoffen.PadRight(2).ToCharArray()

        pvFieldsIntern.z_250_lkbestandaltgebinde_nullable = 0
        ' This is three bytes.
        strConvert = pvFields.fldlkbestandaltgebinde.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Five digits fit. -42 becomes 00 04 2D.
        i = 1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestAltGebindePart(2) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestAltGebindePart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestAltGebindePart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestAltGebindePart(i) = &H0
        Next

        pvFieldsIntern.z_254_lkbestandaltganze_nullable = 0
        ' This is four bytes.
        strConvert = pvFields.fldlkbestandaltganze.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Seven digits fit. 50 becomes 00 00 05 0C: the 0 and the sign go here, and the 5 goes to
        ' byte 2 through the leftover step.
        i = 2
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestAltGanzePart(3) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            ' Exit For fires only from nine digits on. An eight-digit value ends the loop with j =
            ' 0 and loses its leading digit at the i >= 0 test below.
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestAltGanzePart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestAltGanzePart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestAltGanzePart(i) = &H0
        Next

        pvFieldsIntern.z_259_lkbestandaltoffen_nullable = 0
        ' Uses three implied decimals, packed into four bytes.
        strConvert = pvFields.fldlkbestandaltoffen.ToString("F3")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' 1000 formats as 1000.000, whose seven digits fill all four bytes as 10 00 00 0C. 10000
        ' would format to eight digits, keep only 0000000, and be stored as zero.
        i = 2
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestAltOffenPart(3) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestAltOffenPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestAltOffenPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestAltOffenPart(i) = &H0
        Next

        pvFieldsIntern.z_264_lkbestandaltinkle_nullable = 0
        ' Uses three implied decimals, packed into seven bytes, indices 0 to 6.
        strConvert = pvFields.fldlkbestandaltinkle.ToString("F3")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Thirteen digits with three decimals allow up to 9999999999.999. 1.5 formats as 1.500 and
        ' is stored as 00 00 00 00 01 50 0C.
        i = 5
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestAltInklePart(6) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            ' Exit For fires only from fifteen digits on. A fourteen-digit value ends the loop
            ' with j = 0 and i = -1 after six pairs, and its first digit is dropped.
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestAltInklePart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestAltInklePart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestAltInklePart(i) = &H0
        Next

        pvFieldsIntern.z_272_lkbestveraendgeb_nullable = 0
        ' This is three bytes.
        strConvert = pvFields.fldlkbestveraendgeb.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Five digits fit. -99999 becomes 99 99 9D, which uses every nibble of the field.
        i = 1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestVeraendGebPart(2) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestVeraendGebPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestVeraendGebPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestVeraendGebPart(i) = &H0
        Next

        pvFieldsIntern.z_276_lkbestveraendganze_nullable = 0
        ' This is four bytes.
        strConvert = pvFields.fldlkbestveraendganze.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Seven digits fit. -1 becomes 00 00 00 1D, with bytes 2 down to 0 zeroed.
        i = 2
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestVeraendGanzePart(3) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestVeraendGanzePart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestVeraendGanzePart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestVeraendGanzePart(i) = &H0
        Next

        pvFieldsIntern.z_281_lkbestveraendoffen_nullable = 0
        ' Uses three implied decimals, packed into four bytes.
        strConvert = pvFields.fldlkbestveraendoffen.ToString("F3")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' -0.5 formats as -0.500 and is stored as 00 00 50 0D. The negative sign is kept even
        ' though the whole part is 0.
        i = 2
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestVeraendOffenPart(3) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestVeraendOffenPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestVeraendOffenPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestVeraendOffenPart(i) = &H0
        Next

        pvFieldsIntern.z_286_lkbestveraendinkle_nullable = 0
        ' Uses three implied decimals, packed into seven bytes.
        strConvert = pvFields.fldlkbestveraendinkle.ToString("F3")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Thirteen digits fit. 123.456 becomes the digits 123456, stored as 00 00 00 01 23 45 6C.
        i = 5
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestVeraendInklePart(6) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestVeraendInklePart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestVeraendInklePart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestVeraendInklePart(i) = &H0
        Next

        pvFieldsIntern.z_294_lkbestandneugebinde_nullable = 0
        ' This is three bytes.
        strConvert = pvFields.fldlkbestandneugebinde.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Packed exactly like BestAltGebindePart. 1000 becomes 01 00 0C, with the 1 placed by the
        ' leftover step into byte 0.
        i = 1
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestNeuGebindePart(2) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestNeuGebindePart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestNeuGebindePart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestNeuGebindePart(i) = &H0
        Next

        pvFieldsIntern.z_298_lkbestandneuganze_nullable = 0
        ' This is four bytes.
        strConvert = pvFields.fldlkbestandneuganze.ToString("F0")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Packed like BestAltGanzePart. 999 becomes 00 00 99 9C.
        i = 2
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestNeuGanzePart(3) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestNeuGanzePart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestNeuGanzePart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestNeuGanzePart(i) = &H0
        Next

        pvFieldsIntern.z_303_lkbestandneuoffen_nullable = 0
        ' Uses three implied decimals, packed into four bytes.
        strConvert = pvFields.fldlkbestandneuoffen.ToString("F3")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' 2.25 formats as 2.250 and is stored as 00 02 25 0C.
        i = 2
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestNeuOffenPart(3) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestNeuOffenPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestNeuOffenPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestNeuOffenPart(i) = &H0
        Next

        pvFieldsIntern.z_308_lkbestandneuinkle_nullable = 0
        ' Uses three implied decimals, packed into seven bytes.
        strConvert = pvFields.fldlkbestandneuinkle.ToString("F3")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Packed like BestAltInklePart. 0 formats as 0.000 and fills the field as 00 00 00 00 00
        ' 00 0C.
        i = 5
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestNeuInklePart(6) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestNeuInklePart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestNeuInklePart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestNeuInklePart(i) = &H0
        Next

        pvFieldsIntern.z_316_lkbestandaltinanteil_nullable = 0
        ' F6 gives six implied decimals, packed into seven bytes. For example, 0.25 formats as
        ' 0.250000, is packed from the digits 0250000 and ends as 00 00 00 02 50 00 0C. As with
        ' F3, the scale exists only in this format string.
        strConvert = pvFields.fldlkbestandaltinanteil.ToString("F6")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            ' 0.250000 loses only its separator here. That leaves seven digits, with the leading 0
            ' kept and packed.
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' Thirteen digits at six decimals leave seven before the point, so 9999999.999999 is the
        ' largest magnitude. 10000000 would lose its leading 1 and be stored as zero.
        i = 5
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestAltInanteilPart(6) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestAltInanteilPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestAltInanteilPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestAltInanteilPart(i) = &H0
        Next

        pvFieldsIntern.z_324_lkbestveraendinant_nullable = 0
        ' Uses six implied decimals, packed into seven bytes.
        strConvert = pvFields.fldlkbestveraendinant.ToString("F6")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' -0.000001 formats as -0.000001 and is stored as 00 00 00 00 00 00 1D.
        i = 5
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestVeraendInantPart(6) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestVeraendInantPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestVeraendInantPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestVeraendInantPart(i) = &H0
        Next

        pvFieldsIntern.z_332_lkbestandneuinanteil_nullable = 0
        ' Uses six implied decimals, packed into seven bytes.
        strConvert = pvFields.fldlkbestandneuinanteil.ToString("F6")
        If strConvert.Chars(0) = "-" Then
            komma = &HD
        Else
            komma = &HC
        End If
        For j = strConvert.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(strConvert(j)) Then strConvert = strConvert.Remove(j, 1)
        Next
        j = strConvert.Length - 1
        ' A value finer than six decimals is rounded by F6 first. 1 formats as 1.000000 and is
        ' stored as 00 00 00 10 00 00 0C.
        i = 5
        nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
        pvFieldsIntern.BestNeuInanteilPart(6) = CByte(komma + (nibble2 * 16))
        For j = strConvert.Length - 2 To 1 Step -2
            If i < 0 Then Exit For
            nibble1 = Translate.Cmmn_ChrToInt(strConvert.Chars(j))
            nibble2 = Translate.Cmmn_ChrToInt(strConvert.Chars(j - 1))
            pvFieldsIntern.BestNeuInanteilPart(i) = CByte(nibble1 + (nibble2 * 16))
            i -= 1
        Next
        If j >= 0 AndAlso i >= 0 Then
            pvFieldsIntern.BestNeuInanteilPart(i) = CByte(Translate.Cmmn_ChrToInt(strConvert.Chars(j)))
            i -= 1
        End If
        For i = i To 0 Step -1
            pvFieldsIntern.BestNeuInanteilPart(i) = &H0
        Next

        ' The nine-character filler is padded like the other text fields. It is the last member
        ' set before the copy into pPtr2 below.
        pvFieldsIntern.z_340_filler_nullable = 0
        ' This is nine characters, padded with spaces.
        pvFieldsIntern.FillerText = pvFields.fldfiller.PadRight(9).ToCharArray()


        ' Copies the finished structure into the buffer in one step, so the buffer never holds a
        ' partly converted record. With True as the last argument, the marshaler first frees
        ' whatever the old contents at pPtr2 refer to. pPtr2 must therefore already hold a
        ' structure of this type written by the marshaler.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
#End Region

End Class

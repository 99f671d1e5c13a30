Imports System.Runtime.InteropServices
Imports lybtrcom.Translate

Partial Public Class BtrieveTable10
#Region "Functions"

#Region "StructToDB"
    ''' <summary>
    ''' Copies the workstation settings from pvFields into the fixed-layout pvFieldsIntern record,
    ''' then marshals that record to pPtr2. Numbers are stored as packed decimals with two digits
    ''' per byte. The last byte holds the lowest digit in its high nibble and the sign in its low
    ''' nibble: &amp;HC for zero and positive, &amp;HD for negative. Text is right-padded with
    ''' spaces to a fixed width.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' i indexes the digit string and moves from right to left. k indexes the target byte array
        ' and moves from the byte just before the sign byte down to byte 0.
        Dim i As Integer
        ' k ends every field one below the lowest byte the digits reached, which is exactly where
        ' the zero fill has to begin, and the fill loop then reuses k as its own counter.
        Dim k As Integer
        ' s is reloaded from a freshly formatted number at the start of each numeric field, so no
        ' text from the previous field carries over into the next one.
        Dim s As String

        ' digNibble0 always lands in a high nibble and digNibble1 in a low nibble, so digNibble0
        ' carries the more significant digit of each pair.
        Dim digNibble0 As Integer
        ' Only the pair loop uses digNibble1. The sign byte and a lone leftover digit are built
        ' without it.
        Dim digNibble1 As Integer
        ' sign is 12 or 13, so it fits in the low nibble. With digit values 0 to 9 the largest
        ' sign byte is 9*16 + 13 = 157, which is below 255, so CByte cannot overflow when it
        ' builds a sign byte.
        Dim sign As Integer

        ' Format "F0" rounds to a whole number, so no fractional digits reach the record. The sign
        ' test below compares against "-", so it relies on the current culture's negative sign
        ' being "-".
        s = pvFields.WorkstationNumber.ToString("F0")
        ' The sign is read before the digit filter runs, because the filter strips the "-". Zero
        ' formats as "0" and gets &HC, so a stored zero is always positive.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        ' The walk runs backwards so that Remove only shifts characters that were already checked.
        ' Afterwards s holds digits only, and a formatted number always leaves at least one digit.
        For i = s.Length - 1 To 0 Step -1
            ' Cmmn_IsDigit alone decides which characters survive. For -42 the walk checks "2",
            ' then "4", then drops the "-" at index 0, which leaves "42".
            If Not Cmmn_IsDigit(s(i)) Then
                ' Remove returns a new string, so s has to be reassigned. The For bounds were
                ' fixed when the loop began, and the next index, i - 1, is not moved by the
                ' removal.
                s = s.Remove(i, 1)
            End If
        Next
        ' The sign byte goes to index 1, so the number occupies bytes 0-1. This layout takes at
        ' most three digits: one beside the sign and two in byte 0. Any higher digits do not
        ' fit. For example, 42 packs as 04 2C, -12 packs as 01 2D and 100 packs as 10 0C.
        k = 0
        ' The lowest digit goes into the high nibble of the sign byte, with the sign in the low
        ' nibble. For example, 42 gives 2*16 + 12 = &H2C.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' The array is written in place, so FapBez must already be allocated with at least two
        ' elements; if it were Nothing, this line would throw NullReferenceException. If the
        ' filter had left s empty, the read just above would index -1 and throw.
        pvFieldsIntern.FapBez(1) = CByte(sign + digNibble0 * 16)
        ' i now points at the second-lowest digit, the next one still to place. For 42 it is 0 and
        ' for 7 it is -1, and that value alone decides which of the following steps run.
        i = s.Length - 2
        ' Each pass packs two digits, with the more significant one high. The loop stops when
        ' fewer than two digits remain (i = 0) or when k moves past byte 0; a single leftover
        ' digit is filled by the step below. VB's And evaluates both sides, but both are plain
        ' comparisons.
        While i > 0 And k >= 0
            ' s(i) is the less significant digit of the pair, which is why it goes into the low
            ' nibble.
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            ' For 100 the single pass reads s(1) = 0 and s(0) = 1, and it stores 0 + 1*16 = &H10
            ' in byte 0.
            pvFieldsIntern.FapBez(k) = CByte(digNibble1 + digNibble0 * 16)
            ' Each byte holds two digits, so k steps back by one while i steps back by two.
            k -= 1
            i -= 2
        End While
        ' A single leftover digit goes alone into the low nibble of byte k, and the high nibble is
        ' 0. For 42 this writes 4 into byte 0 as &H04.
        If i >= 0 And k >= 0 Then
            ' This step is reached only with i = 0, which means one digit is still unplaced. For a
            ' four-digit value such as 1234, one pair pass already leaves k at -1, so this step is
            ' skipped and the field reads 23 4C without the 1.
            pvFieldsIntern.FapBez(k) = CByte(Cmmn_ChrToInt(s(i)))
            ' Keeps k one below the last byte written, so the fill below starts in the right
            ' place.
            k -= 1
        End If
        ' Zeroes every byte the digits did not reach. This pads the number with leading zeros and
        ' clears bytes left over from an earlier write to the same array. When k is already below
        ' 0 the loop runs no times.
        For k = k To 0 Step -1
            ' For 5 the leftover step sees i = -1 and writes nothing, so this loop clears byte 0
            ' and the field reads 00 5C.
            pvFieldsIntern.FapBez(k) = 0
        Next
        ' Each column's indicator byte is set to 0 right after its value, so every column is
        ' written as holding a value. No column is ever marked null here.
        pvFieldsIntern.z_002_fapbez_nullable = 0
        ' PadRight(20) pads with spaces but never shortens, so a longer source string produces a
        ' longer array. The source must not be Nothing, or PadRight throws a
        ' NullReferenceException.
        pvFieldsIntern.FapWsart = pvFields.Description.PadRight(20).ToCharArray()
        ' The array assigned just above is new on every call, so FapWsart never keeps characters
        ' from an earlier call. The packed arrays are different: they are overwritten in place.
        pvFieldsIntern.z_023_fapwsart_nullable = 0
        ' Every numeric field from here on repeats the same steps: format, read the sign, strip
        ' non-digits, then pack from the right. Between fields only the target array, the index of
        ' the sign byte and the start value of k change.
        s = pvFields.fldfapwsart.ToString("F0")
        ' s(0) always exists, because formatting with "F0" never produces an empty string.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Sign byte at index 0 makes this a one-byte field, so only -9 to 9 fit. For a single
        ' digit, i starts at -1, so the pair loop, the leftover step and the zero fill all do
        ' nothing. For example, 1 packs as &H1C and -1 as &H1D.
        k = -1
        ' For 12, digNibble0 is 2, and that is the only digit that reaches this one-byte field.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapVollbild is written in place, so it must already hold at least one element. For 12
        ' this stores 2*16 + 12 = &H2C.
        pvFieldsIntern.FapVollbild(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k starts at -1, so k > 0 is false from the first test. The body therefore never runs for
        ' a one-byte field, however many digits s holds.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapVollbild(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 12, i is 0 here but k is -1, so the guard prevents a write at index -1, which would
        ' throw IndexOutOfRangeException.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapVollbild(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' k is -1, so the range -1 To 0 with Step -1 is empty and the body runs no times.
        For k = k To 0 Step -1
            pvFieldsIntern.FapVollbild(k) = 0
        Next
        pvFieldsIntern.z_025_fapvollbild_nullable = 0
        ' Negative example: -7 formats as "-7", the test below picks &HD, the filter leaves "7",
        ' and the byte becomes 7*16 + 13 = &H7D.
        s = pvFields.fldfapvollbild.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        ' For "-7" only index 0 fails the digit test, so a single Remove runs and s becomes "7".
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte at index 0: values -9 to 9 only. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' Index 0 is the sign byte and the only digit byte at the same time, so there is no room
        ' for a second digit.
        pvFieldsIntern.FapPasswVorgabe(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' As in the previous one-byte field, k is -1 here and this loop body is skipped.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapPasswVorgabe(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapPasswVorgabe(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' A one-byte field never needs clearing, because the sign line above always overwrites
        ' byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapPasswVorgabe(k) = 0
        Next
        pvFieldsIntern.z_027_fappasswvorgabe_nullable = 0
        ' If the source holds a fraction, the rounding happens in this formatting step. For
        ' example, 7.8 becomes "8" and packs as &H8C.
        s = pvFields.fldfappasswvorgabe.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte holding one digit and the sign. For example, 5 packs as &H5C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 5 this is 5*16 + 12 = 92, which is &H5C.
        pvFieldsIntern.FapBenr(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For a single digit i is already -1, so i > 0 fails before the k test matters.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapBenr(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 25, i is 0 and k is -1, so the 2 is not stored and the byte holds only &H5C.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapBenr(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapBenr(k) = 0
        Next
        pvFieldsIntern.z_029_fapbenr_nullable = 0
        ' The two-byte layout returns here: the sign byte is at index 1, and one more byte holds
        ' up to two leading digits.
        s = pvFields.fldfapbenr.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1: at most three digits are written. For example, 7 packs
        ' as 00 7C, because the zero fill clears byte 0.
        k = 0
        ' For 7, digNibble0 is 7, and byte 1 becomes 7*16 + 12 = &H7C.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        pvFieldsIntern.FapOmcom(1) = CByte(sign + digNibble0 * 16)
        ' For 7 this gives -1, so the pair loop and the leftover step both skip and only the zero
        ' fill touches byte 0.
        i = s.Length - 2
        ' k starts at 0, so at most one pass fits. That pass writes byte 0 and leaves k at -1.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapOmcom(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            ' For 35, i and k are both 0 here, so the 3 goes into byte 0 as &H03 and the field
            ' reads 03 5C.
            pvFieldsIntern.FapOmcom(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The clearing matters when a value shrinks between calls. If the array last held 03 5C
        ' and the value is now 7, this fill turns byte 0 back to 00.
        For k = k To 0 Step -1
            pvFieldsIntern.FapOmcom(k) = 0
        Next
        pvFieldsIntern.z_032_fapomcom_nullable = 0
        s = pvFields.fldfapomcom.ToString("F0")
        ' Negative example: -45 picks &HD here, the filter leaves "45", and the field packs as 04
        ' 5D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1. For example, 99 packs as 09 9C, and 999 packs as
        ' 99 9C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 99 this writes 9*16 + 12 = &H9C into byte 1.
        pvFieldsIntern.FapOmip(1) = CByte(sign + digNibble0 * 16)
        ' For 99 this is 0: the pair loop rejects that value and the leftover step accepts it.
        i = s.Length - 2
        ' For 999, i starts at 1, so a single pass stores s(1) = 9 low and s(0) = 9 high. That
        ' gives &H99 in byte 0 and leaves i and k at -1.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapOmip(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapOmip(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' After a three-digit value k is -1, so nothing is cleared and both bytes carry digits.
        For k = k To 0 Step -1
            pvFieldsIntern.FapOmip(k) = 0
        Next
        pvFieldsIntern.z_035_fapomip_nullable = 0
        ' Fixed at 30 characters by right padding. A longer string keeps its full length because
        ' PadRight never truncates.
        pvFieldsIntern.FapOmart = pvFields.fldfapomip.PadRight(30).ToCharArray()
        pvFieldsIntern.z_066_fapomart_nullable = 0
        ' The text assignment just above does not touch s, i, k or sign, so this field starts from
        ' the same state as every other numeric field.
        s = pvFields.fldfapomart.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field with the sign in the low nibble, so only -9 to 9 fit. For example, 3
        ' packs as &H3C.
        k = -1
        ' For 3 this reads the 3. For 43 it would also read the 3, because only the last character
        ' is used for the sign byte.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapOmrgVorza is written in place and needs at least one element. For 3 it receives 3*16
        ' + 12 = &H3C.
        pvFieldsIntern.FapOmrgVorza(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1 from the start, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapOmrgVorza(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapOmrgVorza(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' At this point k is -1 in every case, so the range is empty.
        For k = k To 0 Step -1
            pvFieldsIntern.FapOmrgVorza(k) = 0
        Next
        pvFieldsIntern.z_068_fapomrgvorza_nullable = 0
        s = pvFields.GalvoNiaagerMarginBefore.ToString("F0")
        ' For -3 the first character is "-", so &HD is chosen, and the digit filter removes that
        ' same character afterwards.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte at index 0 holding a single digit. For example, -3 packs as &H3D.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For -3 this stores 3*16 + 13 = 61, which is &H3D.
        pvFieldsIntern.FapOmrgNachza(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapOmrgNachza(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' Both conditions are evaluated. For one digit i is -1 and k is -1, so no write happens.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapOmrgNachza(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapOmrgNachza(k) = 0
        Next
        pvFieldsIntern.z_070_fapomrgnachza_nullable = 0
        ' For 9 the formatted text is "9": s(0) is a digit, the sign is &HC, and the filter
        ' removes nothing.
        s = pvFields.fldfapomrgnachza.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed field: only a single digit fits. For example, 9 packs as &H9C.
        k = -1
        ' For a single digit s.Length - 1 is 0, so this reads the only character.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' 9*16 + 12 = 156 = &H9C, the largest positive value this one-byte layout can hold.
        pvFieldsIntern.FapGalvoNiaInix(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapGalvoNiaInix(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapGalvoNiaInix(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' k is -1, so there are no bytes left to clear.
        For k = k To 0 Step -1
            pvFieldsIntern.FapGalvoNiaInix(k) = 0
        Next
        pvFieldsIntern.z_072_fapgalvoniainix_nullable = 0
        ' Two-character text field. PadRight(2) turns an empty string into two spaces and a
        ' one-character string into that character plus a space.
        pvFieldsIntern.FapOmbudispSort = pvFields.fldfapgalvoniainix.PadRight(2).ToCharArray()
        pvFieldsIntern.z_075_fapombudispsort_nullable = 0
        ' For 20 the text "20" keeps both digits through the filter, but only the 0 reaches the
        ' byte, which becomes &H0C.
        s = pvFields.fldfapombudispsort.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte, so the value must stay within -9 to 9. For example, 2 packs as &H2C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapOmsammelnNachBon must already be allocated with at least one element, because it is
        ' written in place.
        pvFieldsIntern.FapOmsammelnNachBon(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k starts at -1, so no pair of digits is packed here.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapOmsammelnNachBon(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 20, i is 0 and k is -1, so this guard skips the 2.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapOmsammelnNachBon(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapOmsammelnNachBon(k) = 0
        Next
        pvFieldsIntern.z_077_fapomsammelnnachbon_nullable = 0
        ' Each numeric field reads its source value once here; after formatting, the code works
        ' only on the text in s.
        s = pvFields.fldfapomsammelnnachbon.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 0 packs as &H0C, never &H0D, because "0" carries no "-".
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 0 this is 0*16 + 12 = 12, which is &H0C.
        pvFieldsIntern.FapOmbdCodeStellenX(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' The test i > 0 makes sure s(i - 1) exists. With one digit i is -1, and with k at -1 the
        ' loop would stop anyway.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapOmbdCodeStellenX(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapOmbdCodeStellenX(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapOmbdCodeStellenX(k) = 0
        Next
        pvFieldsIntern.z_079_fapombdcodestellenx_nullable = 0
        ' Two characters wide. The source must not be Nothing, or PadRight throws a
        ' NullReferenceException.
        pvFieldsIntern.FapKraeftigeFarben = pvFields.fldfapombdcodestellenx.PadRight(2).ToCharArray()
        pvFieldsIntern.z_082_fapkraeftigefarben_nullable = 0
        ' For 1 the text is "1", the sign is &HC, and the filter leaves the text unchanged.
        s = pvFields.fldfapkraeftigefarben.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: a single digit plus the sign. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = 28, which is &H1C.
        pvFieldsIntern.FapSchnelleArbuttons(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchnelleArbuttons(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 31, i is 0 but k is -1, so the 3 is dropped and the byte stays &H1C.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchnelleArbuttons(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchnelleArbuttons(k) = 0
        Next
        pvFieldsIntern.z_084_fapschnellearbuttons_nullable = 0
        s = pvFields.fldfapschnellearbuttons.ToString("F0")
        ' The choice between &HD and &HC rests only on the first character of the formatted text.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed field, so values run from -9 to 9. For example, 4 packs as &H4C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 4 this stores 4*16 + 12 = &H4C. For -4 it would store 4*16 + 13 = &H4D.
        pvFieldsIntern.FapSb(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' This loop does not execute, because k starts at -1.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSb(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSb(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' k is -1, so the fill is empty.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSb(k) = 0
        Next
        pvFieldsIntern.z_086_fapsb_nullable = 0
        ' Format, sign test and filter run again on a fresh s, so the previous field's digits are
        ' gone.
        s = pvFields.ScreenBrightness.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Single byte at index 0. For example, 6 packs as &H6C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapPrebene is filled in place and needs at least one element. For 6 it receives 6*16 +
        ' 12 = &H6C.
        pvFieldsIntern.FapPrebene(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapPrebene(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 16, i is 0 and k is -1, so the 1 is not written.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapPrebene(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapPrebene(k) = 0
        Next
        pvFieldsIntern.z_088_fapprebene_nullable = 0
        s = pvFields.fldfapprebene.ToString("F0")
        ' For -1 the first character is "-", so sign becomes 13.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte with the sign nibble. For example, -1 packs as &H1D.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For -1 this stores 1*16 + 13 = 29, which is &H1D.
        pvFieldsIntern.FapRabattProArtikel(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapRabattProArtikel(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapRabattProArtikel(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapRabattProArtikel(k) = 0
        Next
        pvFieldsIntern.z_090_faprabattproartikel_nullable = 0
        ' For 8, s stays "8" after the filter, so s.Length - 2 below is -1.
        s = pvFields.fldfaprabattproartikel.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed value. For example, 8 packs as &H8C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 8 this stores 8*16 + 12 = 140, which is &H8C.
        pvFieldsIntern.FapRgpflicht(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k > 0 fails at once, because k is -1.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapRgpflicht(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapRgpflicht(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapRgpflicht(k) = 0
        Next
        pvFieldsIntern.z_092_faprgpflicht_nullable = 0
        s = pvFields.fldfaprgpflicht.ToString("F0")
        ' Only the first character is tested, so the sign is fixed before any digit is packed.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9 only. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = &H1C. FapRgOhneAusdruck must already have at least one
        ' element.
        pvFieldsIntern.FapRgOhneAusdruck(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapRgOhneAusdruck(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 11, i is 0 and k is -1, so the leading 1 is dropped and the byte is &H1C, the same
        ' as for 1.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapRgOhneAusdruck(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapRgOhneAusdruck(k) = 0
        Next
        pvFieldsIntern.z_094_faprgohneausdruck_nullable = 0
        ' For 0 the text is "0", the sign is &HC, and the filter keeps the single digit.
        s = pvFields.ReceiptWithoutPrint.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed field. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 0 this stores 0*16 + 12 = 12, which is &H0C.
        pvFieldsIntern.FapRgFragen(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' This loop is never entered, because k starts at -1.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapRgFragen(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapRgFragen(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapRgFragen(k) = 0
        Next
        pvFieldsIntern.z_096_faprgfragen_nullable = 0
        ' For 77 the filter keeps "77", but the single sign byte can store only the final 7.
        s = pvFields.fldfaprgfragen.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte holding a single digit. For example, 7 packs as &H7C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 7 this stores 7*16 + 12 = 124, which is &H7C.
        pvFieldsIntern.FapHauptmaske(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapHauptmaske(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 77, i is 0 and k is -1, so the first 7 is not stored.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapHauptmaske(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapHauptmaske(k) = 0
        Next
        pvFieldsIntern.z_098_faphauptmaske_nullable = 0
        s = pvFields.fldfaphauptmaske.ToString("F0")
        ' For -2 this branch sets sign to 13, and the byte becomes &H2D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field, sign in the low nibble. For example, 2 packs as &H2C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 2 this stores 2*16 + 12 = 44, which is &H2C. FapZurueckZu must already exist with at
        ' least one element.
        pvFieldsIntern.FapZurueckZu(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapZurueckZu(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapZurueckZu(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' k is -1, so the fill is empty.
        For k = k To 0 Step -1
            pvFieldsIntern.FapZurueckZu(k) = 0
        Next
        pvFieldsIntern.z_100_fapzurueckzu_nullable = 0
        ' The source is formatted afresh here, so nothing from the text or packed fields above is
        ' reused.
        s = pvFields.ReturnTo.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: only a single digit fits. For example, 3 packs as &H3C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 3 this stores 3*16 + 12 = 60, which is &H3C.
        pvFieldsIntern.FapAutoBd(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so there is no pair pass.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapAutoBd(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 13 the 1 is not stored here, because k is -1.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapAutoBd(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapAutoBd(k) = 0
        Next
        pvFieldsIntern.z_102_fapautobd_nullable = 0
        ' Two-character text, padded with spaces. Longer input is kept whole, not cut.
        pvFieldsIntern.FapAutoBonierMaske = pvFields.fldfapautobd.PadRight(2).ToCharArray()
        pvFieldsIntern.z_105_fapautoboniermaske_nullable = 0
        ' For -1 the text "-1" yields &HD, and the filter removes index 0, which leaves "1".
        s = pvFields.fldfapautoboniermaske.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte at index 0. For example, 1 packs as &H1C and -1 as &H1D.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapAltTab is written in place. For 1 it receives &H1C, and for -1 it receives &H1D.
        pvFieldsIntern.FapAltTab(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapAltTab(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For one digit, i and k are both -1, so nothing happens here.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapAltTab(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapAltTab(k) = 0
        Next
        pvFieldsIntern.z_107_fapalttab_nullable = 0
        s = pvFields.fldfapalttab.ToString("F0")
        ' Only a leading "-" counts. No other character in the formatted text changes the sign.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed field with values -9 to 9. For example, 5 packs as &H5C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 5 this stores 5*16 + 12 = 92, which is &H5C.
        pvFieldsIntern.FapBonSort(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' This loop is skipped, because k starts at -1.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapBonSort(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapBonSort(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapBonSort(k) = 0
        Next
        pvFieldsIntern.z_109_fapbonsort_nullable = 0
        ' For 19 the filter keeps "19", but only the 9 reaches the byte.
        s = pvFields.fldfapbonsort.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Single-byte field. For example, 9 packs as &H9C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 9 this stores 9*16 + 12 = &H9C. For 19 the result is the same &H9C.
        pvFieldsIntern.FapRgSort(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapRgSort(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 19, i is 0 and k is -1, so the 1 is skipped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapRgSort(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapRgSort(k) = 0
        Next
        pvFieldsIntern.z_111_faprgsort_nullable = 0
        s = pvFields.fldfaprgsort.ToString("F0")
        ' For 0 the first character is "0", so the sign is &HC.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: a single digit and the sign. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSofortBon needs at least one element. For 0 it receives 0*16 + 12 = &H0C.
        pvFieldsIntern.FapSofortBon(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' With k at -1 this body is not executed.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSofortBon(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSofortBon(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSofortBon(k) = 0
        Next
        pvFieldsIntern.z_113_fapsofortbon_nullable = 0
        ' Formatting, sign choice and filtering work as in the previous fields; only the target
        ' array differs.
        s = pvFields.fldfapsofortbon.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed value. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = 28, which is &H1C.
        pvFieldsIntern.FapRetrueberspringen(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapRetrueberspringen(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For one digit this is skipped, because i is -1.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapRetrueberspringen(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' k is -1, so the range is empty.
        For k = k To 0 Step -1
            pvFieldsIntern.FapRetrueberspringen(k) = 0
        Next
        pvFieldsIntern.z_115_fapretrueberspringen_nullable = 0
        s = pvFields.fldfapretrueberspringen.ToString("F0")
        ' For -4 the sign is 13, and the byte becomes &H4D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte, -9 to 9. For example, 4 packs as &H4C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 4 this stores 4*16 + 12 = &H4C. FapKarte is filled in place and must already exist.
        pvFieldsIntern.FapKarte(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapKarte(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 24, i is 0 and k is -1, so the 2 is not stored.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapKarte(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapKarte(k) = 0
        Next
        pvFieldsIntern.z_117_fapkarte_nullable = 0
        ' Four-character text. PadRight(4) adds spaces up to four characters and never removes
        ' any.
        pvFieldsIntern.FapKarteLa = pvFields.fldfapkarte.PadRight(4).ToCharArray()
        pvFieldsIntern.z_122_fapkartela_nullable = 0
        ' Four characters wide, padded with trailing spaces.
        pvFieldsIntern.FapKarteMb = pvFields.fldfapkartela.PadRight(4).ToCharArray()
        pvFieldsIntern.z_127_fapkartemb_nullable = 0
        ' Four-character text field. The source must not be Nothing.
        pvFieldsIntern.FapLanRx = pvFields.fldfapkartemb.PadRight(4).ToCharArray()
        pvFieldsIntern.z_132_faplanrx_nullable = 0
        ' Two-character text, padded with spaces. A longer string keeps its length.
        pvFieldsIntern.FapKredit = pvFields.fldfaplanrx.PadRight(2).ToCharArray()
        pvFieldsIntern.z_135_fapkredit_nullable = 0
        ' For 2 the text is "2", the sign is &HC, and nothing is filtered out.
        s = pvFields.fldfapkredit.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed field. For example, 2 packs as &H2C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 2 this stores 2*16 + 12 = 44, which is &H2C.
        pvFieldsIntern.FapTigrStatistik(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k starts at -1, so no pair pass happens.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTigrStatistik(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTigrStatistik(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapTigrStatistik(k) = 0
        Next
        pvFieldsIntern.z_137_faptigrstatistik_nullable = 0
        s = pvFields.fldfaptigrstatistik.ToString("F0")
        ' For -1 this branch sets sign to 13, and the byte becomes &H1D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte holding one digit. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapExit1Min must hold at least one element. For 1 it receives &H1C.
        pvFieldsIntern.FapExit1Min(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapExit1Min(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' This is skipped when only one digit is present.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapExit1Min(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapExit1Min(k) = 0
        Next
        pvFieldsIntern.z_139_fapexit1min_nullable = 0
        ' For 10 the filter keeps "10", but the sign byte receives only the 0, which gives &H0C.
        s = pvFields.fldfapexit1min.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Single byte at index 0, so values run from -9 to 9. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 0 this stores 0*16 + 12 = &H0C.
        pvFieldsIntern.FapAutoLoetisch(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapAutoLoetisch(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 10, i is 0 and k is -1, so the 1 is not stored.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapAutoLoetisch(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapAutoLoetisch(k) = 0
        Next
        pvFieldsIntern.z_141_fapautoloetisch_nullable = 0
        s = pvFields.fldfapautoloetisch.ToString("F0")
        ' For 6 the first character is "6", so the sign is &HC.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 6 packs as &H6C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 6 this stores 6*16 + 12 = 108, which is &H6C.
        pvFieldsIntern.FapLogti(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this loop is skipped.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapLogti(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapLogti(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapLogti(k) = 0
        Next
        pvFieldsIntern.z_143_faplogti_nullable = 0
        ' The next source value is formatted fresh, and s, i and k are all reset before they are
        ' used.
        s = pvFields.fldfaplogti.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte with the sign nibble. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapLogBonierSystem is written in place. For 1 it receives 1*16 + 12 = &H1C.
        pvFieldsIntern.FapLogBonierSystem(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapLogBonierSystem(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 21, i is 0 and k is -1, so the 2 is not written.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapLogBonierSystem(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapLogBonierSystem(k) = 0
        Next
        pvFieldsIntern.z_145_faplogboniersystem_nullable = 0
        s = pvFields.fldfaplogboniersystem.ToString("F0")
        ' For -3 this sets sign to 13, and the byte becomes 3*16 + 13 = &H3D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed value. For example, 3 packs as &H3C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 3 this stores 3*16 + 12 = 60, which is &H3C.
        pvFieldsIntern.FapBdaBrMitCode(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapBdaBrMitCode(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapBdaBrMitCode(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapBdaBrMitCode(k) = 0
        Next
        pvFieldsIntern.z_147_fapbdabrmitcode_nullable = 0
        ' For 8 the filter has nothing to remove.
        s = pvFields.fldfapbdabrmitcode.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9 only. For example, 8 packs as &H8C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 8 this stores 8*16 + 12 = 140, which is &H8C. FapTelvevex must already be allocated.
        pvFieldsIntern.FapTelvevex(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTelvevex(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 18 the 1 is not stored here, because k is -1.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTelvevex(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapTelvevex(k) = 0
        Next
        pvFieldsIntern.z_149_faptiplan_nullable = 0
        s = pvFields.fldfaptiplan.ToString("F0")
        ' The sign is decided from the first character alone.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores &H1C, and for -1 it stores &H1D.
        pvFieldsIntern.FapTelvevexZi(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this loop is skipped.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTelvevexZi(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTelvevexZi(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapTelvevexZi(k) = 0
        Next
        pvFieldsIntern.z_151_faptiplanzi_nullable = 0
        ' For 5 the formatted text is "5", a single digit.
        s = pvFields.fldfaptiplanzi.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Single byte at index 0. For example, 5 packs as &H5C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 5 this stores 5*16 + 12 = &H5C. FapVorgabeTinr needs at least one element.
        pvFieldsIntern.FapVorgabeTinr(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapVorgabeTinr(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 15, i is 0 and k is -1, so only the 5 is stored.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapVorgabeTinr(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapVorgabeTinr(k) = 0
        Next
        pvFieldsIntern.z_153_fapvorgabetinr_nullable = 0
        ' The next field uses a three-byte layout, so the pair loop and the leftover step can both
        ' do real work.
        s = pvFields.fldfapvorgabetinr.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Sign byte at index 2, so the number occupies bytes 0-2 and holds up to five digits. For
        ' example, 1234 packs as 01 23 4C, and 56 packs as 00 05 6C.
        k = 1
        ' For 1234 this reads 4, the lowest digit.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapVorgabeRaumnr must have at least three elements. For 1234, byte 2 receives 4*16 + 12
        ' = &H4C.
        pvFieldsIntern.FapVorgabeRaumnr(2) = CByte(sign + digNibble0 * 16)
        ' For 1234 this is 2, which points at the digit 3.
        i = s.Length - 2
        ' For 1234 the first pass writes 3 + 2*16 = &H23 into byte 1. That leaves k at 0 and i at
        ' 0, which ends the loop.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapVorgabeRaumnr(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 1234, i and k are both 0, so the 1 goes into byte 0 as &H01.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapVorgabeRaumnr(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 56 the pair loop skips, the leftover step writes 5 into byte 1 as &H05 and sets k to
        ' 0, and this loop then clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapVorgabeRaumnr(k) = 0
        Next
        pvFieldsIntern.z_157_fapvorgaberaumnr_nullable = 0
        s = pvFields.fldfapvorgaberaumnr.ToString("F0")
        ' For -10, &HD is chosen and the field becomes 01 0D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1: at most three digits. For example, 10 packs as 01 0C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapTinrUeberspringen needs two elements. For 10, byte 1 receives 0*16 + 12 = &H0C.
        pvFieldsIntern.FapTinrUeberspringen(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 10, i is 0, so no pair pass happens.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTinrUeberspringen(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 10 this writes 1 into byte 0 as &H01.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTinrUeberspringen(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' After 10, k is -1, so there is nothing to clear.
        For k = k To 0 Step -1
            pvFieldsIntern.FapTinrUeberspringen(k) = 0
        Next
        pvFieldsIntern.z_160_faptinrueberspringen_nullable = 0
        ' The layout goes back to one byte, with k at -1.
        s = pvFields.fldfaptinrueberspringen.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = &H1C.
        pvFieldsIntern.FapTischGleichZimmer(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTischGleichZimmer(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTischGleichZimmer(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapTischGleichZimmer(k) = 0
        Next
        pvFieldsIntern.z_162_faptischgleichzimmer_nullable = 0
        s = pvFields.fldfaptischgleichzimmer.ToString("F0")
        ' For 0 the text starts with "0", so the sign is &HC.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: a single digit plus the sign. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapAutoTizuordnung needs at least one element. For 0 it receives &H0C.
        pvFieldsIntern.FapAutoTizuordnung(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapAutoTizuordnung(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For one digit this step is skipped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapAutoTizuordnung(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapAutoTizuordnung(k) = 0
        Next
        pvFieldsIntern.z_164_fapautotizizuordnung_nullable = 0
        s = pvFields.fldfapautotizizuordnung.ToString("F0")
        ' For -2 this sets sign to 13, and the byte becomes &H2D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed value, -9 to 9. For example, 2 packs as &H2C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 2 this stores 2*16 + 12 = 44, which is &H2C.
        pvFieldsIntern.FapAutoZitizuordnung(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k starts at -1, so this loop is not entered.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapAutoZitizuordnung(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapAutoZitizuordnung(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapAutoZitizuordnung(k) = 0
        Next
        pvFieldsIntern.z_166_fapautozitizuordnung_nullable = 0
        ' For 29 the filter keeps both digits, but the one-byte field stores only the 9.
        s = pvFields.fldfapautozitizuordnung.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte at index 0. For example, 9 packs as &H9C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 9 this stores 9*16 + 12 = &H9C.
        pvFieldsIntern.FapErlaubterRaumnrn(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapErlaubterRaumnrn(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 29 the 2 is dropped here, because k is -1.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapErlaubterRaumnrn(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapErlaubterRaumnrn(k) = 0
        Next
        pvFieldsIntern.z_168_faperlaubteraumnrn_nullable = 0
        ' 64-character text. PadRight(64) pads but never truncates, so a longer string yields a
        ' longer array.
        pvFieldsIntern.FapErlaubteTigr = pvFields.fldfaperlaubteraumnrn.PadRight(64).ToCharArray()
        pvFieldsIntern.z_233_faperlaubtetigr_nullable = 0
        ' Also 64 characters wide, padded with trailing spaces. The source must not be Nothing.
        pvFieldsIntern.FapTischTimeoutFarbe = pvFields.fldfaperlaubtetigr.PadRight(64).ToCharArray()
        pvFieldsIntern.z_298_faptischtimeoutfarbe_nullable = 0
        ' Three-byte layout again: the sign byte is at index 2, and two more bytes hold up to four
        ' leading digits.
        s = pvFields.fldfaptischtimeoutfarbe.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Three bytes with the sign at index 2, holding up to five digits. For example, 250 packs
        ' as 00 25 0C: the pair loop writes 25 into byte 1 and the zero fill clears byte 0.
        k = 1
        ' For 250 this reads the 0.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapMengenkzZw needs at least three elements. For 250, byte 2 becomes 0*16 + 12 = &H0C.
        pvFieldsIntern.FapMengenkzZw(2) = CByte(sign + digNibble0 * 16)
        ' For 250 this is 1, which points at the 5.
        i = s.Length - 2
        ' For 250 one pass writes 5 + 2*16 = &H25 into byte 1, which leaves i at -1 and k at 0.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapMengenkzZw(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 250, i is -1, so nothing happens here.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapMengenkzZw(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapMengenkzZw(k) = 0
        Next
        pvFieldsIntern.z_302_fapmengenkzzw_nullable = 0
        s = pvFields.fldfapmengenkzzw.ToString("F0")
        ' For 1 the sign is &HC, and this field is back to one byte.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = &H1C. FapBonSteuerung is filled in place.
        pvFieldsIntern.FapBonSteuerung(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapBonSteuerung(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapBonSteuerung(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapBonSteuerung(k) = 0
        Next
        pvFieldsIntern.z_304_fapbonsteuerung_nullable = 0
        s = pvFields.fldfapbonsteuerung.ToString("F0")
        ' For -3 this sets sign to 13, and the byte becomes &H3D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9. For example, 3 packs as &H3C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 3 this stores 3*16 + 12 = 60, which is &H3C.
        pvFieldsIntern.FapBonSteuerungChef(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapBonSteuerungChef(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 43 the 4 is skipped here.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapBonSteuerungChef(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapBonSteuerungChef(k) = 0
        Next
        pvFieldsIntern.z_306_fapbonsteuerungchef_nullable = 0
        ' For 0 the text is "0", and nothing is filtered out.
        s = pvFields.fldfapbonsteuerungchef.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed field. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapParkenBeiDrucker needs one element. For 0 it receives &H0C.
        pvFieldsIntern.FapParkenBeiDrucker(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' With k at -1 this loop is skipped.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapParkenBeiDrucker(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapParkenBeiDrucker(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapParkenBeiDrucker(k) = 0
        Next
        pvFieldsIntern.z_308_fapparkenbeidrucker_nullable = 0
        ' Eight-character text, padded with spaces. Longer input keeps its length.
        pvFieldsIntern.FapKommentarErot = pvFields.fldfapparkenbeidrucker.PadRight(8).ToCharArray()
        pvFieldsIntern.z_317_fapkommentarerot_nullable = 0
        ' For 1 the text "1" passes the filter unchanged.
        s = pvFields.fldfapkommentarerot.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte at index 0. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = &H1C.
        pvFieldsIntern.FapBeilagenRot(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapBeilagenRot(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 11 the first 1 is skipped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapBeilagenRot(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapBeilagenRot(k) = 0
        Next
        pvFieldsIntern.z_319_fapbeilagenrot_nullable = 0
        s = pvFields.fldfapbeilagenrot.ToString("F0")
        ' For -7 this sets sign to 13, and the byte becomes &H7D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field with the sign nibble. For example, 7 packs as &H7C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 7 this stores 7*16 + 12 = &H7C. FapStornoRot must already exist.
        pvFieldsIntern.FapStornoRot(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapStornoRot(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapStornoRot(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapStornoRot(k) = 0
        Next
        pvFieldsIntern.z_321_fapstornorot_nullable = 0
        ' For 2 the text is "2", and the sign is &HC.
        s = pvFields.fldfapstornorot.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Single byte, single digit. For example, 2 packs as &H2C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 2 this stores 2*16 + 12 = &H2C.
        pvFieldsIntern.FapCopyDatumKasseOff(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapCopyDatumKasseOff(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 12 the 1 is not stored.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapCopyDatumKasseOff(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapCopyDatumKasseOff(k) = 0
        Next
        pvFieldsIntern.z_323_fapcopydatumkasseoff_nullable = 0
        ' Four-byte layout: the sign byte is at index 3, and three more bytes hold up to six
        ' leading digits.
        s = pvFields.fldfapcopydatumkasseoff.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Sign byte at index 3, so the number occupies bytes 0-3 and holds up to seven digits. For
        ' example, 123456 packs as 01 23 45 6C, and 12345 packs as 00 12 34 5C.
        k = 2
        ' For 123456 this reads the 6.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapAusgabeA4 must have at least four elements. For 123456, byte 3 becomes 6*16 + 12 =
        ' &H6C.
        pvFieldsIntern.FapAusgabeA4(3) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 123456 the passes run with (i, k) = (4, 2) and (2, 1), then stop at i = 0. Byte 2
        ' gets 5 + 4*16 = &H45, and byte 1 gets 3 + 2*16 = &H23.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapAusgabeA4(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 123456, i and k are both 0, so the 1 goes into byte 0 as &H01.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapAusgabeA4(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 12345 the passes write &H34 and &H12 into bytes 2 and 1, which leaves i at -1 and k
        ' at 0, so this loop clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapAusgabeA4(k) = 0
        Next
        pvFieldsIntern.z_328_fapausgabea4_nullable = 0
        s = pvFields.fldfapausgabea4.ToString("F0")
        ' For -1 this sets sign to 13, and the byte becomes &H1D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed value. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = &H1C. FapPfadCrw needs at least one element.
        pvFieldsIntern.FapPfadCrw(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this loop does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapPfadCrw(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapPfadCrw(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapPfadCrw(k) = 0
        Next
        pvFieldsIntern.z_330_fappfadcrw_nullable = 0
        ' Ten-character text. PadRight(10) adds spaces up to ten characters and never cuts.
        pvFieldsIntern.FapDruckerKasseOff = pvFields.PfadCrw.PadRight(10).ToCharArray()
        pvFieldsIntern.z_341_fapdruckerkasseoff_nullable = 0
        ' Eight characters wide. The source must not be Nothing, or PadRight throws.
        pvFieldsIntern.FapLade = pvFields.fldfapdruckerkasseoff.PadRight(8).ToCharArray()
        pvFieldsIntern.z_350_faplade_nullable = 0
        ' The two-byte layout is used again for the next run of fields.
        s = pvFields.fldfaplade.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1, so no more than three digits are written. For example,
        ' 3 packs as 00 3C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapLadeCom needs two elements. For 3, byte 1 receives &H3C.
        pvFieldsIntern.FapLadeCom(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 3, i is -1, so no pass runs.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapLadeCom(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapLadeCom(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 3 this clears byte 0, giving 00 3C.
        For k = k To 0 Step -1
            pvFieldsIntern.FapLadeCom(k) = 0
        Next
        pvFieldsIntern.z_353_fapladecom_nullable = 0
        s = pvFields.fldfapladecom.ToString("F0")
        ' For -12 the sign is 13, and the field becomes 01 2D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two-byte packed field. For example, 12 packs as 01 2C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 12 this stores 2*16 + 12 = &H2C in byte 1.
        pvFieldsIntern.FapLade2Com(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapLade2Com(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 12 this writes 1 into byte 0 as &H01.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapLade2Com(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapLade2Com(k) = 0
        Next
        pvFieldsIntern.z_356_faplade2com_nullable = 0
        ' For 400 the filter keeps "400".
        s = pvFields.fldfaplade2com.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes, sign at index 1. For example, 4 packs as 00 4C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 400 this stores 0*16 + 12 = &H0C in byte 1.
        pvFieldsIntern.FapLade3Com(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 400 one pass writes 0 + 4*16 = &H40 into byte 0, giving 40 0C.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapLade3Com(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 400, i and k both end at -1, so nothing happens here.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapLade3Com(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapLade3Com(k) = 0
        Next
        pvFieldsIntern.z_359_faplade3com_nullable = 0
        s = pvFields.fldfaplade3com.ToString("F0")
        ' For 20 the first character is "2", so the sign is &HC.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two-byte field holding at most three digits. For example, 20 packs as 02 0C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapLadeAufsBleererti needs two elements. For 20, byte 1 receives 0*16 + 12 = &H0C.
        pvFieldsIntern.FapLadeAufsBleererti(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapLadeAufsBleererti(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 20 the 2 lands in byte 0 as &H02.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapLadeAufsBleererti(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 20, k is -1 afterwards, so there is nothing to clear.
        For k = k To 0 Step -1
            pvFieldsIntern.FapLadeAufsBleererti(k) = 0
        Next
        pvFieldsIntern.z_362_fapladeaufsbleererti_nullable = 0
        ' This field uses the one-byte layout.
        s = pvFields.fldfapladeaufsbleererti.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9 only. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = &H1C.
        pvFieldsIntern.FapDisplay(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapDisplay(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapDisplay(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapDisplay(k) = 0
        Next
        pvFieldsIntern.z_364_fapdisplay_nullable = 0
        s = pvFields.fldfapdisplay.ToString("F0")
        ' For -2 the field becomes 00 2D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1. For example, 2 packs as 00 2C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapDisplayCom needs two elements. For 2, byte 1 receives &H2C.
        pvFieldsIntern.FapDisplayCom(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapDisplayCom(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapDisplayCom(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 2 this clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapDisplayCom(k) = 0
        Next
        pvFieldsIntern.z_367_fapdisplaycom_nullable = 0
        ' For 11 the filter keeps both digits.
        s = pvFields.fldfapdisplaycom.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two-byte packed value. For example, 11 packs as 01 1C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 11 this stores 1*16 + 12 = &H1C in byte 1.
        pvFieldsIntern.FapDisplayOhnePreis(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapDisplayOhnePreis(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 11 the first 1 goes into byte 0 as &H01.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapDisplayOhnePreis(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapDisplayOhnePreis(k) = 0
        Next
        pvFieldsIntern.z_370_fapdisplayohnepreis_nullable = 0
        s = pvFields.fldfapdisplayohnepreis.ToString("F0")
        ' For 0 the sign is &HC.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapDisplayPreisBetr needs one element. For 0 it receives &H0C.
        pvFieldsIntern.FapDisplayPreisBetr(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapDisplayPreisBetr(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For a single digit, i and k are both -1, so this step is skipped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapDisplayPreisBetr(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapDisplayPreisBetr(k) = 0
        Next
        pvFieldsIntern.z_372_fapdisplaypreisbetr_nullable = 0
        ' For 31 only the 1 reaches this one-byte field.
        s = pvFields.fldfapdisplaypreisbetr.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Single byte holding one digit. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = &H1C.
        pvFieldsIntern.FapChip(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapChip(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 31 the 3 is dropped here.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapChip(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapChip(k) = 0
        Next
        pvFieldsIntern.z_374_fapchip_nullable = 0
        s = pvFields.fldfapchip.ToString("F0")
        ' For -5 the field becomes 00 5D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes, sign at index 1, at most three digits. For example, 5 packs as 00 5C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapChipCom needs two elements. For 5, byte 1 receives &H5C.
        pvFieldsIntern.FapChipCom(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapChipCom(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapChipCom(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 5 this clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapChipCom(k) = 0
        Next
        pvFieldsIntern.z_377_fapchipcom_nullable = 0
        ' For 123 the filter keeps "123", three digits, the most this layout stores.
        s = pvFields.fldfapchipcom.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two-byte field. For example, 99 packs as 09 9C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 123 this stores 3*16 + 12 = &H3C in byte 1.
        pvFieldsIntern.FapChipPreisUmrechn(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 123 one pass writes 2 + 1*16 = &H12 into byte 0, giving 12 3C.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapChipPreisUmrechn(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapChipPreisUmrechn(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapChipPreisUmrechn(k) = 0
        Next
        pvFieldsIntern.z_380_fapchippreisumrechn_nullable = 0
        s = pvFields.fldfapchippreisumrechn.ToString("F0")
        ' For -1 the byte becomes &H1D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte at index 0. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapHandyChip needs at least one element. For 1 it receives &H1C.
        pvFieldsIntern.FapHandyChip(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this loop is not entered.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapHandyChip(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapHandyChip(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapHandyChip(k) = 0
        Next
        pvFieldsIntern.z_382_faphandychip_nullable = 0
        ' For 6 nothing is filtered out.
        s = pvFields.fldfaphandychip.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed field. For example, 6 packs as &H6C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 6 this stores 6*16 + 12 = &H6C.
        pvFieldsIntern.FapHandyChipZi(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapHandyChipZi(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 26 the 2 is skipped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapHandyChipZi(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapHandyChipZi(k) = 0
        Next
        pvFieldsIntern.z_384_faphandychipzi_nullable = 0
        s = pvFields.fldfaphandychipzi.ToString("F0")
        ' For -2 the sign is 13, and the byte becomes &H2D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9. For example, 2 packs as &H2C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapCc is written in place. For 2 it receives &H2C.
        pvFieldsIntern.FapCc(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapCc(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapCc(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapCc(k) = 0
        Next
        pvFieldsIntern.z_386_fapcc_nullable = 0
        ' This field uses the two-byte layout.
        s = pvFields.Cc.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1. For example, 1 packs as 00 1C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapCcCom needs two elements. For 1, byte 1 receives &H1C.
        pvFieldsIntern.FapCcCom(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapCcCom(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapCcCom(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 1 this sets byte 0 to 00.
        For k = k To 0 Step -1
            pvFieldsIntern.FapCcCom(k) = 0
        Next
        pvFieldsIntern.z_389_fapcccom_nullable = 0
        s = pvFields.fldfapcccom.ToString("F0")
        ' For -15 the field becomes 01 5D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two-byte field. For example, 15 packs as 01 5C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 15 this stores 5*16 + 12 = &H5C in byte 1.
        pvFieldsIntern.FapBk(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapBk(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 15 the 1 lands in byte 0 as &H01.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapBk(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapBk(k) = 0
        Next
        pvFieldsIntern.z_392_fapbk_nullable = 0
        ' This field uses the one-byte layout.
        s = pvFields.Bk.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte, single digit. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapWaage needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapWaage(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapWaage(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 41 the 4 is not stored.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapWaage(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapWaage(k) = 0
        Next
        pvFieldsIntern.z_394_fapwaage_nullable = 0
        s = pvFields.fldfapwaage.ToString("F0")
        ' For -3 the field becomes 00 3D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes, sign at index 1. For example, 3 packs as 00 3C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapWaageCom needs two elements. For 3, byte 1 receives &H3C.
        pvFieldsIntern.FapWaageCom(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapWaageCom(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapWaageCom(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 3 this clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapWaageCom(k) = 0
        Next
        pvFieldsIntern.z_397_fapwaagecom_nullable = 0
        ' For 50 the filter keeps "50".
        s = pvFields.fldfapwaagecom.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two-byte packed value holding at most three digits. For example, 50 packs as 05 0C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 50 this stores 0*16 + 12 = &H0C in byte 1.
        pvFieldsIntern.FapWaageProbergrenze(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapWaageProbergrenze(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 50 the 5 goes into byte 0 as &H05.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapWaageProbergrenze(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapWaageProbergrenze(k) = 0
        Next
        pvFieldsIntern.z_400_fapwaageprobergrenze_nullable = 0
        ' One-character text. PadRight(1) turns an empty string into a single space and leaves
        ' longer strings whole.
        pvFieldsIntern.FapScanner = pvFields.fldfapwaageprobergrenze.PadRight(1).ToCharArray()
        pvFieldsIntern.z_402_fapscanner_nullable = 0
        s = pvFields.fldfapscanner.ToString("F0")
        ' For -1 the field becomes 00 1D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1. For example, 1 packs as 00 1C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapScannerPreisProKg needs two elements. For 1, byte 1 receives &H1C.
        pvFieldsIntern.FapScannerPreisProKg(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapScannerPreisProKg(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapScannerPreisProKg(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 1 this clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapScannerPreisProKg(k) = 0
        Next
        pvFieldsIntern.z_405_fapscannerpreisprokg_nullable = 0
        s = pvFields.fldfapscannerpreisprokg.ToString("F0")
        ' For 0 the sign is &HC.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchluessel needs one element. For 0 it receives &H0C.
        pvFieldsIntern.FapSchluessel(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchluessel(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchluessel(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchluessel(k) = 0
        Next
        pvFieldsIntern.z_407_fapschluessel_nullable = 0
        ' For 4 the text is "4".
        s = pvFields.fldfapschluessel.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two-byte field, at most three digits. For example, 4 packs as 00 4C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchluesselCom needs two elements. For 4, byte 1 receives &H4C.
        pvFieldsIntern.FapSchluesselCom(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchluesselCom(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchluesselCom(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 4 this clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchluesselCom(k) = 0
        Next
        pvFieldsIntern.z_410_fapschluesselcom_nullable = 0
        s = pvFields.fldfapschluesselcom.ToString("F0")
        ' For -30 the field becomes 03 0D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes, sign at index 1. For example, 30 packs as 03 0C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 30 this stores 0*16 + 12 = &H0C in byte 1.
        pvFieldsIntern.FapSchluesselAutoAb(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchluesselAutoAb(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 30 the 3 goes to byte 0 as &H03.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchluesselAutoAb(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchluesselAutoAb(k) = 0
        Next
        pvFieldsIntern.z_413_fapschluesselautoab_nullable = 0
        ' This field uses the one-byte layout.
        s = pvFields.fldfapschluesselautoab.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapManuellAnmelden needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapManuellAnmelden(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapManuellAnmelden(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 51 the 5 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapManuellAnmelden(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapManuellAnmelden(k) = 0
        Next
        pvFieldsIntern.z_415_fapmanuellanmelden_nullable = 0
        s = pvFields.fldfapmanuellanmelden.ToString("F0")
        ' For -2 the byte becomes &H2D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Single byte at index 0. For example, 2 packs as &H2C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 2 this stores 2*16 + 12 = &H2C.
        pvFieldsIntern.FapTransfer(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this loop is skipped.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTransfer(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTransfer(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapTransfer(k) = 0
        Next
        pvFieldsIntern.z_417_faptransfer_nullable = 0
        ' This field uses the two-byte layout.
        s = pvFields.fldfaptransfer.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two-byte packed field. For example, 6 packs as 00 6C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapTransferCom needs two elements. For 6, byte 1 receives &H6C.
        pvFieldsIntern.FapTransferCom(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTransferCom(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTransferCom(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 6 this clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapTransferCom(k) = 0
        Next
        pvFieldsIntern.z_420_faptransfercom_nullable = 0
        s = pvFields.fldfaptransfercom.ToString("F0")
        ' For -8 the field becomes 00 8D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1, so at most three digits are written. For example, 8
        ' packs as 00 8C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapTransferIp needs two elements. For 8, byte 1 receives &H8C.
        pvFieldsIntern.FapTransferIp(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTransferIp(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 78 the 7 goes to byte 0 as &H07.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTransferIp(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapTransferIp(k) = 0
        Next
        pvFieldsIntern.z_423_faptransferip_nullable = 0
        ' 30-character text, padded with spaces. PadRight never truncates.
        pvFieldsIntern.FapSchankErsteplu = pvFields.fldfaptransferip.PadRight(30).ToCharArray()
        pvFieldsIntern.z_454_fapschankersteplu_nullable = 0
        ' This field uses the three-byte layout.
        s = pvFields.fldfapschankersteplu.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Three bytes with the sign at index 2, up to five digits. For example, 100 packs as 00 10
        ' 0C.
        k = 1
        ' For 100 this reads the final 0.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankDebit1Zu1 needs three elements. For 100, byte 2 receives &H0C.
        pvFieldsIntern.FapSchankDebit1Zu1(2) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 100 one pass writes 0 + 1*16 = &H10 into byte 1, which leaves i at -1 and k at 0.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankDebit1Zu1(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankDebit1Zu1(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 100 this clears byte 0, giving 00 10 0C.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankDebit1Zu1(k) = 0
        Next
        pvFieldsIntern.z_458_fapschankdebit1zu1_nullable = 0
        s = pvFields.fldfapschankdebit1zu1.ToString("F0")
        ' For -1 the byte becomes &H1D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankDebitAdd1 needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapSchankDebitAdd1(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankDebitAdd1(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankDebitAdd1(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankDebitAdd1(k) = 0
        Next
        pvFieldsIntern.z_460_fapschankdebitadd1_nullable = 0
        ' For -1 the text "-1" sets the sign to 13, and the filter leaves "1".
        s = pvFields.fldfapschankdebitadd1.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte holding one digit. For example, -1 packs as &H1D.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For -1 this stores 1*16 + 13 = 29, which is &H1D.
        pvFieldsIntern.FapSchankDebitSubtr1(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankDebitSubtr1(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For a single digit this step is skipped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankDebitSubtr1(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankDebitSubtr1(k) = 0
        Next
        pvFieldsIntern.z_462_fapschankdebitsubtr1_nullable = 0
        s = pvFields.fldfapschankdebitsubtr1.ToString("F0")
        ' For 0 the sign is &HC.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed value. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankDebitSubtrV needs one element. For 0 it receives &H0C.
        pvFieldsIntern.FapSchankDebitSubtrV(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankDebitSubtrV(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankDebitSubtrV(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankDebitSubtrV(k) = 0
        Next
        pvFieldsIntern.z_464_fapschankdebitsubtrv_nullable = 0
        ' This field uses the three-byte layout.
        s = pvFields.fldfapschankdebitsubtrv.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Three bytes, sign at index 2. For example, 99999 packs as 99 99 9C, the largest value
        ' that fits.
        k = 1
        ' For 99999 this reads the final 9.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankDebitSubtrB needs three elements. For 99999, byte 2 receives 9*16 + 12 = &H9C.
        pvFieldsIntern.FapSchankDebitSubtrB(2) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 99999 the passes at (i, k) = (3, 1) and (1, 0) write &H99 into byte 1 and byte 0,
        ' and both i and k end at -1.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankDebitSubtrB(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 123456 the loop fills bytes 1 and 0 with &H45 and &H23, after which k is -1. The 1
        ' is therefore not stored, and the field reads 23 45 6C.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankDebitSubtrB(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 99999 nothing is left to clear.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankDebitSubtrB(k) = 0
        Next
        pvFieldsIntern.z_468_fapschankdebitsubtrb_nullable = 0
        s = pvFields.fldfapschankdebitsubtrb.ToString("F0")
        ' For -12 the field becomes 00 01 2D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Three-byte field holding up to five digits. For example, 12 packs as 00 01 2C.
        k = 1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankAusgang needs three elements. For 12, byte 2 receives &H2C.
        pvFieldsIntern.FapSchankAusgang(2) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankAusgang(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 12, i is 0 and k is 1, so the 1 goes into byte 1 as &H01 and k becomes 0.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankAusgang(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 12 this clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankAusgang(k) = 0
        Next
        pvFieldsIntern.z_472_fapschankausgang_nullable = 0
        ' Five-byte layout: the sign byte is at index 4, and four more bytes hold up to eight
        ' leading digits.
        s = pvFields.fldfapschankausgang.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Sign byte at index 4, so the number occupies bytes 0-4 and holds up to nine digits. For
        ' example, 12345678 packs as 01 23 45 67 8C.
        k = 3
        ' For 12345678 this reads the 8.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankAusgangV needs at least five elements. For 12345678, byte 4 receives 8*16 + 12
        ' = &H8C.
        pvFieldsIntern.FapSchankAusgangV(4) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 12345678 the passes at (i, k) = (6, 3), (4, 2) and (2, 1) write &H67, &H45 and &H23.
        ' Then i is 0, and the loop ends with k at 0.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankAusgangV(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 12345678 the 1 goes into byte 0 as &H01.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankAusgangV(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 7 this loop clears bytes 3 down to 0, giving 00 00 00 00 7C.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankAusgangV(k) = 0
        Next
        pvFieldsIntern.z_478_fapschankausgangv_nullable = 0
        ' This field uses the two-byte layout.
        s = pvFields.fldfapschankausgangv.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1. For example, 1 packs as 00 1C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankAusgangB needs two elements. For 1, byte 1 receives &H1C.
        pvFieldsIntern.FapSchankAusgangB(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankAusgangB(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankAusgangB(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 1 this clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankAusgangB(k) = 0
        Next
        pvFieldsIntern.z_481_fapschankausgangb_nullable = 0
        s = pvFields.fldfapschankausgangb.ToString("F0")
        ' For -2 the field becomes 00 2D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two-byte field, at most three digits. For example, 2 packs as 00 2C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankUmschalter needs two elements. For 2, byte 1 receives &H2C.
        pvFieldsIntern.FapSchankUmschalter(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankUmschalter(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 42 the 4 goes to byte 0 as &H04.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankUmschalter(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankUmschalter(k) = 0
        Next
        pvFieldsIntern.z_484_fapschankumschalter_nullable = 0
        ' This field uses the one-byte layout.
        s = pvFields.fldfapschankumschalter.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankTiEingabe needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapSchankTiEingabe(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankTiEingabe(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 71 the 7 is not written.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankTiEingabe(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankTiEingabe(k) = 0
        Next
        pvFieldsIntern.z_486_fapschanktieingabe_nullable = 0
        s = pvFields.fldfapschanktieingabe.ToString("F0")
        ' For 0 the sign is &HC.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 0 this stores 0*16 + 12 = &H0C.
        pvFieldsIntern.FapSchankIsb(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankIsb(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankIsb(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankIsb(k) = 0
        Next
        pvFieldsIntern.z_488_fapschankisb_nullable = 0
        s = pvFields.fldfapschankisb.ToString("F0")
        ' For -3 the byte becomes &H3D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Single byte at index 0. For example, 3 packs as &H3C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankKreditBed needs one element. For 3 it receives &H3C.
        pvFieldsIntern.FapSchankKreditBed(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankKreditBed(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankKreditBed(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankKreditBed(k) = 0
        Next
        pvFieldsIntern.z_490_fapschankkreditbed_nullable = 0
        ' For 1 nothing is filtered out.
        s = pvFields.fldfapschankkreditbed.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed value. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = &H1C.
        pvFieldsIntern.FapSchankKreditMenge(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankKreditMenge(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 21 the 2 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankKreditMenge(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankKreditMenge(k) = 0
        Next
        pvFieldsIntern.z_492_fapschankkreditmenge_nullable = 0
        s = pvFields.fldfapschankkreditmenge.ToString("F0")
        ' For -7 the byte becomes &H7D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte holding one digit. For example, 7 packs as &H7C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankChecksumme needs one element. For 7 it receives 7*16 + 12 = &H7C.
        pvFieldsIntern.FapSchankChecksumme(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this loop is not entered.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankChecksumme(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankChecksumme(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankChecksumme(k) = 0
        Next
        pvFieldsIntern.z_494_fapschankchecksumme_nullable = 0
        ' For 1 the text is "1".
        s = pvFields.fldfapschankchecksumme.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = &H1C.
        pvFieldsIntern.FapSchankKasMast(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankKasMast(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 91 the 9 is not stored.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankKasMast(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankKasMast(k) = 0
        Next
        pvFieldsIntern.z_496_fapschankkasmast_nullable = 0
        ' This field uses the two-byte layout.
        s = pvFields.fldfapschankkasmast.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1. For example, 16 packs as 01 6C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankAnzZapf needs two elements. For 16, byte 1 receives 6*16 + 12 = &H6C.
        pvFieldsIntern.FapSchankAnzZapf(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankAnzZapf(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 16 the 1 goes to byte 0 as &H01.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankAnzZapf(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankAnzZapf(k) = 0
        Next
        pvFieldsIntern.z_499_fapschankanzzapf_nullable = 0
        s = pvFields.fldfapschankanzzapf.ToString("F0")
        ' For -2 the byte becomes &H2D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9. For example, 2 packs as &H2C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankAnzBon needs one element. For 2 it receives &H2C.
        pvFieldsIntern.FapSchankAnzBon(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankAnzBon(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankAnzBon(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankAnzBon(k) = 0
        Next
        pvFieldsIntern.z_501_fapschankanzbon_nullable = 0
        ' For 1 the text is "1".
        s = pvFields.fldfapschankanzbon.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = &H1C.
        pvFieldsIntern.FapSchankAnzBd(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankAnzBd(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 61 the 6 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankAnzBd(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankAnzBd(k) = 0
        Next
        pvFieldsIntern.z_503_fapschankanzbd_nullable = 0
        ' This field uses the two-byte layout.
        s = pvFields.fldfapschankanzbd.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two-byte packed field. For example, 1 packs as 00 1C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankMitPreis needs two elements. For 1, byte 1 receives &H1C.
        pvFieldsIntern.FapSchankMitPreis(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankMitPreis(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankMitPreis(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 1 this clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankMitPreis(k) = 0
        Next
        pvFieldsIntern.z_506_fapschankmitpreis_nullable = 0
        s = pvFields.fldfapschankmitpreis.ToString("F0")
        ' For 0 the sign is &HC.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte at index 0. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankAnzNachk needs one element. For 0 it receives &H0C.
        pvFieldsIntern.FapSchankAnzNachk(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankAnzNachk(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankAnzNachk(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankAnzNachk(k) = 0
        Next
        pvFieldsIntern.z_508_fapschankanznachk_nullable = 0
        s = pvFields.fldfapschankanznachk.ToString("F0")
        ' For -5 the byte becomes &H5D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 5 packs as &H5C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 5 this stores 5*16 + 12 = &H5C.
        pvFieldsIntern.FapSchankWallaMini(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankWallaMini(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 35 the 3 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankWallaMini(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankWallaMini(k) = 0
        Next
        pvFieldsIntern.z_510_fapschankwallamini_nullable = 0
        ' For 1 the text is "1".
        s = pvFields.fldfapschankwallamini.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte holding one digit. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankWallaAdd needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapSchankWallaAdd(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankWallaAdd(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankWallaAdd(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankWallaAdd(k) = 0
        Next
        pvFieldsIntern.z_512_fapschankwallaadd_nullable = 0
        ' This field uses the three-byte layout.
        s = pvFields.fldfapschankwallaadd.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Three bytes with the sign at index 2, up to five digits. For example, 250 packs as 00 25
        ' 0C.
        k = 1
        ' For 250 this reads the 0.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankWallaEurom needs three elements. For 250, byte 2 receives &H0C.
        pvFieldsIntern.FapSchankWallaEurom(2) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 250 one pass writes 5 + 2*16 = &H25 into byte 1.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankWallaEurom(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 1250 one pass leaves i and k both at 0, so the 1 goes to byte 0 and the field reads
        ' 01 25 0C.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankWallaEurom(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankWallaEurom(k) = 0
        Next
        pvFieldsIntern.z_516_fapschankwallaeurom_nullable = 0
        s = pvFields.fldfapschankwallaeurom.ToString("F0")
        ' For -1 the byte becomes &H1D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed value. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankWallaWvs needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapSchankWallaWvs(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this loop is skipped.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankWallaWvs(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankWallaWvs(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankWallaWvs(k) = 0
        Next
        pvFieldsIntern.z_518_fapschankwallawvs_nullable = 0
        ' For 0 the text is "0".
        s = pvFields.fldfapschankwallawvs.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 0 this stores 0*16 + 12 = &H0C.
        pvFieldsIntern.FapZiAktualisieren(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapZiAktualisieren(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 10 the 1 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapZiAktualisieren(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapZiAktualisieren(k) = 0
        Next
        pvFieldsIntern.z_520_fapziaktualisieren_nullable = 0
        s = pvFields.fldfapziaktualisieren.ToString("F0")
        ' For -1 the byte becomes &H1D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapFilialVerwTcp needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapFilialVerwTcp(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapFilialVerwTcp(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapFilialVerwTcp(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapFilialVerwTcp(k) = 0
        Next
        pvFieldsIntern.z_522_fapfilialverwtcp_nullable = 0
        ' For 4 the text is "4".
        s = pvFields.FilialVerwTcp.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Single byte at index 0. For example, 4 packs as &H4C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 4 this stores 4*16 + 12 = &H4C.
        pvFieldsIntern.FapSchankTisch(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankTisch(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 14 the 1 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankTisch(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankTisch(k) = 0
        Next
        pvFieldsIntern.z_524_fapschanktisch_nullable = 0
        ' This field uses the three-byte layout.
        s = pvFields.fldfapschanktisch.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Three bytes, sign at index 2, up to five digits. For example, 7 packs as 00 00 7C: the
        ' leftover step does nothing and the fill clears bytes 1 and 0.
        k = 1
        ' For 7 this reads the only digit.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankTischAddBd needs three elements. For 7, byte 2 receives &H7C.
        pvFieldsIntern.FapSchankTischAddBd(2) = CByte(sign + digNibble0 * 16)
        ' For 7 this gives -1, so the pair loop and the leftover step both skip.
        i = s.Length - 2
        ' For 345 one pass writes 4 + 3*16 = &H34 into byte 1. Then i is -1, and the fill clears
        ' byte 0, giving 00 34 5C.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankTischAddBd(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankTischAddBd(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankTischAddBd(k) = 0
        Next
        pvFieldsIntern.z_528_fapschanktischaddbd_nullable = 0
        s = pvFields.fldfapschanktischaddbd.ToString("F0")
        ' For -1 the byte becomes &H1D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSchankBdAn needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapSchankBdAn(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankBdAn(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankBdAn(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankBdAn(k) = 0
        Next
        pvFieldsIntern.z_530_fapschankbdan_nullable = 0
        ' For 0 the text is "0".
        s = pvFields.fldfapschankbdan.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte holding one digit. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 0 this stores 0*16 + 12 = &H0C.
        pvFieldsIntern.FapSchankBdAb(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSchankBdAb(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 20 the 2 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSchankBdAb(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSchankBdAb(k) = 0
        Next
        pvFieldsIntern.z_532_fapschankbdab_nullable = 0
        s = pvFields.fldfapschankbdab.ToString("F0")
        ' For -1 the byte becomes &H1D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed value. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapTransferMinimize needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapTransferMinimize(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTransferMinimize(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTransferMinimize(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' The range is empty because k is -1.
        For k = k To 0 Step -1
            pvFieldsIntern.FapTransferMinimize(k) = 0
        Next
        pvFieldsIntern.z_534_faptransferminimize_nullable = 0
        ' For 1 the text is "1".
        s = pvFields.fldfaptransferminimize.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 1 this stores 1*16 + 12 = &H1C.
        pvFieldsIntern.FapTransferPruefen(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTransferPruefen(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 81 the 8 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTransferPruefen(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapTransferPruefen(k) = 0
        Next
        pvFieldsIntern.z_536_faptransferpruefen_nullable = 0
        s = pvFields.fldfaptransferpruefen.ToString("F0")
        ' For -3 the byte becomes &H3D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 3 packs as &H3C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapTransferStart needs one element. For 3 it receives &H3C.
        pvFieldsIntern.FapTransferStart(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this loop is not entered.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTransferStart(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTransferStart(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapTransferStart(k) = 0
        Next
        pvFieldsIntern.z_538_faptransferstart_nullable = 0
        ' For 5 the text is "5".
        s = pvFields.fldfaptransferstart.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Single byte at index 0. For example, 5 packs as &H5C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 5 this stores 5*16 + 12 = &H5C.
        pvFieldsIntern.FapTransferPause(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapTransferPause(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 95 the 9 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapTransferPause(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapTransferPause(k) = 0
        Next
        pvFieldsIntern.z_540_faptransferpause_nullable = 0
        ' This field uses the three-byte layout.
        s = pvFields.fldfaptransferpause.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Three bytes with the sign at index 2, holding up to five digits. Any higher digits do
        ' not fit. For example, 12345 packs as 12 34 5C.
        k = 1
        ' For 12345 this reads the 5.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapAruebertrDate needs three elements. For 12345, byte 2 receives &H5C.
        pvFieldsIntern.FapAruebertrDate(2) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 12345 the passes at (i, k) = (3, 1) and (1, 0) write &H34 and &H12, and then i and k
        ' are both -1.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapAruebertrDate(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 12345 both i and k are -1, so nothing happens here.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapAruebertrDate(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapAruebertrDate(k) = 0
        Next
        pvFieldsIntern.z_544_faparuebertrdate_nullable = 0
        ' This field uses the four-byte layout.
        s = pvFields.fldfaparuebertrdate.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Four bytes, sign at index 3, up to seven digits. For example, 123456 packs as 01 23 45 6C.
        k = 2
        ' For 123456 this reads the 6.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapAruebertrTime needs four elements. For 123456, byte 3 receives &H6C.
        pvFieldsIntern.FapAruebertrTime(3) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 123456 the passes write &H45 into byte 2 and &H23 into byte 1, and then i is 0.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapAruebertrTime(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 123456 the 1 goes into byte 0 as &H01.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapAruebertrTime(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapAruebertrTime(k) = 0
        Next
        pvFieldsIntern.z_549_faparuebertrtime_nullable = 0
        ' This field uses the five-byte layout.
        s = pvFields.fldfaparuebertrtime.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Five bytes with the sign at index 4, up to nine digits. For example, 1234567 packs as
        ' 00 12 34 56 7C.
        k = 3
        ' For 1234567 this reads the 7.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapBduebertrDate needs five elements. For 1234567, byte 4 receives &H7C.
        pvFieldsIntern.FapBduebertrDate(4) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 1234567 the passes at (i, k) = (5, 3), (3, 2) and (1, 1) write &H56, &H34 and &H12.
        ' Then i is -1 and k is 0.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapBduebertrDate(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapBduebertrDate(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 1234567 only byte 0 is left, and this loop clears it.
        For k = k To 0 Step -1
            pvFieldsIntern.FapBduebertrDate(k) = 0
        Next
        pvFieldsIntern.z_555_fapbduebertrdate_nullable = 0
        ' For 1200 the text "1200" keeps all four digits.
        s = pvFields.fldfapbduebertrdate.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Four-byte field, seven digits at most. For example, 1200 packs as 00 01 20 0C.
        k = 2
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapBduebertrTime needs four elements. For 1200, byte 3 receives 0*16 + 12 = &H0C.
        pvFieldsIntern.FapBduebertrTime(3) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 1200, i starts at 2, so byte 2 gets 0 + 2*16 = &H20. Then i is 0 and k is 1.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapBduebertrTime(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 1200 the 1 goes into byte 1 as &H01, and k becomes 0.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapBduebertrTime(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 1200 this clears byte 0, giving 00 01 20 0C.
        For k = k To 0 Step -1
            pvFieldsIntern.FapBduebertrTime(k) = 0
        Next
        pvFieldsIntern.z_560_fapbduebertrtime_nullable = 0
        s = pvFields.fldfapbduebertrtime.ToString("F0")
        ' For -12345678 the sign is 13, and the field becomes 01 23 45 67 8D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Five bytes, sign at index 4. For example, 12345678 packs as 01 23 45 67 8C.
        k = 3
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapGauebertrDate needs five elements, because index 4 is written first.
        pvFieldsIntern.FapGauebertrDate(4) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapGauebertrDate(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 12345678 the 1 goes into byte 0 after three pair passes.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapGauebertrDate(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 0 this clears bytes 3 down to 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapGauebertrDate(k) = 0
        Next
        pvFieldsIntern.z_566_fapgauebertrdate_nullable = 0
        ' This field uses the four-byte layout.
        s = pvFields.fldfapgauebertrdate.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Four bytes with the sign at index 3. For example, 99 packs as 00 00 09 9C.
        k = 2
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapGauebertrTime needs four elements. For 99, byte 3 receives &H9C.
        pvFieldsIntern.FapGauebertrTime(3) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapGauebertrTime(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 99 the first 9 goes into byte 2 as &H09, and k becomes 1.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapGauebertrTime(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 99 this clears bytes 1 and 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapGauebertrTime(k) = 0
        Next
        pvFieldsIntern.z_571_fapgauebertrtime_nullable = 0
        ' For 0 the text is "0".
        s = pvFields.fldfapgauebertrtime.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Five-byte field holding up to nine digits. For example, 0 packs as 00 00 00 00 0C.
        k = 3
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapKostimpMittagDate needs five elements. For 0, byte 4 receives &H0C.
        pvFieldsIntern.FapKostimpMittagDate(4) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 0, i is -1, so no digits are paired.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapKostimpMittagDate(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapKostimpMittagDate(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 0 this clears all four bytes, 3 down to 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapKostimpMittagDate(k) = 0
        Next
        pvFieldsIntern.z_577_fapkostimpmittagdate_nullable = 0
        s = pvFields.fldfapkostimpmittagdate.ToString("F0")
        ' For -5 the field becomes 00 00 00 5D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Four bytes, sign at index 3, up to seven digits. For example, 5 packs as 00 00 00 5C.
        k = 2
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapKostimpAbendDate needs four elements. For 5, byte 3 receives &H5C.
        pvFieldsIntern.FapKostimpAbendDate(3) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapKostimpAbendDate(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapKostimpAbendDate(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 5 this clears bytes 2, 1 and 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapKostimpAbendDate(k) = 0
        Next
        pvFieldsIntern.z_582_fapkostimpabenddate_nullable = 0
        ' For 100000 all six digits survive the filter.
        s = pvFields.fldfapkostimpabenddate.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Four-byte packed value. For example, 100000 packs as 01 00 00 0C.
        k = 2
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapKreditLoeschDatum needs four elements. For 100000, byte 3 receives &H0C.
        pvFieldsIntern.FapKreditLoeschDatum(3) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' For 100000 the passes write &H00 into bytes 2 and 1, and then i and k are both 0.
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapKreditLoeschDatum(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 100000 the 1 goes into byte 0 as &H01.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapKreditLoeschDatum(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapKreditLoeschDatum(k) = 0
        Next
        pvFieldsIntern.z_587_fapkreditloeschdatum_nullable = 0
        s = pvFields.fldfapkreditloeschdatum.ToString("F0")
        ' For -30 the field becomes 00 00 03 0D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Four bytes with the sign at index 3. For example, 30 packs as 00 00 03 0C.
        k = 2
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapDellogFiles needs four elements. For 30, byte 3 receives &H0C.
        pvFieldsIntern.FapDellogFiles(3) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapDellogFiles(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 30 the 3 goes into byte 2 as &H03, and k becomes 1.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapDellogFiles(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 30 this clears bytes 1 and 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapDellogFiles(k) = 0
        Next
        pvFieldsIntern.z_592_fapdellogfiles_nullable = 0
        ' This field uses the one-byte layout.
        s = pvFields.fldfapdellogfiles.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapLadeAnzImpulse needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapLadeAnzImpulse(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapLadeAnzImpulse(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 21 the 2 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapLadeAnzImpulse(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapLadeAnzImpulse(k) = 0
        Next
        pvFieldsIntern.z_594_fapladeanzimpulse_nullable = 0
        s = pvFields.fldfapladeanzimpulse.ToString("F0")
        ' For -2 the field becomes 00 2D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1, at most three digits. For example, 2 packs as 00 2C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapHandyCc needs two elements. For 2, byte 1 receives &H2C.
        pvFieldsIntern.FapHandyCc(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapHandyCc(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapHandyCc(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 2 this clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapHandyCc(k) = 0
        Next
        pvFieldsIntern.z_597_faphandycc_nullable = 0
        ' For 0 the text is "0".
        s = pvFields.fldfaphandycc.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapElpayClient needs one element. For 0 it receives &H0C.
        pvFieldsIntern.FapElpayClient(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this body does not execute.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapElpayClient(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapElpayClient(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapElpayClient(k) = 0
        Next
        pvFieldsIntern.z_599_fapelpayclient_nullable = 0
        s = pvFields.fldfapelpayclient.ToString("F0")
        ' For -1 the field becomes 00 1D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two-byte field. For example, 1 packs as 00 1C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapReportKommentarDr needs two elements. For 1, byte 1 receives &H1C.
        pvFieldsIntern.FapReportKommentarDr(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapReportKommentarDr(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 21 the 2 goes into byte 0 as &H02.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapReportKommentarDr(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapReportKommentarDr(k) = 0
        Next
        pvFieldsIntern.z_602_fapreportkommentardr_nullable = 0
        ' For 1 the text is "1".
        s = pvFields.fldfapreportkommentardr.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte holding one digit. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapCcip needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapCcip(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapCcip(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 31 the 3 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapCcip(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapCcip(k) = 0
        Next
        pvFieldsIntern.z_604_fapccip_nullable = 0
        ' 30-character text, padded with spaces. The source must not be Nothing.
        pvFieldsIntern.FapPepperTerminalTyp = pvFields.fldfapccip.PadRight(30).ToCharArray()
        pvFieldsIntern.z_635_fappepperterminaltyp_nullable = 0
        ' This field uses the three-byte layout.
        s = pvFields.fldfappepperterminaltyp.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Three bytes, sign at index 2, up to five digits. For example, 42 packs as 00 04 2C.
        k = 1
        ' For 42 this reads the 2.
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapChipHks needs three elements. For 42, byte 2 receives &H2C.
        pvFieldsIntern.FapChipHks(2) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapChipHks(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 42, i is 0 and k is 1, so the 4 goes into byte 1 as &H04.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapChipHks(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 42 this clears byte 0, giving 00 04 2C.
        For k = k To 0 Step -1
            pvFieldsIntern.FapChipHks(k) = 0
        Next
        pvFieldsIntern.z_639_fapchiphks_nullable = 0
        s = pvFields.fldfapchiphks.ToString("F0")
        ' For -1 the byte becomes &H1D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte field. For example, 1 packs as &H1C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapSpart needs one element. For 1 it receives &H1C.
        pvFieldsIntern.FapSpart(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        ' k is -1, so this loop is skipped.
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapSpart(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapSpart(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapSpart(k) = 0
        Next
        pvFieldsIntern.z_641_fapspart_nullable = 0
        ' For 0 the text is "0".
        s = pvFields.fldfapspart.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One byte: -9 to 9. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' For 0 this stores 0*16 + 12 = &H0C.
        pvFieldsIntern.FapGutschein(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapGutschein(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For 10 the 1 is dropped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapGutschein(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapGutschein(k) = 0
        Next
        pvFieldsIntern.z_643_fapgutschein_nullable = 0
        s = pvFields.fldfapgutschein.ToString("F0")
        ' For -3 the field becomes 00 3D.
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' Two bytes with the sign at index 1. For example, 3 packs as 00 3C.
        k = 0
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapChipOrderCardArt needs two elements. For 3, byte 1 receives &H3C.
        pvFieldsIntern.FapChipOrderCardArt(1) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k >= 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapChipOrderCardArt(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapChipOrderCardArt(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        ' For 3 this clears byte 0.
        For k = k To 0 Step -1
            pvFieldsIntern.FapChipOrderCardArt(k) = 0
        Next
        pvFieldsIntern.z_646_fapchipordercardart_nullable = 0
        ' This is the last packed field. After it, only the filler text and the copy to pPtr2
        ' remain.
        s = pvFields.fldfapchipordercardart.ToString("F0")
        If s(0) = "-" Then
            sign = &HD
        Else
            sign = &HC
        End If
        For i = s.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(s(i)) Then
                s = s.Remove(i, 1)
            End If
        Next
        ' One-byte packed value. For example, 0 packs as &H0C.
        k = -1
        digNibble0 = Cmmn_ChrToInt(s(s.Length - 1))
        ' FapFiller needs one element. For 0 it receives &H0C.
        pvFieldsIntern.FapFiller(0) = CByte(sign + digNibble0 * 16)
        i = s.Length - 2
        While i > 0 And k > 0
            digNibble1 = Cmmn_ChrToInt(s(i))
            digNibble0 = Cmmn_ChrToInt(s(i - 1))
            pvFieldsIntern.FapFiller(k) = CByte(digNibble1 + digNibble0 * 16)
            k -= 1
            i -= 2
        End While
        ' For a single digit, i and k are both -1, so this step is skipped.
        If i >= 0 And k >= 0 Then
            pvFieldsIntern.FapFiller(k) = CByte(Cmmn_ChrToInt(s(i)))
            k -= 1
        End If
        For k = k To 0 Step -1
            pvFieldsIntern.FapFiller(k) = 0
        Next
        ' By the time this indicator is written, every packed field above has been set, so the
        ' copy below sees a fully populated structure.
        pvFieldsIntern.z_648_filler_nullable = 0
        ' 101-character text, padded with spaces. PadRight never shortens longer input.
        pvFieldsIntern.FillerText = pvFields.fldfiller.PadRight(101).ToCharArray()

        ' This copy has to come last, because it takes the structure as it stands when called.
        ' Passing True makes the marshaler first free what the old contents at pPtr2 refer to. So
        ' pPtr2 must point at a block at least the marshaled size of pvFieldsIntern that already
        ' holds a valid marshaled instance.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub
#End Region

#End Region
End Class

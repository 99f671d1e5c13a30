' Converts the values held in pvFields into the fixed-layout record pvFieldsIntern, then copies
' that record with Marshal.StructureToPtr into the unmanaged memory that pPtr2 points to. Text
' values become space-padded character arrays. Numeric values become packed decimal byte arrays:
' two digits per byte, with the last digit sharing the final byte with a sign nibble of &HC or
' &HD. Every numeric field goes through the same steps: format with a fixed number of decimals,
' read the sign from a leading "-", strip non-digits, fill the array from its last byte leftwards,
' and zero the bytes left over. The buffer is written only once, at the end, so an exception part
' way through leaves the memory at pPtr2 unchanged.
Imports System.Runtime.InteropServices

Partial Public Class ArticleTable


#Region " Transform Structure to DB"

    ''' <summary>
    ''' All input comes from the class member pvFields and all output goes into the class member
    ''' pvFieldsIntern, so pvFields must be filled before this is called. Each target byte array
    ''' must already exist with enough elements, because the code writes fixed indexes (up to index
    ''' 6 for the seven-byte arrays) without allocating them; a missing or shorter array raises an
    ''' exception. The closing StructureToPtr call passes True, which makes the runtime release
    ''' unmanaged data left in the buffer by an earlier copy of the same structure. pPtr2 must
    ''' therefore point to memory sized and laid out for this structure.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' i is the write index into the current target array and moves from the byte before the
        ' sign byte toward index 0. ii is the read index into the digit string and moves back two
        ' characters for each packed byte. Every field block reuses both and sets them again
        ' before use, so no value carries over from one field to the next.
        Dim i, ii As Integer
        Dim strtmp As String
        ' intread holds the digit that goes into a high nibble, multiplied by 16. intadd holds the
        ' digit that goes into the low nibble. bytSign is the low nibble of the last byte and is
        ' worked out again for each field.
        Dim intread As Integer
        Dim intadd As Integer
        Dim bytSign As Integer

        'ARNR
        strtmp = pvFields.fldarnr.ToString("F0")
        ' Only a leading "-" marks the value as negative. The test must run on the formatted text
        ' before the digit filter below, because that filter removes the minus sign along with
        ' every other non-digit character.
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        ' The loop runs from the last character to the first because Remove shifts every later
        ' character one place left. Walking backwards keeps the indexes of the characters still to
        ' be checked valid. For "-123", the characters at indexes 3, 2 and 1 are kept and the
        ' minus at index 0 is removed last, leaving "123".
        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' Header is written at indexes 0 to 2: the sign byte at 2, then digit pairs at 1 and 0.
        ' At most five digits are kept, and higher digits are not written. Example: 123 gives
        ' 00 12 3C, -123 gives 00 12 3D, and 12345 gives 12 34 5C.
        i = 1
        ' The last digit always goes into the high nibble of the final byte and the sign into its
        ' low nibble. Example: last digit 3 with sign &HC gives 3 * 16 + 12 = 60, written here as
        ' 3C. A one-digit string is handled completely by this step. ii then starts at -1, so the
        ' pair loop and the odd-digit step are skipped and only the zero fill runs.
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.Header(2) = CType(bytSign + intread * 16, Byte)

        ' ii points at the second-to-last digit, which is the right-hand member of the next pair.
        ' With one digit ii is -1, and with two digits it is 0. In both cases the pair loop does
        ' not run, because it needs ii > 0 so that ii - 1 is a valid index.
        ii = strtmp.Length - 2
        ' Each pass packs two digits into one byte: the left digit in the high nibble, the right
        ' digit in the low nibble. ii > 0 ensures both characters exist. i >= 0 lets index 0
        ' receive a pair as well.
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.Header(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        ' This writes when ii = 0, one odd digit left over, and a byte is still free. The digit
        ' goes in with a zero high nibble. Digits that find no byte are not written at all.
        If ii >= 0 And i >= 0 Then
            ' Example for Header with 1234: the sign byte takes the 4 (4C), the loop packs 2 and 3
            ' into index 1 (23) and stops with ii = 0, and this step puts the 1 into index 0. The
            ' result is 01 23 4C.
            pvFieldsIntern.Header(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        ' This loop reuses i as its loop variable and zeroes every byte from the first unwritten
        ' index down to 0. pvFieldsIntern is a class member whose arrays keep their bytes between
        ' calls. Without this loop, a short value written after a longer one would keep the older
        ' value's leading digits. When i is already -1 the body runs zero times.
        For i = i To 0 Step -1
            pvFieldsIntern.Header(i) = CType(0, Byte)
        Next i

        'ARBEZ
        pvFieldsIntern.ReservedCode003 = pvFields.fldarbez.PadRight(20).ToCharArray()

        'ARKUA2
        pvFieldsIntern.ReservedCode023 = pvFields.fldarkua2.PadRight(5).ToCharArray()

        'ARNRA2
        strtmp = pvFields.fldarnra2.ToString("F0")
        ' ARNRA2 repeats the ARNR steps on its own source value. Only the target array and the
        ' source property differ from the block above.
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' Same three-byte layout as Header, five digits at most. Example: 7 gives 00 00 7C.
        i = 1
        ' The fill keeps the rightmost digits when the value is too long. For 123456, the sign
        ' byte takes 6 (6C), index 1 takes 45 and index 0 takes 23. i is then -1, so the leading 1
        ' is lost and the bytes read 23 45 6C, the value 23456.
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.ReservedCode028(2) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ReservedCode028(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ReservedCode028(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        ' For a five-digit value the pair loop leaves i at -1 and nothing is zeroed. For shorter
        ' values this clears the leading bytes still held from any earlier call.
        For i = i To 0 Step -1
            pvFieldsIntern.ReservedCode028(i) = CType(0, Byte)
        Next i

        'AREAN_A
        strtmp = pvFields.fldarean_a.ToString("F0")
        ' bytSign is set for every field, even when the value is zero. A value of 0 formats as
        ' "0", so it always gets the positive nibble &HC.
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        ' The filter removes any character that Cmmn_IsDigit rejects. As a result, only the number
        ' of digits in the magnitude decides how many bytes the fill loop reaches.
        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' ReservedCode031 is written at indexes 0 to 6: the sign byte at 6 and six digit pairs at
        ' 5 down to 0. At most thirteen digits are kept. Example: 123456789012 gives
        ' 01 23 45 67 89 01 2C.
        i = 5
        ' Thirteen digits fit exactly. 1234567890123 gives 12 34 56 78 90 12 3C: the pair loop
        ' fills indexes 5 down to 0 and ends with both i and ii at -1, so neither the odd-digit
        ' step nor the zero fill writes anything.
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.ReservedCode031(6) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ReservedCode031(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ReservedCode031(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ReservedCode031(i) = CType(0, Byte)
        Next i

        'AREAN_B
        strtmp = pvFields.fldarean_b.ToString("F0")
        ' AREAN_B is converted exactly like AREAN_A, only into ReservedCode038.
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' Same seven-byte layout as AREAN_A, thirteen digits at most. A value of 0 gives 00 00 00 00
        ' 00 00 0C, because the zero fill covers indexes 5 down to 0.
        i = 5
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.ReservedCode038(6) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        ' With fourteen digits the loop stops when i reaches -1 while ii = 0 still points at the
        ' leading digit. The odd-digit step is then skipped because i < 0. So 12345678901234
        ' becomes 23 45 67 89 01 23 4C and loses the 1.
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ReservedCode038(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ReservedCode038(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ReservedCode038(i) = CType(0, Byte)
        Next i

        'AREAN_C
        strtmp = pvFields.fldarean_c.ToString("F0")
        ' The sign byte is written before any pair is packed, so a value that loses leading digits
        ' still keeps its sign. -12345678901234 becomes 23 45 67 89 01 23 4D.
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' ReservedCode045 uses the seven-byte layout of AREAN_A: the sign byte at 6, pairs at 5
        ' down to 0, and thirteen digits at most. Example: 42 gives 00 00 00 00 00 04 2C. The 4
        ' reaches index 5 through the odd-digit step, and the zero fill clears indexes 4 down to
        ' 0.
        i = 5
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.ReservedCode045(6) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ReservedCode045(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            ' This step runs only when exactly one digit is left over. If digits are still unread
            ' when i reaches -1, the step is skipped and those digits are dropped.
            pvFieldsIntern.ReservedCode045(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ReservedCode045(i) = CType(0, Byte)
        Next i

        'AREAN_D
        strtmp = pvFields.fldarean_d.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' Same seven-byte, thirteen-digit layout as AREAN_A.
        i = 5
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.ReservedCode052(6) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        ' And, unlike AndAlso, evaluates both comparisons on every pass. Neither comparison has
        ' side effects, so the result is the same as a short-circuit test.
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ReservedCode052(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ReservedCode052(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ReservedCode052(i) = CType(0, Byte)
        Next i

        'AREAN_E
        strtmp = pvFields.fldarean_e.ToString("F0")
        ' AREAN_E is the last of the five seven-byte numeric fields. Each of them keeps at most
        ' thirteen digits and places its sign at index 6.
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' Same seven-byte, thirteen-digit layout as AREAN_A.
        i = 5
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.ReservedCode059(6) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ReservedCode059(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ReservedCode059(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ReservedCode059(i) = CType(0, Byte)
        Next i

        'ARKU_A
        pvFieldsIntern.ReservedCode066 = pvFields.fldarku_a.PadRight(5).ToCharArray()

        'ARKU_B
        pvFieldsIntern.ReservedCode071 = pvFields.fldarku_b.PadRight(5).ToCharArray()

        'ARKU_C
        pvFieldsIntern.ReservedCode076 = pvFields.fldarku_c.PadRight(5).ToCharArray()

        'ARKU_D
        pvFieldsIntern.ReservedCode081 = pvFields.fldarku_d.PadRight(5).ToCharArray()

        'ARKU_E
        pvFieldsIntern.ReservedCode086 = pvFields.fldarku_e.PadRight(5).ToCharArray()

        'ARKU_F
        pvFieldsIntern.ReservedCode091 = pvFields.fldarku_f.PadRight(5).ToCharArray()

        'ARKU_G
        pvFieldsIntern.ReservedCode096 = pvFields.fldarku_g.PadRight(5).ToCharArray()

        'ARKU_H
        pvFieldsIntern.ReservedCode101 = pvFields.fldarku_h.PadRight(5).ToCharArray()

        'ARKU_I
        pvFieldsIntern.ReservedCode106 = pvFields.fldarku_i.PadRight(5).ToCharArray()

        'ARKU_J
        pvFieldsIntern.ReservedCode111 = pvFields.fldarku_j.PadRight(5).ToCharArray()

        'ARKU_K
        pvFieldsIntern.ReservedCode116 = pvFields.fldarku_k.PadRight(5).ToCharArray()

        'ARKU_L
        pvFieldsIntern.ReservedCode121 = pvFields.fldarku_l.PadRight(5).ToCharArray()

        'ARKU_M
        pvFieldsIntern.ReservedCode126 = pvFields.fldarku_m.PadRight(5).ToCharArray()

        'ARKU_N
        pvFieldsIntern.ReservedCode131 = pvFields.fldarku_n.PadRight(5).ToCharArray()

        'ARSORTKZINV
        pvFieldsIntern.ReservedCode136 = pvFields.fldarsortkzinv.PadRight(5).ToCharArray()

        'ARZEILE2
        pvFieldsIntern.z_141_arzeile2_nullable = 0
        ' The ARZEILE2 block and every block after it set a z_..._nullable member of
        ' pvFieldsIntern to 0 before writing the value. The blocks above this one do not touch any
        ' such member.
        strtmp = pvFields.fldarzeile2.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' Line2Value is written at indexes 0 and 1 only: the sign byte at 1 and a pair or a single
        ' digit at 0. Because i starts at 0 the pair loop runs at most once, so at most three
        ' digits are kept. Example: 42 gives 04 2C, 5 gives 00 5C, and 123 gives 12 3C.
        i = 0
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.Line2Value(1) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            ' With a two-byte target, one pair fills index 0 and ends the loop with i = -1. For
            ' 1234 the sign byte takes 4 (4C), this line writes 23, and ii = 0 is left unused, so
            ' the result is 23 4C and the 1 is lost.
            pvFieldsIntern.Line2Value(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.Line2Value(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.Line2Value(i) = CType(0, Byte)
        Next i


        'ARZEILE3
        pvFieldsIntern.z_144_arzeile3_nullable = 0
        ' ARZEILE3 follows the ARZEILE2 block step for step, with Line3Value as its two-byte
        ' target.
        strtmp = pvFields.fldarzeile3.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' Same two-byte layout as Line2Value: at most three digits, sign at index 1.
        i = 0
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.Line3Value(1) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.Line3Value(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        ' With ARZEILE3 = 0 the text is "0". The sign byte becomes 0C and ii starts at -1, so the
        ' loop and this step are skipped. The zero fill then clears index 0, giving 00 0C.
        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.Line3Value(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.Line3Value(i) = CType(0, Byte)
        Next i


        'ARBEZLANG
        pvFieldsIntern.z_147_arbezlang_nullable = 0
        ' PadRight only adds spaces up to 60 characters. A longer fldarbezlang keeps its full
        ' length, so the array then has more than 60 elements. A value of Nothing would raise an
        ' exception at the PadRight call.
        pvFieldsIntern.DescriptionLongText = pvFields.fldarbezlang.PadRight(60).ToCharArray()

        'ARME
        pvFieldsIntern.z_208_arme_nullable = 0
        ' fldarme is padded on the right with spaces to ten characters. "kg" becomes k, g and
        ' eight spaces.
        pvFieldsIntern.UnitOfMeasureText = pvFields.fldarme.PadRight(10).ToCharArray()

        'ARPRODUKTINFO
        pvFieldsIntern.z_219_arproduktinfo_nullable = 0
        ' The product info text is padded to 256 characters. As with the other text fields,
        ' nothing here shortens a longer value.
        pvFieldsIntern.ProductInfoText = pvFields.fldarproduktinfo.PadRight(256).ToCharArray()

        'ARBON
        pvFieldsIntern.z_476_arbon_nullable = 0
        ' The receipt text is padded to four characters. "A" becomes A followed by three spaces.
        pvFieldsIntern.ReceiptText = pvFields.fldarbon.PadRight(4).ToCharArray()

        'ARBONSORT
        pvFieldsIntern.z_481_arbonsort_nullable = 0
        strtmp = pvFields.fldarbonsort.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' ReceiptSortValue uses two bytes like Line2Value, so only magnitudes 0 to 999 keep every
        ' digit.
        i = 0
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' Example: -12 formats as "-12". The sign test picks &HD, the filter leaves "12", this
        ' line writes 2D, and the odd-digit step writes 01 into index 0, giving 01 2D.
        pvFieldsIntern.ReceiptSortValue(1) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ReceiptSortValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ReceiptSortValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ReceiptSortValue(i) = CType(0, Byte)
        Next i


        'ARKALKEKP
        pvFieldsIntern.z_484_arkalkekp_nullable = 0
        ' "F3" rounds to exactly three decimals and always writes them, even for whole numbers, so
        ' the last three packed digits are the fraction. 5 formats as "5.000" and packs to 00 00
        ' 05 00 0C.
        strtmp = pvFields.fldarkalkekp.ToString("F3")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        ' Removing the decimal separator turns "12.500" into the digits 12500. Whatever character
        ' the current culture uses as separator, it is not a digit and is removed. The implied
        ' scale therefore comes only from the decimal count in the format string, never from the
        ' packed bytes.
        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' CalcPurchaseValue is written at indexes 0 to 4: the sign byte at 4 and four digit pairs
        ' at 3 down to 0. That makes nine digits in all, six before the implied point, so
        ' magnitudes up to 999999.999 keep every digit. Example: 12.5 formats as "12.500"
        ' and packs to 00 00 12 50 0C.
        i = 3
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.CalcPurchaseValue(4) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            ' Values over nine digits lose their leading digits. 1234567.5 formats as
            ' "1234567.500". Four pairs fill indexes 3 to 0 as 50, 67, 45 and 23, and the leading
            ' 1 is dropped, giving 23 45 67 50 0C, read as 234567.500.
            pvFieldsIntern.CalcPurchaseValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.CalcPurchaseValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.CalcPurchaseValue(i) = CType(0, Byte)
        Next i


        'ARKALKEKPBETRAG
        pvFieldsIntern.z_490_arkalkekpbetrag_nullable = 0
        ' "F2" fixes two implied decimals for CalcPurchaseAmountValue, so the packed integer is
        ' the amount times 100.
        strtmp = pvFields.fldarkalkekpbetrag.ToString("F2")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' CalcPurchaseAmountValue is written at indexes 0 to 3: seven digits with two implied
        ' decimals, so values up to 99999.99 in magnitude keep every digit. Example: 12.34 formats
        ' as "12.34" and packs to 00 01 23 4C.
        i = 2
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.CalcPurchaseAmountValue(3) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        ' Example: -0.05 formats as "-0.05", so the sign is &HD and the digits are "005". The sign
        ' byte becomes 5D, one pass packs 00 into index 2, ii becomes -1, and the zero fill clears
        ' indexes 1 and 0, giving 00 00 00 5D.
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.CalcPurchaseAmountValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.CalcPurchaseAmountValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.CalcPurchaseAmountValue(i) = CType(0, Byte)
        Next i


        'ARKALKEKPPROZENT
        pvFieldsIntern.z_495_arkalkekpprozent_nullable = 0
        ' The percentage is also formatted with two decimals, but its target has only three bytes.
        strtmp = pvFields.fldarkalkekpprozent.ToString("F2")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' CalcPurchasePercentValue is written at indexes 0 to 2 with two implied decimals: five
        ' digits, up to 999.99 in magnitude. Example: 7.5 formats as "7.50" and packs to 00 75 0C,
        ' and -7.5 gives 00 75 0D.
        i = 1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.CalcPurchasePercentValue(2) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            ' For 1234.5 the text is "1234.50", six digits for five places. The sign byte takes 0
            ' (0C), the pairs 45 and 23 fill indexes 1 and 0, and the leading 1 is dropped, giving
            ' 23 45 0C, read as 234.50.
            pvFieldsIntern.CalcPurchasePercentValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.CalcPurchasePercentValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.CalcPurchasePercentValue(i) = CType(0, Byte)
        Next i


        'ARSPERRETAG
        pvFieldsIntern.z_499_arsperretag_nullable = 0
        ' The block-day text is padded with spaces to seven characters.
        pvFieldsIntern.BlockDayText = pvFields.fldarsperretag.PadRight(7).ToCharArray()

        'ARSPERREUHRZV
        pvFieldsIntern.z_507_arsperreuhrzv_nullable = 0
        ' "F0" rounds to a whole number, so any fraction in fldarsperreuhrzv never reaches
        ' BlockTimeFromValue.
        strtmp = pvFields.fldarsperreuhrzv.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' BlockTimeFromValue is written at indexes 0 to 2: five digits, no decimals. Example: 1430
        ' gives 01 43 0C.
        i = 1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.BlockTimeFromValue(2) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            ' For 5 the loop does not run. The odd-digit step is skipped because ii starts at -1,
            ' and the zero fill clears indexes 1 and 0, giving 00 00 5C.
            pvFieldsIntern.BlockTimeFromValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.BlockTimeFromValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.BlockTimeFromValue(i) = CType(0, Byte)
        Next i


        'ARSPERREUHRZB
        pvFieldsIntern.z_511_arsperreuhrzb_nullable = 0
        ' BlockTimeToValue is built with the same steps and the same three-byte size as
        ' BlockTimeFromValue.
        strtmp = pvFields.fldarsperreuhrzb.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' Same five-digit, three-byte layout as ARSPERREUHRZV.
        i = 1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.BlockTimeToValue(2) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.BlockTimeToValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.BlockTimeToValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.BlockTimeToValue(i) = CType(0, Byte)
        Next i


        'AREANPRINTCODE
        pvFieldsIntern.z_515_areanprintcode_nullable = 0
        ' The EAN print code is handled as text, padded with spaces to twenty characters, and not
        ' packed like the AREAN_A to AREAN_E numbers.
        pvFieldsIntern.EanPrintCodeText = pvFields.fldareanprintcode.PadRight(20).ToCharArray()

        'ARINHALT
        pvFieldsIntern.z_536_arinhalt_nullable = 0
        ' "F3" gives ContentsValue three implied decimals, the same scale as CalcPurchaseValue.
        strtmp = pvFields.fldarinhalt.ToString("F3")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' Same five-byte, scale-3 layout as ARKALKEKP: up to 999999.999 in magnitude. Example: 0.25
        ' formats as "0.250" and packs to 00 00 00 25 0C.
        i = 3
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.ContentsValue(4) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ContentsValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ContentsValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ContentsValue(i) = CType(0, Byte)
        Next i


        'AREINHEIT
        pvFieldsIntern.z_542_areinheit_nullable = 0
        ' The unit text is padded to two characters. A one-character value gains one trailing
        ' space.
        pvFieldsIntern.UnitText = pvFields.fldareinheit.PadRight(2).ToCharArray()

        'ARSCHWUND
        pvFieldsIntern.z_545_arschwund_nullable = 0
        strtmp = pvFields.fldarschwund.ToString("F3")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' ShrinkageValue uses the five-byte, scale-3 layout: sign at 4, pairs at 3 down to 0.
        ' Example: -1.5 formats as "-1.500". The sign byte becomes 0D, index 3 gets 50, the
        ' odd-digit step puts 01 into index 2, and the zero fill clears 1 and 0, giving 00 00 01
        ' 50 0D.
        i = 3
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.ShrinkageValue(4) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ShrinkageValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ShrinkageValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ShrinkageValue(i) = CType(0, Byte)
        Next i


        'AREINHEITSCHWUND
        pvFieldsIntern.z_551_areinheitschwund_nullable = 0
        ' The shrinkage unit text is padded to two characters, like AREINHEIT.
        pvFieldsIntern.UnitShrinkageText = pvFields.fldareinheitschwund.PadRight(2).ToCharArray()

        'AREINHEITOFFEN
        pvFieldsIntern.z_554_areinheitoffen_nullable = 0
        ' The open unit text is padded to two characters as well.
        pvFieldsIntern.UnitOpenText = pvFields.fldareinheitoffen.PadRight(2).ToCharArray()

        'ARINVGESAMTGEW
        pvFieldsIntern.z_557_arinvgesamtgew_nullable = 0
        strtmp = pvFields.fldarinvgesamtgew.ToString("F3")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' InventoryTotalWeightValue uses the same five-byte, three-decimal layout. Example: 12.345
        ' gives the digits 12345. The sign byte is 5C, the pairs 34 and 12 go to indexes 3 and 2,
        ' ii ends at -1, and the zero fill clears 1 and 0, giving 00 00 12 34 5C.
        i = 3
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.InventoryTotalWeightValue(4) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.InventoryTotalWeightValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.InventoryTotalWeightValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.InventoryTotalWeightValue(i) = CType(0, Byte)
        Next i


        'ARINVLEERGEW
        pvFieldsIntern.z_563_arinvleergew_nullable = 0
        strtmp = pvFields.fldarinvleergew.ToString("F3")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' InventoryEmptyWeightValue uses the same five-byte, scale-3 layout. A value of 0 still
        ' produces four digits, "0.000" becoming "0000": 0C at 4, 00 at 3, 00 from the odd-digit
        ' step at 2, then zeros, so every byte is 00 except the final 0C.
        i = 3
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.InventoryEmptyWeightValue(4) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.InventoryEmptyWeightValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.InventoryEmptyWeightValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.InventoryEmptyWeightValue(i) = CType(0, Byte)
        Next i


        'ARINVANZEINHEITEN
        pvFieldsIntern.z_569_arinvanzeinheiten_nullable = 0
        strtmp = pvFields.fldarinvanzeinheiten.ToString("F3")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' InventoryUnitCountValue uses the same layout. Example: 3.25 formats as "3.250". The sign
        ' byte is 0C, the pair 25 goes to index 3, the odd-digit step writes 03 to index 2, and
        ' the rest is zeroed, giving 00 00 03 25 0C.
        i = 3
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.InventoryUnitCountValue(4) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.InventoryUnitCountValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.InventoryUnitCountValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.InventoryUnitCountValue(i) = CType(0, Byte)
        Next i


        'ARBESTDATUM
        pvFieldsIntern.z_575_arbestdatum_nullable = 0
        strtmp = pvFields.fldarbestdatum.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' OrderDateValue is written at indexes 0 to 3: seven digits, no decimals. Example: 123456
        ' gives 01 23 45 6C, and 1234567 gives 12 34 56 7C.
        i = 2
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.OrderDateValue(3) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.OrderDateValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        ' For an eight-digit value such as 12345678, three pairs fill indexes 2 to 0 and i reaches
        ' -1 while ii = 0. The leading 1 is therefore not written, and the result is 23 45 67 8C.
        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.OrderDateValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.OrderDateValue(i) = CType(0, Byte)
        Next i


        'ARLETZTLIEF
        pvFieldsIntern.z_580_arletztlief_nullable = 0
        strtmp = pvFields.fldarletztlief.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' LastDeliveryValue uses two bytes like Line2Value: at most three digits.
        i = 0
        ' LastDeliveryValue has only two bytes, so a value of 1000 or more in magnitude keeps just
        ' its last three digits.
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.LastDeliveryValue(1) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.LastDeliveryValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.LastDeliveryValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.LastDeliveryValue(i) = CType(0, Byte)
        Next i


        'ARWAAGETARA
        pvFieldsIntern.z_583_arwaagetara_nullable = 0
        strtmp = pvFields.fldarwaagetara.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' ScaleTareValue is written at indexes 0 to 2: at most five digits, whole numbers only
        ' after "F0".
        i = 1
        ' Example: 250 gives the sign byte 0C at index 2. One pass packs 25 into index 1, ii
        ' becomes -1 so the odd-digit step is skipped, and the zero fill clears index 0, giving 00
        ' 25 0C.
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.ScaleTareValue(2) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ScaleTareValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ScaleTareValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ScaleTareValue(i) = CType(0, Byte)
        Next i


        'ARLAGERNR
        pvFieldsIntern.z_587_arlagernr_nullable = 0
        ' The storage number is treated as text and padded to two characters. It is not packed,
        ' even though its name suggests a number.
        pvFieldsIntern.StorageNumberText = pvFields.fldarlagernr.PadRight(2).ToCharArray()

        'AREINKAUF
        pvFieldsIntern.z_590_areinkauf_nullable = 0
        strtmp = pvFields.fldareinkauf.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' PurchaseFlag is a single packed byte, so i starts at -1. The pair loop, the odd-digit
        ' step and the zero fill are then all skipped, and only the last digit and the sign are
        ' stored.
        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' Example: 1 gives 1C, 0 gives 0C, and -1 gives 1D. For 12 only the 2 is kept (2C),
        ' because no byte is left for the tens digit.
        pvFieldsIntern.PurchaseFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        ' With i = -1 the condition i >= 0 is false from the start, so this loop never runs for a
        ' one-byte target. It stays only because every field block has the same shape.
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.PurchaseFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.PurchaseFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        ' For i = -1 To 0 Step -1 runs zero times, so nothing is overwritten after the sign byte.
        For i = i To 0 Step -1
            pvFieldsIntern.PurchaseFlag(i) = CType(0, Byte)
        Next i


        'ARNEUTRAL
        pvFieldsIntern.z_592_arneutral_nullable = 0
        strtmp = pvFields.fldarneutral.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' Neutral1Flag is one byte as well: 9 gives 9C and -5 gives 5D.
        pvFieldsIntern.Neutral1Flag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.Neutral1Flag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.Neutral1Flag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.Neutral1Flag(i) = CType(0, Byte)
        Next i


        'ARNEUTRAL2
        pvFieldsIntern.z_594_arneutral2_nullable = 0
        strtmp = pvFields.fldarneutral2.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' Neutral2Flag keeps only the last digit, so 10 is written as 0C, exactly like 0.
        pvFieldsIntern.Neutral2Flag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.Neutral2Flag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.Neutral2Flag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.Neutral2Flag(i) = CType(0, Byte)
        Next i


        'ARMENUEBESTELLUNG
        pvFieldsIntern.z_596_armenuebestellung_nullable = 0
        strtmp = pvFields.fldarmenuebestellung.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' MenuOrderFlag is a one-byte field. Any value from 0 to 9 keeps its digit in the high
        ' nibble with &HC below it.
        pvFieldsIntern.MenuOrderFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.MenuOrderFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.MenuOrderFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.MenuOrderFlag(i) = CType(0, Byte)
        Next i


        'ARBEILAGE
        pvFieldsIntern.z_598_arbeilage_nullable = 0
        strtmp = pvFields.fldarbeilage.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' SideFlag is written the same way. A value of 25 would be stored as 5C, so only values
        ' below 10 in magnitude survive unchanged.
        pvFieldsIntern.SideFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.SideFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.SideFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.SideFlag(i) = CType(0, Byte)
        Next i


        'ARBUSBON
        pvFieldsIntern.z_600_arbusbon_nullable = 0
        strtmp = pvFields.fldarbusbon.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.BusReceiptFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.BusReceiptFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.BusReceiptFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.BusReceiptFlag(i) = CType(0, Byte)
        Next i


        'ARCOLOR
        pvFieldsIntern.z_602_arcolor_nullable = 0
        strtmp = pvFields.fldarcolor.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' For ColorFlag the sign nibble is still taken from the formatted text, so -3 becomes 3D,
        ' not 3C.
        pvFieldsIntern.ColorFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ColorFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ColorFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ColorFlag(i) = CType(0, Byte)
        Next i


        'ARVORSCHALTTASTE
        pvFieldsIntern.z_604_arvorschalttaste_nullable = 0
        strtmp = pvFields.fldarvorschalttaste.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.PrefixKeyFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.PrefixKeyFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.PrefixKeyFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.PrefixKeyFlag(i) = CType(0, Byte)
        Next i


        'ARMENGENACH
        pvFieldsIntern.z_606_armengenach_nullable = 0
        strtmp = pvFields.fldarmengenach.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' QuantityAfterFlag uses one byte: digit high, sign low.
        pvFieldsIntern.QuantityAfterFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.QuantityAfterFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.QuantityAfterFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.QuantityAfterFlag(i) = CType(0, Byte)
        Next i


        'AREKVKARDISPVANZEIG
        pvFieldsIntern.z_608_arekvkardispvanzeig_nullable = 0
        strtmp = pvFields.fldarekvkardispvanzeig.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.EkvDisplayFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.EkvDisplayFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.EkvDisplayFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.EkvDisplayFlag(i) = CType(0, Byte)
        Next i


        'ARSPERREBISTAGESAB
        pvFieldsIntern.z_610_arsperrebistagesab_nullable = 0
        strtmp = pvFields.fldarsperrebistagesab.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' For BlockUntilDayFlag, 7 gives 7C. Any digits before the last one are not written.
        pvFieldsIntern.BlockUntilDayFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.BlockUntilDayFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.BlockUntilDayFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.BlockUntilDayFlag(i) = CType(0, Byte)
        Next i


        'ARKREDIT
        pvFieldsIntern.z_612_arkredit_nullable = 0
        strtmp = pvFields.fldarkredit.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.CreditFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.CreditFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.CreditFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.CreditFlag(i) = CType(0, Byte)
        Next i


        'ARBONANSCHANKKREDIT
        pvFieldsIntern.z_614_arbonanschankkredit_nullable = 0
        strtmp = pvFields.fldarbonanschankkredit.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' ReceiptCreditFlag is one byte, so the pair loop, the odd-digit step and the zero fill
        ' below do nothing.
        pvFieldsIntern.ReceiptCreditFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ReceiptCreditFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ReceiptCreditFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ReceiptCreditFlag(i) = CType(0, Byte)
        Next i


        'ARSCTI
        pvFieldsIntern.z_616_arscti_nullable = 0
        strtmp = pvFields.fldarscti.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.SctiFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.SctiFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.SctiFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.SctiFlag(i) = CType(0, Byte)
        Next i


        'ARPREISNACHBON
        pvFieldsIntern.z_618_arpreisnachbon_nullable = 0
        strtmp = pvFields.fldarpreisnachbon.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' PriceAfterReceiptFlag, like every one-byte flag, stores one digit: 1 gives 1C.
        pvFieldsIntern.PriceAfterReceiptFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.PriceAfterReceiptFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.PriceAfterReceiptFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.PriceAfterReceiptFlag(i) = CType(0, Byte)
        Next i


        'ARPREIS0ERL
        pvFieldsIntern.z_620_arpreis0erl_nullable = 0
        strtmp = pvFields.fldarpreis0erl.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.PriceZeroDeliveredFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.PriceZeroDeliveredFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.PriceZeroDeliveredFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.PriceZeroDeliveredFlag(i) = CType(0, Byte)
        Next i


        'ARPREIS0RECH
        pvFieldsIntern.z_622_arpreis0rech_nullable = 0
        strtmp = pvFields.fldarpreis0rech.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.PriceZeroInvoiceFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.PriceZeroInvoiceFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.PriceZeroInvoiceFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.PriceZeroInvoiceFlag(i) = CType(0, Byte)
        Next i


        'ARKEABR
        pvFieldsIntern.z_624_arkeabr_nullable = 0
        strtmp = pvFields.fldarkeabr.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' KeAbrFlag keeps the last digit only: 0 gives 0C.
        pvFieldsIntern.KeAbrFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.KeAbrFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.KeAbrFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.KeAbrFlag(i) = CType(0, Byte)
        Next i


        'ARMINUS
        pvFieldsIntern.z_626_arminus_nullable = 0
        strtmp = pvFields.fldarminus.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.MinusFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.MinusFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.MinusFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.MinusFlag(i) = CType(0, Byte)
        Next i


        'ARINVGRAMMVERW
        pvFieldsIntern.z_628_arinvgrammverw_nullable = 0
        strtmp = pvFields.fldarinvgrammverw.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.InventoryGramUsageFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.InventoryGramUsageFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.InventoryGramUsageFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.InventoryGramUsageFlag(i) = CType(0, Byte)
        Next i


        'ARWAAGEARTIKEL
        pvFieldsIntern.z_630_arwaageartikel_nullable = 0
        strtmp = pvFields.fldarwaageartikel.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' ScaleArticleFlag is one byte. Its value is written as digit and sign only, with no room
        ' for a second digit.
        pvFieldsIntern.ScaleArticleFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ScaleArticleFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ScaleArticleFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ScaleArticleFlag(i) = CType(0, Byte)
        Next i


        'ARSPERRBEST
        pvFieldsIntern.z_632_arsperrbest_nullable = 0
        strtmp = pvFields.fldarsperrbest.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.BlockOrderFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.BlockOrderFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.BlockOrderFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.BlockOrderFlag(i) = CType(0, Byte)
        Next i


        'ARRABATTFAEHIG
        pvFieldsIntern.z_634_arrabattfaehig_nullable = 0
        strtmp = pvFields.fldarrabattfaehig.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' For DiscountEligibleFlag, 1 gives 1C and 0 gives 0C.
        pvFieldsIntern.DiscountEligibleFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.DiscountEligibleFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.DiscountEligibleFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.DiscountEligibleFlag(i) = CType(0, Byte)
        Next i


        'ARETIKETTEDRUCKEN
        pvFieldsIntern.z_636_aretikettedrucken_nullable = 0
        strtmp = pvFields.fldaretikettedrucken.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.PrintLabelFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.PrintLabelFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.PrintLabelFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.PrintLabelFlag(i) = CType(0, Byte)
        Next i


        'ARVERBUCHT
        pvFieldsIntern.z_638_arverbucht_nullable = 0
        strtmp = pvFields.fldarverbucht.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' BookedFlag uses the same one-byte packing as the other flags in this part of the record.
        pvFieldsIntern.BookedFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.BookedFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.BookedFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.BookedFlag(i) = CType(0, Byte)
        Next i


        'ARFIXEBEILMAXMENGE
        pvFieldsIntern.z_640_arfixebeilmaxmenge_nullable = 0
        strtmp = pvFields.fldarfixebeilmaxmenge.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' FixedSideMaxQuantityValue uses two bytes: at most three digits. Example: 5 gives 00 5C.
        i = 0
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.FixedSideMaxQuantityValue(1) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            ' FixedSideMaxQuantityValue has two bytes, so 999 is the largest magnitude kept in
            ' full, giving 99 9C. From 1000 upward the leading digits are dropped.
            pvFieldsIntern.FixedSideMaxQuantityValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.FixedSideMaxQuantityValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.FixedSideMaxQuantityValue(i) = CType(0, Byte)
        Next i


        'AREXPORTMARKETING
        pvFieldsIntern.z_643_arexportmarketing_nullable = 0
        strtmp = pvFields.fldarexportmarketing.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' ExportMarketingFlag is a single byte: -1 gives 1D.
        pvFieldsIntern.ExportMarketingFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.ExportMarketingFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.ExportMarketingFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.ExportMarketingFlag(i) = CType(0, Byte)
        Next i


        'ARPREISABZUGPROZENT
        pvFieldsIntern.z_645_arpreisabzugprozent_nullable = 0
        strtmp = pvFields.fldarpreisabzugprozent.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        ' PriceDeductionPercentValue uses two bytes and "F0", so whole numbers with magnitudes 0
        ' to 999 keep every digit. Example: 15 gives 01 5C.
        i = 0
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        pvFieldsIntern.PriceDeductionPercentValue(1) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.PriceDeductionPercentValue(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.PriceDeductionPercentValue(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.PriceDeductionPercentValue(i) = CType(0, Byte)
        Next i


        'ARPREISABZUGPREBENE
        pvFieldsIntern.z_648_arpreisabzugprebene_nullable = 0
        strtmp = pvFields.fldarpreisabzugprebene.ToString("F0")
        If strtmp(0) = "-" Then
            bytSign = &HD      'negatives Vorzeichen
        Else
            bytSign = &HC      'positives Vorzeichen
        End If

        For ii = strtmp.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(strtmp.Chars(ii)) Then
                strtmp = strtmp.Remove(ii, 1)
            End If
        Next ii

        i = -1
        intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(strtmp.Length - 1))
        ' PriceDeductionLevelFlag is the last one-byte packed field. After it only the filler text
        ' remains.
        pvFieldsIntern.PriceDeductionLevelFlag(0) = CType(bytSign + intread * 16, Byte)

        ii = strtmp.Length - 2
        While ii > 0 And i >= 0
            intadd = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii))
            intread = lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii - 1))
            pvFieldsIntern.PriceDeductionLevelFlag(i) = CType(intadd + intread * 16, Byte)
            i = i - 1
            ii = ii - 2
        End While

        If ii >= 0 And i >= 0 Then
            pvFieldsIntern.PriceDeductionLevelFlag(i) = CType(lybtrcom.Translate.Cmmn_ChrToInt(strtmp.Chars(ii)), Byte)
            i = i - 1
        End If


        For i = i To 0 Step -1
            pvFieldsIntern.PriceDeductionLevelFlag(i) = CType(0, Byte)
        Next i


        'FILLER
        pvFieldsIntern.z_650_filler_nullable = 0
        ' The filler is padded to 249 characters with spaces. With this last field the record is
        ' complete, and the call that follows copies it to pPtr2 in one step, the only point where
        ' the unmanaged buffer changes.
        pvFieldsIntern.FillerText = pvFields.fldfiller.PadRight(249).ToCharArray()

        'Structure an Adresse in Puffer kopieren
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)


    End Sub

#End Region


End Class

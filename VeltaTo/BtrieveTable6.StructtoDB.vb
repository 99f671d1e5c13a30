Imports LVB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices

Imports lybtrcom.Translate

Partial Public Class BtrieveTable6


    ''' <summary>
    ''' Copies every member of pvFields into pvFieldsIntern in the record's fixed layout, then
    ''' writes pvFieldsIntern to the unmanaged block at pPtr2 with a single Marshal.StructureToPtr
    ''' call at the end. Text members are padded with spaces. Numeric members become signed packed
    ''' decimal: two digits per byte, and the last byte holds the final digit in its high nibble and
    ''' the sign in its low nibble. Nothing reaches pPtr2 until every field is converted, so an
    ''' exception partway through leaves the block untouched but pvFieldsIntern partly overwritten.
    ''' StructureToPtr is called with fDeleteOld True, so the old contents at pPtr2 are released as
    ''' an instance of the same structure before being overwritten. The block must be at least
    ''' Marshal.SizeOf of that structure.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        ' b walks the digit string from right to left. It ends at -1 when every digit has been
        ' placed, and at 0 when exactly one digit is left for the leading byte.
        Dim b As Integer
        ' bytepos is the next byte to fill, counting down from the byte just before the sign byte.
        ' It starts at -1 for single-byte fields, and then neither the pair loop nor the zero fill
        ' runs.
        Dim bytepos As Integer
        ' stel is the sign nibble of packed decimal: 12 (hex C) for zero and positive values, 13
        ' (hex D) for negative ones.
        Dim stel As Integer
        ' tmpsrt is shared by every numeric member: each one overwrites it with freshly formatted
        ' text and then cuts it down to its digits. Nothing from one member's string reaches the
        ' next. Strings are immutable, so each Remove builds a new string and assigns it back to
        ' tmpsrt.
        Dim tmpsrt As String
        ' ndigit is the rightmost digit, which shares the sign byte as its high nibble.
        Dim ndigit As Integer
        ' hchar is the less significant digit of a pair and goes in the low nibble; nchar, the
        ' more significant one, goes in the high nibble.
        Dim hchar As Integer
        Dim nchar As Integer

        ' pvFields is only read here; every assignment goes to pvFieldsIntern.
        With pvFieldsIntern

            '*** pvFlds2Struct
            .Header = pvFields.ShortName.PadRight(3).ToCharArray
            ' Every _nullable member in this method is written as 0, whatever the value that
            ' follows.
            .z_003_bdsqlname_nullable = 0
            ' PadRight fills with spaces up to 25 but never shortens, so Name must have at most 25
            ' characters to keep the array at 25. A Name of Nothing throws before anything is
            ' marshalled.
            .NameValue = pvFields.Name.PadRight(25).ToCharArray
            ' A Name of "Bar" becomes the three letters followed by 22 spaces, 25 characters in
            ' all. An empty Name becomes 25 spaces.
            .z_029_bdsqlcode_nullable = 0
            ' Same rule with width 20: PadRight does not cut a longer Code, and Nothing throws.
            .CodeValue = pvFields.Code.PadRight(20).ToCharArray
            ' Each text member is built only from its own source property, so the order of these
            ' assignments does not change any byte. The bytes are produced only by the marshalling
            ' step after the With block.
            .z_050_bdsqlcode2_nullable = 0
            ' Width 20 as for Code; Code2 is never truncated here.
            .Code2Value = pvFields.Code2.PadRight(20).ToCharArray
            ' A Code2 of "X1" becomes "X1" followed by 18 spaces.
            .z_071_bdsqlcommis_nullable = 0
            ' Commission is padded to 2 characters; a longer string keeps its full length.
            .CommisValue = pvFields.Commission.PadRight(2).ToCharArray
            ' A Commission of "" becomes two spaces, and "7" becomes "7" followed by one space.
            .z_074_bdsqlzinr_nullable = 0

            ' One implied decimal place. F1 rounds RoomNumber to tenths, and the point is stripped
            ' below, so 12.5 is stored as the digits 125. The separator character used by the
            ' current culture does not matter, because every non-digit is removed.
            tmpsrt = CStr(pvFields.RoomNumber.ToString("F1"))
            ' A leading "-" selects sign nibble 13; anything else, including zero, gets 12.
            ' ToString of a number never returns an empty string, so Chars(0) exists.
            If CStr(tmpsrt.Chars(0)) = "-" Then
                ' For -12.5, F1 gives "-12.5". The sign byte then becomes 5 * 16 + 13 = 93, hex
                ' 5D, and the whole field is 00 00 12 5D.
                stel = 13
            Else
                ' Zero also lands here: it formats as "0.0", the digits are "00", and the field
                ' becomes 00 00 00 0C.
                stel = 12
            End If
            ' Runs from the end toward the start so that Remove only shifts characters that have
            ' already been examined. A forward walk would skip the character after each removed
            ' one and run past the shortened string.
            For b = tmpsrt.Length - 1 To 0 Step -1
                ' Afterwards tmpsrt holds only digits, and at least one, since a formatted number
                ' always contains a digit.
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    ' For "-12.5" the passes visit 5, the point, 2, 1 and the sign, removing the
                    ' point at index 3 and the sign at index 0 and leaving "125". A removal at b
                    ' never moves a character that is still to be visited, because those lie at
                    ' lower indexes.
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Four-byte field. Byte 3 takes the last digit and the sign. Bytes 2 to 0 take two
            ' digits each from the pair loop, or byte 0 one digit, in its low nibble, from the
            ' leftover step. That leaves room for seven digits, 999999.9 with the implied
            ' decimal. Digits further left are not written.
            bytepos = 2
            ' For 12.5 the digits are "125", so ndigit is 5.
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' 12 + 5 * 16 = 92, hex 5C: the digit sits in the high nibble and the sign in the low
            ' nibble.
            .ZinrValue(3) = CByte(stel + ndigit * 16)
            ' b starts at the second digit from the right, because the rightmost one is already in
            ' the sign byte.
            b = tmpsrt.Length - 2
            ' Stops when fewer than two digits remain (b is 0 or -1) or once byte 0 is written.
            Do While b > 0 And bytepos >= 0
                ' For 123456.7 the digits are "1234567". This first pass reads indexes 5 and 4,
                ' the digits 6 and 5, and the later passes read indexes 3 and 2, then 1 and 0.
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                ' b - 1 cannot go below 0, because the loop only runs while b > 0.
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                ' The more significant digit goes in the high nibble. For "125" this writes 2 + 1
                ' * 16 = 18, hex 12, into byte 2.
                .ZinrValue(bytepos) = CByte(hchar + nchar * 16)
                ' For digit values 0 to 9, a pair byte is at most 9 + 9 * 16 = 153 and a sign byte
                ' at most 13 + 9 * 16 = 157, so every CByte here stays within 0 to 255.
                bytepos -= 1
                ' Each pass uses two digits and one byte. For "1234567" the passes fill bytes 2, 1
                ' and 0 with hex 56, 34 and 12. b and bytepos then both reach -1, and the result
                ' is 12 34 56 7C.
                b -= 2
            Loop
            ' Places one remaining digit alone in the low nibble, with a zero high nibble. This
            ' happens when the digit count is even and a byte is still free.
            If b >= 0 And bytepos >= 0 Then
                ' For 123.4 the digits are "1234". Byte 3 gets hex 4C, the pair loop writes hex 23
                ' to byte 2 and stops at b = 0, and this step writes 1 to byte 1.
                .ZinrValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                ' Moving bytepos past the digit just written keeps the zero fill off it. In the
                ' 123.4 case the fill clears only byte 0, giving 00 01 23 4C.
                bytepos -= 1
            End If
            ' Clears every byte to the left of the last one written, so no earlier content
            ' survives there. For 12.5, bytes 1 and 0 become 0, giving 00 00 12 5C. A value of
            ' -3.0 gives the digits "30" and the bytes 00 00 03 0D.
            For bytepos = bytepos To 0 Step -1
                ' With an eight-digit number bytepos is already -1 here, so the range -1 To 0 Step
                ' -1 is empty and nothing is cleared. For 1234567.8 the leading 1 is lost and the
                ' bytes are 23 45 67 8C.
                .ZinrValue(bytepos) = 0
            Next

            ' Settled, and every later member that starts with bytepos -1, repeats the steps used
            ' for RoomNumber. For those members the sign byte is the only byte ever written.
            .z_079_bdsqlabgerechnet_nullable = 0

            ' F0 rounds Settled to a whole number, so no decimal digits are stored.
            tmpsrt = CStr(pvFields.Settled.ToString("F0"))
            ' The sign has to be read before the digit strip runs, because the strip removes the
            ' '-' as well and would leave nothing to test.
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            ' Settled = -3 formats as "-3". The strip leaves "3", and the sign byte below becomes
            ' 3 * 16 + 13 = 61, hex 3D.
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' bytepos -1 means the field is byte 0 alone: the sign nibble plus one digit. Settled
            ' must therefore lie between -9 and 9. The pair loop and the zero fill do not run.
            bytepos = -1
            ' Only this last digit survives in a one-byte field. 15 gives ndigit 5 and the byte
            ' hex 5C, so the 1 is lost and the field reads back as 5.
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' 7 becomes 12 + 7 * 16 = 124, hex 7C. -7 becomes hex 7D, and 0 becomes hex 0C.
            .AbgerechnetValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            ' With bytepos at -1 this condition is false from the start, whatever the length of
            ' tmpsrt, and so is the leftover test below. AbgerechnetValue(0) is the only byte this
            ' block writes.
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .AbgerechnetValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .AbgerechnetValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            ' The loop variable starts at -1, so the range is empty and no byte is cleared.
            For bytepos = bytepos To 0 Step -1
                .AbgerechnetValue(bytepos) = 0
            Next

            ' An AllowedWorkstationNumber of "12,14" is stored as those five characters followed
            ' by 59 spaces.
            .z_081_bdsqlerlaubtewsnr_nullable = 0
            ' Padded to 64; a longer AllowedWorkstationNumber keeps its extra characters, and
            ' Nothing throws.
            .ErlaubtewsnrValue = pvFields.AllowedWorkstationNumber.PadRight(64).ToCharArray
            .z_146_bdsqlbonsteuerungnr_nullable = 0

            ' F0 rounds BonControlNumber to a whole number before packing.
            tmpsrt = CStr(pvFields.BonControlNumber.ToString("F0"))
            ' BonControlNumber = -250 formats as "-250", so stel is 13 and the digits become
            ' "250".
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' bytepos 0, so the pair loop runs at most once. Byte 1 takes the last digit and the
            ' sign, and byte 0 at most two digits, so three digits are written (-999 to 999). For
            ' 42, byte 1 is 2 * 16 + 12 = hex 2C and byte 0 is 4. For 5, byte 1 is hex 5C and byte
            ' 0 is cleared to 0.
            bytepos = 0
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For -250 this byte is 0 * 16 + 13, hex 0D.
            .BonsteuerungnrValue(1) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            ' For "250", b is 1. A single pass packs 2 and 5 into byte 0 as hex 25, giving 25 0D,
            ' and bytepos then drops to -1, so no later step touches the field.
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .BonsteuerungnrValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            ' This step is reached with b = 0 when there are exactly two digits. For 1234 instead,
            ' the pass above writes hex 23 into byte 0 and ends with b at 0 but bytepos at -1. The
            ' 1 is then skipped and the field holds 23 4C.
            If b >= 0 And bytepos >= 0 Then
                .BonsteuerungnrValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            ' Only a one-digit value leaves bytepos at 0 here, so byte 0 is cleared. For every
            ' longer value the range is empty.
            For bytepos = bytepos To 0 Step -1
                .BonsteuerungnrValue(bytepos) = 0
            Next

            .z_149_bdsqlmwstre_nullable = 0

            ' F0 rounds VatRate to a whole number; any fractional part is not stored.
            tmpsrt = CStr(pvFields.VatRate.ToString("F0"))
            ' VatRate = 19 formats as "19", which has no '-', so this test picks 12.
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: VatRate must lie between -9 and 9 after rounding.
            bytepos = -1
            ' For "19" ndigit is 9, and the byte below becomes 12 + 9 * 16 = 156, hex 9C. The 1 is
            ' not stored, so the field reads back as 9.
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            .MwstreValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .MwstreValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .MwstreValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .MwstreValue(bytepos) = 0
            Next

            .z_151_bdsqlzeit_nullable = 0

            ' Time = 10 formats as "10". Only its last digit fits the single byte.
            tmpsrt = CStr(pvFields.Time.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: Time must lie between -9 and 9 once F0 has rounded it.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For 10 this writes 12 + 0 * 16, hex 0C, the same byte as Time = 0, so the two values
            ' cannot be told apart in this field.
            .ZeitValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .ZeitValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .ZeitValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .ZeitValue(bytepos) = 0
            Next

            .z_153_bdsqlpocketpcwsnr_nullable = 0
            ' Padded to 3; PadRight never shortens a longer PocketPcWorkstationNumber.
            .PocketpcwsnrValue = pvFields.PocketPcWorkstationNumber.PadRight(3).ToCharArray
            .z_157_bdsqlfunkt2standard_nullable = 0

            ' A value of 1 formats as "1", which the strip leaves unchanged.
            tmpsrt = CStr(pvFields.fldbdsqlfunkt2standard.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: fldbdsqlfunkt2standard must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For 1 this gives 12 + 16 = 28, hex 1C.
            .Funkt2standardValue(0) = CByte(stel + ndigit * 16)
            ' b becomes -1 for a one-digit string. With bytepos also at -1, the loop, the leftover
            ' step and the zero fill all skip.
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .Funkt2standardValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .Funkt2standardValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .Funkt2standardValue(bytepos) = 0
            Next

            .z_159_bdsqlbestand_nullable = 0

            ' Stock = 1000 formats as "1000", four digits, one more than this field holds.
            tmpsrt = CStr(pvFields.Stock.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Two bytes as for BonControlNumber: only three digits of Stock are written (-999 to
            ' 999).
            bytepos = 0
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For 1000 ndigit is 0, so this byte is hex 0C.
            .BestandValue(1) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            ' For "1000" the pass reads indexes 2 and 1, both 0, writes 00 to byte 0, and ends
            ' with b = 0 and bytepos = -1. The leading 1 is then skipped, so the field holds 00 0C
            ' and reads back as 0.
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .BestandValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .BestandValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            ' By contrast, Stock = 999 fills byte 0 with hex 99 in the pair loop and leaves this
            ' range empty, giving 99 9C.
            For bytepos = bytepos To 0 Step -1
                .BestandValue(bytepos) = 0
            Next

            .z_162_bdsqlfassungaufla0_nullable = 0

            ' fldbdsqlfassungaufla0 = -1 formats as "-1". stel is 13 and the strip leaves "1".
            tmpsrt = CStr(pvFields.fldbdsqlfassungaufla0.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: fldbdsqlfassungaufla0 must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For -1 this writes 1 * 16 + 13 = 29, hex 1D.
            .Fassungaufla0Value(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .Fassungaufla0Value(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .Fassungaufla0Value(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .Fassungaufla0Value(bytepos) = 0
            Next

            .z_164_bdsqllabestnichtaend_nullable = 0

            ' LabelStockUnchanged = 2 formats as "2", and no character is removed.
            tmpsrt = CStr(pvFields.LabelStockUnchanged.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: LabelStockUnchanged must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' 2 gives 12 + 32 = 44, hex 2C. -2 would give 45, hex 2D, because only the low nibble
            ' differs.
            .LabestnichtaendValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .LabestnichtaendValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .LabestnichtaendValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .LabestnichtaendValue(bytepos) = 0
            Next

            .z_166_bdsqlumbulavorgabe_nullable = 0

            ' TransferDefault = -12 formats as "-12", so the sign test sees '-' at index 0.
            tmpsrt = CStr(pvFields.TransferDefault.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TransferDefault must lie between -9 and 9.
            bytepos = -1
            ' For "12" ndigit is 2, and the byte below is 2 * 16 + 13 = 45, hex 2D. The 1 is not
            ' stored, so the field reads back as -2.
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            .UmbulavorgabeValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .UmbulavorgabeValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .UmbulavorgabeValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .UmbulavorgabeValue(bytepos) = 0
            Next

            .z_168_bdsqlumbulavorgabev_nullable = 0

            ' TransferDefaultV = -7 formats as "-7", giving stel 13 and the digits "7".
            tmpsrt = CStr(pvFields.TransferDefaultV.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Two bytes as for BonControlNumber: TransferDefaultV is limited to three digits (-999 to
            ' 999).
            bytepos = 0
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For -7 this is 7 * 16 + 13 = 125, hex 7D.
            .UmbulavorgabevValue(1) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            ' With one digit b starts at -1, so neither this loop nor the leftover step runs, and
            ' bytepos stays at 0.
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .UmbulavorgabevValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .UmbulavorgabevValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            ' For -7 the fill then clears byte 0, giving 00 7D.
            For bytepos = bytepos To 0 Step -1
                .UmbulavorgabevValue(bytepos) = 0
            Next

            .z_171_bdsqlumbulavorgaben_nullable = 0

            ' TransferDefaultN = 305 formats as "305".
            tmpsrt = CStr(pvFields.TransferDefaultN.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Two bytes as for BonControlNumber: TransferDefaultN is limited to three digits (-999 to
            ' 999).
            bytepos = 0
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For 305 this byte is 5 * 16 + 12 = 92, hex 5C.
            .UmbulavorgabenValue(1) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            ' For "305", b is 1. The pass takes the 0 at index 1 as the low nibble and the 3 at
            ' index 0 as the high one, writing hex 30 to byte 0, so the field is 30 5C.
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .UmbulavorgabenValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .UmbulavorgabenValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .UmbulavorgabenValue(bytepos) = 0
            Next

            .z_174_bdsqlsond_nullable = 0
            ' Width 1: Special is padded to one space when empty. Longer strings keep their
            ' length.
            .SondValue = pvFields.Special.PadRight(1).ToCharArray
            .z_176_bdsqlbs_nullable = 0

            ' ValueBs = 9, the largest positive value this one-byte field holds, formats as "9".
            tmpsrt = CStr(pvFields.ValueBs.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ValueBs must lie between -9 and 9.
            bytepos = -1
            ' For 9, ndigit is 9 and the byte is 12 + 144 = 156, hex 9C: high nibble 9, low nibble
            ' C.
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            .BsValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .BsValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .BsValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .BsValue(bytepos) = 0
            Next

            .z_178_bdsqlpe_nullable = 0

            ' ValuePe = 3 formats as "3", and the strip leaves it as it is.
            tmpsrt = CStr(pvFields.ValuePe.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ValuePe must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For 3 the byte is 12 + 3 * 16 = 60, hex 3C.
            .PeValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .PeValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .PeValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .PeValue(bytepos) = 0
            Next

            .z_180_bdsqlev_nullable = 0

            ' ValueEv = -5 formats as "-5", so stel is 13 and the strip removes the sign at index
            ' 0.
            tmpsrt = CStr(pvFields.ValueEv.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ValueEv must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For -5 the byte is 13 + 5 * 16 = 93, hex 5D.
            .EvValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .EvValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .EvValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .EvValue(bytepos) = 0
            Next

            .z_182_bdsqlku_nullable = 0

            ' ValueKu = 100 formats as "100", three digits for a one-digit field.
            tmpsrt = CStr(pvFields.ValueKu.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ValueKu must lie between -9 and 9.
            bytepos = -1
            ' For "100", ndigit is 0 and the byte is hex 0C. The 1 and the middle 0 are dropped,
            ' so 100 reads back as 0.
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            .KuValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .KuValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .KuValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .KuValue(bytepos) = 0
            Next

            .z_184_bdsqlai_nullable = 0

            tmpsrt = CStr(pvFields.ValueAi.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ValueAi must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' ValueAi = 4 gives 12 + 64 = 76, hex 4C.
            .AiValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            ' Because bytepos starts at -1, this loop is skipped whatever b is. Its body only
            ' takes effect in the wider fields that use the same steps.
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .AiValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .AiValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .AiValue(bytepos) = 0
            Next

            .z_186_bdsqlbr_nullable = 0

            tmpsrt = CStr(pvFields.ValueBr.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ValueBr must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' ValueBr = 8 gives 12 + 128 = 140, hex 8C.
            .BrValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .BrValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .BrValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .BrValue(bytepos) = 0
            Next

            .z_188_bdsqlsc_nullable = 0

            tmpsrt = CStr(pvFields.ValueSc.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ValueSc must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' ValueSc = -3 formats as "-3" and becomes 3 * 16 + 13 = 61, hex 3D.
            .ScValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .ScValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .ScValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .ScValue(bytepos) = 0
            Next

            .z_190_bdsqlvw_nullable = 0

            tmpsrt = CStr(pvFields.ValueVw.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ValueVw must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' ValueVw = 6 becomes 12 + 96 = 108, hex 6C.
            .VwValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .VwValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .VwValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .VwValue(bytepos) = 0
            Next

            .z_192_bdsqlbedentgelt_nullable = 0

            ' StaffPayment = 25 formats as "25", two digits for a one-digit field.
            tmpsrt = CStr(pvFields.StaffPayment.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: StaffPayment must lie between -9 and 9 after F0
            ' rounding.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For 25 only the 5 is kept. The byte is hex 5C, and the field reads back as 5.
            .BedentgeltValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .BedentgeltValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .BedentgeltValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .BedentgeltValue(bytepos) = 0
            Next

            .z_194_bdsqltinrsa_nullable = 0

            ' F0 rounds TicketRoomSa to a whole number before packing.
            tmpsrt = CStr(pvFields.TicketRoomSa.ToString("F0"))
            ' TicketRoomSa = 1000000 formats as "1000000", seven digits.
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Eight-byte field. Byte 7 holds the last digit and the sign, bytes 6 down to 0 take
            ' fourteen digits in pairs. That gives fifteen digits in total. For 123, byte 7 is hex
            ' 3C, byte 6 is hex 12, and bytes 5 to 0 are cleared.
            bytepos = 6
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For 1000000 ndigit is 0, so this byte is hex 0C.
            .TinrsaValue(7) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            ' For "1000000" the passes write 00 to byte 6 from indexes 5 and 4, and 00 to byte 5
            ' from indexes 3 and 2. They write hex 10 to byte 4 from index 1 (low nibble 0) and
            ' index 0 (high nibble 1), and b then reaches -1 with bytepos at 3.
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .TinrsaValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .TinrsaValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            ' The fill then clears bytes 3 to 0, giving 00 00 00 00 10 00 00 0C.
            For bytepos = bytepos To 0 Step -1
                .TinrsaValue(bytepos) = 0
            Next

            .z_203_bdsqlvorgabetinr_nullable = 0

            ' TicketRoomDefault = -42 formats as "-42".
            tmpsrt = CStr(pvFields.TicketRoomDefault.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Same eight-byte layout as TicketRoomSa: up to fifteen digits of TicketRoomDefault.
            bytepos = 6
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For -42 this byte is 2 * 16 + 13 = 45, hex 2D.
            .VorgabetinrValue(7) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            ' A number with sixteen digits leaves its leading digit unwritten, because bytepos
            ' reaches -1 after seven passes while b is still 0.
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .VorgabetinrValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            ' For "42" the pair loop never runs, because b starts at 0. This step puts 4 in byte
            ' 6, and the fill clears bytes 5 to 0, giving 00 00 00 00 00 00 04 2D.
            If b >= 0 And bytepos >= 0 Then
                .VorgabetinrValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .VorgabetinrValue(bytepos) = 0
            Next

            .z_212_bdsqlpersonalnr_nullable = 0

            ' PersonnelNumber = 4711 formats as "4711".
            tmpsrt = CStr(pvFields.PersonnelNumber.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Four bytes as for RoomNumber, but with F0 there is no implied decimal.
            ' PersonnelNumber keeps seven digits, up to 9999999.
            bytepos = 2
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For 4711 this byte is 1 * 16 + 12 = 28, hex 1C.
            .PersonalnrValue(3) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            ' For "4711" one pass reads the 1 at index 2 as the low nibble and the 7 at index 1 as
            ' the high one, writing hex 71 to byte 2. It stops with b at 0, and the leftover step
            ' puts 4 in byte 1.
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .PersonalnrValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .PersonalnrValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            ' For 4711 the fill clears only byte 0, giving 00 04 71 1C. An eight-digit value such
            ' as 12345678 fills all four bytes as 23 45 67 8C and drops the 1.
            For bytepos = bytepos To 0 Step -1
                .PersonalnrValue(bytepos) = 0
            Next

            .z_217_bdsqlladenr_nullable = 0

            ' StoreNumber = 11 formats as "11".
            tmpsrt = CStr(pvFields.StoreNumber.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: StoreNumber must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' 11 keeps only its last 1, so the byte is hex 1C, the same as for StoreNumber = 1.
            .LadenrValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .LadenrValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .LadenrValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .LadenrValue(bytepos) = 0
            Next

            .z_219_bdsqlminus_nullable = 0

            ' Minus = -6 formats as "-6", and the strip leaves "6".
            tmpsrt = CStr(pvFields.Minus.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: Minus must lie between -9 and 9. A negative value is
            ' marked only by the sign nibble 13.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For -6 the byte is 6 * 16 + 13 = 109, hex 6D.
            .MinusValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .MinusValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .MinusValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .MinusValue(bytepos) = 0
            Next

            .z_221_bdsqlrabattart_nullable = 0

            tmpsrt = CStr(pvFields.DiscountType.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: DiscountType must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' DiscountType = 2 becomes 12 + 32 = 44, hex 2C, and 0 becomes hex 0C.
            .RabattartValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .RabattartValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .RabattartValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .RabattartValue(bytepos) = 0
            Next

            ' ProtocolChain and StocktakeChain are the two 64-wide text members here. A
            ' 40-character chain is stored as its 40 characters followed by 24 spaces.
            .z_223_bdsqlprotkette_nullable = 0
            ' Padded to 64; PadRight does not cut a longer ProtocolChain, and Nothing throws.
            .ProtketteValue = pvFields.ProtocolChain.PadRight(64).ToCharArray
            .z_288_bdsqlinventurkette_nullable = 0
            ' Padded to 64 as for ProtocolChain; the same rules apply to StocktakeChain.
            .InventurketteValue = pvFields.StocktakeChain.PadRight(64).ToCharArray
            .z_353_bdsqlketteumsatz0_nullable = 0

            ' ChainSalesZero = 0 formats as "0", one digit and no sign.
            tmpsrt = CStr(pvFields.ChainSalesZero.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ChainSalesZero must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For 0 the byte is 12 + 0 = 12, hex 0C: the sign nibble alone.
            .Ketteumsatz0Value(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .Ketteumsatz0Value(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .Ketteumsatz0Value(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .Ketteumsatz0Value(bytepos) = 0
            Next

            .z_355_bdsqltiverschieben_nullable = 0

            tmpsrt = CStr(pvFields.TicketMove.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TicketMove must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TicketMove = 7 becomes 12 + 112 = 124, hex 7C.
            .TiverschiebenValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .TiverschiebenValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .TiverschiebenValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .TiverschiebenValue(bytepos) = 0
            Next

            .z_357_bdsqltigestaltung_nullable = 0

            tmpsrt = CStr(pvFields.TicketDesign.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TicketDesign must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TicketDesign = -9, the lowest value this field holds, becomes 9 * 16 + 13 = 157, hex
            ' 9D.
            .TigestaltungValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .TigestaltungValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .TigestaltungValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .TigestaltungValue(bytepos) = 0
            Next

            .z_359_bdsqlraumgestaltung_nullable = 0

            tmpsrt = CStr(pvFields.RoomDesign.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: RoomDesign must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' RoomDesign = 20 keeps only the 0, so the byte is hex 0C and the field reads back as
            ' 0.
            .RaumgestaltungValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .RaumgestaltungValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .RaumgestaltungValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .RaumgestaltungValue(bytepos) = 0
            Next

            .z_361_bdsqlvorgaberaumnr_nullable = 0

            ' RoomNumberDefault = 10 formats as "10".
            tmpsrt = CStr(pvFields.RoomNumberDefault.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Two bytes as for BonControlNumber: RoomNumberDefault keeps three digits (-999 to 999).
            ' RoomNumber itself uses four bytes and one decimal.
            bytepos = 0
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For 10 this byte is 0 * 16 + 12, hex 0C.
            .VorgaberaumnrValue(1) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .VorgaberaumnrValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            ' For "10", b is 0 after the sign byte, so the pair loop skips and this step stores
            ' the 1 alone in byte 0, giving 01 0C.
            If b >= 0 And bytepos >= 0 Then
                .VorgaberaumnrValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .VorgaberaumnrValue(bytepos) = 0
            Next

            .z_364_bdsqlmitzistarten_nullable = 0

            tmpsrt = CStr(pvFields.IncludeTypesZi.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: IncludeTypesZi must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' IncludeTypesZi = 1 becomes hex 1C, and -1 becomes hex 1D.
            .MitzistartenValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .MitzistartenValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .MitzistartenValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .MitzistartenValue(bytepos) = 0
            Next

            .z_366_bdsqlstammgaanzeigen_nullable = 0

            tmpsrt = CStr(pvFields.ShowMasterData.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ShowMasterData must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' ShowMasterData = 5 becomes 12 + 80 = 92, hex 5C.
            .StammgaanzeigenValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .StammgaanzeigenValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .StammgaanzeigenValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .StammgaanzeigenValue(bytepos) = 0
            Next

            .z_368_bdsqlautotizuordnung_nullable = 0

            tmpsrt = CStr(pvFields.AutoTicketAssignment.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: AutoTicketAssignment must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' AutoTicketAssignment = 3 becomes hex 3C. A value of 13 gives the same byte, because
            ' its 1 is dropped.
            .AutotizuordnungValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .AutotizuordnungValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .AutotizuordnungValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .AutotizuordnungValue(bytepos) = 0
            Next

            .z_370_bdsqlmitbeltistarten_nullable = 0

            tmpsrt = CStr(pvFields.IncludeTypesBelt.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: IncludeTypesBelt must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' IncludeTypesBelt = 0 becomes hex 0C, and so does any whole multiple of 10.
            .MitbeltistartenValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .MitbeltistartenValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .MitbeltistartenValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .MitbeltistartenValue(bytepos) = 0
            Next

            .z_372_bdsqlscreenshot_nullable = 0

            tmpsrt = CStr(pvFields.Screenshot.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: Screenshot must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' Screenshot = 1 becomes 12 + 16 = 28, hex 1C.
            .ScreenshotValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .ScreenshotValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .ScreenshotValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .ScreenshotValue(bytepos) = 0
            Next

            .z_374_bdsqltireservierung_nullable = 0

            tmpsrt = CStr(pvFields.TicketReservation.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TicketReservation must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TicketReservation = -2 becomes 2 * 16 + 13 = 45, hex 2D.
            .TireservierungValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .TireservierungValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .TireservierungValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .TireservierungValue(bytepos) = 0
            Next

            .z_376_bdsqlrekorraendernza_nullable = 0

            tmpsrt = CStr(pvFields.RecordChangedYesterday.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: RecordChangedYesterday must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' RecordChangedYesterday = 4 becomes 12 + 64 = 76, hex 4C.
            .RekorraendernzaValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .RekorraendernzaValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .RekorraendernzaValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .RekorraendernzaValue(bytepos) = 0
            Next

            .z_378_bdsqlrekorraendheute_nullable = 0

            tmpsrt = CStr(pvFields.RecordChangedToday.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: RecordChangedToday must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' RecordChangedToday = 8 becomes 12 + 128 = 140, hex 8C.
            .RekorraendheuteValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .RekorraendheuteValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .RekorraendheuteValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .RekorraendheuteValue(bytepos) = 0
            Next

            .z_380_bdsqlrekorransfrueh_nullable = 0

            tmpsrt = CStr(pvFields.RecordOnEarlyMorning.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: RecordOnEarlyMorning must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' RecordOnEarlyMorning = -8 becomes 8 * 16 + 13 = 141, hex 8D.
            .RekorransfruehValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .RekorransfruehValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .RekorransfruehValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .RekorransfruehValue(bytepos) = 0
            Next

            .z_382_bdsqlrekorransheute_nullable = 0

            tmpsrt = CStr(pvFields.RecordOnToday.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: RecordOnToday must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' RecordOnToday = 6 becomes 12 + 96 = 108, hex 6C.
            .RekorransheuteValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .RekorransheuteValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .RekorransheuteValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .RekorransheuteValue(bytepos) = 0
            Next

            .z_384_bdsqlrekorrrgstorno_nullable = 0

            tmpsrt = CStr(pvFields.RecordReversal.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: RecordReversal must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' RecordReversal = 2 becomes 12 + 32 = 44, hex 2C.
            .RekorrrgstornoValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .RekorrrgstornoValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .RekorrrgstornoValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .RekorrrgstornoValue(bytepos) = 0
            Next

            .z_386_bdsqlsperrestoumbu_nullable = 0

            tmpsrt = CStr(pvFields.BlockedRest.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: BlockedRest must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' BlockedRest = -1 becomes 16 + 13 = 29, hex 1D.
            .SperrestoumbuValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .SperrestoumbuValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .SperrestoumbuValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .SperrestoumbuValue(bytepos) = 0
            Next

            .z_388_bdsqlumbutimitbon_nullable = 0

            tmpsrt = CStr(pvFields.TransferTicketBon.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TransferTicketBon must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TransferTicketBon = 9 becomes 12 + 144 = 156, hex 9C.
            .UmbutimitbonValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .UmbutimitbonValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .UmbutimitbonValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .UmbutimitbonValue(bytepos) = 0
            Next

            .z_390_bdsqlumbuti_nullable = 0

            tmpsrt = CStr(pvFields.TransferTicket.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TransferTicket must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TransferTicket = 12 keeps its 2, so the byte is hex 2C, the same as for
            ' TransferTicket = 2.
            .UmbutiValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .UmbutiValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .UmbutiValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .UmbutiValue(bytepos) = 0
            Next

            .z_392_bdsqlumbuzi_nullable = 0

            tmpsrt = CStr(pvFields.TransferZi.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TransferZi must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TransferZi = 0 becomes the sign nibble alone, 12, hex 0C.
            .UmbuziValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .UmbuziValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .UmbuziValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .UmbuziValue(bytepos) = 0
            Next

            .z_394_bdsqlumbuaufsati_nullable = 0

            tmpsrt = CStr(pvFields.TransferSurcharge.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TransferSurcharge must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TransferSurcharge = 5 gives hex 5C and -5 gives hex 5D; the two differ only in the
            ' low nibble.
            .UmbuaufsatiValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .UmbuaufsatiValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .UmbuaufsatiValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .UmbuaufsatiValue(bytepos) = 0
            Next

            .z_396_bdsqltiuebergabe_nullable = 0

            tmpsrt = CStr(pvFields.TicketHandover.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TicketHandover must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TicketHandover = 3 becomes 12 + 48 = 60, hex 3C.
            .TiuebergabeValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .TiuebergabeValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .TiuebergabeValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .TiuebergabeValue(bytepos) = 0
            Next

            .z_398_bdsqltiuebernahme_nullable = 0

            tmpsrt = CStr(pvFields.TicketTakeover.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TicketTakeover must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TicketTakeover = -4 becomes 4 * 16 + 13 = 77, hex 4D.
            .TiuebernahmeValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .TiuebernahmeValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .TiuebernahmeValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .TiuebernahmeValue(bytepos) = 0
            Next

            .z_400_bdsqlfassung_nullable = 0

            tmpsrt = CStr(pvFields.Edition.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: Edition must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' Edition = 1 becomes 12 + 16 = 28, hex 1C.
            .FassungValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .FassungValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .FassungValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .FassungValue(bytepos) = 0
            Next

            .z_402_bdsqlwareneingang_nullable = 0

            tmpsrt = CStr(pvFields.GoodsReceipt.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: GoodsReceipt must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' GoodsReceipt = 7 becomes 12 + 112 = 124, hex 7C.
            .WareneingangValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .WareneingangValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .WareneingangValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .WareneingangValue(bytepos) = 0
            Next

            .z_404_bdsqlumbulager_nullable = 0

            tmpsrt = CStr(pvFields.TransferWarehouse.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TransferWarehouse must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TransferWarehouse = 2 becomes 12 + 32 = 44, hex 2C.
            .UmbulagerValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .UmbulagerValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .UmbulagerValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .UmbulagerValue(bytepos) = 0
            Next

            .z_406_bdsqlrechnung_nullable = 0

            tmpsrt = CStr(pvFields.Invoice.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: Invoice must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' Invoice = 100 keeps only its last 0 and becomes hex 0C, the same as Invoice = 0.
            .RechnungValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .RechnungValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .RechnungValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .RechnungValue(bytepos) = 0
            Next

            .z_408_bdsqlzwrechnung_nullable = 0

            tmpsrt = CStr(pvFields.InterimInvoice.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: InterimInvoice must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' InterimInvoice = 9 becomes hex 9C. 19, 29 and every other value ending in 9 give the
            ' same byte.
            .ZwrechnungValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .ZwrechnungValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .ZwrechnungValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .ZwrechnungValue(bytepos) = 0
            Next

            .z_410_bdsqlabrsatisch_nullable = 0

            tmpsrt = CStr(pvFields.SettlementAmount.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: SettlementAmount must lie between -9 and 9 after F0
            ' rounding.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' SettlementAmount = 45 keeps only the 5, so the byte is hex 5C and the field reads
            ' back as 5.
            .AbrsatischValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .AbrsatischValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .AbrsatischValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .AbrsatischValue(bytepos) = 0
            Next

            .z_412_bdsqlzwbonsb_nullable = 0

            tmpsrt = CStr(pvFields.VoucherBonus.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: VoucherBonus must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' VoucherBonus = -7 becomes 7 * 16 + 13 = 125, hex 7D.
            .ZwbonsbValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .ZwbonsbValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .ZwbonsbValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .ZwbonsbValue(bytepos) = 0
            Next

            .z_414_bdsqlmaison_nullable = 0

            tmpsrt = CStr(pvFields.HouseAccount.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: HouseAccount must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' HouseAccount = 6 becomes 12 + 96 = 108, hex 6C.
            .MaisonValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .MaisonValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .MaisonValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .MaisonValue(bytepos) = 0
            Next

            .z_416_bdsqlnureigeneti_nullable = 0

            tmpsrt = CStr(pvFields.OnlyOwnEntries.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: OnlyOwnEntries must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' OnlyOwnEntries = 1 becomes hex 1C, and 0 becomes hex 0C.
            .NureigenetiValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .NureigenetiValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .NureigenetiValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .NureigenetiValue(bytepos) = 0
            Next

            .z_418_bdsqlalletiabrechnen_nullable = 0

            tmpsrt = CStr(pvFields.SettleAllTips.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: SettleAllTips must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' SettleAllTips = 3 becomes 12 + 48 = 60, hex 3C.
            .AlletiabrechnenValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .AlletiabrechnenValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .AlletiabrechnenValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .AlletiabrechnenValue(bytepos) = 0
            Next

            .z_420_bdsqlkartenwechsel_nullable = 0

            tmpsrt = CStr(pvFields.CardChange.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: CardChange must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' CardChange = 8 becomes 12 + 128 = 140, hex 8C.
            .KartenwechselValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .KartenwechselValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .KartenwechselValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .KartenwechselValue(bytepos) = 0
            Next

            .z_422_bdsqlsofortkorr_nullable = 0

            tmpsrt = CStr(pvFields.ImmediateCorrection.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ImmediateCorrection must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' ImmediateCorrection = -9 becomes 9 * 16 + 13 = 157, hex 9D, the largest value the
            ' sign byte can take for digits 0 to 9.
            .SofortkorrValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .SofortkorrValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .SofortkorrValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .SofortkorrValue(bytepos) = 0
            Next

            .z_424_bdsqlbelegtetidruck_nullable = 0

            tmpsrt = CStr(pvFields.ReceiptPrintedTime.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ReceiptPrintedTime must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' ReceiptPrintedTime = 1230 keeps only the final 0, so the byte is hex 0C.
            .BelegtetidruckValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .BelegtetidruckValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .BelegtetidruckValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .BelegtetidruckValue(bytepos) = 0
            Next

            .z_426_bdsqlkartei_nullable = 0

            tmpsrt = CStr(pvFields.CardFile.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: CardFile must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' CardFile = 4 becomes 12 + 64 = 76, hex 4C.
            .KarteiValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .KarteiValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .KarteiValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .KarteiValue(bytepos) = 0
            Next

            .z_428_bdsqladruebersicht_nullable = 0

            tmpsrt = CStr(pvFields.AdOverview.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: AdOverview must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' AdOverview = 2 becomes 12 + 32 = 44, hex 2C.
            .AdruebersichtValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .AdruebersichtValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .AdruebersichtValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .AdruebersichtValue(bytepos) = 0
            Next

            .z_430_bdsqlumsatzabfrage_nullable = 0

            tmpsrt = CStr(pvFields.SalesQuery.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: SalesQuery must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' SalesQuery = -3 becomes 3 * 16 + 13 = 61, hex 3D.
            .UmsatzabfrageValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .UmsatzabfrageValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .UmsatzabfrageValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .UmsatzabfrageValue(bytepos) = 0
            Next

            .z_432_bdsqlanzahlung_nullable = 0

            tmpsrt = CStr(pvFields.Prepayment.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: Prepayment must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' Prepayment = 50 keeps only the 0, so the byte is hex 0C and the field reads back as
            ' 0.
            .AnzahlungValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .AnzahlungValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .AnzahlungValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .AnzahlungValue(bytepos) = 0
            Next

            .z_434_bdsqlmenuebestuebern_nullable = 0

            tmpsrt = CStr(pvFields.MenuTransfer.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: MenuTransfer must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' MenuTransfer = 7 becomes 12 + 112 = 124, hex 7C.
            .MenuebestuebernValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .MenuebestuebernValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .MenuebestuebernValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .MenuebestuebernValue(bytepos) = 0
            Next

            .z_436_bdsqlccjourn_nullable = 0

            tmpsrt = CStr(pvFields.CreditCardJournal.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: CreditCardJournal must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' CreditCardJournal = 1 becomes 12 + 16 = 28, hex 1C.
            .CcjournValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .CcjournValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .CcjournValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .CcjournValue(bytepos) = 0
            Next

            .z_438_bdsqlpgm_nullable = 0

            tmpsrt = CStr(pvFields.ProgramCode.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ProgramCode must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' ProgramCode = 5 becomes 12 + 80 = 92, hex 5C.
            .PgmValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .PgmValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .PgmValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .PgmValue(bytepos) = 0
            Next

            .z_440_bdsqlpreisaenderung_nullable = 0

            tmpsrt = CStr(pvFields.PriceChange.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: PriceChange must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' PriceChange = -1 becomes 16 + 13 = 29, hex 1D.
            .PreisaenderungValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .PreisaenderungValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .PreisaenderungValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .PreisaenderungValue(bytepos) = 0
            Next

            .z_442_bdsqlschankanabmeld_nullable = 0

            tmpsrt = CStr(pvFields.TapLogoff.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TapLogoff must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TapLogoff = 6 becomes 12 + 96 = 108, hex 6C.
            .SchankanabmeldValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .SchankanabmeldValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .SchankanabmeldValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .SchankanabmeldValue(bytepos) = 0
            Next

            .z_444_bdsqlschanktimode_nullable = 0

            tmpsrt = CStr(pvFields.TapTimeMode.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: TapTimeMode must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' TapTimeMode = 9 becomes 12 + 144 = 156, hex 9C.
            .SchanktimodeValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .SchanktimodeValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .SchanktimodeValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .SchanktimodeValue(bytepos) = 0
            Next

            .z_446_bdsqlchipauf_nullable = 0

            tmpsrt = CStr(pvFields.ChipOpen.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ChipOpen must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' ChipOpen = 0 becomes the sign nibble alone, hex 0C.
            .ChipaufValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .ChipaufValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .ChipaufValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .ChipaufValue(bytepos) = 0
            Next

            .z_448_bdsqlchiploe_nullable = 0

            tmpsrt = CStr(pvFields.ChipErase.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ChipErase must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' ChipErase = 2 becomes 12 + 32 = 44, hex 2C.
            .ChiploeValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .ChiploeValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .ChiploeValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .ChiploeValue(bytepos) = 0
            Next

            .z_450_bdsqlchipdat_nullable = 0

            tmpsrt = CStr(pvFields.ChipData.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: ChipData must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' ChipData = 4 becomes 12 + 64 = 76, hex 4C.
            .ChipdatValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .ChipdatValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .ChipdatValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .ChipdatValue(bytepos) = 0
            Next

            .z_452_bdsqlistbestand_nullable = 0

            tmpsrt = CStr(pvFields.StockOnHand.ToString("F0"))
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Single byte as for Settled: StockOnHand must lie between -9 and 9.
            bytepos = -1
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' StockOnHand = 37 keeps only the 7, so the byte is hex 7C and the field reads back as
            ' 7.
            .IstbestandValue(0) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .IstbestandValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            If b >= 0 And bytepos >= 0 Then
                .IstbestandValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            For bytepos = bytepos To 0 Step -1
                .IstbestandValue(bytepos) = 0
            Next

            ' A ShortTapName of "A" becomes "A" followed by one space.
            .z_454_bdsqlkurzschank_nullable = 0
            ' Padded to 2; a longer ShortTapName is not cut, and Nothing throws.
            .KurzschankValue = pvFields.ShortTapName.PadRight(2).ToCharArray
            ' A CardNumber of "12" becomes "12" followed by two spaces.
            .z_457_bdsqlkarte_nullable = 0
            ' Padded to 4; a longer CardNumber is not cut, and Nothing throws.
            .KarteValue = pvFields.CardNumber.PadRight(4).ToCharArray
            .z_462_bdheutebarkassiert_nullable = 0

            ' Two implied decimal places. F2 rounds to hundredths, and the point is stripped
            ' below, so 12.34 is stored as the digits 1234.
            tmpsrt = CStr(pvFields.fldbdheutebarkassiert.ToString("F2"))
            ' fldbdheutebarkassiert = -0.5 formats as "-0.50", so stel is 13 and the strip leaves
            ' "050".
            If CStr(tmpsrt.Chars(0)) = "-" Then
                stel = 13
            Else
                stel = 12
            End If
            For b = tmpsrt.Length - 1 To 0 Step -1
                If Not (Cmmn_IsDigit(tmpsrt(b))) Then
                    tmpsrt = tmpsrt.Remove(b, 1)
                End If
            Next b
            ' Five-byte field. Byte 4 holds the last digit and the sign, bytes 3 to 0 take eight
            ' digits in pairs: nine digits, up to 9999999.99. For
            ' 12.34, byte 4 is 12 + 4 * 16 = hex 4C, byte 3 is hex 23, and byte 2 is 1, giving 00
            ' 00 01 23 4C.
            bytepos = 3
            ndigit = Cmmn_ChrToInt(tmpsrt(tmpsrt.Length - 1))
            ' For "050" ndigit is 0, so this byte is 13, hex 0D.
            .BarkassiertValue(4) = CByte(stel + ndigit * 16)
            b = tmpsrt.Length - 2
            ' For "050" one pass reads index 1 (5) as the low nibble and index 0 (0) as the high
            ' one, writing hex 05 to byte 3. b becomes -1, so the leftover step skips and the fill
            ' clears bytes 2 to 0, giving 00 00 00 05 0D.
            Do While b > 0 And bytepos >= 0
                hchar = Cmmn_ChrToInt(tmpsrt(b))
                nchar = Cmmn_ChrToInt(tmpsrt(b - 1))
                .BarkassiertValue(bytepos) = CByte(hchar + nchar * 16)
                bytepos -= 1
                b -= 2
            Loop
            ' A value of 12345678.90 has ten digits. Four passes fill bytes 3 to 0 with hex 89,
            ' 67, 45 and 23, and bytepos reaches -1 with b at 0. The leading 1 is therefore not
            ' written, leaving 23 45 67 89 0C.
            If b >= 0 And bytepos >= 0 Then
                .BarkassiertValue(bytepos) = CByte(Cmmn_ChrToInt(tmpsrt(b)))
                bytepos -= 1
            End If
            ' Zero formats as "0.00". The sign byte is hex 0C, one pass writes 00 to byte 3, and
            ' this fill clears bytes 2 to 0.
            For bytepos = bytepos To 0 Step -1
                .BarkassiertValue(bytepos) = 0
            Next

            ' The filler is the last member this method assigns before marshalling. pPtr2 is
            ' declared ByRef, but only the memory it points to is written below; the pointer
            ' itself is not reassigned here.
            .z_468_filler_nullable = 0
            ' The filler is padded to 1576 spaces, so an empty fldfiller still fills its full
            ' width. A Nothing fldfiller throws before anything is marshalled.
            .FillerValue = pvFields.fldfiller.PadRight(1576).ToCharArray


        End With

        ' *** Marshalling
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub


End Class

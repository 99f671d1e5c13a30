' Decodes one fixed-layout record, given as an unmanaged memory block, into the managed field set
' pvFields. The block is first marshalled into pvFieldsIntern, a FieldsClass_priv structure, and
' every later step reads only that copy, so the marshalling call has to come first. Numeric fields
' are stored as packed decimal bytes. Each one is rebuilt as a digit string, gets a decimal
' separator where the field has fractional digits, is parsed as Decimal and is negated when its
' sign nibble marks it negative. Character fields become strings and are trimmed only when
' pvTrimStrings, a flag held elsewhere in the partial class, is set.
Partial Public Class BtrieveTable16

    ''' <summary>
    ''' Fills pvFields field by field in record order. Each numeric block repeats one pattern and
    ''' depends on no other block. For each field, the loop's upper bound, the byte index read
    ''' before the loop, the index of the sign byte and the separator position must all agree with
    ''' that field's byte length in FieldsClass_priv. If Decimal.Parse rejects a digit string, the
    ''' method throws part way through, and pvFields keeps the values already assigned before that
    ''' field.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As System.IntPtr, ByVal pDBL As Short)
        ' PtrToStructure copies the bytes at pPtr1 into a new FieldsClass_priv according to its
        ' marshalling layout. The pointer must address at least that many readable bytes. The
        ' result replaces whatever pvFieldsIntern held from an earlier record.
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        ' Loop counter that runs from 2 up to the field's byte count, so that "count - Ix" steps
        ' backward from the second-to-last byte down to byte 0.
        Dim Ix As Integer
        ' Byte currently being split into its two nibbles.
        Dim tByte As Byte
        ' Value of one nibble, from 0 to 15, which is inserted into the buffer as its decimal
        ' text.
        Dim tmp_Int As Integer


        ' Digit buffer, rebuilt from scratch for each packed field. Digits are always inserted at
        ' position 0, so the string grows from the least significant digit toward the most
        ' significant one.
        Dim helpstring As System.Text.StringBuilder

        ' The constructor argument is only an initial capacity, equal to the field's byte count.
        ' The buffer grows as needed, for example when a four-byte field produces seven digits.
        helpstring = New System.Text.StringBuilder(4)
        ' In this packed layout the last byte holds the lowest digit in its high nibble and the
        ' sign in its low nibble, so that high nibble is taken first. Masking with &HF0 and
        ' integer-dividing by &H10 shifts it down; for example, &H7C gives 7.
        tmp_Int = ((pvFieldsIntern.RecordKey(3) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        ' Walks bytes 2, 1 and 0 of this four-byte field. Example: bytes 12 34 56 7C build "7",
        ' then "567", then "34567", then "1234567".
        For Ix = 2 To 4
            tByte = pvFieldsIntern.RecordKey(4 - Ix)
            ' The low nibble is inserted before the high nibble of the same byte, so after both
            ' inserts the high nibble sits in front and each byte's two digits keep their stored
            ' order.
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' A four-byte field gives 2*4-1 = 7 digits with no separator, so the value is a whole
        ' number. Leading zeros vanish on parsing, so "0001234" becomes 1234.
        pvFields.fldlkdatum = Decimal.Parse(helpstring.ToString)
        ' Sign nibble &HD marks a negative value; any other sign nibble, such as &HC or &HF,
        ' leaves the value positive. Example: a last byte of &H7D turns 1234567 into -1234567.
        If ((pvFieldsIntern.RecordKey(3) And &HF) = &HD) Then pvFields.fldlkdatum = Decimal.Negate(pvFields.fldlkdatum)

        ' One-byte field: its only byte carries one digit and the sign, so the value lies between
        ' -9 and 9.
        helpstring = New System.Text.StringBuilder(1)
        tmp_Int = ((pvFieldsIntern.RecordFlag(0) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        ' With a start of 2 and an end of 1 this loop body never runs, so the single digit from
        ' the high nibble is the whole number.
        For Ix = 2 To 1
            tByte = pvFieldsIntern.RecordFlag(1 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Parses the single digit; for example, byte &H3C gives 3 and byte &H3D gives -3 after the
        ' sign test.
        pvFields.fldlksortierung = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordFlag(0) And &HF) = &HD) Then pvFields.fldlksortierung = Decimal.Negate(pvFields.fldlksortierung)

        ' Three-byte field: the loop reads bytes 1 and 0 and gives 5 digits. Example: bytes 01 23
        ' 4C build "01234", which is 1234.
        helpstring = New System.Text.StringBuilder(3)
        tmp_Int = ((pvFieldsIntern.RecordCode(2) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 3
            tByte = pvFieldsIntern.RecordCode(3 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.Ekarnr = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordCode(2) And &HF) = &HD) Then pvFields.Ekarnr = Decimal.Negate(pvFields.Ekarnr)

        ' Six-byte field: bytes 4 down to 0 follow the high nibble of byte 5, giving 11 digits.
        helpstring = New System.Text.StringBuilder(6)
        tmp_Int = ((pvFieldsIntern.RecordDate(5) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 6
            tByte = pvFieldsIntern.RecordDate(6 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlksort = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordDate(5) And &HF) = &HD) Then pvFields.fldlksort = Decimal.Negate(pvFields.fldlksort)

        ' Two-byte field: only byte 0 is read in the loop, giving 3 digits. Example: bytes 12 3D
        ' build "123", and the sign nibble D makes it -123.
        helpstring = New System.Text.StringBuilder(2)
        tmp_Int = ((pvFieldsIntern.RecordSeries(1) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 2
            tByte = pvFieldsIntern.RecordSeries(2 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkart1 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordSeries(1) And &HF) = &HD) Then pvFields.fldlkart1 = Decimal.Negate(pvFields.fldlkart1)

        ' Same three-byte layout as the field decoded into Ekarnr, so the magnitude is at most
        ' 99999.
        helpstring = New System.Text.StringBuilder(3)
        tmp_Int = ((pvFieldsIntern.RecordMarker(2) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 3
            tByte = pvFieldsIntern.RecordMarker(3 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.Ekarnr1 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordMarker(2) And &HF) = &HD) Then pvFields.Ekarnr1 = Decimal.Negate(pvFields.Ekarnr1)

        ' Four-byte layout again: seven digits, so the magnitude is at most 9999999.
        helpstring = New System.Text.StringBuilder(4)
        tmp_Int = ((pvFieldsIntern.RecordCounter(3) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 4
            tByte = pvFieldsIntern.RecordCounter(4 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkdatum1 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordCounter(3) And &HF) = &HD) Then pvFields.fldlkdatum1 = Decimal.Negate(pvFields.fldlkdatum1)

        ' Six-byte field with 11 digits, read the same way as the one decoded into fldlksort.
        helpstring = New System.Text.StringBuilder(6)
        tmp_Int = ((pvFieldsIntern.RecordStamp(5) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 6
            tByte = pvFieldsIntern.RecordStamp(6 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlksort1 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordStamp(5) And &HF) = &HD) Then pvFields.fldlksort1 = Decimal.Negate(pvFields.fldlksort1)

        ' Two-byte field with three digits, so the magnitude is at most 999.
        helpstring = New System.Text.StringBuilder(2)
        tmp_Int = ((pvFieldsIntern.RecordSlot(1) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 2
            tByte = pvFieldsIntern.RecordSlot(2 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.LagernrNum2 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordSlot(1) And &HF) = &HD) Then pvFields.LagernrNum2 = Decimal.Negate(pvFields.LagernrNum2)

        ' Three-byte field with five digits, decoded like the other Ekarnr fields.
        helpstring = New System.Text.StringBuilder(3)
        tmp_Int = ((pvFieldsIntern.RecordBatch(2) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 3
            tByte = pvFieldsIntern.RecordBatch(3 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.Ekarnr2 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordBatch(2) And &HF) = &HD) Then pvFields.Ekarnr2 = Decimal.Negate(pvFields.Ekarnr2)

        ' Four-byte field with seven digits, decoded like fldlkdatum.
        helpstring = New System.Text.StringBuilder(4)
        tmp_Int = ((pvFieldsIntern.RecordRevision(3) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 4
            tByte = pvFieldsIntern.RecordRevision(4 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkdatum2 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordRevision(3) And &HF) = &HD) Then pvFields.fldlkdatum2 = Decimal.Negate(pvFields.fldlkdatum2)

        ' Six-byte field with 11 digits.
        helpstring = New System.Text.StringBuilder(6)
        tmp_Int = ((pvFieldsIntern.RecordTimestamp(5) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 6
            tByte = pvFieldsIntern.RecordTimestamp(6 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlksort2 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordTimestamp(5) And &HF) = &HD) Then pvFields.fldlksort2 = Decimal.Negate(pvFields.fldlksort2)

        ' Three-byte field with five digits.
        helpstring = New System.Text.StringBuilder(3)
        tmp_Int = ((pvFieldsIntern.RecordIndex(2) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 3
            tByte = pvFieldsIntern.RecordIndex(3 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.Ekarnr3 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordIndex(2) And &HF) = &HD) Then pvFields.Ekarnr3 = Decimal.Negate(pvFields.Ekarnr3)

        ' Two-byte field with three digits.
        helpstring = New System.Text.StringBuilder(2)
        tmp_Int = ((pvFieldsIntern.RecordCategory(1) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 2
            tByte = pvFieldsIntern.RecordCategory(2 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.LagernrNum3 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordCategory(1) And &HF) = &HD) Then pvFields.LagernrNum3 = Decimal.Negate(pvFields.LagernrNum3)

        ' Four-byte field with seven digits.
        helpstring = New System.Text.StringBuilder(4)
        tmp_Int = ((pvFieldsIntern.RecordTotal(3) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 4
            tByte = pvFieldsIntern.RecordTotal(4 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkdatum3 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordTotal(3) And &HF) = &HD) Then pvFields.fldlkdatum3 = Decimal.Negate(pvFields.fldlkdatum3)

        ' Another one-byte field whose loop is skipped, so its value is a single signed digit.
        helpstring = New System.Text.StringBuilder(1)
        tmp_Int = ((pvFieldsIntern.RecordStatus(0) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 1
            tByte = pvFieldsIntern.RecordStatus(1 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlksortierung3 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordStatus(0) And &HF) = &HD) Then pvFields.fldlksortierung3 = Decimal.Negate(pvFields.fldlksortierung3)

        ' Six-byte field with 11 digits.
        helpstring = New System.Text.StringBuilder(6)
        tmp_Int = ((pvFieldsIntern.RecordReserve(5) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 6
            tByte = pvFieldsIntern.RecordReserve(6 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlksort3 = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.RecordReserve(5) And &HF) = &HD) Then pvFields.fldlksort3 = Decimal.Negate(pvFields.fldlksort3)

        ' Two-byte field with three digits; for example, bytes 04 2C give 42.
        helpstring = New System.Text.StringBuilder(2)
        tmp_Int = ((pvFieldsIntern.WsnrPart(1) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 2
            tByte = pvFieldsIntern.WsnrPart(2 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.Wsnr = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.WsnrPart(1) And &HF) = &HD) Then pvFields.Wsnr = Decimal.Negate(pvFields.Wsnr)

        ' Character fields are copied from fixed-length character arrays. When pvTrimStrings is
        ' set, String.Trim strips leading and trailing white space. Otherwise the padding stays
        ' and the string keeps the array's full length.
        If pvTrimStrings Then
            pvFields.fldlkbediener = CStr(New String(pvFieldsIntern.BedienerCode)).Trim
        Else
            pvFields.fldlkbediener = New String(pvFieldsIntern.BedienerCode)
        End If
        ' Same trimming rule as the previous text field.
        If pvTrimStrings Then
            pvFields.Bdname = CStr(New String(pvFieldsIntern.BdnameText)).Trim
        Else
            pvFields.Bdname = New String(pvFieldsIntern.BdnameText)
        End If
        If pvTrimStrings Then
            pvFields.LagernrText = CStr(New String(pvFieldsIntern.LagernrCode)).Trim
        Else
            pvFields.LagernrText = New String(pvFieldsIntern.LagernrCode)
        End If

        ' Two-byte packed field with three digits. Example: bytes 00 5C build "005", which is 5.
        helpstring = New System.Text.StringBuilder(2)
        tmp_Int = ((pvFieldsIntern.UmvonCode(1) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 2
            tByte = pvFieldsIntern.UmvonCode(2 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkumvon = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.UmvonCode(1) And &HF) = &HD) Then pvFields.fldlkumvon = Decimal.Negate(pvFields.fldlkumvon)

        ' Two-byte packed field, decoded exactly like the one just before it.
        helpstring = New System.Text.StringBuilder(2)
        tmp_Int = ((pvFieldsIntern.UmbisCode(1) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 2
            tByte = pvFieldsIntern.UmbisCode(2 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkumbis = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.UmbisCode(1) And &HF) = &HD) Then pvFields.fldlkumbis = Decimal.Negate(pvFields.fldlkumbis)

        ' Text field under the same trimming rule.
        If pvTrimStrings Then
            pvFields.Grund = CStr(New String(pvFieldsIntern.GrundText)).Trim
        Else
            pvFields.Grund = New String(pvFieldsIntern.GrundText)
        End If
        If pvTrimStrings Then
            pvFields.fldlkinterneskonto = CStr(New String(pvFieldsIntern.InternesKontoCode)).Trim
        Else
            pvFields.fldlkinterneskonto = New String(pvFieldsIntern.InternesKontoCode)
        End If

        ' Three-byte packed field with five digits and no fractional part.
        helpstring = New System.Text.StringBuilder(3)
        tmp_Int = ((pvFieldsIntern.UhrzPart(2) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 3
            tByte = pvFieldsIntern.UhrzPart(3 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.Uhrz = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.UhrzPart(2) And &HF) = &HD) Then pvFields.Uhrz = Decimal.Negate(pvFields.Uhrz)

        ' One-byte field: the loop is skipped, so the value is a single signed digit from -9 to 9.
        helpstring = New System.Text.StringBuilder(1)
        tmp_Int = ((pvFieldsIntern.PasswPart(0) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 1
            tByte = pvFieldsIntern.PasswPart(1 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.Passw = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.PasswPart(0) And &HF) = &HD) Then pvFields.Passw = Decimal.Negate(pvFields.Passw)

        ' Text field under the same trimming rule.
        If pvTrimStrings Then
            pvFields.Ekarbez = CStr(New String(pvFieldsIntern.EkarbezText)).Trim
        Else
            pvFields.Ekarbez = New String(pvFieldsIntern.EkarbezText)
        End If

        ' Five-byte field with fractional digits: the loop gives 9 digits, and the separator goes
        ' after the sixth.
        helpstring = New System.Text.StringBuilder(5)
        tmp_Int = ((pvFieldsIntern.EkbetragPart(4) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 5
            tByte = pvFieldsIntern.EkbetragPart(5 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Insert returns the same builder, so ToString sees the separator. Six integer and three
        ' fractional digits: "001234567" becomes "001234.567" and parses to 1234.567. The
        ' separator comes from the current culture, which is what Decimal.Parse expects by
        ' default, so the result is the same whether the culture uses a point or a comma.
        pvFields.fldlkekbetragnetto = Decimal.Parse(helpstring.Insert(6, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        ' The sign is applied after scaling; for example, a sign nibble of D gives -1234.567.
        If ((pvFieldsIntern.EkbetragPart(4) And &HF) = &HD) Then pvFields.fldlkekbetragnetto = Decimal.Negate(pvFields.fldlkekbetragnetto)

        ' Three-byte packed whole number with five digits.
        helpstring = New System.Text.StringBuilder(3)
        tmp_Int = ((pvFieldsIntern.VkarnrPart(2) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 3
            tByte = pvFieldsIntern.VkarnrPart(3 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.Vkarnr = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.VkarnrPart(2) And &HF) = &HD) Then pvFields.Vkarnr = Decimal.Negate(pvFields.Vkarnr)

        ' Text field under the same trimming rule.
        If pvTrimStrings Then
            pvFields.Vkarbez = CStr(New String(pvFieldsIntern.VkarbezText)).Trim
        Else
            pvFields.Vkarbez = New String(pvFieldsIntern.VkarbezText)
        End If

        ' Four-byte field with a fractional part: seven digits, split into four integer and three
        ' fractional digits.
        helpstring = New System.Text.StringBuilder(4)
        tmp_Int = ((pvFieldsIntern.VkmengePart(3) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 4
            tByte = pvFieldsIntern.VkmengePart(4 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Example: "0012500" becomes "0012.500" and parses to 12.500.
        pvFields.Vkmenge = Decimal.Parse(helpstring.Insert(4, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        If ((pvFieldsIntern.VkmengePart(3) And &HF) = &HD) Then pvFields.Vkmenge = Decimal.Negate(pvFields.Vkmenge)

        ' Six-byte packed whole number with 11 digits.
        helpstring = New System.Text.StringBuilder(6)
        tmp_Int = ((pvFieldsIntern.WebelegPart(5) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 6
            tByte = pvFieldsIntern.WebelegPart(6 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkwebeleg = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.WebelegPart(5) And &HF) = &HD) Then pvFields.fldlkwebeleg = Decimal.Negate(pvFields.fldlkwebeleg)

        ' One-byte field with a skipped loop, giving a single signed digit.
        helpstring = New System.Text.StringBuilder(1)
        tmp_Int = ((pvFieldsIntern.DatensatzNichtVerwPart(0) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 1
            tByte = pvFieldsIntern.DatensatzNichtVerwPart(1 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkdatensatznichtverw = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.DatensatzNichtVerwPart(0) And &HF) = &HD) Then pvFields.fldlkdatensatznichtverw = Decimal.Negate(pvFields.fldlkdatensatznichtverw)

        ' Text field under the same trimming rule.
        If pvTrimStrings Then
            pvFields.fldlkekeinheit = CStr(New String(pvFieldsIntern.EkeinheitCode)).Trim
        Else
            pvFields.fldlkekeinheit = New String(pvFieldsIntern.EkeinheitCode)
        End If

        ' Five-byte field with 9 digits.
        helpstring = New System.Text.StringBuilder(5)
        tmp_Int = ((pvFieldsIntern.EkinhaltPart(4) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 5
            tByte = pvFieldsIntern.EkinhaltPart(5 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Same split as fldlkekbetragnetto, six integer and three fractional digits; for example,
        ' "000010250" becomes 10.250.
        pvFields.fldlkekinhalt = Decimal.Parse(helpstring.Insert(6, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        If ((pvFieldsIntern.EkinhaltPart(4) And &HF) = &HD) Then pvFields.fldlkekinhalt = Decimal.Negate(pvFields.fldlkekinhalt)

        ' Text field under the same trimming rule.
        If pvTrimStrings Then
            pvFields.fldlktextgebinde = CStr(New String(pvFieldsIntern.TextgebindeText)).Trim
        Else
            pvFields.fldlktextgebinde = New String(pvFieldsIntern.TextgebindeText)
        End If

        ' Three-byte packed whole number with five digits.
        helpstring = New System.Text.StringBuilder(3)
        tmp_Int = ((pvFieldsIntern.EkeinhProGebindePart(2) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 3
            tByte = pvFieldsIntern.EkeinhProGebindePart(3 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkekeinhprogebinde = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.EkeinhProGebindePart(2) And &HF) = &HD) Then pvFields.fldlkekeinhprogebinde = Decimal.Negate(pvFields.fldlkekeinhprogebinde)

        ' Text field copied into UnitOfMeasure under the same trimming rule.
        If pvTrimStrings Then
            pvFields.UnitOfMeasure = CStr(New String(pvFieldsIntern.EkmeText)).Trim
        Else
            pvFields.UnitOfMeasure = New String(pvFieldsIntern.EkmeText)
        End If
        ' Text field under the same trimming rule.
        If pvTrimStrings Then
            pvFields.fldlkeinheitoffen = CStr(New String(pvFieldsIntern.EinheitOffenCode)).Trim
        Else
            pvFields.fldlkeinheitoffen = New String(pvFieldsIntern.EinheitOffenCode)
        End If

        ' Three-byte packed whole number with five digits.
        helpstring = New System.Text.StringBuilder(3)
        tmp_Int = ((pvFieldsIntern.BestAltGebindePart(2) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 3
            tByte = pvFieldsIntern.BestAltGebindePart(3 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkbestandaltgebinde = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.BestAltGebindePart(2) And &HF) = &HD) Then pvFields.fldlkbestandaltgebinde = Decimal.Negate(pvFields.fldlkbestandaltgebinde)

        ' Four-byte packed whole number with seven digits.
        helpstring = New System.Text.StringBuilder(4)
        tmp_Int = ((pvFieldsIntern.BestAltGanzePart(3) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 4
            tByte = pvFieldsIntern.BestAltGanzePart(4 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkbestandaltganze = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.BestAltGanzePart(3) And &HF) = &HD) Then pvFields.fldlkbestandaltganze = Decimal.Negate(pvFields.fldlkbestandaltganze)

        ' Four-byte field with seven digits and a fractional part.
        helpstring = New System.Text.StringBuilder(4)
        tmp_Int = ((pvFieldsIntern.BestAltOffenPart(3) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 4
            tByte = pvFieldsIntern.BestAltOffenPart(4 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Separator after the fourth digit: four integer and three fractional digits, as for
        ' Vkmenge.
        pvFields.fldlkbestandaltoffen = Decimal.Parse(helpstring.Insert(4, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        If ((pvFieldsIntern.BestAltOffenPart(3) And &HF) = &HD) Then pvFields.fldlkbestandaltoffen = Decimal.Negate(pvFields.fldlkbestandaltoffen)

        ' Seven-byte field: the loop covers bytes 5 down to 0 and gives 13 digits.
        helpstring = New System.Text.StringBuilder(7)
        tmp_Int = ((pvFieldsIntern.BestAltInklePart(6) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 7
            tByte = pvFieldsIntern.BestAltInklePart(7 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Separator after the tenth digit: ten integer and three fractional digits. Example:
        ' "0000001234500" becomes "0000001234.500", which is 1234.500.
        pvFields.fldlkbestandaltinkle = Decimal.Parse(helpstring.Insert(10, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        If ((pvFieldsIntern.BestAltInklePart(6) And &HF) = &HD) Then pvFields.fldlkbestandaltinkle = Decimal.Negate(pvFields.fldlkbestandaltinkle)

        ' Three-byte packed whole number with five digits.
        helpstring = New System.Text.StringBuilder(3)
        tmp_Int = ((pvFieldsIntern.BestVeraendGebPart(2) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 3
            tByte = pvFieldsIntern.BestVeraendGebPart(3 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkbestveraendgeb = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.BestVeraendGebPart(2) And &HF) = &HD) Then pvFields.fldlkbestveraendgeb = Decimal.Negate(pvFields.fldlkbestveraendgeb)

        ' Four-byte packed whole number with seven digits.
        helpstring = New System.Text.StringBuilder(4)
        tmp_Int = ((pvFieldsIntern.BestVeraendGanzePart(3) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 4
            tByte = pvFieldsIntern.BestVeraendGanzePart(4 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkbestveraendganze = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.BestVeraendGanzePart(3) And &HF) = &HD) Then pvFields.fldlkbestveraendganze = Decimal.Negate(pvFields.fldlkbestveraendganze)

        ' Four-byte field with seven digits and a fractional part.
        helpstring = New System.Text.StringBuilder(4)
        tmp_Int = ((pvFieldsIntern.BestVeraendOffenPart(3) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 4
            tByte = pvFieldsIntern.BestVeraendOffenPart(4 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Four integer and three fractional digits, the same split as fldlkbestandaltoffen.
        pvFields.fldlkbestveraendoffen = Decimal.Parse(helpstring.Insert(4, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        If ((pvFieldsIntern.BestVeraendOffenPart(3) And &HF) = &HD) Then pvFields.fldlkbestveraendoffen = Decimal.Negate(pvFields.fldlkbestveraendoffen)

        ' Seven-byte field with 13 digits.
        helpstring = New System.Text.StringBuilder(7)
        tmp_Int = ((pvFieldsIntern.BestVeraendInklePart(6) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 7
            tByte = pvFieldsIntern.BestVeraendInklePart(7 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Ten integer and three fractional digits, the same split as fldlkbestandaltinkle.
        pvFields.fldlkbestveraendinkle = Decimal.Parse(helpstring.Insert(10, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        If ((pvFieldsIntern.BestVeraendInklePart(6) And &HF) = &HD) Then pvFields.fldlkbestveraendinkle = Decimal.Negate(pvFields.fldlkbestveraendinkle)

        ' Three-byte packed whole number with five digits.
        helpstring = New System.Text.StringBuilder(3)
        tmp_Int = ((pvFieldsIntern.BestNeuGebindePart(2) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 3
            tByte = pvFieldsIntern.BestNeuGebindePart(3 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkbestandneugebinde = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.BestNeuGebindePart(2) And &HF) = &HD) Then pvFields.fldlkbestandneugebinde = Decimal.Negate(pvFields.fldlkbestandneugebinde)

        ' Four-byte packed whole number with seven digits.
        helpstring = New System.Text.StringBuilder(4)
        tmp_Int = ((pvFieldsIntern.BestNeuGanzePart(3) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 4
            tByte = pvFieldsIntern.BestNeuGanzePart(4 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        pvFields.fldlkbestandneuganze = Decimal.Parse(helpstring.ToString)
        If ((pvFieldsIntern.BestNeuGanzePart(3) And &HF) = &HD) Then pvFields.fldlkbestandneuganze = Decimal.Negate(pvFields.fldlkbestandneuganze)

        ' Four-byte field with seven digits and a fractional part.
        helpstring = New System.Text.StringBuilder(4)
        tmp_Int = ((pvFieldsIntern.BestNeuOffenPart(3) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 4
            tByte = pvFieldsIntern.BestNeuOffenPart(4 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Four integer and three fractional digits.
        pvFields.fldlkbestandneuoffen = Decimal.Parse(helpstring.Insert(4, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        If ((pvFieldsIntern.BestNeuOffenPart(3) And &HF) = &HD) Then pvFields.fldlkbestandneuoffen = Decimal.Negate(pvFields.fldlkbestandneuoffen)

        ' Seven-byte field with 13 digits.
        helpstring = New System.Text.StringBuilder(7)
        tmp_Int = ((pvFieldsIntern.BestNeuInklePart(6) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 7
            tByte = pvFieldsIntern.BestNeuInklePart(7 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Ten integer and three fractional digits.
        pvFields.fldlkbestandneuinkle = Decimal.Parse(helpstring.Insert(10, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        If ((pvFieldsIntern.BestNeuInklePart(6) And &HF) = &HD) Then pvFields.fldlkbestandneuinkle = Decimal.Negate(pvFields.fldlkbestandneuinkle)

        ' Seven-byte field with 13 digits. Its separator position differs from the fields ending
        ' in Inkle, even though their byte length is the same.
        helpstring = New System.Text.StringBuilder(7)
        tmp_Int = ((pvFieldsIntern.BestAltInanteilPart(6) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 7
            tByte = pvFieldsIntern.BestAltInanteilPart(7 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Separator after the seventh digit: seven integer and six fractional digits. Example:
        ' "0000012345000" becomes "0000012.345000", which is 12.345000.
        pvFields.fldlkbestandaltinanteil = Decimal.Parse(helpstring.Insert(7, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        If ((pvFieldsIntern.BestAltInanteilPart(6) And &HF) = &HD) Then pvFields.fldlkbestandaltinanteil = Decimal.Negate(pvFields.fldlkbestandaltinanteil)

        ' Seven-byte field with 13 digits.
        helpstring = New System.Text.StringBuilder(7)
        tmp_Int = ((pvFieldsIntern.BestVeraendInantPart(6) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 7
            tByte = pvFieldsIntern.BestVeraendInantPart(7 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Seven integer and six fractional digits, the same split as fldlkbestandaltinanteil.
        pvFields.fldlkbestveraendinant = Decimal.Parse(helpstring.Insert(7, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        If ((pvFieldsIntern.BestVeraendInantPart(6) And &HF) = &HD) Then pvFields.fldlkbestveraendinant = Decimal.Negate(pvFields.fldlkbestveraendinant)

        ' Seven-byte field with 13 digits.
        helpstring = New System.Text.StringBuilder(7)
        tmp_Int = ((pvFieldsIntern.BestNeuInanteilPart(6) And &HF0) \ &H10)
        helpstring.Insert(0, tmp_Int)
        For Ix = 2 To 7
            tByte = pvFieldsIntern.BestNeuInanteilPart(7 - Ix)
            tmp_Int = (tByte And &HF)
            helpstring.Insert(0, tmp_Int)
            tmp_Int = ((tByte And &HF0) \ &H10)
            helpstring.Insert(0, tmp_Int)
        Next
        ' Seven integer and six fractional digits.
        pvFields.fldlkbestandneuinanteil = Decimal.Parse(helpstring.Insert(7, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        If ((pvFieldsIntern.BestNeuInanteilPart(6) And &HF) = &HD) Then pvFields.fldlkbestandneuinanteil = Decimal.Negate(pvFields.fldlkbestandneuinanteil)

        ' Last text field, under the same trimming rule as the others.
        If pvTrimStrings Then
            pvFields.fldfiller = CStr(New String(pvFieldsIntern.FillerText)).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerText)
        End If

    End Sub

End Class

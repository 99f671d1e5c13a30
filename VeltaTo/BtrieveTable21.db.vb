' Converts one record from the values in pvFields into the fixed-width raw members of
' pvFieldsIntern, then copies that structure to unmanaged memory at pPtr2. Numbers become packed
' decimal. Each value is formatted with a fixed count of decimals, reduced to its digits and
' packed two per byte from the right. The last byte holds the last digit and a sign nibble (C, or
' D after a leading minus), and any unused bytes in front are zero. Text is padded on the right
' with spaces to the field width and stored as a character array. Each field follows a _nullable
' member set to 0, and the copy to pPtr2 comes only after every member here is written.
Option Strict Off
Option Explicit On

Partial Public Class BtrieveTable21


#Region "DB-Handler"

    ''' <summary>
    ''' Call this only when pvFields already holds the values to store and pPtr2 points at memory
    ''' that already holds a valid instance of the pvFieldsIntern layout. The final StructureToPtr
    ''' call passes fDeleteOld as True, so it first frees what that memory refers to. Every numeric
    ''' field below repeats the same steps and differs only in source value, format, target array
    ''' and starting Length, so a change to the encoding has to be made in each copy.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' Length serves as the index of the next byte to fill, counting down from the byte just
        ' left of the sign byte, not as a length; it reaches -1 once every byte is written. i
        ' indexes the digit string f from its right end, val1 and tmp hold single digit values,
        ' and sg holds the sign nibble.
        Dim Length As Integer
        Dim val1 As Integer

        Dim f As String
        Dim sg As Integer
        Dim i As Integer
        Dim tmp As Integer
        ' F0 formats with no decimal places, so any fractional part is rounded away before
        ' packing. The sign has to be read here, before the filter below, because the filter
        ' strips the minus and would leave nothing to test.
        f = pvFields.Date.ToString("F0")
        ' Only a leading minus selects D. Zero and positive values get C, so 0 formats as "0" and
        ' is stored as 00 00 00 0C.
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        ' Walks the string from its end so that Remove at index i only shifts characters already
        ' checked; walking forward would skip the character after each removal. Only characters
        ' Cmmn_IsDigit accepts are kept, so the minus sign and a decimal separator are both
        ' dropped.
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 2
        ' The last digit goes into the high nibble of the last byte and the sign into its low
        ' nibble, so 305 ends in 5C. This byte is written even for a one-digit value, which is why
        ' the pairing below starts two digits from the end.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.DatumRaw(3) = sg + val1 * 16
        ' i points at the next digit still to pack, from the right. Each pass puts digit i in the
        ' low nibble and digit i-1 in the high nibble. The loop runs down to byte 0, so four
        ' bytes hold at most seven digits.
        i = f.Length - 2
        ' The loop needs two unpacked digits, hence i > 0, and a free byte. It packs from the
        ' low-order end, so when the field is full the leading digits are the ones left over:
        ' 12345678 is stored as 23 45 67 8C and reads back as 2345678.
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            ' &H10S is the Short literal 16, which shifts the left digit into the high nibble; two
            ' digits from 0 to 9 give a byte from 00 to 99 in hex.
            pvFieldsIntern.DatumRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        ' A single digit is left over when the digit count is even; it is written only while a
        ' byte is left. Digits beyond the field are dropped without notice: 1234567 is stored as
        ' 12 34 56 7C.
        If i >= 0 And Length >= 0 Then
            ' The leftover digit takes the low nibble and leaves the high nibble 0, exactly as a
            ' leading zero digit would.
            pvFieldsIntern.DatumRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        ' Fills every byte left of the highest digit with zero, Length being the next free index.
        ' Without it, whatever those bytes held before this call would stay in the record and be
        ' read as leading digits. For 305 in this four-byte field, bytes 0 and 1 are cleared,
        ' giving 00 00 30 5C.
        For Length = Length To 0 Step -1
            pvFieldsIntern.DatumRaw(Length) = 0
        Next Length

        ' Invoice number: six bytes, up to eleven digits. A negative example: -42 leaves "42" after
        ' the filter and is stored as 00 00 00 00 04 2D.
        f = pvFields.InvoiceNumber.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 4
        ' In every numeric block the starting Length is one below the index of the sign byte, so
        ' sign byte 5 with Length 4 makes this field six bytes. Changing a field's size means
        ' changing both numbers together.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.RenrRaw(5) = sg + val1 * 16
        i = f.Length - 2
        ' For -42, i starts at 0, so this loop does not run and the 4 is placed by the leftover
        ' step below.
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.RenrRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.RenrRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.RenrRaw(Length) = 0
        Next Length

        ' Four bytes and seven digits, same layout as the first field.
        f = pvFields.fldrzadatum.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 2
        ' With seven digits the pairing loop fills bytes 2, 1 and 0 and ends with both Length and
        ' i at -1, so neither the leftover step nor the zero fill writes anything.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.AdatumRaw(3) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.AdatumRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.AdatumRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.AdatumRaw(Length) = 0
        Next Length

        ' Six bytes, eleven digits. The first four fields take 4 + 6 + 4 + 6 = 20 bytes, the number
        ' in the first _nullable member name below.
        f = pvFields.ReferenceNumber.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 4
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        ' Eleven digits fit here: one beside the sign and five pairs in bytes 4 down to 0.
        pvFieldsIntern.AlfnrRaw(5) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.AlfnrRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.AlfnrRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.AlfnrRaw(Length) = 0
        Next Length

        ' Each _nullable member comes right before its field. The number in its name equals the
        ' bytes counted so far when each flag and each character takes one byte: 20, plus 1 for
        ' this flag and 8 for GakurzRaw, gives the 29 of the next one. This method writes 0 to
        ' every such member and no other value.
        pvFieldsIntern.z_020_rzgakurz_nullable = 0
        ' PadRight pads with spaces up to 8 characters and never shortens, so a longer GuestCode
        ' gives an array longer than 8 and an empty one gives eight spaces. A GuestCode of Nothing
        ' makes the call throw before anything is copied to pPtr2.
        pvFieldsIntern.GakurzRaw = pvFields.GuestCode.PadRight(8).ToCharArray

        pvFieldsIntern.z_029_rzanrede_nullable = 0
        ' The text fields below follow the same pattern with their own widths, and each width
        ' matches the gap between neighbouring _nullable numbers, here 29 + 1 + 30 = 60.
        pvFieldsIntern.AnredeRaw = pvFields.fldrzanrede.PadRight(30).ToCharArray

        pvFieldsIntern.z_060_rztitelname_nullable = 0
        ' Ninety characters, the widest text field here; 60 + 1 + 90 = 151, the number of the next
        ' flag.
        pvFieldsIntern.TitelnameRaw = pvFields.fldrztitelname.PadRight(90).ToCharArray

        pvFieldsIntern.z_151_rzname2_nullable = 0
        pvFieldsIntern.Name2Raw = pvFields.SecondName.PadRight(60).ToCharArray

        pvFieldsIntern.z_212_rzname3_nullable = 0
        pvFieldsIntern.Name3Raw = pvFields.ThirdName.PadRight(60).ToCharArray

        pvFieldsIntern.z_273_rzstr_nullable = 0
        pvFieldsIntern.StrRaw = pvFields.Street.PadRight(60).ToCharArray

        pvFieldsIntern.z_334_rzstr2_nullable = 0
        pvFieldsIntern.Str2Raw = pvFields.AddressLine2.PadRight(60).ToCharArray

        pvFieldsIntern.z_395_rzpostfach_nullable = 0
        pvFieldsIntern.PostfachRaw = pvFields.fldrzpostfach.PadRight(60).ToCharArray

        pvFieldsIntern.z_456_rzplzort_nullable = 0
        pvFieldsIntern.PlzortRaw = pvFields.ZipCity.PadRight(30).ToCharArray

        pvFieldsIntern.z_487_rzstaat_nullable = 0
        ' Three characters; 487 + 1 + 3 = 491.
        pvFieldsIntern.StaatRaw = pvFields.Country.PadRight(3).ToCharArray

        pvFieldsIntern.z_491_rzuid_nullable = 0
        pvFieldsIntern.UidRaw = pvFields.VatId.PadRight(20).ToCharArray

        pvFieldsIntern.z_512_rzemail_nullable = 0
        pvFieldsIntern.EmailRaw = pvFields.fldrzemail.PadRight(50).ToCharArray

        pvFieldsIntern.z_563_rzgakundennr_nullable = 0
        pvFieldsIntern.GakundennrRaw = pvFields.GuestNumber.PadRight(20).ToCharArray

        pvFieldsIntern.z_584_rztextzinr_nullable = 0
        ' Eleven characters; 584 + 1 + 11 = 596 leads to the first field after the text block that
        ' carries an implied decimal.
        pvFieldsIntern.TextzinrRaw = pvFields.InterestText.PadRight(11).ToCharArray

        pvFieldsIntern.z_596_rzzinrmitkomma_nullable = 0
        ' F1 keeps one decimal, which the filter turns into an implied decimal. For example, 3.5
        ' becomes "35" and is stored as 00 03 5C. Three bytes hold five digits, four of them
        ' before the implied point.
        f = pvFields.InterestRate.ToString("F1")
        ' F1 rounds to one decimal before the filter, so 3.46 is stored as 3.5, that is 00 03 5C.
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 1
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        ' Sign byte at index 2 with Length 1 makes three bytes; 600 - 596 - 1 = 3 agrees with the
        ' flag numbers.
        pvFieldsIntern.ZinrmitkommaRaw(2) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ZinrmitkommaRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ZinrmitkommaRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ZinrmitkommaRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_600_rzzisaldo_nullable = 0
        ' F2 gives two implied decimals in five bytes, nine digits in all. Example: -1234.5
        ' formats as "-1234.50" and is stored as 00 01 23 45 0D.
        f = pvFields.fldrzzisaldo.ToString("F2")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 3
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        ' Sign byte 4 with Length 3 makes five bytes; 606 - 600 - 1 = 5 agrees with the flag
        ' numbers.
        pvFieldsIntern.ZisaldoRaw(4) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ZisaldoRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ZisaldoRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ZisaldoRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_606_rzzibelegnr_nullable = 0
        ' Four bytes, seven digits.
        f = pvFields.InterestDocumentNo.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 2
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.ZibelegnrRaw(3) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ZibelegnrRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ZibelegnrRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ZibelegnrRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_611_rzziganr_nullable = 0
        ' Text again, 20 characters: 611 + 1 + 20 = 632.
        pvFieldsIntern.ZiganrRaw = pvFields.InterestAccountNo.PadRight(20).ToCharArray

        pvFieldsIntern.z_632_rzretr_nullable = 0
        pvFieldsIntern.RetrRaw = pvFields.fldrzretr.PadRight(6).ToCharArray

        pvFieldsIntern.z_639_rztibez_nullable = 0
        pvFieldsIntern.TibezRaw = pvFields.TextDescription.PadRight(30).ToCharArray

        pvFieldsIntern.z_670_rztextdatumkurz_nullable = 0
        pvFieldsIntern.TextdatumkurzRaw = pvFields.ShortDateText.PadRight(8).ToCharArray

        pvFieldsIntern.z_679_rztextdatumlang_nullable = 0
        pvFieldsIntern.TextdatumlangRaw = pvFields.fldrztextdatumlang.PadRight(20).ToCharArray

        pvFieldsIntern.z_700_rztextuhrzeit_nullable = 0
        pvFieldsIntern.TextuhrzeitRaw = pvFields.TimeText.PadRight(5).ToCharArray

        pvFieldsIntern.z_706_rzbd_nullable = 0
        ' BdRaw and Bd2Raw are both two characters wide: 706 + 1 + 2 = 709 and 709 + 1 + 2 = 712.
        pvFieldsIntern.BdRaw = pvFields.BookingDate.PadRight(2).ToCharArray

        pvFieldsIntern.z_709_rzbd2_nullable = 0
        pvFieldsIntern.Bd2Raw = pvFields.BookingDateAlt.PadRight(2).ToCharArray

        pvFieldsIntern.z_712_rzbdname_nullable = 0
        pvFieldsIntern.BdnameRaw = pvFields.BookingDateName.PadRight(30).ToCharArray

        ' 743 + 1 + 1 = 745, so the packed field after this flag is a single byte; the next five
        ' flags step by two in the same way.
        pvFieldsIntern.z_743_rzrundungsdiffvorh_nullable = 0
        f = pvFields.RoundingDiffBefore.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = -1
        ' Single-byte field. Length starts at -1, so neither the pairing loop nor the zero fill
        ' runs, and the one byte holds the sign and one digit. A value with two or more digits
        ' skips the leftover step, Length being -1, so only its last digit is kept.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        ' A one-digit value is stored whole, sign included: -1 becomes 1D and 4 becomes 4C.
        pvFieldsIntern.RundungsdiffvorhRaw(0) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.RundungsdiffvorhRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.RundungsdiffvorhRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        ' Length is already -1 here, so this loop writes nothing for a one-byte field.
        For Length = Length To 0 Step -1
            pvFieldsIntern.RundungsdiffvorhRaw(Length) = 0
        Next Length


        ' Same one-byte layout: one digit beside the sign nibble.
        pvFieldsIntern.z_745_rzstorno_nullable = 0
        f = pvFields.Cancellation.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = -1
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.StornoRaw(0) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.StornoRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.StornoRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.StornoRaw(Length) = 0
        Next Length

        ' One byte again. With F0 any fraction of NetAmount is rounded away first, so the stored
        ' digit is the last digit of the rounded value.
        pvFieldsIntern.z_747_rznotba_nullable = 0
        f = pvFields.NetAmount.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = -1
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.NotbaRaw(0) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.NotbaRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.NotbaRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.NotbaRaw(Length) = 0
        Next Length

        ' One byte, the same layout as the two fields above.
        pvFieldsIntern.z_749_rzbaohnemwst_nullable = 0
        f = pvFields.AmountExclVat.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = -1
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.BaohnemwstRaw(0) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.BaohnemwstRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.BaohnemwstRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.BaohnemwstRaw(Length) = 0
        Next Length

        ' Fourth one-byte packed field in a row; the flags at 745, 747, 749 and 751 each cover a
        ' flag plus one byte.
        pvFieldsIntern.z_751_rzfibuverbucht_nullable = 0
        f = pvFields.fldrzfibuverbucht.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = -1
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.FibuverbuchtRaw(0) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.FibuverbuchtRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.FibuverbuchtRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.FibuverbuchtRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_753_rzhotelverbucht_nullable = 0
        ' PadRight(1) turns an empty string into one space; a longer string keeps its full length,
        ' as PadRight never cuts.
        pvFieldsIntern.HotelverbuchtRaw = pvFields.fldrzhotelverbucht.PadRight(1).ToCharArray

        pvFieldsIntern.z_755_rzreart_nullable = 0
        pvFieldsIntern.ReartRaw = pvFields.fldrzreart.PadRight(1).ToCharArray

        pvFieldsIntern.z_757_rzzahlungsdatum_nullable = 0
        f = pvFields.PaymentDate.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 2
        ' Four bytes, seven digits, same as the first field.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.ZahlungsdatumRaw(3) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ZahlungsdatumRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ZahlungsdatumRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ZahlungsdatumRaw(Length) = 0
        Next Length

        ' The flag numbers 757, 762, 766, 772 and 775 give the packed sizes 4, 3, 5 and 2 of the
        ' four fields that follow 757 in turn.
        pvFieldsIntern.z_762_rzanzg_nullable = 0
        f = pvFields.GuestCount.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 1
        ' Three bytes, five digits.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        ' Five digits fill the three bytes exactly, 12345 giving 12 34 5C, while 123456 would keep
        ' only 23 45 6C.
        pvFieldsIntern.AnzgRaw(2) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.AnzgRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.AnzgRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.AnzgRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_766_rzgakonto_nullable = 0
        f = pvFields.GlAccount.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 3
        ' Five bytes, nine digits.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        ' A value of 8400 is stored as 00 00 08 40 0C: 0C from the last digit and sign, 40 from
        ' the pair, 08 from the leftover digit and two zero bytes in front.
        pvFieldsIntern.GakontoRaw(4) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.GakontoRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.GakontoRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.GakontoRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_772_rzwsnr_nullable = 0
        f = pvFields.WorkstationNo.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 0
        ' Two-byte field. Length starts at 0, so the loop runs at most once. Byte 1 takes the last
        ' digit and the sign, and byte 0 the digits before it. Three digits fit and higher ones are
        ' dropped, so 123 is stored as 12 3C.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        ' A fourth digit is lost: 4567 is stored as 56 7C, and a single digit 7 as 00 7C after the
        ' zero fill.
        pvFieldsIntern.WsnrRaw(1) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.WsnrRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.WsnrRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.WsnrRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_775_rzwsbez_nullable = 0
        ' Thirty characters; 775 + 1 + 30 = 806.
        pvFieldsIntern.WsbezRaw = pvFields.WorkstationName.PadRight(30).ToCharArray

        pvFieldsIntern.z_806_rzbebez_nullable = 0
        pvFieldsIntern.BebezRaw = pvFields.ServiceName.PadRight(30).ToCharArray

        pvFieldsIntern.z_837_rznamemanuell_nullable = 0
        ' Eight characters, ending this text run at 846, where the nine-byte decimal field begins.
        pvFieldsIntern.NamemanuellRaw = pvFields.fldrznamemanuell.PadRight(8).ToCharArray

        pvFieldsIntern.z_846_rztinr_nullable = 0
        ' F2 again, two implied decimals: 123.45 is packed as the digits 12345. Nine bytes hold
        ' seventeen digits.
        f = pvFields.TransactionNo.ToString("F2")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 7
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        ' Nine bytes: sign byte 8, with pairs from Length 7 down to 0.
        pvFieldsIntern.TinrRaw(8) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.TinrRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.TinrRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        ' For 123.45 only bytes 6 to 8 carry digits, as 12 34 5C, so this clears bytes 0 to 5.
        For Length = Length To 0 Step -1
            pvFieldsIntern.TinrRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_856_rztinrvorumbuintern_nullable = 0
        ' Same nine-byte, two-decimal layout as TinrRaw above; 856 + 1 + 9 = 866.
        f = pvFields.fldrztinrvorumbuintern.ToString("F2")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 7
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.TinrvorumbuinternRaw(8) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.TinrvorumbuinternRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.TinrvorumbuinternRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.TinrvorumbuinternRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_866_rztextduplikat_nullable = 0
        ' First of four text fields with widths 20, 30, 16 and 18, which move the flag numbers
        ' from 866 through 887, 918 and 935 to 954.
        pvFieldsIntern.TextduplikatRaw = pvFields.DuplicateText.PadRight(20).ToCharArray

        pvFieldsIntern.z_887_rzsalecodehks_nullable = 0
        pvFieldsIntern.SalecodehksRaw = pvFields.fldrzsalecodehks.PadRight(30).ToCharArray

        pvFieldsIntern.z_918_rzchippersonalnr_nullable = 0
        pvFieldsIntern.ChippersonalnrRaw = pvFields.ChipPersonnelNo.PadRight(16).ToCharArray

        pvFieldsIntern.z_935_rzchipuniqueid_nullable = 0
        pvFieldsIntern.ChipuniqueidRaw = pvFields.ChipUniqueId.PadRight(18).ToCharArray

        pvFieldsIntern.z_954_rzchipbenutzernr_nullable = 0
        ' Ten bytes, nineteen digits.
        f = pvFields.ChipUserNo.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 8
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        ' Ten bytes hold nineteen digits, one beside the sign and nine pairs; 965 - 954 - 1 = 10
        ' agrees with the flag numbers.
        pvFieldsIntern.ChipbenutzernrRaw(9) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ChipbenutzernrRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ChipbenutzernrRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ChipbenutzernrRaw(Length) = 0
        Next Length

        ' The flags at 965, 968, 971 and 974 show three two-byte packed fields in a row, each
        ' holding at most three digits.
        pvFieldsIntern.z_965_rzchipbenutzerkat_nullable = 0
        f = pvFields.ChipUserCategory.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 0
        ' Two bytes, at most three digits, as for WsnrRaw.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.ChipbenutzerkatRaw(1) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ChipbenutzerkatRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ChipbenutzerkatRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ChipbenutzerkatRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_968_rzchipkostenstnr_nullable = 0
        f = pvFields.ChipCostCenterNo.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 0
        ' Two bytes, at most three digits.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.ChipkostenstnrRaw(1) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ChipkostenstnrRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ChipkostenstnrRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ChipkostenstnrRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_971_rzchippreiskat_nullable = 0
        f = pvFields.ChipPriceCategory.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 0
        ' Two bytes, at most three digits.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.ChippreiskatRaw(1) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ChippreiskatRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ChippreiskatRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ChippreiskatRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_974_rzchipsub_nullable = 0
        f = pvFields.ChipSub1.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 1
        ' Three bytes, five digits; the next two fields use the same size.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.ChipsubRaw(2) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ChipsubRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ChipsubRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ChipsubRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_978_rzchipsub2_nullable = 0
        ' Same three-byte layout as ChipsubRaw; 978 + 1 + 3 = 982.
        f = pvFields.ChipSub2.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 1
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.Chipsub2Raw(2) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.Chipsub2Raw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.Chipsub2Raw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.Chipsub2Raw(Length) = 0
        Next Length

        pvFieldsIntern.z_982_rzchipsub3_nullable = 0
        ' Third three-byte field in a row; 982 + 1 + 3 = 986 leads to the first three-decimal
        ' field.
        f = pvFields.ChipSub3.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 1
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.Chipsub3Raw(2) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.Chipsub3Raw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.Chipsub3Raw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.Chipsub3Raw(Length) = 0
        Next Length

        pvFieldsIntern.z_986_rzchipbetrvor_nullable = 0
        ' F3 gives three implied decimals in six bytes, eleven digits in all, so at most eight remain
        ' for the integer part. Example: 12.5 becomes "12.500" and is packed as 12500.
        f = pvFields.ChipAmountBefore.ToString("F3")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 4
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        ' For 12.5 the digits 12500 fill bytes 3 to 5 as 12 50 0C, and bytes 0 to 2 are zeroed.
        pvFieldsIntern.ChipbetrvorRaw(5) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ChipbetrvorRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ChipbetrvorRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ChipbetrvorRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_993_rzchipbetrnach_nullable = 0
        ' Same six-byte, three-decimal layout; a value with more than three decimals is rounded to
        ' three by the format before packing.
        f = pvFields.ChipAmountAfter.ToString("F3")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 4
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.ChipbetrnachRaw(5) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ChipbetrnachRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ChipbetrnachRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ChipbetrnachRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_1000_rzchipabbuchungsart_nullable = 0
        ' One byte: only the last digit and the sign; 1000 + 1 + 1 = 1002.
        f = pvFields.ChipDebitType.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = -1
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.ChipabbuchungsartRaw(0) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ChipabbuchungsartRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ChipabbuchungsartRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ChipabbuchungsartRaw(Length) = 0
        Next Length

        ' The flags at 1002, 1007, 1012 and 1017 give four bytes to each of the next three packed
        ' fields.
        pvFieldsIntern.z_1002_rzanzrepositionen_nullable = 0
        f = pvFields.fldrzanzrepositionen.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 2
        ' Four bytes, seven digits; the next two fields use the same size.
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.AnzrepositionenRaw(3) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.AnzrepositionenRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.AnzrepositionenRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.AnzrepositionenRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_1007_rzanzreposkueche_nullable = 0
        ' Same four-byte, seven-digit layout as AnzrepositionenRaw.
        f = pvFields.fldrzanzreposkueche.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 2
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.AnzreposkuecheRaw(3) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.AnzreposkuecheRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.AnzreposkuecheRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.AnzreposkuecheRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_1012_rzanzreposgetraenke_nullable = 0
        f = pvFields.fldrzanzreposgetraenke.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = 2
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.AnzreposgetraenkeRaw(3) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.AnzreposgetraenkeRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.AnzreposgetraenkeRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.AnzreposgetraenkeRaw(Length) = 0
        Next Length

        pvFieldsIntern.z_1017_rzexportmarketing_nullable = 0
        ' One byte, the last packed field before the filler; 1017 + 1 + 1 = 1019.
        f = pvFields.fldrzexportmarketing.ToString("F0")
        If f.Chars(0) = "-" Then
            sg = &HD
        Else
            sg = &HC
        End If
        For i = f.Length - 1 To 0 Step -1
            If Not (lybtrcom.Translate.Cmmn_IsDigit(f.Chars(i))) Then
                f = f.Remove(i, 1) 'Ungültige Zeichen löschen
            End If
        Next i
        'SignDigit
        Length = -1
        val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(f.Length - 1))
        pvFieldsIntern.ExportmarketingRaw(0) = sg + val1 * 16
        i = f.Length - 2
        Do While i > 0 And Length >= 0
            tmp = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            val1 = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i - 1))
            pvFieldsIntern.ExportmarketingRaw(Length) = tmp + val1 * &H10S
            Length = Length - 1
            i = i - 2
        Loop
        If i >= 0 And Length >= 0 Then
            pvFieldsIntern.ExportmarketingRaw(Length) = lybtrcom.Translate.Cmmn_ChrToInt(f.Chars(i))
            Length = Length - 1
        End If

        For Length = Length To 0 Step -1
            pvFieldsIntern.ExportmarketingRaw(Length) = 0
        Next Length

        ' 1019 + 1 + 98 = 1118, where the count in the names would continue after the filler.
        pvFieldsIntern.z_1019_filler_nullable = 0
        ' fldfiller is padded like any other text, so an empty value yields 98 spaces.
        pvFieldsIntern.FillerRaw = pvFields.fldfiller.PadRight(98).ToCharArray

        ' Copies the finished pvFieldsIntern into the memory at pPtr2, so it has to stay last:
        ' changes to pvFieldsIntern after this call do not reach that memory. With fDeleteOld set
        ' to True, the marshaler first frees what the old contents there refer to, which is why
        ' pPtr2 must already hold a valid instance.
        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub


#End Region


End Class

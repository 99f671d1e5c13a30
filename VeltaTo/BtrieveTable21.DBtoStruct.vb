' Converts one raw record, reached through an unmanaged pointer, into the typed values held in
' pvFields. Marshal.PtrToStructure first copies the record into pvFieldsIntern using the
' FieldsClass_priv layout, and every later step reads that copy, so the copy has to come first.
' Numeric fields are packed BCD byte arrays: the method rebuilds them digit by digit into a string
' and hands that string to Decimal.Parse. The sign comes from the low nibble of each field's last
' byte, and some fields get the culture's decimal separator inserted at a fixed offset.
' Character-array fields become strings, trimmed only when the class flag pvTrimStrings is set.
Imports System.Globalization
Imports System.Runtime.InteropServices

Partial Public Class BtrieveTable21

#Region "Methods"
    ''' <summary>
    ''' Structure Pointer to internal Field-Structure
    ''' Do mapping from DB 
    ''' </summary>
    ''' <param name="pPtr1">Ptr to Field Structure</param>
    ''' <param name="pDBL">DBL from DB</param>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' The whole marshalled size of FieldsClass_priv is read from pPtr1, so the pointer must
        ' address a buffer at least that large and laid out the same way. The copy is stored in
        ' the class field pvFieldsIntern, and every decode below reads that copy rather than the
        ' unmanaged memory.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        ' i counts bytes in the BCD loops, j holds the byte being split, b1 holds one nibble or
        ' the sign, and sb collects the digit text of one field. All four are reused field after
        ' field, and each numeric block starts with a new StringBuilder so no digits carry over.
        Dim i As Integer
        Dim j As Integer
        Dim sb As Text.StringBuilder
        Dim b1 As Integer
        ' Inside this block a leading dot reads a raw member of pvFieldsIntern, while every
        ' decoded result is written to pvFields.
        With pvFieldsIntern
            '.DatumRaw
            'Mapping for rzdatum : decimal[16.8]
            sb = New Text.StringBuilder(4)
            'for PKeys(0) : koversS -> references to Key field datum Packed BCD
            b1 = .DatumRaw(3)
            ' The last byte of a packed BCD field holds the final digit in its upper four bits and
            ' the sign in its lower four. Masking with BCDHOB and dividing by 16 moves the upper
            ' bits down to a 0 to 15 value; the Double from / is implicitly converted back to
            ' Integer.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            ' Inserting at index 0 builds the text from right to left, so the first digit found
            ' ends up as the last character. A nibble of 10 to 15 would be inserted as its
            ' two-character decimal text.
            sb.Insert(0, b1)
            ' The loop walks bytes 2, 1 and 0, and each byte adds its low digit and then its high
            ' digit in front. Example: bytes 00 12 34 5s give "5", then "45", "345", "2345",
            ' "12345", "012345" and finally "0012345", so 4 bytes yield 7 digits.
            For i = 2 To 4
                j = .DatumRaw(4 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' No separator is inserted, so the text parses as a whole number and leading zeros
            ' drop out: "0012345" becomes 12345. Decimal.Parse uses the current culture, but plain
            ' digits read the same in every culture.
            pvFields.[Date] = Decimal.Parse(sb.ToString)
            ' The last byte is read again to get its low nibble, which is the sign.
            b1 = .DatumRaw(3)
            b1 = b1 And BTRCONST.BCDLOB
            ' Only an exact match with MINUSBCD makes the value negative; any other sign nibble
            ' leaves it positive.
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.[Date] = -pvFields.[Date]
            End If
            '.RenrRaw
            'Mapping for rzrenr : decimal[16.0]
            sb = New Text.StringBuilder(6)
            'for PKeys(0) : koversS -> references to Key field renr Packed BCD
            b1 = .RenrRaw(5)
            ' RenrRaw has 6 bytes. Byte 5 supplies the last digit and the sign, which gives 11
            ' digits in all.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            ' The bytes are taken from index 4 down to 0, two digits each, in front of the digit
            ' from byte 5.
            For i = 2 To 6
                j = .RenrRaw(6 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' With no separator the 11 digits give a whole number, for example "00000004711" gives
            ' 4711.
            pvFields.InvoiceNumber = Decimal.Parse(sb.ToString)
            b1 = .RenrRaw(5)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.InvoiceNumber = -pvFields.InvoiceNumber
            End If
            '.AdatumRaw
            'Mapping for rzadatum : decimal[16.8]
            sb = New Text.StringBuilder(4)
            'for PKeys(0) : koversS -> references to Key field datum Packed BCD
            b1 = .AdatumRaw(3)
            ' AdatumRaw uses the same 4-byte, 7-digit layout as DatumRaw, with byte 3 carrying the
            ' last digit and the sign.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 4
                j = .AdatumRaw(4 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The value is parsed as a whole number with no separator inserted.
            pvFields.fldrzadatum = Decimal.Parse(sb.ToString)
            b1 = .AdatumRaw(3)
            b1 = b1 And BTRCONST.BCDLOB
            ' The sign is applied after parsing, so the digit text itself never carries a minus
            ' sign.
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.fldrzadatum = -pvFields.fldrzadatum
            End If
            '.AlfnrRaw
            'Mapping for rzalfnr : decimal[16.0]
            sb = New Text.StringBuilder(6)
            'for PKeys(0) : koversS -> references to Key field renr Packed BCD
            b1 = .AlfnrRaw(5)
            ' AlfnrRaw uses the same 6-byte, 11-digit layout as RenrRaw.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 6
                j = .AlfnrRaw(6 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' Parsed as a whole number, then negated below if the sign nibble of byte 5 matches
            ' MINUSBCD.
            pvFields.ReferenceNumber = Decimal.Parse(sb.ToString)
            b1 = .AlfnrRaw(5)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.ReferenceNumber = -pvFields.ReferenceNumber
            End If
            '.GakurzRaw
            'Mapping for rzgakurz : string[7]
            If pvTrimStrings Then
                ' New String takes every character of the fixed-length array, padding included.
                ' Trim removes leading and trailing whitespace only, so NUL characters stay,
                ' because they do not count as whitespace.
                pvFields.GuestCode = New String(.GakurzRaw).Trim
            Else
                ' Without trimming, the string is as long as the raw array and keeps its padding,
                ' which matters for callers that compare it with padded values.
                pvFields.GuestCode = New String(.GakurzRaw)
            End If
            '.AnredeRaw
            'Mapping for rzanrede : string[31]
            If pvTrimStrings Then
                ' Each text field follows the same pattern: the raw array becomes a string, and
                ' pvTrimStrings alone decides whether padding is stripped.
                pvFields.fldrzanrede = New String(.AnredeRaw).Trim
            Else
                pvFields.fldrzanrede = New String(.AnredeRaw)
            End If
            '.TitelnameRaw
            'Mapping for rztitelname : string[91]
            If pvTrimStrings Then
                pvFields.fldrztitelname = New String(.TitelnameRaw).Trim
            Else
                pvFields.fldrztitelname = New String(.TitelnameRaw)
            End If
            '.Name2Raw
            'Mapping for rzname2 : string[61]
            If pvTrimStrings Then
                pvFields.SecondName = New String(.Name2Raw).Trim
            Else
                pvFields.SecondName = New String(.Name2Raw)
            End If
            '.Name3Raw
            'Mapping for rzname3 : string[61]
            If pvTrimStrings Then
                pvFields.ThirdName = New String(.Name3Raw).Trim
            Else
                pvFields.ThirdName = New String(.Name3Raw)
            End If
            '.StrRaw
            'Mapping for rzstr : string[61]
            If pvTrimStrings Then
                ' Trimming also removes leading spaces, so text that was indented in the record
                ' loses that indentation when pvTrimStrings is set.
                pvFields.Street = New String(.StrRaw).Trim
            Else
                pvFields.Street = New String(.StrRaw)
            End If
            '.Str2Raw
            'Mapping for rzstr2 : string[61]
            If pvTrimStrings Then
                pvFields.AddressLine2 = New String(.Str2Raw).Trim
            Else
                pvFields.AddressLine2 = New String(.Str2Raw)
            End If
            '.PostfachRaw
            'Mapping for rzpostfach : string[11]
            If pvTrimStrings Then
                pvFields.fldrzpostfach = New String(.PostfachRaw).Trim
            Else
                pvFields.fldrzpostfach = New String(.PostfachRaw)
            End If
            '.PlzortRaw
            'Mapping for rzplzort : string[31]
            If pvTrimStrings Then
                pvFields.ZipCity = New String(.PlzortRaw).Trim
            Else
                pvFields.ZipCity = New String(.PlzortRaw)
            End If
            '.StaatRaw
            'Mapping for rzstaat : string[5]
            If pvTrimStrings Then
                ' A short code field like this one can trim down to an empty string when its array
                ' holds only spaces.
                pvFields.Country = New String(.StaatRaw).Trim
            Else
                pvFields.Country = New String(.StaatRaw)
            End If
            '.UidRaw
            'Mapping for rzuid : string[21]
            If pvTrimStrings Then
                pvFields.VatId = New String(.UidRaw).Trim
            Else
                pvFields.VatId = New String(.UidRaw)
            End If
            '.EmailRaw
            'Mapping for rzemail : string[51]
            If pvTrimStrings Then
                pvFields.fldrzemail = New String(.EmailRaw).Trim
            Else
                pvFields.fldrzemail = New String(.EmailRaw)
            End If
            '.GakundennrRaw
            'Mapping for rzgakundennr : string[21]
            If pvTrimStrings Then
                ' The number text is kept as a string, so leading zeros inside it survive; only
                ' whitespace at either end is affected by Trim.
                pvFields.GuestNumber = New String(.GakundennrRaw).Trim
            Else
                pvFields.GuestNumber = New String(.GakundennrRaw)
            End If
            '.TextzinrRaw
            'Mapping for rztextzinr : string[11]
            If pvTrimStrings Then
                pvFields.InterestText = New String(.TextzinrRaw).Trim
            Else
                pvFields.InterestText = New String(.TextzinrRaw)
            End If
            '.ZinrmitkommaRaw
            'Mapping for rzzinrmitkomma : decimal[4.2]
            sb = New Text.StringBuilder(3)
            'for PKeys(0) : koversS -> references to Key field ZiNr Packed BCD
            b1 = .ZinrmitkommaRaw(2)
            ' ZinrmitkommaRaw has 3 bytes. The high nibble of byte 2 is the last digit and its low
            ' nibble is the sign.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            ' The loop runs for bytes 1 and 0, which gives 5 digits in all.
            For i = 2 To 3
                j = .ZinrmitkommaRaw(3 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The separator goes in at index 4 of the 5-digit text, leaving one digit after it:
            ' "01234" becomes "0123,4" or "0123.4", depending on culture, and parses as 123.4.
            ' Taking the separator from NumberFormatInfo.CurrentInfo matches the culture
            ' Decimal.Parse reads with. A literal "." would be taken as a group separator in
            ' cultures that use ",".
            pvFields.InterestRate = Decimal.Parse(sb.Insert(4, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
            b1 = .ZinrmitkommaRaw(2)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.InterestRate = -pvFields.InterestRate
            End If
            '.ZisaldoRaw
            'Mapping for rzzisaldo : decimal[8.2]
            sb = New Text.StringBuilder(5)
            'for PKeys(0) : koversS -> references to Key field ZiSaldo Packed BCD
            b1 = .ZisaldoRaw(4)
            ' ZisaldoRaw has 5 bytes, so it yields 9 digits, with byte 4 carrying the last digit
            ' and the sign.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 5
                j = .ZisaldoRaw(5 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The separator is inserted at index 7 of the 9 digits, leaving two after it:
            ' "000012345" becomes "0000123.45" and parses as 123.45. The insert comes after all
            ' digits are in place, because the offset counts from the left of the finished text.
            pvFields.fldrzzisaldo = Decimal.Parse(sb.Insert(7, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
            b1 = .ZisaldoRaw(4)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.fldrzzisaldo = -pvFields.fldrzzisaldo
            End If
            '.ZibelegnrRaw
            'Mapping for rzzibelegnr : decimal[16.0]
            sb = New Text.StringBuilder(4)
            'for PKeys(0) : koversS -> references to Key field ZiBelegNr Packed BCD
            b1 = .ZibelegnrRaw(3)
            ' ZibelegnrRaw has 4 bytes, so it yields 7 digits, the same as the date fields above.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 4
                j = .ZibelegnrRaw(4 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The 7 digits are parsed as a whole number, with no separator.
            pvFields.InterestDocumentNo = Decimal.Parse(sb.ToString)
            b1 = .ZibelegnrRaw(3)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.InterestDocumentNo = -pvFields.InterestDocumentNo
            End If
            '.ZiganrRaw
            'Mapping for rzziganr : string[21]
            If pvTrimStrings Then
                ' The account number stays text, so any letters or leading zeros it holds are kept
                ' as stored.
                pvFields.InterestAccountNo = New String(.ZiganrRaw).Trim
            Else
                pvFields.InterestAccountNo = New String(.ZiganrRaw)
            End If
            '.RetrRaw
            'Mapping for rzretr : string[7]
            If pvTrimStrings Then
                pvFields.fldrzretr = New String(.RetrRaw).Trim
            Else
                pvFields.fldrzretr = New String(.RetrRaw)
            End If
            '.TibezRaw
            'Mapping for rztibez : string[31]
            If pvTrimStrings Then
                pvFields.TextDescription = New String(.TibezRaw).Trim
            Else
                pvFields.TextDescription = New String(.TibezRaw)
            End If
            '.TextdatumkurzRaw
            'Mapping for rztextdatumkurz : string[8]
            If pvTrimStrings Then
                pvFields.ShortDateText = New String(.TextdatumkurzRaw).Trim
            Else
                pvFields.ShortDateText = New String(.TextdatumkurzRaw)
            End If
            '.TextdatumlangRaw
            'Mapping for rztextdatumlang : string[20]
            If pvTrimStrings Then
                pvFields.fldrztextdatumlang = New String(.TextdatumlangRaw).Trim
            Else
                pvFields.fldrztextdatumlang = New String(.TextdatumlangRaw)
            End If
            '.TextuhrzeitRaw
            'Mapping for rztextuhrzeit : string[5]
            If pvTrimStrings Then
                pvFields.TimeText = New String(.TextuhrzeitRaw).Trim
            Else
                pvFields.TimeText = New String(.TextuhrzeitRaw)
            End If
            '.BdRaw
            'Mapping for rzbd : string[2]
            If pvTrimStrings Then
                ' This two-character field becomes a string of length 2, or shorter after
                ' trimming.
                pvFields.BookingDate = New String(.BdRaw).Trim
            Else
                pvFields.BookingDate = New String(.BdRaw)
            End If
            '.Bd2Raw
            'Mapping for rzbd2 : string[2]
            If pvTrimStrings Then
                pvFields.BookingDateAlt = New String(.Bd2Raw).Trim
            Else
                pvFields.BookingDateAlt = New String(.Bd2Raw)
            End If
            '.BdnameRaw
            'Mapping for rzbdname : string[31]
            If pvTrimStrings Then
                pvFields.BookingDateName = New String(.BdnameRaw).Trim
            Else
                pvFields.BookingDateName = New String(.BdnameRaw)
            End If
            '.RundungsdiffvorhRaw
            'Mapping for rzrundungsdiffvorh : integer[2.0]
            sb = New Text.StringBuilder(1)
            'for PKeys(0) : koversS -> references to Key field RundungsDiffVorh Packed BCD
            b1 = .RundungsdiffvorhRaw(0)
            ' RundungsdiffvorhRaw is a single byte: its high nibble is the only digit and its low
            ' nibble the sign.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            ' Because the start value 2 is above the end value 1, this loop body never runs, so
            ' the text is one digit long.
            For i = 2 To 1
                j = .RundungsdiffvorhRaw(1 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The single digit parses to a value from 0 to 9, then the sign below may negate it.
            pvFields.RoundingDiffBefore = Decimal.Parse(sb.ToString)
            b1 = .RundungsdiffvorhRaw(0)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.RoundingDiffBefore = -pvFields.RoundingDiffBefore
            End If
            '.StornoRaw
            'Mapping for rzstorno : integer[2.0]
            sb = New Text.StringBuilder(1)
            'for PKeys(0) : koversS -> references to Key field Storno Packed BCD
            b1 = .StornoRaw(0)
            ' StornoRaw uses the same one-byte, one-digit layout, so the loop below does nothing.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 1
                j = .StornoRaw(1 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The result is a single digit with an optional minus sign, stored as a Decimal.
            pvFields.Cancellation = Decimal.Parse(sb.ToString)
            b1 = .StornoRaw(0)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.Cancellation = -pvFields.Cancellation
            End If
            '.NotbaRaw
            'Mapping for rznotba : integer[2.0]
            sb = New Text.StringBuilder(1)
            'for PKeys(0) : koversS -> references to Key field NotBA Packed BCD
            b1 = .NotbaRaw(0)
            ' NotbaRaw is another one-byte field: one digit from the high nibble, the sign from
            ' the low nibble.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 1
                j = .NotbaRaw(1 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.NetAmount = Decimal.Parse(sb.ToString)
            b1 = .NotbaRaw(0)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.NetAmount = -pvFields.NetAmount
            End If
            '.BaohnemwstRaw
            'Mapping for rzbaohnemwst : integer[2.0]
            sb = New Text.StringBuilder(1)
            'for PKeys(0) : koversS -> references to Key field BAOhneMWST Packed BCD
            b1 = .BaohnemwstRaw(0)
            ' BaohnemwstRaw follows the same one-byte layout; only the high nibble contributes a
            ' digit.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 1
                j = .BaohnemwstRaw(1 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.AmountExclVat = Decimal.Parse(sb.ToString)
            b1 = .BaohnemwstRaw(0)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.AmountExclVat = -pvFields.AmountExclVat
            End If
            '.FibuverbuchtRaw
            'Mapping for rzfibuverbucht : integer[2.0]
            sb = New Text.StringBuilder(1)
            'for PKeys(0) : koversS -> references to Key field FibuVerbucht Packed BCD
            b1 = .FibuverbuchtRaw(0)
            ' FibuverbuchtRaw is one byte, so the loop is skipped and a single digit is parsed.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 1
                j = .FibuverbuchtRaw(1 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.fldrzfibuverbucht = Decimal.Parse(sb.ToString)
            b1 = .FibuverbuchtRaw(0)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.fldrzfibuverbucht = -pvFields.fldrzfibuverbucht
            End If
            '.HotelverbuchtRaw
            'Mapping for rzhotelverbucht : string[1]
            If pvTrimStrings Then
                ' A one-character field; with trimming on, a blank character becomes an empty
                ' string.
                pvFields.fldrzhotelverbucht = New String(.HotelverbuchtRaw).Trim
            Else
                pvFields.fldrzhotelverbucht = New String(.HotelverbuchtRaw)
            End If
            '.ReartRaw
            'Mapping for rzreart : string[1]
            If pvTrimStrings Then
                pvFields.fldrzreart = New String(.ReartRaw).Trim
            Else
                pvFields.fldrzreart = New String(.ReartRaw)
            End If
            '.ZahlungsdatumRaw
            'Mapping for rzzahlungsdatum : decimal[16.8]
            sb = New Text.StringBuilder(4)
            'for PKeys(0) : koversS -> references to Key field Datum Packed BCD
            b1 = .ZahlungsdatumRaw(3)
            ' ZahlungsdatumRaw uses the 4-byte, 7-digit layout of DatumRaw, with byte 3 carrying
            ' the last digit and the sign.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 4
                j = .ZahlungsdatumRaw(4 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' Parsed as a whole number, for example "0012345" gives 12345, before the sign check.
            pvFields.PaymentDate = Decimal.Parse(sb.ToString)
            b1 = .ZahlungsdatumRaw(3)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.PaymentDate = -pvFields.PaymentDate
            End If
            '.AnzgRaw
            'Mapping for rzanzg : decimal[4.0]
            sb = New Text.StringBuilder(3)
            'for PKeys(0) : koversS -> references to Key field RZANZG Packed BCD
            b1 = .AnzgRaw(2)
            ' AnzgRaw has 3 bytes, so it yields 5 digits. Unlike ZinrmitkommaRaw, no separator is
            ' inserted.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 3
                j = .AnzgRaw(3 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The 5 digits parse as a whole number, for example "00042" gives 42.
            pvFields.GuestCount = Decimal.Parse(sb.ToString)
            b1 = .AnzgRaw(2)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.GuestCount = -pvFields.GuestCount
            End If
            '.GakontoRaw
            'Mapping for rzgakonto : decimal[8.0]
            sb = New Text.StringBuilder(5)
            'for PKeys(0) : koversS -> references to Key field RZGAKONTO Packed BCD
            b1 = .GakontoRaw(4)
            ' GakontoRaw has 5 bytes, so it yields 9 digits, with the last from byte 4's high
            ' nibble.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 5
                j = .GakontoRaw(5 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The 9 digits are parsed whole, with no separator inserted, unlike ZisaldoRaw.
            pvFields.GlAccount = Decimal.Parse(sb.ToString)
            b1 = .GakontoRaw(4)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.GlAccount = -pvFields.GlAccount
            End If
            '.WsnrRaw
            'Mapping for rzwsnr : decimal[2.0]
            sb = New Text.StringBuilder(2)
            'for PKeys(0) : koversS -> references to Key field WsNr Packed BCD
            b1 = .WsnrRaw(1)
            ' WsnrRaw has 2 bytes. The high nibble of byte 1 is the last digit.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            ' The loop runs exactly once, for byte 0, which gives 3 digits: bytes 01 2s give
            ' "012", which parses as 12.
            For i = 2 To 2
                j = .WsnrRaw(2 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.WorkstationNo = Decimal.Parse(sb.ToString)
            b1 = .WsnrRaw(1)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.WorkstationNo = -pvFields.WorkstationNo
            End If
            '.WsbezRaw
            'Mapping for rzwsbez : string[31]
            If pvTrimStrings Then
                ' The workstation text is mapped independently of the number decoded just above;
                ' no check ties the two together.
                pvFields.WorkstationName = New String(.WsbezRaw).Trim
            Else
                pvFields.WorkstationName = New String(.WsbezRaw)
            End If
            '.BebezRaw
            'Mapping for rzbebez : string[31]
            If pvTrimStrings Then
                pvFields.ServiceName = New String(.BebezRaw).Trim
            Else
                pvFields.ServiceName = New String(.BebezRaw)
            End If
            '.NamemanuellRaw
            'Mapping for rznamemanuell : string[61]
            If pvTrimStrings Then
                pvFields.fldrznamemanuell = New String(.NamemanuellRaw).Trim
            Else
                pvFields.fldrznamemanuell = New String(.NamemanuellRaw)
            End If
            '.TinrRaw
            'Mapping for rztinr : decimal[18.8]
            sb = New Text.StringBuilder(9)
            'for PKeys(0) : koversS -> references to Key field tinr Packed BCD
            b1 = .TinrRaw(8)
            ' TinrRaw has 9 bytes, so it yields 17 digits, with byte 8 carrying the last digit and
            ' the sign.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            ' The loop covers bytes 7 down to 0, which adds 16 digits in front of the one from
            ' byte 8.
            For i = 2 To 9
                j = .TinrRaw(9 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The separator is inserted at index 15 of the 17 digits, leaving two fraction digits:
            ' "00000000001234567" becomes "000000000012345.67", which parses as 12345.67.
            pvFields.TransactionNo = Decimal.Parse(sb.Insert(15, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
            b1 = .TinrRaw(8)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.TransactionNo = -pvFields.TransactionNo
            End If
            '.TinrvorumbuinternRaw
            'Mapping for rztinrvorumbuintern : decimal[18.8]
            sb = New Text.StringBuilder(9)
            'for PKeys(0) : koversS -> references to Key field tinrvorumbuintern Packed BCD
            b1 = .TinrvorumbuinternRaw(8)
            ' TinrvorumbuinternRaw has the same 9-byte, 17-digit layout as TinrRaw.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 9
                j = .TinrvorumbuinternRaw(9 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The separator goes in at index 15, as for TransactionNo, so the two values share the
            ' same scale of two fraction digits.
            pvFields.fldrztinrvorumbuintern = Decimal.Parse(sb.Insert(15, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
            b1 = .TinrvorumbuinternRaw(8)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.fldrztinrvorumbuintern = -pvFields.fldrztinrvorumbuintern
            End If
            '.TextduplikatRaw
            'Mapping for rztextduplikat : string[20]
            If pvTrimStrings Then
                ' Fixed 20-character text; with trimming off, the padding is kept in the stored
                ' string.
                pvFields.DuplicateText = New String(.TextduplikatRaw).Trim
            Else
                pvFields.DuplicateText = New String(.TextduplikatRaw)
            End If
            '.SalecodehksRaw
            'Mapping for rzsalecodehks : string[30]
            If pvTrimStrings Then
                pvFields.fldrzsalecodehks = New String(.SalecodehksRaw).Trim
            Else
                pvFields.fldrzsalecodehks = New String(.SalecodehksRaw)
            End If
            '.ChippersonalnrRaw
            'Mapping for rzchippersonalnr : string[16]
            If pvTrimStrings Then
                pvFields.ChipPersonnelNo = New String(.ChippersonalnrRaw).Trim
            Else
                pvFields.ChipPersonnelNo = New String(.ChippersonalnrRaw)
            End If
            '.ChipuniqueidRaw
            'Mapping for rzchipuniqueid : string[19]
            If pvTrimStrings Then
                pvFields.ChipUniqueId = New String(.ChipuniqueidRaw).Trim
            Else
                pvFields.ChipUniqueId = New String(.ChipuniqueidRaw)
            End If
            '.ChipbenutzernrRaw
            'Mapping for rzchipbenutzernr : decimal[20.0]
            sb = New Text.StringBuilder(10)
            'for PKeys(0) : koversS -> references to Key field ChipBenutzerNr Packed BCD
            b1 = .ChipbenutzernrRaw(9)
            ' ChipbenutzernrRaw has 10 bytes, so it yields 19 digits, the longest numeric field
            ' here.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            ' The loop covers bytes 8 down to 0, which adds 18 digits in front of the one from
            ' byte 9.
            For i = 2 To 10
                j = .ChipbenutzernrRaw(10 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' Nineteen digits fit within Decimal's 28 to 29 significant digits, so the whole
            ' number parses exactly with no rounding.
            pvFields.ChipUserNo = Decimal.Parse(sb.ToString)
            b1 = .ChipbenutzernrRaw(9)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.ChipUserNo = -pvFields.ChipUserNo
            End If
            '.ChipbenutzerkatRaw
            'Mapping for rzchipbenutzerkat : decimal[2.0]
            sb = New Text.StringBuilder(2)
            'for PKeys(0) : koversS -> references to Key field ChipBenutzerKat Packed BCD
            b1 = .ChipbenutzerkatRaw(1)
            ' ChipbenutzerkatRaw has 2 bytes; the single pass of the loop reads byte 0, which
            ' gives 3 digits.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 2
                j = .ChipbenutzerkatRaw(2 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The 3 digits parse as a whole number from 0 to 999, before the sign is applied.
            pvFields.ChipUserCategory = Decimal.Parse(sb.ToString)
            b1 = .ChipbenutzerkatRaw(1)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.ChipUserCategory = -pvFields.ChipUserCategory
            End If
            '.ChipkostenstnrRaw
            'Mapping for rzchipkostenstnr : decimal[2.0]
            sb = New Text.StringBuilder(2)
            'for PKeys(0) : koversS -> references to Key field ChipKostenstNr Packed BCD
            b1 = .ChipkostenstnrRaw(1)
            ' ChipkostenstnrRaw uses the same 2-byte, 3-digit layout.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 2
                j = .ChipkostenstnrRaw(2 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.ChipCostCenterNo = Decimal.Parse(sb.ToString)
            b1 = .ChipkostenstnrRaw(1)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.ChipCostCenterNo = -pvFields.ChipCostCenterNo
            End If
            '.ChippreiskatRaw
            'Mapping for rzchippreiskat : decimal[2.0]
            sb = New Text.StringBuilder(2)
            'for PKeys(0) : koversS -> references to Key field ChipPreisKat Packed BCD
            b1 = .ChippreiskatRaw(1)
            ' ChippreiskatRaw uses the same 2-byte, 3-digit layout, with byte 1 carrying the sign.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 2
                j = .ChippreiskatRaw(2 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.ChipPriceCategory = Decimal.Parse(sb.ToString)
            b1 = .ChippreiskatRaw(1)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.ChipPriceCategory = -pvFields.ChipPriceCategory
            End If
            '.ChipsubRaw
            'Mapping for rzchipsub : decimal[4.0]
            sb = New Text.StringBuilder(3)
            'for PKeys(0) : koversS -> references to Key field ChipSub Packed BCD
            b1 = .ChipsubRaw(2)
            ' ChipsubRaw has 3 bytes, so it yields 5 digits, parsed whole.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 3
                j = .ChipsubRaw(3 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.ChipSub1 = Decimal.Parse(sb.ToString)
            b1 = .ChipsubRaw(2)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.ChipSub1 = -pvFields.ChipSub1
            End If
            '.Chipsub2Raw
            'Mapping for rzchipsub2 : decimal[4.0]
            sb = New Text.StringBuilder(3)
            'for PKeys(0) : koversS -> references to Key field ChipSub2 Packed BCD
            b1 = .Chipsub2Raw(2)
            ' Chipsub2Raw has the same 3-byte layout as ChipsubRaw.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 3
                j = .Chipsub2Raw(3 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.ChipSub2 = Decimal.Parse(sb.ToString)
            b1 = .Chipsub2Raw(2)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.ChipSub2 = -pvFields.ChipSub2
            End If
            '.Chipsub3Raw
            'Mapping for rzchipsub3 : decimal[4.0]
            sb = New Text.StringBuilder(3)
            'for PKeys(0) : koversS -> references to Key field ChipSub3 Packed BCD
            b1 = .Chipsub3Raw(2)
            ' Chipsub3Raw has the same 3-byte layout; the three sub values are decoded
            ' independently.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 3
                j = .Chipsub3Raw(3 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.ChipSub3 = Decimal.Parse(sb.ToString)
            b1 = .Chipsub3Raw(2)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.ChipSub3 = -pvFields.ChipSub3
            End If
            '.ChipbetrvorRaw
            'Mapping for rzchipbetrvor : decimal[9.2]
            sb = New Text.StringBuilder(6)
            'for PKeys(0) : koversS -> references to Key field ChipBetrVor Packed BCD
            b1 = .ChipbetrvorRaw(5)
            ' ChipbetrvorRaw has 6 bytes, so it yields 11 digits, with byte 5 carrying the last
            ' digit and the sign.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 6
                j = .ChipbetrvorRaw(6 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The separator is inserted at index 8 of the 11 digits, leaving three fraction
            ' digits: "00001234567" becomes "00001234.567" and parses as 1234.567.
            pvFields.ChipAmountBefore = Decimal.Parse(sb.Insert(8, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
            b1 = .ChipbetrvorRaw(5)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.ChipAmountBefore = -pvFields.ChipAmountBefore
            End If
            '.ChipbetrnachRaw
            'Mapping for rzchipbetrnach : decimal[9.2]
            sb = New Text.StringBuilder(6)
            'for PKeys(0) : koversS -> references to Key field ChipBetrNach Packed BCD
            b1 = .ChipbetrnachRaw(5)
            ' ChipbetrnachRaw has the same 6-byte, 11-digit layout as ChipbetrvorRaw.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 6
                j = .ChipbetrnachRaw(6 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' Same offset 8 as ChipAmountBefore, so the before and after amounts share a scale of
            ' three fraction digits.
            pvFields.ChipAmountAfter = Decimal.Parse(sb.Insert(8, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
            b1 = .ChipbetrnachRaw(5)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.ChipAmountAfter = -pvFields.ChipAmountAfter
            End If
            '.ChipabbuchungsartRaw
            'Mapping for rzchipabbuchungsart : integer[2.0]
            sb = New Text.StringBuilder(1)
            'for PKeys(0) : koversS -> references to Key field ChipAbbuchungsart Packed BCD
            b1 = .ChipabbuchungsartRaw(0)
            ' ChipabbuchungsartRaw is one byte; the loop is skipped and only the high nibble gives
            ' a digit.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 1
                j = .ChipabbuchungsartRaw(1 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.ChipDebitType = Decimal.Parse(sb.ToString)
            b1 = .ChipabbuchungsartRaw(0)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.ChipDebitType = -pvFields.ChipDebitType
            End If
            '.AnzrepositionenRaw
            'Mapping for rzanzrepositionen : decimal[4.0]
            sb = New Text.StringBuilder(4)
            'for PKeys(0) : koversS -> references to Key field RZAnzRepositionen Packed BCD
            b1 = .AnzrepositionenRaw(3)
            ' AnzrepositionenRaw has 4 bytes, so it yields 7 digits, with byte 3 carrying the last
            ' digit and the sign.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 4
                j = .AnzrepositionenRaw(4 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            ' The 7 digits are parsed whole, for example "0000015" gives 15.
            pvFields.fldrzanzrepositionen = Decimal.Parse(sb.ToString)
            b1 = .AnzrepositionenRaw(3)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.fldrzanzrepositionen = -pvFields.fldrzanzrepositionen
            End If
            '.AnzreposkuecheRaw
            'Mapping for rzanzreposkueche : decimal[4.0]
            sb = New Text.StringBuilder(4)
            'for PKeys(0) : koversS -> references to Key field RZANZREPOSKUECHE Packed BCD
            b1 = .AnzreposkuecheRaw(3)
            ' AnzreposkuecheRaw has the same 4-byte, 7-digit layout.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 4
                j = .AnzreposkuecheRaw(4 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.fldrzanzreposkueche = Decimal.Parse(sb.ToString)
            b1 = .AnzreposkuecheRaw(3)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.fldrzanzreposkueche = -pvFields.fldrzanzreposkueche
            End If
            '.AnzreposgetraenkeRaw
            'Mapping for rzanzreposgetraenke : decimal[4.0]
            sb = New Text.StringBuilder(4)
            'for PKeys(0) : koversS -> references to Key field RZANZREPOSK500 Packed BCD
            b1 = .AnzreposgetraenkeRaw(3)
            ' AnzreposgetraenkeRaw has the same 4-byte, 7-digit layout, despite the different key
            ' name in the comment above.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 4
                j = .AnzreposgetraenkeRaw(4 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.fldrzanzreposgetraenke = Decimal.Parse(sb.ToString)
            b1 = .AnzreposgetraenkeRaw(3)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.fldrzanzreposgetraenke = -pvFields.fldrzanzreposgetraenke
            End If
            '.ExportmarketingRaw
            'Mapping for rzexportmarketing : integer[2.0]
            sb = New Text.StringBuilder(1)
            'for PKeys(0) : koversS -> references to Key field RZExportMarketing Packed BCD
            b1 = .ExportmarketingRaw(0)
            ' ExportmarketingRaw is one byte, so a single digit with an optional sign is parsed.
            b1 = (b1 And BTRCONST.BCDHOB) / 16
            sb.Insert(0, b1)
            For i = 2 To 1
                j = .ExportmarketingRaw(1 - i)
                b1 = j And BTRCONST.BCDLOB
                sb.Insert(0, b1)
                b1 = (j And BTRCONST.BCDHOB) / 16
                sb.Insert(0, b1)
            Next i
            pvFields.fldrzexportmarketing = Decimal.Parse(sb.ToString)
            b1 = .ExportmarketingRaw(0)
            b1 = b1 And BTRCONST.BCDLOB
            If b1 = BTRCONST.MINUSBCD Then
                pvFields.fldrzexportmarketing = -pvFields.fldrzexportmarketing
            End If
            '.FillerRaw
            'Mapping for fldFiller : string[1]
            If pvTrimStrings Then
                ' The last mapped field is a one-character filler, converted like every other text
                ' field and trimmed under the same flag.
                pvFields.fldfiller = New String(.FillerRaw).Trim
            Else
                pvFields.fldfiller = New String(.FillerRaw)
            End If

        End With
    End Sub
#End Region

End Class

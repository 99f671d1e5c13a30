Imports System.Runtime.InteropServices

Partial Public Class BtrieveTable6

#Region "DB <-> Struktur"

    ''' <summary>
    ''' Datenübertragung von der Zwischen-Struktur in die eigentliche Datenstruktur
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)

        ' Copies one raw record at pPtr1 into pvFields. The record is first marshalled into
        ' FieldsClass_priv, so that structure must match the record byte for byte, and the buffer
        ' must be at least as large. If one offset is shifted, every later field gets the wrong
        ' text or the wrong digits.
        pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))

        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' With pvTrimStrings set, blanks are removed at both ends, not only at the end. A
            ' field of only blanks becomes an empty string. Without trimming, the string keeps the
            ' full fixed width of its char array, padding included.
            pvFields.ShortName = New String(pvFieldsIntern.Header).Trim
        Else
            ' Without trimming, each element of Header becomes one character, so ShortName is
            ' exactly as long as the array. String.Trim removes only white-space characters. On
            ' the trimmed branch, a field padded with NUL characters instead of blanks therefore
            ' keeps that padding.
            pvFields.ShortName = New String(pvFieldsIntern.Header)
        End If
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' Name follows the same trimming rule as ShortName. Its length therefore depends on
            ' pvTrimStrings.
            pvFields.Name = New String(pvFieldsIntern.NameValue).Trim
        Else
            ' The untrimmed Name keeps its trailing padding. Two records whose names differ only
            ' in trailing blanks compare unequal here, while the trimmed branch makes them equal.
            pvFields.Name = New String(pvFieldsIntern.NameValue)
        End If
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' With trimming off, Code keeps its padding, so it only matches other text padded to
            ' the same width.
            pvFields.Code = New String(pvFieldsIntern.CodeValue).Trim
        Else
            ' Example: a char array holding "A1" followed by three blanks gives "A1   " on this
            ' branch and "A1" on the trimmed one.
            pvFields.Code = New String(pvFieldsIntern.CodeValue)
        End If
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' pvTrimStrings is read again for each string field and is never assigned in this
            ' method, so all string fields in one record get the same treatment.
            pvFields.Code2 = New String(pvFieldsIntern.Code2Value).Trim
        Else
            ' Like the other untrimmed strings, Code2 ends up exactly as long as Code2Value,
            ' whatever text it holds.
            pvFields.Code2 = New String(pvFieldsIntern.Code2Value)
        End If
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' Commission stays text. No digit or sign decoding happens on it, unlike the packed
            ' fields below.
            pvFields.Commission = New String(pvFieldsIntern.CommisValue).Trim
        Else
            ' The untrimmed Commission keeps every character of CommisValue, including trailing
            ' blanks.
            pvFields.Commission = New String(pvFieldsIntern.CommisValue)
        End If
        '
        ' Zahl kopieren
        '
        Dim zahl2 As New System.Text.StringBuilder(4)
        ' h4 counts passes from 2 upward, and each pass reads byte 4 - h4, so the upper bound 4
        ' equals the field width in bytes. Every numeric block below follows this pattern: its
        ' loop bound is the width of its field.
        Dim h4 As Integer
        ' h5 holds one nibble at a time and is overwritten at each step. After the loop it is
        ' reused for the sign nibble, so its earlier content does not matter there.
        Dim h5 As Integer
        ' Packed decimal: each byte holds two digits, one per nibble. The last byte is the
        ' exception: its high nibble is the last digit and its low nibble is the sign. A four-byte
        ' field therefore carries seven digits, and its last digit is read here, before the pair
        ' loop.
        h5 = (pvFieldsIntern.ZinrValue(3) And &HF0) / 16
        ' Every digit nibble must be 0 to 9. Insert writes the Integer as decimal text, so a
        ' larger nibble would add two characters and move every later position, including the
        ' separator.
        zahl2.Insert(0, h5)
        ' Walks the remaining bytes backwards, index 2 down to 0. Each digit is inserted at the
        ' front, so going backwards and inserting the low nibble before the high nibble leaves the
        ' digits in record order, most significant first.
        For h4 = 2 To 4
            ' As h4 runs 2, 3, 4, the index 4 - h4 runs 2, 1, 0. Byte 3 is left out because its
            ' digit was taken before the loop and its low nibble is the sign.
            h5 = pvFieldsIntern.ZinrValue(4 - h4)
            ' Masking with &HF keeps the low nibble. Example: byte &H23 gives 3, which is inserted
            ' first, so the 2 taken next lands to its left.
            h5 = h5 And &HF
            zahl2.Insert(0, h5)
            ' The masked high nibble is always a multiple of 16, so dividing by 16 leaves no
            ' fraction. &H23 And &HF0 is 32, and 32 / 16 is 2. Every high-nibble read in this
            ' method uses the same exact division.
            h5 = (pvFieldsIntern.ZinrValue(4 - h4) And &HF0) / 16
            ' The high nibble is inserted after the low nibble of the same byte, so it lands to
            ' its left. Example: for byte &H01, 1 is inserted and then 0, which puts "01" in
            ' front.
            zahl2.Insert(0, h5)
        Next
        ' RoomNumber has one implied decimal place: the separator goes after the sixth of seven
        ' digits. Example: bytes 00 01 23 4C give "0001234", then "000123.4", which parses as
        ' 123.4.
        pvFields.RoomNumber = Decimal.Parse(zahl2.Insert(6, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        ' The sign is applied only after parsing, so the text never contains a minus sign. Only a
        ' sign nibble of D makes the value negative; C, F and any other value leave it positive.
        ' Example: 00 01 23 4D gives -123.4.
        h5 = pvFieldsIntern.ZinrValue(3) And &HF
        ' The separator was taken from NumberFormatInfo.CurrentInfo, the same culture
        ' Decimal.Parse(String) reads. So "000123,4" still parses as 123.4 where the comma is the
        ' separator. Only after parsing is the sign nibble read again from byte 3.
        If h5 = &HD Then pvFields.RoomNumber = Decimal.Negate(pvFields.RoomNumber)
        '
        ' Zahl kopieren
        '
        Dim zahl5 As New System.Text.StringBuilder(1)
        ' zahl5 collects the single digit for Settled. Its capacity of 1 is only a starting size.
        Dim h11 As Integer
        Dim h12 As Integer
        ' For a one-byte field the only digit is the high nibble of byte 0. Example: byte &H5C
        ' gives &H5C And &HF0 = 80, and 80 / 16 is 5, so zahl5 becomes "5".
        h12 = (pvFieldsIntern.AbgerechnetValue(0) And &HF0) / 16
        zahl5.Insert(0, h12)
        ' In a one-byte field the loop runs from 2 to 1, so it never executes. The only digit is
        ' the high nibble of byte 0, and the low nibble of the same byte is the sign.
        For h11 = 2 To 1
            ' The body would read index 1 - h11. Since the range 2 To 1 is empty it never runs,
            ' and the whole value comes from the insert before the loop.
            h12 = pvFieldsIntern.AbgerechnetValue(1 - h11)
            h12 = h12 And &HF
            zahl5.Insert(0, h12)
            h12 = (pvFieldsIntern.AbgerechnetValue(1 - h11) And &HF0) / 16
            zahl5.Insert(0, h12)
        Next
        ' No separator is inserted, so Settled is a whole number from -9 to 9.
        pvFields.Settled = Decimal.Parse(zahl5.ToString)
        ' The sign is read from the same byte as the digit. Example: 5D gives -5, and 5C gives 5.
        h12 = pvFieldsIntern.AbgerechnetValue(0) And &HF
        ' The test is an exact match on 13, so byte 5B, with sign nibble 11, leaves Settled at 5.
        If h12 = &HD Then pvFields.Settled = Decimal.Negate(pvFields.Settled)
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' AllowedWorkstationNumber is copied as text, with no digit or sign decoding, unlike
            ' the packed fields around it.
            pvFields.AllowedWorkstationNumber = New String(pvFieldsIntern.ErlaubtewsnrValue).Trim
        Else
            ' On this branch AllowedWorkstationNumber keeps the full width of ErlaubtewsnrValue.
            pvFields.AllowedWorkstationNumber = New String(pvFieldsIntern.ErlaubtewsnrValue)
        End If
        '
        ' Zahl kopieren
        '
        Dim zahl8 As New System.Text.StringBuilder(2)
        ' h18 takes only the value 2, so 2 - h18 reads byte 0 on the single pass.
        Dim h18 As Integer
        Dim h19 As Integer
        ' Two-byte field: the loop runs once, for byte 0, giving three digits.
        h19 = (pvFieldsIntern.BonsteuerungnrValue(1) And &HF0) / 16
        zahl8.Insert(0, h19)
        For h18 = 2 To 2
            ' Byte 0 is &H12. Its low nibble 2 goes in front of the 3, giving "23".
            h19 = pvFieldsIntern.BonsteuerungnrValue(2 - h18)
            h19 = h19 And &HF
            zahl8.Insert(0, h19)
            ' Its high nibble 1 then goes in front, giving "123", so the three digits appear in
            ' stored order.
            h19 = (pvFieldsIntern.BonsteuerungnrValue(2 - h18) And &HF0) / 16
            zahl8.Insert(0, h19)
        Next
        ' BonControlNumber is whole, from -999 to 999. Example: bytes 12 3C give "123", which
        ' parses as 123.
        pvFields.BonControlNumber = Decimal.Parse(zahl8.ToString)
        ' The sign comes from byte 1, the same byte whose high nibble was read first. Bytes 12 3D
        ' give -123.
        h19 = pvFieldsIntern.BonsteuerungnrValue(1) And &HF
        If h19 = &HD Then pvFields.BonControlNumber = Decimal.Negate(pvFields.BonControlNumber)
        '
        ' Zahl kopieren
        '
        Dim zahl10 As New System.Text.StringBuilder(1)
        Dim h24 As Integer
        Dim h25 As Integer
        ' VatRate takes its only digit from the high nibble. Example: byte 7C gives "7", which
        ' parses as 7. No separator is inserted, so this field never yields a fraction.
        h25 = (pvFieldsIntern.MwstreValue(0) And &HF0) / 16
        zahl10.Insert(0, h25)
        For h24 = 2 To 1
            h25 = pvFieldsIntern.MwstreValue(1 - h24)
            h25 = h25 And &HF
            zahl10.Insert(0, h25)
            h25 = (pvFieldsIntern.MwstreValue(1 - h24) And &HF0) / 16
            zahl10.Insert(0, h25)
        Next
        ' VatRate holds a single digit with no fraction, so it only ranges from -9 to 9.
        pvFields.VatRate = Decimal.Parse(zahl10.ToString)
        ' Example: byte 1D has sign nibble 13, so VatRate becomes -1.
        h25 = pvFieldsIntern.MwstreValue(0) And &HF
        If h25 = &HD Then pvFields.VatRate = Decimal.Negate(pvFields.VatRate)
        '
        ' Zahl kopieren
        '
        Dim zahl11 As New System.Text.StringBuilder(1)
        Dim h27 As Integer
        Dim h28 As Integer
        ' Example: byte 3C yields 48 / 16 = 3, so Time parses as 3.
        h28 = (pvFieldsIntern.ZeitValue(0) And &HF0) / 16
        zahl11.Insert(0, h28)
        For h27 = 2 To 1
            h28 = pvFieldsIntern.ZeitValue(1 - h27)
            h28 = h28 And &HF
            zahl11.Insert(0, h28)
            h28 = (pvFieldsIntern.ZeitValue(1 - h27) And &HF0) / 16
            zahl11.Insert(0, h28)
        Next
        ' Time is also one byte: one digit, -9 to 9.
        pvFields.Time = Decimal.Parse(zahl11.ToString)
        ' A sign nibble of C, F or any value other than D leaves Time as parsed.
        h28 = pvFieldsIntern.ZeitValue(0) And &HF
        If h28 = &HD Then pvFields.Time = Decimal.Negate(pvFields.Time)
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' PocketPcWorkstationNumber is copied as text and is not decoded as packed digits.
            pvFields.PocketPcWorkstationNumber = New String(pvFieldsIntern.PocketpcwsnrValue).Trim
        Else
            ' The untrimmed copy keeps the full width of PocketpcwsnrValue.
            pvFields.PocketPcWorkstationNumber = New String(pvFieldsIntern.PocketpcwsnrValue)
        End If
        '
        ' Zahl kopieren
        '
        Dim zahl15 As New System.Text.StringBuilder(1)
        Dim h38 As Integer
        Dim h39 As Integer
        ' Example: byte 2C gives &H2C And &HF0 = 32, and 32 / 16 = 2, so fldbdsqlfunkt2standard
        ' becomes 2.
        h39 = (pvFieldsIntern.Funkt2standardValue(0) And &HF0) / 16
        zahl15.Insert(0, h39)
        For h38 = 2 To 1
            h39 = pvFieldsIntern.Funkt2standardValue(1 - h38)
            h39 = h39 And &HF
            zahl15.Insert(0, h39)
            h39 = (pvFieldsIntern.Funkt2standardValue(1 - h38) And &HF0) / 16
            zahl15.Insert(0, h39)
        Next
        ' fldbdsqlfunkt2standard is one byte: one digit, -9 to 9.
        pvFields.fldbdsqlfunkt2standard = Decimal.Parse(zahl15.ToString)
        ' The sign nibble is read from the same byte 0 that supplied the digit.
        h39 = pvFieldsIntern.Funkt2standardValue(0) And &HF
        If h39 = &HD Then pvFields.fldbdsqlfunkt2standard = Decimal.Negate(pvFields.fldbdsqlfunkt2standard)
        '
        ' Zahl kopieren
        '
        Dim zahl17 As New System.Text.StringBuilder(2)
        Dim h43 As Integer
        Dim h44 As Integer
        ' Stock's digits start at the high nibble of byte 1. Example: for bytes 09 9D, the 9 from
        ' &H9D goes in first.
        h44 = (pvFieldsIntern.BestandValue(1) And &HF0) / 16
        zahl17.Insert(0, h44)
        For h43 = 2 To 2
            ' Byte 0 is &H09. Its low nibble 9 and then its high nibble 0 are put in front, giving
            ' "099".
            h44 = pvFieldsIntern.BestandValue(2 - h43)
            h44 = h44 And &HF
            zahl17.Insert(0, h44)
            h44 = (pvFieldsIntern.BestandValue(2 - h43) And &HF0) / 16
            zahl17.Insert(0, h44)
        Next
        ' Stock is two bytes: whole, from -999 to 999.
        pvFields.Stock = Decimal.Parse(zahl17.ToString)
        ' A leading zero digit does not change the value: "099" parses as 99, and sign nibble D
        ' then makes Stock -99.
        h44 = pvFieldsIntern.BestandValue(1) And &HF
        If h44 = &HD Then pvFields.Stock = Decimal.Negate(pvFields.Stock)
        '
        ' Zahl kopieren
        '
        Dim zahl19 As New System.Text.StringBuilder(1)
        Dim h48 As Integer
        Dim h49 As Integer
        ' Only the high nibble becomes a digit. Bytes 4C and 4F both give 4, and only 4D gives -4.
        h49 = (pvFieldsIntern.Fassungaufla0Value(0) And &HF0) / 16
        zahl19.Insert(0, h49)
        For h48 = 2 To 1
            h49 = pvFieldsIntern.Fassungaufla0Value(1 - h48)
            h49 = h49 And &HF
            zahl19.Insert(0, h49)
            h49 = (pvFieldsIntern.Fassungaufla0Value(1 - h48) And &HF0) / 16
            zahl19.Insert(0, h49)
        Next
        ' fldbdsqlfassungaufla0 is one byte: one digit, -9 to 9.
        pvFields.fldbdsqlfassungaufla0 = Decimal.Parse(zahl19.ToString)
        h49 = pvFieldsIntern.Fassungaufla0Value(0) And &HF
        If h49 = &HD Then pvFields.fldbdsqlfassungaufla0 = Decimal.Negate(pvFields.fldbdsqlfassungaufla0)
        '
        ' Zahl kopieren
        '
        Dim zahl20 As New System.Text.StringBuilder(1)
        Dim h51 As Integer
        Dim h52 As Integer
        ' Insert writes the nibble's decimal text. A high nibble of F would therefore insert "15",
        ' and LabelStockUnchanged would read 15, outside the -9 to 9 range that valid digits give.
        h52 = (pvFieldsIntern.LabestnichtaendValue(0) And &HF0) / 16
        zahl20.Insert(0, h52)
        For h51 = 2 To 1
            h52 = pvFieldsIntern.LabestnichtaendValue(1 - h51)
            h52 = h52 And &HF
            zahl20.Insert(0, h52)
            h52 = (pvFieldsIntern.LabestnichtaendValue(1 - h51) And &HF0) / 16
            zahl20.Insert(0, h52)
        Next
        ' LabelStockUnchanged is one byte: one digit, -9 to 9.
        pvFields.LabelStockUnchanged = Decimal.Parse(zahl20.ToString)
        ' Negate runs only after Parse has produced the unsigned digit.
        h52 = pvFieldsIntern.LabestnichtaendValue(0) And &HF
        If h52 = &HD Then pvFields.LabelStockUnchanged = Decimal.Negate(pvFields.LabelStockUnchanged)
        '
        ' Zahl kopieren
        '
        Dim zahl21 As New System.Text.StringBuilder(1)
        Dim h54 As Integer
        Dim h55 As Integer
        ' Example: byte 3D gives "3" here, and the sign check below turns TransferDefault into -3.
        h55 = (pvFieldsIntern.UmbulavorgabeValue(0) And &HF0) / 16
        zahl21.Insert(0, h55)
        For h54 = 2 To 1
            h55 = pvFieldsIntern.UmbulavorgabeValue(1 - h54)
            h55 = h55 And &HF
            zahl21.Insert(0, h55)
            h55 = (pvFieldsIntern.UmbulavorgabeValue(1 - h54) And &HF0) / 16
            zahl21.Insert(0, h55)
        Next
        ' TransferDefault holds one digit. TransferDefaultV and TransferDefaultN below are two
        ' bytes wide, so they reach -999 to 999.
        pvFields.TransferDefault = Decimal.Parse(zahl21.ToString)
        h55 = pvFieldsIntern.UmbulavorgabeValue(0) And &HF
        If h55 = &HD Then pvFields.TransferDefault = Decimal.Negate(pvFields.TransferDefault)
        '
        ' Zahl kopieren
        '
        Dim zahl22 As New System.Text.StringBuilder(2)
        Dim h57 As Integer
        Dim h58 As Integer
        ' Byte 1 supplies the last digit. For bytes 04 2C, &H2C And &HF0 is 32, and 32 / 16 is 2.
        h58 = (pvFieldsIntern.UmbulavorgabevValue(1) And &HF0) / 16
        zahl22.Insert(0, h58)
        For h57 = 2 To 2
            ' Byte 0 is &H04: its low nibble 4 and then its high nibble 0 are put in front, giving
            ' "042".
            h58 = pvFieldsIntern.UmbulavorgabevValue(2 - h57)
            h58 = h58 And &HF
            zahl22.Insert(0, h58)
            h58 = (pvFieldsIntern.UmbulavorgabevValue(2 - h57) And &HF0) / 16
            zahl22.Insert(0, h58)
        Next
        ' Example: bytes 04 2C give "042", which parses as 42.
        pvFields.TransferDefaultV = Decimal.Parse(zahl22.ToString)
        ' With the same digits but sign nibble D, bytes 04 2D give -42.
        h58 = pvFieldsIntern.UmbulavorgabevValue(1) And &HF
        If h58 = &HD Then pvFields.TransferDefaultV = Decimal.Negate(pvFields.TransferDefaultV)
        '
        ' Zahl kopieren
        '
        Dim zahl23 As New System.Text.StringBuilder(2)
        Dim h60 As Integer
        Dim h61 As Integer
        ' Example: bytes 99 9C give "999", the largest magnitude a two-byte field can hold.
        h61 = (pvFieldsIntern.UmbulavorgabenValue(1) And &HF0) / 16
        zahl23.Insert(0, h61)
        For h60 = 2 To 2
            h61 = pvFieldsIntern.UmbulavorgabenValue(2 - h60)
            h61 = h61 And &HF
            zahl23.Insert(0, h61)
            h61 = (pvFieldsIntern.UmbulavorgabenValue(2 - h60) And &HF0) / 16
            zahl23.Insert(0, h61)
        Next
        ' Same three-digit layout as TransferDefaultV, with the sign in the low nibble of byte 1.
        pvFields.TransferDefaultN = Decimal.Parse(zahl23.ToString)
        ' Bytes 99 9D give -999, the most negative value of this field.
        h61 = pvFieldsIntern.UmbulavorgabenValue(1) And &HF
        If h61 = &HD Then pvFields.TransferDefaultN = Decimal.Negate(pvFields.TransferDefaultN)
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' Special is copied as text and follows pvTrimStrings like the other strings.
            pvFields.Special = New String(pvFieldsIntern.SondValue).Trim
        Else
            ' The untrimmed Special keeps the full width of SondValue.
            pvFields.Special = New String(pvFieldsIntern.SondValue)
        End If
        '
        ' Zahl kopieren
        '
        Dim zahl25 As New System.Text.StringBuilder(1)
        Dim h65 As Integer
        Dim h66 As Integer
        ' Example: byte 8C gives &H8C And &HF0 = 128, and 128 / 16 = 8, so ValueBs is 8.
        h66 = (pvFieldsIntern.BsValue(0) And &HF0) / 16
        zahl25.Insert(0, h66)
        For h65 = 2 To 1
            h66 = pvFieldsIntern.BsValue(1 - h65)
            h66 = h66 And &HF
            zahl25.Insert(0, h66)
            h66 = (pvFieldsIntern.BsValue(1 - h65) And &HF0) / 16
            zahl25.Insert(0, h66)
        Next
        ' ValueBs and the fields after it, through StaffPayment, are all one-byte fields. Each
        ' yields one digit from -9 to 9.
        pvFields.ValueBs = Decimal.Parse(zahl25.ToString)
        ' Sign nibble D on the same byte, as in 8D, makes ValueBs -8.
        h66 = pvFieldsIntern.BsValue(0) And &HF
        If h66 = &HD Then pvFields.ValueBs = Decimal.Negate(pvFields.ValueBs)
        '
        ' Zahl kopieren
        '
        Dim zahl26 As New System.Text.StringBuilder(1)
        Dim h68 As Integer
        Dim h69 As Integer
        ' Each one-byte block declares its own StringBuilder and loop variables, so no digits
        ' carry over from ValueBs into ValuePe.
        h69 = (pvFieldsIntern.PeValue(0) And &HF0) / 16
        zahl26.Insert(0, h69)
        For h68 = 2 To 1
            h69 = pvFieldsIntern.PeValue(1 - h68)
            h69 = h69 And &HF
            zahl26.Insert(0, h69)
            h69 = (pvFieldsIntern.PeValue(1 - h68) And &HF0) / 16
            zahl26.Insert(0, h69)
        Next
        ' Example: byte 0C gives "0", and ValuePe parses as 0.
        pvFields.ValuePe = Decimal.Parse(zahl26.ToString)
        h69 = pvFieldsIntern.PeValue(0) And &HF
        If h69 = &HD Then pvFields.ValuePe = Decimal.Negate(pvFields.ValuePe)
        '
        ' Zahl kopieren
        '
        Dim zahl27 As New System.Text.StringBuilder(1)
        Dim h71 As Integer
        Dim h72 As Integer
        ' Example: byte 6C gives &H60 = 96, and 96 / 16 = 6, so ValueEv is 6.
        h72 = (pvFieldsIntern.EvValue(0) And &HF0) / 16
        zahl27.Insert(0, h72)
        For h71 = 2 To 1
            h72 = pvFieldsIntern.EvValue(1 - h71)
            h72 = h72 And &HF
            zahl27.Insert(0, h72)
            h72 = (pvFieldsIntern.EvValue(1 - h71) And &HF0) / 16
            zahl27.Insert(0, h72)
        Next
        pvFields.ValueEv = Decimal.Parse(zahl27.ToString)
        ' h72 is reused for the sign after holding the digit. The digit is already stored in
        ' ValueEv, so overwriting it is harmless.
        h72 = pvFieldsIntern.EvValue(0) And &HF
        If h72 = &HD Then pvFields.ValueEv = Decimal.Negate(pvFields.ValueEv)
        '
        ' Zahl kopieren
        '
        Dim zahl28 As New System.Text.StringBuilder(1)
        Dim h74 As Integer
        Dim h75 As Integer
        ' Example: byte 2D gives "2" here and -2 after the sign check.
        h75 = (pvFieldsIntern.KuValue(0) And &HF0) / 16
        zahl28.Insert(0, h75)
        For h74 = 2 To 1
            h75 = pvFieldsIntern.KuValue(1 - h74)
            h75 = h75 And &HF
            zahl28.Insert(0, h75)
            h75 = (pvFieldsIntern.KuValue(1 - h74) And &HF0) / 16
            zahl28.Insert(0, h75)
        Next
        pvFields.ValueKu = Decimal.Parse(zahl28.ToString)
        ' The sign test runs after ValueKu is assigned, so Negate works on the parsed value.
        h75 = pvFieldsIntern.KuValue(0) And &HF
        If h75 = &HD Then pvFields.ValueKu = Decimal.Negate(pvFields.ValueKu)
        '
        ' Zahl kopieren
        '
        Dim zahl29 As New System.Text.StringBuilder(1)
        Dim h77 As Integer
        Dim h78 As Integer
        ' Example: byte 00 gives "0". Its sign nibble is 0, not D, so ValueAi stays 0.
        h78 = (pvFieldsIntern.AiValue(0) And &HF0) / 16
        zahl29.Insert(0, h78)
        For h77 = 2 To 1
            h78 = pvFieldsIntern.AiValue(1 - h77)
            h78 = h78 And &HF
            zahl29.Insert(0, h78)
            h78 = (pvFieldsIntern.AiValue(1 - h77) And &HF0) / 16
            zahl29.Insert(0, h78)
        Next
        pvFields.ValueAi = Decimal.Parse(zahl29.ToString)
        h78 = pvFieldsIntern.AiValue(0) And &HF
        If h78 = &HD Then pvFields.ValueAi = Decimal.Negate(pvFields.ValueAi)
        '
        ' Zahl kopieren
        '
        Dim zahl30 As New System.Text.StringBuilder(1)
        Dim h80 As Integer
        Dim h81 As Integer
        ' Example: byte 9C gives &H90 = 144, and 144 / 16 = 9, so ValueBr is 9.
        h81 = (pvFieldsIntern.BrValue(0) And &HF0) / 16
        zahl30.Insert(0, h81)
        For h80 = 2 To 1
            h81 = pvFieldsIntern.BrValue(1 - h80)
            h81 = h81 And &HF
            zahl30.Insert(0, h81)
            h81 = (pvFieldsIntern.BrValue(1 - h80) And &HF0) / 16
            zahl30.Insert(0, h81)
        Next
        ' ValueBr gets no separator, so the single digit is taken as a whole number.
        pvFields.ValueBr = Decimal.Parse(zahl30.ToString)
        h81 = pvFieldsIntern.BrValue(0) And &HF
        If h81 = &HD Then pvFields.ValueBr = Decimal.Negate(pvFields.ValueBr)
        '
        ' Zahl kopieren
        '
        Dim zahl31 As New System.Text.StringBuilder(1)
        Dim h83 As Integer
        Dim h84 As Integer
        ' Example: byte 1C gives "1", so ValueSc is 1.
        h84 = (pvFieldsIntern.ScValue(0) And &HF0) / 16
        zahl31.Insert(0, h84)
        For h83 = 2 To 1
            h84 = pvFieldsIntern.ScValue(1 - h83)
            h84 = h84 And &HF
            zahl31.Insert(0, h84)
            h84 = (pvFieldsIntern.ScValue(1 - h83) And &HF0) / 16
            zahl31.Insert(0, h84)
        Next
        ' ValueSc is parsed from one character, so the text can never contain a separator or sign.
        pvFields.ValueSc = Decimal.Parse(zahl31.ToString)
        h84 = pvFieldsIntern.ScValue(0) And &HF
        If h84 = &HD Then pvFields.ValueSc = Decimal.Negate(pvFields.ValueSc)
        '
        ' Zahl kopieren
        '
        Dim zahl32 As New System.Text.StringBuilder(1)
        Dim h86 As Integer
        Dim h87 As Integer
        ' Example: byte 5F gives 5. F is not D, so ValueVw stays positive.
        h87 = (pvFieldsIntern.VwValue(0) And &HF0) / 16
        zahl32.Insert(0, h87)
        For h86 = 2 To 1
            h87 = pvFieldsIntern.VwValue(1 - h86)
            h87 = h87 And &HF
            zahl32.Insert(0, h87)
            h87 = (pvFieldsIntern.VwValue(1 - h86) And &HF0) / 16
            zahl32.Insert(0, h87)
        Next
        ' The parsed digit is stored first and the sign applied afterwards, as in every numeric
        ' block here.
        pvFields.ValueVw = Decimal.Parse(zahl32.ToString)
        h87 = pvFieldsIntern.VwValue(0) And &HF
        If h87 = &HD Then pvFields.ValueVw = Decimal.Negate(pvFields.ValueVw)
        '
        ' Zahl kopieren
        '
        Dim zahl33 As New System.Text.StringBuilder(1)
        Dim h89 As Integer
        Dim h90 As Integer
        ' Example: byte 3D gives "3", and StaffPayment becomes -3 after the sign check.
        h90 = (pvFieldsIntern.BedentgeltValue(0) And &HF0) / 16
        zahl33.Insert(0, h90)
        For h89 = 2 To 1
            h90 = pvFieldsIntern.BedentgeltValue(1 - h89)
            h90 = h90 And &HF
            zahl33.Insert(0, h90)
            h90 = (pvFieldsIntern.BedentgeltValue(1 - h89) And &HF0) / 16
            zahl33.Insert(0, h90)
        Next
        ' StaffPayment has no implied decimal places, unlike RoomNumber and fldbdheutebarkassiert,
        ' so it is read as a whole number.
        pvFields.StaffPayment = Decimal.Parse(zahl33.ToString)
        h90 = pvFieldsIntern.BedentgeltValue(0) And &HF
        If h90 = &HD Then pvFields.StaffPayment = Decimal.Negate(pvFields.StaffPayment)
        '
        ' Zahl kopieren
        '
        Dim zahl36 As New System.Text.StringBuilder(8)
        Dim h93 As Integer
        Dim h94 As Integer
        ' The eight-byte field starts with the high nibble of byte 7, the digit just left of the
        ' sign nibble.
        h94 = (pvFieldsIntern.TinrsaValue(7) And &HF0) / 16
        zahl36.Insert(0, h94)
        ' Eight-byte field: the loop covers indices 6 down to 0, giving fifteen digits. Decimal
        ' holds that many digits without loss.
        For h93 = 2 To 8
            ' h93 = 2 reads byte 6 and h93 = 8 reads byte 0. Seven passes add two digits each, so
            ' there are 1 + 14 = 15 digits.
            h94 = pvFieldsIntern.TinrsaValue(8 - h93)
            h94 = h94 And &HF
            zahl36.Insert(0, h94)
            h94 = (pvFieldsIntern.TinrsaValue(8 - h93) And &HF0) / 16
            zahl36.Insert(0, h94)
        Next
        ' TicketRoomSa is whole, up to 999,999,999,999,999 either way. Example: seven 00 bytes and
        ' then 12 3C give "000000000000123", which parses as 123.
        pvFields.TicketRoomSa = Decimal.Parse(zahl36.ToString)
        h94 = pvFieldsIntern.TinrsaValue(7) And &HF
        ' The sign again comes from byte 7, the last byte of TinrsaValue.
        If h94 = &HD Then pvFields.TicketRoomSa = Decimal.Negate(pvFields.TicketRoomSa)
        '
        ' Zahl kopieren
        '
        Dim zahl37 As New System.Text.StringBuilder(8)
        Dim h98 As Integer
        Dim h99 As Integer
        ' Example: bytes 00 00 00 00 00 00 98 7D start with 7 from byte 7. Byte 6 then adds 8 and
        ' 9, giving "987".
        h99 = (pvFieldsIntern.VorgabetinrValue(7) And &HF0) / 16
        zahl37.Insert(0, h99)
        ' The remaining bytes 5 down to 0 are all 00 in the example and add twelve zeros, giving
        ' "000000000000987".
        For h98 = 2 To 8
            h99 = pvFieldsIntern.VorgabetinrValue(8 - h98)
            h99 = h99 And &HF
            zahl37.Insert(0, h99)
            h99 = (pvFieldsIntern.VorgabetinrValue(8 - h98) And &HF0) / 16
            zahl37.Insert(0, h99)
        Next
        ' TicketRoomDefault uses the same fifteen-digit whole layout as TicketRoomSa.
        pvFields.TicketRoomDefault = Decimal.Parse(zahl37.ToString)
        h99 = pvFieldsIntern.VorgabetinrValue(7) And &HF
        ' In the example, sign nibble D turns the parsed 987 into -987.
        If h99 = &HD Then pvFields.TicketRoomDefault = Decimal.Negate(pvFields.TicketRoomDefault)
        '
        ' Zahl kopieren
        '
        Dim zahl38 As New System.Text.StringBuilder(4)
        Dim h102 As Integer
        Dim h103 As Integer
        ' PersonnelNumber starts with the high nibble of byte 3. Example: bytes 00 00 05 6C start
        ' with "6".
        h103 = (pvFieldsIntern.PersonalnrValue(3) And &HF0) / 16
        zahl38.Insert(0, h103)
        ' Four bytes and seven digits, the same layout as RoomNumber.
        For h102 = 2 To 4
            ' In the example, byte 2 (&H05) gives "056", and bytes 1 and 0 add four zeros, giving
            ' "0000056".
            h103 = pvFieldsIntern.PersonalnrValue(4 - h102)
            h103 = h103 And &HF
            zahl38.Insert(0, h103)
            h103 = (pvFieldsIntern.PersonalnrValue(4 - h102) And &HF0) / 16
            zahl38.Insert(0, h103)
        Next
        ' No separator is inserted here, so PersonnelNumber stays whole, up to 9,999,999 either
        ' way. The same bytes that give 123.4 in RoomNumber give 1234 here.
        pvFields.PersonnelNumber = Decimal.Parse(zahl38.ToString)
        h103 = pvFieldsIntern.PersonalnrValue(3) And &HF
        ' The example parses as 56 and stays positive, since C is not D.
        If h103 = &HD Then pvFields.PersonnelNumber = Decimal.Negate(pvFields.PersonnelNumber)
        '
        ' Zahl kopieren
        '
        Dim zahl40 As New System.Text.StringBuilder(1)
        Dim h110 As Integer
        Dim h111 As Integer
        ' Example: byte 4C gives &H40 = 64, and 64 / 16 = 4, so StoreNumber is 4.
        h111 = (pvFieldsIntern.LadenrValue(0) And &HF0) / 16
        zahl40.Insert(0, h111)
        For h110 = 2 To 1
            h111 = pvFieldsIntern.LadenrValue(1 - h110)
            h111 = h111 And &HF
            zahl40.Insert(0, h111)
            h111 = (pvFieldsIntern.LadenrValue(1 - h110) And &HF0) / 16
            zahl40.Insert(0, h111)
        Next
        ' StoreNumber, Minus and DiscountType are one byte each: one digit, -9 to 9.
        pvFields.StoreNumber = Decimal.Parse(zahl40.ToString)
        h111 = pvFieldsIntern.LadenrValue(0) And &HF
        ' Only an exact sign nibble of 13 negates StoreNumber.
        If h111 = &HD Then pvFields.StoreNumber = Decimal.Negate(pvFields.StoreNumber)
        '
        ' Zahl kopieren
        '
        Dim zahl41 As New System.Text.StringBuilder(1)
        Dim h113 As Integer
        Dim h114 As Integer
        ' Example: byte 1D gives "1" here, and Minus becomes -1 after the sign check.
        h114 = (pvFieldsIntern.MinusValue(0) And &HF0) / 16
        zahl41.Insert(0, h114)
        For h113 = 2 To 1
            h114 = pvFieldsIntern.MinusValue(1 - h113)
            h114 = h114 And &HF
            zahl41.Insert(0, h114)
            h114 = (pvFieldsIntern.MinusValue(1 - h113) And &HF0) / 16
            zahl41.Insert(0, h114)
        Next
        ' Minus is read like every other packed field. Its value's sign depends only on the sign
        ' nibble, not on the field's name.
        pvFields.Minus = Decimal.Parse(zahl41.ToString)
        h114 = pvFieldsIntern.MinusValue(0) And &HF
        If h114 = &HD Then pvFields.Minus = Decimal.Negate(pvFields.Minus)
        '
        ' Zahl kopieren
        '
        Dim zahl42 As New System.Text.StringBuilder(1)
        Dim h116 As Integer
        Dim h117 As Integer
        ' Example: byte 2C gives 2, so DiscountType is 2.
        h117 = (pvFieldsIntern.RabattartValue(0) And &HF0) / 16
        zahl42.Insert(0, h117)
        For h116 = 2 To 1
            h117 = pvFieldsIntern.RabattartValue(1 - h116)
            h117 = h117 And &HF
            zahl42.Insert(0, h117)
            h117 = (pvFieldsIntern.RabattartValue(1 - h116) And &HF0) / 16
            zahl42.Insert(0, h117)
        Next
        pvFields.DiscountType = Decimal.Parse(zahl42.ToString)
        h117 = pvFieldsIntern.RabattartValue(0) And &HF
        ' Sign nibble D on byte 0 makes DiscountType negative.
        If h117 = &HD Then pvFields.DiscountType = Decimal.Negate(pvFields.DiscountType)
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' ProtocolChain and StocktakeChain are text, so no sign or digit rules apply to them.
            pvFields.ProtocolChain = New String(pvFieldsIntern.ProtketteValue).Trim
        Else
            ' The untrimmed ProtocolChain keeps the full width of ProtketteValue.
            pvFields.ProtocolChain = New String(pvFieldsIntern.ProtketteValue)
        End If
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' StocktakeChain follows the same trimming rule as ProtocolChain.
            pvFields.StocktakeChain = New String(pvFieldsIntern.InventurketteValue).Trim
        Else
            ' On this branch StocktakeChain is exactly as long as InventurketteValue.
            pvFields.StocktakeChain = New String(pvFieldsIntern.InventurketteValue)
        End If
        '
        ' Zahl kopieren
        '
        Dim zahl51 As New System.Text.StringBuilder(1)
        Dim h134 As Integer
        Dim h135 As Integer
        ' Example: byte 0C gives "0", so ChainSalesZero is 0.
        h135 = (pvFieldsIntern.Ketteumsatz0Value(0) And &HF0) / 16
        zahl51.Insert(0, h135)
        For h134 = 2 To 1
            h135 = pvFieldsIntern.Ketteumsatz0Value(1 - h134)
            h135 = h135 And &HF
            zahl51.Insert(0, h135)
            h135 = (pvFieldsIntern.Ketteumsatz0Value(1 - h134) And &HF0) / 16
            zahl51.Insert(0, h135)
        Next
        ' ChainSalesZero through RoomDesign are one byte each: one digit, -9 to 9.
        pvFields.ChainSalesZero = Decimal.Parse(zahl51.ToString)
        h135 = pvFieldsIntern.Ketteumsatz0Value(0) And &HF
        ' Sign nibble D on byte 0 makes ChainSalesZero negative.
        If h135 = &HD Then pvFields.ChainSalesZero = Decimal.Negate(pvFields.ChainSalesZero)
        '
        ' Zahl kopieren
        '
        Dim zahl52 As New System.Text.StringBuilder(1)
        Dim h137 As Integer
        Dim h138 As Integer
        ' Example: byte 7C gives &H70 = 112, and 112 / 16 = 7, so TicketMove is 7.
        h138 = (pvFieldsIntern.TiverschiebenValue(0) And &HF0) / 16
        zahl52.Insert(0, h138)
        For h137 = 2 To 1
            h138 = pvFieldsIntern.TiverschiebenValue(1 - h137)
            h138 = h138 And &HF
            zahl52.Insert(0, h138)
            h138 = (pvFieldsIntern.TiverschiebenValue(1 - h137) And &HF0) / 16
            zahl52.Insert(0, h138)
        Next
        pvFields.TicketMove = Decimal.Parse(zahl52.ToString)
        h138 = pvFieldsIntern.TiverschiebenValue(0) And &HF
        If h138 = &HD Then pvFields.TicketMove = Decimal.Negate(pvFields.TicketMove)
        '
        ' Zahl kopieren
        '
        Dim zahl53 As New System.Text.StringBuilder(1)
        Dim h140 As Integer
        Dim h141 As Integer
        ' Example: byte 3C gives 3, so TicketDesign is 3.
        h141 = (pvFieldsIntern.TigestaltungValue(0) And &HF0) / 16
        zahl53.Insert(0, h141)
        For h140 = 2 To 1
            h141 = pvFieldsIntern.TigestaltungValue(1 - h140)
            h141 = h141 And &HF
            zahl53.Insert(0, h141)
            h141 = (pvFieldsIntern.TigestaltungValue(1 - h140) And &HF0) / 16
            zahl53.Insert(0, h141)
        Next
        pvFields.TicketDesign = Decimal.Parse(zahl53.ToString)
        h141 = pvFieldsIntern.TigestaltungValue(0) And &HF
        If h141 = &HD Then pvFields.TicketDesign = Decimal.Negate(pvFields.TicketDesign)
        '
        ' Zahl kopieren
        '
        Dim zahl54 As New System.Text.StringBuilder(1)
        Dim h143 As Integer
        Dim h144 As Integer
        ' Example: byte 6D gives "6" and then -6 after the sign check.
        h144 = (pvFieldsIntern.RaumgestaltungValue(0) And &HF0) / 16
        zahl54.Insert(0, h144)
        For h143 = 2 To 1
            h144 = pvFieldsIntern.RaumgestaltungValue(1 - h143)
            h144 = h144 And &HF
            zahl54.Insert(0, h144)
            h144 = (pvFieldsIntern.RaumgestaltungValue(1 - h143) And &HF0) / 16
            zahl54.Insert(0, h144)
        Next
        pvFields.RoomDesign = Decimal.Parse(zahl54.ToString)
        h144 = pvFieldsIntern.RaumgestaltungValue(0) And &HF
        If h144 = &HD Then pvFields.RoomDesign = Decimal.Negate(pvFields.RoomDesign)
        '
        ' Zahl kopieren
        '
        Dim zahl55 As New System.Text.StringBuilder(2)
        Dim h146 As Integer
        Dim h147 As Integer
        ' RoomNumberDefault starts with byte 1's high nibble. Example: for bytes 01 5C, &H50 = 80
        ' and 80 / 16 = 5.
        h147 = (pvFieldsIntern.VorgaberaumnrValue(1) And &HF0) / 16
        zahl55.Insert(0, h147)
        For h146 = 2 To 2
            ' In the example, byte 0 (&H01) puts 1 and then 0 in front, giving "015".
            h147 = pvFieldsIntern.VorgaberaumnrValue(2 - h146)
            h147 = h147 And &HF
            zahl55.Insert(0, h147)
            h147 = (pvFieldsIntern.VorgaberaumnrValue(2 - h146) And &HF0) / 16
            zahl55.Insert(0, h147)
        Next
        ' RoomNumberDefault is two bytes: whole, from -999 to 999.
        pvFields.RoomNumberDefault = Decimal.Parse(zahl55.ToString)
        ' "015" parses as 15, and sign nibble C leaves it positive.
        h147 = pvFieldsIntern.VorgaberaumnrValue(1) And &HF
        If h147 = &HD Then pvFields.RoomNumberDefault = Decimal.Negate(pvFields.RoomNumberDefault)
        '
        ' Zahl kopieren
        '
        Dim zahl56 As New System.Text.StringBuilder(1)
        Dim h149 As Integer
        Dim h150 As Integer
        ' Example: byte 1C gives "1", so IncludeTypesZi is 1.
        h150 = (pvFieldsIntern.MitzistartenValue(0) And &HF0) / 16
        zahl56.Insert(0, h150)
        For h149 = 2 To 1
            h150 = pvFieldsIntern.MitzistartenValue(1 - h149)
            h150 = h150 And &HF
            zahl56.Insert(0, h150)
            h150 = (pvFieldsIntern.MitzistartenValue(1 - h149) And &HF0) / 16
            zahl56.Insert(0, h150)
        Next
        ' From IncludeTypesZi down to StockOnHand, every packed field is one byte. Each gives a
        ' single digit from -9 to 9 and is negative only when its sign nibble is D.
        pvFields.IncludeTypesZi = Decimal.Parse(zahl56.ToString)
        h150 = pvFieldsIntern.MitzistartenValue(0) And &HF
        If h150 = &HD Then pvFields.IncludeTypesZi = Decimal.Negate(pvFields.IncludeTypesZi)
        '
        ' Zahl kopieren
        '
        Dim zahl57 As New System.Text.StringBuilder(1)
        Dim h152 As Integer
        Dim h153 As Integer
        ' Example: byte 0C gives "0", so ShowMasterData is 0.
        h153 = (pvFieldsIntern.StammgaanzeigenValue(0) And &HF0) / 16
        zahl57.Insert(0, h153)
        For h152 = 2 To 1
            h153 = pvFieldsIntern.StammgaanzeigenValue(1 - h152)
            h153 = h153 And &HF
            zahl57.Insert(0, h153)
            h153 = (pvFieldsIntern.StammgaanzeigenValue(1 - h152) And &HF0) / 16
            zahl57.Insert(0, h153)
        Next
        pvFields.ShowMasterData = Decimal.Parse(zahl57.ToString)
        h153 = pvFieldsIntern.StammgaanzeigenValue(0) And &HF
        If h153 = &HD Then pvFields.ShowMasterData = Decimal.Negate(pvFields.ShowMasterData)
        '
        ' Zahl kopieren
        '
        Dim zahl58 As New System.Text.StringBuilder(1)
        Dim h155 As Integer
        Dim h156 As Integer
        ' Example: byte 2C gives &H20 = 32, and 32 / 16 = 2, so AutoTicketAssignment is 2.
        h156 = (pvFieldsIntern.AutotizuordnungValue(0) And &HF0) / 16
        zahl58.Insert(0, h156)
        For h155 = 2 To 1
            h156 = pvFieldsIntern.AutotizuordnungValue(1 - h155)
            h156 = h156 And &HF
            zahl58.Insert(0, h156)
            h156 = (pvFieldsIntern.AutotizuordnungValue(1 - h155) And &HF0) / 16
            zahl58.Insert(0, h156)
        Next
        pvFields.AutoTicketAssignment = Decimal.Parse(zahl58.ToString)
        h156 = pvFieldsIntern.AutotizuordnungValue(0) And &HF
        If h156 = &HD Then pvFields.AutoTicketAssignment = Decimal.Negate(pvFields.AutoTicketAssignment)
        '
        ' Zahl kopieren
        '
        Dim zahl59 As New System.Text.StringBuilder(1)
        Dim h158 As Integer
        Dim h159 As Integer
        ' Example: byte 1D gives "1" here and -1 after the sign check.
        h159 = (pvFieldsIntern.MitbeltistartenValue(0) And &HF0) / 16
        zahl59.Insert(0, h159)
        For h158 = 2 To 1
            h159 = pvFieldsIntern.MitbeltistartenValue(1 - h158)
            h159 = h159 And &HF
            zahl59.Insert(0, h159)
            h159 = (pvFieldsIntern.MitbeltistartenValue(1 - h158) And &HF0) / 16
            zahl59.Insert(0, h159)
        Next
        pvFields.IncludeTypesBelt = Decimal.Parse(zahl59.ToString)
        h159 = pvFieldsIntern.MitbeltistartenValue(0) And &HF
        If h159 = &HD Then pvFields.IncludeTypesBelt = Decimal.Negate(pvFields.IncludeTypesBelt)
        '
        ' Zahl kopieren
        '
        Dim zahl60 As New System.Text.StringBuilder(1)
        Dim h161 As Integer
        Dim h162 As Integer
        ' Example: byte 9C gives 9, so Screenshot is 9.
        h162 = (pvFieldsIntern.ScreenshotValue(0) And &HF0) / 16
        zahl60.Insert(0, h162)
        For h161 = 2 To 1
            h162 = pvFieldsIntern.ScreenshotValue(1 - h161)
            h162 = h162 And &HF
            zahl60.Insert(0, h162)
            h162 = (pvFieldsIntern.ScreenshotValue(1 - h161) And &HF0) / 16
            zahl60.Insert(0, h162)
        Next
        pvFields.Screenshot = Decimal.Parse(zahl60.ToString)
        h162 = pvFieldsIntern.ScreenshotValue(0) And &HF
        If h162 = &HD Then pvFields.Screenshot = Decimal.Negate(pvFields.Screenshot)
        '
        ' Zahl kopieren
        '
        Dim zahl61 As New System.Text.StringBuilder(1)
        Dim h164 As Integer
        Dim h165 As Integer
        ' Example: byte 4C gives &H40 = 64, and 64 / 16 = 4.
        h165 = (pvFieldsIntern.TireservierungValue(0) And &HF0) / 16
        zahl61.Insert(0, h165)
        For h164 = 2 To 1
            h165 = pvFieldsIntern.TireservierungValue(1 - h164)
            h165 = h165 And &HF
            zahl61.Insert(0, h165)
            h165 = (pvFieldsIntern.TireservierungValue(1 - h164) And &HF0) / 16
            zahl61.Insert(0, h165)
        Next
        pvFields.TicketReservation = Decimal.Parse(zahl61.ToString)
        h165 = pvFieldsIntern.TireservierungValue(0) And &HF
        If h165 = &HD Then pvFields.TicketReservation = Decimal.Negate(pvFields.TicketReservation)
        '
        ' Zahl kopieren
        '
        Dim zahl62 As New System.Text.StringBuilder(1)
        Dim h167 As Integer
        Dim h168 As Integer
        ' Example: byte 1C gives 1, so RecordChangedYesterday is 1.
        h168 = (pvFieldsIntern.RekorraendernzaValue(0) And &HF0) / 16
        zahl62.Insert(0, h168)
        For h167 = 2 To 1
            h168 = pvFieldsIntern.RekorraendernzaValue(1 - h167)
            h168 = h168 And &HF
            zahl62.Insert(0, h168)
            h168 = (pvFieldsIntern.RekorraendernzaValue(1 - h167) And &HF0) / 16
            zahl62.Insert(0, h168)
        Next
        pvFields.RecordChangedYesterday = Decimal.Parse(zahl62.ToString)
        h168 = pvFieldsIntern.RekorraendernzaValue(0) And &HF
        If h168 = &HD Then pvFields.RecordChangedYesterday = Decimal.Negate(pvFields.RecordChangedYesterday)
        '
        ' Zahl kopieren
        '
        Dim zahl63 As New System.Text.StringBuilder(1)
        Dim h170 As Integer
        Dim h171 As Integer
        ' Example: byte 0F gives 0. F is not D, so RecordChangedToday stays 0.
        h171 = (pvFieldsIntern.RekorraendheuteValue(0) And &HF0) / 16
        zahl63.Insert(0, h171)
        For h170 = 2 To 1
            h171 = pvFieldsIntern.RekorraendheuteValue(1 - h170)
            h171 = h171 And &HF
            zahl63.Insert(0, h171)
            h171 = (pvFieldsIntern.RekorraendheuteValue(1 - h170) And &HF0) / 16
            zahl63.Insert(0, h171)
        Next
        pvFields.RecordChangedToday = Decimal.Parse(zahl63.ToString)
        h171 = pvFieldsIntern.RekorraendheuteValue(0) And &HF
        If h171 = &HD Then pvFields.RecordChangedToday = Decimal.Negate(pvFields.RecordChangedToday)
        '
        ' Zahl kopieren
        '
        Dim zahl64 As New System.Text.StringBuilder(1)
        Dim h173 As Integer
        Dim h174 As Integer
        ' Example: byte 5C gives &H50 = 80, and 80 / 16 = 5.
        h174 = (pvFieldsIntern.RekorransfruehValue(0) And &HF0) / 16
        zahl64.Insert(0, h174)
        For h173 = 2 To 1
            h174 = pvFieldsIntern.RekorransfruehValue(1 - h173)
            h174 = h174 And &HF
            zahl64.Insert(0, h174)
            h174 = (pvFieldsIntern.RekorransfruehValue(1 - h173) And &HF0) / 16
            zahl64.Insert(0, h174)
        Next
        pvFields.RecordOnEarlyMorning = Decimal.Parse(zahl64.ToString)
        h174 = pvFieldsIntern.RekorransfruehValue(0) And &HF
        If h174 = &HD Then pvFields.RecordOnEarlyMorning = Decimal.Negate(pvFields.RecordOnEarlyMorning)
        '
        ' Zahl kopieren
        '
        Dim zahl65 As New System.Text.StringBuilder(1)
        Dim h176 As Integer
        Dim h177 As Integer
        ' Example: byte 2D gives "2" and then -2.
        h177 = (pvFieldsIntern.RekorransheuteValue(0) And &HF0) / 16
        zahl65.Insert(0, h177)
        For h176 = 2 To 1
            h177 = pvFieldsIntern.RekorransheuteValue(1 - h176)
            h177 = h177 And &HF
            zahl65.Insert(0, h177)
            h177 = (pvFieldsIntern.RekorransheuteValue(1 - h176) And &HF0) / 16
            zahl65.Insert(0, h177)
        Next
        pvFields.RecordOnToday = Decimal.Parse(zahl65.ToString)
        h177 = pvFieldsIntern.RekorransheuteValue(0) And &HF
        If h177 = &HD Then pvFields.RecordOnToday = Decimal.Negate(pvFields.RecordOnToday)
        '
        ' Zahl kopieren
        '
        Dim zahl66 As New System.Text.StringBuilder(1)
        Dim h179 As Integer
        Dim h180 As Integer
        ' Example: byte 3C gives 3, so RecordReversal is 3.
        h180 = (pvFieldsIntern.RekorrrgstornoValue(0) And &HF0) / 16
        zahl66.Insert(0, h180)
        For h179 = 2 To 1
            h180 = pvFieldsIntern.RekorrrgstornoValue(1 - h179)
            h180 = h180 And &HF
            zahl66.Insert(0, h180)
            h180 = (pvFieldsIntern.RekorrrgstornoValue(1 - h179) And &HF0) / 16
            zahl66.Insert(0, h180)
        Next
        pvFields.RecordReversal = Decimal.Parse(zahl66.ToString)
        h180 = pvFieldsIntern.RekorrrgstornoValue(0) And &HF
        If h180 = &HD Then pvFields.RecordReversal = Decimal.Negate(pvFields.RecordReversal)
        '
        ' Zahl kopieren
        '
        Dim zahl67 As New System.Text.StringBuilder(1)
        Dim h182 As Integer
        Dim h183 As Integer
        ' Example: byte 8C gives &H80 = 128, and 128 / 16 = 8.
        h183 = (pvFieldsIntern.SperrestoumbuValue(0) And &HF0) / 16
        zahl67.Insert(0, h183)
        For h182 = 2 To 1
            h183 = pvFieldsIntern.SperrestoumbuValue(1 - h182)
            h183 = h183 And &HF
            zahl67.Insert(0, h183)
            h183 = (pvFieldsIntern.SperrestoumbuValue(1 - h182) And &HF0) / 16
            zahl67.Insert(0, h183)
        Next
        pvFields.BlockedRest = Decimal.Parse(zahl67.ToString)
        h183 = pvFieldsIntern.SperrestoumbuValue(0) And &HF
        If h183 = &HD Then pvFields.BlockedRest = Decimal.Negate(pvFields.BlockedRest)
        '
        ' Zahl kopieren
        '
        Dim zahl68 As New System.Text.StringBuilder(1)
        Dim h185 As Integer
        Dim h186 As Integer
        ' Example: byte 1C gives 1, so TransferTicketBon is 1.
        h186 = (pvFieldsIntern.UmbutimitbonValue(0) And &HF0) / 16
        zahl68.Insert(0, h186)
        For h185 = 2 To 1
            h186 = pvFieldsIntern.UmbutimitbonValue(1 - h185)
            h186 = h186 And &HF
            zahl68.Insert(0, h186)
            h186 = (pvFieldsIntern.UmbutimitbonValue(1 - h185) And &HF0) / 16
            zahl68.Insert(0, h186)
        Next
        pvFields.TransferTicketBon = Decimal.Parse(zahl68.ToString)
        h186 = pvFieldsIntern.UmbutimitbonValue(0) And &HF
        If h186 = &HD Then pvFields.TransferTicketBon = Decimal.Negate(pvFields.TransferTicketBon)
        '
        ' Zahl kopieren
        '
        Dim zahl69 As New System.Text.StringBuilder(1)
        Dim h188 As Integer
        Dim h189 As Integer
        ' Example: byte 6C gives &H60 = 96, and 96 / 16 = 6.
        h189 = (pvFieldsIntern.UmbutiValue(0) And &HF0) / 16
        zahl69.Insert(0, h189)
        For h188 = 2 To 1
            h189 = pvFieldsIntern.UmbutiValue(1 - h188)
            h189 = h189 And &HF
            zahl69.Insert(0, h189)
            h189 = (pvFieldsIntern.UmbutiValue(1 - h188) And &HF0) / 16
            zahl69.Insert(0, h189)
        Next
        pvFields.TransferTicket = Decimal.Parse(zahl69.ToString)
        h189 = pvFieldsIntern.UmbutiValue(0) And &HF
        If h189 = &HD Then pvFields.TransferTicket = Decimal.Negate(pvFields.TransferTicket)
        '
        ' Zahl kopieren
        '
        Dim zahl70 As New System.Text.StringBuilder(1)
        Dim h191 As Integer
        Dim h192 As Integer
        ' Example: byte 0C gives 0, so TransferZi is 0.
        h192 = (pvFieldsIntern.UmbuziValue(0) And &HF0) / 16
        zahl70.Insert(0, h192)
        For h191 = 2 To 1
            h192 = pvFieldsIntern.UmbuziValue(1 - h191)
            h192 = h192 And &HF
            zahl70.Insert(0, h192)
            h192 = (pvFieldsIntern.UmbuziValue(1 - h191) And &HF0) / 16
            zahl70.Insert(0, h192)
        Next
        pvFields.TransferZi = Decimal.Parse(zahl70.ToString)
        h192 = pvFieldsIntern.UmbuziValue(0) And &HF
        If h192 = &HD Then pvFields.TransferZi = Decimal.Negate(pvFields.TransferZi)
        '
        ' Zahl kopieren
        '
        Dim zahl71 As New System.Text.StringBuilder(1)
        Dim h194 As Integer
        Dim h195 As Integer
        ' Example: byte 7D gives "7" here and -7 after the sign check.
        h195 = (pvFieldsIntern.UmbuaufsatiValue(0) And &HF0) / 16
        zahl71.Insert(0, h195)
        For h194 = 2 To 1
            h195 = pvFieldsIntern.UmbuaufsatiValue(1 - h194)
            h195 = h195 And &HF
            zahl71.Insert(0, h195)
            h195 = (pvFieldsIntern.UmbuaufsatiValue(1 - h194) And &HF0) / 16
            zahl71.Insert(0, h195)
        Next
        pvFields.TransferSurcharge = Decimal.Parse(zahl71.ToString)
        h195 = pvFieldsIntern.UmbuaufsatiValue(0) And &HF
        If h195 = &HD Then pvFields.TransferSurcharge = Decimal.Negate(pvFields.TransferSurcharge)
        '
        ' Zahl kopieren
        '
        Dim zahl72 As New System.Text.StringBuilder(1)
        Dim h197 As Integer
        Dim h198 As Integer
        ' Example: byte 2C gives 2, so TicketHandover is 2.
        h198 = (pvFieldsIntern.TiuebergabeValue(0) And &HF0) / 16
        zahl72.Insert(0, h198)
        For h197 = 2 To 1
            h198 = pvFieldsIntern.TiuebergabeValue(1 - h197)
            h198 = h198 And &HF
            zahl72.Insert(0, h198)
            h198 = (pvFieldsIntern.TiuebergabeValue(1 - h197) And &HF0) / 16
            zahl72.Insert(0, h198)
        Next
        pvFields.TicketHandover = Decimal.Parse(zahl72.ToString)
        h198 = pvFieldsIntern.TiuebergabeValue(0) And &HF
        If h198 = &HD Then pvFields.TicketHandover = Decimal.Negate(pvFields.TicketHandover)
        '
        ' Zahl kopieren
        '
        Dim zahl73 As New System.Text.StringBuilder(1)
        Dim h200 As Integer
        Dim h201 As Integer
        ' Example: byte 3F gives 3. F leaves TicketTakeover positive.
        h201 = (pvFieldsIntern.TiuebernahmeValue(0) And &HF0) / 16
        zahl73.Insert(0, h201)
        For h200 = 2 To 1
            h201 = pvFieldsIntern.TiuebernahmeValue(1 - h200)
            h201 = h201 And &HF
            zahl73.Insert(0, h201)
            h201 = (pvFieldsIntern.TiuebernahmeValue(1 - h200) And &HF0) / 16
            zahl73.Insert(0, h201)
        Next
        pvFields.TicketTakeover = Decimal.Parse(zahl73.ToString)
        h201 = pvFieldsIntern.TiuebernahmeValue(0) And &HF
        If h201 = &HD Then pvFields.TicketTakeover = Decimal.Negate(pvFields.TicketTakeover)
        '
        ' Zahl kopieren
        '
        Dim zahl74 As New System.Text.StringBuilder(1)
        Dim h203 As Integer
        Dim h204 As Integer
        ' Example: byte 9C gives &H90 = 144, and 144 / 16 = 9, so Edition is 9.
        h204 = (pvFieldsIntern.FassungValue(0) And &HF0) / 16
        zahl74.Insert(0, h204)
        For h203 = 2 To 1
            h204 = pvFieldsIntern.FassungValue(1 - h203)
            h204 = h204 And &HF
            zahl74.Insert(0, h204)
            h204 = (pvFieldsIntern.FassungValue(1 - h203) And &HF0) / 16
            zahl74.Insert(0, h204)
        Next
        pvFields.Edition = Decimal.Parse(zahl74.ToString)
        h204 = pvFieldsIntern.FassungValue(0) And &HF
        If h204 = &HD Then pvFields.Edition = Decimal.Negate(pvFields.Edition)
        '
        ' Zahl kopieren
        '
        Dim zahl75 As New System.Text.StringBuilder(1)
        Dim h206 As Integer
        Dim h207 As Integer
        ' Example: byte 1C gives 1, so GoodsReceipt is 1.
        h207 = (pvFieldsIntern.WareneingangValue(0) And &HF0) / 16
        zahl75.Insert(0, h207)
        For h206 = 2 To 1
            h207 = pvFieldsIntern.WareneingangValue(1 - h206)
            h207 = h207 And &HF
            zahl75.Insert(0, h207)
            h207 = (pvFieldsIntern.WareneingangValue(1 - h206) And &HF0) / 16
            zahl75.Insert(0, h207)
        Next
        pvFields.GoodsReceipt = Decimal.Parse(zahl75.ToString)
        h207 = pvFieldsIntern.WareneingangValue(0) And &HF
        If h207 = &HD Then pvFields.GoodsReceipt = Decimal.Negate(pvFields.GoodsReceipt)
        '
        ' Zahl kopieren
        '
        Dim zahl76 As New System.Text.StringBuilder(1)
        Dim h209 As Integer
        Dim h210 As Integer
        ' Example: byte 4D gives "4" and then -4.
        h210 = (pvFieldsIntern.UmbulagerValue(0) And &HF0) / 16
        zahl76.Insert(0, h210)
        For h209 = 2 To 1
            h210 = pvFieldsIntern.UmbulagerValue(1 - h209)
            h210 = h210 And &HF
            zahl76.Insert(0, h210)
            h210 = (pvFieldsIntern.UmbulagerValue(1 - h209) And &HF0) / 16
            zahl76.Insert(0, h210)
        Next
        pvFields.TransferWarehouse = Decimal.Parse(zahl76.ToString)
        h210 = pvFieldsIntern.UmbulagerValue(0) And &HF
        If h210 = &HD Then pvFields.TransferWarehouse = Decimal.Negate(pvFields.TransferWarehouse)
        '
        ' Zahl kopieren
        '
        Dim zahl77 As New System.Text.StringBuilder(1)
        Dim h212 As Integer
        Dim h213 As Integer
        ' Example: byte 5C gives &H50 = 80, and 80 / 16 = 5, so Invoice is 5.
        h213 = (pvFieldsIntern.RechnungValue(0) And &HF0) / 16
        zahl77.Insert(0, h213)
        For h212 = 2 To 1
            h213 = pvFieldsIntern.RechnungValue(1 - h212)
            h213 = h213 And &HF
            zahl77.Insert(0, h213)
            h213 = (pvFieldsIntern.RechnungValue(1 - h212) And &HF0) / 16
            zahl77.Insert(0, h213)
        Next
        pvFields.Invoice = Decimal.Parse(zahl77.ToString)
        h213 = pvFieldsIntern.RechnungValue(0) And &HF
        If h213 = &HD Then pvFields.Invoice = Decimal.Negate(pvFields.Invoice)
        '
        ' Zahl kopieren
        '
        Dim zahl78 As New System.Text.StringBuilder(1)
        Dim h215 As Integer
        Dim h216 As Integer
        ' Example: byte 0C gives 0, so InterimInvoice is 0.
        h216 = (pvFieldsIntern.ZwrechnungValue(0) And &HF0) / 16
        zahl78.Insert(0, h216)
        For h215 = 2 To 1
            h216 = pvFieldsIntern.ZwrechnungValue(1 - h215)
            h216 = h216 And &HF
            zahl78.Insert(0, h216)
            h216 = (pvFieldsIntern.ZwrechnungValue(1 - h215) And &HF0) / 16
            zahl78.Insert(0, h216)
        Next
        pvFields.InterimInvoice = Decimal.Parse(zahl78.ToString)
        h216 = pvFieldsIntern.ZwrechnungValue(0) And &HF
        If h216 = &HD Then pvFields.InterimInvoice = Decimal.Negate(pvFields.InterimInvoice)
        '
        ' Zahl kopieren
        '
        Dim zahl79 As New System.Text.StringBuilder(1)
        Dim h218 As Integer
        Dim h219 As Integer
        ' SettlementAmount is a single digit with no implied decimal places, so byte 6C gives
        ' exactly 6.
        h219 = (pvFieldsIntern.AbrsatischValue(0) And &HF0) / 16
        zahl79.Insert(0, h219)
        For h218 = 2 To 1
            h219 = pvFieldsIntern.AbrsatischValue(1 - h218)
            h219 = h219 And &HF
            zahl79.Insert(0, h219)
            h219 = (pvFieldsIntern.AbrsatischValue(1 - h218) And &HF0) / 16
            zahl79.Insert(0, h219)
        Next
        pvFields.SettlementAmount = Decimal.Parse(zahl79.ToString)
        h219 = pvFieldsIntern.AbrsatischValue(0) And &HF
        If h219 = &HD Then pvFields.SettlementAmount = Decimal.Negate(pvFields.SettlementAmount)
        '
        ' Zahl kopieren
        '
        Dim zahl80 As New System.Text.StringBuilder(1)
        Dim h221 As Integer
        Dim h222 As Integer
        ' Example: byte 2D gives "2" and then -2 for VoucherBonus.
        h222 = (pvFieldsIntern.ZwbonsbValue(0) And &HF0) / 16
        zahl80.Insert(0, h222)
        For h221 = 2 To 1
            h222 = pvFieldsIntern.ZwbonsbValue(1 - h221)
            h222 = h222 And &HF
            zahl80.Insert(0, h222)
            h222 = (pvFieldsIntern.ZwbonsbValue(1 - h221) And &HF0) / 16
            zahl80.Insert(0, h222)
        Next
        pvFields.VoucherBonus = Decimal.Parse(zahl80.ToString)
        h222 = pvFieldsIntern.ZwbonsbValue(0) And &HF
        If h222 = &HD Then pvFields.VoucherBonus = Decimal.Negate(pvFields.VoucherBonus)
        '
        ' Zahl kopieren
        '
        Dim zahl81 As New System.Text.StringBuilder(1)
        Dim h224 As Integer
        Dim h225 As Integer
        ' Example: byte 8C gives &H80 = 128, and 128 / 16 = 8, so HouseAccount is 8.
        h225 = (pvFieldsIntern.MaisonValue(0) And &HF0) / 16
        zahl81.Insert(0, h225)
        For h224 = 2 To 1
            h225 = pvFieldsIntern.MaisonValue(1 - h224)
            h225 = h225 And &HF
            zahl81.Insert(0, h225)
            h225 = (pvFieldsIntern.MaisonValue(1 - h224) And &HF0) / 16
            zahl81.Insert(0, h225)
        Next
        pvFields.HouseAccount = Decimal.Parse(zahl81.ToString)
        h225 = pvFieldsIntern.MaisonValue(0) And &HF
        If h225 = &HD Then pvFields.HouseAccount = Decimal.Negate(pvFields.HouseAccount)
        '
        ' Zahl kopieren
        '
        Dim zahl82 As New System.Text.StringBuilder(1)
        Dim h227 As Integer
        Dim h228 As Integer
        ' Example: byte 1C gives 1, so OnlyOwnEntries is 1.
        h228 = (pvFieldsIntern.NureigenetiValue(0) And &HF0) / 16
        zahl82.Insert(0, h228)
        For h227 = 2 To 1
            h228 = pvFieldsIntern.NureigenetiValue(1 - h227)
            h228 = h228 And &HF
            zahl82.Insert(0, h228)
            h228 = (pvFieldsIntern.NureigenetiValue(1 - h227) And &HF0) / 16
            zahl82.Insert(0, h228)
        Next
        pvFields.OnlyOwnEntries = Decimal.Parse(zahl82.ToString)
        h228 = pvFieldsIntern.NureigenetiValue(0) And &HF
        If h228 = &HD Then pvFields.OnlyOwnEntries = Decimal.Negate(pvFields.OnlyOwnEntries)
        '
        ' Zahl kopieren
        '
        Dim zahl83 As New System.Text.StringBuilder(1)
        Dim h230 As Integer
        Dim h231 As Integer
        ' Example: byte 3C gives &H30 = 48, and 48 / 16 = 3.
        h231 = (pvFieldsIntern.AlletiabrechnenValue(0) And &HF0) / 16
        zahl83.Insert(0, h231)
        For h230 = 2 To 1
            h231 = pvFieldsIntern.AlletiabrechnenValue(1 - h230)
            h231 = h231 And &HF
            zahl83.Insert(0, h231)
            h231 = (pvFieldsIntern.AlletiabrechnenValue(1 - h230) And &HF0) / 16
            zahl83.Insert(0, h231)
        Next
        pvFields.SettleAllTips = Decimal.Parse(zahl83.ToString)
        h231 = pvFieldsIntern.AlletiabrechnenValue(0) And &HF
        If h231 = &HD Then pvFields.SettleAllTips = Decimal.Negate(pvFields.SettleAllTips)
        '
        ' Zahl kopieren
        '
        Dim zahl84 As New System.Text.StringBuilder(1)
        Dim h233 As Integer
        Dim h234 As Integer
        ' Example: byte 0F gives 0. F leaves CardChange positive.
        h234 = (pvFieldsIntern.KartenwechselValue(0) And &HF0) / 16
        zahl84.Insert(0, h234)
        For h233 = 2 To 1
            h234 = pvFieldsIntern.KartenwechselValue(1 - h233)
            h234 = h234 And &HF
            zahl84.Insert(0, h234)
            h234 = (pvFieldsIntern.KartenwechselValue(1 - h233) And &HF0) / 16
            zahl84.Insert(0, h234)
        Next
        pvFields.CardChange = Decimal.Parse(zahl84.ToString)
        h234 = pvFieldsIntern.KartenwechselValue(0) And &HF
        If h234 = &HD Then pvFields.CardChange = Decimal.Negate(pvFields.CardChange)
        '
        ' Zahl kopieren
        '
        Dim zahl85 As New System.Text.StringBuilder(1)
        Dim h236 As Integer
        Dim h237 As Integer
        ' Example: byte 7C gives 7, so ImmediateCorrection is 7.
        h237 = (pvFieldsIntern.SofortkorrValue(0) And &HF0) / 16
        zahl85.Insert(0, h237)
        For h236 = 2 To 1
            h237 = pvFieldsIntern.SofortkorrValue(1 - h236)
            h237 = h237 And &HF
            zahl85.Insert(0, h237)
            h237 = (pvFieldsIntern.SofortkorrValue(1 - h236) And &HF0) / 16
            zahl85.Insert(0, h237)
        Next
        pvFields.ImmediateCorrection = Decimal.Parse(zahl85.ToString)
        h237 = pvFieldsIntern.SofortkorrValue(0) And &HF
        If h237 = &HD Then pvFields.ImmediateCorrection = Decimal.Negate(pvFields.ImmediateCorrection)
        '
        ' Zahl kopieren
        '
        Dim zahl86 As New System.Text.StringBuilder(1)
        Dim h239 As Integer
        Dim h240 As Integer
        ' Example: byte 4C gives &H40 = 64, and 64 / 16 = 4.
        h240 = (pvFieldsIntern.BelegtetidruckValue(0) And &HF0) / 16
        zahl86.Insert(0, h240)
        For h239 = 2 To 1
            h240 = pvFieldsIntern.BelegtetidruckValue(1 - h239)
            h240 = h240 And &HF
            zahl86.Insert(0, h240)
            h240 = (pvFieldsIntern.BelegtetidruckValue(1 - h239) And &HF0) / 16
            zahl86.Insert(0, h240)
        Next
        ' ReceiptPrintedTime holds one digit, -9 to 9.
        pvFields.ReceiptPrintedTime = Decimal.Parse(zahl86.ToString)
        h240 = pvFieldsIntern.BelegtetidruckValue(0) And &HF
        If h240 = &HD Then pvFields.ReceiptPrintedTime = Decimal.Negate(pvFields.ReceiptPrintedTime)
        '
        ' Zahl kopieren
        '
        Dim zahl87 As New System.Text.StringBuilder(1)
        Dim h242 As Integer
        Dim h243 As Integer
        ' Example: byte 9D gives "9" and then -9, the smallest value a one-byte field can hold.
        h243 = (pvFieldsIntern.KarteiValue(0) And &HF0) / 16
        zahl87.Insert(0, h243)
        For h242 = 2 To 1
            h243 = pvFieldsIntern.KarteiValue(1 - h242)
            h243 = h243 And &HF
            zahl87.Insert(0, h243)
            h243 = (pvFieldsIntern.KarteiValue(1 - h242) And &HF0) / 16
            zahl87.Insert(0, h243)
        Next
        pvFields.CardFile = Decimal.Parse(zahl87.ToString)
        h243 = pvFieldsIntern.KarteiValue(0) And &HF
        If h243 = &HD Then pvFields.CardFile = Decimal.Negate(pvFields.CardFile)
        '
        ' Zahl kopieren
        '
        Dim zahl88 As New System.Text.StringBuilder(1)
        Dim h245 As Integer
        Dim h246 As Integer
        ' Example: byte 1C gives 1, so AdOverview is 1.
        h246 = (pvFieldsIntern.AdruebersichtValue(0) And &HF0) / 16
        zahl88.Insert(0, h246)
        For h245 = 2 To 1
            h246 = pvFieldsIntern.AdruebersichtValue(1 - h245)
            h246 = h246 And &HF
            zahl88.Insert(0, h246)
            h246 = (pvFieldsIntern.AdruebersichtValue(1 - h245) And &HF0) / 16
            zahl88.Insert(0, h246)
        Next
        pvFields.AdOverview = Decimal.Parse(zahl88.ToString)
        h246 = pvFieldsIntern.AdruebersichtValue(0) And &HF
        If h246 = &HD Then pvFields.AdOverview = Decimal.Negate(pvFields.AdOverview)
        '
        ' Zahl kopieren
        '
        Dim zahl89 As New System.Text.StringBuilder(1)
        Dim h248 As Integer
        Dim h249 As Integer
        ' Example: byte 5C gives &H50 = 80, and 80 / 16 = 5.
        h249 = (pvFieldsIntern.UmsatzabfrageValue(0) And &HF0) / 16
        zahl89.Insert(0, h249)
        For h248 = 2 To 1
            h249 = pvFieldsIntern.UmsatzabfrageValue(1 - h248)
            h249 = h249 And &HF
            zahl89.Insert(0, h249)
            h249 = (pvFieldsIntern.UmsatzabfrageValue(1 - h248) And &HF0) / 16
            zahl89.Insert(0, h249)
        Next
        pvFields.SalesQuery = Decimal.Parse(zahl89.ToString)
        h249 = pvFieldsIntern.UmsatzabfrageValue(0) And &HF
        If h249 = &HD Then pvFields.SalesQuery = Decimal.Negate(pvFields.SalesQuery)
        '
        ' Zahl kopieren
        '
        Dim zahl90 As New System.Text.StringBuilder(1)
        Dim h251 As Integer
        Dim h252 As Integer
        ' Example: byte 2C gives 2. Prepayment carries no decimal places here.
        h252 = (pvFieldsIntern.AnzahlungValue(0) And &HF0) / 16
        zahl90.Insert(0, h252)
        For h251 = 2 To 1
            h252 = pvFieldsIntern.AnzahlungValue(1 - h251)
            h252 = h252 And &HF
            zahl90.Insert(0, h252)
            h252 = (pvFieldsIntern.AnzahlungValue(1 - h251) And &HF0) / 16
            zahl90.Insert(0, h252)
        Next
        pvFields.Prepayment = Decimal.Parse(zahl90.ToString)
        h252 = pvFieldsIntern.AnzahlungValue(0) And &HF
        If h252 = &HD Then pvFields.Prepayment = Decimal.Negate(pvFields.Prepayment)
        '
        ' Zahl kopieren
        '
        Dim zahl91 As New System.Text.StringBuilder(1)
        Dim h254 As Integer
        Dim h255 As Integer
        ' Example: byte 6D gives "6" and then -6.
        h255 = (pvFieldsIntern.MenuebestuebernValue(0) And &HF0) / 16
        zahl91.Insert(0, h255)
        For h254 = 2 To 1
            h255 = pvFieldsIntern.MenuebestuebernValue(1 - h254)
            h255 = h255 And &HF
            zahl91.Insert(0, h255)
            h255 = (pvFieldsIntern.MenuebestuebernValue(1 - h254) And &HF0) / 16
            zahl91.Insert(0, h255)
        Next
        pvFields.MenuTransfer = Decimal.Parse(zahl91.ToString)
        h255 = pvFieldsIntern.MenuebestuebernValue(0) And &HF
        If h255 = &HD Then pvFields.MenuTransfer = Decimal.Negate(pvFields.MenuTransfer)
        '
        ' Zahl kopieren
        '
        Dim zahl92 As New System.Text.StringBuilder(1)
        Dim h257 As Integer
        Dim h258 As Integer
        ' Example: byte 0C gives 0, so CreditCardJournal is 0.
        h258 = (pvFieldsIntern.CcjournValue(0) And &HF0) / 16
        zahl92.Insert(0, h258)
        For h257 = 2 To 1
            h258 = pvFieldsIntern.CcjournValue(1 - h257)
            h258 = h258 And &HF
            zahl92.Insert(0, h258)
            h258 = (pvFieldsIntern.CcjournValue(1 - h257) And &HF0) / 16
            zahl92.Insert(0, h258)
        Next
        pvFields.CreditCardJournal = Decimal.Parse(zahl92.ToString)
        h258 = pvFieldsIntern.CcjournValue(0) And &HF
        If h258 = &HD Then pvFields.CreditCardJournal = Decimal.Negate(pvFields.CreditCardJournal)
        '
        ' Zahl kopieren
        '
        Dim zahl93 As New System.Text.StringBuilder(1)
        Dim h260 As Integer
        Dim h261 As Integer
        ' Example: byte 3C gives &H30 = 48, and 48 / 16 = 3, so ProgramCode is 3.
        h261 = (pvFieldsIntern.PgmValue(0) And &HF0) / 16
        zahl93.Insert(0, h261)
        For h260 = 2 To 1
            h261 = pvFieldsIntern.PgmValue(1 - h260)
            h261 = h261 And &HF
            zahl93.Insert(0, h261)
            h261 = (pvFieldsIntern.PgmValue(1 - h260) And &HF0) / 16
            zahl93.Insert(0, h261)
        Next
        pvFields.ProgramCode = Decimal.Parse(zahl93.ToString)
        h261 = pvFieldsIntern.PgmValue(0) And &HF
        If h261 = &HD Then pvFields.ProgramCode = Decimal.Negate(pvFields.ProgramCode)
        '
        ' Zahl kopieren
        '
        Dim zahl94 As New System.Text.StringBuilder(1)
        Dim h263 As Integer
        Dim h264 As Integer
        ' Example: byte 8C gives 8, so PriceChange is 8.
        h264 = (pvFieldsIntern.PreisaenderungValue(0) And &HF0) / 16
        zahl94.Insert(0, h264)
        For h263 = 2 To 1
            h264 = pvFieldsIntern.PreisaenderungValue(1 - h263)
            h264 = h264 And &HF
            zahl94.Insert(0, h264)
            h264 = (pvFieldsIntern.PreisaenderungValue(1 - h263) And &HF0) / 16
            zahl94.Insert(0, h264)
        Next
        pvFields.PriceChange = Decimal.Parse(zahl94.ToString)
        h264 = pvFieldsIntern.PreisaenderungValue(0) And &HF
        If h264 = &HD Then pvFields.PriceChange = Decimal.Negate(pvFields.PriceChange)
        '
        ' Zahl kopieren
        '
        Dim zahl95 As New System.Text.StringBuilder(1)
        Dim h266 As Integer
        Dim h267 As Integer
        ' Example: byte 1D gives "1" and then -1.
        h267 = (pvFieldsIntern.SchankanabmeldValue(0) And &HF0) / 16
        zahl95.Insert(0, h267)
        For h266 = 2 To 1
            h267 = pvFieldsIntern.SchankanabmeldValue(1 - h266)
            h267 = h267 And &HF
            zahl95.Insert(0, h267)
            h267 = (pvFieldsIntern.SchankanabmeldValue(1 - h266) And &HF0) / 16
            zahl95.Insert(0, h267)
        Next
        pvFields.TapLogoff = Decimal.Parse(zahl95.ToString)
        h267 = pvFieldsIntern.SchankanabmeldValue(0) And &HF
        If h267 = &HD Then pvFields.TapLogoff = Decimal.Negate(pvFields.TapLogoff)
        '
        ' Zahl kopieren
        '
        Dim zahl96 As New System.Text.StringBuilder(1)
        Dim h269 As Integer
        Dim h270 As Integer
        ' Example: byte 4F gives 4. F leaves TapTimeMode positive.
        h270 = (pvFieldsIntern.SchanktimodeValue(0) And &HF0) / 16
        zahl96.Insert(0, h270)
        For h269 = 2 To 1
            h270 = pvFieldsIntern.SchanktimodeValue(1 - h269)
            h270 = h270 And &HF
            zahl96.Insert(0, h270)
            h270 = (pvFieldsIntern.SchanktimodeValue(1 - h269) And &HF0) / 16
            zahl96.Insert(0, h270)
        Next
        pvFields.TapTimeMode = Decimal.Parse(zahl96.ToString)
        h270 = pvFieldsIntern.SchanktimodeValue(0) And &HF
        If h270 = &HD Then pvFields.TapTimeMode = Decimal.Negate(pvFields.TapTimeMode)
        '
        ' Zahl kopieren
        '
        Dim zahl97 As New System.Text.StringBuilder(1)
        Dim h272 As Integer
        Dim h273 As Integer
        ' Example: byte 2C gives &H20 = 32, and 32 / 16 = 2.
        h273 = (pvFieldsIntern.ChipaufValue(0) And &HF0) / 16
        zahl97.Insert(0, h273)
        For h272 = 2 To 1
            h273 = pvFieldsIntern.ChipaufValue(1 - h272)
            h273 = h273 And &HF
            zahl97.Insert(0, h273)
            h273 = (pvFieldsIntern.ChipaufValue(1 - h272) And &HF0) / 16
            zahl97.Insert(0, h273)
        Next
        pvFields.ChipOpen = Decimal.Parse(zahl97.ToString)
        h273 = pvFieldsIntern.ChipaufValue(0) And &HF
        If h273 = &HD Then pvFields.ChipOpen = Decimal.Negate(pvFields.ChipOpen)
        '
        ' Zahl kopieren
        '
        Dim zahl98 As New System.Text.StringBuilder(1)
        Dim h275 As Integer
        Dim h276 As Integer
        ' Example: byte 7C gives 7, so ChipErase is 7.
        h276 = (pvFieldsIntern.ChiploeValue(0) And &HF0) / 16
        zahl98.Insert(0, h276)
        For h275 = 2 To 1
            h276 = pvFieldsIntern.ChiploeValue(1 - h275)
            h276 = h276 And &HF
            zahl98.Insert(0, h276)
            h276 = (pvFieldsIntern.ChiploeValue(1 - h275) And &HF0) / 16
            zahl98.Insert(0, h276)
        Next
        pvFields.ChipErase = Decimal.Parse(zahl98.ToString)
        h276 = pvFieldsIntern.ChiploeValue(0) And &HF
        If h276 = &HD Then pvFields.ChipErase = Decimal.Negate(pvFields.ChipErase)
        '
        ' Zahl kopieren
        '
        Dim zahl99 As New System.Text.StringBuilder(1)
        Dim h278 As Integer
        Dim h279 As Integer
        ' Example: byte 9C gives &H90 = 144, and 144 / 16 = 9.
        h279 = (pvFieldsIntern.ChipdatValue(0) And &HF0) / 16
        zahl99.Insert(0, h279)
        For h278 = 2 To 1
            h279 = pvFieldsIntern.ChipdatValue(1 - h278)
            h279 = h279 And &HF
            zahl99.Insert(0, h279)
            h279 = (pvFieldsIntern.ChipdatValue(1 - h278) And &HF0) / 16
            zahl99.Insert(0, h279)
        Next
        pvFields.ChipData = Decimal.Parse(zahl99.ToString)
        h279 = pvFieldsIntern.ChipdatValue(0) And &HF
        If h279 = &HD Then pvFields.ChipData = Decimal.Negate(pvFields.ChipData)
        '
        ' Zahl kopieren
        '
        Dim zahl100 As New System.Text.StringBuilder(1)
        Dim h281 As Integer
        Dim h282 As Integer
        ' Example: byte 5D gives "5" here and -5 after the sign check.
        h282 = (pvFieldsIntern.IstbestandValue(0) And &HF0) / 16
        zahl100.Insert(0, h282)
        For h281 = 2 To 1
            h282 = pvFieldsIntern.IstbestandValue(1 - h281)
            h282 = h282 And &HF
            zahl100.Insert(0, h282)
            h282 = (pvFieldsIntern.IstbestandValue(1 - h281) And &HF0) / 16
            zahl100.Insert(0, h282)
        Next
        ' StockOnHand has one byte, unlike Stock's two, so it only holds -9 to 9.
        pvFields.StockOnHand = Decimal.Parse(zahl100.ToString)
        h282 = pvFieldsIntern.IstbestandValue(0) And &HF
        If h282 = &HD Then pvFields.StockOnHand = Decimal.Negate(pvFields.StockOnHand)
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' ShortTapName is copied as text under the same trimming rule as the other strings.
            pvFields.ShortTapName = New String(pvFieldsIntern.KurzschankValue).Trim
        Else
            ' The untrimmed ShortTapName keeps the full width of KurzschankValue.
            pvFields.ShortTapName = New String(pvFieldsIntern.KurzschankValue)
        End If
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' With trimming off, CardNumber keeps the blanks of its fixed width, so it only
            ' matches other text padded the same way.
            pvFields.CardNumber = New String(pvFieldsIntern.KarteValue).Trim
        Else
            ' On this branch CardNumber is exactly as long as KarteValue.
            pvFields.CardNumber = New String(pvFieldsIntern.KarteValue)
        End If
        '
        ' Zahl kopieren
        '
        Dim zahl101 As New System.Text.StringBuilder(5)
        Dim h284 As Integer
        Dim h285 As Integer
        ' zahl101 starts with the high nibble of byte 4, the digit just left of the sign. Example:
        ' byte 5D gives 5, the last of nine digits and the second decimal place.
        h285 = (pvFieldsIntern.BarkassiertValue(4) And &HF0) / 16
        zahl101.Insert(0, h285)
        ' Five-byte field: the loop covers indices 3 down to 0, giving nine digits. The sign is in
        ' the low nibble of byte 4.
        For h284 = 2 To 5
            ' h284 = 2, 3, 4, 5 reads bytes 3, 2, 1, 0. For bytes 00 00 12 34 5D, byte 3 adds 4
            ' and then 3, giving "345".
            h285 = pvFieldsIntern.BarkassiertValue(5 - h284)
            h285 = h285 And &HF
            zahl101.Insert(0, h285)
            ' The high nibble goes in after the low one, so each byte's two digits keep their
            ' stored order. After byte 0 the builder holds nine digits.
            h285 = (pvFieldsIntern.BarkassiertValue(5 - h284) And &HF0) / 16
            zahl101.Insert(0, h285)
        Next
        ' Two implied decimal places: the separator goes after the seventh of nine digits.
        ' Example: bytes 00 00 12 34 5D give "000012345", then "0000123.45", which the sign turns
        ' into -123.45. The range is up to 9,999,999.99 either way.
        pvFields.fldbdheutebarkassiert = Decimal.Parse(zahl101.Insert(7, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        ' The separator inserted before parsing is the current culture's NumberDecimalSeparator,
        ' which Decimal.Parse(String) also uses, so the text parses where the separator is a
        ' comma. The sign is then read from byte 4.
        h285 = pvFieldsIntern.BarkassiertValue(4) And &HF
        If h285 = &HD Then pvFields.fldbdheutebarkassiert = Decimal.Negate(pvFields.fldbdheutebarkassiert)
        '
        ' String kopieren
        '
        If pvTrimStrings = True Then
            ' fldfiller is copied like the other text fields and follows pvTrimStrings.
            pvFields.fldfiller = New String(pvFieldsIntern.FillerValue).Trim
        Else
            ' The untrimmed fldfiller keeps the full width of FillerValue, padding included.
            pvFields.fldfiller = New String(pvFieldsIntern.FillerValue)
        End If

    End Sub


#End Region

End Class

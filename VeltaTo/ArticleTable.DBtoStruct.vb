' Decodes one fixed-layout article record from unmanaged memory into the typed values held in
' pvFields. DBtoStruct first copies the bytes at the given pointer into a FieldsClass_priv value
' kept in pvFieldsIntern. It then visits that value's members in record order, and each block
' reads one member and writes one pvFields property. Character-array members become strings,
' trimmed only when pvTrimStrings is set. Packed-BCD byte arrays become Decimal values whose sign
' sits in the low nibble of their last byte, and a few of them get the culture's decimal separator
' inserted at a fixed digit position. Both pvFieldsIntern and pvFields are class-level state, so
' the raw copy and the decoded values stay available to the rest of the class after the call.
Option Explicit On
Option Infer On

Imports System.Runtime.InteropServices

Partial Public Class ArticleTable

#Region "Daten in die Struktur ablegen"
    ''' <summary>
    ''' Datensatz im Speicherbereich in die Eigenschaften übertragen.
    ''' </summary>
    ''' <param name="pPtr1">Pointer auf den Speicherbereich</param>
    ''' <param name="pDBL">Datenbanklänge</param>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' Receives the boxed result of Marshal.PtrToStructure, which returns Object, before it is
        ' cast to the record type on the next step.
        Dim MyContent As Object
        ' Loop counter for the BCD blocks. It runs from 2 up to the field's byte count, and each
        ' block reads index "byte count minus counter", so it walks from the second-to-last byte
        ' down to byte 0.
        Dim MyProgressByteBcd As Integer
        ' Reused for every nibble taken from a BCD byte: the digit nibbles that go into the
        ' builder and, after each loop, the low nibble of the last byte that decides the sign.
        Dim MyProgressByteVorzeichen As Integer
        ' The current BCD byte, widened to Integer so that the And masks with 15 and 240 and the
        ' division by 16 work on a plain number.
        Dim MyByteBcd As Integer
        ' Collects the decoded digits of one BCD field, and each field gets a fresh builder.
        ' Digits are always inserted at position 0, so the byte read last ends up leftmost. The
        ' constructor argument is only an initial capacity: a 3-byte field produces 5 characters,
        ' and the builder grows to hold them.
        Dim MyStringAnzeige As System.Text.StringBuilder


        ' Copies the unmanaged bytes at pPtr1 into a new FieldsClass_priv instance. The amount
        ' read is fixed by the marshalled layout of that type, so the memory behind pPtr1 must be
        ' at least that large and laid out in the same member order.
        MyContent = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
        ' Casts the boxed copy back to the record type. Every block below reads only from
        ' pvFieldsIntern, so this assignment has to happen before any field is decoded.
        pvFieldsIntern = CType(MyContent, FieldsClass_priv)

        '   Fields informations (Field type, Field length)
        ' 0)BCD                    3 bytes   fldarnr


        MyStringAnzeige = New System.Text.StringBuilder(3)
        ' Packed BCD: each byte holds two decimal digits, high nibble first, except the last byte,
        ' whose high nibble is the final digit and whose low nibble is the sign. Decoding
        ' therefore starts with that final digit. Masking with 240 keeps the high nibble and
        ' dividing by 16 shifts it down. The division yields a Double, but it is exact because the
        ' masked value is a multiple of 16, so CInt does no rounding.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.Header(2) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        ' Walks the remaining bytes from index 1 down to 0. Inserting the low nibble and then the
        ' high nibble at position 0 rebuilds the digits in stored order. Trace for hex bytes 01 23
        ' 4C: start with 4; byte 23 gives 34, then 234; byte 01 gives 1234, then 01234.
        For MyProgressByteBcd = 2 To 3
            MyByteBcd = pvFieldsIntern.Header(3 - MyProgressByteBcd)
            ' The low nibble is inserted first so that, after the high nibble is inserted in front
            ' of it, the pair reads high-then-low as stored.
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            ' Same exact division as above. A high nibble of 10 to 15 would be inserted as two
            ' characters (for example 10), which lengthens the string by one.
            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' A 3-byte field yields 2*3-1 = 5 digits. Decimal.Parse drops the leading zeros, so 01234
        ' becomes 1234. No separator is inserted, so the result is a whole number of at most 99999
        ' in magnitude.
        pvFields.fldarnr = Decimal.Parse(MyStringAnzeige.ToString)

        ' Only a sign nibble of 13 (hex D) negates the value. Any other low nibble, such as 12 or
        ' 15, leaves it positive. With bytes 01 23 4D the result is -1234.
        MyProgressByteVorzeichen = (pvFieldsIntern.Header(2) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarnr = -pvFields.fldarnr
        End If


        ' 1)ALPHA                30 bytes  fldarbez
        If pvTrimStrings Then
            ' Character-array members become strings directly. With pvTrimStrings set, String.Trim
            ' removes leading and trailing white space, so a space-padded 30-character text
            ' shrinks to its content. A member that holds only spaces becomes an empty string.
            pvFields.fldarbez = (New String(pvFieldsIntern.ReservedCode003)).Trim
        Else
            ' Without trimming, the full fixed width is kept, padding included, so the string
            ' length equals the member's array length (30 here).
            pvFields.fldarbez = (New String(pvFieldsIntern.ReservedCode003))
        End If


        ' 2)ALPHA                 3 bytes  fldarkua2
        If pvTrimStrings Then
            ' Same text rule for a 3-character member. pvTrimStrings is read again for every text
            ' field, so all text fields of one record follow the same setting as long as nothing
            ' changes it during the call.
            pvFields.fldarkua2 = (New String(pvFieldsIntern.ReservedCode023)).Trim
        Else
            ' Untrimmed, the value is always exactly 3 characters long.
            pvFields.fldarkua2 = (New String(pvFieldsIntern.ReservedCode023))
        End If


        ' 3)BCD                    3 bytes   fldarnra2


        MyStringAnzeige = New System.Text.StringBuilder(3)
        ' Decoded exactly like fldarnr: index 2 is the last byte, its high nibble becomes the
        ' rightmost digit, and its low nibble (read again below) is the sign.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ReservedCode028(2) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 3
            ' Counter 2 reads index 1 and counter 3 reads index 0, so byte 0 supplies the two
            ' leading digits.
            MyByteBcd = pvFieldsIntern.ReservedCode028(3 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Plain integer result of up to five digits, for example hex 00 04 2C decodes to 00042 and
        ' parses to 42.
        pvFields.fldarnra2 = Decimal.Parse(MyStringAnzeige.ToString)

        ' Hex 00 04 2D would instead give -42, because only the sign nibble 13 flips the value.
        MyProgressByteVorzeichen = (pvFieldsIntern.ReservedCode028(2) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarnra2 = -pvFields.fldarnra2
        End If


        ' 4)BCD                    7 bytes   fldarean_a


        MyStringAnzeige = New System.Text.StringBuilder(7)
        ' Seven-byte field: the last byte is index 6. The loop below runs the counter from 2 to 7
        ' and reads indexes 5 down to 0, so 13 digits result in total. To change a field's width,
        ' change the builder start index, the loop end, the subtracted constant and the sign index
        ' together.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ReservedCode031(6) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 7
            ' The index runs 7-2 = 5 down to 7-7 = 0; a counter above 7 would produce a negative
            ' index.
            MyByteBcd = pvFieldsIntern.ReservedCode031(7 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Thirteen digits fit in a Decimal without loss. Trace for hex bytes 00 12 34 56 78 90 1C:
        ' the string becomes 0012345678901, which parses to 12345678901.
        pvFields.fldarean_a = Decimal.Parse(MyStringAnzeige.ToString)

        ' The sign is again taken from index 6, the same byte whose high nibble started the digit
        ' string.
        MyProgressByteVorzeichen = (pvFieldsIntern.ReservedCode031(6) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarean_a = -pvFields.fldarean_a
        End If


        ' 5)BCD                    7 bytes   fldarean_b


        MyStringAnzeige = New System.Text.StringBuilder(7)
        ' Same 13-digit decoding, reading ReservedCode038 instead. Each block has its own fixed
        ' member and indexes, so a change to one block does not affect the others.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ReservedCode038(6) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 7
            MyByteBcd = pvFieldsIntern.ReservedCode038(7 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Parsed without a separator, so the value stays a whole number; hex 00 00 00 00 00 00 0C
        ' gives 0.
        pvFields.fldarean_b = Decimal.Parse(MyStringAnzeige.ToString)

        ' A value of 0 whose sign nibble is 13 is still passed through the negation; only the low
        ' nibble of index 6 is checked, never the digits.
        MyProgressByteVorzeichen = (pvFieldsIntern.ReservedCode038(6) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarean_b = -pvFields.fldarean_b
        End If


        ' 6)BCD                    7 bytes   fldarean_c


        MyStringAnzeige = New System.Text.StringBuilder(7)
        ' Third 13-digit field, taken from ReservedCode045 with the same indexes 6 for the start
        ' and the sign, and 5 to 0 in the loop.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ReservedCode045(6) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 7
            MyByteBcd = pvFieldsIntern.ReservedCode045(7 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Leading zero digits vanish on parsing, so only the numeric value survives and not the
        ' 13-digit width; code that needs the fixed width must pad it again.
        pvFields.fldarean_c = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.ReservedCode045(6) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarean_c = -pvFields.fldarean_c
        End If


        ' 7)BCD                    7 bytes   fldarean_d


        MyStringAnzeige = New System.Text.StringBuilder(7)
        ' Fourth 13-digit field, from ReservedCode052, decoded with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ReservedCode052(6) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 7
            MyByteBcd = pvFieldsIntern.ReservedCode052(7 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' The largest magnitude a 13-digit field can hold with nibbles 0 to 9 is 9999999999999.
        pvFields.fldarean_d = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.ReservedCode052(6) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarean_d = -pvFields.fldarean_d
        End If


        ' 8)BCD                    7 bytes   fldarean_e


        MyStringAnzeige = New System.Text.StringBuilder(7)
        ' Fifth and last 13-digit field, from ReservedCode059.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ReservedCode059(6) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 7
            MyByteBcd = pvFieldsIntern.ReservedCode059(7 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Same parse as the other 7-byte fields; no culture separator is involved, so the result
        ' does not depend on the current culture.
        pvFields.fldarean_e = Decimal.Parse(MyStringAnzeige.ToString)

        ' Sign check on index 6 of ReservedCode059, the member's last byte.
        MyProgressByteVorzeichen = (pvFieldsIntern.ReservedCode059(6) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarean_e = -pvFields.fldarean_e
        End If


        ' 9)ALPHA                 5 bytes  fldarku_a
        If pvTrimStrings Then
            ' The first of fourteen 5-character text members (fldarku_a to fldarku_n), all
            ' converted the same way. Trimming keeps only the inner text, so values such as "AB
            ' " become "AB".
            pvFields.fldarku_a = (New String(pvFieldsIntern.ReservedCode066)).Trim
        Else
            ' Untrimmed values keep all 5 characters, including any padding that comes from the
            ' record.
            pvFields.fldarku_a = (New String(pvFieldsIntern.ReservedCode066))
        End If


        '10)ALPHA                 5 bytes  fldarku_b
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode071.
            pvFields.fldarku_b = (New String(pvFieldsIntern.ReservedCode071)).Trim
        Else
            pvFields.fldarku_b = (New String(pvFieldsIntern.ReservedCode071))
        End If


        '11)ALPHA                 5 bytes  fldarku_c
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode076.
            pvFields.fldarku_c = (New String(pvFieldsIntern.ReservedCode076)).Trim
        Else
            pvFields.fldarku_c = (New String(pvFieldsIntern.ReservedCode076))
        End If


        '12)ALPHA                 5 bytes  fldarku_d
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode081.
            pvFields.fldarku_d = (New String(pvFieldsIntern.ReservedCode081)).Trim
        Else
            pvFields.fldarku_d = (New String(pvFieldsIntern.ReservedCode081))
        End If


        '13)ALPHA                 5 bytes  fldarku_e
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode086.
            pvFields.fldarku_e = (New String(pvFieldsIntern.ReservedCode086)).Trim
        Else
            pvFields.fldarku_e = (New String(pvFieldsIntern.ReservedCode086))
        End If


        '14)ALPHA                 5 bytes  fldarku_f
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode091.
            pvFields.fldarku_f = (New String(pvFieldsIntern.ReservedCode091)).Trim
        Else
            pvFields.fldarku_f = (New String(pvFieldsIntern.ReservedCode091))
        End If


        '15)ALPHA                 5 bytes  fldarku_g
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode096.
            pvFields.fldarku_g = (New String(pvFieldsIntern.ReservedCode096)).Trim
        Else
            pvFields.fldarku_g = (New String(pvFieldsIntern.ReservedCode096))
        End If


        '16)ALPHA                 5 bytes  fldarku_h
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode101.
            pvFields.fldarku_h = (New String(pvFieldsIntern.ReservedCode101)).Trim
        Else
            pvFields.fldarku_h = (New String(pvFieldsIntern.ReservedCode101))
        End If


        '17)ALPHA                 5 bytes  fldarku_i
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode106.
            pvFields.fldarku_i = (New String(pvFieldsIntern.ReservedCode106)).Trim
        Else
            pvFields.fldarku_i = (New String(pvFieldsIntern.ReservedCode106))
        End If


        '18)ALPHA                 5 bytes  fldarku_j
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode111.
            pvFields.fldarku_j = (New String(pvFieldsIntern.ReservedCode111)).Trim
        Else
            pvFields.fldarku_j = (New String(pvFieldsIntern.ReservedCode111))
        End If


        '19)ALPHA                 5 bytes  fldarku_k
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode116.
            pvFields.fldarku_k = (New String(pvFieldsIntern.ReservedCode116)).Trim
        Else
            pvFields.fldarku_k = (New String(pvFieldsIntern.ReservedCode116))
        End If


        '20)ALPHA                 5 bytes  fldarku_l
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode121.
            pvFields.fldarku_l = (New String(pvFieldsIntern.ReservedCode121)).Trim
        Else
            pvFields.fldarku_l = (New String(pvFieldsIntern.ReservedCode121))
        End If


        '21)ALPHA                 5 bytes  fldarku_m
        If pvTrimStrings Then
            ' Same 5-character text rule, reading ReservedCode126.
            pvFields.fldarku_m = (New String(pvFieldsIntern.ReservedCode126)).Trim
        Else
            pvFields.fldarku_m = (New String(pvFieldsIntern.ReservedCode126))
        End If


        '22)ALPHA                 5 bytes  fldarku_n
        If pvTrimStrings Then
            ' Last of the fourteen 5-character members, reading ReservedCode131.
            pvFields.fldarku_n = (New String(pvFieldsIntern.ReservedCode131)).Trim
        Else
            pvFields.fldarku_n = (New String(pvFieldsIntern.ReservedCode131))
        End If


        '23)ALPHA                 5 bytes  fldarsortkzinv
        If pvTrimStrings Then
            ' Another 5-character text member, decoded the same way but stored in fldarsortkzinv.
            pvFields.fldarsortkzinv = (New String(pvFieldsIntern.ReservedCode136)).Trim
        Else
            pvFields.fldarsortkzinv = (New String(pvFieldsIntern.ReservedCode136))
        End If


        '24)BCD                    2 bytes   fldarzeile2


        MyStringAnzeige = New System.Text.StringBuilder(2)
        ' Two-byte field: the start digit comes from index 1, and the loop runs only once (counter
        ' 2, index 0), so 3 digits result. Trace for hex bytes 12 3C: start 3, then 23, then 123.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.Line2Value(1) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        ' A loop from 2 to 2 executes exactly one pass, which covers byte 0.
        For MyProgressByteBcd = 2 To 2
            MyByteBcd = pvFieldsIntern.Line2Value(2 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Whole-number result of at most three digits, so the magnitude is at most 999.
        pvFields.fldarzeile2 = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.Line2Value(1) And 15)
        ' The sign comes from the low nibble of index 1; hex 12 3D gives -123.
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarzeile2 = -pvFields.fldarzeile2
        End If


        '25)BCD                    2 bytes   fldarzeile3


        MyStringAnzeige = New System.Text.StringBuilder(2)
        ' Same 3-digit decoding as fldarzeile2, reading Line3Value.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.Line3Value(1) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 2
            MyByteBcd = pvFieldsIntern.Line3Value(2 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Hex 00 5C decodes to 005 and parses to 5.
        pvFields.fldarzeile3 = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.Line3Value(1) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarzeile3 = -pvFields.fldarzeile3
        End If


        '26)ALPHA                60 bytes  fldarbezlang
        If pvTrimStrings Then
            ' 60-character text member. Without trimming, the property always holds exactly 60
            ' characters.
            pvFields.fldarbezlang = (New String(pvFieldsIntern.DescriptionLongText)).Trim
        Else
            pvFields.fldarbezlang = (New String(pvFieldsIntern.DescriptionLongText))
        End If


        '27)ALPHA                60 bytes  fldarme
        If pvTrimStrings Then
            ' Another 60-character text member, read from UnitOfMeasureText.
            pvFields.fldarme = (New String(pvFieldsIntern.UnitOfMeasureText)).Trim
        Else
            pvFields.fldarme = (New String(pvFieldsIntern.UnitOfMeasureText))
        End If


        '28)ALPHA                10 bytes  fldarproduktinfo
        If pvTrimStrings Then
            ' 10-character text member, read from ProductInfoText.
            pvFields.fldarproduktinfo = (New String(pvFieldsIntern.ProductInfoText)).Trim
        Else
            pvFields.fldarproduktinfo = (New String(pvFieldsIntern.ProductInfoText))
        End If


        '29)ALPHA                 2 bytes  fldarbon
        If pvTrimStrings Then
            ' 2-character text member; with trimming, a value made only of spaces becomes empty.
            pvFields.fldarbon = (New String(pvFieldsIntern.ReceiptText)).Trim
        Else
            pvFields.fldarbon = (New String(pvFieldsIntern.ReceiptText))
        End If


        '30)BCD                    2 bytes   fldarbonsort


        MyStringAnzeige = New System.Text.StringBuilder(2)
        ' Another 2-byte BCD field with 3 digits; hex 04 2C gives 042, which parses to 42.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ReceiptSortValue(1) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 2
            MyByteBcd = pvFieldsIntern.ReceiptSortValue(2 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Parsed without a separator, so the result is an integer.
        pvFields.fldarbonsort = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.ReceiptSortValue(1) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarbonsort = -pvFields.fldarbonsort
        End If


        '31)BCD                    5 bytes   fldarkalkekp


        MyStringAnzeige = New System.Text.StringBuilder(5)
        ' First field with an implied decimal point. Five bytes give 2*5-1 = 9 digits, and the
        ' builder starts from index 4, the last byte.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.CalcPurchaseValue(4) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        ' Counter 2 to 5 reads indexes 3 down to 0, adding two digits per byte to the single start
        ' digit.
        For MyProgressByteBcd = 2 To 5
            MyByteBcd = pvFieldsIntern.CalcPurchaseValue(5 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' The separator is inserted after six digits, which leaves 3 fractional digits. Trace for
        ' hex 00 12 34 56 7C: 001234567 becomes 001234.567, which parses to 1234.567. The
        ' separator comes from the current culture because Decimal.Parse without a provider also
        ' parses with the current culture; a fixed period under a culture that uses a comma could
        ' be read as a group separator.
        pvFields.fldarkalkekp = Decimal.Parse(MyStringAnzeige.Insert(6, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)

        ' The sign is taken after parsing, so negation applies to the already scaled value; hex
        ' ending in 7D gives -1234.567.
        MyProgressByteVorzeichen = (pvFieldsIntern.CalcPurchaseValue(4) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarkalkekp = -pvFields.fldarkalkekp
        End If


        '32)BCD                    4 bytes   fldarkalkekpbetrag


        MyStringAnzeige = New System.Text.StringBuilder(4)
        ' Four bytes give 7 digits. The start digit comes from index 3, and the loop reads indexes
        ' 2 down to 0.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.CalcPurchaseAmountValue(3) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 4
            MyByteBcd = pvFieldsIntern.CalcPurchaseAmountValue(4 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' The separator goes after five digits, which leaves 2 fractional digits. Trace for hex 00
        ' 12 34 5D: 0012345 becomes 00123.45, which parses to 123.45, and the sign nibble 13 below
        ' makes it -123.45.
        pvFields.fldarkalkekpbetrag = Decimal.Parse(MyStringAnzeige.Insert(5, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.CalcPurchaseAmountValue(3) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarkalkekpbetrag = -pvFields.fldarkalkekpbetrag
        End If


        '33)BCD                    3 bytes   fldarkalkekpprozent


        MyStringAnzeige = New System.Text.StringBuilder(3)
        ' Three bytes give 5 digits, starting from index 2.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.CalcPurchasePercentValue(2) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 3
            MyByteBcd = pvFieldsIntern.CalcPurchasePercentValue(3 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' The separator goes after three digits, which leaves 2 fractional digits. Trace for hex
        ' 01 55 0C: 01550 becomes 015.50, which parses to 15.5.
        pvFields.fldarkalkekpprozent = Decimal.Parse(MyStringAnzeige.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.CalcPurchasePercentValue(2) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarkalkekpprozent = -pvFields.fldarkalkekpprozent
        End If


        '34)ALPHA                 1 bytes  fldarsperretag
        If pvTrimStrings Then
            ' Single-character text member. With trimming, a space becomes an empty string.
            pvFields.fldarsperretag = (New String(pvFieldsIntern.BlockDayText)).Trim
        Else
            pvFields.fldarsperretag = (New String(pvFieldsIntern.BlockDayText))
        End If


        '35)BCD                    3 bytes   fldarsperreuhrzv


        MyStringAnzeige = New System.Text.StringBuilder(3)
        ' Three-byte BCD field decoded to a 5-digit integer, the same pattern as fldarnr, reading
        ' BlockTimeFromValue.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.BlockTimeFromValue(2) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 3
            MyByteBcd = pvFieldsIntern.BlockTimeFromValue(3 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Parsed without a separator, so hex 01 23 0C yields 1230 as a plain number.
        pvFields.fldarsperreuhrzv = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.BlockTimeFromValue(2) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarsperreuhrzv = -pvFields.fldarsperreuhrzv
        End If


        '36)BCD                    3 bytes   fldarsperreuhrzb


        MyStringAnzeige = New System.Text.StringBuilder(3)
        ' Same 3-byte, 5-digit decoding, reading BlockTimeToValue.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.BlockTimeToValue(2) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 3
            MyByteBcd = pvFieldsIntern.BlockTimeToValue(3 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Whole-number result, at most 99999 in magnitude.
        pvFields.fldarsperreuhrzb = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.BlockTimeToValue(2) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarsperreuhrzb = -pvFields.fldarsperreuhrzb
        End If


        '37)ALPHA                21 bytes  fldareanprintcode
        If pvTrimStrings Then
            ' 21-character text member, read from EanPrintCodeText.
            pvFields.fldareanprintcode = (New String(pvFieldsIntern.EanPrintCodeText)).Trim
        Else
            pvFields.fldareanprintcode = (New String(pvFieldsIntern.EanPrintCodeText))
        End If


        '38)BCD                    5 bytes   fldarinhalt


        MyStringAnzeige = New System.Text.StringBuilder(5)
        ' Five-byte field from ContentsValue, decoded to 9 digits like fldarkalkekp.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ContentsValue(4) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 5
            MyByteBcd = pvFieldsIntern.ContentsValue(5 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Separator after six digits, so 3 fractional digits: hex 00 00 01 50 0C gives 000001.500,
        ' which parses to 1.5.
        pvFields.fldarinhalt = Decimal.Parse(MyStringAnzeige.Insert(6, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.ContentsValue(4) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarinhalt = -pvFields.fldarinhalt
        End If


        '39)ALPHA                12 bytes  fldareinheit
        If pvTrimStrings Then
            ' 12-character text member, read from UnitText.
            pvFields.fldareinheit = (New String(pvFieldsIntern.UnitText)).Trim
        Else
            pvFields.fldareinheit = (New String(pvFieldsIntern.UnitText))
        End If


        '40)BCD                    5 bytes   fldarschwund


        MyStringAnzeige = New System.Text.StringBuilder(5)
        ' Five-byte field from ShrinkageValue, decoded to 9 digits.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ShrinkageValue(4) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 5
            MyByteBcd = pvFieldsIntern.ShrinkageValue(5 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Same scaling as fldarinhalt, with 6 integer and 3 fractional digits; all zero digits
        ' parse to 0.
        pvFields.fldarschwund = Decimal.Parse(MyStringAnzeige.Insert(6, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.ShrinkageValue(4) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarschwund = -pvFields.fldarschwund
        End If


        '41)ALPHA                12 bytes  fldareinheitschwund
        If pvTrimStrings Then
            ' 12-character text member, read from UnitShrinkageText.
            pvFields.fldareinheitschwund = (New String(pvFieldsIntern.UnitShrinkageText)).Trim
        Else
            pvFields.fldareinheitschwund = (New String(pvFieldsIntern.UnitShrinkageText))
        End If


        '42)ALPHA                12 bytes  fldareinheitoffen
        If pvTrimStrings Then
            ' 12-character text member, read from UnitOpenText.
            pvFields.fldareinheitoffen = (New String(pvFieldsIntern.UnitOpenText)).Trim
        Else
            pvFields.fldareinheitoffen = (New String(pvFieldsIntern.UnitOpenText))
        End If


        '43)BCD                    5 bytes   fldarinvgesamtgew


        MyStringAnzeige = New System.Text.StringBuilder(5)
        ' Five-byte field from InventoryTotalWeightValue, 9 digits.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.InventoryTotalWeightValue(4) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 5
            MyByteBcd = pvFieldsIntern.InventoryTotalWeightValue(5 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Three fractional digits; hex 00 02 50 00 0C gives 000250.000, which parses to 250.
        pvFields.fldarinvgesamtgew = Decimal.Parse(MyStringAnzeige.Insert(6, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.InventoryTotalWeightValue(4) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarinvgesamtgew = -pvFields.fldarinvgesamtgew
        End If


        '44)BCD                    5 bytes   fldarinvleergew


        MyStringAnzeige = New System.Text.StringBuilder(5)
        ' Five-byte field from InventoryEmptyWeightValue, decoded the same way.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.InventoryEmptyWeightValue(4) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 5
            MyByteBcd = pvFieldsIntern.InventoryEmptyWeightValue(5 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Same position-6 separator, so the largest magnitude is 999999.999.
        pvFields.fldarinvleergew = Decimal.Parse(MyStringAnzeige.Insert(6, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.InventoryEmptyWeightValue(4) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarinvleergew = -pvFields.fldarinvleergew
        End If


        '45)BCD                    5 bytes   fldarinvanzeinheiten


        MyStringAnzeige = New System.Text.StringBuilder(5)
        ' Five-byte field from InventoryUnitCountValue, 9 digits.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.InventoryUnitCountValue(4) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 5
            MyByteBcd = pvFieldsIntern.InventoryUnitCountValue(5 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Also scaled to 3 fractional digits, so a stored 000012000 comes out as 12.
        pvFields.fldarinvanzeinheiten = Decimal.Parse(MyStringAnzeige.Insert(6, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.InventoryUnitCountValue(4) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarinvanzeinheiten = -pvFields.fldarinvanzeinheiten
        End If


        '46)BCD                    4 bytes   fldarbestdatum


        MyStringAnzeige = New System.Text.StringBuilder(4)
        ' Four-byte field decoded to 7 digits. Unlike fldarkalkekpbetrag, which has the same
        ' width, no separator is inserted here.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.OrderDateValue(3) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 4
            MyByteBcd = pvFieldsIntern.OrderDateValue(4 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Whole-number result: hex 01 23 45 6C decodes to 0123456 and parses to 123456.
        pvFields.fldarbestdatum = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.OrderDateValue(3) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarbestdatum = -pvFields.fldarbestdatum
        End If


        '47)BCD                    2 bytes   fldarletztlief


        MyStringAnzeige = New System.Text.StringBuilder(2)
        ' Two-byte field from LastDeliveryValue, 3 digits.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.LastDeliveryValue(1) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 2
            MyByteBcd = pvFieldsIntern.LastDeliveryValue(2 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Hex 00 7C gives 007, which parses to 7.
        pvFields.fldarletztlief = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.LastDeliveryValue(1) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarletztlief = -pvFields.fldarletztlief
        End If


        '48)BCD                    3 bytes   fldarwaagetara


        MyStringAnzeige = New System.Text.StringBuilder(3)
        ' Three-byte field from ScaleTareValue, 5 digits, no separator.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ScaleTareValue(2) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 3
            MyByteBcd = pvFieldsIntern.ScaleTareValue(3 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Whole-number result, so hex 00 15 0C gives 150.
        pvFields.fldarwaagetara = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.ScaleTareValue(2) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarwaagetara = -pvFields.fldarwaagetara
        End If


        '49)ALPHA                 3 bytes  fldarlagernr
        If pvTrimStrings Then
            ' 3-character text member, read from StorageNumberText.
            pvFields.fldarlagernr = (New String(pvFieldsIntern.StorageNumberText)).Trim
        Else
            pvFields.fldarlagernr = (New String(pvFieldsIntern.StorageNumberText))
        End If


        '50)BCD                    1 bytes   fldareinkauf


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field: the only digit is the high nibble of byte 0, and its low nibble is the
        ' sign. Hex 1C decodes to 1, 0C to 0, and 1D to -1.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.PurchaseFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        ' A loop from 2 to 1 has its end below its start and never runs. This matters because the
        ' index 1 minus counter would be -1.
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.PurchaseFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' The single-character string parses to a value from 0 to 9; a high nibble of 10 to 15
        ' would give a two-character string such as 12.
        pvFields.fldareinkauf = Decimal.Parse(MyStringAnzeige.ToString)

        ' The sign check still applies, so a one-digit value can come out negative.
        MyProgressByteVorzeichen = (pvFieldsIntern.PurchaseFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldareinkauf = -pvFields.fldareinkauf
        End If


        '51)BCD                    1 bytes   fldarneutral


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' Same one-byte pattern, reading Neutral1Flag. Only the high nibble becomes the value.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.Neutral1Flag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.Neutral1Flag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' The result is a Decimal even though it holds a single digit.
        pvFields.fldarneutral = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.Neutral1Flag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarneutral = -pvFields.fldarneutral
        End If


        '52)BCD                    1 bytes   fldarneutral2


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from Neutral2Flag; the loop below is skipped as for fldareinkauf.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.Neutral2Flag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.Neutral2Flag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Hex 0C gives 0 and hex 1C gives 1.
        pvFields.fldarneutral2 = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.Neutral2Flag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarneutral2 = -pvFields.fldarneutral2
        End If


        '53)BCD                    1 bytes   fldarmenuebestellung


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from MenuOrderFlag, decoded from its high nibble.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.MenuOrderFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.MenuOrderFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarmenuebestellung = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.MenuOrderFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarmenuebestellung = -pvFields.fldarmenuebestellung
        End If


        '54)BCD                    1 bytes   fldarbeilage


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from SideFlag, with the same high-nibble digit and low-nibble sign.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.SideFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.SideFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarbeilage = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.SideFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarbeilage = -pvFields.fldarbeilage
        End If


        '55)BCD                    1 bytes   fldarbusbon


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from BusReceiptFlag; the builder's capacity of 1 fits the single digit.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.BusReceiptFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.BusReceiptFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarbusbon = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.BusReceiptFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarbusbon = -pvFields.fldarbusbon
        End If


        '56)BCD                    1 bytes   fldarcolor


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from ColorFlag. Values up to 9 come from one nibble, so hex 9C gives 9.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ColorFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.ColorFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarcolor = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.ColorFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarcolor = -pvFields.fldarcolor
        End If


        '57)BCD                    1 bytes   fldarvorschalttaste


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from PrefixKeyFlag, decoded the same way.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.PrefixKeyFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.PrefixKeyFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarvorschalttaste = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.PrefixKeyFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarvorschalttaste = -pvFields.fldarvorschalttaste
        End If


        '58)BCD                    1 bytes   fldarmengenach


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from QuantityAfterFlag; its low nibble decides the sign.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.QuantityAfterFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.QuantityAfterFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarmengenach = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.QuantityAfterFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarmengenach = -pvFields.fldarmengenach
        End If


        '59)BCD                    1 bytes   fldarekvkardispvanzeig


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from EkvDisplayFlag, with the loop skipped.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.EkvDisplayFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.EkvDisplayFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarekvkardispvanzeig = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.EkvDisplayFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarekvkardispvanzeig = -pvFields.fldarekvkardispvanzeig
        End If


        '60)BCD                    1 bytes   fldarsperrebistagesab


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from BlockUntilDayFlag, giving a single digit with sign.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.BlockUntilDayFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.BlockUntilDayFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarsperrebistagesab = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.BlockUntilDayFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarsperrebistagesab = -pvFields.fldarsperrebistagesab
        End If


        '61)BCD                    1 bytes   fldarkredit


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from CreditFlag, decoded from the high nibble of index 0.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.CreditFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.CreditFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarkredit = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.CreditFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarkredit = -pvFields.fldarkredit
        End If


        '62)BCD                    1 bytes   fldarbonanschankkredit


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from ReceiptCreditFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ReceiptCreditFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.ReceiptCreditFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarbonanschankkredit = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.ReceiptCreditFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarbonanschankkredit = -pvFields.fldarbonanschankkredit
        End If


        '63)BCD                    1 bytes   fldarscti


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from SctiFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.SctiFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.SctiFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarscti = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.SctiFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarscti = -pvFields.fldarscti
        End If


        '64)BCD                    1 bytes   fldarpreisnachbon


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from PriceAfterReceiptFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.PriceAfterReceiptFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.PriceAfterReceiptFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarpreisnachbon = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.PriceAfterReceiptFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarpreisnachbon = -pvFields.fldarpreisnachbon
        End If


        '65)BCD                    1 bytes   fldarpreis0erl


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from PriceZeroDeliveredFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.PriceZeroDeliveredFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.PriceZeroDeliveredFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarpreis0erl = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.PriceZeroDeliveredFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarpreis0erl = -pvFields.fldarpreis0erl
        End If


        '66)BCD                    1 bytes   fldarpreis0rech


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from PriceZeroInvoiceFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.PriceZeroInvoiceFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.PriceZeroInvoiceFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarpreis0rech = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.PriceZeroInvoiceFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarpreis0rech = -pvFields.fldarpreis0rech
        End If


        '67)BCD                    1 bytes   fldarkeabr


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from KeAbrFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.KeAbrFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.KeAbrFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarkeabr = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.KeAbrFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarkeabr = -pvFields.fldarkeabr
        End If


        '68)BCD                    1 bytes   fldarminus


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from MinusFlag. Its value is decoded like every other flag, and the sign
        ' still comes only from the low nibble being 13.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.MinusFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.MinusFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarminus = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.MinusFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarminus = -pvFields.fldarminus
        End If


        '69)BCD                    1 bytes   fldarinvgrammverw


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from InventoryGramUsageFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.InventoryGramUsageFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.InventoryGramUsageFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarinvgrammverw = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.InventoryGramUsageFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarinvgrammverw = -pvFields.fldarinvgrammverw
        End If


        '70)BCD                    1 bytes   fldarwaageartikel


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from ScaleArticleFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ScaleArticleFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.ScaleArticleFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarwaageartikel = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.ScaleArticleFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarwaageartikel = -pvFields.fldarwaageartikel
        End If


        '71)BCD                    1 bytes   fldarsperrbest


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from BlockOrderFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.BlockOrderFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.BlockOrderFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarsperrbest = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.BlockOrderFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarsperrbest = -pvFields.fldarsperrbest
        End If


        '72)BCD                    1 bytes   fldarrabattfaehig


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from DiscountEligibleFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.DiscountEligibleFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.DiscountEligibleFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarrabattfaehig = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.DiscountEligibleFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarrabattfaehig = -pvFields.fldarrabattfaehig
        End If


        '73)BCD                    1 bytes   fldaretikettedrucken


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from PrintLabelFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.PrintLabelFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.PrintLabelFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldaretikettedrucken = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.PrintLabelFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldaretikettedrucken = -pvFields.fldaretikettedrucken
        End If


        '74)BCD                    1 bytes   fldarverbucht


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from BookedFlag, with the same pattern.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.BookedFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.BookedFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarverbucht = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.BookedFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarverbucht = -pvFields.fldarverbucht
        End If


        '75)BCD                    2 bytes   fldarfixebeilmaxmenge


        MyStringAnzeige = New System.Text.StringBuilder(2)
        ' Two-byte field from FixedSideMaxQuantityValue: one start digit from index 1 and one loop
        ' pass over index 0, giving 3 digits.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.FixedSideMaxQuantityValue(1) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 2
            MyByteBcd = pvFieldsIntern.FixedSideMaxQuantityValue(2 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Whole-number result; hex 01 00 0C gives 100 (the first byte supplies the leading 1 and
        ' 0, the last byte's high nibble the final 0).
        pvFields.fldarfixebeilmaxmenge = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.FixedSideMaxQuantityValue(1) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarfixebeilmaxmenge = -pvFields.fldarfixebeilmaxmenge
        End If


        '76)BCD                    1 bytes   fldarexportmarketing


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from ExportMarketingFlag, with the same pattern as the other flags.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.ExportMarketingFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.ExportMarketingFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        pvFields.fldarexportmarketing = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.ExportMarketingFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarexportmarketing = -pvFields.fldarexportmarketing
        End If


        '77)BCD                    2 bytes   fldarpreisabzugprozent


        MyStringAnzeige = New System.Text.StringBuilder(2)
        ' Two-byte field from PriceDeductionPercentValue, decoded to 3 digits.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.PriceDeductionPercentValue(1) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 2
            MyByteBcd = pvFieldsIntern.PriceDeductionPercentValue(2 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Unlike fldarkalkekpprozent, no separator is inserted, so hex 01 5C gives 15 rather than
        ' a fraction.
        pvFields.fldarpreisabzugprozent = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.PriceDeductionPercentValue(1) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarpreisabzugprozent = -pvFields.fldarpreisabzugprozent
        End If


        '78)BCD                    1 bytes   fldarpreisabzugprebene


        MyStringAnzeige = New System.Text.StringBuilder(1)
        ' One-byte field from PriceDeductionLevelFlag, the last BCD field of the record.
        MyProgressByteVorzeichen = CInt((pvFieldsIntern.PriceDeductionLevelFlag(0) And 240) / 16)
        MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)
        For MyProgressByteBcd = 2 To 1
            MyByteBcd = pvFieldsIntern.PriceDeductionLevelFlag(1 - MyProgressByteBcd)
            MyProgressByteVorzeichen = (MyByteBcd And 15)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

            MyProgressByteVorzeichen = CInt((MyByteBcd And 240) / 16)
            MyStringAnzeige.Insert(0, MyProgressByteVorzeichen)

        Next
        ' Single digit from the high nibble, negated below only when the low nibble is 13.
        pvFields.fldarpreisabzugprebene = Decimal.Parse(MyStringAnzeige.ToString)

        MyProgressByteVorzeichen = (pvFieldsIntern.PriceDeductionLevelFlag(0) And 15)
        If MyProgressByteVorzeichen = 13 Then
            pvFields.fldarpreisabzugprebene = -pvFields.fldarpreisabzugprebene
        End If


        '79)ALPHA                 1 bytes  fldfiller
        If pvTrimStrings Then
            ' Final 1-character text member. Like every text field, it is trimmed only when
            ' pvTrimStrings is set.
            pvFields.fldfiller = (New String(pvFieldsIntern.FillerText)).Trim
        Else
            ' Untrimmed, the property is always exactly one character long.
            pvFields.fldfiller = (New String(pvFieldsIntern.FillerText))
        End If


    End Sub
#End Region


End Class

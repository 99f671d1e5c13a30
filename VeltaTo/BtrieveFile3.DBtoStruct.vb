Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class BtrieveFile3

#Region "Data <-> Structures"

    ''' <summary>
    ''' Fills pvFields from the raw record at pPtr1. Text members are copied from their character
    ''' arrays. Packed-decimal members are decoded digit by digit and their sign is applied
    ''' afterwards. Every target listed below is overwritten on each call, in the order written.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        ' PtrToStructure creates a new FieldsClass_priv and copies the bytes at pPtr1 into it, so
        ' everything below reads that copy rather than pPtr1. pPtr1 must point to at least as many
        ' bytes as the structure's marshalled size.
        Me.pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
        ' The key text is built from the Name array. Nothing in this method changes pvTrimStrings,
        ' so every text field in one call follows the same branch. With the flag set, a padded
        ' value such as "  K1  " is stored as "K1". Without it, every character of the array is
        ' kept.
        If pvTrimStrings Then
            ' New String over the marshalled char array takes the array's full fixed length,
            ' padding included. Trim removes white space from both ends, and only when
            ' pvTrimStrings is set. NUL characters are not white space and stay in either case.
            pvFields.fldfakey = New String(pvFieldsIntern.Name).Trim
        Else
            ' Untrimmed, the stored string is exactly as long as the Name array. A comparison
            ' against a shorter value therefore fails unless one side is padded or trimmed first.
            pvFields.fldfakey = New String(pvFieldsIntern.Name)
        End If
        ' Trim returns a new string and leaves the marshalled UserCount array unchanged, so
        ' pvFieldsIntern still holds the padded characters after fldfaname is set.
        If pvTrimStrings Then
            ' Each target takes the member on its own line, whatever the two names suggest, so
            ' move or edit them only as pairs.
            pvFields.fldfaname = New String(pvFieldsIntern.UserCount).Trim
        Else
            ' In this branch, trailing spaces and any NUL padding from UserCount stay inside
            ' fldfaname.
            pvFields.fldfaname = New String(pvFieldsIntern.UserCount)
        End If
        ' szcbd, i4, j and d4 are shared by every block below. Each block assigns them before
        ' reading them, so no value carries over from one field to the next.
        Dim szcbd As StringBuilder
        ' i4 is an Integer, so StringBuilder.Insert uses its Integer overload and writes the
        ' decimal text of each nibble, such as "7" for 7. After each parse the same variable also
        ' carries the sign nibble.
        Dim i4 As Integer
        ' j is only the pass counter. Each pass reads the byte at index N minus j, so the array is
        ' walked from its end towards index 0.
        Dim j As Integer
        ' d4 keeps one whole byte so that both of its nibbles can be masked from the same value
        ' without reading the array element twice.
        Dim d4 As Integer
        ' A new builder is created for each field because digits are always placed at the front.
        ' Reusing the previous builder would put this field's digits ahead of the last field's.
        ' The capacity is only a starting size; the builder grows to the three digits written.
        szcbd = New StringBuilder(2)
        ' As read here, a packed decimal holds two digits per byte, high nibble first, and the low
        ' nibble of the last byte is the sign. Decoding starts with the last byte's high nibble,
        ' which is the digit just before the sign.
        i4 = pvFieldsIntern.CashDeskCount(1) And &HF0
        ' In VB, / divides as Double. The mask leaves a multiple of 16, so the quotient is an
        ' exact whole number from 0 to 15, and storing it back in the Integer loses nothing.
        i4 = i4 / &H10
        ' Insert(0, ...) puts each digit in front of those already written, so reading the bytes
        ' from the end backwards leaves the text in byte order. Insert writes the Integer's
        ' decimal text, so a nibble from 10 to 15 becomes two characters instead of one and shifts
        ' every digit before it.
        szcbd.Insert(0, i4)
        ' For an N-byte field, j runs from 2 to N and reads indexes N-2 down to 0. Each byte adds
        ' its low digit first and then its high digit, both placed in front. This field is two
        ' bytes, so the loop runs once and the text has three digits: &H12 &H3C gives "123".
        For j = 2 To 2
            ' d4 holds one byte as an Integer. Masking it with &HF and &HF0 splits it into its two
            ' digits.
            d4 = pvFieldsIntern.CashDeskCount(2 - j)
            ' The low nibble is written first. Each Insert goes to the front, so the high nibble
            ' written next lands to its left, which restores the byte's reading order. For &H12,
            ' "2" is written and then "1" goes in front of it to give "12".
            i4 = (d4 And &HF)
            ' This digit sits to the left of every digit already in the builder, that is, to the
            ' left of the digit taken from the last byte.
            szcbd.Insert(0, i4)
            ' The mask keeps the high nibble in its original bit position, so &H12 And &HF0 is
            ' &H10, that is 16, which still has to be scaled down.
            i4 = (d4 And &HF0)
            ' 16 / 16 is 1. After the mask, the dividend is a multiple of 16 from 0 to 240, so the
            ' result is always 0 to 15.
            i4 = i4 / &H10
            ' After this Insert the text reads, for &H12 &H3C, "1", "2", "3" from left to right.
            szcbd.Insert(0, i4)
        Next
        ' The text holds only digits, so leading zeros disappear ("007" becomes 7) and the value
        ' is a whole number. The sign is not part of the text and is applied after parsing.
        pvFields.fldfaanzuser = decimal.Parse(szcbd.ToString)
        ' The sign is read again from the same last byte. Only &HD makes the value negative; &HC,
        ' &HF or any other nibble leaves it positive. With &H12 &H3D the result is -123.
        i4 = pvFieldsIntern.CashDeskCount(1) And &HF
        ' Only the low four bits are compared with 13. &H3D gives 13 here and the value turns
        ' negative, while &HD3 gives 3 and the value stays positive.
        If i4 = &HD Then
            ' decimal.Negate flips the sign and keeps the digits, so 123 becomes -123. A parsed 0
            ' negated this way still compares equal to 0.
            pvFields.fldfaanzuser = decimal.Negate(pvFields.fldfaanzuser)
        End If
        ' License6 is decoded into fldfaanzkassen with the same two-byte layout as the block
        ' above. Example: &H04 &H5C gives "045", so the result is 45, and &H04 &H5D gives -45.
        szcbd = New StringBuilder(2)
        ' Index 1 must exist in License6. A shorter array throws IndexOutOfRangeException here.
        ' The method then stops, with the targets above already updated and every target below
        ' still holding its previous value.
        i4 = pvFieldsIntern.License6(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        ' With both bounds at 2, this loop makes exactly one pass, with j = 2, so it reads
        ' License6(0).
        For j = 2 To 2
            d4 = pvFieldsIntern.License6(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        ' The text holds only digits, so the current culture has no effect on this parse: "045"
        ' always gives 45.
        pvFields.fldfaanzkassen = decimal.Parse(szcbd.ToString)
        ' The sign is taken from License6(1), the same byte whose high nibble supplied the last
        ' digit, not from License6(0).
        i4 = pvFieldsIntern.License6(1) And &HF
        If i4 = &HD Then
            pvFields.fldfaanzkassen = decimal.Negate(pvFields.fldfaanzkassen)
        End If
        ' For four bytes the loop runs three times and yields seven digits, 0 to 9,999,999 before
        ' the sign. Example: &H01 &H23 &H45 &H6F gives "0123456", which is 123456.
        szcbd = New StringBuilder(4)
        ' ExpiryDate is read from its last element, index 3, and that element's high nibble
        ' becomes the final digit of fldfalizenznr6. The array therefore needs at least four
        ' elements.
        i4 = pvFieldsIntern.ExpiryDate(3) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        ' The three passes read ExpiryDate(2), ExpiryDate(1) and ExpiryDate(0) in that order, and
        ' each pass adds two digits to the front of the text.
        For j = 2 To 4
            d4 = pvFieldsIntern.ExpiryDate(4 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        ' Even if every nibble were 15, the text would have fourteen digits. That is still well
        ' inside what a Decimal holds, so this parse cannot overflow.
        pvFields.fldfalizenznr6 = decimal.Parse(szcbd.ToString)
        ' The sign again comes from index 3. The three lower bytes carry digits only, and their
        ' low nibbles are never tested for &HD.
        i4 = pvFieldsIntern.ExpiryDate(3) And &HF
        If i4 = &HD Then
            pvFields.fldfalizenznr6 = decimal.Negate(pvFields.fldfalizenznr6)
        End If
        ' DemoVersion supplies the seven digits stored in fldfaablaufdatum. Example: &H00 &H00
        ' &H12 &H3C gives "0000123", stored as 123.
        szcbd = New StringBuilder(4)
        i4 = pvFieldsIntern.DemoVersion(3) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        ' As in the block above, there are three passes over indexes 2, 1 and 0.
        For j = 2 To 4
            d4 = pvFieldsIntern.DemoVersion(4 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        ' The value is kept as the plain seven-digit number; no conversion to a date happens in
        ' this method.
        pvFields.fldfaablaufdatum = decimal.Parse(szcbd.ToString)
        ' A sign nibble of &HD in DemoVersion(3) makes fldfaablaufdatum negative. Any other value
        ' in that nibble leaves the parsed number as it is.
        i4 = pvFieldsIntern.DemoVersion(3) And &HF
        If i4 = &HD Then
            pvFields.fldfaablaufdatum = decimal.Negate(pvFields.fldfaablaufdatum)
        End If
        ' For a one-byte field the loop below (For j = 2 To 1) never runs. The value is the single
        ' high nibble, 0 to 9, and the low nibble serves only as the sign. &H1C gives 1, &H1D
        ' gives -1 and &H0C gives 0.
        szcbd = New StringBuilder(1)
        ' This block reads only index 0 of License12. That element supplies both the single digit
        ' and the sign, and the result goes to fldfademoversion.
        i4 = pvFieldsIntern.License12(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        ' With an upper bound of 1 the body never executes. Widening a field means changing three
        ' things together: this bound, the index base in 1 - j, and the starting byte index above.
        For j = 2 To 1
            ' Because the loop never runs, this index expression, which would be -1 for j = 2, is
            ' never evaluated.
            d4 = pvFieldsIntern.License12(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        ' The text here is one character, or two when the nibble is above 9. The value is
        ' therefore the high nibble itself: 0 to 9 for packed digits, and 10 to 15 for a nibble
        ' from A to F.
        pvFields.fldfademoversion = decimal.Parse(szcbd.ToString)
        ' The same byte is masked again, this time with &HF. In a one-byte field, the digit and
        ' the sign therefore always come from the same element.
        i4 = pvFieldsIntern.License12(0) And &HF
        If i4 = &HD Then
            pvFields.fldfademoversion = decimal.Negate(pvFields.fldfademoversion)
        End If
        ' fldfalizenznr12 is filled from the Place array. Its length and padding follow Place, not
        ' License12, which was decoded above.
        If pvTrimStrings Then
            pvFields.fldfalizenznr12 = New String(pvFieldsIntern.Place).Trim
        Else
            pvFields.fldfalizenznr12 = New String(pvFieldsIntern.Place)
        End If
        ' fldfaort takes the State characters. Trimming removes spaces, tabs and line breaks at
        ' both ends, but not those between words.
        If pvTrimStrings Then
            pvFields.fldfaort = New String(pvFieldsIntern.State).Trim
        Else
            pvFields.fldfaort = New String(pvFieldsIntern.State)
        End If
        ' fldfastaat is built from the Operation array. An array made only of spaces becomes an
        ' empty string when trimming is on.
        If pvTrimStrings Then
            pvFields.fldfastaat = New String(pvFieldsIntern.Operation).Trim
        Else
            pvFields.fldfastaat = New String(pvFieldsIntern.Operation)
        End If
        ' fldfabetrieb comes from ModuleStorageBasis, a text member, unlike the packed members
        ' decoded before and after it.
        If pvTrimStrings Then
            pvFields.fldfabetrieb = New String(pvFieldsIntern.ModuleStorageBasis).Trim
        Else
            pvFields.fldfabetrieb = New String(pvFieldsIntern.ModuleStorageBasis)
        End If
        ' Every one-byte field from here on holds a single digit with its sign, so its value lies
        ' between -9 and 9.
        szcbd = New StringBuilder(1)
        ' ModuleStorageControl supplies fldfamodullagerbasis. Example: &H5C gives 5 and &H5D gives
        ' -5. &H00 gives 0, because a low nibble of 0 is not &HD.
        i4 = pvFieldsIntern.ModuleStorageControl(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        ' This is the same empty loop as in every one-byte block. 2 To 1 starts above its end, so
        ' the body is skipped.
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleStorageControl(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        ' The result is a whole number. Parse("5") gives 5 with no fractional digits, unlike the
        ' blocks near the end of the method that insert a separator.
        pvFields.fldfamodullagerbasis = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleStorageControl(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodullagerbasis = decimal.Negate(pvFields.fldfamodullagerbasis)
        End If
        ' fldfamodullagerkontr is taken from ModuleStoragePurchase(0). Example: &H1C gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleStoragePurchase(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleStoragePurchase(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodullagerkontr = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleStoragePurchase(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodullagerkontr = decimal.Negate(pvFields.fldfamodullagerkontr)
        End If
        ' fldfamodullagereinkauf is read from ModuleLabels(0). &H0D gives 0, which is negated and
        ' still compares equal to 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleLabels(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleLabels(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodullagereinkauf = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleLabels(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodullagereinkauf = decimal.Negate(pvFields.fldfamodullagereinkauf)
        End If
        ' ModuleMobileInventory(0) feeds fldfamoduletiketten. Example: &H3F gives 3, because &HF
        ' does not mark a negative value.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleMobileInventory(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleMobileInventory(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamoduletiketten = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleMobileInventory(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamoduletiketten = decimal.Negate(pvFields.fldfamoduletiketten)
        End If
        ' ModuleImportSupplier(0) feeds fldfamodulmobileinv. &H9D gives -9.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleImportSupplier(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleImportSupplier(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulmobileinv = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleImportSupplier(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulmobileinv = decimal.Negate(pvFields.fldfamodulmobileinv)
        End If
        ' ModulePck(0) is decoded into fldfamodulimportlief. &H2C gives 2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModulePck(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModulePck(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulimportlief = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModulePck(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulimportlief = decimal.Negate(pvFields.fldfamodulimportlief)
        End If
        ' ModuleCabinet(0) supplies fldfamodulpck. &H7C gives 7, and &H7D gives -7.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleCabinet(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleCabinet(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulpck = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleCabinet(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulpck = decimal.Negate(pvFields.fldfamodulpck)
        End If
        ' ModuleScConnect(0) feeds fldfamodulschank. &H1D gives -1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScConnect(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScConnect(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulschank = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScConnect(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulschank = decimal.Negate(pvFields.fldfamodulschank)
        End If
        ' ModuleScWalla is a two-byte field, read from index 1 back to index 0, and it fills
        ' fldfamodulsc_anschl. Example: &H01 &H0C gives "010", which is 10.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.ModuleScWalla(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            ' The single pass reads ModuleScWalla(0), whose two nibbles become the first two
            ' digits of the text.
            d4 = pvFieldsIntern.ModuleScWalla(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_anschl = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScWalla(1) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_anschl = decimal.Negate(pvFields.fldfamodulsc_anschl)
        End If
        ' ModuleScNoris(0) supplies fldfamodulsc_walla. From here on, the one-byte blocks differ
        ' only in the member they read and the target they write. The order of the blocks decides
        ' which target receives which member.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScNoris(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScNoris(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_walla = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScNoris(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_walla = decimal.Negate(pvFields.fldfamodulsc_walla)
        End If
        ' ModuleScHartek1(0) feeds fldfamodulsc_noris. A byte of &HAC gives the text "10" and the
        ' value 10, because the high nibble is inserted as a whole number.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScHartek1(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScHartek1(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_noris = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScHartek1(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_noris = decimal.Negate(pvFields.fldfamodulsc_noris)
        End If
        ' The digit for fldfamodulsc_hartek1 comes from ModuleScHartekAlt(0). Example: &H4C gives
        ' 4, and &H4D gives -4.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScHartekAlt(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScHartekAlt(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_hartek1 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScHartekAlt(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_hartek1 = decimal.Negate(pvFields.fldfamodulsc_hartek1)
        End If
        ' ModuleScHartek2(0) supplies fldfamodulsc_hartekalt. Only the two nibbles of that one
        ' element are used.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScHartek2(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScHartek2(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_hartekalt = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScHartek2(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_hartekalt = decimal.Negate(pvFields.fldfamodulsc_hartekalt)
        End If
        ' fldfamodulsc_hartek2 is decoded from ModuleScElResta(0). &H8C gives 8.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScElResta(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScElResta(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_hartek2 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScElResta(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_hartek2 = decimal.Negate(pvFields.fldfamodulsc_hartek2)
        End If
        ' ModuleScNews(0) fills fldfamodulsc_elresta. &H6F gives 6, because only &HD counts as
        ' negative.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScNews(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScNews(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_elresta = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScNews(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_elresta = decimal.Negate(pvFields.fldfamodulsc_elresta)
        End If
        ' fldfamodulsc_news takes its digit from ModuleScGruber(0). &H0C gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScGruber(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScGruber(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_news = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScGruber(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_news = decimal.Negate(pvFields.fldfamodulsc_news)
        End If
        ' ModuleScE8(0) is decoded into fldfamodulsc_gruber. Example: &H2D gives -2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScE8(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScE8(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_gruber = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScE8(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_gruber = decimal.Negate(pvFields.fldfamodulsc_gruber)
        End If
        ' ModuleScE9(0) supplies fldfamodulsc_e8. &H3C gives 3.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScE9(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScE9(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_e8 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScE9(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_e8 = decimal.Negate(pvFields.fldfamodulsc_e8)
        End If
        ' ModuleScTbtAlt(0) feeds fldfamodulsc_e9. &H1C gives 1 and &H1D gives -1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScTbtAlt(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScTbtAlt(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_e9 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScTbtAlt(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_e9 = decimal.Negate(pvFields.fldfamodulsc_e9)
        End If
        ' ModuleScTbt(0) is read for fldfamodulsc_tbtalt. A sign nibble of &HC, &HF or 0 leaves
        ' the digit positive.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScTbt(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScTbt(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_tbtalt = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScTbt(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_tbtalt = decimal.Negate(pvFields.fldfamodulsc_tbtalt)
        End If
        ' fldfamodulsc_tbt is filled from ModuleScAddimat(0). Example: &H5F gives 5.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScAddimat(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScAddimat(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_tbt = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScAddimat(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_tbt = decimal.Negate(pvFields.fldfamodulsc_tbt)
        End If
        ' ModuleScMelitta(0) supplies fldfamodulsc_addimat. The builder is replaced first, so the
        ' previous field's digit cannot leak in.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScMelitta(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScMelitta(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_addimat = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScMelitta(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_addimat = decimal.Negate(pvFields.fldfamodulsc_addimat)
        End If
        ' ModuleScDin66019(0) feeds fldfamodulsc_melitta. &H9C gives 9, the largest value a single
        ' packed digit can hold.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScDin66019(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScDin66019(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_melitta = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScDin66019(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_melitta = decimal.Negate(pvFields.fldfamodulsc_melitta)
        End If
        ' fldfamodulsc_din66019 takes its digit and sign from ModuleChip(0). Example: &H3D gives
        ' -3.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleChip(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleChip(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsc_din66019 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChip(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsc_din66019 = decimal.Negate(pvFields.fldfamodulsc_din66019)
        End If
        ' ModuleChipConnect(0) is decoded into fldfamodulchip. &H1C gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleChipConnect(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleChipConnect(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulchip = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChipConnect(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulchip = decimal.Negate(pvFields.fldfamodulchip)
        End If
        ' ModuleChipEvis is two bytes wide and yields three digits for fldfamodulchip_anschl.
        ' Example: &H12 &H5C gives "125", that is 125, and &H12 &H5D gives -125.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.ModuleChipEvis(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            ' One pass, reading ModuleChipEvis(0). Its high nibble becomes the hundreds digit and
            ' its low nibble the tens digit.
            d4 = pvFieldsIntern.ModuleChipEvis(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulchip_anschl = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChipEvis(1) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulchip_anschl = decimal.Negate(pvFields.fldfamodulchip_anschl)
        End If
        ' ModuleChipDialock(0) supplies fldfamodulchip_evis. &H0C gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleChipDialock(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleChipDialock(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulchip_evis = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChipDialock(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulchip_evis = decimal.Negate(pvFields.fldfamodulchip_evis)
        End If
        ' fldfamodulchip_dialock comes from ModuleChipKaba(0). &H2C gives 2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleChipKaba(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleChipKaba(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulchip_dialock = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChipKaba(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulchip_dialock = decimal.Negate(pvFields.fldfamodulchip_dialock)
        End If
        ' ModuleChipKaufmann(0) feeds fldfamodulchip_kaba. Example: &H4D gives -4.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleChipKaufmann(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleChipKaufmann(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulchip_kaba = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChipKaufmann(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulchip_kaba = decimal.Negate(pvFields.fldfamodulchip_kaba)
        End If
        ' ModuleChipGantner(0) is read for fldfamodulchip_kaufmann. &H6C gives 6.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleChipGantner(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleChipGantner(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulchip_kaufmann = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChipGantner(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulchip_kaufmann = decimal.Negate(pvFields.fldfamodulchip_kaufmann)
        End If
        ' fldfamodulchip_gantner is filled from ModuleChipDallmayr(0). &H1F gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleChipDallmayr(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleChipDallmayr(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulchip_gantner = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChipDallmayr(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulchip_gantner = decimal.Negate(pvFields.fldfamodulchip_gantner)
        End If
        ' ModuleChipSiemens(0) supplies fldfamodulchip_dallmayr. &H8D gives -8.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleChipSiemens(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleChipSiemens(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulchip_dallmayr = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChipSiemens(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulchip_dallmayr = decimal.Negate(pvFields.fldfamodulchip_dallmayr)
        End If
        ' ModuleChipOrderC(0) feeds fldfamodulchip_siemens. &H3C gives 3.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleChipOrderC(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleChipOrderC(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulchip_siemens = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChipOrderC(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulchip_siemens = decimal.Negate(pvFields.fldfamodulchip_siemens)
        End If
        ' fldfamodulchip_orderc takes its value from ModuleCc(0). &H0D gives 0, negated.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleCc(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleCc(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulchip_orderc = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleCc(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulchip_orderc = decimal.Negate(pvFields.fldfamodulchip_orderc)
        End If
        ' ModuleCcConnect(0) is decoded into fldfamodulcc. &H7C gives 7.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleCcConnect(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleCcConnect(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulcc = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleCcConnect(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulcc = decimal.Negate(pvFields.fldfamodulcc)
        End If
        ' ModuleCcKiew is a two-byte member, and it is decoded into fldfamodulcc_anschl. Example:
        ' &H00 &H3C gives "003", which is 3.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.ModuleCcKiew(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            ' The single pass reads ModuleCcKiew(0). Index 1, read earlier, holds only the last
            ' digit and the sign.
            d4 = pvFieldsIntern.ModuleCcKiew(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulcc_anschl = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleCcKiew(1) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulcc_anschl = decimal.Negate(pvFields.fldfamodulcc_anschl)
        End If
        ' ModuleCcPepper(0) supplies fldfamodulcc_kiew. &H2D gives -2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleCcPepper(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleCcPepper(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulcc_kiew = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleCcPepper(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulcc_kiew = decimal.Negate(pvFields.fldfamodulcc_kiew)
        End If
        ' fldfamodulcc_pepper comes from ModuleRadio(0). &H1C gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleRadio(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleRadio(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulcc_pepper = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleRadio(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulcc_pepper = decimal.Negate(pvFields.fldfamodulcc_pepper)
        End If
        ' ModuleRadioPpc(0) feeds fldfamodulfunk. &H5C gives 5.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleRadioPpc(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleRadioPpc(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfunk = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleRadioPpc(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfunk = decimal.Negate(pvFields.fldfamodulfunk)
        End If
        ' ModuleRadioOmdonmax(0) is read for fldfamodulfunk_ppc. &H0F gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleRadioOmdonmax(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleRadioOmdonmax(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfunk_ppc = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleRadioOmdonmax(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfunk_ppc = decimal.Negate(pvFields.fldfamodulfunk_ppc)
        End If
        ' fldfamodulfunk_omdonmax is filled from ModuleRadioOmsol(0). Example: &H9D gives -9.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleRadioOmsol(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleRadioOmsol(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfunk_omdonmax = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleRadioOmsol(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfunk_omdonmax = decimal.Negate(pvFields.fldfamodulfunk_omdonmax)
        End If
        ' ModuleRadioConnect(0) supplies fldfamodulfunk_omsol. &H4C gives 4.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleRadioConnect(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleRadioConnect(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfunk_omsol = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleRadioConnect(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfunk_omsol = decimal.Negate(pvFields.fldfamodulfunk_omsol)
        End If
        ' ModuleRadioChConnect holds three packed digits over two bytes, and they go to
        ' fldfamodulfunk_anschl. Example: &H02 &H0C gives "020", which is 20.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.ModuleRadioChConnect(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.ModuleRadioChConnect(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfunk_anschl = decimal.Parse(szcbd.ToString)
        ' The sign nibble of ModuleRadioChConnect(1) decides the sign of fldfamodulfunk_anschl.
        ' ModuleRadioChConnect(0) has no sign of its own.
        i4 = pvFieldsIntern.ModuleRadioChConnect(1) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfunk_anschl = decimal.Negate(pvFields.fldfamodulfunk_anschl)
        End If
        ' ModuleECard is decoded as a two-byte field into fldfamodulfunkch_anschl. Example: &H99
        ' &H9D gives "999", which is then negated to -999, the lowest value three packed digits
        ' allow.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.ModuleECard(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.ModuleECard(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfunkch_anschl = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleECard(1) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfunkch_anschl = decimal.Negate(pvFields.fldfamodulfunkch_anschl)
        End If
        ' ModuleECardConnect(0) supplies fldfamodulekarte. &H1C gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleECardConnect(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleECardConnect(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulekarte = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleECardConnect(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulekarte = decimal.Negate(pvFields.fldfamodulekarte)
        End If
        ' ModuleECardIpad's two bytes give fldfamodulekarte_anschl. Example: &H10 &H0C gives
        ' "100", which is 100.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.ModuleECardIpad(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            ' This pass reads ModuleECardIpad(0), and it must run after the high nibble of index 1
            ' has been inserted, so that index 0's digits end up in front.
            d4 = pvFieldsIntern.ModuleECardIpad(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulekarte_anschl = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleECardIpad(1) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulekarte_anschl = decimal.Negate(pvFields.fldfamodulekarte_anschl)
        End If
        ' ModuleScale(0) feeds fldfamodulekarte_ipad. &H3C gives 3.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScale(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScale(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulekarte_ipad = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScale(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulekarte_ipad = decimal.Negate(pvFields.fldfamodulekarte_ipad)
        End If
        ' fldfamodulwaage is decoded from ModuleScaleConnect(0). &H2D gives -2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScaleConnect(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScaleConnect(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulwaage = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScaleConnect(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulwaage = decimal.Negate(pvFields.fldfamodulwaage)
        End If
        ' ModuleScale0204 holds two bytes, which give the three digits of fldfamodulwaage_anschl.
        ' Example: &H04 &H2C gives "042", which is 42.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.ModuleScale0204(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.ModuleScale0204(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulwaage_anschl = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScale0204(1) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulwaage_anschl = decimal.Negate(pvFields.fldfamodulwaage_anschl)
        End If
        ' ModuleScanner(0) supplies fldfamodulwaage_0204. &H0C gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScanner(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScanner(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulwaage_0204 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScanner(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulwaage_0204 = decimal.Negate(pvFields.fldfamodulwaage_0204)
        End If
        ' ModuleScannerConnect(0) feeds fldfamodulscanner. &H6C gives 6.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleScannerConnect(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleScannerConnect(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulscanner = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleScannerConnect(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulscanner = decimal.Negate(pvFields.fldfamodulscanner)
        End If
        ' ModuleTableGroups is a two-byte packed field decoded into fldfamodulscan_anschl.
        ' Example: &H01 &H2D gives "012", negated to -12.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.ModuleTableGroups(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.ModuleTableGroups(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulscan_anschl = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleTableGroups(1) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulscan_anschl = decimal.Negate(pvFields.fldfamodulscan_anschl)
        End If
        ' fldfamodultischgr is read from ModuleHotel(0). &H1C gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotel(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotel(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodultischgr = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotel(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodultischgr = decimal.Negate(pvFields.fldfamodultischgr)
        End If
        ' ModuleHotelLima(0) supplies fldfamodulhotel. &H0D gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelLima(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelLima(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhotel = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelLima(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhotel = decimal.Negate(pvFields.fldfamodulhotel)
        End If
        ' ModuleHotelFidelio(0) feeds fldfamodulhot_lima. &H2C gives 2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelFidelio(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelFidelio(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_lima = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelFidelio(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_lima = decimal.Negate(pvFields.fldfamodulhot_lima)
        End If
        ' fldfamodulhot_fidelio takes its digit from ModuleHotelGastrodat(0). &H7F gives 7.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelGastrodat(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelGastrodat(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_fidelio = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelGastrodat(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_fidelio = decimal.Negate(pvFields.fldfamodulhot_fidelio)
        End If
        ' ModuleHotelAida(0) is decoded into fldfamodulhot_gastrodat. &H3D gives -3.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelAida(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelAida(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_gastrodat = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelAida(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_gastrodat = decimal.Negate(pvFields.fldfamodulhot_gastrodat)
        End If
        ' ModuleHotelProtel(0) supplies fldfamodulhot_aida. &H1C gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelProtel(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelProtel(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_aida = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelProtel(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_aida = decimal.Negate(pvFields.fldfamodulhot_aida)
        End If
        ' fldfamodulhot_protel comes from ModuleHotelHotcom(0). &H5C gives 5.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelHotcom(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelHotcom(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_protel = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelHotcom(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_protel = decimal.Negate(pvFields.fldfamodulhot_protel)
        End If
        ' ModuleHotelGalretor(0) feeds fldfamodulhot_hotcom. &H0C gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelGalretor(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelGalretor(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_hotcom = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelGalretor(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_hotcom = decimal.Negate(pvFields.fldfamodulhot_hotcom)
        End If
        ' ModuleHotelBap(0) is read for fldfamodulhot_galretor. &H9C gives 9.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelBap(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelBap(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_galretor = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelBap(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_galretor = decimal.Negate(pvFields.fldfamodulhot_galretor)
        End If
        ' fldfamodulhot_bap is filled from ModuleHotelElite(0). &H4D gives -4.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelElite(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelElite(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_bap = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelElite(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_bap = decimal.Negate(pvFields.fldfamodulhot_bap)
        End If
        ' ModuleHotelCasa(0) supplies fldfamodulhot_elite. &H2C gives 2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelCasa(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelCasa(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_elite = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelCasa(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_elite = decimal.Negate(pvFields.fldfamodulhot_elite)
        End If
        ' ModuleHotelCasaNeu(0) feeds fldfamodulhot_casa. &H1F gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelCasaNeu(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelCasaNeu(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_casa = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelCasaNeu(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_casa = decimal.Negate(pvFields.fldfamodulhot_casa)
        End If
        ' fldfamodulhot_casaneu is decoded from ModuleHotelGms(0). &H6C gives 6.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelGms(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelGms(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_casaneu = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelGms(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_casaneu = decimal.Negate(pvFields.fldfamodulhot_casaneu)
        End If
        ' ModuleHotelHogatex(0) supplies fldfamodulhot_gms. &H0D gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelHogatex(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelHogatex(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_gms = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelHogatex(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_gms = decimal.Negate(pvFields.fldfamodulhot_gms)
        End If
        ' ModuleHotelAnzzi(0) feeds fldfamodulhot_hogatex. &H3C gives 3.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleHotelAnzzi(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelAnzzi(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_hogatex = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelAnzzi(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_hogatex = decimal.Negate(pvFields.fldfamodulhot_hogatex)
        End If
        ' fldfamodulhot_anzzi takes its digit from ModuleTires(0). &H8C gives 8.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleTires(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleTires(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_anzzi = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleTires(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_anzzi = decimal.Negate(pvFields.fldfamodulhot_anzzi)
        End If
        ' ModuleCashBook(0) is decoded into fldfamodultires. &H1D gives -1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleCashBook(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleCashBook(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodultires = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleCashBook(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodultires = decimal.Negate(pvFields.fldfamodultires)
        End If
        ' ModuleAccounting(0) supplies fldfamodulkassabuch. &H2C gives 2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleAccounting(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleAccounting(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulkassabuch = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleAccounting(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulkassabuch = decimal.Negate(pvFields.fldfamodulkassabuch)
        End If
        ' fldfamodulfibu is filled from ModuleAccountingIkra(0). &H0C gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleAccountingIkra(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleAccountingIkra(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfibu = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleAccountingIkra(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfibu = decimal.Negate(pvFields.fldfamodulfibu)
        End If
        ' ModuleAccountingMettler(0) feeds fldfamodulfibu_ikra. &H5D gives -5.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleAccountingMettler(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleAccountingMettler(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfibu_ikra = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleAccountingMettler(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfibu_ikra = decimal.Negate(pvFields.fldfamodulfibu_ikra)
        End If
        ' ModuleAccountingNavision(0) is read for fldfamodulfibu_mettler. &H7C gives 7.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleAccountingNavision(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleAccountingNavision(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfibu_mettler = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleAccountingNavision(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfibu_mettler = decimal.Negate(pvFields.fldfamodulfibu_mettler)
        End If
        ' fldfamodulfibu_navision comes from ModuleAccountingWinline(0). &H1C gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleAccountingWinline(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleAccountingWinline(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfibu_navision = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleAccountingWinline(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfibu_navision = decimal.Negate(pvFields.fldfamodulfibu_navision)
        End If
        ' ModuleBulkFunction(0) supplies fldfamodulfibu_winline. &H3F gives 3.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleBulkFunction(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleBulkFunction(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfibu_winline = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleBulkFunction(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfibu_winline = decimal.Negate(pvFields.fldfamodulfibu_winline)
        End If
        ' ModuleMb(0) feeds fldfamodulsammelfunkt. &H2D gives -2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleMb(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleMb(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulsammelfunkt = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleMb(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulsammelfunkt = decimal.Negate(pvFields.fldfamodulsammelfunkt)
        End If
        ' fldfamodulmb is decoded from ModuleBranchAdmin(0). &H4C gives 4.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleBranchAdmin(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleBranchAdmin(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulmb = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleBranchAdmin(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulmb = decimal.Negate(pvFields.fldfamodulmb)
        End If
        ' ModuleImportArticle(0) supplies fldfamodulfilialverw. &H0C gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleImportArticle(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleImportArticle(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfilialverw = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleImportArticle(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfilialverw = decimal.Negate(pvFields.fldfamodulfilialverw)
        End If
        ' ModuleCustomerDispatch(0) feeds fldfamodulimportar. &H6C gives 6.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleCustomerDispatch(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleCustomerDispatch(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulimportar = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleCustomerDispatch(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulimportar = decimal.Negate(pvFields.fldfamodulimportar)
        End If
        ' fldfamodulkdisp takes its digit from ModuleStorage(0). &H9D gives -9.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleStorage(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleStorage(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulkdisp = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleStorage(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulkdisp = decimal.Negate(pvFields.fldfamodulkdisp)
        End If
        ' ModuleEkvk(0) is decoded into fldfalager. &H1C gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleEkvk(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleEkvk(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfalager = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleEkvk(0) And &HF
        If i4 = &HD Then
            pvFields.fldfalager = decimal.Negate(pvFields.fldfalager)
        End If
        ' ModuleInventoryEntry(0) supplies fldfaekvk. &H2C gives 2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleInventoryEntry(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleInventoryEntry(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaekvk = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleInventoryEntry(0) And &HF
        If i4 = &HD Then
            pvFields.fldfaekvk = decimal.Negate(pvFields.fldfaekvk)
        End If
        ' fldfainveintragen is filled from ModuleOrderMinCheck(0). &H0F gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleOrderMinCheck(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleOrderMinCheck(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfainveintragen = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleOrderMinCheck(0) And &HF
        If i4 = &HD Then
            pvFields.fldfainveintragen = decimal.Negate(pvFields.fldfainveintragen)
        End If
        ' ModuleOrderMinusCheck(0) feeds fldfabestklmindpruefen. &H3D gives -3.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleOrderMinusCheck(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleOrderMinusCheck(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabestklmindpruefen = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleOrderMinusCheck(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabestklmindpruefen = decimal.Negate(pvFields.fldfabestklmindpruefen)
        End If
        ' ModuleMobileInv(0) is read for fldfabestminuspruefen. &H5C gives 5.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleMobileInv(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleMobileInv(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabestminuspruefen = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleMobileInv(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabestminuspruefen = decimal.Negate(pvFields.fldfabestminuspruefen)
        End If
        ' fldfamobileinv comes from ModuleWarehouseSelection(0). &H1C gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleWarehouseSelection(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleWarehouseSelection(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamobileinv = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleWarehouseSelection(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamobileinv = decimal.Negate(pvFields.fldfamobileinv)
        End If
        ' ModuleDuplicateVersion(0) supplies fldfawelagerauswahl. &H4D gives -4.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleDuplicateVersion(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleDuplicateVersion(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfawelagerauswahl = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleDuplicateVersion(0) And &HF
        If i4 = &HD Then
            pvFields.fldfawelagerauswahl = decimal.Negate(pvFields.fldfawelagerauswahl)
        End If
        ' ModulePckGeneral(0) feeds fldfaduplikatfassung. &H8C gives 8.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModulePckGeneral(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModulePckGeneral(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaduplikatfassung = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModulePckGeneral(0) And &HF
        If i4 = &HD Then
            pvFields.fldfaduplikatfassung = decimal.Negate(pvFields.fldfaduplikatfassung)
        End If
        ' fldfapck is decoded from ModulePckImport(0). &H0C gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModulePckImport(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModulePckImport(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfapck = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModulePckImport(0) And &HF
        If i4 = &HD Then
            pvFields.fldfapck = decimal.Negate(pvFields.fldfapck)
        End If
        ' ModuleChipBalanceCard(0) supplies fldfapckimportar. &H2F gives 2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ModuleChipBalanceCard(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleChipBalanceCard(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfapckimportar = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChipBalanceCard(0) And &HF
        If i4 = &HD Then
            pvFields.fldfapckimportar = decimal.Negate(pvFields.fldfapckimportar)
        End If
        ' HotelSetting(0) feeds fldfachipsaldeninkartei. &H7D gives -7.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.HotelSetting(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.HotelSetting(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfachipsaldeninkartei = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.HotelSetting(0) And &HF
        If i4 = &HD Then
            pvFields.fldfachipsaldeninkartei = decimal.Negate(pvFields.fldfachipsaldeninkartei)
        End If
        ' FidelioBookingRg is a two-byte packed member, and it fills fldfahotel. Example: &H05
        ' &H0C gives "050", which is 50.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.FidelioBookingRg(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            ' The single pass reads FidelioBookingRg(0). Its nibbles become the first two of the
            ' three digits.
            d4 = pvFieldsIntern.FidelioBookingRg(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfahotel = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.FidelioBookingRg(1) And &HF
        If i4 = &HD Then
            pvFields.fldfahotel = decimal.Negate(pvFields.fldfahotel)
        End If
        ' ProtelPrebeneHotel(0) supplies fldfafidelioverbuchenrg. &H1C gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.ProtelPrebeneHotel(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ProtelPrebeneHotel(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfafidelioverbuchenrg = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ProtelPrebeneHotel(0) And &HF
        If i4 = &HD Then
            pvFields.fldfafidelioverbuchenrg = decimal.Negate(pvFields.fldfafidelioverbuchenrg)
        End If
        ' fldfaprotelprebenehotel comes from HotelBookingKi(0). &H3C gives 3.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.HotelBookingKi(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.HotelBookingKi(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaprotelprebenehotel = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.HotelBookingKi(0) And &HF
        If i4 = &HD Then
            pvFields.fldfaprotelprebenehotel = decimal.Negate(pvFields.fldfaprotelprebenehotel)
        End If
        ' HotelBookingArt(0) feeds fldfahotelverbuchenki. &H0D gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.HotelBookingArt(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.HotelBookingArt(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfahotelverbuchenki = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.HotelBookingArt(0) And &HF
        If i4 = &HD Then
            pvFields.fldfahotelverbuchenki = decimal.Negate(pvFields.fldfahotelverbuchenki)
        End If
        ' HotelCheckoutCheck(0) is decoded into fldfahotelverbuart. &H6C gives 6.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.HotelCheckoutCheck(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.HotelCheckoutCheck(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfahotelverbuart = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.HotelCheckoutCheck(0) And &HF
        If i4 = &HD Then
            pvFields.fldfahotelverbuart = decimal.Negate(pvFields.fldfahotelverbuart)
        End If
        ' fldfahotelcheckoutpruef takes its digit from AccountingSetting(0). &H2D gives -2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.AccountingSetting(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.AccountingSetting(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfahotelcheckoutpruef = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.AccountingSetting(0) And &HF
        If i4 = &HD Then
            pvFields.fldfahotelcheckoutpruef = decimal.Negate(pvFields.fldfahotelcheckoutpruef)
        End If
        ' CollectiveReceiptType holds two bytes, which become fldfafibu. Example: &H00 &H9C gives
        ' "009", which is 9.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.CollectiveReceiptType(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.CollectiveReceiptType(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfafibu = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CollectiveReceiptType(1) And &HF
        If i4 = &HD Then
            pvFields.fldfafibu = decimal.Negate(pvFields.fldfafibu)
        End If
        ' CollectiveReceiptDateRange(0) supplies fldfasammelrgart. &H1C gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.CollectiveReceiptDateRange(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.CollectiveReceiptDateRange(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfasammelrgart = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CollectiveReceiptDateRange(0) And &HF
        If i4 = &HD Then
            pvFields.fldfasammelrgart = decimal.Negate(pvFields.fldfasammelrgart)
        End If
        ' CollectiveReceiptUpcharge(0) feeds fldfasammelrgvonbisdat. &H4C gives 4.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.CollectiveReceiptUpcharge(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.CollectiveReceiptUpcharge(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfasammelrgvonbisdat = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CollectiveReceiptUpcharge(0) And &HF
        If i4 = &HD Then
            pvFields.fldfasammelrgvonbisdat = decimal.Negate(pvFields.fldfasammelrgvonbisdat)
        End If
        ' fldfasammelraufzi is filled from OperationAdministration(0). &H5D gives -5.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.OperationAdministration(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.OperationAdministration(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfasammelraufzi = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.OperationAdministration(0) And &HF
        If i4 = &HD Then
            pvFields.fldfasammelraufzi = decimal.Negate(pvFields.fldfasammelraufzi)
        End If
        ' OperationType(0) is read for fldfabetriebsverwaltung. &H0C gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.OperationType(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.OperationType(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabetriebsverwaltung = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.OperationType(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabetriebsverwaltung = decimal.Negate(pvFields.fldfabetriebsverwaltung)
        End If
        ' BranchImportLa(0) supplies fldfabetriebsart. &H3C gives 3.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.BranchImportLa(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BranchImportLa(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabetriebsart = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BranchImportLa(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabetriebsart = decimal.Negate(pvFields.fldfabetriebsart)
        End If
        ' fldfafilialverwimportla is decoded from PasswordSpecial(0), a member that this method
        ' treats as packed, not as text. &H1F gives 1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.PasswordSpecial(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.PasswordSpecial(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfafilialverwimportla = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.PasswordSpecial(0) And &HF
        If i4 = &HD Then
            pvFields.fldfafilialverwimportla = decimal.Negate(pvFields.fldfafilialverwimportla)
        End If
        If pvTrimStrings Then
            ' Password members are copied like any other text field, and the same trimming switch
            ' applies. Nothing in this method decodes or checks them.
            pvFields.fldfapasswortspezial = New String(pvFieldsIntern.PasswordChief).Trim
        Else
            pvFields.fldfapasswortspezial = New String(pvFieldsIntern.PasswordChief)
        End If
        ' fldfapasswortchef is filled from the Password2 characters.
        If pvTrimStrings Then
            pvFields.fldfapasswortchef = New String(pvFieldsIntern.Password2).Trim
        Else
            pvFields.fldfapasswortchef = New String(pvFieldsIntern.Password2)
        End If
        ' Password3 feeds fldfapasswort2. As with every text field here, the target string is as
        ' long as the source array unless trimming shortens it.
        If pvTrimStrings Then
            pvFields.fldfapasswort2 = New String(pvFieldsIntern.Password3).Trim
        Else
            pvFields.fldfapasswort2 = New String(pvFieldsIntern.Password3)
        End If
        ' fldfapasswort3 comes from Password4.
        If pvTrimStrings Then
            pvFields.fldfapasswort3 = New String(pvFieldsIntern.Password4).Trim
        Else
            pvFields.fldfapasswort3 = New String(pvFieldsIntern.Password4)
        End If
        ' Password5 is copied into fldfapasswort4.
        If pvTrimStrings Then
            pvFields.fldfapasswort4 = New String(pvFieldsIntern.Password5).Trim
        Else
            pvFields.fldfapasswort4 = New String(pvFieldsIntern.Password5)
        End If
        ' fldfapasswort5 takes the Password6 characters.
        If pvTrimStrings Then
            pvFields.fldfapasswort5 = New String(pvFieldsIntern.Password6).Trim
        Else
            pvFields.fldfapasswort5 = New String(pvFieldsIntern.Password6)
        End If
        ' Password7 supplies fldfapasswort6.
        If pvTrimStrings Then
            pvFields.fldfapasswort6 = New String(pvFieldsIntern.Password7).Trim
        Else
            pvFields.fldfapasswort6 = New String(pvFieldsIntern.Password7)
        End If
        ' fldfapasswort7 is built from Password8.
        If pvTrimStrings Then
            pvFields.fldfapasswort7 = New String(pvFieldsIntern.Password8).Trim
        Else
            pvFields.fldfapasswort7 = New String(pvFieldsIntern.Password8)
        End If
        ' Password9 feeds fldfapasswort8.
        If pvTrimStrings Then
            pvFields.fldfapasswort8 = New String(pvFieldsIntern.Password9).Trim
        Else
            pvFields.fldfapasswort8 = New String(pvFieldsIntern.Password9)
        End If
        ' fldfapasswort9 is filled from PriceLevelAbs, a character array that is copied like the
        ' password members before it.
        If pvTrimStrings Then
            pvFields.fldfapasswort9 = New String(pvFieldsIntern.PriceLevelAbs).Trim
        Else
            pvFields.fldfapasswort9 = New String(pvFieldsIntern.PriceLevelAbs)
        End If
        ' PriceLevelPe supplies fldfabsprebene. With trimming on, a value of spaces only becomes
        ' an empty string.
        If pvTrimStrings Then
            pvFields.fldfabsprebene = New String(pvFieldsIntern.PriceLevelPe).Trim
        Else
            pvFields.fldfabsprebene = New String(pvFieldsIntern.PriceLevelPe)
        End If
        ' fldfapeprebene takes the PriceLevelEv characters.
        If pvTrimStrings Then
            pvFields.fldfapeprebene = New String(pvFieldsIntern.PriceLevelEv).Trim
        Else
            pvFields.fldfapeprebene = New String(pvFieldsIntern.PriceLevelEv)
        End If
        ' PriceLevelKu is copied into fldfaevprebene.
        If pvTrimStrings Then
            pvFields.fldfaevprebene = New String(pvFieldsIntern.PriceLevelKu).Trim
        Else
            pvFields.fldfaevprebene = New String(pvFieldsIntern.PriceLevelKu)
        End If
        ' fldfakuprebene comes from PriceLevelAi.
        If pvTrimStrings Then
            pvFields.fldfakuprebene = New String(pvFieldsIntern.PriceLevelAi).Trim
        Else
            pvFields.fldfakuprebene = New String(pvFieldsIntern.PriceLevelAi)
        End If
        ' PriceLevelBr feeds fldfaaiprebene.
        If pvTrimStrings Then
            pvFields.fldfaaiprebene = New String(pvFieldsIntern.PriceLevelBr).Trim
        Else
            pvFields.fldfaaiprebene = New String(pvFieldsIntern.PriceLevelBr)
        End If
        ' fldfabrprebene is built from PriceLevelSc.
        If pvTrimStrings Then
            pvFields.fldfabrprebene = New String(pvFieldsIntern.PriceLevelSc).Trim
        Else
            pvFields.fldfabrprebene = New String(pvFieldsIntern.PriceLevelSc)
        End If
        ' PriceLevelVw supplies fldfascprebene.
        If pvTrimStrings Then
            pvFields.fldfascprebene = New String(pvFieldsIntern.PriceLevelVw).Trim
        Else
            pvFields.fldfascprebene = New String(pvFieldsIntern.PriceLevelVw)
        End If
        ' fldfavwprebene takes the PriceLevelFa characters.
        If pvTrimStrings Then
            pvFields.fldfavwprebene = New String(pvFieldsIntern.PriceLevelFa).Trim
        Else
            pvFields.fldfavwprebene = New String(pvFieldsIntern.PriceLevelFa)
        End If
        ' CallPriceAbs1 is the last text member of this run, and it is copied into fldfafaprebene.
        ' The packed two-byte members follow.
        If pvTrimStrings Then
            pvFields.fldfafaprebene = New String(pvFieldsIntern.CallPriceAbs1).Trim
        Else
            pvFields.fldfafaprebene = New String(pvFieldsIntern.CallPriceAbs1)
        End If
        ' The same two-byte layout repeats for the next nine fields: three digits plus a sign
        ' each, giving -999 to 999.
        szcbd = New StringBuilder(2)
        ' CallPricePe1 fills fldfabsprozvonpreis1. Example: &H02 &H5C gives "025", which is 25,
        ' and &H02 &H5D gives -25.
        i4 = pvFieldsIntern.CallPricePe1(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            ' The single pass reads CallPricePe1(0), whose nibbles supply the first two digits.
            d4 = pvFieldsIntern.CallPricePe1(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabsprozvonpreis1 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CallPricePe1(1) And &HF
        If i4 = &HD Then
            pvFields.fldfabsprozvonpreis1 = decimal.Negate(pvFields.fldfabsprozvonpreis1)
        End If
        ' CallPriceEv1 feeds fldfapeprozvonpreis1. &H10 &H0C gives 100.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.CallPriceEv1(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.CallPriceEv1(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfapeprozvonpreis1 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CallPriceEv1(1) And &HF
        If i4 = &HD Then
            pvFields.fldfapeprozvonpreis1 = decimal.Negate(pvFields.fldfapeprozvonpreis1)
        End If
        ' fldfaevprozvonpreis1 is decoded from CallPriceKu1. &H00 &H5C gives 5.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.CallPriceKu1(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.CallPriceKu1(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaevprozvonpreis1 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CallPriceKu1(1) And &HF
        If i4 = &HD Then
            pvFields.fldfaevprozvonpreis1 = decimal.Negate(pvFields.fldfaevprozvonpreis1)
        End If
        ' CallPriceAi1 supplies fldfakuprozvonpreis1. &H01 &H5D gives -15.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.CallPriceAi1(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.CallPriceAi1(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfakuprozvonpreis1 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CallPriceAi1(1) And &HF
        If i4 = &HD Then
            pvFields.fldfakuprozvonpreis1 = decimal.Negate(pvFields.fldfakuprozvonpreis1)
        End If
        ' fldfaaiprozvonpreis1 comes from CallPriceBr1. &H03 &H0C gives 30.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.CallPriceBr1(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.CallPriceBr1(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaaiprozvonpreis1 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CallPriceBr1(1) And &HF
        If i4 = &HD Then
            pvFields.fldfaaiprozvonpreis1 = decimal.Negate(pvFields.fldfaaiprozvonpreis1)
        End If
        ' CallPriceSc1 feeds fldfabrprozvonpreis1. &H00 &H0C gives 0.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.CallPriceSc1(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.CallPriceSc1(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabrprozvonpreis1 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CallPriceSc1(1) And &HF
        If i4 = &HD Then
            pvFields.fldfabrprozvonpreis1 = decimal.Negate(pvFields.fldfabrprozvonpreis1)
        End If
        ' fldfascprozvonpreis1 is filled from CallPriceVw1. &H05 &H0F gives 50.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.CallPriceVw1(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.CallPriceVw1(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfascprozvonpreis1 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CallPriceVw1(1) And &HF
        If i4 = &HD Then
            pvFields.fldfascprozvonpreis1 = decimal.Negate(pvFields.fldfascprozvonpreis1)
        End If
        ' CallPriceFa1 supplies fldfavwprozvonpreis1. &H99 &H9C gives 999.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.CallPriceFa1(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.CallPriceFa1(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfavwprozvonpreis1 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CallPriceFa1(1) And &HF
        If i4 = &HD Then
            pvFields.fldfavwprozvonpreis1 = decimal.Negate(pvFields.fldfavwprozvonpreis1)
        End If
        ' SortGas is decoded as a two-byte field into fldfafaprozvonpreis1, the last of the nine.
        ' &H01 &H0D gives -10.
        szcbd = New StringBuilder(2)
        i4 = pvFieldsIntern.SortGas(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.SortGas(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfafaprozvonpreis1 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.SortGas(1) And &HF
        If i4 = &HD Then
            pvFields.fldfafaprozvonpreis1 = decimal.Negate(pvFields.fldfafaprozvonpreis1)
        End If
        ' The one-byte fields resume here: SortAr(0) supplies fldfagasort. &H2C gives 2.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.SortAr(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.SortAr(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfagasort = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.SortAr(0) And &HF
        If i4 = &HD Then
            pvFields.fldfagasort = decimal.Negate(pvFields.fldfagasort)
        End If
        ' SortJederAufJedenTisch(0) feeds fldfaarsort. &H1D gives -1.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.SortJederAufJedenTisch(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.SortJederAufJedenTisch(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaarsort = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.SortJederAufJedenTisch(0) And &HF
        If i4 = &HD Then
            pvFields.fldfaarsort = decimal.Negate(pvFields.fldfaarsort)
        End If
        ' fldfajederaufjedentisch comes from TinRv(0). &H0C gives 0.
        szcbd = New StringBuilder(1)
        i4 = pvFieldsIntern.TinRv(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TinRv(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfajederaufjedentisch = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TinRv(0) And &HF
        If i4 = &HD Then
            pvFields.fldfajederaufjedentisch = decimal.Negate(pvFields.fldfajederaufjedentisch)
        End If
        ' For eight bytes the loop makes seven passes and yields fifteen digits, up to
        ' 999,999,999,999,999, which a Decimal holds exactly.
        szcbd = New StringBuilder(8)
        ' TinRb is read from index 7 back to index 0, and the result is stored in fldfatinrv.
        ' Example: seven bytes of &H00 followed by &H5C give "000000000000005", which is 5.
        i4 = pvFieldsIntern.TinRb(7) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        ' Seven passes read TinRb(6) down to TinRb(0). The array therefore needs at least eight
        ' elements.
        For j = 2 To 8
            d4 = pvFieldsIntern.TinRb(8 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatinrv = decimal.Parse(szcbd.ToString)
        ' Only TinRb(7) carries the sign. The low nibbles of indexes 0 to 6 are all taken as
        ' digits.
        i4 = pvFieldsIntern.TinRb(7) And &HF
        If i4 = &HD Then
            pvFields.fldfatinrv = decimal.Negate(pvFields.fldfatinrv)
        End If
        szcbd = New StringBuilder(8)
        ' RefreshTableType is decoded the same way as the eight-byte field above, and it goes to
        ' fldfatinrb.
        i4 = pvFieldsIntern.RefreshTableType(7) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 8
            d4 = pvFieldsIntern.RefreshTableType(8 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        ' Leading zeros from the unused high positions disappear in the parse, so a value with
        ' only a few digits stored in eight bytes comes out short: "000000000000042" gives 42.
        pvFields.fldfatinrb = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.RefreshTableType(7) And &HF
        If i4 = &HD Then
            pvFields.fldfatinrb = decimal.Negate(pvFields.fldfatinrb)
        End If
        szcbd = New StringBuilder(1)
        ' PosRegister(0) supplies fldfarefreshtischart. &H3C gives 3.
        i4 = pvFieldsIntern.PosRegister(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.PosRegister(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfarefreshtischart = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.PosRegister(0) And &HF
        If i4 = &HD Then
            pvFields.fldfarefreshtischart = decimal.Negate(pvFields.fldfarefreshtischart)
        End If
        szcbd = New StringBuilder(1)
        ' fldfaposregetr is filled from PosSecondRegister(0). &H0D gives 0.
        i4 = pvFieldsIntern.PosSecondRegister(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.PosSecondRegister(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaposregetr = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.PosSecondRegister(0) And &HF
        If i4 = &HD Then
            pvFields.fldfaposregetr = decimal.Negate(pvFields.fldfaposregetr)
        End If
        szcbd = New StringBuilder(1)
        ' DuplicateAmount(0) feeds fldfaposzwregetr. &H1C gives 1.
        i4 = pvFieldsIntern.DuplicateAmount(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.DuplicateAmount(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaposzwregetr = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.DuplicateAmount(0) And &HF
        If i4 = &HD Then
            pvFields.fldfaposzwregetr = decimal.Negate(pvFields.fldfaposzwregetr)
        End If
        szcbd = New StringBuilder(4)
        ' TableTransfer holds four bytes and seven digits, and it is decoded into
        ' fldfaduplikatabbetrag without any decimal separator. Example: &H00 &H01 &H00 &H0C gives
        ' "0001000", which is 1000.
        i4 = pvFieldsIntern.TableTransfer(3) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 4
            d4 = pvFieldsIntern.TableTransfer(4 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaduplikatabbetrag = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TableTransfer(3) And &HF
        If i4 = &HD Then
            pvFields.fldfaduplikatabbetrag = decimal.Negate(pvFields.fldfaduplikatabbetrag)
        End If
        szcbd = New StringBuilder(1)
        ' SalesTransfer(0) supplies fldfatischueb. &H2C gives 2.
        i4 = pvFieldsIntern.SalesTransfer(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.SalesTransfer(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatischueb = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.SalesTransfer(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatischueb = decimal.Negate(pvFields.fldfatischueb)
        End If
        szcbd = New StringBuilder(1)
        ' FirstTableCard(0) feeds TurnoverOverview. &H1D gives -1.
        i4 = pvFieldsIntern.FirstTableCard(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.FirstTableCard(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.TurnoverOverview = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.FirstTableCard(0) And &HF
        If i4 = &HD Then
            pvFields.TurnoverOverview = decimal.Negate(pvFields.TurnoverOverview)
        End If
        szcbd = New StringBuilder(8)
        ' FirstTableName is an eight-byte packed member, and its fifteen digits fill
        ' fldfaersterstischkartei. The element at index 7 holds the last digit and the sign.
        i4 = pvFieldsIntern.FirstTableName(7) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 8
            d4 = pvFieldsIntern.FirstTableName(8 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaersterstischkartei = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.FirstTableName(7) And &HF
        If i4 = &HD Then
            pvFields.fldfaersterstischkartei = decimal.Negate(pvFields.fldfaersterstischkartei)
        End If
        szcbd = New StringBuilder(8)
        ' Price1Usage is decoded the same way, from index 7 back to index 0, and the result goes
        ' to fldfaerstertischname.
        i4 = pvFieldsIntern.Price1Usage(7) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 8
            d4 = pvFieldsIntern.Price1Usage(8 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaerstertischname = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.Price1Usage(7) And &HF
        If i4 = &HD Then
            pvFields.fldfaerstertischname = decimal.Negate(pvFields.fldfaerstertischname)
        End If
        szcbd = New StringBuilder(1)
        ' SwitchMwLevel(0) supplies fldfapreis1verw. &H1C gives 1.
        i4 = pvFieldsIntern.SwitchMwLevel(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.SwitchMwLevel(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfapreis1verw = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.SwitchMwLevel(0) And &HF
        If i4 = &HD Then
            pvFields.fldfapreis1verw = decimal.Negate(pvFields.fldfapreis1verw)
        End If
        szcbd = New StringBuilder(1)
        ' fldfaswitchmwebene is decoded from TibarForm(0). &H0C gives 0.
        i4 = pvFieldsIntern.TibarForm(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TibarForm(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaswitchmwebene = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TibarForm(0) And &HF
        If i4 = &HD Then
            pvFields.fldfaswitchmwebene = decimal.Negate(pvFields.fldfaswitchmwebene)
        End If
        szcbd = New StringBuilder(1)
        ' KiForm(0) feeds fldfatibarformular. &H2D gives -2.
        i4 = pvFieldsIntern.KiForm(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.KiForm(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatibarformular = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.KiForm(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatibarformular = decimal.Negate(pvFields.fldfatibarformular)
        End If
        ' fldfakiformular takes the TimeStartArNr characters as text.
        If pvTrimStrings Then
            pvFields.fldfakiformular = New String(pvFieldsIntern.TimeStartArNr).Trim
        Else
            pvFields.fldfakiformular = New String(pvFieldsIntern.TimeStartArNr)
        End If
        ' For three bytes the loop makes two passes and yields five digits, 0 to 99,999.
        szcbd = New StringBuilder(3)
        ' TimeEndArNr's three bytes fill fldfazeitstartarnr. Example: &H01 &H23 &H4C gives
        ' "01234", which is 1234.
        i4 = pvFieldsIntern.TimeEndArNr(2) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        ' Two passes read TimeEndArNr(1) and then TimeEndArNr(0).
        For j = 2 To 3
            d4 = pvFieldsIntern.TimeEndArNr(3 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfazeitstartarnr = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TimeEndArNr(2) And &HF
        If i4 = &HD Then
            pvFields.fldfazeitstartarnr = decimal.Negate(pvFields.fldfazeitstartarnr)
        End If
        szcbd = New StringBuilder(3)
        ' LastAraEndDate, also three bytes, fills fldfazeitendearnr. &H00 &H00 &H7D gives -7.
        i4 = pvFieldsIntern.LastAraEndDate(2) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 3
            d4 = pvFieldsIntern.LastAraEndDate(3 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfazeitendearnr = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.LastAraEndDate(2) And &HF
        If i4 = &HD Then
            pvFields.fldfazeitendearnr = decimal.Negate(pvFields.fldfazeitendearnr)
        End If
        szcbd = New StringBuilder(4)
        ' LastAraEndTime is four bytes wide and gives seven digits for fldfaomletztearaenddate.
        ' The text is parsed as a plain number, like the other four-byte fields.
        i4 = pvFieldsIntern.LastAraEndTime(3) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 4
            d4 = pvFieldsIntern.LastAraEndTime(4 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaomletztearaenddate = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.LastAraEndTime(3) And &HF
        If i4 = &HD Then
            pvFields.fldfaomletztearaenddate = decimal.Negate(pvFields.fldfaomletztearaenddate)
        End If
        ' For five bytes the loop makes four passes and yields nine digits, 0 to 999,999,999.
        szcbd = New StringBuilder(5)
        ' LastGaaEndDate is read from index 4 down to index 0 for fldfaomletztearaendtime.
        ' Example: &H00 &H00 &H01 &H23 &H4C gives "000001234", which is 1234.
        i4 = pvFieldsIntern.LastGaaEndDate(4) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        ' Four passes read LastGaaEndDate(3), (2), (1) and (0). The array therefore needs at least
        ' five elements.
        For j = 2 To 5
            d4 = pvFieldsIntern.LastGaaEndDate(5 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaomletztearaendtime = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.LastGaaEndDate(4) And &HF
        If i4 = &HD Then
            pvFields.fldfaomletztearaendtime = decimal.Negate(pvFields.fldfaomletztearaendtime)
        End If
        szcbd = New StringBuilder(4)
        ' LastGaaEndTime, four bytes, is decoded into LastTegaaEndDate.
        i4 = pvFieldsIntern.LastGaaEndTime(3) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 4
            d4 = pvFieldsIntern.LastGaaEndTime(4 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.LastTegaaEndDate = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.LastGaaEndTime(3) And &HF
        If i4 = &HD Then
            pvFields.LastTegaaEndDate = decimal.Negate(pvFields.LastTegaaEndDate)
        End If
        szcbd = New StringBuilder(5)
        ' LastBdaEndDate, five bytes and nine digits, fills LastTegaaEndTime.
        i4 = pvFieldsIntern.LastBdaEndDate(4) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 5
            d4 = pvFieldsIntern.LastBdaEndDate(5 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.LastTegaaEndTime = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.LastBdaEndDate(4) And &HF
        If i4 = &HD Then
            pvFields.LastTegaaEndTime = decimal.Negate(pvFields.LastTegaaEndTime)
        End If
        szcbd = New StringBuilder(4)
        ' LastBdaEndTime is a four-byte field, and it supplies LastTebdaEndDate.
        i4 = pvFieldsIntern.LastBdaEndTime(3) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 4
            d4 = pvFieldsIntern.LastBdaEndTime(4 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.LastTebdaEndDate = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.LastBdaEndTime(3) And &HF
        If i4 = &HD Then
            pvFields.LastTebdaEndDate = decimal.Negate(pvFields.LastTebdaEndDate)
        End If
        szcbd = New StringBuilder(5)
        ' BonierLimit is five bytes long, and its nine digits go to LastTebdaEndTime. &H00 &H00
        ' &H00 &H00 &H0D gives 0, negated.
        i4 = pvFieldsIntern.BonierLimit(4) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 5
            d4 = pvFieldsIntern.BonierLimit(5 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.LastTebdaEndTime = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BonierLimit(4) And &HF
        If i4 = &HD Then
            pvFields.LastTebdaEndTime = decimal.Negate(pvFields.LastTebdaEndTime)
        End If
        szcbd = New StringBuilder(1)
        ' BonLimitForwardAmount(0) supplies fldfabonierlimit. &H5C gives 5.
        i4 = pvFieldsIntern.BonLimitForwardAmount(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BonLimitForwardAmount(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabonierlimit = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BonLimitForwardAmount(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabonierlimit = decimal.Negate(pvFields.fldfabonierlimit)
        End If
        ' The loop below is the same as for any other four-byte field. The scaling happens only in
        ' the Parse line.
        szcbd = New StringBuilder(4)
        ' BonLimitBlockAmount is read like any four-byte field. Only its target,
        ' fldfabonlimhinwabbetr, receives a separator afterwards.
        i4 = pvFieldsIntern.BonLimitBlockAmount(3) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 4
            d4 = pvFieldsIntern.BonLimitBlockAmount(4 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        ' Four packed bytes give seven digits. The separator goes in after the fifth digit, so
        ' this value has two decimal places. Example: bytes &H01 &H23 &H45 &H6C give "0123456",
        ' then "01234.56" in a culture that uses a point, which parses as 1234.56. The separator
        ' comes from the current culture because decimal.Parse without a format provider also
        ' reads with the current culture. A hard-coded point would be read as a group separator
        ' where the comma is the decimal mark, and the value would come out a hundred times too
        ' large. Insert returns the same builder, so the separator stays in szcbd. The sign test
        ' below reads the byte, not the text, so it is unaffected, and the builder is replaced
        ' before the next field.
        pvFields.fldfabonlimhinwabbetr = decimal.Parse(szcbd.Insert(5, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        ' The sign is applied after scaling, so &H00 &H00 &H50 &H0D gives -5.00.
        i4 = pvFieldsIntern.BonLimitBlockAmount(3) And &HF
        If i4 = &HD Then
            pvFields.fldfabonlimhinwabbetr = decimal.Negate(pvFields.fldfabonlimhinwabbetr)
        End If
        szcbd = New StringBuilder(4)
        ' BonLimitArNr, four bytes, is decoded and scaled into fldfabonlimsperreabbetr.
        i4 = pvFieldsIntern.BonLimitArNr(3) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 4
            d4 = pvFieldsIntern.BonLimitArNr(4 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        ' This block uses the same scaling as the one above: seven digits, with the separator
        ' after the fifth. Example: bytes &H00 &H00 &H50 &H0C read "0000500", then "00005.00",
        ' which is 5.00.
        pvFields.fldfabonlimsperreabbetr = decimal.Parse(szcbd.Insert(5, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        ' With the sign nibble &HD in BonLimitArNr(3), the scaled value is negated, for example
        ' 12.34 becomes -12.34.
        i4 = pvFieldsIntern.BonLimitArNr(3) And &HF
        If i4 = &HD Then
            pvFields.fldfabonlimsperreabbetr = decimal.Negate(pvFields.fldfabonlimsperreabbetr)
        End If
        ' This is another three-byte field with five digits. Unlike the blocks on either side, no
        ' separator is inserted here, so the value has no decimal places.
        szcbd = New StringBuilder(3)
        ' BonLimitTinr, three bytes, fills fldfabonlimarnr. &H00 &H12 &H3C gives "00123", which is
        ' 123.
        i4 = pvFieldsIntern.BonLimitTinr(2) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 3
            d4 = pvFieldsIntern.BonLimitTinr(3 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabonlimarnr = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BonLimitTinr(2) And &HF
        If i4 = &HD Then
            pvFields.fldfabonlimarnr = decimal.Negate(pvFields.fldfabonlimarnr)
        End If
        szcbd = New StringBuilder(9)
        ' BonLimitShortCode has nine bytes. Index 8 supplies the last digit and the sign, and the
        ' loop's eight passes read indexes 7 down to 0.
        i4 = pvFieldsIntern.BonLimitShortCode(8) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        ' A separator goes in only after the loop, so each pass still writes whole digits at index
        ' 0 without shifting a separator.
        For j = 2 To 9
            d4 = pvFieldsIntern.BonLimitShortCode(9 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        ' Nine bytes give seventeen digits. Inserting the separator at index 15 leaves fifteen
        ' whole digits and two decimals. Example: eight bytes of &H00 followed by &H1C give
        ' "00000000000000001", then "000000000000000.01", which is 0.01. Seventeen digits stay
        ' well inside what a Decimal holds exactly.
        pvFields.fldfabonlimtinr = decimal.Parse(szcbd.Insert(15, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        ' A sign nibble of &HD gives a negative scaled amount. Eight bytes of &H00 followed by
        ' &H1D give -0.01.
        i4 = pvFieldsIntern.BonLimitShortCode(8) And &HF
        If i4 = &HD Then
            pvFields.fldfabonlimtinr = decimal.Negate(pvFields.fldfabonlimtinr)
        End If
        If pvTrimStrings Then
            ' BonusLimitShortCode takes the BdabrWg characters as text.
            pvFields.BonusLimitShortCode = New String(pvFieldsIntern.BdabrWg).Trim
        Else
            pvFields.BonusLimitShortCode = New String(pvFieldsIntern.BdabrWg)
        End If
        szcbd = New StringBuilder(1)
        ' BdabrStornoBons(0) supplies BdAbrWg. &H1C gives 1.
        i4 = pvFieldsIntern.BdabrStornoBons(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BdabrStornoBons(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.BdAbrWg = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BdabrStornoBons(0) And &HF
        If i4 = &HD Then
            pvFields.BdAbrWg = decimal.Negate(pvFields.BdAbrWg)
        End If
        szcbd = New StringBuilder(1)
        ' fldfabdabrstornobons is decoded from BdabrServiceCharge(0). &H0C gives 0.
        i4 = pvFieldsIntern.BdabrServiceCharge(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BdabrServiceCharge(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabdabrstornobons = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BdabrServiceCharge(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabdabrstornobons = decimal.Negate(pvFields.fldfabdabrstornobons)
        End If
        szcbd = New StringBuilder(1)
        ' BdabrTimeTracking(0) feeds fldfabdabrbedentgelt. &H3D gives -3.
        i4 = pvFieldsIntern.BdabrTimeTracking(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BdabrTimeTracking(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabdabrbedentgelt = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BdabrTimeTracking(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabdabrbedentgelt = decimal.Negate(pvFields.fldfabdabrbedentgelt)
        End If
        szcbd = New StringBuilder(1)
        ' fldfabdabrzeiterfassung comes from BdabrHouseVouchers(0). &H2C gives 2.
        i4 = pvFieldsIntern.BdabrHouseVouchers(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BdabrHouseVouchers(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabdabrzeiterfassung = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BdabrHouseVouchers(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabdabrzeiterfassung = decimal.Negate(pvFields.fldfabdabrzeiterfassung)
        End If
        szcbd = New StringBuilder(1)
        ' BdabrRoomTotal(0) supplies fldfabdabrhausbelege. &H1F gives 1.
        i4 = pvFieldsIntern.BdabrRoomTotal(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BdabrRoomTotal(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabdabrhausbelege = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BdabrRoomTotal(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabdabrhausbelege = decimal.Negate(pvFields.fldfabdabrhausbelege)
        End If
        szcbd = New StringBuilder(1)
        ' fldfabdabrzimmersumme is filled from BdabrFile(0). &H4C gives 4.
        i4 = pvFieldsIntern.BdabrFile(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BdabrFile(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabdabrzimmersumme = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BdabrFile(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabdabrzimmersumme = decimal.Negate(pvFields.fldfabdabrzimmersumme)
        End If
        szcbd = New StringBuilder(1)
        ' BdabrIsEntry(0) feeds fldfabdabrfile. &H0D gives 0.
        i4 = pvFieldsIntern.BdabrIsEntry(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BdabrIsEntry(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabdabrfile = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BdabrIsEntry(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabdabrfile = decimal.Negate(pvFields.fldfabdabrfile)
        End If
        szcbd = New StringBuilder(1)
        ' fldfabdabristeingabe is decoded from BdabrIsEntry1x(0). &H1C gives 1.
        i4 = pvFieldsIntern.BdabrIsEntry1x(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BdabrIsEntry1x(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabdabristeingabe = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BdabrIsEntry1x(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabdabristeingabe = decimal.Negate(pvFields.fldfabdabristeingabe)
        End If
        szcbd = New StringBuilder(1)
        ' BdabrMerge(0) supplies fldfabdabristeingabe1x. &H2D gives -2.
        i4 = pvFieldsIntern.BdabrMerge(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BdabrMerge(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabdabristeingabe1x = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BdabrMerge(0) And &HF
        If i4 = &HD Then
            pvFields.fldfabdabristeingabe1x = decimal.Negate(pvFields.fldfabdabristeingabe1x)
        End If
        szcbd = New StringBuilder(1)
        ' The square brackets let the member named Date be used despite the keyword. Its element 0
        ' supplies fldfabdabrzusammenf.
        i4 = pvFieldsIntern.[Date](0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.[Date](1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfabdabrzusammenf = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.[Date](0) And &HF
        If i4 = &HD Then
            pvFields.fldfabdabrzusammenf = decimal.Negate(pvFields.fldfabdabrzusammenf)
        End If
        szcbd = New StringBuilder(4)
        ' TaType, four bytes, fills fldfadatum with seven digits. No separator is inserted, so
        ' &H00 &H00 &H12 &H3C gives 123.
        i4 = pvFieldsIntern.TaType(3) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 4
            d4 = pvFieldsIntern.TaType(4 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfadatum = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaType(3) And &HF
        If i4 = &HD Then
            pvFields.fldfadatum = decimal.Negate(pvFields.fldfadatum)
        End If
        szcbd = New StringBuilder(1)
        ' TaTime(0) supplies fldfataart. &H1C gives 1.
        i4 = pvFieldsIntern.TaTime(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaTime(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfataart = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaTime(0) And &HF
        If i4 = &HD Then
            pvFields.fldfataart = decimal.Negate(pvFields.fldfataart)
        End If
        szcbd = New StringBuilder(3)
        ' TaBdabr is three bytes wide, and its five digits go to TimeClock. &H00 &H01 &H0C gives
        ' "00010", which is 10.
        i4 = pvFieldsIntern.TaBdabr(2) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 3
            d4 = pvFieldsIntern.TaBdabr(3 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.TimeClock = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaBdabr(2) And &HF
        If i4 = &HD Then
            pvFields.TimeClock = decimal.Negate(pvFields.TimeClock)
        End If
        szcbd = New StringBuilder(1)
        ' TaBdabrCopies(0) feeds fldfatabdabr. &H2C gives 2.
        i4 = pvFieldsIntern.TaBdabrCopies(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaBdabrCopies(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatabdabr = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaBdabrCopies(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatabdabr = decimal.Negate(pvFields.fldfatabdabr)
        End If
        szcbd = New StringBuilder(1)
        ' fldfatabdabrcopies comes from TaBdabrDetails(0). &H1C gives 1.
        i4 = pvFieldsIntern.TaBdabrDetails(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaBdabrDetails(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatabdabrcopies = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaBdabrDetails(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatabdabrcopies = decimal.Negate(pvFields.fldfatabdabrcopies)
        End If
        szcbd = New StringBuilder(1)
        ' TaDayPrint(0) supplies fldfatabdabrdetails. &H0C gives 0.
        i4 = pvFieldsIntern.TaDayPrint(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaDayPrint(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatabdabrdetails = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaDayPrint(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatabdabrdetails = decimal.Negate(pvFields.fldfatabdabrdetails)
        End If
        szcbd = New StringBuilder(1)
        ' fldfatatagesabdrucken is decoded from TaTibar(0). &H3D gives -3.
        i4 = pvFieldsIntern.TaTibar(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaTibar(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatatagesabdrucken = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaTibar(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatatagesabdrucken = decimal.Negate(pvFields.fldfatatagesabdrucken)
        End If
        szcbd = New StringBuilder(1)
        ' TaTibarPrint(0) feeds fldfatatibar. &H1C gives 1.
        i4 = pvFieldsIntern.TaTibarPrint(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaTibarPrint(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatatibar = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaTibarPrint(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatatibar = decimal.Negate(pvFields.fldfatatibar)
        End If
        szcbd = New StringBuilder(1)
        ' fldfatatibardrucken is filled from TaBon0(0). &H0F gives 0.
        i4 = pvFieldsIntern.TaBon0(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaBon0(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatatibardrucken = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaBon0(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatatibardrucken = decimal.Negate(pvFields.fldfatatibardrucken)
        End If
        szcbd = New StringBuilder(1)
        ' TaWsNr(0) supplies fldfatabon0. &H5C gives 5.
        i4 = pvFieldsIntern.TaWsNr(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaWsNr(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatabon0 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaWsNr(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatabon0 = decimal.Negate(pvFields.fldfatabon0)
        End If
        szcbd = New StringBuilder(2)
        ' TaTimeWsNr is a two-byte field, and it gives the three digits of fldfatawsnr. &H01 &H2C
        ' gives 12.
        i4 = pvFieldsIntern.TaTimeWsNr(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.TaTimeWsNr(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatawsnr = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaTimeWsNr(1) And &HF
        If i4 = &HD Then
            pvFields.fldfatawsnr = decimal.Negate(pvFields.fldfatawsnr)
        End If
        If pvTrimStrings Then
            ' TableTimeWsNo takes the TaProgramEnd characters as text.
            pvFields.TableTimeWsNo = New String(pvFieldsIntern.TaProgramEnd).Trim
        Else
            pvFields.TableTimeWsNo = New String(pvFieldsIntern.TaProgramEnd)
        End If
        szcbd = New StringBuilder(1)
        ' TaProtocolChain(0) supplies fldfataprogende. &H1C gives 1.
        i4 = pvFieldsIntern.TaProtocolChain(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaProtocolChain(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfataprogende = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaProtocolChain(0) And &HF
        If i4 = &HD Then
            pvFields.fldfataprogende = decimal.Negate(pvFields.fldfataprogende)
        End If
        If pvTrimStrings Then
            ' fldfataprotokollkette is copied from the TaTaxEvaluation character array.
            pvFields.fldfataprotokollkette = New String(pvFieldsIntern.TaTaxEvaluation).Trim
        Else
            pvFields.fldfataprotokollkette = New String(pvFieldsIntern.TaTaxEvaluation)
        End If
        szcbd = New StringBuilder(1)
        ' TaHideNeutral(0) feeds fldfatasteuerauswertung. &H0C gives 0.
        i4 = pvFieldsIntern.TaHideNeutral(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaHideNeutral(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatasteuerauswertung = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaHideNeutral(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatasteuerauswertung = decimal.Negate(pvFields.fldfatasteuerauswertung)
        End If
        szcbd = New StringBuilder(1)
        ' fldfatahideneutral comes from TaTiOpen(0). &H1D gives -1.
        i4 = pvFieldsIntern.TaTiOpen(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaTiOpen(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatahideneutral = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaTiOpen(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatahideneutral = decimal.Negate(pvFields.fldfatahideneutral)
        End If
        szcbd = New StringBuilder(1)
        ' TaOpenListEti(0) supplies fldfatatioffen. &H2C gives 2.
        i4 = pvFieldsIntern.TaOpenListEti(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaOpenListEti(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatatioffen = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaOpenListEti(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatatioffen = decimal.Negate(pvFields.fldfatatioffen)
        End If
        szcbd = New StringBuilder(1)
        ' fldfatalisteoffeneti is decoded from TaStornoBons(0). &H1C gives 1.
        i4 = pvFieldsIntern.TaStornoBons(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaStornoBons(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatalisteoffeneti = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaStornoBons(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatalisteoffeneti = decimal.Negate(pvFields.fldfatalisteoffeneti)
        End If
        szcbd = New StringBuilder(1)
        ' TaZi(0) feeds fldfatastornobons. &H0D gives 0.
        i4 = pvFieldsIntern.TaZi(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaZi(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatastornobons = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaZi(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatastornobons = decimal.Negate(pvFields.fldfatastornobons)
        End If
        szcbd = New StringBuilder(1)
        ' fldfatazi is filled from TaZiProrg(0). &H3C gives 3.
        i4 = pvFieldsIntern.TaZiProrg(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaZiProrg(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatazi = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaZiProrg(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatazi = decimal.Negate(pvFields.fldfatazi)
        End If
        szcbd = New StringBuilder(1)
        ' TaBd(0) supplies fldfataziprorg. &H1F gives 1.
        i4 = pvFieldsIntern.TaBd(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaBd(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfataziprorg = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaBd(0) And &HF
        If i4 = &HD Then
            pvFields.fldfataziprorg = decimal.Negate(pvFields.fldfataziprorg)
        End If
        szcbd = New StringBuilder(1)
        ' fldfatabd comes from TaBdOwnPage(0). &H0C gives 0.
        i4 = pvFieldsIntern.TaBdOwnPage(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaBdOwnPage(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatabd = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaBdOwnPage(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatabd = decimal.Negate(pvFields.fldfatabd)
        End If
        szcbd = New StringBuilder(1)
        ' TaAusgProbeTrStand(0) feeds fldfatabdeigeneseite. &H2D gives -2.
        i4 = pvFieldsIntern.TaAusgProbeTrStand(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaAusgProbeTrStand(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatabdeigeneseite = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaAusgProbeTrStand(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatabdeigeneseite = decimal.Negate(pvFields.fldfatabdeigeneseite)
        End If
        szcbd = New StringBuilder(1)
        ' fldfataausgprobetrstand is decoded from TaBookHotel(0). &H1C gives 1.
        i4 = pvFieldsIntern.TaBookHotel(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaBookHotel(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfataausgprobetrstand = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaBookHotel(0) And &HF
        If i4 = &HD Then
            pvFields.fldfataausgprobetrstand = decimal.Negate(pvFields.fldfataausgprobetrstand)
        End If
        szcbd = New StringBuilder(1)
        ' TaBookHotelRz(0) supplies fldfataverbuchenhotel. &H4C gives 4.
        i4 = pvFieldsIntern.TaBookHotelRz(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TaBookHotelRz(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfataverbuchenhotel = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TaBookHotelRz(0) And &HF
        If i4 = &HD Then
            pvFields.fldfataverbuchenhotel = decimal.Negate(pvFields.fldfataverbuchenhotel)
        End If
        szcbd = New StringBuilder(1)
        ' fldfataverbuchenhotelrz is filled from TimeTracking(0). &H0C gives 0.
        i4 = pvFieldsIntern.TimeTracking(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TimeTracking(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfataverbuchenhotelrz = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TimeTracking(0) And &HF
        If i4 = &HD Then
            pvFields.fldfataverbuchenhotelrz = decimal.Negate(pvFields.fldfataverbuchenhotelrz)
        End If
        szcbd = New StringBuilder(1)
        ' WgProtocolChain(0) feeds fldfazeiterfassung. &H1D gives -1.
        i4 = pvFieldsIntern.WgProtocolChain(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.WgProtocolChain(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfazeiterfassung = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.WgProtocolChain(0) And &HF
        If i4 = &HD Then
            pvFields.fldfazeiterfassung = decimal.Negate(pvFields.fldfazeiterfassung)
        End If
        If pvTrimStrings Then
            ' fldfawgprotokollkette takes the ZaAmountZeroLead characters as text.
            pvFields.fldfawgprotokollkette = New String(pvFieldsIntern.ZaAmountZeroLead).Trim
        Else
            pvFields.fldfawgprotokollkette = New String(pvFieldsIntern.ZaAmountZeroLead)
        End If
        szcbd = New StringBuilder(1)
        ' FlatPriceLevel(0) supplies fldfazabetrag0anfuehren. &H1C gives 1.
        i4 = pvFieldsIntern.FlatPriceLevel(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.FlatPriceLevel(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfazabetrag0anfuehren = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.FlatPriceLevel(0) And &HF
        If i4 = &HD Then
            pvFields.fldfazabetrag0anfuehren = decimal.Negate(pvFields.fldfazabetrag0anfuehren)
        End If
        szcbd = New StringBuilder(1)
        ' fldfapauschprebene is decoded from ModuleFilverwAnzFil(0). &H3C gives 3.
        i4 = pvFieldsIntern.ModuleFilverwAnzFil(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleFilverwAnzFil(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfapauschprebene = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleFilverwAnzFil(0) And &HF
        If i4 = &HD Then
            pvFields.fldfapauschprebene = decimal.Negate(pvFields.fldfapauschprebene)
        End If
        szcbd = New StringBuilder(2)
        ' ModuleAccountingBmd is a two-byte field, and it fills fldfamodulfilverwanzfil. &H01 &H5C
        ' gives "015", which is 15.
        i4 = pvFieldsIntern.ModuleAccountingBmd(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.ModuleAccountingBmd(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfilverwanzfil = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleAccountingBmd(1) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfilverwanzfil = decimal.Negate(pvFields.fldfamodulfilverwanzfil)
        End If
        szcbd = New StringBuilder(1)
        ' ModuleRadioCcConnect(0) supplies fldfamodulfibu_bmd. &H0D gives 0.
        i4 = pvFieldsIntern.ModuleRadioCcConnect(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleRadioCcConnect(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfibu_bmd = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleRadioCcConnect(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfibu_bmd = decimal.Negate(pvFields.fldfamodulfibu_bmd)
        End If
        szcbd = New StringBuilder(2)
        ' CustomerDispBonsOfort's two bytes give fldfamodulfunkccanschl. &H00 &H2C gives 2.
        i4 = pvFieldsIntern.CustomerDispBonsOfort(1) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 2
            d4 = pvFieldsIntern.CustomerDispBonsOfort(2 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfunkccanschl = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.CustomerDispBonsOfort(1) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfunkccanschl = decimal.Negate(pvFields.fldfamodulfunkccanschl)
        End If
        szcbd = New StringBuilder(1)
        ' ModuleCcElpay(0) feeds fldfakdispbonsofortdr. &H1C gives 1.
        i4 = pvFieldsIntern.ModuleCcElpay(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleCcElpay(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfakdispbonsofortdr = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleCcElpay(0) And &HF
        If i4 = &HD Then
            pvFields.fldfakdispbonsofortdr = decimal.Negate(pvFields.fldfakdispbonsofortdr)
        End If
        szcbd = New StringBuilder(1)
        ' fldfamodulcc_elpay is decoded from FileNameLogo(0), a member that this method reads as
        ' packed, not as text. &H2C gives 2.
        i4 = pvFieldsIntern.FileNameLogo(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.FileNameLogo(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulcc_elpay = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.FileNameLogo(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulcc_elpay = decimal.Negate(pvFields.fldfamodulcc_elpay)
        End If
        If pvTrimStrings Then
            ' fldfafilenamelogo takes the ModuleImportGa characters as text.
            pvFields.fldfafilenamelogo = New String(pvFieldsIntern.ModuleImportGa).Trim
        Else
            pvFields.fldfafilenamelogo = New String(pvFieldsIntern.ModuleImportGa)
        End If
        szcbd = New StringBuilder(1)
        ' ImportGa(0) supplies fldfamodulimportga. &H1C gives 1.
        i4 = pvFieldsIntern.ImportGa(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ImportGa(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulimportga = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ImportGa(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulimportga = decimal.Negate(pvFields.fldfamodulimportga)
        End If
        szcbd = New StringBuilder(1)
        ' fldfaimportga comes from ModuleHotelHs3(0). &H0C gives 0.
        i4 = pvFieldsIntern.ModuleHotelHs3(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleHotelHs3(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaimportga = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleHotelHs3(0) And &HF
        If i4 = &HD Then
            pvFields.fldfaimportga = decimal.Negate(pvFields.fldfaimportga)
        End If
        szcbd = New StringBuilder(1)
        ' ModuleRadioSpwp(0) feeds fldfamodulhot_hs3. &H1D gives -1.
        i4 = pvFieldsIntern.ModuleRadioSpwp(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleRadioSpwp(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulhot_hs3 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleRadioSpwp(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulhot_hs3 = decimal.Negate(pvFields.fldfamodulhot_hs3)
        End If
        szcbd = New StringBuilder(1)
        ' fldfamodulfunk_spwp is filled from ModuleChipGantner2(0). &H2C gives 2.
        i4 = pvFieldsIntern.ModuleChipGantner2(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleChipGantner2(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulfunk_spwp = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleChipGantner2(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulfunk_spwp = decimal.Negate(pvFields.fldfamodulfunk_spwp)
        End If
        szcbd = New StringBuilder(1)
        ' Tibar989Form(0) supplies fldfamodulchip_gantner2. &H0F gives 0.
        i4 = pvFieldsIntern.Tibar989Form(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.Tibar989Form(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulchip_gantner2 = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.Tibar989Form(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulchip_gantner2 = decimal.Negate(pvFields.fldfamodulchip_gantner2)
        End If
        szcbd = New StringBuilder(1)
        ' fldfatibar989formular is decoded from ModuleVoucher(0). &H1C gives 1.
        i4 = pvFieldsIntern.ModuleVoucher(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleVoucher(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfatibar989formular = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleVoucher(0) And &HF
        If i4 = &HD Then
            pvFields.fldfatibar989formular = decimal.Negate(pvFields.fldfatibar989formular)
        End If
        szcbd = New StringBuilder(1)
        ' ModuleVoucherEguma(0) feeds fldfamodulgutschein. &H3D gives -3.
        i4 = pvFieldsIntern.ModuleVoucherEguma(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleVoucherEguma(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulgutschein = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleVoucherEguma(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulgutschein = decimal.Negate(pvFields.fldfamodulgutschein)
        End If
        szcbd = New StringBuilder(1)
        ' fldfamodulgutsch_eguma comes from BranchExportBd(0). &H1C gives 1.
        i4 = pvFieldsIntern.BranchExportBd(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.BranchExportBd(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulgutsch_eguma = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.BranchExportBd(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulgutsch_eguma = decimal.Negate(pvFields.fldfamodulgutsch_eguma)
        End If
        szcbd = New StringBuilder(1)
        ' ModuleMarketing(0) supplies fldfafilialverwexportbd. &H0C gives 0.
        i4 = pvFieldsIntern.ModuleMarketing(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ModuleMarketing(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfafilialverwexportbd = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ModuleMarketing(0) And &HF
        If i4 = &HD Then
            pvFields.fldfafilialverwexportbd = decimal.Negate(pvFields.fldfafilialverwexportbd)
        End If
        szcbd = New StringBuilder(1)
        ' fldfamodulmarketing is filled from Marketing(0). &H1C gives 1.
        i4 = pvFieldsIntern.Marketing(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.Marketing(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamodulmarketing = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.Marketing(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamodulmarketing = decimal.Negate(pvFields.fldfamodulmarketing)
        End If
        szcbd = New StringBuilder(1)
        ' TablePlanChange(0) feeds fldfamarketing. &H2D gives -2.
        i4 = pvFieldsIntern.TablePlanChange(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.TablePlanChange(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfamarketing = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.TablePlanChange(0) And &HF
        If i4 = &HD Then
            pvFields.fldfamarketing = decimal.Negate(pvFields.fldfamarketing)
        End If
        If pvTrimStrings Then
            ' fldfatischplanaenderung takes the ProtQuantityComma characters as text.
            pvFields.fldfatischplanaenderung = New String(pvFieldsIntern.ProtQuantityComma).Trim
        Else
            pvFields.fldfatischplanaenderung = New String(pvFieldsIntern.ProtQuantityComma)
        End If
        szcbd = New StringBuilder(1)
        ' ProtAmountComma(0) supplies fldfaprotmengekomma as a whole number. No separator is
        ' inserted here, so &H2C gives 2, not 0.2.
        i4 = pvFieldsIntern.ProtAmountComma(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.ProtAmountComma(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaprotmengekomma = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.ProtAmountComma(0) And &HF
        If i4 = &HD Then
            pvFields.fldfaprotmengekomma = decimal.Negate(pvFields.fldfaprotmengekomma)
        End If
        szcbd = New StringBuilder(1)
        ' fldfaprotbetragkomma is decoded from FillerCode(0). &H1C gives 1.
        i4 = pvFieldsIntern.FillerCode(0) And &HF0
        i4 = i4 / &H10
        szcbd.Insert(0, i4)
        For j = 2 To 1
            d4 = pvFieldsIntern.FillerCode(1 - j)
            i4 = (d4 And &HF)
            szcbd.Insert(0, i4)
            i4 = (d4 And &HF0)
            i4 = i4 / &H10
            szcbd.Insert(0, i4)
        Next
        pvFields.fldfaprotbetragkomma = decimal.Parse(szcbd.ToString)
        i4 = pvFieldsIntern.FillerCode(0) And &HF
        If i4 = &HD Then
            pvFields.fldfaprotbetragkomma = decimal.Negate(pvFields.fldfaprotbetragkomma)
        End If
        If pvTrimStrings Then
            ' The last assignment copies the Remainder characters into fldfiller1. After it
            ' returns, every target listed in this method has been written once, in the order
            ' shown.
            pvFields.fldfiller1 = New String(pvFieldsIntern.Remainder).Trim
        Else
            pvFields.fldfiller1 = New String(pvFieldsIntern.Remainder)
        End If
    End Sub


#End Region

End Class

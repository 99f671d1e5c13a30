' Decodes one raw record from unmanaged memory into the member values of pvFields. DBtoStruct
' first copies the memory block into pvFieldsIntern through the marshaller, then works through its
' members in a fixed order. Byte arrays are read as packed decimal: each nibble is one digit, and
' the low nibble of the last byte is the sign. The digits are built into a string and parsed to a
' Decimal. Character arrays become strings, trimmed when pvTrimStrings is True. Each block names
' its own source member and target member, and these names often differ, so that pairing is the
' mapping to keep when editing.
Imports System.Runtime.InteropServices
Partial Public Class BtrieveTable10

#Region "Methods DB to Struct KDStruct"

    ''' <summary>
    '''  Fill the Fields from DB to Struct
    ''' </summary>
    ''' <param name="pPtr1">Pointer</param>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)

        ' Copies the unmanaged block at pPtr1 into a managed FieldsClass_priv using the layout
        ' that type declares for marshalling. The block must be at least as large as that layout.
        ' Every later statement reads pvFieldsIntern, so this copy has to come first. Each call
        ' replaces the previous copy and overwrites the pvFields members assigned below.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        ' Offset counter for the byte arrays. Each numeric block resets it to 2 and raises it once
        ' per loop pass, so the expression N - ii reads the bytes from N-2 down to 0.
        Dim ii As Integer
        ' Loop counter only. The body indexes with ii, which moves in step with i, so i itself is
        ' never read.
        Dim i As Integer
        ' Each numeric block gets a fresh builder, so digits from one field never leak into the
        ' next. Digits are always inserted at position 0, so the string grows from right to left.
        Dim myStringBuilder As System.Text.StringBuilder
        ' Holds either one extracted nibble (0 to 15) or the sign nibble, and is reused by every
        ' block. The "/ 16" result is a Double, but it converts back exactly because the masked
        ' value is always a multiple of 16.
        Dim mydecNummer As Integer

        ' Two-byte packed field FapBez, decoded into WorkstationNumber. The constructor argument
        ' is only a starting capacity. The three digits this field yields make the builder grow on
        ' its own, so the capacity does not limit the result.
        myStringBuilder = New System.Text.StringBuilder(2)
        ' The high nibble of the last byte is the least significant digit. It is inserted first
        ' because every later digit is put in front of it. Masking with &HF0 and dividing by 16
        ' moves that nibble down to the range 0 to 15.
        mydecNummer = (Me.pvFieldsIntern.FapBez(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ' ii must start at 2 so that the first pass reads byte N-2, the byte just before the last.
        ' For this two-byte field that is byte 0.
        ii = 2 'für die byte array
        ' Runs N-1 times for an N-byte field, here once. Each pass handles one whole byte, putting
        ' two more digits in front.
        For i = 2 To 2
            ' Low nibble first, then high nibble. Because both are inserted at the front, the high
            ' nibble ends up to the left, which keeps the byte's two digits in reading order.
            mydecNummer = Me.pvFieldsIntern.FapBez(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapBez(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        ' Worked example: FapBez = {&H12, &H3D}. The first insert gives "3", the loop adds 2 then
        ' 1 to make "123", and Decimal.Parse gives 123. The string holds only digits, so culture
        ' settings do not affect parsing. Leading zeros such as "007" simply parse to 7.
        Me.pvFields.WorkstationNumber = Decimal.Parse(myStringBuilder.ToString)

        ' The low nibble of the last byte is the sign, never a digit. It is checked only after
        ' parsing, because Decimal.Negate works on the value already stored.
        mydecNummer = Me.pvFieldsIntern.FapBez(1) And &HF
        ' Only &HD counts as negative. &HC, &HF or any other low nibble leaves the value positive.
        ' In the example above, &H3D has low nibble D, so WorkstationNumber becomes -123. A zero
        ' magnitude stays equal to zero either way.
        If mydecNummer = &HD Then
            Me.pvFields.WorkstationNumber = Decimal.Negate(pvFields.WorkstationNumber)
        End If


        ' Text member FapWsart fills Description. With pvTrimStrings True, String.Trim removes
        ' white space at both ends of the fixed-width character array.
        If Me.pvTrimStrings = True Then
            Me.pvFields.Description = New String(Me.pvFieldsIntern.FapWsart).Trim
        Else
            ' Without trimming, the string keeps the array's full fixed width, including any
            ' padding, so comparisons against it must allow for that padding.
            Me.pvFields.Description = New String(Me.pvFieldsIntern.FapWsart)
        End If

        ' One-byte field FapVollbild fills fldfapwsart. A single byte holds one digit nibble plus
        ' the sign nibble, so the result is one digit: -9 to 9 when the nibble is a decimal digit.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapVollbild(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        ' For one-byte fields this loop runs zero times. That is also why the index 1 - ii, which
        ' would be -1, is never evaluated.
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapVollbild(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapVollbild(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        ' Example: FapVollbild(0) = &H7C gives the high nibble 7, so the string is "7" and the
        ' value is 7. The low nibble C is not &HD, so the value stays positive.
        Me.pvFields.fldfapwsart = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapVollbild(0) And &HF
        ' With &H7D instead, the same digit gives -7. The sign test reads the same byte that
        ' supplied the digit.
        If mydecNummer = &HD Then
            Me.pvFields.fldfapwsart = Decimal.Negate(pvFields.fldfapwsart)
        End If


        ' One-byte field FapPasswVorgabe fills fldfapvollbild. Only its high nibble becomes a
        ' digit, so a byte of &H40 gives 4.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapPasswVorgabe(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapPasswVorgabe(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapPasswVorgabe(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapvollbild = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapPasswVorgabe(0) And &HF
        If mydecNummer = &HD Then
            ' The target is written twice when the sign is negative: first the parsed magnitude,
            ' then its negation. Code reading fldfapvollbild in between would see the positive
            ' value.
            Me.pvFields.fldfapvollbild = Decimal.Negate(pvFields.fldfapvollbild)
        End If


        ' One-byte field FapBenr fills fldfappasswvorgabe. Example: &H2D gives the digit 2 and the
        ' sign D, so the value is -2.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapBenr(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapBenr(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapBenr(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfappasswvorgabe = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapBenr(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfappasswvorgabe = Decimal.Negate(pvFields.fldfappasswvorgabe)
        End If


        ' Two-byte field FapOmcom fills fldfapbenr. Its digits come from FapOmcom(0) high,
        ' FapOmcom(0) low, then FapOmcom(1) high, three digits in all. FapOmcom(1) low is the
        ' sign.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapOmcom(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapOmcom(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapOmcom(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        ' Example: FapOmcom = {&H04, &H5D} builds "045", which parses to 45, and the sign nibble D
        ' makes it -45. With decimal digits in each nibble, the magnitude stays within 0 to 999.
        Me.pvFields.fldfapbenr = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapOmcom(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapbenr = Decimal.Negate(pvFields.fldfapbenr)
        End If


        ' Two-byte field FapOmip fills fldfapomcom, built the same way. The loop's only pass reads
        ' FapOmip(0), since 2 - ii = 0 when ii = 2.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapOmip(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapOmip(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapOmip(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        ' Example: {&H99, &H9C} gives "999", the largest three-digit value. Sign nibble C keeps it
        ' at 999.
        Me.pvFields.fldfapomcom = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapOmip(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapomcom = Decimal.Negate(pvFields.fldfapomcom)
        End If


        ' Text member FapOmart fills fldfapomip. The numeric and text decoders are independent, so
        ' reordering blocks does not change the results as long as each source stays paired with
        ' its target.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfapomip = New String(Me.pvFieldsIntern.FapOmart).Trim
        Else
            Me.pvFields.fldfapomip = New String(Me.pvFieldsIntern.FapOmart)
        End If

        ' One-byte field FapOmrgVorza fills fldfapomart. Example: &H00 gives "0" and stays 0,
        ' because its sign nibble 0 is not &HD.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapOmrgVorza(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapOmrgVorza(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapOmrgVorza(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapomart = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapOmrgVorza(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapomart = Decimal.Negate(pvFields.fldfapomart)
        End If


        ' One-byte field FapOmrgNachza fills GalvoNiaagerMarginBefore, so this margin can only be
        ' -9 to 9.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapOmrgNachza(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        ' ii is set to 2 here even though the loop never runs. This keeps the block in the same
        ' shape as the multi-byte ones, which need that starting value.
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapOmrgNachza(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapOmrgNachza(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.GalvoNiaagerMarginBefore = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapOmrgNachza(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.GalvoNiaagerMarginBefore = Decimal.Negate(pvFields.GalvoNiaagerMarginBefore)
        End If


        ' One-byte field FapGalvoNiaInix fills fldfapomrgnachza.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapGalvoNiaInix(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapGalvoNiaInix(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapGalvoNiaInix(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapomrgnachza = Decimal.Parse(myStringBuilder.ToString)

        ' The sign again comes from the single byte's low nibble, so FapGalvoNiaInix(0) = &H5D
        ' decodes to -5 in fldfapomrgnachza.
        mydecNummer = Me.pvFieldsIntern.FapGalvoNiaInix(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapomrgnachza = Decimal.Negate(pvFields.fldfapomrgnachza)
        End If


        ' Text field FapOmbudispSort fills fldfapgalvoniainix.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfapgalvoniainix = New String(Me.pvFieldsIntern.FapOmbudispSort).Trim
        Else
            ' The untrimmed branch passes on the array contents unchanged, including any leading
            ' blanks that the trimmed branch would drop.
            Me.pvFields.fldfapgalvoniainix = New String(Me.pvFieldsIntern.FapOmbudispSort)
        End If

        ' One-byte field FapOmsammelnNachBon fills fldfapombudispsort. Example: &H1C gives 1.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapOmsammelnNachBon(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapOmsammelnNachBon(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapOmsammelnNachBon(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapombudispsort = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapOmsammelnNachBon(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapombudispsort = Decimal.Negate(pvFields.fldfapombudispsort)
        End If


        ' One-byte field FapOmbdCodeStellenX fills fldfapomsammelnnachbon. Example: &H8D gives -8.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapOmbdCodeStellenX(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapOmbdCodeStellenX(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapOmbdCodeStellenX(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapomsammelnnachbon = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapOmbdCodeStellenX(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapomsammelnnachbon = Decimal.Negate(pvFields.fldfapomsammelnnachbon)
        End If


        ' Text member FapKraeftigeFarben fills fldfapombdcodestellenx. Trimming depends only on
        ' the shared pvTrimStrings flag, so every text field in this method follows the same
        ' setting.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfapombdcodestellenx = New String(Me.pvFieldsIntern.FapKraeftigeFarben).Trim
        Else
            Me.pvFields.fldfapombdcodestellenx = New String(Me.pvFieldsIntern.FapKraeftigeFarben)
        End If

        ' One-byte field FapSchnelleArbuttons fills fldfapkraeftigefarben. Only the high nibble is
        ' a digit, so &H3F gives 3 and stays positive.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchnelleArbuttons(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchnelleArbuttons(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchnelleArbuttons(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapkraeftigefarben = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchnelleArbuttons(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapkraeftigefarben = Decimal.Negate(pvFields.fldfapkraeftigefarben)
        End If


        ' One-byte field FapSb fills fldfapschnellearbuttons. With decimal digit nibbles the value
        ' stays within -9 to 9.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSb(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSb(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSb(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschnellearbuttons = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSb(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschnellearbuttons = Decimal.Negate(pvFields.fldfapschnellearbuttons)
        End If


        ' One-byte field FapPrebene fills ScreenBrightness. Example: &H6C gives 6. A sign nibble
        ' of D would make it -6.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapPrebene(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapPrebene(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapPrebene(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.ScreenBrightness = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapPrebene(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.ScreenBrightness = Decimal.Negate(pvFields.ScreenBrightness)
        End If


        ' One-byte field FapRabattProArtikel fills fldfapprebene. A byte of &H00 gives 0.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapRabattProArtikel(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapRabattProArtikel(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapRabattProArtikel(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapprebene = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapRabattProArtikel(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapprebene = Decimal.Negate(pvFields.fldfapprebene)
        End If


        ' One-byte field FapRgpflicht fills fldfaprabattproartikel. Example: &H1D gives -1.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapRgpflicht(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapRgpflicht(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapRgpflicht(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaprabattproartikel = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapRgpflicht(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaprabattproartikel = Decimal.Negate(pvFields.fldfaprabattproartikel)
        End If


        ' One-byte field FapRgOhneAusdruck fills fldfaprgpflicht, read from the high nibble of
        ' FapRgOhneAusdruck(0) alone.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapRgOhneAusdruck(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapRgOhneAusdruck(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapRgOhneAusdruck(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaprgpflicht = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapRgOhneAusdruck(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaprgpflicht = Decimal.Negate(pvFields.fldfaprgpflicht)
        End If


        ' One-byte field FapRgFragen fills ReceiptWithoutPrint. Example: &H1C gives 1 and &H0C
        ' gives 0.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapRgFragen(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapRgFragen(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapRgFragen(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.ReceiptWithoutPrint = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapRgFragen(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.ReceiptWithoutPrint = Decimal.Negate(pvFields.ReceiptWithoutPrint)
        End If


        ' One-byte field FapHauptmaske fills fldfaprgfragen. Example: &H2C gives 2.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapHauptmaske(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapHauptmaske(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapHauptmaske(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaprgfragen = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapHauptmaske(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaprgfragen = Decimal.Negate(pvFields.fldfaprgfragen)
        End If


        ' One-byte field FapZurueckZu fills fldfaphauptmaske. The sign test below reads
        ' FapZurueckZu(0) again, the same byte that gave the digit.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapZurueckZu(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapZurueckZu(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapZurueckZu(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaphauptmaske = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapZurueckZu(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaphauptmaske = Decimal.Negate(pvFields.fldfaphauptmaske)
        End If


        ' One-byte field FapAutoBd fills ReturnTo. Example: &H4D gives -4.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapAutoBd(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapAutoBd(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapAutoBd(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.ReturnTo = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapAutoBd(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.ReturnTo = Decimal.Negate(pvFields.ReturnTo)
        End If


        ' Text member FapAutoBonierMaske fills fldfapautobd.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfapautobd = New String(Me.pvFieldsIntern.FapAutoBonierMaske).Trim
        Else
            Me.pvFields.fldfapautobd = New String(Me.pvFieldsIntern.FapAutoBonierMaske)
        End If

        ' One-byte field FapAltTab fills fldfapautoboniermaske. Example: &H9C gives 9, the largest
        ' one-digit value.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapAltTab(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapAltTab(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapAltTab(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapautoboniermaske = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapAltTab(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapautoboniermaske = Decimal.Negate(pvFields.fldfapautoboniermaske)
        End If


        ' One-byte field FapBonSort fills fldfapalttab, using one digit and one sign nibble.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapBonSort(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapBonSort(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapBonSort(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapalttab = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapBonSort(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapalttab = Decimal.Negate(pvFields.fldfapalttab)
        End If


        ' One-byte field FapRgSort fills fldfapbonsort. Example: &H3C gives 3.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapRgSort(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapRgSort(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapRgSort(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapbonsort = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapRgSort(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapbonsort = Decimal.Negate(pvFields.fldfapbonsort)
        End If


        ' One-byte field FapSofortBon fills fldfaprgsort. Example: &H0D gives -0, which compares
        ' equal to 0.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSofortBon(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSofortBon(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSofortBon(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaprgsort = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSofortBon(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaprgsort = Decimal.Negate(pvFields.fldfaprgsort)
        End If


        ' One-byte field FapRetrueberspringen fills fldfapsofortbon.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapRetrueberspringen(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapRetrueberspringen(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapRetrueberspringen(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapsofortbon = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapRetrueberspringen(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapsofortbon = Decimal.Negate(pvFields.fldfapsofortbon)
        End If


        ' One-byte field FapKarte fills fldfapretrueberspringen. Example: &H5C gives 5.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapKarte(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapKarte(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapKarte(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapretrueberspringen = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapKarte(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapretrueberspringen = Decimal.Negate(pvFields.fldfapretrueberspringen)
        End If


        ' Text member FapKarteLa fills fldfapkarte. The next three blocks are also text-to-string
        ' steps, with no packed decoding between them.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfapkarte = New String(Me.pvFieldsIntern.FapKarteLa).Trim
        Else
            Me.pvFields.fldfapkarte = New String(Me.pvFieldsIntern.FapKarteLa)
        End If

        ' Text member FapKarteMb fills fldfapkartela.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfapkartela = New String(Me.pvFieldsIntern.FapKarteMb).Trim
        Else
            Me.pvFields.fldfapkartela = New String(Me.pvFieldsIntern.FapKarteMb)
        End If

        ' Text member FapLanRx fills fldfapkartemb.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfapkartemb = New String(Me.pvFieldsIntern.FapLanRx).Trim
        Else
            Me.pvFields.fldfapkartemb = New String(Me.pvFieldsIntern.FapLanRx)
        End If

        ' Text member FapKredit fills fldfaplanrx.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfaplanrx = New String(Me.pvFieldsIntern.FapKredit).Trim
        Else
            Me.pvFields.fldfaplanrx = New String(Me.pvFieldsIntern.FapKredit)
        End If

        ' One-byte field FapTigrStatistik fills fldfapkredit. Example: &H7D gives -7.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapTigrStatistik(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapTigrStatistik(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTigrStatistik(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapkredit = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTigrStatistik(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapkredit = Decimal.Negate(pvFields.fldfapkredit)
        End If


        ' One-byte field FapExit1Min fills fldfaptigrstatistik. Example: &H2C gives 2.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapExit1Min(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapExit1Min(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapExit1Min(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptigrstatistik = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapExit1Min(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaptigrstatistik = Decimal.Negate(pvFields.fldfaptigrstatistik)
        End If


        ' One-byte field FapAutoLoetisch fills fldfapexit1min.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapAutoLoetisch(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapAutoLoetisch(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapAutoLoetisch(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapexit1min = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapAutoLoetisch(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapexit1min = Decimal.Negate(pvFields.fldfapexit1min)
        End If


        ' One-byte field FapLogti fills fldfapautoloetisch. Example: &H1C gives 1.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapLogti(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapLogti(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapLogti(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapautoloetisch = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapLogti(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapautoloetisch = Decimal.Negate(pvFields.fldfapautoloetisch)
        End If


        ' One-byte field FapLogBonierSystem fills fldfaplogti.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapLogBonierSystem(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapLogBonierSystem(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapLogBonierSystem(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaplogti = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapLogBonierSystem(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaplogti = Decimal.Negate(pvFields.fldfaplogti)
        End If


        ' One-byte field FapBdaBrMitCode fills fldfaplogboniersystem. Example: &H6D gives -6.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapBdaBrMitCode(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapBdaBrMitCode(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapBdaBrMitCode(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaplogboniersystem = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapBdaBrMitCode(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaplogboniersystem = Decimal.Negate(pvFields.fldfaplogboniersystem)
        End If


        ' One-byte field FapTelvevex fills fldfapbdabrmitcode.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapTelvevex(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapTelvevex(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTelvevex(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        ' With no loop passes, the string parsed here is always exactly one insert long, so
        ' fldfapbdabrmitcode gets a single digit.
        Me.pvFields.fldfapbdabrmitcode = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTelvevex(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapbdabrmitcode = Decimal.Negate(pvFields.fldfapbdabrmitcode)
        End If


        ' One-byte field FapTelvevexZi fills fldfaptiplan.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapTelvevexZi(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapTelvevexZi(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTelvevexZi(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptiplan = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTelvevexZi(0) And &HF
        If mydecNummer = &HD Then
            ' Negation happens in place on fldfaptiplan, so the stored value and its sign are
            ' decided by two different nibbles of FapTelvevexZi(0).
            Me.pvFields.fldfaptiplan = Decimal.Negate(pvFields.fldfaptiplan)
        End If


        ' One-byte field FapVorgabeTinr fills fldfaptiplanzi. Example: &H3C gives 3.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapVorgabeTinr(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapVorgabeTinr(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapVorgabeTinr(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptiplanzi = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapVorgabeTinr(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaptiplanzi = Decimal.Negate(pvFields.fldfaptiplanzi)
        End If


        ' Three-byte field FapVorgabeRaumnr fills fldfapvorgabetinr, with five digits and a sign.
        ' The loop runs for i = 2 and 3, reading byte 1 when ii = 2 and byte 0 when ii = 3.
        myStringBuilder = New System.Text.StringBuilder(3)
        mydecNummer = (Me.pvFieldsIntern.FapVorgabeRaumnr(2) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 3
            mydecNummer = Me.pvFieldsIntern.FapVorgabeRaumnr(3 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapVorgabeRaumnr(3 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        ' Example: FapVorgabeRaumnr = {&H00, &H12, &H3C}. The first insert gives "3", byte 1 makes
        ' "123", and byte 0 makes "00123", which parses to 123. Sign C keeps it positive. The
        ' magnitude stays within 0 to 99999.
        Me.pvFields.fldfapvorgabetinr = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapVorgabeRaumnr(2) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapvorgabetinr = Decimal.Negate(pvFields.fldfapvorgabetinr)
        End If


        ' Two-byte field FapTinrUeberspringen fills fldfapvorgaberaumnr. Its first digit taken is
        ' the high nibble of FapTinrUeberspringen(1), and its sign is that byte's low nibble.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapTinrUeberspringen(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapTinrUeberspringen(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTinrUeberspringen(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapvorgaberaumnr = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTinrUeberspringen(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapvorgaberaumnr = Decimal.Negate(pvFields.fldfapvorgaberaumnr)
        End If


        ' One-byte field FapTischGleichZimmer fills fldfaptinrueberspringen.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapTischGleichZimmer(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapTischGleichZimmer(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTischGleichZimmer(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptinrueberspringen = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTischGleichZimmer(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaptinrueberspringen = Decimal.Negate(pvFields.fldfaptinrueberspringen)
        End If


        ' One-byte field FapAutoTizuordnung fills fldfaptischgleichzimmer. Example: &H1C gives 1.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapAutoTizuordnung(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapAutoTizuordnung(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapAutoTizuordnung(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptischgleichzimmer = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapAutoTizuordnung(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaptischgleichzimmer = Decimal.Negate(pvFields.fldfaptischgleichzimmer)
        End If


        ' One-byte field FapAutoZitizuordnung fills fldfapautotizizuordnung.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapAutoZitizuordnung(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapAutoZitizuordnung(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapAutoZitizuordnung(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapautotizizuordnung = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapAutoZitizuordnung(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapautotizizuordnung = Decimal.Negate(pvFields.fldfapautotizizuordnung)
        End If


        ' One-byte field FapErlaubterRaumnrn fills fldfapautozitizuordnung. Example: &H2D gives
        ' -2.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapErlaubterRaumnrn(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapErlaubterRaumnrn(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapErlaubterRaumnrn(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapautozitizuordnung = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapErlaubterRaumnrn(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapautozitizuordnung = Decimal.Negate(pvFields.fldfapautozitizuordnung)
        End If


        ' Text member FapErlaubteTigr fills fldfaperlaubteraumnrn.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfaperlaubteraumnrn = New String(Me.pvFieldsIntern.FapErlaubteTigr).Trim
        Else
            Me.pvFields.fldfaperlaubteraumnrn = New String(Me.pvFieldsIntern.FapErlaubteTigr)
        End If

        ' Text member FapTischTimeoutFarbe fills fldfaperlaubtetigr.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfaperlaubtetigr = New String(Me.pvFieldsIntern.FapTischTimeoutFarbe).Trim
        Else
            Me.pvFields.fldfaperlaubtetigr = New String(Me.pvFieldsIntern.FapTischTimeoutFarbe)
        End If

        ' Three-byte field FapMengenkzZw fills fldfaptischtimeoutfarbe. It yields five digits.
        ' Example: {&H12, &H34, &H5D} builds "12345", which becomes -12345.
        myStringBuilder = New System.Text.StringBuilder(3)
        mydecNummer = (Me.pvFieldsIntern.FapMengenkzZw(2) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 3
            mydecNummer = Me.pvFieldsIntern.FapMengenkzZw(3 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapMengenkzZw(3 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptischtimeoutfarbe = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapMengenkzZw(2) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaptischtimeoutfarbe = Decimal.Negate(pvFields.fldfaptischtimeoutfarbe)
        End If


        ' One-byte field FapBonSteuerung fills fldfapmengenkzzw.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapBonSteuerung(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapBonSteuerung(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapBonSteuerung(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapmengenkzzw = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapBonSteuerung(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapmengenkzzw = Decimal.Negate(pvFields.fldfapmengenkzzw)
        End If


        ' One-byte field FapBonSteuerungChef fills fldfapbonsteuerung. Example: &H4C gives 4.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapBonSteuerungChef(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapBonSteuerungChef(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapBonSteuerungChef(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapbonsteuerung = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapBonSteuerungChef(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapbonsteuerung = Decimal.Negate(pvFields.fldfapbonsteuerung)
        End If


        ' One-byte field FapParkenBeiDrucker fills fldfapbonsteuerungchef.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapParkenBeiDrucker(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapParkenBeiDrucker(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapParkenBeiDrucker(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapbonsteuerungchef = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapParkenBeiDrucker(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapbonsteuerungchef = Decimal.Negate(pvFields.fldfapbonsteuerungchef)
        End If


        ' Text member FapKommentarErot fills fldfapparkenbeidrucker.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfapparkenbeidrucker = New String(Me.pvFieldsIntern.FapKommentarErot).Trim
        Else
            Me.pvFields.fldfapparkenbeidrucker = New String(Me.pvFieldsIntern.FapKommentarErot)
        End If

        ' One-byte field FapBeilagenRot fills fldfapkommentarerot. Example: &H8C gives 8.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapBeilagenRot(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapBeilagenRot(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapBeilagenRot(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapkommentarerot = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapBeilagenRot(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapkommentarerot = Decimal.Negate(pvFields.fldfapkommentarerot)
        End If


        ' One-byte field FapStornoRot fills fldfapbeilagenrot.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapStornoRot(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapStornoRot(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapStornoRot(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapbeilagenrot = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapStornoRot(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapbeilagenrot = Decimal.Negate(pvFields.fldfapbeilagenrot)
        End If


        ' One-byte field FapCopyDatumKasseOff fills fldfapstornorot. Example: &H3D gives -3.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapCopyDatumKasseOff(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapCopyDatumKasseOff(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapCopyDatumKasseOff(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapstornorot = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapCopyDatumKasseOff(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapstornorot = Decimal.Negate(pvFields.fldfapstornorot)
        End If


        ' Four-byte field FapAusgabeA4 fills fldfapcopydatumkasseoff, with seven digits. The loop
        ' runs three times, reading bytes 2, 1 and 0 as ii goes 2, 3, 4.
        myStringBuilder = New System.Text.StringBuilder(4)
        mydecNummer = (Me.pvFieldsIntern.FapAusgabeA4(3) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 4
            mydecNummer = Me.pvFieldsIntern.FapAusgabeA4(4 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapAusgabeA4(4 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        ' Example: {&H01, &H23, &H45, &H6D}. The first insert gives "6", then the string becomes
        ' "456", "23456" and "0123456", which parses to 123456. Sign D makes it -123456. The
        ' magnitude stays within 0 to 9999999.
        Me.pvFields.fldfapcopydatumkasseoff = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapAusgabeA4(3) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapcopydatumkasseoff = Decimal.Negate(pvFields.fldfapcopydatumkasseoff)
        End If


        ' One-byte field FapPfadCrw fills fldfapausgabea4. Example: &H9C gives 9.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapPfadCrw(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapPfadCrw(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapPfadCrw(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapausgabea4 = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapPfadCrw(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapausgabea4 = Decimal.Negate(pvFields.fldfapausgabea4)
        End If


        ' Text member FapDruckerKasseOff fills PfadCrw.
        If Me.pvTrimStrings = True Then
            Me.pvFields.PfadCrw = New String(Me.pvFieldsIntern.FapDruckerKasseOff).Trim
        Else
            Me.pvFields.PfadCrw = New String(Me.pvFieldsIntern.FapDruckerKasseOff)
        End If

        ' Text member FapLade fills fldfapdruckerkasseoff.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfapdruckerkasseoff = New String(Me.pvFieldsIntern.FapLade).Trim
        Else
            Me.pvFields.fldfapdruckerkasseoff = New String(Me.pvFieldsIntern.FapLade)
        End If

        ' Two-byte field FapLadeCom fills fldfaplade. Example: {&H01, &H2C} gives "012", which is
        ' 12.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapLadeCom(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapLadeCom(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapLadeCom(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaplade = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapLadeCom(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaplade = Decimal.Negate(pvFields.fldfaplade)
        End If


        ' Two-byte field FapLade2Com fills fldfapladecom, using three digits and the sign nibble
        ' of FapLade2Com(1).
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapLade2Com(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapLade2Com(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapLade2Com(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapladecom = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapLade2Com(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapladecom = Decimal.Negate(pvFields.fldfapladecom)
        End If


        ' Two-byte field FapLade3Com fills fldfaplade2com. Example: {&H10, &H0C} gives "100",
        ' which is 100.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapLade3Com(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapLade3Com(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapLade3Com(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaplade2com = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapLade3Com(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaplade2com = Decimal.Negate(pvFields.fldfaplade2com)
        End If


        ' Two-byte field FapLadeAufsBleererti fills fldfaplade3com.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapLadeAufsBleererti(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapLadeAufsBleererti(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapLadeAufsBleererti(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaplade3com = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapLadeAufsBleererti(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaplade3com = Decimal.Negate(pvFields.fldfaplade3com)
        End If


        ' One-byte field FapDisplay fills fldfapladeaufsbleererti. Example: &H1C gives 1.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapDisplay(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapDisplay(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapDisplay(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapladeaufsbleererti = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapDisplay(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapladeaufsbleererti = Decimal.Negate(pvFields.fldfapladeaufsbleererti)
        End If


        ' Two-byte field FapDisplayCom fills fldfapdisplay. Example: {&H00, &H3C} gives "003",
        ' which is 3.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapDisplayCom(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapDisplayCom(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapDisplayCom(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapdisplay = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapDisplayCom(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapdisplay = Decimal.Negate(pvFields.fldfapdisplay)
        End If


        ' Two-byte field FapDisplayOhnePreis fills fldfapdisplaycom.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapDisplayOhnePreis(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapDisplayOhnePreis(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapDisplayOhnePreis(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapdisplaycom = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapDisplayOhnePreis(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapdisplaycom = Decimal.Negate(pvFields.fldfapdisplaycom)
        End If


        ' One-byte field FapDisplayPreisBetr fills fldfapdisplayohnepreis.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapDisplayPreisBetr(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapDisplayPreisBetr(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapDisplayPreisBetr(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapdisplayohnepreis = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapDisplayPreisBetr(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapdisplayohnepreis = Decimal.Negate(pvFields.fldfapdisplayohnepreis)
        End If


        ' One-byte field FapChip fills fldfapdisplaypreisbetr. Example: &H2D gives -2.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapChip(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapChip(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapChip(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapdisplaypreisbetr = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapChip(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapdisplaypreisbetr = Decimal.Negate(pvFields.fldfapdisplaypreisbetr)
        End If


        ' Two-byte field FapChipCom fills fldfapchip. Example: {&H05, &H0D} gives "050", which
        ' becomes -50.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapChipCom(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapChipCom(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapChipCom(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapchip = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapChipCom(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapchip = Decimal.Negate(pvFields.fldfapchip)
        End If


        ' Two-byte field FapChipPreisUmrechn fills fldfapchipcom.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapChipPreisUmrechn(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapChipPreisUmrechn(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapChipPreisUmrechn(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapchipcom = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapChipPreisUmrechn(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapchipcom = Decimal.Negate(pvFields.fldfapchipcom)
        End If


        ' One-byte field FapHandyChip fills fldfapchippreisumrechn.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapHandyChip(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapHandyChip(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapHandyChip(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapchippreisumrechn = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapHandyChip(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapchippreisumrechn = Decimal.Negate(pvFields.fldfapchippreisumrechn)
        End If


        ' One-byte field FapHandyChipZi fills fldfaphandychip. Example: &H7C gives 7.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapHandyChipZi(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapHandyChipZi(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapHandyChipZi(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaphandychip = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapHandyChipZi(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaphandychip = Decimal.Negate(pvFields.fldfaphandychip)
        End If


        ' One-byte field FapCc fills fldfaphandychipzi.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapCc(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapCc(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapCc(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaphandychipzi = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapCc(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaphandychipzi = Decimal.Negate(pvFields.fldfaphandychipzi)
        End If


        ' Two-byte field FapCcCom fills Cc. Example: {&H12, &H3C} gives 123.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapCcCom(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapCcCom(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapCcCom(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.Cc = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapCcCom(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.Cc = Decimal.Negate(pvFields.Cc)
        End If


        ' Two-byte field FapBk fills fldfapcccom.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapBk(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapBk(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapBk(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapcccom = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapBk(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapcccom = Decimal.Negate(pvFields.fldfapcccom)
        End If


        ' One-byte field FapWaage fills Bk. Example: &H0C gives 0.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapWaage(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapWaage(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapWaage(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.Bk = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapWaage(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.Bk = Decimal.Negate(pvFields.Bk)
        End If


        ' Two-byte field FapWaageCom fills fldfapwaage.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapWaageCom(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapWaageCom(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapWaageCom(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapwaage = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapWaageCom(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapwaage = Decimal.Negate(pvFields.fldfapwaage)
        End If


        ' Two-byte field FapWaageProbergrenze fills fldfapwaagecom. Example: {&H25, &H0C} gives
        ' "250", which is 250.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapWaageProbergrenze(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapWaageProbergrenze(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapWaageProbergrenze(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapwaagecom = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapWaageProbergrenze(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapwaagecom = Decimal.Negate(pvFields.fldfapwaagecom)
        End If


        ' Text member FapScanner fills fldfapwaageprobergrenze.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfapwaageprobergrenze = New String(Me.pvFieldsIntern.FapScanner).Trim
        Else
            Me.pvFields.fldfapwaageprobergrenze = New String(Me.pvFieldsIntern.FapScanner)
        End If

        ' Two-byte field FapScannerPreisProKg fills fldfapscanner.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapScannerPreisProKg(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapScannerPreisProKg(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapScannerPreisProKg(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapscanner = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapScannerPreisProKg(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapscanner = Decimal.Negate(pvFields.fldfapscanner)
        End If


        ' One-byte field FapSchluessel fills fldfapscannerpreisprokg. Example: &H5D gives -5.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchluessel(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchluessel(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchluessel(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapscannerpreisprokg = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchluessel(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapscannerpreisprokg = Decimal.Negate(pvFields.fldfapscannerpreisprokg)
        End If


        ' Two-byte field FapSchluesselCom fills fldfapschluessel.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapSchluesselCom(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapSchluesselCom(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchluesselCom(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschluessel = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchluesselCom(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschluessel = Decimal.Negate(pvFields.fldfapschluessel)
        End If


        ' Two-byte field FapSchluesselAutoAb fills fldfapschluesselcom. Example: {&H00, &H1C}
        ' gives "001", which is 1.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapSchluesselAutoAb(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapSchluesselAutoAb(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchluesselAutoAb(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschluesselcom = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchluesselAutoAb(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschluesselcom = Decimal.Negate(pvFields.fldfapschluesselcom)
        End If


        ' One-byte field FapManuellAnmelden fills fldfapschluesselautoab.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapManuellAnmelden(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapManuellAnmelden(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapManuellAnmelden(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschluesselautoab = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapManuellAnmelden(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschluesselautoab = Decimal.Negate(pvFields.fldfapschluesselautoab)
        End If


        ' One-byte field FapTransfer fills fldfapmanuellanmelden. Example: &H1C gives 1.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapTransfer(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapTransfer(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTransfer(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapmanuellanmelden = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTransfer(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapmanuellanmelden = Decimal.Negate(pvFields.fldfapmanuellanmelden)
        End If


        ' Two-byte field FapTransferCom fills fldfaptransfer.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapTransferCom(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapTransferCom(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTransferCom(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptransfer = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTransferCom(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaptransfer = Decimal.Negate(pvFields.fldfaptransfer)
        End If


        ' Two-byte field FapTransferIp fills fldfaptransfercom. The single loop pass reads
        ' FapTransferIp(0).
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapTransferIp(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapTransferIp(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTransferIp(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptransfercom = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTransferIp(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaptransfercom = Decimal.Negate(pvFields.fldfaptransfercom)
        End If


        ' Text member FapSchankErsteplu fills fldfaptransferip.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfaptransferip = New String(Me.pvFieldsIntern.FapSchankErsteplu).Trim
        Else
            Me.pvFields.fldfaptransferip = New String(Me.pvFieldsIntern.FapSchankErsteplu)
        End If

        ' Three-byte field FapSchankDebit1Zu1 fills fldfapschankersteplu. Example: {&H99, &H99,
        ' &H9C} gives "99999", the largest five-digit value.
        myStringBuilder = New System.Text.StringBuilder(3)
        mydecNummer = (Me.pvFieldsIntern.FapSchankDebit1Zu1(2) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 3
            mydecNummer = Me.pvFieldsIntern.FapSchankDebit1Zu1(3 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankDebit1Zu1(3 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankersteplu = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankDebit1Zu1(2) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankersteplu = Decimal.Negate(pvFields.fldfapschankersteplu)
        End If


        ' One-byte field FapSchankDebitAdd1 fills fldfapschankdebit1zu1.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankDebitAdd1(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankDebitAdd1(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankDebitAdd1(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankdebit1zu1 = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankDebitAdd1(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankdebit1zu1 = Decimal.Negate(pvFields.fldfapschankdebit1zu1)
        End If


        ' One-byte field FapSchankDebitSubtr1 fills fldfapschankdebitadd1. Example: &H3C gives 3.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankDebitSubtr1(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankDebitSubtr1(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankDebitSubtr1(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankdebitadd1 = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankDebitSubtr1(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankdebitadd1 = Decimal.Negate(pvFields.fldfapschankdebitadd1)
        End If


        ' One-byte field FapSchankDebitSubtrV fills fldfapschankdebitsubtr1.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankDebitSubtrV(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankDebitSubtrV(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankDebitSubtrV(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankdebitsubtr1 = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankDebitSubtrV(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankdebitsubtr1 = Decimal.Negate(pvFields.fldfapschankdebitsubtr1)
        End If


        ' Three-byte field FapSchankDebitSubtrB fills fldfapschankdebitsubtrv. Its sign is the low
        ' nibble of FapSchankDebitSubtrB(2).
        myStringBuilder = New System.Text.StringBuilder(3)
        mydecNummer = (Me.pvFieldsIntern.FapSchankDebitSubtrB(2) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 3
            mydecNummer = Me.pvFieldsIntern.FapSchankDebitSubtrB(3 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankDebitSubtrB(3 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankdebitsubtrv = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankDebitSubtrB(2) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankdebitsubtrv = Decimal.Negate(pvFields.fldfapschankdebitsubtrv)
        End If


        ' Three-byte field FapSchankAusgang fills fldfapschankdebitsubtrb. Example: {&H00, &H00,
        ' &H1D} gives "00001", which becomes -1.
        myStringBuilder = New System.Text.StringBuilder(3)
        mydecNummer = (Me.pvFieldsIntern.FapSchankAusgang(2) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 3
            mydecNummer = Me.pvFieldsIntern.FapSchankAusgang(3 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankAusgang(3 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankdebitsubtrb = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankAusgang(2) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankdebitsubtrb = Decimal.Negate(pvFields.fldfapschankdebitsubtrb)
        End If


        ' Five-byte field FapSchankAusgangV fills fldfapschankausgang, with nine digits. The loop
        ' runs four times, reading bytes 3, 2, 1 and 0 as ii goes 2 to 5.
        myStringBuilder = New System.Text.StringBuilder(5)
        mydecNummer = (Me.pvFieldsIntern.FapSchankAusgangV(4) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 5
            mydecNummer = Me.pvFieldsIntern.FapSchankAusgangV(5 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankAusgangV(5 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        ' Example: {&H12, &H34, &H56, &H78, &H9C}. The first insert gives "9", then the string
        ' becomes "789", "56789", "3456789" and "123456789". Sign C keeps it at 123456789. The
        ' magnitude stays within 0 to 999999999.
        Me.pvFields.fldfapschankausgang = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankAusgangV(4) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankausgang = Decimal.Negate(pvFields.fldfapschankausgang)
        End If


        ' Two-byte field FapSchankAusgangB fills fldfapschankausgangv.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapSchankAusgangB(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapSchankAusgangB(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankAusgangB(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankausgangv = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankAusgangB(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankausgangv = Decimal.Negate(pvFields.fldfapschankausgangv)
        End If


        ' Two-byte field FapSchankUmschalter fills fldfapschankausgangb. Example: {&H04, &H2C}
        ' gives 42.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapSchankUmschalter(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapSchankUmschalter(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankUmschalter(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankausgangb = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankUmschalter(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankausgangb = Decimal.Negate(pvFields.fldfapschankausgangb)
        End If


        ' One-byte field FapSchankTiEingabe fills fldfapschankumschalter.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankTiEingabe(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankTiEingabe(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankTiEingabe(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankumschalter = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankTiEingabe(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankumschalter = Decimal.Negate(pvFields.fldfapschankumschalter)
        End If


        ' One-byte field FapSchankIsb fills fldfapschanktieingabe. Example: &H2C gives 2.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankIsb(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankIsb(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankIsb(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschanktieingabe = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankIsb(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschanktieingabe = Decimal.Negate(pvFields.fldfapschanktieingabe)
        End If


        ' One-byte field FapSchankKreditBed fills fldfapschankisb.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankKreditBed(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankKreditBed(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankKreditBed(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankisb = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankKreditBed(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankisb = Decimal.Negate(pvFields.fldfapschankisb)
        End If


        ' One-byte field FapSchankKreditMenge fills fldfapschankkreditbed. Example: &H6D gives -6.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankKreditMenge(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankKreditMenge(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankKreditMenge(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankkreditbed = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankKreditMenge(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankkreditbed = Decimal.Negate(pvFields.fldfapschankkreditbed)
        End If


        ' One-byte field FapSchankChecksumme fills fldfapschankkreditmenge.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankChecksumme(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankChecksumme(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankChecksumme(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankkreditmenge = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankChecksumme(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankkreditmenge = Decimal.Negate(pvFields.fldfapschankkreditmenge)
        End If


        ' One-byte field FapSchankKasMast fills fldfapschankchecksumme.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankKasMast(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankKasMast(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankKasMast(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankchecksumme = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankKasMast(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankchecksumme = Decimal.Negate(pvFields.fldfapschankchecksumme)
        End If


        ' Two-byte field FapSchankAnzZapf fills fldfapschankkasmast. Example: {&H01, &H0C} gives
        ' "010", which is 10.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapSchankAnzZapf(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapSchankAnzZapf(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankAnzZapf(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankkasmast = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankAnzZapf(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankkasmast = Decimal.Negate(pvFields.fldfapschankkasmast)
        End If


        ' One-byte field FapSchankAnzBon fills fldfapschankanzzapf.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankAnzBon(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankAnzBon(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankAnzBon(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankanzzapf = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankAnzBon(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankanzzapf = Decimal.Negate(pvFields.fldfapschankanzzapf)
        End If


        ' One-byte field FapSchankAnzBd fills fldfapschankanzbon. Example: &H4C gives 4.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankAnzBd(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankAnzBd(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankAnzBd(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankanzbon = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankAnzBd(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankanzbon = Decimal.Negate(pvFields.fldfapschankanzbon)
        End If


        ' Two-byte field FapSchankMitPreis fills fldfapschankanzbd.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapSchankMitPreis(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapSchankMitPreis(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankMitPreis(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankanzbd = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankMitPreis(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankanzbd = Decimal.Negate(pvFields.fldfapschankanzbd)
        End If


        ' One-byte field FapSchankAnzNachk fills fldfapschankmitpreis.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankAnzNachk(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankAnzNachk(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankAnzNachk(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankmitpreis = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankAnzNachk(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankmitpreis = Decimal.Negate(pvFields.fldfapschankmitpreis)
        End If


        ' One-byte field FapSchankWallaMini fills fldfapschankanznachk. Example: &H9D gives -9.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankWallaMini(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankWallaMini(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankWallaMini(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankanznachk = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankWallaMini(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankanznachk = Decimal.Negate(pvFields.fldfapschankanznachk)
        End If


        ' One-byte field FapSchankWallaAdd fills fldfapschankwallamini.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankWallaAdd(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankWallaAdd(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankWallaAdd(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankwallamini = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankWallaAdd(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankwallamini = Decimal.Negate(pvFields.fldfapschankwallamini)
        End If


        ' Three-byte field FapSchankWallaEurom fills fldfapschankwallaadd. Example: {&H00, &H25,
        ' &H0C} gives "00250", which is 250.
        myStringBuilder = New System.Text.StringBuilder(3)
        mydecNummer = (Me.pvFieldsIntern.FapSchankWallaEurom(2) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 3
            mydecNummer = Me.pvFieldsIntern.FapSchankWallaEurom(3 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankWallaEurom(3 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankwallaadd = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankWallaEurom(2) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankwallaadd = Decimal.Negate(pvFields.fldfapschankwallaadd)
        End If


        ' One-byte field FapSchankWallaWvs fills fldfapschankwallaeurom.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankWallaWvs(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankWallaWvs(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankWallaWvs(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankwallaeurom = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankWallaWvs(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankwallaeurom = Decimal.Negate(pvFields.fldfapschankwallaeurom)
        End If


        ' One-byte field FapZiAktualisieren fills fldfapschankwallawvs. Example: &H1C gives 1.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapZiAktualisieren(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapZiAktualisieren(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapZiAktualisieren(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankwallawvs = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapZiAktualisieren(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankwallawvs = Decimal.Negate(pvFields.fldfapschankwallawvs)
        End If


        ' One-byte field FapFilialVerwTcp fills fldfapziaktualisieren.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapFilialVerwTcp(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapFilialVerwTcp(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapFilialVerwTcp(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapziaktualisieren = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapFilialVerwTcp(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapziaktualisieren = Decimal.Negate(pvFields.fldfapziaktualisieren)
        End If


        ' One-byte field FapSchankTisch fills FilialVerwTcp. Example: &H0D gives a zero magnitude.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankTisch(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankTisch(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankTisch(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.FilialVerwTcp = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankTisch(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.FilialVerwTcp = Decimal.Negate(pvFields.FilialVerwTcp)
        End If


        ' Three-byte field FapSchankTischAddBd fills fldfapschanktisch, reading bytes 2, 1 and 0
        ' in that order.
        myStringBuilder = New System.Text.StringBuilder(3)
        mydecNummer = (Me.pvFieldsIntern.FapSchankTischAddBd(2) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 3
            mydecNummer = Me.pvFieldsIntern.FapSchankTischAddBd(3 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankTischAddBd(3 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschanktisch = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankTischAddBd(2) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschanktisch = Decimal.Negate(pvFields.fldfapschanktisch)
        End If


        ' One-byte field FapSchankBdAn fills fldfapschanktischaddbd.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankBdAn(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankBdAn(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankBdAn(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschanktischaddbd = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankBdAn(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschanktischaddbd = Decimal.Negate(pvFields.fldfapschanktischaddbd)
        End If


        ' One-byte field FapSchankBdAb fills fldfapschankbdan. Example: &H2C gives 2.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSchankBdAb(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSchankBdAb(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSchankBdAb(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankbdan = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSchankBdAb(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankbdan = Decimal.Negate(pvFields.fldfapschankbdan)
        End If


        ' One-byte field FapTransferMinimize fills fldfapschankbdab.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapTransferMinimize(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapTransferMinimize(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTransferMinimize(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapschankbdab = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTransferMinimize(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapschankbdab = Decimal.Negate(pvFields.fldfapschankbdab)
        End If


        ' One-byte field FapTransferPruefen fills fldfaptransferminimize.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapTransferPruefen(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapTransferPruefen(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTransferPruefen(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptransferminimize = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTransferPruefen(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaptransferminimize = Decimal.Negate(pvFields.fldfaptransferminimize)
        End If


        ' One-byte field FapTransferStart fills fldfaptransferpruefen. Example: &H3D gives -3.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapTransferStart(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapTransferStart(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTransferStart(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptransferpruefen = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTransferStart(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaptransferpruefen = Decimal.Negate(pvFields.fldfaptransferpruefen)
        End If


        ' One-byte field FapTransferPause fills fldfaptransferstart.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapTransferPause(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapTransferPause(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapTransferPause(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptransferstart = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapTransferPause(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaptransferstart = Decimal.Negate(pvFields.fldfaptransferstart)
        End If


        ' Three-byte field FapAruebertrDate fills fldfaptransferpause. Example: {&H01, &H02, &H3C}
        ' gives "01023", which is 1023.
        myStringBuilder = New System.Text.StringBuilder(3)
        mydecNummer = (Me.pvFieldsIntern.FapAruebertrDate(2) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 3
            mydecNummer = Me.pvFieldsIntern.FapAruebertrDate(3 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapAruebertrDate(3 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaptransferpause = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapAruebertrDate(2) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaptransferpause = Decimal.Negate(pvFields.fldfaptransferpause)
        End If


        ' Four-byte field FapAruebertrTime fills fldfaparuebertrdate, with seven digits. The loop
        ' reads FapAruebertrTime(2), (1) and (0).
        myStringBuilder = New System.Text.StringBuilder(4)
        mydecNummer = (Me.pvFieldsIntern.FapAruebertrTime(3) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 4
            mydecNummer = Me.pvFieldsIntern.FapAruebertrTime(4 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapAruebertrTime(4 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaparuebertrdate = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapAruebertrTime(3) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaparuebertrdate = Decimal.Negate(pvFields.fldfaparuebertrdate)
        End If


        ' Five-byte field FapBduebertrDate fills fldfaparuebertrtime, with nine digits. Its sign
        ' is the low nibble of FapBduebertrDate(4).
        myStringBuilder = New System.Text.StringBuilder(5)
        mydecNummer = (Me.pvFieldsIntern.FapBduebertrDate(4) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 5
            mydecNummer = Me.pvFieldsIntern.FapBduebertrDate(5 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapBduebertrDate(5 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaparuebertrtime = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapBduebertrDate(4) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaparuebertrtime = Decimal.Negate(pvFields.fldfaparuebertrtime)
        End If


        ' Four-byte field FapBduebertrTime fills fldfapbduebertrdate. Example: {&H00, &H00, &H01,
        ' &H2C} gives "0000012", which is 12.
        myStringBuilder = New System.Text.StringBuilder(4)
        mydecNummer = (Me.pvFieldsIntern.FapBduebertrTime(3) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 4
            mydecNummer = Me.pvFieldsIntern.FapBduebertrTime(4 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapBduebertrTime(4 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapbduebertrdate = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapBduebertrTime(3) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapbduebertrdate = Decimal.Negate(pvFields.fldfapbduebertrdate)
        End If


        ' Five-byte field FapGauebertrDate fills fldfapbduebertrtime. Each of the loop's four
        ' passes adds two digits in front of the one taken from byte 4.
        myStringBuilder = New System.Text.StringBuilder(5)
        mydecNummer = (Me.pvFieldsIntern.FapGauebertrDate(4) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 5
            mydecNummer = Me.pvFieldsIntern.FapGauebertrDate(5 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapGauebertrDate(5 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapbduebertrtime = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapGauebertrDate(4) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapbduebertrtime = Decimal.Negate(pvFields.fldfapbduebertrtime)
        End If


        ' Four-byte field FapGauebertrTime fills fldfapgauebertrdate.
        myStringBuilder = New System.Text.StringBuilder(4)
        mydecNummer = (Me.pvFieldsIntern.FapGauebertrTime(3) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 4
            mydecNummer = Me.pvFieldsIntern.FapGauebertrTime(4 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapGauebertrTime(4 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapgauebertrdate = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapGauebertrTime(3) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapgauebertrdate = Decimal.Negate(pvFields.fldfapgauebertrdate)
        End If


        ' Five-byte field FapKostimpMittagDate fills fldfapgauebertrtime. Example: all five bytes
        ' &H00 except a last byte of &H0C gives "000000000", which is 0.
        myStringBuilder = New System.Text.StringBuilder(5)
        mydecNummer = (Me.pvFieldsIntern.FapKostimpMittagDate(4) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 5
            mydecNummer = Me.pvFieldsIntern.FapKostimpMittagDate(5 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapKostimpMittagDate(5 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapgauebertrtime = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapKostimpMittagDate(4) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapgauebertrtime = Decimal.Negate(pvFields.fldfapgauebertrtime)
        End If


        ' Four-byte field FapKostimpAbendDate fills fldfapkostimpmittagdate.
        myStringBuilder = New System.Text.StringBuilder(4)
        mydecNummer = (Me.pvFieldsIntern.FapKostimpAbendDate(3) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 4
            mydecNummer = Me.pvFieldsIntern.FapKostimpAbendDate(4 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapKostimpAbendDate(4 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapkostimpmittagdate = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapKostimpAbendDate(3) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapkostimpmittagdate = Decimal.Negate(pvFields.fldfapkostimpmittagdate)
        End If


        ' Four-byte field FapKreditLoeschDatum fills fldfapkostimpabenddate. Its index runs 4 -
        ' ii, which gives 2, 1 and 0.
        myStringBuilder = New System.Text.StringBuilder(4)
        mydecNummer = (Me.pvFieldsIntern.FapKreditLoeschDatum(3) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 4
            mydecNummer = Me.pvFieldsIntern.FapKreditLoeschDatum(4 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapKreditLoeschDatum(4 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapkostimpabenddate = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapKreditLoeschDatum(3) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapkostimpabenddate = Decimal.Negate(pvFields.fldfapkostimpabenddate)
        End If


        ' Four-byte field FapDellogFiles fills fldfapkreditloeschdatum. Example: {&H00, &H00,
        ' &H00, &H5D} gives "0000005", which becomes -5.
        myStringBuilder = New System.Text.StringBuilder(4)
        mydecNummer = (Me.pvFieldsIntern.FapDellogFiles(3) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 4
            mydecNummer = Me.pvFieldsIntern.FapDellogFiles(4 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapDellogFiles(4 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapkreditloeschdatum = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapDellogFiles(3) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapkreditloeschdatum = Decimal.Negate(pvFields.fldfapkreditloeschdatum)
        End If


        ' One-byte field FapLadeAnzImpulse fills fldfapdellogfiles.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapLadeAnzImpulse(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapLadeAnzImpulse(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapLadeAnzImpulse(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapdellogfiles = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapLadeAnzImpulse(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapdellogfiles = Decimal.Negate(pvFields.fldfapdellogfiles)
        End If


        ' Two-byte field FapHandyCc fills fldfapladeanzimpulse. Example: {&H00, &H2C} gives 2.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapHandyCc(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapHandyCc(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapHandyCc(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapladeanzimpulse = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapHandyCc(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapladeanzimpulse = Decimal.Negate(pvFields.fldfapladeanzimpulse)
        End If


        ' One-byte field FapElpayClient fills fldfaphandycc.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapElpayClient(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapElpayClient(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapElpayClient(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfaphandycc = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapElpayClient(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfaphandycc = Decimal.Negate(pvFields.fldfaphandycc)
        End If


        ' Two-byte field FapReportKommentarDr fills fldfapelpayclient.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapReportKommentarDr(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapReportKommentarDr(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapReportKommentarDr(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapelpayclient = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapReportKommentarDr(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapelpayclient = Decimal.Negate(pvFields.fldfapelpayclient)
        End If


        ' One-byte field FapCcip fills fldfapreportkommentardr. Example: &H1D gives -1.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapCcip(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapCcip(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapCcip(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapreportkommentardr = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapCcip(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapreportkommentardr = Decimal.Negate(pvFields.fldfapreportkommentardr)
        End If


        ' Text member FapPepperTerminalTyp fills fldfapccip.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfapccip = New String(Me.pvFieldsIntern.FapPepperTerminalTyp).Trim
        Else
            Me.pvFields.fldfapccip = New String(Me.pvFieldsIntern.FapPepperTerminalTyp)
        End If

        ' Three-byte field FapChipHks fills fldfappepperterminaltyp, with five digits plus the
        ' sign from FapChipHks(2).
        myStringBuilder = New System.Text.StringBuilder(3)
        mydecNummer = (Me.pvFieldsIntern.FapChipHks(2) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 3
            mydecNummer = Me.pvFieldsIntern.FapChipHks(3 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapChipHks(3 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfappepperterminaltyp = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapChipHks(2) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfappepperterminaltyp = Decimal.Negate(pvFields.fldfappepperterminaltyp)
        End If


        ' One-byte field FapSpart fills fldfapchiphks.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapSpart(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapSpart(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapSpart(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapchiphks = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapSpart(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapchiphks = Decimal.Negate(pvFields.fldfapchiphks)
        End If


        ' One-byte field FapGutschein fills fldfapspart. Example: &H8C gives 8.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapGutschein(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapGutschein(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapGutschein(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapspart = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapGutschein(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapspart = Decimal.Negate(pvFields.fldfapspart)
        End If


        ' Two-byte field FapChipOrderCardArt fills fldfapgutschein. Example: {&H03, &H3D} gives
        ' "033", which becomes -33.
        myStringBuilder = New System.Text.StringBuilder(2)
        mydecNummer = (Me.pvFieldsIntern.FapChipOrderCardArt(1) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 2
            mydecNummer = Me.pvFieldsIntern.FapChipOrderCardArt(2 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapChipOrderCardArt(2 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapgutschein = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapChipOrderCardArt(1) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapgutschein = Decimal.Negate(pvFields.fldfapgutschein)
        End If


        ' One-byte field FapFiller fills fldfapchipordercardart, using its high nibble as the
        ' digit and its low nibble as the sign.
        myStringBuilder = New System.Text.StringBuilder(1)
        mydecNummer = (Me.pvFieldsIntern.FapFiller(0) And &HF0) / 16
        myStringBuilder.Insert(0, mydecNummer)
        ii = 2 'für die byte array
        For i = 2 To 1
            mydecNummer = Me.pvFieldsIntern.FapFiller(1 - ii) And &HF
            myStringBuilder.Insert(0, mydecNummer)
            mydecNummer = (Me.pvFieldsIntern.FapFiller(1 - ii) And &HF0) / 16
            myStringBuilder.Insert(0, mydecNummer)
            ii += 1 'für die byte array
        Next
        Me.pvFields.fldfapchipordercardart = Decimal.Parse(myStringBuilder.ToString)

        mydecNummer = Me.pvFieldsIntern.FapFiller(0) And &HF
        If mydecNummer = &HD Then
            Me.pvFields.fldfapchipordercardart = Decimal.Negate(pvFields.fldfapchipordercardart)
        End If


        ' Last step: text member FillerText fills fldfiller. After this every assigned pvFields
        ' member reflects the record copied in at the start, and nothing else is returned to the
        ' caller.
        If Me.pvTrimStrings = True Then
            Me.pvFields.fldfiller = New String(Me.pvFieldsIntern.FillerText).Trim
        Else
            Me.pvFields.fldfiller = New String(Me.pvFieldsIntern.FillerText)
        End If

    End Sub
#End Region


End Class

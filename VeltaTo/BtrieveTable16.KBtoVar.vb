' Decodes the packed-decimal fields of one key buffer in unmanaged memory into the matching key
' structure in pvKeys, with pKey 0 to 3 choosing both the byte layout and the target structure.
' Each field is handled the same way. The byte at the field's last offset gives the final digit in
' its high nibble and the sign in its low nibble. The loop then walks backwards through the
' earlier bytes of the field, adding each byte's two digits to the front of a string, which
' Decimal.Parse turns into the value. Any other pKey leaves pvKeys unchanged, and pPtr4 is only
' read despite being passed ByRef.
Partial Public Class BtrieveTable16

    ''' <summary>
    ''' Buffer layouts, as offsets from pPtr4. Key 0 uses 0-3, 4, 5-7 and 8-13. Keys 1 and 2 use
    ''' 0-1, 2-4, 5-8 and 9-14. Key 3 uses 0-2, 3-4, 5-8, 9 and 10-15. The caller must supply at
    ''' least 14, 15, 15 or 16 readable bytes for keys 0 to 3.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        ' i02 counts bytes within a field, from 2 up to the field's byte length, and i01 holds the
        ' byte just read.
        Dim i01 As Integer, i02 As Integer
        Dim strBuild As System.Text.StringBuilder
        Dim pByte As Integer

        ' The decode order within a branch differs from the offset order, which is harmless
        ' because each field reads only its own bytes.
        If pKey = 0 Then
            ' The StringBuilder capacity equals the field's byte count, while the digits produced
            ' number twice that minus one. A 1-byte field gives 1 digit and a 6-byte field gives
            ' 11.
            strBuild = New System.Text.StringBuilder(1)
            ' Masking with &HF0 leaves a multiple of 16, so the division by &H10 is exact even
            ' though VB's / operator yields a Double before assignment to Integer.
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 4) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            ' The loop bound is 1, so the body never runs and sgm01_lksortierung is just the
            ' single digit from the high nibble of offset 4.
            For i02 = 2 To 1
                ' Offset 5 - i02 steps backwards from the byte before the last one. Inserting the
                ' low nibble and then the high nibble at position 0 keeps the digits in memory
                ' order.
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 5 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            ' Decimal.Parse accepts the leading zeros that packed fields usually carry, so "007"
            ' becomes 7.
            pvKeys.idx00_key0.sgm01_lksortierung = Decimal.Parse(strBuild.ToString)
            ' Only a low nibble of &HD makes the value negative, and every other sign nibble
            ' leaves it positive.
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 4) And &HF
            If pByte = &HD Then : pvKeys.idx00_key0.sgm01_lksortierung = Decimal.Negate(pvKeys.idx00_key0.sgm01_lksortierung) : End If
            ' Worked example for ArticleNumber at offsets 5-7 holding &H01 &H23 &H4D. The high
            ' nibble of offset 7 gives "4". Offset 6 then turns the string into "34" and "234",
            ' and offset 5 turns it into "1234" and "01234". Parsing gives 1234, and sign nibble D
            ' makes it -1234.
            strBuild = New System.Text.StringBuilder(3)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 7) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 3
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 8 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx00_key0.ArticleNumber = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 7) And &HF
            If pByte = &HD Then : pvKeys.idx00_key0.ArticleNumber = Decimal.Negate(pvKeys.idx00_key0.ArticleNumber) : End If
            ' This 6-byte field spans offsets 8-13. The loop reads offsets 12 down to 8 and yields
            ' an 11-digit value.
            strBuild = New System.Text.StringBuilder(6)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 13) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 6
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 14 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx00_key0.sgm03_lksort = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 13) And &HF
            If pByte = &HD Then : pvKeys.idx00_key0.sgm03_lksort = Decimal.Negate(pvKeys.idx00_key0.sgm03_lksort) : End If
            ' This 4-byte field starts at offset 0. The loop reads offsets 2, 1 and 0, and with
            ' the last byte at offset 3 it yields 7 digits.
            strBuild = New System.Text.StringBuilder(4)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 3) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 4
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 4 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx00_key0.sgm00_lkdatum = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 3) And &HF
            If pByte = &HD Then : pvKeys.idx00_key0.sgm00_lkdatum = Decimal.Negate(pvKeys.idx00_key0.sgm00_lkdatum) : End If
        ElseIf pKey = 1 Then
            ' Key 1 has a 3-byte ArticleNumber ending at offset 4 and a 4-byte date field ending
            ' at 8. It also has a 6-byte sort field ending at 14 and a 2-byte leading field at
            ' offsets 0-1.
            strBuild = New System.Text.StringBuilder(3)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 4) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 3
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 5 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx01_key1.ArticleNumber = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 4) And &HF
            If pByte = &HD Then : pvKeys.idx01_key1.ArticleNumber = Decimal.Negate(pvKeys.idx01_key1.ArticleNumber) : End If
            strBuild = New System.Text.StringBuilder(4)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 8) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 4
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 9 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx01_key1.sgm02_lkdatum1 = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 8) And &HF
            If pByte = &HD Then : pvKeys.idx01_key1.sgm02_lkdatum1 = Decimal.Negate(pvKeys.idx01_key1.sgm02_lkdatum1) : End If
            strBuild = New System.Text.StringBuilder(6)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 14) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 6
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 15 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx01_key1.sgm03_lksort1 = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 14) And &HF
            If pByte = &HD Then : pvKeys.idx01_key1.sgm03_lksort1 = Decimal.Negate(pvKeys.idx01_key1.sgm03_lksort1) : End If
            ' For this 2-byte field at offsets 0-1, the loop runs once and reads offset 0, giving
            ' 3 digits in total.
            strBuild = New System.Text.StringBuilder(2)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 2
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 2 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx01_key1.sgm00_lkart1 = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And &HF
            If pByte = &HD Then : pvKeys.idx01_key1.sgm00_lkart1 = Decimal.Negate(pvKeys.idx01_key1.sgm00_lkart1) : End If
        ElseIf pKey = 2 Then
            ' Key 2 has the same offsets and widths as key 1, but the 2-byte field at offsets 0-1
            ' lands in StorageNumber instead of sgm00_lkart1.
            strBuild = New System.Text.StringBuilder(3)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 4) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 3
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 5 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx02_key2.ArticleNumber = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 4) And &HF
            If pByte = &HD Then : pvKeys.idx02_key2.ArticleNumber = Decimal.Negate(pvKeys.idx02_key2.ArticleNumber) : End If
            strBuild = New System.Text.StringBuilder(4)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 8) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 4
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 9 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx02_key2.sgm02_lkdatum2 = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 8) And &HF
            If pByte = &HD Then : pvKeys.idx02_key2.sgm02_lkdatum2 = Decimal.Negate(pvKeys.idx02_key2.sgm02_lkdatum2) : End If
            strBuild = New System.Text.StringBuilder(6)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 14) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 6
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 15 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx02_key2.sgm03_lksort2 = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 14) And &HF
            If pByte = &HD Then : pvKeys.idx02_key2.sgm03_lksort2 = Decimal.Negate(pvKeys.idx02_key2.sgm03_lksort2) : End If
            ' The loop reads only offset 0 before the final digit from offset 1, so StorageNumber
            ' holds at most 999 in magnitude.
            strBuild = New System.Text.StringBuilder(2)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 2
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 2 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx02_key2.StorageNumber = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And &HF
            If pByte = &HD Then : pvKeys.idx02_key2.StorageNumber = Decimal.Negate(pvKeys.idx02_key2.StorageNumber) : End If
        ElseIf pKey = 3 Then
            ' Key 3 places the 2-byte StorageNumber at offsets 3-4 and the 4-byte date at 5-8. The
            ' single-byte field is at 9, the 6-byte sort field at 10-15, and the 3-byte
            ' ArticleNumber at 0-2.
            strBuild = New System.Text.StringBuilder(2)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 4) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 2
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 5 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx03_key3.StorageNumber = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 4) And &HF
            If pByte = &HD Then : pvKeys.idx03_key3.StorageNumber = Decimal.Negate(pvKeys.idx03_key3.StorageNumber) : End If
            strBuild = New System.Text.StringBuilder(4)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 8) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 4
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 9 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx03_key3.sgm02_lkdatum3 = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 8) And &HF
            If pByte = &HD Then : pvKeys.idx03_key3.sgm02_lkdatum3 = Decimal.Negate(pvKeys.idx03_key3.sgm02_lkdatum3) : End If
            strBuild = New System.Text.StringBuilder(1)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 9) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            ' The loop runs zero times, as with key 0's single-byte field, so only the high nibble
            ' of offset 9 becomes the digit.
            For i02 = 2 To 1
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 10 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx03_key3.sgm03_lksortierung3 = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 9) And &HF
            If pByte = &HD Then : pvKeys.idx03_key3.sgm03_lksortierung3 = Decimal.Negate(pvKeys.idx03_key3.sgm03_lksortierung3) : End If
            ' The loop reads offsets 14 down to 10 in front of the last byte at 15, giving 11
            ' digits.
            strBuild = New System.Text.StringBuilder(6)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 15) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 6
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 16 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx03_key3.sgm04_lksort3 = Decimal.Parse(strBuild.ToString)
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 15) And &HF
            If pByte = &HD Then : pvKeys.idx03_key3.sgm04_lksort3 = Decimal.Negate(pvKeys.idx03_key3.sgm04_lksort3) : End If
            ' ArticleNumber sits at the start of the key 3 buffer. The loop reads offsets 1 and 0
            ' ahead of the final digit from offset 2, giving 5 digits.
            strBuild = New System.Text.StringBuilder(3)
            pByte = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 2) And &HF0) / &H10
            strBuild.Insert(0, pByte)
            For i02 = 2 To 3
                i01 = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 3 - i02)
                pByte = i01 And &HF
                strBuild.Insert(0, pByte)
                pByte = (i01 And &HF0) / &H10
                strBuild.Insert(0, pByte)
            Next
            pvKeys.idx03_key3.ArticleNumber = Decimal.Parse(strBuild.ToString)
            ' As for the other fields, the sign nibble sits in the field's last byte, at offset 2,
            ' and not at the end of the whole buffer.
            pByte = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 2) And &HF
            If pByte = &HD Then : pvKeys.idx03_key3.ArticleNumber = Decimal.Negate(pvKeys.idx03_key3.ArticleNumber) : End If
        End If
    End Sub
End Class

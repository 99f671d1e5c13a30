Partial Public Class ArticleTable

#Region "Keys <-> Schlüsselpuffer"

    ''' <summary>
    ''' Schreibt den Schlüssel pKey aus Keys in den Schlüsselpuffer, Segment hinter Segment im
    ''' Satzformat: key0 arnr (BCD 3), key1 arbez (20), key2 arkua2 (5) + arnra2 (BCD 3),
    ''' key3-7 arean_a-e (BCD 7), key8-21 arku_a-n (5), key22 arsortkzinv (5). Andere
    ''' Schlüsselnummern lassen den Puffer wie angelegt.
    ''' </summary>
    Private Sub VartoKB(ByRef pPtr As IntPtr, ByVal pKey As Short)
        ' Every key is written from offset 0 of the key buffer, and only key 2 has more than one
        ' segment; a pKey outside 0 to 22 matches no Case and writes nothing.
        Select Case pKey
            Case 0 : BcdSchreiben(pPtr, 0, 3, pvKeys.idx00_key0.sgm00_arnr)
            Case 1 : TextSchreiben(pPtr, 0, 20, pvKeys.idx01_key1.Description)
            ' Key 2 is the compound key: 5 text bytes at offset 0, then 3 BCD bytes starting at
            ' offset 5, so this key needs 8 bytes of buffer.
            Case 2
                TextSchreiben(pPtr, 0, 5, pvKeys.idx02_key2.sgm00_arkua2)
                BcdSchreiben(pPtr, 5, 3, pvKeys.idx02_key2.sgm01_arnra2)
            ' Keys 3 to 7 each take a 7-byte BCD field at offset 0 and differ only in which Keys
            ' member they read.
            Case 3 : BcdSchreiben(pPtr, 0, 7, pvKeys.idx03_key3.sgm00_arean_a)
            Case 4 : BcdSchreiben(pPtr, 0, 7, pvKeys.idx04_key4.sgm00_arean_b)
            Case 5 : BcdSchreiben(pPtr, 0, 7, pvKeys.idx05_key5.sgm00_arean_c)
            Case 6 : BcdSchreiben(pPtr, 0, 7, pvKeys.idx06_key6.sgm00_arean_d)
            Case 7 : BcdSchreiben(pPtr, 0, 7, pvKeys.idx07_key7.sgm00_arean_e)
            ' Keys 8 to 22 each hold a single 5-byte text segment at offset 0, and each is taken
            ' from its own Keys member.
            Case 8 : TextSchreiben(pPtr, 0, 5, pvKeys.idx08_key8.sgm00_arku_a)
            Case 9 : TextSchreiben(pPtr, 0, 5, pvKeys.idx09_key9.sgm00_arku_b)
            Case 10 : TextSchreiben(pPtr, 0, 5, pvKeys.idx10_key10.sgm00_arku_c)
            Case 11 : TextSchreiben(pPtr, 0, 5, pvKeys.idx11_key11.sgm00_arku_d)
            Case 12 : TextSchreiben(pPtr, 0, 5, pvKeys.idx12_key12.sgm00_arku_e)
            Case 13 : TextSchreiben(pPtr, 0, 5, pvKeys.idx13_key13.sgm00_arku_f)
            Case 14 : TextSchreiben(pPtr, 0, 5, pvKeys.idx14_key14.sgm00_arku_g)
            Case 15 : TextSchreiben(pPtr, 0, 5, pvKeys.idx15_key15.sgm00_arku_h)
            Case 16 : TextSchreiben(pPtr, 0, 5, pvKeys.idx16_key16.sgm00_arku_i)
            Case 17 : TextSchreiben(pPtr, 0, 5, pvKeys.idx17_key17.sgm00_arku_j)
            Case 18 : TextSchreiben(pPtr, 0, 5, pvKeys.idx18_key18.sgm00_arku_k)
            Case 19 : TextSchreiben(pPtr, 0, 5, pvKeys.idx19_key19.sgm00_arku_l)
            Case 20 : TextSchreiben(pPtr, 0, 5, pvKeys.idx20_key20.sgm00_arku_m)
            Case 21 : TextSchreiben(pPtr, 0, 5, pvKeys.idx21_key21.sgm00_arku_n)
            Case 22 : TextSchreiben(pPtr, 0, 5, pvKeys.idx22_key22.sgm00_arsortkzinv)
        End Select
    End Sub

    ''' <summary>
    ''' Überträgt den Schlüssel pKey aus dem Schlüsselpuffer nach Keys (Umkehrung von VartoKB).
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        ' The offsets and lengths here must match VartoKB case for case; if one side changes and
        ' the other does not, values read back from the key buffer come from the wrong bytes.
        Select Case pKey
            Case 0 : pvKeys.idx00_key0.sgm00_arnr = BcdLesen(pPtr4, 0, 3)
            ' pvTrimStrings is passed only to the text reads, so the same flag governs every text
            ' key segment, while BCD segments ignore it.
            Case 1 : pvKeys.idx01_key1.Description = TextLesen(pPtr4, 0, 20, pvTrimStrings)
            Case 2
                pvKeys.idx02_key2.sgm00_arkua2 = TextLesen(pPtr4, 0, 5, pvTrimStrings)
                ' The offset of 5 follows the 5-byte text segment of key 2, matching the write in
                ' VartoKB.
                pvKeys.idx02_key2.sgm01_arnra2 = BcdLesen(pPtr4, 5, 3)
            Case 3 : pvKeys.idx03_key3.sgm00_arean_a = BcdLesen(pPtr4, 0, 7)
            Case 4 : pvKeys.idx04_key4.sgm00_arean_b = BcdLesen(pPtr4, 0, 7)
            Case 5 : pvKeys.idx05_key5.sgm00_arean_c = BcdLesen(pPtr4, 0, 7)
            Case 6 : pvKeys.idx06_key6.sgm00_arean_d = BcdLesen(pPtr4, 0, 7)
            Case 7 : pvKeys.idx07_key7.sgm00_arean_e = BcdLesen(pPtr4, 0, 7)
            Case 8 : pvKeys.idx08_key8.sgm00_arku_a = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 9 : pvKeys.idx09_key9.sgm00_arku_b = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 10 : pvKeys.idx10_key10.sgm00_arku_c = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 11 : pvKeys.idx11_key11.sgm00_arku_d = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 12 : pvKeys.idx12_key12.sgm00_arku_e = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 13 : pvKeys.idx13_key13.sgm00_arku_f = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 14 : pvKeys.idx14_key14.sgm00_arku_g = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 15 : pvKeys.idx15_key15.sgm00_arku_h = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 16 : pvKeys.idx16_key16.sgm00_arku_i = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 17 : pvKeys.idx17_key17.sgm00_arku_j = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 18 : pvKeys.idx18_key18.sgm00_arku_k = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 19 : pvKeys.idx19_key19.sgm00_arku_l = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 20 : pvKeys.idx20_key20.sgm00_arku_m = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 21 : pvKeys.idx21_key21.sgm00_arku_n = TextLesen(pPtr4, 0, 5, pvTrimStrings)
            Case 22 : pvKeys.idx22_key22.sgm00_arsortkzinv = TextLesen(pPtr4, 0, 5, pvTrimStrings)
        End Select
    End Sub

#End Region

#Region "Fields_ext -> Insert-Extended-Puffer"

    ''' <summary>
    ''' Füllt den Puffer von btrInsertExtended: Anzahl der Sätze (Int16), dann je Satz seine Länge
    ''' (Int16, 900) und den Satz aus Fields_ext, gepackt wie StructtoDB es für Fields tut.
    ''' </summary>
    Private Sub VartoDB_ext(ByRef pPtr As IntPtr)
        ' StructtoDB packs whatever pvFields currently refers to, so the loop redirects pvFields
        ' and the caller's record is kept here to put back afterwards.
        Dim Aktuell As FieldsClass = pvFields
        Dim Satz As IntPtr
        ' The record count is a 16-bit value at offset 0; CShort raises an OverflowException if
        ' the array has more than 32767 elements.
        lybtrcom.Translate.Cmmn_WriteInt16(pPtr, 0, CShort(pvFieldsExtr.Length))
        For i As Integer = 0 To pvFieldsExtr.Length - 1
            ' Each record occupies a 902-byte slot: a 2-byte length of 900 followed by 900 data
            ' bytes. For example, record 0 has its length at offset 2 and its data at offset 4,
            ' and record 1 has its length at 904 and its data at 906. Three records therefore need
            ' 2 + 3 × 902 = 2708 bytes.
            lybtrcom.Translate.Cmmn_WriteInt16(pPtr, 2 + i * 902, 900S)
            ' Pointing pvFields at the i-th extra record lets StructtoDB pack it without a
            ' separate code path.
            pvFields = pvFieldsExtr(i)
            ' The data pointer skips the 2-byte count and this slot's 2-byte length, so StructtoDB
            ' writes from its own offset 0.
            Satz = IntPtr.Add(pPtr, 4 + i * 902)
            StructtoDB(Satz)
        Next
        ' pvFields is restored so that code after the insert sees the same record it had before
        ' the call.
        pvFields = Aktuell
    End Sub

#End Region

End Class

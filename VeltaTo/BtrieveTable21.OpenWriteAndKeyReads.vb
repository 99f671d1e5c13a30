' Wraps one Btrieve table behind methods that each build unmanaged buffers, make a single Btrieve
' call and copy the results back into the object's own fields. btrOpen must succeed first: it
' passes the shared _pageBuffer, which every later call then reuses as the file's position block,
' and btrClose ends its use. Writes go from the fields into a 1118-byte data buffer through
' StructtoDB. Keyed reads go from the fields into the key buffer through VartoKB, and on a zero
' status DBtoStruct and KBtoVar copy the data and key buffers back. Each operation comes in a
' pair: one overload calls BTRCALLID with a ClientId, and the other calls BTRCALL.
Option Strict Off
Option Explicit On

Partial Public Class BtrieveTable21


    ''' <summary>
    ''' Opens the file named by pvDataPath, with the optional owner name pvOwnerName, as the client
    ''' given by ClientId. Both strings are marshalled into zero-terminated unmanaged buffers, which
    ''' are freed once the call returns. Operation 0 is Btrieve Open. Mode goes in the key-number
    ''' slot and 255 in the key-length slot. The status code comes back unchanged, and 0 means
    ''' success.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        Dim szDataPath As String
        Dim lpszDataPtr As System.IntPtr
        Dim szOwnerPtr As System.IntPtr
        Dim szDataLen As Short
        Dim szOwnerLen As Short
        Dim stat As Short

        ' Appends the character returned by Cmmn_GetChar(32) to the path before it is encoded. The
        ' terminator written further down is placed relative to this lengthened string.
        szDataPath = pvDataPath & Global.lybtrcom.Translate.Cmmn_GetChar(32)
        ' The length is counted in bytes of the default ANSI code page, not in characters, plus
        ' one byte for the terminator. Example: the 8-character path C:\D.BTR plus one appended
        ' single-byte character encodes to 9 bytes, so szDataLen is 10.
        szDataLen = System.Text.Encoding.Default.GetByteCount(szDataPath) + 1
        lpszDataPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataLen)

        ' An owner name that is empty or only whitespace counts as no owner. A zero pointer and
        ' zero length are sent, and nothing is allocated, which is why the free at the end checks
        ' szOwnerLen.
        If pvOwnerName.Trim().Length = 0 Then
            szOwnerLen = 0
            szOwnerPtr = IntPtr.Zero
        Else
            ' The buffer is sized from the untrimmed character count plus a terminator byte.
            ' Example: owner abc gives szOwnerLen 4, the copy moves 3 bytes, and the zero goes at
            ' offset 3.
            szOwnerLen = pvOwnerName.Length() + 1
            szOwnerPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szOwnerLen)
            ' Only szOwnerLen - 1 bytes of the encoded name are copied, so the byte count of the
            ' encoded name must be at least the character count.
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, szOwnerPtr, szOwnerLen - 1)
            ' Writes the terminating zero directly after the copied name bytes.
            Global.lybtrcom.Translate.Cmmn_WriteByte(szOwnerPtr, szOwnerLen - 1, 0)
        End If

        ' Copies every encoded byte of the lengthened path. Offset szDataLen - 1 is left untouched
        ' by this copy.
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(szDataPath), 0, lpszDataPtr, szDataLen - 1)
        ' The zero goes at szDataLen - 2, which is the last copied byte. In the 10-byte example, 9
        ' bytes land at offsets 0 to 8 and the zero is written at offset 8, so the appended
        ' character is replaced by the terminator and the path reaches Btrieve without it.
        Global.lybtrcom.Translate.Cmmn_WriteByte(lpszDataPtr, szDataLen - 2, 0)

        ' _pageBuffer is handed over here, so this same buffer must be used for every later call
        ' on the opened file. Operations through this object therefore depend on the Open having
        ' returned 0.
        stat = Global.lybtrcom.Func.BTRCALLID(0, _pageBuffer, szOwnerPtr, szOwnerLen, lpszDataPtr, 255, Mode, ClientId)

        ' Frees the owner buffer only when one was allocated. IntPtr.Zero was never obtained from
        ' AllocHGlobal.
        If szOwnerLen > 0 Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(szOwnerPtr)
        End If
        ' Both unmanaged buffers are released once the call has returned, because nothing outside
        ' this method keeps the pointers.
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpszDataPtr)

        btrOpen = stat
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, but the call goes through BTRCALL without a client
    ''' identifier.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim szDataPath As String
        Dim lpszDataPtr As System.IntPtr
        Dim szOwnerPtr As System.IntPtr
        Dim szDataLen As Short
        Dim szOwnerLen As Short
        Dim stat As Short

        szDataPath = pvDataPath & Global.lybtrcom.Translate.Cmmn_GetChar(32)
        szDataLen = System.Text.Encoding.Default.GetByteCount(szDataPath) + 1
        lpszDataPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataLen)

        If pvOwnerName.Trim().Length = 0 Then
            szOwnerLen = 0
            szOwnerPtr = IntPtr.Zero
        Else
            szOwnerLen = pvOwnerName.Length() + 1
            szOwnerPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szOwnerLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, szOwnerPtr, szOwnerLen - 1)
            Global.lybtrcom.Translate.Cmmn_WriteByte(szOwnerPtr, szOwnerLen - 1, 0)
        End If

        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(szDataPath), 0, lpszDataPtr, szDataLen - 1)
        Global.lybtrcom.Translate.Cmmn_WriteByte(lpszDataPtr, szDataLen - 2, 0)

        ' Operation 0 again, and the _pageBuffer filled here is the one the other methods rely on.
        stat = Global.lybtrcom.Func.BTRCALL(0, _pageBuffer, szOwnerPtr, szOwnerLen, lpszDataPtr, 255, Mode)

        If szOwnerLen > 0 Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(szOwnerPtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpszDataPtr)

        btrOpen = stat
    End Function

    ''' <summary>
    ''' Operation 1 is Close. No data or key buffer is needed, so zero pointers and lengths are
    ''' passed. The ClientId should match the one used to open the file.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        btrClose = Global.lybtrcom.Func.BTRCALLID(1, _pageBuffer, IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Closes through BTRCALL. After this, _pageBuffer no longer refers to an open file for further
    ''' calls.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        btrClose = Global.lybtrcom.Func.BTRCALL(1, _pageBuffer, IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Inserts the record currently held in the object's fields. StructtoDB is given the data
    ''' buffer before the call, so what it writes there is what Btrieve receives. On success with a
    ''' non-negative key number, the key value produced by the insert is copied back into the
    ''' fields.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        ' Every record operation in this class uses the same fixed data buffer length of 1118.
        ' StructtoDB and DBtoStruct work against buffers of this size.
        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        ' The key buffer is allocated at _keyBufferLength and is not filled in before an insert.
        ' It is used only to receive the key value from Btrieve.
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        ' The Try/Finally releases both buffers even if StructtoDB, the native call or KBtoVar
        ' throws.
        Try
            ' Fills the data buffer from the fields. This must happen before the call, because
            ' Btrieve reads the record image from this buffer.
            StructtoDB(lpDataBufferPtr)

            ' Operation 2 is Insert. Key_nr selects the key path whose value is returned in the
            ' key buffer.
            stat = Global.lybtrcom.Func.BTRCALLID(2, _pageBuffer, lpDataBufferPtr, szDataBufferLen, lpKeyBufferPtr, _keyBufferLength, Key_nr, ClientId)

            ' The key buffer is read back only after a zero status and only for a key number of 0
            ' or more. Otherwise the fields keep their key values and the buffer's contents are
            ' ignored.
            If Key_nr >= 0 AndAlso stat = 0 Then
                KBtoVar(lpKeyBufferPtr, Key_nr)
            End If
        Finally
            ' The key buffer is freed before the data buffer. Neither pointer leaves this method.
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)
        End Try

        btrInsert = stat
    End Function

    ''' <summary>
    ''' Same insert as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        Try
            StructtoDB(lpDataBufferPtr)

            ' Operation 2, with no client identifier.
            stat = Global.lybtrcom.Func.BTRCALL(2, _pageBuffer, lpDataBufferPtr, szDataBufferLen, lpKeyBufferPtr, _keyBufferLength, Key_nr)

            If Key_nr >= 0 AndAlso stat = 0 Then
                KBtoVar(lpKeyBufferPtr, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)
        End Try

        btrInsert = stat
    End Function

    ''' <summary>
    ''' Rewrites the current record, which is the one a prior read on the same _pageBuffer
    ''' positioned on, using the values now in the fields. It follows the same buffer steps as
    ''' insert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        Try
            ' The whole 1118-byte image is rebuilt from the fields, so every field goes back to
            ' the file, not just the changed ones.
            StructtoDB(lpDataBufferPtr)

            ' Operation 3 is Update. It acts on the record the position block currently points at,
            ' so a successful read has to come first.
            stat = Global.lybtrcom.Func.BTRCALLID(3, _pageBuffer, lpDataBufferPtr, szDataBufferLen, lpKeyBufferPtr, _keyBufferLength, Key_nr, ClientId)
            ' As with insert, key values are copied back into the fields only on status 0 with a
            ' non-negative key number.
            If Key_nr >= 0 AndAlso stat = 0 Then
                KBtoVar(lpKeyBufferPtr, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)
        End Try

        btrUpdate = stat
    End Function
    ''' <summary>
    ''' Update through BTRCALL, with no client identifier.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        Try
            StructtoDB(lpDataBufferPtr)

            stat = Global.lybtrcom.Func.BTRCALL(3, _pageBuffer, lpDataBufferPtr, szDataBufferLen, lpKeyBufferPtr, _keyBufferLength, Key_nr)
            If Key_nr >= 0 AndAlso stat = 0 Then
                KBtoVar(lpKeyBufferPtr, Key_nr)
            End If
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)
        End Try

        btrUpdate = stat
    End Function

    ''' <summary>
    ''' Operation 4 is Delete. It removes the record the position block is positioned on and sends
    ''' no data or key buffer.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        btrDelete = Global.lybtrcom.Func.BTRCALLID(4, _pageBuffer, IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Delete through BTRCALL. A read must already have positioned _pageBuffer on the target
    ''' record.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        btrDelete = Global.lybtrcom.Func.BTRCALL(4, _pageBuffer, IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Shortcut that reads by exact key with RecordLocks.NoRecordLock as the lock bias.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the record whose key on path Key_nr equals the key value held in the fields. On
    ''' success it loads the record and the found key into the fields. On a nonzero status the
    ''' fields are left as they were and the status is returned.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        ' The data length is passed by value, so DBtoStruct is always given 1118, not the number
        ' of bytes Btrieve actually returned.
        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        ' The key buffer must hold the largest key on any path, because the same _keyBufferLength
        ' is used for every Key_nr.
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        ' Puts the search value for Key_nr from the fields into the key buffer. Without this step,
        ' Btrieve would search on whatever bytes AllocHGlobal left there.
        VartoKB(lpKeyBufferPtr, Key_nr)
        ' The lock bias is added to the base operation code, which is 5 for Get Equal. For
        ' example, a bias whose value is 100 sends operation 105.
        stat = Global.lybtrcom.Func.BTRCALLID(5 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr, ClientId)
        ' Only a zero status means the buffers hold a valid record. On any other status, neither
        ' buffer is copied into the fields.
        If stat = 0 Then
            ' Loads the fields from the returned record image.
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            ' Copies the key buffer back into the fields after Btrieve has filled in the key of
            ' the found record.
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        ' The buffers are freed after the copies, because DBtoStruct and KBtoVar read from them.
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetEqual = stat
    End Function
    ''' <summary>
    ''' Get Equal through BTRCALL, with the same search-and-copy steps.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        ' Operation 5 plus the lock bias, with no client identifier.
        stat = Global.lybtrcom.Func.BTRCALL(5 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr)
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetEqual = stat
    End Function

#Region "GET with Key Buffer Option"
    ''' <summary>
    ''' Moves to the record after the current one along path Key_nr. VartoKB refills the key buffer
    ''' from the fields first, so the step is taken from the key value the fields now hold, and on
    ''' success the fields receive the new record and key.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        ' Operation 6 is Get Next, plus the lock bias.
        stat = Global.lybtrcom.Func.BTRCALLID(6 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr, ClientId)
        ' On end of file or any other nonzero status, the fields keep the previous record.
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetNext = stat
    End Function

    ''' <summary>
    ''' Get Next through BTRCALL, freshly building the key buffer from the fields on each call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        ' Operation 6 plus the lock bias, with no client identifier.
        stat = Global.lybtrcom.Func.BTRCALL(6 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr)
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetNext = stat
    End Function

    ''' <summary>
    ''' Get Next that lets the caller own the key buffer across calls. When KeyBuffer is zero, it is
    ''' allocated and seeded from the fields. When it is not zero, the caller's buffer is sent
    ''' exactly as it is. The fields' key values are never updated from the key buffer here: KBtoVar
    ''' is not called, and only the record is loaded.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short

        szDataBufferLen = 1118
        ' Only the data buffer is local, and it is the only buffer freed at the end.
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)

        ' If the Key Buffer provided is Nothing, allocate a new one, otherwise use the provided One (Compatibility)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' The new pointer is written back through the ByRef parameter, so a caller looping
            ' over records passes the same buffer in on each later call.
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
            ' Seeding happens only on this first call. Later calls rely on the key value Btrieve
            ' left in the buffer from the step before.
            VartoKB(KeyBuffer, Key_nr)
            stat = Global.lybtrcom.Func.BTRCALLID(6 + Lock_Bias, _
                                _pageBuffer, _
                                lpDataBufferPtr, _
                                szDataBufferLen, _
                                KeyBuffer, _
                                _keyBufferLength, _
                                Key_nr, ClientId)
            ' On success only the record is copied. The key value stays in KeyBuffer, which the
            ' caller can read.
            If stat = 0 Then
                DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            End If
            ' Caller must free KeyBuffer after use
        Else
            ' A non-zero KeyBuffer is passed through without VartoKB, so it must be at least
            ' _keyBufferLength bytes long and must hold the key from the previous operation on
            ' this position block.
            stat = Global.lybtrcom.Func.BTRCALLID(6 + Lock_Bias, _
                                _pageBuffer, _
                                lpDataBufferPtr, _
                                szDataBufferLen, _
                                KeyBuffer, _
                                _keyBufferLength, _
                                Key_nr, ClientId)
            ' A nonzero status leaves the fields unchanged. KeyBuffer stays allocated in both
            ' branches.
            If stat = 0 Then
                DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            End If
        End If
        ' KeyBuffer is not freed here in either branch.
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetNext = stat
    End Function
    ''' <summary>
    ''' Same caller-owned key buffer handling through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)

        ' If the Key Buffer provided is Nothing, allocate a new one, otherwise use the provided One (Compatibility)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            ' On the first call, the buffer is allocated, seeded by VartoKB and then sent.
            stat = Global.lybtrcom.Func.BTRCALL(6 + Lock_Bias, _
                                _pageBuffer, _
                                lpDataBufferPtr, _
                                szDataBufferLen, _
                                KeyBuffer, _
                                _keyBufferLength, _
                                Key_nr)
            If stat = 0 Then
                DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            End If
            ' Caller must free KeyBuffer after use
        Else
            ' Reuses the caller's buffer as it stands.
            stat = Global.lybtrcom.Func.BTRCALL(6 + Lock_Bias, _
                                _pageBuffer, _
                                lpDataBufferPtr, _
                                szDataBufferLen, _
                                KeyBuffer, _
                                _keyBufferLength, _
                                Key_nr)
            If stat = 0 Then
                DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetNext = stat
    End Function

    ''' <summary>
    ''' Caller-owned key buffer Get Next without a lock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
#End Region

#Region "GET without Key Buffer"
    ''' <summary>
    ''' Get Next without a lock, rebuilding the key buffer from the fields.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
#End Region

#Region "GET with Key Buffer Option"
    ''' <summary>
    ''' Mirror of Get Next that moves to the preceding record along Key_nr. The key buffer is built
    ''' from the fields, and on success the record and the key are copied back.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        ' Operation 7 is Get Previous, plus the lock bias.
        stat = Global.lybtrcom.Func.BTRCALLID(7 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr, ClientId)
        ' Copies back only after a zero status, so on a failure the fields still describe the
        ' earlier record.
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetPrevious = stat
    End Function

    ''' <summary>
    ''' Get Previous through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        stat = Global.lybtrcom.Func.BTRCALL(7 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr)
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetPrevious = stat
    End Function

    ''' <summary>
    ''' Caller-owned key buffer variant of Get Previous. It follows the same allocate-on-zero and
    ''' reuse-otherwise rules as the matching Get Next, and does not copy the key back into the
    ''' fields.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)

        ' If the Key Buffer provided is Nothing, allocate a new one, otherwise use the provided One (Compatibility)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' A newly allocated buffer reaches the caller through ByRef, and the caller is then
            ' responsible for it.
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            stat = Global.lybtrcom.Func.BTRCALLID(7 + Lock_Bias, _
                    _pageBuffer, lpDataBufferPtr, szDataBufferLen, KeyBuffer, _keyBufferLength, Key_nr, ClientId)
            If stat = 0 Then
                DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            End If
            ' Caller must free KeyBuffer after use
        Else
            ' The existing buffer goes unchanged to operation 7 plus the bias, continuing from the
            ' key it already holds.
            stat = Global.lybtrcom.Func.BTRCALLID(7 + Lock_Bias, _
                    _pageBuffer, lpDataBufferPtr, szDataBufferLen, KeyBuffer, _keyBufferLength, Key_nr, ClientId)
            If stat = 0 Then
                DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetPrevious = stat
    End Function
    ''' <summary>
    ''' Same variant through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)

        ' If the Key Buffer provided is Nothing, allocate a new one, otherwise use the provided One (Compatibility)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            stat = Global.lybtrcom.Func.BTRCALL(7 + Lock_Bias, _
                    _pageBuffer, lpDataBufferPtr, szDataBufferLen, KeyBuffer, _keyBufferLength, Key_nr)
            If stat = 0 Then
                DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            End If
            ' Caller must free KeyBuffer after use
        Else
            stat = Global.lybtrcom.Func.BTRCALL(7 + Lock_Bias, _
                    _pageBuffer, lpDataBufferPtr, szDataBufferLen, KeyBuffer, _keyBufferLength, Key_nr)
            If stat = 0 Then
                DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetPrevious = stat
    End Function

    ''' <summary>
    ''' Caller-owned key buffer Get Previous without a lock.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As System.IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
#End Region

#Region "GET without Key Buffer"
    ''' <summary>
    ''' Get Previous without a lock, building the key buffer from the fields.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
#End Region

    ''' <summary>
    ''' Shortcut for Get Greater without a lock.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Finds the first record whose key on path Key_nr is strictly greater than the key value in
    ''' the fields. On success the record and its key replace the field values.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        ' Operation 8 is Get Greater, plus the lock bias.
        stat = Global.lybtrcom.Func.BTRCALLID(8 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr, ClientId)
        ' A nonzero status, for example when no larger key exists, leaves the fields as they were.
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetGreater = stat
    End Function
    ''' <summary>
    ''' Get Greater through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        stat = Global.lybtrcom.Func.BTRCALL(8 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr)
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetGreater = stat
    End Function

    ''' <summary>
    ''' Shortcut for Get Greater Than Or Equal without a lock.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Like Get Greater, but a record whose key equals the search value also qualifies. The search
    ''' value comes from the fields through VartoKB.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        ' Operation 9 plus the lock bias.
        stat = Global.lybtrcom.Func.BTRCALLID(9 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr, ClientId)
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetGreaterThanOrEqual = stat
    End Function
    ''' <summary>
    ''' Get Greater Than Or Equal through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        stat = Global.lybtrcom.Func.BTRCALL(9 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr)
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetGreaterThanOrEqual = stat
    End Function

    ''' <summary>
    ''' Shortcut for Get Less Than without a lock.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the nearest record whose key on Key_nr is strictly below the value in the fields, and
    ''' loads it and its key on success.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        ' Operation 10 plus the lock bias.
        stat = Global.lybtrcom.Func.BTRCALLID(10 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr, ClientId)
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetLessThan = stat
    End Function
    ''' <summary>
    ''' Get Less Than through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        stat = Global.lybtrcom.Func.BTRCALL(10 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr)
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetLessThan = stat
    End Function

    ''' <summary>
    ''' Shortcut for Get Less Than Or Equal without a lock.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Like Get Less Than, but an equal key also qualifies.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        ' Operation 11 plus the lock bias.
        stat = Global.lybtrcom.Func.BTRCALLID(11 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr, ClientId)
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetLessThanOrEqual = stat
    End Function
    ''' <summary>
    ''' Get Less Than Or Equal through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(lpKeyBufferPtr, Key_nr)
        stat = Global.lybtrcom.Func.BTRCALL(11 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr)
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetLessThanOrEqual = stat
    End Function

    ''' <summary>
    ''' Shortcut for Get First without a lock.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Positions on the first record of path Key_nr and loads it and its key into the fields.
    ''' Unlike the other keyed reads, no search value is needed, so VartoKB is not called.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim stat As Short
        Dim lpDataBufferPtr As System.IntPtr
        Dim szDataBufferLen As Short
        Dim lpKeyBufferPtr As System.IntPtr

        szDataBufferLen = 1118
        lpDataBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(szDataBufferLen)
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)

        ' Operation 12 is Get First, plus the lock bias. The key buffer goes out uninitialized and
        ' is filled by Btrieve.
        stat = Global.lybtrcom.Func.BTRCALLID(12 + Lock_Bias, _
                            _pageBuffer, _
                            lpDataBufferPtr, _
                            szDataBufferLen, _
                            lpKeyBufferPtr, _
                            _keyBufferLength, _
                            Key_nr, ClientId)
        ' KBtoVar runs only after success, so the uninitialized key bytes are never copied into
        ' the fields.
        If stat = 0 Then
            DBtoStruct(lpDataBufferPtr, szDataBufferLen)
            KBtoVar(lpKeyBufferPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpDataBufferPtr)

        btrGetFirst = stat
    End Function

End Class

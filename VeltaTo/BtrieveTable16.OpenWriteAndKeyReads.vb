' Wraps the BTRCALL and BTRCALLID entry points for one table, turning each open, close, write and
' keyed read into a numbered operation against the instance's PositionBlock. Nearly every
' operation has a pair of overloads that do the same work: one calls BTRCALL and the other calls
' BTRCALLID with a caller-supplied ClientId. Writes pack the instance's fields into a 350-byte
' unmanaged data buffer with StructtoDB. Reads first fill a key buffer of KeyBufferLength bytes
' with VartoKB; then, only on status 0, they unpack the record with DBtoStruct and the returned
' key with KBtoVar. Because every call reuses the same PositionBlock, btrOpen must succeed before
' the others mean anything, and each method returns the raw status unchanged.
Imports System.Runtime.InteropServices

Partial Public Class BtrieveTable16

    ''' <summary>
    ''' Opens the file at pvDataPath with operation 0, passing the owner name as the data buffer and
    ''' the path as the key buffer. It builds null-terminated copies of both strings in unmanaged
    ''' memory, makes the call, frees what it allocated and returns the status; the Mode value
    ''' travels in the key-number slot.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short

        Dim nReturn As Short
        Dim pFileName As IntPtr
        Dim pOwner As IntPtr
        Dim nOwnerLen As Short
        Dim sFileName As String
        Dim nFileNamLen As Short
        Dim Tmp As String

        ' One extra character from Cmmn_GetChar(32) is appended, and the terminator written below
        ' lands on exactly that character's byte.
        sFileName = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        ' The length counts encoded bytes rather than characters, so multi-byte characters in the
        ' path still fit; the +1 reserves one more byte past the encoded text.
        nFileNamLen = CShort(System.Text.Encoding.Default.GetByteCount(sFileName) + 1)
        pFileName = Marshal.AllocHGlobal(nFileNamLen)
        ' A blank or whitespace-only owner name is sent as a null pointer with length 0, and the
        ' owner buffer is then neither allocated nor freed.
        If pvOwnerName.Trim().Length = 0 Then
            nOwnerLen = 0
            pOwner = IntPtr.Zero
        Else
            ' This length is based on the character count, not the encoded byte count, so the copy
            ' below assumes the owner name encodes to one byte per character.
            nOwnerLen = CShort(pvOwnerName.Length + 1)
            pOwner = Marshal.AllocHGlobal(nOwnerLen)
            Tmp = pvOwnerName
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(Tmp), 0, pOwner, nOwnerLen - 1)
            ' A zero byte at index Length terminates the owner string. For example, a 6-character
            ' owner gives nOwnerLen 7, six copied bytes at offsets 0 to 5, and the terminator at
            ' offset 6.
            lybtrcom.Translate.Cmmn_WriteByte(pOwner, nOwnerLen - 1, 0)
        End If
        ' Worked example: a 9-byte path plus the appended character gives 10 encoded bytes, so
        ' nFileNamLen is 11. Offsets 0 to 9 are copied, the zero goes to offset 9 and overwrites
        ' the appended character, and offset 10 is never written.
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(sFileName), 0, pFileName, nFileNamLen - 1)
        lybtrcom.Translate.Cmmn_WriteByte(pFileName, nFileNamLen - 2, 0)
        ' Operation code 0 is open. The path buffer is declared as 255 bytes even though only
        ' nFileNamLen bytes were allocated, and PositionBlock receives the file's position state
        ' that every later call depends on.
        nReturn = lybtrcom.Func.BTRCALLID(0, PositionBlock, pOwner, nOwnerLen, pFileName, 255, CShort(Mode), ClientId)
        ' The owner buffer exists only when nOwnerLen > 0, so this test mirrors the branch above.
        ' The two buffers are freed only after the call returns, with no Try/Finally around it.
        If nOwnerLen > 0 Then Marshal.FreeHGlobal(pOwner)
        Marshal.FreeHGlobal(pFileName)
        btrOpen = nReturn
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload above, but the open goes through BTRCALL, so no client
    ''' identifier accompanies the request.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

        Dim nReturn As Short
        Dim pFileName As IntPtr
        Dim pOwner As IntPtr
        Dim nOwnerLen As Short
        Dim sFileName As String
        Dim nFileNamLen As Short
        Dim Tmp As String

        sFileName = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        nFileNamLen = CShort(System.Text.Encoding.Default.GetByteCount(sFileName) + 1)
        pFileName = Marshal.AllocHGlobal(nFileNamLen)
        If pvOwnerName.Trim().Length = 0 Then
            nOwnerLen = 0
            pOwner = IntPtr.Zero
        Else
            nOwnerLen = CShort(pvOwnerName.Length + 1)
            pOwner = Marshal.AllocHGlobal(nOwnerLen)
            Tmp = pvOwnerName
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(Tmp), 0, pOwner, nOwnerLen - 1)
            lybtrcom.Translate.Cmmn_WriteByte(pOwner, nOwnerLen - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(sFileName), 0, pFileName, nFileNamLen - 1)
        lybtrcom.Translate.Cmmn_WriteByte(pFileName, nFileNamLen - 2, 0)
        ' Identical arguments to the ClientId variant minus the identifier: operation 0, owner in
        ' the data slot, path with a declared length of 255, and the mode as key number.
        nReturn = lybtrcom.Func.BTRCALL(0, PositionBlock, pOwner, nOwnerLen, pFileName, 255, CShort(Mode))
        If nOwnerLen > 0 Then Marshal.FreeHGlobal(pOwner)
        Marshal.FreeHGlobal(pFileName)
        btrOpen = nReturn
    End Function

    ''' <summary>
    ''' Closes the file tied to PositionBlock using operation 1; after this, the other methods on
    ''' this instance need a fresh btrOpen.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        Dim oNothing As IntPtr = Nothing
        ' Close needs no record or key, so both buffers are null pointers with length 0 and the
        ' key number is 0.
        btrClose = lybtrcom.Func.BTRCALLID(1, PositionBlock, oNothing, 0, IntPtr.Zero, 0, CShort(0), ClientId)
    End Function

    ''' <summary>
    ''' BTRCALL counterpart of the close above, with the same null buffers and zero lengths.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        Dim oNothing As IntPtr = Nothing
        btrClose = lybtrcom.Func.BTRCALL(1, PositionBlock, oNothing, 0, IntPtr.Zero, 0, CShort(0))
    End Function

    ''' <summary>
    ''' Inserts the instance's current field values as a new record with operation 2, then, when
    ''' Key_nr is non-negative and the status is 0, refreshes the key fields from what the call left
    ''' in the key buffer.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        ' Every data transfer in this class uses a fixed 350-byte record buffer, so StructtoDB and
        ' DBtoStruct must agree on a layout that fits in 350 bytes.
        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        ' The key buffer is allocated but never filled with VartoKB before an insert; only its
        ' contents after the call are read.
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        Try
            ' Packing happens inside the Try, so the Finally below still frees both buffers if
            ' StructtoDB throws.
            StructtoDB(pDataBuffer)
            nRet = lybtrcom.Func.BTRCALLID(2, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr, ClientId)
            ' A negative key number skips reading the key back, and so does any non-zero status;
            ' in those cases the key fields keep their earlier values.
            If Key_nr >= 0 Then
                If nRet = 0 Then
                    KBtoVar(pKeyBuffer, Key_nr)
                End If
            End If
        Finally
            ' Buffers are released in reverse order of allocation, whatever the status or
            ' exception.
            Marshal.FreeHGlobal(pKeyBuffer)
            Marshal.FreeHGlobal(pDataBuffer)
        End Try
        btrInsert = nRet
    End Function

    ''' <summary>
    ''' BTRCALL variant of insert, with the same 350-byte packing, key readback rule and Try/Finally
    ''' cleanup.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        Try
            StructtoDB(pDataBuffer)
            nRet = lybtrcom.Func.BTRCALL(2, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr)
            If Key_nr >= 0 Then
                If nRet = 0 Then
                    KBtoVar(pKeyBuffer, Key_nr)
                End If
            End If
        Finally
            Marshal.FreeHGlobal(pKeyBuffer)
            Marshal.FreeHGlobal(pDataBuffer)
        End Try
        btrInsert = nRet
    End Function

    ''' <summary>
    ''' Rewrites the record at the current position with operation 3, using the instance's fields as
    ''' the new content. Like insert, it reads the key back only on status 0 with a non-negative
    ''' Key_nr.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        Try
            ' The whole record image is rebuilt from the fields, so every field, not only the
            ' changed ones, must hold the intended value before btrUpdate is called.
            StructtoDB(pDataBuffer)
            nRet = lybtrcom.Func.BTRCALLID(3, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr, ClientId)
            If Key_nr >= 0 Then
                If nRet = 0 Then
                    KBtoVar(pKeyBuffer, Key_nr)
                End If
            End If
        Finally
            Marshal.FreeHGlobal(pKeyBuffer)
            Marshal.FreeHGlobal(pDataBuffer)
        End Try
        btrUpdate = nRet
    End Function

    ''' <summary>
    ''' BTRCALL counterpart of the update above, with identical buffer handling.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        Try
            StructtoDB(pDataBuffer)
            nRet = lybtrcom.Func.BTRCALL(3, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr)
            If Key_nr >= 0 Then
                If nRet = 0 Then
                    KBtoVar(pKeyBuffer, Key_nr)
                End If
            End If
        Finally
            Marshal.FreeHGlobal(pKeyBuffer)
            Marshal.FreeHGlobal(pDataBuffer)
        End Try
        btrUpdate = nRet
    End Function

    ''' <summary>
    ''' Deletes the record at the current position with operation 4. No data or key is passed, so a
    ''' prior read on this PositionBlock is what picks the record.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        Dim oNothing As IntPtr = Nothing
        btrDelete = lybtrcom.Func.BTRCALLID(4, PositionBlock, oNothing, 0, IntPtr.Zero, 0, CShort(0), ClientId)
    End Function

    ''' <summary>
    ''' BTRCALL variant of delete, with the same null buffers and zero lengths.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        Dim oNothing As IntPtr = Nothing
        btrDelete = lybtrcom.Func.BTRCALL(4, PositionBlock, oNothing, 0, IntPtr.Zero, 0, CShort(0))
    End Function

    ''' <summary>
    ''' Convenience overload that reads with RecordLocks.NoRecordLock and the given ClientId.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Convenience overload that reads with RecordLocks.NoRecordLock through the BTRCALL path.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the record whose key Key_nr equals the value currently held in the instance's key
    ''' fields. On status 0, both the record fields and the key fields are refreshed from the
    ''' buffers the call filled.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        ' VartoKB must run before the call, because the search value is taken from the key buffer
        ' it fills.
        VartoKB(pKeyBuffer, Key_nr)
        ' The lock bias is added to base code 5, so RecordLocks values act as offsets. For
        ' example, a bias of 100 would send operation 105, and NoRecordLock leaves the code at 5
        ' plus its own value.
        nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 5, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr, ClientId)
        ' On any non-zero status, such as no matching key, the instance's fields are left exactly
        ' as they were before the call.
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        ' Both buffers are freed on every status, but outside any Try block, so an exception from
        ' the call or from unpacking skips the frees.
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetEqual = nRet
    End Function

    ''' <summary>
    ''' BTRCALL counterpart of the locked get-equal: same key seeding, lock bias added to 5, and
    ''' unpacking only on success.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(pKeyBuffer, Key_nr)
        ' Same lock arithmetic as above, Lock_Bias + 5, without a client identifier.
        nRet = lybtrcom.Func.BTRCALL(Lock_Bias + 5, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetEqual = nRet
    End Function

    ''' <summary>
    ''' Moves to the next record in Key_nr order with base code 6 plus the lock bias. On status 0
    ''' the record and key fields are replaced with what was read.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        ' A fresh key buffer is seeded from the current key fields on every call, so stepping
        ' forward relies on the preceding read having left those fields at the current record's
        ' key.
        VartoKB(pKeyBuffer, Key_nr)
        nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 6, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr, ClientId)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetNext = nRet
    End Function

    ''' <summary>
    ''' BTRCALL variant of get-next with the same seeding, lock arithmetic (6 plus bias) and
    ''' unpacking rule.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(pKeyBuffer, Key_nr)
        nRet = lybtrcom.Func.BTRCALL(Lock_Bias + 6, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetNext = nRet
    End Function

    ''' <summary>
    ''' Unlocked get-next through BTRCALLID.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked get-next through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Get-next overload in which the caller keeps the key buffer between calls. Passing
    ''' IntPtr.Zero makes the method allocate and seed one, and that pointer is handed back through
    ''' the ByRef parameter.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pDataBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        ' A zero pointer marks the first call of a scan. Later calls pass the returned pointer so
        ' the key bytes left by the previous call are used directly, without being rebuilt from
        ' the fields.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' This method never frees this allocation, so the caller owns the returned pointer and
            ' must release it with Marshal.FreeHGlobal when the scan ends, even if the status is
            ' non-zero.
            KeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 6, PositionBlock, pDataBuffer, nDatLen, KeyBuffer, KeyBufferLength, Key_nr, ClientId)
            ' Unlike the overloads that allocate their own key buffer, these overloads do not call
            ' KBtoVar, so the instance's key fields are not updated; the returned key exists only
            ' in KeyBuffer.
            If nRet = 0 Then DBtoStruct(pDataBuffer, nDatLen)
        Else
            ' A caller-supplied buffer must be at least KeyBufferLength bytes, because that length
            ' is declared to the call.
            nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 6, PositionBlock, pDataBuffer, nDatLen, KeyBuffer, KeyBufferLength, Key_nr, ClientId)
            If nRet = 0 Then DBtoStruct(pDataBuffer, nDatLen)
        End If
        ' Only the data buffer is released here; KeyBuffer stays alive for the caller's next step.
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetNext = nRet
    End Function

    ''' <summary>
    ''' BTRCALL counterpart of the caller-owned-key get-next, with the same allocation-on-zero and
    ''' ownership rules.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim pDataBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        ' Same first-call test as above: a zero pointer means allocate, seed with VartoKB and
        ' return the new buffer through the ByRef parameter.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            nRet = lybtrcom.Func.BTRCALL(Lock_Bias + 6, PositionBlock, pDataBuffer, nDatLen, KeyBuffer, KeyBufferLength, Key_nr)
            If nRet = 0 Then DBtoStruct(pDataBuffer, nDatLen)
        Else
            nRet = lybtrcom.Func.BTRCALL(Lock_Bias + 6, PositionBlock, pDataBuffer, nDatLen, KeyBuffer, KeyBufferLength, Key_nr)
            If nRet = 0 Then DBtoStruct(pDataBuffer, nDatLen)
        End If
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetNext = nRet
    End Function


    ''' <summary>
    ''' Unlocked caller-owned-key get-next through BTRCALLID; the allocated buffer still comes back
    ''' through KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked caller-owned-key get-next through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Moves to the previous record in Key_nr order using base code 7 plus the lock bias, seeding
    ''' the key from the fields and refreshing the record and key fields on status 0.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(pKeyBuffer, Key_nr)
        ' For example, a bias of 200 would send operation 207; the other arguments match get-next.
        nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 7, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr, ClientId)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetPrevious = nRet
    End Function

    ''' <summary>
    ''' BTRCALL counterpart of get-previous with the same key seeding and success-only unpacking.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(pKeyBuffer, Key_nr)
        nRet = lybtrcom.Func.BTRCALL(Lock_Bias + 7, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetPrevious = nRet
    End Function

    ''' <summary>
    ''' Unlocked get-previous through BTRCALLID.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked get-previous through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Backward counterpart of the caller-owned-key get-next: it allocates and seeds KeyBuffer only
    ''' when it is IntPtr.Zero and never frees it.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pDataBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        ' When the pointer is non-zero, the key bytes left by the previous step are passed back
        ' unchanged, which is what lets repeated calls walk backwards.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 7, PositionBlock, pDataBuffer, nDatLen, KeyBuffer, KeyBufferLength, Key_nr, ClientId)
            ' Record fields are unpacked on success, but key fields are not, because KBtoVar is
            ' never called on the caller's buffer.
            If nRet = 0 Then DBtoStruct(pDataBuffer, nDatLen)
        Else
            nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 7, PositionBlock, pDataBuffer, nDatLen, KeyBuffer, KeyBufferLength, Key_nr, ClientId)
            If nRet = 0 Then DBtoStruct(pDataBuffer, nDatLen)
        End If
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetPrevious = nRet
    End Function

    ''' <summary>
    ''' BTRCALL version of the caller-owned-key get-previous; the caller frees KeyBuffer after the
    ''' last step.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim pDataBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            nRet = lybtrcom.Func.BTRCALL(Lock_Bias + 7, PositionBlock, pDataBuffer, nDatLen, KeyBuffer, KeyBufferLength, Key_nr)
            If nRet = 0 Then DBtoStruct(pDataBuffer, nDatLen)
        Else
            nRet = lybtrcom.Func.BTRCALL(Lock_Bias + 7, PositionBlock, pDataBuffer, nDatLen, KeyBuffer, KeyBufferLength, Key_nr)
            If nRet = 0 Then DBtoStruct(pDataBuffer, nDatLen)
        End If
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetPrevious = nRet
    End Function

    ''' <summary>
    ''' Unlocked caller-owned-key get-previous through BTRCALLID.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked caller-owned-key get-previous through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Unlocked get-greater through BTRCALLID.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked get-greater through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the first record whose Key_nr value is strictly above the value in the key fields,
    ''' using base code 8 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        ' The comparison value comes from the current key fields, so set them before calling. On
        ' success, KBtoVar replaces them with the key actually found.
        VartoKB(pKeyBuffer, Key_nr)
        nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 8, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr, ClientId)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetGreater = nRet
    End Function

    ''' <summary>
    ''' BTRCALL counterpart of get-greater; a non-zero status leaves every field untouched.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(pKeyBuffer, Key_nr)
        nRet = lybtrcom.Func.BTRCALL(Lock_Bias + 8, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetGreater = nRet
    End Function

    ''' <summary>
    ''' Unlocked greater-or-equal through BTRCALLID.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked greater-or-equal through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Like get-greater, but with base code 9, so a record whose key exactly matches the key fields
    ''' also qualifies.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(pKeyBuffer, Key_nr)
        ' With a bias of 0 this sends 9; with a bias of 100 it would send 109.
        nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 9, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr, ClientId)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetGreaterThanOrEqual = nRet
    End Function

    ''' <summary>
    ''' BTRCALL counterpart of greater-or-equal with identical buffer lifetime and unpacking.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(pKeyBuffer, Key_nr)
        nRet = lybtrcom.Func.BTRCALL(Lock_Bias + 9, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetGreaterThanOrEqual = nRet
    End Function

    ''' <summary>
    ''' Unlocked less-than through BTRCALLID.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked less-than through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the nearest record whose Key_nr value is strictly below the key fields, using base
    ''' code 10 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(pKeyBuffer, Key_nr)
        ' As in every read here, the data and key buffers are unpacked only when the status is
        ' exactly 0.
        nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 10, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr, ClientId)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetLessThan = nRet
    End Function

    ''' <summary>
    ''' BTRCALL counterpart of less-than.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(pKeyBuffer, Key_nr)
        nRet = lybtrcom.Func.BTRCALL(Lock_Bias + 10, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetLessThan = nRet
    End Function

    ''' <summary>
    ''' Unlocked less-or-equal through BTRCALLID.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked less-or-equal through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Like less-than, but with base code 11, so an exact match on the key fields is also accepted.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(pKeyBuffer, Key_nr)
        ' For example, a bias of 100 would send 111; the key must already be in the buffer through
        ' VartoKB.
        nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 11, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr, ClientId)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetLessThanOrEqual = nRet
    End Function

    ''' <summary>
    ''' BTRCALL counterpart of less-or-equal with the same seeding and success-only refresh.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(pKeyBuffer, Key_nr)
        nRet = lybtrcom.Func.BTRCALL(Lock_Bias + 11, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetLessThanOrEqual = nRet
    End Function

    ''' <summary>
    ''' Unlocked get-first through BTRCALLID.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked get-first through the single-argument path, which resolves to a BTRCALL-based
    ''' overload of btrGetFirst.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the lowest record in Key_nr order with base code 12 plus the lock bias. No search
    ''' value is needed, so the key fields are only written, from the key buffer, and never read.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pDataBuffer As IntPtr
        Dim pKeyBuffer As IntPtr
        Dim nDatLen As Short
        Dim nRet As Short

        nDatLen = 350
        pDataBuffer = Marshal.AllocHGlobal(nDatLen)
        pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
        ' The key buffer is passed without VartoKB, so its starting content is whatever
        ' AllocHGlobal returned. After a status-0 read, KBtoVar takes the key of the first record
        ' from it.
        nRet = lybtrcom.Func.BTRCALLID(Lock_Bias + 12, PositionBlock, pDataBuffer, nDatLen, pKeyBuffer, KeyBufferLength, Key_nr, ClientId)
        If nRet = 0 Then
            DBtoStruct(pDataBuffer, nDatLen)
            KBtoVar(pKeyBuffer, Key_nr)
        End If
        Marshal.FreeHGlobal(pKeyBuffer)
        Marshal.FreeHGlobal(pDataBuffer)
        btrGetFirst = nRet
    End Function

End Class

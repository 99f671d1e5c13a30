' Wraps Btrieve record operations for one file instance: opening, closing, inserting, updating,
' deleting and keyed reads. Each operation comes in two forms, one passing a client identifier
' through lyfunc.BTRCALLID and one calling lyfunc.BTRCALL without it. Every operation shares the
' instance's _positionBlock, so the file must be opened first, and reads set the current record
' that update, delete and the next/previous reads then act on. Record data moves through a
' 1200-byte unmanaged buffer, which StructtoDB fills before writes and DBtoStruct reads after
' successful reads. Key values move between the key variables and a _keyBufferLength buffer,
' through VartoKB before a call and KBtoVar after a successful one.
Option Strict Off
Option Explicit On

Imports lyTranslat = lybtrcom.Translate
Imports lyfunc = lybtrcom.Func
Imports lybtrcom.Globals

Partial Public Class BtrieveFile3
    ''' <summary>
    ''' opens the file. If succeeded it gives back 0 otherwise
    ''' an error code.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short

        Dim lServer As String
        ' The character appended from Cmmn_GetChar(32) is later overwritten by the zero terminator
        ' written at offset lServerLen - 2, so the string handed to the engine ends right after
        ' pvDataPath.
        lServer = pvDataPath & lyTranslat.Cmmn_GetChar(32)

        Dim lpDB As IntPtr
        Dim lServerLen As Short
        ' The size is the encoded byte count of the path plus the appended character, plus one.
        ' For a 10-byte path this gives 10 + 1 + 1 = 12 bytes.
        lServerLen = System.Text.Encoding.Default.GetByteCount(lServer) + 1
        lpDB = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lServerLen))

        Dim lpOwner As IntPtr
        Dim lOwnerLen As Short

        ' An owner name made only of blanks counts as no owner. No buffer is allocated, a zero
        ' pointer and length 0 are sent, and the free after the call is skipped because lOwnerLen
        ' stays 0.
        If pvOwnerName.Trim.Length = 0 Then
            lOwnerLen = 0
            lpOwner = IntPtr.Zero
        Else
            ' The length comes from the character count of pvOwnerName plus one byte for the
            ' terminator. For owner "abc" it is 4: bytes 0 to 2 hold the name and byte 3 gets the
            ' zero written just below.
            lOwnerLen = pvOwnerName.Length + 1
            lpOwner = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lOwnerLen))
            Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lpOwner, lOwnerLen - 1)
            lyTranslat.Cmmn_WriteByte(lpOwner, lOwnerLen - 1, CByte(0))
        End If

        ' Copies lServerLen - 1 encoded bytes, which is the whole path plus the appended character
        ' (11 bytes in the 10-byte example), into offsets 0 to lServerLen - 2.
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(lServer), 0, lpDB, lServerLen - 1)
        ' Writes zero at offset lServerLen - 2 (offset 10 in the example), replacing the appended
        ' character so the path ends there.
        lyTranslat.Cmmn_WriteByte(lpDB, lServerLen - 2, CByte(0))

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)

        btrOpen = lyfunc.BTRCALLID(B_OPEN, _positionBlock, lpOwner, lOwnerLen, lpDB, 255, Mode, ClientId)
        ' The owner buffer exists only when lOwnerLen > 0, the same test that decided whether it
        ' was allocated, so this free runs exactly when an allocation was made.
        If lOwnerLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(lpOwner)

        ' The path buffer is released after the call. The status already assigned to btrOpen is
        ' returned unchanged, 0 meaning the file is open and _positionBlock is ready for the other
        ' methods.
        Runtime.InteropServices.Marshal.FreeHGlobal(lpDB)
    End Function
    ''' <summary>
    ''' opens the file. If succeeded it gives back 0 otherwise
    ''' an error code.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

        ' Builds the same path and owner buffers as the ClientId overload above. Only the final
        ' call differs: it goes through BTRCALL with no client identifier.
        Dim lServer As String
        lServer = pvDataPath & lyTranslat.Cmmn_GetChar(32)

        Dim lpDB As IntPtr
        Dim lServerLen As Short
        lServerLen = System.Text.Encoding.Default.GetByteCount(lServer) + 1
        lpDB = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lServerLen))

        Dim lpOwner As IntPtr
        Dim lOwnerLen As Short

        If pvOwnerName.Trim.Length = 0 Then
            lOwnerLen = 0
            lpOwner = IntPtr.Zero
        Else
            lOwnerLen = pvOwnerName.Length + 1
            lpOwner = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lOwnerLen))
            Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lpOwner, lOwnerLen - 1)
            lyTranslat.Cmmn_WriteByte(lpOwner, lOwnerLen - 1, CByte(0))
        End If

        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(lServer), 0, lpDB, lServerLen - 1)
        lyTranslat.Cmmn_WriteByte(lpDB, lServerLen - 2, CByte(0))

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        btrOpen = lyfunc.BTRCALL(B_OPEN, _positionBlock, lpOwner, lOwnerLen, lpDB, 255, Mode)
        ' The owner buffer is freed only when it was allocated, that is, when a non-blank owner
        ' name was given.
        If lOwnerLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(lpOwner)

        Runtime.InteropServices.Marshal.FreeHGlobal(lpDB)
    End Function
    ''' <summary>
    ''' closes the file. If succeeded it gives back 0 otherwise
    ''' an error code.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber, ClientID)
        btrClose = lyfunc.BTRCALLID(B_CLOSE, _positionBlock, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' closes the file. If succeeded it gives back 0 otherwise
    ''' an error code.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        btrClose = lyfunc.BTRCALL(B_CLOSE, _positionBlock, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Inserts the record held in this instance. StructtoDB fills a fixed 1200-byte data buffer,
    ''' the engine is called with B_INSERT for key Key_nr, and on success the resulting key is read
    ''' back into the key variables. The caller's ClientId is passed through BTRCALLID.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim lData As IntPtr
        ' The data length is always 1200 whatever the record's real size, and the same value is
        ' sent as dataLen, so any record layout written by StructtoDB has to fit in 1200 bytes.
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        ' The key buffer is not filled before an insert. Its contents matter only after a
        ' successful call, when KBtoVar reads them.
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' The Finally block releases both unmanaged buffers even if StructtoDB or the engine call
        ' throws.
        Try
            ' Record to be added to data record
            StructtoDB(lData)

            'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
            Dim ret As Short
            ' The status is kept in ret so that the key readback below can depend on it before it
            ' becomes the return value.
            ret = lyfunc.BTRCALLID(B_INSERT, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr, ClientId)

            ' A negative key number or any non-zero status skips the readback, so the key
            ' variables keep their previous values in either case.
            If Key_nr >= 0 AndAlso ret = 0 Then KBtoVar(lk, Key_nr)

            btrInsert = ret
        Finally
            ' The key buffer and the data buffer are both owned by this method and never leave it.
            Runtime.InteropServices.Marshal.FreeHGlobal(lk)
            Runtime.InteropServices.Marshal.FreeHGlobal(lData)
        End Try


    End Function
    ''' <summary>
    ''' The same steps as the ClientId insert, calling BTRCALL instead of BTRCALLID.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short

        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        Try
            ' Record to be added to data record
            StructtoDB(lData)

            'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
            Dim ret As Short
            ret = lyfunc.BTRCALL(B_INSERT, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr)

            If Key_nr >= 0 AndAlso ret = 0 Then KBtoVar(lk, Key_nr)

            btrInsert = ret
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(lk)
            Runtime.InteropServices.Marshal.FreeHGlobal(lData)
        End Try


    End Function
    ''' <summary>
    ''' Writes the instance's current field values over a record, using the same buffers and
    ''' readback rules as btrInsert but with B_UPDATE. The record affected is the one the shared
    ''' _positionBlock points at, so a successful read on this instance has to come first.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        Try
            ' Record to be added to data record
            StructtoDB(lData)

            'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
            Dim ret As Short
            ' On a zero status with a non-negative Key_nr, the key variables are refreshed from
            ' the key buffer. Otherwise they are left as they were.
            ret = lyfunc.BTRCALLID(B_UPDATE, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr, ClientId)

            If Key_nr >= 0 AndAlso ret = 0 Then KBtoVar(lk, Key_nr)

            btrUpdate = ret
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(lk)
            Runtime.InteropServices.Marshal.FreeHGlobal(lData)
        End Try


    End Function
    ''' <summary>
    ''' The same update without a client identifier, calling BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short

        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        Try
            ' Record to be added to data record
            StructtoDB(lData)

            'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
            Dim ret As Short
            ret = lyfunc.BTRCALL(B_UPDATE, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr)

            If Key_nr >= 0 AndAlso ret = 0 Then KBtoVar(lk, Key_nr)

            btrUpdate = ret
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(lk)
            Runtime.InteropServices.Marshal.FreeHGlobal(lData)
        End Try


    End Function
    ''' <summary>
    ''' Deletes the data record
    ''' </summary>
    ''' <returns>Gives back 0 if succeeded otherwise an error number</returns>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        'lyfunc.BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        btrDelete = lyfunc.BTRCALLID(B_DELETE, _positionBlock, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Deletes the data record
    ''' </summary>
    ''' <returns>Gives back 0 if succeeded otherwise an error number</returns>
    Public Overridable Function btrDelete() As Short
        'lyfunc.BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        btrDelete = lyfunc.BTRCALL(B_DELETE, _positionBlock, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    '''Gets equal
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Passes RecordLocks.NoRecordLock as the bias, so this form never chooses a locking
        ' variant itself.
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    '''Gets equal
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        ' Forwards to the lock-bias overload with NoRecordLock and no client identifier.
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    '''Gets equal
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        ' Reads the record whose Key_nr value equals the value now in the key variables. VartoKB
        ' builds the search key, the engine is called with B_GetEqual plus the lock bias, and on
        ' success DBtoStruct and KBtoVar load the record and key back into the instance.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ' The lock bias is added arithmetically to the operation code, so the RecordLocks value
        ' passed in decides which variant of the equal-read the engine performs.
        ret = lyfunc.BTRCALLID(B_GetEqual + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr, ClientId)

        ' On a non-zero status neither the record fields nor the key variables are touched.
        ' Callers must check the returned code before trusting them.
        If ret = 0 Then
            ' lDatalen is passed as it stands after the engine call, so DBtoStruct receives
            ' whatever length value the call left in it.
            DBtoStruct(lData, lDatalen)
            KBtoVar(lk, Key_nr)

        End If
        ' The buffers are released only after DBtoStruct and KBtoVar have read from them.
        Runtime.InteropServices.Marshal.FreeHGlobal(lk)

        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetEqual = ret

    End Function
    ''' <summary>
    '''Gets equal
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        ' The same equal-read as above, going through BTRCALL without a client identifier.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ret = lyfunc.BTRCALL(B_GetEqual + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            KBtoVar(lk, Key_nr)

        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(lk)

        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetEqual = ret

    End Function

    ''' <summary>
    '''Gets next
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        ' Reads the next record along Key_nr from the current position. VartoKB first copies the
        ' key variables into the key buffer, so those variables must still hold the current
        ' record's key, as a prior successful read leaves them through KBtoVar.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ' On success KBtoVar moves the key variables to the new record, so repeated calls walk
        ' forward. For example, after a read leaves key A, this call sends A and returns B; the
        ' next call sends B and returns C.
        ret = lyfunc.BTRCALLID(B_GetNext + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr, ClientId)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            KBtoVar(lk, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetNext = ret

    End Function

    ''' <summary>
    ''' The same next-read without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ret = lyfunc.BTRCALL(B_GetNext + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            KBtoVar(lk, Key_nr)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetNext = ret

    End Function

    ''' <summary>
    '''Gets next
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        ' Forwards with NoRecordLock, keeping the client identifier.
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    ''' <summary>
    '''Gets next
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short

        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' This form lets the caller keep the key buffer between calls. A zero KeyBuffer makes the
    ''' method allocate one of _keyBufferLength bytes, seed it from the key variables and return the
    ''' pointer through the ByRef parameter.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ' On the first call KeyBuffer is IntPtr.Zero, so a buffer is created and seeded. On later
        ' calls the caller passes back the returned pointer, and the engine works on whatever the
        ' previous call left in it.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' This allocation is handed back to the caller and never freed here, even when the
            ' engine call fails. The caller owns it and must release it with Marshal.FreeHGlobal
            ' after the last call.
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

            ' Fill up key with 'search' value(s)
            VartoKB(KeyBuffer, Key_nr)

            ret = lyfunc.BTRCALLID(B_GetNext + Lock_Bias, _positionBlock, lData, lDatalen, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

            ' KBtoVar is not called in this form, so the key variables keep their old values and
            ' the current key exists only in KeyBuffer.
            If ret = 0 Then
                DBtoStruct(lData, lDatalen)
            End If

        Else
            ' The caller's buffer is reused without VartoKB, so changes to the key variables
            ' between calls do not affect this read.
            ret = lyfunc.BTRCALLID(B_GetNext + Lock_Bias, _positionBlock, lData, lDatalen, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

            If ret = 0 Then
                DBtoStruct(lData, lDatalen)
            End If
        End If

        ' Only the data buffer is freed; KeyBuffer stays alive for the next call.
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetNext = ret

    End Function
    ''' <summary>
    ''' The same caller-held key buffer form without a client identifier, with the same ownership of
    ''' KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

            ' Fill up key with 'search' value(s)
            VartoKB(KeyBuffer, Key_nr)

            ret = lyfunc.BTRCALL(B_GetNext + Lock_Bias, _positionBlock, lData, lDatalen, KeyBuffer, _keyBufferLength, Key_nr)

            If ret = 0 Then
                DBtoStruct(lData, lDatalen)
            End If

        Else
            ' The reuse path sends the existing buffer unchanged, the same as the ClientId
            ' overload.
            ret = lyfunc.BTRCALL(B_GetNext + Lock_Bias, _positionBlock, lData, lDatalen, KeyBuffer, _keyBufferLength, Key_nr)

            If ret = 0 Then
                DBtoStruct(lData, lDatalen)
            End If
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetNext = ret

    End Function

    ''' <summary>
    ''' KeyBuffer is passed ByRef again, so a buffer allocated by the called overload still reaches
    ''' the original caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short

        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function
    ''' <summary>
    ''' Forwards with NoRecordLock. Any allocation lands in the caller's KeyBuffer, which the caller
    ''' then owns.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short

        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    '''Gets previous
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        ' Mirrors btrGetNext but moves backward along Key_nr. The search key is rebuilt from the
        ' key variables before B_GetPrevious plus the lock bias, and on success the record and key
        ' are loaded back so the next call steps back again.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)

        Dim ret As Short
        ' The lock bias is added to B_GetPrevious, in the same way as for the other reads.
        ret = lyfunc.BTRCALLID(B_GetPrevious + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr, ClientId)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            ' Refreshing the key variables here is what lets a following call continue from this
            ' record.
            KBtoVar(lk, Key_nr)

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetPrevious = ret

    End Function
    ''' <summary>
    ''' The same previous-read without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)

        Dim ret As Short
        ret = lyfunc.BTRCALL(B_GetPrevious + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            KBtoVar(lk, Key_nr)

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetPrevious = ret

    End Function
    ''' <summary>
    '''Gets previous
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        ' Forwards with NoRecordLock, keeping the client identifier.
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    ''' <summary>
    '''Gets previous
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Follows the same rules as the KeyBuffer form of btrGetNext. A zero pointer is replaced by a
    ''' freshly seeded allocation that the caller must free, an existing pointer is reused as is,
    ''' and the key variables are not updated on success.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)

        Dim ret As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' The allocation is returned through KeyBuffer and outlives this call, whatever the
            ' status.
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

            ' Fill up key with 'search' value(s)
            VartoKB(KeyBuffer, Key_nr)

            ret = lyfunc.BTRCALLID(B_GetPrevious + Lock_Bias, _positionBlock, lData, lDatalen, KeyBuffer, _keyBufferLength, Key_nr, ClientId)
            If ret = 0 Then
                DBtoStruct(lData, lDatalen)
            End If

        Else
            ret = lyfunc.BTRCALLID(B_GetPrevious + Lock_Bias, _positionBlock, lData, lDatalen, KeyBuffer, _keyBufferLength, Key_nr, ClientId)
            If ret = 0 Then
                DBtoStruct(lData, lDatalen)
            End If
        End If

        ' Only the data buffer is released; the key buffer belongs to the caller.
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetPrevious = ret

    End Function
    ''' <summary>
    ''' The same caller-held key buffer behaviour, calling BTRCALL without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)

        Dim ret As Short
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

            ' Fill up key with 'search' value(s)
            VartoKB(KeyBuffer, Key_nr)

            ret = lyfunc.BTRCALL(B_GetPrevious + Lock_Bias, _positionBlock, lData, lDatalen, KeyBuffer, _keyBufferLength, Key_nr)
            If ret = 0 Then
                DBtoStruct(lData, lDatalen)
            End If

        Else
            ret = lyfunc.BTRCALL(B_GetPrevious + Lock_Bias, _positionBlock, lData, lDatalen, KeyBuffer, _keyBufferLength, Key_nr)
            If ret = 0 Then
                DBtoStruct(lData, lDatalen)
            End If
        End If

        ' KeyBuffer is left allocated for further calls.
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetPrevious = ret

    End Function

    ''' <summary>
    ''' KeyBuffer is forwarded ByRef, so a buffer created further down is still returned to the
    ''' caller.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function
    ''' <summary>
    ''' Forwards with NoRecordLock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    '''Gets greater
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Forwards with NoRecordLock, keeping the client identifier.
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    '''Gets greater
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    '''Gets greater
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        ' Finds the first record whose Key_nr value is strictly greater than the search key built
        ' by VartoKB. For example, with keys 10, 20 and 30, search key 20 yields 30, while search
        ' key 30 gives a non-zero status and leaves the fields unchanged.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ' The lock bias is added to B_GetGreater to choose the locking variant.
        ret = lyfunc.BTRCALLID(B_GetGreater + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr, ClientId)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            ' The key variables then hold the found record's key, not the search value, so a
            ' following btrGetNext continues from there.
            KBtoVar(lk, Key_nr)

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetGreater = ret

    End Function

    ''' <summary>
    '''Gets greater
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        ' The same greater-read without a client identifier.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ret = lyfunc.BTRCALL(B_GetGreater + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            KBtoVar(lk, Key_nr)

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetGreater = ret

    End Function

    ''' <summary>
    '''Gets greater than or equal
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        ' Forwards with NoRecordLock, keeping the client identifier.
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function
    ''' <summary>
    '''Gets greater than or equal
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short

        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function


    ''' <summary>
    '''Gets greater than or equal
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        ' Works like btrGetGreater but also accepts an exact match. Over keys 10, 20 and 30,
        ' search key 20 yields 20 and search key 25 yields 30.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ' The lock bias is added to B_GetGreaterThanOrEqual.
        ret = lyfunc.BTRCALLID(B_GetGreaterThanOrEqual + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr, ClientId)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            ' The key variables are overwritten with the key actually found, which may differ from
            ' the search value.
            KBtoVar(lk, Key_nr)

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetGreaterThanOrEqual = ret

    End Function

    ''' <summary>
    '''Gets greater than or equal
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        ' The same greater-or-equal read without a client identifier.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ret = lyfunc.BTRCALL(B_GetGreaterThanOrEqual + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            KBtoVar(lk, Key_nr)

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetGreaterThanOrEqual = ret

    End Function


    ''' <summary>
    '''Gets less than
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Forwards with NoRecordLock, keeping the client identifier.
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    '''Gets less than
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    '''Gets less than
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        ' Finds the last record whose Key_nr value is strictly below the search key. Over keys 10,
        ' 20 and 30, search key 20 yields 10, and search key 10 gives a non-zero status with the
        ' fields untouched.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ' The lock bias is added to B_GetLessThan.
        ret = lyfunc.BTRCALLID(B_GetLessThan + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr, ClientId)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            KBtoVar(lk, Key_nr)

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetLessThan = ret

    End Function

    ''' <summary>
    '''Gets less than
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        ' The same less-than read without a client identifier.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)

        Dim ret As Short
        ret = lyfunc.BTRCALL(B_GetLessThan + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            KBtoVar(lk, Key_nr)

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetLessThan = ret

    End Function

    ''' <summary>
    '''Gets less than or equal
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Forwards with NoRecordLock, keeping the client identifier.
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    '''Gets less than or equal
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    '''Gets less than or equal
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        ' Works like btrGetLessThan but also accepts an exact match. Over keys 10, 20 and 30,
        ' search key 20 yields 20 and search key 25 yields 20.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ret = lyfunc.BTRCALLID(B_GetLessThanOrEqual + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr, ClientId)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            ' As with the other reads, the key variables now hold the found key, ready for a
            ' following next or previous read.
            KBtoVar(lk, Key_nr)

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetLessThanOrEqual = ret

    End Function
    ''' <summary>
    '''Gets less than or equal
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        ' The same less-or-equal read without a client identifier.
        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        ' Fill up key with 'search' value(s)
        VartoKB(lk, Key_nr)

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ret = lyfunc.BTRCALL(B_GetLessThanOrEqual + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            KBtoVar(lk, Key_nr)

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        btrGetLessThanOrEqual = ret

    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, keeping the client identifier.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short

        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)

    End Function
    ''' <summary>
    ''' Reads the record with the lowest Key_nr value. VartoKB is not called because the key buffer
    ''' serves only as output here. On success KBtoVar fills the key variables with that first key,
    ''' which a following btrGetNext then sends as its starting point.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim lData As IntPtr
        Dim lDatalen As Short = &H4B0S '1200

        lData = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lDatalen))

        Dim lk As IntPtr
        lk = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(_keyBufferLength))

        'BTRCALL(Operation, POS, Data, dataLen, Key, KeyBufferLen, KeyNumber)
        Dim ret As Short
        ' The lock bias is added to B_GetFirst, and the key buffer is passed with its unset
        ' contents.
        ret = lyfunc.BTRCALLID(B_GetFirst + Lock_Bias, _positionBlock, lData, lDatalen, lk, _keyBufferLength, Key_nr, ClientId)

        If ret = 0 Then
            DBtoStruct(lData, lDatalen)
            KBtoVar(lk, Key_nr)

        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(lk)
        Runtime.InteropServices.Marshal.FreeHGlobal(lData)

        ' The status is returned unchanged; a non-zero value leaves the record fields and key
        ' variables as they were.
        btrGetFirst = ret
    End Function
End Class

' Wraps single record-manager operations on one table as instance methods: opening and closing the
' file, inserting, updating and deleting a record, and keyed reads (equal, next, previous,
' greater, less, first). Every call goes through lybtrcom.Func with this object's PositionBlock,
' so the file must be opened first, and the position that block holds after one call carries into
' the next. Data moves through unmanaged buffers. StructtoDB fills the data buffer before writes
' and VartoKB fills the key buffer before most keyed reads; on a zero status, DBtoStruct and
' KBtoVar copy the results back into the object. Each operation comes in two forms, one passing a
' client id to BTRCALLID and a legacy one calling BTRCALL, and the shorter overloads default the
' lock to RecordLocks.NoRecordLock.
Imports lybtrcom

Partial Public Class BtrieveTable10

    ''' <summary>
    ''' Opens the file named by pvDataPath through BTRCALLID under the given client id and returns
    ''' the status code unchanged. Every method in this class treats zero as the only success value.
    ''' Mode travels in the key-number slot as a Short, and both unmanaged buffers are released
    ''' before returning.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short

        Dim pDatei As IntPtr     'Zeiger auf Dateiname
        Dim pOwner As IntPtr     'Zeiger auf Ownername
        Dim KBL_Dat As Short     'Länge alloziierter Speicher für Daten
        Dim OwnerLen As Short    'Länge alloziierter Speicher für Ownername
        Dim x As Short
        Dim temp As String

        ' One extra character is appended before encoding, and the terminator write below lands on
        ' its last byte, so the path bytes before it stay intact. If that character encodes to one
        ' byte, a path of "C:\a.dat" encodes to 9 bytes and KBL_Dat is 10. Bytes 0 to 8 are copied
        ' and byte 8 becomes zero.
        temp = Me.pvDataPath & Translate.Cmmn_GetChar(32)
        ' The byte count plus one must fit in a Short. An encoded length above 32766 makes CShort
        ' throw OverflowException before anything is allocated.
        KBL_Dat = CShort(System.Text.Encoding.Default.GetByteCount(temp) + 1)
        pDatei = System.Runtime.InteropServices.Marshal.AllocHGlobal(KBL_Dat)

        ' Only an empty or all-whitespace owner counts as no owner. In that case the pointer stays
        ' zero and the length zero, and that zero length also tells the cleanup below to skip the
        ' free. A non-blank name is sent untrimmed, surrounding spaces included.
        If Me.pvOwnerName.Trim.Length = 0 Then
            OwnerLen = 0
            pOwner = IntPtr.Zero
        Else
            ' The length is the character count plus one for the terminator. For "abc", OwnerLen
            ' is 4, three bytes are copied and index 3 is set to zero.
            OwnerLen = Me.pvOwnerName.Length + 1
            pOwner = System.Runtime.InteropServices.Marshal.AllocHGlobal(OwnerLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, pOwner, OwnerLen - 1)
            Translate.Cmmn_WriteByte(pOwner, OwnerLen - 1, CType(0, Byte))
        End If

        ' The copy count is the byte count of the encoded path, so a multibyte
        ' Encoding.Default still sends the whole path.
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(temp), 0, pDatei, KBL_Dat - 1)
        Translate.Cmmn_WriteByte(pDatei, KBL_Dat - 2, CType(0, Byte))

        ' The owner buffer goes in the data-buffer slot and the path in the key-buffer slot. The
        ' status is held in x so that both buffers can be freed before it is returned.
        x = lybtrcom.Func.BTRCALLID(BtrvOperationCodes.Open, Me.PositionBlock, pOwner, OwnerLen, pDatei, 255, CType(Mode, Short), ClientId)

        ' Guarded by OwnerLen because pOwner was allocated only for a non-blank owner name.
        If OwnerLen > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwner)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatei)
        Return x

    End Function

    ''' <summary>
    ''' Legacy form of the open above. It uses the same path and owner buffers and the same cleanup,
    ''' but calls BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

        'Legacy Methode
        Dim pDatei As IntPtr     'Zeiger auf Dateiname
        Dim pOwner As IntPtr     'Zeiger auf Ownername
        Dim KBL_Dat As Short     'Länge alloziierter Speicher für Daten
        Dim OwnerLen As Short    'Länge alloziierter Speicher für Ownername
        Dim x As Short
        Dim temp As String

        ' Same appended character and terminator placement as in the client-id overload, so both
        ' opens send identical path bytes.
        temp = Me.pvDataPath & Translate.Cmmn_GetChar(32)
        KBL_Dat = CShort(System.Text.Encoding.Default.GetByteCount(temp) + 1)
        pDatei = System.Runtime.InteropServices.Marshal.AllocHGlobal(KBL_Dat)

        If Me.pvOwnerName.Trim.Length = 0 Then
            OwnerLen = 0
            pOwner = IntPtr.Zero
        Else
            OwnerLen = Me.pvOwnerName.Length + 1
            pOwner = System.Runtime.InteropServices.Marshal.AllocHGlobal(OwnerLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, pOwner, OwnerLen - 1)
            Translate.Cmmn_WriteByte(pOwner, OwnerLen - 1, CType(0, Byte))
        End If

        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(temp), 0, pDatei, KBL_Dat - 1)
        Translate.Cmmn_WriteByte(pDatei, KBL_Dat - 2, CType(0, Byte))

        ' Mode is again cast to Short and passed where the key number goes.
        x = lybtrcom.Func.BTRCALL(BtrvOperationCodes.Open, Me.PositionBlock, pOwner, OwnerLen, pDatei, 255, CType(Mode, Short))

        If OwnerLen > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwner)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pDatei)
        Return x

    End Function

    ''' <summary>
    ''' Close sends no data or key: both buffers are IntPtr.Zero with zero lengths and key number
    ''' zero, so only PositionBlock identifies the file. The status is returned as is.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short

        Return lybtrcom.Func.BTRCALLID(BtrvOperationCodes.Close, Me.PositionBlock, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same zero buffers and lengths as the client-id close, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClose() As Short

        'Legacy Methode
        Return lybtrcom.Func.BTRCALL(BtrvOperationCodes.Close, Me.PositionBlock, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Writes the object's current values as a new record. StructtoDB serialises them into a
    ''' 750-byte data buffer, and the insert is issued with a freshly allocated key buffer. On
    ''' success with a non-negative Key_nr, KBtoVar copies the key in that buffer back into the
    ''' object. VartoKB is not called here, so the key buffer is only read after the call.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short    'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        'Key-Puffer einmalig allozieren
        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)

        ' Must run before the call, since the data buffer starts out as raw unmanaged memory and
        ' the insert sends whatever it holds.
        StructtoDB(Datenpuffer)
        x = lybtrcom.Func.BTRCALLID(BtrvOperationCodes.Insert, Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr, ClientId)

        ' A negative Key_nr skips the read-back. A non-zero status leaves the object's key
        ' variables as they were.
        If Key_nr >= 0 AndAlso x = 0 Then
            KBtoVar(Key_Puffer, Key_nr)
        End If

        ' Both buffers are released whatever the status was, once the call has returned.
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Legacy counterpart of the insert above. Buffer sizes, the StructtoDB step and the
    ''' conditional KBtoVar read-back are the same, but it calls BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short

        'Legacy Methode

        Dim Datenpuffer As IntPtr
        Dim DBL As Short    'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        'Key-Puffer einmalig allozieren
        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)

        StructtoDB(Datenpuffer)
        x = lybtrcom.Func.BTRCALL(BtrvOperationCodes.Insert, Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr)

        If Key_nr >= 0 AndAlso x = 0 Then
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Rewrites a record with the object's values, following the same sequence as btrInsert but
    ''' with the Update code. The record affected is decided by what PositionBlock holds from
    ''' earlier calls. When Key_nr is non-negative and the status is zero, Key_nr also selects which
    ''' key KBtoVar reads back.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short    'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        'Key-Puffer einmalig allozieren
        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)

        ' The data buffer is filled from the object before the call; only the key buffer is read
        ' afterwards.
        StructtoDB(Datenpuffer)
        x = lybtrcom.Func.BTRCALLID(BtrvOperationCodes.Update, Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr, ClientId)

        If Key_nr >= 0 AndAlso x = 0 Then
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Legacy counterpart of the update above, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short

        'Legacy Methode

        Dim Datenpuffer As IntPtr
        Dim DBL As Short    'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        'Key-Puffer einmalig allozieren
        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)

        StructtoDB(Datenpuffer)
        x = lybtrcom.Func.BTRCALL(BtrvOperationCodes.Update, Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr)

        If Key_nr >= 0 AndAlso x = 0 Then
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Like Close, this sends no data or key buffers. The record removed is therefore decided only
    ''' by what PositionBlock holds from earlier calls.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short

        Return lybtrcom.Func.BTRCALLID(BtrvOperationCodes.Delete, Me.PositionBlock, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)

    End Function

    ''' <summary>
    ''' Legacy delete with the same zero buffers, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrDelete() As Short

        'Legacy methode
        Return lybtrcom.Func.BTRCALL(BtrvOperationCodes.Delete, Me.PositionBlock, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)

    End Function

    ''' <summary>
    ''' Unlocked exact-key read. It delegates to the overload that takes a lock, passing
    ''' RecordLocks.NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short

        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' VartoKB writes the search value from the object's key variables into the key buffer, and the
    ''' lock value is added to the operation code. On a zero status, DBtoStruct copies the record
    ''' into the object and KBtoVar refreshes the key variables. On any other status both buffers
    ''' are discarded and the object keeps its previous values, so callers must check the return
    ''' value before using the fields.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short    'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        ' The sum of Lock_Bias and GetEqual is cast back to BtrvOperationCodes even when it
        ' matches no named member, since VB enums accept any value of their underlying type.
        x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetEqual, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr, ClientId)

        If x = 0 Then
            ' DBtoStruct receives DBL as it stands after the call, and runs before KBtoVar.
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Legacy counterpart of the locked exact-key read. Buffer handling and the zero-status
    ''' copy-back are the same, without a client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short    'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALL(CType(Lock_Bias + BtrvOperationCodes.GetEqual, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' GetNext with a key buffer rebuilt on every call. VartoKB refills it from the object's key
    ''' variables, and it is freed afterwards, so each step starts from whatever key the object
    ''' holds. On a zero status the new record and its key are copied back, ready for the next call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short    'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        ' The lock is combined with the GetNext code in the same way as for the exact-key read.
        x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetNext, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr, ClientId)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Legacy form of the locked GetNext, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short    'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALL(CType(Lock_Bias + BtrvOperationCodes.GetNext, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Defaults the lock to RecordLocks.NoRecordLock and keeps the client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    ''' <summary>
    ''' Shortest GetNext form: no lock and no client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short

        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Variant that keeps one key buffer across calls. When KeyBuffer is IntPtr.Zero, it is
    ''' allocated at _keyBufferLength, seeded by VartoKB and handed back through the ByRef
    ''' parameter; later calls pass that buffer on unchanged. This method never frees KeyBuffer and
    ''' never calls KBtoVar. The caller therefore owns the buffer, must release it with
    ''' Marshal.FreeHGlobal, and finds the key only in that buffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short        'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' The allocation happens before the call and is not undone on a failing status, so the
            ' caller receives a live buffer even when x is non-zero.
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetNext, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, KeyBuffer, Me._keyBufferLength, Key_nr, ClientId)

            If x = 0 Then
                DBtoStruct(Datenpuffer, DBL)
            End If

        Else
            ' A non-zero pointer is used as is. It must point to at least _keyBufferLength bytes
            ' that already hold a key, since nothing is written into it here.
            x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetNext, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, KeyBuffer, Me._keyBufferLength, Key_nr, ClientId)

            If x = 0 Then
                DBtoStruct(Datenpuffer, DBL)
            End If
        End If

        ' Only the data buffer is released; KeyBuffer stays allocated for the caller.
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Legacy form of the buffer-keeping GetNext. It follows the same allocate-on-zero rule and
    ''' also leaves freeing to the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short        'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        ' The IntPtr.Zero test is the only signal for a first call. A caller that frees the buffer
        ' must reset its variable to zero before calling again.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            x = lybtrcom.Func.BTRCALL(CType(Lock_Bias + BtrvOperationCodes.GetNext, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, KeyBuffer, Me._keyBufferLength, Key_nr)

            If x = 0 Then
                DBtoStruct(Datenpuffer, DBL)
            End If

        Else
            x = lybtrcom.Func.BTRCALL(CType(Lock_Bias + BtrvOperationCodes.GetNext, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, KeyBuffer, Me._keyBufferLength, Key_nr)

            If x = 0 Then
                DBtoStruct(Datenpuffer, DBL)
            End If
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Defaults the lock while keeping the caller's key buffer and client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short

        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function

    ''' <summary>
    ''' Shortest buffer-keeping GetNext: no lock and no client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short

        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Mirror of btrGetNext with the GetPrevious code. A fresh key buffer is seeded by VartoKB, the
    ''' lock is added to the code, and the record and key are copied back only on a zero status.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short       'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetPrevious, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr, ClientId)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Legacy form of the locked GetPrevious, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short       'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALL(CType(Lock_Bias + BtrvOperationCodes.GetPrevious, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' The parameter is written As Byte() rather than ClientId() As Byte; both forms declare the
    ''' same array type.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    ''' <summary>
    ''' Shortest GetPrevious form: no lock and no client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short

        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Same ownership rules as the buffer-keeping btrGetNext: a zero pointer gets a new buffer
    ''' seeded by VartoKB, a non-zero one is reused, and the caller frees it. Both methods use the
    ''' same length and neither frees the buffer, so one buffer can be passed to either.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short        ' Länge alloziierter Speicher für Daten
        Dim x As Short

        ' Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetPrevious, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, KeyBuffer, Me._keyBufferLength, Key_nr, ClientId)

            If x = 0 Then
                DBtoStruct(Datenpuffer, DBL)
            End If

        Else
            x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetPrevious, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, KeyBuffer, Me._keyBufferLength, Key_nr, ClientId)

            If x = 0 Then
                DBtoStruct(Datenpuffer, DBL)
            End If
        End If

        ' KeyBuffer is deliberately not freed here; releasing it is the caller's job.
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)

        Return x

    End Function

    ''' <summary>
    ''' Legacy form of the buffer-keeping GetPrevious. It allocates on zero and never frees the key
    ''' buffer.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short        ' Länge alloziierter Speicher für Daten
        Dim x As Short

        ' Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            x = lybtrcom.Func.BTRCALL(CType(Lock_Bias + BtrvOperationCodes.GetPrevious, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, KeyBuffer, Me._keyBufferLength, Key_nr)

            If x = 0 Then
                DBtoStruct(Datenpuffer, DBL)
            End If

        Else
            x = lybtrcom.Func.BTRCALL(CType(Lock_Bias + BtrvOperationCodes.GetPrevious, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, KeyBuffer, Me._keyBufferLength, Key_nr)

            If x = 0 Then
                DBtoStruct(Datenpuffer, DBL)
            End If
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)

        Return x

    End Function

    ''' <summary>
    ''' Defaults the lock and keeps the caller's key buffer and client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short

        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function

    ''' <summary>
    ''' Shortest buffer-keeping GetPrevious: no lock and no client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short

        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Unlocked GetGreater with a client id.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short

        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Issues GetGreater using the search value that VartoKB places in the key buffer. On success
    ''' the object receives both the record found and that record's key through KBtoVar, so a
    ''' following call can step on from it.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short    'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetGreater, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr, ClientId)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Legacy form of the locked GetGreater, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short    'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALL(CType(Lock_Bias + BtrvOperationCodes.GetGreater, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Unlocked form of the greater-or-equal read with a client id.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short

        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' The method name says GreaterThanOrEqual, but the code sent is
    ''' BtrvOperationCodes.GetGreaterOrEqual. Otherwise it follows the same seed, call and
    ''' zero-status copy-back as the other keyed reads.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short 'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetGreaterOrEqual, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr, ClientId)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Legacy greater-or-equal read. It uses the same buffers and success check, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short 'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALL(CType(Lock_Bias + BtrvOperationCodes.GetGreaterOrEqual, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Unlocked GetLessThan with a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short

        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Sends GetLessThan with the lock added. The key buffer is seeded from the object by VartoKB,
    ''' and both record and key come back only on a zero status.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short 'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetLessThan, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr, ClientId)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Legacy form of the locked GetLessThan.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short 'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALL(CType(Lock_Bias + BtrvOperationCodes.GetLessThan, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Unlocked GetLessThanOrEqual with a client id.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short

        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Same pattern as the other keyed reads, using the GetLessThanOrEqual code. A non-zero status
    ''' leaves the object untouched.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short 'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetLessThanOrEqual, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr, ClientId)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Legacy form of the locked GetLessThanOrEqual, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short 'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        VartoKB(Key_Puffer, Key_nr)
        x = lybtrcom.Func.BTRCALL(CType(Lock_Bias + BtrvOperationCodes.GetLessThanOrEqual, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

    ''' <summary>
    ''' Unlocked GetFirst with a client id.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    ''' <summary>
    ''' Shortest GetFirst form: no lock and no client id.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short

        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Unlike the other keyed reads, no VartoKB call comes before the request. The key buffer is
    ''' allocated without being filled and is read only after a zero status, when KBtoVar copies out
    ''' the key of the record returned.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim Datenpuffer As IntPtr
        Dim DBL As Short    'Länge alloziierter Speicher für Daten
        Dim x As Short

        'Datenpuffer mit der max. Länge alloziieren
        DBL = 750
        Datenpuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(DBL)

        Dim Key_Puffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me._keyBufferLength)
        ' Key_nr selects whose ordering decides which record comes first, and the lock value is
        ' added to the code as in the other reads.
        x = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + BtrvOperationCodes.GetFirst, BtrvOperationCodes), Me.PositionBlock, Datenpuffer, DBL, Key_Puffer, Me._keyBufferLength, Key_nr, ClientId)

        If x = 0 Then
            DBtoStruct(Datenpuffer, DBL)
            KBtoVar(Key_Puffer, Key_nr)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Key_Puffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Datenpuffer)
        Return x

    End Function

End Class

' Wraps the record-manager calls Func.BTRCALL and Func.BTRCALLID from lybtrcom for one data file,
' moving this class's fields to and from unmanaged buffers. Most operations come as a pair of
' overloads that differ only in the call they make: the one taking ClientId uses BTRCALLID with
' that id, and the other uses BTRCALL. Single-record methods allocate a 1387-byte buffer. Before a
' write, StructtoDB fills it from pvFields. After a read, DBtoStruct copies it back into pvFields
' only when the status is zero, and then the buffer is freed. Every operation except the two
' directory ones passes the shared pvPB array, so the state the library keeps there links btrOpen,
' the calls after it and btrClose on the same instance.
Imports System.Runtime.InteropServices
Imports System.Text
Imports lybtrcom
Partial Public Class tblkaarsqlfilter

  ''' <summary>
  ''' Builds a zero-terminated copy of pvDataPath in unmanaged memory, plus an owner-name copy when
  ''' one is set, and passes Mode in the key-number argument of opcode 0. Both buffers are freed
  ''' after the call whatever status it returns, and the status is returned unchanged.
  ''' </summary>
  Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
    Dim owner_ptr As IntPtr
    Dim owner_len As Int16
    Dim file_ptr As IntPtr
    Dim file_len As Int16

    ' One character is appended so that its byte can be overwritten by the zero terminator further
    ' down. file_len counts the encoded bytes plus one.
    Dim fname As String = pvDataPath & Translate.Cmmn_GetChar(32)
    file_len = CType(System.Text.Encoding.Default.GetByteCount(fname) + 1, Short)
    file_ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(file_len))

    ' An owner that is empty or only whitespace is sent as a null pointer with length zero. A
    ' non-blank owner is copied as it stands, surrounding spaces included.
    If pvOwnerName.Trim.Length = 0 Then
      owner_len = 0
      owner_ptr = IntPtr.Zero
    Else
      ' The length counts characters, not encoded bytes, plus one for the terminator. It therefore
      ' matches the copy only when each character encodes to one byte in the default code page.
      owner_len = CType(pvOwnerName.Length + 1, Short)
      owner_ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(owner_len))
      System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, owner_ptr, owner_len - 1)
      Translate.Cmmn_WriteByte(owner_ptr, owner_len - 1, 0)
    End If

    System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(fname), 0, file_ptr, CInt(file_len - 1))
    ' Trace for an fname that encodes to 21 bytes: file_len is 22, bytes 0 to 20 are copied, and
    ' byte 20 (the last encoded byte, the appended character when it encodes to one byte) becomes
    ' zero, leaving the path followed by a terminator.
    Translate.Cmmn_WriteByte(file_ptr, CInt(file_len - 2), 0)

    ' Mode travels in the key-number slot, so an OpenModes value such as Read_Only (-2) reaches
    ' the library as -2.
    Dim retval As Short = Func.BTRCALLID(0, pvPB, owner_ptr, owner_len, file_ptr, 255, Mode, ClientId)
    ' Frees the owner buffer only when it was allocated; owner_len stays zero for a blank owner.
    If owner_len > 0 Then
      System.Runtime.InteropServices.Marshal.FreeHGlobal(owner_ptr)
    End If
    System.Runtime.InteropServices.Marshal.FreeHGlobal(file_ptr)
    Return retval
  End Function
  ''' <summary>
  ''' Same steps as the overload above, without a client id.
  ''' </summary>
  Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
    Dim owner_ptr As IntPtr
    Dim owner_len As Int16
    Dim file_ptr As IntPtr
    Dim file_len As Int16

    Dim fname As String = pvDataPath & Translate.Cmmn_GetChar(32)
    file_len = CType(System.Text.Encoding.Default.GetByteCount(fname) + 1, Short)
    file_ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(file_len))

    If pvOwnerName.Trim.Length = 0 Then
      owner_len = 0
      owner_ptr = IntPtr.Zero
    Else
      owner_len = CType(pvOwnerName.Length + 1, Short)
      owner_ptr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(owner_len))
      System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, owner_ptr, owner_len - 1)
      Translate.Cmmn_WriteByte(owner_ptr, owner_len - 1, 0)
    End If

    System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(fname), 0, file_ptr, CInt(file_len - 1))
    Translate.Cmmn_WriteByte(file_ptr, CInt(file_len - 2), 0)

    Dim retval As Short = Func.BTRCALL(0, pvPB, owner_ptr, owner_len, file_ptr, 255, Mode)
    If owner_len > 0 Then
      System.Runtime.InteropServices.Marshal.FreeHGlobal(owner_ptr)
    End If
    System.Runtime.InteropServices.Marshal.FreeHGlobal(file_ptr)
    Return retval
  End Function
  ''' <summary>
  ''' Opcode 1 through pvPB with no data or key buffer.
  ''' </summary>
  Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
    Return Func.BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
  End Function
  Public Overridable Function btrClose() As Int16
    Return Func.BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
  End Function
  ''' <summary>
  ''' Stores the current pvFields values as a record with opcode 2. StructtoDB lays them out in the
  ''' 1387-byte buffer, which is the declared size of FieldsClass_priv. A key buffer of pbKBL (255)
  ''' bytes is supplied alongside Key_nr.
  ''' </summary>
  Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

    ' Finally frees both buffers even when StructtoDB or the call throws, and it runs before the
    ' Return inside Try hands back the status.
    Try
      StructtoDB(lPtr)

      Dim retval As Short = Func.BTRCALLID(2, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr, ClientId)
      Return retval
    Finally
      System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
      System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    End Try

  End Function
  Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

    Try
      StructtoDB(lPtr)

      Dim retval As Short = Func.BTRCALL(2, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr)
      Return retval
    Finally
      System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
      System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    End Try

  End Function
  ''' <summary>
  ''' Same buffer handling as btrInsert, but with opcode 3, so the values written are whatever
  ''' pvFields holds at the time of the call.
  ''' </summary>
  Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

    Try
      StructtoDB(lPtr)

      Dim retval As Short = Func.BTRCALLID(3, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr, ClientId)
      Return retval
    Finally
      System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
      System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    End Try

  End Function
  Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

    Try
      StructtoDB(lPtr)

      Dim retval As Short = Func.BTRCALL(3, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr)
      Return retval
    Finally
      System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
      System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    End Try

  End Function
  ''' <summary>
  ''' Opcode 4 relies only on the state held in pvPB, so the record it acts on is the one this
  ''' instance last positioned on.
  ''' </summary>
  Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
    Return Func.BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
  End Function
  Public Overridable Function btrDelete() As Int16
    Return Func.BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
  End Function
  ''' <summary>
  ''' Sends pvDirectory, encoded in the system default code page and zero-terminated, as the data
  ''' buffer. No position block is sent and the length argument is zero.
  ''' </summary>
  Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
    ' One extra byte is allocated for the zero terminator written after the encoded bytes.
    Dim dptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1))
    System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, dptr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
    ' The terminator goes at an offset equal to the byte count, which is the extra byte. For a
    ' 7-byte directory, bytes 0 to 6 hold the text and byte 7 is zero.
    Translate.Cmmn_WriteByte(dptr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
    Dim retval As Int16 = Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, dptr, 0, 0, ClientId)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dptr)
    Return retval
  End Function
  Public Overridable Function btrSetDirectory() As Int16
    Dim dptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1))
    System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, dptr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
    Translate.Cmmn_WriteByte(dptr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
    Dim retval As Int16 = Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, dptr, 0, 0)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dptr)
    Return retval
  End Function
  ''' <summary>
  ''' Disk_Drive_nr is passed as the key number. On status zero, the zero-terminated ANSI string in
  ''' the 255-byte buffer replaces pvDirectory; on any other status, pvDirectory keeps its old
  ''' value.
  ''' </summary>
  Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Int16
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Dim retval As Short = Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, dPtr, pbKBL, Disk_Drive_nr, ClientId)
    If retval = 0 Then
      pvDirectory = Marshal.PtrToStringAnsi(dPtr)
    End If
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
    Return retval
  End Function
  Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Int16
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Dim retval As Short = Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, dPtr, pbKBL, Disk_Drive_nr)
    If retval = 0 Then
      pvDirectory = Marshal.PtrToStringAnsi(dPtr)
    End If
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
    Return retval
  End Function
  ''' <summary>
  ''' Position must point to at least 4 bytes of unmanaged memory owned by the caller, and it is
  ''' handed over as a 4-byte data buffer. btrGetDirectRecord and btrUnlock read their position from
  ''' such a pointer.
  ''' </summary>
  Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
    Return Func.BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
  End Function
  Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
    Return Func.BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
  End Function
  ''' <summary>
  ''' The shorter overloads default to RecordLocks.NoRecordLock, so they use plain opcode 23.
  ''' </summary>
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, _
                                                 ByVal Position As IntPtr, _
                                                 ByVal ClientId() As Byte) As Int16
    Dim ret16 As Short = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    Return ret16
  End Function
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, _
                                                 ByVal Position As IntPtr) As Int16
    Dim ret16 As Short = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    Return ret16
  End Function
  ''' <summary>
  ''' Reads the record at a stored position using opcode 23 plus the lock bias; for example,
  ''' Single_No_Wait_Record_Lock gives 223. On status zero, the whole buffer is unpacked into
  ''' pvFields; otherwise pvFields keeps the previous record's values.
  ''' </summary>
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, _
                                                 ByVal Position As IntPtr, _
                                                 ByVal Lock_Bias As RecordLocks, _
                                                 ByVal ClientId() As Byte) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    ' The record buffer carries the input here: the 4 bytes at Position must be in its first bytes
    ' before the call, and DBtoStruct later reads the returned record from the same buffer.
    Translate.Cmmn_WriteInt32(lPtr, 0, Translate.Cmmn_ReadInt32(Position, 0))
    Dim retval As Short = Func.BTRCALLID(23 + Lock_Bias, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr, ClientId)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, _
                                                 ByVal Position As IntPtr, _
                                                 ByVal Lock_Bias As RecordLocks) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Translate.Cmmn_WriteInt32(lPtr, 0, Translate.Cmmn_ReadInt32(Position, 0))
    Dim retval As Short = Func.BTRCALL(23 + Lock_Bias, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
    Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepNext() As Int16
    Return btrStepNext(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' The opcode is 24 plus Lock_Bias, for example 124 with Single_Wait_Record_Lock. No key buffer
  ''' is sent (null pointer, length 0, key 0), and pvFields is refreshed only on status zero.
  ''' </summary>
  Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim retval As Short = Func.BTRCALLID(24 + Lock_Bias, pvPB, lPtr, lLen, IntPtr.Zero, 0, 0, ClientId)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim retval As Short = Func.BTRCALL(24 + Lock_Bias, pvPB, lPtr, lLen, IntPtr.Zero, 0, 0)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  ''' <summary>
  ''' Position may be IntPtr.Zero, and for IntPtr, Nothing compares equal to it; that sends an empty
  ''' data buffer, while any other pointer offers 4 bytes as in btrGetPosition. UnlockKey, an Unlock
  ''' value from 0 to -2, goes in the key-number slot.
  ''' </summary>
  Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, _
                                        ByVal Position As IntPtr, _
                                        ByVal ClientId() As Byte) As Int16
    Dim retval As Short
    Dim plen As Short
    If Position = Nothing OrElse Position = IntPtr.Zero Then plen = 0 Else plen = 4
    retval = Func.BTRCALLID(27, pvPB, Position, plen, IntPtr.Zero, 0, UnlockKey, ClientId)
    Return retval
  End Function
  Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, _
                                        ByVal Position As IntPtr) As Int16
    Dim retval As Short
    Dim plen As Short
    If Position = Nothing OrElse Position = IntPtr.Zero Then plen = 0 Else plen = 4
    retval = Func.BTRCALL(27, pvPB, Position, plen, IntPtr.Zero, 0, UnlockKey)
    Return retval
  End Function
  ''' <summary>
  ''' Opcode 30 through pvPB with no buffers; the Owner property is neither read nor changed here.
  ''' </summary>
  Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
    Return Func.BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
  End Function
  Public Overridable Function btrClearOwner() As Int16
    Return Func.BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
  End Function
  Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
    Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepFirst() As Int16
    Return btrStepFirst(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Same pattern as btrStepNext with base opcode 33; Multiple_Wait_Record_Lock makes it 333.
  ''' </summary>
  Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim retval As Short = Func.BTRCALLID(33 + Lock_Bias, pvPB, lPtr, lLen, IntPtr.Zero, 0, 0, ClientId)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim retval As Short = Func.BTRCALL(33 + Lock_Bias, pvPB, lPtr, lLen, IntPtr.Zero, 0, 0)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
    Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepLast() As Int16
    Return btrStepLast(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Same pattern with base opcode 34; pvFields changes only when the status is zero.
  ''' </summary>
  Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim retval As Short = Func.BTRCALLID(34 + Lock_Bias, pvPB, lPtr, lLen, IntPtr.Zero, 0, 0, ClientId)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim retval As Short = Func.BTRCALL(34 + Lock_Bias, pvPB, lPtr, lLen, IntPtr.Zero, 0, 0)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
    Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
  End Function
  Public Overridable Function btrStepPrevious() As Int16
    Return btrStepPrevious(RecordLocks.NoRecordLock)
  End Function
  ''' <summary>
  ''' Same pattern with base opcode 35; pvFields changes only when the status is zero.
  ''' </summary>
  Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim retval As Short = Func.BTRCALLID(35 + Lock_Bias, pvPB, lPtr, lLen, IntPtr.Zero, 0, 0, ClientId)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim retval As Short = Func.BTRCALL(35 + Lock_Bias, pvPB, lPtr, lLen, IntPtr.Zero, 0, 0)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  ''' <summary>
  ''' Sends every entry of pvFieldsExtr in one opcode 40 call, and VartoDB_ext fills the buffer. The
  ''' buffer is 1389 bytes per entry plus 2, so 3 entries give 4169 bytes. CShort throws before
  ''' anything is allocated when there are more than 23 entries (24 would need 33338), and it also
  ''' throws when Fields_ext is Nothing.
  ''' </summary>
  Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = CShort(1389 * pvFieldsExtr.Length + 2)
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    VartoDB_ext(lPtr)
    Dim retval As Short = Func.BTRCALLID(40, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr, ClientId)
    ' The first 2 bytes are read back as AmountInserted whatever the status is, so a failed call
    ' still overwrites the previous count.
    pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(lPtr, 0)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = CShort(1389 * pvFieldsExtr.Length + 2)
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    VartoDB_ext(lPtr)
    Dim retval As Short = Func.BTRCALL(40, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr)
    pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(lPtr, 0)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  ''' <summary>
  ''' The shorter overloads default to NoRecordLock, so they use plain opcode 44.
  ''' </summary>
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, _
                                                 ByVal Percentage As Int16, _
                                                 ByVal ClientId() As Byte) As Int16
    Dim ret16 As Short = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    Return ret16
  End Function
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, _
                                                 ByVal Percentage As Int16) As Int16
    Dim ret16 As Short = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    Return ret16
  End Function
  ''' <summary>
  ''' Percentage is written into the first 2 bytes of the record buffer before the call, and the
  ''' opcode is 44 plus the lock bias. On status zero, the returned record replaces pvFields.
  ''' </summary>
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, _
                                                 ByVal Percentage As Int16, _
                                                 ByVal Lock_Bias As RecordLocks, _
                                                 ByVal ClientId() As Byte) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Translate.Cmmn_WriteInt16(lPtr, 0, Percentage)
    Dim retval As Short = Func.BTRCALLID(44 + Lock_Bias, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr, ClientId)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, _
                                                 ByVal Percentage As Int16, _
                                                 ByVal Lock_Bias As RecordLocks) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Short = 1387
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Translate.Cmmn_WriteInt16(lPtr, 0, Percentage)
    Dim retval As Short = Func.BTRCALL(44 + Lock_Bias, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr)
    If retval = 0 Then DBtoStruct(lPtr, lLen)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  ''' <summary>
  ''' Opcode 45 with a 4-byte data buffer and a 255-byte key buffer. Only the first 2 bytes are read
  ''' into Percentage, and only on status zero, so the caller's value survives a failure. pvFields
  ''' is not touched.
  ''' </summary>
  Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, _
                                                ByRef Percentage As Int16, _
                                                ByVal ClientId() As Byte) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Int16 = 4
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Dim retval As Short = Func.BTRCALLID(45, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr, ClientId)
    If retval = 0 Then Percentage = Translate.Cmmn_ReadInt16(lPtr, 0)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
  Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, _
                                                ByRef Percentage As Int16) As Int16
    Dim lPtr As IntPtr
    Dim lLen As Int16 = 4
    lPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(CInt(lLen))
    Dim dPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
    Dim retval As Short = Func.BTRCALL(45, pvPB, lPtr, lLen, dPtr, pbKBL, Key_nr)
    If retval = 0 Then Percentage = Translate.Cmmn_ReadInt16(lPtr, 0)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(dPtr)
    System.Runtime.InteropServices.Marshal.FreeHGlobal(lPtr)
    Return retval
  End Function
End Class

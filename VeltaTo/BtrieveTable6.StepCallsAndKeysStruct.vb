Imports System.Runtime.InteropServices
Imports lybtrcom.Func
Imports lybtrcom.Translate

Partial Public Class BtrieveTable6

    'Base directory

    'Extended Statistics information

    'Table Statistics information

    'Normal gets ----------------------------------------------------------------
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        ' 2045 bytes is the largest record any of these reads can return; the allocated buffer is
        ' the same size.
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string
        Dim KB_Ptr As IntPtr
        KB_Ptr = Marshal.AllocHGlobal(KeyBufferLength)

        ' The lock bias is added to the operation code, so RecordLocks values must be biases that
        ' can be added to the code, not small ordinals. NoRecordLock leaves the plain operation.
        btrGetFirst = BTRCALL(CShort(Lock_Bias + 12), PositionBlock, DB_Ptr, DB_Length, KB_Ptr, KeyBufferLength, CShort(Key_nr)) 'Call Btrieve
        ' The record and the key are only decoded on status 0; on any failure the current field
        ' values stay as they were.
        If btrGetFirst = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        If btrGetFirst = 0 Then KBtoVar(KB_Ptr, CShort(Key_nr))
        Marshal.FreeHGlobal(KB_Ptr)
        Marshal.FreeHGlobal(DB_Ptr)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Same as the locking overload with no record lock.
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string
        Dim KB_Ptr As IntPtr
        KB_Ptr = Marshal.AllocHGlobal(KeyBufferLength)

        ' Same as the plain overload, but issued on behalf of ClientId.
        btrGetLast = BTRCALLID(CShort(Lock_Bias + 13), PositionBlock, DB_Ptr, DB_Length, KB_Ptr, KeyBufferLength, CShort(Key_nr), ClientId) 'Call Btrieve
        If btrGetLast = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        If btrGetLast = 0 Then KBtoVar(KB_Ptr, CShort(Key_nr))
        Marshal.FreeHGlobal(KB_Ptr)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string
        Dim KB_Ptr As IntPtr
        KB_Ptr = Marshal.AllocHGlobal(KeyBufferLength)

        btrGetLast = BTRCALL(CShort(Lock_Bias + 13), PositionBlock, DB_Ptr, DB_Length, KB_Ptr, KeyBufferLength, CShort(Key_nr)) 'Call Btrieve
        If btrGetLast = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        If btrGetLast = 0 Then KBtoVar(KB_Ptr, CShort(Key_nr))
        Marshal.FreeHGlobal(KB_Ptr)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    'Statistics------------------------------------------------------------------
    Public Overridable Function btrGetStat() As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string
        Dim KB_Ptr As IntPtr
        KB_Ptr = Marshal.AllocHGlobal(KeyBufferLength)

        ' Key number -1 is passed here rather than a real key; the statistics call is not tied to
        ' an index.
        btrGetStat = BTRCALL(CShort(15), PositionBlock, DB_Ptr, DB_Length, KB_Ptr, KeyBufferLength, CShort(-1)) 'Call Btrieve

        'Load info in structure
        If btrGetStat = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(DB_Ptr, 0)
        If btrGetStat = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(DB_Ptr, 2)
        If btrGetStat = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(DB_Ptr, 4)
        If btrGetStat = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(DB_Ptr, 5)
        If btrGetStat = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(DB_Ptr, 6)

        Marshal.FreeHGlobal(KB_Ptr)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        Dim Name As IntPtr
        Dim CmpLen As Int16
        CmpLen = 0

        ' One extra byte holds the zero terminator written after the encoded bytes. For example, a
        ' 7-character directory needs 8 bytes with the zero at offset 7. pvDirectory must be set
        ' before this call, or encoding it throws.
        Name = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, Name, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(Name, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))

        ' No position block and no data buffer are passed; the directory travels in the key
        ' buffer.
        btrSetDirectory = BTRCALLID(CShort(17), Nothing, System.IntPtr.Zero, CmpLen, Name, 0, 0, ClientId)
        Marshal.FreeHGlobal(Name)

        Return btrSetDirectory

    End Function

    Public Overridable Function btrSetDirectory() As Short
        Dim Name As IntPtr
        Dim CmpLen As Int16
        CmpLen = 0

        ' Same layout as the client overload: the name bytes followed by a zero terminator.
        Name = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, Name, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(Name, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))

        btrSetDirectory = BTRCALL(CShort(17), Nothing, System.IntPtr.Zero, CmpLen, Name, 0, 0)
        Marshal.FreeHGlobal(Name)

        Return btrSetDirectory

    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Short
        Dim Name As IntPtr
        Dim CmpLen As Int16

        CmpLen = 0

        ' The directory comes back in a buffer of KeyBufferLength bytes, so the returned path must
        ' fit in that length including its terminator.
        Name = Marshal.AllocHGlobal(KeyBufferLength)
        ' The drive number is passed in the key-number slot.
        btrGetDirectory = BTRCALLID(CShort(18), Nothing, System.IntPtr.Zero, CmpLen, Name, KeyBufferLength, Disk_Drive_nr, ClientId)
        ' The buffer is read as a zero-terminated ANSI string, and pvDirectory is only replaced on
        ' success.
        If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(Name)
        Marshal.FreeHGlobal(Name)

        Return btrGetDirectory

    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Short
        Dim Name As IntPtr
        Dim CmpLen As Int16

        CmpLen = 0

        Name = Marshal.AllocHGlobal(KeyBufferLength)
        btrGetDirectory = BTRCALL(CShort(18), Nothing, System.IntPtr.Zero, CmpLen, Name, KeyBufferLength, Disk_Drive_nr)
        ' pvDirectory is kept unchanged if the call fails.
        If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(Name)
        Marshal.FreeHGlobal(Name)

        Return btrGetDirectory
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
        ' Position must point to at least 4 writable bytes; the call returns a 4-byte position
        ' there.
        Return BTRCALLID(CShort(22), PositionBlock, Position, 4, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        ' Position must point to at least 4 writable bytes for the returned position.
        Return BTRCALL(CShort(22), PositionBlock, Position, 4, System.IntPtr.Zero, 0, 0)
    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As System.IntPtr, ByVal ClientId() As Byte) As Int16

        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As System.IntPtr) As Int16

        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)

    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As System.IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string
        Dim KeyBuf As IntPtr
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)

        'Write position number to address
        Cmmn_WriteInt32(DB_Ptr, 0, Cmmn_ReadInt32(Position, 0))

        ' The position is read from the data buffer; the key buffer receives the key.
        btrGetDirectRecord = BTRCALLID(CShort(Lock_Bias + 23), PositionBlock, DB_Ptr, DB_Length, KeyBuf, KeyBufferLength, CShort(Key_nr), ClientId) 'Call Btrieve

        If btrGetDirectRecord = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As System.IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string
        Dim KeyBuf As IntPtr
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)

        'Write position number to address
        Cmmn_WriteInt32(DB_Ptr, 0, Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = BTRCALL(CShort(Lock_Bias + 23), PositionBlock, DB_Ptr, DB_Length, KeyBuf, KeyBufferLength, CShort(Key_nr)) 'Call Btrieve
        If btrGetDirectRecord = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    'Get with specific Lock ------------------------------------------------------
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string

        ' Stepping follows physical order, so no key buffer and no key number are passed.
        btrStepNext = BTRCALLID(CShort(Lock_Bias + 24), PositionBlock, DB_Ptr, DB_Length, System.IntPtr.Zero, 0, 0, ClientId) 'Call Btrieve
        If btrStepNext = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string

        btrStepNext = BTRCALL(CShort(Lock_Bias + 24), PositionBlock, DB_Ptr, DB_Length, System.IntPtr.Zero, 0, 0) 'Call Btrieve
        If btrStepNext = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim cmpLen As Int16
        ' Nothing for an IntPtr equals IntPtr.Zero, so both tests match the same case. With no
        ' position, a zero length is sent; otherwise the 4-byte position at that address is
        ' passed.
        If Position = Nothing Or Position = IntPtr.Zero Then
            cmpLen = 0
        Else
            cmpLen = 4
        End If

        ' The unlock mode is passed in the key-number slot.
        Return BTRCALLID(CShort(27), PositionBlock, Position, cmpLen, System.IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim cmpLen As Int16
        ' Zero length when no position is given; 4 bytes otherwise.
        If Position = Nothing Or Position = IntPtr.Zero Then
            cmpLen = 0
        Else
            cmpLen = 4
        End If

        Return BTRCALL(CShort(27), PositionBlock, Position, cmpLen, System.IntPtr.Zero, 0, CShort(UnlockKey))
    End Function

    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        ' Needs no data or key buffer; only the position block and the client are passed.
        Return BTRCALLID(CShort(30), PositionBlock, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    Public Overridable Function btrClearOwner() As Int16
        Return BTRCALL(CShort(30), PositionBlock, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    'Movement------------------------------------------------------------------
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short

        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepFirst() As Short

        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)

    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string

        ' Like the other step calls, no key is involved.
        btrStepFirst = BTRCALLID(CShort(Lock_Bias + 33), PositionBlock, DB_Ptr, DB_Length, System.IntPtr.Zero, 0, 0, ClientId) 'Call Btrieve
        If btrStepFirst = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string

        btrStepFirst = BTRCALL(CShort(Lock_Bias + 33), PositionBlock, DB_Ptr, DB_Length, System.IntPtr.Zero, 0, 0) 'Call Btrieve
        If btrStepFirst = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short

        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepLast() As Short

        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)

    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string

        btrStepLast = BTRCALLID(CShort(Lock_Bias + 34), PositionBlock, DB_Ptr, DB_Length, System.IntPtr.Zero, 0, 0, ClientId) 'Call Btrieve
        If btrStepLast = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string

        btrStepLast = BTRCALL(CShort(Lock_Bias + 34), PositionBlock, DB_Ptr, DB_Length, System.IntPtr.Zero, 0, 0) 'Call Btrieve
        If btrStepLast = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short

        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepPrevious() As Short

        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)

    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string

        btrStepPrevious = BTRCALLID(CShort(Lock_Bias + 35), PositionBlock, DB_Ptr, DB_Length, System.IntPtr.Zero, 0, 0, ClientId) 'Call Btrieve
        If btrStepPrevious = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short

        Dim DB_Length As Int16      'Length of data to Get
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        DB_Length = 2045            'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string

        btrStepPrevious = BTRCALL(CShort(Lock_Bias + 35), PositionBlock, DB_Ptr, DB_Length, System.IntPtr.Zero, 0, 0) 'Call Btrieve
        If btrStepPrevious = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        Dim DB_Length As Int16      'Length of data to Get
        ' The buffer holds 2047 bytes per entry in pvFieldsExtr plus a 2-byte count. For example,
        ' 3 entries give 2047 * 3 + 2 = 6143 bytes. The result must fit in Int16, so 16 entries
        ' (32754 bytes) is the most this allows; 17 entries would overflow the conversion and
        ' throw before anything is allocated.
        DB_Length = 2047 * pvFieldsExtr.Length + 2
        DB_Ptr = Marshal.AllocHGlobal(DB_Length)
        Dim KB_Ptr As IntPtr
        KB_Ptr = Marshal.AllocHGlobal(KeyBufferLength)

        'Convert Structure to Buffer
        VartoDB_ext(DB_Ptr)
        btrInsertExtended = BTRCALLID(CShort(40), PositionBlock, DB_Ptr, DB_Length, KB_Ptr, KeyBufferLength, CShort(Key_nr), ClientId) 'Call Btrieve
        'Convert the Buffer to KEY
        If CShort(Key_nr) >= 0 Then
            If btrInsertExtended = 0 Then KBtoVar(KB_Ptr, CShort(Key_nr))
        End If
        ' This count is read from the first two bytes whatever the status, so a failed insert
        ' still overwrites AmountInserted with whatever those bytes hold.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(DB_Ptr, 0)
        Marshal.FreeHGlobal(KB_Ptr)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim DB_Ptr As IntPtr        'Pointer to address data are written to
        Dim DB_Length As Int16      'Length of data to Get
        ' Same sizing rule as the client overload: 2047 bytes per entry plus 2, limited to 16
        ' entries by the Int16 length.
        DB_Length = 2047 * pvFieldsExtr.Length + 2
        DB_Ptr = Marshal.AllocHGlobal(DB_Length)
        Dim KB_Ptr As IntPtr
        KB_Ptr = Marshal.AllocHGlobal(KeyBufferLength)

        'Convert Structure to Buffer
        VartoDB_ext(DB_Ptr)
        btrInsertExtended = BTRCALL(CShort(40), PositionBlock, DB_Ptr, DB_Length, KB_Ptr, KeyBufferLength, CShort(Key_nr)) 'Call Btrieve
        'Convert the Buffer to KEY
        If CShort(Key_nr) >= 0 Then
            If btrInsertExtended = 0 Then KBtoVar(KB_Ptr, CShort(Key_nr))
        End If
        ' Read regardless of the returned status, as in the client overload.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(DB_Ptr, 0)
        Marshal.FreeHGlobal(KB_Ptr)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim DB_Length As Int16          'Length of data to Get
        Dim DB_Ptr As IntPtr            'Pointer to address data are written to
        DB_Length = 2045                'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string
        Dim KeyBuf As IntPtr
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        ' The percentage is written into the first two bytes of the data buffer before the call;
        ' on success the same buffer is overwritten by the record.
        Cmmn_WriteInt16(DB_Ptr, 0, Percentage)   'Set the argument in the Datablock

        btrGetByPercentage = BTRCALLID(CShort(Lock_Bias + 44), PositionBlock, DB_Ptr, DB_Length, KeyBuf, KeyBufferLength, CShort(Key_nr), ClientId) 'Call Btrieve
        If btrGetByPercentage = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16

        Dim DB_Length As Int16          'Length of data to Get
        Dim DB_Ptr As IntPtr            'Pointer to address data are written to
        DB_Length = 2045                'Set the length of data
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string
        Dim KeyBuf As IntPtr
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        ' The percentage goes into the first two bytes of the data buffer; the record replaces it
        ' on success.
        Cmmn_WriteInt16(DB_Ptr, 0, Percentage)   'Set the argument in the Datablock

        btrGetByPercentage = BTRCALL(CShort(Lock_Bias + 44), PositionBlock, DB_Ptr, DB_Length, KeyBuf, KeyBufferLength, CShort(Key_nr)) 'Call Btrieve
        If btrGetByPercentage = 0 Then DBtoStruct(DB_Ptr, DB_Length)
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Dim DB_Length As Int16          'Length of data to Get
        Dim DB_Ptr As IntPtr            'Pointer to address data are written to
        ' Only a 4-byte data buffer is used, because this call returns a value instead of a
        ' record.
        DB_Length = 4
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string

        Dim KB_Ptr As IntPtr
        KB_Ptr = Marshal.AllocHGlobal(KeyBufferLength)
        ' The key buffer is filled from the current field values for this key, so those fields
        ' must be set before the call.
        VartoKB(KB_Ptr, CShort(Key_nr))

        btrFindPercentage = BTRCALLID(CShort(45), PositionBlock, DB_Ptr, DB_Length, KB_Ptr, KeyBufferLength, CShort(Key_nr), ClientId) 'Call Btrieve
        ' The Int16 at offset 0 is the result; Percentage keeps its incoming value if the status
        ' is not 0.
        If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(DB_Ptr, 0)

        Marshal.FreeHGlobal(KB_Ptr)
        Marshal.FreeHGlobal(DB_Ptr)

        Return btrFindPercentage
    End Function

    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim DB_Length As Int16          'Length of data to Get
        Dim DB_Ptr As IntPtr            'Pointer to address data are written to
        DB_Length = 4
        DB_Ptr = Marshal.AllocHGlobal(DB_Length) 'Allocate space for string

        Dim KB_Ptr As IntPtr
        KB_Ptr = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KB_Ptr, CShort(Key_nr))

        btrFindPercentage = BTRCALL(CShort(45), PositionBlock, DB_Ptr, DB_Length, KB_Ptr, KeyBufferLength, CShort(Key_nr)) 'Call Btrieve
        ' Percentage is only written on status 0. The function name carries the status back, since
        ' there is no explicit Return here.
        If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(DB_Ptr, 0)

        Marshal.FreeHGlobal(KB_Ptr)
        Marshal.FreeHGlobal(DB_Ptr)

    End Function

    ''' <summary>
    ''' Key 0 of this table, with one segment.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New KeysStruct.KeySegment0

        Public Class KeySegment0
            ''' <summary>
            ''' Starts as an empty string, so ShortName is never Nothing unless set to Nothing.
            ''' </summary>
            Private sgm00_bdsqlkurz_priv As String = String.Empty

            Public Property ShortName() As String
                Get
                    Return sgm00_bdsqlkurz_priv
                End Get
                Set(ByVal value As String)
                    sgm00_bdsqlkurz_priv = value
                End Set
            End Property

        End Class
        Public Property idx00_key0() As KeysStruct.KeySegment0
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As KeysStruct.KeySegment0)
                idx00_key0_priv = value
            End Set
        End Property


    End Class

End Class

Imports System.Runtime.InteropServices
Imports lybtrcom.Func
Imports lybtrcom.Translate
Imports lybtrcom.Globals

Partial Public Class BtrieveTable21
#Region "'CLASS VARIABLES AND CONSTANTS"
#End Region

    ''' <summary>
    ''' Reads the record with the lowest key in the Key_nr path. On success it loads both the record
    ''' fields and the key properties.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        '... Data buffer alloc
        Dim pBUF As IntPtr
        Dim pbufLen As Int16 = 1118
        pBUF = Marshal.AllocHGlobal(pbufLen)
        '... key buffer alloc
        Dim pKey As IntPtr
        pKey = Marshal.AllocHGlobal(_keyBufferLength)
        ' The lock bias is added to the operation code, so RecordLocks values must be the engine's
        ' bias values. The plain Get First is sent only when the bias is 0.
        Dim stat As Int16 = BTRCALL(Lock_Bias + 12, _pageBuffer, pBUF, pbufLen, pKey, _keyBufferLength, Key_nr)
        If stat = 0 Then
            ' Both buffers are read here, before being freed below. Freeing them first would read
            ' released memory. On failure the record and key properties keep their earlier values.
            DBtoStruct(pBUF, pbufLen)
            KBtoVar(pKey, Key_nr)
        End If
        ' Freed on every path, since nothing between allocation and here returns early.
        Marshal.FreeHGlobal(pKey)
        Marshal.FreeHGlobal(pBUF)
        Return stat
    End Function
    ''' <summary>
    ''' The btrGetLast function retrieves the record in the selected path with the highest key.
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning.</remarks>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        ' Delegates with no lock, so it behaves like the three-argument overload with a zero bias.
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        ' No lock and no client id.
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        '... Data buffer alloc
        Dim pBUF As IntPtr
        Dim pbufLen As Int16 = 1118
        pBUF = Marshal.AllocHGlobal(pbufLen)
        '... key buffer alloc
        Dim pKey As IntPtr
        pKey = Marshal.AllocHGlobal(_keyBufferLength)
        ' The ID variant sends the 16-byte ClientId, so locks and position belong to that client
        ' rather than to the default one.
        Dim stat As Int16 = BTRCALLID(Lock_Bias + 13, _pageBuffer, pBUF, pbufLen, pKey, _keyBufferLength, Key_nr, ClientId)
        If stat = 0 Then
            DBtoStruct(pBUF, pbufLen)
            KBtoVar(pKey, Key_nr)
        End If
        Marshal.FreeHGlobal(pKey)
        Marshal.FreeHGlobal(pBUF)
        Return stat
    End Function
    ''' <summary>
    ''' The btrGetLast function retrieves the record in the selected path with the highest key.
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning.</remarks>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        '... Data buffer alloc
        Dim pBUF As IntPtr
        Dim pbufLen As Int16 = 1118
        pBUF = Marshal.AllocHGlobal(pbufLen)
        '... key buffer alloc
        Dim pKey As IntPtr
        pKey = Marshal.AllocHGlobal(_keyBufferLength)
        ' Get Last is operation 13 plus the lock bias. The result is copied out only when stat is
        ' 0.
        Dim stat As Int16 = BTRCALL(Lock_Bias + 13, _pageBuffer, pBUF, pbufLen, pKey, _keyBufferLength, Key_nr)
        If stat = 0 Then
            DBtoStruct(pBUF, pbufLen)
            KBtoVar(pKey, Key_nr)
        End If
        Marshal.FreeHGlobal(pKey)
        Marshal.FreeHGlobal(pBUF)
        Return stat
    End Function

    ''' <summary>
    ''' The btrGetStat function returns information about the file itself.
    ''' </summary>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If btrGetStat Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetStat() As Int16
        '... Data buffer alloc
        Dim pBUF As IntPtr
        Dim pbufLen As Int16 = 1118
        pBUF = Marshal.AllocHGlobal(pbufLen)
        '... key buffer alloc
        Dim pKey As IntPtr
        pKey = Marshal.AllocHGlobal(_keyBufferLength)
        ' Key number -1 is passed. The stat results come back in the data buffer in this layout:
        ' Int16 record length at 0, Int16 page size at 2, byte index count at 4, byte file version
        ' at 5, Int32 record count at 6.
        Dim stat As Int16 = BTRCALL(15, _pageBuffer, pBUF, pbufLen, pKey, _keyBufferLength, -1)
        ' On failure none of the fields are touched, so pvStatInfo keeps the values from the last
        ' successful stat.
        If stat = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(pBUF, 0)
        End If
        If stat = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(pBUF, 2)
        End If
        If stat = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pBUF, 4)
        End If
        If stat = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(pBUF, 5)
        End If
        If stat = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(pBUF, 6)
        End If
        Marshal.FreeHGlobal(pKey)
        Marshal.FreeHGlobal(pBUF)
        Return stat
    End Function

    ''' <summary>
    ''' The btrSetDirectory function sets the default directory for file opens and file creates. 
    ''' </summary>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        'symbol 0 terminated directory name
        Dim pBuf As IntPtr
        ' pvDirectory must be set first, or GetBytes throws. In this file only a successful
        ' btrGetDirectory assigns it. One extra byte is allocated for the terminating zero written
        ' below.
        Dim dirBytes() As Byte = System.Text.Encoding.Default.GetBytes(pvDirectory)
        pBuf = Marshal.AllocHGlobal(dirBytes.Length + 1)
        Marshal.Copy(dirBytes, 0, pBuf, dirBytes.Length)
        Cmmn_WriteByte(pBuf, dirBytes.Length, 0)
        ' Directory operations are not tied to an open file, so no position block or data buffer
        ' is passed. The path travels in the key buffer with its length given as 0.
        btrSetDirectory = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pBuf, 0, 0, ClientId)
        Marshal.FreeHGlobal(pBuf)
    End Function
    ''' <summary>
    ''' The btrSetDirectory function sets the default directory for file opens and file creates. 
    ''' </summary>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrSetDirectory() As Int16
        'symbol 0 terminated directory name
        Dim pBuf As IntPtr
        ' pvDirectory must already hold a path, or GetBytes throws. In this file only
        ' btrGetDirectory sets it. The extra byte is for the closing zero.
        Dim dirBytes() As Byte = System.Text.Encoding.Default.GetBytes(pvDirectory)
        pBuf = Marshal.AllocHGlobal(dirBytes.Length + 1)
        Marshal.Copy(dirBytes, 0, pBuf, dirBytes.Length)
        Cmmn_WriteByte(pBuf, dirBytes.Length, 0)
        ' No position block or data buffer is passed. The zero-terminated path goes in the key
        ' buffer.
        btrSetDirectory = BTRCALL(17, Nothing, IntPtr.Zero, 0, pBuf, 0, 0)
        Marshal.FreeHGlobal(pBuf)
    End Function
    ''' <summary>
    ''' The btrGetDirectory function returns the default directory for the specified drive, or the default current directory.
    ''' </summary>
    ''' <param name="Disk_Drive_nr">Disk drive number.</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
        '.. buffer allocation for directory name
        Dim pBuf As IntPtr
        pBuf = Marshal.AllocHGlobal(_keyBufferLength)
        ' The directory name comes back zero-terminated in the key buffer. The drive number
        ' travels in the key-number slot.
        btrGetDirectory = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pBuf, _keyBufferLength, Disk_Drive_nr, ClientId)
        'if Succeed, adjust the pvDirectory value 
        If btrGetDirectory = 0 Then
            ' pvDirectory changes only on success. A failed call leaves the previous directory in
            ' place for btrSetDirectory.
            pvDirectory = Marshal.PtrToStringAnsi(pBuf)
        End If
        Marshal.FreeHGlobal(pBuf)
    End Function
    ''' <summary>
    ''' The btrGetDirectory function returns the default directory for the specified drive, or the default current directory.
    ''' </summary>
    ''' <param name="Disk_Drive_nr">Disk drive number.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        '.. buffer allocation for directory name
        Dim pBuf As IntPtr
        pBuf = Marshal.AllocHGlobal(_keyBufferLength)
        btrGetDirectory = BTRCALL(18, Nothing, IntPtr.Zero, 0, pBuf, _keyBufferLength, Disk_Drive_nr)
        'if Succeed, adjust the pvDirectory value 
        If btrGetDirectory = 0 Then
            ' Updated only when the call succeeds. Otherwise pvDirectory keeps its last value.
            pvDirectory = Marshal.PtrToStringAnsi(pBuf)
        End If
        Marshal.FreeHGlobal(pBuf)
    End Function
    ''' <summary>
    ''' The btrGetPosition function returns the current position in the data file
    ''' </summary>
    ''' <param name="Position">Variable that receives the Btrieve Position of current file.</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
        ' Position is passed as the data buffer with length 4. It must point to at least 4
        ' writable bytes owned by the caller, because the engine writes the record position there.
        ' This method neither allocates nor frees that memory.
        btrGetPosition = BTRCALLID(22, _pageBuffer, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' The btrGetPosition function returns the current position in the data file
    ''' </summary>
    ''' <param name="Position">Variable that receives the Btrieve Position of current file.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        ' The caller must supply at least 4 writable bytes at Position, and owns them. The engine
        ' writes the 4-byte position into them.
        btrGetPosition = BTRCALL(22, _pageBuffer, Position, 4, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' The btrGetDirect function returns the record at the given Position.
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <param name="Position">Btrieve Position of record (from btrGetPosition)</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        ' Delegates with no lock bias.
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' The btrGetDirect function returns the record at the given Position.
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <param name="Position">Btrieve Position of record (from btrGetPosition)</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' The btrGetDirect function returns the record at the given Position.
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <param name="Position">Btrieve Position of record (from btrGetPosition)</param>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen)
        Dim lpKeyBufferPtr As System.IntPtr
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        ' Get Direct expects the 4-byte position at the start of the data buffer. Position must
        ' point to at least 4 readable bytes, as filled by btrGetPosition. The record then
        ' overwrites that buffer on success.
        Cmmn_WriteInt32(pBuf, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = BTRCALLID(Lock_Bias + 23, _pageBuffer, pBuf, pbufLen, lpKeyBufferPtr, _keyBufferLength, Key_nr, ClientId)
        If btrGetDirectRecord = 0 Then DBtoStruct(pBuf, pbufLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        Marshal.FreeHGlobal(pBuf)
    End Function
    ''' <summary>
    ''' The btrGetDirect function returns the record at the given Position.
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <param name="Position">Btrieve Position of record (from btrGetPosition)</param>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen)
        Dim lpKeyBufferPtr As System.IntPtr
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        ' The 4-byte position is copied to offset 0 of the data buffer, where the engine reads it.
        ' Position must point to 4 readable bytes.
        Cmmn_WriteInt32(pBuf, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = BTRCALL(Lock_Bias + 23, _pageBuffer, pBuf, pbufLen, lpKeyBufferPtr, _keyBufferLength, Key_nr)
        If btrGetDirectRecord = 0 Then DBtoStruct(pBuf, pbufLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        Marshal.FreeHGlobal(pBuf)
    End Function

    ''' <summary>
    ''' The btrStepNext functions retrieves the next record in the current path. The relative position of the current record determines the result.
    ''' </summary>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' The btrStepNext functions retrieves the next record in the current path. The relative position of the current record determines the result.
    ''' </summary>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' The btrStepNext functions retrieves the next record in the current path. The relative position of the current record determines the result. 
    ''' </summary>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen)
        ' Step operations move in physical order, ignore keys and pass none. Only the record is
        ' read back.
        btrStepNext = BTRCALLID(Lock_Bias + 24, _pageBuffer, pBuf, pbufLen, IntPtr.Zero, 0, 0, ClientId)
        If btrStepNext = 0 Then DBtoStruct(pBuf, pbufLen)
        Marshal.FreeHGlobal(pBuf)
    End Function
    ''' <summary>
    ''' The btrStepNext functions retrieves the next record in the current path. The relative position of the current record determines the result. 
    ''' </summary>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen)
        ' No key buffer is sent, so the key properties are not refreshed by a step.
        btrStepNext = BTRCALL(Lock_Bias + 24, _pageBuffer, pBuf, pbufLen, IntPtr.Zero, 0, 0)
        If btrStepNext = 0 Then DBtoStruct(pBuf, pbufLen)
        Marshal.FreeHGlobal(pBuf)
    End Function

    ''' <summary>
    ''' The btrUnlock function releases a record or group of records that have been locked in this transaction.
    ''' </summary>
    ''' <param name="UnlockKey">Determines which record(s) will be unlocked</param>
    ''' <param name="Position">Btrieve Position of record (from btrGetPosition)</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Dim iLength As Int16
        ' For an IntPtr, Nothing and IntPtr.Zero are the same value, so both tests check one
        ' thing. Without a position the data length is 0, and the engine unlocks by UnlockKey
        ' alone.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            iLength = 0
        Else
            iLength = 4
        End If
        ' UnlockKey goes in the key-number slot. A non-zero Position is read as a 4-byte record
        ' position.
        btrUnlock = BTRCALLID(27, _pageBuffer, Position, iLength, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function
    ''' <summary>
    ''' The btrUnlock function releases a record or group of records that have been locked in this transaction.
    ''' </summary>
    ''' <param name="UnlockKey">Determines which record(s) will be unlocked</param>
    ''' <param name="Position">Btrieve Position of record (from btrGetPosition)</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim iLength As Int16
        ' Nothing equals IntPtr.Zero for an IntPtr. A missing position sends a zero length, so
        ' only UnlockKey decides which locks are released.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            iLength = 0
        Else
            iLength = 4
        End If
        btrUnlock = BTRCALL(27, _pageBuffer, Position, iLength, IntPtr.Zero, 0, UnlockKey)
    End Function

    ''' <summary>
    ''' The btrClearOwner function releases the ownership and frees memory allocated by a previous SETOWNER operation.
    ''' </summary>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        ' No buffers are needed, only the position block of the file whose owner is cleared.
        btrClearOwner = BTRCALLID(30, _pageBuffer, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' The btrClearOwner function releases the ownership and frees memory allocated by a previous SETOWNER operation.
    ''' </summary>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrClearOwner() As Int16
        ' Only the position block is passed. The engine needs no data or key buffer for this
        ' operation.
        btrClearOwner = BTRCALL(30, _pageBuffer, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' The btrStepFirst function retrieves the first record of the file.
    ''' </summary>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' The btrStepFirst function retrieves the first record of the file.
    ''' </summary>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' The btrStepFirst function retrieves the first record of the file.
    ''' </summary>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen) 'allocate the record buffer
        ' The lock bias is added to the code. On failure the record fields keep their previous
        ' values.
        btrStepFirst = BTRCALLID(Lock_Bias + 33, _pageBuffer, pBuf, pbufLen, IntPtr.Zero, 0, 0, ClientId)
        If btrStepFirst = 0 Then DBtoStruct(pBuf, pbufLen)
        Marshal.FreeHGlobal(pBuf)
    End Function
    ''' <summary>
    ''' The btrStepFirst function retrieves the first record of the file.
    ''' </summary>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen) 'allocate the record buffer
        btrStepFirst = BTRCALL(Lock_Bias + 33, _pageBuffer, pBuf, pbufLen, IntPtr.Zero, 0, 0)
        If btrStepFirst = 0 Then DBtoStruct(pBuf, pbufLen)
        Marshal.FreeHGlobal(pBuf)
    End Function

    ''' <summary>
    ''' The btrStepLast function retrieves the last record of the file. 
    ''' </summary>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' The btrStepLast function retrieves the last record of the file. 
    ''' </summary>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' The btrStepLast function retrieves the last record of the file. 
    ''' </summary>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen) 'allocate the record buffer
        ' Same pattern as step first. The record fields change only on success.
        btrStepLast = BTRCALLID(Lock_Bias + 34, _pageBuffer, pBuf, pbufLen, IntPtr.Zero, 0, 0, ClientId)
        If btrStepLast = 0 Then DBtoStruct(pBuf, pbufLen)
        Marshal.FreeHGlobal(pBuf)
    End Function
    ''' <summary>
    ''' The btrStepLast function retrieves the last record of the file. 
    ''' </summary>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen) 'allocate the record buffer
        btrStepLast = BTRCALL(Lock_Bias + 34, _pageBuffer, pBuf, pbufLen, IntPtr.Zero, 0, 0)
        If btrStepLast = 0 Then DBtoStruct(pBuf, pbufLen)
        Marshal.FreeHGlobal(pBuf)
    End Function

    ''' <summary>
    ''' The btrStepPrevious function retrieves the previous record of the file.
    ''' </summary>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' The btrStepPrevious function retrieves the previous record of the file.
    ''' </summary>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The btrStepPrevious function retrieves the previous record of the file.
    ''' </summary>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen) 'allocate the record buffer
        ' A step moves back from the current physical position. With no current record it fails
        ' and the fields are kept.
        btrStepPrevious = BTRCALLID(Lock_Bias + 35, _pageBuffer, pBuf, pbufLen, IntPtr.Zero, 0, 0, ClientId)
        If btrStepPrevious = 0 Then DBtoStruct(pBuf, pbufLen)
        Marshal.FreeHGlobal(pBuf)
    End Function


    ''' <summary>
    ''' The btrStepPrevious function retrieves the previous record of the file.
    ''' </summary>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen) 'allocate the record buffer
        btrStepPrevious = BTRCALL(Lock_Bias + 35, _pageBuffer, pBuf, pbufLen, IntPtr.Zero, 0, 0)
        If btrStepPrevious = 0 Then DBtoStruct(pBuf, pbufLen)
        Marshal.FreeHGlobal(pBuf)
    End Function


    ''' <summary>
    ''' The btrInsertExtended function inserts multiple records with a single operation. This function retrieves the individual field values from the record buffer and inserts them in the representative file.
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pBuf As IntPtr
        Dim bufLen As Int16
        ' Each record takes 1120 bytes, 2 more than the 1118-byte record buffer, and 2 more bytes
        ' lead the whole buffer. Example: 3 records give 1120 * 3 + 2 = 3362. bufLen is Int16, so
        ' 29 records (32482 bytes) is the most that fits; 30 give 33602 and the assignment
        ' overflows before any call is made.
        bufLen = 1120 * pvFieldsExtr.Length + 2
        pBuf = Marshal.AllocHGlobal(bufLen)
        Dim pKey As IntPtr
        pKey = Marshal.AllocHGlobal(_keyBufferLength)
        ' The data buffer must be filled from pvFieldsExtr before the call. The engine reads the
        ' records to insert from it.
        VartoDB_ext(pBuf)
        ' The key buffer comes back holding the key of the last record inserted, which KBtoVar
        ' reads below.
        btrInsertExtended = BTRCALLID(40, _pageBuffer, pBuf, bufLen, pKey, _keyBufferLength, Key_nr, ClientId)
        'reload the keybuffer from the data buffer
        If Key_nr >= 0 Then
            If btrInsertExtended = 0 Then
                KBtoVar(pKey, Key_nr)
            End If
        End If
        ' This is read whatever the status, so after a failed call AmountInserted still holds the
        ' 16-bit count the engine left at offset 0. Read it before pBuf is freed below.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pBuf, 0)
        Marshal.FreeHGlobal(pKey)
        Marshal.FreeHGlobal(pBuf)
    End Function
    ''' <summary>
    ''' The btrInsertExtended function inserts multiple records with a single operation. This function retrieves the individual field values from the record buffer and inserts them in the representative file.
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim pBuf As IntPtr
        Dim bufLen As Int16
        ' Same sizing as the ClientId overload: 1120 bytes per record plus 2, so no more than 29
        ' records fit in the Int16 length.
        bufLen = 1120 * pvFieldsExtr.Length + 2
        pBuf = Marshal.AllocHGlobal(bufLen)
        Dim pKey As IntPtr
        pKey = Marshal.AllocHGlobal(_keyBufferLength)
        VartoDB_ext(pBuf)
        ' Without a client id the default client owns the inserted records' locks.
        btrInsertExtended = BTRCALL(40, _pageBuffer, pBuf, bufLen, pKey, _keyBufferLength, Key_nr)
        'reload the keybuffer from the data buffer
        If Key_nr >= 0 Then
            If btrInsertExtended = 0 Then
                KBtoVar(pKey, Key_nr)
            End If
        End If
        ' Read whatever the status, so a failed call still updates AmountInserted from offset 0.
        ' Read it before pBuf is freed.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pBuf, 0)
        Marshal.FreeHGlobal(pKey)
        Marshal.FreeHGlobal(pBuf)
    End Function

    ''' <summary>
    ''' The btrGetByPercentage function retrieves the record at a given relative position by percentage in the file. Use this function to implement "thumbwheel" functionality
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <param name="Percentage">Percentage into the file to locate the record. An integer value between 0 and 10000</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' The btrGetByPercentage function retrieves the record at a given relative position by percentage in the file. Use this function to implement "thumbwheel" functionality
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <param name="Percentage">Percentage into the file to locate the record. An integer value between 0 and 10000</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' The btrGetByPercentage function retrieves the record at a given relative position by percentage in the file. Use this function to implement "thumbwheel" functionality
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <param name="Percentage">Percentage into the file to locate the record. An integer value between 0 and 10000</param>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen)
        Dim lpKeyBufferPtr As System.IntPtr
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        ' The percentage goes in the first two bytes of the data buffer, and the record overwrites
        ' that buffer on success. The range 0 to 10000 is in hundredths of a percent: 5000 is the
        ' middle of the file.
        Cmmn_WriteInt16(pBuf, 0, Percentage)
        ' The key number selects the path the percentage applies to. The key buffer receives the
        ' key, which is not read.
        btrGetByPercentage = BTRCALLID(Lock_Bias + 44, _pageBuffer, pBuf, pbufLen, lpKeyBufferPtr, _keyBufferLength, Key_nr, ClientId)
        If btrGetByPercentage = 0 Then DBtoStruct(pBuf, pbufLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        Marshal.FreeHGlobal(pBuf)
    End Function
    ''' <summary>
    ''' The btrGetByPercentage function retrieves the record at a given relative position by percentage in the file. Use this function to implement "thumbwheel" functionality
    ''' </summary>
    ''' <param name="Key_nr">Key of reference</param>
    ''' <param name="Percentage">Percentage into the file to locate the record. An integer value between 0 and 10000</param>
    ''' <param name="Lock_Bias">Lock bias of retrieved data.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pBuf As IntPtr
        Dim pbufLen As Int16 = 1118
        pBuf = Marshal.AllocHGlobal(pbufLen)
        Dim lpKeyBufferPtr As System.IntPtr
        lpKeyBufferPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        ' The percentage is written at offset 0 before the call. A successful read replaces it
        ' with the record.
        Cmmn_WriteInt16(pBuf, 0, Percentage)
        btrGetByPercentage = BTRCALL(Lock_Bias + 44, _pageBuffer, pBuf, pbufLen, lpKeyBufferPtr, _keyBufferLength, Key_nr)
        If btrGetByPercentage = 0 Then DBtoStruct(pBuf, pbufLen)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpKeyBufferPtr)
        Marshal.FreeHGlobal(pBuf)
    End Function

    ''' <summary>
    ''' The btrFindPercentage function locates the relative position of a key value in a file by percentage.
    ''' </summary>
    ''' <param name="Key_nr">The key of reference to use while for example we find the record to the value of the key buffer using the Ooperator LE (Less or equal value)</param>
    ''' <param name="Percentage">Integer containing the location within the file expressed as a percentage of the total file.</param>
    ''' <param name="ClientId">16-byte unique value used to identify the client. This can be any of the following values.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Dim pBuf As IntPtr
        pBuf = Marshal.AllocHGlobal(4)
        Dim pKey As IntPtr
        pKey = Marshal.AllocHGlobal(_keyBufferLength)
        ' The key buffer is filled from the current key properties of Key_nr before the call. Set
        ' those properties first, or the percentage is found for stale values.
        VartoKB(pKey, Key_nr)
        ' The result is a 4-byte data buffer, of which only the first Int16 is read.
        btrFindPercentage = BTRCALLID(45, _pageBuffer, pBuf, 4, pKey, _keyBufferLength, Key_nr, ClientId)
        ' Percentage is ByRef and is changed only on success. On failure the caller's value stays
        ' as passed.
        If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(pBuf, 0)
        Marshal.FreeHGlobal(pKey)
        Marshal.FreeHGlobal(pBuf)
    End Function
    ''' <summary>
    ''' The btrFindPercentage function locates the relative position of a key value in a file by percentage.
    ''' </summary>
    ''' <param name="Key_nr">The key of reference to use while for example we find the record to the value of the key buffer using the Ooperator LE (Less or equal value)</param>
    ''' <param name="Percentage">Integer containing the location within the file expressed as a percentage of the total file.</param>
    ''' <returns>Detailed list of Btrieve Error Codes and there meaning is in BtrvCodes.vb</returns>
    ''' <remarks>If Btrieve Error is returned please check BtrvCodes.vb for the correct meaning</remarks>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim pBuf As IntPtr
        pBuf = Marshal.AllocHGlobal(4)
        Dim pKey As IntPtr
        pKey = Marshal.AllocHGlobal(_keyBufferLength)
        ' Key properties for Key_nr must be set before this. VartoKB copies them into the key
        ' buffer the engine searches on.
        VartoKB(pKey, Key_nr)
        btrFindPercentage = BTRCALL(45, _pageBuffer, pBuf, 4, pKey, _keyBufferLength, Key_nr)
        ' Percentage is left unchanged when the call fails.
        If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(pBuf, 0)
        Marshal.FreeHGlobal(pKey)
        Marshal.FreeHGlobal(pBuf)
    End Function


End Class


#Region "'INCLASS MODULE KeysStruct"
Partial Class BtrieveTable21
    ''' <summary>
    ''' Holds one object per index. Each nested class has one property per key segment, and all
    ''' segments start at 0.
    ''' </summary>
    Public Class KeysStruct
        Public Class AlphaNumberKey
            ''' <summary>
            ''' Segments default to 0 until set.
            ''' </summary>
            Private sgm00_rzadatum_priv As Decimal = Convert.ToDecimal(0)
            Property sgm00_rzadatum As Decimal
                Get
                    Return sgm00_rzadatum_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_rzadatum_priv = value
                End Set
            End Property
            Private sgm01_rzalfnr_priv As Decimal = Convert.ToDecimal(0)
            Property AlphaRecordNumber As Decimal
                Get
                    Return sgm01_rzalfnr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_rzalfnr_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Created with the class, so idx01_key1 is never Nothing unless a caller assigns Nothing.
        ''' </summary>
        Private idx01_key1_priv As AlphaNumberKey = New AlphaNumberKey
        Public Property idx01_key1 As AlphaNumberKey
            Get
                Return idx01_key1_priv
            End Get
            Set(ByVal value As AlphaNumberKey)
                idx01_key1_priv = value
            End Set
        End Property
        Public Class DateNumberKey
            ''' <summary>
            ''' Each segment defaults to 0 until a read or a caller fills it.
            ''' </summary>
            Private sgm00_rzdatum_priv As Decimal = Convert.ToDecimal(0)
            Property [Date] As Decimal
                Get
                    Return sgm00_rzdatum_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_rzdatum_priv = value
                End Set
            End Property
            Private sgm01_rzrenr_priv As Decimal = Convert.ToDecimal(0)
            Property RecordNumber As Decimal
                Get
                    Return sgm01_rzrenr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_rzrenr_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' Created eagerly, like idx01_key1, so it can be filled without a null check.
        ''' </summary>
        Private idx00_key0_priv As DateNumberKey = New DateNumberKey
        Public Property idx00_key0 As DateNumberKey
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As DateNumberKey)
                idx00_key0_priv = value
            End Set
        End Property
    End Class
End Class
#End Region

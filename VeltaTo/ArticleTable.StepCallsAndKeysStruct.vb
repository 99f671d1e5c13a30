' Wraps the record-manager calls of lybtrcom.Func for the article table. Each method fills
' unmanaged data and key buffers, calls BTRCALL or, in overloads taking a client id, BTRCALLID
' with that id added as the last argument, frees the buffers and returns the status unchanged.
' Apart from the inserted count at btrInsertExtended, results are copied into instance state only
' when the status is 0. DBtoStruct loads record fields, KBtoVar loads key variables, and stat,
' directory and percentage values go to their own fields or ByRef arguments. All calls except the
' directory ones pass the same _pageBuffer, the one piece of state linking one call to the next.
' Overloads without a lock argument forward RecordLocks.NoRecordLock, and a lock value is added to
' the base operation code.
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class ArticleTable

    ''' <summary>
    ''' Reads by key: the operation is B_GetFirst plus the numeric lock value, and on status 0 both
    ''' the record fields and the variables of key Key_nr are refreshed from the returned buffers.
    ''' </summary>
    Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim dataBuffer As IntPtr
        ' 900 bytes is the fixed record buffer size used by every record-reading method in this
        ' file, and it is handed to the call together with the buffer.
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        ' _pageBuffer is the shared position block, and the key buffer goes with _keyBufferLength
        ' so that KBtoVar can decode key Key_nr from it after the call.
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + lybtrcom.Globals.B_GetFirst, _pageBuffer, dataBuffer, dataLength, keyBuffer, _keyBufferLength, CShort(Key_nr))
        If status = 0 Then
            ' DBtoStruct gets dataLength as it stands after the call, and the key variables are
            ' loaded from the same successful call.
            DBtoStruct(dataBuffer, dataLength)
            KBtoVar(keyBuffer, CShort(Key_nr))
        End If
        ' Both buffers are released whatever the status. On a non-zero status no instance field is
        ' touched, so record and key variables keep their earlier values.
        Marshal.FreeHGlobal(keyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Two-argument forwarders like this one fix the lock to NoRecordLock and pass every other
    ''' argument through unchanged.
    ''' </summary>
    Public Overridable Function btrGetLast(Key_nr As KeyName, ClientId As Byte()) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same flow as btrGetFirst with base operation 13. With NoRecordLock, the code sent is 13 plus
    ''' that enum's numeric value.
    ''' </summary>
    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 13S, _pageBuffer, dataBuffer, dataLength, keyBuffer, _keyBufferLength, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
            KBtoVar(keyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Identical to the overload above, except that BTRCALL is used and no client id is sent.
    ''' </summary>
    Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 13S, _pageBuffer, dataBuffer, dataLength, keyBuffer, _keyBufferLength, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
            KBtoVar(keyBuffer, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Reads file statistics, not a record. Key number -1 is passed and the key buffer is never
    ''' read back; on status 0 five values are decoded from fixed offsets of the data buffer into
    ''' pvStatInfo.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        Dim status As Short = lybtrcom.Func.BTRCALL(15S, _pageBuffer, dataBuffer, dataLength, keyBuffer, _keyBufferLength, -1S)
        ' Layout decoded: offsets 0 and 2 hold 16-bit values, offsets 4 and 5 single bytes, and
        ' offset 6 a 32-bit value, so the last field occupies bytes 6 to 9 of the 900-byte buffer.
        If status = 0 Then
            pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(dataBuffer, 0)
        End If
        ' status does not change between these checks, so either all five fields are set or none
        ' is, and pvStatInfo keeps its older values on failure.
        If status = 0 Then
            pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(dataBuffer, 2)
        End If
        If status = 0 Then
            pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(dataBuffer, 4)
        End If
        If status = 0 Then
            pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(dataBuffer, 5)
        End If
        If status = 0 Then
            pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(dataBuffer, 6)
        End If
        Marshal.FreeHGlobal(keyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    Public Overridable Function btrSetDirectory(ClientId As Byte()) As Short
        ' The buffer is one byte longer than the encoded path to hold the trailing zero. For a
        ' 7-byte path that is 8 bytes, with the zero at index 7. pvDirectory must be set
        ' first, because a Nothing value throws.
        Dim dirBytes As Byte() = Encoding.Default.GetBytes(pvDirectory)
        ' Example: a 7-byte path needs an 8-byte buffer, with the zero written at index 7.
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(dirBytes.Length + 1)
        Marshal.Copy(dirBytes, 0, keyBuffer, dirBytes.Length)
        lybtrcom.Translate.Cmmn_WriteByte(keyBuffer, dirBytes.Length, CByte(0))
        Dim operation As Integer = 17
        Dim dataBuffer As IntPtr = IntPtr.Zero
        Dim status As Short
        Dim dataLength As Short = 0
        ' No position block (Nothing), no data buffer and a key length of 0 are sent. The path
        ' travels in the zero-terminated key buffer while the key-length argument stays 0.
        status = lybtrcom.Func.BTRCALLID(CShort(operation), Nothing, dataBuffer, dataLength, keyBuffer, 0S, 0S, ClientId)
        ' Only the key buffer was allocated, so it is the only one freed; dataBuffer stays
        ' IntPtr.Zero throughout.
        Marshal.FreeHGlobal(keyBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Same steps as the client-id overload above, sent through BTRCALL with no client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        ' Encoding.Default is the system ANSI code page on .NET Framework but UTF-8 on .NET Core
        ' and later, so non-ASCII paths may encode to different byte counts.
        Dim dirBytes As Byte() = Encoding.Default.GetBytes(pvDirectory)
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(dirBytes.Length + 1)
        Marshal.Copy(dirBytes, 0, keyBuffer, dirBytes.Length)
        lybtrcom.Translate.Cmmn_WriteByte(keyBuffer, dirBytes.Length, CByte(0))
        Dim operation As Integer = 17
        Dim dataBuffer As IntPtr = IntPtr.Zero
        Dim status As Short
        Dim dataLength As Short = 0
        status = lybtrcom.Func.BTRCALL(CShort(operation), Nothing, dataBuffer, dataLength, keyBuffer, 0S, 0S)
        Marshal.FreeHGlobal(keyBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Disk_Drive_nr goes in the key-number slot. On status 0 the key buffer is read back as text
    ''' into pvDirectory, the same field btrSetDirectory sends; on failure pvDirectory keeps its old
    ''' value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short, ClientId As Byte()) As Short
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        Dim operation As Integer = 18
        Dim dataBuffer As IntPtr = IntPtr.Zero
        Dim status As Short
        Dim dataLength As Short = 0
        status = lybtrcom.Func.BTRCALLID(CShort(operation), Nothing, dataBuffer, dataLength, keyBuffer, _keyBufferLength, Disk_Drive_nr, ClientId)
        If status = 0 Then
            ' PtrToStringAnsi reads up to the first zero byte, so this relies on a terminator
            ' within the _keyBufferLength bytes; AllocHGlobal does not clear the memory
            ' beforehand.
            pvDirectory = Marshal.PtrToStringAnsi(keyBuffer)
        End If
        Marshal.FreeHGlobal(keyBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Same as the overload above via BTRCALL; pvDirectory is again replaced only on status 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short) As Short
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        Dim operation As Integer = 18
        Dim dataBuffer As IntPtr = IntPtr.Zero
        Dim status As Short
        Dim dataLength As Short = 0
        status = lybtrcom.Func.BTRCALL(CShort(operation), Nothing, dataBuffer, dataLength, keyBuffer, _keyBufferLength, Disk_Drive_nr)
        If status = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(keyBuffer)
        End If
        Marshal.FreeHGlobal(keyBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Nothing is allocated or freed here: Position itself is the data buffer, so the caller must
    ''' own at least 4 bytes at that address. The pointer value is not reassigned, and _pageBuffer
    ''' is sent as the position block.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ClientId As Byte()) As Short
        Dim operation As Integer = 22
        Dim positionBlock As Byte() = _pageBuffer
        Dim dataBuffer As IntPtr = Position
        Dim status As Short
        ' 4 bytes is the position size; btrGetDirectRecord reads the same 4 bytes back from a
        ' Position pointer, and btrUnlock sends the same length.
        Dim dataLength As Short = 4
        status = lybtrcom.Func.BTRCALLID(CShort(operation), positionBlock, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S, ClientId)
        Return status
    End Function

    ''' <summary>
    ''' Same as the overload above via BTRCALL, with the same 4-byte caller-owned buffer at
    ''' Position.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Dim operation As Integer = 22
        Dim positionBlock As Byte() = _pageBuffer
        Dim dataBuffer As IntPtr = Position
        Dim status As Short
        Dim dataLength As Short = 4
        status = lybtrcom.Func.BTRCALL(CShort(operation), positionBlock, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S)
        Return status
    End Function

    ''' <summary>
    ''' Forwarder with NoRecordLock; Position passes through untouched.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, ClientId As Byte()) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads a record at a stored position. The first 4 bytes at Position, the size btrGetPosition
    ''' uses, are copied to the start of the 900-byte data buffer, and the call uses base operation
    ''' 23 plus the lock value.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        ' Position must point at 4 readable bytes. Only those 4 bytes are copied into the buffer;
        ' the rest of the 900 bytes are not set before the call.
        lybtrcom.Translate.Cmmn_WriteInt32(dataBuffer, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        ' The key buffer receives the key, but unlike btrGetFirst the key variables keep their
        ' earlier values and only the record fields are refreshed.
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 23S, _pageBuffer, dataBuffer, dataLength, KeyBuffer, _keyBufferLength, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Same as the client-id overload via BTRCALL; only DBtoStruct runs on success here as well.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        ' Same 4-byte seed as above, taken from Position.
        lybtrcom.Translate.Cmmn_WriteInt32(dataBuffer, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 23S, _pageBuffer, dataBuffer, dataLength, KeyBuffer, _keyBufferLength, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    Public Overridable Function btrStepNext(ClientId As Byte()) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step calls move without a key: the key buffer is IntPtr.Zero with length 0 and key number 0,
    ''' so on status 0 only the record fields are loaded. The base operation is 24 plus the lock
    ''' value.
    ''' </summary>
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 24S, _pageBuffer, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S, ClientId)
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Same as above via BTRCALL; on failure the record fields stay as they were.
    ''' </summary>
    Public Overridable Function btrStepNext(Lock_Bias As RecordLocks) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 24S, _pageBuffer, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S)
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' UnlockKey is cast into the key-number slot, and Position is passed straight through as the
    ''' data buffer without any copy into new memory.
    ''' </summary>
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr, ClientId As Byte()) As Short
        Dim status, dataLength As Short
        ' For an IntPtr, Nothing equals IntPtr.Zero, so both tests check the same thing. A zero
        ' pointer sends length 0; any other pointer sends 4, matching the position size.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            dataLength = 0
        Else
            dataLength = 4
        End If
        status = lybtrcom.Func.BTRCALLID(27S, _pageBuffer, Position, dataLength, IntPtr.Zero, 0S, CShort(UnlockKey), ClientId)
        Return status
    End Function

    ''' <summary>
    ''' Same rule as above via BTRCALL: zero pointer gives length 0, otherwise 4.
    ''' </summary>
    Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr) As Short
        Dim status, dataLength As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            dataLength = 0
        Else
            dataLength = 4
        End If
        status = lybtrcom.Func.BTRCALL(27S, _pageBuffer, Position, dataLength, IntPtr.Zero, 0S, CShort(UnlockKey))
        Return status
    End Function

    ''' <summary>
    ''' Sends operation 30 with only the position block: no data, no key and key number 0, so no
    ''' instance field changes and only the status comes back.
    ''' </summary>
    Public Overridable Function btrClearOwner(ClientId As Byte()) As Short
        Dim operation As Integer = 30
        Dim positionBlock As Byte() = _pageBuffer
        Dim dataBuffer As IntPtr = IntPtr.Zero
        Dim status As Short
        Dim dataLength As Short = 0
        status = lybtrcom.Func.BTRCALLID(CShort(operation), positionBlock, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S, ClientId)
        Return status
    End Function

    ''' <summary>
    ''' Same as above via BTRCALL.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        Dim operation As Integer = 30
        Dim positionBlock As Byte() = _pageBuffer
        Dim dataBuffer As IntPtr = IntPtr.Zero
        Dim status As Short
        Dim dataLength As Short = 0
        status = lybtrcom.Func.BTRCALL(CShort(operation), positionBlock, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S)
        Return status
    End Function

    ''' <summary>
    ''' Forwarder with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepFirst(ClientId As Byte()) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Key-less step like btrStepNext, with base operation 33 plus the lock value; only record
    ''' fields are refreshed.
    ''' </summary>
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 33S, _pageBuffer, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S, ClientId)
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Same as above via BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 33S, _pageBuffer, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S)
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Forwarder with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepLast(ClientId As Byte()) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Key-less step with base operation 34 plus the lock value; the key variables are left alone.
    ''' </summary>
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 34S, _pageBuffer, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S, ClientId)
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Same as above via BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(Lock_Bias As RecordLocks) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 34S, _pageBuffer, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S)
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Forwarder with NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ClientId As Byte()) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Key-less step with base operation 35 plus the lock value; only DBtoStruct runs, and only on
    ''' status 0.
    ''' </summary>
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 35S, _pageBuffer, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S, ClientId)
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Same as above via BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 35S, _pageBuffer, dataBuffer, dataLength, IntPtr.Zero, 0S, 0S)
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Sends many records in one call with operation 40. VartoDB_ext fills the buffer from the
    ''' extended-field data, KBtoVar runs only for a non-negative Key_nr and status 0, and the
    ''' inserted count is then read from the buffer.
    ''' </summary>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName, ClientId As Byte()) As Short
        Dim dataBuffer As IntPtr
        ' Size is 902 bytes per pvFieldsExtr entry plus 2; for 3 entries that is 902*3+2 = 2708.
        ' With 37 entries the result is 33376, which is above 32767, so CShort throws
        ' OverflowException. A Nothing pvFieldsExtr throws before any allocation.
        Dim dataLength As Short = CShort(902 * pvFieldsExtr.Length + 2)
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        VartoDB_ext(dataBuffer)
        Dim status As Short = lybtrcom.Func.BTRCALLID(40S, _pageBuffer, dataBuffer, dataLength, keyBuffer, _keyBufferLength, CShort(Key_nr), ClientId)
        ' CInt compares the enum's numeric value, so a negative Key_nr skips KBtoVar even when the
        ' call succeeds.
        If CInt(Key_nr) >= 0 AndAlso status = 0 Then
            KBtoVar(keyBuffer, CShort(Key_nr))
        End If
        ' This read is not guarded by status, so AmountInserted is overwritten on failure too,
        ' with whatever offset 0 of the buffer then holds.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(dataBuffer, 0)
        Marshal.FreeHGlobal(keyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Same as above via BTRCALL, including the size rule and the unguarded count read.
    ''' </summary>
    Public Overridable Function btrInsertExtended(Key_nr As KeyName) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = CShort(902 * pvFieldsExtr.Length + 2)
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        VartoDB_ext(dataBuffer)
        Dim status As Short = lybtrcom.Func.BTRCALL(40S, _pageBuffer, dataBuffer, dataLength, keyBuffer, _keyBufferLength, CShort(Key_nr))
        If CInt(Key_nr) >= 0 AndAlso status = 0 Then
            KBtoVar(keyBuffer, CShort(Key_nr))
        End If
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(dataBuffer, 0)
        Marshal.FreeHGlobal(keyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Forwarder with NoRecordLock; Percentage passes through unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, ClientId As Byte()) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The percentage is written as a 16-bit value at offset 0 of the data buffer before the call,
    ''' which uses base operation 44 plus the lock value. On status 0 the record fields are loaded,
    ''' but the key buffer is not read back.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks, ClientId As Byte()) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        lybtrcom.Translate.Cmmn_WriteInt16(dataBuffer, 0, Percentage)
        Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 44S, _pageBuffer, dataBuffer, dataLength, KeyBuffer, _keyBufferLength, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Same as above via BTRCALL; the key variables again keep their earlier values.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 900
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        lybtrcom.Translate.Cmmn_WriteInt16(dataBuffer, 0, Percentage)
        Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 44S, _pageBuffer, dataBuffer, dataLength, KeyBuffer, _keyBufferLength, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataBuffer, dataLength)
        End If
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Works the reverse way of btrGetByPercentage. VartoKB first writes the current variables of
    ''' key Key_nr into the key buffer, so they must be set beforehand. On status 0 a 16-bit value
    ''' from offset 0 comes back through Percentage, which stays unchanged on failure.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short, ClientId As Byte()) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 4
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        VartoKB(keyBuffer, CShort(Key_nr))
        Dim status As Short = lybtrcom.Func.BTRCALLID(45S, _pageBuffer, dataBuffer, dataLength, keyBuffer, _keyBufferLength, CShort(Key_nr), ClientId)
        If status = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(dataBuffer, 0)
        End If
        Marshal.FreeHGlobal(keyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    ''' <summary>
    ''' Same as above via BTRCALL; operation 45 takes no lock value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim dataBuffer As IntPtr
        Dim dataLength As Short = 4
        dataBuffer = Marshal.AllocHGlobal(dataLength)
        Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)
        VartoKB(keyBuffer, CShort(Key_nr))
        Dim status As Short = lybtrcom.Func.BTRCALL(45S, _pageBuffer, dataBuffer, dataLength, keyBuffer, _keyBufferLength, CShort(Key_nr))
        If status = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(dataBuffer, 0)
        End If
        Marshal.FreeHGlobal(keyBuffer)
        Marshal.FreeHGlobal(dataBuffer)
        Return status
    End Function

    Partial Public Class KeysStruct
        ''' <summary>
        ''' Holds one object per key index, 0 through 22, as the idxNN_keyN names show. Index 0,
        ''' index 1 and indexes 3 to 7 use the named segment types, and the rest use KeyIndexNN
        ''' types.
        ''' </summary>
        Private idx22_key22_priv As KeyIndex22
        Private idx17_key17_priv As KeyIndex17
        Private idx12_key12_priv As KeyIndex12
        Private idx07_key7_priv As EanESegment
        Private idx02_key2_priv As KeyIndex02
        Private idx19_key19_priv As KeyIndex19
        Private idx14_key14_priv As KeyIndex14
        Private idx09_key9_priv As KeyIndex09
        Private idx04_key4_priv As EanBSegment
        Private idx21_key21_priv As KeyIndex21
        Private idx16_key16_priv As KeyIndex16
        Private idx11_key11_priv As KeyIndex11
        Private idx06_key6_priv As EanDSegment
        Private idx01_key1_priv As DescriptionSegment
        Private idx18_key18_priv As KeyIndex18
        Private idx13_key13_priv As KeyIndex13
        Private idx08_key8_priv As KeyIndex08
        Private idx03_key3_priv As EanASegment
        Private idx20_key20_priv As KeyIndex20
        Private idx15_key15_priv As KeyIndex15
        Private idx10_key10_priv As KeyIndex10
        Private idx05_key5_priv As EanCSegment
        Private idx00_key0_priv As ArticleNumberSegment

        ''' <summary>
        ''' Creates every segment up front, so each field holds an instance from construction and
        ''' callers can write into a property's members without a Nothing check, unless a setter
        ''' later stores Nothing.
        ''' </summary>
        Public Sub New()
            idx22_key22_priv = New KeyIndex22
            idx17_key17_priv = New KeyIndex17
            idx12_key12_priv = New KeyIndex12
            idx07_key7_priv = New EanESegment
            idx02_key2_priv = New KeyIndex02
            idx19_key19_priv = New KeyIndex19
            idx14_key14_priv = New KeyIndex14
            idx09_key9_priv = New KeyIndex09
            idx04_key4_priv = New EanBSegment
            idx21_key21_priv = New KeyIndex21
            idx16_key16_priv = New KeyIndex16
            idx11_key11_priv = New KeyIndex11
            idx06_key6_priv = New EanDSegment
            idx01_key1_priv = New DescriptionSegment
            idx18_key18_priv = New KeyIndex18
            idx13_key13_priv = New KeyIndex13
            idx08_key8_priv = New KeyIndex08
            idx03_key3_priv = New EanASegment
            idx20_key20_priv = New KeyIndex20
            idx15_key15_priv = New KeyIndex15
            idx10_key10_priv = New KeyIndex10
            idx05_key5_priv = New EanCSegment
            idx00_key0_priv = New ArticleNumberSegment
        End Sub

        ''' <summary>
        ''' Getters return the stored reference and setters replace it as given, so the caller and
        ''' this object then share one instance; every property shown follows this pattern.
        ''' </summary>
        Public Property idx22_key22 As KeyIndex22
            Get
                Return idx22_key22_priv
            End Get
            Set(value As KeyIndex22)
                idx22_key22_priv = value
            End Set
        End Property

        Public Property idx17_key17 As KeyIndex17
            Get
                Return idx17_key17_priv
            End Get
            Set(value As KeyIndex17)
                idx17_key17_priv = value
            End Set
        End Property

        Public Property idx12_key12 As KeyIndex12
            Get
                Return idx12_key12_priv
            End Get
            Set(value As KeyIndex12)
                idx12_key12_priv = value
            End Set
        End Property

        Public Property idx07_key7 As EanESegment
            Get
                Return idx07_key7_priv
            End Get
            Set(value As EanESegment)
                idx07_key7_priv = value
            End Set
        End Property

        Public Property idx02_key2 As KeyIndex02
            Get
                Return idx02_key2_priv
            End Get
            Set(value As KeyIndex02)
                idx02_key2_priv = value
            End Set
        End Property

        Public Property idx19_key19 As KeyIndex19
            Get
                Return idx19_key19_priv
            End Get
            Set(value As KeyIndex19)
                idx19_key19_priv = value
            End Set
        End Property

        Public Property idx14_key14 As KeyIndex14
            Get
                Return idx14_key14_priv
            End Get
            Set(value As KeyIndex14)
                idx14_key14_priv = value
            End Set
        End Property

        Public Property idx09_key9 As KeyIndex09
            Get
                Return idx09_key9_priv
            End Get
            Set(value As KeyIndex09)
                idx09_key9_priv = value
            End Set
        End Property

        Public Property idx04_key4 As EanBSegment
            Get
                Return idx04_key4_priv
            End Get
            Set(value As EanBSegment)
                idx04_key4_priv = value
            End Set
        End Property

        Public Property idx21_key21 As KeyIndex21
            Get
                Return idx21_key21_priv
            End Get
            Set(value As KeyIndex21)
                idx21_key21_priv = value
            End Set
        End Property

        Public Property idx16_key16 As KeyIndex16
            Get
                Return idx16_key16_priv
            End Get
            Set(value As KeyIndex16)
                idx16_key16_priv = value
            End Set
        End Property

        Public Property idx11_key11 As KeyIndex11
            Get
                Return idx11_key11_priv
            End Get
            Set(value As KeyIndex11)
                idx11_key11_priv = value
            End Set
        End Property

        Public Property idx06_key6 As EanDSegment
            Get
                Return idx06_key6_priv
            End Get
            Set(value As EanDSegment)
                idx06_key6_priv = value
            End Set
        End Property

        ''' <summary>
        ''' Uses DescriptionSegment rather than a KeyIndex type; as with the others, the setter
        ''' accepts Nothing and stores it.
        ''' </summary>
        Public Property idx01_key1 As DescriptionSegment
            Get
                Return idx01_key1_priv
            End Get
            Set(value As DescriptionSegment)
                idx01_key1_priv = value
            End Set
        End Property

        Public Property idx18_key18 As KeyIndex18
            Get
                Return idx18_key18_priv
            End Get
            Set(value As KeyIndex18)
                idx18_key18_priv = value
            End Set
        End Property

        Public Property idx13_key13 As KeyIndex13
            Get
                Return idx13_key13_priv
            End Get
            Set(value As KeyIndex13)
                idx13_key13_priv = value
            End Set
        End Property

        Public Property idx08_key8 As KeyIndex08
            Get
                Return idx08_key8_priv
            End Get
            Set(value As KeyIndex08)
                idx08_key8_priv = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning here swaps in a different EanASegment object. References taken earlier through
        ''' the getter keep pointing at the old instance.
        ''' </summary>
        Public Property idx03_key3 As EanASegment
            Get
                Return idx03_key3_priv
            End Get
            Set(value As EanASegment)
                idx03_key3_priv = value
            End Set
        End Property
    End Class
End Class

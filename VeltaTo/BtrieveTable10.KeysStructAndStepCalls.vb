' Wraps Btrieve engine calls for this table. Each call passes an operation code, with any lock
' bias added, and the shared PositionBlock to Func.BTRCALL, or to Func.BTRCALLID when a ClientId
' is given. Record-reading calls allocate unmanaged data and key buffers, copy results into the
' instance through DBtoStruct or KBtoVar only when the status is 0, free both buffers and return
' the raw status. Shorter overloads only fill in RecordLocks.NoRecordLock or drop the ClientId.
' Step, position, unlock and percentage calls work from whatever position PositionBlock holds
' after earlier calls on the same instance.
Option Strict Off
Option Explicit On

Imports System.Text
Imports lybtrcom

Partial Public Class BtrieveTable10

    ''' <summary>
    ''' Holds the key values as .NET objects; key 0 here has a single Decimal segment.
    ''' </summary>
    Class KeysStruct

        ''' <summary>
        ''' One segment of key 0; FapWsnr starts at 0 so an unread key never holds an undefined
        ''' value.
        ''' </summary>
        Class Key0Segment
            Private sgm00_fapwsnr_priv As Decimal
            Public Overloads Property FapWsnr() As Decimal
                Get
                    Return sgm00_fapwsnr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_fapwsnr_priv = value
                End Set
            End Property
            Public Sub New()
                sgm00_fapwsnr_priv = Convert.ToDecimal(0)
            End Sub
        End Class
        ''' <summary>
        ''' Created with each KeysStruct, so idx00_key0 is never Nothing unless a caller assigns
        ''' Nothing through the setter.
        ''' </summary>
        Dim idx00_key0_priv As New Key0Segment
        Public Property idx00_key0() As Key0Segment
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As Key0Segment)
                idx00_key0_priv = value
            End Set
        End Property
        Public Sub New()
        End Sub
    End Class


    ''' <summary>
    ''' Reads the record at the low end of the given key's order, with the lock bias added to
    ''' operation 12. On success it loads both the record and the returned key into the instance; on
    ''' any other status the instance keeps its old values.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim locKeyBuffer As IntPtr
        Dim loc_stat As Short
        ' Fixed 750-byte data buffer. The length goes to the engine as a Short, so a record larger
        ' than this cannot be read in one call.
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        ' The key buffer uses the table-wide _keyBufferLength so that KBtoVar can unpack any key
        ' number from it.
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        ' Operation and bias are summed here, for example 12 plus a bias gives a single operation
        ' code; the key number selects the index the engine walks.
        loc_stat = Func.BTRCALL(12 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, Key_nr)
        ' Only status 0 means the buffers hold a record, so the copy-back is skipped otherwise to
        ' avoid reading garbage.
        If loc_stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
            Call KBtoVar(locKeyBuffer, Key_nr)
        End If
        ' Both buffers are freed whether or not the call succeeded; the status is returned only
        ' after the copies out of them are done.
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrGetFirst = loc_stat
    End Function

    ''' <summary>
    ''' Same as the full overload with no record lock; the ClientId goes through unchanged to
    ''' BTRCALLID.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Mirror of btrGetFirst with operation 13 and a ClientId, so the call runs under that client's
    ''' identity rather than the default one.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim locKeyBuffer As IntPtr
        Dim loc_stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        ' The data buffer length passed is the same 750 bytes; the engine may write less, and
        ' DBtoStruct is still handed the full size.
        loc_stat = Func.BTRCALLID(13 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, Key_nr, ClientId)
        If loc_stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
            Call KBtoVar(locKeyBuffer, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrGetLast = loc_stat
    End Function

    ''' <summary>
    ''' Same as the ClientId overload but through BTRCALL, so the engine applies its default client
    ''' context.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim locKeyBuffer As IntPtr
        Dim loc_stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        loc_stat = Func.BTRCALL(13 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, Key_nr)
        If loc_stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
            Call KBtoVar(locKeyBuffer, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrGetLast = loc_stat
    End Function

    ''' <summary>
    ''' Reads file statistics into pvStatInfo rather than into the record fields; neither DBtoStruct
    ''' nor KBtoVar is called.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim locKeyBuffer As IntPtr
        Dim loc_stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        ' Operation 15 gets CShort(-1) as its key number instead of an index, and the key buffer
        ' is supplied but never read afterwards.
        loc_stat = Func.BTRCALL(15, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, CShort(-1))
        ' Layout read from the returned buffer: Int16 record length at 0, Int16 page size at 2,
        ' one byte index count at 4, one byte version at 5, Int32 record count at 6. On a nonzero
        ' status none of the five fields change.
        If loc_stat = 0 Then
            pvStatInfo.RecordLength = Translate.Cmmn_ReadInt16(loc_Buff_h, 0)
        End If
        If loc_stat = 0 Then
            pvStatInfo.PageSize = Translate.Cmmn_ReadInt16(loc_Buff_h, 2)
        End If
        If loc_stat = 0 Then
            pvStatInfo.NrOfIndexes = Translate.Cmmn_ReadByte(loc_Buff_h, 4)
        End If
        If loc_stat = 0 Then
            pvStatInfo.FileVersion = Translate.Cmmn_ReadByte(loc_Buff_h, 5)
        End If
        If loc_stat = 0 Then
            pvStatInfo.RecordCount = Translate.Cmmn_ReadInt32(loc_Buff_h, 6)
        End If
        ' Freed in the same order as the other calls; pvStatInfo already holds copies, so nothing
        ' points into the buffer afterwards.
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrGetStat = loc_stat
    End Function

    ''' <summary>
    ''' Sends pvDirectory to the engine as a zero-terminated ANSI string; pvDirectory must not be
    ''' Nothing, because Encoding.GetByteCount throws on a null string.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        Dim locDirBuf As IntPtr
        ' One extra byte for the terminator. For example, a seven-byte directory name gets an
        ' eight-byte buffer.
        locDirBuf = Runtime.InteropServices.Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, locDirBuf, Encoding.Default.GetByteCount(pvDirectory))
        ' Writes the terminating zero just past the copied bytes, at offset equal to the byte
        ' count, which the extra allocated byte leaves room for.
        Translate.Cmmn_WriteByte(locDirBuf, Encoding.Default.GetByteCount(pvDirectory), 0)
        ' The directory travels in the key buffer slot with a length of 0, and no PositionBlock or
        ' data buffer is used, so this call does not depend on an open file.
        btrSetDirectory = Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, locDirBuf, 0, 0, ClientId)
        Runtime.InteropServices.Marshal.FreeHGlobal(locDirBuf)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim locDirBuf As IntPtr
        locDirBuf = Runtime.InteropServices.Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, locDirBuf, Encoding.Default.GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(locDirBuf, Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, locDirBuf, 0, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(locDirBuf)
    End Function

    ''' <summary>
    ''' Asks for the directory of the given drive number and stores it in pvDirectory only on status
    ''' 0, so a failure leaves the old value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        Dim locDirBuf As IntPtr
        ' The reply lands in a buffer of _keyBufferLength bytes, so a longer directory name than
        ' that cannot be returned.
        locDirBuf = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        btrGetDirectory = Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, locDirBuf, _keyBufferLength, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then
            ' PtrToStringAnsi stops at the first zero byte, so the engine's zero-terminated reply
            ' becomes a .NET string without trailing bytes.
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(locDirBuf)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(locDirBuf)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim locDirBuf As IntPtr
        locDirBuf = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        btrGetDirectory = Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, locDirBuf, _keyBufferLength, Disk_Drive_nr)
        If btrGetDirectory = 0 Then
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(locDirBuf)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(locDirBuf)
    End Function

    ''' <summary>
    ''' The engine writes a four-byte position into the memory Position points to; the caller must
    ''' supply at least four writable bytes, and the pointer itself is not reassigned.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPosition = Func.BTRCALLID(22, PositionBlock, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = Func.BTRCALL(22, PositionBlock, Position, 4, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock and the ClientId passed on.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock, without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the record at a position saved earlier by btrGetPosition, with the lock bias added to
    ''' operation 23. Only the record is copied back, never the key, even though a key buffer is
    ''' supplied.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        Dim locKeyBuffer As IntPtr
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        ' The four bytes at Position are copied into the start of the data buffer, because the
        ' engine reads the target position from the same buffer it then overwrites with the
        ' record.
        Call Translate.Cmmn_WriteInt32(loc_Buff_h, 0, Translate.Cmmn_ReadInt32(Position, 0))
        Stat = Func.BTRCALLID(23 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, Key_nr, ClientId)
        If Stat = 0 Then
            ' DBtoStruct runs only on status 0; otherwise the buffer may still hold just the
            ' position bytes.
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrGetDirectRecord = Stat
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        Dim locKeyBuffer As IntPtr
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        Call Translate.Cmmn_WriteInt32(loc_Buff_h, 0, Translate.Cmmn_ReadInt32(Position, 0))
        Stat = Func.BTRCALL(23 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, Key_nr)
        If Stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrGetDirectRecord = Stat
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock and the ClientId passed on.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock, without a ClientId.
    ''' </summary>
    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Moves to the next record from the current position without using any key, which is why the
    ''' key buffer is IntPtr.Zero with length 0 and key number 0.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        ' Operation 24 plus the lock bias; on a nonzero status the record fields keep the previous
        ' record.
        Stat = Func.BTRCALLID(24 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, IntPtr.Zero, 0, 0, ClientId)
        If Stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrStepNext = Stat
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        Stat = Func.BTRCALL(24 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, IntPtr.Zero, 0, 0)
        If Stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrStepNext = Stat
    End Function

    ''' <summary>
    ''' Releases locks through operation 27, with UnlockKey passed in the key number slot. A zero
    ''' Position sends a data length of 0, and any other pointer sends 4, so the engine reads a
    ''' four-byte position from it.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim loc_Buff_Size As Short
        ' IntPtr compared with Nothing equals IntPtr.Zero, so this branch is taken only for a null
        ' pointer.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            loc_Buff_Size = 0
        Else
            loc_Buff_Size = 4
        End If
        btrUnlock = Func.BTRCALLID(27, PositionBlock, Position, loc_Buff_Size, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim loc_Buff_Size As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            loc_Buff_Size = 0
        Else
            loc_Buff_Size = 4
        End If
        btrUnlock = Func.BTRCALL(27, PositionBlock, Position, loc_Buff_Size, IntPtr.Zero, 0, UnlockKey)
    End Function

    ''' <summary>
    ''' Operation 30 takes no data or key, only the PositionBlock of the open file.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        btrClearOwner = Func.BTRCALLID(30, PositionBlock, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = Func.BTRCALL(30, PositionBlock, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock and the ClientId passed on.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock, without a ClientId.
    ''' </summary>
    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus bias; like the other step calls it passes no key buffer, so only the
    ''' record fields change.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        Stat = Func.BTRCALLID(33 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, IntPtr.Zero, 0, 0, ClientId)
        If Stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrStepFirst = Stat
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        Stat = Func.BTRCALL(33 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, IntPtr.Zero, 0, 0)
        If Stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrStepFirst = Stat
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock and the ClientId passed on.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock, without a ClientId.
    ''' </summary>
    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus bias, keyless like the other steps; the record loads only on status 0.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        Stat = Func.BTRCALLID(34 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, IntPtr.Zero, 0, 0, ClientId)
        If Stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrStepLast = Stat
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        Stat = Func.BTRCALL(34 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, IntPtr.Zero, 0, 0)
        If Stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrStepLast = Stat
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock and the ClientId passed on.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock, without a ClientId.
    ''' </summary>
    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus bias, stepping back from the current position; the record loads only on
    ''' status 0.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        Stat = Func.BTRCALLID(35 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, IntPtr.Zero, 0, 0, ClientId)
        If Stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrStepPrevious = Stat
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        Stat = Func.BTRCALL(35 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, IntPtr.Zero, 0, 0)
        If Stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrStepPrevious = Stat
    End Function

    ''' <summary>
    ''' Inserts several records in one call (operation 40) from a buffer that VartoDB_ext builds
    ''' from the instance, then records how many were inserted in pvStatExt.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Sized at 752 bytes per pvFieldsExtr entry plus a 2-byte header; for example, 3 entries
        ' give 752*3+2 = 2258. From 44 entries on, 33090 exceeds Short, and CShort throws
        ' OverflowException before anything is allocated.
        Dim loc_Buff_Size As Short = CShort(752 * pvFieldsExtr.Length + 2)
        Dim loc_Buff_h As IntPtr
        Dim locKeyBuffer As IntPtr
        Dim loc_stat As Short
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        ' The buffer must be filled before the call because the engine reads the records from it;
        ' the same buffer is then reused for the reply.
        Call VartoDB_ext(loc_Buff_h)
        loc_stat = Func.BTRCALLID(40, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, Key_nr, ClientId)
        ' A negative key number skips the key copy, so KBtoVar is reached only for a real index
        ' and only on status 0.
        If Key_nr >= 0 Then
            If loc_stat = 0 Then Call KBtoVar(locKeyBuffer, Key_nr)
        End If
        ' Read from offset 0 even on a nonzero status, so AmountInserted can reflect a partial
        ' insert or whatever the buffer holds at that point.
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(loc_Buff_h, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrInsertExtended = loc_stat
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim loc_Buff_Size As Short = CShort(752 * pvFieldsExtr.Length + 2)
        Dim loc_Buff_h As IntPtr
        Dim locKeyBuffer As IntPtr
        Dim loc_stat As Short
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        Call VartoDB_ext(loc_Buff_h)
        loc_stat = Func.BTRCALL(40, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, Key_nr)
        If Key_nr >= 0 Then
            If loc_stat = 0 Then Call KBtoVar(locKeyBuffer, Key_nr)
        End If
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(loc_Buff_h, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrInsertExtended = loc_stat
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock and the ClientId passed on.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Same as the locking overload with NoRecordLock, without a ClientId.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Positions by a relative percentage along the given key (operation 44 plus bias) and loads
    ''' the record found; the key buffer is not read back afterwards.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        Dim locKeyBuffer As IntPtr
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        ' The percentage is passed as an Int16 at the start of the data buffer, which the engine
        ' then overwrites with the record.
        Call Translate.Cmmn_WriteInt16(loc_Buff_h, 0, Percentage)
        Stat = Func.BTRCALLID(44 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, Key_nr, ClientId)
        If Stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrGetByPercentage = Stat
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 750
        Dim loc_Buff_h As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        Dim locKeyBuffer As IntPtr
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        Call Translate.Cmmn_WriteInt16(loc_Buff_h, 0, Percentage)
        Stat = Func.BTRCALL(44 + Lock_Bias, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, Key_nr)
        If Stat = 0 Then
            Call DBtoStruct(loc_Buff_h, loc_Buff_Size)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrGetByPercentage = Stat
    End Function

    ''' <summary>
    ''' The reverse of btrGetByPercentage: it reports where the current key values sit along the
    ''' given key, as a percentage.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 4
        Dim loc_Buff_h As IntPtr
        Dim locKeyBuffer As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        ' VartoKB packs the instance's key values into the key buffer first, so the result
        ' reflects the fields as they are set at call time.
        Call VartoKB(locKeyBuffer, Key_nr)
        Stat = Func.BTRCALLID(45, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, Key_nr, ClientId)
        If Stat = 0 Then
            ' Read as Int16 from offset 0 of the four-byte buffer, and only on status 0; otherwise
            ' the caller's Percentage is left unchanged.
            Percentage = Translate.Cmmn_ReadInt16(loc_Buff_h, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrFindPercentage = Stat
    End Function

    ''' <summary>
    ''' Same as the ClientId overload, issued through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim Stat As Short
        Dim loc_Buff_Size As Short = 4
        Dim loc_Buff_h As IntPtr
        Dim locKeyBuffer As IntPtr
        loc_Buff_h = Runtime.InteropServices.Marshal.AllocHGlobal(loc_Buff_Size)
        locKeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(_keyBufferLength)
        Call VartoKB(locKeyBuffer, Key_nr)
        Stat = Func.BTRCALL(45, PositionBlock, loc_Buff_h, loc_Buff_Size, locKeyBuffer, _keyBufferLength, Key_nr)
        If Stat = 0 Then
            Percentage = Translate.Cmmn_ReadInt16(loc_Buff_h, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(locKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(loc_Buff_h)
        btrFindPercentage = Stat
    End Function

End Class

' Wraps the calls of BtrieveFile3 that read the first or last record, step through records, read
' statistics, set and get the directory, fetch and reuse record positions, unlock, clear
' ownership, insert a prepared batch and work with percentages, and nests a small KeysStruct
' holder of key strings. Each method allocates unmanaged data and key buffers with
' Marshal.AllocHGlobal and passes them with the shared _positionBlock to lybtrcom.Func.BTRCALL, or
' to BTRCALLID when a ClientId is given. On a zero status it copies results into the object
' through DBtoStruct, KBtoVar or the pvStatInfo, pvStatExt and pvDirectory fields, then frees the
' buffers. Overloads without a lock argument pass RecordLocks.NoRecordLock on to the fuller
' overload, and every method returns the status unchanged.
Option Strict Off
Option Explicit On

Imports lr = lyRECDEF
Imports System.Runtime.InteropServices
Imports lz = Ly000008
Imports dt = lydatatype.ModuleDataTypes

Partial Public Class BtrieveFile3

    ''' <summary>
    ''' Holds key values as strings; idx00_key0 points to a nested KeySegment whose only value is
    ''' sgm00_fakey.
    ''' </summary>
    Public Class KeysStruct
        Public Class KeySegment
            ''' <summary>
            ''' Starts as String.Empty, so reading the property before any assignment gives an empty
            ''' string rather than Nothing.
            ''' </summary>
            Private sgm00_fakey_priv As String = String.Empty

            Public Property sgm00_fakey() As String
                Get
                    sgm00_fakey = sgm00_fakey_priv
                End Get
                Set(ByVal value As String)
                    sgm00_fakey_priv = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Created with the instance, so idx00_key0 is Nothing only if a caller assigns Nothing
        ''' through the setter.
        ''' </summary>
        Private idx00_key0_priv As New KeySegment

        Public Property idx00_key0() As KeySegment
            Get
                idx00_key0 = idx00_key0_priv
            End Get
            Set(ByVal value As KeySegment)
                idx00_key0_priv = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Reads the first record by key Key_nr. The 1200-byte data buffer limits the record length
    ''' this call can accept. On a zero status the record goes through DBtoStruct and the returned
    ''' key through KBtoVar. A non-zero status leaves the object's fields as they were.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName,
                                   ByVal Lock_Bias As RecordLocks) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        ' Lock_Bias is added to the operation number, so the lock request and the operation travel
        ' together in the first argument.
        btrGetFirst = lybtrcom.Func.BTRCALL(Lock_Bias + lybtrcom.Globals.B_GetFirst, _positionBlock, DB, Blk_Size, KB, _keyBufferLength, Key_nr)

        If btrGetFirst = 0 Then
            DBtoStruct(DB, Blk_Size)
            KBtoVar(KB, Key_nr)
        End If

        ' The buffers are freed only after DBtoStruct and KBtoVar have read them; freeing earlier
        ' would leave those calls reading released memory.
        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Convenience overload that forwards to the full form with RecordLocks.NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName,
                                           ByVal ClientId As Byte()) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same flow as btrGetFirst, but with operation number 13 plus Lock_Bias, sent through
    ''' BTRCALLID so that ClientId goes with the call.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks,
                                           ByVal ClientId As Byte()) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        btrGetLast = lybtrcom.Func.BTRCALLID(Lock_Bias + 13, _positionBlock, DB, Blk_Size, KB, _keyBufferLength, Key_nr, ClientId)

        If btrGetLast = 0 Then
            DBtoStruct(DB, Blk_Size)
            KBtoVar(KB, Key_nr)
        End If

        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload above, sent through BTRCALL with no client identifier.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName,
                                           ByVal Lock_Bias As RecordLocks) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        btrGetLast = lybtrcom.Func.BTRCALL(Lock_Bias + 13, _positionBlock, DB, Blk_Size, KB, _keyBufferLength, Key_nr)

        If btrGetLast = 0 Then
            DBtoStruct(DB, Blk_Size)
            KBtoVar(KB, Key_nr)
        End If

        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Reads file statistics into pvStatInfo. The data buffer is read as the record length in bytes
    ''' 0-1, the page size in bytes 2-3, the index count in byte 4, the file version in byte 5 and a
    ''' four-byte record count in bytes 6-9. The key buffer is supplied but not read afterward, and
    ''' key number -1 is passed.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        btrGetStat = lybtrcom.Func.BTRCALL(15, _positionBlock, DB, Blk_Size, KB, _keyBufferLength, -1)

        ' Each field is guarded by the same status, which does not change between the tests, so
        ' either all five fields are updated or none are.
        If btrGetStat = 0 Then
            pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(DB, 0)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(DB, 2)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(DB, 4)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(DB, 5)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(DB, 6)
        End If

        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Sends pvDirectory in the key-buffer argument with no position block and no data buffer, so
    ''' this call does not use _positionBlock.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Int16
        ' One extra byte holds the terminating zero. pvDirectory must not be Nothing, since it is
        ' encoded here.
        Dim DirBytes As Byte() = System.Text.Encoding.Default.GetBytes(pvDirectory)
        Dim DB As IntPtr = Marshal.AllocHGlobal(DirBytes.Length + 1)

        Marshal.Copy(DirBytes, 0, DB, DirBytes.Length)

        ' For example, a 7-byte directory fills bytes 0 to 6, and byte 7 gets the zero.
        lybtrcom.Translate.Cmmn_WriteByte(DB, DirBytes.Length, 0)

        ' Key length and key number are both 0, so the end of the string is marked only by the
        ' zero byte written above.
        btrSetDirectory = lybtrcom.Func.BTRCALLID(17, Nothing, IntPtr.Zero, CShort(0), DB, 0, 0, ClientId)

        Marshal.FreeHGlobal(DB)
    End Function

    ''' <summary>
    ''' Same as the ClientId overload above, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim DirBytes As Byte() = System.Text.Encoding.Default.GetBytes(pvDirectory)
        Dim DB As IntPtr = Marshal.AllocHGlobal(DirBytes.Length + 1)

        Marshal.Copy(DirBytes, 0, DB, DirBytes.Length)

        lybtrcom.Translate.Cmmn_WriteByte(DB, DirBytes.Length, 0)

        btrSetDirectory = lybtrcom.Func.BTRCALL(17, Nothing, IntPtr.Zero, CShort(0), DB, 0, 0)

        Marshal.FreeHGlobal(DB)
    End Function

    ''' <summary>
    ''' Asks for the directory of drive Disk_Drive_nr, which travels in the key-number argument. On
    ''' a zero status pvDirectory is rebuilt from the key buffer; on failure it keeps its previous
    ''' value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16,
                                                ByVal ClientId As Byte()) As Int16
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        btrGetDirectory = lybtrcom.Func.BTRCALLID(18, Nothing, IntPtr.Zero, CShort(0), KB, _keyBufferLength,
                                                  Disk_Drive_nr, ClientId)

        If btrGetDirectory = 0 Then
            ' PtrToStringAnsi reads ANSI text up to the first zero byte, so pvDirectory gets only
            ' the text before that byte.
            pvDirectory = Marshal.PtrToStringAnsi(KB)
        End If

        Marshal.FreeHGlobal(KB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload above, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        btrGetDirectory = lybtrcom.Func.BTRCALL(18, Nothing, IntPtr.Zero, CShort(0), KB, _keyBufferLength,
                                                Disk_Drive_nr)

        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(KB)
        End If

        Marshal.FreeHGlobal(KB)
    End Function

    ''' <summary>
    ''' Position is passed as the data buffer itself with length 4, so it must point to at least
    ''' four writable bytes that the caller owns. The result is written into that memory, and the
    ''' IntPtr itself is not reassigned here despite ByRef. btrGetDirectRecord reads the same four
    ''' bytes back.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr,
                                               ByVal ClientId As Byte()) As Int16
        btrGetPosition = lybtrcom.Func.BTRCALLID(22, _positionBlock, Position, CShort(4), IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload above, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        btrGetPosition = lybtrcom.Func.BTRCALL(22, _positionBlock, Position, CShort(4), IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr,
                                                   ByVal ClientId As Byte()) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    ''' <summary>
    ''' Forwards with RecordLocks.NoRecordLock and without a client identifier.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Reads the record at the four-byte position that Position points to. The key buffer receives
    ''' the key, but Keys is left as it was.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr,
                                                   ByVal Lock_Bias As RecordLocks,
                                                   ByVal ClientId As Byte()) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        ' The data buffer also carries the input. The four bytes at Position are copied into its
        ' first four bytes before the call, and the record that comes back then overwrites the
        ' buffer.
        lybtrcom.Translate.Cmmn_WriteInt32(DB, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = lybtrcom.Func.BTRCALLID(Lock_Bias + 23, _positionBlock,
                                                     DB, Blk_Size, KB, _keyBufferLength, Key_nr, ClientId)

        If btrGetDirectRecord = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload above, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName,
                                                   ByVal Position As IntPtr,
                                                   ByVal Lock_Bias As RecordLocks) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        lybtrcom.Translate.Cmmn_WriteInt32(DB, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = lybtrcom.Func.BTRCALL(Lock_Bias + 23, _positionBlock,
                                                   DB, Blk_Size, KB, _keyBufferLength, Key_nr)

        If btrGetDirectRecord = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Forwards with RecordLocks.NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Moves without a key. The key buffer is IntPtr.Zero with length 0 and key number 0, so only
    ''' the data buffer is filled, and on a zero status DBtoStruct loads it while the key values
    ''' stay as they were.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks,
                                            ByVal ClientId As Byte()) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)

        btrStepNext = lybtrcom.Func.BTRCALLID(Lock_Bias + 24, _positionBlock, DB, Blk_Size, IntPtr.Zero, 0, 0, ClientId)

        If btrStepNext = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload above, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)

        btrStepNext = lybtrcom.Func.BTRCALL(Lock_Bias + 24, _positionBlock, DB, Blk_Size, IntPtr.Zero, 0, 0)

        If btrStepNext = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Releases locks, with UnlockKey passed in the key-number argument. A zero Position sends a
    ''' data length of 0, so btrUnlock(k, IntPtr.Zero, id) passes no position. Any other pointer is
    ''' sent with length 4 and must point to a four-byte position, such as one filled by
    ''' btrGetPosition.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock,
                                          ByVal Position As IntPtr,
                                          ByVal ClientId As Byte()) As Int16
        Dim DBL As Int16

        ' IntPtr is a value type, so Position = Nothing compares against IntPtr.Zero, and both
        ' tests match the same case.
        If (Position = Nothing OrElse Position = IntPtr.Zero) Then
            DBL = 0
        Else
            DBL = 4
        End If

        btrUnlock = lybtrcom.Func.BTRCALLID(27, _positionBlock, Position, DBL, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function
    ''' <summary>
    ''' Same length choice as the ClientId overload, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim DBL As Int16

        If (Position = Nothing OrElse Position = IntPtr.Zero) Then
            DBL = 0
        Else
            DBL = 4
        End If

        btrUnlock = lybtrcom.Func.BTRCALL(27, _positionBlock, Position, DBL, IntPtr.Zero, 0, UnlockKey)
    End Function
    ''' <summary>
    ''' Passes only the position block and ClientId, with no buffers, lengths or key number.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Int16
        btrClearOwner = lybtrcom.Func.BTRCALLID(30, _positionBlock, IntPtr.Zero, CShort(0), IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Int16
        btrClearOwner = lybtrcom.Func.BTRCALL(30, _positionBlock, IntPtr.Zero, CShort(0), IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Forwards with RecordLocks.NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same pattern as btrStepNext, with operation number 33 plus Lock_Bias and no key buffer.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks,
                                             ByVal ClientId As Byte()) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)

        btrStepFirst = lybtrcom.Func.BTRCALLID(Lock_Bias + 33, _positionBlock, DB, Blk_Size, IntPtr.Zero, 0, 0, ClientId)

        If btrStepFirst = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(DB)
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)

        btrStepFirst = lybtrcom.Func.BTRCALL(Lock_Bias + 33, _positionBlock, DB, Blk_Size, IntPtr.Zero, 0, 0)

        If btrStepFirst = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Forwards with RecordLocks.NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same pattern as btrStepNext, with operation number 34 plus Lock_Bias.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks,
                                            ByVal ClientId As Byte()) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)

        btrStepLast = lybtrcom.Func.BTRCALLID(Lock_Bias + 34, _positionBlock, DB, Blk_Size, IntPtr.Zero, 0, 0, ClientId)

        If btrStepLast = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(DB)
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)

        btrStepLast = lybtrcom.Func.BTRCALL(Lock_Bias + 34, _positionBlock, DB, Blk_Size, IntPtr.Zero, 0, 0)

        If btrStepLast = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Forwards with RecordLocks.NoRecordLock.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same pattern as btrStepNext, with operation number 35 plus Lock_Bias; the record is loaded
    ''' only on a zero status.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks,
                                                ByVal ClientId As Byte()) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)

        btrStepPrevious = lybtrcom.Func.BTRCALLID(Lock_Bias + 35, _positionBlock, DB, Blk_Size, IntPtr.Zero, 0, 0, ClientId)

        If btrStepPrevious = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(DB)
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)

        btrStepPrevious = lybtrcom.Func.BTRCALL(Lock_Bias + 35, _positionBlock, DB, Blk_Size, IntPtr.Zero, 0, 0)

        If btrStepPrevious = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(DB)
    End Function

    ''' <summary>
    ''' The data buffer is sized from pvFieldsExtr at 1202 bytes per entry plus 2, so three entries
    ''' give 1202*3+2 = 3608 bytes. Because Blk_Size is an Int16, that product must stay within
    ''' Int16 range. VartoDB_ext fills the buffer before the call.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName,
                                                  ByVal ClientId As Byte()) As Int16
        Dim Blk_Size As Int16 = 1202 * pvFieldsExtr.Length + 2
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        VartoDB_ext(DB)

        btrInsertExtended = lybtrcom.Func.BTRCALLID(40, _positionBlock, DB, Blk_Size, KB, _keyBufferLength, Key_nr, ClientId)

        ' A negative key number skips KBtoVar, so the returned key is not copied back. Otherwise
        ' the key buffer is copied only on a zero status.
        If CInt(Key_nr) >= 0 Then
            If btrInsertExtended = 0 Then KBtoVar(KB, Key_nr)
        End If

        ' This is read whatever the status, so a failed call still sets AmountInserted from the
        ' first two bytes the buffer then holds.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(DB, 0)

        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload above, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim Blk_Size As Int16 = 1202 * pvFieldsExtr.Length + 2
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        VartoDB_ext(DB)

        btrInsertExtended = lybtrcom.Func.BTRCALL(40, _positionBlock, DB, Blk_Size, KB, _keyBufferLength, Key_nr)

        If CInt(Key_nr) >= 0 Then
            If btrInsertExtended = 0 Then KBtoVar(KB, Key_nr)
        End If

        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(DB, 0)

        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function


    ''' <summary>
    ''' Forwards with RecordLocks.NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Int16,
                                                   ByVal ClientId As Byte()) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Percentage is written as an Int16 into the first two bytes of the data buffer, which the
    ''' call then overwrites with the record. On a zero status DBtoStruct loads it. The key buffer
    ''' is allocated but never read, so the key values stay as they were.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Int16,
                                                   ByVal Lock_Bias As RecordLocks,
                                                   ByVal ClientId As Byte()) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        lybtrcom.Translate.Cmmn_WriteInt16(DB, 0, Percentage)

        btrGetByPercentage = lybtrcom.Func.BTRCALLID(Lock_Bias + 44, _positionBlock, DB, Blk_Size, KB, _keyBufferLength,
                                                     Key_nr, ClientId)

        If btrGetByPercentage = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload above, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName,
                                                   ByVal Percentage As Int16,
                                                   ByVal Lock_Bias As RecordLocks) As Int16
        Dim Blk_Size As Int16 = 1200
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        lybtrcom.Translate.Cmmn_WriteInt16(DB, 0, Percentage)

        btrGetByPercentage = lybtrcom.Func.BTRCALL(Lock_Bias + 44, _positionBlock, DB, Blk_Size, KB, _keyBufferLength, Key_nr)

        If btrGetByPercentage = 0 Then DBtoStruct(DB, Blk_Size)

        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function

    ''' <summary>
    ''' VartoKB fills the key buffer for Key_nr before the call, so the object's current key value
    ''' is what the call receives. On a zero status the first two bytes of the four-byte data buffer
    ''' are returned through Percentage; on failure Percentage keeps the caller's value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName,
                                                  ByRef Percentage As Int16,
                                                  ByVal ClientId As Byte()) As Int16
        Dim Blk_Size As Int16 = 4
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(KB, Key_nr)

        btrFindPercentage = lybtrcom.Func.BTRCALLID(45, _positionBlock, DB, Blk_Size, KB, _keyBufferLength, Key_nr, ClientId)

        If btrFindPercentage = 0 Then Percentage = lybtrcom.Translate.Cmmn_ReadInt16(DB, 0)

        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function
    ''' <summary>
    ''' Same as the ClientId overload above, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim Blk_Size As Int16 = 4
        Dim DB As IntPtr = Marshal.AllocHGlobal(Blk_Size)
        Dim KB As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        VartoKB(KB, Key_nr)

        btrFindPercentage = lybtrcom.Func.BTRCALL(45, _positionBlock, DB, Blk_Size, KB, _keyBufferLength, Key_nr)

        If btrFindPercentage = 0 Then Percentage = lybtrcom.Translate.Cmmn_ReadInt16(DB, 0)

        Marshal.FreeHGlobal(KB)
        Marshal.FreeHGlobal(DB)
    End Function
End Class

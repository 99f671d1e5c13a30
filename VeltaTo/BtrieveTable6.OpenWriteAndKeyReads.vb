' Wraps the native BTRCALL and BTRCALLID entry points for one table: opening and closing the file,
' inserting, updating and deleting the current record, and keyed reads that step by key or compare
' against a key. Nearly every operation has two forms, one passing a ClientId byte array through
' BTRCALLID and one without it through BTRCALL, and the short read overloads forward with
' RecordLocks.NoRecordLock. The open call is made on the PositionBlock field and every later call
' passes that same field, so reads and writes act on whatever file the last successful btrOpen
' left there. Each call allocates its own unmanaged buffers with Marshal.AllocHGlobal. Writes
' prepare the data buffer through StructtoDB, and reads copy results back through DBtoStruct and
' KBtoVar only when the status is zero. Every method returns the call's status code unchanged.
Imports System.Runtime.InteropServices
Imports LyBtrCOM.Func
Imports LyBtrCOM.Translate


Partial Public Class BtrieveTable6

    ''' <summary>
    ''' Opens pvDataPath as operation 0 with the given mode, tagging the call with ClientId. The
    ''' owner name goes in the argument slot the record calls use for the data buffer, and the path
    ''' goes in the key-buffer slot. Both strings are encoded with System.Text.Encoding.Default and
    ''' zero-terminated in unmanaged memory that is freed before returning.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
        Dim pOwnerName As IntPtr
        Dim PosLength As Int16
        ' One extra character is appended so that the terminator written below can overwrite it
        ' rather than a byte of the path.
        Dim tempName As String = pvDataPath & Cmmn_GetChar(32)
        Dim pData As IntPtr
        ' The buffer is one byte longer than the encoded path plus its extra character.
        Dim DataLength As Int16 = System.Text.Encoding.Default.GetByteCount(tempName) + 1

        pData = Marshal.AllocHGlobal(DataLength)

        ' An empty or whitespace-only owner name sends a null pointer with length 0, and nothing
        ' is allocated for it. The free below depends on PosLength staying 0 in this branch.
        If pvOwnerName.Trim.Length = 0 Then
            PosLength = 0
            pOwnerName = IntPtr.Zero
        Else
            ' The size comes from the character count, not the encoded byte count, plus one byte
            ' for the terminator.
            PosLength = pvOwnerName.Length + 1
            pOwnerName = Marshal.AllocHGlobal(PosLength)
            ' Copies exactly PosLength - 1 encoded bytes, so the terminator byte at index
            ' PosLength - 1 is written separately on the next line.
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerName, PosLength - 1)
            Cmmn_WriteByte(pOwnerName, PosLength - 1, 0)
        End If
        ' Copies every encoded byte of tempName. The zero then lands at DataLength - 2, the byte
        ' of the appended character. For example, a 3-byte path gives tempName 4 bytes and
        ' DataLength 5; bytes 0 to 3 are copied, and byte 3 becomes the terminator.
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(tempName), 0, pData, DataLength - 1)
        Cmmn_WriteByte(pData, DataLength - 2, 0)
        ' The key number argument carries the open mode, and the key length is passed as 255
        ' regardless of DataLength.
        Dim operation_result As Int16 = BTRCALLID(0, PositionBlock, pOwnerName, PosLength, pData, 255, Mode, ClientId)
        ' Frees the owner buffer only when the else branch above allocated it, which the branch
        ' marks by setting PosLength above zero.
        If PosLength > 0 Then
            Marshal.FreeHGlobal(pOwnerName)
        End If
        Marshal.FreeHGlobal(pData)
        Return (operation_result)

    End Function


    ''' <summary>
    ''' Same as the ClientId overload, but the open goes through BTRCALL without a client
    ''' identifier.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim pOwnerName As IntPtr
        Dim PosLength As Int16
        Dim tempName As String = pvDataPath & Cmmn_GetChar(32)
        Dim pData As IntPtr
        Dim DataLength As Int16 = System.Text.Encoding.Default.GetByteCount(tempName) + 1

        pData = Marshal.AllocHGlobal(DataLength)

        If pvOwnerName.Trim.Length = 0 Then
            PosLength = 0
            pOwnerName = IntPtr.Zero
        Else
            PosLength = pvOwnerName.Length + 1
            pOwnerName = Marshal.AllocHGlobal(PosLength)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerName, PosLength - 1)
            Cmmn_WriteByte(pOwnerName, PosLength - 1, 0)
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(tempName), 0, pData, DataLength - 1)
        Cmmn_WriteByte(pData, DataLength - 2, 0)
        ' The key number argument carries the open mode, and the key length is passed as 255, just
        ' as in the ClientId overload.
        Dim operation_result As Int16 = BTRCALL(0, PositionBlock, pOwnerName, PosLength, pData, 255, Mode)
        If PosLength > 0 Then
            Marshal.FreeHGlobal(pOwnerName)
        End If
        Marshal.FreeHGlobal(pData)
        Return (operation_result)

    End Function

    ''' <summary>
    ''' Closes the file held in PositionBlock as operation 1 for ClientId. No data or key buffer is
    ''' needed: pDummy keeps its default zero value, the key buffer is Nothing, and all lengths and
    ''' the key number are 0.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        Dim pDummy As IntPtr
        Dim voOperation As Integer = 1
        Return (BTRCALLID(voOperation, PositionBlock, pDummy, 0, Nothing, 0, 0, ClientId))
    End Function

    ''' <summary>
    ''' Close without a client identifier, using the same empty arguments as the ClientId overload.
    ''' </summary>
    Public Overridable Function btrClose() As Int16
        Dim pDummy As IntPtr
        Dim voOperation As Integer = 1
        Return (BTRCALL(voOperation, PositionBlock, pDummy, 0, Nothing, 0, 0))
    End Function


    ''' <summary>
    ''' Inserts the record as operation 2. StructtoDB is given a 2045-byte unmanaged buffer, which
    ''' is then sent as the data buffer. After the call the engine's key buffer can be read back
    ''' into the key fields.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        ' 2045 is both the allocation size and the data length reported to the call, so the two
        ' must change together.
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        ' The key buffer is not filled before the call; it is only read afterwards.
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        Try
            ' Runs inside the Try, so both buffers are still freed if StructtoDB or the native
            ' call throws.
            StructtoDB(PosBlock)
            Dim operation_result As Int16
            operation_result = (BTRCALLID(2, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr, ClientId))
            ' A negative key number skips the read-back, as does any nonzero status, so the key
            ' fields keep their earlier values in either case.
            If (CType(Key_nr, Int32) >= 0) Then
                If (operation_result = 0) Then
                    KBtoVar(KeyBuf, Key_nr)
                End If
            End If
            Return (operation_result)
        Finally
            ' Frees the key buffer first, then the data buffer, whether the Try body returned
            ' normally or threw.
            Marshal.FreeHGlobal(KeyBuf)
            Marshal.FreeHGlobal(PosBlock)
        End Try
    End Function


    ''' <summary>
    ''' Insert without a client identifier. Buffers, the read-back rule for negative key numbers and
    ''' the cleanup in Finally are the same as in the ClientId overload.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        Try
            StructtoDB(PosBlock)
            Dim operation_result As Int16
            operation_result = (BTRCALL(2, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr))
            If (CType(Key_nr, Int32) >= 0) Then
                If (operation_result = 0) Then
                    KBtoVar(KeyBuf, Key_nr)
                End If
            End If
            Return (operation_result)
        Finally
            Marshal.FreeHGlobal(KeyBuf)
            Marshal.FreeHGlobal(PosBlock)
        End Try
    End Function


    ''' <summary>
    ''' Rewrites the current record as operation 3, with the same buffer preparation, key read-back
    ''' and Finally cleanup as btrInsert. It relies on PositionBlock already pointing at a record
    ''' from an earlier read.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        Try
            StructtoDB(PosBlock)
            Dim operation_result As Int16
            operation_result = (BTRCALLID(3, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr, ClientId))
            If (CType(Key_nr, Int32) >= 0) Then
                If (operation_result = 0) Then
                    KBtoVar(KeyBuf, Key_nr)
                End If
            End If
            Return (operation_result)
        Finally
            Marshal.FreeHGlobal(KeyBuf)
            Marshal.FreeHGlobal(PosBlock)
        End Try
    End Function


    ''' <summary>
    ''' Update without a client identifier, otherwise identical to the ClientId overload.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        Try
            StructtoDB(PosBlock)
            Dim operation_result As Int16
            operation_result = (BTRCALL(3, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr))
            If (CType(Key_nr, Int32) >= 0) Then
                If (operation_result = 0) Then
                    KBtoVar(KeyBuf, Key_nr)
                End If
            End If
            Return (operation_result)
        Finally
            Marshal.FreeHGlobal(KeyBuf)
            Marshal.FreeHGlobal(PosBlock)
        End Try
    End Function


    ''' <summary>
    ''' Deletes the current record in PositionBlock as operation 4. Like close, it sends no data or
    ''' key buffer and zero lengths.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        Dim pDummy As IntPtr
        Dim voOperation As Integer = 4
        Return (BTRCALLID(voOperation, PositionBlock, pDummy, 0, Nothing, 0, 0, ClientId))
    End Function

    ''' <summary>
    ''' Delete without a client identifier.
    ''' </summary>
    Public Overridable Function btrDelete() As Int16
        Dim pDummy As IntPtr
        Dim voOperation As Integer = 4
        Return (BTRCALL(voOperation, PositionBlock, pDummy, 0, Nothing, 0, 0))
    End Function



    ''' <summary>
    ''' Lock-free shortcut: forwards with RecordLocks.NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return (btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId))
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        Return (btrGetEqual(Key_nr, RecordLocks.NoRecordLock))
    End Function


    ''' <summary>
    ''' Reads the record whose key equals the current key fields. VartoKB writes the key value for
    ''' Key_nr into a fresh key buffer, the engine fills the 2045-byte data buffer, and on a zero
    ''' status the record and key are copied back into the object. Unlike the write methods, there
    ''' is no Try/Finally around the buffers.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        ' The key buffer must be filled before the call, because this lookup compares against the
        ' value it holds.
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        ' The operation number is the numeric value of Lock_Bias plus 5. A lock value of 100, for
        ' example, gives 105. The sum is narrowed back to Int16.
        operation_result = ((CType(Lock_Bias, Int16) + 5))
        operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr, ClientId))
        If (operation_result = 0) Then
            ' DBtoStruct receives the data buffer and DataLens, and the key fields are refreshed
            ' from the key buffer. Neither runs on a nonzero status, so a failed read leaves the
            ' object's fields unchanged.
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)

        Return (operation_result)
    End Function

    ''' <summary>
    ''' Equal-key read without a client identifier: same flow, operation Lock_Bias + 5, through
    ''' BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        operation_result = ((CType(Lock_Bias, Int16) + 5))
        operation_result = (BTRCALL(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)

        Return (operation_result)
    End Function


    ''' <summary>
    ''' Moves to the next record in Key_nr order from the current position as Lock_Bias + 6. A fresh
    ''' key buffer is allocated and filled by VartoKB on each call. On success the record and key
    ''' fields are refreshed, and both buffers are freed before returning.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        ' The base 6 plus the lock value forms the operation number. A lock value of 200, for
        ' example, gives 206.
        operation_result = ((CType(Lock_Bias, Int16) + 6))
        operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr, ClientId))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function

    ''' <summary>
    ''' Next-record read without a client identifier, otherwise identical to the ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        operation_result = ((CType(Lock_Bias, Int16) + 6))
        operation_result = (BTRCALL(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function

    ''' <summary>
    ''' Lock-free shortcut to the three-argument btrGetNext with ClientId.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return (btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId))
    End Function


    ''' <summary>
    ''' Lock-free shortcut to the two-argument btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        Return (btrGetNext(Key_nr, RecordLocks.NoRecordLock))
    End Function

    ''' <summary>
    ''' Next-record read whose key buffer outlives the call. The caller passes IntPtr.Zero the first
    ''' time and gets back an allocated, filled buffer; later calls reuse that buffer exactly as the
    ''' previous call left it. The caller owns the buffer and must release it with
    ''' Marshal.FreeHGlobal.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        PosBlock = Marshal.AllocHGlobal(DataLens)
        Dim operation_result As Int16
        ' Only an unset pointer triggers allocation and VartoKB. Any nonzero pointer is used as
        ' is, so it must be a live buffer of at least KeyBufferLength bytes.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' Assigning to the ByRef parameter hands this allocation back to the caller. It is not
            ' freed at the end of this method.
            KeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            operation_result = ((CType(Lock_Bias, Int16) + 6))
            operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuffer, KeyBufferLength, Key_nr, ClientId))
            ' Only the record is copied back. No KBtoVar runs here, so the key fields are not
            ' refreshed and the current key value stays in the native buffer.
            If (operation_result = 0) Then DBtoStruct(PosBlock, DataLens)
        Else
            ' When a buffer is supplied, VartoKB is skipped, so the engine sees the key bytes from
            ' the previous call rather than the object's key fields.
            operation_result = ((CType(Lock_Bias, Int16) + 6))
            operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuffer, KeyBufferLength, Key_nr, ClientId))
            If (operation_result = 0) Then DBtoStruct(PosBlock, DataLens)
        End If
        ' Only the data buffer is freed; the key buffer stays alive for the caller.
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function

    ''' <summary>
    ''' Caller-owned key buffer variant without a client identifier. Allocation on IntPtr.Zero,
    ''' reuse otherwise and freeing only the data buffer follow the ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        PosBlock = Marshal.AllocHGlobal(DataLens)
        Dim operation_result As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            operation_result = ((CType(Lock_Bias, Int16) + 6))
            operation_result = (BTRCALL(operation_result, PositionBlock, PosBlock, DataLens, KeyBuffer, KeyBufferLength, Key_nr))
            If (operation_result = 0) Then DBtoStruct(PosBlock, DataLens)
        Else
            operation_result = ((CType(Lock_Bias, Int16) + 6))
            operation_result = (BTRCALL(operation_result, PositionBlock, PosBlock, DataLens, KeyBuffer, KeyBufferLength, Key_nr))
            If (operation_result = 0) Then DBtoStruct(PosBlock, DataLens)
        End If
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the caller-owned key buffer form with ClientId. KeyBuffer is passed
    ''' ByRef, so an allocation made inside still reaches the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        Return (btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId))
    End Function


    ''' <summary>
    ''' Lock-free shortcut for the caller-owned key buffer form. KeyBuffer is passed ByRef, so an
    ''' allocation made inside still reaches the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return (btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock))
    End Function

    ''' <summary>
    ''' Moves to the previous record in Key_nr order as Lock_Bias + 7, with a fresh key buffer
    ''' filled by VartoKB. On success the record and key fields are copied back, and both buffers
    ''' are freed before returning.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        ' A lock value of 100, for example, gives operation 107.
        operation_result = ((CType(Lock_Bias, Int16) + 7))
        operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr, ClientId))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function

    ''' <summary>
    ''' Previous-record read without a client identifier, otherwise identical to the ClientId
    ''' overload.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        operation_result = ((CType(Lock_Bias, Int16) + 7))
        operation_result = (BTRCALL(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the previous-record read with ClientId.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return (btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId))
    End Function


    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        Return (btrGetPrevious(Key_nr, RecordLocks.NoRecordLock))
    End Function


    ''' <summary>
    ''' Previous-record read with a caller-owned key buffer, using operation Lock_Bias + 7.
    ''' IntPtr.Zero causes allocation and VartoKB, while a nonzero pointer is reused untouched. The
    ''' caller frees it, and only the record is copied back, never the key fields.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        PosBlock = Marshal.AllocHGlobal(DataLens)
        Dim operation_result As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            operation_result = ((CType(Lock_Bias, Int16) + 7))
            operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuffer, KeyBufferLength, Key_nr, ClientId))
            If (operation_result = 0) Then DBtoStruct(PosBlock, DataLens)
        Else
            operation_result = ((CType(Lock_Bias, Int16) + 7))
            operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuffer, KeyBufferLength, Key_nr, ClientId))
            If (operation_result = 0) Then DBtoStruct(PosBlock, DataLens)
        End If
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function

    ''' <summary>
    ''' Same caller-owned key buffer flow as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        PosBlock = Marshal.AllocHGlobal(DataLens)
        Dim operation_result As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            operation_result = ((CType(Lock_Bias, Int16) + 7))
            operation_result = (BTRCALL(operation_result, PositionBlock, PosBlock, DataLens, KeyBuffer, KeyBufferLength, Key_nr))
            If (operation_result = 0) Then DBtoStruct(PosBlock, DataLens)
        Else
            operation_result = ((CType(Lock_Bias, Int16) + 7))
            operation_result = (BTRCALL(operation_result, PositionBlock, PosBlock, DataLens, KeyBuffer, KeyBufferLength, Key_nr))
            If (operation_result = 0) Then DBtoStruct(PosBlock, DataLens)
        End If
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the caller-owned key buffer form with ClientId, passing KeyBuffer
    ''' ByRef so an allocation reaches the caller.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        Return (btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId))
    End Function


    ''' <summary>
    ''' Lock-free shortcut for the caller-owned key buffer form, passing KeyBuffer ByRef.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return (btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock))
    End Function


    ''' <summary>
    ''' Lock-free shortcut for the greater-than read with ClientId.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return (btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId))
    End Function


    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        Return (btrGetGreater(Key_nr, RecordLocks.NoRecordLock))
    End Function


    ''' <summary>
    ''' Reads the first record whose key is strictly greater than the value VartoKB puts in the key
    ''' buffer, using operation Lock_Bias + 8. On success the record and the key actually found are
    ''' copied back, so the key fields may differ from what was searched.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        ' A lock value of 100, for example, gives operation 108.
        operation_result = ((CType(Lock_Bias, Int16) + 8))
        operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr, ClientId))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)

        Return (operation_result)
    End Function

    ''' <summary>
    ''' Greater-than read without a client identifier, otherwise identical to the ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        operation_result = ((CType(Lock_Bias, Int16) + 8))
        operation_result = (BTRCALL(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function


    ''' <summary>
    ''' Lock-free shortcut for the greater-or-equal read with ClientId.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return (btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId))
    End Function


    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return (btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock))
    End Function


    ''' <summary>
    ''' Reads the first record whose key is equal to or greater than the key buffer's value, using
    ''' operation Lock_Bias + 9. The record and the found key replace the object's fields only on a
    ''' zero status.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        ' With a lock value of 200, for example, the call passes 209.
        operation_result = ((CType(Lock_Bias, Int16) + 9))
        operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr, ClientId))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function

    ''' <summary>
    ''' Greater-or-equal read without a client identifier, otherwise identical to the ClientId
    ''' overload.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        operation_result = ((CType(Lock_Bias, Int16) + 9))
        operation_result = (BTRCALL(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function


    ''' <summary>
    ''' Lock-free shortcut for the less-than read with ClientId.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return (btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId))
    End Function


    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        Return (btrGetLessThan(Key_nr, RecordLocks.NoRecordLock))
    End Function


    ''' <summary>
    ''' Reads the last record whose key is strictly less than the key buffer's value, using
    ''' operation Lock_Bias + 10. On success the record and the found key are copied back, and both
    ''' buffers are freed either way.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        ' A lock value of 100, for example, gives operation 110.
        operation_result = ((CType(Lock_Bias, Int16) + 10))
        operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr, ClientId))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)

        Return (operation_result)
    End Function


    ''' <summary>
    ''' Less-than read without a client identifier, otherwise identical to the ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        operation_result = ((CType(Lock_Bias, Int16) + 10))
        operation_result = (BTRCALL(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function


    ''' <summary>
    ''' Lock-free shortcut for the less-or-equal read with ClientId.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return (btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId))
    End Function


    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return (btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock))
    End Function


    ''' <summary>
    ''' Reads the last record whose key is less than or equal to the key buffer's value, using
    ''' operation Lock_Bias + 11. The record and the found key are copied back only on a zero
    ''' status.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        ' A lock value of 200, for example, gives operation 211.
        operation_result = ((CType(Lock_Bias, Int16) + 11))
        operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr, ClientId))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)

        Return (operation_result)
    End Function

    ''' <summary>
    ''' Less-or-equal read without a client identifier, otherwise identical to the ClientId
    ''' overload.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        VartoKB(KeyBuf, Key_nr)
        Dim operation_result As Int16
        operation_result = ((CType(Lock_Bias, Int16) + 11))
        operation_result = (BTRCALL(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function


    ''' <summary>
    ''' Lock-free shortcut for the first-record read with ClientId.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return (btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId))
    End Function

    ''' <summary>
    ''' Lock-free shortcut to the two-argument btrGetFirst.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        Return (btrGetFirst(Key_nr, RecordLocks.NoRecordLock))
    End Function


    ''' <summary>
    ''' Reads the first record in Key_nr order, using operation Lock_Bias + 12. VartoKB is not
    ''' called because no search value is needed; the key buffer is only an output. On success it
    ''' supplies the first key through KBtoVar, together with the record through DBtoStruct.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim PosBlock As IntPtr
        Dim DataLens As Int16 = 2045
        Dim KeyBuf As IntPtr
        PosBlock = Marshal.AllocHGlobal(DataLens)
        KeyBuf = Marshal.AllocHGlobal(KeyBufferLength)
        Dim operation_result As Int16
        ' A lock value of 100, for example, gives operation 112.
        operation_result = ((CType(Lock_Bias, Int16) + 12))
        operation_result = (BTRCALLID(operation_result, PositionBlock, PosBlock, DataLens, KeyBuf, KeyBufferLength, Key_nr, ClientId))
        If (operation_result = 0) Then
            DBtoStruct(PosBlock, DataLens)
            KBtoVar(KeyBuf, Key_nr)
        End If
        Marshal.FreeHGlobal(KeyBuf)
        Marshal.FreeHGlobal(PosBlock)
        Return (operation_result)
    End Function

End Class

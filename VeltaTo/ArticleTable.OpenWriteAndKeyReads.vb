' Wraps the record-manager calls for an article record: opening and closing the file, inserting,
' updating and deleting, and reading by key in every comparison direction. Each call fills
' unmanaged buffers from the object's fields (StructtoDB for the 900-byte data buffer, VartoKB for
' the key buffer). It then invokes BTRCALL, or BTRCALLID when a client id is given, and on status
' 0 copies results back with DBtoStruct and KBtoVar. Every call hands over the same _pageBuffer,
' including B_OPEN, so that shared block carries the open-file state between calls. Non-zero
' statuses are returned unchanged and leave the fields untouched.
Imports LyBtrCom
Imports LyBtrCom.Translate
Imports LyBtrCom.Func
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class ArticleTable


#Region "Btr-Calls"

    ''' <summary>
    ''' Opens the file named by pvDataPath, passing pvOwnerName as the owner when one is set, and
    ''' tags the call with ClientId through BTRCALLID; returns the raw status and frees both
    ''' unmanaged buffers before returning.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Short

        Dim btrFCR As IntPtr
        Dim btrFCL As Short
        ' The character from Cmmn_GetChar(32) is appended to the path before encoding, so the byte
        ' count below includes it.
        Dim RegPath As String = pvDataPath & Cmmn_GetChar(32)
        Dim KeyBuffer As IntPtr
        ' One byte more than the encoded path is reserved; for a RegPath that encodes to 11 bytes,
        ' KBL is 12 and the buffer holds 12 bytes.
        Dim KBL As Short = Encoding.Default.GetByteCount(RegPath) + 1S

        KeyBuffer = Marshal.AllocHGlobal(KBL)
        ' A name that is empty or only whitespace counts as no owner, so a zero length and a null
        ' pointer are passed instead of a buffer.
        If pvOwnerName.Trim.Length = 0S Then
            btrFCL = 0S
            btrFCR = IntPtr.Zero
        Else

            ' The length is the character count plus one for the terminator, e.g. "ABC" gives
            ' btrFCL 4, three copied bytes at offsets 0–2 and a zero at offset 3.
            btrFCL = CType(pvOwnerName.Length + 1, Short)
            btrFCR = Marshal.AllocHGlobal(btrFCL)

            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, btrFCR, btrFCL - 1S)
            Cmmn_WriteByte(btrFCR, btrFCL - 1, 0)
        End If
        ' All KBL - 1 encoded path bytes are copied, and the following write puts a zero at offset
        ' KBL - 2, which is the last byte just copied, the one that came from the appended
        ' character.
        Marshal.Copy(Encoding.Default.GetBytes(RegPath), 0, KeyBuffer, KBL - 1)
        Cmmn_WriteByte(KeyBuffer, KBL - 2, 0)

        ' Mode travels in the slot that the keyed calls use for the key number; the key length is
        ' given as 255 whatever KBL is.
        Dim res As Short = BTRCALLID(B_OPEN, _pageBuffer, btrFCR, btrFCL, KeyBuffer, 255S, Mode, ClientId)

        ' btrFCL is above zero only on the branch that allocated btrFCR, so this test pairs every
        ' allocation with one free and never frees IntPtr.Zero.
        If btrFCL > 0 Then
            Marshal.FreeHGlobal(btrFCR)
        End If
        Marshal.FreeHGlobal(KeyBuffer)

        btrOpen = res
    End Function

    ''' <summary>
    ''' Same open sequence as the ClientId overload, step for step, but issued through BTRCALL
    ''' without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

        Dim btrFCR As IntPtr
        Dim btrFCL As Short
        Dim RegPath As String = pvDataPath & Cmmn_GetChar(32)
        Dim KeyBuffer As IntPtr
        Dim KBL As Short = Encoding.Default.GetByteCount(RegPath) + 1S

        KeyBuffer = Marshal.AllocHGlobal(KBL)
        If pvOwnerName.Trim.Length = 0S Then
            btrFCL = 0S
            btrFCR = IntPtr.Zero
        Else

            btrFCL = CType(pvOwnerName.Length + 1, Short)
            btrFCR = Marshal.AllocHGlobal(btrFCL)

            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, btrFCR, btrFCL - 1S)
            Cmmn_WriteByte(btrFCR, btrFCL - 1, 0)
        End If
        Marshal.Copy(Encoding.Default.GetBytes(RegPath), 0, KeyBuffer, KBL - 1)
        Cmmn_WriteByte(KeyBuffer, KBL - 2, 0)

        Dim res As Short = BTRCALL(B_OPEN, _pageBuffer, btrFCR, btrFCL, KeyBuffer, 255S, Mode)

        If btrFCL > 0 Then
            Marshal.FreeHGlobal(btrFCR)
        End If
        Marshal.FreeHGlobal(KeyBuffer)

        btrOpen = res
    End Function

    ''' <summary>
    ''' Close needs no data or key buffer, so null pointers and zero lengths are passed and only
    ''' _pageBuffer identifies the file.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Short
        btrClose = BTRCALLID(B_CLOSE, _pageBuffer, Nothing, 0S, Nothing, 0S, 0S, ClientId)
    End Function

    ''' <summary>
    ''' Client-less counterpart of the close above.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        btrClose = BTRCALL(B_CLOSE, _pageBuffer, Nothing, 0S, Nothing, 0S, 0S)
    End Function

    ''' <summary>
    ''' Writes the current fields as a new record and, on success, reads the key returned for Key_nr
    ''' back into the fields.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        ' The data buffer is a fixed 900 bytes for every call in this file; StructtoDB and
        ' DBtoStruct have to fit the record into that size.
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        ' The key buffer is not filled before the call; it only receives the key value that comes
        ' back.
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Try
            ' Serialization happens inside the Try so that an exception here still reaches the
            ' Finally and both buffers are freed.
            StructtoDB(btrDBR)
            btrInsert = BTRCALLID(B_INSERT, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)
            ' A negative Key_nr skips the readback, and any non-zero status leaves the key fields
            ' as they were.
            If Key_nr >= 0S AndAlso btrInsert = 0S Then KBtoVar(KeyBuffer, Key_nr)

        Finally
            Marshal.FreeHGlobal(KeyBuffer)

            Marshal.FreeHGlobal(btrDBR)
        End Try
    End Function

    ''' <summary>
    ''' Client-less form of the insert, with the same buffer handling and key readback.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Try
            StructtoDB(btrDBR)
            btrInsert = BTRCALL(B_INSERT, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)
            If Key_nr >= 0S AndAlso btrInsert = 0S Then KBtoVar(KeyBuffer, Key_nr)

        Finally
            Marshal.FreeHGlobal(KeyBuffer)

            Marshal.FreeHGlobal(btrDBR)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the record with the current field values and, on status 0 with a non-negative
    ''' Key_nr, copies the returned key back like the insert does.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Try
            StructtoDB(btrDBR)
            btrUpdate = BTRCALLID(B_UPDATE, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)
            If Key_nr >= 0S AndAlso btrUpdate = 0S Then KBtoVar(KeyBuffer, Key_nr)

        Finally
            Marshal.FreeHGlobal(KeyBuffer)

            Marshal.FreeHGlobal(btrDBR)
        End Try
    End Function

    ''' <summary>
    ''' Client-less form of the update.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Try
            StructtoDB(btrDBR)
            btrUpdate = BTRCALL(B_UPDATE, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)
            If Key_nr >= 0S AndAlso btrUpdate = 0S Then KBtoVar(KeyBuffer, Key_nr)

        Finally
            Marshal.FreeHGlobal(KeyBuffer)

            Marshal.FreeHGlobal(btrDBR)
        End Try
    End Function

    ''' <summary>
    ''' Delete passes no data or key buffer, so what it acts on comes only from the state held in
    ''' _pageBuffer.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Short
        btrDelete = BTRCALLID(B_DELETE, _pageBuffer, Nothing, 0S, Nothing, 0S, 0S, ClientId)
    End Function

    ''' <summary>
    ''' Client-less counterpart of the delete above.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        btrDelete = BTRCALL(B_DELETE, _pageBuffer, Nothing, 0S, Nothing, 0S, 0S)
    End Function

    ''' <summary>
    ''' Shortcut that reads without a record lock by passing RecordLocks.NoRecordLock to the full
    ''' overload.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Looks up the record whose Key_nr key equals the key fields now in the object, then loads the
    ''' found record and its key into the fields.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        ' The search key is taken from the current fields, so callers set the key fields before
        ' calling.
        VartoKB(KeyBuffer, Key_nr)
        ' The lock request is encoded by adding Lock_Bias to the operation code; NoRecordLock is
        ' what the short overloads add.
        btrFCRet = BTRCALLID(B_GetEqual + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

        If btrFCRet = 0S Then
            ' DBtoStruct receives btrDBL as it stands after the call, together with the filled
            ' data buffer.
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        ' Both buffers are freed only after the copies, since DBtoStruct and KBtoVar read from
        ' them.
        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetEqual = btrFCRet
    End Function

    ''' <summary>
    ''' Client-less form of the equal lookup, with the same key seeding and copy-back.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)
        btrFCRet = BTRCALL(B_GetEqual + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetEqual = btrFCRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the next-record read with a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Moves to the record after the one identified by the key fields in Key_nr order, and on
    ''' success refreshes both record and key fields.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALLID(B_GetNext + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetNext = btrFCRet
    End Function

    ''' <summary>
    ''' Client-less form of the next-record read.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALL(B_GetNext + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetNext = btrFCRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the variant whose key buffer the caller keeps between calls.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Next-record read with a key buffer that stays in unmanaged memory between calls, so a loop
    ''' can step forward without rebuilding the key from the fields each time; the fields receive
    ''' only the record, never the key.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)

        Dim btrFCRet As Short

        ' IntPtr.Zero marks the first call of a sequence: the buffer is created and seeded from
        ' the fields. A caller loops by passing IntPtr.Zero once, then the same pointer until the
        ' status is non-zero.
        If KeyBuffer.Equals(IntPtr.Zero) Then

            ' The new pointer goes back through the ByRef parameter, even when the status is
            ' non-zero, and this method never frees it; the caller owns it from here on.
            KeyBuffer = Marshal.AllocHGlobal(_keyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            btrFCRet = BTRCALLID(B_GetNext + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

            If btrFCRet = 0S Then DBtoStruct(btrDBR, btrDBL)

        Else
            ' On later calls the buffer already holds the key left by the previous call, so
            ' VartoKB is skipped and changes to the key fields have no effect.
            btrFCRet = BTRCALLID(B_GetNext + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

            If btrFCRet = 0S Then DBtoStruct(btrDBR, btrDBL)
        End If

        ' Only the data buffer is released here; the key buffer is left for the caller.
        Marshal.FreeHGlobal(btrDBR)

        btrGetNext = btrFCRet
    End Function

    ''' <summary>
    ''' Client-less form of the caller-held key buffer variant, with the same ownership rules.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)

        Dim btrFCRet As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then

            KeyBuffer = Marshal.AllocHGlobal(_keyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            btrFCRet = BTRCALL(B_GetNext + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)

            If btrFCRet = 0S Then DBtoStruct(btrDBR, btrDBL)

        Else
            btrFCRet = BTRCALL(B_GetNext + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)

            If btrFCRet = 0S Then DBtoStruct(btrDBR, btrDBL)
        End If

        Marshal.FreeHGlobal(btrDBR)

        btrGetNext = btrFCRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the previous-record read with a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Mirror of the next-record read, moving to the record before the one identified by the key
    ''' fields.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALLID(B_GetPrevious + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetPrevious = btrFCRet
    End Function

    ''' <summary>
    ''' Client-less form of the previous-record read.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALL(B_GetPrevious + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetPrevious = btrFCRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the previous-record variant with a caller-held key buffer.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Steps backwards with a key buffer kept by the caller; IntPtr.Zero triggers allocation and
    ''' seeding, and the pointer stays allocated after return.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)

        Dim btrFCRet As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then

            KeyBuffer = Marshal.AllocHGlobal(_keyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            btrFCRet = BTRCALLID(B_GetPrevious + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

            If btrFCRet = 0S Then DBtoStruct(btrDBR, btrDBL)

        Else
            btrFCRet = BTRCALLID(B_GetPrevious + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

            If btrFCRet = 0S Then DBtoStruct(btrDBR, btrDBL)

        End If

        ' The caller-held key buffer is deliberately not freed here.
        Marshal.FreeHGlobal(btrDBR)
        btrGetPrevious = btrFCRet
    End Function

    ''' <summary>
    ''' Client-less form of the caller-held key buffer variant for previous-record reads.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)

        Dim btrFCRet As Short

        If KeyBuffer.Equals(IntPtr.Zero) Then

            KeyBuffer = Marshal.AllocHGlobal(_keyBufferLength)
            VartoKB(KeyBuffer, Key_nr)
            btrFCRet = BTRCALL(B_GetPrevious + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)

            If btrFCRet = 0S Then DBtoStruct(btrDBR, btrDBL)

        Else
            btrFCRet = BTRCALL(B_GetPrevious + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)

            If btrFCRet = 0S Then DBtoStruct(btrDBR, btrDBL)

        End If

        Marshal.FreeHGlobal(btrDBR)
        btrGetPrevious = btrFCRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the strictly-greater lookup with a client id.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the first record whose key is strictly greater than the key fields, then copies record
    ''' and returned key into the fields.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALLID(B_GetGreater + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetGreater = btrFCRet
    End Function

    ''' <summary>
    ''' Client-less form of the strictly-greater lookup.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALL(B_GetGreater + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetGreater = btrFCRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the greater-or-equal lookup.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Like the strictly-greater lookup, but a record whose key equals the fields also qualifies.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALLID(B_GetGreaterThanOrEqual + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetGreaterThanOrEqual = btrFCRet
    End Function

    ''' <summary>
    ''' Client-less form of the greater-or-equal lookup.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALL(B_GetGreaterThanOrEqual + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetGreaterThanOrEqual = btrFCRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the less-than lookup.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the nearest record whose key is strictly below the key fields and loads it with its
    ''' key.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALLID(B_GetLessThan + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetLessThan = btrFCRet
    End Function

    ''' <summary>
    ''' Client-less form of the less-than lookup.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALL(B_GetLessThan + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetLessThan = btrFCRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut for the less-or-equal lookup.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Like the less-than lookup, but an equal key also qualifies.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALLID(B_GetLessThanOrEqual + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetLessThanOrEqual = btrFCRet
    End Function

    ''' <summary>
    ''' Client-less form of the less-or-equal lookup.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        VartoKB(KeyBuffer, Key_nr)

        btrFCRet = BTRCALL(B_GetLessThanOrEqual + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetLessThanOrEqual = btrFCRet
    End Function

    ''' <summary>
    ''' Lock-free shortcut for reading the first record in Key_nr order.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the first record in Key_nr order and loads both the record and its key into the
    ''' fields.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim btrDBL As Short = 900
        Dim btrDBR As IntPtr = Marshal.AllocHGlobal(btrDBL)
        Dim KeyBuffer As IntPtr = Marshal.AllocHGlobal(_keyBufferLength)

        Dim btrFCRet As Short

        ' No VartoKB here: the first record needs no search key, so the key buffer is only written
        ' by the call and read back on success.
        btrFCRet = BTRCALLID(B_GetFirst + Lock_Bias, _pageBuffer, btrDBR, btrDBL, KeyBuffer, _keyBufferLength, Key_nr, ClientId)

        If btrFCRet = 0S Then
            DBtoStruct(btrDBR, btrDBL)
            KBtoVar(KeyBuffer, Key_nr)
        End If

        Marshal.FreeHGlobal(KeyBuffer)
        Marshal.FreeHGlobal(btrDBR)
        btrGetFirst = btrFCRet
    End Function

#End Region

End Class

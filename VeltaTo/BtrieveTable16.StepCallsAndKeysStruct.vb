' Wraps native record-manager calls for one table through lybtrcom.Func: each method allocates
' unmanaged buffers, issues one operation code against the shared PositionBlock and unpacks the
' results into the object's state. Most calls come in pairs that differ only in passing a ClientId
' byte array through BTRCALLID or leaving it out through BTRCALL, and the overloads without a lock
' argument forward to the locking ones with RecordLocks.NoRecordLock. Successful reads feed
' DBtoStruct for the record and, for the first/last key reads, KBtoVar for the key. Status,
' directory and percentage results go into pvStatInfo, pvDirectory and ByRef arguments. Every
' method returns the raw status, and only 0 triggers any unpacking.
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class BtrieveTable16

	''' <summary>
	''' Reads the first record along index Key_nr into a 350-byte unmanaged data buffer and a
	''' KeyBufferLength key buffer, both freed before returning.
	''' </summary>
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(KeyBufferLength)
		' The RecordLocks value is added to the base code 12, so the lock request travels inside
		' the operation code itself; Key_nr also fills the key-number slot.
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 12S, PositionBlock, dataBuffer, dataLength, keyBuffer, KeyBufferLength, CShort(Key_nr))
		' On a nonzero status neither the record fields nor the key fields are touched, so they
		' keep their previous values.
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
			KBtoVar(keyBuffer, CShort(Key_nr))
		End If
		' Both buffers are freed on the success and failure paths alike, after any unpacking has
		' finished reading them.
		Marshal.FreeHGlobal(keyBuffer)
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	''' <summary>
	''' Lock-free overloads only forward, so the work of the last-record read lives in the two four-
	''' and three-argument versions below.
	''' </summary>
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Dim status As Short = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
		Return status
	End Function

	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
		Dim status As Short = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
		Return status
	End Function

	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(KeyBufferLength)
		' Same buffer handling as btrGetFirst, but with base code 13 plus the lock bias, and
		' ClientId passed through BTRCALLID.
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 13S, PositionBlock, dataBuffer, dataLength, keyBuffer, KeyBufferLength, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
			KBtoVar(keyBuffer, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyBuffer)
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(KeyBufferLength)
		' Identical to the ClientId version except that BTRCALL takes no client identifier.
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 13S, PositionBlock, dataBuffer, dataLength, keyBuffer, KeyBufferLength, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
			KBtoVar(keyBuffer, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyBuffer)
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	''' <summary>
	''' Fills pvStatInfo from the data buffer that operation 15 returns; the key buffer is allocated
	''' only to satisfy the call and is never read.
	''' </summary>
	Public Overridable Function btrGetStat() As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(KeyBufferLength)
		' No lock bias is added, and the key number is fixed at -1 rather than taken from a
		' caller.
		Dim status As Short = lybtrcom.Func.BTRCALL(15, PositionBlock, dataBuffer, dataLength, keyBuffer, KeyBufferLength, -1)
		' Fields come from fixed offsets: Int16 at 0 and 2, single bytes at 4 and 5, Int32 at 6,
		' so only the first 10 of the 350 bytes are used. On failure every field of pvStatInfo
		' keeps its old value.
		If status = 0 Then
			pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(dataBuffer, 0)
		End If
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

	Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
		' pvDirectory is encoded with the system default code page and copied into a buffer one
		' byte longer, whose last byte is set to 0. For example, a 7-byte path gets an 8-byte
		' buffer with the terminator at offset 7.
		Dim dirBytes() As Byte = Encoding.Default.GetBytes(pvDirectory)
		Dim dirBuffer As IntPtr = Marshal.AllocHGlobal(dirBytes.Length + 1)
		Marshal.Copy(dirBytes, 0, dirBuffer, dirBytes.Length)
		lybtrcom.Translate.Cmmn_WriteByte(dirBuffer, dirBytes.Length, 0)
		Dim operation As Integer = 17
		Dim dataBuffer As IntPtr = IntPtr.Zero
		Dim status As Short
		Dim dataLength As Short = 0
		' No position block is sent (Nothing), the data buffer is IntPtr.Zero with length 0, and
		' the key length and key number are 0; the path reaches the call only as the terminated
		' string in dirBuffer.
		status = lybtrcom.Func.BTRCALLID(CShort(operation), Nothing, dataBuffer, dataLength, dirBuffer, 0, 0, ClientId)
		Marshal.FreeHGlobal(dirBuffer)
		Return status
	End Function

	Public Overridable Function btrSetDirectory() As Short
		Dim dirBytes() As Byte = Encoding.Default.GetBytes(pvDirectory)
		Dim dirBuffer As IntPtr = Marshal.AllocHGlobal(dirBytes.Length + 1)
		Marshal.Copy(dirBytes, 0, dirBuffer, dirBytes.Length)
		lybtrcom.Translate.Cmmn_WriteByte(dirBuffer, dirBytes.Length, 0)
		Dim operation As Integer = 17
		Dim dataBuffer As IntPtr = IntPtr.Zero
		Dim status As Short
		Dim dataLength As Short = 0
		' Same request as the ClientId overload, sent through BTRCALL.
		status = lybtrcom.Func.BTRCALL(CShort(operation), Nothing, dataBuffer, dataLength, dirBuffer, 0, 0)
		Marshal.FreeHGlobal(dirBuffer)
		Return status
	End Function

	''' <summary>
	''' Asks operation 18 for a directory and stores it in pvDirectory; the drive number rides in
	''' the key-number slot.
	''' </summary>
	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
		Dim dirBuffer As IntPtr = Marshal.AllocHGlobal(KeyBufferLength)
		Dim operation As Integer = 18
		Dim dataBuffer As IntPtr = IntPtr.Zero
		Dim status As Short
		Dim dataLength As Short = 0
		' The directory comes back in the key buffer, which is sized KeyBufferLength and announced
		' with that length.
		status = lybtrcom.Func.BTRCALLID(CShort(operation), Nothing, dataBuffer, dataLength, dirBuffer, KeyBufferLength, Disk_Drive_nr, ClientId)
		If status = 0 Then
			' The string is read as ANSI up to the first zero byte. On a nonzero status
			' pvDirectory is left unchanged.
			pvDirectory = Marshal.PtrToStringAnsi(dirBuffer)
		End If
		Marshal.FreeHGlobal(dirBuffer)
		Return status
	End Function

	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
		Dim dirBuffer As IntPtr = Marshal.AllocHGlobal(KeyBufferLength)
		Dim operation As Integer = 18
		Dim dataBuffer As IntPtr = IntPtr.Zero
		Dim status As Short
		Dim dataLength As Short = 0
		status = lybtrcom.Func.BTRCALL(CShort(operation), Nothing, dataBuffer, dataLength, dirBuffer, KeyBufferLength, Disk_Drive_nr)
		If status = 0 Then
			pvDirectory = Marshal.PtrToStringAnsi(dirBuffer)
		End If
		Marshal.FreeHGlobal(dirBuffer)
		Return status
	End Function

	''' <summary>
	''' Position must already point to at least 4 writable bytes. The call writes its result there,
	''' and the pointer itself is not reassigned despite ByRef. Nothing is allocated or freed here,
	''' so the caller owns that memory.
	''' </summary>
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
		Dim operation As Integer = 22
		Dim posBlock() As Byte = PositionBlock
		Dim dataBuffer As IntPtr = Position
		Dim status As Short
		Dim dataLength As Short = 4
		' No key buffer takes part: IntPtr.Zero, length 0 and key number 0.
		status = lybtrcom.Func.BTRCALLID(CShort(operation), posBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0, ClientId)
		Return status
	End Function

	Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
		Dim operation As Integer = 22
		Dim posBlock() As Byte = PositionBlock
		Dim dataBuffer As IntPtr = Position
		Dim status As Short
		Dim dataLength As Short = 4
		status = lybtrcom.Func.BTRCALL(CShort(operation), posBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0)
		Return status
	End Function

	''' <summary>
	''' Lock-free overloads forward to the versions below with RecordLocks.NoRecordLock.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
		Dim status As Short = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
		Return status
	End Function

	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
		Dim status As Short = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
		Return status
	End Function

	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim pKeyBuffer As IntPtr
		pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
		' Position is dereferenced as a 4-byte integer, for example one filled by btrGetPosition,
		' and that value is placed at offset 0 of the data buffer. The call then returns the
		' record in the same buffer for DBtoStruct to read.
		lybtrcom.Translate.Cmmn_WriteInt32(dataBuffer, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
		' The key buffer receives the key, but only the record is unpacked. Key_nr sets the index whose
		' order later key-based reads follow.
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 23S, PositionBlock, dataBuffer, dataLength, pKeyBuffer, KeyBufferLength, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(pKeyBuffer)
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	''' <summary>
	''' Mirrors the ClientId overload through BTRCALL. Here too the key buffer is freed without
	''' being read, so key fields unpacked elsewhere by KBtoVar stay as they were.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim pKeyBuffer As IntPtr
		pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
		lybtrcom.Translate.Cmmn_WriteInt32(dataBuffer, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 23S, PositionBlock, dataBuffer, dataLength, pKeyBuffer, KeyBufferLength, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(pKeyBuffer)
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	''' <summary>
	''' The step family (24 next, 33 first, 34 last, 35 previous, each plus the lock bias) returns
	''' records only through the data buffer and never uses a key.
	''' </summary>
	Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
		Dim status As Short = btrStepNext(RecordLocks.NoRecordLock, ClientId)
		Return status
	End Function

	Public Overridable Function btrStepNext() As Short
		Dim status As Short = btrStepNext(RecordLocks.NoRecordLock)
		Return status
	End Function

	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		' The key buffer is IntPtr.Zero with length 0 and key number 0, so only the record is
		' unpacked on success.
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 24S, PositionBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0, ClientId)
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 24S, PositionBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0)
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	''' <summary>
	''' For an IntPtr, Position = Nothing compares against IntPtr.Zero, so both tests agree. A zero
	''' pointer sends data length 0, and any other pointer sends the 4 bytes it points to.
	''' </summary>
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
		Dim status, dataLength As Short
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			dataLength = 0
		Else
			dataLength = 4
		End If
		' Position goes straight in as the data buffer and UnlockKey's value fills the key-number
		' slot. Base code 27 gets no lock bias, and no memory is allocated.
		status = lybtrcom.Func.BTRCALLID(27, PositionBlock, Position, dataLength, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
		Return status
	End Function

	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
		Dim status, dataLength As Short
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			dataLength = 0
		Else
			dataLength = 4
		End If
		status = lybtrcom.Func.BTRCALL(27, PositionBlock, Position, dataLength, IntPtr.Zero, 0, CShort(UnlockKey))
		Return status
	End Function

	''' <summary>
	''' Sends operation 30 with only the position block; the data buffer and key buffer are both
	''' empty, and nothing is unpacked.
	''' </summary>
	Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
		Dim operation As Integer = 30
		Dim posBlock() As Byte = PositionBlock
		Dim dataBuffer As IntPtr = IntPtr.Zero
		Dim status As Short
		Dim dataLength As Short = 0
		status = lybtrcom.Func.BTRCALLID(CShort(operation), posBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0, ClientId)
		Return status
	End Function

	Public Overridable Function btrClearOwner() As Short
		Dim operation As Integer = 30
		Dim posBlock() As Byte = PositionBlock
		Dim dataBuffer As IntPtr = IntPtr.Zero
		Dim status As Short
		Dim dataLength As Short = 0
		status = lybtrcom.Func.BTRCALL(CShort(operation), posBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0)
		Return status
	End Function

	Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
		Dim status As Short = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
		Return status
	End Function

	Public Overridable Function btrStepFirst() As Short
		Dim status As Short = btrStepFirst(RecordLocks.NoRecordLock)
		Return status
	End Function

	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		' Base code 33 plus the lock bias, with the same single-buffer handling as the other step
		' calls.
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 33S, PositionBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0, ClientId)
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 33S, PositionBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0)
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
		Dim status As Short = btrStepLast(RecordLocks.NoRecordLock, ClientId)
		Return status
	End Function

	Public Overridable Function btrStepLast() As Short
		Dim status As Short = btrStepLast(RecordLocks.NoRecordLock)
		Return status
	End Function

	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		' Base code 34 plus the lock bias; on failure the record fields keep their prior contents.
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 34S, PositionBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0, ClientId)
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 34S, PositionBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0)
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
		Dim status As Short = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
		Return status
	End Function

	Public Overridable Function btrStepPrevious() As Short
		Dim status As Short = btrStepPrevious(RecordLocks.NoRecordLock)
		Return status
	End Function

	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		' Base code 35 plus the lock bias; the allocated buffer is freed whether or not the call
		' succeeds.
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 35S, PositionBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0, ClientId)
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 35S, PositionBlock, dataBuffer, dataLength, IntPtr.Zero, 0, 0)
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	''' <summary>
	''' Sends the records that VartoDB_ext packs into one data buffer and reads back how many were
	''' inserted.
	''' </summary>
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Dim dataBuffer As IntPtr
		' The buffer holds 352 bytes per entry of pvFieldsExtr plus 2 bytes; for 3 entries that is
		' 352 * 3 + 2 = 1058. CShort throws OverflowException above 32767, which happens from 94
		' entries on (33090 bytes).
		Dim dataLength As Short = CShort(352 * pvFieldsExtr.Length + 2)
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(KeyBufferLength)
		' VartoDB_ext must fill the buffer before the call, because operation 40 reads the records
		' from it.
		VartoDB_ext(dataBuffer)
		Dim status As Short = lybtrcom.Func.BTRCALLID(40, PositionBlock, dataBuffer, dataLength, keyBuffer, KeyBufferLength, CShort(Key_nr), ClientId)
		' The key is unpacked only for a non-negative Key_nr and a zero status, so a negative key
		' number skips KBtoVar.
		If Key_nr >= 0 AndAlso status = 0 Then
			KBtoVar(keyBuffer, CShort(Key_nr))
		End If
		' AmountInserted is read from offset 0 even when the status is nonzero, so it reflects
		' whatever the call left in the buffer.
		pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(dataBuffer, 0)
		Marshal.FreeHGlobal(keyBuffer)
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = CShort(352 * pvFieldsExtr.Length + 2)
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(KeyBufferLength)
		VartoDB_ext(dataBuffer)
		' Same as the ClientId overload, sent through BTRCALL.
		Dim status As Short = lybtrcom.Func.BTRCALL(40, PositionBlock, dataBuffer, dataLength, keyBuffer, KeyBufferLength, CShort(Key_nr))
		If Key_nr >= 0 AndAlso status = 0 Then
			KBtoVar(keyBuffer, CShort(Key_nr))
		End If
		pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(dataBuffer, 0)
		Marshal.FreeHGlobal(keyBuffer)
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	''' <summary>
	''' Lock-free overloads forward with RecordLocks.NoRecordLock.
	''' </summary>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
		Dim status As Short = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
		Return status
	End Function

	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
		Dim status As Short = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
		Return status
	End Function

	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim pKeyBuffer As IntPtr
		pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
		' The percentage is written as an Int16 at offset 0 of the data buffer before the call.
		' The same buffer then receives the record, which DBtoStruct unpacks on success.
		lybtrcom.Translate.Cmmn_WriteInt16(dataBuffer, 0, Percentage)
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias) + 44S, PositionBlock, dataBuffer, dataLength, pKeyBuffer, KeyBufferLength, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(pKeyBuffer)
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 350
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim pKeyBuffer As IntPtr
		pKeyBuffer = Marshal.AllocHGlobal(KeyBufferLength)
		lybtrcom.Translate.Cmmn_WriteInt16(dataBuffer, 0, Percentage)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias) + 44S, PositionBlock, dataBuffer, dataLength, pKeyBuffer, KeyBufferLength, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataBuffer, dataLength)
		End If
		Marshal.FreeHGlobal(pKeyBuffer)
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	''' <summary>
	''' VartoKB packs the current key values for Key_nr into the key buffer, and operation 45
	''' returns an Int16 percentage at offset 0 of a 4-byte data buffer.
	''' </summary>
	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 4
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(KeyBufferLength)
		VartoKB(keyBuffer, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALLID(45, PositionBlock, dataBuffer, dataLength, keyBuffer, KeyBufferLength, CShort(Key_nr), ClientId)
		If status = 0 Then
			' Percentage is assigned only on success; otherwise the caller's ByRef value is left
			' as passed in.
			Percentage = lybtrcom.Translate.Cmmn_ReadInt16(dataBuffer, 0)
		End If
		Marshal.FreeHGlobal(keyBuffer)
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
		Dim dataBuffer As IntPtr
		Dim dataLength As Short = 4
		dataBuffer = Marshal.AllocHGlobal(dataLength)
		Dim keyBuffer As IntPtr = Marshal.AllocHGlobal(KeyBufferLength)
		' VartoKB must run before the call, because the lookup is driven by the key buffer
		' contents.
		VartoKB(keyBuffer, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALL(45, PositionBlock, dataBuffer, dataLength, keyBuffer, KeyBufferLength, CShort(Key_nr))
		If status = 0 Then
			Percentage = lybtrcom.Translate.Cmmn_ReadInt16(dataBuffer, 0)
		End If
		Marshal.FreeHGlobal(keyBuffer)
		Marshal.FreeHGlobal(dataBuffer)
		Return status
	End Function

	''' <summary>
	''' Holds one segment class per index, 0 through 3, with every segment kept as a Decimal that
	''' starts at 0. Key3Segments has five segments and the others have four.
	''' </summary>
	Public Class KeysStruct
		Public Class Key0Segments
			Public Property sgm00_lkdatum() As Decimal = 0
			Public Property sgm01_lksortierung() As Decimal = 0
			Public Property ArticleNumber() As Decimal = 0
			Public Property sgm03_lksort() As Decimal = 0
		End Class
		Public Class Key1Segments
			Public Property sgm00_lkart1() As Decimal = 0
			Public Property ArticleNumber() As Decimal = 0
			Public Property sgm02_lkdatum1() As Decimal = 0
			Public Property sgm03_lksort1() As Decimal = 0
		End Class
		Public Class Key2Segments
			Public Property StorageNumber() As Decimal = 0
			Public Property ArticleNumber() As Decimal = 0
			Public Property sgm02_lkdatum2() As Decimal = 0
			Public Property sgm03_lksort2() As Decimal = 0
		End Class
		Public Class Key3Segments
			Public Property ArticleNumber() As Decimal = 0
			Public Property StorageNumber() As Decimal = 0
			Public Property sgm02_lkdatum3() As Decimal = 0
			Public Property sgm03_lksortierung3() As Decimal = 0
			Public Property sgm04_lksort3() As Decimal = 0
		End Class
		''' <summary>
		''' Each index property is created with New, so none of them starts out as Nothing.
		''' </summary>
		Public Property idx01_key1() As New Key1Segments
		Public Property idx02_key2() As New Key2Segments
		Public Property idx03_key3() As New Key3Segments
		Public Property idx00_key0() As New Key0Segments

	End Class

End Class

Imports lybtrcom.Func
Imports lybtrcom.Globals
Imports lybtrcom.Translate
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.ComponentModel

Partial Public Class tblkalocksql
	''' <summary>
	''' This position block is passed to every file operation and carries the open file's state
	''' between calls. It must stay with this instance for as long as the file is open.
	''' </summary>
	Private pvPB(127) As Byte
	''' <summary>
	''' This is the key buffer length sent on every keyed call, and every key buffer is allocated at
	''' this size.
	''' </summary>
	Private pbKBL As Int16 = 255
	Private pvPtr As IntPtr
	Private pvStBld As New StringBuilder
	Private pvPtr2 As IntPtr
	Private pvGC As GCHandle

	Private pvaBt(312) As Byte
	Private pva16(0) As UInt16
	Private pva32(0) As UInt32
	Private pva64(0) As UInt64

	Private pvaSng(0) As Single
	Private pvaDbl(0) As Double

	''' <summary>
	''' Path to the Btrieve data file
	''' </summary>
	Private pvDataPath As String = "k:\testkassedemo\psql\kalocksql.mkd"
	Private pvDirectory As String = String.Empty
	Private pvOwnerName As String = String.Empty

	Private pvKeys As New KeysStruct
	Private pvTrimStrings As Boolean = False
	Private pvFields As New FieldsClass

	''' <summary>
	''' Every constructor calls initi so that NumberBytes exists before the first write.
	''' </summary>
	Public Sub New()
		pvFieldsIntern.initi()
	End Sub

	Public Sub New(ByVal Trim_Strings As Boolean)
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub

	Public Sub New(ByVal DataPath As String)
		' Only the folder changes here; the file name always comes from the default path. Example:
		' "d:\data" gives "d:\data\kalocksql.mkd".
		pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
		pvFieldsIntern.initi()
	End Sub

	Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
		pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub

	Public Property fldlocksqlkey() As String
		Get
			Return pvFields.fldlocksqlkey
		End Get
		Set(ByVal value As String)
			pvFields.fldlocksqlkey = value
		End Set
	End Property

	Public Property WorkstationNumber() As Decimal
		Get
			Return pvFields.WorkstationNumber
		End Get
		Set(ByVal value As Decimal)
			pvFields.WorkstationNumber = value
		End Set
	End Property

	Public Property WorkstationName() As String
		Get
			Return pvFields.WorkstationName
		End Get
		Set(ByVal value As String)
			pvFields.WorkstationName = value
		End Set
	End Property

	Public Property fldlocksqlhostname() As String
		Get
			Return pvFields.fldlocksqlhostname
		End Get
		Set(ByVal value As String)
			pvFields.fldlocksqlhostname = value
		End Set
	End Property

	Public Property fldfiller() As String
		Get
			Return pvFields.fldfiller
		End Get
		Set(ByVal value As String)
			pvFields.fldfiller = value
		End Set
	End Property


	Public Property DataPath() As String
		Get
			Return pvDataPath
		End Get
		Set(ByVal value As String)
			' Unlike the constructors, this setter takes the full file path, not a folder.
			pvDataPath = value
		End Set
	End Property

	Public Property Owner() As String
		Get
			Return pvOwnerName
		End Get
		Set(ByVal value As String)
			pvOwnerName = value
		End Set
	End Property

	Public Property Directory() As String
		Get
			Return pvDirectory
		End Get
		Set(ByVal value As String)
			pvDirectory = value
		End Set
	End Property

	Public Property Keys() As KeysStruct
		Get
			Return pvKeys
		End Get
		Set(ByVal value As KeysStruct)
			pvKeys = value
		End Set
	End Property

	Public Property TrimStrings() As Boolean
		Get
			Return pvTrimStrings
		End Get
		Set(ByVal value As Boolean)
			pvTrimStrings = value
		End Set
	End Property

	''' <summary>
	''' DBtoStruct writes into whatever object this property holds, so replacing it redirects later
	''' reads to the new object. If it holds Nothing, reads and writes fail.
	''' </summary>
	Public Property Fields() As FieldsClass
		Get
			Return pvFields
		End Get
		Set(ByVal value As FieldsClass)
			pvFields = value
		End Set
	End Property

	Private pvFieldsExtr() As FieldsClass
	Public Property Fields_ext() As FieldsClass()
		Get
			Return pvFieldsExtr
		End Get
		Set(ByVal value() As FieldsClass)
			pvFieldsExtr = value
		End Set
	End Property

	Private pvFieldsIntern As FieldsClass_priv
	Private pvStatExt As StatExtended
	Public ReadOnly Property ExtendedStatInfo() As StatExtended
		Get
			Return pvStatExt
		End Get
	End Property

	Private pvStatInfo As StatInfo
	Public ReadOnly Property StatInformation() As StatInfo
		Get
			Return pvStatInfo
		End Get
	End Property


	''' <summary>
	''' Converts data from the database structure to the fields. Source data is from the KeyBuffer.
	''' If there is no key (-1), the FullRecord is converted. Data source is the PB.
	''' </summary>
	''' <param name="pPtr1"></param>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
		' This replaces the whole managed copy of the record, arrays included, with what the
		' buffer holds. The buffer must contain at least 498 bytes in the FieldsClass_priv layout.
		pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))

		''fldlocksqlkey = 1 char[32]
		If pvTrimStrings Then
			' With TrimStrings off, each string keeps its padding and is always the full field
			' width: 32, 20, 128 or 313 characters. Trim removes leading whitespace as well as
			' trailing.
			pvFields.fldlocksqlkey = New String(pvFieldsIntern.KeyBytes).Trim
		Else
			pvFields.fldlocksqlkey = New String(pvFieldsIntern.KeyBytes)
		End If

		''fldlocksqlwsnr = 2 decimal(36,0)
		Dim pvFromByte As Int32
		Dim pvCnt1, pvCnt2 As Int32
		Dim pvStBld As New StringBuilder(2)
		' The field packs three digits and a sign into two bytes. Byte 0 holds the first two
		' digits, and byte 1 holds the last digit in its high nibble and the sign in its low
		' nibble. The division by 16 is exact because the masked value is always a multiple of 16.
		pvCnt2 = ((pvFieldsIntern.NumberBytes(1) And 240) / 16)
		pvStBld.Insert(0, pvCnt2)
		' This loop runs once, for byte 0. Each digit is inserted at the front, so the text ends
		' up in reading order. Example: bytes 0x01, 0x2C give "012", which parses as 12.
		For pvCnt1 = 2 To 2
			pvFromByte = pvFieldsIntern.NumberBytes(2 - pvCnt1)
			pvCnt2 = (pvFromByte And 15)
			pvStBld.Insert(0, pvCnt2)
			pvCnt2 = ((pvFromByte And 240) / 16)
			pvStBld.Insert(0, pvCnt2)
		Next
		pvFields.WorkstationNumber = Decimal.Parse(pvStBld.ToString)
		' Only a sign nibble of 13 makes the value negative; 12 and every other value read as
		' positive. Example: bytes 0x01, 0x2D give -12.
		pvCnt2 = pvFieldsIntern.NumberBytes(1) And 15
		If pvCnt2 = 13 Then pvFields.WorkstationNumber = Decimal.Negate(pvFields.WorkstationNumber)

		''fldlocksqlwsname = 3 char[20] (nullable)
		If pvTrimStrings Then
			pvFields.WorkstationName = New String(pvFieldsIntern.WorkstationNameBytes).Trim
		Else
			pvFields.WorkstationName = New String(pvFieldsIntern.WorkstationNameBytes)
		End If

		''fldlocksqlhostname = 4 char[128] (nullable)
		If pvTrimStrings Then
			pvFields.fldlocksqlhostname = New String(pvFieldsIntern.HostNameBytes).Trim
		Else
			pvFields.fldlocksqlhostname = New String(pvFieldsIntern.HostNameBytes)
		End If

		''fldfiller = 5 char[313]
		If pvTrimStrings Then
			pvFields.fldfiller = New String(pvFieldsIntern.FillerBytes).Trim
		Else
			pvFields.fldfiller = New String(pvFieldsIntern.FillerBytes)
		End If

	End Sub

	''' <summary>
	''' Converts data of the fields structure to a database logic structure.
	''' If the Database structure is used for the Btrieve-database, all Databuffers will be updated.
	''' Result is in pPtr2.
	''' </summary>
	''' <param name="pPtr2"></param>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

		' PadRight fills short values with spaces up to the fixed field width. A Nothing value in
		' this property throws NullReferenceException here.
		pvFieldsIntern.KeyBytes = pvFields.fldlocksqlkey.PadRight(32).ToCharArray
		Dim pvByteIdx, pvPos As Integer
		' F0 drops the fraction before packing, so only whole numbers reach the file; 12.4 is
		' stored as 12.
		Dim pvStInt As String = (pvFields.WorkstationNumber.ToString("F0"))
		Dim pvValue, pvLowValue, pvSign As Integer
		' The sign is taken from the raw text before the filter below removes the non-digit
		' characters. 12 marks positive and 13 negative, the same nibbles DBtoStruct tests.
		If pvStInt(0) = "-" Then pvSign = 13 Else pvSign = 12
		For pvPos = pvStInt.Length - 1 To 0 Step -1
			If Cmmn_IsDigit(pvStInt(pvPos)) = False Then
				pvStInt = pvStInt.Remove(pvPos, 1)
			End If
		Next
		pvByteIdx = 0
		pvValue = Cmmn_ChrToInt(pvStInt(pvStInt.Length - 1))
		' The last digit goes in the high nibble of byte 1, beside the sign nibble. Example: 12
		' gives 0x2C here and -12 gives 0x2D.
		pvFieldsIntern.NumberBytes(1) = pvSign + pvValue * 16
		pvPos = pvStInt.Length - 2
		Do While pvPos > 0 And pvByteIdx >= 0
			pvLowValue = Cmmn_ChrToInt(pvStInt(pvPos))
			pvValue = Cmmn_ChrToInt(pvStInt(pvPos - 1))
			pvFieldsIntern.NumberBytes(pvByteIdx) = pvLowValue + pvValue * 16
			pvByteIdx -= 1
			pvPos -= 2
		Loop
		' With two digits, the first one lands in the low nibble of byte 0. So 12 is stored as
		' 0x01, 0x2C, which DBtoStruct reads back as "012".
		If pvPos >= 0 And pvByteIdx >= 0 Then
			pvFieldsIntern.NumberBytes(pvByteIdx) = Cmmn_ChrToInt(pvStInt(pvPos))
			pvByteIdx -= 1
		End If
		' This is reached with a single digit, where pvPos is -1 and byte 0 is cleared. Example: 7
		' is stored as 0x00, 0x7C.
		For pvByteIdx = pvByteIdx To 0 Step -1
			pvFieldsIntern.NumberBytes(pvByteIdx) = 0
		Next

		' The indicator byte before each nullable column is always written as 0, which PSQL reads
		' as not null. Every write therefore stores these columns as values, even when the string
		' is empty.
		pvFieldsIntern.z_034_locksqlwsname_nullable = 0
		pvFieldsIntern.WorkstationNameBytes = pvFields.WorkstationName.PadRight(20).ToCharArray

		pvFieldsIntern.z_055_locksqlhostname_nullable = 0
		pvFieldsIntern.HostNameBytes = pvFields.fldlocksqlhostname.PadRight(128).ToCharArray

		pvFieldsIntern.z_184_filler_nullable = 0
		pvFieldsIntern.FillerBytes = pvFields.fldfiller.PadRight(313).ToCharArray

		' The destination must hold at least 498 bytes, the declared size of FieldsClass_priv.
		Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

	End Sub

	''' <summary>
	''' Opens the database
	''' </summary>
	''' <param name="Mode">The Btrieve open mode</param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
		' The appended character only reserves a byte. The zero written at pvNameLen - 2 replaces
		' it, so the path is followed directly by its terminator.
		Dim pvPtrName As String = pvDataPath & Cmmn_GetChar(32)
		Dim pvDataPtr, pvOwnerPtr As IntPtr
		Dim pvNameLen As Int16 = System.Text.Encoding.Default.GetByteCount(pvPtrName) + 1
		pvDataPtr = Marshal.AllocHGlobal(pvNameLen)
		Dim pvOwnerLen As Int16
		' A blank owner name sends a null pointer with length 0. Otherwise the untrimmed name is
		' sent, zero-terminated, with the terminator counted in the length.
		If pvOwnerName.Trim.Length = 0 Then
			pvOwnerLen = 0
			pvOwnerPtr = IntPtr.Zero
		Else
			pvOwnerLen = pvOwnerName.Length + 1
			pvOwnerPtr = Marshal.AllocHGlobal(pvOwnerLen)
			Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvOwnerPtr, pvOwnerLen - 1)
			Cmmn_WriteByte(pvOwnerPtr, pvOwnerLen - 1, &H0)
		End If
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvPtrName), 0, pvDataPtr, pvNameLen - 1)
		Cmmn_WriteByte(pvDataPtr, pvNameLen - 2, &H0)
		' Operation 0 opens the file into the position block pvPB. Every later call on this
		' instance works through that same block, so one instance tracks one open file and one
		' current record.
		Dim pvStatus As Int16 = BTRCALLID(0, pvPB, pvOwnerPtr, pvOwnerLen, pvDataPtr, 255, Mode, ClientId)
		' The owner buffer exists only when pvOwnerLen is above zero, so its release is guarded by
		' the same test.
		If pvOwnerLen > 0 Then
			Marshal.FreeHGlobal(pvOwnerPtr)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Opens the database
	''' </summary>
	''' <param name="Mode">The Btrieve open mode</param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
		Dim pvPtrName As String = pvDataPath & Cmmn_GetChar(32)
		Dim pvDataPtr, pvOwnerPtr As IntPtr
		Dim pvNameLen As Int16 = System.Text.Encoding.Default.GetByteCount(pvPtrName) + 1
		pvDataPtr = Marshal.AllocHGlobal(pvNameLen)
		Dim pvOwnerLen As Int16
		If pvOwnerName.Trim.Length = 0 Then
			pvOwnerLen = 0
			pvOwnerPtr = IntPtr.Zero
		Else
			pvOwnerLen = pvOwnerName.Length + 1
			pvOwnerPtr = Marshal.AllocHGlobal(pvOwnerLen)
			Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvOwnerPtr, pvOwnerLen - 1)
			Cmmn_WriteByte(pvOwnerPtr, pvOwnerLen - 1, &H0)
		End If
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvPtrName), 0, pvDataPtr, pvNameLen - 1)
		Cmmn_WriteByte(pvDataPtr, pvNameLen - 2, &H0)
		' This overload behaves like the one above but passes no client ID.
		Dim pvStatus As Int16 = BTRCALL(0, pvPB, pvOwnerPtr, pvOwnerLen, pvDataPtr, 255, Mode)
		If pvOwnerLen > 0 Then
			Marshal.FreeHGlobal(pvOwnerPtr)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Closes the database
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
		Return BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function

	''' <summary>
	''' Closes the database
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrClose() As Int16
		Return BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
	End Function

	''' <summary>
	''' Inserts the record into the database.
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		' 498 is the full record size of FieldsClass_priv. The record is built from Fields by
		' StructtoDB before the call.
		Dim pvDataLen As Int16 = 498
		Dim pvDatPtr As IntPtr = Marshal.AllocHGlobal(pvDataLen)
		Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(pvDatPtr)
			Dim pvStatus As Int16 = BTRCALLID(2, pvPB, pvDatPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
			' With NoCurrencyChange (-1) no key comes back. The key buffer is read back only for key 0
			' or 1, and only on success.
			If Key_nr >= 0 AndAlso pvStatus = 0 Then KBtoVar(pvKeyPtr, Key_nr)
			Return pvStatus
		Finally
			Marshal.FreeHGlobal(pvKeyPtr)
			Marshal.FreeHGlobal(pvDatPtr)
		End Try
	End Function

	''' <summary>
	''' Inserts the record into the database.
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDatPtr As IntPtr = Marshal.AllocHGlobal(pvDataLen)
		Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(pvDatPtr)
			Dim pvStatus As Int16 = BTRCALL(2, pvPB, pvDatPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
			If Key_nr >= 0 AndAlso pvStatus = 0 Then KBtoVar(pvKeyPtr, Key_nr)
			Return pvStatus
		Finally
			Marshal.FreeHGlobal(pvKeyPtr)
			Marshal.FreeHGlobal(pvDatPtr)
		End Try
	End Function

	''' <summary>
	''' Updates the record in the Database. This record is normally the last read with a 'GetEqual' etc, but not with a 'StepNext'. 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDatPtr As IntPtr = Marshal.AllocHGlobal(pvDataLen)
		Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(pvDatPtr)
			' Update rewrites the record that pvPB currently points at, so a successful read must come
			' first.
			Dim pvStatus As Int16 = BTRCALLID(3, pvPB, pvDatPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
			If Key_nr >= 0 AndAlso pvStatus = 0 Then KBtoVar(pvKeyPtr, Key_nr)
			Return pvStatus
		Finally
			Marshal.FreeHGlobal(pvKeyPtr)
			Marshal.FreeHGlobal(pvDatPtr)
		End Try
	End Function

	''' <summary>
	''' Updates the record in the Database. This record is normally the last read with a 'GetEqual' etc, but not with a 'StepNext'. 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDatPtr As IntPtr = Marshal.AllocHGlobal(pvDataLen)
		Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(pvDatPtr)
			Dim pvStatus As Int16 = BTRCALL(3, pvPB, pvDatPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
			If Key_nr >= 0 AndAlso pvStatus = 0 Then KBtoVar(pvKeyPtr, Key_nr)
			Return pvStatus
		Finally
			Marshal.FreeHGlobal(pvKeyPtr)
			Marshal.FreeHGlobal(pvDatPtr)
		End Try
	End Function

	''' <summary>
	''' Deletes the record from the Database. The record to be deleted is normally the last read with a 'GetEqual' etc, but not with a 'StepNext'. 
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
		' Deletes the current record of pvPB; no data or key buffer is needed.
		Return BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function

	''' <summary>
	''' Deletes the record from the Database. The record to be deleted is normally the last read with a 'GetEqual' etc, but not with a 'StepNext'. 
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrDelete() As Int16
		Return BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
	End Function

	''' <summary>
	''' Reads the first record with a given key value from the database 'GetEqual').
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Reads the first record with a given key value from the database 'GetEqual').
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
		Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first record with a given key value from the database 'GetEqual').
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		' The key buffer is filled from Keys for the chosen index before the call.
		VartoKB(pvKeyPtr, Key_nr)
		' The lock request travels as a bias added to the operation code. For example, GetEqual
		' with Single_No_Wait_Record_Lock sends 205.
		pvStatus = BTRCALLID(5 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		' On a non-zero status Fields is left unchanged, so it still holds the previous record.
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first record with a given key value from the database 'GetEqual').
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALL(5 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the next record with a given key value from the database 'GetNext').
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALLID(6 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the next record with a given key value from the database 'GetNext').
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALL(6 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the next record with a given key value from the database 'GetNext'.
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Reads the next record with a given key value from the database 'GetNext'.
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
		Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the next record with a given key value from the database ('GetNext'). The result is stored in KeyBuffer. The parameters 'Key_nr' and 'KeyBuffer' will be used in the next read to determine the record (optional).
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="KeyBuffer"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns></returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		' A zero KeyBuffer marks the first call. A 255-byte buffer is allocated, filled from Keys
		' and handed back to the caller. Later calls pass it in unchanged, so Btrieve continues
		' from the key it left there. The caller owns the buffer and must release it with
		' Marshal.FreeHGlobal, because this method never frees it, not even on a failing status.
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			pvStatus = BTRCALLID(6 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, KeyBuffer, pbKBL, Key_nr, ClientId)
			' Keys is not updated in this form; the current key stays only in KeyBuffer.
			If pvStatus = 0 Then DBtoStruct(pvDataPtr, pvDataLen)
		Else
			pvStatus = BTRCALLID(6 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, KeyBuffer, pbKBL, Key_nr, ClientId)
			If pvStatus = 0 Then DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the next record with a given key value from the database ('GetNext'). The result is stored in KeyBuffer. The parameters 'Key_nr' and 'KeyBuffer' will be used in the next read to determine the record (optional).
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="KeyBuffer"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns></returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		' KeyBuffer follows the same allocation and ownership rules as the overload above.
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			pvStatus = BTRCALL(6 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, KeyBuffer, pbKBL, Key_nr)
			If pvStatus = 0 Then DBtoStruct(pvDataPtr, pvDataLen)
		Else
			pvStatus = BTRCALL(6 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, KeyBuffer, pbKBL, Key_nr)
			If pvStatus = 0 Then DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the next record with a given key value from the database ('GetNext'). The result is stored in KeyBuffer. The parameters 'Key_nr' and 'KeyBuffer' will be used in the next read to determine the record (optional).
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="KeyBuffer"></param>
	''' <returns></returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
		Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Reads the next record with a given key value from the database ('GetNext'). The result is stored in KeyBuffer. The parameters 'Key_nr' and 'KeyBuffer' will be used in the next read to determine the record (optional).
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="KeyBuffer"></param>
	''' <returns></returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
		Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first next with a given key value from the database in reverse order ('GetPrevious').
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALLID(7 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first next with a given key value from the database in reverse order ('GetPrevious').
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALL(7 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first next with a given key value from the database in reverse order ('GetPrevious'). The result is stored in KeyBuffer. The parameters 'Key_nr' and 'KeyBuffer' will be used in the next read to determine the record (optional).
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Reads the first next with a given key value from the database in reverse order ('GetPrevious'). The result is stored in KeyBuffer. The parameters 'Key_nr' and 'KeyBuffer' will be used in the next read to determine the record (optional).
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
		Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first next with a given key value from the database in reverse order ('GetPrevious'). The result is stored in KeyBuffer. The parameters 'Key_nr' and 'KeyBuffer' will be used in the next read to determine the record (optional).
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="KeyBuffer"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns></returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		' KeyBuffer follows the same allocation and ownership rules as btrGetNext: it is allocated
		' only when zero, and freeing it is left to the caller.
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			pvStatus = BTRCALLID(7 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, KeyBuffer, pbKBL, Key_nr, ClientId)
			If pvStatus = 0 Then DBtoStruct(pvDataPtr, pvDataLen)
		Else
			pvStatus = BTRCALLID(7 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, KeyBuffer, pbKBL, Key_nr, ClientId)
			If pvStatus = 0 Then DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first next with a given key value from the database in reverse order ('GetPrevious'). The result is stored in KeyBuffer. The parameters 'Key_nr' and 'KeyBuffer' will be used in the next read to determine the record (optional).
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="KeyBuffer"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns></returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		' KeyBuffer follows the same allocation and ownership rules as btrGetNext.
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			pvStatus = BTRCALL(7 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, KeyBuffer, pbKBL, Key_nr)
			If pvStatus = 0 Then DBtoStruct(pvDataPtr, pvDataLen)
		Else
			pvStatus = BTRCALL(7 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, KeyBuffer, pbKBL, Key_nr)
			If pvStatus = 0 Then DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first next with a given key value from the database in reverse order ('GetPrevious'). The result is stored in KeyBuffer. The parameters 'Key_nr' and 'KeyBuffer' will be used in the next read to determine the record (optional).
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="KeyBuffer"></param>
	''' <returns></returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
		Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Reads the first next with a given key value from the database in reverse order ('GetPrevious'). The result is stored in KeyBuffer. The parameters 'Key_nr' and 'KeyBuffer' will be used in the next read to determine the record (optional).
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="KeyBuffer"></param>
	''' <returns></returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
		Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first record with a value greater than the given key value from the database ('GetGreater'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Reads the first record with a value greater than the given key value from the database ('GetGreater'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
		Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first record with a value greater than the given key value from the database ('GetGreater'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALLID(8 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first record with a value greater than the given key value from the database ('GetGreater'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALL(8 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first record with a value greater than or Equal to the given key value from the database ('GetGreaterThanOrEqual'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
		Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first record with a value greater than or Equal to the given key value from the database ('GetGreaterThanOrEqual'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALLID(9 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first record with a value greater than or Equal to the given key value from the database ('GetGreaterThanOrEqual'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALL(9 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first record with a value less than the given key value from the database ('GetLessThan'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Reads the first record with a value less than the given key value from the database ('GetLessThan'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
		Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first record with a value less than the given key value from the database ('GetLessThan'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALLID(10 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first record with a value less than the given key value from the database ('GetLessThan'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALL(10 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first record with a value less than or equal to the given key value from the database ('GetLessThanOrEqual'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Reads the first record with a value less than or equal to the given key value from the database ('GetLessThanOrEqual'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
		Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first record with a value less than or equal to the given key value from the database ('GetLessThanOrEqual'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALLID(11 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first record with a value less than or equal to the given key value from the database ('GetLessThanOrEqual'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALL(11 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first record with from the database ('GetFirst'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Reads the first record with from the database ('GetFirst'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
		Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first record with from the database ('GetFirst'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		' No key is loaded, because GetFirst starts at the lowest value of the index; the key
		' buffer only receives the key that was found.
		pvStatus = BTRCALLID(12 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first record with from the database ('GetFirst'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		pvStatus = BTRCALL(12 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the last record with from the database ('GetLast'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Reads the last record with from the database ('GetLast'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
		Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the last record with from the database ('GetLast'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		' No key is loaded, because GetLast starts at the highest value of the index; the key
		' buffer only receives the key that was found.
		pvStatus = BTRCALLID(13 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the last record with from the database ('GetLast'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		pvStatus = BTRCALL(13 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
			KBtoVar(pvKeyPtr, Key_nr)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the information for this file stored inside the Database.
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetStat() As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		' Key number -1 is passed and only the data buffer is read. The record length is at offset
		' 0, the page size at 2, the index count at 4, the file version at 5 and the record count,
		' an Int32, at 6.
		pvStatus = BTRCALL(15, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, -1)
		' On a failing status StatInformation keeps the values of the last successful call.
		If pvStatus = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(pvDataPtr, 0)
		If pvStatus = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(pvDataPtr, 2)
		If pvStatus = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pvDataPtr, 4)
		If pvStatus = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(pvDataPtr, 5)
		If pvStatus = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(pvDataPtr, 6)

		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Sets the Directory en the Drives where from for following database reads the data should be taken (If 'drive' is 0). Normally set in the 'Config.dat'. This overrules the setting in the 'Config.dat'. It will stay in function until a changing error occures, or the database is closed. 
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
		Dim pvDataPtr As IntPtr
		' One extra byte is reserved for the terminator written below.
		pvDataPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvDataPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Cmmn_WriteByte(pvDataPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), &H0)
		' No position block is passed because this call does not act on an open file. The
		' zero-terminated directory travels in the key buffer, and an empty Directory sends a
		' single zero byte.
		Dim pvStatus As Int16 = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pvDataPtr, 0, 0, ClientId)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Sets the Directory en the Drives where from for following database reads the data should be taken (If 'drive' is 0). Normally set in the 'Config.dat'. This overrules the setting in the 'Config.dat'. It will stay in function until a changing error occures, or the database is closed. 
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrSetDirectory() As Int16
		Dim pvDataPtr As IntPtr
		pvDataPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvDataPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Cmmn_WriteByte(pvDataPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), &H0)
		Dim pvStatus As Int16 = BTRCALL(17, Nothing, IntPtr.Zero, 0, pvDataPtr, 0, 0)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Gets the Directory en the Drives where from for following database reads the data should be taken. 
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
		Dim pvDataPtr As IntPtr
		pvDataPtr = Marshal.AllocHGlobal(pbKBL)
		' Disk_Drive_nr goes in the key number slot. The result comes back as a zero-terminated
		' ANSI string in a 255-byte buffer, and Directory changes only on success.
		Dim pvStatus As Int16 = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pvDataPtr, pbKBL, Disk_Drive_nr, ClientId)
		If pvStatus = 0 Then
			pvDirectory = Marshal.PtrToStringAnsi(pvDataPtr)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Gets the Directory en the Drives where from for following database reads the data should be taken. 
	''' </summary>
	''' <param name="Disk_Drive_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
		Dim pvDataPtr As IntPtr
		pvDataPtr = Marshal.AllocHGlobal(pbKBL)
		Dim pvStatus As Int16 = BTRCALL(18, Nothing, IntPtr.Zero, 0, pvDataPtr, pbKBL, Disk_Drive_nr)
		If pvStatus = 0 Then
			pvDirectory = Marshal.PtrToStringAnsi(pvDataPtr)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Returns in Position the current record position. This Position can be used to reestablish that position with a 'direct record retrieval'.
	''' </summary>
	''' <param name="Position"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
		' Position must point to at least 4 bytes of unmanaged memory that the caller provides. It
		' serves directly as the data buffer and receives the 4-byte record position. The pointer
		' itself is never reassigned.
		Return BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
	End Function

	''' <summary>
	''' Returns in Position the current record position. This Position can be used to reestablish that position with a 'direct record retrieval'.
	''' </summary>
	''' <param name="Position"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
		Return BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
	End Function

	''' <summary>
	''' Gets the record with the previously discovered Position ('GetDirect'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Position"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
		Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Gets the record with the previously discovered Position ('GetDirect'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Position"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
		Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Gets the record with the previously discovered Position ('GetDirect'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Position"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		' GetDirect takes the 4-byte position in the first bytes of the data buffer, and the
		' record read overwrites it. Keys is not updated.
		Cmmn_WriteInt32(pvDataPtr, 0, Cmmn_ReadInt32(Position, 0))
		pvStatus = BTRCALLID(23 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Gets the record with the previously discovered Position ('GetDirect'). 
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Position"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt32(pvDataPtr, 0, Cmmn_ReadInt32(Position, 0))
		pvStatus = BTRCALL(23 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the next record without the use of a key ('StepNext').
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
		Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrStepNext() As Int16
		Return btrStepNext(RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the next record without the use of a key ('StepNext').
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		' Step operations follow physical order, so no key buffer is passed and Keys is left
		' unchanged.
		pvStatus = BTRCALLID(24 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, IntPtr.Zero, 0, 0, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the next record without the use of a key ('StepNext').
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvStatus = BTRCALL(24 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, IntPtr.Zero, 0, 0)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Releases one or multiple lock(s). Using Negative Data Length to release single lock in a Multiple record lock.
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
		Dim pvLen As Int16
		' With no position, no data is sent. With a position, its 4 bytes identify the record to
		' release from a multiple lock. The unlock kind travels in the key number slot as 0, -1 or
		' -2.
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			pvLen = 0
		Else
			pvLen = 4
		End If
		Dim pvStatus As Int16 = BTRCALLID(27, pvPB, Position, pvLen, IntPtr.Zero, 0, UnlockKey, ClientId)
		Return pvStatus
	End Function

	''' <summary>
	''' Releases one or multiple lock(s). Using Negative Data Length to release single lock in a Multiple record lock.
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
		Dim pvLen As Int16
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			pvLen = 0
		Else
			pvLen = 4
		End If
		Dim pvStatus As Int16 = BTRCALL(27, pvPB, Position, pvLen, IntPtr.Zero, 0, UnlockKey)
		Return pvStatus
	End Function

	''' <summary>
	''' Removes the owner name set by a previous Btrieve 'create', 'open', or 'ClearOwner' operation.
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
		Return BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function

	''' <summary>
	''' Removes the owner name set by a previous Btrieve 'create', 'open', or 'ClearOwner' operation.
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrClearOwner() As Int16
		Return BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
	End Function

	''' <summary>
	''' Reads the first record ('StepFirst').
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
		Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrStepFirst() As Int16
		Return btrStepFirst(RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first record ('StepFirst').
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		' StepFirst reads the first record in physical order. Like the other step reads, it leaves
		' Keys unchanged.
		pvStatus = BTRCALLID(33 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, IntPtr.Zero, 0, 0, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the first record ('StepFirst').
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvStatus = BTRCALL(33 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, IntPtr.Zero, 0, 0)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the last record ('StepLast').
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
		Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrStepLast() As Int16
		Return btrStepLast(RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the last record ('StepLast').
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvStatus = BTRCALLID(34 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, IntPtr.Zero, 0, 0, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the last record ('StepLast').
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvStatus = BTRCALL(34 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, IntPtr.Zero, 0, 0)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the previous record without the use of a key ('StepPrevious'). 
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
		Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrStepPrevious() As Int16
		Return btrStepPrevious(RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the previous record without the use of a key ('StepPrevious'). 
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvStatus = BTRCALLID(35 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, IntPtr.Zero, 0, 0, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Reads the previous record without the use of a key ('StepPrevious'). 
	''' </summary>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvStatus = BTRCALL(35 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, IntPtr.Zero, 0, 0)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' May be used for inserting one or more records into a database.
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		' The buffer holds a 2-byte count followed by each record as a 2-byte length plus 498
		' bytes, giving 2 + 500 × n. Example: 3 records need 1502 bytes. Fields_ext must be set
		' before the call. More than 65 records push the length past Int16, and the assignment
		' throws OverflowException.
		Dim pvDataLen As Int16 = (500 * pvFieldsExtr.Length + 2)
		Dim pvDatPtr As IntPtr = Marshal.AllocHGlobal(pvDataLen)
		Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(pvDatPtr)
		Dim pvStatus As Int16 = BTRCALLID(40, pvPB, pvDatPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If Key_nr >= 0 AndAlso pvStatus = 0 Then KBtoVar(pvKeyPtr, Key_nr)
		' The first two bytes are read back as the inserted count even when the status is
		' non-zero. Check the status before relying on AmountInserted.
		pvStatExt.AmountInserted = Cmmn_ReadInt16(pvDatPtr, 0)
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDatPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' May be used for inserting one or more records into a database.
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
		' This overload follows the same buffer rules as the one above.
		Dim pvDataLen As Int16 = (500 * pvFieldsExtr.Length + 2)
		Dim pvDatPtr As IntPtr = Marshal.AllocHGlobal(pvDataLen)
		Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(pvDatPtr)
		Dim pvStatus As Int16 = BTRCALL(40, pvPB, pvDatPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If Key_nr >= 0 AndAlso pvStatus = 0 Then KBtoVar(pvKeyPtr, Key_nr)
		pvStatExt.AmountInserted = Cmmn_ReadInt16(pvDatPtr, 0)
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDatPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Retrieve the first record in a file matching the percentage selected.
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Percentage"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
		Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
	End Function

	''' <summary>
	''' Retrieve the first record in a file matching the percentage selected.
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <param name="Percentage"></param>
	''' <param name="Lock_Bias"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
		Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Retrieve the first record in a file matching the percentage selected.
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		' The percentage goes in the first 2 bytes of the data buffer, and the record found
		' overwrites it. Fields changes only on success.
		Cmmn_WriteInt16(pvDataPtr, 0, Percentage)
		pvStatus = BTRCALLID(44 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Retrieve the first record in a file matching the percentage selected.
	''' </summary>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
		Dim pvDataLen As Int16 = 498
		Dim pvDataPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		Dim pvKeyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt16(pvDataPtr, 0, Percentage)
		pvStatus = BTRCALL(44 + Lock_Bias, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			DBtoStruct(pvDataPtr, pvDataLen)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Obtains the approximate percentage to be used with 'GetByPercentage'.
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
		Dim pvDataLen As Int16 = 4
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		' The key buffer is filled from Keys, and the 4-byte data buffer returns the percentage in
		' its first 2 bytes. That value is the form btrGetByPercentage accepts.
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALLID(45, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr, ClientId)
		If pvStatus = 0 Then
			Percentage = Cmmn_ReadInt16(pvDataPtr, 0)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

	''' <summary>
	''' Obtains the approximate percentage to be used with 'GetByPercentage'.
	''' </summary>
	''' <param name="Key_nr"></param>
	''' <returns>Btrieve status, 0 = Ok</returns>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
		Dim pvDataLen As Int16 = 4
		Dim pvDataPtr, pvKeyPtr As IntPtr
		Dim pvStatus As Int16
		pvDataPtr = Marshal.AllocHGlobal(pvDataLen)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKeyPtr, Key_nr)
		pvStatus = BTRCALL(45, pvPB, pvDataPtr, pvDataLen, pvKeyPtr, pbKBL, Key_nr)
		If pvStatus = 0 Then
			Percentage = Cmmn_ReadInt16(pvDataPtr, 0)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
		Return pvStatus
	End Function

#Region "    Differences FileBuilder and ComBuilder"
	''' <summary>
	''' These are the key numbers of the two indexes: 0 on fldlocksqlkey and 1 on WorkstationNumber.
	''' NoCurrencyChange (-1) makes insert and update return no key.
	''' </summary>
	Public Enum KeyName
		Key1 = 1
		Key0 = 0
		NoCurrencyChange = -1
	End Enum

	''' <summary>
	''' These values are sent as the key number of the open call.
	''' </summary>
	Public Enum OpenModes
		Normal = 0
		Accelerated = -1
		Read_Only = -2
		Verify = -3
		Exclusive = -4
		Single_Engine_File_Sharing = -32
		Multi_Engine_File_Sharing = -64
	End Enum

	''' <summary>
	''' These values are added to the operation code, so they must stay multiples of 100.
	''' </summary>
	Public Enum RecordLocks
		NoRecordLock = 0
		Single_Wait_Record_Lock = 100
		Single_No_Wait_Record_Lock = 200
		Multiple_Wait_Record_Lock = 300
		Multiple_No_Wait_Record_Lock = 400
	End Enum

	''' <summary>
	''' These values are sent as the key number of operation 27.
	''' </summary>
	Public Enum Unlock
		SingleRecordLock = 0
		OneRecordFromMultipleRecordLock = -1
		AllMultipleRecordLocks = -2
	End Enum

#End Region

End Class

Partial Class tblkalocksql
	''' <summary>
	''' This structure holds all keyfields from this file to be able to open the database on key 
	''' </summary>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Class KeysStruct
		''' <summary>
		''' This structure holds the fields of key number 1
		''' </summary>
		''' <remarks></remarks>
		Public Class Key1Segment
			''' <summary>
			''' WorkstationNumber
			''' </summary>
			''' <remarks></remarks>
			Private sgm00_locksqlwsnr_priv As Decimal = 0
			Public Property WorkstationNumber() As Decimal
				Get
					Return sgm00_locksqlwsnr_priv
				End Get
				Set(ByVal value As Decimal)
					sgm00_locksqlwsnr_priv = value
				End Set
			End Property

		End Class
		''' <summary>
		''' This structure holds the fields of key number 0
		''' </summary>
		''' <remarks></remarks>
		Public Class Key0Segment
			''' <summary>
			''' fldlocksqlkey
			''' </summary>
			''' <remarks></remarks>
			Private sgm00_locksqlkey_priv As String = String.Empty
			Public Property sgm00_locksqlkey() As String
				Get
					Return sgm00_locksqlkey_priv
				End Get
				Set(ByVal value As String)
					sgm00_locksqlkey_priv = value
				End Set
			End Property

		End Class

		Public Property idx01_key1() As Key1Segment
			Get
				Return idx01_key1_priv
			End Get
			Set(value As Key1Segment)
				idx01_key1_priv = value
			End Set
		End Property

		Private idx01_key1_priv As New Key1Segment
		Public Property idx00_key0() As Key0Segment
			Get
				Return idx00_key0_priv
			End Get
			Set(value As Key0Segment)
				idx00_key0_priv = value
			End Set
		End Property

		Private idx00_key0_priv As New Key0Segment

	End Class

	''' <summary>
	''' Pack 1 keeps the fields byte-adjacent so the structure matches the file record exactly: 32 +
	''' 2 + 1 + 20 + 1 + 128 + 1 + 313 = 498 bytes. 498 is the data length every single-record call
	''' passes. The null-indicator bytes sit at offsets 34, 55 and 184.
	''' </summary>
	<StructLayout(LayoutKind.Sequential, size:=498, Pack:=1, CharSet:=CharSet.Ansi)> _
	Friend Structure FieldsClass_priv
#Region "    Definition of the datafile structure. (As dropped by factory.)"

		''' <summary>
		'''<br/>This field is defined as a Char32, key 0.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> _
		Friend KeyBytes() As Char

		''' <summary>
		'''<br/>This field is defined as a BDecimal18/36, key 1.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
		Friend NumberBytes() As Byte

		''' <summary>
		'''<br/>This field is defined as a Bit8, Nullable.
		''' </summary>
		Friend z_034_locksqlwsname_nullable As Byte

		''' <summary>
		'''<br/>This field is defined as a Char20.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> _
		Friend WorkstationNameBytes() As Char

		''' <summary>
		'''<br/>This field is defined as a Bit8, Nullable.
		''' </summary>
		Friend z_055_locksqlhostname_nullable As Byte

		''' <summary>
		'''<br/>This field is defined as a Char128.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> _
		Friend HostNameBytes() As Char

		''' <summary>
		'''<br/>This field is defined as a Bit8, Nullable.
		''' </summary>
		Friend z_184_filler_nullable As Byte

		''' <summary>
		'''<br/>This field is defined as a Char313.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=313)> _
		Friend FillerBytes() As Char

#End Region

#Region "    Internal Initialize."

		''' <summary>
		''' This must run before the first StructtoDB call. That method writes NumberBytes element
		''' by element, while every other array is assigned whole.
		''' </summary>
		Friend Sub initi()

			' Two elements, indexes 0 and 1, matching SizeConst 2 in the layout.
			ReDim Me.NumberBytes(1)

		End Sub
#End Region
	End Structure

	''' <summary>
	''' This structure holds all fields of the file, to be able to communicate with the datafile. 
	''' </summary>
	''' <remarks>Automatically created by LY_BtrCom</remarks>
	Public Class FieldsClass
		Implements INotifyPropertyChanged

		''' <summary>
		''' fldlocksqlkey
		''' </summary>
		''' <remarks>Automatically created by LY_BtrCom</remarks>
		Private fldlocksqlkey_priv As String = String.Empty
		Public Property fldlocksqlkey() As String
			Get
				Return fldlocksqlkey_priv
			End Get
			Set(ByVal value As String)
				' Each setter raises PropertyChanged only when the value actually changes, so
				' reading a record equal to the current one raises no events.
				If fldlocksqlkey_priv <> value Then
					fldlocksqlkey_priv = value
					OnPropertyChanged("fldlocksqlkey")
				End If
			End Set
		End Property

		''' <summary>
		''' WorkstationNumber
		''' </summary>
		''' <remarks>Automatically created by LY_BtrCom</remarks>
		Private fldlocksqlwsnr_priv As Decimal = 0
		Public Property WorkstationNumber() As Decimal
			Get
				Return fldlocksqlwsnr_priv
			End Get
			Set(ByVal value As Decimal)
				If fldlocksqlwsnr_priv <> value Then
					fldlocksqlwsnr_priv = value
					OnPropertyChanged("WorkstationNumber")
				End If
			End Set
		End Property

		''' <summary>
		''' WorkstationName
		''' </summary>
		''' <remarks>Automatically created by LY_BtrCom</remarks>
		Private fldlocksqlwsname_priv As String = String.Empty
		Public Property WorkstationName() As String
			Get
				Return fldlocksqlwsname_priv
			End Get
			Set(ByVal value As String)
				If fldlocksqlwsname_priv <> value Then
					fldlocksqlwsname_priv = value
					OnPropertyChanged("WorkstationName")
				End If
			End Set
		End Property

		''' <summary>
		''' fldlocksqlhostname
		''' </summary>
		''' <remarks>Automatically created by LY_BtrCom</remarks>
		Private fldlocksqlhostname_priv As String = String.Empty
		Public Property fldlocksqlhostname() As String
			Get
				Return fldlocksqlhostname_priv
			End Get
			Set(ByVal value As String)
				If fldlocksqlhostname_priv <> value Then
					fldlocksqlhostname_priv = value
					OnPropertyChanged("fldlocksqlhostname")
				End If
			End Set
		End Property

		''' <summary>
		''' fldfiller
		''' </summary>
		''' <remarks>Automatically created by LY_BtrCom</remarks>
		Private fldfiller_priv As String = String.Empty
		Public Property fldfiller() As String
			Get
				Return fldfiller_priv
			End Get
			Set(ByVal value As String)
				If fldfiller_priv <> value Then
					fldfiller_priv = value
					OnPropertyChanged("fldfiller")
				End If
			End Set
		End Property

		Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
		Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
		End Sub

	End Class

End Class

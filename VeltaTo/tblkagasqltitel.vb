' Wraps one record file whose fixed 255-byte records hold a title id, a letter header, a letter
' salutation and a filler. Each native record operation is exposed as a method that returns the
' native status code and raises no exception for a nonzero status. Writes pack the Fields object
' into an unmanaged buffer through StructtoDB. Reads unpack a successful result back into the same
' object through DBtoStruct, so callers set Fields, call an operation, then read Fields. The
' file-level operations share the 128-byte pvPB block between btrOpen and btrClose on the same
' instance. Most operations come in a BTRCALL variant and a BTRCALLID variant that also forwards
' ClientId.
Imports Ly000008.Globals
Imports VeltaTo.lybtrcom.Translate
Imports VeltaTo.lybtrcom.Globals
Imports VeltaTo.lybtrcom.Func
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.ComponentModel
Partial Public Class tblkagasqltitel
	Public Sub New()
		pvFieldsIntern.initi()
	End Sub
	''' <summary>
	''' Trim_Strings only changes how DBtoStruct turns the fixed-width record fields into strings.
	''' It has no effect on writes, which always pad.
	''' </summary>
	Public Sub New(Trim_Strings As Boolean)
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub
	''' <summary>
	''' Only the file name of the default path is kept, and it is placed in the given folder. For
	''' DataPath "D:\data", pvDataPath becomes "D:\data\" followed by that default file name.
	''' Setting the DataPath property instead replaces the whole path.
	''' </summary>
	Public Sub New(DataPath As String)
		pvDataPath = System.IO.Path.Combine( DataPath, System.IO.Path.GetFileName(pvDataPath))
		pvFieldsIntern.initi()
	End Sub
	Public Sub New(DataPath As String, Trim_Strings As Boolean)
		pvDataPath = System.IO.Path.Combine( DataPath, System.IO.Path.GetFileName(pvDataPath))
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub
	''' <summary>
	''' These four properties forward to pvFields, so they read and write the same object that
	''' Fields returns. The values set here are the ones the next insert or update packs.
	''' </summary>
	Public Property fldtitelid() As String
		Get
			Return pvFields.fldtitelid
		End Get
		Set(value As String)
		    pvFields.fldtitelid = value
		End Set
	End Property
	Public Property LetterHeader() As String
		Get
			Return pvFields.LetterHeader
		End Get
		Set(value As String)
		    pvFields.LetterHeader = value
		End Set
	End Property
	Public Property fldbriefanrede() As String
		Get
			Return pvFields.fldbriefanrede
		End Get
		Set(value As String)
		    pvFields.fldbriefanrede = value
		End Set
	End Property
	Public Property fldfiller() As String
		Get
			Return pvFields.fldfiller
		End Get
		Set(value As String)
		    pvFields.fldfiller = value
		End Set
	End Property
	''' <summary>
	''' The path is only read inside btrOpen, so changing it after a successful open has no effect
	''' on the file already open in pvPB.
	''' </summary>
	Public Property DataPath() As String
		Get
			Return pvDataPath
		End Get
		Set(value As String)
			pvDataPath = value
		End Set
	End Property
	Private pvDataPath As String = "k:\testkassedemo\psql\kagasqltitel.mkd"
	''' <summary>
	''' A blank or whitespace-only owner sends no owner at all at open: a zero pointer with length
	''' 0. Any other value is sent as a zero-terminated buffer.
	''' </summary>
	Public Property Owner() As String
		Get
			Return pvOwnerName
		End Get
		Set(value As String)
		    pvOwnerName = value
		End Set
	End Property
	Private pvOwnerName As String = String.Empty
	''' <summary>
	''' btrSetDirectory sends this value, and a successful btrGetDirectory overwrites it.
	''' </summary>
	Public Property Directory() As String
		Get
			Return pvDirectory
		End Get
		Set(value As String)
			pvDirectory = value
		End Set
	End Property
	Private pvDirectory As String = String.Empty
	Public Property Keys() As KeysStruct
		Get
			Return pvKeys
		End Get
		Set(value As KeysStruct)
			pvKeys = value
		End Set
	End Property
	Private pvKeys As New KeysStruct
	''' <summary>
	''' DBtoStruct writes into whichever object is held here. Replacing it through Fields sends
	''' later change notifications to the new object and leaves handlers attached to the old one
	''' silent.
	''' </summary>
	Private pvFields As New FieldsClass
	''' <summary>
	''' Structure mirroring the 255-byte record layout. It is reused as scratch space by every pack
	''' and unpack, so its contents reflect only the last operation.
	''' </summary>
	Private pvFieldsIntern As FieldsClass_priv
	Private pvTrimStrings As Boolean = False
	Public Property TrimStrings() As Boolean
		Get
			Return pvTrimStrings
		End Get
		Set(value As Boolean)
			pvTrimStrings = value
		End Set
	End Property
	Public Property Fields() As FieldsClass
		Get
			Return pvFields
		End Get
		Set(value As FieldsClass)
			pvFields = value
		End Set
	End Property
	''' <summary>
	''' Records for btrInsertExtended. The array must be set before that call, because its Length
	''' sizes the data buffer, and a Nothing array throws there.
	''' </summary>
	Private pvFieldsExtr() As FieldsClass
	Public Property Fields_ext() As FieldsClass()
		Get
			Return pvFieldsExtr
		End Get
		Set(value As FieldsClass())
			pvFieldsExtr = value
		End Set
	End Property
	''' <summary>
	''' Only btrInsertExtended fills this, with the inserted count.
	''' </summary>
	Private pvStatExt As StatExtended
	Public ReadOnly Property ExtendedStatInfo() As StatExtended
		Get
			Return pvStatExt
		End Get
	End Property
	''' <summary>
	''' Only a successful btrGetStat fills this. After a failed call it keeps its earlier values.
	''' </summary>
	Private pvStatInfo As StatInfo
	Public ReadOnly Property StatInformation() As StatInfo
		Get
			Return pvStatInfo
		End Get
	End Property
	''' <summary>
	''' A 128-byte block passed to every file-level call. It carries the open file's state from
	''' btrOpen to btrClose, so one instance serves one open file and the array must not be shared
	''' or replaced while the file is open.
	''' </summary>
	Private pvPB(127) As Byte
	''' <summary>
	''' A key buffer length of 255 is used for every key buffer allocation and is passed as the key
	''' length in every keyed call.
	''' </summary>
	Private pbKBL As Short = 255
	Private pvPtr As IntPtr
	Private pvStBld As New StringBuilder
	Private pvaBt(129) As Byte
	Private pva16(0) As UInt16
	Private pva32(0) As UInt32
	Private pva64(0) As UInt64
	Private pvaSng(0) As Single
	Private pvaDbl(0) As Double
	Private pvPtr2 As IntPtr
	Private pvGC As GCHandle
	''' <summary>
	''' Copies the unmanaged record into pvFieldsIntern, then builds one string from each
	''' fixed-length char array. With TrimStrings off, the values keep their padding: a title id
	''' stored as "7" comes back as the two characters "7 ". The three marker bytes are read into
	''' pvFieldsIntern but not copied to pvFields. Each assignment may raise PropertyChanged on
	''' pvFields.
	''' </summary>
	Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
		pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
		If pvTrimStrings
			pvFields.fldtitelid = New String(pvFieldsIntern.TitleIdField).Trim
		Else
			pvFields.fldtitelid = New String(pvFieldsIntern.TitleIdField)
		End If
		If pvTrimStrings
			pvFields.LetterHeader = New String(pvFieldsIntern.LetterHeaderField).Trim
		Else
			pvFields.LetterHeader = New String(pvFieldsIntern.LetterHeaderField)
		End If
		If pvTrimStrings
			pvFields.fldbriefanrede = New String(pvFieldsIntern.LetterSalutationField).Trim
		Else
			pvFields.fldbriefanrede = New String(pvFieldsIntern.LetterSalutationField)
		End If
		If pvTrimStrings
			pvFields.fldfiller = New String(pvFieldsIntern.FillerField).Trim
		Else
			pvFields.fldfiller = New String(pvFieldsIntern.FillerField)
		End If
	End Sub
	''' <summary>
	''' Pads each field to its fixed width and zeroes the three marker bytes. It then writes the
	''' whole layout to pPtr2, which must hold 255 bytes. For example, title id "7" becomes "7 " and
	''' a header "Dear" becomes "Dear" plus 56 padding characters. A field holding Nothing throws
	''' NullReferenceException at PadRight.
	''' </summary>
	Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
		pvFieldsIntern.TitleIdField = pvFields.fldtitelid.PadRight(2).ToCharArray
		pvFieldsIntern.z_002_briefkopf_nullable = CByte(&H0)
		pvFieldsIntern.LetterHeaderField = pvFields.LetterHeader.PadRight(60).ToCharArray
		pvFieldsIntern.z_063_briefanrede_nullable = CByte(&H0)
		pvFieldsIntern.LetterSalutationField = pvFields.fldbriefanrede.PadRight(60).ToCharArray
		pvFieldsIntern.z_124_filler_nullable = CByte(&H0)
		pvFieldsIntern.FillerField = pvFields.fldfiller.PadRight(130).ToCharArray
		Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
	End Sub
	''' <summary>
	''' The mode travels as the key-number argument of the open call, not in the operation code.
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
	''' A lock value is added to the operation code of the read calls. For example, btrGetEqual with
	''' Single_No_Wait_Record_Lock sends 5 + 200 = 205, and NoRecordLock leaves the code unchanged.
	''' </summary>
	Public Enum RecordLocks
		NoRecordLock = 0
		Single_Wait_Record_Lock = 100
		Single_No_Wait_Record_Lock = 200
		Multiple_Wait_Record_Lock = 300
		Multiple_No_Wait_Record_Lock = 400
	End Enum
	''' <summary>
	''' Builds the path and optional owner as zero-terminated buffers sized with the default ANSI
	''' encoding, then calls operation 0 with pvPB. Both buffers are freed before returning. On
	''' success, pvPB holds the state that every later file-level call of this instance relies on.
	''' </summary>
	Public Overridable Function btrOpen(Mode As OpenModes, ClientId() As Byte) As Short
		Dim lFilename As String = pvDataPath & Cmmn_GetChar(32)
		Dim lFilenameLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(lFilename) + 1)
		Dim lFilenamePtr As IntPtr = Marshal.AllocHGlobal(lFilenameLen)
		Dim lOwnerPtr As IntPtr
		Dim lOwnerLen As Short
		' Trim is applied only for this test. A non-blank owner is sent with its surrounding
		' spaces intact.
		If pvOwnerName.Trim.Length = 0
			lOwnerLen = 0
			lOwnerPtr = IntPtr.Zero
		Else
			lOwnerLen = CShort(pvOwnerName.Length + 1)
			lOwnerPtr = Marshal.AllocHGlobal(lOwnerLen)
			Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lOwnerPtr, lOwnerLen - 1)
			Cmmn_WriteByte(lOwnerPtr, lOwnerLen - 1, &H0)
		End If
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(lFilename), 0, lFilenamePtr, lFilenameLen - 1)
		' The terminator overwrites the character appended to the path, not a byte after it. For a
		' 10-character path, lFilename has 11 characters and the buffer 12 bytes. Bytes 0-10 are
		' copied, byte 10 is set to zero and byte 11 is never written.
		Cmmn_WriteByte(lFilenamePtr, lFilenameLen - 2, &H0)
		Dim lStatus As Short = BTRCALLID(0, pvPB, lOwnerPtr, lOwnerLen, lFilenamePtr, 255, CShort(Mode), ClientId)
		' The owner buffer exists only when lOwnerLen was set above 0, so the length doubles as
		' the allocation flag.
		If lOwnerLen > 0 Then Marshal.FreeHGlobal(lOwnerPtr)
		Marshal.FreeHGlobal(lFilenamePtr)
		Return lStatus
	End Function
	''' <summary>
	''' Same steps as the ClientId variant above, but calling BTRCALL.
	''' </summary>
	Public Overridable Function btrOpen(Mode As OpenModes) As Short
		Dim lFilename As String = pvDataPath & Cmmn_GetChar(32)
		Dim lFilenameLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(lFilename) + 1)
		Dim lFilenamePtr As IntPtr = Marshal.AllocHGlobal(lFilenameLen)
		Dim lOwnerPtr As IntPtr
		Dim lOwnerLen As Short
		If pvOwnerName.Trim.Length = 0
			lOwnerLen = 0
			lOwnerPtr = IntPtr.Zero
		Else
			lOwnerLen = CShort(pvOwnerName.Length + 1)
			lOwnerPtr = Marshal.AllocHGlobal(lOwnerLen)
			Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lOwnerPtr, lOwnerLen - 1)
			Cmmn_WriteByte(lOwnerPtr, lOwnerLen - 1, &H0)
		End If
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(lFilename), 0, lFilenamePtr, lFilenameLen - 1)
		Cmmn_WriteByte(lFilenamePtr, lFilenameLen - 2, &H0)
		Dim lStatus As Short = BTRCALL(0, pvPB, lOwnerPtr, lOwnerLen, lFilenamePtr, 255, CShort(Mode))
		If lOwnerLen > 0 Then Marshal.FreeHGlobal(lOwnerPtr)
		Marshal.FreeHGlobal(lFilenamePtr)
		Return lStatus
	End Function
	''' <summary>
	''' Operation 0 is paired with operation 1 here. No buffers are sent; the call works through
	''' pvPB alone.
	''' </summary>
	Public Overridable Function btrClose(ClientId() As Byte) As Short
		Return BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function
	Public Overridable Function btrClose() As Short
		Return BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
	End Function
	''' <summary>
	''' PrimaryKey selects key 0. NoCurrencyChange (-1) fails the Key_nr &gt;= 0 tests in the insert
	''' and update methods, so the key buffer is then not read back through KBtoVar.
	''' </summary>
	Public Enum KeyName
		PrimaryKey = 0
		NoCurrencyChange = -1
	End Enum
	''' <summary>
	''' Packs pvFields into a 255-byte data buffer, calls operation 2 and, on status 0 with a
	''' nonnegative key, reads the key buffer back through KBtoVar. Try/Finally frees both buffers
	''' even when packing or the call throws.
	''' </summary>
	Public Overridable Function btrInsert(Key_nr As KeyName, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(lDPtr1)
			Dim lStatus As Short = BTRCALLID(2, pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId)
			If Key_nr >= 0 AndAlso lStatus = 0 Then
				KBtoVar(lDPtr2, Key_nr)
			End If
			Return lStatus
		Finally
			Marshal.FreeHGlobal(lDPtr2)
			Marshal.FreeHGlobal(lDPtr1)
		End Try
	End Function
	''' <summary>
	''' Same as the ClientId variant above, but calling BTRCALL.
	''' </summary>
	Public Overridable Function btrInsert(Key_nr As KeyName) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(lDPtr1)
			Dim lStatus As Short = BTRCALL(2, pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr)
			If Key_nr >= 0 AndAlso lStatus = 0 Then
				KBtoVar(lDPtr2, Key_nr)
			End If
			Return lStatus
		Finally
			Marshal.FreeHGlobal(lDPtr2)
			Marshal.FreeHGlobal(lDPtr1)
		End Try
	End Function
	''' <summary>
	''' Mirrors btrInsert with operation 3. pvFields is packed first, so the fields must already
	''' hold the values to store.
	''' </summary>
	Public Overridable Function btrUpdate(Key_nr As KeyName, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(lDPtr1)
			Dim lStatus As Short = BTRCALLID(3, pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId)
			If Key_nr >= 0 AndAlso lStatus = 0 Then
				KBtoVar(lDPtr2, Key_nr)
			End If
			Return lStatus
		Finally
			Marshal.FreeHGlobal(lDPtr2)
			Marshal.FreeHGlobal(lDPtr1)
		End Try
	End Function
	Public Overridable Function btrUpdate(Key_nr As KeyName) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(lDPtr1)
			Dim lStatus As Short = BTRCALL(3, pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr)
			If Key_nr >= 0 AndAlso lStatus = 0 Then
				KBtoVar(lDPtr2, Key_nr)
			End If
			Return lStatus
		Finally
			Marshal.FreeHGlobal(lDPtr2)
			Marshal.FreeHGlobal(lDPtr1)
		End Try
	End Function
	''' <summary>
	''' Operation 4 sends no data or key buffer and works through pvPB alone.
	''' </summary>
	Public Overridable Function btrDelete(ClientId() As Byte) As Short
		Return BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function
	Public Overridable Function btrDelete() As Short
		Return BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
	End Function
	''' <summary>
	''' The overloads without Lock_Bias pass NoRecordLock, so the plain operation code 5 is sent.
	''' </summary>
	Public Overridable Function btrGetEqual(Key_nr As KeyName, ClientId() As Byte) As Short
		Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetEqual(Key_nr As KeyName) As Short
		Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' VartoKB fills the key buffer before operation 5 plus the lock value. Only on status 0 is the
	''' record unpacked into pvFields and the key buffer passed to KBtoVar. Otherwise pvFields keeps
	''' its previous values.
	''' </summary>
	Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALLID(CShort(5 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALL(CShort(5 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	''' <summary>
	''' Same pattern as btrGetEqual with operation 6 plus the lock value. The key buffer is rebuilt
	''' through VartoKB on every call rather than kept between calls.
	''' </summary>
	Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALLID(CShort(6 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetNext(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALL(CShort(6 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetNext(Key_nr As KeyName, ClientId() As Byte) As Short
		Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetNext(Key_nr As KeyName) As Short
		Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' When KeyBuffer is zero, the method allocates 255 bytes, fills them through VartoKB and hands
	''' the pointer back through the ByRef parameter. Later calls pass that buffer unchanged, so
	''' each call continues from whatever the previous call left in it. The caller owns the buffer
	''' and must free it with Marshal.FreeHGlobal. KBtoVar is not called in this variant.
	''' </summary>
	Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short
		If KeyBuffer.Equals(IntPtr.Zero)
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			lStatus = CShort(BTRCALLID(CShort(6 + Lock_Bias), pvPB, lDPtr1, lDL, KeyBuffer, pbKBL, Key_nr, ClientId))
			If lStatus = 0
				DBtoStruct(lDPtr1, lDL)
			End If
		Else
			lStatus = CShort(BTRCALLID(CShort(6 + Lock_Bias), pvPB, lDPtr1, lDL, KeyBuffer, pbKBL, Key_nr, ClientId))
			If lStatus = 0
				DBtoStruct(lDPtr1, lDL)
			End If
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	''' <summary>
	''' Same as the ClientId variant above, but calling BTRCALL.
	''' </summary>
	Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short
		If KeyBuffer.Equals(IntPtr.Zero)
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			lStatus = CShort(BTRCALL(CShort(6 + Lock_Bias), pvPB, lDPtr1, lDL, KeyBuffer, pbKBL, Key_nr))
			If lStatus = 0
				DBtoStruct(lDPtr1, lDL)
			End If
		Else
			lStatus = CShort(BTRCALL(CShort(6 + Lock_Bias), pvPB, lDPtr1, lDL, KeyBuffer, pbKBL, Key_nr))
			If lStatus = 0
				DBtoStruct(lDPtr1, lDL)
			End If
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId() As Byte) As Short
		Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetNext(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
		Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Same pattern as btrGetEqual with operation 7 plus the lock value.
	''' </summary>
	Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALLID(CShort(7 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetPrevious(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALL(CShort(7 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetPrevious(Key_nr As KeyName, ClientId() As Byte) As Short
		Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetPrevious(Key_nr As KeyName) As Short
		Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Mirrors the caller-owned KeyBuffer variant of btrGetNext with operation 7. A buffer
	''' allocated here must also be freed by the caller.
	''' </summary>
	Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short
		If KeyBuffer.Equals(IntPtr.Zero)
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			lStatus = CShort(BTRCALLID(CShort(7 + Lock_Bias), pvPB, lDPtr1, lDL, KeyBuffer, pbKBL, Key_nr, ClientId))
			If lStatus = 0
				DBtoStruct(lDPtr1, lDL)
			End If
		Else
			lStatus = CShort(BTRCALLID(CShort(7 + Lock_Bias), pvPB, lDPtr1, lDL, KeyBuffer, pbKBL, Key_nr, ClientId))
			If lStatus = 0
				DBtoStruct(lDPtr1, lDL)
			End If
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short
		If KeyBuffer.Equals(IntPtr.Zero)
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			lStatus = CShort(BTRCALL(CShort(7 + Lock_Bias), pvPB, lDPtr1, lDL, KeyBuffer, pbKBL, Key_nr))
			If lStatus = 0
				DBtoStruct(lDPtr1, lDL)
			End If
		Else
			lStatus = CShort(BTRCALL(CShort(7 + Lock_Bias), pvPB, lDPtr1, lDL, KeyBuffer, pbKBL, Key_nr))
			If lStatus = 0
				DBtoStruct(lDPtr1, lDL)
			End If
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ClientId() As Byte) As Short
		Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetPrevious(Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
		Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	End Function
	Public Overridable Function btrGetGreater(Key_nr As KeyName, ClientId() As Byte) As Short
		Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetGreater(Key_nr As KeyName) As Short
		Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Same pattern as btrGetEqual with operation 8 plus the lock value.
	''' </summary>
	Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALLID(CShort(8 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetGreater(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALL(CShort(8 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, ClientId() As Byte) As Short
		Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName) As Short
		Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Same pattern as btrGetEqual with operation 9 plus the lock value.
	''' </summary>
	Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALLID(CShort(9 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetGreaterThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALL(CShort(9 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetLessThan(Key_nr As KeyName, ClientId() As Byte) As Short
		Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetLessThan(Key_nr As KeyName) As Short
		Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Same pattern as btrGetEqual with operation 10 plus the lock value.
	''' </summary>
	Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALLID(CShort(10 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetLessThan(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALL(CShort(10 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, ClientId() As Byte) As Short
		Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName) As Short
		Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Same pattern as btrGetEqual with operation 11 plus the lock value.
	''' </summary>
	Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALLID(CShort(11 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetLessThanOrEqual(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = CShort(BTRCALL(CShort(11 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetFirst(Key_nr As KeyName, ClientId() As Byte) As Short
		Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetFirst(Key_nr As KeyName) As Short
		Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 12 plus the lock value. No key is prepared before the call; the key buffer is only
	''' read back through KBtoVar after a successful call.
	''' </summary>
	Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim lStatus As Short = CShort(BTRCALLID(CShort(12 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetFirst(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim lStatus As Short = CShort(BTRCALL(CShort(12 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetLast(Key_nr As KeyName, ClientId() As Byte) As Short
		Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetLast(Key_nr As KeyName) As Short
		Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 13 plus the lock value, with the same steps as btrGetFirst: no key is prepared,
	''' and the key buffer is only read back on success.
	''' </summary>
	Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim lStatus As Short = CShort(BTRCALLID(CShort(13 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetLast(Key_nr As KeyName, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim lStatus As Short = CShort(BTRCALL(CShort(13 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
			KBtoVar(lDPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	''' <summary>
	''' Operation 15 with key number -1. On status 0 the data buffer is read as record length (Int16
	''' at offset 0), page size (Int16 at 2), index count (byte at 4), file version (byte at 5) and
	''' record count (Int32 at 6). There is no ClientId variant of this call.
	''' </summary>
	Public Overridable Function btrGetStat() As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim lStatus As Short = BTRCALL(15, pvPB, lDPtr1, lDL, lDPtr2, pbKBL, -1)
		If lStatus = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(lDPtr1, 0)
		If lStatus = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(lDPtr1, 2)
		If lStatus = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(lDPtr1, 4)
		If lStatus = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(lDPtr1, 5)
		If lStatus = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(lDPtr1, 6)
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrSetDirectory(ClientId() As Byte) As Short
		Dim lDPtr1 As IntPtr
		Dim lDL As Short = 0
		lDPtr1 = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory)+1)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lDPtr1, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Cmmn_WriteByte(lDPtr1, System.Text.Encoding.Default.GetByteCount(pvDirectory), &H0)
		' No position block is involved. The directory travels zero-terminated in the key buffer
		' with key length 0. An empty Directory sends a single zero byte.
		Dim lStatus As Short = BTRCALLID(17, Nothing, System.IntPtr.Zero, lDL, lDPtr1, 0, 0, ClientId)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrSetDirectory() As Short
		Dim lDPtr1 As IntPtr
		Dim lDL As Short = 0
		lDPtr1 = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory)+1)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lDPtr1, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Cmmn_WriteByte(lDPtr1, System.Text.Encoding.Default.GetByteCount(pvDirectory), &H0)
		Dim lStatus As Short = BTRCALL(17, Nothing, System.IntPtr.Zero, lDL, lDPtr1, 0, 0)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	''' <summary>
	''' No position block is passed; the drive number travels in the key-number position. On status
	''' 0 the key buffer is read as a zero-terminated ANSI string into Directory. On failure
	''' Directory is left unchanged.
	''' </summary>
	Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short, ClientId() As Byte) As Short
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim lDL As Short = 0
		Dim lStatus As Short = BTRCALLID(18, Nothing, System.IntPtr.Zero, lDL, lDPtr1, pbKBL, Disk_Drive_nr, ClientId)
		If lStatus = 0
			pvDirectory = Marshal.PtrToStringAnsi(lDPtr1)
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetDirectory(Disk_Drive_nr As Short) As Short
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim lDL As Short = 0
		Dim lStatus As Short = BTRCALL(18, Nothing, System.IntPtr.Zero, lDL, lDPtr1, pbKBL, Disk_Drive_nr)
		If lStatus = 0
			pvDirectory = Marshal.PtrToStringAnsi(lDPtr1)
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	''' <summary>
	''' Position is passed as the data buffer with length 4, so it must point to at least four
	''' writable bytes. The result lands in that memory, and the pointer itself is not reassigned by
	''' this code.
	''' </summary>
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ClientId() As Byte) As Short
		Return BTRCALLID(22, pvPB, Position, 4, System.IntPtr.Zero, 0, 0, ClientId)
	End Function
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
		Return BTRCALL(22, pvPB, Position, 4, System.IntPtr.Zero, 0, 0)
	End Function
	Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, ClientId() As Byte) As Short
		Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr) As Short
		Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Copies four bytes from Position into the start of the data buffer, then calls operation 23
	''' plus the lock value. The same buffer receives the record, which is unpacked on success.
	''' Position must point to four readable bytes, such as memory filled by btrGetPosition. KBtoVar
	''' is not called.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt32(lDPtr1, 0, Cmmn_ReadInt32(Position, 0))
		Dim lStatus As Short = CShort(BTRCALLID(CShort(23 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetDirectRecord(Key_nr As KeyName, Position As IntPtr, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt32(lDPtr1, 0, Cmmn_ReadInt32(Position, 0))
		Dim lStatus As Short = CShort(BTRCALL(CShort(23 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrStepNext(ClientId() As Byte) As Short
		Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepNext() As Short
		Return btrStepNext(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 24 plus the lock value, sent with no key buffer and key number 0, so the result
	''' does not depend on any KeyName.
	''' </summary>
	Public Overridable Function btrStepNext(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short = BTRCALLID(CShort(24 + Lock_Bias), pvPB, lDPtr1, lDL, IntPtr.Zero, 0, 0, ClientId)
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrStepNext(Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short = BTRCALL(CShort(24 + Lock_Bias), pvPB, lDPtr1, lDL, IntPtr.Zero, 0, 0)
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	''' <summary>
	''' The value travels as the key-number argument of operation 27.
	''' </summary>
	Public Enum Unlock
		SingleRecordLock = 0
		OneRecordFromMultipleRecordLock = -1
		AllMultipleRecordLocks = -2
	End Enum
	''' <summary>
	''' A zero Position sends data length 0. Any other pointer sends length 4 and must point to four
	''' readable bytes.
	''' </summary>
	Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr, ClientId() As Byte) As Short
		Dim lDL As Short
		If Position = IntPtr.Zero OrElse Position = System.IntPtr.Zero
			lDL = 0
		Else
			lDL = 4
		End If
		Return BTRCALLID(27, pvPB, Position, lDL, System.IntPtr.Zero, 0, UnlockKey, ClientId)
	End Function
	Public Overridable Function btrUnlock(UnlockKey As Unlock, Position As IntPtr) As Short
		Dim lDL As Short
		If Position = IntPtr.Zero OrElse Position = System.IntPtr.Zero
			lDL = 0
		Else
			lDL = 4
		End If
		Return BTRCALL(27, pvPB, Position, lDL, System.IntPtr.Zero, 0, UnlockKey)
	End Function
	''' <summary>
	''' Operation 30 sends no buffers and works through pvPB alone.
	''' </summary>
	Public Overridable Function btrClearOwner(ClientId() As Byte) As Short
		Return BTRCALLID(30, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
	End Function
	Public Overridable Function btrClearOwner() As Short
		Return BTRCALL(30, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
	End Function
	Public Overridable Function btrStepFirst(ClientId() As Byte) As Short
		Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepFirst() As Short
		Return btrStepFirst(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 33 plus the lock value, with no key buffer, the same as btrStepNext.
	''' </summary>
	Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short = BTRCALLID(CShort(33 + Lock_Bias), pvPB, lDPtr1, lDL, IntPtr.Zero, 0, 0, ClientId)
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrStepFirst(Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short = BTRCALL(CShort(33 + Lock_Bias), pvPB, lDPtr1, lDL, IntPtr.Zero, 0, 0)
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrStepLast(ClientId() As Byte) As Short
		Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepLast() As Short
		Return btrStepLast(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 34 plus the lock value, with no key buffer.
	''' </summary>
	Public Overridable Function btrStepLast(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short = BTRCALLID(CShort(34 + Lock_Bias), pvPB, lDPtr1, lDL, IntPtr.Zero, 0, 0, ClientId)
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrStepLast(Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short = BTRCALL(CShort(34 + Lock_Bias), pvPB, lDPtr1, lDL, IntPtr.Zero, 0, 0)
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrStepPrevious(ClientId() As Byte) As Short
		Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepPrevious() As Short
		Return btrStepPrevious(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 35 plus the lock value, with no key buffer.
	''' </summary>
	Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short = BTRCALLID(CShort(35 + Lock_Bias), pvPB, lDPtr1, lDL, IntPtr.Zero, 0, 0, ClientId)
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrStepPrevious(Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lStatus As Short = BTRCALL(CShort(35 + Lock_Bias), pvPB, lDPtr1, lDL, IntPtr.Zero, 0, 0)
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	''' <summary>
	''' The buffer holds 257 bytes per record plus 2, so three records need 773 bytes. VartoDB_ext
	''' fills it from pvFieldsExtr. CShort throws OverflowException above 32767: 127 records give
	''' 32641 bytes, but 128 give 32898. AmountInserted is read from the first two bytes whatever
	''' the status.
	''' </summary>
	Public Overridable Function btrInsertExtended(Key_nr As KeyName, ClientId() As Byte) As Short
		Dim lDL As Short = CShort(257*pvFieldsExtr.Length + 2)
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(lDPtr1)
		Dim lStatus As Short = BTRCALLID(40, pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId)
		If Key_nr >= 0 AndAlso lStatus = 0
			KBtoVar(lDPtr2, Key_nr)
		End If
		pvStatExt.AmountInserted = Cmmn_ReadInt16(lDPtr1, 0)
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	''' <summary>
	''' Same as the ClientId variant above, but calling BTRCALL.
	''' </summary>
	Public Overridable Function btrInsertExtended(Key_nr As KeyName) As Short
		Dim lDL As Short = CShort(257*pvFieldsExtr.Length + 2)
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(lDPtr1)
		Dim lStatus As Short = BTRCALL(40, pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr)
		If Key_nr >= 0 AndAlso lStatus = 0
			KBtoVar(lDPtr2, Key_nr)
		End If
		pvStatExt.AmountInserted = Cmmn_ReadInt16(lDPtr1, 0)
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, ClientId() As Byte) As Short
		Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short) As Short
		Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Writes Percentage as an Int16 at the start of the data buffer before operation 44 plus the
	''' lock value. On success the record overwrites it and is unpacked into pvFields. KBtoVar is
	''' not called.
	''' </summary>
	Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks, ClientId() As Byte) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt16(lDPtr1, 0, Percentage)
		Dim lStatus As Short = CShort(BTRCALLID(CShort(44 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrGetByPercentage(Key_nr As KeyName, Percentage As Short, Lock_Bias As RecordLocks) As Short
		Dim lDL As Short = 255
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt16(lDPtr1, 0, Percentage)
		Dim lStatus As Short = CShort(BTRCALL(CShort(44 + Lock_Bias), pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr))
		If lStatus = 0
			DBtoStruct(lDPtr1, lDL)
		End If
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	''' <summary>
	''' Uses a 4-byte data buffer and a key built by VartoKB for operation 45. Percentage is
	''' replaced by the Int16 at offset 0 only on status 0; otherwise it keeps the caller's value.
	''' </summary>
	Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short, ClientId() As Byte) As Short
		Dim lDL As Short = 4
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = BTRCALLID(45, pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr, ClientId)
		If lStatus = 0 Then Percentage = Cmmn_ReadInt16(lDPtr1, 0)
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	Public Overridable Function btrFindPercentage(Key_nr As KeyName, ByRef Percentage As Short) As Short
		Dim lDL As Short = 4
		Dim lDPtr1 As IntPtr = Marshal.AllocHGlobal(lDL)
		Dim lDPtr2 As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(lDPtr2, Key_nr)
		Dim lStatus As Short = BTRCALL(45, pvPB, lDPtr1, lDL, lDPtr2, pbKBL, Key_nr)
		If lStatus = 0 Then Percentage = Cmmn_ReadInt16(lDPtr1, 0)
		Marshal.FreeHGlobal(lDPtr2)
		Marshal.FreeHGlobal(lDPtr1)
		Return lStatus
	End Function
	''' <summary>
	''' Byte offsets: title id 0-1, marker 2, header 3-62, marker 63, salutation 64-123, marker 124,
	''' filler 125-254. These add up to 255 only because the default Ansi marshaling stores each
	''' Char in one byte. The arrays stay Nothing until StructtoDB or DBtoStruct sets them.
	''' </summary>
	<StructLayout(LayoutKind.Sequential,Pack:=1,Size:=255)> _
	Friend Structure FieldsClass_priv
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TitleIdField As Char()
		Friend z_002_briefkopf_nullable As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend LetterHeaderField As Char()
		Friend z_063_briefanrede_nullable As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend LetterSalutationField As Char()
		Friend z_124_filler_nullable As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=130)> Friend FillerField As Char()
		Friend Sub initi()
		End Sub
	End Structure
	''' <summary>
	''' Each setter returns early when the new value equals the old one under VB string comparison,
	''' so only real changes raise PropertyChanged. Because that comparison treats Nothing and "" as
	''' equal, setting Nothing on an empty field leaves String.Empty in place.
	''' </summary>
	Public Class FieldsClass : Implements INotifyPropertyChanged
		Public Property fldtitelid() As String
			Get
				Return fldtitelid_priv
			End Get
			Set(value As String)
				If fldtitelid_priv = value Then Return
				fldtitelid_priv = value
				OnPropertyChanged("fldtitelid")
			End Set
		End Property
		Private fldtitelid_priv As String = String.Empty
		''' <summary>
		''' The event reports "LetterHeader", the property name, even though the backing field has a
		''' different name.
		''' </summary>
		Public Property LetterHeader() As String
			Get
				Return fldbriefkopf_priv
			End Get
			Set(value As String)
				If fldbriefkopf_priv = value Then Return
				fldbriefkopf_priv = value
				OnPropertyChanged("LetterHeader")
			End Set
		End Property
		Private fldbriefkopf_priv As String = String.Empty
		Public Property fldbriefanrede() As String
			Get
				Return fldbriefanrede_priv
			End Get
			Set(value As String)
				If fldbriefanrede_priv = value Then Return
				fldbriefanrede_priv = value
				OnPropertyChanged("fldbriefanrede")
			End Set
		End Property
		Private fldbriefanrede_priv As String = String.Empty
		Public Property fldfiller() As String
			Get
				Return fldfiller_priv
			End Get
			Set(value As String)
				If fldfiller_priv = value Then Return
				fldfiller_priv = value
				OnPropertyChanged("fldfiller")
			End Set
		End Property
		Private fldfiller_priv As String = String.Empty
		Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
		''' <summary>
		''' Raises the event with the given name, with this object as sender. It is Protected
		''' Friend, so code elsewhere in the assembly can also raise it.
		''' </summary>
		Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
		End Sub
	End Class
	''' <summary>
	''' Holds a single key made of one string segment. Both levels start with an empty object or
	''' String.Empty rather than Nothing.
	''' </summary>
	Public Class KeysStruct
		Public Property idx00_key0() As TitleIdKeySegment
			Get
				Return idx00_key0_priv
			End Get
			Set(ByVal value as TitleIdKeySegment)
				idx00_key0_priv = value
			End Set
		End Property
		Private idx00_key0_priv As New TitleIdKeySegment
		Public Class TitleIdKeySegment
			Public Property sgm00_titelid() As String
				Get
					Return sgm00_titelid_priv
				End Get
				Set(ByVal value As String)
					sgm00_titelid_priv = value
				End Set
			End Property
			Private sgm00_titelid_priv As String = String.Empty
		End Class
	End Class
End Class

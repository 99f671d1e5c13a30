Option Explicit On
Option Strict On
Imports lybtrcom
Partial Public Class tblkagasqlstaaten
	#Region "Properties"
	''' <summary>
	''' Position block for this instance's open file. Every later call on the file passes the same
	''' array, so an instance serves one open file, and the block must not be shared or reset
	''' between open and close.
	''' </summary>
	Private pvPB(0 To 127) As Byte
	''' <summary>
	''' Key buffer length, 255 bytes. It is also passed as the key-length argument at open, where
	''' the key buffer carries the file path.
	''' </summary>
	Private pbKBL As Int16 = 255
	Private pvPtr As IntPtr
	Private pvStBld As New Text.StringBuilder
	Private pvPtr2 As IntPtr
	Private pvGC As System.Runtime.InteropServices.GCHandle
	Private pvaBt(0 To 188) As Byte
	Private pva16(0 To 0) As UInt16
	Private pva32(0 To 0) As UInt32
	Private pva64(0 To 0) As UInt64
	Private pvaSng(0 To 0) As Single
	Private pvaDbl(0 To 0) As Double
	''' <summary>
	''' Default full path of the table file. Both btrOpen overloads read it at each call, append one
	''' space, encode it with the system ANSI code page and send it in the key buffer of the open
	''' operation.
	''' </summary>
	Private pvDataPath As String = "k:\testkassedemo\psql\kagasqlstaaten.mkd"
	''' <summary>
	''' Directory string shared by the two directory calls. btrSetDirectory sends its current value,
	''' and btrGetDirectory overwrites it only when the engine returns status 0. It starts empty
	''' until one of those calls or the Directory property sets it.
	''' </summary>
	Private pvDirectory As String = String.Empty
	''' <summary>
	''' Owner name sent with the open operation. btrOpen tests it with Trim, so an empty or
	''' all-space value means no owner is sent at all. btrClearOwner does not read or change it.
	''' </summary>
	Private pvOwnerName As String = String.Empty
	''' <summary>
	''' Key-0 value exchanged with the key buffer. Search calls build their key buffer from it
	''' through VartoKB before the engine call. Successful keyed calls write the returned key back
	''' through KBtoVar, so after a read it holds the key of the record found.
	''' </summary>
	Private pvKeys As New KeysStruct
	''' <summary>
	''' Set by the Boolean constructors or the TrimStrings property. Only DBtoStruct reads it.
	''' Writes in StructtoDB always pad to the full column width whatever its value.
	''' </summary>
	Private pvTrimStrings As Boolean = False
	''' <summary>
	''' Record values that callers read and write. StructtoDB takes insert and update input from
	''' here, and DBtoStruct overwrites all three values after each successful read. The same object
	''' is handed out by the Fields property.
	''' </summary>
	Private pvFields As New FieldsClass
	''' <summary>
	''' Records for btrInsertExtended. Its Length fixes the buffer size there, so the array must
	''' hold at least one element per record to send.
	''' </summary>
	Private pvFieldsExtr() As FieldsClass
	''' <summary>
	''' Marshalling image for one record. Both directions pass through it. After a read it holds the
	''' last record read, and after StructtoDB it holds the last record prepared for writing.
	''' Callers see only pvFields, never this copy.
	''' </summary>
	Private pvFieldsIntern As New FieldsClass_priv
	''' <summary>
	''' Filled only by the btrInsertExtended overloads, from the count the engine leaves at the
	''' start of the data buffer.
	''' </summary>
	Private pvStatExt As Globals.StatExtended
	''' <summary>
	''' Filled only by btrGetStat and never cleared, so it reflects the last successful stat call
	''' made through this instance.
	''' </summary>
	Private pvStatInfo As Globals.StatInfo
	#End Region
	#Region "Constructors"
	''' <summary>
	''' initi is called from every constructor.
	''' </summary>
	Public Sub New()
		pvFieldsIntern.initi()
	End Sub
	''' <summary>
	''' Keeps the default path and only fixes whether reads trim the three text fields. Trimming
	''' affects DBtoStruct alone.
	''' </summary>
	Public Sub New(ByVal Trim_Strings As Boolean)
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub
	Public Sub New(ByVal DataPath As String)
		' Only the file name of the default path is kept and joined to the given directory. For
		' example, "d:\data" gives "d:\data\kagasqlstaaten.mkd". The DataPath property, by
		' contrast, replaces the whole path.
		pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
		pvFieldsIntern.initi()
	End Sub
	''' <summary>
	''' Combines the directory rule of the DataPath constructor with the trim setting. The two
	''' assignments touch different fields, so their order does not matter.
	''' </summary>
	Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
		pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub
	#End Region
	#Region "Public Enums"
	''' <summary>
	''' Only key 0 exists for this table. -1 is passed as the key number to suppress the currency
	''' change on insert and update.
	''' </summary>
	Public Enum KeyName
		''' <summary>
		''' Every keyed call casts this value to Int16 and sends it unchanged as the key number.
		''' Search calls also use it to choose which key VartoKB and KBtoVar work on.
		''' </summary>
		key0 = 0
		NoCurrencyChange = -1
	End Enum
	''' <summary>
	''' These values are passed to the engine as the key number of the open call.
	''' </summary>
	Public Enum OpenModes
		''' <summary>
		''' btrOpen passes the numeric value as is. A caller that casts any other Int16 to OpenModes
		''' therefore sends that number to the engine too, with no check in this class.
		''' </summary>
		Normal = 0
		Accelerated = -1
		Read_Only = -2
		Verify = -3
		Exclusive = -4
		Single_Engine_File_Sharing = -32
		Multi_Engine_File_Sharing = -64
	End Enum
	''' <summary>
	''' These values are passed to the engine as the key number of the unlock call.
	''' </summary>
	Public Enum Unlock
		''' <summary>
		''' btrUnlock pairs these values with its Position argument. With a zero Position, the data
		''' length sent is 0 whichever value is chosen here.
		''' </summary>
		SingleRecordLock = 0
		OneRecordFromMultipleRecordLock = -1
		AllMultipleRecordLocks = -2
	End Enum
	''' <summary>
	''' These values are added to the operation code, not passed separately.
	''' </summary>
	Public Enum RecordLocks
		NoRecordLock = 0
		''' <summary>
		''' More sums as sent: StepNext (24) with Multiple_Wait_Record_Lock gives 324, and
		''' GetLessThanOrEqual (11) with Single_Wait_Record_Lock gives 111. The largest sum possible
		''' in this class is 400 + 44 = 444, well inside Int16.
		''' </summary>
		Single_Wait_Record_Lock = 100
		Single_No_Wait_Record_Lock = 200
		Multiple_Wait_Record_Lock = 300
		Multiple_No_Wait_Record_Lock = 400
	End Enum
	#End Region
	#Region "Public Classes"
	''' <summary>
	''' Container for the only key this table offers. Callers set idx00_key0.sgm00_staatid before a
	''' search such as btrGetEqual. Successful keyed calls then replace it with the key of the
	''' record the engine found.
	''' </summary>
	Public Class KeysStruct
		Public Class KeyZeroSegment
			Public Property sgm00_staatid As String = String.Empty
		End Class
		Public Property idx00_key0 As New KeyZeroSegment
	End Class
	''' <summary>
	''' Fixed 255-byte record image that must match the table file byte for byte. With the default
	''' ANSI character set each Char takes one byte, so the layout is 4 id bytes, a null byte at
	''' offset 4, 60 name bytes at 5-64, a null byte at offset 65 and 189 filler bytes at 66-254:
	''' 4+1+60+1+189 = 255. This equals Size:=255 and the 255-byte data buffers used by the calls.
	''' Changing one width means changing the others, the PadRight counts and the buffer lengths
	''' together.
	''' </summary>
	<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, pack:=1, Size:=255)> _
	Friend Structure FieldsClass_priv
		''' <summary>
		''' Offsets 0 to 3. On read, PtrToStructure creates the three arrays. On write, StructtoDB
		''' assigns all three before StructureToPtr.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
		Friend StateIdChars() As System.Char
		Friend z_004_staat_nullable As System.Byte
		<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> _
		Friend StateNameChars() As System.Char
		Friend z_065_filler_nullable As System.Byte
		<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=189)> _
		Friend FillerChars() As System.Char
		Friend Sub initi()
		End Sub
	End Structure
	''' <summary>
	''' Change-notifying copy of the current record. Every successful read overwrites all three
	''' fields.
	''' </summary>
	Public Class FieldsClass
		Implements System.ComponentModel.INotifyPropertyChanged
		''' <summary>
		''' All three backing fields start as empty strings, not Nothing. The setter comparisons and
		''' the PadRight calls in StructtoDB therefore have a value to work on before the first
		''' read.
		''' </summary>
		Private fldstaatid_priv As String = String.Empty
		Public Property fldstaatid As String
			Get
				Return fldstaatid_priv
			End Get
			Set(ByVal value As String)
				' An event is raised only when the value actually changes, so re-reading an
				' identical record notifies no listeners.
				If fldstaatid_priv <> value Then
					fldstaatid_priv = value
					OnPropertyChanged("fldstaatid")
				End If
			End Set
		End Property
		Private fldstaat_priv As String = String.Empty
		Public Property fldstaat As String
			Get
				Return fldstaat_priv
			End Get
			Set(ByVal value As String)
				If fldstaat_priv <> value Then
					fldstaat_priv = value
					OnPropertyChanged("fldstaat")
				End If
			End Set
		End Property
		Private fldfiller_priv As String = String.Empty
		Public Property fldfiller As String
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
		''' <summary>
		''' Raised once per changed field, so a single successful read can raise it up to three
		''' times, in the order id, name, filler.
		''' </summary>
		Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
		''' <summary>
		''' Only the three setters above call this, each passing its own property name. The name
		''' must match the property for data-binding listeners to refresh the right value.
		''' </summary>
		Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
		End Sub
	End Class
	#End Region
	#Region "Public Properties"
	''' <summary>
	''' These three properties forward to the same FieldsClass instance held in pvFields. Setting a
	''' value here raises PropertyChanged on Fields and supplies the input for the next insert or
	''' update.
	''' </summary>
	Public Property fldstaatid As String
		Get
			Return pvFields.fldstaatid
		End Get
		Set(ByVal value As String)
			pvFields.fldstaatid = value
		End Set
	End Property
	Public Property fldstaat As String
		Get
			Return pvFields.fldstaat
		End Get
		Set(ByVal value As String)
			pvFields.fldstaat = value
		End Set
	End Property
	Public Property fldfiller As String
		Get
			Return pvFields.fldfiller
		End Get
		Set(ByVal value As String)
			pvFields.fldfiller = value
		End Set
	End Property
	Public Property DataPath As String
		Get
			Return pvDataPath
		End Get
		Set(ByVal value As String)
			' The new path takes effect at the next btrOpen; a file that is already open is not
			' affected.
			pvDataPath = value
		End Set
	End Property
	''' <summary>
	''' Read only by btrOpen. Changing it after the file is open has no effect on the open file, and
	''' btrClearOwner does not reset it.
	''' </summary>
	Public Property Owner As String
		Get
			Return pvOwnerName
		End Get
		Set(ByVal value As String)
			pvOwnerName = value
		End Set
	End Property
	Public Property Directory As String
		Get
			Return pvDirectory
		End Get
		Set(ByVal value As String)
			pvDirectory = value
		End Set
	End Property
	Public Property Keys As KeysStruct
		Get
			Return pvKeys
		End Get
		Set(ByVal value As KeysStruct)
			pvKeys = value
		End Set
	End Property
	Public Property TrimStrings As Boolean
		Get
			Return pvTrimStrings
		End Get
		Set(ByVal value As Boolean)
			pvTrimStrings = value
		End Set
	End Property
	''' <summary>
	''' Returns the live object, not a copy. A handler attached through it sees every later read
	''' until the Fields setter replaces the instance.
	''' </summary>
	Public Property Fields As FieldsClass
		Get
			Return pvFields
		End Get
		Set(ByVal value As FieldsClass)
			' Replacing Fields swaps the object itself. Handlers attached to the previous instance
			' stop receiving changes from later reads.
			pvFields = value
		End Set
	End Property
	''' <summary>
	''' Returns the array itself, so changes a caller makes to its elements are what the next
	''' btrInsertExtended sends.
	''' </summary>
	Public Property Fields_ext As FieldsClass()
		Get
			Return pvFieldsExtr
		End Get
		Set(ByVal value As FieldsClass())
			pvFieldsExtr = value
		End Set
	End Property
	''' <summary>
	''' Holds only the count from the most recent btrInsertExtended call; no other operation touches
	''' it.
	''' </summary>
	Public ReadOnly Property ExtendedStatInfo As Globals.StatExtended
		Get
			Return pvStatExt
		End Get
	End Property
	''' <summary>
	''' Updated only by btrGetStat. A failed stat call leaves the values from the last successful
	''' one.
	''' </summary>
	Public ReadOnly Property StatInformation As Globals.StatInfo
		Get
			Return pvStatInfo
		End Get
	End Property
	#End Region
	''' <summary>
	''' Every caller invokes this only after the engine returned status 0, so pPtr1 holds a complete
	''' record image. The copy size is taken from the 255-byte structure layout.
	''' </summary>
	Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
	' The unmanaged record is copied into pvFieldsIntern first; the typed fields are then filled
	' from that copy.
	pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
		' With TrimStrings set, leading and trailing spaces are removed on read. Otherwise the
		' fields keep their full widths of 4, 60 and 189 characters.
		If pvTrimStrings = True Then
			pvFields.fldstaatid = (New String(pvFieldsIntern.StateIdChars)).Trim
		Else
			pvFields.fldstaatid = New String(pvFieldsIntern.StateIdChars)
		End If
		' Each value goes through its property setter. A PropertyChanged handler therefore runs in
		' the middle of this method and may see the new id next to the old name and filler. With
		' TrimStrings on, leading spaces are removed too, so such a value is written back
		' left-aligned by a later update.
		If pvTrimStrings = True Then
			pvFields.fldstaat = (New String(pvFieldsIntern.StateNameChars)).Trim
		Else
			pvFields.fldstaat = New String(pvFieldsIntern.StateNameChars)
		End If
		If pvTrimStrings = True Then
			pvFields.fldfiller = (New String(pvFieldsIntern.FillerChars)).Trim
		Else
			pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
		End If
	End Sub
	''' <summary>
	''' Fills memory the caller allocated. Both btrInsert and btrUpdate free that memory in a
	''' Finally block, whether or not the engine call succeeds.
	''' </summary>
	Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
		' PadRight fills each value out to its fixed column width with spaces, so a short id such
		' as "AT" is stored as "AT" plus two spaces. Without TrimStrings, a value read back keeps
		' that padding.
		pvFieldsIntern.StateIdChars = pvFields.fldstaatid.PadRight(4).ToCharArray
		' Both null-indicator bytes are written as 0 on every save. On read their values are not
		' mapped to any field, so this class cannot carry a null state through a round trip.
		pvFieldsIntern.z_004_staat_nullable = 0
		' A name shorter than 60 characters gets trailing spaces. For example, a 7-character name
		' becomes those 7 characters followed by 53 spaces.
		pvFieldsIntern.StateNameChars = pvFields.fldstaat.PadRight(60).ToCharArray
		pvFieldsIntern.z_065_filler_nullable = 0
		' The filler column is written in full as well. Whatever a caller placed in fldfiller, or
		' what the last read left there, goes back to the file on every insert or update.
		pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(189).ToCharArray
		' The destination must be at least 255 bytes, the Size of the structure. Every caller in
		' this class allocates exactly 255.
		System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
	End Sub
	#Region "btrOpen"
	''' <summary>
	''' Opens DataPath with the given mode and fills pvPB for all later calls. The status is
	''' returned unchanged; 0 means the file is open.
	''' </summary>
	Public Overridable Function btrOpen( _
	ByVal Mode As OpenModes, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPD As String = pvDataPath & Translate.Cmmn_GetChar(32)
		Dim pvPtr1 As IntPtr
		' The length is counted under the system ANSI code page, so a path whose characters need
		' more than one byte each still gets room for all of them. The extra one covers a byte
		' past the copied text.
		Dim pvPDl As Int16 = CType(System.Text.Encoding.Default.GetByteCount(pvPD) + 1, Int16)
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPDl)
		Dim pvOPtr As IntPtr
		Dim pvOL As Int16
		' An empty or all-space owner name is sent as a null pointer with length 0. Otherwise it
		' is sent as a null-terminated ANSI string of length + 1 bytes.
		If pvOwnerName.Trim.Length = 0 Then
			pvOL = 0
			pvOPtr = IntPtr.Zero
		Else
			' The length counts characters, plus one for the terminator. For owner "abc", pvOL =
			' 4: bytes 0 to 2 receive the encoded name and byte 3 is set to 0.
			pvOL = CType(pvOwnerName.Length + 1, Int16)
			pvOPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pvOL)
			System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvOPtr, pvOL - 1)
			Translate.Cmmn_WriteByte(pvOPtr, CInt(pvOL - 1), CType(0, Byte))
		End If
		' Copies pvPDl - 1 bytes, which is the whole encoded path together with its trailing
		' space. The space is then overwritten by the terminator below.
		System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvPD), 0, pvPtr1, pvPDl - 1)
		' The path string already carries an extra trailing space, so pvPDl is path length + 2.
		' For a 10-character path: pvPD has 11 chars, pvPDl = 12, 11 bytes are copied, and the
		' byte at index 10 (the space) is replaced by the terminator.
		Translate.Cmmn_WriteByte(pvPtr1, CInt(pvPDl - 2), CType(0, Byte))
		' Open is operation 0. The owner name travels as the data buffer, the path as the key
		' buffer, and the open mode in the key-number slot. A nonzero status leaves pvPB unusable
		' for the other calls.
		Dim pvSt As Int16 = Func.BTRCALLID( _
			0, _
			pvPB, _
			pvOPtr, _
			pvOL, _
			pvPtr1, _
			pbKBL, _
			CType(Mode, Int16), _
			ClientId _
			)
		' The owner buffer is allocated only when pvOL > 0, so it is freed only under the same
		' test.
		If pvOL > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(pvOPtr)
		' The path buffer is released whatever the status, since nothing in this class reads it
		' after the call.
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' Same steps as the overload above, but calls BTRCALL, which takes no client id. Most paired
	''' overloads in this class differ only in this way.
	''' </summary>
	Public Overridable Function btrOpen( _
	ByVal Mode As OpenModes _
	) As Int16

		Dim pvPD As String = pvDataPath & Translate.Cmmn_GetChar(32)
		Dim pvPtr1 As IntPtr
		Dim pvPDl As Int16 = CType(System.Text.Encoding.Default.GetByteCount(pvPD) + 1, Int16)
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPDl)
		Dim pvOPtr As IntPtr
		Dim pvOL As Int16
		If pvOwnerName.Trim.Length = 0 Then
			pvOL = 0
			pvOPtr = IntPtr.Zero
		Else
			pvOL = CType(pvOwnerName.Length + 1, Int16)
			pvOPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pvOL)
			System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvOPtr, pvOL - 1)
			Translate.Cmmn_WriteByte(pvOPtr, CInt(pvOL - 1), CType(0, Byte))
		End If
		System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvPD), 0, pvPtr1, pvPDl - 1)
		Translate.Cmmn_WriteByte(pvPtr1, CInt(pvPDl - 2), CType(0, Byte))
		Dim pvSt As Int16 = Func.BTRCALL(
			0,
			pvPB,
			pvOPtr,
			pvOL,
			pvPtr1,
			pbKBL, CType(Mode, Int16)
			)
		If pvOL > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(pvOPtr)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrClose"
	''' <summary>
	''' Close is operation 1 and needs only the position block. The data and key buffers are passed
	''' as Nothing or zero pointers with zero lengths.
	''' </summary>
	Public Overridable Function btrClose( _
	ByVal ClientId() As Byte _
	) As Int16

		' Closing releases the file held in pvPB. The same instance can then be opened again.
		Dim pvSt As Int16 = Func.BTRCALLID( _
			1, _
			pvPB, _
			Nothing, _
			0, _
			IntPtr.Zero, _
			0, _
			0, _
			ClientId _
		)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of the close above. It works on the same position block, so it closes whatever
	''' this instance opened.
	''' </summary>
	Public Overridable Function btrClose() As Int16

		Dim pvSt As Int16 = Func.BTRCALL(
			1,
			pvPB,
			Nothing,
			0,
			IntPtr.Zero,
			0, 0
		)
		Return pvSt
	End Function
	#End Region
	#Region "btrInsert"
	''' <summary>
	''' Insert is operation 2. The record comes from Fields through StructtoDB. The key buffer is an
	''' empty pbKBL-byte area, and the engine's key is taken from it only when the rule below
	''' allows.
	''' </summary>
	Public Overridable Function btrInsert( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		' Must equal the 255-byte structure size, so the engine receives exactly one record image.
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		' The Try/Finally frees both unmanaged buffers even if StructtoDB or the engine call
		' throws, so repeated failing inserts do not keep memory.
		Try
			StructtoDB(pvPtr1)
			Dim pvSt As Int16 = Func.BTRCALLID( _
				2, _
				pvPB, _
				pvPtr1, _
				pvPtr1L, _
				pvKyPtr1, _
				pbKBL, _
				CType(Key_nr, Int16), _
				ClientId _
			)
			' KeyName.NoCurrencyChange (-1) is passed straight to the engine as the key number. In
			' that case the returned key buffer is not copied back into Keys.
			If CType(Key_nr, Int32) >= 0 AndAlso pvSt = 0 Then
				KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
			End If
			' The status is returned from inside Try, and the Finally block still runs before
			' control reaches the caller.
			Return pvSt
		Finally
			Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
			Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		End Try
	End Function
	''' <summary>
	''' BTRCALL variant of the insert above, with the same buffer sizes, cleanup and
	''' NoCurrencyChange rule.
	''' </summary>
	Public Overridable Function btrInsert( _
	ByVal Key_nr As KeyName _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(pvPtr1)
			Dim pvSt As Int16 = Func.BTRCALL(
				2,
				pvPB,
				pvPtr1,
				pvPtr1L,
				pvKyPtr1,
				pbKBL,
				CType(Key_nr, Int16)
			)
			If CType(Key_nr, Int32) >= 0 AndAlso pvSt = 0 Then
				KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
			End If
			Return pvSt
		Finally
			Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
			Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		End Try
	End Function
	#End Region
	#Region "btrUpdate"
	''' <summary>
	''' Update is operation 3. Like insert, it sends the full 255-byte image from Fields. Fields the
	''' caller did not change are written back exactly as DBtoStruct left them.
	''' </summary>
	Public Overridable Function btrUpdate( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(pvPtr1)
			' Update writes the current field values over the record last read through this position
			' block. The same NoCurrencyChange rule applies as for insert.
			Dim pvSt As Int16 = Func.BTRCALLID( _
				3, _
				pvPB, _
				pvPtr1, _
				pvPtr1L, _
				pvKyPtr1, _
				pbKBL, _
				CType(Key_nr, Int16), _
				ClientId _
			)
			If CType(Key_nr, Int32) >= 0 AndAlso pvSt = 0 Then
				KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
			End If
			Return pvSt
		Finally
			Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
			Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		End Try
	End Function
	''' <summary>
	''' BTRCALL variant of the update above, with the same Try/Finally cleanup and the same rule for
	''' copying the key back.
	''' </summary>
	Public Overridable Function btrUpdate( _
	ByVal Key_nr As KeyName _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(pvPtr1)
			Dim pvSt As Int16 = Func.BTRCALL(
				3,
				pvPB,
				pvPtr1,
				pvPtr1L,
				pvKyPtr1,
				pbKBL,
				CType(Key_nr, Int16)
			)
			If CType(Key_nr, Int32) >= 0 AndAlso pvSt = 0 Then
				KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
			End If
			Return pvSt
		Finally
			Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
			Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		End Try
	End Function
	#End Region
	#Region "btrDelete"
	''' <summary>
	''' Delete is operation 4. It sends only pvPB, so the record removed is chosen by the earlier
	''' read, not by the current Fields or Keys values.
	''' </summary>
	Public Overridable Function btrDelete( _
	ByVal ClientId() As Byte _
	) As Int16

		' Delete takes no buffers and removes the record last read or positioned through this
		' position block.
		Dim pvSt As Int16 = Func.BTRCALLID( _
			4, _
			pvPB, _
			Nothing, _
			0, _
			IntPtr.Zero, _
			0, _
			0, _
			ClientId _
		)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of delete. The same precondition applies: a record must have been read or
	''' positioned through pvPB first.
	''' </summary>
	Public Overridable Function btrDelete() As Int16

		Dim pvSt As Int16 = Func.BTRCALL(
			4,
			pvPB,
			Nothing,
			0,
			IntPtr.Zero,
			0, 0
		)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetEqual"
	''' <summary>
	''' This wrapper and the next one send NoRecordLock, so the operation code stays the bare 5.
	''' </summary>
	Public Overridable Function btrGetEqual( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetEqual( _
	ByVal Key_nr As KeyName _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' GetEqual searches key Key_nr for the value in Keys. On success, both the record and the
	''' returned key are copied into Fields and Keys.
	''' </summary>
	Public Overridable Function btrGetEqual( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		' The key buffer is filled from Keys before the call and copied back only when the status
		' is 0.
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		' The lock bias is added to the operation code. For example, GetEqual (5) with
		' Single_No_Wait_Record_Lock (200) sends 205, and NoRecordLock leaves it at 5.
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 5S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		' 0 is the success status. On any other value the fields and Keys keep their previous
		' contents, and the status is returned unchanged to the caller.
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		' Both buffers are local to this call and are released before returning. No unmanaged
		' memory from a read outlives the method.
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetEqual, with the same lock-bias sum and the same refresh of Fields and
	''' Keys on status 0.
	''' </summary>
	Public Overridable Function btrGetEqual( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 5S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetNext"
	''' <summary>
	''' GetNext is operation 6 plus the lock bias. The key buffer is rebuilt from Keys each time.
	''' Walking through records works because each successful call refreshes Keys before the next
	''' call builds its buffer.
	''' </summary>
	Public Overridable Function btrGetNext( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 6S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetNext. It has the same dependence on Keys being refreshed by the previous
	''' successful read.
	''' </summary>
	Public Overridable Function btrGetNext( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 6S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' The two wrappers here send NoRecordLock, so the code sent is the bare 6.
	''' </summary>
	Public Overridable Function btrGetNext( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetNext( _
	ByVal Key_nr As KeyName _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetNext(Key_nr, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	Public Overridable Function btrGetNext( _
	ByVal Key_nr As KeyName, _
	ByRef KeyBuffer As IntPtr, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvSt As Int16
		' A zero pointer means this is the first call. The method then allocates a pbKBL-byte key
		' buffer, fills it and hands it back through KeyBuffer. That buffer is never freed here:
		' the caller owns it, should pass it unchanged to later calls so they continue from the
		' same key value, and must free it at the end. Keys is not refreshed in this overload.
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, CType(Key_nr, Int16))
			pvSt = Func.BTRCALLID( _
				CType(Lock_Bias, Short) + 6S, _
				pvPB, _
				pvPtr1, _
				pvPtr1L, _
				KeyBuffer, _
				pbKBL, _
				CType(Key_nr, Int16), _
				ClientId _
			)
			If pvSt = 0 Then
				DBtoStruct(pvPtr1, pvPtr1L)
			End If
		Else
			' Later calls pass the buffer exactly as the engine left it, without VartoKB, so edits
			' to Keys between calls do not change where the walk continues.
			pvSt = Func.BTRCALLID( _
				CType(Lock_Bias, Short) + 6S, _
				pvPB, _
				pvPtr1, _
				pvPtr1L, _
				KeyBuffer, _
				pbKBL, _
				CType(Key_nr, Int16), _
				ClientId _
			)
			If pvSt = 0 Then
				DBtoStruct(pvPtr1, pvPtr1L)
			End If
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of the caller-owned key buffer variant. The first-call allocation and the
	''' ownership rule are the same.
	''' </summary>
	Public Overridable Function btrGetNext( _
	ByVal Key_nr As KeyName, _
	ByRef KeyBuffer As IntPtr, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvSt As Int16
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, CType(Key_nr, Int16))
			pvSt = Func.BTRCALL(
				CType(Lock_Bias, Short) + 6S,
				pvPB,
				pvPtr1,
				pvPtr1L,
				KeyBuffer,
				pbKBL,
				CType(Key_nr, Int16)
			)
			If pvSt = 0 Then
				DBtoStruct(pvPtr1, pvPtr1L)
			End If
		Else
			pvSt = Func.BTRCALL(
				CType(Lock_Bias, Short) + 6S,
				pvPB,
				pvPtr1,
				pvPtr1L,
				KeyBuffer,
				pbKBL,
				CType(Key_nr, Int16)
			)
			If pvSt = 0 Then
				DBtoStruct(pvPtr1, pvPtr1L)
			End If
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' NoRecordLock wrapper for the caller-owned buffer form. KeyBuffer is ByRef, so a buffer
	''' allocated on the first call reaches the caller through this wrapper too.
	''' </summary>
	Public Overridable Function btrGetNext( _
	ByVal Key_nr As KeyName, _
	ByRef KeyBuffer As IntPtr, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvSt As Int16 = Me.btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetNext( _
	ByVal Key_nr As KeyName, _
	ByRef KeyBuffer As IntPtr _
	) As Int16

		Dim pvSt As Int16 = Me.btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetPrevious"
	''' <summary>
	''' GetPrevious is operation 7. Otherwise it matches GetNext, including building the key buffer
	''' from Keys and refreshing Keys on status 0.
	''' </summary>
	Public Overridable Function btrGetPrevious( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 7S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetPrevious, with the same buffer handling and refresh rule.
	''' </summary>
	Public Overridable Function btrGetPrevious( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 7S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	Public Overridable Function btrGetPrevious( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetPrevious( _
	ByVal Key_nr As KeyName _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' Caller-owned key buffer variant of GetPrevious. It allocates on a zero KeyBuffer and reuses
	''' the buffer otherwise, exactly like its GetNext counterpart, but with operation 7.
	''' </summary>
	Public Overridable Function btrGetPrevious( _
	ByVal Key_nr As KeyName, _
	ByRef KeyBuffer As IntPtr, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvSt As Int16
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, CType(Key_nr, Int16))
			pvSt = Func.BTRCALLID( _
				CType(Lock_Bias, Short) + 7S, _
				pvPB, _
				pvPtr1, _
				pvPtr1L, _
				KeyBuffer, _
				pbKBL, _
				CType(Key_nr, Int16), _
				ClientId _
			)
			If pvSt = 0 Then
				DBtoStruct(pvPtr1, pvPtr1L)
			End If
		Else
			pvSt = Func.BTRCALLID( _
				CType(Lock_Bias, Short) + 7S, _
				pvPB, _
				pvPtr1, _
				pvPtr1L, _
				KeyBuffer, _
				pbKBL, _
				CType(Key_nr, Int16), _
				ClientId _
			)
			If pvSt = 0 Then
				DBtoStruct(pvPtr1, pvPtr1L)
			End If
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of the caller-owned buffer variant. The caller still frees KeyBuffer after the
	''' last call.
	''' </summary>
	Public Overridable Function btrGetPrevious( _
	ByVal Key_nr As KeyName, _
	ByRef KeyBuffer As IntPtr, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvSt As Int16
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, CType(Key_nr, Int16))
			pvSt = Func.BTRCALL(
				CType(Lock_Bias, Short) + 7S,
				pvPB,
				pvPtr1,
				pvPtr1L,
				KeyBuffer,
				pbKBL,
				CType(Key_nr, Int16)
			)
			If pvSt = 0 Then
				DBtoStruct(pvPtr1, pvPtr1L)
			End If
		Else
			pvSt = Func.BTRCALL(
				CType(Lock_Bias, Short) + 7S,
				pvPB,
				pvPtr1,
				pvPtr1L,
				KeyBuffer,
				pbKBL,
				CType(Key_nr, Int16)
			)
			If pvSt = 0 Then
				DBtoStruct(pvPtr1, pvPtr1L)
			End If
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	Public Overridable Function btrGetPrevious( _
	ByVal Key_nr As KeyName, _
	ByRef KeyBuffer As IntPtr, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvSt As Int16 = Me.btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetPrevious( _
	ByVal Key_nr As KeyName, _
	ByRef KeyBuffer As IntPtr _
	) As Int16

		Dim pvSt As Int16 = Me.btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetGreater"
	Public Overridable Function btrGetGreater( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetGreater( _
	ByVal Key_nr As KeyName _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' GetGreater is operation 8 plus the lock bias. The search value comes from Keys, and on
	''' success Keys is replaced by the key of the record actually found.
	''' </summary>
	Public Overridable Function btrGetGreater( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 8S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetGreater, with the same Keys round trip.
	''' </summary>
	Public Overridable Function btrGetGreater( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 8S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetGreaterThanOrEqual"
	Public Overridable Function btrGetGreaterThanOrEqual( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetGreaterThanOrEqual( _
	ByVal Key_nr As KeyName _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' GetGreaterThanOrEqual is operation 9. For example, with Single_No_Wait_Record_Lock the code
	''' sent is 209.
	''' </summary>
	Public Overridable Function btrGetGreaterThanOrEqual( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 9S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetGreaterThanOrEqual. Fields and Keys change only on status 0.
	''' </summary>
	Public Overridable Function btrGetGreaterThanOrEqual( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 9S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetLessThan"
	Public Overridable Function btrGetLessThan( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetLessThan( _
	ByVal Key_nr As KeyName _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' GetLessThan is operation 10. For example, with Single_No_Wait_Record_Lock the code sent is
	''' 210. On success, Keys and Fields describe the record found.
	''' </summary>
	Public Overridable Function btrGetLessThan( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 10S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetLessThan, with the same buffer handling.
	''' </summary>
	Public Overridable Function btrGetLessThan( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 10S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetLessThanOrEqual"
	Public Overridable Function btrGetLessThanOrEqual( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetLessThanOrEqual( _
	ByVal Key_nr As KeyName _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' GetLessThanOrEqual is operation 11. For example, with Multiple_Wait_Record_Lock the code
	''' sent is 311.
	''' </summary>
	Public Overridable Function btrGetLessThanOrEqual( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 11S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetLessThanOrEqual, with the same refresh on status 0.
	''' </summary>
	Public Overridable Function btrGetLessThanOrEqual( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 11S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetFirst"
	''' <summary>
	''' NoRecordLock wrappers for GetFirst, sending the bare code 12.
	''' </summary>
	Public Overridable Function btrGetFirst( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetFirst( _
	ByVal Key_nr As KeyName _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	Public Overridable Function btrGetFirst( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		' GetFirst is operation 12 plus the lock bias. For example, with
		' Multiple_No_Wait_Record_Lock the code sent is 412.
		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		' First and last need no search value, so the key buffer is not filled before the call. It
		' only receives the key of the record found.
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 12S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		' On success, Keys holds the key of the record found, so a following btrGetNext sends that
		' value as its starting point.
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	Public Overridable Function btrGetFirst( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 12S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetLast"
	Public Overridable Function btrGetLast( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetLast( _
	ByVal Key_nr As KeyName _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetLast(Key_nr, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' GetLast mirrors GetFirst with operation 13. A following btrGetPrevious starts from the Keys
	''' value it leaves.
	''' </summary>
	Public Overridable Function btrGetLast( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 13S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetLast. Its key buffer is also not filled before the call.
	''' </summary>
	Public Overridable Function btrGetLast( _
	ByVal Key_nr As KeyName, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 13S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetStat"
	''' <summary>
	''' Reads file statistics into StatInformation. A key number of -1 is passed and the key buffer
	''' is only scratch space.
	''' </summary>
	Public Overridable Function btrGetStat() As Int16

		' A 255-byte data buffer is passed, but only its first 10 bytes are read back below.
		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		' Operation 15 is sent without a lock bias, and this call has no ClientId overload, unlike
		' most calls in this class.
		Dim pvSt As Int16 = Func.BTRCALL(
			15,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			-1
		)
		If pvSt = 0 Then
			' The stat buffer is read as: record length Int16 at offset 0, page size Int16 at 2,
			' index count byte at 4, file version byte at 5, record count Int32 at 6. On a nonzero
			' status StatInformation keeps its previous values.
			pvStatInfo.RecordLength = CType(Translate.Cmmn_ReadInt16(pvPtr1, 0), Short)
		End If
		If pvSt = 0 Then
			pvStatInfo.PageSize = CType(Translate.Cmmn_ReadInt16(pvPtr1, 2), Short)
		End If
		If pvSt = 0 Then
			pvStatInfo.NrOfIndexes = CType(Translate.Cmmn_ReadByte(pvPtr1, 4), Byte)
		End If
		If pvSt = 0 Then
			pvStatInfo.FileVersion = CType(Translate.Cmmn_ReadByte(pvPtr1, 5), Byte)
		End If
		If pvSt = 0 Then
			pvStatInfo.RecordCount = CType(Translate.Cmmn_ReadInt32(pvPtr1, 6), Integer)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrSetDirectory"
	''' <summary>
	''' SetDirectory is operation 17. It passes Nothing for the position block, so it does not
	''' depend on btrOpen having succeeded.
	''' </summary>
	Public Overridable Function btrSetDirectory( _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr2 As IntPtr
		' The buffer holds Directory plus one terminator byte. This call passes no position block.
		pvPtr2 = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		' The terminator goes at index GetByteCount, the first byte past the copied text. For
		' "c:\x", 4 bytes are copied and index 4 is set to 0. The key length argument is 0, so
		' this byte alone marks the end.
		Translate.Cmmn_WriteByte(pvPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory), CType(0, Byte))
		Dim pvSt As Int16 = Func.BTRCALLID( _
			17, _
			Nothing, _
			IntPtr.Zero, _
			0, _
			pvPtr2, _
			0, _
			0, _
			ClientId _
		)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of SetDirectory, building the same null-terminated buffer.
	''' </summary>
	Public Overridable Function btrSetDirectory() As Int16

		Dim pvPtr2 As IntPtr
		pvPtr2 = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Translate.Cmmn_WriteByte(pvPtr2, System.Text.Encoding.Default.GetByteCount(pvDirectory), CType(0, Byte))
		Dim pvSt As Int16 = Func.BTRCALL(
			17,
			Nothing,
			IntPtr.Zero,
			0,
			pvPtr2,
			0, 0
		)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr2)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetDirectory"
	''' <summary>
	''' GetDirectory is operation 18. Disk_Drive_nr is sent in the key-number slot, and the answer
	''' comes back in the 255-byte key buffer.
	''' </summary>
	Public Overridable Function btrGetDirectory( _
	ByVal Disk_Drive_nr As Int16, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		Dim pvSt As Int16 = Func.BTRCALLID( _
			18, _
			Nothing, _
			IntPtr.Zero, _
			0, _
			pvKyPtr1, _
			pbKBL, _
			Disk_Drive_nr, _
			ClientId _
		)
		If pvSt = 0 Then
			' Directory is updated only on status 0, from the null-terminated ANSI string the
			' engine leaves in the key buffer.
			pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pvKyPtr1)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetDirectory. It also changes Directory only on status 0.
	''' </summary>
	Public Overridable Function btrGetDirectory( _
	ByVal Disk_Drive_nr As Int16 _
	) As Int16

		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		Dim pvSt As Int16 = Func.BTRCALL(
			18,
			Nothing,
			IntPtr.Zero,
			0,
			pvKyPtr1,
			pbKBL,
			Disk_Drive_nr
		)
		If pvSt = 0 Then
			pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pvKyPtr1)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetPosition"
	''' <summary>
	''' GetPosition is operation 22. Fields and Keys are untouched. The 4 bytes written to Position
	''' can be passed to btrGetDirectRecord, which reads them from offset 0, or to btrUnlock.
	''' </summary>
	Public Overridable Function btrGetPosition( _
	ByRef Position As IntPtr, _
	ByVal ClientId() As Byte _
	) As Int16

		' Position must point to caller-owned memory of at least 4 bytes; the engine writes the
		' record position there.
		Dim pvSt As Int16 = Func.BTRCALLID( _
			22, _
			pvPB, _
			Position, _
			4, _
			IntPtr.Zero, _
			0, _
			0, _
			ClientId _
		)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetPosition, with the same 4-byte data length.
	''' </summary>
	Public Overridable Function btrGetPosition( _
	ByRef Position As IntPtr _
	) As Int16

		Dim pvSt As Int16 = Func.BTRCALL(
			22,
			pvPB,
			Position,
			4,
			IntPtr.Zero,
			0, 0
		)
		Return pvSt
	End Function
	#End Region
	#Region "btrGetDirectRecord"
	Public Overridable Function btrGetDirectRecord( _
	ByVal Key_nr As KeyName, _
	ByVal Position As IntPtr, _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetDirectRecord( _
	ByVal Key_nr As KeyName, _
	ByVal Position As IntPtr _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' GetDirectRecord is operation 23 plus the lock bias. A key buffer and Key_nr are passed, but
	''' Keys is not refreshed here even on success.
	''' </summary>
	Public Overridable Function btrGetDirectRecord( _
	ByVal Key_nr As KeyName, _
	ByVal Position As IntPtr, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		' The 4-byte position goes at the start of the data buffer because the engine reads it
		' from there. On success the same buffer is overwritten with the record. Position must
		' point to at least 4 readable bytes, for example one filled by btrGetPosition.
		Translate.Cmmn_WriteInt32(pvPtr1, 0, Translate.Cmmn_ReadInt32(Position, 0))
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 23S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetDirectRecord. Position is only read, never written.
	''' </summary>
	Public Overridable Function btrGetDirectRecord( _
	ByVal Key_nr As KeyName, _
	ByVal Position As IntPtr, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		Translate.Cmmn_WriteInt32(pvPtr1, 0, Translate.Cmmn_ReadInt32(Position, 0))
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 23S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrStepNext"
	''' <summary>
	''' These wrappers send NoRecordLock, so StepNext goes out as the bare 24.
	''' </summary>
	Public Overridable Function btrStepNext( _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrStepNext(RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrStepNext( _
	) As Int16
		Dim pvSt As Int16 = Me.btrStepNext(RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' For example, with Single_No_Wait_Record_Lock the code sent is 224. Only Fields changes on
	''' success.
	''' </summary>
	Public Overridable Function btrStepNext( _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		' Step operations move in physical order and take no key buffer or key number. Keys is
		' therefore not refreshed.
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 24S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			IntPtr.Zero, _
			0, _
			0, _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of StepNext. It also passes a zero key pointer and a key number of 0.
	''' </summary>
	Public Overridable Function btrStepNext( _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 24S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			IntPtr.Zero,
			0, 0
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrUnlock"
	''' <summary>
	''' Unlock is operation 27. The lock type goes in the key-number slot, and no lock bias is added
	''' to the code.
	''' </summary>
	Public Overridable Function btrUnlock( _
	ByVal UnlockKey As Unlock, _
	ByVal Position As IntPtr, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr3L As Int16
		' A zero Position sends a data length of 0. Any other value sends the 4-byte record
		' position, which is used together with OneRecordFromMultipleRecordLock.
		If Position = System.IntPtr.Zero Then
			pvPtr3L = 0
		Else
			pvPtr3L = 4
		End If
		Dim pvSt As Int16 = Func.BTRCALLID(
			27, _
			pvPB, _
			Position, _
			pvPtr3L, _
			IntPtr.Zero, _
			0, _
			CType(UnlockKey, Int16), _
			ClientId _
		)
		Return pvSt
	End Function
	Public Overridable Function btrUnlock( _
	ByVal UnlockKey As Unlock, _
	ByVal Position As IntPtr _
	) As Int16

		' Same zero test as the ClientId overload: only a zero pointer gives a data length of 0.
		Dim pvPtr3L As Int16
		If Position = IntPtr.Zero Or Position = IntPtr.Zero Then
			pvPtr3L = 0
		Else
			pvPtr3L = 4
		End If
		Dim pvSt As Int16 = Func.BTRCALL(
			27,
			pvPB,
			Position,
			pvPtr3L,
			IntPtr.Zero,
			0,
			CType(UnlockKey, Int16)
		)
		Return pvSt
	End Function
	#End Region
	#Region "btrClearOwner"
	''' <summary>
	''' ClearOwner is operation 30. It sends only pvPB, so it acts on the open file and leaves the
	''' Owner property unchanged.
	''' </summary>
	Public Overridable Function btrClearOwner( _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvSt As Int16 = Func.BTRCALLID( _
			30, _
			pvPB, _
			System.IntPtr.Zero, _
			0, _
			IntPtr.Zero, _
			0, _
			0, _
			ClientId _
		)
		Return pvSt
	End Function
	Public Overridable Function btrClearOwner() As Int16

		Dim pvSt As Int16 = Func.BTRCALL(
			30,
			pvPB,
			System.IntPtr.Zero,
			0,
			IntPtr.Zero,
			0, 0
		)
		Return pvSt
	End Function
	#End Region
	#Region "btrStepFirst"
	''' <summary>
	''' The StepFirst wrappers send NoRecordLock, so the code is the bare 33.
	''' </summary>
	Public Overridable Function btrStepFirst( _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrStepFirst(RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrStepFirst( _
	) As Int16
		Dim pvSt As Int16 = Me.btrStepFirst(RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' StepFirst is operation 33. It takes no key buffer and no key number, so Keys stays as it was
	''' and only Fields is refreshed.
	''' </summary>
	Public Overridable Function btrStepFirst( _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 33S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			IntPtr.Zero, _
			0, _
			0, _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	Public Overridable Function btrStepFirst( _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 33S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			IntPtr.Zero,
			0, 0
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrStepLast"
	Public Overridable Function btrStepLast( _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrStepLast(RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrStepLast( _
	) As Int16
		Dim pvSt As Int16 = Me.btrStepLast(RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' StepLast is operation 34. For example, with Single_Wait_Record_Lock the code sent is 134.
	''' </summary>
	Public Overridable Function btrStepLast( _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 34S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			IntPtr.Zero, _
			0, _
			0, _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	Public Overridable Function btrStepLast( _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 34S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			IntPtr.Zero,
			0, 0
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	#Region "btrStepPrevious"
	Public Overridable Function btrStepPrevious( _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrStepPrevious( _
	) As Int16
		Dim pvSt As Int16 = Me.btrStepPrevious(RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' StepPrevious is operation 35. Like the other step calls, it leaves Keys untouched.
	''' </summary>
	Public Overridable Function btrStepPrevious( _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 35S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			IntPtr.Zero, _
			0, _
			0, _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	Public Overridable Function btrStepPrevious( _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 35S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			IntPtr.Zero,
			0, 0
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	#End Region
	''' <summary>
	''' Extended insert is operation 40 and sends every Fields_ext record in one call. The single
	''' Fields record plays no part here.
	''' </summary>
	Public Overridable Function btrInsertExtended( _
	ByVal Key_nr As KeyName, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		' The buffer allows 257 bytes per record, which is a 2-byte length plus the 255-byte
		' record, and 2 more for the leading count. For 3 records that is 3*257+2 = 773. The
		' result must fit Int16, so at most 127 records fit in one call; 128 gives 32898, and
		' CType throws. Fields_ext must be set before calling.
		Dim pvPtr1L As Int16 = CType((257 * pvFieldsExtr.Length) + 2, Int16)
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		' VartoDB_ext prepares the whole buffer before the engine call. StructtoDB is not used
		' here.
		VartoDB_ext(pvPtr1)
		Dim pvSt As Int16 = Func.BTRCALLID( _
			40, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		' Same key rule as btrInsert: the key buffer reaches Keys only for a nonnegative key
		' number and status 0.
		If CType(Key_nr, Int32) >= 0 AndAlso pvSt = 0 Then
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		' This is read from offset 0 whatever the status, so it is also updated when the call
		' fails.
		pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pvPtr1, 0)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	Public Overridable Function btrInsertExtended( _
	ByVal Key_nr As KeyName _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = CType((257 * pvFieldsExtr.Length) + 2, Int16)
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(pvPtr1)
		Dim pvSt As Int16 = Func.BTRCALL(
			40,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If CType(Key_nr, Int32) >= 0 AndAlso pvSt = 0 Then
			KBtoVar(pvKyPtr1, CType(Key_nr, Int16))
		End If
		pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pvPtr1, 0)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' NoRecordLock wrappers for GetByPercentage, sending the bare code 44.
	''' </summary>
	Public Overridable Function btrGetByPercentage( _
	ByVal Key_nr As KeyName, _
	ByVal Percentage As Int16, _
	ByVal ClientId() As Byte _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
		Return pvSt
	End Function
	Public Overridable Function btrGetByPercentage( _
	ByVal Key_nr As KeyName, _
	ByVal Percentage As Int16 _
	) As Int16
		Dim pvSt As Int16 = Me.btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
		Return pvSt
	End Function
	''' <summary>
	''' GetByPercentage is operation 44 plus the lock bias. The key buffer is neither filled before
	''' the call nor copied into Keys afterwards.
	''' </summary>
	Public Overridable Function btrGetByPercentage( _
	ByVal Key_nr As KeyName, _
	ByVal Percentage As Int16, _
	ByVal Lock_Bias As RecordLocks, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		' The percentage is written as Int16 at offset 0 of the data buffer. On success the engine
		' replaces it with the record found.
		Translate.Cmmn_WriteInt16(pvPtr1, 0, Percentage)
		Dim pvSt As Int16 = Func.BTRCALLID( _
			CType(Lock_Bias, Short) + 44S, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of GetByPercentage, writing the same Int16 at offset 0 before the call.
	''' </summary>
	Public Overridable Function btrGetByPercentage( _
	ByVal Key_nr As KeyName, _
	ByVal Percentage As Int16, _
	ByVal Lock_Bias As RecordLocks _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 255
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		Translate.Cmmn_WriteInt16(pvPtr1, 0, Percentage)
		Dim pvSt As Int16 = Func.BTRCALL(
			CType(Lock_Bias, Short) + 44S,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			DBtoStruct(pvPtr1, pvPtr1L)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' FindPercentage is operation 45 and takes no lock bias. It sends a key value and returns an
	''' Int16 through the ByRef argument, leaving Fields unchanged.
	''' </summary>
	Public Overridable Function btrFindPercentage( _
	ByVal Key_nr As KeyName, _
	ByRef Percentage As Int16, _
	ByVal ClientId() As Byte _
	) As Int16

		Dim pvPtr1 As IntPtr
		' The data buffer is only 4 bytes. The percentage is read as Int16 from offset 0, and on
		' failure the ByRef Percentage is left unchanged.
		Dim pvPtr1L As Int16 = 4
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		' The key buffer is built from Keys first, so set the key value before calling.
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALLID( _
			45, _
			pvPB, _
			pvPtr1, _
			pvPtr1L, _
			pvKyPtr1, _
			pbKBL, _
			CType(Key_nr, Int16), _
			ClientId _
		)
		If pvSt = 0 Then
			Percentage = Translate.Cmmn_ReadInt16(pvPtr1, 0)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
	''' <summary>
	''' BTRCALL form of FindPercentage. It uses the same 4-byte data buffer and changes Percentage
	''' only on status 0.
	''' </summary>
	Public Overridable Function btrFindPercentage( _
	ByVal Key_nr As KeyName, _
	ByRef Percentage As Int16 _
	) As Int16

		Dim pvPtr1 As IntPtr
		Dim pvPtr1L As Int16 = 4
		pvPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pvPtr1L)
		Dim pvKyPtr1 As IntPtr
		pvKyPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(pvKyPtr1, CType(Key_nr, Int16))
		Dim pvSt As Int16 = Func.BTRCALL(
			45,
			pvPB,
			pvPtr1,
			pvPtr1L,
			pvKyPtr1,
			pbKBL,
			CType(Key_nr, Int16)
		)
		If pvSt = 0 Then
			Percentage = Translate.Cmmn_ReadInt16(pvPtr1, 0)
		End If
		Runtime.InteropServices.Marshal.FreeHGlobal(pvKyPtr1)
		Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr1)
		Return pvSt
	End Function
End Class

' Wraps one record file of filter definitions behind the BTRCALL and BTRCALLID entry points of
' LyBtrCom, and keeps a 128-byte position block, the file name, the owner name and the directory
' as instance state. Each record exists in two shapes: the public FieldsClass that callers read
' and bind to, and the fixed 1129-byte FieldsClass_priv layout that is marshalled to unmanaged
' memory. Write calls copy Fields into that layout with StructtoDB before the call. Read calls run
' DBtoStruct only on status 0, which refreshes Fields. Record calls pass the same pvPB, so they
' depend on an earlier successful btrOpen on the same instance.
Imports System.Runtime.InteropServices
Imports LyBtrCom.Translate
Imports LyBtrCom.Globals
Imports LyBtrCom.Func
Partial Public Class tblkazasqlfilter
	''' <summary>
	''' Position block passed to every file-level call except the directory ones; it is the state
	''' that links later calls to the file opened through this instance, so one instance serves one
	''' open file at a time.
	''' </summary>
	Private pvPB(127) As Byte
	''' <summary>
	''' Key buffer length, used both as the size of each key buffer allocated below and as the
	''' length reported with it; btrGetDirectory also uses it as the size of its directory buffer.
	''' </summary>
	Private pbKBL As Short = 255
	Private pvStBld As New System.Text.StringBuilder
	Private pvPtr As IntPtr
	

	Private pvPtr2 As IntPtr
	Private pvGC As System.Runtime.InteropServices.GCHandle
	Private pvaBt(500) As Byte
	Private pva16(0) As UInt16
	Private pva32(0) As UInt32
	Private pva64(0) As UInt64
	Private pvaSng(0) As Single
	Private pvaDbl(0) As Double


	''' <summary>
	''' Passed as the key-number argument of the open call; Normal (0) is the default open.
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
	''' The constructors that take a DataPath keep only the file name of this default and place it
	''' in the given directory.
	''' </summary>
	Private pvDataPath As String = "k:\testkassedemo\psql\kazasqlfilter.mkd" 'ThisDllDefaultPath00
	Private pvDirectory As String = String.Empty
	Private pvOwnerName As String = String.Empty

	Private pvKeys As New KeysStruct
	''' <summary>
	''' When True, DBtoStruct trims every string it reads, removing padding left by the fixed-width
	''' layout.
	''' </summary>
	Private pvTrimStrings As Boolean = False
	''' <summary>
	''' Target of every read and source of every write; DBtoStruct fills this instance in place, so
	''' PropertyChanged subscribers on it see each record that is read.
	''' </summary>
	Private pvFields As New FieldsClass
	''' <summary>
	''' Batch of records for btrInsertExtended; it must be set before that call because its Length
	''' sizes the buffer.
	''' </summary>
	Private pvFieldsExtr() As FieldsClass
	''' <summary>
	''' The explicit Size equals the field widths in order: 4 + 26 + 41 + 51 + 501 + 4 + 501 + 1 =
	''' 1129, the record length passed on every single-record call. With Pack 1 there is no padding
	''' between fields.
	''' </summary>
	<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=1129)>
	Friend Structure FieldsClass_priv 'ThisIsTheStructure02__
		Friend _filterId as Integer 'ThisIsFieldId00fldfilterid_________
		''' <summary>
		''' ByValTStr stores the string inline in a fixed block of SizeConst characters with a
		''' terminating null, so a longer value is cut to SizeConst - 1 characters when written
		''' (here 25).
		''' </summary>
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:= 26)>Friend _filterName as String 'ThisIsFieldId01fldfiltername______
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:= 41)>Friend _columnName as String 'ThisIsFieldId02fldcolname__________
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:= 51)>Friend _columnSort as String 'ThisIsFieldId03fldcolsort__________
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:= 501)>Friend _columnOperator as String 'ThisIsFieldId04fldcoloperator______
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:= 4)>Friend _logicalOperator as String 'ThisIsFieldId05fldcollogicaloperator
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:= 501)>Friend _columnValue as String 'ThisIsFieldId06fldcolvalue_________
		''' <summary>
		''' Bit 0 holds fldcolhidden and bit 1 holds fldstandard; other bits are written as 0 by
		''' StructtoDB and ignored by DBtoStruct.
		''' </summary>
		Friend _flagsByte As Byte 'ThisIsFieldId07FBBits
		Friend Sub initi()
		End Sub
	End Structure
	''' <summary>
	''' Staging copy of the record, overwritten by every read and every write.
	''' </summary>
	Private pvFieldsIntern As FieldsClass_priv
	''' <summary>
	''' In the code shown, only AmountInserted is set, by btrInsertExtended.
	''' </summary>
	Private pvStatExt As StatExtended
	Private pvStatInfo As StatInfo
	
	Public Sub New
		pvFieldsIntern.initi
	End Sub
	Public Sub New(ByVal Trim_Strings As Boolean)
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi
	End Sub
	''' <summary>
	''' For example, a DataPath of a folder gives that folder combined with the file name of the
	''' default path; the default folder is dropped.
	''' </summary>
	Public Sub New(ByVal DataPath As String)
		pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
		pvFieldsIntern.initi
	End Sub
	Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
		pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi
	End Sub
	Public Property fldfilterid() As Integer
		Get
			fldfilterid = pvFields.fldfilterid
		End Get
		Set(ByVal Value As Integer)
			pvFields.fldfilterid = Value
		End Set
	End Property
	Public Property fldfiltername() As String
		Get
			fldfiltername = pvFields.fldfiltername
		End Get
		Set(ByVal Value As String)
			pvFields.fldfiltername = Value
		End Set
	End Property
	Public Property fldcolname() As String
		Get
			fldcolname = pvFields.fldcolname
		End Get
		Set(ByVal Value As String)
			pvFields.fldcolname = Value
		End Set
	End Property
	Public Property fldcolsort() As String
		Get
			fldcolsort = pvFields.fldcolsort
		End Get
		Set(ByVal Value As String)
			pvFields.fldcolsort = Value
		End Set
	End Property
	Public Property fldcoloperator() As String
		Get
			fldcoloperator = pvFields.fldcoloperator
		End Get
		Set(ByVal Value As String)
			pvFields.fldcoloperator = Value
		End Set
	End Property
	Public Property fldcollogicaloperator() As String
		Get
			fldcollogicaloperator = pvFields.fldcollogicaloperator
		End Get
		Set(ByVal Value As String)
			pvFields.fldcollogicaloperator = Value
		End Set
	End Property
	Public Property fldcolvalue() As String
		Get
			fldcolvalue = pvFields.fldcolvalue
		End Get
		Set(ByVal Value As String)
			pvFields.fldcolvalue = Value
		End Set
	End Property
	''' <summary>
	''' Stored in the record as bit 0 of the flags byte, not as a separate column.
	''' </summary>
	Public Property fldcolhidden() As Boolean
		Get
			fldcolhidden = pvFields.fldcolhidden
		End Get
		Set(ByVal Value As Boolean)
			pvFields.fldcolhidden = Value
		End Set
	End Property
	Public Property fldstandard() As Boolean
		Get
			fldstandard = pvFields.fldstandard
		End Get
		Set(ByVal Value As Boolean)
			pvFields.fldstandard = Value
		End Set
	End Property

	Public Property DataPath() As String
		Get
			DataPath = pvDataPath
		End Get
		Set
			pvDataPath = Value
		End Set
	End Property
	Public Property Owner() As String
		Get
			Owner = pvOwnerName
		End Get
		Set
			pvOwnerName = Value
		End Set
	End Property
	Public Property Directory() As String
		Get
			Directory = pvDirectory
		End Get
		Set
			pvDirectory = Value
		End Set
	End Property
	Public Enum KeyName 
		NoCurrencyChange = -1
	End Enum
	Public Property Keys() As KeysStruct
		Get
			Keys = pvKeys
		End Get
		Set
			pvKeys = Value
		End Set
	End Property
	Public Class KeysStruct
	End Class
	Public Property TrimStrings() As Boolean
		Get
			TrimStrings = pvTrimStrings
		End Get
		Set
			pvTrimStrings = Value
		End Set
	End Property
	''' <summary>
	''' Replacing this object changes which instance later reads fill and later writes take from;
	''' subscribers to the previous instance stop seeing updates.
	''' </summary>
	Public Property Fields() As FieldsClass
		Get
			Fields = pvFields
		End Get
		Set
			pvFields = Value
		End Set
	End Property
	''' <summary>
	''' The array is used as given. It is read by VartoDB_ext during btrInsertExtended, and its
	''' Length sets that call's buffer size.
	''' </summary>
	Public Property Fields_ext() As FieldsClass()
		Get
			Fields_ext = pvFieldsExtr
		End Get
		Set
			pvFieldsExtr = Value
		End Set
	End Property
	Public ReadOnly Property ExtendedStatInfo() As StatExtended
		Get
			ExtendedStatInfo = pvStatExt
		End Get
	End Property
	Public ReadOnly Property StatInformation() As StatInfo
		Get
			StatInformation = pvStatInfo
		End Get
	End Property

	''' <summary>
	''' Bindable record values. Each setter stores the value and raises PropertyChanged only when
	''' the value differs, so reading a record that matches the current values raises no events.
	''' </summary>
	Public Class FieldsClass
		Implements ComponentModel.INotifyPropertyChanged
		Private pvfldfilterid As Integer = 0
		Private pvfldfiltername As String = String.Empty
		Private pvfldcolname As String = String.Empty
		Private pvfldcolsort As String = String.Empty
		Private pvfldcoloperator As String = String.Empty
		Private pvfldcollogicaloperator As String = String.Empty
		Private pvfldcolvalue As String = String.Empty
		Private pvfldcolhidden As Boolean = false
		Private pvfldstandard As Boolean = false
		Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
		Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
       		RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(pPropName))
		End Sub
		Public Property fldfilterid() As Integer
			Get
				fldfilterid = pvfldfilterid
			End Get
			Set(ByVal Value As Integer)
				' String comparison with <> uses VB rules, so Nothing and an empty string count as
				' equal and raise no event.
				If pvfldfilterid <> Value Then
					pvfldfilterid = Value
					OnPropertyChanged("fldfilterid")
				End If
			End Set
		End Property
		Public Property fldfiltername() As String
			Get
				fldfiltername = pvfldfiltername
			End Get
			Set(ByVal Value As String)
				If pvfldfiltername <> Value Then
					pvfldfiltername = Value
					OnPropertyChanged("fldfiltername")
				End If
			End Set
		End Property
		Public Property fldcolname() As String
			Get
				fldcolname = pvfldcolname
			End Get
			Set(ByVal Value As String)
				If pvfldcolname <> Value Then
					pvfldcolname = Value
					OnPropertyChanged("fldcolname")
				End If
			End Set
		End Property
		Public Property fldcolsort() As String
			Get
				fldcolsort = pvfldcolsort
			End Get
			Set(ByVal Value As String)
				If pvfldcolsort <> Value Then
					pvfldcolsort = Value
					OnPropertyChanged("fldcolsort")
				End If
			End Set
		End Property
		Public Property fldcoloperator() As String
			Get
				fldcoloperator = pvfldcoloperator
			End Get
			Set(ByVal Value As String)
				If pvfldcoloperator <> Value Then
					pvfldcoloperator = Value
					OnPropertyChanged("fldcoloperator")
				End If
			End Set
		End Property
		Public Property fldcollogicaloperator() As String
			Get
				fldcollogicaloperator = pvfldcollogicaloperator
			End Get
			Set(ByVal Value As String)
				If pvfldcollogicaloperator <> Value Then
					pvfldcollogicaloperator = Value
					OnPropertyChanged("fldcollogicaloperator")
				End If
			End Set
		End Property
		Public Property fldcolvalue() As String
			Get
				fldcolvalue = pvfldcolvalue
			End Get
			Set(ByVal Value As String)
				If pvfldcolvalue <> Value Then
					pvfldcolvalue = Value
					OnPropertyChanged("fldcolvalue")
				End If
			End Set
		End Property
		Public Property fldcolhidden() As Boolean
			Get
				fldcolhidden = pvfldcolhidden
			End Get
			Set(ByVal Value As Boolean)
				If pvfldcolhidden <> Value Then
					pvfldcolhidden = Value
					OnPropertyChanged("fldcolhidden")
				End If
			End Set
		End Property
		Public Property fldstandard() As Boolean
			Get
				fldstandard = pvfldstandard
			End Get
			Set(ByVal Value As Boolean)
				If pvfldstandard <> Value Then
					pvfldstandard = Value
					OnPropertyChanged("fldstandard")
				End If
			End Set
		End Property
	End Class
	''' <summary>
	''' Added to the operation code by the read methods, for example Single_Wait_Record_Lock 100
	''' plus step next 24 gives 124; NoRecordLock leaves the code unchanged.
	''' </summary>
	Public Enum RecordLocks 
		NoRecordLock = 0
		Single_Wait_Record_Lock = 100
		Single_No_Wait_Record_Lock = 200
		Multiple_Wait_Record_Lock = 300
		Multiple_No_Wait_Record_Lock = 400
	End Enum
	''' <summary>
	''' Passed as the key-number argument of operation 27. btrUnlock decides separately whether a
	''' 4-byte position accompanies it.
	''' </summary>
	Public Enum Unlock 
		SingleRecordLock = 0
		OneRecordFromMultipleRecordLock = -1
		AllMultipleRecordLocks = -2
	End Enum
	''' <summary>
	''' Reads the 1129 bytes at pPtr1 into pvFieldsIntern, then copies each field into pvFields
	''' through its property setters, trimming strings only when pvTrimStrings is set. Flags byte 3
	''' (binary 11) gives both booleans True, and 2 gives only fldstandard.
	''' </summary>
	Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short) 'ThisIsDBtoStruct20
		pvFieldsIntern = System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
		pvFields.fldfilterid = pvFieldsIntern._filterId
		pvFields.fldfiltername = If(pvTrimStrings, pvFieldsIntern._filterName.Trim, pvFieldsIntern._filterName)
		pvFields.fldcolname = If(pvTrimStrings, pvFieldsIntern._columnName.Trim, pvFieldsIntern._columnName)
		pvFields.fldcolsort = If(pvTrimStrings, pvFieldsIntern._columnSort.Trim, pvFieldsIntern._columnSort)
		pvFields.fldcoloperator = If(pvTrimStrings, pvFieldsIntern._columnOperator.Trim, pvFieldsIntern._columnOperator)
		pvFields.fldcollogicaloperator = If(pvTrimStrings, pvFieldsIntern._logicalOperator.Trim, pvFieldsIntern._logicalOperator)
		pvFields.fldcolvalue = If(pvTrimStrings, pvFieldsIntern._columnValue.Trim, pvFieldsIntern._columnValue)
		pvFields.fldcolhidden = ((pvFieldsIntern._flagsByte And 1) <> 0)
		pvFields.fldstandard = ((pvFieldsIntern._flagsByte And 2) <> 0)
	End Sub
	''' <summary>
	''' Copies pvFields into the layout and marshals it to pPtr2, which must hold at least 1129
	''' bytes. Strings longer than their fixed width are cut by the marshaller and are not reported.
	''' </summary>
	Private Sub StructtoDB(ByRef pPtr2 As IntPtr) 'ThisIsStructtoDB21
		pvFieldsIntern._filterId = pvFields.fldfilterid
		pvFieldsIntern._filterName = pvFields.fldfiltername
		pvFieldsIntern._columnName = pvFields.fldcolname
		pvFieldsIntern._columnSort = pvFields.fldcolsort
		pvFieldsIntern._columnOperator = pvFields.fldcoloperator
		pvFieldsIntern._logicalOperator = pvFields.fldcollogicaloperator
		pvFieldsIntern._columnValue = pvFields.fldcolvalue

		' The flags byte is cleared first so bits from the previous record are not carried into
		' this one.
		pvFieldsIntern._flagsByte = 0
		' CByte(True) is 255 in VB, so the mask keeps just the intended bit: 255 And 1 = 1 here,
		' 255 And 2 = 2 below, and both True give 3.
		pvFieldsIntern._flagsByte = CByte((CByte(pvFields.fldcolhidden) And 1) Or pvFieldsIntern._flagsByte)
		pvFieldsIntern._flagsByte = CByte((CByte(pvFields.fldstandard) And 2) Or pvFieldsIntern._flagsByte)
		' The block at pPtr2 is freshly allocated by each caller, and this fills all 1129 bytes
		' before the call reads them.
		System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
	End Sub
	''' <summary>
	''' Builds a zero-terminated ANSI file name and an optional zero-terminated owner name in
	''' unmanaged memory, opens the file into pvPB with the given mode, then frees both buffers and
	''' returns the status.
	''' </summary>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
				' A character from Cmmn_GetChar(32) is appended, and its byte slot is later
				' overwritten with the terminator.
				Dim pvOpenName as String = pvDataPath & Cmmn_GetChar(32)
				Dim pvOpenNamePtr As IntPtr 
				' One byte more than the encoded name, for example a 20-byte path gives a 21-byte
				' name and a 22-byte buffer.
				Dim pvOpenNameLen As Short = System.Text.Encoding.Default.GetByteCount(pvOpenName) + 1
				Dim pvOwnerPtr As IntPtr 
				Dim pvOwnerLen As Short 
				pvOpenNamePtr = Marshal.AllocHGlobal(pvOpenNameLen)
				' A blank or whitespace-only owner sends a null pointer with length 0; otherwise
				' the owner goes in a buffer one byte longer than its character count, ending in
				' 0.
				If pvOwnerName.Trim.Length = 0 Then
					pvOwnerLen = 0	
					pvOwnerPtr = IntPtr.Zero
				Else
					pvOwnerLen = pvOwnerName.Length + 1
					pvOwnerPtr = Marshal.AllocHGlobal(pvOwnerLen)
					Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvOwnerPtr, pvOwnerLen - 1)
					Cmmn_WriteByte(pvOwnerPtr, pvOwnerLen - 1, 0)
				End If
				Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOpenName), 0, pvOpenNamePtr, pvOpenNameLen - 1)
				' Continuing the example, 21 bytes are copied to offsets 0 to 20 and offset 20,
				' where the appended character was, becomes 0, so the name is the 20 path bytes
				' plus the terminator.
				Cmmn_WriteByte(pvOpenNamePtr, pvOpenNameLen - 2, 0)
				' The key length is passed as 255, while the name buffer itself is sized to the
				' name.
				btrOpen = BTRCALLID(0, pvPB, pvOwnerPtr, pvOwnerLen, pvOpenNamePtr, 255, Mode, ClientId)
				If pvOwnerLen > 0 Then
					Marshal.FreeHGlobal(pvOwnerPtr)
				End If
				Marshal.FreeHGlobal(pvOpenNamePtr)
	End Function
	Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
				Dim pvOpenName as String = pvDataPath & Cmmn_GetChar(32)
				Dim pvOpenNamePtr As IntPtr 
				Dim pvOpenNameLen As Short = System.Text.Encoding.Default.GetByteCount(pvOpenName) + 1
				Dim pvOwnerPtr As IntPtr 
				Dim pvOwnerLen As Short 

				pvOpenNamePtr = Marshal.AllocHGlobal(pvOpenNameLen)
				If pvOwnerName.Trim.Length = 0 Then
					pvOwnerLen = 0	
					pvOwnerPtr = IntPtr.Zero
				Else
					pvOwnerLen = pvOwnerName.Length + 1
					pvOwnerPtr = Marshal.AllocHGlobal(pvOwnerLen)
					Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvOwnerPtr, pvOwnerLen - 1)
					Cmmn_WriteByte(pvOwnerPtr, pvOwnerLen - 1, 0)
				End If
				Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOpenName), 0, pvOpenNamePtr, pvOpenNameLen - 1)
				Cmmn_WriteByte(pvOpenNamePtr, pvOpenNameLen - 2, 0)
				btrOpen = BTRCALL(0, pvPB, pvOwnerPtr, pvOwnerLen, pvOpenNamePtr, 255, Mode)
				If pvOwnerLen > 0 Then
					Marshal.FreeHGlobal(pvOwnerPtr)
				End If
				Marshal.FreeHGlobal(pvOpenNamePtr)
	End Function
	Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
		' Only the position block is sent; data and key buffers are null with length 0.
		btrClose = BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId) 
	End Function
	Public Overridable Function btrClose() As Short
		btrClose = BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0) 
	End Function
	''' <summary>
	''' Writes Fields as a new record. The key buffer is allocated with 255 bytes and passed with
	''' that length, and Key_nr is sent as the key number. The Try/Finally frees both buffers even
	''' if marshalling or the call throws.
	''' </summary>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Dim pvDBL As Int16 = 1129
		Dim pvDataPtr As IntPtr
		Dim pvKeyPtr As IntPtr

		pvDataPtr = Marshal.AllocHGlobal(pvDBL)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(pvDataPtr)
			btrInsert = BTRCALLID(2, pvPB, pvDataPtr, pvDBL, pvKeyPtr, pbKBL, Key_nr, ClientId)
		Finally
			Marshal.FreeHGlobal(pvKeyPtr)
			Marshal.FreeHGlobal(pvDataPtr)
		End Try
	
	End Function
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
		Dim pvDBL As Int16 = 1129
		Dim pvDataPtr As IntPtr
		Dim pvKeyPtr As IntPtr

		pvDataPtr = Marshal.AllocHGlobal(pvDBL)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(pvDataPtr)
			btrInsert = BTRCALL(2, pvPB, pvDataPtr, pvDBL, pvKeyPtr, pbKBL, Key_nr)
		Finally
			Marshal.FreeHGlobal(pvKeyPtr)
			Marshal.FreeHGlobal(pvDataPtr)
		End Try
	
	End Function
	''' <summary>
	''' Same buffer handling as btrInsert, with operation 3. It replaces the record the position
	''' block currently points to with the values in Fields.
	''' </summary>
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Dim pvDBL As Int16 = 1129
		Dim pvDataPtr As IntPtr
		Dim pvKeyPtr As IntPtr

		pvDataPtr = Marshal.AllocHGlobal(pvDBL)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(pvDataPtr)
			btrUpdate = BTRCALLID(3, pvPB, pvDataPtr, pvDBL, pvKeyPtr, pbKBL, Key_nr, ClientId)
		Finally
			Marshal.FreeHGlobal(pvKeyPtr)
			Marshal.FreeHGlobal(pvDataPtr)
		End Try
	
	End Function
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
		Dim pvDBL As Int16 = 1129
		Dim pvDataPtr As IntPtr
		Dim pvKeyPtr As IntPtr

		pvDataPtr = Marshal.AllocHGlobal(pvDBL)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(pvDataPtr)
			btrUpdate = BTRCALL(3, pvPB, pvDataPtr, pvDBL, pvKeyPtr, pbKBL, Key_nr)
		Finally
			Marshal.FreeHGlobal(pvKeyPtr)
			Marshal.FreeHGlobal(pvDataPtr)
		End Try
	
	End Function
	Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
		' Deletes the record at the current position; no buffers are sent.
		btrDelete = BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId) 
	End Function
	Public Overridable Function btrDelete() As Short
		btrDelete = BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0) 
	End Function
	''' <summary>
	''' Sends pvDirectory as a zero-terminated ANSI string with no position block. An empty
	''' directory gives a 1-byte buffer holding only 0.
	''' </summary>
	Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
		Dim pvDirPtr As IntPtr
		pvDirPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvDirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Cmmn_WriteByte(pvDirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
		btrSetDirectory = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pvDirPtr, 0, 0, ClientId)
		Marshal.FreeHGlobal(pvDirPtr)
	End Function
	Public Overridable Function btrSetDirectory() As Short
		Dim pvDirPtr As IntPtr
		pvDirPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvDirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Cmmn_WriteByte(pvDirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
		btrSetDirectory = BTRCALL(17, Nothing, IntPtr.Zero, 0, pvDirPtr, 0, 0)
		Marshal.FreeHGlobal(pvDirPtr)
	End Function
	''' <summary>
	''' Fills a 255-byte buffer for the given drive number. Only on status 0 is pvDirectory
	''' replaced, read as ANSI up to the first zero byte.
	''' </summary>
	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
		Dim pvDirPtr As IntPtr
		pvDirPtr = Marshal.AllocHGlobal(pbKBL)
		btrGetDirectory = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pvDirPtr, pbKBL, Disk_Drive_nr, ClientId)
		If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pvDirPtr)
		Marshal.FreeHGlobal(pvDirPtr)
	End Function
	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
		Dim pvDirPtr As IntPtr
		pvDirPtr = Marshal.AllocHGlobal(pbKBL)
		btrGetDirectory = BTRCALL(18, Nothing, IntPtr.Zero, 0, pvDirPtr, pbKBL, Disk_Drive_nr)
		If btrGetDirectory = 0 Then pvDirectory = Marshal.PtrToStringAnsi(pvDirPtr)
		Marshal.FreeHGlobal(pvDirPtr)
	End Function
	''' <summary>
	''' Position is passed as the data buffer with length 4, so it must point to at least 4 writable
	''' bytes of unmanaged memory that the caller owns; it is the input btrGetDirectRecord expects.
	''' </summary>
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
		btrGetPosition = BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId) 'Get Position 22
	End Function
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
		btrGetPosition = BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0) 'Get Position 22
	End Function
	''' <summary>
	''' Shortcut for a read without a record lock.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
		btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
		btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' The 1129-byte buffer carries data in both directions: its first 4 bytes are set from the
	''' value at Position before the call, and on status 0 the whole buffer is decoded as the record
	''' found at that position.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) as Short
		Dim pvPosBtrScp As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPosBtrScp = Marshal.AllocHGlobal(pvDBL)
		Dim pvKeyPtr As IntPtr
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt32(pvPosBtrScp, 0, Cmmn_ReadInt32(Position, 0))
		' The lock bias is added to the base code, for example Single_No_Wait_Record_Lock 200 + 23
		' = 223.
		btrGetDirectRecord = BTRCALLID(Lock_Bias + 23, pvPB, pvPosBtrScp, pvDBL, pvKeyPtr, pbKBL, Key_nr, ClientId) 'Get Direct 23
		If btrGetDirectRecord = 0 Then
			DBtoStruct(pvPosBtrScp, pvDBL)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvPosBtrScp)
	End Function
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) as Short
		Dim pvPosBtrScp As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPosBtrScp = Marshal.AllocHGlobal(pvDBL)
		Dim pvKeyPtr As IntPtr
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt32(pvPosBtrScp, 0, Cmmn_ReadInt32(Position, 0))
		btrGetDirectRecord = BTRCALL(Lock_Bias + 23, pvPB, pvPosBtrScp, pvDBL, pvKeyPtr, pbKBL, Key_nr) 'Get Direct 23
		If btrGetDirectRecord = 0 Then
			DBtoStruct(pvPosBtrScp, pvDBL)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvPosBtrScp)
	End Function
	Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
		btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepNext() As Short
		btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Reads the next record in physical order into Fields. No key buffer is used, so the key
	''' number and key length are 0.
	''' </summary>
	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) as Short
		Dim pvPBDat As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPBDat = Marshal.AllocHGlobal(pvDBL)
		btrStepNext = BTRCALLID(Lock_Bias + 24, pvPB, pvPBDat, pvDBL, IntPtr.Zero, 0, 0, ClientId) 'Step next 24
		' On any nonzero status Fields keeps the previous record, so callers must check the result
		' before reading Fields.
		If btrStepNext = 0 Then
			DBtoStruct(pvPBDat, pvDBL)
		End If
		Marshal.FreeHGlobal(pvPBDat)
	End Function
	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) as Short
		Dim pvPBDat As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPBDat = Marshal.AllocHGlobal(pvDBL)
		btrStepNext = BTRCALL(Lock_Bias + 24, pvPB, pvPBDat, pvDBL, IntPtr.Zero, 0, 0) 'Step next 24
		If btrStepNext = 0 Then
			DBtoStruct(pvPBDat, pvDBL)
		End If
		Marshal.FreeHGlobal(pvPBDat)
	End Function
	''' <summary>
	''' Only the position pointer is forwarded. For UnlockKey OneRecordFromMultipleRecordLock the
	''' caller supplies a pointer to the 4-byte position, and for the other modes IntPtr.Zero gives
	''' a data length of 0.
	''' </summary>
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) as Short
		Dim pvPDBL As Int16
		' For IntPtr, Nothing is the same value as IntPtr.Zero, so both tests select the
		' zero-length case.
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			pvPDBL = 0
		Else
			pvPDBL = 4
		End If
		btrUnlock = BTRCALLID(27, pvPB, Position, pvPDBL, IntPtr.Zero, 0, UnlockKey, ClientId)
	End Function
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) as Short
		Dim pvPDBL As Int16
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			pvPDBL = 0
		Else
			pvPDBL = 4
		End If
		btrUnlock = BTRCALL(27, pvPB, Position, pvPDBL, IntPtr.Zero, 0, UnlockKey)
	End Function
	Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
		' Uses only the position block; no owner name is needed to clear it.
		btrClearOwner = BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
	End Function
	Public Overridable Function btrClearOwner() As Short
		btrClearOwner = BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
	End Function
	Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
		btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepFirst() As Short
		btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Same pattern as btrStepNext with base code 33, reading the first record in physical order;
	''' for example Multiple_Wait_Record_Lock 300 gives 333.
	''' </summary>
	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) as Short
		Dim pvPBDat As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPBDat = Marshal.AllocHGlobal(pvDBL)
		btrStepFirst = BTRCALLID(Lock_Bias + 33, pvPB, pvPBDat, pvDBL, IntPtr.Zero, 0, 0, ClientId) 'Step first 33
		If btrStepFirst = 0 Then
			DBtoStruct(pvPBDat, pvDBL)
		End If
		Marshal.FreeHGlobal(pvPBDat)
	End Function
	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) as Short
		Dim pvPBDat As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPBDat = Marshal.AllocHGlobal(pvDBL)
		btrStepFirst = BTRCALL(Lock_Bias + 33, pvPB, pvPBDat, pvDBL, IntPtr.Zero, 0, 0) 'Step first 33
		If btrStepFirst = 0 Then
			DBtoStruct(pvPBDat, pvDBL)
		End If
		Marshal.FreeHGlobal(pvPBDat)
	End Function
	Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
		btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepLast() As Short
		btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Base code 34 for the last record in physical order, with the same decode only on status 0.
	''' </summary>
	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) as Short
		Dim pvPBDat As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPBDat = Marshal.AllocHGlobal(pvDBL)
		btrStepLast = BTRCALLID(Lock_Bias + 34, pvPB, pvPBDat, pvDBL, IntPtr.Zero, 0, 0, ClientId) 'Step last 34
		If btrStepLast = 0 Then
			DBtoStruct(pvPBDat, pvDBL)
		End If
		Marshal.FreeHGlobal(pvPBDat)
	End Function
	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) as Short
		Dim pvPBDat As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPBDat = Marshal.AllocHGlobal(pvDBL)
		btrStepLast = BTRCALL(Lock_Bias + 34, pvPB, pvPBDat, pvDBL, IntPtr.Zero, 0, 0) 'Step last 34
		If btrStepLast = 0 Then
			DBtoStruct(pvPBDat, pvDBL)
		End If
		Marshal.FreeHGlobal(pvPBDat)
	End Function
	Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
		btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepPrevious() As Short
		btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Base code 35 for the previous record in physical order, with the same decode only on status
	''' 0.
	''' </summary>
	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) as Short
		Dim pvPBDat As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPBDat = Marshal.AllocHGlobal(pvDBL)
		btrStepPrevious = BTRCALLID(Lock_Bias + 35, pvPB, pvPBDat, pvDBL, IntPtr.Zero, 0, 0, ClientId) 'Step previous 35
		If btrStepPrevious = 0 Then
			DBtoStruct(pvPBDat, pvDBL)
		End If
		Marshal.FreeHGlobal(pvPBDat)
	End Function
	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) as Short
		Dim pvPBDat As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPBDat = Marshal.AllocHGlobal(pvDBL)
		btrStepPrevious = BTRCALL(Lock_Bias + 35, pvPB, pvPBDat, pvDBL, IntPtr.Zero, 0, 0) 'Step previous 35
		If btrStepPrevious = 0 Then
			DBtoStruct(pvPBDat, pvDBL)
		End If
		Marshal.FreeHGlobal(pvPBDat)
	End Function
	''' <summary>
	''' The buffer holds a 2-byte header plus 1131 bytes for each element of Fields_ext, which is 2
	''' more than the 1129-byte record. Because the result is an Int16, 28 elements (31670 bytes)
	''' fit, but 29 (32801) overflow the conversion and throw before any memory is allocated.
	''' </summary>
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Dim pvDBL As Int16 = 1131 * pvFieldsExtr.Length + 2
		Dim pvDataPtr As IntPtr
		Dim pvKeyPtr As IntPtr
		pvDataPtr = Marshal.AllocHGlobal(pvDBL)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(pvDataPtr)
		btrInsertExtended = BTRCALLID(40, pvPB, pvDataPtr, pvDBL, pvKeyPtr, pbKBL, Key_nr, ClientId) 'Insert extended 40
		' Read from offset 0 of the returned buffer whatever the status, so AmountInserted is
		' filled even after a failed call.
		pvStatExt.AmountInserted = Cmmn_ReadInt16(pvDataPtr, 0)
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
	End Function
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
		Dim pvDBL As Int16 = 1131 * pvFieldsExtr.Length + 2
		Dim pvDataPtr As IntPtr
		Dim pvKeyPtr As IntPtr
		pvDataPtr = Marshal.AllocHGlobal(pvDBL)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(pvDataPtr)
		btrInsertExtended = BTRCALL(40, pvPB, pvDataPtr, pvDBL, pvKeyPtr, pbKBL, Key_nr) 'Insert extended 40
		pvStatExt.AmountInserted = Cmmn_ReadInt16(pvDataPtr, 0)
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvDataPtr)
	End Function
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
		btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
		btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' The percentage is written as an Int16 at offset 0 of the 1129-byte buffer as input. On
	''' status 0 the same buffer holds the record found and is decoded into Fields.
	''' </summary>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) as Short
		Dim pvPBShrt As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPBShrt = Marshal.AllocHGlobal(pvDBL)
		Dim pvKeyPtr As IntPtr
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt16(pvPBShrt, 0, Percentage)
		btrGetByPercentage = BTRCALLID(Lock_Bias + 44, pvPB, pvPBShrt, pvDBL, pvKeyPtr, pbKBL, Key_nr, ClientId) 'Get Percent 44
		If btrGetByPercentage = 0 Then
			DBtoStruct(pvPBShrt, pvDBL)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvPBShrt)
	End Function
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) as Short
		Dim pvPBShrt As IntPtr
		Dim pvDBL As Int16 = 1129

		pvPBShrt = Marshal.AllocHGlobal(pvDBL)
		Dim pvKeyPtr As IntPtr
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt16(pvPBShrt, 0, Percentage)
		btrGetByPercentage = BTRCALL(Lock_Bias + 44, pvPB, pvPBShrt, pvDBL, pvKeyPtr, pbKBL, Key_nr) 'Get Percent 44
		If btrGetByPercentage = 0 Then
			DBtoStruct(pvPBShrt, pvDBL)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvPBShrt)
	End Function
	''' <summary>
	''' Uses a 4-byte data buffer. On status 0 the Int16 at offset 0 is returned through Percentage;
	''' otherwise Percentage keeps the caller's value.
	''' </summary>
	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
		Dim pvPBShrt As IntPtr
		Dim pvDBL As Int16 = 4
		Dim pvKeyPtr As IntPtr
		pvPBShrt = Marshal.AllocHGlobal(pvDBL)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		btrFindPercentage = BTRCALLID(45, pvPB, pvPBShrt, pvDBL, pvKeyPtr, pbKBL, Key_nr, ClientId) 'Find percent 45
		If btrFindPercentage = 0 Then
			Percentage = Cmmn_ReadInt16(pvPBShrt, 0)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvPBShrt)
	End Function
	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
		Dim pvPBShrt As IntPtr
		Dim pvDBL As Int16 = 4
		Dim pvKeyPtr As IntPtr
		pvPBShrt = Marshal.AllocHGlobal(pvDBL)
		pvKeyPtr = Marshal.AllocHGlobal(pbKBL)
		btrFindPercentage = BTRCALL(45, pvPB, pvPBShrt, pvDBL, pvKeyPtr, pbKBL, Key_nr) 'Find percent 45
		If btrFindPercentage = 0 Then
			Percentage = Cmmn_ReadInt16(pvPBShrt, 0)
		End If
		Marshal.FreeHGlobal(pvKeyPtr)
		Marshal.FreeHGlobal(pvPBShrt)
	End Function
End Class

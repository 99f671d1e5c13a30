' Maps one fixed-width 100-byte record between managed properties and unmanaged buffers, and
' offers one public method per record-manager operation that hands those buffers to BTRCALL or, in
' the overloads taking a client id, to BTRCALLID. A write runs Fields → StructtoDB →
' FieldsClass_priv → unmanaged data buffer → engine. A read runs the other way through DBtoStruct,
' and a successful keyed call also decodes the returned key buffer into Keys through KBtoVar. All
' calls except the two directory calls pass the same position block array pvPB, so one instance
' stands for one open file, and btrOpen must succeed before any record call. Fields, Keys and
' Directory are only refreshed when a call returns status 0; any other status leaves them as they
' were.
Option Explicit On

Imports lybtrcom
Imports lybtrcom.Func
Imports lybtrcom.Translate

Partial Public Class BtrieveFile4

	''' <summary>
	''' Sequential layout with Pack 1 and Ansi characters gives every member exactly its declared
	''' bytes with no padding, so the members add up to the 100-byte record: 2 + 1 + 20 + 1 + 1 + 1
	''' + 9 + 1 + 3 + 1 + 3 + 1 + 5 + 1 + 1 + 1 + 1 + 1 + 46 = 100. The number inside each z_NNN
	''' name equals that byte's offset; for example z_023 follows 2 + 1 + 20 = 23 bytes. The byte
	''' arrays hold packed-decimal values, two digits per byte, one per nibble. The low nibble of
	''' each array's last byte is the sign.
	''' </summary>
	<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi, Pack:=1, Size:=100)>
	Friend Structure FieldsClass_priv
		''' <summary>
		''' Size = 2 ;Decimal = 0
		''' </summary>
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
		Friend WgNumberBytes() As Byte
		''' <summary>
		''' Length = 20
		''' </summary>
		Friend z_002_wgbez_nullable As Byte
		''' <summary>
		''' Size = 20 ;Decimal = 0
		''' </summary>
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)>
		Friend WgBezChars() As Char
		''' <summary>
		''' Size = 1 ;Decimal = 0
		''' </summary>
		Friend z_023_wgmwkz_nullable As Byte
		''' <summary>
		''' Size = 1 ;Decimal = 0
		''' </summary>
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
		Friend WgMwkzBytes() As Byte
		''' <summary>
		''' Length = 9
		''' </summary>
		Friend z_025_wgkonto_nullable As Byte
		''' <summary>
		''' Size = 9 ;Decimal = 0
		''' </summary>
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)>
		Friend WgKontoChars() As Char
		''' <summary>
		''' Size = 3 ;Decimal = 0
		''' </summary>
		Friend z_035_wgrabattartikel_nullable As Byte
		''' <summary>
		''' Size = 3 ;Decimal = 0
		''' </summary>
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
		Friend WgRabattBytes() As Byte
		''' <summary>
		''' Size = 3 ;Decimal = 0
		''' </summary>
		Friend z_039_wgaufschlagartikel_nullable As Byte
		''' <summary>
		''' Size = 3 ;Decimal = 0
		''' </summary>
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
		Friend WgAufschlagBytes() As Byte
		''' <summary>
		''' Length = 5
		''' </summary>
		Friend z_043_wgsammelbegriff_nullable As Byte
		''' <summary>
		''' Size = 5 ;Decimal = 0
		''' </summary>
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
		Friend WgSammelChars() As Char
		''' <summary>
		''' Size = 1 ;Decimal = Zero
		''' </summary>
		Friend z_049_wgnichtanzeigen_nullable As Byte
		''' <summary>
		''' Size = 1 ;Decimal = Zero
		''' </summary>
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
		Friend WgNichtanzeigenBytes() As Byte
		''' <summary>
		''' Size = 1 ;Decimal = Zero
		''' </summary>
		Friend z_051_wgexportmarketing_nullable As Byte
		''' <summary>
		''' Size = 1 ;Decimal = Zero
		''' </summary>
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)>
		Friend WgExportBytes() As Byte
		''' <summary>
		''' Length = 46
		''' </summary>
		Friend z_053_filler1_nullable As Byte
		''' <summary>
		''' Size = 46 ;Decimal = Zero
		''' </summary>
		<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=46)>
		Friend Filler1Chars() As Char
		''' <summary>
		''' Gives each packed array its declared length; ReDim takes the upper bound, so ReDim x(1)
		''' makes two bytes. Array fields of a new structure start as Nothing, and StructtoDB writes
		''' these arrays by index, so a write before any read would fail without this step. The
		''' character arrays are not sized here because StructtoDB assigns them whole. After a read,
		''' DBtoStruct replaces the whole structure with arrays built by the marshaler at the same
		''' lengths.
		''' </summary>
		Friend Sub initi()
			ReDim WgNumberBytes(1)
			ReDim WgMwkzBytes(0)
			ReDim WgRabattBytes(2)
			ReDim WgAufschlagBytes(2)
			ReDim WgNichtanzeigenBytes(0)
			ReDim WgExportBytes(0)
		End Sub
	End Structure

	''' <summary>
	''' Holds the decoded column values as plain .NET types for binding. Each setter stores the
	''' value and raises PropertyChanged with the property's own name only when the value differs,
	''' so assigning the same value twice notifies once. Decimal properties carry the packed columns
	''' and String properties carry the fixed-width text columns. The widths in the summaries are
	''' not enforced by these setters.
	''' </summary>
	Public Class FieldsClass
		Implements ComponentModel.INotifyPropertyChanged

		Private fldwgnr_priv As Decimal = Convert.ToDecimal(0)
		''' <summary>
		''' Size = 2 ;Decimal = 0
		''' </summary>
		Public Property fldwgnr As Decimal
			Get
				Return fldwgnr_priv
			End Get
			Set(value As Decimal)
				If fldwgnr_priv <> value Then
					fldwgnr_priv = value
					OnPropertyChanged("fldwgnr")
				End If
			End Set
		End Property
		Private fldwgbez_priv As String = String.Empty
		''' <summary>
		''' Length = 20
		''' </summary>
		Public Property fldwgbez As String
			Get
				Return fldwgbez_priv
			End Get
			Set(value As String)
				' VB's <> on strings treats Nothing and an empty string as equal, so switching
				' between the two raises no event; the same holds for the other String properties.
				If fldwgbez_priv <> value Then
					fldwgbez_priv = value
					OnPropertyChanged("fldwgbez")
				End If
			End Set
		End Property
		Private fldwgmwkz_priv As Decimal = Convert.ToDecimal(0)
		''' <summary>
		''' Size = 1 ;Decimal = 0
		''' </summary>
		Public Property fldwgmwkz As Decimal
			Get
				Return fldwgmwkz_priv
			End Get
			Set(value As Decimal)
				If fldwgmwkz_priv <> value Then
					fldwgmwkz_priv = value
					OnPropertyChanged("fldwgmwkz")
				End If
			End Set
		End Property
		Private fldwgkonto_priv As String = String.Empty
		''' <summary>
		''' Length = 9
		''' </summary>
		Public Property fldwgkonto As String
			Get
				Return fldwgkonto_priv
			End Get
			Set(value As String)
				If fldwgkonto_priv <> value Then
					fldwgkonto_priv = value
					OnPropertyChanged("fldwgkonto")
				End If
			End Set
		End Property
		Private fldwgrabattartikel_priv As Decimal = Convert.ToDecimal(0)
		''' <summary>
		''' Size = 3 ;Decimal = 0
		''' </summary>
		Public Property fldwgrabattartikel As Decimal
			Get
				Return fldwgrabattartikel_priv
			End Get
			Set(value As Decimal)
				If fldwgrabattartikel_priv <> value Then
					fldwgrabattartikel_priv = value
					OnPropertyChanged("fldwgrabattartikel")
				End If
			End Set
		End Property
		Private fldwgaufschlagartikel_priv As Decimal = Convert.ToDecimal(0)
		''' <summary>
		''' Size = 3 ;Decimal = 0
		''' </summary>
		Public Property fldwgaufschlagartikel As Decimal
			Get
				Return fldwgaufschlagartikel_priv
			End Get
			Set(value As Decimal)
				If fldwgaufschlagartikel_priv <> value Then
					fldwgaufschlagartikel_priv = value
					OnPropertyChanged("fldwgaufschlagartikel")
				End If
			End Set
		End Property
		Private fldwgsammelbegriff_priv As String = String.Empty
		''' <summary>
		''' Length = 5
		''' </summary>
		Public Property fldwgsammelbegriff As String
			Get
				Return fldwgsammelbegriff_priv
			End Get
			Set(value As String)
				If fldwgsammelbegriff_priv <> value Then
					fldwgsammelbegriff_priv = value
					OnPropertyChanged("fldwgsammelbegriff")
				End If
			End Set
		End Property
		Private fldwgnichtanzeigen_priv As Decimal = Convert.ToDecimal(0)
		''' <summary>
		''' Size = 1 ;Decimal = Zero
		''' </summary>
		Public Property fldwgnichtanzeigen As Decimal
			Get
				Return fldwgnichtanzeigen_priv
			End Get
			Set(value As Decimal)
				If fldwgnichtanzeigen_priv <> value Then
					fldwgnichtanzeigen_priv = value
					OnPropertyChanged("fldwgnichtanzeigen")
				End If
			End Set
		End Property
		Private fldwgexportmarketing_priv As Decimal = Convert.ToDecimal(0)
		''' <summary>
		''' Size = 1 ;Decimal = Zero
		''' </summary>
		Public Property fldwgexportmarketing As Decimal
			Get
				Return fldwgexportmarketing_priv
			End Get
			Set(value As Decimal)
				If fldwgexportmarketing_priv <> value Then
					fldwgexportmarketing_priv = value
					OnPropertyChanged("fldwgexportmarketing")
				End If
			End Set
		End Property
		Private fldfiller1_priv As String = String.Empty
		''' <summary>
		''' Length = 46
		''' </summary>
		Public Property fldfiller1 As String
			Get
				Return fldfiller1_priv
			End Get
			Set(value As String)
				If fldfiller1_priv <> value Then
					fldfiller1_priv = value
					OnPropertyChanged("fldfiller1")
				End If
			End Set
		End Property
		Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
		''' <summary>
		''' The sender passed with the event is this FieldsClass instance, not the BtrieveFile4
		''' whose forwarding properties may have set the value.
		''' </summary>
		Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
		End Sub
	End Class

	''' <summary>
	''' Position block passed to every record call. The engine keeps the open file's state and
	''' current position in these 128 bytes, so the array must stay untouched between btrOpen and
	''' btrClose. Because the block belongs to the instance, one instance can hold only one open
	''' file.
	''' </summary>
	Private pvPB(127) As Byte
	''' <summary>
	''' Used both to size every key buffer allocation and as the key length argument, so the engine
	''' and the allocation agree on 255 bytes.
	''' </summary>
	Private pbKBL As Int16 = 255
	Private pvPtr As IntPtr
	Private pvStBld As New Text.StringBuilder
	Private pvPtr2 As IntPtr
	Private pvGC As Runtime.InteropServices.GCHandle
	Private pvaBt(45) As Byte
	Private pva16(0) As UInt16
	Private pva32(0) As UInt32
	Private pva64(0) As UInt64
	Private pvaSng(0) As Single
	Private pvaDbl(0) As Double
	''' <summary>
	''' Default full path of the data file. The DataPath constructors keep only its file name and
	''' place it in the folder they receive. The DataPath property replaces the whole path.
	''' </summary>
	Private pvDataPath As String = "k:\testkassedemo\psql\kawgsql.mkd"
	Private pvDirectory As String = String.Empty
	Private pvOwnerName As String = String.Empty
	''' <summary>
	''' Key number passed to the engine. key0 is the only index that KBtoVar decodes. Insert and
	''' update accept NoCurrencyChange (-1), and their Key_nr &gt;= 0 test then skips reading the
	''' key buffer.
	''' </summary>
	Public Enum KeyName
		NoCurrencyChange = -1
		key0 = 0
	End Enum
	''' <summary>
	''' The open call carries the open mode in its key-number argument. Normal is 0 and every other
	''' mode is negative.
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
	''' Holds the last key value decoded from an engine key buffer. KBtoVar writes it after
	''' successful keyed operations; step, direct and percentage reads leave it alone.
	''' </summary>
	Public Class KeysStruct
		Private idx00_key0_priv As New PrimaryKeySegment
		Public Property idx00_key0 As PrimaryKeySegment
			Get
				Return idx00_key0_priv
			End Get
			Set(value As PrimaryKeySegment)
				idx00_key0_priv = value
			End Set
		End Property
		''' <summary>
		''' Single segment of key 0, using the same three-digit packed layout as Fields.fldwgnr, but
		''' read from the key buffer instead of the record.
		''' </summary>
		Public Class PrimaryKeySegment
			Private WgNumber_priv As Decimal = Convert.ToDecimal(0)
			Public Property WgNumber As Decimal
				Get
					Return WgNumber_priv
				End Get
				Set(value As Decimal)
					WgNumber_priv = value
				End Set
			End Property
		End Class
	End Class
	Private pvKeys As New KeysStruct
	''' <summary>
	''' When True, DBtoStruct trims each text column as it reads it. StructtoDB always pads back to
	''' full width, so trimming only affects what callers see.
	''' </summary>
	Private pvTrimStrings As Boolean = False
	Private pvFields As New FieldsClass
	''' <summary>
	''' Source records for btrInsertExtended, whose buffer size follows this array's length. The
	''' array stays Nothing until a caller assigns Fields_ext.
	''' </summary>
	Private pvFieldsExtr() As FieldsClass
	''' <summary>
	''' Marshaling image of the current record. StructtoDB overwrites its members before each write,
	''' and DBtoStruct replaces it on each successful read.
	''' </summary>
	Private pvFieldsIntern As FieldsClass_priv
	Private pvStatExt As Globals.StatExtended
	Private pvStatInfo As Globals.StatInfo
	''' <summary>
	''' A lock bias is added to the operation code instead of being passed separately. For example,
	''' a get-next (6) with Single_No_Wait_Record_Lock becomes 200 + 6 = 206, and NoRecordLock adds
	''' nothing.
	''' </summary>
	Public Enum RecordLocks
		NoRecordLock = 0
		Single_Wait_Record_Lock = 100
		Single_No_Wait_Record_Lock = 200
		Multiple_Wait_Record_Lock = 300
		Multiple_No_Wait_Record_Lock = 400
	End Enum

	''' <summary>
	''' Passed as the key-number argument of the unlock call, giving the values 0, -1 and -2.
	''' </summary>
	Public Enum Unlock
		SingleRecordLock = 0
		OneRecordFromMultipleRecordLock = -1
		AllMultipleRecordLocks = -2
	End Enum

	''' <summary>
	''' Every constructor ends by calling initi, so a write issued before any read still finds sized
	''' packed arrays.
	''' </summary>
	Public Sub New()
		pvFieldsIntern.initi()
	End Sub
	Public Sub New(ByVal Trim_Strings As Boolean)
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub
	''' <summary>
	''' Keeps the default file name and changes its folder through IO.Path.Combine; a DataPath of
	''' "D:\data" yields "D:\data\" followed by that file name.
	''' </summary>
	Public Sub New(ByVal DataPath As String)
		pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
		pvFieldsIntern.initi()
	End Sub
	Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
		pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub

	''' <summary>
	''' The column properties on this class only forward to the current pvFields object. After
	''' Fields is replaced they read and write the new object, and change events come from that
	''' FieldsClass.
	''' </summary>
	Public Property fldwgnr As Decimal
		Get
			Return pvFields.fldwgnr
		End Get
		Set(value As Decimal)
			pvFields.fldwgnr = value
		End Set
	End Property
	Public Property fldwgbez As String
		Get
			Return pvFields.fldwgbez
		End Get
		Set(value As String)
			pvFields.fldwgbez = value
		End Set
	End Property
	Public Property fldwgmwkz As Decimal
		Get
			Return pvFields.fldwgmwkz
		End Get
		Set(value As Decimal)
			pvFields.fldwgmwkz = value
		End Set
	End Property
	Public Property fldwgkonto As String
		Get
			Return pvFields.fldwgkonto
		End Get
		Set(value As String)
			pvFields.fldwgkonto = value
		End Set
	End Property
	Public Property fldwgrabattartikel As Decimal
		Get
			Return pvFields.fldwgrabattartikel
		End Get
		Set(value As Decimal)
			pvFields.fldwgrabattartikel = value
		End Set
	End Property
	Public Property fldwgaufschlagartikel As Decimal
		Get
			Return pvFields.fldwgaufschlagartikel
		End Get
		Set(value As Decimal)
			pvFields.fldwgaufschlagartikel = value
		End Set
	End Property
	Public Property fldwgsammelbegriff As String
		Get
			Return pvFields.fldwgsammelbegriff
		End Get
		Set(value As String)
			pvFields.fldwgsammelbegriff = value
		End Set
	End Property
	Public Property fldwgnichtanzeigen As Decimal
		Get
			Return pvFields.fldwgnichtanzeigen
		End Get
		Set(value As Decimal)
			pvFields.fldwgnichtanzeigen = value
		End Set
	End Property
	Public Property fldwgexportmarketing As Decimal
		Get
			Return pvFields.fldwgexportmarketing
		End Get
		Set(value As Decimal)
			pvFields.fldwgexportmarketing = value
		End Set
	End Property
	Public Property fldfiller1 As String
		Get
			Return pvFields.fldfiller1
		End Get
		Set(value As String)
			pvFields.fldfiller1 = value
		End Set
	End Property
	''' <summary>
	''' Full path, including the file name, that btrOpen sends to the engine. No other method reads
	''' it, so changing it after a successful open does not affect the file already open in pvPB.
	''' </summary>
	Public Property DataPath As String
		Get
			Return pvDataPath
		End Get
		Set(value As String)
			pvDataPath = value
		End Set
	End Property
	''' <summary>
	''' Owner name sent by btrOpen. An empty or whitespace-only value opens the file without an
	''' owner.
	''' </summary>
	Public Property Owner As String
		Get
			Return pvOwnerName
		End Get
		Set(value As String)
			pvOwnerName = value
		End Set
	End Property
	''' <summary>
	''' Directory string sent by btrSetDirectory and overwritten by a successful btrGetDirectory.
	''' </summary>
	Public Property Directory As String
		Get
			Return pvDirectory
		End Get
		Set(value As String)
			pvDirectory = value
		End Set
	End Property
	''' <summary>
	''' The setter replaces the object that KBtoVar writes into, so a caller holding the old
	''' KeysStruct stops seeing updates.
	''' </summary>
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
		Set(value As Boolean)
			pvTrimStrings = value
		End Set
	End Property
	''' <summary>
	''' Replacing Fields changes which object StructtoDB encodes and DBtoStruct fills.
	''' </summary>
	Public Property Fields As FieldsClass
		Get
			Return pvFields
		End Get
		Set(value As FieldsClass)
			pvFields = value
		End Set
	End Property
	''' <summary>
	''' Must be assigned before btrInsertExtended, which reads its Length to size the buffer.
	''' </summary>
	Public Property Fields_ext As FieldsClass()
		Get
			Return pvFieldsExtr
		End Get
		Set(value As FieldsClass())
			pvFieldsExtr = value
		End Set
	End Property

	''' <summary>
	''' This class only writes AmountInserted, and only in btrInsertExtended.
	''' </summary>
	Public ReadOnly Property ExtendedStatInfo As Globals.StatExtended
		Get
			Return pvStatExt
		End Get
	End Property
	''' <summary>
	''' Filled by btrGetStat on status 0. Earlier values remain after a failed call.
	''' </summary>
	Public ReadOnly Property StatInformation As Globals.StatInfo
		Get
			Return pvStatInfo
		End Get
	End Property

	''' <summary>
	''' Decodes the key buffer into Keys for key 0 only; other key numbers leave Keys unchanged. The
	''' key uses the two-byte packed layout of WgNumberBytes. The high nibble of byte 1 is the last
	''' digit, byte 0 holds the two leading digits, and the low nibble of byte 1 is the sign.
	''' </summary>
	Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)
		If pKey = 0 Then
			Dim ix5 As Integer, sBld As New Text.StringBuilder(2), i%, nteg%
			' Worked example with byte 0 = 18 and byte 1 = 60: 60 And 240 = 48, shifted right by 4
			' gives 3, so the string starts as "3".
			nteg = (Cmmn_ReadByte(pPtr4, 1) And 240) >> 4
			sBld.Insert(0, nteg)
			' The range 2 To 2 runs once and reads byte 2 - 2 = 0. Inserting at position 0 builds
			' the digit string from the right, low nibble first: byte 18 adds 2 and then 1, giving
			' "123".
			For i = 2 To 2
				ix5 = System.Runtime.InteropServices.Marshal.ReadByte(pPtr4, 2 - i)
				nteg = ix5 And 15
				sBld.Insert(0, nteg)
				nteg = (ix5 And 240) >> 4
				sBld.Insert(0, nteg)
			Next
			pvKeys.idx00_key0.WgNumber = Decimal.Parse(sBld.ToString)
			' Only a sign nibble of 13 negates the value. A value of 12, or any other value, is
			' read as positive; in the example, 60 And 15 = 12, so the key stays 123.
			nteg = (Cmmn_ReadByte(pPtr4, 1)) And 15
			If nteg = 13 Then pvKeys.idx00_key0.WgNumber = Decimal.Negate(pvKeys.idx00_key0.WgNumber)
		End If
	End Sub

	''' <summary>
	''' Marshals the data buffer into pvFieldsIntern and then decodes each column into pvFields in
	''' layout order. Every assignment goes through a FieldsClass setter, so PropertyChanged fires
	''' only for columns whose value differs from the previous record.
	''' </summary>
	Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
		' PtrToStructure reads exactly the 100 bytes of the layout. Every caller allocates a
		' 100-byte data buffer for this.
		pvFieldsIntern = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
		Dim ix5 As Integer, sBld As New Text.StringBuilder(2), i%, nteg%
		' Same three-digit decoding as KBtoVar. For example, -5 is stored as bytes 0 and 93: the
		' high nibble of 93 gives 5, and byte 0 adds "00", producing "005". Decimal.Parse reads
		' that as 5, and the value is negated because 93 And 15 = 13.
		nteg = ((pvFieldsIntern.WgNumberBytes(1) And 240) >> 4)
		sBld.Insert(0, nteg)
		For i = 2 To 2
			ix5 = pvFieldsIntern.WgNumberBytes(2 - i)
			nteg = ix5 And 15
			sBld.Insert(0, nteg)
			nteg = (ix5 And 240) >> 4
			sBld.Insert(0, nteg)
		Next
		pvFields.fldwgnr = Decimal.Parse(sBld.ToString)
		nteg = (pvFieldsIntern.WgNumberBytes(1)) And 15
		If nteg = 13 Then pvFields.fldwgnr = Decimal.Negate(pvFields.fldwgnr)
		' Text columns are copied at their full fixed width. Without TrimStrings, the padding
		' spaces stay in the property value.
		Dim wgm001 As Char() = pvFieldsIntern.WgBezChars
		' Trim removes leading whitespace as well as trailing whitespace.
		If pvTrimStrings Then pvFields.fldwgbez = New String(wgm001).Trim Else pvFields.fldwgbez = New String(wgm001)
		sBld = New Text.StringBuilder(1)
		' One-byte columns hold a single digit in the high nibble and the sign in the low nibble.
		' The loop range 2 To 1 is empty, so the digit string is just that one digit. For example,
		' byte 124 gives (124 And 240) >> 4 = 7 with sign nibble 12, so fldwgmwkz becomes 7.
		nteg = ((pvFieldsIntern.WgMwkzBytes(0) And 240) >> 4)
		sBld.Insert(0, nteg)
		For i = 2 To 1
			ix5 = pvFieldsIntern.WgMwkzBytes(1 - i)
			nteg = ix5 And 15
			sBld.Insert(0, nteg)
			nteg = (ix5 And 240) >> 4
			sBld.Insert(0, nteg)
		Next
		pvFields.fldwgmwkz = Decimal.Parse(sBld.ToString)
		nteg = (pvFieldsIntern.WgMwkzBytes(0)) And 15
		If nteg = 13 Then pvFields.fldwgmwkz = Decimal.Negate(pvFields.fldwgmwkz)
		Dim wgm027 As Char() = pvFieldsIntern.WgKontoChars
		If pvTrimStrings Then pvFields.fldwgkonto = New String(wgm027).Trim Else pvFields.fldwgkonto = New String(wgm027)
		sBld = New Text.StringBuilder(3)
		' Three-byte columns carry five digits. The high nibble of byte 2 is the last digit, and
		' the loop range 2 To 3 reads byte 1 and then byte 0, two digits each. For example, bytes
		' 1, 35 and 76 give "4", then "234", then "01234", so the value is 1234, positive because
		' 76 And 15 = 12.
		nteg = ((pvFieldsIntern.WgRabattBytes(2) And 240) >> 4)
		sBld.Insert(0, nteg)
		For i = 2 To 3
			ix5 = pvFieldsIntern.WgRabattBytes(3 - i)
			nteg = ix5 And 15
			sBld.Insert(0, nteg)
			nteg = (ix5 And 240) >> 4
			sBld.Insert(0, nteg)
		Next
		pvFields.fldwgrabattartikel = Decimal.Parse(sBld.ToString)
		nteg = (pvFieldsIntern.WgRabattBytes(2)) And 15
		If nteg = 13 Then pvFields.fldwgrabattartikel = Decimal.Negate(pvFields.fldwgrabattartikel)
		sBld = New Text.StringBuilder(3)
		nteg = ((pvFieldsIntern.WgAufschlagBytes(2) And 240) >> 4)
		sBld.Insert(0, nteg)
		For i = 2 To 3
			ix5 = pvFieldsIntern.WgAufschlagBytes(3 - i)
			nteg = ix5 And 15
			sBld.Insert(0, nteg)
			nteg = (ix5 And 240) >> 4
			sBld.Insert(0, nteg)
		Next
		pvFields.fldwgaufschlagartikel = Decimal.Parse(sBld.ToString)
		nteg = (pvFieldsIntern.WgAufschlagBytes(2)) And 15
		If nteg = 13 Then pvFields.fldwgaufschlagartikel = Decimal.Negate(pvFields.fldwgaufschlagartikel)
		Dim wgm044 As Char() = pvFieldsIntern.WgSammelChars
		If pvTrimStrings Then pvFields.fldwgsammelbegriff = New String(wgm044).Trim Else pvFields.fldwgsammelbegriff = New String(wgm044)
		sBld = New Text.StringBuilder(1)
		nteg = ((pvFieldsIntern.WgNichtanzeigenBytes(0) And 240) >> 4)
		sBld.Insert(0, nteg)
		For i = 2 To 1
			ix5 = pvFieldsIntern.WgNichtanzeigenBytes(1 - i)
			nteg = ix5 And 15
			sBld.Insert(0, nteg)
			nteg = (ix5 And 240) >> 4
			sBld.Insert(0, nteg)
		Next
		pvFields.fldwgnichtanzeigen = Decimal.Parse(sBld.ToString)
		nteg = (pvFieldsIntern.WgNichtanzeigenBytes(0)) And 15
		If nteg = 13 Then pvFields.fldwgnichtanzeigen = Decimal.Negate(pvFields.fldwgnichtanzeigen)
		sBld = New Text.StringBuilder(1)
		nteg = ((pvFieldsIntern.WgExportBytes(0) And 240) >> 4)
		sBld.Insert(0, nteg)
		For i = 2 To 1
			ix5 = pvFieldsIntern.WgExportBytes(1 - i)
			nteg = ix5 And 15
			sBld.Insert(0, nteg)
			nteg = (ix5 And 240) >> 4
			sBld.Insert(0, nteg)
		Next
		pvFields.fldwgexportmarketing = Decimal.Parse(sBld.ToString)
		nteg = (pvFieldsIntern.WgExportBytes(0)) And 15
		If nteg = 13 Then pvFields.fldwgexportmarketing = Decimal.Negate(pvFields.fldwgexportmarketing)
		Dim wgm054 As Char() = pvFieldsIntern.Filler1Chars
		If pvTrimStrings Then pvFields.fldfiller1 = New String(wgm054).Trim Else pvFields.fldfiller1 = New String(wgm054)
	End Sub
	''' <summary>
	''' Encodes pvFields into pvFieldsIntern and marshals the result into the caller's buffer, which
	''' must hold the 100-byte layout. Each packed column follows the same steps. The value is
	''' formatted with no decimal places and its sign nibble is set. Non-digits are removed, and the
	''' last digit goes into the high nibble of the last byte. Earlier bytes are then filled two
	''' digits at a time from the right, a leftover single digit is placed, and the untouched
	''' leading bytes are zeroed.
	''' </summary>
	Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
		Dim idx1%, idx2%

		' Example 123: the string is "123" with sign 12, so byte 1 = 12 + 3 * 16 = 60. The loop
		' then takes "2" and "1" to give byte 0 = 2 + 1 * 16 = 18, which leaves idx1 and idx2 at
		' -1 with nothing left to zero.
		Dim acN2$ = pvFields.fldwgnr.ToString("F0")
		Dim acN10% = 0, acN12% = 0, acN13% = 0
		' Chars(0) always exists because "F0" formatting produces at least one digit. Any
		' fractional part is gone at this point, since "F0" prints no decimals.
		If acN2.Chars(0) = "-" Then acN10 = 13 Else acN10 = 12
		' Walks backwards so that Remove does not shift characters still to be visited. Afterwards
		' only digits remain, and the sign lives in acN10 alone.
		For idx1 = acN2.Length - 1 To 0 Step -1
			If Not (Cmmn_IsDigit(acN2.Chars(idx1))) Then acN2 = acN2.Remove(idx1, 1)
		Next
		' idx2 is the next byte to fill, moving toward byte 0. It starts one below the index of
		' the last byte, which the sign step fills.
		idx2 = 0
		acN13 = Cmmn_ChrToInt(acN2.Chars(acN2.Length - 1))
		pvFieldsIntern.WgNumberBytes(1) = CByte(acN10 + acN13 * 16)

		' idx1 starts at the second-to-last digit. Each pass puts digit idx1 in the low nibble and
		' digit idx1 - 1 in the high nibble, then moves one byte left. The loop stops when fewer
		' than two digits remain or no bytes are left.
		idx1 = acN2.Length - 2
		Do While idx1 > 0 And idx2 >= 0
			acN12 = Cmmn_ChrToInt(acN2.Chars(idx1))
			acN13 = Cmmn_ChrToInt(acN2.Chars(idx1 - 1))
			pvFieldsIntern.WgNumberBytes(idx2) = CByte(acN12 + acN13 * 16)
			idx2 = idx2 - 1
			idx1 = idx1 - 2
		Loop

		' An odd digit count leaves one digit at index 0, which is stored alone in the low nibble;
		' 12 gives byte 1 = 2 * 16 + 12 = 44 and byte 0 = 1. If the bytes run out first, the
		' leading digits are not written, so 1234 keeps only 234 in this column.
		If idx1 >= 0 And idx2 >= 0 Then
			pvFieldsIntern.WgNumberBytes(idx2) = CByte(Cmmn_ChrToInt(acN2.Chars(idx1)))
			idx2 = idx2 - 1
		End If
		' Zeroes the bytes the value did not reach, so short numbers get leading zero digits. For
		' example, 5 gives byte 0 = 0 and byte 1 = 5 * 16 + 12 = 92.
		For idx2 = idx2 To 0 Step -1
			pvFieldsIntern.WgNumberBytes(idx2) = 0
		Next

		' Each z_ byte is written as 0 just before its column.
		pvFieldsIntern.z_002_wgbez_nullable = CByte(0)
		' PadRight widens shorter text with spaces to the 20 characters the layout declares.
		pvFieldsIntern.WgBezChars = pvFields.fldwgbez.PadRight(20).ToCharArray

		pvFieldsIntern.z_023_wgmwkz_nullable = CByte(0)
		acN2 = pvFields.fldwgmwkz.ToString("F0")
		If acN2.Chars(0) = "-" Then acN10 = 13 Else acN10 = 12
		For idx1 = acN2.Length - 1 To 0 Step -1
			If Not (Cmmn_IsDigit(acN2.Chars(idx1))) Then acN2 = acN2.Remove(idx1, 1)
		Next
		' One-byte columns start idx2 at -1, so the pair loop and the leftover step do nothing and
		' only the last digit is stored. For example, 7 becomes 12 + 7 * 16 = 124, and 15 keeps
		' only the 5.
		idx2 = -1
		acN13 = Cmmn_ChrToInt(acN2.Chars(acN2.Length - 1))
		pvFieldsIntern.WgMwkzBytes(0) = CByte(acN10 + acN13 * 16)

		idx1 = acN2.Length - 2
		Do While idx1 > 0 And idx2 >= 0
			acN12 = Cmmn_ChrToInt(acN2.Chars(idx1))
			acN13 = Cmmn_ChrToInt(acN2.Chars(idx1 - 1))
			pvFieldsIntern.WgMwkzBytes(idx2) = CByte(acN12 + acN13 * 16)
			idx2 = idx2 - 1
			idx1 = idx1 - 2
		Loop

		If idx1 >= 0 And idx2 >= 0 Then
			pvFieldsIntern.WgMwkzBytes(idx2) = CByte(Cmmn_ChrToInt(acN2.Chars(idx1)))
			idx2 = idx2 - 1
		End If
		For idx2 = idx2 To 0 Step -1
			pvFieldsIntern.WgMwkzBytes(idx2) = 0
		Next

		pvFieldsIntern.z_025_wgkonto_nullable = CByte(0)
		pvFieldsIntern.WgKontoChars = pvFields.fldwgkonto.PadRight(9).ToCharArray

		pvFieldsIntern.z_035_wgrabattartikel_nullable = CByte(0)
		acN2 = pvFields.fldwgrabattartikel.ToString("F0")
		If acN2.Chars(0) = "-" Then acN10 = 13 Else acN10 = 12
		For idx1 = acN2.Length - 1 To 0 Step -1
			If Not (Cmmn_IsDigit(acN2.Chars(idx1))) Then acN2 = acN2.Remove(idx1, 1)
		Next
		' Three-byte columns start idx2 at byte 1, which leaves room for five digits. Encoding
		' 1234 gives byte 2 = 76, the loop then writes byte 1 = 3 + 2 * 16 = 35, and the leftover
		' step writes byte 0 = 1. These are the same bytes decoded in the DBtoStruct example.
		idx2 = 1
		acN13 = Cmmn_ChrToInt(acN2.Chars(acN2.Length - 1))
		pvFieldsIntern.WgRabattBytes(2) = CByte(acN10 + acN13 * 16)

		idx1 = acN2.Length - 2
		Do While idx1 > 0 And idx2 >= 0
			acN12 = Cmmn_ChrToInt(acN2.Chars(idx1))
			acN13 = Cmmn_ChrToInt(acN2.Chars(idx1 - 1))
			pvFieldsIntern.WgRabattBytes(idx2) = CByte(acN12 + acN13 * 16)
			idx2 = idx2 - 1
			idx1 = idx1 - 2
		Loop

		If idx1 >= 0 And idx2 >= 0 Then
			pvFieldsIntern.WgRabattBytes(idx2) = CByte(Cmmn_ChrToInt(acN2.Chars(idx1)))
			idx2 = idx2 - 1
		End If
		For idx2 = idx2 To 0 Step -1
			pvFieldsIntern.WgRabattBytes(idx2) = 0
		Next

		pvFieldsIntern.z_039_wgaufschlagartikel_nullable = CByte(0)
		acN2 = pvFields.fldwgaufschlagartikel.ToString("F0")
		If acN2.Chars(0) = "-" Then acN10 = 13 Else acN10 = 12
		For idx1 = acN2.Length - 1 To 0 Step -1
			If Not (Cmmn_IsDigit(acN2.Chars(idx1))) Then acN2 = acN2.Remove(idx1, 1)
		Next
		idx2 = 1
		acN13 = Cmmn_ChrToInt(acN2.Chars(acN2.Length - 1))
		pvFieldsIntern.WgAufschlagBytes(2) = CByte(acN10 + acN13 * 16)

		idx1 = acN2.Length - 2
		Do While idx1 > 0 And idx2 >= 0
			acN12 = Cmmn_ChrToInt(acN2.Chars(idx1))
			acN13 = Cmmn_ChrToInt(acN2.Chars(idx1 - 1))
			pvFieldsIntern.WgAufschlagBytes(idx2) = CByte(acN12 + acN13 * 16)
			idx2 = idx2 - 1
			idx1 = idx1 - 2
		Loop

		If idx1 >= 0 And idx2 >= 0 Then
			pvFieldsIntern.WgAufschlagBytes(idx2) = CByte(Cmmn_ChrToInt(acN2.Chars(idx1)))
			idx2 = idx2 - 1
		End If
		For idx2 = idx2 To 0 Step -1
			pvFieldsIntern.WgAufschlagBytes(idx2) = 0
		Next

		pvFieldsIntern.z_043_wgsammelbegriff_nullable = CByte(0)
		pvFieldsIntern.WgSammelChars = pvFields.fldwgsammelbegriff.PadRight(5).ToCharArray

		pvFieldsIntern.z_049_wgnichtanzeigen_nullable = CByte(0)
		acN2 = pvFields.fldwgnichtanzeigen.ToString("F0")
		If acN2.Chars(0) = "-" Then acN10 = 13 Else acN10 = 12
		For idx1 = acN2.Length - 1 To 0 Step -1
			If Not (Cmmn_IsDigit(acN2.Chars(idx1))) Then acN2 = acN2.Remove(idx1, 1)
		Next
		idx2 = -1
		acN13 = Cmmn_ChrToInt(acN2.Chars(acN2.Length - 1))
		pvFieldsIntern.WgNichtanzeigenBytes(0) = CByte(acN10 + acN13 * 16)

		idx1 = acN2.Length - 2
		Do While idx1 > 0 And idx2 >= 0
			acN12 = Cmmn_ChrToInt(acN2.Chars(idx1))
			acN13 = Cmmn_ChrToInt(acN2.Chars(idx1 - 1))
			pvFieldsIntern.WgNichtanzeigenBytes(idx2) = CByte(acN12 + acN13 * 16)
			idx2 = idx2 - 1
			idx1 = idx1 - 2
		Loop

		If idx1 >= 0 And idx2 >= 0 Then
			pvFieldsIntern.WgNichtanzeigenBytes(idx2) = CByte(Cmmn_ChrToInt(acN2.Chars(idx1)))
			idx2 = idx2 - 1
		End If
		For idx2 = idx2 To 0 Step -1
			pvFieldsIntern.WgNichtanzeigenBytes(idx2) = 0
		Next

		pvFieldsIntern.z_051_wgexportmarketing_nullable = CByte(0)
		acN2 = pvFields.fldwgexportmarketing.ToString("F0")
		If acN2.Chars(0) = "-" Then acN10 = 13 Else acN10 = 12
		For idx1 = acN2.Length - 1 To 0 Step -1
			If Not (Cmmn_IsDigit(acN2.Chars(idx1))) Then acN2 = acN2.Remove(idx1, 1)
		Next
		idx2 = -1
		acN13 = Cmmn_ChrToInt(acN2.Chars(acN2.Length - 1))
		pvFieldsIntern.WgExportBytes(0) = CByte(acN10 + acN13 * 16)

		idx1 = acN2.Length - 2
		Do While idx1 > 0 And idx2 >= 0
			acN12 = Cmmn_ChrToInt(acN2.Chars(idx1))
			acN13 = Cmmn_ChrToInt(acN2.Chars(idx1 - 1))
			pvFieldsIntern.WgExportBytes(idx2) = CByte(acN12 + acN13 * 16)
			idx2 = idx2 - 1
			idx1 = idx1 - 2
		Loop

		If idx1 >= 0 And idx2 >= 0 Then
			pvFieldsIntern.WgExportBytes(idx2) = CByte(Cmmn_ChrToInt(acN2.Chars(idx1)))
			idx2 = idx2 - 1
		End If
		For idx2 = idx2 To 0 Step -1
			pvFieldsIntern.WgExportBytes(idx2) = 0
		Next

		pvFieldsIntern.z_053_filler1_nullable = CByte(0)
		pvFieldsIntern.Filler1Chars = pvFields.fldfiller1.PadRight(46).ToCharArray
		' Copies the finished 100-byte image into the buffer that the caller then sends to the
		' engine as the record.
		System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
	End Sub

	''' <summary>
	''' Opens pvDataPath by sending the name as a zero-terminated string in the key-buffer slot,
	''' with length 255 and the open mode as key number. The owner name, if any, goes in the
	''' data-buffer slot. Both unmanaged copies are freed after the engine returns, whatever the
	''' status.
	''' </summary>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Int16
		Dim pNam As String = pvDataPath & Cmmn_GetChar(32)
		' Encoded byte count of the path plus its appended space, plus one more byte. For a
		' 10-byte path, the path with its space is 11 bytes, so lblNam = 12.
		Dim lblNam As Int16 = System.Text.Encoding.Default.GetByteCount(pNam) + 1
		Dim ptrNam As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lblNam)
		Dim plOwn As Int16
		Dim pOwn As IntPtr
		' A blank owner is sent as a zero pointer with length 0 and nothing is allocated. The
		' later plOwn > 0 test relies on this to skip FreeHGlobal.
		If pvOwnerName.Trim.Length = 0 Then
			plOwn = 0 : pOwn = IntPtr.Zero
		Else
			' The length counts characters plus one for the terminator, and the copy takes that
			' many encoded bytes. The owner name therefore has to encode to one byte per
			' character.
			plOwn = pvOwnerName.Length + 1
			pOwn = System.Runtime.InteropServices.Marshal.AllocHGlobal(plOwn)
			System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwn, plOwn - 1)
			Cmmn_WriteByte(pOwn, plOwn - 1, CByte(0))
		End If
		' Copies lblNam - 1 bytes, which are the path and its trailing space.
		System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pNam), 0, ptrNam, lblNam - 1)
		' Writes the terminator at lblNam - 2, the position of the appended space. With the
		' 10-byte path, bytes 0 to 9 hold the path and byte 10 becomes 0.
		Cmmn_WriteByte(ptrNam, lblNam - 2, CByte(0))
		' Operation 0, routed through the client-id entry point.
		btrOpen = BTRCALLID(0, pvPB, pOwn, plOwn, ptrNam, 255, CShort(Mode), ClientId)
		If plOwn > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwn)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrNam)
	End Function
	''' <summary>
	''' Same steps as the overload above, but through BTRCALL without a client id. The other paired
	''' overloads in this class differ in the same way.
	''' </summary>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
		Dim pNam As String = pvDataPath & Cmmn_GetChar(32)
		Dim lblNam As Int16 = System.Text.Encoding.Default.GetByteCount(pNam) + 1
		Dim ptrNam As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lblNam)
		Dim plOwn As Int16
		Dim pOwn As IntPtr
		If pvOwnerName.Trim.Length = 0 Then
			plOwn = 0 : pOwn = IntPtr.Zero
		Else
			plOwn = pvOwnerName.Length + 1
			pOwn = System.Runtime.InteropServices.Marshal.AllocHGlobal(plOwn)
			System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwn, plOwn - 1)
			Cmmn_WriteByte(pOwn, plOwn - 1, CByte(0))
		End If
		System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pNam), 0, ptrNam, lblNam - 1)
		Cmmn_WriteByte(ptrNam, lblNam - 2, CByte(0))
		btrOpen = BTRCALL(0, pvPB, pOwn, plOwn, ptrNam, 255, CShort(Mode))
		If plOwn > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwn)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrNam)
	End Function
	''' <summary>
	''' Operation 1 uses only the position block; the data and key buffers are passed as Nothing
	''' with zero lengths.
	''' </summary>
	Public Overridable Function btrClose(ByVal ClientId As Byte()) As Int16
		btrClose = BTRCALLID(1, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)
	End Function
	Public Overridable Function btrClose() As Int16
		btrClose = BTRCALL(1, pvPB, Nothing, 0, Nothing, 0, 0)
	End Function
	''' <summary>
	''' Encodes Fields into a new 100-byte buffer and sends it with operation 2. On status 0 with a
	''' real key number, the key buffer filled by the engine is decoded into Keys.
	''' </summary>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		' Try/Finally frees both unmanaged buffers even if StructtoDB or the engine call throws.
		Try
			StructtoDB(ptrDta)
			btrInsert = BTRCALLID(2, pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
			' With NoCurrencyChange (-1), the Key_nr >= 0 test skips KBtoVar and Keys keeps its
			' previous value.
			If Key_nr >= 0 AndAlso btrInsert = 0 Then KBtoVar(ptrKbf, Key_nr)
		Finally
			System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
			System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
		End Try
	End Function
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		Try
			StructtoDB(ptrDta)
			btrInsert = BTRCALL(2, pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
			If Key_nr >= 0 AndAlso btrInsert = 0 Then KBtoVar(ptrKbf, Key_nr)
		Finally
			System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
			System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
		End Try
	End Function
	''' <summary>
	''' Operation 3 sends the encoded Fields for the record the position block currently identifies.
	''' Buffer handling and the key read-back mirror btrInsert.
	''' </summary>
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		Try
			StructtoDB(ptrDta)
			btrUpdate = BTRCALLID(3, pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
			If Key_nr >= 0 AndAlso btrUpdate = 0 Then KBtoVar(ptrKbf, Key_nr)
		Finally
			System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
			System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
		End Try
	End Function
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		Try
			StructtoDB(ptrDta)
			btrUpdate = BTRCALL(3, pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
			If Key_nr >= 0 AndAlso btrUpdate = 0 Then KBtoVar(ptrKbf, Key_nr)
		Finally
			System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
			System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
		End Try
	End Function
	''' <summary>
	''' Operation 4 sends no record and no key, and acts through the position block alone.
	''' </summary>
	Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Int16
		btrDelete = BTRCALLID(4, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)
	End Function
	Public Overridable Function btrDelete() As Int16
		btrDelete = BTRCALL(4, pvPB, Nothing, 0, Nothing, 0, 0)
	End Function
	''' <summary>
	''' Overloads without a lock delegate with NoRecordLock, which adds 0 to the operation code.
	''' </summary>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
		btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Allocates a 100-byte data buffer and a 255-byte key buffer and passes the key buffer to
	''' VartoKB. It then runs operation 5 plus the lock bias. On status 0 the record is decoded into
	''' Fields and the key buffer into Keys; otherwise both are left alone. Both buffers are freed
	''' before returning.
	''' </summary>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		' Example: Single_Wait_Record_Lock gives 100 + 5 = 105 as the operation code.
		btrGetEqual = BTRCALLID(CShort(Lock_Bias + 5), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrGetEqual = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetEqual = BTRCALL(CShort(Lock_Bias + 5), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrGetEqual = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Same steps as btrGetEqual with operation 6. VartoKB rebuilds the key buffer on every call
	''' rather than carrying over the previous one.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetNext = BTRCALLID(CShort(Lock_Bias + 6), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrGetNext = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetNext = BTRCALL(CShort(Lock_Bias + 6), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrGetNext = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
		btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Lets the caller keep one key buffer across calls. When KeyBuffer is IntPtr.Zero, a 255-byte
	''' buffer is allocated, passed through VartoKB and handed back through KeyBuffer. Later calls
	''' pass that buffer unchanged, so whatever the engine last wrote into it is sent again. This
	''' method never frees KeyBuffer, so the caller must release it with Marshal.FreeHGlobal. These
	''' overloads do not update Keys.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			btrGetNext = BTRCALLID(CShort(Lock_Bias + 6), pvPB, ptrDta, plDta, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
			If btrGetNext = 0 Then DBtoStruct(ptrDta, plDta)
		Else
			' Reuses the caller's buffer as it stands, without running VartoKB.
			btrGetNext = BTRCALLID(CShort(Lock_Bias + 6), pvPB, ptrDta, plDta, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
			If btrGetNext = 0 Then DBtoStruct(ptrDta, plDta)
		End If
		' Only the data buffer is freed here; KeyBuffer stays with the caller.
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			btrGetNext = BTRCALL(CShort(Lock_Bias + 6), pvPB, ptrDta, plDta, KeyBuffer, pbKBL, CShort(Key_nr))
			If btrGetNext = 0 Then DBtoStruct(ptrDta, plDta)
		Else
			btrGetNext = BTRCALL(CShort(Lock_Bias + 6), pvPB, ptrDta, plDta, KeyBuffer, pbKBL, CShort(Key_nr))
			If btrGetNext = 0 Then DBtoStruct(ptrDta, plDta)
		End If
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
		btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
		btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 7 plus lock bias, with the same buffer handling and read-back as btrGetNext.
	''' </summary>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetPrevious = BTRCALLID(CShort(Lock_Bias + 7), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrGetPrevious = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetPrevious = BTRCALL(CShort(Lock_Bias + 7), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrGetPrevious = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetPrevious(Key_nr As KeyName) As Int16
		Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Caller-owned key buffer variant, following the same ownership rules as the KeyBuffer
	''' overloads of btrGetNext.
	''' </summary>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			btrGetPrevious = BTRCALLID(CShort(Lock_Bias + 7), pvPB, ptrDta, plDta, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
			If btrGetPrevious = 0 Then DBtoStruct(ptrDta, plDta)
		Else
			btrGetPrevious = BTRCALLID(CShort(Lock_Bias + 7), pvPB, ptrDta, plDta, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
			If btrGetPrevious = 0 Then DBtoStruct(ptrDta, plDta)
		End If
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
			VartoKB(KeyBuffer, Key_nr)
			btrGetPrevious = BTRCALL(CShort(Lock_Bias + 7), pvPB, ptrDta, plDta, KeyBuffer, pbKBL, CShort(Key_nr))
			If btrGetPrevious = 0 Then DBtoStruct(ptrDta, plDta)
		Else
			btrGetPrevious = BTRCALL(CShort(Lock_Bias + 7), pvPB, ptrDta, plDta, KeyBuffer, pbKBL, CShort(Key_nr))
			If btrGetPrevious = 0 Then DBtoStruct(ptrDta, plDta)
		End If
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
		Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
		Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Delegates with NoRecordLock.
	''' </summary>
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
		Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 8 plus lock bias. VartoKB prepares the key buffer before the call, and on status 0
	''' both Fields and Keys are refreshed.
	''' </summary>
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetGreater = BTRCALLID(CShort(Lock_Bias + 8), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrGetGreater = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetGreater = BTRCALL(CShort(Lock_Bias + 8), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrGetGreater = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Delegates with NoRecordLock.
	''' </summary>
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
		Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 9 plus lock bias, with the same buffers and read-back as btrGetGreater.
	''' </summary>
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetGreaterThanOrEqual = BTRCALLID(CShort(Lock_Bias + 9), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrGetGreaterThanOrEqual = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetGreaterThanOrEqual = BTRCALL(CShort(Lock_Bias + 9), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrGetGreaterThanOrEqual = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Delegates with NoRecordLock.
	''' </summary>
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
		Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 10 plus lock bias, with the same buffers and read-back as btrGetGreater.
	''' </summary>
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetLessThan = BTRCALLID(CShort(Lock_Bias + 10), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrGetLessThan = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetLessThan = BTRCALL(CShort(Lock_Bias + 10), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrGetLessThan = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Delegates with NoRecordLock.
	''' </summary>
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
		Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 11 plus lock bias, with the same buffers and read-back as btrGetGreater.
	''' </summary>
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetLessThanOrEqual = BTRCALLID(CShort(Lock_Bias + 11), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrGetLessThanOrEqual = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrGetLessThanOrEqual = BTRCALL(CShort(Lock_Bias + 11), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrGetLessThanOrEqual = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function

	''' <summary>
	''' Delegates with NoRecordLock.
	''' </summary>
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
		Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 12 plus lock bias. Unlike the keyed searches it does not call VartoKB, so the key
	''' buffer is sent as allocated and read back into Keys only on status 0.
	''' </summary>
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		btrGetFirst = BTRCALLID(CShort(Lock_Bias + 12), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrGetFirst = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		btrGetFirst = BTRCALL(CShort(Lock_Bias + 12), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrGetFirst = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Delegates with NoRecordLock.
	''' </summary>
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
		Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 13 plus lock bias, handled like btrGetFirst.
	''' </summary>
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		btrGetLast = BTRCALLID(CShort(Lock_Bias + 13), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrGetLast = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		btrGetLast = BTRCALL(CShort(Lock_Bias + 13), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrGetLast = 0 Then DBtoStruct(ptrDta, plDta) : KBtoVar(ptrKbf, Key_nr)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function

	''' <summary>
	''' Operation 15 with key number -1. It has no client-id overload.
	''' </summary>
	Public Overridable Function btrGetStat() As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		btrGetStat = BTRCALL(15, pvPB, ptrDta, plDta, ptrKbf, pbKBL, -1)
		' On status 0, fixed offsets of the returned buffer are read: an Int16 record length at 0,
		' an Int16 page size at 2, an index-count byte at 4, a version byte at 5 and an Int32
		' record count at 6.
		If btrGetStat = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(ptrDta, 0)
		If btrGetStat = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(ptrDta, 2)
		If btrGetStat = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(ptrDta, 4)
		If btrGetStat = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(ptrDta, 5)
		If btrGetStat = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(ptrDta, 6)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Sends pvDirectory with operation 17 as a zero-terminated string in the key-buffer slot,
	''' without a position block. An empty directory sends a single zero byte.
	''' </summary>
	Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Int16
		' Allocates the encoded byte count plus one for the terminator that is written after the
		' copy.
		Dim ptrDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, ptrDir, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Cmmn_WriteByte(ptrDir, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))
		btrSetDirectory = BTRCALLID(17, Nothing, Nothing, 0, ptrDir, 0, 0, ClientId)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDir)
	End Function
	Public Overridable Function btrSetDirectory() As Int16
		Dim ptrDir As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, ptrDir, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Cmmn_WriteByte(ptrDir, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))
		btrSetDirectory = BTRCALL(17, Nothing, Nothing, 0, ptrDir, 0, 0)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDir)
	End Function
	''' <summary>
	''' Operation 18 with the drive number as key number. The engine writes a zero-terminated path
	''' into the 255-byte buffer.
	''' </summary>
	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId As Byte()) As Int16
		Dim ptrOut As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		btrGetDirectory = BTRCALLID(18, Nothing, Nothing, 0, ptrOut, pbKBL, Disk_Drive_nr, ClientId)
		' PtrToStringAnsi reads up to the first zero byte; Directory changes only on status 0.
		If btrGetDirectory = 0 Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(ptrOut)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrOut)
	End Function
	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
		Dim ptrOut As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		btrGetDirectory = BTRCALL(18, Nothing, Nothing, 0, ptrOut, pbKBL, Disk_Drive_nr)
		If btrGetDirectory = 0 Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(ptrOut)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrOut)
	End Function
	''' <summary>
	''' Operation 22 uses the caller's pointer as a 4-byte data buffer, so Position must point to at
	''' least 4 writable bytes. The result stays in that memory, and this method allocates nothing.
	''' </summary>
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Int16
		btrGetPosition = BTRCALLID(22, pvPB, Position, 4, Nothing, 0, 0, ClientId)
	End Function
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
		btrGetPosition = BTRCALL(22, pvPB, Position, 4, Nothing, 0, 0)
	End Function
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Int16
		Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
		Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Copies the 4-byte position, as filled by btrGetPosition, into the front of the data buffer,
	''' then runs operation 23 plus the lock bias. The same buffer receives the record, which is
	''' decoded into Fields on status 0. Keys is not updated.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		Cmmn_WriteInt32(ptrDta, 0, Cmmn_ReadInt32(Position, 0))
		btrGetDirectRecord = BTRCALLID(CShort(Lock_Bias + 23), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrGetDirectRecord = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		Cmmn_WriteInt32(ptrDta, 0, Cmmn_ReadInt32(Position, 0))
		btrGetDirectRecord = BTRCALL(CShort(Lock_Bias + 23), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrGetDirectRecord = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Delegates with NoRecordLock.
	''' </summary>
	Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Int16
		Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepNext() As Int16
		Return btrStepNext(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 24 plus lock bias passes no key buffer (Nothing, length 0, key 0), so only Fields
	''' can change.
	''' </summary>
	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		btrStepNext = BTRCALLID(CShort(Lock_Bias + 24), pvPB, ptrDta, plDta, Nothing, 0, 0, ClientId)
		If btrStepNext = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		btrStepNext = BTRCALL(CShort(Lock_Bias + 24), pvPB, ptrDta, plDta, Nothing, 0, 0)
		If btrStepNext = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Operation 27 with the Unlock value as key number. A zero pointer is sent with length 0, and
	''' any other pointer is sent as a 4-byte position. For IntPtr, Nothing and IntPtr.Zero are the
	''' same value, so both parts of the condition test the same thing.
	''' </summary>
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Int16
		Dim ln As Int16
		If Position = Nothing OrElse Position = IntPtr.Zero Then ln = 0 Else ln = 4
		btrUnlock = BTRCALLID(27, pvPB, Position, ln, Nothing, 0, CShort(UnlockKey), ClientId)
	End Function
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
		Dim ln As Int16
		If Position = Nothing OrElse Position = IntPtr.Zero Then ln = 0 Else ln = 4
		btrUnlock = BTRCALL(27, pvPB, Position, ln, Nothing, 0, CShort(UnlockKey))
	End Function
	''' <summary>
	''' Operation 30 uses only the position block.
	''' </summary>
	Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Int16
		btrClearOwner = BTRCALLID(30, pvPB, Nothing, 0, Nothing, 0, 0, ClientId)
	End Function
	Public Overridable Function btrClearOwner() As Int16
		btrClearOwner = BTRCALL(30, pvPB, Nothing, 0, Nothing, 0, 0)
	End Function
	''' <summary>
	''' Delegates with NoRecordLock.
	''' </summary>
	Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Int16
		Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepFirst() As Int16
		Return btrStepFirst(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 33 plus lock bias. Like the other step calls, it sends no key buffer and leaves
	''' Keys untouched.
	''' </summary>
	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		btrStepFirst = BTRCALLID(CShort(Lock_Bias + 33), pvPB, ptrDta, plDta, Nothing, 0, 0, ClientId)
		If btrStepFirst = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		btrStepFirst = BTRCALL(CShort(Lock_Bias + 33), pvPB, ptrDta, plDta, Nothing, 0, 0)
		If btrStepFirst = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Delegates with NoRecordLock.
	''' </summary>
	Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Int16
		Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepLast() As Int16
		Return btrStepLast(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 34 plus lock bias, handled like btrStepFirst.
	''' </summary>
	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		btrStepLast = BTRCALLID(CShort(Lock_Bias + 34), pvPB, ptrDta, plDta, Nothing, 0, 0, ClientId)
		If btrStepLast = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		btrStepLast = BTRCALL(CShort(Lock_Bias + 34), pvPB, ptrDta, plDta, Nothing, 0, 0)
		If btrStepLast = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Delegates with NoRecordLock.
	''' </summary>
	Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Int16
		Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrStepPrevious() As Int16
		Return btrStepPrevious(RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Operation 35 plus lock bias, handled like btrStepFirst.
	''' </summary>
	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		btrStepPrevious = BTRCALLID(CShort(Lock_Bias + 35), pvPB, ptrDta, plDta, Nothing, 0, 0, ClientId)
		If btrStepPrevious = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		btrStepPrevious = BTRCALL(CShort(Lock_Bias + 35), pvPB, ptrDta, plDta, Nothing, 0, 0)
		If btrStepPrevious = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Sends every record in Fields_ext in one operation 40 buffer, which VartoDB_ext fills. The
	''' size allows 102 bytes per record plus 2, so three records need 102 * 3 + 2 = 308 bytes.
	''' CShort raises OverflowException above 321 records, because 322 * 102 + 2 = 32846 exceeds
	''' 32767.
	''' </summary>
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = CShort(102 * pvFieldsExtr.Length + 2)
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoDB_ext(ptrDta)
		btrInsertExtended = BTRCALLID(40, pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If Key_nr >= 0 AndAlso btrInsertExtended = 0 Then KBtoVar(ptrKbf, Key_nr)
		' The first Int16 of the buffer is stored as AmountInserted whatever the status. Keys is
		' refreshed only on status 0 with a key number of 0 or more.
		pvStatExt.AmountInserted = Cmmn_ReadInt16(ptrDta, 0)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
		Dim plDta As Int16 = CShort(102 * pvFieldsExtr.Length + 2)
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoDB_ext(ptrDta)
		btrInsertExtended = BTRCALL(40, pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If Key_nr >= 0 AndAlso btrInsertExtended = 0 Then KBtoVar(ptrKbf, Key_nr)
		pvStatExt.AmountInserted = Cmmn_ReadInt16(ptrDta, 0)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Delegates with NoRecordLock.
	''' </summary>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId As Byte()) As Int16
		Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
		Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Writes the Int16 percentage at offset 0 of the data buffer and runs operation 44 plus the
	''' lock bias. The same buffer receives the record, which is decoded into Fields on status 0.
	''' Keys is not updated.
	''' </summary>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		Cmmn_WriteInt16(ptrDta, 0, Percentage)
		btrGetByPercentage = BTRCALLID(CShort(Lock_Bias + 44), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrGetByPercentage = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
		Dim plDta As Int16 = 100
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		Cmmn_WriteInt16(ptrDta, 0, Percentage)
		btrGetByPercentage = BTRCALL(CShort(Lock_Bias + 44), pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrGetByPercentage = 0 Then DBtoStruct(ptrDta, plDta)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	''' <summary>
	''' Operation 45 uses a 4-byte data buffer for the answer and a key buffer prepared by VartoKB.
	''' The Int16 at offset 0 is copied into Percentage only on status 0, so after a failure the
	''' caller's value is unchanged.
	''' </summary>
	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId As Byte()) As Int16
		Dim plDta As Int16 = 4
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrFindPercentage = BTRCALLID(45, pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr), ClientId)
		If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(ptrDta, 0)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
		Dim plDta As Int16 = 4
		Dim ptrDta As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(plDta)
		Dim ptrKbf As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
		VartoKB(ptrKbf, Key_nr)
		btrFindPercentage = BTRCALL(45, pvPB, ptrDta, plDta, ptrKbf, pbKBL, CShort(Key_nr))
		If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(ptrDta, 0)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrKbf)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrDta)
	End Function
End Class

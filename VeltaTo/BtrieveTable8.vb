' Maps one Btrieve file of 60-byte records onto a .NET object. Each record holds two two-byte
' packed-decimal numbers (BCD digits with a trailing sign nibble), a 30-character text and a
' 24-character text, and each text has a one-byte null indicator in front of it. Every public btr
' function allocates unmanaged data and key buffers, calls BTRCALL (or BTRCALLID when a client id
' is given) with a Btrieve operation code plus any lock bias, and frees the buffers it allocated.
' Reads flow engine buffer → DBtoStruct → FieldsClass_priv → Fields, and returned key buffers go
' through KBtoVar into Keys. Writes flow Fields → StructtoDB → data buffer. Every call except the
' two directory calls passes the same 128-byte position block pvPB, so btrOpen has to succeed
' before any record call, and the instance holds one current record in Fields.
Imports lybtrcom.Globals
Imports lybtrcom.Translate
Imports lybtrcom.Func
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.IO

Partial Public Class BtrieveTable8

	''' <summary>
	''' Only prepares the packed-number arrays; DataPath keeps its built-in default until the
	''' DataPath property is set.
	''' </summary>
	Public Sub New()
		' initi sizes the two packed-number arrays so that StructtoDB can write them before any
		' record has been read; without it the first insert or update would index an array that is
		' still Nothing.
		pvFieldsIntern.initi()

	End Sub

	''' <summary>
	''' Sets whether DBtoStruct trims spaces from the two text fields of every record it reads.
	''' </summary>
	Public Sub New(ByVal Trim_Strings As Boolean)
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()

	End Sub

	''' <summary>
	''' Keeps only the file name of the default data path and puts it in the given directory. A
	''' DataPath of D:\data yields D:\data\ followed by that same file name.
	''' </summary>
	Public Sub New(ByVal DataPath As String)
		pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
		pvFieldsIntern.initi()

	End Sub

	''' <summary>
	''' Combines the two constructors above: moves the default file into DataPath and sets the
	''' trimming flag.
	''' </summary>
	Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
		pvDataPath = Path.Combine(DataPath, Path.GetFileName(pvDataPath))
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()

	End Sub

#Region " Properties "

	''' <summary>
	''' First packed number of the current record, forwarded to the shared Fields object. DBtoStruct
	''' overwrites it on each successful read, and StructtoDB encodes it into record bytes 0-1 on
	''' insert or update.
	''' </summary>
	Public Property fldfaeart() As Decimal
		Get
			Return pvFields.fldfaeart
		End Get
		Set(ByVal Value As Decimal)
			pvFields.fldfaeart = Value
		End Set
	End Property

	''' <summary>
	''' Second packed number of the record, stored in bytes 2-3. It has the same three-digit range
	''' as fldfaeart.
	''' </summary>
	Public Property ArticleNumber() As Decimal
		Get
			Return pvFields.ArticleNumber
		End Get
		Set(ByVal Value As Decimal)
			pvFields.ArticleNumber = Value
		End Set
	End Property

	''' <summary>
	''' Stored as 30 ANSI characters at bytes 5-34. Shorter values are padded with spaces on write,
	''' and reads keep that padding unless TrimStrings is set.
	''' </summary>
	Public Property Description() As String
		Get
			Return pvFields.Description
		End Get
		Set(ByVal Value As String)
			pvFields.Description = Value
		End Set
	End Property

	''' <summary>
	''' Stored as 24 ANSI characters at bytes 36-59 and handled like Description on read and write.
	''' </summary>
	Public Property fldfiller() As String
		Get
			Return pvFields.fldfiller
		End Get
		Set(ByVal Value As String)
			pvFields.fldfiller = Value
		End Set
	End Property

	''' <summary>
	''' Read only by btrOpen, so a change takes effect at the next open and not for a file that is
	''' already open.
	''' </summary>
	Public Property DataPath() As String
		Get
			Return pvDataPath
		End Get
		Set(ByVal Value As String)
			pvDataPath = Value
		End Set
	End Property

	''' <summary>
	''' Read only by btrOpen. An empty or all-space value opens the file without an owner name; any
	''' other value is sent as a zero-terminated string.
	''' </summary>
	Public Property Owner() As String
		Get
			Return pvOwnerName
		End Get
		Set(ByVal Value As String)
			pvOwnerName = Value
		End Set
	End Property

	''' <summary>
	''' Input of btrSetDirectory and output of a successful btrGetDirectory; no other function reads
	''' or writes it.
	''' </summary>
	Public Property Directory() As String
		Get
			Return pvDirectory
		End Get
		Set(ByVal Value As String)
			pvDirectory = Value
		End Set
	End Property

	''' <summary>
	''' Holds the key values that KBtoVar decodes after successful key-based calls. KBtoVar writes
	''' into the KeySegments object inside this instance, so a caller holding a reference to it sees
	''' later updates.
	''' </summary>
	Public Property Keys() As KeysStruct
		Get
			Return pvKeys
		End Get
		Set(ByVal Value As KeysStruct)
			pvKeys = Value
		End Set
	End Property

	''' <summary>
	''' Consulted by DBtoStruct on each read, so a change affects only records read afterwards, not
	''' the values already in Fields.
	''' </summary>
	Public Property TrimStrings() As Boolean
		Get
			Return pvTrimStrings
		End Get
		Set(ByVal Value As Boolean)
			pvTrimStrings = Value
		End Set
	End Property

	''' <summary>
	''' Replacing this object sends later reads and writes to the new instance. PropertyChanged
	''' handlers attached to the old instance stop receiving updates.
	''' </summary>
	Public Property Fields() As FieldsClass
		Get
			Return pvFields
		End Get
		Set(ByVal Value As FieldsClass)
			pvFields = Value
		End Set
	End Property

	''' <summary>
	''' Records for btrInsertExtended. Its Length sets that function's buffer size, so it has to be
	''' assigned before the extended insert is called.
	''' </summary>
	Public Property Fields_ext() As FieldsClass()
		Get
			Return pvFieldsExtr
		End Get
		Set(ByVal Value As FieldsClass())
			pvFieldsExtr = Value
		End Set
	End Property

	''' <summary>
	''' Only AmountInserted is filled, by btrInsertExtended, after each extended insert.
	''' </summary>
	Public ReadOnly Property ExtendedStatInfo() As StatExtended
		Get
			Return pvStatExt
		End Get
	End Property

	''' <summary>
	''' Filled by btrGetStat on status 0; a failed call leaves the earlier values in place.
	''' </summary>
	Public ReadOnly Property StatInformation() As StatInfo
		Get
			Return pvStatInfo
		End Get
	End Property

#End Region

#Region " Structure variables "

	''' <summary>
	''' Passed as the Btrieve key number. Primary is index 0, the only key KBtoVar decodes. With the
	''' negative value, insert and update skip reading a key back.
	''' </summary>
	Public Enum KeyName As Integer
		Primary = 0
		NoCurrencyChange = -1
	End Enum

	''' <summary>
	''' Passed in the key-number slot of operation 0; the negative values are Btrieve's open-mode
	''' numbers and Normal is 0.
	''' </summary>
	Public Enum OpenModes As Integer
		Normal = 0
		Accelerated = -1
		Read_Only = -2
		Verify = -3
		Exclusive = -4
		Single_Engine_File_Sharing = -32
		Multi_Engine_File_Sharing = -64
	End Enum

	''' <summary>
	''' Added to the operation code of get and step calls. For example, btrGetEqual with
	''' Single_No_Wait_Record_Lock sends 5 + 200 = 205.
	''' </summary>
	Public Enum RecordLocks As Integer
		NoRecordLock = 0
		Single_Wait_Record_Lock = 100
		Single_No_Wait_Record_Lock = 200
		Multiple_Wait_Record_Lock = 300
		Multiple_No_Wait_Record_Lock = 400
	End Enum

	''' <summary>
	''' Passed as the key number of btrUnlock. OneRecordFromMultipleRecordLock needs a non-zero
	''' Position so that the four position bytes are sent.
	''' </summary>
	Public Enum Unlock As Integer
		SingleRecordLock = 0
		OneRecordFromMultipleRecordLock = -1
		AllMultipleRecordLocks = -2
	End Enum

	''' <summary>
	''' 128-byte position block that the engine fills at open and reads on each later file call of
	''' this instance. The same array has to stay in place from btrOpen to btrClose.
	''' </summary>
	Private pvPB() As Byte = New Byte(127) {}
	''' <summary>
	''' Length of every key buffer allocated here and the key length passed to the engine on each
	''' key call: 255 bytes.
	''' </summary>
	Private pbKBL As Short = &HFF
	Private pvPtr As IntPtr
	Private pvStBld As New StringBuilder
	Private pvPtr2 As IntPtr
	Private pvGC As GCHandle
	Private pvaBt(29) As Byte
	Private pva16(0) As UInt16
	Private pva32(0) As UInt32
	Private pva64(0) As UInt64
	Private pvaSng(0) As Single
	Private pvaDbl(0) As Double

	''' <summary>
	''' Default file location. The DataPath constructors keep only its file name and replace the
	''' directory.
	''' </summary>
	Private pvDataPath As String = "k:\testkassedemo\psql\kafaesql.mkd"
	Private pvDirectory As String = String.Empty
	Private pvOwnerName As String = String.Empty
	''' <summary>
	''' Filled by KBtoVar and exposed through Keys; created once and reused for the life of the
	''' instance.
	''' </summary>
	Private pvKeys As New KeysStruct

	Private pvTrimStrings As Boolean = False
	''' <summary>
	''' Current record seen by callers. DBtoStruct writes into it and StructtoDB reads from it.
	''' </summary>
	Private pvFields As New FieldsClass
	Private pvFieldsExtr() As FieldsClass

	''' <summary>
	''' Byte-exact image of one record, reused by every read and write so that its arrays keep their
	''' sizes between calls.
	''' </summary>
	Private pvFieldsIntern As FieldsClass_priv
	''' <summary>
	''' Layout of the 60-byte record without padding: 2 + 2 + 1 + 30 + 1 + 24 bytes. CharSet.Ansi
	''' makes each marshaled Char one byte, so the text fields start at offsets 5 and 36.
	''' </summary>
	<StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Ansi, Size:=60)> _
	Friend Structure FieldsClass_priv

		''' <summary>
		''' Bytes 0-1: three BCD digits and a sign nibble, decoded by DBtoStruct and encoded by
		''' StructtoDB. The next array holds bytes 2-3 in the same format.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
		Friend _articleCodeBytes() As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
		Friend _numberBytes() As Byte
		''' <summary>
		''' Null indicator at byte 4, written as 0 by StructtoDB. DBtoStruct does not read it, nor
		''' the one at byte 35.
		''' </summary>
		Friend z_004_faebez_nullable As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
		Friend _descriptionChars() As Char
		Friend z_035_filler_nullable As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> _
		Friend _fillerChars() As Char

		''' <summary>
		''' ReDim to upper bound 1 creates two elements, matching SizeConst 2, so the marshaled size
		''' stays at 60 bytes.
		''' </summary>
		Friend Sub initi()
			ReDim _articleCodeBytes(1)
			ReDim _numberBytes(1)

		End Sub

	End Structure

	Private pvStatExt As StatExtended
	Private pvStatInfo As StatInfo
#End Region

#Region " Structs "

	''' <summary>
	''' Public view of one record. Each setter returns early on an unchanged value, so
	''' PropertyChanged fires only for real changes, including those DBtoStruct makes when a newly
	''' read record differs from the last one.
	''' </summary>
	Public Class FieldsClass
		Implements INotifyPropertyChanged

		Private fldfaeart_priv As Decimal = Convert.ToDecimal(0)
		Private fldfaenr_priv As Decimal = Convert.ToDecimal(0)
		Private fldfaebez_priv As String = String.Empty
		Private fldfiller_priv As String = String.Empty
		Public Property fldfaeart() As Decimal
			Get
				Return fldfaeart_priv
			End Get
			Set(ByVal Value As Decimal)
				If fldfaeart_priv = Value Then Return
				fldfaeart_priv = Value
				OnPropertyChanged("fldfaeart")
			End Set
		End Property

		Public Property ArticleNumber() As Decimal
			Get
				Return fldfaenr_priv
			End Get
			Set(ByVal Value As Decimal)
				If fldfaenr_priv = Value Then Return
				fldfaenr_priv = Value
				OnPropertyChanged("ArticleNumber")
			End Set
		End Property

		Public Property Description() As String
			Get
				Return fldfaebez_priv
			End Get
			Set(ByVal Value As String)
				If fldfaebez_priv = Value Then Return
				fldfaebez_priv = Value
				OnPropertyChanged("Description")
			End Set
		End Property

		Public Property fldfiller() As String
			Get
				Return fldfiller_priv
			End Get
			Set(ByVal Value As String)
				If fldfiller_priv = Value Then Return
				fldfiller_priv = Value
				OnPropertyChanged("fldfiller")
			End Set
		End Property

		Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

		''' <summary>
		''' Raises PropertyChanged with the name it receives. Each setter passes its own property
		''' name, so bindings on that property refresh.
		''' </summary>
		Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))

		End Sub

	End Class

	''' <summary>
	''' Holds the decoded values of key 0 only. Unlike FieldsClass, it raises no change events, so
	''' bound views do not refresh when KBtoVar changes it.
	''' </summary>
	Public Class KeysStruct
		Private idx00_key0_priv As New KeySegments
		Public Property idx00_key0() As KeySegments
			Get
				Return idx00_key0_priv
			End Get
			Set(ByVal Value As KeySegments)
				idx00_key0_priv = Value
			End Set
		End Property
		''' <summary>
		''' Segment values in the order KBtoVar fills them: sgm00_faeart from key bytes 0-1 and
		''' Number from key bytes 2-3.
		''' </summary>
		Public Class KeySegments
			Private sgm00_faeart_priv As Decimal = Convert.ToDecimal(0)
			Private sgm01_faenr_priv As Decimal = Convert.ToDecimal(0)
			Public Property sgm00_faeart() As Decimal
				Get
					Return sgm00_faeart_priv
				End Get
				Set(ByVal Value As Decimal)
					sgm00_faeart_priv = Value
				End Set
			End Property
			Public Property Number() As Decimal
				Get
					Return sgm01_faenr_priv
				End Get
				Set(ByVal Value As Decimal)
					sgm01_faenr_priv = Value
				End Set
			End Property
		End Class

	End Class

#End Region

#Region " Key converting "

	''' <summary>
	''' Decodes the key buffer returned by the engine into Keys. Only pKey 0 is handled; any other
	''' key number leaves Keys unchanged. Each two-byte segment is read as high and low nibble of
	''' its first byte, then the high nibble of its second byte; the low nibble of the second byte
	''' is the sign.
	''' </summary>
	Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
		Select Case pKey
			Case 0
				Dim i1 As Integer
				Dim i, i2 As Integer
				Dim S_Key_Build_001 As New StringBuilder(2)
				' Starts with the last digit, the high nibble of byte 3. Insert(0, ...) then puts
				' the earlier digits in front, so the finished string reads from the first digit
				' to the last.
				i2 = (Cmmn_ReadByte(pPtr4, 3) And 240) / 16
				S_Key_Build_001.Insert(0, i2)
				' Runs once, reading byte 2 and putting its low nibble and then its high nibble in
				' front. For example, bytes 2-3 = 0x12 0x3C give the digits 1, 2, 3 and the value
				' 123.
				For i1 = 2 To 2
					i = Marshal.ReadByte(pPtr4, 4 - i1)
					i2 = (i And 15)
					S_Key_Build_001.Insert(0, i2)
					i2 = (i And 240) / 16
					S_Key_Build_001.Insert(0, i2)
				Next i1
				pvKeys.idx00_key0.Number = Decimal.Parse(S_Key_Build_001.ToString)
				i2 = Cmmn_ReadByte(pPtr4, 3) And 15
				' Sign nibble 0xD makes the value negative; any other sign nibble, such as 0xC,
				' leaves it positive. So 0x12 0x3D gives -123.
				If i2 = &HD Then pvKeys.idx00_key0.Number = Decimal.Negate(pvKeys.idx00_key0.Number)
				' A fresh builder repeats the same decoding for key bytes 0-1 into sgm00_faeart,
				' with the sign in the low nibble of byte 1.
				S_Key_Build_001 = New StringBuilder(2)
				i2 = (Cmmn_ReadByte(pPtr4, 1) And 240) / 16
				S_Key_Build_001.Insert(0, i2)
				For i1 = 2 To 2
					i = Marshal.ReadByte(pPtr4, 2 - i1)
					i2 = (i And 15)
					S_Key_Build_001.Insert(0, i2)
					i2 = (i And 240) / 16
					S_Key_Build_001.Insert(0, i2)
				Next i1
				pvKeys.idx00_key0.sgm00_faeart = Decimal.Parse(S_Key_Build_001.ToString)
				i2 = Cmmn_ReadByte(pPtr4, 1) And 15
				If i2 = &HD Then pvKeys.idx00_key0.sgm00_faeart = Decimal.Negate(pvKeys.idx00_key0.sgm00_faeart)
		End Select

	End Sub

#End Region

#Region " Data converting "

	''' <summary>
	''' Copies the 60-byte data buffer into pvFieldsIntern, then decodes the two packed numbers and
	''' both texts into Fields. It is called only after a call returned status 0, so Fields always
	''' holds the last record read successfully.
	''' </summary>
	Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
		pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
		Dim i1, i As Integer
		Dim S_Data_Build_002 As New StringBuilder(2)
		Dim i2 As Integer
		' Builds the digits as KBtoVar does: the high nibble of byte 1 comes last and the two
		' nibbles of byte 0 go in front. The low nibble of byte 1 is the sign.
		i2 = (pvFieldsIntern._articleCodeBytes(1) And 240) / 16
		S_Data_Build_002.Insert(0, i2)
		For i1 = 2 To 2
			i = pvFieldsIntern._articleCodeBytes(2 - i1)
			i2 = (i And 15)
			S_Data_Build_002.Insert(0, i2)
			i2 = (i And 240) / 16
			S_Data_Build_002.Insert(0, i2)
		Next i1
		' Decimal.Parse ignores leading zeros: the bytes 0x04 0x5C give the string 045 and the
		' value 45.
		pvFields.fldfaeart = Decimal.Parse(S_Data_Build_002.ToString)
		i2 = pvFieldsIntern._articleCodeBytes(1) And 15
		If i2 = &HD Then pvFields.fldfaeart = Decimal.Negate(pvFields.fldfaeart)
		S_Data_Build_002 = New StringBuilder(2)
		i2 = (pvFieldsIntern._numberBytes(1) And 240) / 16
		S_Data_Build_002.Insert(0, i2)
		For i1 = 2 To 2
			i = pvFieldsIntern._numberBytes(2 - i1)
			i2 = (i And 15)
			S_Data_Build_002.Insert(0, i2)
			i2 = (i And 240) / 16
			S_Data_Build_002.Insert(0, i2)
		Next i1
		' Same decoding for bytes 2-3. The sign check on the next lines turns 0x12 0x3D into -123.
		pvFields.ArticleNumber = Decimal.Parse(S_Data_Build_002.ToString)
		i2 = pvFieldsIntern._numberBytes(1) And 15
		If i2 = &HD Then pvFields.ArticleNumber = Decimal.Negate(pvFields.ArticleNumber)
		' With trimming on, leading and trailing spaces are removed. Otherwise the strings keep
		' their full 30 and 24 characters, including the padding StructtoDB added.
		If pvTrimStrings Then
			pvFields.Description = New String(pvFieldsIntern._descriptionChars).Trim
		Else
			pvFields.Description = New String(pvFieldsIntern._descriptionChars)
		End If
		If pvTrimStrings Then
			pvFields.fldfiller = New String(pvFieldsIntern._fillerChars).Trim
		Else
			pvFields.fldfiller = New String(pvFieldsIntern._fillerChars)
		End If

	End Sub

	''' <summary>
	''' Encodes Fields into pvFieldsIntern and marshals it into the 60-byte buffer at pPtr2. Each
	''' number is rounded to an integer, its sign becomes nibble 0xD or 0xC, and its last three
	''' digits fill two bytes, so values from -999 to 999 come back unchanged through DBtoStruct.
	''' </summary>
	Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
		Dim i, i1, i2 As Integer
		Dim S_Data_Build_002 As String

		' F0 formatting leaves no decimal places, so 12.6 is written as 13.
		S_Data_Build_002 = pvFields.fldfaeart.ToString("F0")
		Dim i3, i4, i5 As Integer
		' The sign is taken before the non-digits are stripped; a leading minus gives 0xD, and
		' anything else, zero included, gives 0xC.
		If S_Data_Build_002(0) = "-" Then
			i5 = &HD
		Else
			i5 = &HC
		End If
		' Removes the minus sign and any other non-digit. Walking backwards keeps Remove from
		' shifting characters that have not been checked yet.
		For i1 = S_Data_Build_002.Length - 1 To 0 Step -1
			If Not Cmmn_IsDigit(S_Data_Build_002(i1)) Then S_Data_Build_002 = S_Data_Build_002.Remove(i1, 1)
		Next i1
		i = 0
		' The last digit goes into the high nibble of byte 1, next to the sign: for 123 that is
		' 3*16 + 0xC = 0x3C.
		i3 = Cmmn_ChrToInt(S_Data_Build_002(S_Data_Build_002.Length - 1))
		pvFieldsIntern._articleCodeBytes(1) = i5 + (i3 * 16)
		i1 = S_Data_Build_002.Length - 2
		' Fills byte 0 from the next two digits, the earlier digit in the high nibble. For 123
		' that gives 1*16 + 2 = 0x12. After one pass i is -1, so at most one byte is filled here
		' and the two bytes together hold three digits.
		Do While i1 > 0 And i >= 0
			i4 = Cmmn_ChrToInt(S_Data_Build_002(i1))
			i3 = Cmmn_ChrToInt(S_Data_Build_002(i1 - 1))
			pvFieldsIntern._articleCodeBytes(i) = i4 + (i3 * 16)
			i -= 1
			i1 -= 2
		Loop
		' A single leftover digit, as for 45, goes into the low nibble of byte 0, giving 0x04
		' 0x5C.
		If i1 >= 0 And i >= 0 Then
			pvFieldsIntern._articleCodeBytes(i) = Cmmn_ChrToInt(S_Data_Build_002(i1))
			i -= 1
		End If
		' Zeroes any byte the digits did not reach. For a one-digit value such as 5, byte 0
		' becomes 0, giving 0x00 0x5C.
		For i = i To 0 Step -1
			pvFieldsIntern._articleCodeBytes(i) = 0
		Next i

		' Same encoding of ArticleNumber into the second pair of bytes; i, i1 and i5 are set again
		' before use.
		S_Data_Build_002 = pvFields.ArticleNumber.ToString("F0")
		If S_Data_Build_002(0) = "-" Then
			i5 = &HD
		Else
			i5 = &HC
		End If
		For i1 = S_Data_Build_002.Length - 1 To 0 Step -1
			If Not Cmmn_IsDigit(S_Data_Build_002(i1)) Then S_Data_Build_002 = S_Data_Build_002.Remove(i1, 1)
		Next i1
		i = 0
		i3 = Cmmn_ChrToInt(S_Data_Build_002(S_Data_Build_002.Length - 1))
		pvFieldsIntern._numberBytes(1) = i5 + (i3 * 16)
		i1 = S_Data_Build_002.Length - 2
		Do While i1 > 0 And i >= 0
			i4 = Cmmn_ChrToInt(S_Data_Build_002(i1))
			i3 = Cmmn_ChrToInt(S_Data_Build_002(i1 - 1))
			pvFieldsIntern._numberBytes(i) = i4 + (i3 * 16)
			i -= 1
			i1 -= 2
		Loop
		If i1 >= 0 And i >= 0 Then
			pvFieldsIntern._numberBytes(i) = Cmmn_ChrToInt(S_Data_Build_002(i1))
			i -= 1
		End If
		For i = i To 0 Step -1
			pvFieldsIntern._numberBytes(i) = 0
		Next i

		' Both null indicators are written as 0 on every insert and update.
		pvFieldsIntern.z_004_faebez_nullable = 0
		' PadRight brings the text to the fixed width with spaces, so the array fills all 30
		' marshaled characters; the filler is padded to 24 the same way.
		pvFieldsIntern._descriptionChars = pvFields.Description.PadRight(30).ToCharArray
		pvFieldsIntern.z_035_filler_nullable = 0
		pvFieldsIntern._fillerChars = pvFields.fldfiller.PadRight(24).ToCharArray
		Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

	End Sub

#End Region

#Region " btrOpen functions "

	''' <summary>
	''' Opens DataPath with operation 0. The path goes in the key buffer, the owner name in the data
	''' buffer, and Mode in the key-number slot; BTRCALLID ties the open to ClientId. Returns the
	''' engine status, 0 on success, and leaves pvPB filled for all later calls.
	''' </summary>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes, _
			ByVal ClientId() As Byte) As Short
		Dim pOpnm01 As String, i1 As Integer
		Dim pPtr1, pPtr2 As IntPtr
		Dim pOpnm01Len, pOpnm02Len, pRes As Short
		Dim pOpnm02() As Byte

		pOpnm01 = Me.pvDataPath & Cmmn_GetChar(32)

		' Encoding.Default is the system ANSI code page. The buffer gets one byte more than the
		' encoded path plus its appended character.
		pOpnm01Len = Encoding.Default.GetByteCount(pOpnm01) + 1
		pPtr2 = Marshal.AllocHGlobal(pOpnm01Len)
		' A blank owner sends a null data buffer with length 0. In that case no owner memory is
		' allocated, and none is freed after the call.
		If Me.pvOwnerName.Trim.Length = 0 Then
			pOpnm02Len = 0
			pPtr1 = IntPtr.Zero
		Else
			' Owner buffer size is the character count plus one, and the terminator is written
			' into that last byte.
			i1 = Me.pvOwnerName.Length + 1
			pOpnm02 = Encoding.Default.GetBytes(Me.pvOwnerName)
			pOpnm02Len = i1
			pPtr1 = Marshal.AllocHGlobal(i1)
			Marshal.Copy(pOpnm02, 0, pPtr1, pOpnm02Len - 1)
			Cmmn_WriteByte(pPtr1, pOpnm02Len - 1, 0)

		End If
		' The buffer is one byte longer than the encoded string. Its bytes are copied, then the last
		' one, the appended character, is overwritten with 0. The engine therefore sees the
		' path followed by a terminator.
		Marshal.Copy(Encoding.Default.GetBytes(pOpnm01), 0, pPtr2, pOpnm01Len - 1)
		Cmmn_WriteByte(pPtr2, pOpnm01Len - 2, 0)
		' The key length passed is always 255, whatever size the path buffer has.
		pRes = BTRCALLID(0, Me.pvPB, pPtr1, pOpnm02Len, pPtr2, &HFF, Mode, ClientId)
		' Frees the owner buffer only in the case where it was allocated, keyed on the same
		' length.
		If pOpnm02Len > 0 Then Marshal.FreeHGlobal(pPtr1)
		Marshal.FreeHGlobal(pPtr2)
		Return pRes

	End Function

	''' <summary>
	''' Builds the same path and owner buffers as the overload above but calls BTRCALL without a
	''' client id.
	''' </summary>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
		Dim pOpnm01 As String, i1 As Integer
		Dim pPtr1, pPtr2 As IntPtr
		Dim pOpnm01Len, pOpnm02Len, pRes As Short
		Dim pOpnm02() As Byte

		pOpnm01 = Me.pvDataPath & Cmmn_GetChar(32)

		pOpnm01Len = Encoding.Default.GetByteCount(pOpnm01) + 1
		pPtr2 = Marshal.AllocHGlobal(pOpnm01Len)
		If Me.pvOwnerName.Trim.Length = 0 Then
			pOpnm02Len = 0
			pPtr1 = IntPtr.Zero
		Else
			i1 = Me.pvOwnerName.Length + 1
			pOpnm02 = Encoding.Default.GetBytes(Me.pvOwnerName)
			pOpnm02Len = i1
			pPtr1 = Marshal.AllocHGlobal(i1)
			Marshal.Copy(pOpnm02, 0, pPtr1, pOpnm02Len - 1)
			Cmmn_WriteByte(pPtr1, pOpnm02Len - 1, 0)

		End If
		Marshal.Copy(Encoding.Default.GetBytes(pOpnm01), 0, pPtr2, pOpnm01Len - 1)
		Cmmn_WriteByte(pPtr2, pOpnm01Len - 2, 0)
		pRes = BTRCALL(0, Me.pvPB, pPtr1, pOpnm02Len, pPtr2, &HFF, Mode)
		If pOpnm02Len > 0 Then Marshal.FreeHGlobal(pPtr1)
		Marshal.FreeHGlobal(pPtr2)
		Return pRes

	End Function

#End Region

	''' <summary>
	''' Operation 1 needs only the position block. Afterwards a new btrOpen is needed before any
	''' further record call.
	''' </summary>
	Public Overridable Function btrClose( _
			ByVal ClientId() As Byte) As Short

		btrClose = BTRCALLID(1, Me.pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

	End Function

	Public Overridable Function btrClose() As Short

		btrClose = BTRCALL(1, Me.pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

	End Function

#Region " btrInsert functions "

	''' <summary>
	''' Inserts Fields as a new record with operation 2; StructtoDB fills the data buffer first. On
	''' status 0 with a non-negative key number, KBtoVar copies the key returned by the engine into
	''' Keys. Try/Finally frees both buffers even when encoding throws.
	''' </summary>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		Try
			Me.StructtoDB(pPtr1)
			btrInsert = BTRCALLID(2, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
			' Skipped for NoCurrencyChange (-1) and for any non-zero status, so Keys then keeps
			' its earlier values.
			If CInt(Key_nr) >= 0 AndAlso btrInsert = 0 Then KBtoVar(pPtr2, Key_nr)
		Finally
			Marshal.FreeHGlobal(pPtr2)
			Marshal.FreeHGlobal(pPtr1)
		End Try

	End Function

	''' <summary>
	''' Same as the insert above, without a client id.
	''' </summary>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName _
			) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		Try
			Me.StructtoDB(pPtr1)
			btrInsert = BTRCALL(2, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
			If CInt(Key_nr) >= 0 AndAlso btrInsert = 0 Then KBtoVar(pPtr2, Key_nr)
		Finally
			Marshal.FreeHGlobal(pPtr2)
			Marshal.FreeHGlobal(pPtr1)
		End Try

	End Function

#End Region

#Region " btrUpdate functions "

	''' <summary>
	''' Rewrites the record the position block currently points at, normally the last one read, with
	''' Fields using operation 3. Otherwise it follows btrInsert step for step, key read-back
	''' included.
	''' </summary>
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		Try
			Me.StructtoDB(pPtr1)
			btrUpdate = BTRCALLID(3, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
			If CInt(Key_nr) >= 0 AndAlso btrUpdate = 0 Then KBtoVar(pPtr2, Key_nr)
		Finally
			Marshal.FreeHGlobal(pPtr2)
			Marshal.FreeHGlobal(pPtr1)
		End Try

	End Function

	''' <summary>
	''' Same as the update above, without a client id.
	''' </summary>
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName _
			) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		Try
			Me.StructtoDB(pPtr1)
			btrUpdate = BTRCALL(3, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
			If CInt(Key_nr) >= 0 AndAlso btrUpdate = 0 Then KBtoVar(pPtr2, Key_nr)
		Finally
			Marshal.FreeHGlobal(pPtr2)
			Marshal.FreeHGlobal(pPtr1)
		End Try

	End Function

#End Region

	''' <summary>
	''' Operation 4 deletes the record the position block currently points at; no data or key buffer
	''' is sent.
	''' </summary>
	Public Overridable Function btrDelete( _
			ByVal ClientId() As Byte) As Short

		btrDelete = BTRCALLID(4, Me.pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

	End Function

	Public Overridable Function btrDelete() As Short

		btrDelete = BTRCALL(4, Me.pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

	End Function

#Region " btrGetEqual functions "

	''' <summary>
	''' Get Equal without a record lock, forwarded to the overload that takes Lock_Bias.
	''' </summary>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

		btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName _
			) As Short

		btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)

	End Function

	''' <summary>
	''' Finds the record whose Key_nr key equals the key buffer prepared by VartoKB, using operation
	''' 5 plus Lock_Bias. On status 0 the record goes through DBtoStruct into Fields, and the
	''' returned key goes through KBtoVar into Keys. On any other status, Fields and Keys keep their
	''' previous values.
	''' </summary>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		' The key buffer is filled before the call because the engine takes the search value from
		' it.
		VartoKB(pPtr2, Key_nr)
		btrGetEqual = BTRCALLID(Lock_Bias + 5, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
		If btrGetEqual = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Same as the overload above, without a client id.
	''' </summary>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks _
			) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetEqual = BTRCALL(Lock_Bias + 5, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
		If btrGetEqual = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

#End Region

#Region " btrGetNext functions "

	''' <summary>
	''' Operation 6 plus Lock_Bias reads the next record in Key_nr order. This form builds a fresh
	''' key buffer through VartoKB on every call, while the KeyBuffer overloads keep the engine's
	''' own key buffer from one call to the next.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetNext = BTRCALLID(Lock_Bias + 6, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
		If btrGetNext = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Same as the overload above, without a client id.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks _
			) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetNext = BTRCALL(Lock_Bias + 6, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
		If btrGetNext = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Unlocked Get Next that builds a fresh key buffer on each call.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

		btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName _
			) As Short

		btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)

	End Function

	''' <summary>
	''' Lets the caller keep the key buffer across calls. When KeyBuffer is zero, a 255-byte buffer
	''' is allocated, filled through VartoKB and handed back through the ByRef parameter. The caller
	''' owns it from then on and frees it with Marshal.FreeHGlobal, since only the data buffer is
	''' freed here. Keys is not updated from it.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(Me.pbKBL)

			VartoKB(KeyBuffer, Key_nr)
			btrGetNext = BTRCALLID(Lock_Bias + 6, Me.pvPB, pPtr1, pDBL, KeyBuffer, Me.pbKBL, Key_nr, ClientId)
			If btrGetNext = 0 Then
				DBtoStruct(pPtr1, pDBL)
			End If
		Else
			' A buffer kept from an earlier call is sent exactly as the engine left it.
			btrGetNext = BTRCALLID(Lock_Bias + 6, Me.pvPB, pPtr1, pDBL, KeyBuffer, Me.pbKBL, Key_nr, ClientId)
			If btrGetNext = 0 Then
				DBtoStruct(pPtr1, pDBL)
			End If
		End If
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Same as the overload above, without a client id.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal Lock_Bias As RecordLocks _
			) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(Me.pbKBL)

			VartoKB(KeyBuffer, Key_nr)
			btrGetNext = BTRCALL(Lock_Bias + 6, Me.pvPB, pPtr1, pDBL, KeyBuffer, Me.pbKBL, Key_nr)
			If btrGetNext = 0 Then
				DBtoStruct(pPtr1, pDBL)
			End If
		Else
			btrGetNext = BTRCALL(Lock_Bias + 6, Me.pvPB, pPtr1, pDBL, KeyBuffer, Me.pbKBL, Key_nr)
			If btrGetNext = 0 Then
				DBtoStruct(pPtr1, pDBL)
			End If
		End If
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Unlocked form of the caller-owned key buffer Get Next.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal ClientId() As Byte) As Short

		btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr _
			) As Short

		btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrGetPrevious functions "

	''' <summary>
	''' Operation 7 plus Lock_Bias reads the previous record in Key_nr order; the buffer handling
	''' matches btrGetNext.
	''' </summary>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetPrevious = BTRCALLID(Lock_Bias + 7, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
		If btrGetPrevious = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks _
			) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetPrevious = BTRCALL(Lock_Bias + 7, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
		If btrGetPrevious = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Caller-owned key buffer, allocated on zero and returned to the caller, handled exactly as in
	''' the btrGetNext overload with KeyBuffer.
	''' </summary>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(Me.pbKBL)

			VartoKB(KeyBuffer, Key_nr)
			btrGetPrevious = BTRCALLID(Lock_Bias + 7, Me.pvPB, pPtr1, pDBL, KeyBuffer, Me.pbKBL, Key_nr, ClientId)
			If btrGetPrevious = 0 Then
				DBtoStruct(pPtr1, pDBL)
			End If
		Else
			btrGetPrevious = BTRCALLID(Lock_Bias + 7, Me.pvPB, pPtr1, pDBL, KeyBuffer, Me.pbKBL, Key_nr, ClientId)
			If btrGetPrevious = 0 Then
				DBtoStruct(pPtr1, pDBL)
			End If
		End If
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal Lock_Bias As RecordLocks _
			) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(Me.pbKBL)

			VartoKB(KeyBuffer, Key_nr)
			btrGetPrevious = BTRCALL(Lock_Bias + 7, Me.pvPB, pPtr1, pDBL, KeyBuffer, Me.pbKBL, Key_nr)
			If btrGetPrevious = 0 Then
				DBtoStruct(pPtr1, pDBL)
			End If
		Else
			btrGetPrevious = BTRCALL(Lock_Bias + 7, Me.pvPB, pPtr1, pDBL, KeyBuffer, Me.pbKBL, Key_nr)
			If btrGetPrevious = 0 Then
				DBtoStruct(pPtr1, pDBL)
			End If
		End If
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Unlocked Get Previous that builds a fresh key buffer on each call.
	''' </summary>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

		btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName _
			) As Short

		btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)

	End Function

	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal ClientId() As Byte) As Short

		btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr _
			) As Short

		btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrGetGreater functions "

	''' <summary>
	''' Operation 8 plus Lock_Bias returns the first record whose key is above the search value.
	''' With a search key of 123, a record keyed 124 qualifies and one keyed 123 does not.
	''' </summary>
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetGreater = BTRCALLID(Lock_Bias + 8, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
		If btrGetGreater = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks _
			) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetGreater = BTRCALL(Lock_Bias + 8, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
		If btrGetGreater = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

		btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName _
			) As Short

		btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrGetGreaterThanOrEqual functions "

	''' <summary>
	''' Operation 9 plus Lock_Bias. Unlike btrGetGreater, a record whose key equals the search value
	''' qualifies.
	''' </summary>
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetGreaterThanOrEqual = BTRCALLID(Lock_Bias + 9, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
		If btrGetGreaterThanOrEqual = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks _
			) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetGreaterThanOrEqual = BTRCALL(Lock_Bias + 9, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
		If btrGetGreaterThanOrEqual = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

		btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName _
			) As Short

		btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrGetLessThan functions "

	''' <summary>
	''' Operation 10 plus Lock_Bias returns the record with the highest key below the search value.
	''' On status 0, Fields and Keys are updated as in btrGetEqual.
	''' </summary>
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetLessThan = BTRCALLID(Lock_Bias + 10, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
		If btrGetLessThan = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks _
			) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetLessThan = BTRCALL(Lock_Bias + 10, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
		If btrGetLessThan = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

		btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName _
			) As Short

		btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrGetLessThanOrEqual functions "

	''' <summary>
	''' Operation 11 plus Lock_Bias. A record whose key equals the search value qualifies; otherwise
	''' the one with the highest lower key is returned.
	''' </summary>
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetLessThanOrEqual = BTRCALLID(Lock_Bias + 11, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
		If btrGetLessThanOrEqual = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks _
			) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoKB(pPtr2, Key_nr)
		btrGetLessThanOrEqual = BTRCALL(Lock_Bias + 11, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
		If btrGetLessThanOrEqual = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

		btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName _
			) As Short

		btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrGetFirst functions "

	''' <summary>
	''' Operation 12 plus Lock_Bias. VartoKB is not called because the first record in Key_nr order
	''' needs no search value, but the key the engine returns still reaches Keys through KBtoVar.
	''' </summary>
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		btrGetFirst = BTRCALLID(Lock_Bias + 12, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
		If btrGetFirst = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks _
			) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		btrGetFirst = BTRCALL(Lock_Bias + 12, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
		If btrGetFirst = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

		btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName _
			) As Short

		btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrGetLast functions "

	''' <summary>
	''' Operation 13 plus Lock_Bias reads the last record in Key_nr order; like btrGetFirst, it
	''' sends no search value.
	''' </summary>
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		btrGetLast = BTRCALLID(Lock_Bias + 13, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
		If btrGetLast = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks _
			) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		btrGetLast = BTRCALL(Lock_Bias + 13, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
		If btrGetLast = 0 Then
			DBtoStruct(pPtr1, pDBL)
			KBtoVar(pPtr2, Key_nr)
		End If
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

		btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName _
			) As Short

		btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)

	End Function

#End Region

	''' <summary>
	''' Operation 15, with -1 in the key-number slot. On status 0 it reads from the data buffer the
	''' record length (bytes 0-1), page size (bytes 2-3), index count (byte 4), file version (byte
	''' 5) and record count (bytes 6-9) into StatInformation. There is no client-id form.
	''' </summary>
	Public Overridable Function btrGetStat() As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		btrGetStat = BTRCALL(15, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, -1)

		' Gegevenselementen ophalen uit buffer
		If btrGetStat = 0 Then Me.pvStatInfo.RecordLength = Cmmn_ReadInt16(pPtr1, 0)
		If btrGetStat = 0 Then Me.pvStatInfo.PageSize = Cmmn_ReadInt16(pPtr1, 2)
		If btrGetStat = 0 Then Me.pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pPtr1, 4)
		If btrGetStat = 0 Then Me.pvStatInfo.FileVersion = Cmmn_ReadByte(pPtr1, 5)
		If btrGetStat = 0 Then Me.pvStatInfo.RecordCount = Cmmn_ReadInt32(pPtr1, 6)
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Operation 17 sends Directory as a zero-terminated ANSI string in the key buffer. No position
	''' block is passed, and the status is returned unchanged.
	''' </summary>
	Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
		Dim pPtr1 As IntPtr

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(Me.pvDirectory) + 1)

		' Gegevenselementen in de buffer zetten
		Marshal.Copy(Encoding.Default.GetBytes(Me.pvDirectory), 0, pPtr1, Encoding.Default.GetByteCount(Me.pvDirectory))
		' The terminator goes into the extra byte after the copied text. An empty Directory sends
		' just the terminator.
		Cmmn_WriteByte(pPtr1, Encoding.Default.GetByteCount(Me.pvDirectory), 0)

		' De bestandshandler aanroepen
		btrSetDirectory = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pPtr1, 0, 0, ClientId)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrSetDirectory() As Short
		Dim pPtr1 As IntPtr

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(Me.pvDirectory) + 1)

		' Gegevenselementen in de buffer zetten
		Marshal.Copy(Encoding.Default.GetBytes(Me.pvDirectory), 0, pPtr1, Encoding.Default.GetByteCount(Me.pvDirectory))
		Cmmn_WriteByte(pPtr1, Encoding.Default.GetByteCount(Me.pvDirectory), 0)

		' De bestandshandler aanroepen
		btrSetDirectory = BTRCALL(17, Nothing, IntPtr.Zero, 0, pPtr1, 0, 0)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Operation 18 with Disk_Drive_nr as key number. The engine writes a zero-terminated path into
	''' a 255-byte key buffer, which becomes Directory only on status 0.
	''' </summary>
	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
		Dim pPtr1 As IntPtr

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(Me.pbKBL)

		' De bestandshandler aanroepen
		btrGetDirectory = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pPtr1, Me.pbKBL, Disk_Drive_nr, ClientId)

		' Gegevenselementen uit de buffer verkrijgen
		If btrGetDirectory = 0 Then Me.pvDirectory = Marshal.PtrToStringAnsi(pPtr1)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
		Dim pPtr1 As IntPtr

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(Me.pbKBL)

		' De bestandshandler aanroepen
		btrGetDirectory = BTRCALL(18, Nothing, IntPtr.Zero, 0, pPtr1, Me.pbKBL, Disk_Drive_nr)

		' Gegevenselementen uit de buffer verkrijgen
		If btrGetDirectory = 0 Then Me.pvDirectory = Marshal.PtrToStringAnsi(pPtr1)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Operation 22 writes the current record's 4-byte position into the memory Position points at.
	''' The caller has to supply at least four bytes there, because nothing is allocated here.
	''' </summary>
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short

		btrGetPosition = BTRCALLID(22, Me.pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)

	End Function

	Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short

		btrGetPosition = BTRCALL(22, Me.pvPB, Position, 4, IntPtr.Zero, 0, 0)

	End Function

#Region " btrGetDirectRecord functions "

	''' <summary>
	''' The 4-byte position is copied to the start of the data buffer, which the engine then
	''' overwrites with the record. Key_nr picks the index that later Get Next and Get Previous
	''' follow. Keys is not refreshed from the key buffer.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)

		' Gegevenselementen in de buffer zetten
		Cmmn_WriteInt32(pPtr1, 0, Cmmn_ReadInt32(Position, 0))

		' De bestandshandler aanroepen
		btrGetDirectRecord = BTRCALLID(Lock_Bias + 23, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)

		' Gegevenselementen uit de buffer verkrijgen
		If btrGetDirectRecord = 0 Then DBtoStruct(pPtr1, pDBL)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Same as the overload above, without a client id; Keys is not refreshed here either.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)

		' Gegevenselementen in de buffer zetten
		Cmmn_WriteInt32(pPtr1, 0, Cmmn_ReadInt32(Position, 0))

		' De bestandshandler aanroepen
		btrGetDirectRecord = BTRCALL(Lock_Bias + 23, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)

		' Gegevenselementen uit de buffer verkrijgen
		If btrGetDirectRecord = 0 Then DBtoStruct(pPtr1, pDBL)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short

		btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short

		btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrStepNext functions "

	''' <summary>
	''' Operation 24 plus Lock_Bias moves to the next record in physical order, independent of any
	''' key. No key buffer is passed, so Keys is not refreshed.
	''' </summary>
	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)

		' De bestandshandler aanroepen
		btrStepNext = BTRCALLID(Lock_Bias + 24, Me.pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0, ClientId)

		' Gegevenselementen uit de buffer verkrijgen
		If btrStepNext = 0 Then DBtoStruct(pPtr1, pDBL)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)

		' De bestandshandler aanroepen
		btrStepNext = BTRCALL(Lock_Bias + 24, Me.pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0)

		' Gegevenselementen uit de buffer verkrijgen
		If btrStepNext = 0 Then DBtoStruct(pPtr1, pDBL)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Unlocked Step Next; the overloads of all three step functions below follow this pattern.
	''' </summary>
	Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short

		btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrStepNext() As Short

		btrStepNext = btrStepNext(RecordLocks.NoRecordLock)

	End Function

#End Region

	''' <summary>
	''' Operation 27 with UnlockKey as key number. Position, when non-zero, points at four bytes of
	''' record position, sent as the data buffer.
	''' </summary>
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
		Dim pDBL As Short

		' Het benodigde aantal bytes voor de positie bepalen
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			pDBL = 0
		Else
			pDBL = 4
		End If

		' De bestandshandler aanroepen
		btrUnlock = BTRCALLID(27, Me.pvPB, Position, pDBL, IntPtr.Zero, 0, UnlockKey, ClientId)

	End Function

	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
		Dim pDBL As Short

		' Het benodigde aantal bytes voor de positie bepalen
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			pDBL = 0
		Else
			pDBL = 4
		End If

		' De bestandshandler aanroepen
		btrUnlock = BTRCALL(27, Me.pvPB, Position, pDBL, IntPtr.Zero, 0, UnlockKey)

	End Function

	''' <summary>
	''' Operation 30 removes the owner name from the open file; it sends only the position block.
	''' </summary>
	Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short

		' De bestandshandler aanroepen
		btrClearOwner = BTRCALLID(30, Me.pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

	End Function

	Public Overridable Function btrClearOwner() As Short

		' De bestandshandler aanroepen
		btrClearOwner = BTRCALL(30, Me.pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

	End Function

#Region " btrStepFirst functions "

	''' <summary>
	''' Operation 33 plus Lock_Bias reads the physically first record. Only Fields changes; Keys
	''' does not.
	''' </summary>
	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)

		' De bestandshandler aanroepen
		btrStepFirst = BTRCALLID(Lock_Bias + 33, Me.pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0, ClientId)

		' Gegevenselementen uit de buffer verkrijgen
		If btrStepFirst = 0 Then DBtoStruct(pPtr1, pDBL)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)

		' De bestandshandler aanroepen
		btrStepFirst = BTRCALL(Lock_Bias + 33, Me.pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0)

		' Gegevenselementen uit de buffer verkrijgen
		If btrStepFirst = 0 Then DBtoStruct(pPtr1, pDBL)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short

		btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrStepFirst() As Short

		btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrStepLast functions "

	''' <summary>
	''' Operation 34 plus Lock_Bias reads the physically last record, with the same buffer handling
	''' as btrStepFirst.
	''' </summary>
	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)

		' De bestandshandler aanroepen
		btrStepLast = BTRCALLID(Lock_Bias + 34, Me.pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0, ClientId)

		' Gegevenselementen uit de buffer verkrijgen
		If btrStepLast = 0 Then DBtoStruct(pPtr1, pDBL)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)

		' De bestandshandler aanroepen
		btrStepLast = BTRCALL(Lock_Bias + 34, Me.pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0)

		' Gegevenselementen uit de buffer verkrijgen
		If btrStepLast = 0 Then DBtoStruct(pPtr1, pDBL)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short

		btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrStepLast() As Short

		btrStepLast = btrStepLast(RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrStepPrevious functions "

	''' <summary>
	''' Operation 35 plus Lock_Bias moves one record back in physical order from the current
	''' position.
	''' </summary>
	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)

		' De bestandshandler aanroepen
		btrStepPrevious = BTRCALLID(Lock_Bias + 35, Me.pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0, ClientId)

		' Gegevenselementen uit de buffer verkrijgen
		If btrStepPrevious = 0 Then DBtoStruct(pPtr1, pDBL)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
		Dim pPtr1 As IntPtr
		Dim pDBL As Short = 60

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)

		' De bestandshandler aanroepen
		btrStepPrevious = BTRCALL(Lock_Bias + 35, Me.pvPB, pPtr1, pDBL, IntPtr.Zero, 0, 0)

		' Gegevenselementen uit de buffer verkrijgen
		If btrStepPrevious = 0 Then DBtoStruct(pPtr1, pDBL)

		' Buffer vrijgeven
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short

		btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrStepPrevious() As Short

		btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrInsertExtended functions "

	''' <summary>
	''' Operation 40 inserts all Fields_ext records in one call. The buffer holds 2 bytes for the
	''' count plus 62 bytes per record (a 2-byte length and the 60-byte record), so three records
	''' need 2 + 3*62 = 188 bytes. CShort throws OverflowException above 32767 bytes, which happens
	''' from 529 records on.
	''' </summary>
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = CShort(62 * Me.pvFieldsExtr.Length + 2)

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(pPtr1)
		btrInsertExtended = BTRCALLID(40, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
		If CInt(Key_nr) >= 0 AndAlso btrInsertExtended = 0 Then KBtoVar(pPtr2, Key_nr)
		' The first two bytes are read as the number of records inserted whatever the status, and
		' stored in ExtendedStatInfo.
		Me.pvStatExt.AmountInserted = Cmmn_ReadInt16(pPtr1, 0)
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Same as the overload above, without a client id.
	''' </summary>
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = CShort(62 * Me.pvFieldsExtr.Length + 2)

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(pPtr1)
		btrInsertExtended = BTRCALL(40, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
		If CInt(Key_nr) >= 0 AndAlso btrInsertExtended = 0 Then KBtoVar(pPtr2, Key_nr)
		Me.pvStatExt.AmountInserted = Cmmn_ReadInt16(pPtr1, 0)
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

#End Region

#Region " btrGetByPercentage functions "

	''' <summary>
	''' Operation 44 plus Lock_Bias. The percentage is written as a 16-bit value at the start of the
	''' data buffer, which the engine then overwrites with the record. Keys is not refreshed.
	''' </summary>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt16(pPtr1, 0, Percentage)
		btrGetByPercentage = BTRCALLID(Lock_Bias + 44, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)
		If btrGetByPercentage = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 60

		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt16(pPtr1, 0, Percentage)
		btrGetByPercentage = BTRCALL(Lock_Bias + 44, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)
		If btrGetByPercentage = 0 Then DBtoStruct(pPtr1, pDBL)
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short

		btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)

	End Function

	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short

		btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)

	End Function

#End Region

#Region " btrFindPercentage functions "

	''' <summary>
	''' Operation 45 reports where the key built by VartoKB lies in Key_nr order. The engine returns
	''' a 16-bit value at the start of a 4-byte data buffer, and it is copied into Percentage only
	''' on status 0.
	''' </summary>
	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 4

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)

		' Zoeksleutels in de buffer zetten
		VartoKB(pPtr2, Key_nr)

		' De bestandshandler aanroepen
		btrFindPercentage = BTRCALLID(45, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr, ClientId)

		' Gegevenselementen uit de buffer verkrijgen
		If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(pPtr1, 0)

		' Buffers vrijgeven
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

	''' <summary>
	''' Same as the overload above, without a client id. Percentage keeps its incoming value when
	''' the status is non-zero.
	''' </summary>
	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
		Dim pPtr1, pPtr2 As IntPtr
		Dim pDBL As Short = 4

		' Buffer aanmaken
		pPtr1 = Marshal.AllocHGlobal(pDBL)
		pPtr2 = Marshal.AllocHGlobal(pbKBL)

		' Zoeksleutels in de buffer zetten
		VartoKB(pPtr2, Key_nr)

		' De bestandshandler aanroepen
		btrFindPercentage = BTRCALL(45, Me.pvPB, pPtr1, pDBL, pPtr2, Me.pbKBL, Key_nr)

		' Gegevenselementen uit de buffer verkrijgen
		If btrFindPercentage = 0 Then Percentage = Cmmn_ReadInt16(pPtr1, 0)

		' Buffers vrijgeven
		Marshal.FreeHGlobal(pPtr2)
		Marshal.FreeHGlobal(pPtr1)

	End Function

#End Region

End Class

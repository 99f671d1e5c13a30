' Wraps one Btrieve file whose 33-byte records hold a three-digit packed number, a 20-character
' name, two five-digit packed numbers and a one-digit packed value, and exposes them as decimal
' and string properties. Each bt* method allocates unmanaged data and key buffers, fills them
' where the operation needs input (StructtoDB for records, VartoKB for keys), and calls
' lybtrcom.Func.BTRCALL or BTRCALLID with an operation code plus any lock bias. On status 0 it
' decodes the record into Fields with DBtoStruct and the key into Keys with KBtoVar. The 128-byte
' position block pvPB is shared by every call except the directory calls, so btrOpen has to
' succeed before record operations and btrClose ends the session. Every method returns the engine
' status as is, and a nonzero status leaves Fields and Keys unchanged.
Option Strict On

Imports System.Runtime.InteropServices
Imports lybtrcom.Translate



Partial Public Class BtrieveTable

	''' <summary>
	''' Position block passed to the engine on each file call. The engine keeps the open file's
	''' state here between calls, so one instance addresses one open file at a time.
	''' </summary>
	Private pvPB(127) As Byte
	''' <summary>
	''' Size of every key buffer this class allocates. The same value is also passed as the key
	''' length, so the engine is told the buffer holds 255 bytes.
	''' </summary>
	Private pbKBL As Short = 255
	Private pvPtr As IntPtr
	Private pvStBld As New System.Text.StringBuilder
	Private pvPtr2 As IntPtr
	Private pvGC As System.Runtime.InteropServices.GCHandle
	Private pvaBt(19) As Byte
	Private pva16(0) As UShort
	Private pva32(0) As UInteger
	Private pva64(0) As ULong
	Private pvaSng(0) As Single
	Private pvaDbl(0) As Double
	''' <summary>
	''' Default full path of the data file. The DataPath constructors keep only its file name and
	''' replace the folder.
	''' </summary>
	Private pvDataPath As String = "k:\testkasse\psql\kaargrsql.mkd"
	''' <summary>
	''' Text sent by btrSetDirectory and replaced by a successful btrGetDirectory.
	''' </summary>
	Private pvDirectory As String = String.Empty
	''' <summary>
	''' Owner name sent by btrOpen. An empty or whitespace-only value means no owner buffer is sent.
	''' </summary>
	Private pvOwnerName As String = String.Empty
	''' <summary>
	''' Key values decoded by KBtoVar after successful calls. VartoKB builds outgoing key buffers
	''' from them, so changing Keys between calls changes what the engine receives.
	''' </summary>
	Private pvKeys As New KeysStruct
	''' <summary>
	''' When True, DBtoStruct trims the 20-character name as it reads it. Otherwise the padding is
	''' kept.
	''' </summary>
	Private pvTrimStrings As Boolean = False
	''' <summary>
	''' Current record values. StructtoDB encodes from this object and DBtoStruct decodes into it.
	''' </summary>
	Private pvFields As New FieldsClass
	''' <summary>
	''' Records for btrInsertExtended. It has to be assigned before that call because the buffer
	''' size is computed from this array's length.
	''' </summary>
	Private pvFieldsExtr() As FieldsClass
	''' <summary>
	''' Byte-level image of one record, shared by StructtoDB, DBtoStruct and the marshalling calls.
	''' </summary>
	Private pvFieldsIntern As FieldsClass_priv
	''' <summary>
	''' AmountInserted is written by btrInsertExtended.
	''' </summary>
	Private pvStatExt As lybtrcom.Globals.StatExtended
	''' <summary>
	''' Filled by a successful btrGetStat.
	''' </summary>
	Private pvStatInfo As lybtrcom.Globals.StatInfo

	''' <summary>
	''' Fixed 33-byte record layout: pack 1 and one-byte Ansi chars give offsets 0-1 NumberBytes, 2
	''' null byte, 3-22 NameChars, 23 null byte, 24-26 FromNumberBytes, 27 null byte, 28-30
	''' ToNumberBytes, 31 null byte, 32 SalesBytes. Each numeric field is packed decimal with two
	''' digits per byte, and the last byte holds the final digit in its high nibble and the sign in
	''' its low nibble (12 positive, 13 negative).
	''' </summary>
	<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, pack:=1, size:=33, charset:=System.Runtime.InteropServices.CharSet.Ansi)> _
	Friend Structure FieldsClass_priv	'33 Bytes

		''' <summary>
		''' Two bytes give three digits: the high and low nibble of byte 0, then the high nibble of
		''' byte 1, next to the sign.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
		Friend NumberBytes() As Byte
		''' <summary>
		''' Written as 0 by StructtoDB and never read by DBtoStruct. The same holds for the other
		''' *_nullable bytes.
		''' </summary>
		Friend z_002_argrbez_nullable As Byte
		''' <summary>
		''' Under CharSet.Ansi these 20 chars take 20 single bytes in the record.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=20)> _
		Friend NameChars() As Char
		Friend z_023_argrnrvon_nullable As Byte
		''' <summary>
		''' Three bytes give five digits, with the sign in the low nibble of byte 2.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
		Friend FromNumberBytes() As Byte
		Friend z_027_argrnrbis_nullable As Byte
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
		Friend ToNumberBytes() As Byte
		Friend z_031_argrvk_nullable As Byte
		''' <summary>
		''' A single byte, so it holds one digit in the high nibble and the sign in the low nibble.
		''' </summary>
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
		Friend SalesBytes() As Byte

		''' <summary>
		''' Array fields of a Structure start as Nothing. This sizes them to the marshalled lengths
		''' so StructtoDB can index them before any record has been read. DBtoStruct later replaces
		''' the whole structure with arrays the marshaller sizes from SizeConst.
		''' </summary>
		Friend Sub initi()
			ReDim NumberBytes(1)
			ReDim FromNumberBytes(2)
			ReDim ToNumberBytes(2)
			ReDim SalesBytes(0)
		End Sub

	End Structure	'FieldsClass_priv

	''' <summary>
	''' Holds one record's values as .NET types. Each setter raises PropertyChanged only when the
	''' new value differs, so a record read that leaves a field unchanged produces no event for it.
	''' </summary>
	Public Class FieldsClass

		Implements System.ComponentModel.INotifyPropertyChanged

		''' <summary>
		''' Initial values are 0 and an empty string, so a new record encodes as zeros and 20
		''' spaces.
		''' </summary>
		Private fldargrnr_priv As Decimal = Convert.ToDecimal(0)
		Private fldargrbez_priv As String = String.Empty 'CHAR[20] Value
		Private fldargrnrvon_priv As Decimal = Convert.ToDecimal(0)
		Private fldargrnrbis_priv As Decimal = Convert.ToDecimal(0)
		Private fldargrvk_priv As Decimal = Convert.ToDecimal(0)

		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged


		Public Property fldargrnr() As Decimal
			Get
				Return fldargrnr_priv
			End Get
			Set(ByVal Value As Decimal)
				' Comparing first keeps repeated reads of the same record from raising events.
				If fldargrnr_priv <> Value Then
					fldargrnr_priv = Value
					OnPropertyChanged("fldargrnr")
				End If
			End Set
		End Property

		Public Property fldargrbez() As String	'CHAR[20] Value
			Get
				Return fldargrbez_priv
			End Get
			Set(ByVal Value As String)
				' VB's <> treats Nothing and an empty string as equal, so switching between them
				' raises no event.
				If fldargrbez_priv <> Value Then
					fldargrbez_priv = Value
					OnPropertyChanged("fldargrbez")
				End If
			End Set
		End Property

		Public Property fldargrnrvon() As Decimal
			Get
				Return fldargrnrvon_priv
			End Get
			Set(ByVal Value As Decimal)
				If fldargrnrvon_priv <> Value Then
					fldargrnrvon_priv = Value
					OnPropertyChanged("fldargrnrvon")
				End If
			End Set
		End Property

		Public Property fldargrnrbis() As Decimal
			Get
				Return fldargrnrbis_priv
			End Get
			Set(ByVal Value As Decimal)
				If fldargrnrbis_priv <> Value Then
					fldargrnrbis_priv = Value
					OnPropertyChanged("fldargrnrbis")
				End If
			End Set
		End Property

		Public Property fldargrvk() As Decimal
			Get
				Return fldargrvk_priv
			End Get
			Set(ByVal Value As Decimal)
				If fldargrvk_priv <> Value Then
					fldargrvk_priv = Value
					OnPropertyChanged("fldargrvk")
				End If
			End Set
		End Property

		''' <summary>
		''' Raises the event with the name exactly as given. The setters pass their own property
		''' names so bindings can match them.
		''' </summary>
		Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
		End Sub

	End Class	'FieldsClass

	''' <summary>
	''' Holds the decoded segments of key 0. KBtoVar fills sgm00_argrnr from key-buffer bytes 0-1
	''' and sgm01_argrvk from byte 3.
	''' </summary>
	Public Class KeysStruct
		Public Class Key0Fields
			Public Property sgm00_argrnr() As Decimal = Convert.ToDecimal(0)
			Public Property sgm01_argrvk() As Decimal = Convert.ToDecimal(0)
		End Class	'Key0Fields

		''' <summary>
		''' A Keys object is created with this instance, so KBtoVar can write into it without a null
		''' check unless a caller assigns Nothing to it.
		''' </summary>
		Public Property idx00_key0() As Key0Fields = New Key0Fields
	End Class	'KeysStruct

	''' <summary>
	''' NoCurrencyChange (-1) is passed to the engine as the key number. btrInsert, btrUpdate and
	''' btrInsertExtended then skip KBtoVar because the value is negative.
	''' </summary>
	Public Enum KeyName As Int32
		NoCurrencyChange = -1
		PrimaryKey = 0
	End Enum

	''' <summary>
	''' Passed as the key number of the open call to choose how the engine opens the file.
	''' </summary>
	Public Enum OpenModes As Int32
		Normal = 0
		Accelerated = -1
		Read_Only = -2
		Verify = -3
		Exclusive = -4
		Single_Engine_File_Sharing = -32
		Multi_Engine_File_Sharing = -64
	End Enum

	''' <summary>
	''' Lock bias added to a get or step operation code. For example, Single_Wait_Record_Lock with
	''' get-equal sends 100 + 5 = 105, and NoRecordLock leaves the code as it is.
	''' </summary>
	Public Enum RecordLocks As Int32
		NoRecordLock = 0
		Single_Wait_Record_Lock = 100
		Single_No_Wait_Record_Lock = 200
		Multiple_Wait_Record_Lock = 300
		Multiple_No_Wait_Record_Lock = 400
	End Enum

	''' <summary>
	''' Passed as the key number of btrUnlock to pick which lock or locks to release.
	''' </summary>
	Public Enum Unlock As Int32
		SingleRecordLock = 0
		OneRecordFromMultipleRecordLock = -1
		AllMultipleRecordLocks = -2
	End Enum


	''' <summary>
	''' Every constructor calls initi because StructtoDB writes into the record arrays by index and
	''' would fail on Nothing arrays.
	''' </summary>
	Public Sub New()
		pvFieldsIntern.initi()
	End Sub

	''' <summary>
	''' Sets the trim flag before the first read so DBtoStruct uses it from the start.
	''' </summary>
	Public Sub New(ByVal Trim_Strings As Boolean)
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub

	''' <summary>
	''' Only the folder changes: Path.Combine joins DataPath with the file name of the default path.
	''' </summary>
	Public Sub New(ByVal DataPath As String)
		pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
		pvFieldsIntern.initi()
	End Sub

	''' <summary>
	''' Combines the folder change of the DataPath constructor with the trim flag.
	''' </summary>
	Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
		pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub


	''' <summary>
	''' Each fld* property forwards to whatever object Fields holds at the time, so replacing Fields
	''' changes what these properties read and write.
	''' </summary>
	Public Property fldargrnr() As Decimal
		Get
			Return pvFields.fldargrnr
		End Get
		Set(ByVal Value As Decimal)
			pvFields.fldargrnr = Value
		End Set
	End Property

	Public Property fldargrbez() As String
		Get
			Return pvFields.fldargrbez
		End Get
		Set(ByVal Value As String)
			pvFields.fldargrbez = Value
		End Set
	End Property

	Public Property fldargrnrvon() As Decimal
		Get
			Return pvFields.fldargrnrvon
		End Get
		Set(ByVal Value As Decimal)
			pvFields.fldargrnrvon = Value
		End Set
	End Property

	Public Property fldargrnrbis() As Decimal
		Get
			Return pvFields.fldargrnrbis
		End Get
		Set(ByVal Value As Decimal)
			pvFields.fldargrnrbis = Value
		End Set
	End Property

	Public Property fldargrvk() As Decimal
		Get
			Return pvFields.fldargrvk
		End Get
		Set(ByVal Value As Decimal)
			pvFields.fldargrvk = Value
		End Set
	End Property

	''' <summary>
	''' Read by btrOpen at call time, so a change takes effect on the next open, not on a file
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

	Public Property Owner() As String
		Get
			Return pvOwnerName
		End Get
		Set(ByVal Value As String)
			pvOwnerName = Value
		End Set
	End Property

	Public Property Directory() As String
		Get
			Return pvDirectory
		End Get
		Set(ByVal Value As String)
			pvDirectory = Value
		End Set
	End Property

	Public Property Keys() As KeysStruct
		Get
			Return pvKeys
		End Get
		Set(ByVal Value As KeysStruct)
			pvKeys = Value
		End Set
	End Property

	Public Property TrimStrings() As Boolean
		Get
			Return pvTrimStrings
		End Get
		Set(ByVal Value As Boolean)
			pvTrimStrings = Value
		End Set
	End Property

	''' <summary>
	''' Replacing this object changes what StructtoDB encodes and DBtoStruct fills. Handlers
	''' attached to the previous instance no longer see record updates.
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
	''' The getter returns the stored array itself, so editing its elements changes what the next
	''' btrInsertExtended sends.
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
	''' Reports AmountInserted from the last btrInsertExtended, which is read whatever status that
	''' call returned.
	''' </summary>
	Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
		Get
			Return pvStatExt
		End Get
	End Property

	''' <summary>
	''' After a failed btrGetStat this keeps the values from the last successful one.
	''' </summary>
	Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
		Get
			Return pvStatInfo
		End Get
	End Property


	''' <summary>
	''' Decodes the engine's key buffer into Keys for key 0 only; any other key number leaves Keys
	''' untouched. Byte 3 gives sgm01_argrvk as one digit in its high nibble with the sign in its
	''' low nibble, byte 2 is not read, and bytes 0-1 give sgm00_argrnr as three digits. For
	''' example, bytes 01 2D xx 7C decode to argrnr -12 and argrvk 7.
	''' </summary>
	Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
		If pKey = 0 Then
			Dim tmpByte, i As Integer
			Dim sb As New System.Text.StringBuilder(1)
			' The high nibble is isolated by masking with 240 and dividing by 16. The division is
			' exact, so CInt only converts the type.
			Dim digit As Integer = CInt((Cmmn_ReadByte(pPtr4, 3) And 240) / 16)
			sb.Insert(0, digit)
			' 2 To 1 never runs, so sgm01_argrvk never has more than this one digit.
			For i = 2 To 1
				tmpByte = Marshal.ReadByte(pPtr4, 4 - i)
				digit = tmpByte And 15
				sb.Insert(0, digit)
				digit = CInt((tmpByte And 240) / 16)
				sb.Insert(0, digit)
			Next
			' Parse sees digits only. The sign comes afterwards from the low nibble, where 13
			' means negative and any other value leaves the number positive.
			pvKeys.idx00_key0.sgm01_argrvk = Decimal.Parse(sb.ToString())
			digit = Cmmn_ReadByte(pPtr4, 3) And 15
			If digit = 13 Then
				pvKeys.idx00_key0.sgm01_argrvk = Decimal.Negate(pvKeys.idx00_key0.sgm01_argrvk)
			End If
			sb = New System.Text.StringBuilder(2)
			digit = CInt((Cmmn_ReadByte(pPtr4, 1) And 240) / 16)
			sb.Insert(0, digit)
			' Runs once, for byte 0. Its low nibble and then its high nibble are inserted at the
			' front, so the string reads high0 low0 high1.
			For i = 2 To 2
				tmpByte = Marshal.ReadByte(pPtr4, 2 - i)
				digit = tmpByte And 15
				sb.Insert(0, digit)
				digit = CInt((tmpByte And 240) / 16)
				sb.Insert(0, digit)
			Next
			pvKeys.idx00_key0.sgm00_argrnr = Decimal.Parse(sb.ToString())
			digit = Cmmn_ReadByte(pPtr4, 1) And 15
			If digit = 13 Then
				pvKeys.idx00_key0.sgm00_argrnr = Decimal.Negate(pvKeys.idx00_key0.sgm00_argrnr)
			End If
		End If
	End Sub

	''' <summary>
	''' Copies the returned bytes into pvFieldsIntern and decodes every field into Fields, which
	''' raises PropertyChanged for each value that changes. Each number is built right to left: the
	''' high nibble of the last byte goes in first, then each earlier byte's low and high nibbles
	''' are inserted in front, and the sign nibble of the last byte, if 13, negates the parsed
	''' value.
	''' </summary>
	Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
		' PtrToStructure reads the full 33-byte layout from pPtr1 and creates new arrays of the
		' SizeConst lengths, replacing those made by initi.
		Me.pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
		Dim tmpByte, i As Integer
		Dim sb As System.Text.StringBuilder
		Dim digit As Integer

		sb = New System.Text.StringBuilder(2)
		' Example: NumberBytes 01 2C build "012", which parses to 12. With 01 2D the sign nibble
		' is 13 and the result is -12.
		digit = CInt((pvFieldsIntern.NumberBytes(1) And 240) / 16)
		sb.Insert(0, digit)
		For i = 2 To 2
			tmpByte = pvFieldsIntern.NumberBytes(2 - i)
			digit = tmpByte And 15
			sb.Insert(0, digit)
			digit = CInt((tmpByte And 240) / 16)
			sb.Insert(0, digit)
		Next
		pvFields.fldargrnr = Decimal.Parse(sb.ToString())
		digit = pvFieldsIntern.NumberBytes(1) And 15
		If digit = 13 Then
			pvFields.fldargrnr = Decimal.Negate(pvFields.fldargrnr)
		End If

		' Untrimmed, the name keeps all 20 characters, including the spaces StructtoDB pads with.
		If pvTrimStrings Then
			pvFields.fldargrbez = New String(pvFieldsIntern.NameChars).Trim()
		Else
			pvFields.fldargrbez = New String(pvFieldsIntern.NameChars)
		End If

		' Five digits from three bytes, e.g. 01 23 4C build "01234", which parses to 1234.
		sb = New System.Text.StringBuilder(3)
		digit = CInt((pvFieldsIntern.FromNumberBytes(2) And 240) / 16)
		sb.Insert(0, digit)
		For i = 2 To 3
			' 3 - i walks from byte 1 down to byte 0, so each earlier byte's digits end up further
			' left.
			tmpByte = pvFieldsIntern.FromNumberBytes(3 - i)
			digit = tmpByte And 15
			sb.Insert(0, digit)
			digit = CInt((tmpByte And 240) / 16)
			sb.Insert(0, digit)
		Next
		pvFields.fldargrnrvon = Decimal.Parse(sb.ToString())
		digit = pvFieldsIntern.FromNumberBytes(2) And 15
		If digit = 13 Then
			pvFields.fldargrnrvon = Decimal.Negate(pvFields.fldargrnrvon)
		End If

		' Same decoding as FromNumberBytes, applied to the three ToNumberBytes.
		sb = New System.Text.StringBuilder(3)
		digit = CInt((pvFieldsIntern.ToNumberBytes(2) And 240) / 16)
		sb.Insert(0, digit)
		For i = 2 To 3
			tmpByte = pvFieldsIntern.ToNumberBytes(3 - i)
			digit = tmpByte And 15
			sb.Insert(0, digit)
			digit = CInt((tmpByte And 240) / 16)
			sb.Insert(0, digit)
		Next
		pvFields.fldargrnrbis = Decimal.Parse(sb.ToString())
		digit = pvFieldsIntern.ToNumberBytes(2) And 15
		If digit = 13 Then
			pvFields.fldargrnrbis = Decimal.Negate(pvFields.fldargrnrbis)
		End If

		' The loop below is empty (2 To 1), so the value is the single high-nibble digit, e.g. 7C
		' gives 7 and 7D gives -7.
		sb = New System.Text.StringBuilder(1)
		digit = CInt((pvFieldsIntern.SalesBytes(0) And 240) / 16)
		sb.Insert(0, digit)
		For i = 2 To 1
			tmpByte = pvFieldsIntern.SalesBytes(1 - i)
			digit = tmpByte And 15
			sb.Insert(0, digit)
			digit = CInt((tmpByte And 240) / 16)
			sb.Insert(0, digit)
		Next
		pvFields.fldargrvk = Decimal.Parse(sb.ToString())
		digit = pvFieldsIntern.SalesBytes(0) And 15
		If digit = 13 Then
			pvFields.fldargrvk = Decimal.Negate(pvFields.fldargrvk)
		End If
	End Sub

	''' <summary>
	''' Encodes Fields into pvFieldsIntern and marshals the 33-byte image to pPtr2, the data buffer
	''' insert and update send. Each number is formatted without decimals, its sign nibble is chosen
	''' and non-digits are stripped. Digits are then packed from the right: the last digit goes into
	''' the high nibble of the last byte next to the sign, earlier digits fill preceding bytes two
	''' per byte, and leftover leading bytes are zeroed.
	''' </summary>
	Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
		Dim idx, i As Integer
		' "F0" formats with no fraction digits, so the record never holds a fractional part.
		Dim numStr As String = pvFields.fldargrnr.ToString("F0")
		Dim hiDigit, loDigit, sign As Integer

		' 12 and 13 are the sign nibbles DBtoStruct recognises. The minus sign itself is removed
		' with the other non-digits just below.
		If numStr(0) = "-" Then
			sign = 13
		Else
			sign = 12
		End If
		' Walking backwards means removing a character never shifts the characters still to be
		' checked.
		For i = numStr.Length - 1 To 0 Step -1
			If Not Cmmn_IsDigit(numStr(i)) Then
				numStr = numStr.Remove(i, 1)
			End If
		Next
		' idx starts at the byte just before the sign byte, which for the two NumberBytes is byte
		' 0.
		idx = 0
		' Example 12: byte 1 = 12 + 2*16 = 0x2C. The loop is skipped because i = 0, and the branch
		' below stores 1 in byte 0, giving 01 2C.
		hiDigit = Cmmn_ChrToInt(numStr(numStr.Length - 1))
		pvFieldsIntern.NumberBytes(1) = CByte(sign + hiDigit * 16)
		i = numStr.Length - 2
		' Packs two digits per byte, the later digit in the low nibble. It stops when digits or
		' bytes run out, so for 1234 only 234 fits (23 4C) and the leading 1 is not written.
		Do While i > 0 And idx >= 0
			loDigit = Cmmn_ChrToInt(numStr(i))
			hiDigit = Cmmn_ChrToInt(numStr(i - 1))
			pvFieldsIntern.NumberBytes(idx) = CByte(loDigit + hiDigit * 16)
			idx -= 1
			i -= 2
		Loop
		' An odd digit left at the front goes alone into the low nibble of the next byte, with a 0
		' high nibble.
		If i >= 0 AndAlso idx >= 0 Then
			pvFieldsIntern.NumberBytes(idx) = CByte(Cmmn_ChrToInt(numStr(i)))
			idx -= 1
		End If
		' Zeroes the leading bytes no digit reached. For the value 0, byte 0 becomes 00 and byte 1
		' becomes 0C.
		For idx = idx To 0 Step -1
			pvFieldsIntern.NumberBytes(idx) = 0
		Next

		pvFieldsIntern.z_002_argrbez_nullable = 0
		' PadRight fills short names with spaces up to the 20 marshalled characters.
		pvFieldsIntern.NameChars = pvFields.fldargrbez.PadRight(20).ToCharArray()
		pvFieldsIntern.z_023_argrnrvon_nullable = 0

		numStr = pvFields.fldargrnrvon.ToString("F0")
		If numStr(0) = "-" Then
			sign = 13
		Else
			sign = 12
		End If
		For i = numStr.Length - 1 To 0 Step -1
			If Not Cmmn_IsDigit(numStr(i)) Then
				numStr = numStr.Remove(i, 1)
			End If
		Next
		' With three bytes and the sign in byte 2, packing starts at byte 1 and up to five digits
		' fit, e.g. 1234 becomes 01 23 4C.
		idx = 1
		hiDigit = Cmmn_ChrToInt(numStr(numStr.Length - 1))
		pvFieldsIntern.FromNumberBytes(2) = CByte(sign + hiDigit * 16)
		i = numStr.Length - 2
		Do While i > 0 And idx >= 0
			loDigit = Cmmn_ChrToInt(numStr(i))
			hiDigit = Cmmn_ChrToInt(numStr(i - 1))
			pvFieldsIntern.FromNumberBytes(idx) = CByte(loDigit + hiDigit * 16)
			idx -= 1
			i -= 2
		Loop
		If i >= 0 AndAlso idx >= 0 Then
			pvFieldsIntern.FromNumberBytes(idx) = CByte(Cmmn_ChrToInt(numStr(i)))
			idx -= 1
		End If
		For idx = idx To 0 Step -1
			pvFieldsIntern.FromNumberBytes(idx) = 0
		Next

		pvFieldsIntern.z_027_argrnrbis_nullable = 0

		' Same packing as fldargrnrvon, into the three ToNumberBytes.
		numStr = pvFields.fldargrnrbis.ToString("F0")
		If numStr(0) = "-" Then
			sign = 13
		Else
			sign = 12
		End If
		For i = numStr.Length - 1 To 0 Step -1
			If Not Cmmn_IsDigit(numStr(i)) Then
				numStr = numStr.Remove(i, 1)
			End If
		Next
		idx = 1
		hiDigit = Cmmn_ChrToInt(numStr(numStr.Length - 1))
		pvFieldsIntern.ToNumberBytes(2) = CByte(sign + hiDigit * 16)
		i = numStr.Length - 2
		Do While i > 0 And idx >= 0
			loDigit = Cmmn_ChrToInt(numStr(i))
			hiDigit = Cmmn_ChrToInt(numStr(i - 1))
			pvFieldsIntern.ToNumberBytes(idx) = CByte(loDigit + hiDigit * 16)
			idx -= 1
			i -= 2
		Loop
		If i >= 0 AndAlso idx >= 0 Then
			pvFieldsIntern.ToNumberBytes(idx) = CByte(Cmmn_ChrToInt(numStr(i)))
			idx -= 1
		End If
		For idx = idx To 0 Step -1
			pvFieldsIntern.ToNumberBytes(idx) = 0
		Next

		pvFieldsIntern.z_031_argrvk_nullable = 0

		numStr = pvFields.fldargrvk.ToString("F0")
		If numStr(0) = "-" Then
			sign = 13
		Else
			sign = 12
		End If
		For i = numStr.Length - 1 To 0 Step -1
			If Not Cmmn_IsDigit(numStr(i)) Then
				numStr = numStr.Remove(i, 1)
			End If
		Next
		' idx = -1 because the only byte is also the sign byte, so just the last digit is stored.
		' 7 becomes 7C, and 12 keeps only the 2 (2C).
		idx = -1
		hiDigit = Cmmn_ChrToInt(numStr(numStr.Length - 1))
		pvFieldsIntern.SalesBytes(0) = CByte(sign + hiDigit * 16)
		i = numStr.Length - 2
		Do While i > 0 And idx >= 0
			loDigit = Cmmn_ChrToInt(numStr(i))
			hiDigit = Cmmn_ChrToInt(numStr(i - 1))
			pvFieldsIntern.SalesBytes(idx) = CByte(loDigit + hiDigit * 16)
			idx -= 1
			i -= 2
		Loop
		If i >= 0 AndAlso idx >= 0 Then
			pvFieldsIntern.SalesBytes(idx) = CByte(Cmmn_ChrToInt(numStr(i)))
			idx -= 1
		End If
		For idx = idx To 0 Step -1
			pvFieldsIntern.SalesBytes(idx) = 0
		Next

		' Writes the 33-byte image into the caller's unmanaged buffer, which has to hold at least
		' 33 bytes.
		Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
	End Sub


	''' <summary>
	''' Opens the file at DataPath in the given Mode, with the engine filling pvPB. The path travels
	''' in the key-buffer slot and the owner name in the data-buffer slot, both as zero-terminated
	''' bytes in the system default ANSI encoding.
	''' </summary>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
		Dim ownerPtr As IntPtr
		Dim ownerLen As Short
		' The appended character only reserves a byte. The 0 written at pathLen - 2 overwrites it,
		' so the engine sees pvDataPath followed by a terminator.
		Dim pathStr As String = pvDataPath & Cmmn_GetChar(32)
		Dim pathPtr As IntPtr
		' Example: a 10-byte path plus the appended character encodes to 11 bytes, so pathLen =
		' 12. Bytes 0-10 are copied, byte 10 becomes the terminator, and byte 11 is never written.
		Dim pathLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(pathStr) + 1)
		pathPtr = Marshal.AllocHGlobal(pathLen)
		' A blank owner sends a null data buffer with length 0.
		If pvOwnerName.Trim().Length = 0 Then
			ownerLen = 0
			ownerPtr = IntPtr.Zero
		Else
			' The length counts characters of the name plus one for the terminator, and that many
			' bytes are allocated.
			ownerLen = CShort(pvOwnerName.Length + 1)
			ownerPtr = Marshal.AllocHGlobal(ownerLen)
			Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, ownerPtr, ownerLen - 1)
			Cmmn_WriteByte(ownerPtr, ownerLen - 1, 0)
		End If
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pathStr), 0, pathPtr, pathLen - 1)
		Cmmn_WriteByte(pathPtr, pathLen - 2, 0)
		' Mode travels as the key number, and 255 is passed as the key length whatever pathLen is.
		Dim status As Short = lybtrcom.Func.BTRCALLID(0, pvPB, ownerPtr, ownerLen, pathPtr, 255, CShort(Mode), ClientId)
		' The owner buffer exists only when ownerLen > 0, so it is freed only then. Both buffers
		' are freed whatever the status.
		If ownerLen > 0 Then
			Marshal.FreeHGlobal(ownerPtr)
		End If
		Marshal.FreeHGlobal(pathPtr)
		Return status
	End Function

	''' <summary>
	''' Same open sequence as above, through BTRCALL without a client id.
	''' </summary>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
		Dim ownerPtr As IntPtr
		Dim ownerLen As Short
		Dim pathStr As String = pvDataPath & Cmmn_GetChar(32)
		Dim pathPtr As IntPtr
		Dim pathLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(pathStr) + 1)
		pathPtr = Marshal.AllocHGlobal(pathLen)
		If pvOwnerName.Trim().Length = 0 Then
			ownerLen = 0
			ownerPtr = IntPtr.Zero
		Else
			ownerLen = CShort(pvOwnerName.Length + 1)
			ownerPtr = Marshal.AllocHGlobal(ownerLen)
			Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, ownerPtr, ownerLen - 1)
			Cmmn_WriteByte(ownerPtr, ownerLen - 1, 0)
		End If
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pathStr), 0, pathPtr, pathLen - 1)
		Cmmn_WriteByte(pathPtr, pathLen - 2, 0)
		Dim status As Short = lybtrcom.Func.BTRCALL(0, pvPB, ownerPtr, ownerLen, pathPtr, 255, CShort(Mode))
		If ownerLen > 0 Then
			Marshal.FreeHGlobal(ownerPtr)
		End If
		Marshal.FreeHGlobal(pathPtr)
		Return status
	End Function

	''' <summary>
	''' Closes the file held in pvPB. No data or key buffer is sent and the data length is 0.
	''' </summary>
	Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
		Dim dataPtr As IntPtr
		Dim dataLen As Short = 0
		Return lybtrcom.Func.BTRCALLID(1, pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
	End Function

	Public Overridable Function btrClose() As Short
		Dim dataPtr As IntPtr
		Dim dataLen As Short = 0
		Return lybtrcom.Func.BTRCALL(1, pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
	End Function

	''' <summary>
	''' Encodes Fields into a fresh 33-byte buffer and inserts it as a new record. Fields itself is
	''' not changed. On success with a non-negative key number, the key buffer the engine returns is
	''' decoded into Keys.
	''' </summary>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		StructtoDB(dataPtr)
		Dim status As Short = lybtrcom.Func.BTRCALLID(2, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		' A negative key number, i.e. NoCurrencyChange, skips the key decoding even on success.
		If Key_nr >= 0 AndAlso status = 0 Then
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same insert as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		StructtoDB(dataPtr)
		Dim status As Short = lybtrcom.Func.BTRCALL(2, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If Key_nr >= 0 AndAlso status = 0 Then
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Rewrites the record pvPB is currently positioned on with the values in Fields. On success
	''' with a non-negative key number, Keys is refreshed from the returned key.
	''' </summary>
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		StructtoDB(dataPtr)
		Dim status As Short = lybtrcom.Func.BTRCALLID(3, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If Key_nr >= 0 AndAlso status = 0 Then
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same update as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		StructtoDB(dataPtr)
		Dim status As Short = lybtrcom.Func.BTRCALL(3, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If Key_nr >= 0 AndAlso status = 0 Then
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Deletes the record pvPB is positioned on. No data or key buffer is sent.
	''' </summary>
	Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
		Dim dataPtr As IntPtr
		Dim dataLen As Short = 0
		Return lybtrcom.Func.BTRCALLID(4, pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
	End Function

	Public Overridable Function btrDelete() As Short
		Dim dataPtr As IntPtr
		Dim dataLen As Short = 0
		Return lybtrcom.Func.BTRCALL(4, pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
	End Function

	''' <summary>
	''' Shorthand with no lock bias.
	''' </summary>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
		Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Looks up the record whose key equals the one VartoKB builds from Keys for Key_nr. On success
	''' the record goes to Fields and the returned key to Keys. The operation code is 5 plus the
	''' lock bias, e.g. 205 with Single_No_Wait_Record_Lock.
	''' </summary>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 5), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same lookup as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 5), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Moves to the next record along Key_nr using operation 6 plus the lock bias. The key buffer
	''' is rebuilt from Keys on every call, and a successful call refreshes Keys, so the next call
	''' starts from the key just returned.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same step as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
		Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Leaves the engine's key buffer with the caller. With IntPtr.Zero, it allocates pbKBL bytes,
	''' fills them from Keys and returns the pointer through KeyBuffer. Later calls pass that memory
	''' as the engine left it. Keys is not updated, and the caller frees KeyBuffer with
	''' Marshal.FreeHGlobal once done.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short
		' IntPtr.Zero marks the first call of a walk. Any other value is taken as a key buffer of
		' at least pbKBL bytes from an earlier call.
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, CShort(Key_nr))
			status = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
			If status = 0 Then
				DBtoStruct(dataPtr, dataLen)
			End If
		Else
			status = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
			If status = 0 Then
				DBtoStruct(dataPtr, dataLen)
			End If
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same KeyBuffer handling as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, CShort(Key_nr))
			status = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
			If status = 0 Then
				DBtoStruct(dataPtr, dataLen)
			End If
		Else
			status = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
			If status = 0 Then
				DBtoStruct(dataPtr, dataLen)
			End If
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Shorthand with no lock bias. KeyBuffer is passed through by reference, so a newly allocated
	''' buffer still reaches the caller.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
		Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
		Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Moves to the previous record along Key_nr using operation 7 plus the lock bias. Keys is
	''' rebuilt before the call and refreshed after it, as in btrGetNext.
	''' </summary>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
		Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Previous-direction counterpart of the KeyBuffer overload of btrGetNext. The same ownership
	''' rule applies: the caller frees the buffer allocated on the first call.
	''' </summary>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, CShort(Key_nr))
			status = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
			If status = 0 Then
				DBtoStruct(dataPtr, dataLen)
			End If
		Else
			status = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
			If status = 0 Then
				DBtoStruct(dataPtr, dataLen)
			End If
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short
		If KeyBuffer.Equals(IntPtr.Zero) Then
			KeyBuffer = Marshal.AllocHGlobal(pbKBL)
			VartoKB(KeyBuffer, CShort(Key_nr))
			status = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
			If status = 0 Then
				DBtoStruct(dataPtr, dataLen)
			End If
		Else
			status = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
			If status = 0 Then
				DBtoStruct(dataPtr, dataLen)
			End If
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
		Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
		Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	End Function

	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
		Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Finds the first record whose key is greater than the one built from Keys, using operation 8
	''' plus the lock bias. On success Fields and Keys both take the found record's values.
	''' </summary>
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 8), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same search as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 8), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
		Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Greater-than-or-equal search, operation 9 plus the lock bias, with the same buffer handling
	''' as btrGetGreater.
	''' </summary>
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 9), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same search as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 9), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
		Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Less-than search, operation 10 plus the lock bias. Keys supplies the starting key and
	''' receives the found one.
	''' </summary>
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 10), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same search as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 10), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
		Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Less-than-or-equal search, operation 11 plus the lock bias.
	''' </summary>
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 11), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same search as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 11), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
		Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first record along Key_nr using operation 12 plus the lock bias. VartoKB is not
	''' called, so the key buffer goes out uninitialised, but on success the returned key still
	''' lands in Keys.
	''' </summary>
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 12), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same read as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 12), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
		Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the last record along Key_nr using operation 13 plus the lock bias. As with
	''' btrGetFirst, no key is built beforehand.
	''' </summary>
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 13), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same read as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 13), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Requests file statistics into a 32767-byte buffer and copies the fixed leading fields into
	''' StatInformation: record length (2 bytes at 0), page size (2 at 2), index count (1 at 4),
	''' file version (1 at 5) and record count (4 at 6). Key number -1 is sent, and the key buffer
	''' is allocated but not read back.
	''' </summary>
	Public Overridable Function btrGetStat() As Short
		Dim dataLen As Short = Short.MaxValue
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim status As Short = lybtrcom.Func.BTRCALL(15, pvPB, dataPtr, dataLen, keyPtr, pbKBL, -1)
		If status = 0 Then
			pvStatInfo.RecordLength = Cmmn_ReadInt16(dataPtr, 0)
		End If
		If status = 0 Then
			pvStatInfo.PageSize = Cmmn_ReadInt16(dataPtr, 2)
		End If
		If status = 0 Then
			pvStatInfo.NrOfIndexes = Cmmn_ReadByte(dataPtr, 4)
		End If
		If status = 0 Then
			pvStatInfo.FileVersion = Cmmn_ReadByte(dataPtr, 5)
		End If
		If status = 0 Then
			pvStatInfo.RecordCount = Cmmn_ReadInt32(dataPtr, 6)
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Sends pvDirectory, 0-terminated, in the key-buffer slot without a position block. An empty
	''' Directory sends only the terminator.
	''' </summary>
	Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
		Dim dirPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, dirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Cmmn_WriteByte(dirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
		Dim status As Short
		Dim dataLen As Short = 0
		status = lybtrcom.Func.BTRCALLID(17, Nothing, IntPtr.Zero, dataLen, dirPtr, 0, 0, ClientId)
		Marshal.FreeHGlobal(dirPtr)
		Return status
	End Function

	''' <summary>
	''' Same as the client-id overload above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrSetDirectory() As Short
		Dim dirPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, dirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Cmmn_WriteByte(dirPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
		Dim status As Short
		Dim dataLen As Short = 0
		status = lybtrcom.Func.BTRCALL(17, Nothing, IntPtr.Zero, dataLen, dirPtr, 0, 0)
		Marshal.FreeHGlobal(dirPtr)
		Return status
	End Function

	''' <summary>
	''' Asks for the current directory of Disk_Drive_nr, which is sent as the key number, into a
	''' 255-byte key buffer. On success the zero-terminated ANSI text replaces Directory. On failure
	''' Directory keeps its value.
	''' </summary>
	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
		Dim dirPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim status As Short
		Dim dataLen As Short = 0
		status = lybtrcom.Func.BTRCALLID(18, Nothing, IntPtr.Zero, dataLen, dirPtr, pbKBL, Disk_Drive_nr, ClientId)
		If status = 0 Then
			pvDirectory = Marshal.PtrToStringAnsi(dirPtr)
		End If
		Marshal.FreeHGlobal(dirPtr)
		Return status
	End Function

	''' <summary>
	''' Same request as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
		Dim dirPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Dim status As Short
		Dim dataLen As Short = 0
		status = lybtrcom.Func.BTRCALL(18, Nothing, IntPtr.Zero, dataLen, dirPtr, pbKBL, Disk_Drive_nr)
		If status = 0 Then
			pvDirectory = Marshal.PtrToStringAnsi(dirPtr)
		End If
		Marshal.FreeHGlobal(dirPtr)
		Return status
	End Function

	''' <summary>
	''' Position has to point to at least 4 bytes. The engine writes the current record's position
	''' there, and btrGetDirectRecord reads those same 4 bytes back.
	''' </summary>
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 4
		Return lybtrcom.Func.BTRCALLID(22, pvPB, Position, dataLen, IntPtr.Zero, 0, 0, ClientId)
	End Function

	''' <summary>
	''' Same as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
		Dim dataLen As Short = 4
		Return lybtrcom.Func.BTRCALL(22, pvPB, Position, dataLen, IntPtr.Zero, 0, 0)
	End Function

	''' <summary>
	''' Shorthand with no lock bias.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
		Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
		Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' The 4-byte position is copied into the start of the data buffer, and on success the same
	''' buffer is overwritten with the record. The key buffer receives the key, but Keys is not updated.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt32(dataPtr, 0, Cmmn_ReadInt32(Position, 0))
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 23), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same as the overload above, through BTRCALL: the position is copied into the data buffer,
	''' and only Fields is updated on success.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt32(dataPtr, 0, Cmmn_ReadInt32(Position, 0))
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 23), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Shorthand with no lock bias.
	''' </summary>
	Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
		Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrStepNext() As Short
		Return btrStepNext(RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Moves to the next record in physical order with operation 24 plus the lock bias. No key
	''' buffer is sent (null, length 0, key number 0), so Keys is not updated.
	''' </summary>
	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 24), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same step as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 24), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' With a position, its 4 bytes are sent to name the record whose lock is released. For IntPtr,
	''' Nothing is the same as IntPtr.Zero, and either sends length 0. Example:
	''' AllMultipleRecordLocks with IntPtr.Zero sends length 0 and key number -2.
	''' </summary>
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			dataLen = 0
		Else
			dataLen = 4
		End If
		Return lybtrcom.Func.BTRCALLID(27, pvPB, Position, dataLen, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
	End Function

	''' <summary>
	''' Same unlock as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr) As Short
		Dim dataLen As Short
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			dataLen = 0
		Else
			dataLen = 4
		End If
		Return lybtrcom.Func.BTRCALL(27, pvPB, Position, dataLen, IntPtr.Zero, 0, CShort(UnlockKey))
	End Function

	''' <summary>
	''' Sends operation 30 on pvPB with no data and no key.
	''' </summary>
	Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 0
		Return lybtrcom.Func.BTRCALLID(30, pvPB, IntPtr.Zero, dataLen, IntPtr.Zero, 0, 0, ClientId)
	End Function

	Public Overridable Function btrClearOwner() As Short
		Dim dataLen As Short = 0
		Return lybtrcom.Func.BTRCALL(30, pvPB, IntPtr.Zero, dataLen, IntPtr.Zero, 0, 0)
	End Function

	Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
		Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrStepFirst() As Short
		Return btrStepFirst(RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the first record in physical order with operation 33 plus the lock bias. Only Fields
	''' is updated.
	''' </summary>
	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 33), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 33), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
		Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrStepLast() As Short
		Return btrStepLast(RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Reads the last record in physical order with operation 34 plus the lock bias. Only Fields is
	''' updated.
	''' </summary>
	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 34), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 34), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
		Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrStepPrevious() As Short
		Return btrStepPrevious(RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Steps to the previous record in physical order with operation 35 plus the lock bias. Only
	''' Fields is updated.
	''' </summary>
	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 35), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 35), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Inserts all entries of Fields_ext in one call. The buffer holds 35 bytes per entry plus 2,
	''' e.g. 3 entries give 107 bytes, and VartoDB_ext fills it. More than 936 entries overflow the
	''' Short length and CShort throws. The first two bytes are read into AmountInserted whatever
	''' the status. Keys is decoded only on success with a non-negative key number.
	''' </summary>
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = CShort(35 * pvFieldsExtr.Length + 2)
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(dataPtr)
		Dim status As Short = lybtrcom.Func.BTRCALLID(40, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If Key_nr >= 0 AndAlso status = 0 Then
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		pvStatExt.AmountInserted = Cmmn_ReadInt16(dataPtr, 0)
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same extended insert as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
		Dim dataLen As Short = CShort(35 * pvFieldsExtr.Length + 2)
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(dataPtr)
		Dim status As Short = lybtrcom.Func.BTRCALL(40, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If Key_nr >= 0 AndAlso status = 0 Then
			KBtoVar(keyPtr, CShort(Key_nr))
		End If
		pvStatExt.AmountInserted = Cmmn_ReadInt16(dataPtr, 0)
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Shorthand with no lock bias.
	''' </summary>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
		Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
	End Function

	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
		Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
	End Function

	''' <summary>
	''' Writes Percentage as a 2-byte value at the start of the data buffer. The engine then
	''' replaces the buffer with the record at that relative position along Key_nr, using operation
	''' 44 plus the lock bias. Only Fields is updated, not Keys.
	''' </summary>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt16(dataPtr, 0, Percentage)
		Dim status As Short = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 44), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
		Dim dataLen As Short = 33
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		Cmmn_WriteInt16(dataPtr, 0, Percentage)
		Dim status As Short = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 44), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			DBtoStruct(dataPtr, dataLen)
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Builds the key from Keys and asks for its relative position along Key_nr with operation 45.
	''' On success the 2-byte result at the start of the 4-byte data buffer goes to Percentage.
	''' Otherwise Percentage keeps the value the caller passed.
	''' </summary>
	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
		Dim dataLen As Short = 4
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALLID(45, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
		If status = 0 Then
			Percentage = Cmmn_ReadInt16(dataPtr, 0)
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function

	''' <summary>
	''' Same as above, through BTRCALL.
	''' </summary>
	Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
		Dim dataLen As Short = 4
		Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
		Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
		VartoKB(keyPtr, CShort(Key_nr))
		Dim status As Short = lybtrcom.Func.BTRCALL(45, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
		If status = 0 Then
			Percentage = Cmmn_ReadInt16(dataPtr, 0)
		End If
		Marshal.FreeHGlobal(keyPtr)
		Marshal.FreeHGlobal(dataPtr)
		Return status
	End Function
End Class	'BtrieveTable

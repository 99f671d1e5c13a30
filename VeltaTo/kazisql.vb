' Wraps one Btrieve data file as a class: each public btr method allocates unmanaged data and key
' buffers, calls Func.BTRCALL or, when a client ID is given, Func.BTRCALLID with an operation
' code, and frees the buffers again. Record contents move between the 498-byte unmanaged layout
' FieldsClass_priv and the managed FieldsClass held in pvFields. StructtoDB packs the managed
' values before writes, and DBtoStruct unpacks a returned record after a successful read. Numbers
' are stored as packed decimal with a sign nibble of C or D. The position block pvPB is shared by
' all file operations, so btrOpen comes first, and keyed calls return their key into Keys through
' KBtoVar.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Globalization
Imports lybtrcom

Partial Public Class BtrieveTable31

	'Variables
	Private pvPB(127) As Byte
	''' <summary>
	''' Length used for every key buffer allocation and passed as the key length; KBtoVar reads only
	''' the first three bytes of it for key 0.
	''' </summary>
	Private pbKBL As Int16 = 255
	Private pvPtr As IntPtr
	Private pvStBld As New StringBuilder
	Private pvPtr2 As IntPtr
	Private pvGC As GCHandle
	Private pvaBt(249) As Byte
	Private pva16(0) As UInt16
	Private pva32(0) As UInt32
	Private pva64(0) As UInt64
	Private pvaSng(0) As Single
	Private pvaDbl(0) As Double

	''' <summary>
	''' Default file; the DataPath constructors keep only its file name and place it under the
	''' folder they are given.
	''' </summary>
	Private pvDataPath As String = "k:\testkasse\psql\kazisql.mkd"
	''' <summary>
	''' Input of btrSetDirectory and output of btrGetDirectory.
	''' </summary>
	Private pvDirectory As String = String.Empty
	''' <summary>
	''' Owner name sent by btrOpen; an empty or whitespace-only value means no owner buffer is
	''' passed at all.
	''' </summary>
	Private pvOwnerName As String = String.Empty
	''' <summary>
	''' Receives the key values that KBtoVar decodes after successful keyed calls.
	''' </summary>
	Private pvKeys As New KeysStruct
	''' <summary>
	''' When True, DBtoStruct trims the fixed-width text fields it reads; StructtoDB pads them back
	''' to full width either way.
	''' </summary>
	Private pvTrimStrings As Boolean = False
	''' <summary>
	''' Managed copy of the current record: DBtoStruct fills it after reads and StructtoDB reads it
	''' before inserts and updates.
	''' </summary>
	Private pvFields As New FieldsClass
	''' <summary>
	''' Record array for btrInsertExtended; it stays Nothing until Fields_ext is assigned.
	''' </summary>
	Private pvFieldsExtr() As FieldsClass
	''' <summary>
	''' Unmanaged-layout mirror of pvFields; its packed byte arrays must exist before StructtoDB
	''' indexes them, which is why every constructor calls initi.
	''' </summary>
	Private pvFieldsIntern As FieldsClass_priv
	''' <summary>
	''' Filled by btrInsertExtended with the count read back from the data buffer.
	''' </summary>
	Private pvStatExt As Globals.StatExtended
	''' <summary>
	''' Filled by btrGetStat only when the statistics call succeeds.
	''' </summary>
	Private pvStatInfo As Globals.StatInfo

	'Constructors
	Public Sub New()
		' Allocates the five packed-number arrays; without this the first insert or update would
		' index Nothing.
		pvFieldsIntern.initi()
	End Sub

	Public Sub New(ByVal Trim_Strings As Boolean)
		' Same as the default constructor, with the trimming choice for text fields read back by
		' DBtoStruct.
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub

	Public Sub New(ByVal DataPath As String)
		' Example: DataPath "d:\data" gives "d:\data\kazisql.mkd"; the folder part of the default
		' path is discarded and only the file name is kept.
		pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
		pvFieldsIntern.initi()
	End Sub

	Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
		' Combines the folder as in the one-argument constructor, then sets trimming.
		pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
		pvTrimStrings = Trim_Strings
		pvFieldsIntern.initi()
	End Sub

	'Properties
	Public Property fldzizinr() As Decimal
		Get
			Return pvFields.fldzizinr
		End Get
		Set(ByVal Value As Decimal)
			pvFields.fldzizinr = Value
		End Set
	End Property

	''' <summary>
	''' Stored in 30 characters; StructtoDB pads shorter values with spaces.
	''' </summary>
	Public Property fldziname() As String
		Get
			Return pvFields.fldziname
		End Get
		Set(ByVal Value As String)
			pvFields.fldziname = Value
		End Set
	End Property

	''' <summary>
	''' Stored with two decimals in nine packed bytes: 15 digits before the separator and 2 after.
	''' </summary>
	Public Property fldzitinr() As Decimal
		Get
			Return pvFields.fldzitinr
		End Get
		Set(ByVal Value As Decimal)
			pvFields.fldzitinr = Value
		End Set
	End Property

	''' <summary>
	''' Stored in 250 characters, padded with spaces by StructtoDB.
	''' </summary>
	Public Property Info() As String
		Get
			Return pvFields.Info
		End Get
		Set(ByVal Value As String)
			pvFields.Info = Value
		End Set
	End Property

	''' <summary>
	''' Packed like fldzizinr: three bytes, whole number, up to five digits.
	''' </summary>
	Public Property fldzizinrmitnachkomma() As Decimal
		Get
			Return pvFields.fldzizinrmitnachkomma
		End Get
		Set(ByVal Value As Decimal)
			pvFields.fldzizinrmitnachkomma = Value
		End Set
	End Property

	''' <summary>
	''' Whole number in four packed bytes, so up to seven digits fit.
	''' </summary>
	Public Property fldziank() As Decimal
		Get
			Return pvFields.fldziank
		End Get
		Set(ByVal Value As Decimal)
			pvFields.fldziank = Value
		End Set
	End Property

	''' <summary>
	''' Whole number in four packed bytes, up to seven digits, like fldziank.
	''' </summary>
	Public Property fldziabr() As Decimal
		Get
			Return pvFields.fldziabr
		End Get
		Set(ByVal Value As Decimal)
			pvFields.fldziabr = Value
		End Set
	End Property

	''' <summary>
	''' Stored in 20 characters, padded with spaces by StructtoDB.
	''' </summary>
	Public Property ReferenceNumber() As String
		Get
			Return pvFields.ReferenceNumber
		End Get
		Set(ByVal Value As String)
			pvFields.ReferenceNumber = Value
		End Set
	End Property

	''' <summary>
	''' Stored in 60 characters, padded with spaces by StructtoDB.
	''' </summary>
	Public Property fldzianrede() As String
		Get
			Return pvFields.fldzianrede
		End Get
		Set(ByVal Value As String)
			pvFields.fldzianrede = Value
		End Set
	End Property

	''' <summary>
	''' Stored in 10 characters, padded with spaces by StructtoDB.
	''' </summary>
	Public Property fldziarra() As String
		Get
			Return pvFields.fldziarra
		End Get
		Set(ByVal Value As String)
			pvFields.fldziarra = Value
		End Set
	End Property

	''' <summary>
	''' Stored in 95 characters, the last field of the 498-byte layout.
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
	''' Read only by btrOpen, which sends it as a NUL-terminated string in the key buffer; setting
	''' it has no effect until the next open.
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
	''' Read by btrOpen; whitespace-only values are treated as no owner.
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
	''' Set before btrSetDirectory; btrGetDirectory overwrites it on success.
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
	''' Replacing the object makes KBtoVar write into the new one on the next keyed call.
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
	''' Checked by DBtoStruct on each read, so changing it affects the next record unpacked.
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
	''' All forwarding properties, DBtoStruct and StructtoDB use whatever object is set here;
	''' handlers attached to a replaced object no longer see record reads.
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
	''' Must be assigned before btrInsertExtended, which sizes its buffer from the array length.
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
	''' Holds the AmountInserted value from the last btrInsertExtended call.
	''' </summary>
	Public ReadOnly Property ExtendedStatInfo() As Globals.StatExtended
		Get
			Return pvStatExt
		End Get
	End Property

	''' <summary>
	''' Holds the values from the last successful btrGetStat call.
	''' </summary>
	Public ReadOnly Property StatInformation() As Globals.StatInfo
		Get
			Return pvStatInfo
		End Get
	End Property


	'Methoden
	Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)

		If pKey = KeyName.Key0 Then
			Dim vX4, i4 As Int32

			'here all keys have to be transported from the Keybuffer into the Key vars
			Dim NumString As New StringBuilder(3)
			' Byte 2 holds the last digit in its high nibble and the sign in its low nibble.
			Dim NumInt As Integer = (Translate.Cmmn_ReadByte(pPtr4, 2) And &HF0) / 16 'get left number
			NumString.Insert(0, NumInt)
			' Bytes 1 and then 0 are read and their digits prepended, low nibble first, so the
			' string grows from the right. Example: bytes 01 23 4C give 4, 34, 234, 1234, 01234.
			For i4 = 2 To 3
				vX4 = Marshal.ReadByte(pPtr4, 3 - i4)
				NumInt = vX4 And &HF 'get right number
				NumString.Insert(0, NumInt)
				NumInt = (vX4 And &HF0) / 16 'get left number
				NumString.Insert(0, NumInt)
			Next i4
			' Decimal.Parse drops the leading zero, so 01234 becomes 1234.
			pvKeys.idx00_key0.sgm00_zizinr = Decimal.Parse(NumString.ToString())
			NumInt = Translate.Cmmn_ReadByte(pPtr4, 2) And &HF
			' Only a sign nibble of D (13) negates; C and any other value leave the number
			' positive.
			If NumInt = 13 Then 'Negative Number, Vorzeichen '-' last 4 Bit 13
				pvKeys.idx00_key0.sgm00_zizinr = -(pvKeys.idx00_key0.sgm00_zizinr)
			End If

		End If 'If pKey = KeyName.Key0 Then

	End Sub

	''' <summary>
	''' Unpacks the 498-byte record at pPtr1 into pvFields: PtrToStructure copies it into
	''' pvFieldsIntern, then each packed field is turned into a digit string and parsed, and each
	''' character field becomes a string. The read methods call it only when the engine returned 0,
	''' so a failed read leaves the previous field values in place.
	''' </summary>
	Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)

		pvFieldsIntern = Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))

		Dim vX3, i3 As Int32
		'convert all fields from buffer to struct
		Dim NumString As New StringBuilder(3)
		' Same decoding as KBtoVar: three bytes give five digits plus a sign nibble.
		Dim NumInt As Integer = (pvFieldsIntern.InterestBytes(2) And &HF0) / 16 'get left number
		NumString.Insert(0, NumInt)
		For i3 = 2 To 3
			vX3 = pvFieldsIntern.InterestBytes(3 - i3)
			NumInt = vX3 And &HF 'get right number
			NumString.Insert(0, NumInt)
			NumInt = (vX3 And &HF0) / 16 'get left number
			NumString.Insert(0, NumInt)
		Next i3
		pvFields.fldzizinr = Decimal.Parse(NumString.ToString())
		NumInt = pvFieldsIntern.InterestBytes(2) And &HF
		If NumInt = 13 Then 'Negative Number, Vorzeichen '-' last 4 Bit 13
			pvFields.fldzizinr = -(pvFields.fldzizinr)
		End If
		' Without trimming the text keeps its padding; a four-letter name comes back as 30
		' characters.
		If pvTrimStrings = True Then
			pvFields.fldziname = (New String(pvFieldsIntern.NameChars)).Trim()
		Else
			pvFields.fldziname = New String(pvFieldsIntern.NameChars)
		End If
		' Nine bytes give 17 digits: one from the high nibble of byte 8 and two from each of bytes
		' 7 down to 0.
		NumString = New StringBuilder(9)
		NumInt = (pvFieldsIntern.BalanceBytes(8) And &HF0) / 16 'get left number
		NumString.Insert(0, NumInt)
		For i3 = 2 To 9
			vX3 = pvFieldsIntern.BalanceBytes(9 - i3)
			NumInt = vX3 And &HF 'get right number
			NumString.Insert(0, NumInt)
			NumInt = (vX3 And &HF0) / 16 'get left number
			NumString.Insert(0, NumInt)
		Next i3
		' The separator goes after the 15th digit, leaving two decimals. Example: bytes ending 12
		' 34 5C give 00000000000012345, then 000000000000123.45, parsed as 123.45. The current
		' culture's separator is used because Decimal.Parse also reads with the current culture.
		pvFields.fldzitinr = Decimal.Parse(NumString.Insert(15, NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
		' Sign nibble in the low half of the last byte, tested as for the other packed fields.
		NumInt = pvFieldsIntern.BalanceBytes(8) And &HF
		If NumInt = 13 Then 'Negative Number, Vorzeichen '-' last 4 Bit 13
			pvFields.fldzitinr = -(pvFields.fldzitinr)
		End If
		If pvTrimStrings = True Then
			pvFields.Info = (New String(pvFieldsIntern.InfoChars)).Trim()
		Else
			pvFields.Info = New String(pvFieldsIntern.InfoChars)
		End If
		' Three bytes, five digits, no decimals, decoded like the first field.
		NumString = New StringBuilder(3)
		NumInt = (pvFieldsIntern.InterestDecimalsBytes(2) And &HF0) / 16 'get left number
		NumString.Insert(0, NumInt)
		For i3 = 2 To 3
			vX3 = pvFieldsIntern.InterestDecimalsBytes(3 - i3)
			NumInt = vX3 And &HF 'get right number
			NumString.Insert(0, NumInt)
			NumInt = (vX3 And &HF0) / 16 'get left number
			NumString.Insert(0, NumInt)
		Next i3
		pvFields.fldzizinrmitnachkomma = Decimal.Parse(NumString.ToString())
		NumInt = pvFieldsIntern.InterestDecimalsBytes(2) And &HF
		If NumInt = 13 Then 'Negative Number, Vorzeichen '-' last 4 Bit 13
			pvFields.fldzizinrmitnachkomma = -(pvFields.fldzizinrmitnachkomma)
		End If
		' Four bytes give seven digits: one from byte 3 and two from each of bytes 2 down to 0.
		NumString = New StringBuilder(4)
		NumInt = (pvFieldsIntern.QuantityBytes(3) And &HF0) / 16 'get left number
		NumString.Insert(0, NumInt)
		For i3 = 2 To 4
			vX3 = pvFieldsIntern.QuantityBytes(4 - i3)
			NumInt = vX3 And &HF 'get right number
			NumString.Insert(0, NumInt)
			NumInt = (vX3 And &HF0) / 16 'get left number
			NumString.Insert(0, NumInt)
		Next i3
		pvFields.fldziank = Decimal.Parse(NumString.ToString())
		NumInt = pvFieldsIntern.QuantityBytes(3) And &HF
		If NumInt = 13 Then 'Negative Number, Vorzeichen '-' last 4 Bit 13
			pvFields.fldziank = -(pvFields.fldziank)
		End If
		' Same four-byte, seven-digit decoding as QuantityBytes.
		NumString = New StringBuilder(4)
		NumInt = (pvFieldsIntern.SettlementBytes(3) And &HF0) / 16 'get left number
		NumString.Insert(0, NumInt)
		For i3 = 2 To 4
			vX3 = pvFieldsIntern.SettlementBytes(4 - i3)
			NumInt = vX3 And &HF 'get right number
			NumString.Insert(0, NumInt)
			NumInt = (vX3 And &HF0) / 16 'get left number
			NumString.Insert(0, NumInt)
		Next i3
		pvFields.fldziabr = Decimal.Parse(NumString.ToString())
		NumInt = pvFieldsIntern.SettlementBytes(3) And &HF
		If NumInt = 13 Then 'Negative Number, Vorzeichen '-' last 4 Bit 13
			pvFields.fldziabr = -(pvFields.fldziabr)
		End If
		' The remaining character fields follow the same trim rule as the name and info fields.
		If pvTrimStrings = True Then
			pvFields.ReferenceNumber = (New String(pvFieldsIntern.ReferenceChars)).Trim()
		Else
			pvFields.ReferenceNumber = New String(pvFieldsIntern.ReferenceChars)
		End If
		If pvTrimStrings = True Then
			pvFields.fldzianrede = (New String(pvFieldsIntern.SalutationChars)).Trim()
		Else
			pvFields.fldzianrede = New String(pvFieldsIntern.SalutationChars)
		End If
		If pvTrimStrings = True Then
			pvFields.fldziarra = (New String(pvFieldsIntern.ArrearsChars)).Trim()
		Else
			pvFields.fldziarra = New String(pvFieldsIntern.ArrearsChars)
		End If
		If pvTrimStrings = True Then
			pvFields.fldfiller = (New String(pvFieldsIntern.PaddingChars)).Trim()
		Else
			pvFields.fldfiller = New String(pvFieldsIntern.PaddingChars)
		End If

	End Sub

	''' <summary>
	''' Packs pvFields into pvFieldsIntern and copies the result to the buffer at pPtr2. Each number
	''' is formatted, reduced to its digits and written from the right: the last digit plus a sign
	''' nibble of C or D goes into the last byte, digit pairs fill the bytes before it, and the
	''' unused leading bytes are zeroed. Every flag byte is set to 0 and every text field is padded
	''' with spaces to its width.
	''' </summary>
	Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

		Dim x2, i2 As Int32
		'convert all fields to buffer
		Dim work1 As String = pvFields.fldzizinr.ToString("F0")
		If work1(0) = "-" Then
			x2 = &HD 'negative number
		Else
			x2 = &HC 'positive number
		End If
		' Removes the minus sign and any other non-digit, leaving only the magnitude; the sign is
		' already held in x2.
		For i2 = work1.Length - 1 To 0 Step -1
			If Translate.Cmmn_IsDigit(work1(i2)) = False Then
				work1 = work1.Remove(i2, 1)
			End If
		Next i2
		Dim pos As Int32 = 1
		' Example for -57: x2 is D and the digits are 57, so byte 2 becomes 7D.
		i2 = Translate.Cmmn_ChrToInt(work1(work1.Length - 1)) 'rightmost digit
		pvFieldsIntern.InterestBytes(2) = CUInt(x2 + i2 * 16)
		i2 = work1.Length - 2
		' Walks the digit string from the right, two digits per byte, filling from the
		' second-to-last byte towards the front. The test pos >= 0 lets byte 0 take a pair too;
		' a single digit left over is written by the If below. Example for 1234: byte 1 becomes 23
		' and byte 0 becomes 01, giving 01 23 4C, the same bytes DBtoStruct reads back as 1234.
		Do While i2 > 0 And pos >= 0
			Dim ii As Int32 = Translate.Cmmn_ChrToInt(work1(i2))
			Dim jj As Int32 = Translate.Cmmn_ChrToInt(work1(i2 - 1))
			pvFieldsIntern.InterestBytes(pos) = CUInt(ii + jj * 16)
			pos -= 1
			i2 -= 2
		Loop
		' With more than five digits pos reaches -1 first, so this branch and the zeroing are
		' skipped and the leading digits are lost: 123456 is stored as 23 45 6C and reads back as
		' 23456.
		If i2 >= 0 And pos >= 0 Then
			pvFieldsIntern.InterestBytes(pos) = Translate.Cmmn_ChrToInt(work1(i2))
			pos -= 1
		End If
		' Clears the bytes in front of the highest digit so earlier contents do not stay in the
		' number. Example for -57: byte 1 gets 05 and byte 0 is cleared, giving 00 05 7D.
		For pos = pos To 0 Step -1
			pvFieldsIntern.InterestBytes(pos) = &H0
		Next pos
		' Each flag byte before a field is written as 0; the three-digit number in each flag name
		' is that flag's byte offset in the 498-byte layout.
		pvFieldsIntern.z_003_ziname_nullable = &H0
		' PadRight fills to 30 characters with spaces to match the SizeConst of NameChars.
		pvFieldsIntern.NameChars = (pvFields.fldziname.PadRight(30).ToCharArray())
		pvFieldsIntern.z_034_zitinr_nullable = &H0
		' F2 keeps two decimals, so 123.456 is written as 123.46 and the digit string becomes
		' 12346.
		work1 = pvFields.fldzitinr.ToString("F2")
		If work1(0) = "-" Then
			x2 = &HD 'negative number
		Else
			x2 = &HC 'positive number
		End If
		For i2 = work1.Length - 1 To 0 Step -1
			If Translate.Cmmn_IsDigit(work1(i2)) = False Then
				work1 = work1.Remove(i2, 1)
			End If
		Next i2
		' Nine bytes: byte 8 takes the last digit and the sign, pairs start at byte 7, and up to
		' 17 digits fit.
		pos = 7
		i2 = Translate.Cmmn_ChrToInt(work1(work1.Length - 1)) 'rightmost digit
		pvFieldsIntern.BalanceBytes(8) = CUInt(x2 + i2 * 16)
		i2 = work1.Length - 2
		Do While i2 > 0 And pos >= 0
			Dim ii As Int32 = Translate.Cmmn_ChrToInt(work1(i2))
			Dim jj As Int32 = Translate.Cmmn_ChrToInt(work1(i2 - 1))
			pvFieldsIntern.BalanceBytes(pos) = CUInt(ii + jj * 16)
			pos -= 1
			i2 -= 2
		Loop
		If i2 >= 0 And pos >= 0 Then
			pvFieldsIntern.BalanceBytes(pos) = Translate.Cmmn_ChrToInt(work1(i2))
			pos -= 1
		End If
		For pos = pos To 0 Step -1
			pvFieldsIntern.BalanceBytes(pos) = &H0
		Next pos
		pvFieldsIntern.z_044_ziinfo_nullable = &H0
		' Padded to the 250-character SizeConst of InfoChars.
		pvFieldsIntern.InfoChars = (pvFields.Info.PadRight(250).ToCharArray())
		pvFieldsIntern.z_295_zizinrmitnachkomma_nullable = &H0
		' Rounded and packed into three bytes like fldzizinr, up to five digits.
		work1 = pvFields.fldzizinrmitnachkomma.ToString("F0")
		If work1(0) = "-" Then
			x2 = &HD 'negative number
		Else
			x2 = &HC 'positive number
		End If
		For i2 = work1.Length - 1 To 0 Step -1
			If Translate.Cmmn_IsDigit(work1(i2)) = False Then
				work1 = work1.Remove(i2, 1)
			End If
		Next i2
		pos = 1
		i2 = Translate.Cmmn_ChrToInt(work1(work1.Length - 1)) 'rightmost digit
		pvFieldsIntern.InterestDecimalsBytes(2) = CUInt(x2 + i2 * 16)
		i2 = work1.Length - 2
		Do While i2 > 0 And pos >= 0
			Dim ii As Int32 = Translate.Cmmn_ChrToInt(work1(i2))
			Dim jj As Int32 = Translate.Cmmn_ChrToInt(work1(i2 - 1))
			pvFieldsIntern.InterestDecimalsBytes(pos) = CUInt(ii + jj * 16)
			pos -= 1
			i2 -= 2
		Loop
		If i2 >= 0 And pos >= 0 Then
			pvFieldsIntern.InterestDecimalsBytes(pos) = Translate.Cmmn_ChrToInt(work1(i2))
			pos -= 1
		End If
		For pos = pos To 0 Step -1
			pvFieldsIntern.InterestDecimalsBytes(pos) = &H0
		Next pos
		pvFieldsIntern.z_299_ziank_nullable = &H0
		' Four bytes: the last digit and sign go into byte 3 and pairs start at byte 2, so up to
		' seven digits fit.
		work1 = pvFields.fldziank.ToString("F0")
		If work1(0) = "-" Then
			x2 = &HD 'negative number
		Else
			x2 = &HC 'positive number
		End If
		For i2 = work1.Length - 1 To 0 Step -1
			If Translate.Cmmn_IsDigit(work1(i2)) = False Then
				work1 = work1.Remove(i2, 1)
			End If
		Next i2
		pos = 2
		i2 = Translate.Cmmn_ChrToInt(work1(work1.Length - 1)) 'rightmost digit
		pvFieldsIntern.QuantityBytes(3) = CUInt(x2 + i2 * 16)
		i2 = work1.Length - 2
		Do While i2 > 0 And pos >= 0
			Dim ii As Int32 = Translate.Cmmn_ChrToInt(work1(i2))
			Dim jj As Int32 = Translate.Cmmn_ChrToInt(work1(i2 - 1))
			pvFieldsIntern.QuantityBytes(pos) = CUInt(ii + jj * 16)
			pos -= 1
			i2 -= 2
		Loop
		If i2 >= 0 And pos >= 0 Then
			pvFieldsIntern.QuantityBytes(pos) = Translate.Cmmn_ChrToInt(work1(i2))
			pos -= 1
		End If
		For pos = pos To 0 Step -1
			pvFieldsIntern.QuantityBytes(pos) = &H0
		Next pos
		pvFieldsIntern.z_304_ziabr_nullable = &H0
		' Same four-byte packing as fldziank.
		work1 = pvFields.fldziabr.ToString("F0")
		If work1(0) = "-" Then
			x2 = &HD 'negative number
		Else
			x2 = &HC 'positive number
		End If
		For i2 = work1.Length - 1 To 0 Step -1
			If Translate.Cmmn_IsDigit(work1(i2)) = False Then
				work1 = work1.Remove(i2, 1)
			End If
		Next i2
		pos = 2
		i2 = Translate.Cmmn_ChrToInt(work1(work1.Length - 1)) 'rightmost digit
		pvFieldsIntern.SettlementBytes(3) = CUInt(x2 + i2 * 16)
		i2 = work1.Length - 2
		Do While i2 > 0 And pos >= 0
			Dim ii As Int32 = Translate.Cmmn_ChrToInt(work1(i2))
			Dim jj As Int32 = Translate.Cmmn_ChrToInt(work1(i2 - 1))
			pvFieldsIntern.SettlementBytes(pos) = CUInt(ii + jj * 16)
			pos -= 1
			i2 -= 2
		Loop
		If i2 >= 0 And pos >= 0 Then
			pvFieldsIntern.SettlementBytes(pos) = Translate.Cmmn_ChrToInt(work1(i2))
			pos -= 1
		End If
		For pos = pos To 0 Step -1
			pvFieldsIntern.SettlementBytes(pos) = &H0
		Next pos
		pvFieldsIntern.z_309_ziganr_nullable = &H0
		' The remaining text fields are padded to their SizeConst widths of 20, 60, 10 and 95.
		pvFieldsIntern.ReferenceChars = (pvFields.ReferenceNumber.PadRight(20).ToCharArray())
		pvFieldsIntern.z_330_zianrede_nullable = &H0
		pvFieldsIntern.SalutationChars = (pvFields.fldzianrede.PadRight(60).ToCharArray())
		pvFieldsIntern.z_391_ziarra_nullable = &H0
		pvFieldsIntern.ArrearsChars = (pvFields.fldziarra.PadRight(10).ToCharArray())
		pvFieldsIntern.z_402_filler_nullable = &H0
		pvFieldsIntern.PaddingChars = (pvFields.fldfiller.PadRight(95).ToCharArray())

		' Writes the whole 498-byte structure, flags and padded text included, into the buffer
		' that the caller then hands to the engine.
		Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

	End Sub

	''' <summary>
	''' Opens the file named in pvDataPath with the given mode: the path travels in the key buffer
	''' and the optional owner name in the data buffer, both as NUL-terminated bytes in the system
	''' default encoding. The mode goes where other calls pass a key number, and the engine's result
	''' code is returned unchanged.
	''' </summary>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16

		' The appended space reserves the byte that the terminator below overwrites. Example: a
		' 5-char path becomes 6 chars and vKBL is 7; 6 bytes are copied and byte 5 is set to 0.
		Dim vDataPath As String = pvDataPath & Translate.Cmmn_GetChar(32)
		' Byte count in the default encoding, so characters that need more than one byte are
		' counted by their bytes.
		Dim vPtrKB As IntPtr, vKBL As Int16 = System.Text.Encoding.Default.GetByteCount(vDataPath) + 1 'last byte must be null terminator
		vPtrKB = Marshal.AllocHGlobal(vKBL)
		Dim vPtrKB2 As IntPtr, vKBL2 As Int16
		' A whitespace-only owner counts as none, so a Zero data pointer with length 0 is passed.
		If pvOwnerName.Trim().Length = 0 Then
			vKBL2 = 0
			vPtrKB2 = IntPtr.Zero
		Else
			' Length counts the characters plus one terminator byte.
			vKBL2 = pvOwnerName.Length + 1 'last byte must be null terminator
			vPtrKB2 = Marshal.AllocHGlobal(vKBL2)
			Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, vPtrKB2, vKBL2 - 1)
			Translate.Cmmn_WriteByte(vPtrKB2, vKBL2 - 1, &H0) 'last byte must be null terminator
		End If
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(vDataPath), 0, vPtrKB, vKBL - 1)
		Translate.Cmmn_WriteByte(vPtrKB, vKBL - 2, &H0)
		' Operation 0 with key length 255; pvPB is the same array every later call on this
		' instance passes.
		Dim rVal As Int16 = Func.BTRCALLID(0, pvPB, vPtrKB2, vKBL2, vPtrKB, 255, Mode, ClientId)
		' Only an owner buffer that was allocated is freed; the Zero pointer used for no owner is
		' skipped.
		If vKBL2 > 0 Then
			Marshal.FreeHGlobal(vPtrKB2)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		btrOpen = rVal

	End Function
	''' <summary>
	''' Same steps as the client-ID overload, through Func.BTRCALL.
	''' </summary>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16

		Dim vDataPath As String = pvDataPath & Translate.Cmmn_GetChar(32)
		Dim vPtrKB As IntPtr, vKBL As Int16 = System.Text.Encoding.Default.GetByteCount(vDataPath) + 1 'last byte must be null terminator
		vPtrKB = Marshal.AllocHGlobal(vKBL)
		Dim vPtrKB2 As IntPtr, vKBL2 As Int16
		If pvOwnerName.Trim().Length = 0 Then
			vKBL2 = 0
			vPtrKB2 = IntPtr.Zero
		Else
			vKBL2 = pvOwnerName.Length + 1 'last byte must be null terminator
			vPtrKB2 = Marshal.AllocHGlobal(vKBL2)
			Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, vPtrKB2, vKBL2 - 1)
			Translate.Cmmn_WriteByte(vPtrKB2, vKBL2 - 1, &H0) 'last byte must be null terminator
		End If
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(vDataPath), 0, vPtrKB, vKBL - 1)
		Translate.Cmmn_WriteByte(vPtrKB, vKBL - 2, &H0)
		Dim rVal As Int16 = Func.BTRCALL(0, pvPB, vPtrKB2, vKBL2, vPtrKB, 255, Mode)
		If vKBL2 > 0 Then
			Marshal.FreeHGlobal(vPtrKB2)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		btrOpen = rVal

	End Function

	Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16

		' Operation 1 needs only the position block; no data or key buffer is passed.
		btrClose = Func.BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

	End Function
	Public Overridable Function btrClose() As Int16

		btrClose = Func.BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

	End Function

	''' <summary>
	''' Packs pvFields with StructtoDB and inserts it with operation 2. After success with a key
	''' number of 0 or above the key buffer is decoded into Keys; with NoCurrencyChange (-1) Keys
	''' stays as it was. Try/Finally frees both buffers even when packing throws.
	''' </summary>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(vPtrDB) '498
			Dim rVal As Int16 = Func.BTRCALLID(2, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
			' A negative key number returns no key, so the buffer is not decoded.
			If Key_nr >= 0 Then 'real key
				If rVal = 0 Then
					KBtoVar(vPtrKB, Key_nr)
				End If
			End If
			btrInsert = rVal
		Finally
			Marshal.FreeHGlobal(vPtrKB)
			Marshal.FreeHGlobal(vPtrDB)
		End Try

	End Function
	''' <summary>
	''' Same as the client-ID overload, through Func.BTRCALL.
	''' </summary>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(vPtrDB) '498
			Dim rVal As Int16 = Func.BTRCALL(2, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
			If Key_nr >= 0 Then 'real key
				If rVal = 0 Then
					KBtoVar(vPtrKB, Key_nr)
				End If
			End If
			btrInsert = rVal
		Finally
			Marshal.FreeHGlobal(vPtrKB)
			Marshal.FreeHGlobal(vPtrDB)
		End Try

	End Function

	''' <summary>
	''' Same buffer handling and key decoding as btrInsert, with operation 3 writing pvFields over
	''' the current record.
	''' </summary>
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(vPtrDB) '498
			Dim rVal As Int16 = Func.BTRCALLID(3, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
			If Key_nr >= 0 Then 'real key
				If rVal = 0 Then
					KBtoVar(vPtrKB, Key_nr)
				End If
			End If
			btrUpdate = rVal
		Finally
			Marshal.FreeHGlobal(vPtrKB)
			Marshal.FreeHGlobal(vPtrDB)
		End Try

	End Function
	''' <summary>
	''' Same as the client-ID overload, through Func.BTRCALL.
	''' </summary>
	Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Try
			StructtoDB(vPtrDB) '498
			Dim rVal As Int16 = Func.BTRCALL(3, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
			If Key_nr >= 0 Then 'real key
				If rVal = 0 Then
					KBtoVar(vPtrKB, Key_nr)
				End If
			End If
			btrUpdate = rVal
		Finally
			Marshal.FreeHGlobal(vPtrKB)
			Marshal.FreeHGlobal(vPtrDB)
		End Try

	End Function

	Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16

		' Operation 4 with no buffers; it acts on the record the position block currently points
		' to.
		btrDelete = Func.BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

	End Function
	Public Overridable Function btrDelete() As Int16

		btrDelete = Func.BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

	End Function

	''' <summary>
	''' Overloads without Lock_Bias read with NoRecordLock (0).
	''' </summary>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
		btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
	End Function
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
		btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
	End Function
	''' <summary>
	''' Keyed read: VartoKB prepares the key buffer, the lock bias is added to operation 5, and on
	''' success the record goes to pvFields and the returned key to Keys. Example:
	''' Single_No_Wait_Record_Lock (200) makes operation 205. On a nonzero result nothing is
	''' unpacked and the code is returned as is.
	''' </summary>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 5, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetEqual = rVal

	End Function
	''' <summary>
	''' Same as the client-ID overload, through Func.BTRCALL.
	''' </summary>
	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 5, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetEqual = rVal

	End Function

	''' <summary>
	''' Same steps as btrGetEqual with base operation 6.
	''' </summary>
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 6, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetNext = rVal

	End Function
	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 6, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetNext = rVal

	End Function
    ''' <summary>
    ''' Shorthand with NoRecordLock, so the operation code stays 6.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across a series of calls. A Zero KeyBuffer gets a fresh
    ''' allocation of pbKBL bytes, prepared by VartoKB and handed back through the ByRef parameter;
    ''' a nonzero one is passed as it stands and must hold at least pbKBL bytes. The key buffer is
    ''' not freed here and Keys is not updated; only the record is unpacked.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim vDBL As Int16 = 498
        Dim vPtrDB As IntPtr
        vPtrDB = Marshal.AllocHGlobal(vDBL)
        Dim rVal As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            rVal = Func.BTRCALLID(Lock_Bias + 6, pvPB, vPtrDB, vDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If rVal = 0 Then
                DBtoStruct(vPtrDB, vDBL)
            End If
        Else
            rVal = Func.BTRCALLID(Lock_Bias + 6, pvPB, vPtrDB, vDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If rVal = 0 Then
                DBtoStruct(vPtrDB, vDBL)
            End If
        End If
        Marshal.FreeHGlobal(vPtrDB)
        btrGetNext = rVal

    End Function
    ''' <summary>
    ''' Same KeyBuffer handling as the client-ID overload, through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16

        Dim vDBL As Int16 = 498
        Dim vPtrDB As IntPtr
        vPtrDB = Marshal.AllocHGlobal(vDBL)
        Dim rVal As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            rVal = Func.BTRCALL(Lock_Bias + 6, pvPB, vPtrDB, vDBL, KeyBuffer, pbKBL, Key_nr)
            If rVal = 0 Then
                DBtoStruct(vPtrDB, vDBL)
            End If
        Else
            rVal = Func.BTRCALL(Lock_Bias + 6, pvPB, vPtrDB, vDBL, KeyBuffer, pbKBL, Key_nr)
            If rVal = 0 Then
                DBtoStruct(vPtrDB, vDBL)
            End If
        End If
        Marshal.FreeHGlobal(vPtrDB)
        btrGetNext = rVal

    End Function
    ''' <summary>
    ''' Shorthand with NoRecordLock for the KeyBuffer form.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Same steps as btrGetEqual with base operation 7.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim vDBL As Int16 = 498
        Dim vPtrDB As IntPtr
        vPtrDB = Marshal.AllocHGlobal(vDBL)
        Dim vPtrKB As IntPtr
        vPtrKB = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vPtrKB, Key_nr)
        Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 7, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
        If rVal = 0 Then
            DBtoStruct(vPtrDB, vDBL)
            KBtoVar(vPtrKB, Key_nr)
        End If
        Marshal.FreeHGlobal(vPtrKB)
        Marshal.FreeHGlobal(vPtrDB)
        btrGetPrevious = rVal

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

        Dim vDBL As Int16 = 498
        Dim vPtrDB As IntPtr
        vPtrDB = Marshal.AllocHGlobal(vDBL)
        Dim vPtrKB As IntPtr
        vPtrKB = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vPtrKB, Key_nr)
        Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 7, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
        If rVal = 0 Then
            DBtoStruct(vPtrDB, vDBL)
            KBtoVar(vPtrKB, Key_nr)
        End If
        Marshal.FreeHGlobal(vPtrKB)
        Marshal.FreeHGlobal(vPtrDB)
        btrGetPrevious = rVal

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' KeyBuffer handling as in the matching btrGetNext overload, with base operation 7.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

        Dim vDBL As Int16 = 498
        Dim vPtrDB As IntPtr
        vPtrDB = Marshal.AllocHGlobal(vDBL)
        Dim rVal As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            rVal = Func.BTRCALLID(Lock_Bias + 7, pvPB, vPtrDB, vDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If rVal = 0 Then
                DBtoStruct(vPtrDB, vDBL)
            End If
        Else
            rVal = Func.BTRCALLID(Lock_Bias + 7, pvPB, vPtrDB, vDBL, KeyBuffer, pbKBL, Key_nr, ClientId)
            If rVal = 0 Then
                DBtoStruct(vPtrDB, vDBL)
            End If
        End If
        Marshal.FreeHGlobal(vPtrDB)
        btrGetPrevious = rVal

    End Function
    ''' <summary>
    ''' Same as the client-ID overload, through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16

        Dim vDBL As Int16 = 498
        Dim vPtrDB As IntPtr
        vPtrDB = Marshal.AllocHGlobal(vDBL)
        Dim rVal As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            rVal = Func.BTRCALL(Lock_Bias + 7, pvPB, vPtrDB, vDBL, KeyBuffer, pbKBL, Key_nr)
            If rVal = 0 Then
                DBtoStruct(vPtrDB, vDBL)
            End If
        Else
            rVal = Func.BTRCALL(Lock_Bias + 7, pvPB, vPtrDB, vDBL, KeyBuffer, pbKBL, Key_nr)
            If rVal = 0 Then
                DBtoStruct(vPtrDB, vDBL)
            End If
        End If
        Marshal.FreeHGlobal(vPtrDB)
        btrGetPrevious = rVal

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Shorthands with NoRecordLock, so the operation code stays 8.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Same steps as btrGetEqual with base operation 8.
	''' </summary>
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 8, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetGreater = rVal

	End Function
	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 8, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetGreater = rVal

	End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Same steps as btrGetEqual with base operation 9.
	''' </summary>
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 9, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetGreaterThanOrEqual = rVal

	End Function
	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 9, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetGreaterThanOrEqual = rVal

	End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Same steps as btrGetEqual with base operation 10.
	''' </summary>
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 10, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetLessThan = rVal

	End Function
	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 10, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetLessThan = rVal

	End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Same steps as btrGetEqual with base operation 11.
	''' </summary>
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 11, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetLessThanOrEqual = rVal

	End Function
	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoKB(vPtrKB, Key_nr)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 11, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetLessThanOrEqual = rVal

	End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Base operation 12; VartoKB is not called beforehand, the engine fills the key buffer and
	''' KBtoVar decodes it on success.
	''' </summary>
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 12, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetFirst = rVal

	End Function
	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 12, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetFirst = rVal

	End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Same steps as btrGetFirst with base operation 13.
	''' </summary>
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 13, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetLast = rVal

	End Function
	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 13, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
			KBtoVar(vPtrKB, Key_nr)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetLast = rVal

	End Function

	''' <summary>
	''' Operation 15 with key number -1 fills the data buffer with file statistics. On success the
	''' first ten bytes are read: record length (Int16 at 0), page size (Int16 at 2), index count
	''' (byte 4), file version (byte 5) and record count (Int32 at 6). On failure pvStatInfo keeps
	''' its earlier values.
	''' </summary>
	Public Overridable Function btrGetStat() As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Dim rVal As Int16 = Func.BTRCALL(15, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, KeyName.NoCurrencyChange)
		If rVal = 0 Then
			pvStatInfo.RecordLength = Translate.Cmmn_ReadInt16(vPtrDB, 0)
		End If
		If rVal = 0 Then
			pvStatInfo.PageSize = Translate.Cmmn_ReadInt16(vPtrDB, 2)
		End If
		If rVal = 0 Then
			pvStatInfo.NrOfIndexes = Translate.Cmmn_ReadByte(vPtrDB, 4)
		End If
		If rVal = 0 Then
			pvStatInfo.FileVersion = Translate.Cmmn_ReadByte(vPtrDB, 5)
		End If
		If rVal = 0 Then
			pvStatInfo.RecordCount = Translate.Cmmn_ReadInt32(vPtrDB, 6)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetStat = rVal

	End Function

	''' <summary>
	''' Sends pvDirectory as a NUL-terminated default-encoding string in the key buffer with
	''' operation 17; Nothing is passed as position block and the key length is 0.
	''' </summary>
	Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16

		Dim vKBL As Int16 = System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1 'last byte must be null terminator
		Dim vPtrKB As IntPtr = Marshal.AllocHGlobal(vKBL)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, vPtrKB, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		' The terminator goes right after the copied bytes, at index byte count, which is the last
		' byte of the vKBL allocation.
		Translate.Cmmn_WriteByte(vPtrKB, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0) 'last byte must be null terminator
		btrSetDirectory = Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, vPtrKB, 0, 0, ClientId)
		Marshal.FreeHGlobal(vPtrKB)

	End Function
	Public Overridable Function btrSetDirectory() As Int16

		Dim vKBL As Int16 = System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1 'last byte must be null terminator
		Dim vPtrKB As IntPtr = Marshal.AllocHGlobal(vKBL)
		Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, vPtrKB, System.Text.Encoding.Default.GetByteCount(pvDirectory))
		Translate.Cmmn_WriteByte(vPtrKB, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0) 'last byte must be null terminator
		btrSetDirectory = Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, vPtrKB, 0, 0)
		Marshal.FreeHGlobal(vPtrKB)

	End Function
    ''' <summary>
    ''' Operation 18 with the drive number in the key-number slot; on success the NUL-terminated
    ''' ANSI string in the key buffer replaces pvDirectory.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16

        Dim vPtrKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, vPtrKB, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(vPtrKB)
        End If
        Marshal.FreeHGlobal(vPtrKB)

    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16

        Dim vPtrKB As IntPtr = Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, vPtrKB, pbKBL, Disk_Drive_nr)
		If btrGetDirectory = 0 Then
			pvDirectory = Marshal.PtrToStringAnsi(vPtrKB)
		End If
		Marshal.FreeHGlobal(vPtrKB)

    End Function

	''' <summary>
	''' Operation 22 writes the current record's four-byte position into the memory at Position,
	''' which the caller provides with at least 4 bytes; the pointer itself is not reassigned.
	''' </summary>
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
		btrGetPosition = Func.BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
	End Function
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
		btrGetPosition = Func.BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
	End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Copies the four bytes at Position into the start of the data buffer, which operation 23 plus
	''' lock bias then overwrites with the record. Only pvFields is refreshed; Keys is not decoded.
	''' </summary>
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Translate.Cmmn_WriteInt32(vPtrDB, 0, Translate.Cmmn_ReadInt32(Position, 0))
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 23, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetDirectRecord = rVal

	End Function
	Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Translate.Cmmn_WriteInt32(vPtrDB, 0, Translate.Cmmn_ReadInt32(Position, 0))
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 23, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetDirectRecord = rVal

	End Function

    ''' <summary>
    ''' Step reads pass no key buffer (IntPtr.Zero, length 0), so Keys stays unchanged and only
    ''' pvFields is refreshed.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Base operation 24 plus lock bias; the record is unpacked only on success.
	''' </summary>
	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 24, pvPB, vPtrDB, vDBL, IntPtr.Zero, 0, 0, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrDB)
		btrStepNext = rVal

	End Function
	Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 24, pvPB, vPtrDB, vDBL, IntPtr.Zero, 0, 0)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrDB)
		btrStepNext = rVal

	End Function

	''' <summary>
	''' Operation 27 with the Unlock value as key number; a nonzero Position is sent as a four-byte
	''' data buffer and a Zero one with length 0. Example: AllMultipleRecordLocks (-2) with Zero
	''' sends no data buffer.
	''' </summary>
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16

		Dim vPosL As Int16
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			vPosL = 0
		Else
			vPosL = 4
		End If
		btrUnlock = Func.BTRCALLID(27, pvPB, Position, vPosL, IntPtr.Zero, 0, UnlockKey, ClientId)

	End Function
	Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16

		Dim vPosL As Int16
		If Position = Nothing OrElse Position = IntPtr.Zero Then
			vPosL = 0
		Else
			vPosL = 4
		End If
		btrUnlock = Func.BTRCALL(27, pvPB, Position, vPosL, IntPtr.Zero, 0, UnlockKey)

	End Function

	Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16

		' Operation 30 with no buffers, only the position block.
		btrClearOwner = Func.BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)

	End Function
	Public Overridable Function btrClearOwner() As Int16

		btrClearOwner = Func.BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)

	End Function

    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Base operation 33 plus lock bias, unpacked only on success.
	''' </summary>
	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 33, pvPB, vPtrDB, vDBL, IntPtr.Zero, 0, 0, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrDB)
		btrStepFirst = rVal

	End Function
	Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 33, pvPB, vPtrDB, vDBL, IntPtr.Zero, 0, 0)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrDB)
		btrStepFirst = rVal

	End Function

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Base operation 34 plus lock bias, unpacked only on success.
	''' </summary>
	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 34, pvPB, vPtrDB, vDBL, IntPtr.Zero, 0, 0, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrDB)
		btrStepLast = rVal

	End Function
	Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 34, pvPB, vPtrDB, vDBL, IntPtr.Zero, 0, 0)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrDB)
		btrStepLast = rVal

	End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Base operation 35 plus lock bias, unpacked only on success.
	''' </summary>
	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 35, pvPB, vPtrDB, vDBL, IntPtr.Zero, 0, 0, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrDB)
		btrStepPrevious = rVal

	End Function
	Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 35, pvPB, vPtrDB, vDBL, IntPtr.Zero, 0, 0)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrDB)
		btrStepPrevious = rVal

	End Function

	''' <summary>
	''' Sends every record of Fields_ext in one operation 40 call. The length is 500 bytes per
	''' record plus 2, e.g. 3 records need 1502 bytes; it has to fit Int16, which allows at most 65
	''' records (32502 bytes). VartoDB_ext fills the buffer before the call.
	''' </summary>
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 500 * pvFieldsExtr.Length + 2
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(vPtrDB)
		Dim rVal As Int16 = Func.BTRCALLID(40, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
		If Key_nr >= 0 Then 'real key
			If rVal = 0 Then
				KBtoVar(vPtrKB, Key_nr)
			End If
		End If
		' Read whatever the result code, so after a failure AmountInserted holds whatever the
		' buffer has at offset 0.
		pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(vPtrDB, 0)
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrInsertExtended = rVal

	End Function
	Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16

		Dim vDBL As Int16 = 500 * pvFieldsExtr.Length + 2
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		VartoDB_ext(vPtrDB)
		Dim rVal As Int16 = Func.BTRCALL(40, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
		If Key_nr >= 0 Then 'real key
			If rVal = 0 Then
				KBtoVar(vPtrKB, Key_nr)
			End If
		End If
		pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(vPtrDB, 0)
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrInsertExtended = rVal

	End Function

    ''' <summary>
    ''' Shorthands with NoRecordLock, so the operation code stays 44.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
	''' <summary>
	''' Writes the Int16 percentage at offset 0 of the data buffer, which operation 44 plus lock
	''' bias replaces with the record found. The key buffer is not prepared and Keys is not decoded.
	''' </summary>
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Translate.Cmmn_WriteInt16(vPtrDB, 0, Percentage)
		Dim rVal As Int16 = Func.BTRCALLID(Lock_Bias + 44, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetByPercentage = rVal

	End Function
	Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16

		Dim vDBL As Int16 = 498
		Dim vPtrDB As IntPtr
		vPtrDB = Marshal.AllocHGlobal(vDBL)
		Dim vPtrKB As IntPtr
		vPtrKB = Marshal.AllocHGlobal(pbKBL)
		Translate.Cmmn_WriteInt16(vPtrDB, 0, Percentage)
		Dim rVal As Int16 = Func.BTRCALL(Lock_Bias + 44, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
		If rVal = 0 Then
			DBtoStruct(vPtrDB, vDBL)
		End If
		Marshal.FreeHGlobal(vPtrKB)
		Marshal.FreeHGlobal(vPtrDB)
		btrGetByPercentage = rVal

	End Function

    ''' <summary>
    ''' VartoKB prepares the key, operation 45 uses a four-byte data buffer, and on success the
    ''' Int16 at offset 0 becomes Percentage; on failure Percentage keeps the value passed in.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16

        Dim vDBL As Int16 = 4
        Dim vPtrDB As IntPtr
        vPtrDB = Marshal.AllocHGlobal(vDBL)
        Dim vPtrKB As IntPtr
        vPtrKB = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vPtrKB, Key_nr)
        btrFindPercentage = Func.BTRCALLID(45, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr, ClientId)
        If btrFindPercentage = 0 Then
            Percentage = Translate.Cmmn_ReadInt16(vPtrDB, 0)
        End If
        Marshal.FreeHGlobal(vPtrKB)
        Marshal.FreeHGlobal(vPtrDB)

    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16

        Dim vDBL As Int16 = 4
        Dim vPtrDB As IntPtr
        vPtrDB = Marshal.AllocHGlobal(vDBL)
        Dim vPtrKB As IntPtr
        vPtrKB = Marshal.AllocHGlobal(pbKBL)
        VartoKB(vPtrKB, Key_nr)
        btrFindPercentage = Func.BTRCALL(45, pvPB, vPtrDB, vDBL, vPtrKB, pbKBL, Key_nr)
        If btrFindPercentage = 0 Then
            Percentage = Translate.Cmmn_ReadInt16(vPtrDB, 0)
        End If
        Marshal.FreeHGlobal(vPtrKB)
        Marshal.FreeHGlobal(vPtrDB)

    End Function


    'Klassen, structures, enums
    Public Class KeysStruct

        ''' <summary>
        ''' Holds the decoded key values; KBtoVar writes idx00_key0.sgm00_zizinr after keyed calls.
        ''' Being a class, the Keys property hands out the same instance.
        ''' </summary>
        Private idx00_key0_priv As New Key0Fields
        Public Property idx00_key0() As Key0Fields
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal Value As Key0Fields)
                idx00_key0_priv = Value
            End Set
        End Property

        ''' <summary>
        ''' The one segment of key 0, packed in three bytes like fldzizinr, so up to five digits.
        ''' </summary>
        Public Class Key0Fields
            Private sgm00_zizinr_priv As Decimal = 0
            Public Property sgm00_zizinr() As Decimal
                Get
                    Return sgm00_zizinr_priv
                End Get
                Set(ByVal Value As Decimal)
                    sgm00_zizinr_priv = Value
                End Set
            End Property
        End Class

    End Class

	''' <summary>
	''' Pack:=1 removes padding and, with the default ANSI char set, each Char takes one byte, so
	''' the fields add up exactly to Size 498, the data length the record calls use. Example: z_034
	''' follows 3 packed bytes, 1 flag and 30 name bytes.
	''' </summary>
	<StructLayout(LayoutKind.Sequential, Pack:=1, Size:=498)> _
   Friend Structure FieldsClass_priv

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend InterestBytes() As Byte
		Friend z_003_ziname_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend NameChars() As Char
		Friend z_034_zitinr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend BalanceBytes() As Byte
		Friend z_044_ziinfo_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=250)> Friend InfoChars() As Char
		Friend z_295_zizinrmitnachkomma_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend InterestDecimalsBytes() As Byte
		Friend z_299_ziank_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend QuantityBytes() As Byte
		Friend z_304_ziabr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SettlementBytes() As Byte
		Friend z_309_ziganr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend ReferenceChars() As Char
		Friend z_330_zianrede_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend SalutationChars() As Char
		Friend z_391_ziarra_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend ArrearsChars() As Char
		Friend z_402_filler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=95)> Friend PaddingChars() As Char

		''' <summary>
		''' ReDim gives each packed array its SizeConst length (upper bound 2 means 3 elements); the
		''' Char arrays are assigned only by StructtoDB or PtrToStructure.
		''' </summary>
		Friend Sub initi()
			ReDim InterestBytes(2)
			ReDim BalanceBytes(8)
			ReDim InterestDecimalsBytes(2)
			ReDim QuantityBytes(3)
			ReDim SettlementBytes(3)
		End Sub

	End Structure

''' <summary>
''' Managed record with change notification: each setter compares first and raises PropertyChanged
''' only when the value changes, so unpacking an identical record raises no events. The VB string =
''' treats Nothing and an empty string as equal, so assigning Nothing to an empty field changes
''' nothing.
''' </summary>
Public Class FieldsClass
		Implements System.ComponentModel.INotifyPropertyChanged

		Private fldzizinr_priv As Decimal = 0
		Public Property fldzizinr() As Decimal
			Get
				Return fldzizinr_priv
			End Get
			Set(ByVal Value As Decimal)
				If fldzizinr_priv = Value Then
					Exit Property
				Else
					fldzizinr_priv = Value
					OnPropertyChanged("fldzizinr")
				End If
			End Set
		End Property

		Private fldziname_priv As String = String.Empty
		Public Property fldziname() As String
			Get
				Return fldziname_priv
			End Get
			Set(ByVal Value As String)
				If fldziname_priv = Value Then
					Exit Property
				Else
					fldziname_priv = Value
					OnPropertyChanged("fldziname")
				End If
			End Set
		End Property

		Private fldzitinr_priv As Decimal = 0
		Public Property fldzitinr() As Decimal
			Get
				Return fldzitinr_priv
			End Get
			Set(ByVal Value As Decimal)
				If fldzitinr_priv = Value Then
					Exit Property
				Else
					fldzitinr_priv = Value
					OnPropertyChanged("fldzitinr")
				End If
			End Set
		End Property

		Private fldziinfo_priv As String = String.Empty
		Public Property Info() As String
			Get
				Return fldziinfo_priv
			End Get
			Set(ByVal Value As String)
				If fldziinfo_priv = Value Then
					Exit Property
				Else
					fldziinfo_priv = Value
					OnPropertyChanged("Info")
				End If
			End Set
		End Property

		Private fldzizinrmitnachkomma_priv As Decimal = 0
		Public Property fldzizinrmitnachkomma() As Decimal
			Get
				Return fldzizinrmitnachkomma_priv
			End Get
			Set(ByVal Value As Decimal)
				If fldzizinrmitnachkomma_priv = Value Then
					Exit Property
				Else
					fldzizinrmitnachkomma_priv = Value
					OnPropertyChanged("fldzizinrmitnachkomma")
				End If
			End Set
		End Property

		Private fldziank_priv As Decimal = 0
		Public Property fldziank() As Decimal
			Get
				Return fldziank_priv
			End Get
			Set(ByVal Value As Decimal)
				If fldziank_priv = Value Then
					Exit Property
				Else
					fldziank_priv = Value
					OnPropertyChanged("fldziank")
				End If
			End Set
		End Property

		Private fldziabr_priv As Decimal = 0
		Public Property fldziabr() As Decimal
			Get
				Return fldziabr_priv
			End Get
			Set(ByVal Value As Decimal)
				If fldziabr_priv = Value Then
					Exit Property
				Else
					fldziabr_priv = Value
					OnPropertyChanged("fldziabr")
				End If
			End Set
		End Property

		Private fldziganr_priv As String = String.Empty
		Public Property ReferenceNumber() As String
			Get
				Return fldziganr_priv
			End Get
			Set(ByVal Value As String)
				If fldziganr_priv = Value Then
					Exit Property
				Else
					fldziganr_priv = Value
					OnPropertyChanged("ReferenceNumber")
				End If
			End Set
		End Property

		Private fldzianrede_priv As String = String.Empty
		Public Property fldzianrede() As String
			Get
				Return fldzianrede_priv
			End Get
			Set(ByVal Value As String)
				If fldzianrede_priv = Value Then
					Exit Property
				Else
					fldzianrede_priv = Value
					OnPropertyChanged("fldzianrede")
				End If
			End Set
		End Property

		Private fldziarra_priv As String = String.Empty
		Public Property fldziarra() As String
			Get
				Return fldziarra_priv
			End Get
			Set(ByVal Value As String)
				If fldziarra_priv = Value Then
					Exit Property
				Else
					fldziarra_priv = Value
					OnPropertyChanged("fldziarra")
				End If
			End Set
		End Property

		Private fldfiller_priv As String = String.Empty
		Public Property fldfiller() As String
			Get
				Return fldfiller_priv
			End Get
			Set(ByVal Value As String)
				If fldfiller_priv = Value Then
					Exit Property
				Else
					fldfiller_priv = Value
					OnPropertyChanged("fldfiller")
				End If
			End Set
		End Property

		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
		''' <summary>
		''' Raised synchronously on the thread that set the property, for example inside DBtoStruct
		''' during a read.
		''' </summary>
		Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
		End Sub

	End Class

	''' <summary>
	''' Passed by btrOpen in the key-number slot; Normal is 0 and every other mode is negative.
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
	''' Added to the base operation code of each read, so the hundreds pick the lock and the units
	''' the operation: 100 + 6 gives 106.
	''' </summary>
	Public Enum RecordLocks As Integer
		NoRecordLock = 0
		Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
		Multiple_No_Wait_Record_Lock = 400
	End Enum

	''' <summary>
	''' Passed by btrUnlock in the key-number slot.
	''' </summary>
	Public Enum Unlock As Integer
		SingleRecordLock = 0
		OneRecordFromMultipleRecordLock = -1
		AllMultipleRecordLocks = -2
	End Enum

	''' <summary>
	''' btrInsert, btrUpdate and btrInsertExtended decode the key only for values 0 and above;
	''' btrGetStat passes NoCurrencyChange.
	''' </summary>
	Public Enum KeyName As Integer
		Key0 = 0
		NoCurrencyChange = -1
	End Enum

End Class

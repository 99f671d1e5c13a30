' Wraps one Btrieve data file of 109-byte records behind a set of btr* methods. Each is a thin
' call to lybtrcom.Func.BTRCALL or, in the overloads taking ClientId, to BTRCALLID with the same
' arguments plus that id. Writes go from Fields through StructtoDB, which packs the record into
' FieldsClass_priv and marshals it into an unmanaged buffer. Reads come back through DBtoStruct,
' which unmarshals that buffer and unpacks it into Fields. All file and record calls share the
' 128-byte position block pvPB, so btrOpen must succeed before them, and one instance works on one
' open file at a time. Overloads without a lock argument forward RecordLocks.NoRecordLock to the
' overload that takes one.
Imports lybtrcom

Partial Public Class BtrieveTable18

#Region "Properties"

#Region "Fields"

	''' <summary>
	''' Position block passed to every file and record call. The engine keeps the open file's state
	''' in these 128 bytes, so the block must live as long as the file stays open and must not serve
	''' two open files.
	''' </summary>
	Private pvPB(127) As Byte
	''' <summary>
	''' Size of every key buffer allocated here and the key length passed with it; btrOpen passes
	''' the same 255 as a literal instead.
	''' </summary>
	Private pbKBL As Short = 255
	Private pvPtr As IntPtr
	Private pvStBld As New System.Text.StringBuilder
	Private pvPtr2 As IntPtr
	Private pvGC As Runtime.InteropServices.GCHandle
	Private pvaBt(49) As Byte
	Private pva16(0) As UInt16
	Private pva32(0) As UInt32
	Private pva64(0) As UInt64
	Private pvaSng(0) As Single
	Private pvaDbl(0) As Double

	''' <summary>
	''' Full path opened by btrOpen. The constructors that take a folder keep only this value's file
	''' name, while the DataPath property replaces the whole path.
	''' </summary>
	Private pvDataPath As String = "k:\testkassedemo\psql\kaprzlqusql.mkd"
	''' <summary>
	''' Sent by btrSetDirectory and overwritten by btrGetDirectory when that call succeeds.
	''' </summary>
	Private pvDirectory As String = String.Empty
	''' <summary>
	''' Sent by btrOpen as the owner name; an empty or all-blank value means a null buffer of length
	''' 0 is passed.
	''' </summary>
	Private pvOwnerName As String = String.Empty
	Private pvKeys As KeysStruct = New KeysStruct
	''' <summary>
	''' When True, DBtoStruct trims the space padding of text fields. When False they keep their
	''' stored width, e.g. ForeignCurrency is then always three characters long.
	''' </summary>
	Private pvTrimStrings As Boolean = False
	''' <summary>
	''' Current record for callers. StructtoDB reads it for every insert and update, and DBtoStruct
	''' overwrites it field by field after every successful read.
	''' </summary>
	Private pvFields As FieldsClass = New FieldsClass
	''' <summary>
	''' Entries for btrInsertExtended, which computes its buffer size from this array's length, so
	''' the array must be set before that call.
	''' </summary>
	Private pvFieldsExtr() As FieldsClass
	''' <summary>
	''' Fixed-layout mirror of the 109-byte buffer, kept between calls. Every constructor calls
	''' initi so that its packed byte arrays exist before StructtoDB indexes into them.
	''' </summary>
	Private pvFieldsIntern As FieldsClass_priv
	''' <summary>
	''' AmountInserted is set by btrInsertExtended after every call, whatever its status.
	''' </summary>
	Private pvStatExt As lybtrcom.Globals.StatExtended
	''' <summary>
	''' Filled by btrGetStat only when it returns 0, so after a failure it still holds earlier
	''' results.
	''' </summary>
	Private pvStatInfo As lybtrcom.Globals.StatInfo

#End Region

#Region "Constructors"

	''' <summary>
	''' Keeps the default path and untrimmed strings.
	''' </summary>
	Sub New()

		pvFieldsIntern.initi()

	End Sub	'New

	''' <summary>
	''' Keeps the default path; Trim_Strings decides whether DBtoStruct trims text fields.
	''' </summary>
	Sub New(ByVal Trim_Strings As Boolean)

		pvTrimStrings = Trim_Strings

		pvFieldsIntern.initi()

	End Sub

	''' <summary>
	''' Keeps the default file name but moves it under DataPath, e.g. C:\Data becomes C:\Data\
	''' followed by that name.
	''' </summary>
	Sub New(ByVal DataPath As String)

		pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))

		pvFieldsIntern.initi()

	End Sub	'New

	''' <summary>
	''' Applies the folder rule and the trimming choice together, as in the two constructors above.
	''' </summary>
	Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)

		pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))

		pvTrimStrings = Trim_Strings

		pvFieldsIntern.initi()

	End Sub	'New

#End Region

#Region "Properties"

	''' <summary>
	''' Each record property forwards to pvFields. A set therefore raises PropertyChanged only when
	''' the value actually changes, and the next successful read replaces it.
	''' </summary>
	Public Property RecordGuid() As String
		Get
			Return pvFields.RecordGuid
		End Get

		Set(ByVal pValue As String)
			pvFields.RecordGuid = pValue
		End Set

	End Property

	''' <summary>
	''' Stored as five packed digits with a sign. StructtoDB rounds to a whole number with
	''' ToString("F0"), and only the lowest five digits fit.
	''' </summary>
	Public Property LineNumber() As Decimal
		Get
			Return pvFields.LineNumber
		End Get

		Set(ByVal pValue As Decimal)
			pvFields.LineNumber = pValue
		End Set

	End Property

	''' <summary>
	''' Stored as nine packed digits, two of them decimals, so values run up to 9999999.99 in size;
	''' e.g. 12.347 is written as 12.35.
	''' </summary>
	Public Property Amount() As Decimal
		Get
			Return pvFields.Amount
		End Get

		Set(ByVal pValue As Decimal)
			pvFields.Amount = pValue
		End Set

	End Property

	''' <summary>
	''' Stored as eleven packed digits with three decimals, so at most eight integer digits fit.
	''' </summary>
	Public Property fldprzlqubetr3nachk() As Decimal
		Get
			Return pvFields.fldprzlqubetr3nachk
		End Get

		Set(ByVal pValue As Decimal)
			pvFields.fldprzlqubetr3nachk = pValue
		End Set

	End Property

	''' <summary>
	''' Occupies two characters in the file, padded with spaces on write.
	''' </summary>
	Public Property ArticleCode() As String
		Get
			Return pvFields.ArticleCode
		End Get

		Set(ByVal pValue As String)
			pvFields.ArticleCode = pValue
		End Set

	End Property

	''' <summary>
	''' Occupies three characters in the file, padded with spaces on write.
	''' </summary>
	Public Property ForeignCurrency() As String
		Get
			Return pvFields.ForeignCurrency
		End Get

		Set(ByVal pValue As String)
			pvFields.ForeignCurrency = pValue
		End Set

	End Property

	''' <summary>
	''' Seven packed digits with three decimals, so up to 9999.999 in size.
	''' </summary>
	Public Property ForeignRate() As Decimal
		Get
			Return pvFields.ForeignRate
		End Get

		Set(ByVal pValue As Decimal)
			pvFields.ForeignRate = pValue
		End Set

	End Property

	''' <summary>
	''' Three packed digits and no decimals, so up to 999 in size; fractions are rounded away on
	''' write.
	''' </summary>
	Public Property PaymentCode() As Decimal
		Get
			Return pvFields.PaymentCode
		End Get

		Set(ByVal pValue As Decimal)
			pvFields.PaymentCode = pValue
		End Set

	End Property

	''' <summary>
	''' Occupies twenty-seven characters in the file, padded with spaces on write.
	''' </summary>
	Public Property fldfiller() As String
		Get
			Return pvFields.fldfiller
		End Get

		Set(ByVal pValue As String)
			pvFields.fldfiller = pValue
		End Set

	End Property

#End Region

''' <summary>
''' Replaces the whole path as given, unlike the folder constructors. btrOpen reads it at call time,
''' so set it before opening.
''' </summary>
Public Property DataPath() As String
	Get
		Return pvDataPath
	End Get

	Set(ByVal pValue As String)
		pvDataPath = pValue
	End Set

End Property	'DataPath

''' <summary>
''' Read by btrOpen at call time; set it before opening a file that has an owner name.
''' </summary>
Public Property Owner() As String
	Get
		Return pvOwnerName
	End Get

	Set(ByVal pValue As String)
		pvOwnerName = pValue
	End Set

End Property	'Owner

''' <summary>
''' Set this before btrSetDirectory; btrGetDirectory replaces it on success.
''' </summary>
Public Property Directory() As String
	Get
		Return pvDirectory
	End Get

	Set(ByVal pValue As String)
		pvDirectory = pValue
	End Set

End Property	'Directory

''' <summary>
''' Setting this replaces the KeysStruct instance itself rather than copying its values.
''' </summary>
Public Property Keys() As KeysStruct
	Get
		Return pvKeys
	End Get

	Set(ByVal pValue As KeysStruct)
		pvKeys = pValue
	End Set

End Property	'Keys


Public Property TrimStrings() As Boolean
	Get
		Return pvTrimStrings
	End Get

	Set(ByVal pValue As Boolean)
		pvTrimStrings = pValue
	End Set

End Property

''' <summary>
''' Replacing this swaps the object that DBtoStruct fills, so PropertyChanged handlers on the old
''' FieldsClass stop hearing about later reads.
''' </summary>
Public Property Fields() As FieldsClass
	Get
		Return pvFields
	End Get

	Set(ByVal pNewVal As FieldsClass)
		pvFields = pNewVal
	End Set

End Property	'Fields

''' <summary>
''' Must be non-Nothing before btrInsertExtended, which sizes its buffer from this array's length.
''' </summary>
Public Property Fields_ext() As FieldsClass()
	Get
		Return pvFieldsExtr
	End Get

	Set(ByVal pNewVal As FieldsClass())
		pvFieldsExtr = pNewVal
	End Set

End Property	'Fields_ext

''' <summary>
''' Holds what btrInsertExtended last read back; no other method here sets it.
''' </summary>
Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
	Get
		Return pvStatExt
	End Get
End Property

''' <summary>
''' Valid only after a btrGetStat call that returned 0.
''' </summary>
Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
	Get
		Return pvStatInfo
	End Get

End Property	'StatInformation

#End Region

#Region "Methods"

	#Region "Internal Methods"

	''' <summary>
	''' Unmarshals the record at pPtr1 into pvFieldsIntern and converts each field into pvFields, in
	''' record order. Packed fields hold two decimal digits per byte. The last byte is the
	''' exception: its high nibble is the final digit and its low nibble the sign, with &amp;HD
	''' meaning negative. Each value is rebuilt right to left by inserting nibbles at the front of a
	''' StringBuilder, then parsed as a Decimal.
	''' </summary>
	Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)

	pvFieldsIntern = _
			CType(Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

	Dim pByte As Integer
	Dim pLoop2 As Integer
	Dim pvStBld As System.Text.StringBuilder
	Dim pPartByte As Integer

	'RecordGuid = pFields.GuidText
	If (pvTrimStrings) Then
		' CStr on a Char array joins its characters, and Trim drops the padding that StructtoDB
		' added with PadRight.
		pvFields.RecordGuid = CStr(pvFieldsIntern.GuidText).Trim
	Else
		pvFields.RecordGuid = CStr(pvFieldsIntern.GuidText)
	End If


	'LineNumber = pFields.LineNumberPacked
	pvStBld = New System.Text.StringBuilder(3)

	' Starts with the final digit, taken from the sign byte's high nibble, e.g. &H4C gives 4. The
	' division by 16 is exact because the low nibble is masked off first.
	pPartByte = CInt((pvFieldsIntern.LineNumberPacked(2) And &HF0) / 16)
	pvStBld.Insert(0, pPartByte)

	' Each earlier byte, from the one before the sign byte down to byte 0, then adds its low and
	' then its high nibble in front. For 01 23 4C this builds 4, 34, 234, 1234, 01234, which
	' parses to 1234.
	For pLoop2 = 2 To 3
		pByte = pvFieldsIntern.LineNumberPacked(3 - pLoop2)

		pPartByte = pByte And &HF
		pvStBld.Insert(0, pPartByte)

		pPartByte = CInt((pByte And &HF0) / 16)
		pvStBld.Insert(0, pPartByte)

	Next pLoop2

	pvFields.LineNumber = Decimal.Parse(pvStBld.ToString)

	pPartByte = pvFieldsIntern.LineNumberPacked(2) And &HF
	' The sign is applied after parsing because the digit string has none; every sign nibble other
	' than &HD reads as positive.
	If pPartByte = &HD Then pvFields.LineNumber = -pvFields.LineNumber


	'Amount = pFields.AmountPacked
	pvStBld = New System.Text.StringBuilder(5)

	pPartByte = CInt((pvFieldsIntern.AmountPacked(4) And &HF0) / 16)
	pvStBld.Insert(0, pPartByte)

	' Four earlier bytes, index 3 down to 0, supply the other eight digits.
	For pLoop2 = 2 To 5
		pByte = pvFieldsIntern.AmountPacked(5 - pLoop2)

		pPartByte = pByte And &HF
		pvStBld.Insert(0, pPartByte)

		pPartByte = CInt((pByte And &HF0) / 16)
		pvStBld.Insert(0, pPartByte)

	Next pLoop2

	' The separator goes after the seventh of nine digits, so 000001250 becomes 0000012.50. Using
	' the current culture's separator matches Decimal.Parse, which also reads with the current
	' culture.
	pvFields.Amount = _
			Decimal.Parse(pvStBld.Insert(7, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)

	pPartByte = pvFieldsIntern.AmountPacked(4) And &HF
	If pPartByte = &HD Then pvFields.Amount = -pvFields.Amount


	'fldprzlqubetr3nachk = pFields.Amount3Packed
	pvStBld = New System.Text.StringBuilder(6)

	pPartByte = CInt((pvFieldsIntern.Amount3Packed(5) And &HF0) / 16)
	pvStBld.Insert(0, pPartByte)

	' Five earlier bytes, index 4 down to 0, supply ten more digits.
	For pLoop2 = 2 To 6
		pByte = pvFieldsIntern.Amount3Packed(6 - pLoop2)

		pPartByte = pByte And &HF
		pvStBld.Insert(0, pPartByte)

		pPartByte = CInt((pByte And &HF0) / 16)
		pvStBld.Insert(0, pPartByte)

	Next pLoop2

	' Eleven digits with the separator after the eighth give three decimals.
	pvFields.fldprzlqubetr3nachk = _
			Decimal.Parse(pvStBld.Insert(8, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)

	pPartByte = pvFieldsIntern.Amount3Packed(5) And &HF
	If pPartByte = &HD Then pvFields.fldprzlqubetr3nachk = -pvFields.fldprzlqubetr3nachk


	'ArticleCode = pFields.ArticleText
	If (pvTrimStrings) Then
		pvFields.ArticleCode = CStr(pvFieldsIntern.ArticleText).Trim
	Else
		pvFields.ArticleCode = CStr(pvFieldsIntern.ArticleText)
	End If


	'ForeignCurrency = pFields.ForeignText
	If (pvTrimStrings) Then
		pvFields.ForeignCurrency = CStr(pvFieldsIntern.ForeignText).Trim
	Else
		pvFields.ForeignCurrency = CStr(pvFieldsIntern.ForeignText)
	End If


	'ForeignRate = pFields.ForeignRatePacked
	pvStBld = New System.Text.StringBuilder(4)

	pPartByte = CInt((pvFieldsIntern.ForeignRatePacked(3) And &HF0) / 16)
	pvStBld.Insert(0, pPartByte)

	' Three earlier bytes supply six more digits.
	For pLoop2 = 2 To 4
		pByte = pvFieldsIntern.ForeignRatePacked(4 - pLoop2)

		pPartByte = pByte And &HF
		pvStBld.Insert(0, pPartByte)

		pPartByte = CInt((pByte And &HF0) / 16)
		pvStBld.Insert(0, pPartByte)

	Next pLoop2

	' Seven digits with the separator after the fourth: 0001500 becomes 0001.500, which is 1.5.
	pvFields.ForeignRate = _
			Decimal.Parse(pvStBld.Insert(4, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)

	pPartByte = pvFieldsIntern.ForeignRatePacked(3) And &HF
	If pPartByte = &HD Then pvFields.ForeignRate = -pvFields.ForeignRate


	'PaymentCode = pFields.PaymentPacked
	pvStBld = New System.Text.StringBuilder(2)

	pPartByte = CInt((pvFieldsIntern.PaymentPacked(1) And &HF0) / 16)
	pvStBld.Insert(0, pPartByte)

	' With two bytes the loop runs once, for byte 0, so three digits are read.
	For pLoop2 = 2 To 2
		pByte = pvFieldsIntern.PaymentPacked(2 - pLoop2)

		pPartByte = pByte And &HF
		pvStBld.Insert(0, pPartByte)

		pPartByte = CInt((pByte And &HF0) / 16)
		pvStBld.Insert(0, pPartByte)

	Next pLoop2

	pvFields.PaymentCode = Decimal.Parse(pvStBld.ToString)

	pPartByte = pvFieldsIntern.PaymentPacked(1) And &HF
	If pPartByte = &HD Then pvFields.PaymentCode = -pvFields.PaymentCode


	'fldfiller = pFields.FillerText
	If (pvTrimStrings) Then
		pvFields.fldfiller = CStr(pvFieldsIntern.FillerText).Trim
	Else
		pvFields.fldfiller = CStr(pvFieldsIntern.FillerText)
	End If


	End Sub	'DBtoStruct

	''' <summary>
	''' Copies pvFields into pvFieldsIntern and marshals it into the 109-byte buffer at pPtr2, which
	''' the caller allocates and frees. Text fields are space-padded to their slot width. Each
	''' numeric field is formatted with its fixed decimals, stripped to digits and packed from the
	''' last byte backward: the sign byte, then digit pairs, then one leftover digit, then zeros for
	''' unused leading bytes. Digits beyond a field's capacity are dropped from the front, e.g.
	''' 123456 in the three-byte line number is stored as 23456.
	''' </summary>
	Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

	' PadRight only lengthens, so a guid shorter than 50 characters ends in spaces.
	pvFieldsIntern.GuidText = pvFields.RecordGuid.PadRight(50).ToCharArray

	Dim pLoop2 As Integer
	Dim pLoop1 As Integer
	Dim pStr03 As String = pvFields.LineNumber.ToString("F0")
	Dim pByteI As Integer
	Dim pByteJ As Integer
	Dim pSign As Integer
	' The sign is taken from the formatted text before stripping; zero and positive values get
	' &HC.
	If pStr03(0) = "-" Then
		pSign = &HD
	Else
		pSign = &HC
	End If

	' Characters that Translate.Cmmn_IsDigit rejects are removed. Counting down keeps a removal
	' from shifting characters not yet checked.
	For pLoop1 = pStr03.Length - 1 To 0 Step -1
		If Translate.Cmmn_IsDigit(pStr03.Chars(pLoop1)) = False Then
			pStr03 = pStr03.Remove(pLoop1, 1)
		End If
	Next pLoop1

	pLoop2 = 1
	pByteI = Translate.Cmmn_ChrToInt(pStr03.Chars(pStr03.Length - 1))
	' The final digit shares the last byte with the sign, in the high nibble: for 1234 that is 4 *
	' 16 + &HC = &H4C.
	pvFieldsIntern.LineNumberPacked(2) = CType(pSign + pByteI * 16, Byte)

	pLoop1 = pStr03.Length - 2
	' Digit pairs fill byte 1 and downward, so "1234" puts 23 in byte 1. The loop runs down to
	' pLoop2 = 0, so byte 0 can receive a pair as well.
	Do While pLoop1 > 0 And pLoop2 >= 0
		pByteI = Translate.Cmmn_ChrToInt(pStr03.Chars(pLoop1))
		pByteJ = Translate.Cmmn_ChrToInt(pStr03.Chars(pLoop1 - 1))
		pvFieldsIntern.LineNumberPacked(pLoop2) = CType(pByteI + pByteJ * 16, Byte)
		pLoop2 -= 1
		pLoop1 -= 2
	Loop

	' An odd leading digit, such as the 1 of 1234, sits alone in the low nibble of the next byte
	' down, giving 01 23 4C.
	If pLoop1 >= 0 AndAlso pLoop2 >= 0 Then
		pvFieldsIntern.LineNumberPacked(pLoop2) = CType(Translate.Cmmn_ChrToInt(pStr03.Chars(pLoop1)), Byte)
		pLoop2 -= 1
	End If

	' Leading bytes that no digit reached are cleared. pvFieldsIntern keeps the last record read,
	' so without this step a short value would carry old digits.
	For pLoop2 = pLoop2 To 0 Step -1
		pvFieldsIntern.LineNumberPacked(pLoop2) = 0
	Next pLoop2

	' The one-byte field in front of each following value is written as 0 every time, and
	' DBtoStruct does not read it.
	pvFieldsIntern.z_053_przlqubetr_nullable = 0

	' For -12.5 this gives -12.50, sign &HD and digits 1250, packed as 00 00 01 25 0D.
	Dim pStr05 As String = pvFields.Amount.ToString("F2")
	If pStr05(0) = "-" Then
		pSign = &HD
	Else
		pSign = &HC
	End If

	For pLoop1 = pStr05.Length - 1 To 0 Step -1
		If Translate.Cmmn_IsDigit(pStr05.Chars(pLoop1)) = False Then
			pStr05 = pStr05.Remove(pLoop1, 1)
		End If
	Next pLoop1

	pLoop2 = 3
	pByteI = Translate.Cmmn_ChrToInt(pStr05.Chars(pStr05.Length - 1))
	pvFieldsIntern.AmountPacked(4) = CType(pSign + pByteI * 16, Byte)

	pLoop1 = pStr05.Length - 2
	' Pairs start at byte 3, the byte before the sign byte of this five-byte field.
	Do While pLoop1 > 0 And pLoop2 >= 0
		pByteI = Translate.Cmmn_ChrToInt(pStr05.Chars(pLoop1))
		pByteJ = Translate.Cmmn_ChrToInt(pStr05.Chars(pLoop1 - 1))
		pvFieldsIntern.AmountPacked(pLoop2) = CType(pByteI + pByteJ * 16, Byte)
		pLoop2 -= 1
		pLoop1 -= 2
	Loop

	If pLoop1 >= 0 AndAlso pLoop2 >= 0 Then
		pvFieldsIntern.AmountPacked(pLoop2) = CType(Translate.Cmmn_ChrToInt(pStr05.Chars(pLoop1)), Byte)
		pLoop2 -= 1
	End If

	For pLoop2 = pLoop2 To 0 Step -1
		pvFieldsIntern.AmountPacked(pLoop2) = 0
	Next pLoop2

	pvFieldsIntern.z_059_przlqubetr3nachk_nullable = 0

	' Three decimals; 2.5 becomes 2.500 and packs as 00 00 00 02 50 0C.
	Dim pStr06 As String = pvFields.fldprzlqubetr3nachk.ToString("F3")
	If pStr06(0) = "-" Then
		pSign = &HD
	Else
		pSign = &HC
	End If

	For pLoop1 = pStr06.Length - 1 To 0 Step -1
		If Translate.Cmmn_IsDigit(pStr06.Chars(pLoop1)) = False Then
			pStr06 = pStr06.Remove(pLoop1, 1)
		End If
	Next pLoop1

	' Pairs start at byte 4 of this six-byte field.
	pLoop2 = 4
	pByteI = Translate.Cmmn_ChrToInt(pStr06.Chars(pStr06.Length - 1))
	pvFieldsIntern.Amount3Packed(5) = CType(pSign + pByteI * 16, Byte)

	pLoop1 = pStr06.Length - 2
	Do While pLoop1 > 0 And pLoop2 >= 0
		pByteI = Translate.Cmmn_ChrToInt(pStr06.Chars(pLoop1))
		pByteJ = Translate.Cmmn_ChrToInt(pStr06.Chars(pLoop1 - 1))
		pvFieldsIntern.Amount3Packed(pLoop2) = CType(pByteI + pByteJ * 16, Byte)
		pLoop2 -= 1
		pLoop1 -= 2
	Loop

	If pLoop1 >= 0 AndAlso pLoop2 >= 0 Then
		pvFieldsIntern.Amount3Packed(pLoop2) = CType(Translate.Cmmn_ChrToInt(pStr06.Chars(pLoop1)), Byte)
		pLoop2 -= 1
	End If

	For pLoop2 = pLoop2 To 0 Step -1
		pvFieldsIntern.Amount3Packed(pLoop2) = 0
	Next pLoop2

	pvFieldsIntern.z_066_przlquart_nullable = 0

	' Text slots are padded to 2, 3 and 27 characters for ArticleCode, ForeignCurrency and
	' fldfiller.
	pvFieldsIntern.ArticleText = pvFields.ArticleCode.PadRight(2).ToCharArray

	pvFieldsIntern.z_069_przlqufw_nullable = 0

	pvFieldsIntern.ForeignText = pvFields.ForeignCurrency.PadRight(3).ToCharArray

	pvFieldsIntern.z_073_przlqufwkurs_nullable = 0

	' For 1.5 this gives 1.500 and digits 1500, packed as 00 01 50 0C.
	Dim pStr08 As String = pvFields.ForeignRate.ToString("F3")
	If pStr08(0) = "-" Then
		pSign = &HD
	Else
		pSign = &HC
	End If

	For pLoop1 = pStr08.Length - 1 To 0 Step -1
		If Translate.Cmmn_IsDigit(pStr08.Chars(pLoop1)) = False Then
			pStr08 = pStr08.Remove(pLoop1, 1)
		End If
	Next pLoop1

	' Pairs start at byte 2 of this four-byte field.
	pLoop2 = 2
	pByteI = Translate.Cmmn_ChrToInt(pStr08.Chars(pStr08.Length - 1))
	pvFieldsIntern.ForeignRatePacked(3) = CType(pSign + pByteI * 16, Byte)

	pLoop1 = pStr08.Length - 2
	Do While pLoop1 > 0 And pLoop2 >= 0
		pByteI = Translate.Cmmn_ChrToInt(pStr08.Chars(pLoop1))
		pByteJ = Translate.Cmmn_ChrToInt(pStr08.Chars(pLoop1 - 1))
		pvFieldsIntern.ForeignRatePacked(pLoop2) = CType(pByteI + pByteJ * 16, Byte)
		pLoop2 -= 1
		pLoop1 -= 2
	Loop

	If pLoop1 >= 0 AndAlso pLoop2 >= 0 Then
		pvFieldsIntern.ForeignRatePacked(pLoop2) = CType(Translate.Cmmn_ChrToInt(pStr08.Chars(pLoop1)), Byte)
		pLoop2 -= 1
	End If

	For pLoop2 = pLoop2 To 0 Step -1
		pvFieldsIntern.ForeignRatePacked(pLoop2) = 0
	Next pLoop2

	pvFieldsIntern.z_078_przlquzacode_nullable = 0

	' Whole numbers only; 7.6 is rounded to 8 before packing.
	Dim pStr09 As String = pvFields.PaymentCode.ToString("F0")
	If pStr09(0) = "-" Then
		pSign = &HD
	Else
		pSign = &HC
	End If

	For pLoop1 = pStr09.Length - 1 To 0 Step -1
		If Translate.Cmmn_IsDigit(pStr09.Chars(pLoop1)) = False Then
			pStr09 = pStr09.Remove(pLoop1, 1)
		End If
	Next pLoop1

	' With two bytes the pair loop fills only byte 0, so 123 becomes 12 3C and 12 becomes 01 2C.
	pLoop2 = 0
	pByteI = Translate.Cmmn_ChrToInt(pStr09.Chars(pStr09.Length - 1))
	' With a single digit such as 7, both the pair loop and the leftover step are skipped, so 7
	' packs as 00 7C.
	pvFieldsIntern.PaymentPacked(1) = CType(pSign + pByteI * 16, Byte)

	pLoop1 = pStr09.Length - 2
	Do While pLoop1 > 0 And pLoop2 >= 0
		pByteI = Translate.Cmmn_ChrToInt(pStr09.Chars(pLoop1))
		pByteJ = Translate.Cmmn_ChrToInt(pStr09.Chars(pLoop1 - 1))
		pvFieldsIntern.PaymentPacked(pLoop2) = CType(pByteI + pByteJ * 16, Byte)
		pLoop2 -= 1
		pLoop1 -= 2
	Loop

	If pLoop1 >= 0 AndAlso pLoop2 >= 0 Then
		pvFieldsIntern.PaymentPacked(pLoop2) = CType(Translate.Cmmn_ChrToInt(pStr09.Chars(pLoop1)), Byte)
		pLoop2 -= 1
	End If

	For pLoop2 = pLoop2 To 0 Step -1
		pvFieldsIntern.PaymentPacked(pLoop2) = 0
	Next pLoop2

	pvFieldsIntern.z_081_filler_nullable = 0

	pvFieldsIntern.FillerText = pvFields.fldfiller.PadRight(27).ToCharArray

	' Writes the finished structure into the caller's buffer. Pack 1 with one-byte chars gives
	' exactly the 109 bytes sent.
	Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

	End Sub	'StructtoDB

	#End Region

	#Region "Btr... Methods"

	''' <summary>
	''' Builds the optional owner name and the path as zero-terminated ANSI strings in unmanaged
	''' memory. They are passed as the data and key buffers, with Mode in the key-number slot, and
	''' both are freed before the engine's status is returned. On success pvPB refers to the opened
	''' file, which every later record call relies on.
	''' </summary>
	Public Overridable Function btrOpen( _
			ByVal Mode As OpenModes, _
			ByVal ClientId() As Byte) As Short

	' The appended blank is the byte later overwritten by the terminator, so the whole path is
	' copied.
	Dim pDtPt As String = pvDataPath & Translate.Cmmn_GetChar(32)

	'fileNameLen
	Dim pLenFName As Short = CShort(Text.Encoding.Default.GetByteCount(pDtPt) + 1)
	' pLenFName is the byte count of path plus blank, plus one. A 20-byte path allocates 22 bytes,
	' the copy fills 21, and the terminator lands on byte 20.
	Dim pFName As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenFName)

	'ownerNameLen
	Dim pOwnLen As Short
	Dim pOwnerName As IntPtr
	' A blank owner name sends a null pointer with length 0, and nothing is freed for it
	' afterwards.
	If pvOwnerName.Trim.Length = 0 Then
		pOwnLen = 0
		pOwnerName = IntPtr.Zero
	Else
		' The length counts characters plus one for the terminator written in the last byte.
		pOwnLen = CShort(pvOwnerName.Length + 1)
		pOwnerName = Runtime.InteropServices.Marshal.AllocHGlobal(pOwnLen)
		Runtime.InteropServices.Marshal.Copy _
				(Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerName, pOwnLen - 1)
		Translate.Cmmn_WriteByte(pOwnerName, pOwnLen - 1, 0)
	End If
	Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pDtPt), 0, pFName, pLenFName - 1)
	Translate.Cmmn_WriteByte(pFName, pLenFName - 2, 0)

	' The key length is always passed as 255, not the path's byte count.
	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(0, pvPB, pOwnerName, pOwnLen, pFName, 255, Mode, ClientId)
	If pOwnLen > 0 Then
		Runtime.InteropServices.Marshal.FreeHGlobal(pOwnerName)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pFName)
	Return pRet

	End Function	'btrOpen

	''' <summary>
	''' BTRCALL form of the overload above, with the same buffer handling.
	''' </summary>
	Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

	Dim pDtPt As String = pvDataPath & Translate.Cmmn_GetChar(32)

	'fileNameLen
	Dim pLenFName As Short = CShort(Text.Encoding.Default.GetByteCount(pDtPt) + 1)
	Dim pFName As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenFName)

	'ownerNameLen
	Dim pOwnLen As Short
	Dim pOwnerName As IntPtr
	If pvOwnerName.Trim.Length = 0 Then
		pOwnLen = 0
		pOwnerName = IntPtr.Zero
	Else
		pOwnLen = CShort(pvOwnerName.Length + 1)
		pOwnerName = Runtime.InteropServices.Marshal.AllocHGlobal(pOwnLen)
		Runtime.InteropServices.Marshal.Copy _
				(Text.Encoding.Default.GetBytes(pvOwnerName), 0, pOwnerName, pOwnLen - 1)
		Translate.Cmmn_WriteByte(pOwnerName, pOwnLen - 1, 0)
	End If
	Runtime.InteropServices.Marshal.Copy(Text.Encoding.Default.GetBytes(pDtPt), 0, pFName, pLenFName - 1)
	Translate.Cmmn_WriteByte(pFName, pLenFName - 2, 0)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(0, pvPB, pOwnerName, pOwnLen, pFName, 255, Mode)
	If pOwnLen > 0 Then
		Runtime.InteropServices.Marshal.FreeHGlobal(pOwnerName)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pFName)
	Return pRet

	End Function	'btrOpen

	''' <summary>
	''' Passes only the position block; no data or key buffer is involved.
	''' </summary>
	Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(1, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
	Return pRet

	End Function	'btrClose

	Public Overridable Function btrClose() As Short

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(1, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
	Return pRet

	End Function	'btrClose

	''' <summary>
	''' Packs the current Fields into a new 109-byte buffer and sends it. On status 0 the key buffer
	''' is passed to KBtoVar; a negative Key_nr, such as KeyName.NoCurrencyChange, skips that step.
	''' Both buffers are freed before returning.
	''' </summary>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	' The record is taken from pvFields at this moment, so set every field before calling.
	StructtoDB(pPtr1)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(2, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If Key_nr >= 0 AndAlso pRet = 0 Then KBtoVar(pKB, Key_nr)
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrInsert

	''' <summary>
	''' BTRCALL form of the overload above.
	''' </summary>
	Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	StructtoDB(pPtr1)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(2, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If Key_nr >= 0 AndAlso pRet = 0 Then KBtoVar(pKB, Key_nr)
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrInsert

	''' <summary>
	''' Same steps as btrInsert but with the update operation. It acts on the record pvPB currently
	''' points to, which an earlier read sets.
	''' </summary>
	Public Overridable Function btrUpdate _
			(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	StructtoDB(pPtr1)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(3, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If Key_nr >= 0 AndAlso pRet = 0 Then KBtoVar(pKB, Key_nr)
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrUpdate

	Public Overridable Function btrUpdate _
			(ByVal Key_nr As KeyName) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	StructtoDB(pPtr1)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(3, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If Key_nr >= 0 AndAlso pRet = 0 Then KBtoVar(pKB, Key_nr)
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrUpdate

	''' <summary>
	''' Deletes the record that pvPB currently points to; no buffers are passed.
	''' </summary>
	Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(4, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
	Return pRet

	End Function	'btrDelete

	Public Overridable Function btrDelete() As Short

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(4, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
	Return pRet

	End Function	'btrDelete

	Public Overridable Function btrGetEqual _
			(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetEqual _
			(Key_nr, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetEqual

	Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short

	Dim pRet As Short = btrGetEqual _
			(Key_nr, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetEqual

	''' <summary>
	''' VartoKB prepares the key buffer for Key_nr before the call. On status 0 the record buffer is
	''' unpacked into Fields and the key buffer goes to KBtoVar; on any other status Fields keeps
	''' its previous values. Lock_Bias is added to the operation number, e.g.
	''' Single_No_Wait_Record_Lock turns 5 into 205.
	''' </summary>
	Public Overridable Function btrGetEqual _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 5, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetEqual

	''' <summary>
	''' BTRCALL form with the same steps.
	''' </summary>
	Public Overridable Function btrGetEqual _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 5, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetEqual

	''' <summary>
	''' Same steps as btrGetEqual, using operation 6 plus Lock_Bias, and moving along Key_nr from
	''' the record pvPB points to.
	''' </summary>
	Public Overridable Function btrGetNext _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 6, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetNext

	Public Overridable Function btrGetNext _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 6, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetNext

	Public Overridable Function btrGetNext _
			(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetNext _
			(Key_nr, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetNext

	Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short

	Dim pRet As Short = btrGetNext _
			(Key_nr, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetNext

	''' <summary>
	''' Lets the caller keep one key buffer across a series of reads. Passing IntPtr.Zero allocates
	''' a pbKBL-byte buffer, prepares it with VartoKB and returns it through KeyBuffer. The caller
	''' then owns that buffer, passes it back on later calls, and must free it with
	''' Marshal.FreeHGlobal, because this method frees only the record buffer. A non-zero KeyBuffer
	''' is sent as it stands, and KBtoVar is not called here.
	''' </summary>
	Public Overridable Function btrGetNext _
			(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short
	' Both branches make the same call; they differ only in whether the buffer is created and
	' prepared first.
	If KeyBuffer.Equals(IntPtr.Zero) Then
		KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(KeyBuffer, Key_nr)

		pRet = lybtrcom.Func.BTRCALLID _
				(Lock_Bias + 6, pvPB, pPtr1, pLenDB, KeyBuffer, pbKBL, Key_nr, ClientId)
		If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Else
		pRet = lybtrcom.Func.BTRCALLID _
				(Lock_Bias + 6, pvPB, pPtr1, pLenDB, KeyBuffer, pbKBL, Key_nr, ClientId)
		If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	End If

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetNext

	''' <summary>
	''' BTRCALL form with the same KeyBuffer ownership rules.
	''' </summary>
	Public Overridable Function btrGetNext _
			(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short
	If KeyBuffer.Equals(IntPtr.Zero) Then
		KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(KeyBuffer, Key_nr)

		pRet = lybtrcom.Func.BTRCALL _
				(Lock_Bias + 6, pvPB, pPtr1, pLenDB, KeyBuffer, pbKBL, Key_nr)
		If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Else
		pRet = lybtrcom.Func.BTRCALL _
				(Lock_Bias + 6, pvPB, pPtr1, pLenDB, KeyBuffer, pbKBL, Key_nr)
		If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	End If

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetNext

	Public Overridable Function btrGetNext _
			(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetNext _
			(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetNext

	Public Overridable Function btrGetNext _
			(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr) As Short

	Dim pRet As Short = btrGetNext _
			(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetNext

	''' <summary>
	''' Operation 7 plus Lock_Bias, with the same key and record handling as btrGetNext.
	''' </summary>
	Public Overridable Function btrGetPrevious _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 7, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetPrevious

	Public Overridable Function btrGetPrevious _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 7, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetPrevious

	Public Overridable Function btrGetPrevious _
			(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetPrevious _
			(Key_nr, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetPrevious

	Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short

	Dim pRet As Short = btrGetPrevious _
			(Key_nr, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetPrevious

	''' <summary>
	''' KeyBuffer follows the same ownership rules as in the KeyBuffer overloads of btrGetNext.
	''' </summary>
	Public Overridable Function btrGetPrevious _
			(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short
	If KeyBuffer.Equals(IntPtr.Zero) Then
		KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(KeyBuffer, Key_nr)

		pRet = lybtrcom.Func.BTRCALLID _
				(Lock_Bias + 7, pvPB, pPtr1, pLenDB, KeyBuffer, pbKBL, Key_nr, ClientId)
		If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Else
		pRet = lybtrcom.Func.BTRCALLID _
				(Lock_Bias + 7, pvPB, pPtr1, pLenDB, KeyBuffer, pbKBL, Key_nr, ClientId)
		If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	End If

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetPrevious

	Public Overridable Function btrGetPrevious _
			(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short
	If KeyBuffer.Equals(IntPtr.Zero) Then
		KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
		VartoKB(KeyBuffer, Key_nr)

		pRet = lybtrcom.Func.BTRCALL _
				(Lock_Bias + 7, pvPB, pPtr1, pLenDB, KeyBuffer, pbKBL, Key_nr)
		If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Else
		pRet = lybtrcom.Func.BTRCALL _
				(Lock_Bias + 7, pvPB, pPtr1, pLenDB, KeyBuffer, pbKBL, Key_nr)
		If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	End If

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetPrevious

	Public Overridable Function btrGetPrevious _
			(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetPrevious _
			(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetPrevious

	Public Overridable Function btrGetPrevious _
			(ByVal Key_nr As KeyName, _
			ByRef KeyBuffer As IntPtr) As Short

	Dim pRet As Short = btrGetPrevious _
			(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetPrevious

	Public Overridable Function btrGetGreater _
			(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetGreater _
			(Key_nr, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetGreater

	Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short

	Dim pRet As Short = btrGetGreater _
			(Key_nr, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetGreater

	''' <summary>
	''' Operation 8 plus Lock_Bias. VartoKB prepares the key, and only on status 0 is the record
	''' unpacked and the key buffer handed to KBtoVar.
	''' </summary>
	Public Overridable Function btrGetGreater _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 8, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetGreater

	Public Overridable Function btrGetGreater _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 8, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetGreater

	Public Overridable Function btrGetGreaterThanOrEqual _
			(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetGreaterThanOrEqual _
			(Key_nr, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetGreaterThanOrEqual

	Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short

	Dim pRet As Short = btrGetGreaterThanOrEqual _
			(Key_nr, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetGreaterThanOrEqual

	''' <summary>
	''' Operation 9 plus Lock_Bias, handled like btrGetGreater.
	''' </summary>
	Public Overridable Function btrGetGreaterThanOrEqual _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 9, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetGreaterThanOrEqual

	Public Overridable Function btrGetGreaterThanOrEqual _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 9, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetGreaterThanOrEqual

	Public Overridable Function btrGetLessThan _
			(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetLessThan _
			(Key_nr, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetLessThan

	Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short

	Dim pRet As Short = btrGetLessThan _
			(Key_nr, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetLessThan

	''' <summary>
	''' Operation 10 plus Lock_Bias, handled like btrGetGreater.
	''' </summary>
	Public Overridable Function btrGetLessThan _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 10, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetLessThan

	Public Overridable Function btrGetLessThan _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 10, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetLessThan

	Public Overridable Function btrGetLessThanOrEqual _
			(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetLessThanOrEqual _
			(Key_nr, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetLessThanOrEqual

	Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short

	Dim pRet As Short = btrGetLessThanOrEqual _
			(Key_nr, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetLessThanOrEqual

	''' <summary>
	''' Operation 11 plus Lock_Bias, handled like btrGetGreater.
	''' </summary>
	Public Overridable Function btrGetLessThanOrEqual _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 11, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetLessThanOrEqual

	Public Overridable Function btrGetLessThanOrEqual _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 11, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetLessThanOrEqual

	Public Overridable Function btrGetFirst _
			(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetFirst _
			(Key_nr, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetFirst

	Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short

	Dim pRet As Short = btrGetFirst _
			(Key_nr, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetFirst

	''' <summary>
	''' Operation 12 plus Lock_Bias. Unlike the search reads, VartoKB is not called because no
	''' search value is needed, yet the returned key buffer still goes to KBtoVar on status 0.
	''' </summary>
	Public Overridable Function btrGetFirst _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 12, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetFirst

	Public Overridable Function btrGetFirst _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 12, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetFirst

	Public Overridable Function btrGetLast _
			(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetLast _
			(Key_nr, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetLast

	Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short

	Dim pRet As Short = btrGetLast _
			(Key_nr, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetLast

	''' <summary>
	''' Operation 13 plus Lock_Bias, handled like btrGetFirst.
	''' </summary>
	Public Overridable Function btrGetLast _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 13, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetLast

	Public Overridable Function btrGetLast _
			(ByVal Key_nr As KeyName, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 13, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then
		DBtoStruct(pPtr1, pLenDB)
		KBtoVar(pKB, Key_nr)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetLast

	''' <summary>
	''' Requests statistics with operation 15, then reads StatInformation from fixed offsets 0, 2,
	''' 4, 5 and 6 of the data buffer. Each assignment checks the status, so nothing changes on
	''' failure. Only a BTRCALL form exists.
	''' </summary>
	Public Overridable Function btrGetStat() As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	' Key number -1 goes in the key-number slot; the key buffer is allocated but not read
	' afterwards.
	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(15, pvPB, pPtr1, pLenDB, pKB, pbKBL, -1)
	'recordLength
	If pRet = 0 Then pvStatInfo.RecordLength = _
			Translate.Cmmn_ReadInt16(pPtr1, 0)
	'pageSize
	If pRet = 0 Then pvStatInfo.PageSize = _
			Translate.Cmmn_ReadInt16(pPtr1, 2)
	'nrOfIndexes
	If pRet = 0 Then pvStatInfo.NrOfIndexes = _
			Translate.Cmmn_ReadByte(pPtr1, 4)
	'fileVersion
	If pRet = 0 Then pvStatInfo.FileVersion = _
			Translate.Cmmn_ReadByte(pPtr1, 5)
	'recordCount
	If pRet = 0 Then pvStatInfo.RecordCount = _
			Translate.Cmmn_ReadInt32(pPtr1, 6)
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetStat

	''' <summary>
	''' Sends Directory as a zero-terminated string.
	''' </summary>
	Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short

	'fileNameLen
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

	' Copies the ANSI bytes of Directory, then writes 0 into the extra byte. The position-block
	' slot gets Nothing because no open file is involved.
	Runtime.InteropServices.Marshal.Copy _
			(Text.Encoding.Default.GetBytes(pvDirectory), 0, pPtr1, Text.Encoding.Default.GetByteCount(pvDirectory))
	Translate.Cmmn_WriteByte(pPtr1, Text.Encoding.Default.GetByteCount(pvDirectory), 0)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID(17, Nothing, System.IntPtr.Zero, 0, pPtr1, 0, 0, ClientId)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrSetDirectory

	''' <summary>
	''' BTRCALL form of the ClientId overload above.
	''' </summary>
	Public Overridable Function btrSetDirectory() As Short

	'fileNameLen
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

	Runtime.InteropServices.Marshal.Copy _
			(Text.Encoding.Default.GetBytes(pvDirectory), 0, pPtr1, Text.Encoding.Default.GetByteCount(pvDirectory))
	Translate.Cmmn_WriteByte(pPtr1, Text.Encoding.Default.GetByteCount(pvDirectory), 0)

	Dim pRet As Short = lybtrcom.Func.BTRCALL(17, Nothing, System.IntPtr.Zero, 0, pPtr1, 0, 0)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrSetDirectory

	''' <summary>
	''' The engine writes a zero-terminated ANSI string into a pbKBL-byte key buffer, with
	''' Disk_Drive_nr in the key-number slot. On status 0 that string replaces Directory; otherwise
	''' Directory is unchanged.
	''' </summary>
	Public Overridable Function btrGetDirectory _
			(ByVal Disk_Drive_nr As Short, _
			ByVal ClientId() As Byte) As Short

	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(18, Nothing, System.IntPtr.Zero, 0, pPtr1, pbKBL, Disk_Drive_nr, ClientId)
	If pRet = 0 Then
		pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pPtr1)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetDirectory

	''' <summary>
	''' BTRCALL form of the overload above.
	''' </summary>
	Public Overridable Function btrGetDirectory _
			(ByVal Disk_Drive_nr As Short) As Short

	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(18, Nothing, System.IntPtr.Zero, 0, pPtr1, pbKBL, Disk_Drive_nr)
	If pRet = 0 Then
		pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pPtr1)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetDirectory

	''' <summary>
	''' Position must point to at least four bytes of caller-owned memory. The engine writes the
	''' current record's four-byte position there, and this method neither allocates nor frees that
	''' memory.
	''' </summary>
	Public Overridable Function btrGetPosition _
			(ByRef Position As IntPtr, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 4

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(22, pvPB, Position, pLenDB, System.IntPtr.Zero, 0, 0, ClientId)

	Return pRet

	End Function	'btrGetPosition

	''' <summary>
	''' BTRCALL form of the overload above.
	''' </summary>
	Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short

	Dim pLenDB As Short = 4

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(22, pvPB, Position, pLenDB, System.IntPtr.Zero, 0, 0)

	Return pRet

	End Function	'btrGetPosition

	Public Overridable Function btrGetDirectRecord _
			(ByVal Key_nr As KeyName, _
			ByVal Position As IntPtr, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetDirectRecord _
			(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetDirectRecord

	Public Overridable Function btrGetDirectRecord _
			(ByVal Key_nr As KeyName, _
			ByVal Position As IntPtr) As Short

	Dim pRet As Short = btrGetDirectRecord _
			(Key_nr, Position, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetDirectRecord

	''' <summary>
	''' The position read from Position is copied to the front of the record buffer, because the
	''' same buffer carries the position in and the record out. On status 0 the record is unpacked
	''' into Fields. The key buffer is allocated, but its contents are not passed to KBtoVar.
	''' </summary>
	Public Overridable Function btrGetDirectRecord _
			(ByVal Key_nr As KeyName, _
			ByVal Position As IntPtr, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	' Translate.Cmmn_ReadInt32 reads from the caller's memory, so Position must point to four
	' readable bytes, such as a buffer filled by btrGetPosition.
	Translate.Cmmn_WriteInt32(pPtr1, 0, Translate.Cmmn_ReadInt32(Position, 0))

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 23, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetDirectRecord

	''' <summary>
	''' BTRCALL form of the overload above.
	''' </summary>
	Public Overridable Function btrGetDirectRecord _
			(ByVal Key_nr As KeyName, _
			ByVal Position As IntPtr, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	Translate.Cmmn_WriteInt32(pPtr1, 0, Translate.Cmmn_ReadInt32(Position, 0))

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 23, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetDirectRecord

	Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrStepNext _
			(RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrStepNext

	Public Overridable Function btrStepNext() As Short

	Dim pRet As Short = btrStepNext _
			(RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrStepNext

	''' <summary>
	''' Operation 24 plus Lock_Bias steps without a key, so no key buffer is passed; on status 0 the
	''' record is unpacked into Fields.
	''' </summary>
	Public Overridable Function btrStepNext _
			(ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 24, pvPB, pPtr1, pLenDB, System.IntPtr.Zero, 0, 0, ClientId)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrStepNext

	Public Overridable Function btrStepNext _
			(ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 24, pvPB, pPtr1, pLenDB, System.IntPtr.Zero, 0, 0)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrStepNext

	''' <summary>
	''' With no Position the data length is 0; otherwise it is 4, so the engine reads a four-byte
	''' position from Position. UnlockKey, 0, -1 or -2 in the Unlock enum, travels in the key-number
	''' slot.
	''' </summary>
	Public Overridable Function btrUnlock _
			(ByVal UnlockKey As Unlock, _
			ByVal Position As IntPtr, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short
	If Position = CType(Nothing, IntPtr) OrElse Position = IntPtr.Zero Then
		pLenDB = 0
	Else
		pLenDB = 4
	End If

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(27, pvPB, Position, pLenDB, System.IntPtr.Zero, 0, UnlockKey, ClientId)

	Return pRet

	End Function	'btrUnlock

	''' <summary>
	''' BTRCALL form of the overload above.
	''' </summary>
	Public Overridable Function btrUnlock _
			(ByVal UnlockKey As Unlock, _
			ByVal Position As IntPtr) As Short

	Dim pLenDB As Short
	If Position = CType(Nothing, IntPtr) OrElse Position = IntPtr.Zero Then
		pLenDB = 0
	Else
		pLenDB = 4
	End If

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(27, pvPB, Position, pLenDB, System.IntPtr.Zero, 0, UnlockKey)

	Return pRet

	End Function	'btrUnlock

	''' <summary>
	''' Passes only the position block, so the file must already be open.
	''' </summary>
	Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(30, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
	Return pRet

	End Function	'btrClearOwner

	Public Overridable Function btrClearOwner() As Short

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(30, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
	Return pRet

	End Function	'btrClearOwner

	Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrStepFirst _
			(RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrStepFirst

	Public Overridable Function btrStepFirst() As Short

	Dim pRet As Short = btrStepFirst _
			(RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrStepFirst

	''' <summary>
	''' Operation 33 plus Lock_Bias, keyless like btrStepNext.
	''' </summary>
	Public Overridable Function btrStepFirst _
			(ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 33, pvPB, pPtr1, pLenDB, System.IntPtr.Zero, 0, 0, ClientId)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrStepFirst

	Public Overridable Function btrStepFirst _
			(ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 33, pvPB, pPtr1, pLenDB, System.IntPtr.Zero, 0, 0)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrStepFirst

	Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrStepLast _
			(RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrStepLast

	Public Overridable Function btrStepLast() As Short

	Dim pRet As Short = btrStepLast _
			(RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrStepLast

	''' <summary>
	''' Operation 34 plus Lock_Bias, keyless like btrStepNext.
	''' </summary>
	Public Overridable Function btrStepLast _
			(ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 34, pvPB, pPtr1, pLenDB, System.IntPtr.Zero, 0, 0, ClientId)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrStepLast

	Public Overridable Function btrStepLast _
			(ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 34, pvPB, pPtr1, pLenDB, System.IntPtr.Zero, 0, 0)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrStepLast

	Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrStepPrevious _
			(RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrStepPrevious

	Public Overridable Function btrStepPrevious() As Short

	Dim pRet As Short = btrStepPrevious _
			(RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrStepPrevious

	''' <summary>
	''' Operation 35 plus Lock_Bias, keyless like btrStepNext.
	''' </summary>
	Public Overridable Function btrStepPrevious _
			(ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 35, pvPB, pPtr1, pLenDB, System.IntPtr.Zero, 0, 0, ClientId)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrStepPrevious

	Public Overridable Function btrStepPrevious _
			(ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 35, pvPB, pPtr1, pLenDB, System.IntPtr.Zero, 0, 0)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrStepPrevious

	''' <summary>
	''' The buffer holds 111 bytes per Fields_ext entry plus 2, e.g. 3 entries give 335, and
	''' VartoDB_ext fills it before the call. Fields_ext must not be Nothing. More than 295 entries
	''' overflow the Short length and throw OverflowException.
	''' </summary>
	Public Overridable Function btrInsertExtended _
			(ByVal Key_nr As KeyName, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = CType(111 * pvFieldsExtr.Length + 2, Short)
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoDB_ext(pPtr1)

	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(40, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If Key_nr >= 0 AndAlso pRet = 0 Then KBtoVar(pKB, Key_nr)
	' Read from the first two bytes after every call, whatever its status.
	pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pPtr1, 0)
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrInsertExtended

	Public Overridable Function btrInsertExtended _
			(ByVal Key_nr As KeyName) As Short

	Dim pLenDB As Short = CType(111 * pvFieldsExtr.Length + 2, Short)
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoDB_ext(pPtr1)

	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(40, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If Key_nr >= 0 AndAlso pRet = 0 Then KBtoVar(pKB, Key_nr)
	pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pPtr1, 0)
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrInsertExtended

	Public Overridable Function btrGetByPercentage _
			(ByVal Key_nr As KeyName, _
			ByVal Percentage As Short, _
			ByVal ClientId() As Byte) As Short

	Dim pRet As Short = btrGetByPercentage _
			(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
	Return pRet

	End Function	'btrGetByPercentage

	Public Overridable Function btrGetByPercentage _
			(ByVal Key_nr As KeyName, _
			ByVal Percentage As Short) As Short

	Dim pRet As Short = btrGetByPercentage _
			(Key_nr, Percentage, RecordLocks.NoRecordLock)
	Return pRet

	End Function	'btrGetByPercentage

	''' <summary>
	''' Operation 44 plus Lock_Bias. Percentage is written as a two-byte value at the start of the
	''' record buffer, which then receives the record. On status 0 the record is unpacked into
	''' Fields, and KBtoVar is not called.
	''' </summary>
	Public Overridable Function btrGetByPercentage _
			(ByVal Key_nr As KeyName, _
			ByVal Percentage As Short, _
			ByVal Lock_Bias As RecordLocks, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	Translate.Cmmn_WriteInt16(pPtr1, 0, Percentage)
	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(Lock_Bias + 44, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetByPercentage

	''' <summary>
	''' BTRCALL form of the overload above.
	''' </summary>
	Public Overridable Function btrGetByPercentage _
			(ByVal Key_nr As KeyName, _
			ByVal Percentage As Short, _
			ByVal Lock_Bias As RecordLocks) As Short

	Dim pLenDB As Short = 109
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	Translate.Cmmn_WriteInt16(pPtr1, 0, Percentage)
	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(Lock_Bias + 44, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then DBtoStruct(pPtr1, pLenDB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)
	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrGetByPercentage

	''' <summary>
	''' Prepares the key buffer and sends a 4-byte data buffer. On status 0 the two-byte result at
	''' its start is read into Percentage; otherwise Percentage keeps the caller's value.
	''' </summary>
	Public Overridable Function btrFindPercentage _
			(ByVal Key_nr As KeyName, _
			ByRef Percentage As Short, _
			ByVal ClientId() As Byte) As Short

	Dim pLenDB As Short = 4
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)
	Dim pRet As Short = lybtrcom.Func.BTRCALLID _
			(45, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr, ClientId)
	If pRet = 0 Then
		Percentage = Translate.Cmmn_ReadInt16(pPtr1, 0)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrFindPercentage

	''' <summary>
	''' BTRCALL form of the overload above.
	''' </summary>
	Public Overridable Function btrFindPercentage _
			(ByVal Key_nr As KeyName, _
			ByRef Percentage As Short) As Short

	Dim pLenDB As Short = 4
	Dim pPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pLenDB)
	Dim pKB As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

	VartoKB(pKB, Key_nr)
	Dim pRet As Short = lybtrcom.Func.BTRCALL _
			(45, pvPB, pPtr1, pLenDB, pKB, pbKBL, Key_nr)
	If pRet = 0 Then
		Percentage = Translate.Cmmn_ReadInt16(pPtr1, 0)
	End If
	Runtime.InteropServices.Marshal.FreeHGlobal(pKB)

	Runtime.InteropServices.Marshal.FreeHGlobal(pPtr1)

	Return pRet

	End Function	'btrFindPercentage

	#End Region

	#End Region


End Class	'BtrieveTable18

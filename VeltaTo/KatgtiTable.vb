Option Explicit On
Option Strict On
Option Infer On
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports lybtrcom
Partial Public Class KatgtiTable
''' <summary>
''' Btrieve position block for this file. It is passed on every call and must stay untouched between
''' open and close, so each instance holds its own open file and cursor.
''' </summary>
Private pvPB(127) As Byte
''' <summary>
''' Length passed for every key buffer, and the size allocated for each one.
''' </summary>
Private pbKBL As Int16 = 255
Private pvPtr As IntPtr
Private pvStBld As New Text.StringBuilder
Private pvPtr2 As IntPtr
Private pvGC As GCHandle
Private pvaBt(25) As Byte
Private pva16(0) As UInt16
Private pva32(0) As UInt32
Private pva64(0) As UInt64
Private pvaSng(0) As Single
Private pvaDbl(0) As Double

''' <summary>
''' Default file. The DataPath constructors keep only its file name and place it under the given
''' directory.
''' </summary>
Private pvDataPath As String = "k:\testkassedemo\psql\katgtisql.mkd"
''' <summary>
''' Sent by btrSetDirectory as a zero-terminated string. btrGetDirectory replaces it when that call
''' returns 0. No other member reads it.
''' </summary>
Private pvDirectory As String = String.Empty
''' <summary>
''' btrOpen sends this as the owner name. A value that is empty or only blanks goes out as no buffer
''' with length 0.
''' </summary>
Private pvOwnerName As String = String.Empty
''' <summary>
''' KBtoVar writes into pvKeys.idx01_key0 in place, so replacing Keys through its property changes
''' where later decoded keys land.
''' </summary>
Private pvKeys As New KeysStruct
''' <summary>
''' Only DBtoStruct reads this, when it decodes the filler, so a change applies from the next
''' successful read on.
''' </summary>
Private pvTrimStrings As Boolean = False
''' <summary>
''' Holds the current record. StructtoDB packs it before Insert and Update, and DBtoStruct writes
''' into it after each successful read, going through its properties so change events fire.
''' </summary>
Private pvFields As New FieldsClass
''' <summary>
''' Set from outside through Fields_ext. btrInsertExtended sizes its buffer from this array's
''' length, so the array must be assigned before that call.
''' </summary>
Private pvFieldsExtr() As FieldsClass
''' <summary>
''' Native image of one record. Every constructor sizes its byte arrays through initi, and
''' DBtoStruct replaces the whole structure with a freshly marshalled copy on each read.
''' </summary>
Private pvFieldsIntern As FieldsClass_priv
''' <summary>
''' Only AmountInserted is assigned here, by btrInsertExtended.
''' </summary>
Private pvStatExt As Globals.StatExtended
''' <summary>
''' btrGetStat fills this field by field, and only on status 0.
''' </summary>
Private pvStatInfo As Globals.StatInfo

''' <summary>
''' The open mode is passed in the key-number argument of the open call.
''' </summary>
Public Enum OpenModes
''' <summary>
''' Each value goes unchanged as the key number of operation 0 in btrOpen. Zero selects the normal
''' mode and the negative values select the special ones.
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
''' The lock bias is added to the operation code. For example, Get Next (6) with
''' Single_No_Wait_Record_Lock gives 206.
''' </summary>
Public Enum RecordLocks As Integer
''' <summary>
''' NoRecordLock adds nothing, so the plain operation code is sent. The other values are added to
''' the Get and Step codes in this class, so Step Next 24 with Multiple_Wait_Record_Lock gives 324.
''' </summary>
NoRecordLock = 0
Single_Wait_Record_Lock = 100
Single_No_Wait_Record_Lock = 200
Multiple_Wait_Record_Lock = 300
Multiple_No_Wait_Record_Lock = 400
End Enum

''' <summary>
''' Passed as the key-number argument of key-based calls. Only PrimaryKey (1) is decoded back into
''' Keys by KBtoVar, so a Get call with NoCurrencyChange still reads the record into Fields but
''' leaves Keys as it was.
''' </summary>
Public Enum KeyName
PrimaryKey = 1
''' <summary>
''' A negative key number makes insert and update skip decoding the key buffer.
''' </summary>
NoCurrencyChange = - 1
End Enum

''' <summary>
''' Sent as the key number of operation 27 in btrUnlock. 0 releases a single-record lock, -1
''' releases one record out of multiple locks, which is why btrUnlock can pass a position, and -2
''' releases all multiple-record locks.
''' </summary>
Public Enum Unlock
SingleRecordLock = 0
OneRecordFromMultipleRecordLock = - 1
AllMultipleRecordLocks = - 2
End Enum

''' <summary>
''' Keeps the default DataPath and leaves strings untrimmed.
''' </summary>
Public Sub New()
' initi must run before StructtoDB. The array fields of a new structure start as Nothing, and
' StructtoDB writes into them by index, so an Insert issued before any read depends on this
' sizing.
pvFieldsIntern.initi()
End Sub
''' <summary>
''' Same as the parameterless constructor, but it also sets TrimStrings.
''' </summary>
Public Sub New(ByVal Trim_Strings As Boolean)
pvTrimStrings = Trim_Strings
pvFieldsIntern.initi()
End Sub
''' <summary>
''' Only the directory part comes from the argument. The file name is always taken from the current
''' default in pvDataPath.
''' </summary>
Public Sub New(ByVal DataPath As String)
' For example, DataPath "d:\data" gives "d:\data\katgtisql.mkd".
pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
pvFieldsIntern.initi()
End Sub
Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
pvTrimStrings = Trim_Strings
pvFieldsIntern.initi()
End Sub

''' <summary>
''' Key values per index. After successful calls on key 1 they are filled from the key buffer.
''' </summary>
Public Class KeysStruct
''' <summary>
''' One index with two segments. Both start at 0 and change only when KBtoVar runs after a
''' successful call on key 1.
''' </summary>
Public Property idx01_key0 As New KeySegments
Public Class KeySegments
''' <summary>
''' Filled from key bytes 0–1, which hold three packed digits and a sign nibble.
''' </summary>
Public Property TargetInrSegment As Decimal = System.Convert.ToDecimal(0)
''' <summary>
''' Filled from key bytes 2–4, which hold five packed digits and a sign nibble.
''' </summary>
Public Property sgm01_tgtizeilennr As Decimal = System.Convert.ToDecimal(0)
End Class
End Class

''' <summary>
''' These five properties forward to the current Fields object. Setting one here raises the same
''' PropertyChanged as setting it on Fields, and the value is what the next Insert or Update packs.
''' </summary>
Public Property TargetInr As Decimal
Get
Return pvFields.TargetInr
End Get
Set(ByVal value As Decimal)
pvFields.TargetInr = value
End Set
End Property
''' <summary>
''' Packed into three bytes as five digits. When a value has more digits, its leading ones are not
''' written.
''' </summary>
Public Property TargetLineNumber As Decimal
Get
Return pvFields.TargetLineNumber
End Get
Set(ByVal value As Decimal)
pvFields.TargetLineNumber = value
End Set
End Property
''' <summary>
''' Packed into eight bytes as fifteen digits plus a sign nibble.
''' </summary>
Public Property TargetInrV As Decimal
Get
Return pvFields.TargetInrV
End Get
Set(ByVal value As Decimal)
pvFields.TargetInrV = value
End Set
End Property
''' <summary>
''' Packed exactly like TargetInrV, into its own eight bytes.
''' </summary>
Public Property TargetInrB As Decimal
Get
Return pvFields.TargetInrB
End Get
Set(ByVal value As Decimal)
pvFields.TargetInrB = value
End Set
End Property
''' <summary>
''' Stored as 26 ANSI characters. A shorter value is padded with blanks when it is written.
''' </summary>
Public Property fldfiller As String
Get
Return pvFields.fldfiller
End Get
Set(ByVal value As String)
pvFields.fldfiller = value
End Set
End Property

''' <summary>
''' Setting this replaces the full path, file name included. It takes effect at the next btrOpen.
''' </summary>
Public Property DataPath As String
Get
Return pvDataPath
End Get
Set(ByVal value As String)
pvDataPath = value
End Set
End Property

''' <summary>
''' Read only when btrOpen runs, so a change affects the next open and not a file that is already
''' open.
''' </summary>
Public Property Owner As String
Get
Return pvOwnerName
End Get
Set(ByVal value As String)
pvOwnerName = value
End Set
End Property

''' <summary>
''' btrSetDirectory sends this value, and btrGetDirectory overwrites it on success.
''' </summary>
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
''' Replacing the object changes what the forwarding properties, StructtoDB and DBtoStruct work on.
''' Handlers subscribed to the previous object stop seeing updates.
''' </summary>
Public Property Fields As FieldsClass
Get
Return pvFields
End Get
Set(ByVal value As FieldsClass)
pvFields = value
End Set
End Property

''' <summary>
''' In this class only btrInsertExtended reads the array, taking its length to size the native
''' buffer.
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
''' Holds AmountInserted from the latest btrInsertExtended. That value is set even when the call
''' failed.
''' </summary>
Public ReadOnly Property ExtendedStatInfo As Globals.StatExtended
Get
Return pvStatExt
End Get
End Property

''' <summary>
''' Holds the values from the last btrGetStat that returned 0.
''' </summary>
Public ReadOnly Property StatInformation As Globals.StatInfo
Get
Return pvStatInfo
End Get
End Property

''' <summary>
''' Decodes the returned key buffer into Keys, and only for key 1; any other key number leaves Keys
''' unchanged. Key 1 is 5 bytes long: TargetInrSegment in bytes 0–1 (three digits) and the line
''' number in bytes 2–4 (five digits). It uses the same packed form as the first five bytes of the
''' record.
''' </summary>
Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)
' Any key number other than 1, the negative NoCurrencyChange included, leaves Keys untouched.
' Worked example: key bytes 12 3C 00 45 6D give TargetInrSegment 123 and a line number of -456.
If pKey = 1 Then
Dim x2 As Int32
Dim i2 As Int32
Dim val As Int32
' Each digit is inserted at position 0, so the string ends up with the most significant digit
' first.
Dim vStBld As New StringBuilder(3)
' Masking with F0 leaves a multiple of 16, so the division is exact. The result is the lowest
' digit of the line number.
val = CType((Translate.Cmmn_ReadByte(pPtr4, 4) And &HF0) / 16, Int32)
vStBld.Insert(0, val)
i2 = 2
' Runs for offset 3 and then offset 2. Working from the low end, each insert at position 0 puts
' the earlier byte's digits in front.
While i2 <= 3
' For each byte the low nibble is prepended first and then the high nibble, which keeps the high
' digit before the low one.
x2 = CType(Marshal.ReadByte(pPtr4, 5 - i2), Int32)
val = (x2 And &HF)
vStBld.Insert(0, val)
val = CType((x2 And &HF0) / 16, Int32)
vStBld.Insert(0, val)
i2 = i2 + 1
End While
' Leading zeros from the packed form vanish here, so "00456" parses to 456.
pvKeys.idx01_key0.sgm01_tgtizeilennr = Decimal.Parse(vStBld.ToString)
' The low nibble of the last key byte of this segment is its sign.
val = Translate.Cmmn_ReadByte(pPtr4, 4) And 15
' A sign nibble of 13 means negative; 12 or any other value is taken as positive.
If (val = 13) Then
pvKeys.idx01_key0.sgm01_tgtizeilennr = - pvKeys.idx01_key0.sgm01_tgtizeilennr
End If
' TargetInrSegment occupies bytes 0 and 1 and is decoded the same way.
vStBld = New StringBuilder(2)
val = CType((Translate.Cmmn_ReadByte(pPtr4, 1) And &HF0) / 16, Int32)
vStBld.Insert(0, val)
i2 = 2
' This loop runs once, for byte 0.
While i2 <= 2
x2 = CType(Marshal.ReadByte(pPtr4, 2 - i2), Int32)
val = (x2 And &HF)
vStBld.Insert(0, val)
val = CType((x2 And &HF0) / 16, Int32)
vStBld.Insert(0, val)
i2 = i2 + 1
End While
pvKeys.idx01_key0.TargetInrSegment = Decimal.Parse(vStBld.ToString)
' The sign of TargetInrSegment sits in the low nibble of byte 1.
val = Translate.Cmmn_ReadByte(pPtr4, 1) And 15
If (val = 13) Then
pvKeys.idx01_key0.TargetInrSegment = - pvKeys.idx01_key0.TargetInrSegment
End If
End If
End Sub
''' <summary>
''' Native image of one 50-byte record, packed with no padding: TargetInr at offset 0 (2 bytes),
''' line number at 2 (3 bytes), a null byte at 5, TargetInrV at 6 (8 bytes), a null byte at 14,
''' TargetInrB at 15 (8 bytes), a null byte at 23 and 26 ANSI filler characters at 24.
''' 2+3+1+8+1+8+1+26 = 50.
''' </summary>
<StructLayout(LayoutKind.Sequential, Pack:=1, Size:=50, CharSet:=CharSet.Ansi)>
Friend Structure FieldsClass_priv
''' <summary>
''' Three packed digits and a sign nibble, read by DBtoStruct and written by StructtoDB.
''' </summary>
<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> Friend TargetInrBytes() As Byte
''' <summary>
''' Five packed digits and a sign nibble.
''' </summary>
<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=3)> Friend TargetLineBytes() As Byte
''' <summary>
''' StructtoDB writes this as 0. DBtoStruct copies it in with the rest of the record but never reads
''' it.
''' </summary>
Friend z_005_tgtitinrv_nullable As Byte
''' <summary>
''' Fifteen packed digits and a sign nibble. TargetInrBBytes below uses the same layout.
''' </summary>
<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend TargetInrVBytes() As Byte
Friend z_014_tgtitinrb_nullable As Byte
<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> Friend TargetInrBBytes() As Byte
Friend z_023_filler_nullable As Byte
''' <summary>
''' With the Ansi character set each Char marshals to one byte, so the 26 characters take 26 bytes
''' and the total stays at 50.
''' </summary>
<MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=26)> Friend FillerChars() As Char
''' <summary>
''' The arrays must have exactly their SizeConst lengths before the structure is marshalled to
''' native memory, so every constructor calls this first.
''' </summary>
Friend Sub initi()
' ReDim takes the upper bound, so (1) gives two elements to match SizeConst 2, (2) gives three and
' (7) gives eight. FillerChars is not sized here because StructtoDB assigns it just before
' marshalling.
ReDim TargetInrBytes(1)
ReDim TargetLineBytes(2)
ReDim TargetInrVBytes(7)
ReDim TargetInrBBytes(7)
End Sub
End Structure

''' <summary>
''' Holds the decoded values of the current record and raises PropertyChanged for each property
''' whose value actually changes.
''' </summary>
Public Class FieldsClass
Implements System.ComponentModel.INotifyPropertyChanged
''' <summary>
''' The backing fields start at 0 and the empty string, so a first decoded value equal to these
''' raises no PropertyChanged.
''' </summary>
Private TargetInr_priv As Decimal = System.Convert.ToDecimal(0)
Private TargetLineNumber_priv As Decimal = System.Convert.ToDecimal(0)
Private TargetInrV_priv As Decimal = System.Convert.ToDecimal(0)
Private TargetInrB_priv As Decimal = System.Convert.ToDecimal(0)
Private fldfiller_priv As String = String.Empty
''' <summary>
''' Because of the equality check, assigning the value already held raises no event.
''' </summary>
Public Property TargetInr As Decimal
Get
Return TargetInr_priv
End Get
Set(ByVal value As Decimal)
If TargetInr_priv <> value Then
TargetInr_priv = value
OnPropertyChanged("TargetInr")
End If
End Set
End Property
Public Property TargetLineNumber As Decimal
Get
Return TargetLineNumber_priv
End Get
Set(ByVal value As Decimal)
If TargetLineNumber_priv <> value Then
TargetLineNumber_priv = value
OnPropertyChanged("TargetLineNumber")
End If
End Set
End Property
Public Property TargetInrV As Decimal
Get
Return TargetInrV_priv
End Get
Set(ByVal value As Decimal)
If TargetInrV_priv <> value Then
TargetInrV_priv = value
OnPropertyChanged("TargetInrV")
End If
End Set
End Property
Public Property TargetInrB As Decimal
Get
Return TargetInrB_priv
End Get
Set(ByVal value As Decimal)
If TargetInrB_priv <> value Then
TargetInrB_priv = value
OnPropertyChanged("TargetInrB")
End If
End Set
End Property
''' <summary>
''' On strings, the VB &lt;&gt; operator treats Nothing and the empty string as equal. Switching
''' between the two therefore raises no event and leaves the stored value as it was.
''' </summary>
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
Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
''' <summary>
''' Being Protected Friend, this lets the rest of the project raise the event for any property name,
''' not only from the setters here.
''' </summary>
Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
End Sub
End Class

''' <summary>
''' Copies the 50-byte record into pvFieldsIntern and decodes each packed-decimal field into
''' pvFields. Each field holds two digits per byte, most significant first. The last byte holds the
''' lowest digit in its high nibble and the sign in its low nibble, where 13 means negative and any
''' other value positive.
''' </summary>
Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
' The 50 bytes are copied into a new structure whose arrays come back sized by their SizeConst,
' and that structure replaces the previous image entirely.
pvFieldsIntern = DirectCast(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
Dim x As Int32
Dim i As Int32
Dim val As Int32
Dim vStBld As New StringBuilder(2)
' Two bytes give three digits. Bytes 12 3C decode as 123, and bytes 12 3D decode as -123.
val = CType((pvFieldsIntern.TargetInrBytes(1) And &HF0) / 16, Int32)
vStBld.Insert(0, val)
' For this two-byte field the loop runs once, for byte 0, which holds the two higher digits.
i = 2
While i <= 2
' Bytes are taken from the one just before the sign byte down to byte 0.
x = CType(pvFieldsIntern.TargetInrBytes(2 - i), Byte)
val = (x And &HF)
vStBld.Insert(0, val)
val = CType((x And &HF0) / 16, Int32)
vStBld.Insert(0, val)
i = i + 1
End While
' Assigning through the property raises PropertyChanged only when the value differs from the one
' already held.
pvFields.TargetInr = Decimal.Parse(vStBld.ToString)
val = pvFieldsIntern.TargetInrBytes(1) And 15
' The sign is applied after the digits are stored, so a negative value is assigned twice: first as
' its magnitude, then negated. Each assignment that changes the value raises PropertyChanged.
If (val = 13) Then
pvFields.TargetInr = - pvFields.TargetInr
End If
' Three bytes give five digits. For example, 00 12 3C reads as "00123", which parses to 123.
vStBld = New StringBuilder(3)
val = CType((pvFieldsIntern.TargetLineBytes(2) And &HF0) / 16, Int32)
vStBld.Insert(0, val)
i = 2
' Runs for bytes 1 and then 0, each adding two digits in front.
While i <= 3
x = CType(pvFieldsIntern.TargetLineBytes(3 - i), Byte)
val = (x And &HF)
vStBld.Insert(0, val)
val = CType((x And &HF0) / 16, Int32)
vStBld.Insert(0, val)
i = i + 1
End While
pvFields.TargetLineNumber = Decimal.Parse(vStBld.ToString)
val = pvFieldsIntern.TargetLineBytes(2) And 15
If (val = 13) Then
pvFields.TargetLineNumber = - pvFields.TargetLineNumber
End If
' Eight bytes give fifteen digits, well within what Decimal.Parse accepts.
vStBld = New StringBuilder(8)
' The high nibble of byte 7 is the lowest of the fifteen digits. Bytes 6 down to 0 supply the
' other fourteen.
val = CType((pvFieldsIntern.TargetInrVBytes(7) And &HF0) / 16, Int32)
vStBld.Insert(0, val)
i = 2
While i <= 8
x = CType(pvFieldsIntern.TargetInrVBytes(8 - i), Byte)
val = (x And &HF)
vStBld.Insert(0, val)
val = CType((x And &HF0) / 16, Int32)
vStBld.Insert(0, val)
i = i + 1
End While
pvFields.TargetInrV = Decimal.Parse(vStBld.ToString)
val = pvFieldsIntern.TargetInrVBytes(7) And 15
If (val = 13) Then
pvFields.TargetInrV = - pvFields.TargetInrV
End If
' TargetInrB has the same eight-byte layout and is decoded the same way.
vStBld = New StringBuilder(8)
val = CType((pvFieldsIntern.TargetInrBBytes(7) And &HF0) / 16, Int32)
vStBld.Insert(0, val)
i = 2
While i <= 8
x = CType(pvFieldsIntern.TargetInrBBytes(8 - i), Byte)
val = (x And &HF)
vStBld.Insert(0, val)
val = CType((x And &HF0) / 16, Int32)
vStBld.Insert(0, val)
i = i + 1
End While
pvFields.TargetInrB = Decimal.Parse(vStBld.ToString)
val = pvFieldsIntern.TargetInrBBytes(7) And 15
If (val = 13) Then
pvFields.TargetInrB = - pvFields.TargetInrB
End If
' The 26 filler characters come back with their padding unless TrimStrings is set.
If (pvTrimStrings) Then
' Trim removes white space from both ends, not only the blank padding on the right.
pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim()
Else
pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
End If
End Sub


''' <summary>
''' Packs pvFields into pvFieldsIntern and marshals the 50 bytes to pPtr2, which must point to at
''' least 50 bytes of native memory. The three null bytes are always written as 0.
''' </summary>
Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
Dim i As Int32
Dim j As Int32
Dim k As Int32
Dim tmp As Byte
' "F0" keeps no decimals, so any fraction is rounded away before packing. The sign is taken from
' the first character here because the digit filter below removes the minus.
Dim val1 As String = pvFields.TargetInr.ToString("F0")
' tmp becomes the sign nibble: 13 for a negative value and 12 otherwise. DBtoStruct and KBtoVar
' read back anything other than 13 as positive.
If val1(0) = "-" Then
tmp = 13
Else
tmp = 12
End If
' Scanning from the end means each Remove only shifts characters that have already been checked.
i = (val1.Length - 1)
' Drops every non-digit character, the minus sign included, so only the digit string is packed.
While i >= 0
If Translate.Cmmn_IsDigit(val1(i)) = False Then
val1 = val1.Remove(i, 1)
End If
i = i - 1
End While
' j is the next byte to fill and moves toward byte 0. In this two-byte field only byte 0 remains
' after the sign byte.
j = 0
' The lowest digit goes into the high nibble of the last byte, with the sign nibble below it. A
' positive last digit 3 gives 12 + 3*16 = 60, hex 3C.
k = Translate.Cmmn_ChrToInt(val1(val1.Length - 1))
pvFieldsIntern.TargetInrBytes(1) = CType(tmp + (k * 16), Byte)
' Digits are taken in pairs, from the second-last one toward the front. The loop needs two digits
' left (i > 0) and a free byte (j >= 0).
i = (val1.Length - 2)
While (i > 0) And (j >= 0)
  ' Hi, the later digit of the pair, lands in the low nibble, and Lo, the earlier one, in the high
  ' nibble. For "123" the pair is 2 and 1, which gives 2 + 16 = 18, hex 12.
  Dim Hi As Int32 = Translate.Cmmn_ChrToInt(val1(i))
  Dim Lo As Int32 = Translate.Cmmn_ChrToInt(val1(i - 1))
  pvFieldsIntern.TargetInrBytes(j) = CType(Hi + (Lo * 16), Byte)
  j = j - 1
  i = i - 2
End While
' A single leftover digit fills only the low nibble of the next byte. For "12" the last byte is 2C
' and byte 0 gets 1, giving 01 2C.
If (i >= 0) And (j >= 0) Then
pvFieldsIntern.TargetInrBytes(j) = CType(Translate.Cmmn_ChrToInt(val1(i)), Byte)
j = j - 1
End If
' When the digits run out first, the remaining front bytes are zeroed, so 0 becomes 00 0C. When
' the bytes run out first, the leading digits are dropped: 12345 stored here becomes 34 5C and
' reads back as 345.
While (j >= 0)
pvFieldsIntern.TargetInrBytes(j) = 0
j = j - 1
End While
' The line number goes through the same steps with three bytes: the sign byte is index 2 and j
' starts at 1.
Dim val2 As String = pvFields.TargetLineNumber.ToString("F0")
If val2(0) = "-" Then
tmp = 13
Else
tmp = 12
End If
i = (val2.Length - 1)
While i >= 0
If Translate.Cmmn_IsDigit(val2(i)) = False Then
val2 = val2.Remove(i, 1)
End If
i = i - 1
End While
' Worked example for 123: the last byte becomes 3C, the middle byte packs 1 and 2 as 1*16 + 2 = 18
' (hex 12), and the first byte is zeroed, giving 00 12 3C.
j = 1
k = Translate.Cmmn_ChrToInt(val2(val2.Length - 1))
pvFieldsIntern.TargetLineBytes(2) = CType(tmp + (k * 16), Byte)
i = (val2.Length - 2)
' With j starting at 1, the pair loop fills bytes 1 and 0, so up to five digits fit. From a sixth
' digit on, the leading digits are dropped.
While (i > 0) And (j >= 0)
  Dim Hi As Int32 = Translate.Cmmn_ChrToInt(val2(i))
  Dim Lo As Int32 = Translate.Cmmn_ChrToInt(val2(i - 1))
  pvFieldsIntern.TargetLineBytes(j) = CType(Hi + (Lo * 16), Byte)
  j = j - 1
  i = i - 2
End While
If (i >= 0) And (j >= 0) Then
pvFieldsIntern.TargetLineBytes(j) = CType(Translate.Cmmn_ChrToInt(val2(i)), Byte)
j = j - 1
End If
' Leading bytes that no digit reached are set to zero, which reads back as leading zeros.
While (j >= 0)
pvFieldsIntern.TargetLineBytes(j) = 0
j = j - 1
End While
pvFieldsIntern.z_005_tgtitinrv_nullable = 0
' TargetInrV uses eight bytes. Byte 7 holds the sign and j starts at 6, which leaves room for
' fifteen digits.
Dim val3 As String = pvFields.TargetInrV.ToString("F0")
If val3(0) = "-" Then
tmp = 13
Else
tmp = 12
End If
i = (val3.Length - 1)
While i >= 0
If Translate.Cmmn_IsDigit(val3(i)) = False Then
val3 = val3.Remove(i, 1)
End If
i = i - 1
End While
' Bytes 6 down to 0 receive seven pairs, so fourteen digits go there in addition to the one in the
' sign byte.
j = 6
k = Translate.Cmmn_ChrToInt(val3(val3.Length - 1))
pvFieldsIntern.TargetInrVBytes(7) = CType(tmp + (k * 16), Byte)
i = (val3.Length - 2)
While (i > 0) And (j >= 0)
  Dim Hi As Int32 = Translate.Cmmn_ChrToInt(val3(i))
  Dim Lo As Int32 = Translate.Cmmn_ChrToInt(val3(i - 1))
  pvFieldsIntern.TargetInrVBytes(j) = CType(Hi + (Lo * 16), Byte)
  j = j - 1
  i = i - 2
End While
If (i >= 0) And (j >= 0) Then
pvFieldsIntern.TargetInrVBytes(j) = CType(Translate.Cmmn_ChrToInt(val3(i)), Byte)
j = j - 1
End If
While (j >= 0)
pvFieldsIntern.TargetInrVBytes(j) = 0
j = j - 1
End While
pvFieldsIntern.z_014_tgtitinrb_nullable = 0
' TargetInrB is packed exactly like TargetInrV, into its own eight bytes.
Dim val4 As String = pvFields.TargetInrB.ToString("F0")
If val4(0) = "-" Then
tmp = 13
Else
tmp = 12
End If
i = (val4.Length - 1)
While i >= 0
If Translate.Cmmn_IsDigit(val4(i)) = False Then
val4 = val4.Remove(i, 1)
End If
i = i - 1
End While
j = 6
k = Translate.Cmmn_ChrToInt(val4(val4.Length - 1))
pvFieldsIntern.TargetInrBBytes(7) = CType(tmp + (k * 16), Byte)
i = (val4.Length - 2)
While (i > 0) And (j >= 0)
  Dim Hi As Int32 = Translate.Cmmn_ChrToInt(val4(i))
  Dim Lo As Int32 = Translate.Cmmn_ChrToInt(val4(i - 1))
  pvFieldsIntern.TargetInrBBytes(j) = CType(Hi + (Lo * 16), Byte)
  j = j - 1
  i = i - 2
End While
If (i >= 0) And (j >= 0) Then
pvFieldsIntern.TargetInrBBytes(j) = CType(Translate.Cmmn_ChrToInt(val4(i)), Byte)
j = j - 1
End If
While (j >= 0)
pvFieldsIntern.TargetInrBBytes(j) = 0
j = j - 1
End While
pvFieldsIntern.z_023_filler_nullable = 0
' The filler slot is padded to 26 characters with blanks. fldfiller must not be Nothing, since
' PadRight is called on it.
pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(26).ToCharArray()
' The structure is written to pPtr2 in its declared order. Insert and Update allocate exactly 50
' bytes for it.
Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
End Sub


''' <summary>
''' Opens the file at DataPath under the current owner name. The ClientId overloads route every call
''' through BTRCALLID with the given client id.
''' </summary>
Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pOwner As IntPtr
Dim pOwnerLen As Int16
' The blank appended here is overwritten by the terminating zero below. For a 30-character path,
' vTemp has 31 characters, pFnameLen is 32 and the zero lands at offset 30.
Dim vTemp As String = pvDataPath & Translate.Cmmn_GetChar(32)
Dim pFname As IntPtr
Dim pFnameLen As Int16 = CType(Encoding.Default.GetByteCount(vTemp) + 1, Int16)
pFname = Marshal.AllocHGlobal(pFnameLen)
' A blank or empty owner name sends no buffer and length 0. Otherwise the name is passed
' zero-terminated, with a length that includes the terminator.
If pvOwnerName.Trim.Length = 0 Then
pOwnerLen = 0
pOwner = IntPtr.Zero
Else
' The owner name is copied without its terminator, and then a zero is written into the last byte
' of the buffer.
pOwnerLen = CType(pvOwnerName.Length + 1, Int16)
pOwner = Marshal.AllocHGlobal(pOwnerLen)
Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, pOwnerLen - 1)
Translate.Cmmn_WriteByte(pOwner, pOwnerLen - 1, 0)
End If
Marshal.Copy(Encoding.Default.GetBytes(vTemp), 0, pFname, pFnameLen - 1)
Translate.Cmmn_WriteByte(pFname, pFnameLen - 2, 0)
' Operation 0 opens the file. The owner name goes in the data buffer, the path in the key buffer
' and the open mode in the key number. On success pvPB holds the engine's position block for this
' file until btrClose.
x = Func.BTRCALLID(0, pvPB, pOwner, pOwnerLen, pFname, 255, CType(Mode, Int16), ClientId)
' pOwner was allocated only when pOwnerLen is positive, so only then is it freed.
If (pOwnerLen > 0) Then
Marshal.FreeHGlobal(pOwner)
End If
Marshal.FreeHGlobal(pFname)
' Every method in this class treats status 0 as success. Any other value is returned unchanged to
' the caller.
Return CType(x, Short)
End Function
''' <summary>
''' Same steps as the ClientId overload, but the call goes through BTRCALL without a client id.
''' </summary>
Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
Dim x As Int32
Dim pOwner As IntPtr
Dim pOwnerLen As Int16
Dim vTemp As String = pvDataPath & Translate.Cmmn_GetChar(32)
Dim pFname As IntPtr
Dim pFnameLen As Int16 = CType(Encoding.Default.GetByteCount(vTemp) + 1, Int16)
pFname = Marshal.AllocHGlobal(pFnameLen)
If pvOwnerName.Trim.Length = 0 Then
pOwnerLen = 0
pOwner = IntPtr.Zero
Else
pOwnerLen = CType(pvOwnerName.Length + 1, Int16)
pOwner = Marshal.AllocHGlobal(pOwnerLen)
Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, pOwner, pOwnerLen - 1)
Translate.Cmmn_WriteByte(pOwner, pOwnerLen - 1, 0)
End If
Marshal.Copy(Encoding.Default.GetBytes(vTemp), 0, pFname, pFnameLen - 1)
Translate.Cmmn_WriteByte(pFname, pFnameLen - 2, 0)
x = Func.BTRCALL(0, pvPB, pOwner, pOwnerLen, pFname, 255, CType(Mode, Int16))
If (pOwnerLen > 0) Then
Marshal.FreeHGlobal(pOwner)
End If
Marshal.FreeHGlobal(pFname)
Return CType(x, Short)
End Function

''' <summary>
''' Operation 1 closes the file held in pvPB. No buffers are passed.
''' </summary>
Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
Return Func.BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
End Function

Public Overridable Function btrClose() As Int16
Return Func.BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
End Function

''' <summary>
''' Operation 2 adds Fields as a new record. Both native buffers are freed in Finally, so an
''' exception from StructtoDB, such as one caused by a Nothing filler, still releases them.
''' </summary>
Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
Try
' Fields is packed before the call, so each value must fit its packed width or its leading digits
' are lost.
StructtoDB(pDataBuff)
x = Func.BTRCALLID(2, pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
' The key is decoded only when the status is 0 and the key number is not negative. Otherwise Keys
' keeps its previous values.
If CInt(Key_nr)  >= 0 Then
If x = 0 Then
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
End If
Finally
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
End Try
Return CType(x, Short)
End Function

''' <summary>
''' Same as the ClientId overload, but without a client id.
''' </summary>
Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
Try
StructtoDB(pDataBuff)
x = Func.BTRCALL(2, pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If CInt(Key_nr)  >= 0 Then
If x = 0 Then
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
End If
Finally
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
End Try
Return CType(x, Short)
End Function

''' <summary>
''' Update writes over the record the position block currently points at, so a successful Get or
''' Step must come first.
''' </summary>
Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
Try
StructtoDB(pDataBuff)
' Operation 3 replaces the current record with the packed Fields. On status 0 and key 1, the
' returned key buffer is decoded into Keys.
x = Func.BTRCALLID(3, pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If CInt(Key_nr)  >= 0 Then
If x = 0 Then
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
End If
Finally
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
End Try
Return CType(x, Short)
End Function

Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
Try
StructtoDB(pDataBuff)
x = Func.BTRCALL(3, pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If CInt(Key_nr)  >= 0 Then
If x = 0 Then
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
End If
Finally
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
End Try
Return CType(x, Short)
End Function

''' <summary>
''' Deletes the current record, so a successful Get or Step must come first.
''' </summary>
Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
' Operation 4 passes no buffers. Fields and Keys keep the values of the deleted record.
Return Func.BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
End Function

Public Overridable Function btrDelete() As Int16
Return Func.BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
End Function

''' <summary>
''' With no lock bias, the plain code 5 is sent.
''' </summary>
Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
End Function
Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
' VartoKB prepares the key buffer before the call. On status 0 the record is decoded into Fields
' and the returned key into Keys; on any other status both keep their previous values.
VartoKB(pKeyBuff, CType(Key_nr, Int16))
' The code sent is operation 5 plus the lock bias, so Single_No_Wait_Record_Lock makes it 205.
x = Func.BTRCALLID(CType(Lock_Bias + 5, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
' Both buffers can be freed here because DBtoStruct and KBtoVar have already copied what they need
' into managed objects.
Return CType(x, Short)
End Function
Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALL(CType(Lock_Bias + 5, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

''' <summary>
''' Operation 6 reads the record after the current one in the given key's order. VartoKB builds a
''' new key buffer on each call, whereas the ByRef KeyBuffer overloads below keep one buffer across
''' calls.
''' </summary>
Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALLID(CType(Lock_Bias + 6, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALL(CType(Lock_Bias + 6, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
End Function
''' <summary>
''' When KeyBuffer is zero, a new 255-byte buffer is allocated, filled by VartoKB and handed back.
''' The caller then owns it: pass it back on later calls so the engine's returned key carries over,
''' and free it with Marshal.FreeHGlobal. Keys is not updated by these overloads.
''' </summary>
Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
' A KeyBuffer allocated here passes to the caller, and this method frees only the data buffer.
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
' Only a zero pointer triggers allocation and VartoKB. A non-zero pointer is passed to the engine
' exactly as it stands.
If KeyBuffer.Equals(IntPtr.Zero) Then
KeyBuffer = Marshal.AllocHGlobal(pbKBL)
VartoKB(KeyBuffer, CType(Key_nr, Int16))
x = Func.BTRCALLID(CType(Lock_Bias + 6, Int16), pvPB, pDataBuff, pDataBufferLen, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Else
x = Func.BTRCALLID(CType(Lock_Bias + 6, Int16), pvPB, pDataBuff, pDataBufferLen, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
If KeyBuffer.Equals(IntPtr.Zero) Then
KeyBuffer = Marshal.AllocHGlobal(pbKBL)
VartoKB(KeyBuffer, CType(Key_nr, Int16))
x = Func.BTRCALL(CType(Lock_Bias + 6, Int16), pvPB, pDataBuff, pDataBufferLen, KeyBuffer, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Else
x = Func.BTRCALL(CType(Lock_Bias + 6, Int16), pvPB, pDataBuff, pDataBufferLen, KeyBuffer, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Operation 7 reads the record before the current one, with the same buffer handling and decoding
''' as btrGetNext.
''' </summary>
Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALLID(CType(Lock_Bias + 7, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALL(CType(Lock_Bias + 7, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
End Function

''' <summary>
''' Key buffer ownership is the same as in the ByRef btrGetNext overloads: a zero KeyBuffer is
''' allocated and prepared, the caller frees it, and Keys is not updated.
''' </summary>
Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
If KeyBuffer.Equals(IntPtr.Zero) Then
KeyBuffer = Marshal.AllocHGlobal(pbKBL)
VartoKB(KeyBuffer, CType(Key_nr, Int16))
x = Func.BTRCALLID(CType(Lock_Bias + 7, Int16), pvPB, pDataBuff, pDataBufferLen, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Else
x = Func.BTRCALLID(CType(Lock_Bias + 7, Int16), pvPB, pDataBuff, pDataBufferLen, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
If KeyBuffer.Equals(IntPtr.Zero) Then
KeyBuffer = Marshal.AllocHGlobal(pbKBL)
VartoKB(KeyBuffer, CType(Key_nr, Int16))
x = Func.BTRCALL(CType(Lock_Bias + 7, Int16), pvPB, pDataBuff, pDataBufferLen, KeyBuffer, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Else
x = Func.BTRCALL(CType(Lock_Bias + 7, Int16), pvPB, pDataBuff, pDataBufferLen, KeyBuffer, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
End Function

Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 8 reads the first record whose key is greater than the key prepared by VartoKB.
''' </summary>
Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALLID(CType(Lock_Bias + 8, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALL(CType(Lock_Bias + 8, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 9 is greater than or equal. With Multiple_No_Wait_Record_Lock the code sent is 409.
''' </summary>
Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALLID(CType(Lock_Bias + 9, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALL(CType(Lock_Bias + 9, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 10 reads the nearest record whose key is less than the prepared key.
''' </summary>
Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALLID(CType(Lock_Bias + 10, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALL(CType(Lock_Bias + 10, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 11 is less than or equal.
''' </summary>
Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALLID(CType(Lock_Bias + 11, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALL(CType(Lock_Bias + 11, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 12 reads the record with the lowest value of the given key.
''' </summary>
Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
' No key is prepared here: first and last need no input key, so the buffer only receives the key
' of the record found.
x = Func.BTRCALLID(CType(Lock_Bias + 12, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
x = Func.BTRCALL(CType(Lock_Bias + 12, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 13 reads the record with the highest key value. As with btrGetFirst, no key is
''' prepared beforehand.
''' </summary>
Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
x = Func.BTRCALLID(CType(Lock_Bias + 13, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
x = Func.BTRCALL(CType(Lock_Bias + 13, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

''' <summary>
''' Operation 15 fills the data buffer with file statistics, and only the first ten bytes are read
''' back. Fields and Keys are not touched.
''' </summary>
Public Overridable Function btrGetStat() As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
' The reply goes into the 50-byte data buffer and the 255-byte key buffer. Nothing from the key
' buffer is used.
x = Func.BTRCALL(15, pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, - 1)
' Each StatInfo field is set only on status 0; on failure the previous values remain. The offsets
' read are record length 0, page size 2, index count 4, file version 5 and record count 6.
If x = 0 Then
pvStatInfo.RecordLength = Translate.Cmmn_ReadInt16(pDataBuff, 0)
End If
If x = 0 Then
pvStatInfo.PageSize = Translate.Cmmn_ReadInt16(pDataBuff, 2)
End If
If x = 0 Then
pvStatInfo.NrOfIndexes = Translate.Cmmn_ReadByte(pDataBuff, 4)
End If
If x = 0 Then
pvStatInfo.FileVersion = Translate.Cmmn_ReadByte(pDataBuff, 5)
End If
If x = 0 Then
pvStatInfo.RecordCount = Translate.Cmmn_ReadInt32(pDataBuff, 6)
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

''' <summary>
''' Operation 17 makes pvDirectory the current directory. The string goes in the key buffer, and the
''' key length passed is 0.
''' </summary>
Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDir As IntPtr
' pvDirectory is passed zero-terminated. This call uses no position block, hence Nothing.
pDir = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, pDir, Encoding.Default.GetByteCount(pvDirectory))
Translate.Cmmn_WriteByte(pDir, Encoding.Default.GetByteCount(pvDirectory), 0)
x = Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, pDir, 0, 0, ClientId)
Marshal.FreeHGlobal(pDir)
Return CType(x, Int16)
End Function
Public Overridable Function btrSetDirectory() As Int16
Dim x As Int32
Dim pDir As IntPtr
pDir = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, pDir, Encoding.Default.GetByteCount(pvDirectory))
Translate.Cmmn_WriteByte(pDir, Encoding.Default.GetByteCount(pvDirectory), 0)
x = Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, pDir, 0, 0)
Marshal.FreeHGlobal(pDir)
Return CType(x, Int16)
End Function

''' <summary>
''' Operation 18 fills the 255-byte buffer with the current directory. The drive number is passed as
''' the key number.
''' </summary>
Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDir As IntPtr
pDir = Marshal.AllocHGlobal(pbKBL)
x = Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, pDir, pbKBL, Disk_Drive_nr, ClientId)
If (x = 0) Then
' On success pvDirectory, and so Directory, holds the returned zero-terminated ANSI string. On
' failure it is left unchanged.
pvDirectory = Marshal.PtrToStringAnsi(pDir)
End If
Marshal.FreeHGlobal(pDir)
Return CType(x, Int16)
End Function
Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
Dim x As Int32
Dim pDir As IntPtr
pDir = Marshal.AllocHGlobal(pbKBL)
x = Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, pDir, pbKBL, Disk_Drive_nr)
If (x = 0) Then
pvDirectory = Marshal.PtrToStringAnsi(pDir)
End If
Marshal.FreeHGlobal(pDir)
Return CType(x, Int16)
End Function

''' <summary>
''' Position must point to at least 4 bytes of native memory, which receive the 4-byte position of
''' the current record.
''' </summary>
Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
' Operation 22 writes the position into the caller's buffer, from where it can be passed to
' btrGetDirectRecord or btrUnlock.
Return Func.BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
End Function
Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
Return Func.BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
End Function

Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 23 reads the record at a saved position, such as one returned by btrGetPosition. Keys
''' is not updated by this call.
''' </summary>
Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
' The data buffer carries the 4-byte position in and the record out, so the position is copied
' into its first bytes before the call.
Translate.Cmmn_WriteInt32(pDataBuff, 0, Translate.Cmmn_ReadInt32(Position, 0))
x = Func.BTRCALLID(CType(Lock_Bias + 23, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
Translate.Cmmn_WriteInt32(pDataBuff, 0, Translate.Cmmn_ReadInt32(Position, 0))
x = Func.BTRCALL(CType(Lock_Bias + 23, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrStepNext() As Int16
Return btrStepNext(RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 24 moves to the next record in physical order, independent of any key.
''' </summary>
Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
' Step operations use no key buffer and return no key, so only Fields is updated.
x = Func.BTRCALLID(CType(Lock_Bias + 24, Int16), pvPB, pDataBuff, pDataBufferLen, IntPtr.Zero, 0, 0, ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
x = Func.BTRCALL(CType(Lock_Bias + 24, Int16), pvPB, pDataBuff, pDataBufferLen, IntPtr.Zero, 0, 0)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

''' <summary>
''' Operation 27 releases the locks selected by UnlockKey. Position serves as the data buffer.
''' </summary>
Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim PositionLen As Int16
Dim nulPtr As IntPtr
' With no position the length is 0. A 4-byte position names the single record to release from a
' set of multiple locks.
If Position = nulPtr OrElse (Position = IntPtr.Zero) Then
PositionLen = 0
Else
PositionLen = 4
End If
' The kind of unlock goes in the key-number argument.
x = Func.BTRCALLID(27, pvPB, Position, PositionLen, IntPtr.Zero, 0, CType(UnlockKey, Int16), ClientId)
Return CType(x, Short)
End Function
Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
Dim x As Int32
Dim PositionLen As Int16
Dim nulPtr As IntPtr
If Position = nulPtr OrElse (Position = IntPtr.Zero) Then
PositionLen = 0
Else
PositionLen = 4
End If
x = Func.BTRCALL(27, pvPB, Position, PositionLen, IntPtr.Zero, 0, CType(UnlockKey, Int16))
Return CType(x, Short)
End Function

''' <summary>
''' Operation 30 removes the owner name from the open file held in pvPB.
''' </summary>
Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
Return Func.BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
End Function
Public Overridable Function btrClearOwner() As Int16
Return Func.BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
End Function

Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrStepFirst() As Int16
Return btrStepFirst(RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 33 reads the first record in physical order. Only Fields is updated.
''' </summary>
Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
x = Func.BTRCALLID(CType(Lock_Bias + 33, Int16), pvPB, pDataBuff, pDataBufferLen, IntPtr.Zero, 0, 0, ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
x = Func.BTRCALL(CType(Lock_Bias + 33, Int16), pvPB, pDataBuff, pDataBufferLen, IntPtr.Zero, 0, 0)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrStepLast() As Int16
Return btrStepLast(RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 34 reads the last record in physical order.
''' </summary>
Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
x = Func.BTRCALLID(CType(Lock_Bias + 34, Int16), pvPB, pDataBuff, pDataBufferLen, IntPtr.Zero, 0, 0, ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
x = Func.BTRCALL(CType(Lock_Bias + 34, Int16), pvPB, pDataBuff, pDataBufferLen, IntPtr.Zero, 0, 0)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrStepPrevious() As Int16
Return btrStepPrevious(RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 35 reads the physically previous record.
''' </summary>
Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
x = Func.BTRCALLID(CType(Lock_Bias + 35, Int16), pvPB, pDataBuff, pDataBufferLen, IntPtr.Zero, 0, 0, ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
x = Func.BTRCALL(CType(Lock_Bias + 35, Int16), pvPB, pDataBuff, pDataBufferLen, IntPtr.Zero, 0, 0)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

''' <summary>
''' Operation 40 inserts the records held in Fields_ext in one call. VartoDB_ext fills the buffer
''' before the call.
''' </summary>
Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
' The buffer takes 52 bytes per entry in Fields_ext plus 2, so 10 records need 522 bytes.
' Fields_ext must be set before the call. Above 630 records the length no longer fits the Int16 it
' is converted to.
Dim pDataBufferLen As Int16 = CType(((52 * pvFieldsExtr.Length) + 2), Int16)
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoDB_ext(pDataBuff)
' On status 0 with key 1, Keys gets the key that the engine returns in the key buffer.
x = Func.BTRCALLID(40, pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If CInt(Key_nr)  >= 0 Then
If x = 0 Then
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
End If
' This is read whether or not the call succeeded, so AmountInserted reflects whatever the first
' two buffer bytes hold after the call.
pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pDataBuff, 0)
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
''' <summary>
''' Same as the ClientId overload, but without a client id.
''' </summary>
Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = CType(((52 * pvFieldsExtr.Length) + 2), Int16)
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoDB_ext(pDataBuff)
x = Func.BTRCALL(40, pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If CInt(Key_nr)  >= 0 Then
If x = 0 Then
KBtoVar(pKeyBuff, CType(Key_nr, Int16))
End If
End If
pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(pDataBuff, 0)
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
End Function
Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
End Function
''' <summary>
''' Operation 44 positions by the given percentage and reads that record into Fields. Keys is not
''' updated.
''' </summary>
Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
' The percentage travels in the first two bytes of the data buffer, which the call then overwrites
' with the record.
Translate.Cmmn_WriteInt16(pDataBuff, 0, Percentage)
x = Func.BTRCALLID(CType(Lock_Bias + 44, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 50
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
Translate.Cmmn_WriteInt16(pDataBuff, 0, Percentage)
x = Func.BTRCALL(CType(Lock_Bias + 44, Int16), pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
DBtoStruct(pDataBuff, pDataBufferLen)
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

''' <summary>
''' Operation 45 reports, as a percentage, where the key prepared by VartoKB lies. The 4-byte data
''' buffer receives the result, and only its first two bytes are read.
''' </summary>
Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 4
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALLID(45, pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16), ClientId)
If x = 0 Then
' Percentage is left unchanged unless the call returns 0.
Percentage = Translate.Cmmn_ReadInt16(pDataBuff, 0)
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function
''' <summary>
''' Same as the ClientId overload, but without a client id.
''' </summary>
Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
Dim x As Int32
Dim pDataBuff As IntPtr
Dim pDataBufferLen As Int16 = 4
pDataBuff = Marshal.AllocHGlobal(pDataBufferLen)
Dim pKeyBuff As IntPtr
pKeyBuff = Marshal.AllocHGlobal(pbKBL)
VartoKB(pKeyBuff, CType(Key_nr, Int16))
x = Func.BTRCALL(45, pvPB, pDataBuff, pDataBufferLen, pKeyBuff, pbKBL, CType(Key_nr, Int16))
If x = 0 Then
Percentage = Translate.Cmmn_ReadInt16(pDataBuff, 0)
End If
Marshal.FreeHGlobal(pKeyBuff)
Marshal.FreeHGlobal(pDataBuff)
Return CType(x, Short)
End Function

End Class

' Wraps one Btrieve data file whose 80-byte records mix packed-decimal numbers and fixed-width
' ANSI text. The record is exposed as FieldsClass properties and the two segments of key 0 as
' Keys. Each public btr method allocates the unmanaged buffers its operation needs and passes
' them, with the instance's 128-byte position block pvPB, to lybtrcom.Func.BTRCALL, or to
' BTRCALLID in the overloads taking ClientId. It then frees the buffers it owns and returns the
' status code as received. Writes run StructtoDB to encode Fields into FieldsClass_priv and
' marshal it out. Successful reads run DBtoStruct to decode the record into Fields and, for keyed
' reads, KBtoVar to decode key 0 into Keys; every call after btrOpen reuses the same pvPB, so
' btrOpen must come first.
Imports System.ComponentModel

Partial Public Class BtrieveTable11

' private internal variables
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Used both to allocate every key buffer and as the key length sent with it, so each key
    ''' buffer is 255 bytes; btrGetDirectory also sizes its path buffer with it.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As System.Runtime.InteropServices.GCHandle
    Private pvaBt(26) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Full path handed to the open call. The constructors that take a DataPath keep only this
    ''' value's file name and put it under the given folder, while the DataPath property replaces
    ''' the whole string.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kafapxsql.mkd"
    ''' <summary>
    ''' Holds the path that btrSetDirectory sends; btrGetDirectory overwrites it after a call that
    ''' returns status 0.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name for btrOpen. An empty or all-whitespace value means no owner buffer is passed and
    ''' the owner length sent is 0.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Receives the decoded segments of key 0 after successful inserts, updates and keyed reads.
    ''' The KeyBuffer overloads of btrGetNext and btrGetPrevious, and the step, direct-record and
    ''' percentage calls, leave it as it was.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Only DBtoStruct reads this flag, so it decides whether text fields are trimmed when a record
    ''' is read; writes always pad every text field to its full width whatever the flag says.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Current record values: StructtoDB encodes from this object and DBtoStruct decodes into it.
    ''' Replacing it through Fields therefore changes what the next write sends and which object
    ''' raises PropertyChanged on the next read.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Batch for btrInsertExtended; its Length sets that call's buffer size, so it has to be
    ''' assigned before that call or the length lookup throws.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Marshaling image of one 80-byte record, shared by reads and writes. A successful read
    ''' replaces it with a freshly unmarshaled copy. StructtoDB writes into its packed byte arrays
    ''' by index, which is why every constructor sizes them through initi first.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Filled only by btrInsertExtended, with the count read back from the first two bytes of its
    ''' data buffer.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Filled field by field by btrGetStat, and only when that call returns 0; on any other status
    ''' the earlier values stay.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo

' constructors
    Public Sub New()
        ' initi must run before any write, because StructtoDB indexes _wsnrPacked and the other
        ' packed arrays, which would still be Nothing if no record had been read yet.
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Same as the parameterless constructor, plus the flag that makes later reads trim the text
    ''' fields.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps the default file name and swaps its folder: for DataPath "C:\Data" the result is
    ''' Path.Combine of "C:\Data" and the file name taken from the default path.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines the folder rule of the DataPath constructor with the trimming flag; initi still
    ''' runs last so writes work before any read.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

' privates and properties for access to public variables
    Public Property WsnrValue As Decimal
        Get
            ' Each record property below forwards to the current pvFields object, so it reads and
            ' writes whichever FieldsClass instance Fields holds at that moment. WsnrValue is
            ' stored in two packed bytes, which hold at most three digits and a sign.
            WsnrValue = pvFields.WsnrValue
        End Get
        Set(ByVal Value As Decimal)
            pvFields.WsnrValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored in three packed bytes, so at most five digits and a sign survive a write; StructtoDB
    ''' drops any extra leading digits.
    ''' </summary>
    Public Property LineNumber As Decimal
        Get
            LineNumber = pvFields.LineNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.LineNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Written as exactly three characters. StructtoDB pads shorter values with spaces on the
    ''' right, so the value must be a String and not Nothing when a record is written.
    ''' </summary>
    Public Property WsnrCredit As String
        Get
            WsnrCredit = pvFields.WsnrCredit
        End Get
        Set(ByVal Value As String)
            pvFields.WsnrCredit = Value
        End Set
    End Property

    ''' <summary>
    ''' Three-character field with the same padding rule on write and the TrimStrings rule on read.
    ''' </summary>
    Public Property fldfapxstarttrans As String
        Get
            fldfapxstarttrans = pvFields.fldfapxstarttrans
        End Get
        Set(ByVal Value As String)
            pvFields.fldfapxstarttrans = Value
        End Set
    End Property

    ''' <summary>
    ''' Three-character field; a read with TrimStrings off returns it with its trailing padding
    ''' intact.
    ''' </summary>
    Public Property WsnrCheckTransaction As String
        Get
            WsnrCheckTransaction = pvFields.WsnrCheckTransaction
        End Get
        Set(ByVal Value As String)
            pvFields.WsnrCheckTransaction = Value
        End Set
    End Property

    ''' <summary>
    ''' Three packed bytes on disk, so five digits and a sign; fractions are rounded away by
    ''' StructtoDB.
    ''' </summary>
    Public Property ExemptionFrom As Decimal
        Get
            ExemptionFrom = pvFields.ExemptionFrom
        End Get
        Set(ByVal Value As Decimal)
            pvFields.ExemptionFrom = Value
        End Set
    End Property

    ''' <summary>
    ''' Same three-byte packed form as ExemptionFrom.
    ''' </summary>
    Public Property ExemptionTo As Decimal
        Get
            ExemptionTo = pvFields.ExemptionTo
        End Get
        Set(ByVal Value As Decimal)
            pvFields.ExemptionTo = Value
        End Set
    End Property

    ''' <summary>
    ''' Twenty-character field, padded with spaces on write.
    ''' </summary>
    Public Property fldfapxbonstbez As String
        Get
            fldfapxbonstbez = pvFields.fldfapxbonstbez
        End Get
        Set(ByVal Value As String)
            pvFields.fldfapxbonstbez = Value
        End Set
    End Property

    ''' <summary>
    ''' Two packed bytes on disk, like WsnrValue: values from -999 to 999 round-trip unchanged.
    ''' </summary>
    Public Property BonusNumber As Decimal
        Get
            BonusNumber = pvFields.BonusNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.BonusNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Two-character field, padded with spaces on write.
    ''' </summary>
    Public Property fldfapxbonstlanr As String
        Get
            fldfapxbonstlanr = pvFields.fldfapxbonstlanr
        End Get
        Set(ByVal Value As String)
            pvFields.fldfapxbonstlanr = Value
        End Set
    End Property

    ''' <summary>
    ''' Twenty-seven-character field that fills the record from byte 53 to byte 79.
    ''' </summary>
    Public Property fldfiller As String
        Get
            fldfiller = pvFields.fldfiller
        End Get
        Set(ByVal Value As String)
            pvFields.fldfiller = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by btrOpen, so a change takes effect at the next open. Unlike the constructors,
    ''' this setter replaces the whole path, file name included.
    ''' </summary>
    Public Property DataPath As String
        Get
            DataPath = pvDataPath
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by btrOpen; it has to be set before the open for an owner name to be sent.
    ''' </summary>
    Public Property Owner As String
        Get
            Owner = pvOwnerName
        End Get
        Set(ByVal Value As String)
            pvOwnerName = Value
        End Set
    End Property

    ''' <summary>
    ''' Set it before btrSetDirectory; btrGetDirectory replaces it on success.
    ''' </summary>
    Public Property Directory As String
        Get
            Directory = pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' KeysStruct is a class, so the getter hands out the live object and changes made through it
    ''' reach pvKeys directly. KBtoVar writes into whatever object this field holds at the time.
    ''' </summary>
    Public Property Keys As KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property

    ''' <summary>
    ''' Affects only reads done after the change; values already loaded into Fields keep their form.
    ''' </summary>
    Public Property TrimStrings As Boolean
        Get
            TrimStrings = pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property

    ''' <summary>
    ''' Swapping the object raises no PropertyChanged. The forwarding properties above and all later
    ''' reads and writes use the new instance.
    ''' </summary>
    Public Property Fields As FieldsClass
        Get
            Fields = pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property

    ''' <summary>
    ''' btrInsertExtended sizes its buffer from this array, at 82 bytes per entry plus 2.
    ''' </summary>
    Public Property Fields_ext As FieldsClass()
        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds AmountInserted from the last btrInsertExtended, whatever status that call returned.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo As lybtrcom.Globals.StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Holds whatever the last btrGetStat with status 0 wrote.
    ''' </summary>
    Public ReadOnly Property StatInformation As lybtrcom.Globals.StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property

' private methods
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)
        ' KBtoVar decodes the key buffer returned by the engine into Keys, for key number 0 only;
        ' any other key number, such as NoCurrencyChange, leaves Keys untouched. Key 0 uses the
        ' same packed layout as the first five record bytes: WsnrSegment in bytes 0 and 1,
        ' LineNumberSegment in bytes 2 to 4, each ending in a sign nibble.
        Dim z As Integer
        Dim y As Integer
        Dim x As Integer
        Dim pvSB As System.Text.StringBuilder

        If pKey = 0 Then
            pvSB = New System.Text.StringBuilder(3)
            ' Decoding runs from the last byte backwards: the high nibble of byte 4 is the last
            ' digit, and each earlier byte adds two digits in front. The division by 16 is
            ' floating division, but it is exact because the masked value is always a multiple of
            ' 16.
            y = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 4) And &HF0) / 16
            pvSB.Insert(0, y)
            ' With x = 2 and 3, offset 5 - x visits bytes 3 and then 2, inserting the low nibble
            ' and then the high nibble at the front. Example: bytes 0x00 0x12 0x3C at offsets 2 to
            ' 4 build "3", then "123", then "00123", which parses to 123.
            For x = 2 To 3
                z = System.Runtime.InteropServices.Marshal.ReadByte(pPtr4, 5 - x)
                y = z And &HF
                pvSB.Insert(0, y)
                y = (z And &HF0) / 16
                pvSB.Insert(0, y)
            Next
            pvKeys.idx00_key0.LineNumberSegment = Decimal.Parse(pvSB.ToString)
            y = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 4) And &HF
            ' Only a sign nibble of 13 marks a negative value; 12 or any other nibble leaves it
            ' positive, and the magnitude parsed above is negated afterwards.
            If y = 13 Then
                pvKeys.idx00_key0.LineNumberSegment = Decimal.Negate(pvKeys.idx00_key0.LineNumberSegment)
            End If
            ' Same scheme for the two-byte WsnrSegment: the high nibble of byte 1 gives the last
            ' digit, and the single loop pass reads byte 0, so at most three digits come back.
            pvSB = New System.Text.StringBuilder(2)
            y = (lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And &HF0) / 16
            pvSB.Insert(0, y)
            For x = 2 To 2
                z = System.Runtime.InteropServices.Marshal.ReadByte(pPtr4, 2 - x)
                y = z And &HF
                pvSB.Insert(0, y)
                y = (z And &HF0) / 16
                pvSB.Insert(0, y)
            Next
            pvKeys.idx00_key0.WsnrSegment = Decimal.Parse(pvSB.ToString)
            y = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 1) And &HF
            If y = 13 Then
                pvKeys.idx00_key0.WsnrSegment = Decimal.Negate(pvKeys.idx00_key0.WsnrSegment)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unpacks a successfully read data buffer into Fields. The whole 80-byte image goes into
    ''' pvFieldsIntern; each packed field is turned back into a Decimal and each character field
    ''' into a String, trimmed when TrimStrings is set. Every assignment goes through a FieldsClass
    ''' setter, so PropertyChanged fires only for values that differ from the previous record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        Dim y As Integer
        Dim x As Integer
        Dim z As Integer
        Dim pvSB As System.Text.StringBuilder


        ' PtrToStructure builds a new structure value, so the arrays initi created are replaced by
        ' arrays sized from each SizeConst. The Char arrays are read one byte per character
        ' because the structure uses the default ANSI character set.
        pvFieldsIntern = System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
        pvSB = New System.Text.StringBuilder(2)
        ' Worked example for the two-byte field. Bytes 0x12 0x3C give "3" from the high nibble of
        ' byte 1, then "23" and "123" from byte 0, and the low nibble 12 keeps the value positive.
        ' Bytes 0x04 0x5D give "045", which parses to 45 and is negated to -45 because the low
        ' nibble is 13.
        y = (pvFieldsIntern._wsnrPacked(1) And &HF0) / 16
        pvSB.Insert(0, y)
        For x = 2 To 2
            z = pvFieldsIntern._wsnrPacked(2 - x)
            y = z And &HF
            pvSB.Insert(0, y)
            y = (z And &HF0) / 16
            pvSB.Insert(0, y)
        Next
        pvFields.WsnrValue = Decimal.Parse(pvSB.ToString)
        y = pvFieldsIntern._wsnrPacked(1) And &HF
        If y = 13 Then
            pvFields.WsnrValue = Decimal.Negate(pvFields.WsnrValue)
        End If
        ' Three-byte fields run the loop for x = 2 and 3, reading bytes 1 and then 0 after the
        ' high nibble of byte 2, so five digits are recovered. Bytes 0x00 0x00 0x7C decode as
        ' "00007", which parses to 7.
        pvSB = New System.Text.StringBuilder(3)
        y = (pvFieldsIntern._linePacked(2) And &HF0) / 16
        pvSB.Insert(0, y)
        For x = 2 To 3
            z = pvFieldsIntern._linePacked(3 - x)
            y = z And &HF
            pvSB.Insert(0, y)
            y = (z And &HF0) / 16
            pvSB.Insert(0, y)
        Next
        pvFields.LineNumber = Decimal.Parse(pvSB.ToString)
        y = pvFieldsIntern._linePacked(2) And &HF
        If y = 13 Then
            pvFields.LineNumber = Decimal.Negate(pvFields.LineNumber)
        End If
        ' With TrimStrings off, strings keep the padding StructtoDB wrote, so a three-character
        ' field holding "A" reads back as "A" followed by two spaces.
        If pvTrimStrings = True Then
            pvFields.WsnrCredit = New [String](pvFieldsIntern._wsnrCreditChars).Trim
        Else
            pvFields.WsnrCredit = New [String](pvFieldsIntern._wsnrCreditChars)
        End If
        If pvTrimStrings = True Then
            pvFields.fldfapxstarttrans = New [String](pvFieldsIntern._startTransChars).Trim
        Else
            pvFields.fldfapxstarttrans = New [String](pvFieldsIntern._startTransChars)
        End If
        If pvTrimStrings = True Then
            pvFields.WsnrCheckTransaction = New [String](pvFieldsIntern._wsnrCheckTransChars).Trim
        Else
            pvFields.WsnrCheckTransaction = New [String](pvFieldsIntern._wsnrCheckTransChars)
        End If
        ' ExemptionFrom uses the same three-byte decoding as LineNumber, with its sign in the low
        ' nibble of byte 2.
        pvSB = New System.Text.StringBuilder(3)
        y = (pvFieldsIntern._exemptionFromPacked(2) And &HF0) / 16
        pvSB.Insert(0, y)
        For x = 2 To 3
            z = pvFieldsIntern._exemptionFromPacked(3 - x)
            y = z And &HF
            pvSB.Insert(0, y)
            y = (z And &HF0) / 16
            pvSB.Insert(0, y)
        Next
        pvFields.ExemptionFrom = Decimal.Parse(pvSB.ToString)
        y = pvFieldsIntern._exemptionFromPacked(2) And &HF
        If y = 13 Then
            pvFields.ExemptionFrom = Decimal.Negate(pvFields.ExemptionFrom)
        End If
        ' ExemptionTo is decoded exactly like ExemptionFrom, from its own three bytes.
        pvSB = New System.Text.StringBuilder(3)
        y = (pvFieldsIntern._exemptionToPacked(2) And &HF0) / 16
        pvSB.Insert(0, y)
        For x = 2 To 3
            z = pvFieldsIntern._exemptionToPacked(3 - x)
            y = z And &HF
            pvSB.Insert(0, y)
            y = (z And &HF0) / 16
            pvSB.Insert(0, y)
        Next
        pvFields.ExemptionTo = Decimal.Parse(pvSB.ToString)
        y = pvFieldsIntern._exemptionToPacked(2) And &HF
        If y = 13 Then
            pvFields.ExemptionTo = Decimal.Negate(pvFields.ExemptionTo)
        End If
        If pvTrimStrings = True Then
            pvFields.fldfapxbonstbez = New [String](pvFieldsIntern._bonusDescriptionChars).Trim
        Else
            pvFields.fldfapxbonstbez = New [String](pvFieldsIntern._bonusDescriptionChars)
        End If
        ' BonusNumber uses the two-byte decoding of WsnrValue, so at most three digits are
        ' returned.
        pvSB = New System.Text.StringBuilder(2)
        y = (pvFieldsIntern._bonusNumberPacked(1) And &HF0) / 16
        pvSB.Insert(0, y)
        For x = 2 To 2
            z = pvFieldsIntern._bonusNumberPacked(2 - x)
            y = z And &HF
            pvSB.Insert(0, y)
            y = (z And &HF0) / 16
            pvSB.Insert(0, y)
        Next
        pvFields.BonusNumber = Decimal.Parse(pvSB.ToString)
        y = pvFieldsIntern._bonusNumberPacked(1) And &HF
        If y = 13 Then
            pvFields.BonusNumber = Decimal.Negate(pvFields.BonusNumber)
        End If
        If pvTrimStrings = True Then
            pvFields.fldfapxbonstlanr = New [String](pvFieldsIntern._bonusSerialChars).Trim
        Else
            pvFields.fldfapxbonstlanr = New [String](pvFieldsIntern._bonusSerialChars)
        End If
        If pvTrimStrings = True Then
            ' The filler text is also subject to TrimStrings, so an all-space filler reads back as
            ' an empty string when trimming is on.
            pvFields.fldfiller = New [String](pvFieldsIntern._fillerChars).Trim
        Else
            pvFields.fldfiller = New [String](pvFieldsIntern._fillerChars)
        End If


    End Sub

    ''' <summary>
    ''' StructtoDB encodes Fields into pvFieldsIntern and marshals it into the 80-byte buffer at
    ''' pPtr2. Each number is formatted without decimals, stripped to its digits and packed right to
    ''' left. The last digit shares the final byte with the sign nibble; earlier digits fill two per
    ''' byte moving left, unused leading bytes are zeroed, and digits that do not fit are dropped
    ''' from the front without error. Text fields are padded on the right to their widths.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim y As Integer
        Dim x As Integer
        Dim z As Integer
        Dim h As Integer
        Dim k As Integer
        Dim pvS As String

        ' F0 formatting drops any fraction by rounding, so 12.4 is written as 12; the string may
        ' begin with a minus sign, which the next test turns into the sign nibble.
        pvS = pvFields.WsnrValue.ToString("F0")
        ' h is the sign nibble placed in the low half of the last byte: 12 for zero or positive
        ' values and 13 for negative ones, the same test DBtoStruct and KBtoVar apply when
        ' reading.
        If pvS(0) = "-" Then
            h = 13
        Else
            h = 12
        End If
        ' Walking backwards means Remove never shifts an index that is still to be visited. This
        ' strips the minus sign and any other character that Cmmn_IsDigit rejects.
        For y = pvS.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(pvS(y)) = False Then
                pvS = pvS.Remove(y, 1)
            End If
        Next y
        ' x is the index of the rightmost byte still free for a digit pair. For this two-byte
        ' field that is byte 0, because byte 1 takes the last digit and the sign.
        x = 0
        k = lybtrcom.Translate.Cmmn_ChrToInt(pvS(pvS.Length - 1))
        ' Example 123: the last digit 3 gives 12 + 3 * 16 = 60 (0x3C) in byte 1.
        pvFieldsIntern._wsnrPacked(1) = h + (k * 16)
        y = pvS.Length - 2
        ' Each pass packs the digit at y into the low nibble and the digit at y - 1 into the high
        ' nibble of byte x. For 123, one pass stores 2 + 1 * 16 = 18 (0x12) in byte 0 and leaves x
        ' = -1, y = -1. For 1234, the pass stores 0x23 and stops with x = -1, y = 0, so the
        ' leading 1 is lost and 234 is written.
        Do While y > 0 And x >= 0
            z = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y))
            k = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y - 1))
            pvFieldsIntern._wsnrPacked(x) = z + (k * 16)
            x -= 1
            y -= 2
        Loop
        ' An odd digit left after the pairs goes alone into the low nibble of the next free byte.
        ' For -45 the loop never runs (y = 0), byte 1 becomes 13 + 5 * 16 = 93 (0x5D) and byte 0
        ' becomes 4.
        If y >= 0 And x >= 0 Then
            pvFieldsIntern._wsnrPacked(x) = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y))
            x -= 1
        End If
        ' Zeroes the bytes still left on the left, so digits from an earlier record kept in
        ' pvFieldsIntern cannot survive. For 0 the result is 0x00 0x0C.
        For y = x To 0 Step -1
            pvFieldsIntern._wsnrPacked(y) = 0
        Next
        ' For the three-byte field, x starts at 1 because byte 2 holds the last digit and the
        ' sign. Five digits fit, so 123456 loses its leading 1 and is written as 0x23 0x45 0x6C,
        ' which reads back as 23456.
        pvS = pvFields.LineNumber.ToString("F0")
        If pvS(0) = "-" Then
            h = 13
        Else
            h = 12
        End If
        For y = pvS.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(pvS(y)) = False Then
                pvS = pvS.Remove(y, 1)
            End If
        Next y
        x = 1
        k = lybtrcom.Translate.Cmmn_ChrToInt(pvS(pvS.Length - 1))
        pvFieldsIntern._linePacked(2) = h + (k * 16)
        y = pvS.Length - 2
        Do While y > 0 And x >= 0
            z = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y))
            k = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y - 1))
            pvFieldsIntern._linePacked(x) = z + (k * 16)
            x -= 1
            y -= 2
        Loop
        If y >= 0 And x >= 0 Then
            pvFieldsIntern._linePacked(x) = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y))
            x -= 1
        End If
        For y = x To 0 Step -1
            pvFieldsIntern._linePacked(y) = 0
        Next
        ' Each z_ byte ahead of a field is written as 0 on every write, whatever it held when the
        ' record was read.
        pvFieldsIntern.z_005_fapxwsnrkredit_nullable = 0
        ' PadRight fills with spaces up to the field width, so "A" is stored as "A" and two
        ' spaces. Calling it on Nothing throws, so text properties must hold a String when a
        ' record is written.
        pvFieldsIntern._wsnrCreditChars = pvFields.WsnrCredit.PadRight(3).ToCharArray
        pvFieldsIntern.z_009_fapxstarttrans_nullable = 0
        pvFieldsIntern._startTransChars = pvFields.fldfapxstarttrans.PadRight(3).ToCharArray
        pvFieldsIntern.z_013_fapxwsnrprueftrans_nullable = 0
        pvFieldsIntern._wsnrCheckTransChars = pvFields.WsnrCheckTransaction.PadRight(3).ToCharArray
        pvFieldsIntern.z_017_fapxtiausnahmev_nullable = 0
        ' ExemptionFrom follows the same three-byte packing as LineNumber: byte 2 gets the sign
        ' and last digit, and bytes 1 and 0 get pairs.
        pvS = pvFields.ExemptionFrom.ToString("F0")
        If pvS(0) = "-" Then
            h = 13
        Else
            h = 12
        End If
        For y = pvS.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(pvS(y)) = False Then
                pvS = pvS.Remove(y, 1)
            End If
        Next y
        x = 1
        k = lybtrcom.Translate.Cmmn_ChrToInt(pvS(pvS.Length - 1))
        pvFieldsIntern._exemptionFromPacked(2) = h + (k * 16)
        y = pvS.Length - 2
        Do While y > 0 And x >= 0
            z = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y))
            k = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y - 1))
            pvFieldsIntern._exemptionFromPacked(x) = z + (k * 16)
            x -= 1
            y -= 2
        Loop
        If y >= 0 And x >= 0 Then
            pvFieldsIntern._exemptionFromPacked(x) = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y))
            x -= 1
        End If
        For y = x To 0 Step -1
            pvFieldsIntern._exemptionFromPacked(y) = 0
        Next
        pvFieldsIntern.z_021_fapxtiausnahmeb_nullable = 0
        ' ExemptionTo is packed the same way into its own three bytes.
        pvS = pvFields.ExemptionTo.ToString("F0")
        If pvS(0) = "-" Then
            h = 13
        Else
            h = 12
        End If
        For y = pvS.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(pvS(y)) = False Then
                pvS = pvS.Remove(y, 1)
            End If
        Next y
        x = 1
        k = lybtrcom.Translate.Cmmn_ChrToInt(pvS(pvS.Length - 1))
        pvFieldsIntern._exemptionToPacked(2) = h + (k * 16)
        y = pvS.Length - 2
        Do While y > 0 And x >= 0
            z = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y))
            k = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y - 1))
            pvFieldsIntern._exemptionToPacked(x) = z + (k * 16)
            x -= 1
            y -= 2
        Loop
        If y >= 0 And x >= 0 Then
            pvFieldsIntern._exemptionToPacked(x) = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y))
            x -= 1
        End If
        For y = x To 0 Step -1
            pvFieldsIntern._exemptionToPacked(y) = 0
        Next
        pvFieldsIntern.z_025_fapxbonstbez_nullable = 0
        ' The description is padded to 20 characters, the SizeConst of its array.
        pvFieldsIntern._bonusDescriptionChars = pvFields.fldfapxbonstbez.PadRight(20).ToCharArray
        pvFieldsIntern.z_046_fapxbonsttgnr_nullable = 0
        ' BonusNumber uses the two-byte packing of WsnrValue, with x starting at 0, so values
        ' beyond three digits lose their leading digits.
        pvS = pvFields.BonusNumber.ToString("F0")
        If pvS(0) = "-" Then
            h = 13
        Else
            h = 12
        End If
        For y = pvS.Length - 1 To 0 Step -1
            If lybtrcom.Translate.Cmmn_IsDigit(pvS(y)) = False Then
                pvS = pvS.Remove(y, 1)
            End If
        Next y
        x = 0
        k = lybtrcom.Translate.Cmmn_ChrToInt(pvS(pvS.Length - 1))
        pvFieldsIntern._bonusNumberPacked(1) = h + (k * 16)
        y = pvS.Length - 2
        Do While y > 0 And x >= 0
            z = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y))
            k = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y - 1))
            pvFieldsIntern._bonusNumberPacked(x) = z + (k * 16)
            x -= 1
            y -= 2
        Loop
        If y >= 0 And x >= 0 Then
            pvFieldsIntern._bonusNumberPacked(x) = lybtrcom.Translate.Cmmn_ChrToInt(pvS(y))
            x -= 1
        End If
        For y = x To 0 Step -1
            pvFieldsIntern._bonusNumberPacked(y) = 0
        Next
        pvFieldsIntern.z_049_fapxbonstlanr_nullable = 0
        ' Padded to 2 characters to match the array's SizeConst.
        pvFieldsIntern._bonusSerialChars = pvFields.fldfapxbonstlanr.PadRight(2).ToCharArray
        pvFieldsIntern.z_052_filler_nullable = 0
        ' The 27 filler characters bring the image to exactly 80 bytes.
        pvFieldsIntern._fillerChars = pvFields.fldfiller.PadRight(27).ToCharArray
        ' Marshals the whole structure in one step, 80 bytes as declared by StructLayout, into the
        ' caller's buffer; the Char arrays are converted to single bytes with the system ANSI code
        ' page.
        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

' public methods
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
        ' Opens DataPath with operation 0, passing Mode in the key-number slot. The path goes in
        ' the key buffer as a 0-terminated byte string in the system default encoding, and the
        ' owner name, if set, goes in the data buffer. pvPB passed here is the position block that
        ' every later call on this instance reuses.
        Dim pvOwnerNamePtr As IntPtr
        Dim pvOwnerNameLen As Int16
        ' One extra character is appended, and its byte is later overwritten by the 0 terminator.
        ' A 10-byte path thus gives a 12-byte allocation, 11 copied bytes, and byte 10 set to 0.
        Dim pvDataPathString As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pvDataPathPtr As IntPtr
        Dim pvDataPathLen As Int16 = System.Text.Encoding.Default.GetByteCount(pvDataPathString) + 1

        pvDataPathPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDataPathLen)
        ' A blank owner name sends a zero pointer with length 0. Otherwise the name is copied with
        ' a 0 byte after it, and the length sent counts that terminator.
        If (pvOwnerName.Trim.Length = 0) Then
            pvOwnerNameLen = 0
            pvOwnerNamePtr = System.IntPtr.Zero
        Else
            pvOwnerNameLen = pvOwnerName.Length + 1
            pvOwnerNamePtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvOwnerNameLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvOwnerNamePtr, pvOwnerNameLen - 1)
            Call lybtrcom.Translate.Cmmn_WriteByte(pvOwnerNamePtr, pvOwnerNameLen - 1, 0)
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDataPathString), 0, pvDataPathPtr, pvDataPathLen - 1)
        Call lybtrcom.Translate.Cmmn_WriteByte(pvDataPathPtr, pvDataPathLen - 2, 0)
        ' Mode is an OpenModes value such as Read_Only (-2), sent as the key number; the status is
        ' returned only after both buffers below are freed.
        btrOpen = lybtrcom.Func.BTRCALLID(0, pvPB, pvOwnerNamePtr, pvOwnerNameLen, pvDataPathPtr, 255, CInt(Mode), ClientId)
        ' The owner buffer is freed only when one was allocated, since a blank owner left the
        ' pointer at zero.
        If pvOwnerNameLen > 0 Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvOwnerNamePtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDataPathPtr)
    End Function

    ''' <summary>
    ''' Same open without a client identifier, going through BTRCALL instead of BTRCALLID; the
    ''' buffers are built and freed the same way.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim pvOwnerNamePtr As IntPtr
        Dim pvOwnerNameLen As Int16
        Dim pvDataPathString As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim pvDataPathPtr As IntPtr
        Dim pvDataPathLen As Int16 = System.Text.Encoding.Default.GetByteCount(pvDataPathString) + 1

        pvDataPathPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDataPathLen)
        If (pvOwnerName.Trim.Length = 0) Then
            pvOwnerNameLen = 0
            pvOwnerNamePtr = System.IntPtr.Zero
        Else
            pvOwnerNameLen = pvOwnerName.Length + 1
            pvOwnerNamePtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvOwnerNameLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvOwnerNamePtr, pvOwnerNameLen - 1)
            Call lybtrcom.Translate.Cmmn_WriteByte(pvOwnerNamePtr, pvOwnerNameLen - 1, 0)
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDataPathString), 0, pvDataPathPtr, pvDataPathLen - 1)
        Call lybtrcom.Translate.Cmmn_WriteByte(pvDataPathPtr, pvDataPathLen - 2, 0)
        btrOpen = lybtrcom.Func.BTRCALL(0, pvPB, pvOwnerNamePtr, pvOwnerNameLen, pvDataPathPtr, 255, CInt(Mode))
        If pvOwnerNameLen > 0 Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pvOwnerNamePtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDataPathPtr)
    End Function

    ''' <summary>
    ''' Close is operation 1 with no data or key buffer; pvPB alone identifies the file.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        btrClose = lybtrcom.Func.BTRCALLID(1, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' BTRCALL form of the close.
    ''' </summary>
    Public Overridable Function btrClose() As Int16
        btrClose = lybtrcom.Func.BTRCALL(1, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Writes Fields as a new record with operation 2: StructtoDB fills an 80-byte data buffer
    ''' first, and the engine returns the key for Key_nr in the key buffer. That key is decoded into
    ''' Keys only for a non-negative key number and status 0, so NoCurrencyChange (-1) skips the
    ''' decode.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode as Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call StructtoDB(pvDBPtr)
        pvOpCode = lybtrcom.Func.BTRCALLID(2, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        ' The key buffer is not filled before the call, so its contents are decoded only after a
        ' successful call. On failure Keys keep their earlier values.
        If Key_nr >= KeyName.PrimaryKey Then
            If pvOpCode = 0 Then
                Call KBtoVar(pvKBPtr, Key_nr)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrInsert = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of the insert, with the same buffer handling and the same decode rule.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode as Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call StructtoDB(pvDBPtr)
        pvOpCode = lybtrcom.Func.BTRCALL(2, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If Key_nr >= KeyName.PrimaryKey Then
            If pvOpCode = 0 Then
                Call KBtoVar(pvKBPtr, Key_nr)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrInsert = pvOpCode
    End Function

    ''' <summary>
    ''' Rewrites a record with operation 3 from Fields. No key is sent before the call, so the
    ''' record is chosen by the position held in pvPB from an earlier call.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode as Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call StructtoDB(pvDBPtr)
        pvOpCode = lybtrcom.Func.BTRCALLID(3, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If Key_nr >= KeyName.PrimaryKey Then
            If pvOpCode = 0 Then
                Call KBtoVar(pvKBPtr, Key_nr)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrUpdate = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of the update.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode as Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call StructtoDB(pvDBPtr)
        pvOpCode = lybtrcom.Func.BTRCALL(3, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If Key_nr >= KeyName.PrimaryKey Then
            If pvOpCode = 0 Then
                Call KBtoVar(pvKBPtr, Key_nr)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrUpdate = pvOpCode
    End Function

    ''' <summary>
    ''' Delete is operation 4 with no buffers; it acts on the record pvPB currently refers to.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        btrDelete = lybtrcom.Func.BTRCALLID(4, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' BTRCALL form of the delete.
    ''' </summary>
    Public Overridable Function btrDelete() As Int16
        btrDelete = lybtrcom.Func.BTRCALL(4, pvPB, System.IntPtr.Zero, 0, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Convenience overload without a lock, so the operation code sent stays 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Keyed read with operation 5 plus Lock_Bias. VartoKB first prepares the key buffer for
    ''' Key_nr; on status 0 the record goes into Fields and the returned key into Keys. With
    ''' Single_No_Wait_Record_Lock the code sent is 200 + 5 = 205.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The key buffer has to be prepared before the call, while the data buffer needs no
        ' preparation because it only receives the record.
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 5, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        ' On any nonzero status neither Fields nor Keys is touched, so they still describe the
        ' previous record.
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetEqual = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of the keyed read.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 5, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetEqual = pvOpCode
    End Function

    ''' <summary>
    ''' Next record on Key_nr, operation 6 plus Lock_Bias, for example 306 with
    ''' Multiple_Wait_Record_Lock. Each call builds a new key buffer through VartoKB, and on success
    ''' the returned key is decoded into Keys by KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 6, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetNext = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Get Next with a fresh key buffer per call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 6, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetNext = pvOpCode
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 6.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Here the caller owns the key buffer. Passing IntPtr.Zero makes the method allocate 255
    ''' bytes, fill them through VartoKB, and hand the pointer back through KeyBuffer. Passing that
    ''' pointer on later calls reuses the key the engine left there, so a scan continues without
    ''' re-encoding. The method never frees KeyBuffer, so the caller must release it with
    ''' Marshal.FreeHGlobal; Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        ' Only a zero pointer triggers allocation and VartoKB. A non-zero pointer is passed as it
        ' stands, so it must point to at least 255 bytes, the length sent with it.
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, Key_nr)
            pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 6, pvPB, pvDBPtr, pvDBL, KeyBuffer, pbKBL, CInt(Key_nr), ClientId)
            If pvOpCode = 0 Then
                Call DBtoStruct(pvDBPtr, pvDBL)
            End If
        Else
            pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 6, pvPB, pvDBPtr, pvDBL, KeyBuffer, pbKBL, CInt(Key_nr), ClientId)
            If pvOpCode = 0 Then
                Call DBtoStruct(pvDBPtr, pvDBL)
            End If
        End If
        ' Only the data buffer is freed; KeyBuffer stays valid for the caller.
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetNext = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form with the same ownership rule for KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, Key_nr)
            pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 6, pvPB, pvDBPtr, pvDBL, KeyBuffer, pbKBL, CInt(Key_nr))
            If pvOpCode = 0 Then
                Call DBtoStruct(pvDBPtr, pvDBL)
            End If
        Else
            pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 6, pvPB, pvDBPtr, pvDBL, KeyBuffer, pbKBL, CInt(Key_nr))
            If pvOpCode = 0 Then
                Call DBtoStruct(pvDBPtr, pvDBL)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetNext = pvOpCode
    End Function

    ''' <summary>
    ''' No-lock form of the caller-owned key buffer variant.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier; KeyBuffer still has to be freed by the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Previous record on Key_nr, operation 7 plus Lock_Bias (for example 107 with
    ''' Single_Wait_Record_Lock), using the same flow as Get Next with a fresh key buffer per call.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 7, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetPrevious = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Get Previous.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 7, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetPrevious = pvOpCode
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 7.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Caller-owned key buffer form of Get Previous: a zero KeyBuffer is allocated and filled here,
    ''' while a non-zero one is reused unchanged. The caller frees it in both cases, and Keys is not
    ''' updated.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, Key_nr)
            pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 7, pvPB, pvDBPtr, pvDBL, KeyBuffer, pbKBL, CInt(Key_nr), ClientId)
            If pvOpCode = 0 Then
                Call DBtoStruct(pvDBPtr, pvDBL)
            End If
        Else
            pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 7, pvPB, pvDBPtr, pvDBL, KeyBuffer, pbKBL, CInt(Key_nr), ClientId)
            If pvOpCode = 0 Then
                Call DBtoStruct(pvDBPtr, pvDBL)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetPrevious = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form with the same KeyBuffer ownership.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            Call VartoKB(KeyBuffer, Key_nr)
            pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 7, pvPB, pvDBPtr, pvDBL, KeyBuffer, pbKBL, CInt(Key_nr))
            If pvOpCode = 0 Then
                Call DBtoStruct(pvDBPtr, pvDBL)
            End If
        Else
            pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 7, pvPB, pvDBPtr, pvDBL, KeyBuffer, pbKBL, CInt(Key_nr))
            If pvOpCode = 0 Then
                Call DBtoStruct(pvDBPtr, pvDBL)
            End If
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetPrevious = pvOpCode
    End Function

    ''' <summary>
    ''' No-lock form of the caller-owned variant.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 8.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' First record with a key greater than the one VartoKB prepares, operation 8 plus Lock_Bias,
    ''' for example 408 with Multiple_No_Wait_Record_Lock. Record and key are decoded only on status
    ''' 0.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 8, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetGreater = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Get Greater.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 8, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetGreater = pvOpCode
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 9.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Greater-or-equal search, operation 9 plus Lock_Bias. The search key comes from VartoKB, and
    ''' Fields and Keys change only on status 0.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 9, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetGreaterThanOrEqual = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of the greater-or-equal search.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 9, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetGreaterThanOrEqual = pvOpCode
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 10.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Less-than search, operation 10 plus Lock_Bias, for example 210 with
    ''' Single_No_Wait_Record_Lock; same buffer flow as the other keyed searches.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 10, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetLessThan = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of the less-than search.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 10, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetLessThan = pvOpCode
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 11.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Less-or-equal search, operation 11 plus Lock_Bias; the prepared key selects the starting
    ''' point, and the returned key replaces Keys on success.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 11, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetLessThanOrEqual = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of the less-or-equal search.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 11, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetLessThanOrEqual = pvOpCode
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 12.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' First record in Key_nr order, operation 12 plus Lock_Bias, with the record and key decoded
    ''' on status 0.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' No VartoKB call comes first, since the first record needs no search key; the key buffer
        ' only receives the key of the record found.
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 12, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetFirst = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Get First, also without a prepared key.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 12, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetFirst = pvOpCode
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 13.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Last record in Key_nr order, operation 13 plus Lock_Bias; like Get First, it sends an
    ''' unprepared key buffer that only receives a key.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 13, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetLast = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Get Last.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 13, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
            Call KBtoVar(pvKBPtr, Key_nr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetLast = pvOpCode
    End Function

    ''' <summary>
    ''' Stat is operation 15 with -1 in the key-number slot and an 80-byte data buffer. Of the
    ''' returned bytes it reads the first ten: record length (Int16 at 0), page size (Int16 at 2),
    ''' index count (byte 4), file version (byte 5) and record count (Int32 at 6).
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        pvOpCode = lybtrcom.Func.BTRCALL(15, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, -1)
        If pvOpCode = 0 Then
            ' Each of the five reads tests the status on its own; on a nonzero status none runs,
            ' and StatInformation keeps its previous values.
            pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 0)
        End If
        If pvOpCode = 0 Then
            pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 2)
        End If
        If pvOpCode = 0 Then
            pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(pvDBPtr, 4)
        End If
        If pvOpCode = 0 Then
            pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(pvDBPtr, 5)
        End If
        If pvOpCode = 0 Then
            pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(pvDBPtr, 6)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetStat = pvOpCode
    End Function

    ''' <summary>
    ''' Set Directory is operation 17. Directory is encoded in the system default code page, ended
    ''' with a 0 byte and passed in the key-buffer slot with length 0, and Nothing is sent in place
    ''' of pvPB.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        Dim pvPTPtr As IntPtr

        ' The allocation is one byte longer than the encoded path, to hold the terminator written
        ' two lines below.
        pvPTPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvPTPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Call lybtrcom.Translate.Cmmn_WriteByte(pvPTPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = lybtrcom.Func.BTRCALLID(17, Nothing, System.IntPtr.Zero, 0, pvPTPtr, 0, 0, ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPTPtr)
    End Function

    ''' <summary>
    ''' BTRCALL form of Set Directory.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim pvPTPtr As IntPtr

        pvPTPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvPTPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Call lybtrcom.Translate.Cmmn_WriteByte(pvPTPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = lybtrcom.Func.BTRCALL(17, Nothing, System.IntPtr.Zero, 0, pvPTPtr, 0, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPTPtr)
    End Function

    ''' <summary>
    ''' Get Directory is operation 18: the drive number goes in the key-number slot, and the engine
    ''' writes a 0-terminated path into a 255-byte buffer that becomes Directory on status 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory(
                                            ByVal Disk_Drive_nr As Int16,
                                            ByVal ClientId() As Byte
                                           ) As Int16
        Dim pvPTPtr As IntPtr
        Dim pvOpCode As Int16

        pvPTPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        pvOpCode = lybtrcom.Func.BTRCALLID(18, Nothing, System.IntPtr.Zero, 0, pvPTPtr, pbKBL, Disk_Drive_nr, ClientId)
        If pvOpCode = 0 Then
            ' PtrToStringAnsi stops at the first 0 byte, so the rest of the 255-byte buffer is
            ' ignored.
            pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pvPTPtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPTPtr)
        btrGetDirectory = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Get Directory.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim pvPTPtr As IntPtr
        Dim pvOpCode As Int16

        pvPTPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        pvOpCode = lybtrcom.Func.BTRCALL(18, Nothing, System.IntPtr.Zero, 0, pvPTPtr, pbKBL, Disk_Drive_nr)
        If pvOpCode = 0 Then
            pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(pvPTPtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvPTPtr)
        btrGetDirectory = pvOpCode
    End Function

    ''' <summary>
    ''' Get Position is operation 22. Position is passed as the data buffer with length 4, so it
    ''' must point to at least 4 writable bytes owned by the caller; the method never reassigns it
    ''' despite ByRef. Those bytes are what btrGetDirectRecord reads and what btrUnlock can pass on.
    ''' </summary>
    Public Overridable Function btrGetPosition(
                                            ByRef Position As System.IntPtr,
                                            ByVal ClientId() As Byte
                                           ) As Int16
        btrGetPosition = lybtrcom.Func.BTRCALLID(22, pvPB, Position, 4, System.IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' BTRCALL form; the same 4-byte caller buffer rule applies.
    ''' </summary>
    Public Overridable Function btrGetPosition(
                                            ByRef Position As System.IntPtr
                                           ) As Int16
        btrGetPosition = lybtrcom.Func.BTRCALL(22, pvPB, Position, 4, System.IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' No-lock form of the direct read.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(
                                            ByVal Key_nr As KeyName,
                                            ByVal Position As System.IntPtr,
                                            ByVal ClientId() As Byte
                                           ) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(
                                            ByVal Key_nr As KeyName,
                                            ByVal Position As System.IntPtr
                                           ) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The 4-byte position is read from the memory Position points to and placed at the start of
    ''' the data buffer, and the same buffer then receives the record. The key buffer receives the
    ''' key; Key_nr picks the index whose position is set for later Get Next or Get Previous calls.
    ''' Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(
                                            ByVal Key_nr As KeyName,
                                            ByVal Position As System.IntPtr,
                                            ByVal Lock_Bias As RecordLocks,
                                            ByVal ClientId() As Byte
                                           ) As Int16
        ' The code sent is 23 plus Lock_Bias, for example 423 with Multiple_No_Wait_Record_Lock;
        ' on status 0, DBtoStruct replaces Fields with the returned record.
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        Dim pvKBPtr As IntPtr
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Position must point to at least 4 readable bytes, such as a buffer filled by
        ' btrGetPosition.
        lybtrcom.Translate.Cmmn_WriteInt32(pvDBPtr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 23, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetDirectRecord = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of the direct read with the same rules.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(
                                            ByVal Key_nr As KeyName,
                                            ByVal Position As System.IntPtr,
                                            ByVal Lock_Bias As RecordLocks
                                           ) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        Dim pvKBPtr As IntPtr
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(pvDBPtr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 23, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetDirectRecord = pvOpCode
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 24.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step Next, operation 24 plus Lock_Bias. No key buffer or key number is sent, so only Fields
    ''' is updated, and only on status 0.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 24, pvPB, pvDBPtr, pvDBL, System.IntPtr.Zero, 0, 0, ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrStepNext = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Step Next.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 24, pvPB, pvDBPtr, pvDBL, System.IntPtr.Zero, 0, 0)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrStepNext = pvOpCode
    End Function

    ''' <summary>
    ''' Unlock is operation 27. UnlockKey (0, -1 or -2) goes in the key-number slot, and Position,
    ''' when given, is passed as a 4-byte data buffer.
    ''' </summary>
    Public Overridable Function btrUnlock(
                                           ByVal UnlockKey As Unlock,
                                           ByVal Position As System.IntPtr,
                                           ByVal ClientId() As Byte
                                         ) As Int16
        Dim pvPosLen As Int16
        Dim pvOpCode As Int16

        ' Nothing for an IntPtr is IntPtr.Zero, so both tests catch the same case, and a zero
        ' pointer is sent with length 0.
        If Position = Nothing OrElse Position = System.IntPtr.Zero Then
            pvPosLen = 0
        Else
            pvPosLen = 4
        End If
        pvOpCode = lybtrcom.Func.BTRCALLID(27, pvPB, Position, pvPosLen, System.IntPtr.Zero, CInt(0), CInt(UnlockKey), ClientId)
        btrUnlock = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Unlock.
    ''' </summary>
    Public Overridable Function btrUnlock(
                                           ByVal UnlockKey As Unlock,
                                           ByVal Position As System.IntPtr
                                         ) As Int16
        Dim pvPosLen As Int16
        Dim pvOpCode As Int16

        If Position = Nothing OrElse Position = System.IntPtr.Zero Then
            pvPosLen = CInt(0)
        Else
            pvPosLen = 4
        End If
        pvOpCode = lybtrcom.Func.BTRCALL(27, pvPB, Position, pvPosLen, System.IntPtr.Zero, CInt(0), CInt(UnlockKey))
        btrUnlock = pvOpCode
    End Function

    ''' <summary>
    ''' Clear Owner is operation 30 with no buffers; it acts on the file pvPB refers to.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        Dim pvOpCode As Int16

        pvOpCode = lybtrcom.Func.BTRCALLID(30, pvPB, System.IntPtr.Zero, CInt(0), System.IntPtr.Zero, CInt(0), CInt(0), ClientId)
        btrClearOwner = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Clear Owner.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Int16
        Dim pvOpCode As Int16

        pvOpCode = lybtrcom.Func.BTRCALL(30, pvPB, System.IntPtr.Zero, CInt(0), System.IntPtr.Zero, CInt(0), CInt(0))
        btrClearOwner = pvOpCode
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 33.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step First, operation 33 plus Lock_Bias, with no key buffer; only Fields changes, on status
    ''' 0.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 33, pvPB, pvDBPtr, pvDBL, System.IntPtr.Zero, 0, 0, ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrStepFirst = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Step First.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 33, pvPB, pvDBPtr, pvDBL, System.IntPtr.Zero, 0, 0)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrStepFirst = pvOpCode
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 34.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step Last, operation 34 plus Lock_Bias, following the same flow as Step First.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 34, pvPB, pvDBPtr, pvDBL, System.IntPtr.Zero, 0, 0, ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrStepLast = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Step Last.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 34, pvPB, pvDBPtr, pvDBL, System.IntPtr.Zero, 0, 0)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrStepLast = pvOpCode
    End Function

    ''' <summary>
    ''' No lock, so the code sent is 35.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Step Previous, operation 35 plus Lock_Bias, for example 135 with Single_Wait_Record_Lock.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 35, pvPB, pvDBPtr, pvDBL, System.IntPtr.Zero, 0, 0, ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrStepPrevious = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Step Previous.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 35, pvPB, pvDBPtr, pvDBL, System.IntPtr.Zero, 0, 0)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrStepPrevious = pvOpCode
    End Function

    ''' <summary>
    ''' Insert Extended is operation 40. VartoDB_ext fills the buffer for the Fields_ext batch, and
    ''' afterwards the first two bytes are read as the inserted count, whatever the status. Keys are
    ''' decoded only for key numbers from 0 upward on status 0.
    ''' </summary>
    Public Overridable Function btrInsertExtended(
                                                    ByVal Key_nr As KeyName,
                                                    ByVal ClientId() As Byte
                                                ) As Int16
        ' 82 bytes per entry plus 2, so 3 entries give 248 bytes. The product is an Integer stored
        ' in an Int16: 399 entries give 32720, while 400 give 32802, which is outside Int16's
        ' range and throws OverflowException under the default overflow checks.
        Dim pvDBL As Int16 = 82 *  pvFieldsExtr.Length + 2
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoDB_ext(pvDBPtr)
        pvOpCode = lybtrcom.Func.BTRCALLID(40, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If Key_nr >= KeyName.PrimaryKey Then
            If pvOpCode = 0 Then
                Call KBtoVar(pvKBPtr, Key_nr)
            End If
        End If
        ' Read even on a nonzero status, so callers should check both the status and
        ' AmountInserted.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrInsertExtended = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Insert Extended with the same size rule.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim pvDBL As Int16 = 82 *  pvFieldsExtr.Length + 2
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoDB_ext(pvDBPtr)
        pvOpCode = lybtrcom.Func.BTRCALL(40, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If Key_nr >= KeyName.PrimaryKey Then
            If pvOpCode = 0 Then
                Call KBtoVar(pvKBPtr, Key_nr)
            End If
        End If
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrInsertExtended = pvOpCode
    End Function

    ''' <summary>
    ''' No-lock form, sending code 44.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' No lock and no client identifier.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Get By Percentage is operation 44 plus Lock_Bias. Percentage is written as an Int16 at
    ''' offset 0 of the data buffer, and the same buffer then receives the record. The key buffer is
    ''' allocated but neither prepared nor decoded, so Keys stays unchanged.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        Dim pvKBPtr As IntPtr
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(pvDBPtr, 0, Percentage)
        pvOpCode = lybtrcom.Func.BTRCALLID(CInt(Lock_Bias) + 44, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetByPercentage = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Get By Percentage.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim pvDBL As Int16 = 80
        Dim pvDBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        Dim pvKBPtr As IntPtr
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(pvDBPtr, 0, Percentage)
        pvOpCode = lybtrcom.Func.BTRCALL(CInt(Lock_Bias) + 44, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Call DBtoStruct(pvDBPtr, pvDBL)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrGetByPercentage = pvOpCode
    End Function

    ''' <summary>
    ''' Find Percentage is operation 45. VartoKB prepares the key, a 4-byte data buffer receives the
    ''' result, and Fields is not touched.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Dim pvDBL As Int16 = 4
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALLID(45, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr), ClientId)
        If pvOpCode = 0 Then
            ' Percentage takes the Int16 at offset 0 only on status 0; otherwise it keeps the
            ' caller's value.
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrFindPercentage = pvOpCode
    End Function

    ''' <summary>
    ''' BTRCALL form of Find Percentage.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim pvDBL As Int16 = 4
        Dim pvDBPtr As IntPtr
        Dim pvKBPtr As IntPtr
        Dim pvOpCode As Int16

        pvDBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pvDBL)
        pvKBPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Call VartoKB(pvKBPtr, Key_nr)
        pvOpCode = lybtrcom.Func.BTRCALL(45, pvPB, pvDBPtr, pvDBL, pvKBPtr, pbKBL, CInt(Key_nr))
        If pvOpCode = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(pvDBPtr, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvKBPtr)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pvDBPtr)
        btrFindPercentage = pvOpCode
    End Function

' types
    Public Class KeysStruct
        ' variable(s)
        Private idx00_key0_priv As New KeySegments

        ' property assignments
        Public Property idx00_key0 As KeySegments
            Get
                ' Returns the held KeySegments object itself, so writes made by KBtoVar through
                ' idx00_key0 reach any caller that holds that object.
                idx00_key0 = idx00_key0_priv
            End Get
            Set(ByVal Value As KeySegments)
                idx00_key0_priv = Value
            End Set
        End Property


        ' structures
        Class KeySegments
            ' variable(s)
            Private sgm00_fapxwsnr_priv As Decimal = Convert.ToDecimal(0)
            ''' <summary>
            ''' The two segments of key 0, in key-buffer order: WsnrSegment from bytes 0 to 1 and
            ''' this one from bytes 2 to 4. Both stay 0 until KBtoVar fills them.
            ''' </summary>
            Private sgm01_fapxzeilennr_priv As Decimal = Convert.ToDecimal(0)

            ' property assignments
            Public Property WsnrSegment As Decimal
                Get
                    WsnrSegment = sgm00_fapxwsnr_priv
                End Get
                Set(ByVal Value As Decimal)
                    sgm00_fapxwsnr_priv = Value
                End Set
            End Property

            ''' <summary>
            ''' Filled by KBtoVar from three packed bytes, so it carries at most five digits and a
            ''' sign.
            ''' </summary>
            Public Property LineNumberSegment As Decimal
                Get
                    LineNumberSegment = sgm01_fapxzeilennr_priv
                End Get
                Set(ByVal Value As Decimal)
                    sgm01_fapxzeilennr_priv = Value
                End Set
            End Property

        End Class

    End Class

    ''' <summary>
    ''' Sequential layout, Pack 1 and Size 80 give the exact record image with no gaps, and the
    ''' default ANSI character set makes every Char one byte. The numbers in the z_ names equal
    ''' their byte offsets: z_005 follows the 2 + 3 packed bytes, z_025 sits at 25 and z_052 at 52,
    ''' leaving bytes 53 to 79 for the 27 filler characters.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=80)> _
    Friend Structure FieldsClass_priv
        ' variable(s)
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend _wsnrPacked() As Byte
        ''' <summary>
        ''' Three bytes, so five digits and a sign, with the sign in the low nibble of the last
        ''' byte.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _linePacked() As Byte
        ''' <summary>
        ''' Each z_ byte sits directly before the field it is named after. StructtoDB writes 0 into
        ''' all of them, and DBtoStruct does not read them.
        ''' </summary>
        Friend z_005_fapxwsnrkredit_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _wsnrCreditChars() As Char
        Friend z_009_fapxstarttrans_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _startTransChars() As Char
        Friend z_013_fapxwsnrprueftrans_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _wsnrCheckTransChars() As Char
        Friend z_017_fapxtiausnahmev_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _exemptionFromPacked() As Byte
        Friend z_021_fapxtiausnahmeb_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _exemptionToPacked() As Byte
        Friend z_025_fapxbonstbez_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
        Friend _bonusDescriptionChars() As Char
        Friend z_046_fapxbonsttgnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend _bonusNumberPacked() As Byte
        Friend z_049_fapxbonstlanr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend _bonusSerialChars() As Char
        Friend z_052_filler_nullable As Byte
        ''' <summary>
        ''' The 27 filler characters close the 80-byte record; this width must match the
        ''' PadRight(27) in StructtoDB.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=27)> _
        Friend _fillerChars() As Char

        ''' <summary>
        ''' Gives the five packed byte arrays their SizeConst lengths (ReDim n makes n + 1 elements:
        ''' 2, 3, 3, 3 and 2), so StructtoDB can index them before any read has filled the
        ''' structure. The Char arrays are left as they are because StructtoDB assigns them whole.
        ''' </summary>
        Friend Sub initi()
            ReDim _wsnrPacked(1)
            ReDim _linePacked(2)
            ReDim _exemptionFromPacked(2)
            ReDim _exemptionToPacked(2)
            ReDim _bonusNumberPacked(1)
        End Sub

    End Structure

    ''' <summary>
    ''' Managed view of one record with change notification. Each setter stores the value and raises
    ''' PropertyChanged only when the value differs, so decoding a record identical to the current
    ''' one raises nothing.
    ''' </summary>
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        ' variable(s)
        Private fldfapxwsnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapxzeilennr_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapxwsnrkredit_priv As String = String.Empty
        Private fldfapxstarttrans_priv As String = String.Empty
        Private fldfapxwsnrprueftrans_priv As String = String.Empty
        Private fldfapxtiausnahmev_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapxtiausnahmeb_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapxbonstbez_priv As String = String.Empty
        Private fldfapxbonsttgnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldfapxbonstlanr_priv As String = String.Empty
        Private fldfiller_priv As String = String.Empty

        ' property assignments
        Public Property WsnrValue As Decimal
            Get
                WsnrValue = fldfapxwsnr_priv
            End Get
            Set(ByVal Value As Decimal)
                ' Decimal comparison is by value, so 1.0 and 1.00 count as equal and raise no
                ' event.
                If fldfapxwsnr_priv <> Value Then
                    fldfapxwsnr_priv = Value
                    OnPropertyChanged("WsnrValue")
                End If
            End Set
        End Property

        Public Property LineNumber As Decimal
            Get
                LineNumber = fldfapxzeilennr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldfapxzeilennr_priv <> Value Then
                    fldfapxzeilennr_priv = Value
                    OnPropertyChanged("LineNumber")
                End If
            End Set
        End Property

        Public Property WsnrCredit As String
            Get
                WsnrCredit = fldfapxwsnrkredit_priv
            End Get
            Set(ByVal Value As String)
                ' VB's String <> treats Nothing and an empty string as equal, so assigning Nothing
                ' over an empty value stores nothing and raises no event.
                If fldfapxwsnrkredit_priv <> Value Then
                    fldfapxwsnrkredit_priv = Value
                    OnPropertyChanged("WsnrCredit")
                End If
            End Set
        End Property

        Public Property fldfapxstarttrans As String
            Get
                fldfapxstarttrans = fldfapxstarttrans_priv
            End Get
            Set(ByVal Value As String)
                If fldfapxstarttrans_priv <> Value Then
                    fldfapxstarttrans_priv = Value
                    OnPropertyChanged("fldfapxstarttrans")
                End If
            End Set
        End Property

        Public Property WsnrCheckTransaction As String
            Get
                WsnrCheckTransaction = fldfapxwsnrprueftrans_priv
            End Get
            Set(ByVal Value As String)
                If fldfapxwsnrprueftrans_priv <> Value Then
                    fldfapxwsnrprueftrans_priv = Value
                    OnPropertyChanged("WsnrCheckTransaction")
                End If
            End Set
        End Property

        Public Property ExemptionFrom As Decimal
            Get
                ExemptionFrom = fldfapxtiausnahmev_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldfapxtiausnahmev_priv <> Value Then
                    fldfapxtiausnahmev_priv = Value
                    OnPropertyChanged("ExemptionFrom")
                End If
            End Set
        End Property

        Public Property ExemptionTo As Decimal
            Get
                ExemptionTo = fldfapxtiausnahmeb_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldfapxtiausnahmeb_priv <> Value Then
                    fldfapxtiausnahmeb_priv = Value
                    OnPropertyChanged("ExemptionTo")
                End If
            End Set
        End Property

        Public Property fldfapxbonstbez As String
            Get
                fldfapxbonstbez = fldfapxbonstbez_priv
            End Get
            Set(ByVal Value As String)
                If fldfapxbonstbez_priv <> Value Then
                    fldfapxbonstbez_priv = Value
                    OnPropertyChanged("fldfapxbonstbez")
                End If
            End Set
        End Property

        Public Property BonusNumber As Decimal
            Get
                BonusNumber = fldfapxbonsttgnr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldfapxbonsttgnr_priv <> Value Then
                    fldfapxbonsttgnr_priv = Value
                    OnPropertyChanged("BonusNumber")
                End If
            End Set
        End Property

        Public Property fldfapxbonstlanr As String
            Get
                fldfapxbonstlanr = fldfapxbonstlanr_priv
            End Get
            Set(ByVal Value As String)
                If fldfapxbonstlanr_priv <> Value Then
                    fldfapxbonstlanr_priv = Value
                    OnPropertyChanged("fldfapxbonstlanr")
                End If
            End Set
        End Property

        Public Property fldfiller As String
            Get
                fldfiller = fldfiller_priv
            End Get
            Set(ByVal Value As String)
                If fldfiller_priv <> Value Then
                    fldfiller_priv = Value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property


        ' event(s)
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ' function(s) and sub(s)
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            ' Raised with Me as sender and the name passed in; every setter passes its own public
            ' property name.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

    End Class

    ''' <summary>
    ''' Sent in the key-number slot of btrOpen; Normal is 0 and every other mode is negative.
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
    ''' Added to a read's base operation code. Each value is a multiple of 100 and every base code
    ''' used here is below 100, so the lock and the operation stay distinguishable, for example 100
    ''' + 6 = 106.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Sent as the key number by btrUnlock.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Key numbers for keyed calls. KBtoVar decodes only key 0, and the insert and update paths
    ''' skip decoding for -1 through their Key_nr &gt;= PrimaryKey test.
    ''' </summary>
    Public Enum KeyName As Integer
        PrimaryKey = 0
        NoCurrencyChange = -1
    End Enum

End Class

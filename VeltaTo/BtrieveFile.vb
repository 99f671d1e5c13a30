Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports LyBtrCom.Func
Imports LyBtrCom.Translate

Partial Public Class BtrieveFile
    ''' <summary>
    ''' Position block filled by btrOpen and passed to every later call. One instance therefore
    ''' stands for one open file, and all calls on that file must go through the same instance.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Key buffer length used for every key buffer here. A KeyBuffer supplied by the caller must
    ''' have room for this many bytes.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As Runtime.InteropServices.GCHandle
    Private pvaBt(59) As Byte
    Private pva16(0) As System.UInt16
    Private pva32(0) As System.UInt32
    Private pva64(0) As System.UInt64
    Private pvaSng(0) As System.Single
    Private pvaDbl(0) As System.Double
    ''' <summary>
    ''' Default full path of the data file. Both btrOpen overloads read it at each open. The
    ''' DataPath constructors keep only its file name and put it under the folder they are given,
    ''' while the DataPath property replaces the whole value, folder and file name alike.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kacdsql.mkd"
    ''' <summary>
    ''' Sent by btrSetDirectory and overwritten by btrGetDirectory only when that call returns
    ''' status 0. A failed btrGetDirectory therefore leaves the previously held directory in place.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name for btrOpen. A value that trims to nothing counts as no owner, so a name of only
    ''' blanks opens the same way as an empty one. Any other value is sent exactly as given,
    ''' untrimmed.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Holds the key values. Most keyed gets hand it to VartoKB before the call, and keyed gets,
    ''' inserts and updates hand it to KBtoVar after status 0. Step, Get Direct and Get By
    ''' Percentage calls neither read it nor refresh it.
    ''' </summary>
    Private pvKeys As New KeysStruct()
    ''' <summary>
    ''' Read only by DBtoStruct. It decides whether the 60-, 16-, 2- and 7-character text fields
    ''' come back trimmed or at their full width.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' The current record as callers see it. DBtoStruct overwrites its properties after each
    ''' successful read, and StructtoDB encodes it before each insert or update. The field
    ''' properties of BtrieveFile read and write straight through to it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. It stays Nothing until Fields_ext is assigned, and
    ''' btrInsertExtended takes its Length to size the data buffer.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' The fixed 142-byte image exchanged with Btrieve. As a Structure it lives inside this
    ''' instance. StructtoDB fills it field by field before a write, and DBtoStruct replaces it as a
    ''' whole from the returned buffer after a read.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    '---- Two new constructors to this Class were declared - one to be able to set a new data path by code, the second to be able to trim the string type fields on retrieval
    Public Sub New()
        ' Each constructor must call initi. StructtoDB writes the byte arrays by index, and
        ' marshalling needs them at their SizeConst length. The char arrays are assigned later
        ' from padded strings in StructtoDB.
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Same as the parameterless constructor, except that TrimStrings is already set, so the very
    ''' first read comes back trimmed.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Combine adds a separator only when DataPath does not already end in one, so a folder given
    ''' with or without a trailing backslash gives the same path.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        ' Only the file name of the default path is kept. For example, New("d:\data") opens
        ' d:\data\kacdsql.mkd. The DataPath property, by contrast, takes a full path.
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Combines the two constructors above: the folder from DataPath with the default file name,
    ''' plus the trim setting.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        ' This call must stay in this constructor too. Without it, an insert made before any
        ' successful read would hit a Nothing array at the first indexed write in StructtoDB.
        pvFieldsIntern.initi()
    End Sub

    '---- The fields of the current record, as properties of this Class
    Public Property CardNumber() As Decimal
        Get
            ' Returns whatever pvFields holds: the record last decoded by a successful get or
            ' step, or the value set since. A call that fails leaves it unchanged.
            CardNumber = pvFields.CardNumber
        End Get
        Set(ByVal Value As Decimal)
            ' Only the in-memory record changes here. The file sees the value when btrInsert or
            ' btrUpdate next encodes pvFields. The FieldsClass setter raises PropertyChanged only
            ' when the value differs.
            pvFields.CardNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' Encoded into a 60-character slot. When read back untrimmed, a name such as "Ann" that was
    ''' written by this class returns as "Ann" followed by 57 blanks.
    ''' </summary>
    Public Property fldcdname() As String
        Get
            fldcdname = pvFields.fldcdname
        End Get
        Set(ByVal Value As String)
            pvFields.fldcdname = Value
        End Set
    End Property
    ''' <summary>
    ''' Packed into five bytes, so nine whole digits. 123456789 is the largest magnitude that
    ''' survives a write and a read unchanged.
    ''' </summary>
    Public Property ChipGroupNumber() As Decimal
        Get
            ChipGroupNumber = pvFields.ChipGroupNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.ChipGroupNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept in one packed byte, and the read side yields a single digit. So 7 reads back as 7, but
    ''' 12 comes back as 2 after a write.
    ''' </summary>
    Public Property fldcdabbuchen() As Decimal
        Get
            fldcdabbuchen = pvFields.fldcdabbuchen
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldcdabbuchen = Value
        End Set
    End Property
    ''' <summary>
    ''' Same single-byte packing: -3 is written as 3D and read back as -3.
    ''' </summary>
    Public Property fldcdgesperrt() As Decimal
        Get
            fldcdgesperrt = pvFields.fldcdgesperrt
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldcdgesperrt = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored with exactly two decimals. A value of 5 goes out as the digits 500 and comes back as
    ''' 5.00. Further decimals are rounded away on write.
    ''' </summary>
    Public Property Balance() As Decimal
        Get
            Balance = pvFields.Balance
        End Get
        Set(ByVal Value As Decimal)
            pvFields.Balance = Value
        End Set
    End Property
    ''' <summary>
    ''' Occupies 16 characters at offsets 87 to 102. Unlike the other fields it has no indicator
    ''' byte in front, so StructtoDB sets none for it.
    ''' </summary>
    Public Property fldcdpersonalnr() As String
        Get
            fldcdpersonalnr = pvFields.fldcdpersonalnr
        End Get
        Set(ByVal Value As String)
            pvFields.fldcdpersonalnr = Value
        End Set
    End Property
    ''' <summary>
    ''' Five packed bytes give nine whole digits. No date conversion is done here, so the number
    ''' goes out and comes back exactly as it is.
    ''' </summary>
    Public Property fldcddatum() As Decimal
        Get
            fldcddatum = pvFields.fldcddatum
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldcddatum = Value
        End Set
    End Property
    ''' <summary>
    ''' Four packed bytes give seven whole digits. Any fraction is rounded away by ToString("F0") on
    ''' write.
    ''' </summary>
    Public Property Time() As Decimal
        Get
            Time = pvFields.Time
        End Get
        Set(ByVal Value As Decimal)
            pvFields.Time = Value
        End Set
    End Property
    ''' <summary>
    ''' One packed byte again, so only a single signed digit survives.
    ''' </summary>
    Public Property fldcdsaldoeingestellt() As Decimal
        Get
            fldcdsaldoeingestellt = pvFields.fldcdsaldoeingestellt
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldcdsaldoeingestellt = Value
        End Set
    End Property
    ''' <summary>
    ''' Four packed bytes give seven whole digits, the same layout as Time and ValidTo.
    ''' </summary>
    Public Property ValidFrom() As Decimal
        Get
            ValidFrom = pvFields.ValidFrom
        End Get
        Set(ByVal Value As Decimal)
            pvFields.ValidFrom = Value
        End Set
    End Property
    ''' <summary>
    ''' Same seven-digit layout as ValidFrom, stored at offsets 122 to 125.
    ''' </summary>
    Public Property ValidTo() As Decimal
        Get
            ValidTo = pvFields.ValidTo
        End Get
        Set(ByVal Value As Decimal)
            pvFields.ValidTo = Value
        End Set
    End Property
    ''' <summary>
    ''' Two packed bytes hold three digits. So 100 survives a round trip, but 1000 is written as 00
    ''' 0C and comes back as 0.
    ''' </summary>
    Public Property fldcdbonusprozent() As Decimal
        Get
            fldcdbonusprozent = pvFields.fldcdbonusprozent
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldcdbonusprozent = Value
        End Set
    End Property
    ''' <summary>
    ''' Two characters. A single letter is padded with one blank on write.
    ''' </summary>
    Public Property BonusShortName() As String
        Get
            BonusShortName = pvFields.BonusShortName
        End Get
        Set(ByVal Value As String)
            pvFields.BonusShortName = Value
        End Set
    End Property
    ''' <summary>
    ''' One packed byte, so a single signed digit.
    ''' </summary>
    Public Property fldcdexportmarketing() As Decimal
        Get
            fldcdexportmarketing = pvFields.fldcdexportmarketing
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldcdexportmarketing = Value
        End Set
    End Property
    ''' <summary>
    ''' Seven characters at offsets 135 to 141, the last slot of the record.
    ''' </summary>
    Public Property fldfiller() As String
        Get
            fldfiller = pvFields.fldfiller
        End Get
        Set(ByVal Value As String)
            pvFields.fldfiller = Value
        End Set
    End Property

    '---- Here begin the properties defined to this Class, among them a "Keys" property to handle the keys
    Public Property DataPath() As String
        Get
            ' btrOpen reads this path. A change takes effect only at the next open.
            DataPath = pvDataPath
        End Get
        Set(ByVal Value As String)
            ' The new path is used by the next btrOpen. A file already open through pvPB is not
            ' closed or reopened by this assignment.
            pvDataPath = Value
        End Set
    End Property
    Public Property Owner() As String
        Get
            Owner = pvOwnerName
        End Get
        Set(ByVal Value As String)
            ' Read only by btrOpen, so a new owner name matters only for the next open.
            pvOwnerName = Value
        End Set
    End Property
    Public Property Directory() As String
        Get
            Directory = pvDirectory
        End Get
        Set(ByVal Value As String)
            ' Read by btrSetDirectory, and replaced whenever btrGetDirectory returns status 0.
            pvDirectory = Value
        End Set
    End Property
    Public Property Keys() As KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            ' Replacing the object means later keyed calls read and refresh the new instance.
            ' References still held to the old one stop being updated.
            pvKeys = Value
        End Set
    End Property
    ''' <summary>
    ''' TrimStrings affects reading only; writing always pads to the full width.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            TrimStrings = pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property
    ''' <summary>
    ''' Fields must not be set to Nothing. The field properties and StructtoDB read through it
    ''' without a check.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            ' Returns the live FieldsClass. Code that keeps this reference sees each later read,
            ' because DBtoStruct sets properties on this same object instead of creating a new
            ' one.
            Fields = pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            ' Handlers attached to PropertyChanged of the replaced object hear nothing about later
            ' reads. Only the new object is updated from then on.
            pvFields = Value
        End Set
    End Property
    Public Property Fields_ext() As FieldsClass()
        Get
            ' Hands back the array itself, so changing its elements changes what the next
            ' btrInsertExtended sends.
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            ' The array is stored as given, without a copy. Its Length at the time of the call
            ' decides the buffer size in btrInsertExtended.
            pvFieldsExtr = Value
        End Set
    End Property
    ''' <summary>
    ''' Set only by btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As LyBtrCom.Globals.StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Set only by btrGetStat.
    ''' </summary>
    Public ReadOnly Property StatInformation() As LyBtrCom.Globals.StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property

    '---- Follows the function that decodes the Data Block returned by Btrieve - packed decimals are decoded, strings are trimmed only if configured by constructor or TrimStrings
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)

        ' PtrToStructure builds a fresh structure from the returned buffer. This replaces the
        ' arrays sized by initi, and every field below is decoded from it.
        pvFieldsIntern = PtrToStructure(pPtr1, GetType(FieldsClass_priv))

        ' Holds the decimal digits of one field as text. Each field builds it from right to left.
        Dim _pcd As System.Text.StringBuilder
        ' One half-byte value from 0 to 15. It is either inserted as text or compared with the
        ' sign value &HD.
        Dim _ptt As Int32
        ' The byte currently being split into its two halves.
        Dim _pbt As Integer
        ' Loop counter. Each field's loop maps it onto byte indexes running from the
        ' second-to-last byte down to byte 0.
        Dim _pii As Integer


        ' The capacity is only a starting size. The builder grows to hold the 19 digits this field
        ' produces.
        _pcd = New System.Text.StringBuilder(10)
        ' Decoding reverses the packing. The high half of the last byte is the last digit and the
        ' low half is the sign. The loop prepends the low digit, then the high digit, of each
        ' earlier byte, so ten bytes yield 19 digits. Example: 00 00 00 00 00 00 12 34 56 7C gives
        ' "0000000000001234567", which is 1234567. The "/" is a floating division, but And &HF0
        ' leaves a multiple of 16, so the quotient is exact.
        _ptt = CInt((pvFieldsIntern.CardNumberBytes(9) And &HF0) / 16)
        ' Insert(0, Int32) writes the decimal text of the value in front of the current content.
        ' Each new digit therefore lands to the left, and the finished text reads left to right.
        _pcd.Insert(0, _ptt)
        ' As _pii runs from 2 to 10, 10 - _pii runs from 8 down to 0. This visits every byte
        ' except the last, which holds one digit and the sign.
        For _pii = 2 To 10
            _pbt = pvFieldsIntern.CardNumberBytes(10 - _pii)
            ' The low half goes in first so that the high half, inserted after it, ends up on its
            ' left. Byte 56 gives "56", placed in front of the "7" that is already there.
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        ' Parse receives only digits, leading zeros included, and the sign is applied separately
        ' just below. A negative number is therefore stored positive first and then negated, so a
        ' PropertyChanged handler can see two changes for this one field during a single read.
        pvFields.CardNumber = System.Decimal.Parse(_pcd.ToString)
        ' The sign comes from the same last byte whose high half was the last digit.
        _ptt = (pvFieldsIntern.CardNumberBytes(9) And &HF)
        ' Only the sign half &HD makes the value negative. &HC, or any other value there, reads as
        ' positive.
        If _ptt = &HD Then pvFields.CardNumber = System.Decimal.Negate(pvFields.CardNumber)
        ' Trim removes whitespace at both ends but keeps NUL characters. Without trimming, the
        ' name comes back at its full width of 60 characters.
        If pvTrimStrings = True Then
            ' New String copies all 60 characters as they came from the record, and Trim then
            ' shortens the copy.
            pvFields.fldcdname = New String(pvFieldsIntern.CardNameChars).Trim
        Else
            ' Without trimming the padding stays, so a comparison of the name with a short literal
            ' does not match unless the literal is padded as well.
            pvFields.fldcdname = New String(pvFieldsIntern.CardNameChars)
        End If
        ' Chip group number: five bytes at offsets 72 to 76.
        _pcd = New System.Text.StringBuilder(5)
        ' Five bytes decode to nine digits without decimals.
        _ptt = CInt((pvFieldsIntern.ChipGroupNumberBytes(4) And &HF0) / 16)
        _pcd.Insert(0, _ptt)
        ' 5 - _pii runs from 3 down to 0, skipping the last byte, which was handled above.
        For _pii = 2 To 5
            _pbt = pvFieldsIntern.ChipGroupNumberBytes(5 - _pii)
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        ' Nine digits and no decimal point, parsed as a whole number.
        pvFields.ChipGroupNumber = System.Decimal.Parse(_pcd.ToString)
        _ptt = (pvFieldsIntern.ChipGroupNumberBytes(4) And &HF)
        If _ptt = &HD Then pvFields.ChipGroupNumber = System.Decimal.Negate(pvFields.ChipGroupNumber)
        ' One-byte field. The capacity is again only a starting size.
        _pcd = New System.Text.StringBuilder(1)
        ' For a one-byte field the loop "2 To 1" never runs, so only the high half is read as a
        ' single digit. Example: 5D reads as -5.
        _ptt = CInt((pvFieldsIntern.DebitBytes(0) And &HF0) / 16)
        _pcd.Insert(0, _ptt)
        For _pii = 2 To 1
            _pbt = pvFieldsIntern.DebitBytes(1 - _pii)
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        ' The text here is always a single character, so the value lies between 0 and 9 before the
        ' sign is applied.
        pvFields.fldcdabbuchen = System.Decimal.Parse(_pcd.ToString)
        ' The sign comes from the low half of that same single byte.
        _ptt = (pvFieldsIntern.DebitBytes(0) And &HF)
        If _ptt = &HD Then pvFields.fldcdabbuchen = System.Decimal.Negate(pvFields.fldcdabbuchen)
        _pcd = New System.Text.StringBuilder(1)
        ' Blocked amount: one byte at offset 80, decoded the same way as the byte before it.
        _ptt = CInt((pvFieldsIntern.BlockedAmountBytes(0) And &HF0) / 16)
        _pcd.Insert(0, _ptt)
        For _pii = 2 To 1
            _pbt = pvFieldsIntern.BlockedAmountBytes(1 - _pii)
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        ' A single digit; for example 3D becomes 3 here and then -3 below.
        pvFields.fldcdgesperrt = System.Decimal.Parse(_pcd.ToString)
        _ptt = (pvFieldsIntern.BlockedAmountBytes(0) And &HF)
        If _ptt = &HD Then pvFields.fldcdgesperrt = System.Decimal.Negate(pvFields.fldcdgesperrt)
        ' Balance: five bytes at offsets 82 to 86.
        _pcd = New System.Text.StringBuilder(5)
        _ptt = CInt((pvFieldsIntern.BalanceBytes(4) And &HF0) / 16)
        _pcd.Insert(0, _ptt)
        ' The same nine-digit walk as the chip group. The decimal point is added only after the
        ' loop.
        For _pii = 2 To 5
            _pbt = pvFieldsIntern.BalanceBytes(5 - _pii)
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        ' The five balance bytes give nine digits. The separator goes in after the seventh digit,
        ' which leaves two decimals. Example: 00 00 01 23 4C gives "000001234", then "0000012.34",
        ' which is 12.34. The separator comes from the current culture because Decimal.Parse reads
        ' with that same culture.
        pvFields.Balance = System.Decimal.Parse(_pcd.Insert(7, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        ' Negating keeps both decimals, so 12.34 with sign D becomes -12.34.
        _ptt = (pvFieldsIntern.BalanceBytes(4) And &HF)
        If _ptt = &HD Then pvFields.Balance = System.Decimal.Negate(pvFields.Balance)
        ' Personal number: 16 characters at offsets 87 to 102, handled like the name.
        If pvTrimStrings = True Then
            pvFields.fldcdpersonalnr = New String(pvFieldsIntern.PersonalNumberChars).Trim
        Else
            pvFields.fldcdpersonalnr = New String(pvFieldsIntern.PersonalNumberChars)
        End If
        ' Date field: bytes 104 to 108, nine digits, with no separator added.
        _pcd = New System.Text.StringBuilder(5)
        _ptt = CInt((pvFieldsIntern.DateBytes(4) And &HF0) / 16)
        _pcd.Insert(0, _ptt)
        For _pii = 2 To 5
            _pbt = pvFieldsIntern.DateBytes(5 - _pii)
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        pvFields.fldcddatum = System.Decimal.Parse(_pcd.ToString)
        _ptt = (pvFieldsIntern.DateBytes(4) And &HF)
        If _ptt = &HD Then pvFields.fldcddatum = System.Decimal.Negate(pvFields.fldcddatum)
        ' Time field at offsets 110 to 113.
        _pcd = New System.Text.StringBuilder(4)
        ' Four bytes decode to seven digits.
        _ptt = CInt((pvFieldsIntern.TimeBytes(3) And &HF0) / 16)
        _pcd.Insert(0, _ptt)
        ' 4 - _pii runs from 2 down to 0.
        For _pii = 2 To 4
            _pbt = pvFieldsIntern.TimeBytes(4 - _pii)
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        ' At most seven digits. For example, bytes 00 12 34 5C give "0012345", which is 12345.
        pvFields.Time = System.Decimal.Parse(_pcd.ToString)
        _ptt = (pvFieldsIntern.TimeBytes(3) And &HF)
        If _ptt = &HD Then pvFields.Time = System.Decimal.Negate(pvFields.Time)
        ' Field at offset 115: one byte, one digit.
        _pcd = New System.Text.StringBuilder(1)
        _ptt = CInt((pvFieldsIntern.BalanceSettledBytes(0) And &HF0) / 16)
        _pcd.Insert(0, _ptt)
        For _pii = 2 To 1
            _pbt = pvFieldsIntern.BalanceSettledBytes(1 - _pii)
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        pvFields.fldcdsaldoeingestellt = System.Decimal.Parse(_pcd.ToString)
        _ptt = (pvFieldsIntern.BalanceSettledBytes(0) And &HF)
        If _ptt = &HD Then pvFields.fldcdsaldoeingestellt = System.Decimal.Negate(pvFields.fldcdsaldoeingestellt)
        ' ValidFrom: bytes 117 to 120, the same seven-digit walk as Time.
        _pcd = New System.Text.StringBuilder(4)
        _ptt = CInt((pvFieldsIntern.ValidFromBytes(3) And &HF0) / 16)
        _pcd.Insert(0, _ptt)
        For _pii = 2 To 4
            _pbt = pvFieldsIntern.ValidFromBytes(4 - _pii)
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        pvFields.ValidFrom = System.Decimal.Parse(_pcd.ToString)
        _ptt = (pvFieldsIntern.ValidFromBytes(3) And &HF)
        If _ptt = &HD Then pvFields.ValidFrom = System.Decimal.Negate(pvFields.ValidFrom)
        ' ValidTo: bytes 122 to 125.
        _pcd = New System.Text.StringBuilder(4)
        _ptt = CInt((pvFieldsIntern.ValidToBytes(3) And &HF0) / 16)
        _pcd.Insert(0, _ptt)
        For _pii = 2 To 4
            _pbt = pvFieldsIntern.ValidToBytes(4 - _pii)
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        pvFields.ValidTo = System.Decimal.Parse(_pcd.ToString)
        _ptt = (pvFieldsIntern.ValidToBytes(3) And &HF)
        If _ptt = &HD Then pvFields.ValidTo = System.Decimal.Negate(pvFields.ValidTo)
        _pcd = New System.Text.StringBuilder(2)
        ' Two bytes decode to three digits.
        _ptt = CInt((pvFieldsIntern.BonusPercentBytes(1) And &HF0) / 16)
        _pcd.Insert(0, _ptt)
        ' With two bytes the loop runs exactly once, for byte 0. For example, 12 3C gives "3",
        ' then "23", then "123".
        For _pii = 2 To 2
            _pbt = pvFieldsIntern.BonusPercentBytes(2 - _pii)
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        pvFields.fldcdbonusprozent = System.Decimal.Parse(_pcd.ToString)
        _ptt = (pvFieldsIntern.BonusPercentBytes(1) And &HF)
        If _ptt = &HD Then pvFields.fldcdbonusprozent = System.Decimal.Negate(pvFields.fldcdbonusprozent)
        ' Bonus short name: two characters at offsets 130 and 131.
        If pvTrimStrings = True Then
            pvFields.BonusShortName = New String(pvFieldsIntern.BonusShortNameChars).Trim
        Else
            pvFields.BonusShortName = New String(pvFieldsIntern.BonusShortNameChars)
        End If
        ' Export marketing: one byte at offset 133.
        _pcd = New System.Text.StringBuilder(1)
        _ptt = CInt((pvFieldsIntern.ExportMarketingBytes(0) And &HF0) / 16)
        _pcd.Insert(0, _ptt)
        For _pii = 2 To 1
            _pbt = pvFieldsIntern.ExportMarketingBytes(1 - _pii)
            _ptt = (_pbt And &HF)
            _pcd.Insert(0, _ptt)
            _ptt = CInt((_pbt And &HF0) / 16)
            _pcd.Insert(0, _ptt)
        Next
        pvFields.fldcdexportmarketing = System.Decimal.Parse(_pcd.ToString)
        _ptt = (pvFieldsIntern.ExportMarketingBytes(0) And &HF)
        If _ptt = &HD Then pvFields.fldcdexportmarketing = System.Decimal.Negate(pvFields.fldcdexportmarketing)
        ' Filler: the last seven characters of the record, 135 to 141.
        If pvTrimStrings = True Then
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If
    End Sub

    '---- This function encodes the Data Block as to be sent - decimals are packed two digits per byte, with the positive sign (xC) or the negative sign (xD) in the low half of the last byte, strings are padded with blanks to the length given acc. to the file definition
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        ' The value as text. The strip loop later reduces it to digits only.
        Dim _str As String
        ' Sign half for the last byte, either &HC or &HD.
        Dim _sgn As Int32
        ' Index of the next byte to fill, moving leftwards. A value below 0 means the field is
        ' full.
        Dim _bl8 As Int32
        ' Digit for the low half of the byte being built.
        Dim _low As Int32
        ' Digit for the high half. For the last byte it is the only digit, next to the sign.
        Dim _hgh As Int32
        ' Index into _str of the low digit for the next byte. Before that it serves as the counter
        ' of the strip loop.
        Dim _cnt As Int32

        ' Packing works from the right. The last digit goes into the high half of the last byte,
        ' with the sign in the low half. Pairs of digits then fill the bytes before it, and any
        ' bytes left over are set to zero. Example: 1234567 becomes 00 00 00 00 00 00 12 34 56 7C.
        _str = pvFields.CardNumber.ToString("F0")
        ' The sign is taken before the loop below strips the minus. If the two steps were swapped,
        ' every value would be written as positive.
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        ' The loop walks backwards so that Remove only shifts characters that have already been
        ' checked.
        For _cnt = _str.Length - 1 To 0 Step -1
            ' After the loop only digits remain, so "-1234567" turns into "1234567". ToString
            ' always yields at least one digit, so _str is never empty afterwards, and zero packs
            ' as a single 0C in the last byte.
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        ' _bl8 starts at the second-to-last byte, and the loop runs down to byte 0. The ten bytes
        ' hold 1 + 9*2 = 19 digits, as many as reading returns.
        _bl8 = 8
        ' The last character of _str supplies the digit that shares the final byte with the sign.
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        ' Multiplying by 16 puts the digit in the high half, and adding &HC or &HD fills the low
        ' half. So 7 and &HC give &H7C.
        pvFieldsIntern.CardNumberBytes(9) = _sgn + (_hgh * 16)
        ' _cnt points at the digit just left of the last one. That digit becomes the low half of
        ' the byte before.
        _cnt = _str.Length - 2
        ' Each pass puts _str(_cnt) in the low half and the digit before it in the high half, then
        ' steps two digits left and one byte left.
        Do While _cnt > 0 And _bl8 >= 0
            ' Trace for "1234567": the passes write 56, 34 and 12 into bytes 8, 7 and 6. They
            ' leave _cnt at -1 and _bl8 at 5, so the step below is skipped.
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.CardNumberBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        ' An odd digit left over goes alone into the low half of the next byte, with a zero high
        ' half.
        If _cnt >= 0 And _bl8 >= 0 Then
            ' Reached only for an even digit count. "123456" packs 45 and 23 in the loop and stops
            ' with _cnt at 0, so the lone "1" goes in here as 01.
            pvFieldsIntern.CardNumberBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        ' Bytes not reached by digits are cleared. This keeps leftovers from an earlier record in
        ' pvFieldsIntern out of the new value.
        Do While _bl8 >= 0
            ' Clears from _bl8 down to byte 0. For "1234567" this clears bytes 5 to 0.
            pvFieldsIntern.CardNumberBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' Every write sets the indicator byte before a field to 0. Reading ignores these bytes, so
        ' a record read and written back always carries 0 here.
        pvFieldsIntern.z_010_cdname_nullable = 0
        ' PadRight fills but never shortens. A name longer than 60 characters gives an array that
        ' no longer matches the 60-char slot.
        pvFieldsIntern.CardNameChars = pvFields.fldcdname.PadRight(60).ToCharArray
        ' Indicator at offset 71, just before the chip group bytes.
        pvFieldsIntern.z_071_cdchipgrnr_nullable = 0
        ' The chip group uses the same packing, into five bytes whose last has index 4.
        _str = pvFields.ChipGroupNumber.ToString("F0")
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        For _cnt = _str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        ' Five bytes hold 1 + 4*2 = 9 digits, as many as reading returns.
        _bl8 = 3
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        ' Index 4 is the last of the five bytes, so it takes the sign.
        pvFieldsIntern.ChipGroupNumberBytes(4) = _sgn + (_hgh * 16)
        _cnt = _str.Length - 2
        Do While _cnt > 0 And _bl8 >= 0
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.ChipGroupNumberBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        If _cnt >= 0 And _bl8 >= 0 Then
            pvFieldsIntern.ChipGroupNumberBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        Do While _bl8 >= 0
            pvFieldsIntern.ChipGroupNumberBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' Indicator at offset 77, in front of the one-byte field at 78.
        pvFieldsIntern.z_077_cdabbuchen_nullable = 0
        _str = pvFields.fldcdabbuchen.ToString("F0")
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        For _cnt = _str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        ' In a one-byte field _bl8 starts below zero, so only the last digit goes in beside the
        ' sign. Only values from -9 to 9 fit; of a longer value only the last digit is kept.
        _bl8 = -1
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        ' The only byte of the field takes the last digit and the sign. The pair loop below never
        ' runs, because _bl8 is already -1.
        pvFieldsIntern.DebitBytes(0) = _sgn + (_hgh * 16)
        _cnt = _str.Length - 2
        Do While _cnt > 0 And _bl8 >= 0
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.DebitBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        If _cnt >= 0 And _bl8 >= 0 Then
            pvFieldsIntern.DebitBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        Do While _bl8 >= 0
            pvFieldsIntern.DebitBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' Indicator at offset 79, in front of the blocked-amount byte at 80.
        pvFieldsIntern.z_079_cdgesperrt_nullable = 0
        _str = pvFields.fldcdgesperrt.ToString("F0")
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        For _cnt = _str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        ' One-byte field: of a value outside -9 to 9 only the last digit is kept.
        _bl8 = -1
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        ' With this packing, -7 ends up as 7D and 0 as 0C.
        pvFieldsIntern.BlockedAmountBytes(0) = _sgn + (_hgh * 16)
        _cnt = _str.Length - 2
        Do While _cnt > 0 And _bl8 >= 0
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.BlockedAmountBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        If _cnt >= 0 And _bl8 >= 0 Then
            pvFieldsIntern.BlockedAmountBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        Do While _bl8 >= 0
            pvFieldsIntern.BlockedAmountBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' Indicator at offset 81. The balance bytes at 82 to 86 and the personal number at 87 to
        ' 102 follow with no other indicator between them.
        pvFieldsIntern.z_081_cdsaldo_nullable = 0
        ' "F2" rounds to two decimals, and the strip loop removes the separator. So 12.34 is
        ' packed as the digits 1234. With nine digits on write the balance can reach 9999999.99 in
        ' either sign.
        _str = pvFields.Balance.ToString("F2")
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        For _cnt = _str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        _bl8 = 3
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        pvFieldsIntern.BalanceBytes(4) = _sgn + (_hgh * 16)
        _cnt = _str.Length - 2
        ' When there are more digits than bytes, the loop stops at _bl8 -1 and drops the leading
        ' digits with no error. For example, 12345678.90 packs as 23 45 67 89 0C and reads back as
        ' 2345678.90.
        Do While _cnt > 0 And _bl8 >= 0
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.BalanceBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        If _cnt >= 0 And _bl8 >= 0 Then
            pvFieldsIntern.BalanceBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        Do While _bl8 >= 0
            pvFieldsIntern.BalanceBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' The same fixed width applies here: at most 16 characters.
        pvFieldsIntern.PersonalNumberChars = pvFields.fldcdpersonalnr.PadRight(16).ToCharArray
        ' Indicator at offset 103, before the date bytes at 104 to 108.
        pvFieldsIntern.z_103_cddatum_nullable = 0
        _str = pvFields.fldcddatum.ToString("F0")
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        For _cnt = _str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        ' Also 9 digits on write.
        _bl8 = 3
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        pvFieldsIntern.DateBytes(4) = _sgn + (_hgh * 16)
        _cnt = _str.Length - 2
        Do While _cnt > 0 And _bl8 >= 0
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.DateBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        If _cnt >= 0 And _bl8 >= 0 Then
            pvFieldsIntern.DateBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        Do While _bl8 >= 0
            pvFieldsIntern.DateBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' Indicator at offset 109, before the four time bytes.
        pvFieldsIntern.z_109_cduhrz_nullable = 0
        _str = pvFields.Time.ToString("F0")
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        For _cnt = _str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        ' Four bytes hold 1 + 3*2 = 7 digits, as many as reading returns.
        _bl8 = 2
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        ' Index 3 is the last of the four time bytes.
        pvFieldsIntern.TimeBytes(3) = _sgn + (_hgh * 16)
        _cnt = _str.Length - 2
        Do While _cnt > 0 And _bl8 >= 0
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.TimeBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        If _cnt >= 0 And _bl8 >= 0 Then
            pvFieldsIntern.TimeBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        Do While _bl8 >= 0
            pvFieldsIntern.TimeBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' Indicator at offset 114, before the one-byte field at 115.
        pvFieldsIntern.z_114_cdsaldoeingestellt_nullable = 0
        _str = pvFields.fldcdsaldoeingestellt.ToString("F0")
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        For _cnt = _str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        ' One-byte field: of a value outside -9 to 9 only the last digit is kept.
        _bl8 = -1
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        pvFieldsIntern.BalanceSettledBytes(0) = _sgn + (_hgh * 16)
        _cnt = _str.Length - 2
        Do While _cnt > 0 And _bl8 >= 0
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.BalanceSettledBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        If _cnt >= 0 And _bl8 >= 0 Then
            pvFieldsIntern.BalanceSettledBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        Do While _bl8 >= 0
            pvFieldsIntern.BalanceSettledBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' Indicator at offset 116, before ValidFrom at 117 to 120.
        pvFieldsIntern.z_116_cdgueltigdatv_nullable = 0
        _str = pvFields.ValidFrom.ToString("F0")
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        For _cnt = _str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        ' Also 7 digits on write.
        _bl8 = 2
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        pvFieldsIntern.ValidFromBytes(3) = _sgn + (_hgh * 16)
        _cnt = _str.Length - 2
        Do While _cnt > 0 And _bl8 >= 0
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.ValidFromBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        If _cnt >= 0 And _bl8 >= 0 Then
            pvFieldsIntern.ValidFromBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        Do While _bl8 >= 0
            pvFieldsIntern.ValidFromBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' Indicator at offset 121, before ValidTo at 122 to 125.
        pvFieldsIntern.z_121_cdgueltigdatb_nullable = 0
        _str = pvFields.ValidTo.ToString("F0")
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        For _cnt = _str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        ' Also 7 digits on write.
        _bl8 = 2
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        pvFieldsIntern.ValidToBytes(3) = _sgn + (_hgh * 16)
        _cnt = _str.Length - 2
        Do While _cnt > 0 And _bl8 >= 0
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.ValidToBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        If _cnt >= 0 And _bl8 >= 0 Then
            pvFieldsIntern.ValidToBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        Do While _bl8 >= 0
            pvFieldsIntern.ValidToBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' Indicator at offset 126, before the two bonus bytes at 127 and 128.
        pvFieldsIntern.z_126_cdbonusprozent_nullable = 0
        _str = pvFields.fldcdbonusprozent.ToString("F0")
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        For _cnt = _str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        ' Two bytes take the last digit beside the sign plus a pair in byte 0, so up to 999 is
        ' written, as many digits as reading returns.
        _bl8 = 0
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        ' For example, 25 packs as 02 5C. This line writes 5C, and the leftover "2" then goes
        ' alone into byte 0.
        pvFieldsIntern.BonusPercentBytes(1) = _sgn + (_hgh * 16)
        _cnt = _str.Length - 2
        Do While _cnt > 0 And _bl8 >= 0
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.BonusPercentBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        If _cnt >= 0 And _bl8 >= 0 Then
            pvFieldsIntern.BonusPercentBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        Do While _bl8 >= 0
            pvFieldsIntern.BonusPercentBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' Indicator at offset 129, before the two characters at 130 and 131.
        pvFieldsIntern.z_129_cdbonuszakurz_nullable = 0
        ' At most 2 characters.
        pvFieldsIntern.BonusShortNameChars = pvFields.BonusShortName.PadRight(2).ToCharArray
        ' Indicator at offset 132, before the single byte at 133.
        pvFieldsIntern.z_132_cdexportmarketing_nullable = 0
        _str = pvFields.fldcdexportmarketing.ToString("F0")
        If (_str(0) = "-") Then _sgn = &HD Else _sgn = &HC
        For _cnt = _str.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_str(_cnt)) Then _str = _str.Remove(_cnt, 1)
        Next
        ' One-byte field: of a value outside -9 to 9 only the last digit is kept.
        _bl8 = -1
        _hgh = Cmmn_ChrToInt(_str(_str.Length - 1))
        pvFieldsIntern.ExportMarketingBytes(0) = _sgn + (_hgh * 16)
        _cnt = _str.Length - 2
        Do While _cnt > 0 And _bl8 >= 0
            _low = Cmmn_ChrToInt(_str(_cnt))
            _hgh = Cmmn_ChrToInt(_str(_cnt - 1))
            pvFieldsIntern.ExportMarketingBytes(_bl8) = _low + (_hgh * 16)
            _bl8 -= 1
            _cnt -= 2
        Loop
        If _cnt >= 0 And _bl8 >= 0 Then
            pvFieldsIntern.ExportMarketingBytes(_bl8) = Cmmn_ChrToInt(_str(_cnt))
            _bl8 -= 1
        End If
        _bl8 = _bl8
        Do While _bl8 >= 0
            pvFieldsIntern.ExportMarketingBytes(_bl8) = 0
            _bl8 -= 1
        Loop
        ' Indicator at offset 134, before the seven filler characters that end the record at 141.
        pvFieldsIntern.z_134_filler_nullable = 0
        ' At most 7 characters.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(7).ToCharArray
        ' Marshals the whole structure into the 142 bytes at pPtr2. CharSet.Ansi sends each Char
        ' as one byte, which is how 60 characters fill 60 bytes.
        StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub

    '---- Btrieve-Operations according to the Op.-No. for the operations - when inserting or updating, the data are encoded before calling BTRCALLID/BTRCALL; after getting a record it's decoded into the fields. The overloads taking a ClientId (byte()) use BTRCALLID rather than BTRCALL
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
        ' The path handed to Open, with one character appended.
        Dim _pfn As String
        ' Unmanaged copy of _pfn, passed as the key buffer.
        Dim _pnm As IntPtr
        ' Length of the owner buffer, 0 when no owner is given.
        Dim _nln As Int16
        ' Number of bytes allocated for the path.
        Dim _cnn As Int16
        Dim _pvPtr2 As IntPtr
        ' The path gets one character appended. _cnn counts one further byte.
        _pfn = pvDataPath & Cmmn_GetChar(&H20)
        ' For example, a path of 20 bytes gives a _pfn of 21 bytes and a _cnn of 22. Bytes 0 to 20
        ' are copied, and byte 20 is then set to zero.
        _cnn = (System.Text.Encoding.Default.GetByteCount(_pfn) + 1)
        _pnm = AllocHGlobal(_cnn)
        ' An empty or blank owner passes no buffer and length 0. The owner buffer is freed below
        ' only when it was allocated.
        If pvOwnerName.Trim.Length = 0 Then
            _nln = 0
            _pvPtr2 = IntPtr.Zero
        Else
            ' For example, "abc" gives an _nln of 4: three bytes are copied, then a zero is
            ' written at index 3.
            _nln = (pvOwnerName.Length + 1)
            _pvPtr2 = AllocHGlobal(_nln)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, _pvPtr2, _nln - 1)
            Cmmn_WriteByte(_pvPtr2, _nln - 1, 0)
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(_pfn), 0, _pnm, _cnn - 1)
        ' The zero goes at offset _cnn-2, the position of the appended character, not at the last
        ' allocated byte.
        Cmmn_WriteByte(_pnm, _cnn - 2, 0)
        ' For Open, the path travels in the key buffer, the owner name in the data buffer, and the
        ' open mode in the key number argument.
        btrOpen = BTRCALLID(0, pvPB, _pvPtr2, _nln, _pnm, 255, Mode, ClientId)
        ' The owner buffer exists only when _nln is above 0, which matches the branch that
        ' allocated it.
        If _nln > 0 Then FreeHGlobal(_pvPtr2)
        ' Freed once the call returns, so the path memory is not kept beyond the call.
        FreeHGlobal(_pnm)
    End Function
    ''' <summary>
    ''' The same steps as the overload above, but through BTRCALL, which takes no client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim _pfn As String
        Dim _pnm As IntPtr
        Dim _nln As Int16
        Dim _cnn As Int16
        Dim _pvPtr2 As IntPtr
        _pfn = pvDataPath & Cmmn_GetChar(&H20)
        _cnn = (System.Text.Encoding.Default.GetByteCount(_pfn) + 1)
        _pnm = AllocHGlobal(_cnn)
        If pvOwnerName.Trim.Length = 0 Then
            _nln = 0
            _pvPtr2 = IntPtr.Zero
        Else
            _nln = (pvOwnerName.Length + 1)
            _pvPtr2 = AllocHGlobal(_nln)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, _pvPtr2, _nln - 1)
            Cmmn_WriteByte(_pvPtr2, _nln - 1, 0)
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(_pfn), 0, _pnm, _cnn - 1)
        Cmmn_WriteByte(_pnm, _cnn - 2, 0)
        btrOpen = BTRCALL(0, pvPB, _pvPtr2, _nln, _pnm, 255, Mode)
        If _nln > 0 Then FreeHGlobal(_pvPtr2)
        FreeHGlobal(_pnm)
    End Function
    ''' <summary>
    ''' _pvPtr2 is never assigned, so it is IntPtr.Zero. Close sends no data and no key.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        Dim _pvPtr2 As IntPtr
        ' pvPB must be the block filled by btrOpen on this same instance. Afterwards a new btrOpen
        ' is needed before further calls on the file.
        btrClose = BTRCALLID(1, pvPB, _pvPtr2, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' BTRCALL counterpart of the close above.
    ''' </summary>
    Public Overridable Function btrClose() As Int16
        Dim _pvPtr2 As IntPtr
        btrClose = BTRCALL(1, pvPB, _pvPtr2, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Insert writes a new record built from the current Fields. The call needs Key_nr because the
    ''' returned key buffer belongs to that key.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        ' 142 matches Size:=142 of FieldsClass_priv and the sum of its fields, so the two must
        ' change together.
        _pdl = (142)
        ' Allocated before the Try, so if this allocation throws there is nothing yet to free.
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        Try
            ' Inside the Try. If this allocation throws, _pvPtr3 is still IntPtr.Zero, and
            ' FreeHGlobal does nothing for IntPtr.Zero.
            _pvPtr3 = AllocHGlobal(pbKBL)
            ' The current Fields are encoded into the data buffer before the call. String fields must
            ' not be Nothing at this point, because StructtoDB pads them.
            StructtoDB(_pvPtr2)
            btrInsert = BTRCALLID(2, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
            ' The returned key is copied back only on success and only for a real key. With
            ' NoCurrencyChange (-1), Keys keeps its earlier value.
            If (Key_nr >= 0 AndAlso btrInsert = 0) Then KBtoVar(_pvPtr3, Key_nr)
        Finally
            ' The Finally frees both buffers even when StructtoDB throws, for example on a Nothing
            ' string.
            FreeHGlobal(_pvPtr3)
            FreeHGlobal(_pvPtr2)
        End Try
    End Function
    ''' <summary>
    ''' BTRCALL counterpart of the insert above.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        Try
            _pvPtr3 = AllocHGlobal(pbKBL)
            StructtoDB(_pvPtr2)
            btrInsert = BTRCALL(2, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
            If (Key_nr >= 0 AndAlso btrInsert = 0) Then KBtoVar(_pvPtr3, Key_nr)
        Finally
            FreeHGlobal(_pvPtr3)
            FreeHGlobal(_pvPtr2)
        End Try
    End Function
    ''' <summary>
    ''' Update rewrites the record the position block is on, so a successful get or step on this
    ''' instance must come first. The new content is the full encoded Fields, not only the
    ''' properties that changed.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        Try
            _pvPtr3 = AllocHGlobal(pbKBL)
            StructtoDB(_pvPtr2)
            btrUpdate = BTRCALLID(3, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
            If (Key_nr >= 0 AndAlso btrUpdate = 0) Then KBtoVar(_pvPtr3, Key_nr)
        Finally
            FreeHGlobal(_pvPtr3)
            FreeHGlobal(_pvPtr2)
        End Try
    End Function
    ''' <summary>
    ''' BTRCALL counterpart of the update above.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        Try
            _pvPtr3 = AllocHGlobal(pbKBL)
            StructtoDB(_pvPtr2)
            btrUpdate = BTRCALL(3, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
            If (Key_nr >= 0 AndAlso btrUpdate = 0) Then KBtoVar(_pvPtr3, Key_nr)
        Finally
            FreeHGlobal(_pvPtr3)
            FreeHGlobal(_pvPtr2)
        End Try
    End Function
    ''' <summary>
    ''' Delete removes the record the position block currently points at. No data or key is sent,
    ''' and Fields keeps the values of the deleted record.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        Dim _pvPtr2 As IntPtr
        btrDelete = BTRCALLID(4, pvPB, _pvPtr2, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' BTRCALL counterpart of the delete above.
    ''' </summary>
    Public Overridable Function btrDelete() As Int16
        Dim _pvPtr2 As IntPtr
        btrDelete = BTRCALL(4, pvPB, _pvPtr2, 0, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Uses NoRecordLock, so the plain operation code 5 is sent.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Full form: key, lock and client id. The shorter overloads above end here.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        ' The data buffer receives the record. Its 142 bytes match the image that DBtoStruct
        ' reads.
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        ' VartoKB fills this buffer on the next line, and the same buffer then receives the key
        ' that was found.
        _pvPtr3 = AllocHGlobal(pbKBL)
        ' The key value to search for is taken from Keys before the call.
        VartoKB(_pvPtr3, Key_nr)
        ' The lock bias is added to the operation code. For example, Single_No_Wait_Record_Lock
        ' (200) turns Get Equal (5) into 205.
        btrGetEqual = BTRCALLID(Lock_Bias + 5, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        ' Fields and Keys change only on status 0. On any other status they still hold the
        ' previous record, so callers must check the returned value.
        If btrGetEqual = 0 Then
            ' Decoding comes first and the key second. Both read buffers that are freed only
            ' afterwards.
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        ' The buffers are freed whatever the status is.
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of the full Get Equal.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetEqual = BTRCALL(Lock_Bias + 5, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrGetEqual = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' Get Next, 6 plus the lock, continues from the position block. The key buffer is rebuilt from
    ''' Keys, which the previous successful keyed call on this instance refreshed. Changing Keys
    ''' between that call and this one therefore changes the key sent.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        ' With Multiple_Wait_Record_Lock this code becomes 306.
        btrGetNext = BTRCALLID(Lock_Bias + 6, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        If btrGetNext = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of the Get Next above.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetNext = BTRCALL(Lock_Bias + 6, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrGetNext = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' KeyBuffer is allocated and filled from Keys only when it arrives as IntPtr.Zero. After that,
    ''' each call reuses whatever Btrieve left in it, and Keys is neither read nor updated. The
    ''' buffer is never freed here, so the caller owns it and must release it with FreeHGlobal.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        ' An IntPtr.Zero argument starts a new sequence: the buffer is allocated and seeded from
        ' Keys once, and the caller keeps it for the calls that follow.
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = BTRCALLID(Lock_Bias + 6, pvPB, _pvPtr2, _pdl, KeyBuffer, pbKBL, Key_nr, ClientId)
            ' Keys is not refreshed in either branch; the current key stays in KeyBuffer.
            If btrGetNext = 0 Then DBtoStruct(_pvPtr2, _pdl)
        Else
            ' A buffer passed back in from an earlier call is reused exactly as Btrieve left it,
            ' without reading Keys.
            btrGetNext = BTRCALLID(Lock_Bias + 6, pvPB, _pvPtr2, _pdl, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetNext = 0 Then DBtoStruct(_pvPtr2, _pdl)
        End If
        ' Only the data buffer is freed here; KeyBuffer goes back to the caller through ByRef.
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of the KeyBuffer overload above.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetNext = BTRCALL(Lock_Bias + 6, pvPB, _pvPtr2, _pdl, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then DBtoStruct(_pvPtr2, _pdl)
        Else
            btrGetNext = BTRCALL(Lock_Bias + 6, pvPB, _pvPtr2, _pdl, KeyBuffer, pbKBL, Key_nr)
            If btrGetNext = 0 Then DBtoStruct(_pvPtr2, _pdl)
        End If
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Previous, 7 plus the lock. Otherwise it follows the same flow as Get Next, including
    ''' rebuilding the key buffer from Keys.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetPrevious = BTRCALLID(Lock_Bias + 7, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        If btrGetPrevious = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of the Get Previous above.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetPrevious = BTRCALL(Lock_Bias + 7, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrGetPrevious = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same KeyBuffer ownership as the btrGetNext overload that takes a KeyBuffer: it is allocated
    ''' only when Zero, Keys is skipped, and the caller frees it.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = BTRCALLID(Lock_Bias + 7, pvPB, _pvPtr2, _pdl, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then DBtoStruct(_pvPtr2, _pdl)
        Else
            btrGetPrevious = BTRCALLID(Lock_Bias + 7, pvPB, _pvPtr2, _pdl, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then DBtoStruct(_pvPtr2, _pdl)
        End If
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of the KeyBuffer Get Previous.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = BTRCALL(Lock_Bias + 7, pvPB, _pvPtr2, _pdl, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then DBtoStruct(_pvPtr2, _pdl)
        Else
            btrGetPrevious = BTRCALL(Lock_Bias + 7, pvPB, _pvPtr2, _pdl, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then DBtoStruct(_pvPtr2, _pdl)
        End If
        FreeHGlobal(_pvPtr2)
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
    ''' Get Greater, 8 plus the lock, returns the first record whose key lies strictly above the
    ''' value taken from Keys. With 100 in key0, a card number of 100 is passed over.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetGreater = BTRCALLID(Lock_Bias + 8, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        If btrGetGreater = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Get Greater.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetGreater = BTRCALL(Lock_Bias + 8, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrGetGreater = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Greater Or Equal, 9 plus the lock. Here a card number equal to the value in Keys
    ''' qualifies.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetGreaterThanOrEqual = BTRCALLID(Lock_Bias + 9, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Get Greater Or Equal.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetGreaterThanOrEqual = BTRCALL(Lock_Bias + 9, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Less Than, 10 plus the lock, looks for the nearest key strictly below the value from
    ''' Keys.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetLessThan = BTRCALLID(Lock_Bias + 10, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        If btrGetLessThan = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Get Less Than.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetLessThan = BTRCALL(Lock_Bias + 10, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrGetLessThan = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Less Than Or Equal, 11 plus the lock. An equal key qualifies.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetLessThanOrEqual = BTRCALLID(Lock_Bias + 11, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Get Less Than Or Equal.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrGetLessThanOrEqual = BTRCALL(Lock_Bias + 11, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get First, 12 plus the lock, for the lowest key of Key_nr. Keys is refreshed from the key
    ''' found.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        ' Get First sends no key value. The key buffer only receives the key of the record found.
        btrGetFirst = BTRCALLID(Lock_Bias + 12, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        If btrGetFirst = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Get First.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        btrGetFirst = BTRCALL(Lock_Bias + 12, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrGetFirst = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Last, 13 plus the lock. The key buffer starts unfilled and only receives the last key.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        btrGetLast = BTRCALLID(Lock_Bias + 13, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        If btrGetLast = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Get Last.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        btrGetLast = BTRCALL(Lock_Bias + 13, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrGetLast = 0 Then
            DBtoStruct(_pvPtr2, _pdl)
            KBtoVar(_pvPtr3, Key_nr)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' Only a BTRCALL form exists; there is no overload that takes a client id.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim _pdl As Int16
        Dim _pnm As IntPtr
        Dim _pvPtr2 As IntPtr
        ' The stat data arrives in the usual 142-byte buffer, and only its first 10 bytes are read
        ' below.
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        ' Receives whatever the stat call places in the key buffer. Nothing reads it before it is
        ' freed.
        _pnm = AllocHGlobal(pbKBL)
        btrGetStat = BTRCALL(15, pvPB, _pvPtr2, _pdl, _pnm, pbKBL, (-1))
        If btrGetStat = 0 Then
            ' The stat buffer is read at fixed offsets: record length (Int16) at 0, page size at
            ' 2, number of indexes at 4, file version at 5, record count (Int32) at 6.
            ' StatInformation changes only on status 0.
            pvStatInfo.RecordLength = Cmmn_ReadInt16(_pvPtr2, 0)
        End If
        ' Each assignment repeats the status test, so any failure leaves all five values as they
        ' were.
        If btrGetStat = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(_pvPtr2, 2)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(_pvPtr2, 4)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(_pvPtr2, 5)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(_pvPtr2, 6)
        End If
        FreeHGlobal(_pnm)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' Set Directory passes Nothing as the position block, so it does not depend on an earlier
    ''' btrOpen.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        Dim pPtr As System.IntPtr
        ' The directory is sent with a terminating zero. An empty Directory sends only the zero.
        pPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        ' The byte count comes three times from the same string and encoding, so the allocation,
        ' the copy and the zero offset agree. For example, a 4-byte directory gets 5 bytes: 4
        ' copied and a zero at index 4.
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pPtr, (0), (0), ClientId)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr)
    End Function
    ''' <summary>
    ''' BTRCALL form of Set Directory.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim pPtr As System.IntPtr
        pPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        btrSetDirectory = BTRCALL(17, Nothing, IntPtr.Zero, 0, pPtr, (0), (0))
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr)
    End Function
    ''' <summary>
    ''' Get Directory, operation 18. Disk_Drive_nr goes in as the key number, and no position block
    ''' is used.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
        Dim pPtr As System.IntPtr
        ' 255 bytes for the returned directory, which is read up to its first zero.
        pPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The drive number travels as the key number, and the result comes back in the key buffer.
        btrGetDirectory = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pPtr, pbKBL, Disk_Drive_nr, ClientId)
        If btrGetDirectory = 0 Then
            ' The string is read up to its first zero byte. Directory changes only on status 0.
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pPtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr)
    End Function
    ''' <summary>
    ''' BTRCALL form of Get Directory.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim pPtr As System.IntPtr
        pPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        btrGetDirectory = BTRCALL(18, Nothing, IntPtr.Zero, 0, pPtr, pbKBL, Disk_Drive_nr)
        If btrGetDirectory = 0 Then
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pPtr)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pPtr)
    End Function
    ''' <summary>
    ''' Get Position, operation 22. The position lands in the memory Position points at, while the
    ''' function value carries the status.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As System.IntPtr, ByVal ClientId() As Byte) As Int16
        ' Position must point to 4 bytes of memory owned by the caller, which receive the record's
        ' position.
        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' BTRCALL form of Get Position.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As System.IntPtr) As Int16
        btrGetPosition = BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As System.IntPtr, ByVal ClientId() As Byte) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As System.IntPtr) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Direct, 23 plus the lock. Position must point at 4 readable bytes, such as those filled
    ''' by btrGetPosition.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As System.IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        ' Get Direct takes the 4-byte position at the start of the data buffer, and the same
        ' buffer then receives the record.
        Cmmn_WriteInt32(_pvPtr2, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = BTRCALLID(Lock_Bias + 23, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        ' Only Fields is refreshed. Keys is not, even though a key buffer is passed.
        If btrGetDirectRecord = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Get Direct.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As System.IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(_pvPtr2, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = BTRCALL(Lock_Bias + 23, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrGetDirectRecord = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Step Next, 24 plus the lock. No key buffer is allocated, and the key length sent is 0.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        ' Step operations move in physical order without a key. Only Fields change; Keys stays as
        ' it was.
        btrStepNext = BTRCALLID(Lock_Bias + 24, pvPB, _pvPtr2, _pdl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepNext = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Step Next.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        btrStepNext = BTRCALL(Lock_Bias + 24, pvPB, _pvPtr2, _pdl, IntPtr.Zero, 0, 0)
        If btrStepNext = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' Unlock, operation 27. No key buffer is passed.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        ' A position is sent, with length 4, only when one is given. The Unlock value travels as
        ' the key number.
        If (Position = Nothing OrElse Position = IntPtr.Zero) Then
            _pdl = (0)
        Else
            _pdl = (4)
        End If
        ' Position doubles as the data buffer. With no position, the data length sent is 0.
        btrUnlock = BTRCALLID(27, pvPB, Position, _pdl, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As System.IntPtr) As Int16
        Dim _pdl As Int16
        ' For an IntPtr, Nothing converts to IntPtr.Zero, so both tests pick out the same case: no
        ' position given.
        If (Position = Nothing OrElse Position = IntPtr.Zero) Then
            _pdl = (0)
        Else
            _pdl = (4)
        End If
        btrUnlock = BTRCALL(27, pvPB, Position, _pdl, IntPtr.Zero, 0, UnlockKey)
    End Function
    ''' <summary>
    ''' Clear Owner, operation 30, with no buffers. It acts on the file behind pvPB.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        btrClearOwner = BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Int16
        btrClearOwner = BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Step First, 33 plus the lock. It fills Fields from the first record in physical order.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        btrStepFirst = BTRCALLID(Lock_Bias + 33, pvPB, _pvPtr2, _pdl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepFirst = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Step First.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        btrStepFirst = BTRCALL(Lock_Bias + 33, pvPB, _pvPtr2, _pdl, IntPtr.Zero, 0, 0)
        If btrStepFirst = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Step Last, 34 plus the lock.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        btrStepLast = BTRCALLID(Lock_Bias + 34, pvPB, _pvPtr2, _pdl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepLast = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Step Last.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        btrStepLast = BTRCALL(Lock_Bias + 34, pvPB, _pvPtr2, _pdl, IntPtr.Zero, 0, 0)
        If btrStepLast = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Step Previous, 35 plus the lock. Like Step Next, it leaves Keys alone.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        btrStepPrevious = BTRCALLID(Lock_Bias + 35, pvPB, _pvPtr2, _pdl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepPrevious = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Step Previous.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        btrStepPrevious = BTRCALL(Lock_Bias + 35, pvPB, _pvPtr2, _pdl, IntPtr.Zero, 0, 0)
        If btrStepPrevious = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' Insert Extended, operation 40. No lock bias is added.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        ' Each record takes a 2-byte length plus 142 data bytes, which is 144, and 2 more bytes
        ' hold the count. For example, 3 records need 434 bytes. Int16 allows at most 227 records
        ' (32690 bytes); 228 would need 32834. pvFieldsExtr must be set beforehand.
        _pdl = (144 * pvFieldsExtr.Length + 2)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        ' VartoDB_ext fills the buffer from pvFieldsExtr before the call.
        VartoDB_ext(_pvPtr2)
        btrInsertExtended = BTRCALLID(40, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        ' As with btrInsert, NoCurrencyChange skips the key copy.
        If (Key_nr >= 0 AndAlso btrInsertExtended = 0) Then KBtoVar(_pvPtr3, Key_nr)
        ' The count is read from the first two bytes whatever the returned status.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(_pvPtr2, 0)
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Insert Extended.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (144 * pvFieldsExtr.Length + 2)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoDB_ext(_pvPtr2)
        btrInsertExtended = BTRCALL(40, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If (Key_nr >= 0 AndAlso btrInsertExtended = 0) Then KBtoVar(_pvPtr3, Key_nr)
        pvStatExt.AmountInserted = Cmmn_ReadInt16(_pvPtr2, 0)
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get By Percentage, 44 plus the lock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        ' The percentage goes into the first two bytes of the data buffer, which then receives the
        ' record.
        Cmmn_WriteInt16(_pvPtr2, 0, Percentage)
        btrGetByPercentage = BTRCALLID(Lock_Bias + 44, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        ' Only Fields is refreshed. Keys keeps its earlier value.
        If btrGetByPercentage = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Get By Percentage.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (142)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(_pvPtr2, 0, Percentage)
        btrGetByPercentage = BTRCALL(Lock_Bias + 44, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrGetByPercentage = 0 Then DBtoStruct(_pvPtr2, _pdl)
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' Find Percentage, operation 45, with no lock bias.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        ' Only 4 data bytes are needed, and the result comes from the first two. The position
        ' measured is that of the key value taken from Keys.
        _pdl = (4)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrFindPercentage = BTRCALLID(45, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr, ClientId)
        If btrFindPercentage = 0 Then
            ' Percentage changes only on status 0; otherwise the value the caller passed in stays.
            Percentage = Cmmn_ReadInt16(_pvPtr2, 0)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function
    ''' <summary>
    ''' BTRCALL form of Find Percentage.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim _pdl As Int16
        Dim _pvPtr2 As IntPtr
        _pdl = (4)
        _pvPtr2 = AllocHGlobal(_pdl)
        Dim _pvPtr3 As IntPtr
        _pvPtr3 = AllocHGlobal(pbKBL)
        VartoKB(_pvPtr3, Key_nr)
        btrFindPercentage = BTRCALL(45, pvPB, _pvPtr2, _pdl, _pvPtr3, pbKBL, Key_nr)
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(_pvPtr2, 0)
        End If
        FreeHGlobal(_pvPtr3)
        FreeHGlobal(_pvPtr2)
    End Function

    '---- Follows the keys of the file - one class for each key, one property for each segment
    Public Class KeysStruct

        ''' <summary>
        ''' KeysStruct is a class, so the Keys property hands out a reference. Setting a segment
        ''' through it changes the key used by the next call directly.
        ''' </summary>
        Private idx01_key1_priv As New PersonalNumberKey

        ''' <summary>
        ''' key0 is the card number key and key1 the personal number key, matching KeyName key0 and
        ''' key1.
        ''' </summary>
        Private idx00_key0_priv As New CardNumberKey

        ''' <summary>
        ''' Replacing this object changes which instance later calls read for key 1.
        ''' </summary>
        Public Property idx01_key1() As PersonalNumberKey
            Get
                idx01_key1 = idx01_key1_priv
            End Get
            Set(ByVal Value As PersonalNumberKey)
                idx01_key1_priv = Value
            End Set
        End Property

        ''' <summary>
        ''' Replacing this object changes which instance later calls read for key 0.
        ''' </summary>
        Public Property idx00_key0() As CardNumberKey
            Get
                idx00_key0 = idx00_key0_priv
            End Get
            Set(ByVal Value As CardNumberKey)
                idx00_key0_priv = Value
            End Set
        End Property

        ''' <summary>
        ''' A single segment: the card number as a Decimal, 0 by default.
        ''' </summary>
        Public Class CardNumberKey
            Private sgm00_cdnr_priv As Decimal = System.Convert.ToDecimal(0)
            ''' <summary>
            ''' The value a key0 search starts from, and the key that was found after a successful
            ''' keyed call on key 0.
            ''' </summary>
            Public Property CardNumber() As Decimal
                Get
                    CardNumber = sgm00_cdnr_priv
                End Get
                Set(ByVal Value As Decimal)
                    sgm00_cdnr_priv = Value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' A single segment: the personal number as a String, empty by default.
        ''' </summary>
        Public Class PersonalNumberKey
            Private sgm00_cdpersonalnr_priv As String = String.Empty
            Public Property sgm00_cdpersonalnr() As String
                Get
                    sgm00_cdpersonalnr = sgm00_cdpersonalnr_priv
                End Get
                Set(ByVal Value As String)
                    sgm00_cdpersonalnr_priv = Value
                End Set
            End Property
        End Class
    End Class

    '---- This internal structure carries all the communication between VB-Program and Btrieve by means of a pointer
    
    <StructLayout(LayoutKind.Sequential, pack:=1, CharSet:=CharSet.Ansi, Size:=142)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Offsets 0 to 9: ten packed bytes holding 19 digits and the sign.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> _
        Friend CardNumberBytes() As Byte
        ''' <summary>
        ''' Offset 10. The number in each indicator's name is its byte offset within the record.
        ''' </summary>
        Friend z_010_cdname_nullable As Byte
        ''' <summary>
        ''' Offsets 11 to 70. Under CharSet.Ansi each Char takes one byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> _
        Friend CardNameChars() As Char
        ''' <summary>
        ''' Offset 71.
        ''' </summary>
        Friend z_071_cdchipgrnr_nullable As Byte
        ''' <summary>
        ''' Offsets 72 to 76.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend ChipGroupNumberBytes() As Byte
        Friend z_077_cdabbuchen_nullable As Byte
        ''' <summary>
        ''' Offset 78.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend DebitBytes() As Byte
        Friend z_079_cdgesperrt_nullable As Byte
        ''' <summary>
        ''' Offset 80.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend BlockedAmountBytes() As Byte
        Friend z_081_cdsaldo_nullable As Byte
        ''' <summary>
        ''' Offsets 82 to 86. Two of the nine digits lie after the decimal point.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend BalanceBytes() As Byte
        ''' <summary>
        ''' Offsets 87 to 102, directly after the balance with no indicator in between.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> _
        Friend PersonalNumberChars() As Char
        Friend z_103_cddatum_nullable As Byte
        ''' <summary>
        ''' Offsets 104 to 108.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend DateBytes() As Byte
        Friend z_109_cduhrz_nullable As Byte
        ''' <summary>
        ''' Offsets 110 to 113.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend TimeBytes() As Byte
        Friend z_114_cdsaldoeingestellt_nullable As Byte
        ''' <summary>
        ''' Offset 115.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend BalanceSettledBytes() As Byte
        Friend z_116_cdgueltigdatv_nullable As Byte
        ''' <summary>
        ''' Offsets 117 to 120.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ValidFromBytes() As Byte
        Friend z_121_cdgueltigdatb_nullable As Byte
        ''' <summary>
        ''' Offsets 122 to 125.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ValidToBytes() As Byte
        Friend z_126_cdbonusprozent_nullable As Byte
        ''' <summary>
        ''' Offsets 127 and 128.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend BonusPercentBytes() As Byte
        Friend z_129_cdbonuszakurz_nullable As Byte
        ''' <summary>
        ''' Offsets 130 and 131.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend BonusShortNameChars() As Char
        Friend z_132_cdexportmarketing_nullable As Byte
        ''' <summary>
        ''' Offset 133.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend ExportMarketingBytes() As Byte
        Friend z_134_filler_nullable As Byte
        ''' <summary>
        ''' Offsets 135 to 141. Since 135 + 7 = 142, this is exactly the declared Size.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> _
        Friend FillerChars() As Char
        ''' <summary>
        ''' Sizes each byte array to its SizeConst, as marshalling and the index writes in
        ''' StructtoDB require.
        ''' </summary>
        Friend Sub initi()
            ' ReDim takes the upper bound, so (9) gives the ten elements that SizeConst:=10
            ' expects.
            ReDim CardNumberBytes(9)
            ReDim ChipGroupNumberBytes(4)
            ' An upper bound of (0) gives the single element of a one-byte field.
            ReDim DebitBytes(0)
            ReDim BlockedAmountBytes(0)
            ReDim BalanceBytes(4)
            ReDim DateBytes(4)
            ReDim TimeBytes(3)
            ReDim BalanceSettledBytes(0)
            ReDim ValidFromBytes(3)
            ReDim ValidToBytes(3)
            ReDim BonusPercentBytes(1)
            ReDim ExportMarketingBytes(0)
        End Sub
    End Structure
    
    '---- Here are the fields/variables defined to be used within this Class, among them one for each field (as renamed) that can be set or read by program
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' The backing fields start at 0 and String.Empty, so a new instance encodes as zeros and
        ''' blanks without any prior read.
        ''' </summary>
        Private fldcdnr_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdname_priv As String = String.Empty
        Private fldcdchipgrnr_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdabbuchen_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdgesperrt_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdsaldo_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdpersonalnr_priv As String = String.Empty
        Private fldcddatum_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcduhrz_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdsaldoeingestellt_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdgueltigdatv_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdgueltigdatb_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdbonusprozent_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldcdbonuszakurz_priv As String = String.Empty
        Private fldcdexportmarketing_priv As Decimal = System.Convert.ToDecimal(0)
        Private fldfiller_priv As String = String.Empty
        ''' <summary>
        ''' Raised synchronously from each setter, including those that DBtoStruct calls during a
        ''' get, so handlers run before the get method returns.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Public Property CardNumber() As Decimal
            Get
                CardNumber = fldcdnr_priv
            End Get
            Set(ByVal Value As Decimal)
                ' Decimal equality ignores scale: 1.0 equals 1.00. Assigning 1.00 over 1.0
                ' therefore keeps 1.0 and raises nothing.
                If Not (fldcdnr_priv = Value) Then
                    fldcdnr_priv = Value
                    OnPropertyChanged("CardNumber")
                End If
            End Set
        End Property
        Public Property fldcdname() As String
            Get
                fldcdname = fldcdname_priv
            End Get
            Set(ByVal Value As String)
                ' VB string "=" treats Nothing and "" as equal. Assigning Nothing over ""
                ' therefore stores nothing and raises no event.
                If Not (fldcdname_priv = Value) Then
                    fldcdname_priv = Value
                    OnPropertyChanged("fldcdname")
                End If
            End Set
        End Property
        Public Property ChipGroupNumber() As Decimal
            Get
                ChipGroupNumber = fldcdchipgrnr_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (fldcdchipgrnr_priv = Value) Then
                    fldcdchipgrnr_priv = Value
                    OnPropertyChanged("ChipGroupNumber")
                End If
            End Set
        End Property
        Public Property fldcdabbuchen() As Decimal
            Get
                fldcdabbuchen = fldcdabbuchen_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (fldcdabbuchen_priv = Value) Then
                    fldcdabbuchen_priv = Value
                    OnPropertyChanged("fldcdabbuchen")
                End If
            End Set
        End Property
        Public Property fldcdgesperrt() As Decimal
            Get
                fldcdgesperrt = fldcdgesperrt_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (fldcdgesperrt_priv = Value) Then
                    fldcdgesperrt_priv = Value
                    OnPropertyChanged("fldcdgesperrt")
                End If
            End Set
        End Property
        Public Property Balance() As Decimal
            Get
                Balance = fldcdsaldo_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (fldcdsaldo_priv = Value) Then
                    fldcdsaldo_priv = Value
                    OnPropertyChanged("Balance")
                End If
            End Set
        End Property
        Public Property fldcdpersonalnr() As String
            Get
                fldcdpersonalnr = fldcdpersonalnr_priv
            End Get
            Set(ByVal Value As String)
                ' As with fldcdname, Nothing and "" compare equal here.
                If Not (fldcdpersonalnr_priv = Value) Then
                    fldcdpersonalnr_priv = Value
                    OnPropertyChanged("fldcdpersonalnr")
                End If
            End Set
        End Property
        Public Property fldcddatum() As Decimal
            Get
                fldcddatum = fldcddatum_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (fldcddatum_priv = Value) Then
                    fldcddatum_priv = Value
                    OnPropertyChanged("fldcddatum")
                End If
            End Set
        End Property
        Public Property Time() As Decimal
            Get
                Time = fldcduhrz_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (fldcduhrz_priv = Value) Then
                    fldcduhrz_priv = Value
                    OnPropertyChanged("Time")
                End If
            End Set
        End Property
        Public Property fldcdsaldoeingestellt() As Decimal
            Get
                fldcdsaldoeingestellt = fldcdsaldoeingestellt_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (fldcdsaldoeingestellt_priv = Value) Then
                    fldcdsaldoeingestellt_priv = Value
                    OnPropertyChanged("fldcdsaldoeingestellt")
                End If
            End Set
        End Property
        Public Property ValidFrom() As Decimal
            Get
                ValidFrom = fldcdgueltigdatv_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (fldcdgueltigdatv_priv = Value) Then
                    fldcdgueltigdatv_priv = Value
                    OnPropertyChanged("ValidFrom")
                End If
            End Set
        End Property
        Public Property ValidTo() As Decimal
            Get
                ValidTo = fldcdgueltigdatb_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (fldcdgueltigdatb_priv = Value) Then
                    fldcdgueltigdatb_priv = Value
                    OnPropertyChanged("ValidTo")
                End If
            End Set
        End Property
        Public Property fldcdbonusprozent() As Decimal
            Get
                fldcdbonusprozent = fldcdbonusprozent_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (fldcdbonusprozent_priv = Value) Then
                    fldcdbonusprozent_priv = Value
                    OnPropertyChanged("fldcdbonusprozent")
                End If
            End Set
        End Property
        Public Property BonusShortName() As String
            Get
                BonusShortName = fldcdbonuszakurz_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldcdbonuszakurz_priv = Value) Then
                    fldcdbonuszakurz_priv = Value
                    OnPropertyChanged("BonusShortName")
                End If
            End Set
        End Property
        Public Property fldcdexportmarketing() As Decimal
            Get
                fldcdexportmarketing = fldcdexportmarketing_priv
            End Get
            Set(ByVal Value As Decimal)
                If Not (fldcdexportmarketing_priv = Value) Then
                    fldcdexportmarketing_priv = Value
                    OnPropertyChanged("fldcdexportmarketing")
                End If
            End Set
        End Property
        Public Property fldfiller() As String
            Get
                fldfiller = fldfiller_priv
            End Get
            Set(ByVal Value As String)
                If Not (fldfiller_priv = Value) Then
                    fldfiller_priv = Value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Protected Friend lets the setters, and other code in the assembly, raise the event with
        ''' any property name.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

#Region "Constants"

    '---- Here are the constants defined within this class
    Public Enum OpenModes
        ''' <summary>
        ''' Passed to Open as the key number argument.
        ''' </summary>
        Normal = 0
        ''' <summary>
        ''' The negative values select the other open modes. Each value reaches Btrieve unchanged as
        ''' the key number of operation 0.
        ''' </summary>
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum
    ''' <summary>
    ''' These values are passed as the key number of each keyed call.
    ''' </summary>
    Public Enum KeyName
        key1 = 1
        key0 = 0
        ''' <summary>
        ''' With this value, insert and update skip copying the key back into Keys.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' These values are added to the operation code of each get and step call, so they must stay
    ''' multiples of 100.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    Public Enum Unlock
        ''' <summary>
        ''' Unlock values also travel as the key number, here of operation 27.
        ''' </summary>
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Holds its default value until the first btrGetStat that returns status 0.
    ''' </summary>
    Private pvStatInfo As LyBtrCom.Globals.StatInfo
    ''' <summary>
    ''' Written after every btrInsertExtended call.
    ''' </summary>
    Private pvStatExt As LyBtrCom.Globals.StatExtended
#End Region

End Class

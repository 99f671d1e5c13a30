' Maps one 366-byte record of a Btrieve file to managed properties and wraps the engine operations
' that read, write, position and lock it. Every operation goes through BTRCALL, or BTRCALLID when
' a client id is given, together with the instance's 128-byte position block pvPB. btrOpen must
' therefore succeed before any record call, and btrClose ends the use of the file. Writes flow
' from pvFields through StructtoDB into pvFieldsIntern, then to an unmanaged data buffer and the
' engine; reads return through DBtoStruct, and KBtoVar copies key 0 back into pvKeys. Numbers are
' packed decimal with a sign nibble of C or D, text is fixed-width and space-padded, and most
' fields are preceded by an indicator byte.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports lybtrcom.Translate  'Defines Translate functions
Imports lybtrcom.Func       'Defines wrapper functions for btrieve calls
Imports lybtrcom.Globals    'Defines global variables

Partial Public Class KarpTable

    'Private variables
    Private pvPB(127) As Byte      'Position Block: required for Btrieve version 7 and higher
    ''' <summary>
    ''' Every key buffer in this class is allocated with exactly pbKBL bytes, and the same value is
    ''' passed to the engine as that buffer's length, so the two always agree. KBtoVar reads only
    ''' the first 10 of these bytes, because that is the whole of key 0.
    ''' </summary>
    Private pbKBL As Short = CShort(255)          'Key Buffer Length: length of buffer used for Get Key Buffer
    Private pvPtr As IntPtr
    Private pvStBld As New Text.StringBuilder
    Private pvPtr2 As IntPtr      'Pointer to Structure
    Private pvGC As GCHandle      'GCHandle for Structure
    'Buffers
    Private pvaBt(59) As Byte
    Private pva16(0) As UShort
    Private pva32(0) As UInteger
    Private pva64(0) As ULong
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    'Attributes customer
    Private pvDataPath As String = "k:\testdata\psql\karpsql.mkd" 'Path for database files
    ''' <summary>
    ''' Sent by btrSetDirectory and overwritten by a successful btrGetDirectory. btrOpen never reads
    ''' it; it sends pvDataPath exactly as it stands.
    ''' </summary>
    Private pvDirectory As String = String.Empty        'Directory for database files
    ''' <summary>
    ''' btrOpen sends the owner name only when it still has content after Trim. The untrimmed text
    ''' is what goes to the engine, so leading or trailing spaces become part of the owner name.
    ''' </summary>
    Private pvOwnerName As String = String.Empty        'OwnerName
    ''' <summary>
    ''' Holds the two key 0 segments that KBtoVar decodes after successful calls made with key
    ''' number 0. Calls with any other key number leave it untouched, so it can hold the key of an
    ''' older record.
    ''' </summary>
    Private pvKeys As New KeysStruct                'Keys
    ''' <summary>
    ''' DBtoStruct reads this flag on every call, so changing TrimStrings only affects records read
    ''' afterwards. When it is False, text keeps its padding, so Description is always 30 characters
    ''' long.
    ''' </summary>
    Private pvTrimStrings As Boolean = False        'Trim Strings? yes or no
    ''' <summary>
    ''' The managed copy of the current record. DBtoStruct writes it after each successful read, and
    ''' StructtoDB reads it for insert and update, so values must be set here before btrInsert or
    ''' btrUpdate is called.
    ''' </summary>
    Private pvFields As New FieldsClass          'Fields
    ''' <summary>
    ''' Used only by btrInsertExtended, which sizes its buffer from this array's length. It stays
    ''' Nothing until Fields_ext is assigned.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass        'Fields for insert multiple records
    ''' <summary>
    ''' The raw image of the 366-byte record. Every constructor calls initi so that its
    ''' packed-number arrays exist before StructtoDB writes to them by index; DBtoStruct replaces
    ''' the whole structure on each read.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv      'Fields for actions in bTRV
    'Attributes system
    Private pvStatExt As StatExtended       'StatExtended Information
    ''' <summary>
    ''' Filled field by field only when btrGetStat returns status 0; after a failed call it keeps
    ''' the earlier values.
    ''' </summary>
    Private pvStatInfo As StatInfo         'StatInfo Information


    ''' <summary>
    ''' Keeps the default data path and allocates the packed-number arrays of pvFieldsIntern. Every
    ''' overload below ends with the same initi call, because without it StructtoDB would index
    ''' arrays that are still Nothing.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' TrimStrings is decided at construction here; the TrimStrings property can still change it
    ''' later.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps only the file name of the default path and places it in the given folder: for the
    ''' folder D:\Data the path becomes D:\Data followed by that name. An empty DataPath leaves just
    ''' the bare file name, and Nothing makes Path.Combine throw. The DataPath property, unlike this
    ''' constructor, replaces the whole path.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))

        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines the folder rule of the previous constructor with the trim flag; the order of the
    ''' two assignments does not matter, because they touch separate fields.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings

        pvFieldsIntern.initi()
    End Sub

    '--------------------------------------------------------------------
    'Properties related to FieldsClass
    '--------------------------------------------------------------------
    'Attributes fields (copied from record buffer)

    Public Property fldrpdatum() As Decimal
        Get
            ' Stored as a 4-byte packed decimal, which holds 7 digits and a sign, so whole numbers
            ' from -9999999 to 9999999 survive a write and a read. Any fraction is rounded away by
            ' the F0 format in StructtoDB.
            fldrpdatum = pvFields.fldrpdatum
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrpdatum = Value
        End Set
    End Property

    Public Property fldrprenr() As Decimal
        Get
            ' Stored in 6 packed bytes, which hold 11 digits and a sign, as whole numbers. This is
            ' also the second segment of key 0, so KBtoVar mirrors it into pvKeys.
            fldrprenr = pvFields.fldrprenr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrprenr = Value
        End Set
    End Property

    Public Property HeaderTextOne() As String
        Get
            ' A 3-character text field. A write pads shorter text with spaces; a read returns the
            ' padding too unless TrimStrings is on.
            HeaderTextOne = pvFields.HeaderTextOne
        End Get
        Set(ByVal Value As String)
            pvFields.HeaderTextOne = Value
        End Set
    End Property

    Public Property HeaderTextTwo() As String
        Get
            ' A 3-character text field, padded and trimmed under the same rules as HeaderTextOne.
            HeaderTextTwo = pvFields.HeaderTextTwo
        End Get
        Set(ByVal Value As String)
            pvFields.HeaderTextTwo = Value
        End Set
    End Property

    Public Property fldrpreart() As String
        Get
            ' A 6-character text field; StructtoDB pads it with spaces on write.
            fldrpreart = pvFields.fldrpreart
        End Get
        Set(ByVal Value As String)
            pvFields.fldrpreart = Value
        End Set
    End Property

    Public Property fldrpdatumzeile() As Decimal
        Get
            ' Another 4-byte packed field of up to 7 whole digits, so the range is -9999999 to
            ' 9999999.
            fldrpdatumzeile = pvFields.fldrpdatumzeile
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrpdatumzeile = Value
        End Set
    End Property

    Public Property fldrparnr() As Decimal
        Get
            ' Stored in 7 packed bytes: 13 digits and a sign, as whole numbers.
            fldrparnr = pvFields.fldrparnr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrparnr = Value
        End Set
    End Property

    Public Property fldrpbeilhauptartikel() As Decimal
        Get
            ' Stored in 7 packed bytes of 13 whole digits, the same layout as fldrparnr.
            fldrpbeilhauptartikel = pvFields.fldrpbeilhauptartikel
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrpbeilhauptartikel = Value
        End Set
    End Property

    Public Property fldrpean() As Decimal
        Get
            ' Stored in 7 packed bytes, so a 13-digit value fills the field exactly and a 14th
            ' digit would be lost on write.
            fldrpean = pvFields.fldrpean
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrpean = Value
        End Set
    End Property

    Public Property GroupNumber() As Decimal
        Get
            ' Stored in 2 packed bytes: 3 digits and a sign, so the range is -999 to 999.
            GroupNumber = pvFields.GroupNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.GroupNumber = Value
        End Set
    End Property

    Public Property fldrpfilenamegrafbeil() As String
        Get
            ' A 50-character text field.
            fldrpfilenamegrafbeil = pvFields.fldrpfilenamegrafbeil
        End Get
        Set(ByVal Value As String)
            pvFields.fldrpfilenamegrafbeil = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            ' A 30-character text field.
            Description = pvFields.Description
        End Get
        Set(ByVal Value As String)
            pvFields.Description = Value
        End Set
    End Property

    Public Property fldrpbezlang() As String
        Get
            ' A 60-character text field, the widest in the record.
            fldrpbezlang = pvFields.fldrpbezlang
        End Get
        Set(ByVal Value As String)
            pvFields.fldrpbezlang = Value
        End Set
    End Property

    Public Property fldrpmee() As String
        Get
            ' A 10-character text field.
            fldrpmee = pvFields.fldrpmee
        End Get
        Set(ByVal Value As String)
            pvFields.fldrpmee = Value
        End Set
    End Property

    Public Property fldrpmenge() As Decimal
        Get
            ' Stored in 4 packed bytes with three implied decimals, so the range is -9999.999 to
            ' 9999.999. More decimals are rounded by F3 on write.
            fldrpmenge = pvFields.fldrpmenge
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrpmenge = Value
        End Set
    End Property

    Public Property Price() As Decimal
        Get
            ' Stored in 4 packed bytes with two implied decimals, so the range is -99999.99 to
            ' 99999.99.
            Price = pvFields.Price
        End Get
        Set(ByVal Value As Decimal)
            pvFields.Price = Value
        End Set
    End Property

    Public Property fldrppreis1() As Decimal
        Get
            ' Uses the same two-decimal layout as Price, with the range -99999.99 to 99999.99.
            fldrppreis1 = pvFields.fldrppreis1
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrppreis1 = Value
        End Set
    End Property

    Public Property PriceLevel() As Decimal
        Get
            ' A single packed digit, so only -9 to 9 round-trips; for 12 only the 2 is written.
            PriceLevel = pvFields.PriceLevel
        End Get
        Set(ByVal Value As Decimal)
            pvFields.PriceLevel = Value
        End Set
    End Property

    Public Property VatLevel() As Decimal
        Get
            ' A single packed digit, -9 to 9.
            VatLevel = pvFields.VatLevel
        End Get
        Set(ByVal Value As Decimal)
            pvFields.VatLevel = Value
        End Set
    End Property

    Public Property VatPrice() As Decimal
        Get
            ' Stored in 3 packed bytes with two implied decimals, so the range is -999.99 to
            ' 999.99.
            VatPrice = pvFields.VatPrice
        End Get
        Set(ByVal Value As Decimal)
            pvFields.VatPrice = Value
        End Set
    End Property

    Public Property VatCode() As Decimal
        Get
            ' A single packed digit, -9 to 9.
            VatCode = pvFields.VatCode
        End Get
        Set(ByVal Value As Decimal)
            pvFields.VatCode = Value
        End Set
    End Property

    Public Property GrossAmount() As Decimal
        Get
            ' Stored in 5 packed bytes with two implied decimals, so the range is -9999999.99 to
            ' 9999999.99.
            GrossAmount = pvFields.GrossAmount
        End Get
        Set(ByVal Value As Decimal)
            pvFields.GrossAmount = Value
        End Set
    End Property

    Public Property fldrpbrutto1() As Decimal
        Get
            ' Uses the same 5-byte, two-decimal layout as GrossAmount.
            fldrpbrutto1 = pvFields.fldrpbrutto1
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrpbrutto1 = Value
        End Set
    End Property

    Public Property PriceChange() As String
        Get
            ' A 1-character text field.
            PriceChange = pvFields.PriceChange
        End Get
        Set(ByVal Value As String)
            pvFields.PriceChange = Value
        End Set
    End Property

    Public Property fldrpneutral() As Decimal
        Get
            ' A single packed digit, -9 to 9.
            fldrpneutral = pvFields.fldrpneutral
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrpneutral = Value
        End Set
    End Property

    Public Property fldrpneutral2() As Decimal
        Get
            ' A single packed digit, -9 to 9.
            fldrpneutral2 = pvFields.fldrpneutral2
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrpneutral2 = Value
        End Set
    End Property

    Public Property Transaction() As String
        Get
            ' A 1-character text field.
            Transaction = pvFields.Transaction
        End Get
        Set(ByVal Value As String)
            pvFields.Transaction = Value
        End Set
    End Property

    Public Property fldrprabatt() As Decimal
        Get
            ' A single packed digit, -9 to 9.
            fldrprabatt = pvFields.fldrprabatt
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrprabatt = Value
        End Set
    End Property

    Public Property fldrprabattarprozent() As Decimal
        Get
            ' Stored in 3 packed bytes with two implied decimals, so the range is -999.99 to
            ' 999.99.
            fldrprabattarprozent = pvFields.fldrprabattarprozent
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrprabattarprozent = Value
        End Set
    End Property

    Public Property Gram() As Decimal
        Get
            ' Stored in 3 packed bytes as a whole number of up to 5 digits, -99999 to 99999.
            Gram = pvFields.Gram
        End Get
        Set(ByVal Value As Decimal)
            pvFields.Gram = Value
        End Set
    End Property

    Public Property fldrptara() As Decimal
        Get
            ' A whole number of up to 5 digits in 3 packed bytes.
            fldrptara = pvFields.fldrptara
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrptara = Value
        End Set
    End Property

    Public Property fldrprechnungsteiler() As Decimal
        Get
            ' A whole number of up to 5 digits in 3 packed bytes.
            fldrprechnungsteiler = pvFields.fldrprechnungsteiler
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrprechnungsteiler = Value
        End Set
    End Property

    Public Property fldrprundungsdifferenz() As Decimal
        Get
            ' A single packed digit, -9 to 9.
            fldrprundungsdifferenz = pvFields.fldrprundungsdifferenz
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrprundungsdifferenz = Value
        End Set
    End Property

    Public Property fldrptinr() As Decimal
        Get
            ' Stored in 9 packed bytes: 17 digits with two implied decimals, which leaves 15
            ' digits before the separator.
            fldrptinr = pvFields.fldrptinr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrptinr = Value
        End Set
    End Property

    Public Property Clock() As Decimal
        Get
            ' A whole number of up to 5 digits in 3 packed bytes.
            Clock = pvFields.Clock
        End Get
        Set(ByVal Value As Decimal)
            pvFields.Clock = Value
        End Set
    End Property

    Public Property fldrploedatum() As Decimal
        Get
            ' A whole number of up to 7 digits in 4 packed bytes.
            fldrploedatum = pvFields.fldrploedatum
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrploedatum = Value
        End Set
    End Property

    Public Property DeletionText() As String
        Get
            ' A 2-character text field.
            DeletionText = pvFields.DeletionText
        End Get
        Set(ByVal Value As String)
            pvFields.DeletionText = Value
        End Set
    End Property

    Public Property fldrploerenr() As Decimal
        Get
            ' A whole number of up to 11 digits in 6 packed bytes.
            fldrploerenr = pvFields.fldrploerenr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrploerenr = Value
        End Set
    End Property

    Public Property fldrploearnr() As Decimal
        Get
            ' A whole number of up to 13 digits in 7 packed bytes.
            fldrploearnr = pvFields.fldrploearnr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldrploearnr = Value
        End Set
    End Property

    Public Property PauseAvailable() As Decimal
        Get
            ' A single packed digit, -9 to 9.
            PauseAvailable = pvFields.PauseAvailable
        End Get
        Set(ByVal Value As Decimal)
            pvFields.PauseAvailable = Value
        End Set
    End Property

    Public Property fldrpguid() As String
        Get
            ' A 50-character text field and the last field of the record.
            fldrpguid = pvFields.fldrpguid
        End Get
        Set(ByVal Value As String)
            pvFields.fldrpguid = Value
        End Set
    End Property

    '--------------------------------------------------------------------
    'Properties related to KarpTable class
    '--------------------------------------------------------------------
    Public Property DataPath() As String
        Get
            ' The setter replaces the whole path, unlike the DataPath constructor, which keeps the
            ' default file name. btrOpen reads the path at every call, so a change applies from
            ' the next open.
            DataPath = pvDataPath
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property

    Public Property Owner() As String
        Get
            ' Sent by btrOpen only when it is not blank after Trim.
            Owner = pvOwnerName
        End Get
        Set(ByVal Value As String)
            pvOwnerName = Value
        End Set
    End Property

    Public Property Directory() As String
        Get
            ' btrSetDirectory sends this value, and a successful btrGetDirectory replaces it.
            Directory = pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property

    Public Property Keys() As KeysStruct
        Get
            ' Returns the live KeysStruct instance, so changes made through it alter pvKeys
            ' directly. The setter swaps in a different instance, which KBtoVar then writes to.
            Keys = pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property

    Public Property TrimStrings() As Boolean
        Get
            ' Applies to the next DBtoStruct call only; fields already loaded keep their padding
            ' or trimming.
            TrimStrings = pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property

    Public Property Fields() As FieldsClass
        Get
            ' Returns the instance that both the forwarding properties and DBtoStruct use.
            ' Assigning a new one redirects both, and PropertyChanged handlers on the old instance
            ' stop receiving updates.
            Fields = pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property

    Public Property Fields_ext() As FieldsClass()
        Get
            ' The array the caller fills before btrInsertExtended; its length decides both the
            ' buffer size and the record count.
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property

    Public ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            ' Changed only by btrInsertExtended, which stores the count the engine reports.
            ExtendedStatInfo = pvStatExt
        End Get
    End Property

    Public ReadOnly Property StatInformation() As StatInfo
        Get
            ' Changed only by a successful btrGetStat.
            StatInformation = pvStatInfo
        End Get
    End Property

    '--------------------------------------------------------------------
    'Private subroutines
    '--------------------------------------------------------------------
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        ' Only key 0 is decoded; any other key number, including -1, leaves pvKeys unchanged. The
        ' key buffer mirrors the first ten record bytes: bytes 0-3 hold a 7-digit packed segment
        ' and bytes 4-9 an 11-digit one, each with its sign in the low nibble of its last byte.
        If pKey = 0 Then
            Dim nByteDBValue As Integer
            Dim nByte As Integer
            Dim strVal As New Text.StringBuilder(6)
            ' Decoding starts with the high nibble of the segment's last byte, which is the lowest
            ' digit, and inserts each further digit at the front, so the text grows from right to
            ' left. The division yields a Double, but the masked value is a multiple of 16, so
            ' CInt is exact.
            Dim nByteVal As Integer = CInt((Cmmn_ReadByte(pPtr4, 9) And &HF0) / 16)
            strVal.Insert(0, nByteVal)

            ' With nByte running from 2 to 6 the loop reads bytes 8, 7, 6, 5 and 4, adding two
            ' digits each: 1 + 5*2 = 11 digits. Key bytes 00 00 00 01 23 4C at offsets 4-9 become
            ' the text 00000001234.
            For nByte = 2 To 6
                nByteDBValue = Marshal.ReadByte(pPtr4, 10 - nByte)            'Read one byte of buffer Key Buffer
                nByteVal = nByteDBValue And &HF               'last half-byte
                strVal.Insert(0, nByteVal)
                nByteVal = CInt((nByteDBValue And &HF0) / 16)               'first half-byte; (/ 16 instead of /&HF0)
                strVal.Insert(0, nByteVal)
            Next

            ' Decimal.Parse accepts the leading zeros, so the example above gives 1234. Every
            ' digit nibble must lie between 0 and 9; a larger nibble would insert two characters
            ' and the parsed number would no longer match the key.
            pvKeys.idx00_key0.sgm01_rprenr = Decimal.Parse(strVal.ToString())
            nByteVal = CInt(Cmmn_ReadByte(pPtr4, 9) And &HF)
            ' Only a D nibble makes the value negative. C, or any other nibble, leaves it
            ' positive, which matches the C/D choice StructtoDB makes when writing.
            If nByteVal = &HD Then pvKeys.idx00_key0.sgm01_rprenr = -(pvKeys.idx00_key0.sgm01_rprenr)

            strVal = New Text.StringBuilder(4)
            ' The first segment is decoded the same way: the high nibble of byte 3 first, then
            ' bytes 2, 1 and 0, giving 7 digits.
            nByteVal = CInt((Cmmn_ReadByte(pPtr4, 3) And &HF0) / 16)
            strVal.Insert(0, nByteVal)

            For nByte = 2 To 4
                nByteDBValue = Marshal.ReadByte(pPtr4, 4 - nByte)            'Read one byte of buffer Key Buffer
                nByteVal = nByteDBValue And &HF               'last half-byte
                strVal.Insert(0, nByteVal)
                nByteVal = CInt((nByteDBValue And &HF0) / 16)               'first half-byte; (/ 16 instead of /&HF0)
                strVal.Insert(0, nByteVal)
            Next

            ' With key bytes 12 34 56 7C at offsets 0-3, the segment becomes 1234567.
            pvKeys.idx00_key0.sgm00_rpdatum = Decimal.Parse(strVal.ToString())
            nByteVal = CInt(Cmmn_ReadByte(pPtr4, 3) And &HF)
            If nByteVal = &HD Then pvKeys.idx00_key0.sgm00_rpdatum = -(pvKeys.idx00_key0.sgm00_rpdatum)

        End If
    End Sub

    ''' <summary>
    ''' Turns the record in the data buffer into pvFields. PtrToStructure copies 366 bytes into
    ''' pvFieldsIntern; then each packed field is spelled out as digit text and parsed, and each
    ''' text field becomes a string that is trimmed when TrimStrings is set. The size read comes
    ''' from the structure, not from pDBL. Every value goes through a FieldsClass setter, so
    ''' PropertyChanged fires for each field that differs from the previous record.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' Replaces the whole structure, arrays included, so the arrays that initi created are
        ' dropped on the first read. StructtoDB later writes into whichever arrays are current.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        Dim nByteDBValue As Integer
        Dim nByte As Integer
        Dim strVal As Text.StringBuilder
        Dim nByteVal As Integer
        'START Data record for table KARPSQL (default)

        strVal = New Text.StringBuilder(4)
        ' The 4-byte field is read from the high nibble of byte 3, then bytes 2, 1 and 0, each
        ' adding its low and then its high nibble in front. Bytes 12 34 56 7C give the text
        ' 1234567.
        nByteVal = CInt((pvFieldsIntern.DateBytes(3) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        ' For an n-byte field the loop runs nByte from 2 to n and reads byte n - nByte, which
        ' walks from the second-last byte down to byte 0. For a 1-byte field the loop does not run
        ' at all.
        For nByte = 2 To 4
            nByteDBValue = pvFieldsIntern.DateBytes(4 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        ' Leading zeros parse without trouble: bytes 00 00 04 2C give 0000042, which is 42.
        pvFields.fldrpdatum = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.DateBytes(3) And &HF)
        ' The sign is applied after parsing and comes from the low nibble of the same last byte
        ' whose high nibble supplied the first digit.
        If nByteVal = &HD Then pvFields.fldrpdatum = -(pvFields.fldrpdatum)

        ' The 6-byte field is read from byte 5 down to byte 0, giving 11 digits; its bytes are
        ' also the second key segment that KBtoVar decodes.
        strVal = New Text.StringBuilder(6)
        nByteVal = CInt((pvFieldsIntern.NumberBytes(5) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 6
            nByteDBValue = pvFieldsIntern.NumberBytes(6 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrprenr = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.NumberBytes(5) And &HF)
        If nByteVal = &HD Then pvFields.fldrprenr = -(pvFields.fldrprenr)

        ' Text comes straight from the fixed-length char array. Untrimmed, HeaderTextOne is always
        ' 3 characters including the padding; Trim removes leading as well as trailing blanks.
        If pvTrimStrings Then
            pvFields.HeaderTextOne = (New String(pvFieldsIntern.HeaderTextOneChars)).Trim()
        Else
            pvFields.HeaderTextOne = New String(pvFieldsIntern.HeaderTextOneChars)
        End If

        ' HeaderTextTwo follows the same trim rule for its own 3-character field.
        If pvTrimStrings Then
            pvFields.HeaderTextTwo = (New String(pvFieldsIntern.HeaderTextTwoChars)).Trim()
        Else
            pvFields.HeaderTextTwo = New String(pvFieldsIntern.HeaderTextTwoChars)
        End If

        ' A 6-character field: text AB comes back as AB followed by four spaces unless TrimStrings
        ' is on.
        If pvTrimStrings Then
            pvFields.fldrpreart = (New String(pvFieldsIntern.ArticleTypeChars)).Trim()
        Else
            pvFields.fldrpreart = New String(pvFieldsIntern.ArticleTypeChars)
        End If

        ' A second 4-byte, 7-digit field, decoded exactly like the first one.
        strVal = New Text.StringBuilder(4)
        nByteVal = CInt((pvFieldsIntern.LineDateBytes(3) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 4
            nByteDBValue = pvFieldsIntern.LineDateBytes(4 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrpdatumzeile = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.LineDateBytes(3) And &HF)
        If nByteVal = &HD Then pvFields.fldrpdatumzeile = -(pvFields.fldrpdatumzeile)

        ' A 7-byte field gives 1 + 6*2 = 13 digits, with the loop reading bytes 5 down to 0.
        ' Decimal keeps all 13 digits exactly.
        strVal = New Text.StringBuilder(7)
        nByteVal = CInt((pvFieldsIntern.ArticleNumberBytes(6) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 7
            nByteDBValue = pvFieldsIntern.ArticleNumberBytes(7 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrparnr = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.ArticleNumberBytes(6) And &HF)
        If nByteVal = &HD Then pvFields.fldrparnr = -(pvFields.fldrparnr)

        ' The same 13-digit, 7-byte decode as the previous field.
        strVal = New Text.StringBuilder(7)
        nByteVal = CInt((pvFieldsIntern.MainArticleNumberBytes(6) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 7
            nByteDBValue = pvFieldsIntern.MainArticleNumberBytes(7 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrpbeilhauptartikel = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.MainArticleNumberBytes(6) And &HF)
        If nByteVal = &HD Then pvFields.fldrpbeilhauptartikel = -(pvFields.fldrpbeilhauptartikel)

        ' The same 13-digit layout, read from EanBytes.
        strVal = New Text.StringBuilder(7)
        nByteVal = CInt((pvFieldsIntern.EanBytes(6) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 7
            nByteDBValue = pvFieldsIntern.EanBytes(7 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrpean = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.EanBytes(6) And &HF)
        If nByteVal = &HD Then pvFields.fldrpean = -(pvFields.fldrpean)

        ' For 2 bytes the loop runs once, for byte 0, after the high nibble of byte 1, giving 3
        ' digits: bytes 01 2C read as 012, which is 12.
        strVal = New Text.StringBuilder(2)
        nByteVal = CInt((pvFieldsIntern.GroupNumberBytes(1) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 2
            nByteDBValue = pvFieldsIntern.GroupNumberBytes(2 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.GroupNumber = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.GroupNumberBytes(1) And &HF)
        If nByteVal = &HD Then pvFields.GroupNumber = -(pvFields.GroupNumber)

        ' A 50-character text field; when untrimmed, the string keeps its trailing spaces.
        If pvTrimStrings Then
            pvFields.fldrpfilenamegrafbeil = (New String(pvFieldsIntern.GraphicFileNameChars)).Trim()
        Else
            pvFields.fldrpfilenamegrafbeil = New String(pvFieldsIntern.GraphicFileNameChars)
        End If

        ' A 30-character text field, padded or trimmed like the others.
        If pvTrimStrings Then
            pvFields.Description = (New String(pvFieldsIntern.DescriptionChars)).Trim()
        Else
            pvFields.Description = New String(pvFieldsIntern.DescriptionChars)
        End If

        ' A 60-character text field.
        If pvTrimStrings Then
            pvFields.fldrpbezlang = (New String(pvFieldsIntern.LongDescriptionChars)).Trim()
        Else
            pvFields.fldrpbezlang = New String(pvFieldsIntern.LongDescriptionChars)
        End If

        ' A 10-character text field.
        If pvTrimStrings Then
            pvFields.fldrpmee = (New String(pvFieldsIntern.UnitChars)).Trim()
        Else
            pvFields.fldrpmee = New String(pvFieldsIntern.UnitChars)
        End If

        ' Seven digits with three implied decimals. The current culture's decimal separator is
        ' inserted at index 4 because Decimal.Parse reads with the current culture, so 0001500
        ' becomes 0001.500, which is 1.5. StructtoDB writes this field with F3, which keeps the
        ' two sides consistent.
        strVal = New Text.StringBuilder(4)
        nByteVal = CInt((pvFieldsIntern.QuantityBytes(3) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 4
            nByteDBValue = pvFieldsIntern.QuantityBytes(4 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        'add decimal separator manual (comma or point)
        pvFields.fldrpmenge = Decimal.Parse(strVal.Insert(4, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        nByteVal = CInt(pvFieldsIntern.QuantityBytes(3) And &HF)
        If nByteVal = &HD Then pvFields.fldrpmenge = -(pvFields.fldrpmenge)

        ' Seven digits, with the separator inserted at index 5 for two decimals, so 0001234
        ' becomes 00012.34.
        strVal = New Text.StringBuilder(4)
        nByteVal = CInt((pvFieldsIntern.PriceBytes(3) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 4
            nByteDBValue = pvFieldsIntern.PriceBytes(4 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        'add decimal separator manual (comma or point)
        pvFields.Price = Decimal.Parse(strVal.Insert(5, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        nByteVal = CInt(pvFieldsIntern.PriceBytes(3) And &HF)
        If nByteVal = &HD Then pvFields.Price = -(pvFields.Price)

        ' The same two-decimal, 4-byte layout as Price.
        strVal = New Text.StringBuilder(4)
        nByteVal = CInt((pvFieldsIntern.Price1Bytes(3) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 4
            nByteDBValue = pvFieldsIntern.Price1Bytes(4 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        'add decimal separator manual (comma or point)
        pvFields.fldrppreis1 = Decimal.Parse(strVal.Insert(5, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        nByteVal = CInt(pvFieldsIntern.Price1Bytes(3) And &HF)
        If nByteVal = &HD Then pvFields.fldrppreis1 = -(pvFields.fldrppreis1)

        ' In a 1-byte field the only digit is the high nibble and the sign is the low one. The
        ' range 2 To 1 below is empty, so the loop is skipped and values run from -9 to 9.
        strVal = New Text.StringBuilder(1)
        nByteVal = CInt((pvFieldsIntern.PriceLevelBytes(0) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 1
            nByteDBValue = pvFieldsIntern.PriceLevelBytes(1 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.PriceLevel = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.PriceLevelBytes(0) And &HF)
        If nByteVal = &HD Then pvFields.PriceLevel = -(pvFields.PriceLevel)

        ' A single digit in the high nibble, read the same way as PriceLevel.
        strVal = New Text.StringBuilder(1)
        nByteVal = CInt((pvFieldsIntern.VatLevelBytes(0) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 1
            nByteDBValue = pvFieldsIntern.VatLevelBytes(1 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.VatLevel = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.VatLevelBytes(0) And &HF)
        If nByteVal = &HD Then pvFields.VatLevel = -(pvFields.VatLevel)

        ' A 3-byte field gives 5 digits, and the separator goes in at index 3 for two decimals:
        ' the text 01995 reads as 019.95.
        strVal = New Text.StringBuilder(3)
        nByteVal = CInt((pvFieldsIntern.VatPriceBytes(2) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 3
            nByteDBValue = pvFieldsIntern.VatPriceBytes(3 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        'add decimal separator manual (comma or point)
        pvFields.VatPrice = Decimal.Parse(strVal.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        nByteVal = CInt(pvFieldsIntern.VatPriceBytes(2) And &HF)
        If nByteVal = &HD Then pvFields.VatPrice = -(pvFields.VatPrice)

        ' A single packed digit, read like PriceLevel.
        strVal = New Text.StringBuilder(1)
        nByteVal = CInt((pvFieldsIntern.VatCodeBytes(0) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 1
            nByteDBValue = pvFieldsIntern.VatCodeBytes(1 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.VatCode = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.VatCodeBytes(0) And &HF)
        If nByteVal = &HD Then pvFields.VatCode = -(pvFields.VatCode)

        ' A 5-byte field gives 9 digits, with the separator at index 7: 000123456 becomes
        ' 0001234.56.
        strVal = New Text.StringBuilder(5)
        nByteVal = CInt((pvFieldsIntern.GrossAmountBytes(4) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 5
            nByteDBValue = pvFieldsIntern.GrossAmountBytes(5 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        'add decimal separator manual (comma or point)
        pvFields.GrossAmount = Decimal.Parse(strVal.Insert(7, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        nByteVal = CInt(pvFieldsIntern.GrossAmountBytes(4) And &HF)
        If nByteVal = &HD Then pvFields.GrossAmount = -(pvFields.GrossAmount)

        ' The same 9-digit, two-decimal layout as GrossAmount.
        strVal = New Text.StringBuilder(5)
        nByteVal = CInt((pvFieldsIntern.GrossAmount1Bytes(4) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 5
            nByteDBValue = pvFieldsIntern.GrossAmount1Bytes(5 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        'add decimal separator manual (comma or point)
        pvFields.fldrpbrutto1 = Decimal.Parse(strVal.Insert(7, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        nByteVal = CInt(pvFieldsIntern.GrossAmount1Bytes(4) And &HF)
        If nByteVal = &HD Then pvFields.fldrpbrutto1 = -(pvFields.fldrpbrutto1)

        ' A one-character text field, so trimming can turn a space into an empty string.
        If pvTrimStrings Then
            pvFields.PriceChange = (New String(pvFieldsIntern.PriceChangeChars)).Trim()
        Else
            pvFields.PriceChange = New String(pvFieldsIntern.PriceChangeChars)
        End If

        ' A single packed digit.
        strVal = New Text.StringBuilder(1)
        nByteVal = CInt((pvFieldsIntern.NeutralValueBytes(0) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 1
            nByteDBValue = pvFieldsIntern.NeutralValueBytes(1 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrpneutral = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.NeutralValueBytes(0) And &HF)
        If nByteVal = &HD Then pvFields.fldrpneutral = -(pvFields.fldrpneutral)

        ' A single packed digit, decoded like fldrpneutral.
        strVal = New Text.StringBuilder(1)
        nByteVal = CInt((pvFieldsIntern.NeutralValue2Bytes(0) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 1
            nByteDBValue = pvFieldsIntern.NeutralValue2Bytes(1 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrpneutral2 = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.NeutralValue2Bytes(0) And &HF)
        If nByteVal = &HD Then pvFields.fldrpneutral2 = -(pvFields.fldrpneutral2)

        ' A one-character text field.
        If pvTrimStrings Then
            pvFields.Transaction = (New String(pvFieldsIntern.TransactionChars)).Trim()
        Else
            pvFields.Transaction = New String(pvFieldsIntern.TransactionChars)
        End If

        ' A single packed digit.
        strVal = New Text.StringBuilder(1)
        nByteVal = CInt((pvFieldsIntern.DiscountBytes(0) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 1
            nByteDBValue = pvFieldsIntern.DiscountBytes(1 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrprabatt = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.DiscountBytes(0) And &HF)
        If nByteVal = &HD Then pvFields.fldrprabatt = -(pvFields.fldrprabatt)

        ' A 3-byte field with two decimals, with the separator at index 3 as for VatPrice.
        strVal = New Text.StringBuilder(3)
        nByteVal = CInt((pvFieldsIntern.DiscountPercentBytes(2) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 3
            nByteDBValue = pvFieldsIntern.DiscountPercentBytes(3 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        'add decimal separator manual (comma or point)
        pvFields.fldrprabattarprozent = Decimal.Parse(strVal.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        nByteVal = CInt(pvFieldsIntern.DiscountPercentBytes(2) And &HF)
        If nByteVal = &HD Then pvFields.fldrprabattarprozent = -(pvFields.fldrprabattarprozent)

        ' A 3-byte field holding a whole number of 5 digits: bytes 01 23 4C read as 01234.
        strVal = New Text.StringBuilder(3)
        nByteVal = CInt((pvFieldsIntern.GramBytes(2) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 3
            nByteDBValue = pvFieldsIntern.GramBytes(3 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.Gram = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.GramBytes(2) And &HF)
        If nByteVal = &HD Then pvFields.Gram = -(pvFields.Gram)

        ' The same 5-digit whole-number layout.
        strVal = New Text.StringBuilder(3)
        nByteVal = CInt((pvFieldsIntern.TareBytes(2) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 3
            nByteDBValue = pvFieldsIntern.TareBytes(3 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrptara = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.TareBytes(2) And &HF)
        If nByteVal = &HD Then pvFields.fldrptara = -(pvFields.fldrptara)

        ' The same 5-digit whole-number layout.
        strVal = New Text.StringBuilder(3)
        nByteVal = CInt((pvFieldsIntern.InvoiceDivisorBytes(2) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 3
            nByteDBValue = pvFieldsIntern.InvoiceDivisorBytes(3 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrprechnungsteiler = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.InvoiceDivisorBytes(2) And &HF)
        If nByteVal = &HD Then pvFields.fldrprechnungsteiler = -(pvFields.fldrprechnungsteiler)

        ' A single packed digit.
        strVal = New Text.StringBuilder(1)
        nByteVal = CInt((pvFieldsIntern.RoundingDifferenceBytes(0) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 1
            nByteDBValue = pvFieldsIntern.RoundingDifferenceBytes(1 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrprundungsdifferenz = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.RoundingDifferenceBytes(0) And &HF)
        If nByteVal = &HD Then pvFields.fldrprundungsdifferenz = -(pvFields.fldrprundungsdifferenz)

        ' A 9-byte field gives 17 digits, with the separator at index 15 for two decimals. Decimal
        ' holds all 17 digits without rounding.
        strVal = New Text.StringBuilder(9)
        nByteVal = CInt((pvFieldsIntern.TinrBytes(8) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 9
            nByteDBValue = pvFieldsIntern.TinrBytes(9 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        'add decimal separator manual (comma or point)
        pvFields.fldrptinr = Decimal.Parse(strVal.Insert(15, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        nByteVal = CInt(pvFieldsIntern.TinrBytes(8) And &HF)
        If nByteVal = &HD Then pvFields.fldrptinr = -(pvFields.fldrptinr)

        ' A 3-byte field holding a 5-digit whole number.
        strVal = New Text.StringBuilder(3)
        nByteVal = CInt((pvFieldsIntern.ClockBytes(2) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 3
            nByteDBValue = pvFieldsIntern.ClockBytes(3 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.Clock = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.ClockBytes(2) And &HF)
        If nByteVal = &HD Then pvFields.Clock = -(pvFields.Clock)

        ' A 4-byte field holding a 7-digit whole number, decoded like the first field of the
        ' record.
        strVal = New Text.StringBuilder(4)
        nByteVal = CInt((pvFieldsIntern.DeletionDateBytes(3) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 4
            nByteDBValue = pvFieldsIntern.DeletionDateBytes(4 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrploedatum = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.DeletionDateBytes(3) And &HF)
        If nByteVal = &HD Then pvFields.fldrploedatum = -(pvFields.fldrploedatum)

        ' A 2-character text field.
        If pvTrimStrings Then
            pvFields.DeletionText = (New String(pvFieldsIntern.DeletionTextChars)).Trim()
        Else
            pvFields.DeletionText = New String(pvFieldsIntern.DeletionTextChars)
        End If

        ' A 6-byte field holding an 11-digit whole number.
        strVal = New Text.StringBuilder(6)
        nByteVal = CInt((pvFieldsIntern.DeletionInvoiceNumberBytes(5) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 6
            nByteDBValue = pvFieldsIntern.DeletionInvoiceNumberBytes(6 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrploerenr = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.DeletionInvoiceNumberBytes(5) And &HF)
        If nByteVal = &HD Then pvFields.fldrploerenr = -(pvFields.fldrploerenr)

        ' A 7-byte field holding a 13-digit whole number.
        strVal = New Text.StringBuilder(7)
        nByteVal = CInt((pvFieldsIntern.DeletionArticleNumberBytes(6) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 7
            nByteDBValue = pvFieldsIntern.DeletionArticleNumberBytes(7 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.fldrploearnr = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.DeletionArticleNumberBytes(6) And &HF)
        If nByteVal = &HD Then pvFields.fldrploearnr = -(pvFields.fldrploearnr)

        ' A single packed digit.
        strVal = New Text.StringBuilder(1)
        nByteVal = CInt((pvFieldsIntern.PauseAvailableBytes(0) And &HF0) / 16)
        strVal.Insert(0, nByteVal)

        For nByte = 2 To 1
            nByteDBValue = pvFieldsIntern.PauseAvailableBytes(1 - nByte)      'Read one byte of buffer Data Buffer
            nByteVal = CInt(nByteDBValue And &HF)               'last half-byte
            strVal.Insert(0, nByteVal)
            nByteVal = CInt((nByteDBValue And &HF0) / 16)          'first half-byte; (/ 16 instead of /&HF0)
            strVal.Insert(0, nByteVal)
        Next

        pvFields.PauseAvailable = Decimal.Parse(strVal.ToString())
        nByteVal = CInt(pvFieldsIntern.PauseAvailableBytes(0) And &HF)
        If nByteVal = &HD Then pvFields.PauseAvailable = -(pvFields.PauseAvailable)

        ' A 50-character text field and the last one in the record, occupying offsets 316 to 365.
        If pvTrimStrings Then
            pvFields.fldrpguid = (New String(pvFieldsIntern.GuidChars)).Trim()
        Else
            pvFields.fldrpguid = New String(pvFieldsIntern.GuidChars)
        End If

        'END Data record for table KARPSQL (default)
    End Sub

    ''' <summary>
    ''' Encodes pvFields into the record layout and copies it to pPtr2, which must point to at least
    ''' 366 bytes. Each packed value is formatted with the decimals DBtoStruct expects (F0, F2 or
    ''' F3), stripped to digits and written right-aligned; unused leading bytes are zeroed.
    ''' Indicator bytes become 0, and text is space-padded to its width. String properties must not
    ''' be Nothing, because PadRight is called on them.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        'START Data record for table KARPSQL (default)

        Dim nByte As Integer
        Dim nChar As Integer
        Dim sChar As String
        Dim nCharValL As Integer
        Dim nCharValR As Integer
        Dim nSign As Integer

        ' F0 rounds to a whole number; only the first character of the result is checked for a
        ' minus sign.
        sChar = pvFields.fldrpdatum.ToString("F0")
        ' A leading minus selects D for a negative value; everything else, zero included, gets C.
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        ' Characters that fail Cmmn_IsDigit are removed. Scanning from the end keeps the indexes
        ' not yet visited valid after each Remove.
        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        ' nByte starts at the second-last byte, because the last byte is filled separately with
        ' the lowest digit and the sign.
        nByte = 2
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        ' The lowest digit goes into the high nibble and the sign into the low nibble, so for
        ' 1234567 this byte becomes 7C.
        pvFieldsIntern.DateBytes(3) = CByte(nSign + nCharValL * 16)

        ' Pairs are taken from the right, digit nChar - 1 as the high nibble and digit nChar as
        ' the low one. For 1234567 the loop writes 56, 34 and 12 into bytes 2, 1 and 0, and stops
        ' with nByte at -1.
        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.DateBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        ' When one digit is left at index 0 it fills the low nibble of a byte on its own. For 42
        ' the last byte is 2C and byte 2 becomes 04.
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.DateBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            ' Zeroes the leading bytes that were not reached, so nothing from the previous record
            ' survives; for 42, bytes 1 and 0 become 00. If the value has more digits than fit,
            ' the loops stop at nByte = -1 and the leftmost digits are dropped: 12345678 is stored
            ' as 2345678.
            pvFieldsIntern.DateBytes(nByte) = 0
        Next

        ' In the 6-byte field there is room for 11 digits, so nByte starts at 4 and byte 5 carries
        ' the sign. This field and the previous one form key 0.
        sChar = pvFields.fldrprenr.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 4
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.NumberBytes(5) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.NumberBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.NumberBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.NumberBytes(nByte) = 0
        Next

        ' The indicator byte is zeroed, then the text is padded to its 3-character width. PadRight
        ' never shortens a string, so the text is expected to be at most 3 characters.
        pvFieldsIntern.z_010_rpbd_nullable = 0
        pvFieldsIntern.HeaderTextOneChars = pvFields.HeaderTextOne.PadRight(3).ToCharArray()

        ' The same indicator-then-pad step for HeaderTextTwo, with width 3.
        pvFieldsIntern.z_014_rpbd2_nullable = 0
        pvFieldsIntern.HeaderTextTwoChars = pvFields.HeaderTextTwo.PadRight(3).ToCharArray()

        ' The same step for fldrpreart, with width 6.
        pvFieldsIntern.z_018_rpreart_nullable = 0
        pvFieldsIntern.ArticleTypeChars = pvFields.fldrpreart.PadRight(6).ToCharArray()

        ' A whole number in 4 bytes, up to 7 digits, encoded with the same steps as the first
        ' field.
        pvFieldsIntern.z_025_rpdatumzeile_nullable = 0
        sChar = pvFields.fldrpdatumzeile.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 2
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.LineDateBytes(3) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.LineDateBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.LineDateBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.LineDateBytes(nByte) = 0
        Next

        ' A 7-byte field: nByte starts at 5, and up to 13 digits fit.
        pvFieldsIntern.z_030_rparnr_nullable = 0
        sChar = pvFields.fldrparnr.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 5
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.ArticleNumberBytes(6) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.ArticleNumberBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.ArticleNumberBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.ArticleNumberBytes(nByte) = 0
        Next

        ' Another 13-digit field; nByte again starts at 5.
        pvFieldsIntern.z_038_rpbeilhauptartikel_nullable = 0
        sChar = pvFields.fldrpbeilhauptartikel.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 5
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.MainArticleNumberBytes(6) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.MainArticleNumberBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.MainArticleNumberBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.MainArticleNumberBytes(nByte) = 0
        Next

        ' A 13-digit value fills all 7 bytes exactly: six full pair bytes plus the last digit with
        ' its sign.
        pvFieldsIntern.z_046_rpean_nullable = 0
        sChar = pvFields.fldrpean.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 5
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.EanBytes(6) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.EanBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.EanBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.EanBytes(nByte) = 0
        Next

        ' The GroupNumber indicator is zeroed before its 2-byte packed value is written.
        pvFieldsIntern.z_054_rpwgnr_nullable = 0
        sChar = pvFields.GroupNumber.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        ' 2-byte field: start at 0. The pair loop fills at most byte 0; otherwise the digit before
        ' the last goes alone into byte 0. For example, 12 becomes 01 2C and 123 becomes 12 3C.
        nByte = 0
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.GroupNumberBytes(1) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.GroupNumberBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.GroupNumberBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.GroupNumberBytes(nByte) = 0
        Next

        ' A 50-character width for fldrpfilenamegrafbeil.
        pvFieldsIntern.z_057_rpfilenamegrafbeil_nullable = 0
        pvFieldsIntern.GraphicFileNameChars = pvFields.fldrpfilenamegrafbeil.PadRight(50).ToCharArray()

        ' A 30-character width for Description.
        pvFieldsIntern.z_108_rpbez_nullable = 0
        pvFieldsIntern.DescriptionChars = pvFields.Description.PadRight(30).ToCharArray()

        ' A 60-character width for fldrpbezlang.
        pvFieldsIntern.z_139_rpbezlang_nullable = 0
        pvFieldsIntern.LongDescriptionChars = pvFields.fldrpbezlang.PadRight(60).ToCharArray()

        ' A 10-character width for fldrpmee.
        pvFieldsIntern.z_200_rpmee_nullable = 0
        pvFieldsIntern.UnitChars = pvFields.fldrpmee.PadRight(10).ToCharArray()

        ' F3 keeps three decimals, and stripping the separator turns them into implied digits: 1.5
        ' gives 1.500, then 1500, stored as 00 01 50 0C. DBtoStruct puts the separator back at
        ' index 4.
        pvFieldsIntern.z_211_rpmenge_nullable = 0
        sChar = pvFields.fldrpmenge.ToString("F3")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 2
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.QuantityBytes(3) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.QuantityBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.QuantityBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.QuantityBytes(nByte) = 0
        Next

        ' F2 gives two implied decimals: 12.34 becomes 1234 and is stored as 00 01 23 4C. With
        ' more than 7 digits the leftmost are lost, so 123456.78 reads back as 23456.78.
        pvFieldsIntern.z_216_rppreis_nullable = 0
        sChar = pvFields.Price.ToString("F2")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 2
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.PriceBytes(3) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.PriceBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.PriceBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.PriceBytes(nByte) = 0
        Next

        ' The same two-decimal, 4-byte encoding as Price.
        pvFieldsIntern.z_221_rppreis1_nullable = 0
        sChar = pvFields.fldrppreis1.ToString("F2")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 2
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.Price1Bytes(3) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.Price1Bytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.Price1Bytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.Price1Bytes(nByte) = 0
        Next

        ' A 1-byte field: one digit and its sign share the single byte.
        pvFieldsIntern.z_226_rpprebene_nullable = 0
        sChar = pvFields.PriceLevel.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        ' With nByte at -1 neither the pair loop nor the leftover step can run, so only the last
        ' digit is kept: 7 is stored as 7C, and 12 would be stored as 2C.
        nByte = -1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.PriceLevelBytes(0) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.PriceLevelBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.PriceLevelBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.PriceLevelBytes(nByte) = 0
        Next

        ' Written like PriceLevel: one digit and a sign in a single byte.
        pvFieldsIntern.z_228_rpmwebene_nullable = 0
        sChar = pvFields.VatLevel.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = -1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.VatLevelBytes(0) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.VatLevelBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.VatLevelBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.VatLevelBytes(nByte) = 0
        Next

        ' Two decimals in a 3-byte field, with nByte starting at 1: 19.95 becomes 1995 and is
        ' stored as 01 99 5C.
        pvFieldsIntern.z_230_rpmwpr_nullable = 0
        sChar = pvFields.VatPrice.ToString("F2")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.VatPriceBytes(2) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.VatPriceBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.VatPriceBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.VatPriceBytes(nByte) = 0
        Next

        ' One digit and its sign in a single byte.
        pvFieldsIntern.z_234_rpmwkz_nullable = 0
        sChar = pvFields.VatCode.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = -1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.VatCodeBytes(0) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.VatCodeBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.VatCodeBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.VatCodeBytes(nByte) = 0
        Next

        ' Two decimals in 5 bytes: up to 9 digits fit, and nByte starts at 3.
        pvFieldsIntern.z_236_rpbrutto_nullable = 0
        sChar = pvFields.GrossAmount.ToString("F2")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 3
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.GrossAmountBytes(4) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.GrossAmountBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.GrossAmountBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.GrossAmountBytes(nByte) = 0
        Next

        ' The same 5-byte, two-decimal encoding as GrossAmount.
        pvFieldsIntern.z_242_rpbrutto1_nullable = 0
        sChar = pvFields.fldrpbrutto1.ToString("F2")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 3
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.GrossAmount1Bytes(4) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.GrossAmount1Bytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.GrossAmount1Bytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.GrossAmount1Bytes(nByte) = 0
        Next

        ' A one-character width; an empty PriceChange is written as a single space.
        pvFieldsIntern.z_248_rppraend_nullable = 0
        pvFieldsIntern.PriceChangeChars = pvFields.PriceChange.PadRight(1).ToCharArray()

        ' One digit and its sign in a single byte.
        pvFieldsIntern.z_250_rpneutral_nullable = 0
        sChar = pvFields.fldrpneutral.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = -1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.NeutralValueBytes(0) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.NeutralValueBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.NeutralValueBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.NeutralValueBytes(nByte) = 0
        Next

        ' One digit and its sign in a single byte.
        pvFieldsIntern.z_252_rpneutral2_nullable = 0
        sChar = pvFields.fldrpneutral2.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = -1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.NeutralValue2Bytes(0) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.NeutralValue2Bytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.NeutralValue2Bytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.NeutralValue2Bytes(nByte) = 0
        Next

        ' A one-character width for Transaction.
        pvFieldsIntern.z_254_rptrans_nullable = 0
        pvFieldsIntern.TransactionChars = pvFields.Transaction.PadRight(1).ToCharArray()

        ' One digit and its sign in a single byte.
        pvFieldsIntern.z_256_rprabatt_nullable = 0
        sChar = pvFields.fldrprabatt.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = -1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.DiscountBytes(0) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.DiscountBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.DiscountBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.DiscountBytes(nByte) = 0
        Next

        ' Two decimals in 3 bytes, encoded like VatPrice.
        pvFieldsIntern.z_258_rprabattarprozent_nullable = 0
        sChar = pvFields.fldrprabattarprozent.ToString("F2")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.DiscountPercentBytes(2) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.DiscountPercentBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.DiscountPercentBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.DiscountPercentBytes(nByte) = 0
        Next

        ' A whole number in 3 bytes: up to 5 digits, with nByte starting at 1, so 1234 is stored
        ' as 01 23 4C.
        pvFieldsIntern.z_262_rpgramm_nullable = 0
        sChar = pvFields.Gram.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.GramBytes(2) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.GramBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.GramBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.GramBytes(nByte) = 0
        Next

        ' The same 5-digit whole-number encoding.
        pvFieldsIntern.z_266_rptara_nullable = 0
        sChar = pvFields.fldrptara.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.TareBytes(2) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.TareBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.TareBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.TareBytes(nByte) = 0
        Next

        ' The same 5-digit whole-number encoding.
        pvFieldsIntern.z_270_rprechnungsteiler_nullable = 0
        sChar = pvFields.fldrprechnungsteiler.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.InvoiceDivisorBytes(2) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.InvoiceDivisorBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.InvoiceDivisorBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.InvoiceDivisorBytes(nByte) = 0
        Next

        ' One digit and its sign in a single byte.
        pvFieldsIntern.z_274_rprundungsdifferenz_nullable = 0
        sChar = pvFields.fldrprundungsdifferenz.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = -1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.RoundingDifferenceBytes(0) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.RoundingDifferenceBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.RoundingDifferenceBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.RoundingDifferenceBytes(nByte) = 0
        Next

        ' Two decimals in 9 bytes: up to 17 digits fit, and nByte starts at 7.
        pvFieldsIntern.z_276_rptinr_nullable = 0
        sChar = pvFields.fldrptinr.ToString("F2")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 7
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.TinrBytes(8) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.TinrBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.TinrBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.TinrBytes(nByte) = 0
        Next

        ' A 5-digit whole number in 3 bytes.
        pvFieldsIntern.z_286_rpuhrz_nullable = 0
        sChar = pvFields.Clock.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.ClockBytes(2) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.ClockBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.ClockBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.ClockBytes(nByte) = 0
        Next

        ' A 7-digit whole number in 4 bytes.
        pvFieldsIntern.z_290_rploedatum_nullable = 0
        sChar = pvFields.fldrploedatum.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 2
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.DeletionDateBytes(3) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.DeletionDateBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.DeletionDateBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.DeletionDateBytes(nByte) = 0
        Next

        ' A two-character width for DeletionText.
        pvFieldsIntern.z_295_rploebd_nullable = 0
        pvFieldsIntern.DeletionTextChars = pvFields.DeletionText.PadRight(2).ToCharArray()

        ' An 11-digit whole number in 6 bytes, with nByte starting at 4.
        pvFieldsIntern.z_298_rploerenr_nullable = 0
        sChar = pvFields.fldrploerenr.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 4
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.DeletionInvoiceNumberBytes(5) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.DeletionInvoiceNumberBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.DeletionInvoiceNumberBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.DeletionInvoiceNumberBytes(nByte) = 0
        Next

        ' A 13-digit whole number in 7 bytes, with nByte starting at 5.
        pvFieldsIntern.z_305_rploearnr_nullable = 0
        sChar = pvFields.fldrploearnr.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = 5
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.DeletionArticleNumberBytes(6) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.DeletionArticleNumberBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.DeletionArticleNumberBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.DeletionArticleNumberBytes(nByte) = 0
        Next

        ' One digit and its sign in a single byte.
        pvFieldsIntern.z_313_rppauvorh_nullable = 0
        sChar = pvFields.PauseAvailable.ToString("F0")
        If sChar(0) = CStr("-") Then
            nSign = &HD
        Else
            nSign = &HC
        End If

        For nChar = sChar.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(sChar.Chars(nChar)) Then sChar = sChar.Remove(nChar, 1)
        Next

        nByte = -1
        nCharValL = Cmmn_ChrToInt(sChar.Chars(sChar.Length - 1))
        pvFieldsIntern.PauseAvailableBytes(0) = CByte(nSign + nCharValL * 16)

        nChar = sChar.Length - 2
        Do While nChar > 0 And nByte >= 0
            nCharValR = Cmmn_ChrToInt(sChar.Chars(nChar))
            nCharValL = Cmmn_ChrToInt(sChar.Chars(nChar - 1))
            pvFieldsIntern.PauseAvailableBytes(nByte) = CByte(nCharValR + nCharValL * 16)
            nByte -= 1
            nChar -= 2
        Loop
        If nChar >= 0 And nByte >= 0 Then
            pvFieldsIntern.PauseAvailableBytes(nByte) = CByte(Cmmn_ChrToInt(sChar.Chars(nChar)))
            nByte -= 1
        End If

        'manual overwrite (clear unused bytes) 20031106
        For nByte = nByte To 0 Step -1
            pvFieldsIntern.PauseAvailableBytes(nByte) = 0
        Next

        ' The last indicator byte and the 50-character field, which together end the 366-byte
        ' record.
        pvFieldsIntern.z_315_rpguid_nullable = 0
        pvFieldsIntern.GuidChars = pvFields.fldrpguid.PadRight(50).ToCharArray()

        ' Copies the finished structure into the unmanaged buffer. Each char becomes one byte
        ' under the structure's default character set, which is what makes the layout total 366.
        Marshal.StructureToPtr(CType(pvFieldsIntern, Object), pPtr2, True)

        'END Data record for table KARPSQL (default)
    End Sub


    ' Open file with name, permissions
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short
        ' Operation 0 opens pvDataPath. The open mode travels in the key number slot, the owner
        ' name in the data buffer and the file name in the key buffer. The engine fills pvPB,
        ' which every later call on this instance must pass on unchanged. Both unmanaged buffers
        ' are freed after the call, and the status is returned as the engine gave it.
        Dim pResult As Short
        Dim pvPtr4 As IntPtr   'Owner name
        Dim sLenRead As Short
        ' The extra character only reserves room, because the terminator is written over it. For a
        ' 5-byte path the string is 6 bytes and iStrLen is 7; bytes 0-5 are copied and byte 5
        ' becomes 0.
        Dim pvStr As String = pvDataPath & Cmmn_GetChar(32)
        Dim pvPtr3 As IntPtr   'File name
        ' The length is counted with Encoding.Default, the same encoding used for the copy below,
        ' so multibyte characters are sized the same way they are copied.
        Dim iStrLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(pvStr) + 1)

        pvPtr3 = Marshal.AllocHGlobal(iStrLen)
        ' A blank or all-space owner name sends no data buffer at all. It also leaves sLenRead at
        ' 0, which tells the cleanup below that nothing was allocated.
        If pvOwnerName.Trim.Length = 0 Then
            sLenRead = 0
            pvPtr4 = IntPtr.Zero
        Else
            ' The length counts characters, so this expects one byte per character; an encoding
            ' that needs more bytes would have its tail cut off by the copy.
            sLenRead = CShort(pvOwnerName.Length + 1)
            pvPtr4 = Marshal.AllocHGlobal(sLenRead)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvPtr4, sLenRead - 1)
            Cmmn_WriteByte(pvPtr4, sLenRead - 1, CByte(0))
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvStr), 0, pvPtr3, iStrLen - 1)
        Cmmn_WriteByte(pvPtr3, iStrLen - 2, CByte(0))
        ' Status 0 means the file is open and pvPB now identifies it for every other method.
        pResult = BTRCALLID(0, pvPB, pvPtr4, sLenRead, pvPtr3, 255, CShort(Mode), ClientId)

        ' Deallocate handles
        If sLenRead > 0 Then
            ' Freed only when it was allocated, which is exactly when sLenRead is greater than 0.
            Marshal.FreeHGlobal(pvPtr4)
        End If
        Marshal.FreeHGlobal(pvPtr3)
        btrOpen = pResult
    End Function

    ''' <summary>
    ''' The same open sequence as the overload above, made through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim pResult As Short
        Dim pvPtr4 As IntPtr   'Owner name
        Dim sLenRead As Short
        Dim pvStr As String = pvDataPath & Cmmn_GetChar(32)
        Dim pvPtr3 As IntPtr   'File name
        Dim iStrLen As Short = CShort(System.Text.Encoding.Default.GetByteCount(pvStr) + 1)

        pvPtr3 = Marshal.AllocHGlobal(iStrLen)
        If pvOwnerName.Trim.Length = 0 Then
            sLenRead = 0
            pvPtr4 = IntPtr.Zero
        Else
            sLenRead = CShort(pvOwnerName.Length + 1)
            pvPtr4 = Marshal.AllocHGlobal(sLenRead)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, pvPtr4, sLenRead - 1)
            Cmmn_WriteByte(pvPtr4, sLenRead - 1, CByte(0))
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvStr), 0, pvPtr3, iStrLen - 1)
        Cmmn_WriteByte(pvPtr3, iStrLen - 2, CByte(0))
        pResult = BTRCALL(0, pvPB, pvPtr4, sLenRead, pvPtr3, 255, CShort(Mode))

        ' Deallocate handles
        If sLenRead > 0 Then
            Marshal.FreeHGlobal(pvPtr4)
        End If
        Marshal.FreeHGlobal(pvPtr3)
        btrOpen = pResult
    End Function

    ' Close file
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        ' Operation 1 releases the file identified by pvPB; it needs neither a data buffer nor a
        ' key buffer.
        btrClose = BTRCALLID(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' The close without a client id.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        btrClose = BTRCALL(1, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function

    ' Insert record with key
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Operation 2 writes pvFields as a new record. The data buffer must be as large as
        ' FieldsClass_priv, because StructtoDB copies that whole structure into it.
        Dim pResult As Short
        Dim pvPtr2 As IntPtr     'Data Buffer
        Dim iDBL As Short = 366                 'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        ' The engine writes the new record's key into this buffer; nothing is put in it before the
        ' call.
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)     'Key Buffer

        ' Finally frees both buffers even when StructtoDB throws, for example on a Nothing string
        ' property.
        Try
            StructtoDB(pvPtr2)
            pResult = BTRCALLID(2, pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
            ' A negative key number such as NoCurrencyChange returns no key, so KBtoVar is
            ' skipped. Otherwise pvKeys is refreshed, but only on status 0.
            If Key_nr >= 0 AndAlso pResult = 0 Then
                KBtoVar(pvPtr4, CShort(Key_nr))
            End If
        Finally
            Marshal.FreeHGlobal(pvPtr4)
            Marshal.FreeHGlobal(pvPtr2)
        End Try
        btrInsert = pResult
    End Function

    ''' <summary>
    ''' The same insert through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr     'Data Buffer
        Dim iDBL As Short = 366               'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)     'Key Buffer

        Try
            StructtoDB(pvPtr2)
            pResult = BTRCALL(2, pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso pResult = 0 Then
                KBtoVar(pvPtr4, CShort(Key_nr))
            End If
        Finally
            Marshal.FreeHGlobal(pvPtr4)
            Marshal.FreeHGlobal(pvPtr2)
        End Try
        btrInsert = pResult
    End Function


    ' Update record having the key
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Operation 3 rewrites the current record, the one last fetched through pvPB, with the
        ' contents of pvFields, so a successful read must come first. Key handling and cleanup are
        ' the same as in btrInsert.
        Dim pResult As Short
        Dim pvPtr2 As IntPtr     'Data Buffer
        Dim iDBL As Short = 366              'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)     'Key Buffer

        Try
            StructtoDB(pvPtr2)
            pResult = BTRCALLID(3, pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
            If Key_nr >= 0 AndAlso pResult = 0 Then
                KBtoVar(pvPtr4, CShort(Key_nr))
            End If
        Finally
            Marshal.FreeHGlobal(pvPtr4)
            Marshal.FreeHGlobal(pvPtr2)
        End Try
        btrUpdate = pResult
    End Function

    ''' <summary>
    ''' The same update through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr     'Data Buffer
        Dim iDBL As Short = 366             'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)     'Key Buffer

        Try
            StructtoDB(pvPtr2)
            pResult = BTRCALL(3, pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso pResult = 0 Then
                KBtoVar(pvPtr4, CShort(Key_nr))
            End If
        Finally
            Marshal.FreeHGlobal(pvPtr4)
            Marshal.FreeHGlobal(pvPtr2)
        End Try
        btrUpdate = pResult
    End Function

    ' Delete record having the current position
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        ' Operation 4 removes the record at pvPB's current position, so a successful get or step
        ' must come first. pvFields keeps the deleted record's values.
        btrDelete = BTRCALLID(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' The delete without a client id.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        btrDelete = BTRCALL(4, pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function

    ' Get record (equal)
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock, which adds 0 to the operation code.
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The lock bias is added to the operation code, so Single_No_Wait_Record_Lock gives 200 + 5 =
    ''' 205. The key buffer must hold the search value when the call is made, which is why VartoKB
    ''' runs on it first. On status 0 the record goes to pvFields and the returned key to pvKeys.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr   'Data Buffer
        Dim iDBL As Short = 366

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)   'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 5), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        ' On any non-zero status, such as a key that is not found, pvFields and pvKeys keep the
        ' previous record's values.
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetEqual = pResult
    End Function

    ''' <summary>
    ''' The equal lookup through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr   'Data Buffer
        Dim iDBL As Short = 366

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)   'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 5), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetEqual = pResult
    End Function

    ' Get record (next)
    '   To be used in direction: from First to Last
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        ' Operation 6 plus the lock bias. A fresh key buffer goes through VartoKB on every call,
        ' and the engine continues from the position held in pvPB along key Key_nr.
        Dim pResult As Short
        Dim pvPtr2 As IntPtr   'Data Buffer
        Dim iDBL As Short = 366

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)   'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 6), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        ' On success both pvFields and pvKeys are refreshed from the record just read.
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If

        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetNext = pResult
    End Function

    ''' <summary>
    ''' The same forward step through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr   'Data Buffer
        Dim iDBL As Short = 366

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)   'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 6), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If

        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetNext = pResult
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Keeps the key buffer between calls. When KeyBuffer is zero, a 255-byte buffer is allocated,
    ''' passed through VartoKB and handed back through the ByRef parameter; later calls pass it on
    ''' unchanged, so the engine sees the key it returned last. The caller owns that buffer and must
    ''' release it with Marshal.FreeHGlobal. pvKeys is not updated here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pvPtr2 As IntPtr   'Data Buffer
        Dim iDBL As Short = 366               'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pResult As Short

        ' IntPtr.Zero marks the first call of a scan.
        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 6), pvPB, pvPtr2, iDBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If pResult = 0 Then
                DBtoStruct(pvPtr2, iDBL)
            End If
        Else
            ' The buffer contents from the previous call are passed on exactly as the engine left
            ' them.
            pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 6), pvPB, pvPtr2, iDBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)

            If pResult = 0 Then
                DBtoStruct(pvPtr2, iDBL)
            End If

        End If

        Marshal.FreeHGlobal(pvPtr2)

        btrGetNext = pResult
    End Function


    ''' <summary>
    ''' The same persistent-key-buffer form through BTRCALL; the caller still frees KeyBuffer.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvPtr2 As IntPtr   'Data Buffer
        Dim iDBL As Short = 366               'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pResult As Short

        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            pResult = BTRCALL(CShort(CShort(Lock_Bias) + 6), pvPB, pvPtr2, iDBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If pResult = 0 Then
                DBtoStruct(pvPtr2, iDBL)
            End If
        Else
            pResult = BTRCALL(CShort(CShort(Lock_Bias) + 6), pvPB, pvPtr2, iDBL, KeyBuffer, pbKBL, CShort(Key_nr))

            If pResult = 0 Then
                DBtoStruct(pvPtr2, iDBL)
            End If
        End If

        Marshal.FreeHGlobal(pvPtr2)

        btrGetNext = pResult
    End Function


    ''' <summary>
    ''' Defaults to NoRecordLock and passes KeyBuffer through, so any allocation still reaches the
    ''' caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function


    ''' <summary>
    ''' Defaults to NoRecordLock without a client id, with the same KeyBuffer ownership.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function


    ' Get record (previous)
    '   To be used in direction: from Last to First
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        ' Operation 7 plus the lock bias; otherwise the same sequence as btrGetNext, moving
        ' backwards along the key.
        Dim pResult As Short
        Dim pvPtr2 As IntPtr   'Data Buffer
        Dim iDBL As Short = 366

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)  'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 7), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetPrevious = pResult
    End Function

    ''' <summary>
    ''' The backward step through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr   'Data Buffer
        Dim iDBL As Short = 366

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)   'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 7), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetPrevious = pResult
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    '------------------------------------------------------------------------
    'compatible calls with existing VB programs
    '------------------------------------------------------------------------
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        ' The persistent-key-buffer form for backward scans. A zero KeyBuffer gets a new 255-byte
        ' buffer that the caller must free later, and pvKeys is not updated.
        Dim pvPtr2 As IntPtr     'Data Buffer
        Dim iDBL As Short = 366               'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pResult As Short

        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 7), pvPB, pvPtr2, iDBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If pResult = 0 Then
                DBtoStruct(pvPtr2, iDBL)
            End If
        Else
            pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 7), pvPB, pvPtr2, iDBL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If pResult = 0 Then
                DBtoStruct(pvPtr2, iDBL)
            End If
        End If

        Marshal.FreeHGlobal(pvPtr2)
        btrGetPrevious = pResult
    End Function

    ''' <summary>
    ''' The same backward form through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pvPtr2 As IntPtr     'Data Buffer
        Dim iDBL As Short = 366               'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pResult As Short

        If (KeyBuffer.Equals(IntPtr.Zero)) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            pResult = BTRCALL(CShort(CShort(Lock_Bias) + 7), pvPB, pvPtr2, iDBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If pResult = 0 Then
                DBtoStruct(pvPtr2, iDBL)
            End If
        Else
            pResult = BTRCALL(CShort(CShort(Lock_Bias) + 7), pvPB, pvPtr2, iDBL, KeyBuffer, pbKBL, CShort(Key_nr))
            If pResult = 0 Then
                DBtoStruct(pvPtr2, iDBL)
            End If
        End If

        Marshal.FreeHGlobal(pvPtr2)
        btrGetPrevious = pResult
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock; the KeyBuffer reference passes straight through.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock without a client id.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    '------------------------------------------------------------------------
    '------------------------------------------------------------------------

    ' Get record (greater than)
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus the lock bias fetches the first record whose key is greater than the key
    ''' buffer's value; with Multiple_Wait_Record_Lock the code is 300 + 8 = 308.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr                          'Data Buffer
        Dim iDBL As Short = 366                           'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)                          'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 8), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetGreater = pResult
    End Function

    ''' <summary>
    ''' The greater-than lookup through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr     'Data Buffer
        Dim iDBL As Short = 366  'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)     'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 8), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetGreater = pResult
    End Function

    ' Get record (greater than or equal)
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus the lock bias fetches the first record whose key is greater than or equal
    ''' to the key buffer's value; a matching key returns that record itself.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr      'Data Buffer
        Dim iDBL As Short = 366   'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)      'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 9), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetGreaterThanOrEqual = pResult
    End Function

    ''' <summary>
    ''' The same lookup through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr    'Data Buffer
        Dim iDBL As Short = 366               'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)    'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 9), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetGreaterThanOrEqual = pResult
    End Function

    ' Get record (less than)
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus the lock bias fetches the nearest record with a smaller key; with
    ''' Single_Wait_Record_Lock the code becomes 110.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr            'Data Buffer
        Dim iDBL As Short = 366         'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)            'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 10), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetLessThan = pResult
    End Function

    ''' <summary>
    ''' The less-than lookup through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr        'Data Buffer
        Dim iDBL As Short = 366     'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)        'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 10), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetLessThan = pResult
    End Function

    ' Get record (less than or equal)
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus the lock bias fetches the nearest record whose key is less than or equal
    ''' to the key buffer's value.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 366                'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)         'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 11), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetLessThanOrEqual = pResult
    End Function

    ''' <summary>
    ''' The same lookup through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 366                'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)         'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 11), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetLessThanOrEqual = pResult
    End Function

    ' Get record (First)
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 needs no search value, so VartoKB is not called. The engine writes the first
    ''' key into the buffer, and KBtoVar decodes it on success when Key_nr is 0.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short       'Result
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 366                'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)         'Key Buffer

        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 12), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetFirst = pResult
    End Function

    ''' <summary>
    ''' The get-first through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short       'Result
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 366                'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)         'Key Buffer

        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 12), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetFirst = pResult
    End Function


    ' Get record (Last)
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 is the mirror of btrGetFirst: the last record along the key, read without a
    ''' search value.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short       'Result
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 366               'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)         'Key Buffer

        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 13), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetLast = pResult
    End Function


    ''' <summary>
    ''' The get-last through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short       'Result
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 366               'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)         'Key Buffer

        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 13), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetLast = pResult
    End Function

    'Get file's Statistics
    Public Overridable Function btrGetStat() As Short
        ' Operation 15 with key number -1. On status 0 the first ten bytes of the data buffer are
        ' read: record length and page size as 2-byte values at offsets 0 and 2, index count and
        ' file version as single bytes at 4 and 5, and record count as a 4-byte value at 6.
        Dim pResult As Short
        Dim pvPtr2 As IntPtr       'Data Buffer
        Dim iDBl As Short = 366    'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBl)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)     'Key Buffer

        pResult = BTRCALL(15, pvPB, pvPtr2, iDBl, pvPtr4, pbKBL, -1)
        If pResult = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(pvPtr2, 0)
        End If
        If pResult = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(pvPtr2, 2)
        End If
        If pResult = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pvPtr2, 4)
        End If
        If pResult = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(pvPtr2, 5)
        End If
        If pResult = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(pvPtr2, 6)
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrGetStat = pResult
    End Function

    'Set Directory into which files will be opened
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short
        ' Operation 17 needs no position block. The directory goes in the key buffer as an
        ' ANSI string with a zero terminator; an empty pvDirectory sends just the terminator.
        Dim pvPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)       'Directory name

        ' GetByteCount sets the allocation size, the copy count and the terminator offset alike,
        ' so all three agree: for a 7-byte directory, bytes 0-6 hold the text and byte 7 the zero.
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pvPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))

        btrSetDirectory = BTRCALLID(17, Nothing, IntPtr.Zero, 0, pvPtr, 0, 0, ClientId)
        Marshal.FreeHGlobal(pvPtr)
    End Function

    ''' <summary>
    ''' The same directory text is sent through BTRCALL, without a client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim pvPtr As IntPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)       'Directory name

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pvPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))

        btrSetDirectory = BTRCALL(17, Nothing, IntPtr.Zero, 0, pvPtr, 0, 0)
        Marshal.FreeHGlobal(pvPtr)
    End Function

    'Get Directory into which files will be opened
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short
        ' Operation 18 writes the current directory into the 255-byte buffer, with the drive
        ' number in the key number slot. pvDirectory is replaced only on status 0, reading up to
        ' the first zero byte as ANSI text.
        Dim pvPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)   'Directory name
        Dim pResult As Short

        pResult = BTRCALLID(18, Nothing, IntPtr.Zero, 0, pvPtr, pbKBL, Disk_Drive_nr, ClientId)
        If pResult = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(pvPtr)
        End If
        Marshal.FreeHGlobal(pvPtr)
        btrGetDirectory = pResult
    End Function

    ''' <summary>
    ''' The directory query through BTRCALL; pvDirectory changes only on status 0.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim pvPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)   'Directory name
        Dim pResult As Short

        pResult = BTRCALL(18, Nothing, IntPtr.Zero, 0, pvPtr, pbKBL, Disk_Drive_nr)
        If pResult = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(pvPtr)
        End If
        Marshal.FreeHGlobal(pvPtr)
        btrGetDirectory = pResult
    End Function

    'Get current position
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        ' Operation 22 writes the current record's 4-byte position into the memory that Position
        ' points to, so the caller must supply at least 4 bytes there. The pointer itself is not
        ' reassigned. btrGetDirectRecord and btrUnlock take this value back.
        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' The position query through BTRCALL, with the same 4-byte requirement.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        btrGetPosition = BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function

    ' Position record
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 23 plus the lock bias expects the 4-byte position at the start of the data buffer,
    ''' so it is copied there from Position before the call; the engine then overwrites the buffer
    ''' with the record. Key_nr chooses the key that later get-next calls follow, and pvKeys is not
    ''' updated.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 366               'Defined in btrieve-function (maximum estimate)

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)     'Key Buffer
        Cmmn_WriteInt32(pvPtr2, 0, Cmmn_ReadInt32(Position, 0))
        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 23), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)

        btrGetDirectRecord = pResult
    End Function

    ''' <summary>
    ''' The direct fetch through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 366               'Defined in btrieve-function (maximum estimate)

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)     'Key Buffer
        Cmmn_WriteInt32(pvPtr2, 0, Cmmn_ReadInt32(Position, 0))
        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 23), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)

        btrGetDirectRecord = pResult
    End Function

    ' Step to next record
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 24 plus the lock bias steps in physical order and sends no key buffer, so only
    ''' pvFields changes on success.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 366               'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)

        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 24), pvPB, pvPtr2, iDBL, IntPtr.Zero, 0, 0, ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If
        Marshal.FreeHGlobal(pvPtr2)

        btrStepNext = pResult
    End Function

    ''' <summary>
    ''' The physical step through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr              'Data Buffer
        Dim iDBL As Short = 366                   'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)

        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 24), pvPB, pvPtr2, iDBL, IntPtr.Zero, 0, 0)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If

        Marshal.FreeHGlobal(pvPtr2)

        btrStepNext = pResult
    End Function

    'Unlock single or multiple records
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        ' Operation 27 takes the Unlock value in the key number slot. A position is sent, with
        ' length 4, only when Position is non-zero, which OneRecordFromMultipleRecordLock needs in
        ' order to name the record. For an IntPtr, Nothing equals IntPtr.Zero, so both tests check
        ' the same thing.
        Dim iLen As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            iLen = 0
        Else
            iLen = 4
        End If
        btrUnlock = BTRCALLID(27, pvPB, Position, iLen, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
    End Function

    ''' <summary>
    ''' The unlock through BTRCALL, with the same rule for the length.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim iLen As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            iLen = 0
        Else
            iLen = 4
        End If
        btrUnlock = BTRCALL(27, pvPB, Position, iLen, IntPtr.Zero, 0, CShort(UnlockKey))
    End Function

    'Clear owner of file
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        ' Operation 30 removes the owner name from the open file; no buffers are passed.
        btrClearOwner = BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' The owner removal without a client id.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

    ' Step to First record

    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus the lock bias reads the first record in physical order; pvKeys is not
    ''' touched.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr              'Data Buffer
        Dim iDBL As Short = 366                   'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)

        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 33), pvPB, pvPtr2, iDBL, IntPtr.Zero, 0, 0, ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If
        Marshal.FreeHGlobal(pvPtr2)

        btrStepFirst = pResult
    End Function

    ''' <summary>
    ''' The step-first through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr              'Data Buffer
        Dim iDBL As Short = 366                   'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)

        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 33), pvPB, pvPtr2, iDBL, IntPtr.Zero, 0, 0)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If
        Marshal.FreeHGlobal(pvPtr2)

        btrStepFirst = pResult
    End Function

    ' Step to Last record

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 34 plus the lock bias reads the last record in physical order.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr                  'Data Buffer
        Dim iDBL As Short = 366                       'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)

        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 34), pvPB, pvPtr2, iDBL, IntPtr.Zero, 0, 0, ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If
        Marshal.FreeHGlobal(pvPtr2)

        btrStepLast = pResult
    End Function

    ''' <summary>
    ''' The step-last through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr                  'Data Buffer
        Dim iDBL As Short = 366                       'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)

        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 34), pvPB, pvPtr2, iDBL, IntPtr.Zero, 0, 0)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If
        Marshal.FreeHGlobal(pvPtr2)

        btrStepLast = pResult
    End Function

    ' Step to Previous record
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 35 plus the lock bias moves back one record in physical order from pvPB's current
    ''' position.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr                   'Data Buffer
        Dim iDBL As Short = 366                        'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)

        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 35), pvPB, pvPtr2, iDBL, IntPtr.Zero, 0, 0, ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If
        Marshal.FreeHGlobal(pvPtr2)

        btrStepPrevious = pResult
    End Function

    ''' <summary>
    ''' The backward physical step through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr                   'Data Buffer
        Dim iDBL As Short = 366                        'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)

        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 35), pvPB, pvPtr2, iDBL, IntPtr.Zero, 0, 0)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If
        Marshal.FreeHGlobal(pvPtr2)

        btrStepPrevious = pResult
    End Function

    ' Insert multiple records
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        ' Operation 40 inserts every entry of pvFieldsExtr in one call. The buffer holds a 2-byte
        ' count, then 368 bytes per record (the 366-byte record plus its 2-byte length), so 3
        ' records need 2 + 3*368 = 1106 bytes. CShort allows 89 records (32754 bytes); 90 records
        ' exceed 32767 and throw an OverflowException.
        Dim pResult As Short
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = CShort((368 * pvFieldsExtr.Length) + 2)

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)          'Key Buffer

        ' VartoDB_ext writes into the buffer before the engine sees it.
        VartoDB_ext(pvPtr2)

        pResult = BTRCALLID(40, pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        If Key_nr >= 0 AndAlso pResult = 0 Then
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        ' The engine leaves the number of records inserted in the first two bytes. This is read
        ' even on a non-zero status, so a partial insert still reports how many records went in.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pvPtr2, 0)
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrInsertExtended = pResult
    End Function

    ''' <summary>
    ''' The batch insert through BTRCALL, with the same size limit.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = CShort((368 * pvFieldsExtr.Length) + 2)

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)          'Key Buffer

        VartoDB_ext(pvPtr2)

        pResult = BTRCALL(40, pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso pResult = 0 Then
            KBtoVar(pvPtr4, CShort(Key_nr))
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pvPtr2, 0)
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrInsertExtended = pResult
    End Function

    'Get record by percentage
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        ' Defaults to NoRecordLock.
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Defaults to NoRecordLock, with no client id.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 44 plus the lock bias reads the record at a relative position. The percentage goes
    ''' as a 2-byte value into the start of the data buffer, which the engine then replaces with the
    ''' record. pvKeys is not updated.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short
        Dim pResult As Short       'Result
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 366                'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)     'Key Buffer

        Cmmn_WriteInt16(pvPtr2, 0, Percentage)

        pResult = BTRCALLID(CShort(CShort(Lock_Bias) + 44), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If

        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)

        btrGetByPercentage = pResult
    End Function

    ''' <summary>
    ''' The percentage fetch through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim pResult As Short       'Result
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 366                'Adjust this value if Layout of structure changed!

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)     'Key Buffer

        Cmmn_WriteInt16(pvPtr2, 0, Percentage)

        pResult = BTRCALL(CShort(CShort(Lock_Bias) + 44), pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            DBtoStruct(pvPtr2, iDBL)
        End If

        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)

        btrGetByPercentage = pResult
    End Function

    '   Find record by percentage
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short
        ' Operation 45 reports a percentage position for the value that VartoKB puts in the key
        ' buffer. On status 0 the 2-byte result is read from the 4-byte data buffer into
        ' Percentage; otherwise Percentage keeps the caller's value.
        Dim pResult As Short
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 4                  'Data buffer length

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)          'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))

        pResult = BTRCALLID(45, pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr), ClientId)
        If pResult = 0 Then
            Percentage = Cmmn_ReadInt16(pvPtr2, 0)
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrFindPercentage = pResult

    End Function

    ''' <summary>
    ''' The same percentage query through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim pResult As Short
        Dim pvPtr2 As IntPtr          'Data Buffer
        Dim iDBL As Short = 4                  'Data buffer length

        pvPtr2 = Marshal.AllocHGlobal(iDBL)
        Dim pvPtr4 As IntPtr = Marshal.AllocHGlobal(pbKBL)          'Key Buffer

        VartoKB(pvPtr4, CShort(Key_nr))
        pResult = BTRCALL(45, pvPB, pvPtr2, iDBL, pvPtr4, pbKBL, CShort(Key_nr))
        If pResult = 0 Then
            Percentage = Cmmn_ReadInt16(pvPtr2, 0)
        End If
        Marshal.FreeHGlobal(pvPtr4)
        Marshal.FreeHGlobal(pvPtr2)
        btrFindPercentage = pResult

    End Function

    '--------------------------------------------------------------------
    'Related to Structure: KeysStruct
    '--------------------------------------------------------------------
    Public Class KeysStruct
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Created together with its owner, so idx00_key0 is not Nothing unless a caller assigns
        ''' Nothing. The getter returns this same instance, so changes to its segments go straight
        ''' into pvKeys.
        ''' </summary>
        Private idx00_key0_priv As New DateAndNumberKey
        Public Property idx00_key0() As DateAndNumberKey
            Get
                idx00_key0 = idx00_key0_priv
            End Get
            Set(ByVal Value As DateAndNumberKey)
                idx00_key0_priv = Value
            End Set
        End Property

        ''' <summary>
        ''' The two segments in the order they lie in the key buffer: sgm00 from bytes 0-3 and sgm01
        ''' from bytes 4-9.
        ''' </summary>
        Public Class DateAndNumberKey

            Public Sub New()
            End Sub

            ''' <summary>
            ''' KBtoVar writes this from key bytes 0-3; it holds up to 7 digits.
            ''' </summary>
            Private sgm00_rpdatum_priv As Decimal = Convert.ToDecimal(0)
            Public Property sgm00_rpdatum() As Decimal
                Get
                    sgm00_rpdatum = sgm00_rpdatum_priv
                End Get
                Set(ByVal Value As Decimal)
                    sgm00_rpdatum_priv = Value
                End Set
            End Property

            ''' <summary>
            ''' KBtoVar writes this from key bytes 4-9; it holds up to 11 digits.
            ''' </summary>
            Private sgm01_rprenr_priv As Decimal = Convert.ToDecimal(0)
            Public Property sgm01_rprenr() As Decimal
                Get
                    sgm01_rprenr = sgm01_rprenr_priv
                End Get
                Set(ByVal Value As Decimal)
                    sgm01_rprenr_priv = Value
                End Set
            End Property

        End Class
    End Class

    '--------------------------------------------------------------------
    'Record layout in the data buffer
    '--------------------------------------------------------------------
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=366)>
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' With Pack:=1 and the default ANSI character set, every element takes one byte and the
        ''' fields add up to the declared 366. The number in each indicator's name is its offset:
        ''' z_010 follows 4 + 6 bytes. The two key fields at offsets 0-9 have no indicator.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateBytes() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend NumberBytes() As Byte
        ''' <summary>
        ''' StructtoDB writes 0 into every indicator byte, and DBtoStruct never reads them.
        ''' </summary>
        Friend z_010_rpbd_nullable As Byte
        ''' <summary>
        ''' initi allocates no char arrays, because StructtoDB assigns them fresh from
        ''' PadRight(...).ToCharArray().
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend HeaderTextOneChars() As Char
        Friend z_014_rpbd2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend HeaderTextTwoChars() As Char
        Friend z_018_rpreart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend ArticleTypeChars() As Char
        Friend z_025_rpdatumzeile_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineDateBytes() As Byte
        Friend z_030_rparnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend ArticleNumberBytes() As Byte
        Friend z_038_rpbeilhauptartikel_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend MainArticleNumberBytes() As Byte
        Friend z_046_rpean_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend EanBytes() As Byte
        Friend z_054_rpwgnr_nullable As Byte
        ''' <summary>
        ''' Occupies offsets 55-56, directly after its indicator at 54.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GroupNumberBytes() As Byte
        Friend z_057_rpfilenamegrafbeil_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend GraphicFileNameChars() As Char
        Friend z_108_rpbez_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend DescriptionChars() As Char
        Friend z_139_rpbezlang_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend LongDescriptionChars() As Char
        Friend z_200_rpmee_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend UnitChars() As Char
        Friend z_211_rpmenge_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend QuantityBytes() As Byte
        Friend z_216_rppreis_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PriceBytes() As Byte
        Friend z_221_rppreis1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Price1Bytes() As Byte
        Friend z_226_rpprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceLevelBytes() As Byte
        Friend z_228_rpmwebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VatLevelBytes() As Byte
        Friend z_230_rpmwpr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend VatPriceBytes() As Byte
        Friend z_234_rpmwkz_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VatCodeBytes() As Byte
        Friend z_236_rpbrutto_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend GrossAmountBytes() As Byte
        Friend z_242_rpbrutto1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend GrossAmount1Bytes() As Byte
        Friend z_248_rppraend_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceChangeChars() As Char
        Friend z_250_rpneutral_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NeutralValueBytes() As Byte
        Friend z_252_rpneutral2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend NeutralValue2Bytes() As Byte
        Friend z_254_rptrans_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TransactionChars() As Char
        Friend z_256_rprabatt_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DiscountBytes() As Byte
        Friend z_258_rprabattarprozent_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiscountPercentBytes() As Byte
        Friend z_262_rpgramm_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend GramBytes() As Byte
        Friend z_266_rptara_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend TareBytes() As Byte
        Friend z_270_rprechnungsteiler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend InvoiceDivisorBytes() As Byte
        Friend z_274_rprundungsdifferenz_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RoundingDifferenceBytes() As Byte
        Friend z_276_rptinr_nullable As Byte
        ''' <summary>
        ''' Nine bytes at offsets 277-285, the longest packed field.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend TinrBytes() As Byte
        Friend z_286_rpuhrz_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ClockBytes() As Byte
        Friend z_290_rploedatum_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DeletionDateBytes() As Byte
        Friend z_295_rploebd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DeletionTextChars() As Char
        Friend z_298_rploerenr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend DeletionInvoiceNumberBytes() As Byte
        Friend z_305_rploearnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend DeletionArticleNumberBytes() As Byte
        Friend z_313_rppauvorh_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PauseAvailableBytes() As Byte
        Friend z_315_rpguid_nullable As Byte
        ''' <summary>
        ''' Occupies offsets 316-365, which closes the 366-byte record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend GuidChars() As Char

        ''' <summary>
        ''' Allocates each packed-number array with the length its SizeConst declares (upper bound =
        ''' size - 1), so StructtoDB can index them before any record has been read.
        ''' </summary>
        Friend Sub initi()
            DateBytes = New Byte(3) {}
            NumberBytes = New Byte(5) {}
            LineDateBytes = New Byte(3) {}
            ArticleNumberBytes = New Byte(6) {}
            MainArticleNumberBytes = New Byte(6) {}
            EanBytes = New Byte(6) {}
            GroupNumberBytes = New Byte(1) {}
            QuantityBytes = New Byte(3) {}
            PriceBytes = New Byte(3) {}
            Price1Bytes = New Byte(3) {}
            PriceLevelBytes = New Byte(0) {}
            VatLevelBytes = New Byte(0) {}
            VatPriceBytes = New Byte(2) {}
            VatCodeBytes = New Byte(0) {}
            GrossAmountBytes = New Byte(4) {}
            GrossAmount1Bytes = New Byte(4) {}
            NeutralValueBytes = New Byte(0) {}
            NeutralValue2Bytes = New Byte(0) {}
            DiscountBytes = New Byte(0) {}
            DiscountPercentBytes = New Byte(2) {}
            GramBytes = New Byte(2) {}
            TareBytes = New Byte(2) {}
            InvoiceDivisorBytes = New Byte(2) {}
            RoundingDifferenceBytes = New Byte(0) {}
            TinrBytes = New Byte(8) {}
            ClockBytes = New Byte(2) {}
            DeletionDateBytes = New Byte(3) {}
            DeletionInvoiceNumberBytes = New Byte(5) {}
            DeletionArticleNumberBytes = New Byte(6) {}
            PauseAvailableBytes = New Byte(0) {}
        End Sub
    End Structure

    '--------------------------------------------------------------------
    'Fields of one record
    '--------------------------------------------------------------------
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Defaults are zero and String.Empty, so a new instance passes through StructtoDB without
        ''' PadRight meeting Nothing.
        ''' </summary>
        Private fldrpdatum_priv As Decimal = Convert.ToDecimal(0)
        Private fldrprenr_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' Backing-field names do not always match their property: fldrpbd_priv backs
        ''' HeaderTextOne, fldrpwgnr_priv backs GroupNumber and fldrpbez_priv backs Description.
        ''' </summary>
        Private fldrpbd_priv As String = String.Empty
        Private fldrpbd2_priv As String = String.Empty
        Private fldrpreart_priv As String = String.Empty
        Private fldrpdatumzeile_priv As Decimal = Convert.ToDecimal(0)
        Private fldrparnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpbeilhauptartikel_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpean_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpwgnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpfilenamegrafbeil_priv As String = String.Empty
        Private fldrpbez_priv As String = String.Empty
        Private fldrpbezlang_priv As String = String.Empty
        Private fldrpmee_priv As String = String.Empty
        Private fldrpmenge_priv As Decimal = Convert.ToDecimal(0)
        Private fldrppreis_priv As Decimal = Convert.ToDecimal(0)
        Private fldrppreis1_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpprebene_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpmwebene_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpmwpr_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpmwkz_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpbrutto_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpbrutto1_priv As Decimal = Convert.ToDecimal(0)
        Private fldrppraend_priv As String = String.Empty
        Private fldrpneutral_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpneutral2_priv As Decimal = Convert.ToDecimal(0)
        Private fldrptrans_priv As String = String.Empty
        Private fldrprabatt_priv As Decimal = Convert.ToDecimal(0)
        Private fldrprabattarprozent_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpgramm_priv As Decimal = Convert.ToDecimal(0)
        Private fldrptara_priv As Decimal = Convert.ToDecimal(0)
        Private fldrprechnungsteiler_priv As Decimal = Convert.ToDecimal(0)
        Private fldrprundungsdifferenz_priv As Decimal = Convert.ToDecimal(0)
        Private fldrptinr_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpuhrz_priv As Decimal = Convert.ToDecimal(0)
        Private fldrploedatum_priv As Decimal = Convert.ToDecimal(0)
        Private fldrploebd_priv As String = String.Empty
        Private fldrploerenr_priv As Decimal = Convert.ToDecimal(0)
        Private fldrploearnr_priv As Decimal = Convert.ToDecimal(0)
        Private fldrppauvorh_priv As Decimal = Convert.ToDecimal(0)
        Private fldrpguid_priv As String = String.Empty

        ''' <summary>
        ''' Each setter raises this only when the value actually changes. DBtoStruct assigns through
        ''' these setters, so reading a record raises it for every field that differs from the
        ''' record before.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Decimal inequality ignores scale: setting 1.0 over 1.00 raises no event and keeps the
        ''' stored 1.00.
        ''' </summary>
        Public Property fldrpdatum() As Decimal
            Get
                fldrpdatum = fldrpdatum_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpdatum_priv <> Value Then
                    fldrpdatum_priv = Value
                    OnPropertyChanged("fldrpdatum")
                End If
            End Set
        End Property

        Public Property fldrprenr() As Decimal
            Get
                fldrprenr = fldrprenr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrprenr_priv <> Value Then
                    fldrprenr_priv = Value
                    OnPropertyChanged("fldrprenr")
                End If
            End Set
        End Property

        ''' <summary>
        ''' VB string comparison treats Nothing as an empty string, so setting Nothing over
        ''' String.Empty leaves the empty string in place and raises nothing.
        ''' </summary>
        Public Property HeaderTextOne() As String
            Get
                HeaderTextOne = fldrpbd_priv
            End Get
            Set(ByVal Value As String)
                If fldrpbd_priv <> Value Then
                    fldrpbd_priv = Value
                    OnPropertyChanged("HeaderTextOne")
                End If
            End Set
        End Property

        Public Property HeaderTextTwo() As String
            Get
                HeaderTextTwo = fldrpbd2_priv
            End Get
            Set(ByVal Value As String)
                If fldrpbd2_priv <> Value Then
                    fldrpbd2_priv = Value
                    OnPropertyChanged("HeaderTextTwo")
                End If
            End Set
        End Property

        Public Property fldrpreart() As String
            Get
                fldrpreart = fldrpreart_priv
            End Get
            Set(ByVal Value As String)
                If fldrpreart_priv <> Value Then
                    fldrpreart_priv = Value
                    OnPropertyChanged("fldrpreart")
                End If
            End Set
        End Property

        Public Property fldrpdatumzeile() As Decimal
            Get
                fldrpdatumzeile = fldrpdatumzeile_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpdatumzeile_priv <> Value Then
                    fldrpdatumzeile_priv = Value
                    OnPropertyChanged("fldrpdatumzeile")
                End If
            End Set
        End Property

        Public Property fldrparnr() As Decimal
            Get
                fldrparnr = fldrparnr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrparnr_priv <> Value Then
                    fldrparnr_priv = Value
                    OnPropertyChanged("fldrparnr")
                End If
            End Set
        End Property

        Public Property fldrpbeilhauptartikel() As Decimal
            Get
                fldrpbeilhauptartikel = fldrpbeilhauptartikel_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpbeilhauptartikel_priv <> Value Then
                    fldrpbeilhauptartikel_priv = Value
                    OnPropertyChanged("fldrpbeilhauptartikel")
                End If
            End Set
        End Property

        Public Property fldrpean() As Decimal
            Get
                fldrpean = fldrpean_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpean_priv <> Value Then
                    fldrpean_priv = Value
                    OnPropertyChanged("fldrpean")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The event carries the property name GroupNumber, not the backing field's name.
        ''' </summary>
        Public Property GroupNumber() As Decimal
            Get
                GroupNumber = fldrpwgnr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpwgnr_priv <> Value Then
                    fldrpwgnr_priv = Value
                    OnPropertyChanged("GroupNumber")
                End If
            End Set
        End Property

        Public Property fldrpfilenamegrafbeil() As String
            Get
                fldrpfilenamegrafbeil = fldrpfilenamegrafbeil_priv
            End Get
            Set(ByVal Value As String)
                If fldrpfilenamegrafbeil_priv <> Value Then
                    fldrpfilenamegrafbeil_priv = Value
                    OnPropertyChanged("fldrpfilenamegrafbeil")
                End If
            End Set
        End Property

        Public Property Description() As String
            Get
                Description = fldrpbez_priv
            End Get
            Set(ByVal Value As String)
                If fldrpbez_priv <> Value Then
                    fldrpbez_priv = Value
                    OnPropertyChanged("Description")
                End If
            End Set
        End Property

        Public Property fldrpbezlang() As String
            Get
                fldrpbezlang = fldrpbezlang_priv
            End Get
            Set(ByVal Value As String)
                If fldrpbezlang_priv <> Value Then
                    fldrpbezlang_priv = Value
                    OnPropertyChanged("fldrpbezlang")
                End If
            End Set
        End Property

        Public Property fldrpmee() As String
            Get
                fldrpmee = fldrpmee_priv
            End Get
            Set(ByVal Value As String)
                If fldrpmee_priv <> Value Then
                    fldrpmee_priv = Value
                    OnPropertyChanged("fldrpmee")
                End If
            End Set
        End Property

        Public Property fldrpmenge() As Decimal
            Get
                fldrpmenge = fldrpmenge_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpmenge_priv <> Value Then
                    fldrpmenge_priv = Value
                    OnPropertyChanged("fldrpmenge")
                End If
            End Set
        End Property

        ''' <summary>
        ''' An untrimmed read never triggers a change for padding alone, because the same padding
        ''' comes back each time.
        ''' </summary>
        Public Property Price() As Decimal
            Get
                Price = fldrppreis_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrppreis_priv <> Value Then
                    fldrppreis_priv = Value
                    OnPropertyChanged("Price")
                End If
            End Set
        End Property

        Public Property fldrppreis1() As Decimal
            Get
                fldrppreis1 = fldrppreis1_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrppreis1_priv <> Value Then
                    fldrppreis1_priv = Value
                    OnPropertyChanged("fldrppreis1")
                End If
            End Set
        End Property

        Public Property PriceLevel() As Decimal
            Get
                PriceLevel = fldrpprebene_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpprebene_priv <> Value Then
                    fldrpprebene_priv = Value
                    OnPropertyChanged("PriceLevel")
                End If
            End Set
        End Property

        Public Property VatLevel() As Decimal
            Get
                VatLevel = fldrpmwebene_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpmwebene_priv <> Value Then
                    fldrpmwebene_priv = Value
                    OnPropertyChanged("VatLevel")
                End If
            End Set
        End Property

        Public Property VatPrice() As Decimal
            Get
                VatPrice = fldrpmwpr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpmwpr_priv <> Value Then
                    fldrpmwpr_priv = Value
                    OnPropertyChanged("VatPrice")
                End If
            End Set
        End Property

        Public Property VatCode() As Decimal
            Get
                VatCode = fldrpmwkz_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpmwkz_priv <> Value Then
                    fldrpmwkz_priv = Value
                    OnPropertyChanged("VatCode")
                End If
            End Set
        End Property

        Public Property GrossAmount() As Decimal
            Get
                GrossAmount = fldrpbrutto_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpbrutto_priv <> Value Then
                    fldrpbrutto_priv = Value
                    OnPropertyChanged("GrossAmount")
                End If
            End Set
        End Property

        Public Property fldrpbrutto1() As Decimal
            Get
                fldrpbrutto1 = fldrpbrutto1_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpbrutto1_priv <> Value Then
                    fldrpbrutto1_priv = Value
                    OnPropertyChanged("fldrpbrutto1")
                End If
            End Set
        End Property

        Public Property PriceChange() As String
            Get
                PriceChange = fldrppraend_priv
            End Get
            Set(ByVal Value As String)
                If fldrppraend_priv <> Value Then
                    fldrppraend_priv = Value
                    OnPropertyChanged("PriceChange")
                End If
            End Set
        End Property

        Public Property fldrpneutral() As Decimal
            Get
                fldrpneutral = fldrpneutral_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpneutral_priv <> Value Then
                    fldrpneutral_priv = Value
                    OnPropertyChanged("fldrpneutral")
                End If
            End Set
        End Property

        Public Property fldrpneutral2() As Decimal
            Get
                fldrpneutral2 = fldrpneutral2_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpneutral2_priv <> Value Then
                    fldrpneutral2_priv = Value
                    OnPropertyChanged("fldrpneutral2")
                End If
            End Set
        End Property

        Public Property Transaction() As String
            Get
                Transaction = fldrptrans_priv
            End Get
            Set(ByVal Value As String)
                If fldrptrans_priv <> Value Then
                    fldrptrans_priv = Value
                    OnPropertyChanged("Transaction")
                End If
            End Set
        End Property

        Public Property fldrprabatt() As Decimal
            Get
                fldrprabatt = fldrprabatt_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrprabatt_priv <> Value Then
                    fldrprabatt_priv = Value
                    OnPropertyChanged("fldrprabatt")
                End If
            End Set
        End Property

        Public Property fldrprabattarprozent() As Decimal
            Get
                fldrprabattarprozent = fldrprabattarprozent_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrprabattarprozent_priv <> Value Then
                    fldrprabattarprozent_priv = Value
                    OnPropertyChanged("fldrprabattarprozent")
                End If
            End Set
        End Property

        Public Property Gram() As Decimal
            Get
                Gram = fldrpgramm_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpgramm_priv <> Value Then
                    fldrpgramm_priv = Value
                    OnPropertyChanged("Gram")
                End If
            End Set
        End Property

        Public Property fldrptara() As Decimal
            Get
                fldrptara = fldrptara_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrptara_priv <> Value Then
                    fldrptara_priv = Value
                    OnPropertyChanged("fldrptara")
                End If
            End Set
        End Property

        Public Property fldrprechnungsteiler() As Decimal
            Get
                fldrprechnungsteiler = fldrprechnungsteiler_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrprechnungsteiler_priv <> Value Then
                    fldrprechnungsteiler_priv = Value
                    OnPropertyChanged("fldrprechnungsteiler")
                End If
            End Set
        End Property

        Public Property fldrprundungsdifferenz() As Decimal
            Get
                fldrprundungsdifferenz = fldrprundungsdifferenz_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrprundungsdifferenz_priv <> Value Then
                    fldrprundungsdifferenz_priv = Value
                    OnPropertyChanged("fldrprundungsdifferenz")
                End If
            End Set
        End Property

        Public Property fldrptinr() As Decimal
            Get
                fldrptinr = fldrptinr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrptinr_priv <> Value Then
                    fldrptinr_priv = Value
                    OnPropertyChanged("fldrptinr")
                End If
            End Set
        End Property

        Public Property Clock() As Decimal
            Get
                Clock = fldrpuhrz_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrpuhrz_priv <> Value Then
                    fldrpuhrz_priv = Value
                    OnPropertyChanged("Clock")
                End If
            End Set
        End Property

        Public Property fldrploedatum() As Decimal
            Get
                fldrploedatum = fldrploedatum_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrploedatum_priv <> Value Then
                    fldrploedatum_priv = Value
                    OnPropertyChanged("fldrploedatum")
                End If
            End Set
        End Property

        Public Property DeletionText() As String
            Get
                DeletionText = fldrploebd_priv
            End Get
            Set(ByVal Value As String)
                If fldrploebd_priv <> Value Then
                    fldrploebd_priv = Value
                    OnPropertyChanged("DeletionText")
                End If
            End Set
        End Property

        Public Property fldrploerenr() As Decimal
            Get
                fldrploerenr = fldrploerenr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrploerenr_priv <> Value Then
                    fldrploerenr_priv = Value
                    OnPropertyChanged("fldrploerenr")
                End If
            End Set
        End Property

        Public Property fldrploearnr() As Decimal
            Get
                fldrploearnr = fldrploearnr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrploearnr_priv <> Value Then
                    fldrploearnr_priv = Value
                    OnPropertyChanged("fldrploearnr")
                End If
            End Set
        End Property

        Public Property PauseAvailable() As Decimal
            Get
                PauseAvailable = fldrppauvorh_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldrppauvorh_priv <> Value Then
                    fldrppauvorh_priv = Value
                    OnPropertyChanged("PauseAvailable")
                End If
            End Set
        End Property

        Public Property fldrpguid() As String
            Get
                fldrpguid = fldrpguid_priv
            End Get
            Set(ByVal Value As String)
                If fldrpguid_priv <> Value Then
                    fldrpguid_priv = Value
                    OnPropertyChanged("fldrpguid")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Protected Friend, so code in the same assembly can raise the event for any property
        ''' name; the event's sender is always Me.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

    ''' <summary>
    ''' These values are sent to the engine as the key number.
    ''' </summary>
    Public Enum KeyName
        ''' <summary>
        ''' Only key 0 is decoded back into pvKeys by KBtoVar.
        ''' </summary>
        key0 = 0
        ''' <summary>
        ''' Being negative, it makes insert, update and insert extended skip KBtoVar, and the engine
        ''' keeps the current position.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum

    '--------------------------------------------------------------------
    'Related to btrOpen
    '--------------------------------------------------------------------
    Public Enum OpenModes
        ''' <summary>
        ''' btrOpen sends these values in the key number slot of operation 0.
        ''' </summary>
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum

    Public Enum RecordLocks
        ''' <summary>
        ''' Each value is added to the operation code of the get and step calls: btrStepFirst with
        ''' Multiple_No_Wait_Record_Lock sends 400 + 33 = 433, while NoRecordLock leaves the code
        ''' unchanged.
        ''' </summary>
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    Public Enum Unlock
        ''' <summary>
        ''' btrUnlock sends these values as the key number of operation 27.
        ''' </summary>
        SingleRecordLock = 0
        ''' <summary>
        ''' Needs the record's position from btrGetPosition, passed to btrUnlock as Position.
        ''' </summary>
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
End Class

' Reads and writes the fixed 102-byte records of one Btrieve file through BTRCALL and BTRCALLID,
' and shows each record as the FieldsClass object in Fields. Record operations allocate unmanaged
' buffers. They fill the data buffer with StructtoDB before writes, or the key buffer with VartoKB
' before most keyed reads, then call the engine with the shared position block pvPB. On status 0
' they unpack the record with DBtoStruct and often the key with KBtoVar. FieldsClass_priv fixes
' the byte layout, whose numbers are packed decimal with a trailing sign nibble. btrOpen must
' succeed first, because pvPB carries the open file between calls.
Option Explicit On
Option Strict On

Imports System.Text
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Imports lybtrcom.Translate
Imports lybtrcom.Func

Partial Public Class BtrieveTableAccess

    ''' <summary>
    ''' Cast to Short and sent as the key number of the open call. Normal is 0 and every other mode
    ''' is a negative value.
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
    ''' Cast to Short and sent as the key number. Insert, update and btrInsertExtended call KBtoVar
    ''' only when the value is 0 or more, so NoCurrencyChange skips it there; the read operations
    ''' have no such check.
    ''' </summary>
    Public Enum KeyName As Integer
        NoCurrencyChange = -1
        PrimaryKey = 0
    End Enum

    ''' <summary>
    ''' Added to the operation code rather than sent separately. btrGetEqual with
    ''' Single_No_Wait_Record_Lock sends 5 + 200 = 205, and NoRecordLock leaves the plain code
    ''' unchanged.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Sent as the key number of operation 27 in btrUnlock, together with an optional 4-byte
    ''' position.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum


    'Key structures building blocks
    '- PrimaryKey
    Public Class KeysStruct
        ''' <summary>
        ''' Holds a short code and a line number under the name of key 0, the key that
        ''' KeyName.PrimaryKey selects. The values start empty and zero.
        ''' </summary>
        Public Class KeyZeroFields
            Public Property KeyShortCode As String = String.Empty
            Public Property KeyLineNumber As Decimal = 0
        End Class
        ''' <summary>
        ''' Created together with its owner, so idx00_key0 is never Nothing unless a caller replaces
        ''' it.
        ''' </summary>
        Public Property idx00_key0 As New KeyZeroFields
    End Class

    'Begin of class for internal field resolution
    <StructLayout(LayoutKind.Sequential, Size:=102, Pack:=1, CharSet:=CharSet.Ansi)> _
    Friend Structure FieldsClass_priv

        ''' <summary>
        ''' The layout is Sequential with Pack 1 and the Ansi charset, so each char array marshals
        ''' as one byte per character and the fields sit back to back: code 0-2, line number 3-5,
        ''' null byte 6, ValidFrom 7-14, null byte 15, ValidTo 16-23, null byte 24, price level 25,
        ''' null byte 26, filler 27-101. That adds up to the declared Size of 102, and the z_NNN
        ''' names carry those offsets.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend ShortCodeBytes() As Char 'bdtisqlkurz
        ''' <summary>
        ''' Three bytes of packed decimal: five digits, two per byte, with the sign in the low
        ''' nibble of the last byte, as both DBtoStruct and StructtoDB treat it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend LineNumberBcd() As Byte 'bdtisqlzeilennr
        ''' <summary>
        ''' StructtoDB writes 0 here on every write and DBtoStruct does not read it, so a value
        ''' stored in the file does not reach FieldsClass.
        ''' </summary>
        Friend z_006_bdtisqltischvon_nullable As Byte 'nullchar for bdtisqltischvon
        ''' <summary>
        ''' Eight bytes of packed decimal, with room for fifteen digits plus the sign nibble.
        ''' ValidToBcd has the same shape.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ValidFromBcd() As Byte 'bdtisqltischvon
        Friend z_015_bdtisqltischbis_nullable As Byte 'nullchar for bdtisqltischbis
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ValidToBcd() As Byte 'bdtisqltischbis
        Friend z_024_bdtisqlpreisebene_nullable As Byte 'nullchar for bdtisqlpreisebene
        ''' <summary>
        ''' A single packed byte: one digit in the high nibble and the sign in the low nibble, so
        ''' the field can hold only 0 to 9 with a sign.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceLevelBcd() As Byte 'bdtisqlpreisebene
        Friend z_026_filler_nullable As Byte 'nullchar for filler
        ''' <summary>
        ''' Seventy-five one-byte characters that fill the record out to 102 bytes. FieldsClass
        ''' exposes them as fldfiller.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=75)> Friend FillerChars() As Char 'filler

        ''' <summary>
        ''' Sizes the packed arrays to their SizeConst lengths, because StructtoDB writes into them
        ''' by index and a fresh structure holds Nothing arrays. Each constructor calls it.
        ''' DBtoStruct later replaces the whole structure with arrays the marshaler creates. The two
        ''' char arrays are not sized here because StructtoDB assigns them whole.
        ''' </summary>
        Friend Sub initi()
            ReDim LineNumberBcd(2)
            ReDim ValidFromBcd(7)
            ReDim ValidToBcd(7)
            ReDim PriceLevelBcd(0)
        End Sub

    End Structure

    'Second layer class with property access and notify
    Public Class FieldsClass
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Start values are empty strings and zeros, so a new FieldsClass packed by StructtoDB
        ''' yields a blank code, zero numbers and a blank filler.
        ''' </summary>
        Private ShortCode_priv As String = String.Empty
        Private LineNumber_priv As Decimal = 0
        Private fldbdtisqltischvon_priv As Decimal = 0
        Private fldbdtisqltischbis_priv As Decimal = 0
        Private fldbdtisqlpreisebene_priv As Decimal = 0
        Private fldfiller_priv As String = String.Empty

        Public Property ShortCode() As String
            Get
                Return ShortCode_priv
            End Get
            Set(ByVal value As String)
                ' VB string comparison treats Nothing as equal to an empty string, so assigning
                ' Nothing over an empty value changes nothing and raises no event. Only a real
                ' change raises PropertyChanged, so rereading the same record raises no events.
                If ShortCode_priv <> value Then
                    ShortCode_priv = value
                    OnPropertyChanged("ShortCode")
                End If
            End Set
        End Property

        Public Property LineNumber() As Decimal
            Get
                Return LineNumber_priv
            End Get
            Set(ByVal value As Decimal)
                ' Decimal comparison is by value, so 1.0 and 1.00 count as equal and a change of
                ' scale alone raises no event.
                If LineNumber_priv <> value Then
                    LineNumber_priv = value
                    OnPropertyChanged("LineNumber")
                End If
            End Set
        End Property

        Public Property fldbdtisqltischvon() As Decimal
            Get
                Return fldbdtisqltischvon_priv
            End Get
            Set(ByVal value As Decimal)
                If fldbdtisqltischvon_priv <> value Then
                    fldbdtisqltischvon_priv = value
                    OnPropertyChanged("fldbdtisqltischvon")
                End If
            End Set
        End Property

        Public Property fldbdtisqltischbis() As Decimal
            Get
                Return fldbdtisqltischbis_priv
            End Get
            Set(ByVal value As Decimal)
                If fldbdtisqltischbis_priv <> value Then
                    fldbdtisqltischbis_priv = value
                    OnPropertyChanged("fldbdtisqltischbis")
                End If
            End Set
        End Property

        Public Property fldbdtisqlpreisebene() As Decimal
            Get
                Return fldbdtisqlpreisebene_priv
            End Get
            Set(ByVal value As Decimal)
                If fldbdtisqlpreisebene_priv <> value Then
                    fldbdtisqlpreisebene_priv = value
                    OnPropertyChanged("fldbdtisqlpreisebene")
                End If
            End Set
        End Property

        Public Property fldfiller() As String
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

        ''' <summary>
        ''' Raised on the calling thread from inside each setter, including the setters that
        ''' DBtoStruct calls while a record is being read.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend, so code in the project or a derived class can signal a property by
        ''' name without changing its value.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(pPropName))
        End Sub

    End Class
    'End of class for field resolution


    Const cFileSpec As String = "k:\testkassedemo\psql\kabdtisql.mkd"

    ''' <summary>
    ''' Keeps the default file path in pvDataPath and sizes the packed arrays. TrimStrings stays
    ''' off.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Only trimming changes here; the path stays the default one.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    Public Sub New(ByVal DataPath As String)
        ' Field initializers run before this body, so pvDataPath still holds the default path and
        ' only its file name is kept. A DataPath of d:\data gives d:\data joined with that file
        ' name.
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines the two constructors above: the given directory replaces the one in the default
    ''' path, and trimming is set.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    'Default PositionBlocks
    Private pvPB(127) As Byte

    ''' <summary>
    ''' Length of every key buffer allocated here, and the key length sent with keyed calls.
    ''' btrGetDirectory also uses it as the size of the buffer that receives the name. pvPB, the
    ''' 128-byte position block above, goes to every file operation except the directory calls,
    ''' which ties this instance to one open file.
    ''' </summary>
    Private pbKBL As Short = 255

    'Pointer for field access to btrv buffer
    Private pvPtr As IntPtr

    'StringBuilder for key presentation translation
    Private pvStBld As New StringBuilder

    'Pointer for fieldsintern
    Private pvPtr2 As IntPtr
    Private pvGC As GCHandle

    Private pvaBt(74) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' btrOpen reads this on each call, so a new DataPath takes effect at the next open and not on
    ''' a file that is already open.
    ''' </summary>
    Private pvDataPath As String = cFileSpec
    ''' <summary>
    ''' Sent by btrSetDirectory and overwritten by a successful btrGetDirectory.
    ''' </summary>
    Private pvDirectory As String = String.Empty

    'Owner name of the file, used when opening it
    Private pvOwnerName As String = String.Empty

    ''' <summary>
    ''' These table properties forward to whatever object pvFields holds at the time, so after
    ''' Fields is replaced they read and write the new object.
    ''' </summary>
    Public Property ShortCode() As String
        Get
            Return pvFields.ShortCode
        End Get
        Set(ByVal value As String)
            pvFields.ShortCode = value
        End Set
    End Property

    Public Property LineNumber() As Decimal
        Get
            Return pvFields.LineNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.LineNumber = value
        End Set
    End Property

    Public Property fldbdtisqltischvon() As Decimal
        Get
            Return pvFields.fldbdtisqltischvon
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldbdtisqltischvon = value
        End Set
    End Property

    Public Property fldbdtisqltischbis() As Decimal
        Get
            Return pvFields.fldbdtisqltischbis
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldbdtisqltischbis = value
        End Set
    End Property

    Public Property fldbdtisqlpreisebene() As Decimal
        Get
            Return pvFields.fldbdtisqlpreisebene
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldbdtisqlpreisebene = value
        End Set
    End Property

    Public Property fldfiller() As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal value As String)
            pvFields.fldfiller = value
        End Set
    End Property

    'Full path of the data file
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property

    'Owner name of the file
    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            ' No check is made here. btrOpen treats a name that is empty or only blanks as no
            ' owner, and otherwise sends the untrimmed text.
            pvOwnerName = value
        End Set
    End Property

    'Directory for set/get directory
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Created up front, so Keys is never Nothing unless a caller assigns Nothing.
    ''' </summary>
    Private pvKeys As New KeysStruct
    'Property of keystructure
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property

    ''' <summary>
    ''' Off by default. Only DBtoStruct reads it, so writes pad fields to full width whatever its
    ''' value.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    'True if char strings shall be trimmed while reading
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' The object that every read fills and every write reads. Fields, the table properties and the
    ''' events all go through it.
    ''' </summary>
    Private pvFields As New FieldsClass
    'Property Fields for data fields of table
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal value As FieldsClass)
            ' Swapping the object sends later reads into the new one, and subscribers to the old
            ' object stop seeing changes.
            pvFields = value
        End Set
    End Property

    'Property external fields which can be used for internal fields
    Private pvFieldsExtr() As FieldsClass
    'Property Fields for data fields of table
    Public Property Fields_ext() As FieldsClass()
        Get
            ' Nothing until assigned. btrInsertExtended reads its Length without a check, so it
            ' must be set before that call.
            Return pvFieldsExtr
        End Get
        Set(ByVal value() As FieldsClass)
            pvFieldsExtr = value
        End Set
    End Property

    'Property Extended File Information
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Only btrInsertExtended writes to this, setting AmountInserted after its call.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    'Property File Information - without FCR
    Private pvStatInfo As lybtrcom.Globals.StatInfo
    ''' <summary>
    ''' Filled by a successful btrGetStat. The earlier values stay when that call fails.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property



    'Move field values from BTRV buffer to user defined fields
    Dim pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Takes a record buffer returned by the engine and loads pvFields. The marshaler first copies
    ''' the whole 102-byte block into pvFieldsIntern. Then each text field becomes a string and each
    ''' packed number becomes a Decimal, digit by digit.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        Dim pvNrD As Integer
        Dim pvIx1 As Integer

        Dim pvSB As StringBuilder
        Dim pvDig As Integer


        ' PtrToStructure builds a new structure with fresh arrays, so the arrays sized by initi
        ' are replaced by new ones of the same lengths.
        pvFieldsIntern = CType(Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        ' String.Trim removes blanks at both ends, so a code stored as " A " reads back as "A"
        ' when trimming is on.
        If pvTrimStrings = True Then
            pvFields.ShortCode = New String(pvFieldsIntern.ShortCodeBytes).Trim
        Else
            pvFields.ShortCode = New String(pvFieldsIntern.ShortCodeBytes)
        End If

        ' Digits are inserted at the front, so the text grows from right to left. For bytes 00 12
        ' 3C, the high nibble 3 of the last byte comes first, byte 1 then adds 2 and 1, and byte 0
        ' adds 0 and 0, giving 00123.
        pvSB = New StringBuilder(3)
        'Last digit from the high nibble of the sign byte
        pvDig = (pvFieldsIntern.LineNumberBcd(2) And &HF0I) \ &H10I
        pvSB.Insert(0, pvDig)
        ' pvIx1 runs from 2 to the byte count, so 3 - pvIx1 visits byte 1 and then byte 0.
        For pvIx1 = 2 To 3
            pvNrD = pvFieldsIntern.LineNumberBcd(3 - pvIx1)
            'Digit from the low nibble of a byte
            pvDig = pvNrD And &HFI
            pvSB.Insert(0, pvDig)
            'Digit from the high nibble of a byte
            pvDig = (pvNrD And &HF0I) \ &H10I
            pvSB.Insert(0, pvDig)
        Next
        ' Decimal.Parse drops the leading zeros, so 00123 becomes 123.
        pvFields.LineNumber = Decimal.Parse(pvSB.ToString)
        'check sign
        pvDig = pvFieldsIntern.LineNumberBcd(2) And &HFI
        ' Only a sign nibble of D makes the value negative. C, F or any other nibble reads as
        ' positive.
        If pvDig = &HDI Then
            pvFields.LineNumber = Decimal.Negate(pvFields.LineNumber)
        End If

        ' The same walk over eight bytes: one digit from byte 7, then fourteen from bytes 6 down
        ' to 0, fifteen in all. Bytes 00 00 00 00 00 00 12 3C read as 123.
        pvSB = New StringBuilder(8)
        'Last digit from the high nibble of the sign byte
        pvDig = (pvFieldsIntern.ValidFromBcd(7) And &HF0I) \ &H10I
        pvSB.Insert(0, pvDig)
        For pvIx1 = 2 To 8
            pvNrD = pvFieldsIntern.ValidFromBcd(8 - pvIx1)
            'Digit from the low nibble of a byte
            pvDig = pvNrD And &HFI
            pvSB.Insert(0, pvDig)
            'Digit from the high nibble of a byte
            pvDig = (pvNrD And &HF0I) \ &H10I
            pvSB.Insert(0, pvDig)
        Next
        pvFields.fldbdtisqltischvon = Decimal.Parse(pvSB.ToString)
        'check sign
        pvDig = pvFieldsIntern.ValidFromBcd(7) And &HFI
        If pvDig = &HDI Then
            pvFields.fldbdtisqltischvon = Decimal.Negate(pvFields.fldbdtisqltischvon)
        End If

        ' ValidToBcd is read with the same layout and steps as ValidFromBcd.
        pvSB = New StringBuilder(8)
        'Last digit from the high nibble of the sign byte
        pvDig = (pvFieldsIntern.ValidToBcd(7) And &HF0I) \ &H10I
        pvSB.Insert(0, pvDig)
        For pvIx1 = 2 To 8
            pvNrD = pvFieldsIntern.ValidToBcd(8 - pvIx1)
            'Digit from the low nibble of a byte
            pvDig = pvNrD And &HFI
            pvSB.Insert(0, pvDig)
            'Digit from the high nibble of a byte
            pvDig = (pvNrD And &HF0I) \ &H10I
            pvSB.Insert(0, pvDig)
        Next
        pvFields.fldbdtisqltischbis = Decimal.Parse(pvSB.ToString)
        'check sign
        pvDig = pvFieldsIntern.ValidToBcd(7) And &HFI
        If pvDig = &HDI Then
            pvFields.fldbdtisqltischbis = Decimal.Negate(pvFields.fldbdtisqltischbis)
        End If

        ' With one byte the loop runs from 2 to 1, so its body never executes and the value is the
        ' single high-nibble digit. A byte 7C reads as 7, and 7D reads as -7.
        pvSB = New StringBuilder(1)
        'Last digit from the high nibble of the sign byte
        pvDig = (pvFieldsIntern.PriceLevelBcd(0) And &HF0I) \ &H10I
        pvSB.Insert(0, pvDig)
        For pvIx1 = 2 To 1
            pvNrD = pvFieldsIntern.PriceLevelBcd(1 - pvIx1)
            'Digit from the low nibble of a byte
            pvDig = pvNrD And &HFI
            pvSB.Insert(0, pvDig)
            'Digit from the high nibble of a byte
            pvDig = (pvNrD And &HF0I) \ &H10I
            pvSB.Insert(0, pvDig)
        Next
        pvFields.fldbdtisqlpreisebene = Decimal.Parse(pvSB.ToString)
        'check sign
        pvDig = pvFieldsIntern.PriceLevelBcd(0) And &HFI
        If pvDig = &HDI Then
            pvFields.fldbdtisqlpreisebene = Decimal.Negate(pvFields.fldbdtisqlpreisebene)
        End If

        ' The filler follows the same trimming rule as the code field.
        If pvTrimStrings = True Then
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If

    End Sub

    'Move field values from user defined fields to BTRV buffer
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' Packs pvFields into the unmanaged buffer at pPtr2. Each number is formatted as
        ' whole-number text, takes its sign from a leading minus and is stripped to digits. It is
        ' then written right to left: the last digit with the sign into the last byte, the rest in
        ' pairs into the bytes before it, and any bytes left in front set to 0. One StructureToPtr
        ' call at the end sends it all out, so pvFieldsIntern keeps the last record written.
        Dim pvNrD As Integer
        Dim pvIx1 As Integer, pvIx2 As Integer

        Dim pvS As String
        Dim pvDig As Integer, pvHiNiPos As Integer, pvLoNiPos As Integer, pvSign As Integer

        ' PadRight fills codes shorter than three characters with blanks, so "A" is written as "A"
        ' followed by two spaces.
        pvFieldsIntern.ShortCodeBytes = pvFields.ShortCode.PadRight(3).ToCharArray

        ' F0 rounds to a whole number, so any fraction is not stored. A leading minus selects sign
        ' D and anything else selects C, which is what DBtoStruct expects on reading.
        pvS = pvFields.LineNumber.ToString("F0")
        If pvS(0) = "-" Then pvSign = &HD Else pvSign = &HC

        ' Walking from the end lets Remove delete characters without shifting ones still to be
        ' checked. Every character that Cmmn_IsDigit rejects is removed, leaving the digit string.
        For pvIx1 = pvS.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvS(pvIx1)) = False Then pvS = pvS.Remove(pvIx1, 1)
        Next

        ' pvNrD starts at byte 1, the byte before the sign byte. For 123, the last digit 3 gives
        ' byte 2 = 3C, the pair 1,2 gives byte 1 = 12, and the zero fill sets byte 0, giving 00 12
        ' 3C, which DBtoStruct reads back as 123.
        pvNrD = 1
        pvDig = Cmmn_ChrToInt(pvS(pvS.Length - 1))
        pvFieldsIntern.LineNumberBcd(2) = CByte(pvSign + (pvDig * &H10))
        ' pvIx2 points at the later digit of the next pair. For 1234, byte 2 is 4C, the loop
        ' writes 23 into byte 1 and stops at pvIx2 = 0, and the lone digit 1 lands in byte 0 as
        ' 01.
        pvIx2 = pvS.Length - 2
        ' Walks the digit string from right to left, two digits at a time, filling bytes from
        ' pvNrD down to byte 0. The later digit of each pair goes to the low nibble.
        Do While pvIx2 > 0 And pvNrD >= 0
            ' With six digits, 123456, the pairs fill bytes 1 and 0 as 45 and 23, and the leading
            ' 1 finds no byte, so the field reads back as 23456.
            pvHiNiPos = Cmmn_ChrToInt(pvS(pvIx2))
            pvLoNiPos = Cmmn_ChrToInt(pvS(pvIx2 - 1))
            pvFieldsIntern.LineNumberBcd(pvNrD) = CByte(pvHiNiPos + (pvLoNiPos * &H10))
            pvNrD -= 1
            pvIx2 -= 2
        Loop
        ' The byte where the loop stopped, if any is left, takes one remaining digit, in its low
        ' nibble. Digits that find no byte are not written.
        If pvIx2 >= 0 And pvNrD >= 0 Then
            pvFieldsIntern.LineNumberBcd(pvNrD) = CByte(Cmmn_ChrToInt(pvS(pvIx2)))
            pvNrD -= 1
        End If
        ' Clears the bytes in front of the digits. pvFieldsIntern keeps the previous record's
        ' bytes between calls, so without this a shorter number would leave old digits in place.
        For pvNrD = pvNrD To 0 Step -1
            pvFieldsIntern.LineNumberBcd(pvNrD) = 0
        Next

        ' The null indicator is cleared on every write.
        pvFieldsIntern.z_006_bdtisqltischvon_nullable = 0
        ' The same packing into eight bytes. The start index differs because the sign byte here is
        ' byte 7.
        pvS = pvFields.fldbdtisqltischvon.ToString("F0")
        If pvS(0) = "-" Then pvSign = &HD Else pvSign = &HC

        For pvIx1 = pvS.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvS(pvIx1)) = False Then pvS = pvS.Remove(pvIx1, 1)
        Next

        ' Starts at byte 6 because byte 7 holds the last digit and the sign. Bytes 6 to 0 take two
        ' digits each, so at most 15 digits are written.
        pvNrD = 6
        ' For 123 this gives byte 7 = 3C and byte 6 = 12, and the fill below clears bytes 5 to 0.
        pvDig = Cmmn_ChrToInt(pvS(pvS.Length - 1))
        pvFieldsIntern.ValidFromBcd(7) = CByte(pvSign + (pvDig * &H10))
        pvIx2 = pvS.Length - 2
        Do While pvIx2 > 0 And pvNrD >= 0
            pvHiNiPos = Cmmn_ChrToInt(pvS(pvIx2))
            pvLoNiPos = Cmmn_ChrToInt(pvS(pvIx2 - 1))
            pvFieldsIntern.ValidFromBcd(pvNrD) = CByte(pvHiNiPos + (pvLoNiPos * &H10))
            pvNrD -= 1
            pvIx2 -= 2
        Loop
        If pvIx2 >= 0 And pvNrD >= 0 Then
            pvFieldsIntern.ValidFromBcd(pvNrD) = CByte(Cmmn_ChrToInt(pvS(pvIx2)))
            pvNrD -= 1
        End If
        ' Clears every byte in front of the digits, which is six bytes for a one-digit value.
        For pvNrD = pvNrD To 0 Step -1
            pvFieldsIntern.ValidFromBcd(pvNrD) = 0
        Next

        pvFieldsIntern.z_015_bdtisqltischbis_nullable = 0
        ' fldbdtisqltischbis goes through the same steps as the field above, into ValidToBcd.
        pvS = pvFields.fldbdtisqltischbis.ToString("F0")
        If pvS(0) = "-" Then pvSign = &HD Else pvSign = &HC

        For pvIx1 = pvS.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvS(pvIx1)) = False Then pvS = pvS.Remove(pvIx1, 1)
        Next

        pvNrD = 6
        pvDig = Cmmn_ChrToInt(pvS(pvS.Length - 1))
        pvFieldsIntern.ValidToBcd(7) = CByte(pvSign + (pvDig * &H10))
        pvIx2 = pvS.Length - 2
        Do While pvIx2 > 0 And pvNrD >= 0
            pvHiNiPos = Cmmn_ChrToInt(pvS(pvIx2))
            pvLoNiPos = Cmmn_ChrToInt(pvS(pvIx2 - 1))
            pvFieldsIntern.ValidToBcd(pvNrD) = CByte(pvHiNiPos + (pvLoNiPos * &H10))
            pvNrD -= 1
            pvIx2 -= 2
        Loop
        If pvIx2 >= 0 And pvNrD >= 0 Then
            pvFieldsIntern.ValidToBcd(pvNrD) = CByte(Cmmn_ChrToInt(pvS(pvIx2)))
            pvNrD -= 1
        End If
        For pvNrD = pvNrD To 0 Step -1
            pvFieldsIntern.ValidToBcd(pvNrD) = 0
        Next

        pvFieldsIntern.z_024_bdtisqlpreisebene_nullable = 0
        ' The single-byte price level is packed with the same steps but far less room.
        pvS = pvFields.fldbdtisqlpreisebene.ToString("F0")
        If pvS(0) = "-" Then pvSign = &HD Else pvSign = &HC

        For pvIx1 = pvS.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(pvS(pvIx1)) = False Then pvS = pvS.Remove(pvIx1, 1)
        Next

        ' pvNrD starts at -1 because the only byte is the sign byte. The loop, the single-digit
        ' branch and the zero fill all need pvNrD of 0 or more, so none of them runs and only the
        ' last digit is kept. A value of 12 is written as 2C and reads back as 2.
        pvNrD = -1
        pvDig = Cmmn_ChrToInt(pvS(pvS.Length - 1))
        pvFieldsIntern.PriceLevelBcd(0) = CByte(pvSign + (pvDig * &H10))
        pvIx2 = pvS.Length - 2
        Do While pvIx2 > 0 And pvNrD >= 0
            pvHiNiPos = Cmmn_ChrToInt(pvS(pvIx2))
            pvLoNiPos = Cmmn_ChrToInt(pvS(pvIx2 - 1))
            pvFieldsIntern.PriceLevelBcd(pvNrD) = CByte(pvHiNiPos + (pvLoNiPos * &H10))
            pvNrD -= 1
            pvIx2 -= 2
        Loop
        If pvIx2 >= 0 And pvNrD >= 0 Then
            pvFieldsIntern.PriceLevelBcd(pvNrD) = CByte(Cmmn_ChrToInt(pvS(pvIx2)))
            pvNrD -= 1
        End If
        For pvNrD = pvNrD To 0 Step -1
            pvFieldsIntern.PriceLevelBcd(pvNrD) = 0
        Next

        pvFieldsIntern.z_026_filler_nullable = 0
        ' The filler is padded with blanks to its 75 characters.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(75).ToCharArray

        ' Copies pvFieldsIntern into the buffer, which must hold at least 102 bytes. Both callers
        ' here allocate exactly that many.
        Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub


    ''' <summary>
    ''' Opens the file named by DataPath in the given mode, sending the owner name if one is set.
    ''' The engine fills pvPB for later calls. The return value is the engine status, 0 on success.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short

        Dim pvOwn As IntPtr
        Dim pvOwnLen As Short

        'File name with a trailing blank, which is replaced by the null-char as eot-character
        Dim pvFSpec As String = pvDataPath & Cmmn_GetChar(32)
        Dim pvFnm As IntPtr
        ' pvFlen counts the path bytes, the trailing blank and one more. For a 5-byte path,
        ' pvFSpec has 6 bytes, pvFlen is 7, 6 bytes are copied, and byte 5, the blank, becomes the
        ' terminating 0.
        Dim pvFlen As Short = CShort(Encoding.Default.GetByteCount(pvFSpec) + 1)
        pvFnm = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvFlen))

        ' An owner of only blanks counts as none. The pointer stays IntPtr.Zero with length 0, and
        ' nothing is allocated or freed for it.
        If pvOwnerName.Trim.Length = 0 Then
            pvOwnLen = 0
            pvOwn = IntPtr.Zero
        Else
            'Prepare Owner name with null-char as eot-character
            pvOwnLen = CShort(pvOwnerName.Length + 1)
            ' pvOwnLen is the character count plus one. One byte fewer is copied from the encoded
            ' name, and the last byte is set to 0 as the terminator.
            pvOwn = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvOwnLen))
            Runtime.InteropServices.Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, pvOwn, pvOwnLen - 1)
            Cmmn_WriteByte(pvOwn, pvOwnLen - 1, CByte(0))
        End If

        ' Copies the path with its blank, and the next line overwrites the blank with 0. The call
        ' then sends the mode as the key number and 255 as the key length.
        Runtime.InteropServices.Marshal.Copy(Encoding.Default.GetBytes(pvFSpec), 0, pvFnm, pvFlen - 1)
        Cmmn_WriteByte(pvFnm, (pvFlen - 2), CByte(0))

        'Call BTRV function
        btrOpen = BTRCALLID(CShort(0), pvPB, pvOwn, pvOwnLen, pvFnm, CShort(255), CShort(Mode), ClientId)

        'Free allocated memory of FileSpec and Owner Name
        If pvOwnLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(pvOwn)
        ' Both buffers are freed right after the call; the open state lives on in pvPB.
        Runtime.InteropServices.Marshal.FreeHGlobal(pvFnm)

    End Function
    ''' <summary>
    ''' Same steps as the overload above, but calls BTRCALL without a client identifier. The paired
    ''' overloads throughout the class differ only in this way.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

        Dim pvOwn As IntPtr
        Dim pvOwnLen As Short

        'File name with a trailing blank, which is replaced by the null-char as eot-character
        Dim pvFSpec As String = pvDataPath & Cmmn_GetChar(32)
        Dim pvFnm As IntPtr
        Dim pvFlen As Short = CShort(Encoding.Default.GetByteCount(pvFSpec) + 1)
        pvFnm = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvFlen))

        If pvOwnerName.Trim.Length = 0 Then
            pvOwnLen = 0
            pvOwn = IntPtr.Zero
        Else
            'Prepare Owner name with null-char as eot-character
            pvOwnLen = CShort(pvOwnerName.Length + 1)
            pvOwn = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(pvOwnLen))
            Runtime.InteropServices.Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, pvOwn, pvOwnLen - 1)
            Cmmn_WriteByte(pvOwn, pvOwnLen - 1, CByte(0))
        End If

        Runtime.InteropServices.Marshal.Copy(Encoding.Default.GetBytes(pvFSpec), 0, pvFnm, pvFlen - 1)
        Cmmn_WriteByte(pvFnm, (pvFlen - 2), CByte(0))

        'Call BTRV function
        btrOpen = BTRCALL(CShort(0), pvPB, pvOwn, pvOwnLen, pvFnm, CShort(255), CShort(Mode))

        'Free allocated memory of FileSpec and Owner Name
        If pvOwnLen > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(pvOwn)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvFnm)

    End Function

    ''' <summary>
    ''' Closes the file held in pvPB. No data or key buffer is sent.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        Return BTRCALLID(CShort(1), pvPB, Nothing, CShort(0), Nothing, CShort(0), CShort(0), ClientId)
    End Function
    Public Overridable Function btrClose() As Short
        Return BTRCALL(CShort(1), pvPB, Nothing, CShort(0), Nothing, CShort(0), CShort(0))
    End Function

    ''' <summary>
    ''' Writes pvFields as a new record. The data buffer carries the packed record, and the 255-byte
    ''' key buffer comes back for KBtoVar. Both buffers are freed in Finally, so they are released
    ''' even when StructtoDB or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        ' 102 matches the Size of FieldsClass_priv, so StructtoDB fills the buffer exactly.
        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            'File-record structure mapped onto the unmanaged memory 
            StructtoDB(pvBuffer)
            btrInsert = BTRCALLID(CShort(2), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)
            ' KBtoVar runs only after success and only for a key number of 0 or more, so
            ' NoCurrencyChange (-1) skips it.
            If CInt(Key_nr) >= 0 AndAlso btrInsert = 0 Then KBtoVar(pvKBuffer, CShort(Key_nr))

        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)
        End Try

    End Function
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            'File-record structure mapped onto the unmanaged memory 
            StructtoDB(pvBuffer)
            btrInsert = BTRCALL(CShort(2), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))
            If CInt(Key_nr) >= 0 AndAlso btrInsert = 0 Then KBtoVar(pvKBuffer, CShort(Key_nr))

        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)
        End Try

    End Function

    ''' <summary>
    ''' Rewrites the current record with pvFields. The engine applies it to the record last fetched
    ''' through pvPB, so a successful read must come first.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            'File-record structure mapped onto the unmanaged memory 
            StructtoDB(pvBuffer)
            btrUpdate = BTRCALLID(CShort(3), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)
            If CInt(Key_nr) >= 0 AndAlso btrUpdate = 0 Then KBtoVar(pvKBuffer, CShort(Key_nr))

        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)
        End Try

    End Function
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            'File-record structure mapped onto the unmanaged memory 
            StructtoDB(pvBuffer)
            btrUpdate = BTRCALL(CShort(3), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))
            If CInt(Key_nr) >= 0 AndAlso btrUpdate = 0 Then KBtoVar(pvKBuffer, CShort(Key_nr))

        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)
        End Try

    End Function

    ''' <summary>
    ''' Deletes the current record held in pvPB. Only the position block is sent.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        Return BTRCALLID(CShort(4), pvPB, Nothing, CShort(0), Nothing, CShort(0), CShort(0), ClientId)
    End Function
    Public Overridable Function btrDelete() As Short
        Return BTRCALL(CShort(4), pvPB, Nothing, CShort(0), Nothing, CShort(0), CShort(0))
    End Function

    ''' <summary>
    ''' Unlocked forms of btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Looks up the record whose key equals the value VartoKB builds for key Key_nr. On success the
    ''' record lands in Fields and the key goes to KBtoVar; on any other status both stay as they
    ''' were.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        ' The operation code is the lock bias plus 5, so with Multiple_Wait_Record_Lock the code
        ' sent is 305.
        btrGetEqual = BTRCALLID(CShort(Lock_Bias + 5), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        If btrGetEqual = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        ' Both buffers are released once unpacking is done, so nothing may keep a pointer into
        ' them.
        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetEqual = BTRCALL(CShort(Lock_Bias + 5), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrGetEqual = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    ''' <summary>
    ''' Moves to the record after the current one in key Key_nr order, with code 6 plus the lock
    ''' bias. The key buffer is rebuilt by VartoKB on every call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetNext = BTRCALLID(CShort(Lock_Bias + 6), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        If btrGetNext = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetNext = BTRCALL(CShort(Lock_Bias + 6), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrGetNext = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across calls. When KeyBuffer is IntPtr.Zero, a 255-byte
    ''' buffer is allocated, filled by VartoKB and handed back through ByRef. On later calls the
    ''' buffer goes to the engine as it was last left. This method does not free the buffer, so the
    ''' caller owns it and must release it with FreeHGlobal. KBtoVar is not called here.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        If KeyBuffer = IntPtr.Zero Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))

            btrGetNext = BTRCALLID(CShort(Lock_Bias + 6), pvPB, pvBuffer, pvBufferL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)

            If btrGetNext = 0 Then
                DBtoStruct(pvBuffer, pvBufferL)
            End If
        Else
            ' The engine's own key from the previous call is still in the buffer, so the scan
            ' continues without passing through Keys.
            btrGetNext = BTRCALLID(CShort(Lock_Bias + 6), pvPB, pvBuffer, pvBufferL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)

            If btrGetNext = 0 Then
                DBtoStruct(pvBuffer, pvBufferL)
            End If
        End If

        ' Only the data buffer is freed here; KeyBuffer stays with the caller.
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        If KeyBuffer = IntPtr.Zero Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))

            btrGetNext = BTRCALL(CShort(Lock_Bias + 6), pvPB, pvBuffer, pvBufferL, KeyBuffer, pbKBL, CShort(Key_nr))

            If btrGetNext = 0 Then
                DBtoStruct(pvBuffer, pvBufferL)
            End If
        Else
            btrGetNext = BTRCALL(CShort(Lock_Bias + 6), pvPB, pvBuffer, pvBufferL, KeyBuffer, pbKBL, CShort(Key_nr))

            If btrGetNext = 0 Then
                DBtoStruct(pvBuffer, pvBufferL)
            End If
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the record before the current one, with code 7 plus the lock bias. It otherwise works
    ''' like btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetPrevious = BTRCALLID(CShort(Lock_Bias + 7), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        If btrGetPrevious = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetPrevious = BTRCALL(CShort(Lock_Bias + 7), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrGetPrevious = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The caller-held key buffer form, with the same ownership rules as the matching btrGetNext
    ''' overload.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        If KeyBuffer = IntPtr.Zero Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))

            btrGetPrevious = BTRCALLID(CShort(Lock_Bias + 7), pvPB, pvBuffer, pvBufferL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)

            If btrGetPrevious = 0 Then
                DBtoStruct(pvBuffer, pvBufferL)
            End If
        Else
            btrGetPrevious = BTRCALLID(CShort(Lock_Bias + 7), pvPB, pvBuffer, pvBufferL, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)

            If btrGetPrevious = 0 Then
                DBtoStruct(pvBuffer, pvBufferL)
            End If
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        If KeyBuffer = IntPtr.Zero Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))

            btrGetPrevious = BTRCALL(CShort(Lock_Bias + 7), pvPB, pvBuffer, pvBufferL, KeyBuffer, pbKBL, CShort(Key_nr))

            If btrGetPrevious = 0 Then
                DBtoStruct(pvBuffer, pvBufferL)
            End If
        Else
            btrGetPrevious = BTRCALL(CShort(Lock_Bias + 7), pvPB, pvBuffer, pvBufferL, KeyBuffer, pbKBL, CShort(Key_nr))

            If btrGetPrevious = 0 Then
                DBtoStruct(pvBuffer, pvBufferL)
            End If
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function


    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Unlocked forms of btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the first record whose key is above the value VartoKB builds, with code 8 plus the
    ''' lock bias.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetGreater = BTRCALLID(CShort(Lock_Bias + 8), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        If btrGetGreater = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetGreater = BTRCALL(CShort(Lock_Bias + 8), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrGetGreater = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Works like btrGetGreater, but an equal key also matches. The code is 9 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetGreaterThanOrEqual = BTRCALLID(CShort(Lock_Bias + 9), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetGreaterThanOrEqual = BTRCALL(CShort(Lock_Bias + 9), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrGetGreaterThanOrEqual = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Finds the last record whose key is below the value VartoKB builds, with code 10 plus the
    ''' lock bias.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetLessThan = BTRCALLID(CShort(Lock_Bias + 10), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        If btrGetLessThan = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetLessThan = BTRCALL(CShort(Lock_Bias + 10), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrGetLessThan = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Works like btrGetLessThan, but an equal key also matches. The code is 11 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetLessThanOrEqual = BTRCALLID(CShort(Lock_Bias + 11), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrGetLessThanOrEqual = BTRCALL(CShort(Lock_Bias + 11), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrGetLessThanOrEqual = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Fetches the first record in key Key_nr order, with code 12 plus the lock bias. No key is
    ''' built beforehand because the engine needs none; the key buffer only receives the key of the
    ''' record found.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrGetFirst = BTRCALLID(CShort(Lock_Bias + 12), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        If btrGetFirst = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrGetFirst = BTRCALL(CShort(Lock_Bias + 12), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrGetFirst = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The mirror of btrGetFirst for the last record, with code 13 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrGetLast = BTRCALLID(CShort(Lock_Bias + 13), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        If btrGetLast = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrGetLast = BTRCALL(CShort(Lock_Bias + 13), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrGetLast = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
            KBtoVar(pvKBuffer, CShort(Key_nr))
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    ''' <summary>
    ''' Asks the engine for file statistics with code 15, then copies five values from fixed offsets
    ''' of the returned buffer into pvStatInfo. Each value is copied only when the status is 0.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short

        'Prepare a buffer for the statistics
        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        btrGetStat = BTRCALL(CShort(15), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(-1))
        If btrGetStat = 0 Then
            ' The offsets are: record length as Int16 at 0, page size as Int16 at 2, index count
            ' as a byte at 4, file version as a byte at 5, and record count as Int32 at 6.
            pvStatInfo.RecordLength = Cmmn_ReadInt16(pvBuffer, 0)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(pvBuffer, 2)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pvBuffer, 4)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(pvBuffer, 5)
        End If
        If btrGetStat = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(pvBuffer, 6)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    ''' <summary>
    ''' The directory bytes are followed by a terminating 0. No position block is
    ''' passed and the data length is 0.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short

        Dim pvFName As IntPtr
        ' The buffer is the encoded directory plus one byte, so an empty Directory gives a single
        ' 0 byte.
        pvFName = Runtime.InteropServices.Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, pvFName, Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pvFName, Encoding.Default.GetByteCount(pvDirectory), CByte(0)) 'eot

        Dim pvFNameLen As Short = 0
        btrSetDirectory = BTRCALLID(CShort(17), Nothing, Nothing, pvFNameLen, pvFName, CShort(0), CShort(0), ClientId)

        Runtime.InteropServices.Marshal.FreeHGlobal(pvFName)

    End Function
    Public Overridable Function btrSetDirectory() As Short

        Dim pvFName As IntPtr
        pvFName = Runtime.InteropServices.Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, pvFName, Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pvFName, Encoding.Default.GetByteCount(pvDirectory), CByte(0)) 'eot

        Dim pvFNameLen As Short = 0
        btrSetDirectory = BTRCALL(CShort(17), Nothing, Nothing, pvFNameLen, pvFName, CShort(0), CShort(0))

        Runtime.InteropServices.Marshal.FreeHGlobal(pvFName)

    End Function
    ''' <summary>
    ''' Asks for the current directory of drive Disk_Drive_nr, which is sent as the key number. The
    ''' name comes back in a 255-byte key buffer.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short

        Dim pvFName As IntPtr
        pvFName = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Dim pvFNameLen As Short = 0
        btrGetDirectory = BTRCALLID(CShort(18), Nothing, Nothing, pvFNameLen, pvFName, pbKBL, Disk_Drive_nr, ClientId)

        If btrGetDirectory = 0 Then
            ' PtrToStringAnsi reads up to the first 0 byte, and Directory then returns the name.
            ' On failure pvDirectory keeps its old value.
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pvFName)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvFName)

    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short

        Dim pvFName As IntPtr
        pvFName = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Dim pvFNameLen As Short = 0
        btrGetDirectory = BTRCALL(CShort(18), Nothing, Nothing, pvFNameLen, pvFName, pbKBL, Disk_Drive_nr)

        If btrGetDirectory = 0 Then
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pvFName)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvFName)

    End Function

    ''' <summary>
    ''' Sends Position as the data buffer with length 4 and code 22. A 4-byte position of this kind
    ''' is what btrGetDirectRecord and btrUnlock take.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        'get a physical position
        btrGetPosition = BTRCALLID(CShort(22), pvPB, Position, CShort(4), Nothing, CShort(0), CShort(0), ClientId)
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        'get a physical position
        btrGetPosition = BTRCALL(CShort(22), pvPB, Position, CShort(4), Nothing, CShort(0), CShort(0))
    End Function

    ''' <summary>
    ''' Unlocked forms of btrGetDirectRecord.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' The 4-byte position is copied into the start of the record buffer before the call, and the
    ''' same buffer then receives the record. The key buffer receives the key, but Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' Cmmn_ReadInt32 reads through Position, so Position must point at readable memory that
        ' holds the 4 bytes.
        Cmmn_WriteInt32(pvBuffer, 0, Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = BTRCALLID(CShort(Lock_Bias + 23), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        ' Only the record is unpacked; the key buffer is freed without being read.
        If btrGetDirectRecord = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt32(pvBuffer, 0, Cmmn_ReadInt32(Position, 0))

        btrGetDirectRecord = BTRCALL(CShort(Lock_Bias + 23), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrGetDirectRecord = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    ''' <summary>
    ''' Unlocked forms of btrStepNext.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the record after the current one in physical order, with code 24 plus the lock bias.
    ''' No key buffer is sent and Keys is untouched.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        btrStepNext = BTRCALLID(CShort(Lock_Bias + 24), pvPB, pvBuffer, pvBufferL, Nothing, CShort(0), CShort(0), ClientId)

        If btrStepNext = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        btrStepNext = BTRCALL(CShort(Lock_Bias + 24), pvPB, pvBuffer, pvBufferL, Nothing, CShort(0), CShort(0))

        If btrStepNext = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    ''' <summary>
    ''' Releases locks with code 27, using the Unlock value as the key number. A non-zero Position
    ''' is sent with length 4, and a zero one with length 0.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short
        Dim pvPosLen As Short
        ' Nothing converts to IntPtr.Zero, so both tests check the same thing.
        If Position = Nothing OrElse Position = IntPtr.Zero Then pvPosLen = 0 Else pvPosLen = 4
        btrUnlock = BTRCALLID(CShort(27), pvPB, Position, pvPosLen, Nothing, CShort(0), CShort(UnlockKey), ClientId)
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim pvPosLen As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then pvPosLen = 0 Else pvPosLen = 4
        btrUnlock = BTRCALL(CShort(27), pvPB, Position, pvPosLen, Nothing, CShort(0), CShort(UnlockKey))
    End Function

    ''' <summary>
    ''' Clears the owner name from the open file with code 30. Only the position block is sent.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Short
        btrClearOwner = BTRCALLID(CShort(30), pvPB, Nothing, CShort(0), Nothing, CShort(0), CShort(0), ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = BTRCALL(CShort(30), pvPB, Nothing, CShort(0), Nothing, CShort(0), CShort(0))
    End Function

    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the first record in physical order, with code 33 plus the lock bias. Like btrStepNext,
    ''' it sends no key buffer.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        btrStepFirst = BTRCALLID(CShort(Lock_Bias + 33), pvPB, pvBuffer, pvBufferL, Nothing, CShort(0), CShort(0), ClientId)

        If btrStepFirst = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        btrStepFirst = BTRCALL(CShort(Lock_Bias + 33), pvPB, pvBuffer, pvBufferL, Nothing, CShort(0), CShort(0))

        If btrStepFirst = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)
    End Function

    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the last record in physical order, with code 34 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        btrStepLast = BTRCALLID(CShort(Lock_Bias + 34), pvPB, pvBuffer, pvBufferL, Nothing, CShort(0), CShort(0), ClientId)

        If btrStepLast = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        btrStepLast = BTRCALL(CShort(Lock_Bias + 34), pvPB, pvBuffer, pvBufferL, Nothing, CShort(0), CShort(0))

        If btrStepLast = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)
    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Reads the previous record in physical order, with code 35 plus the lock bias.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        btrStepPrevious = BTRCALLID(CShort(Lock_Bias + 35), pvPB, pvBuffer, pvBufferL, Nothing, CShort(0), CShort(0), ClientId)

        If btrStepPrevious = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)

        btrStepPrevious = BTRCALL(CShort(Lock_Bias + 35), pvPB, pvBuffer, pvBufferL, Nothing, CShort(0), CShort(0))

        If btrStepPrevious = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)
    End Function

    'Extended Functions
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        ' Each entry of Fields_ext takes 104 bytes, plus 2 bytes overall. Three entries need 314
        ' bytes. The Short limits the array to 315 entries, because 316 entries give 32866 and
        ' CShort throws OverflowException.
        Dim pvBufferL As Short = CShort(104 * pvFieldsExtr.Length + 2) 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' VartoDB_ext builds the whole buffer from Fields_ext, and code 40 sends it.
        VartoDB_ext(pvBuffer)
        btrInsertExtended = BTRCALLID(CShort(40), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)
        If CInt(Key_nr) >= 0 AndAlso btrInsertExtended = 0 Then KBtoVar(pvKBuffer, CShort(Key_nr))
        ' AmountInserted is read from the first two bytes whatever the status of the call.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pvBuffer, 0)

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short

        Dim pvBufferL As Short = CShort(104 * pvFieldsExtr.Length + 2) 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(pvBuffer)
        btrInsertExtended = BTRCALL(CShort(40), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))
        If CInt(Key_nr) >= 0 AndAlso btrInsertExtended = 0 Then KBtoVar(pvKBuffer, CShort(Key_nr))
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pvBuffer, 0)

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    ''' <summary>
    ''' Unlocked forms of btrGetByPercentage.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId() As Byte) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Fetches the record at the relative position given by Percentage in key Key_nr, with code 44
    ''' plus the lock bias. Percentage goes in as an Int16 in the first two bytes of the data
    ''' buffer, and the returned record then overwrites it.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(pvBuffer, 0, Percentage)
        btrGetByPercentage = BTRCALLID(CShort(Lock_Bias + 44), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        If btrGetByPercentage = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short

        Dim pvBufferL As Short = 102 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(pvBuffer, 0, Percentage)
        btrGetByPercentage = BTRCALL(CShort(Lock_Bias + 44), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrGetByPercentage = 0 Then
            DBtoStruct(pvBuffer, pvBufferL)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function

    ''' <summary>
    ''' Asks where the key built by VartoKB lies within key Key_nr, using code 45. The answer comes
    ''' back as an Int16 at the start of a 4-byte data buffer. Percentage is set only on success and
    ''' otherwise keeps the caller's value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId() As Byte) As Short

        Dim pvBufferL As Short = 4 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrFindPercentage = BTRCALLID(CShort(45), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr), ClientId)

        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(pvBuffer, 0)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short

        Dim pvBufferL As Short = 4 'Total Length of Buffer 
        Dim pvBuffer As IntPtr
        pvBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pvBufferL)
        Dim pvKBuffer As IntPtr
        pvKBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvKBuffer, CShort(Key_nr))

        btrFindPercentage = BTRCALL(CShort(45), pvPB, pvBuffer, pvBufferL, pvKBuffer, pbKBL, CShort(Key_nr))

        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(pvBuffer, 0)
        End If

        Runtime.InteropServices.Marshal.FreeHGlobal(pvKBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvBuffer)

    End Function


End Class

' Maps a Btrieve record file onto .NET properties and wraps the engine operations, each sent
' through BTRCALL or, when a client id is given, BTRCALLID. Callers set values on the class
' properties, which forward to a FieldsClass instance that raises PropertyChanged. StructtoDB
' packs those values into the 285-byte FieldsClass_priv layout, and each successful record read
' unpacks the returned buffer with DBtoStruct. Every file operation passes the shared position
' block pvPB, so btrOpen must succeed before other file calls and btrClose closes the file.
' Buffers an operation allocates are freed before it returns, apart from a key buffer handed back
' through a KeyBuffer argument, and the engine status comes back unchanged, 0 meaning success.
Imports lybtrcom.Globals
Imports lybtrcom.Func
Imports lybtrcom.Translate
Imports System.Runtime.InteropServices

Partial Public Class BtrieveCurrencyTable

    ''' <summary>
    ''' Values passed as the key-number argument. PrimaryKey (0) is the only index listed.
    ''' NoCurrencyChange is -1, and btrInsert, btrUpdate and btrInsertExtended test Key_nr &gt;= 0,
    ''' so with -1 they skip KBtoVar and leave the key values as they were.
    ''' </summary>
    Public Enum KeyName As Integer
        PrimaryKey = 0
        NoCurrencyChange = -1

    End Enum

    ''' <summary>
    ''' Position block of 128 bytes (indices 0 to 127), passed to every file-level call from btrOpen
    ''' through btrFindPercentage. The engine keeps the open file's state in it between calls, so it
    ''' must not be reset or shared while the file is open. Only btrSetDirectory and btrGetDirectory
    ''' pass Nothing in its place.
    ''' </summary>
    Dim pvPB(127) As Byte
    ''' <summary>
    ''' Key buffer size in bytes. Every key buffer is allocated with this many bytes and the same
    ''' value is passed as the key length, so the two always agree. btrGetDirectory also uses it as
    ''' the size of the buffer that receives the directory path.
    ''' </summary>
    Dim pbKBL As Short = 255

    ' Any additional parameters used in other BTRV calls go here
    Dim pvStBld As New Text.StringBuilder
    Dim pvPtr As IntPtr
    Dim pvPtr2 As IntPtr
    Dim pvGC As GCHandle
    Dim pvaBt(38) As Byte
    Dim pva16(0) As UInt16
    Dim pva32(0) As UInt32
    Dim pva64(0) As UInt64
    Dim pvaSng(0) As Single
    Dim pvaDbl(0) As Double


    ''' <summary>
    ''' Full path of the record file that btrOpen sends. The DataPath constructors keep only its
    ''' file name and put it under the folder they are given, while the DataPath property replaces
    ''' the whole path.
    ''' </summary>
    Dim pvDataPath As String = "k:\testkassedemo\psql\kafawaesql.mkd"
    ''' <summary>
    ''' Text sent by btrSetDirectory and overwritten by a successful btrGetDirectory; the Directory
    ''' property reads and writes it.
    ''' </summary>
    Dim pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name for btrOpen. When it is empty or only blanks, btrOpen sends a null owner pointer
    ''' with length 0. Otherwise it sends the name followed by a zero byte.
    ''' </summary>
    Dim pvOwnerName As String = String.Empty

    ''' <summary>
    ''' Holder for key values, reached through the Keys property and the pvKeys field. It has one
    ''' segment, idx00_key0, matching the single key number PrimaryKey declared in KeyName.
    ''' </summary>
    Public Class KeysStruct


        Class KeySegment
            Property KeyCode As String = String.Empty

        End Class

        ''' <summary>
        ''' Segment of key 0. KeyCode starts as an empty string, so a new instance never holds
        ''' Nothing here.
        ''' </summary>
        Property idx00_key0 As New KeySegment

    End Class

    ''' <summary>
    ''' Instance returned and replaced by the Keys property. Each BtrieveCurrencyTable creates its
    ''' own, so two tables share key values only if Keys is assigned the same object.
    ''' </summary>
    Dim pvKeys As New KeysStruct

    ''' <summary>
    ''' When True, DBtoStruct trims every text field it reads; when False, the fixed-width padding
    ''' comes back with the text. StructtoDB pads either way, so writes are unaffected by this flag.
    ''' </summary>
    Dim pvTrimStrings As Boolean = False


    ''' <summary>
    ''' initi sizes the sixteen four-byte packed-number arrays in pvFieldsIntern. Every constructor
    ''' calls it because StructtoDB writes those arrays by index. Without it, a btrInsert or
    ''' btrUpdate before any read would index arrays that are still Nothing.
    ''' </summary>
    Public Sub New()

        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Same as the default constructor, with the trimming choice for later reads set up front.
    ''' </summary>
    Public Sub New(Trim_Strings As Boolean)

        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Takes a folder and joins it with the file name of the default path, so only the directory
    ''' part changes.
    ''' </summary>
    Public Sub New(DataPath As String)

        ' Path.Combine adds a separator only when the folder lacks one, so a folder written with
        ' or without a trailing backslash gives the same full path.
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Applies both the folder rule of the DataPath constructor and the trimming choice. The order
    ''' of the two assignments does not matter, but initi must still run.
    ''' </summary>
    Public Sub New(DataPath As String, Trim_Strings As Boolean)

        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Current record values in managed form. The public properties read and write it, and
    ''' StructtoDB reads it before each write call. DBtoStruct overwrites it after each successful
    ''' read, so a failed read leaves the last good record in place.
    ''' </summary>
    Private pvFields As New FieldsClass


    ''' <summary>
    ''' Each record property forwards to the same-named member of pvFields and stores nothing
    ''' itself. Replacing Fields therefore changes what all of them return. Setting one raises
    ''' PropertyChanged on the FieldsClass object, not on this class.
    ''' </summary>
    Public Property CurrencyKey() As String
        Get
            CurrencyKey = pvFields.CurrencyKey
        End Get
        Set(ByVal Value As String)
            pvFields.CurrencyKey = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as 3 characters at bytes 6 to 8 of the record; StructtoDB pads shorter text with
    ''' spaces.
    ''' </summary>
    Public Property ShortName1() As String
        Get
            ShortName1 = pvFields.ShortName1
        End Get
        Set(ByVal Value As String)
            pvFields.ShortName1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as 15 characters at bytes 10 to 24; StructtoDB pads shorter text with spaces.
    ''' </summary>
    Public Property Name1() As String
        Get
            Name1 = pvFields.Name1
        End Get
        Set(ByVal Value As String)
            pvFields.Name1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Packed into bytes 26 to 29 as seven decimal digits, four of them after the point. Values
    ''' from -999.9999 to 999.9999 round-trip, and StructtoDB rounds to four places before packing.
    ''' </summary>
    Public Property fldfawaegeldkurs1() As Decimal
        Get
            fldfawaegeldkurs1 = pvFields.fldfawaegeldkurs1
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfawaegeldkurs1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Packed into bytes 31 to 34 as seven digits with two decimals, covering -99999.99 to
    ''' 99999.99. StructtoDB rounds to two places before packing.
    ''' </summary>
    Public Property SmallestAmount1() As Decimal
        Get
            SmallestAmount1 = pvFields.SmallestAmount1
        End Get
        Set(ByVal Value As Decimal)
            pvFields.SmallestAmount1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Group 2 sits 30 bytes after group 1: short name at bytes 36 to 38, name 40 to 54, rate bytes
    ''' 56 to 59 and smallest amount 61 to 64, each preceded by a flag byte.
    ''' </summary>
    Public Property ShortName2() As String
        Get
            ShortName2 = pvFields.ShortName2
        End Get
        Set(ByVal Value As String)
            pvFields.ShortName2 = Value
        End Set
    End Property

    Public Property Name2() As String
        Get
            Name2 = pvFields.Name2
        End Get
        Set(ByVal Value As String)
            pvFields.Name2 = Value
        End Set
    End Property

    Public Property fldfawaegeldkurs2() As Decimal
        Get
            fldfawaegeldkurs2 = pvFields.fldfawaegeldkurs2
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfawaegeldkurs2 = Value
        End Set
    End Property

    Public Property SmallestAmount2() As Decimal
        Get
            SmallestAmount2 = pvFields.SmallestAmount2
        End Get
        Set(ByVal Value As Decimal)
            pvFields.SmallestAmount2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Group 3: short name at bytes 66 to 68, name 70 to 84, rate 86 to 89, smallest amount 91 to
    ''' 94.
    ''' </summary>
    Public Property ShortName3() As String
        Get
            ShortName3 = pvFields.ShortName3
        End Get
        Set(ByVal Value As String)
            pvFields.ShortName3 = Value
        End Set
    End Property

    Public Property Name3() As String
        Get
            Name3 = pvFields.Name3
        End Get
        Set(ByVal Value As String)
            pvFields.Name3 = Value
        End Set
    End Property

    Public Property fldfawaegeldkurs3() As Decimal
        Get
            fldfawaegeldkurs3 = pvFields.fldfawaegeldkurs3
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfawaegeldkurs3 = Value
        End Set
    End Property

    Public Property SmallestAmount3() As Decimal
        Get
            SmallestAmount3 = pvFields.SmallestAmount3
        End Get
        Set(ByVal Value As Decimal)
            pvFields.SmallestAmount3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Group 4: short name at bytes 96 to 98, name 100 to 114, rate 116 to 119, smallest amount 121
    ''' to 124.
    ''' </summary>
    Public Property ShortName4() As String
        Get
            ShortName4 = pvFields.ShortName4
        End Get
        Set(ByVal Value As String)
            pvFields.ShortName4 = Value
        End Set
    End Property

    Public Property Name4() As String
        Get
            Name4 = pvFields.Name4
        End Get
        Set(ByVal Value As String)
            pvFields.Name4 = Value
        End Set
    End Property

    Public Property fldfawaegeldkurs4() As Decimal
        Get
            fldfawaegeldkurs4 = pvFields.fldfawaegeldkurs4
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfawaegeldkurs4 = Value
        End Set
    End Property

    Public Property SmallestAmount4() As Decimal
        Get
            SmallestAmount4 = pvFields.SmallestAmount4
        End Get
        Set(ByVal Value As Decimal)
            pvFields.SmallestAmount4 = Value
        End Set
    End Property

    ''' <summary>
    ''' Group 5: short name at bytes 126 to 128, name 130 to 144, rate 146 to 149, smallest amount
    ''' 151 to 154.
    ''' </summary>
    Public Property ShortName5() As String
        Get
            ShortName5 = pvFields.ShortName5
        End Get
        Set(ByVal Value As String)
            pvFields.ShortName5 = Value
        End Set
    End Property

    Public Property Name5() As String
        Get
            Name5 = pvFields.Name5
        End Get
        Set(ByVal Value As String)
            pvFields.Name5 = Value
        End Set
    End Property

    Public Property fldfawaegeldkurs5() As Decimal
        Get
            fldfawaegeldkurs5 = pvFields.fldfawaegeldkurs5
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfawaegeldkurs5 = Value
        End Set
    End Property

    Public Property SmallestAmount5() As Decimal
        Get
            SmallestAmount5 = pvFields.SmallestAmount5
        End Get
        Set(ByVal Value As Decimal)
            pvFields.SmallestAmount5 = Value
        End Set
    End Property

    ''' <summary>
    ''' Group 6: short name at bytes 156 to 158, name 160 to 174, rate 176 to 179, smallest amount
    ''' 181 to 184.
    ''' </summary>
    Public Property ShortName6() As String
        Get
            ShortName6 = pvFields.ShortName6
        End Get
        Set(ByVal Value As String)
            pvFields.ShortName6 = Value
        End Set
    End Property

    Public Property Name6() As String
        Get
            Name6 = pvFields.Name6
        End Get
        Set(ByVal Value As String)
            pvFields.Name6 = Value
        End Set
    End Property

    Public Property fldfawaegeldkurs6() As Decimal
        Get
            fldfawaegeldkurs6 = pvFields.fldfawaegeldkurs6
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfawaegeldkurs6 = Value
        End Set
    End Property

    Public Property SmallestAmount6() As Decimal
        Get
            SmallestAmount6 = pvFields.SmallestAmount6
        End Get
        Set(ByVal Value As Decimal)
            pvFields.SmallestAmount6 = Value
        End Set
    End Property

    ''' <summary>
    ''' Group 7: short name at bytes 186 to 188, name 190 to 204, rate 206 to 209, smallest amount
    ''' 211 to 214.
    ''' </summary>
    Public Property ShortName7() As String
        Get
            ShortName7 = pvFields.ShortName7
        End Get
        Set(ByVal Value As String)
            pvFields.ShortName7 = Value
        End Set
    End Property

    Public Property Name7() As String
        Get
            Name7 = pvFields.Name7
        End Get
        Set(ByVal Value As String)
            pvFields.Name7 = Value
        End Set
    End Property

    Public Property fldfawaegeldkurs7() As Decimal
        Get
            fldfawaegeldkurs7 = pvFields.fldfawaegeldkurs7
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfawaegeldkurs7 = Value
        End Set
    End Property

    Public Property SmallestAmount7() As Decimal
        Get
            SmallestAmount7 = pvFields.SmallestAmount7
        End Get
        Set(ByVal Value As Decimal)
            pvFields.SmallestAmount7 = Value
        End Set
    End Property

    ''' <summary>
    ''' Group 8, the last: short name at bytes 216 to 218, name 220 to 234, rate 236 to 239,
    ''' smallest amount 241 to 244.
    ''' </summary>
    Public Property ShortName8() As String
        Get
            ShortName8 = pvFields.ShortName8
        End Get
        Set(ByVal Value As String)
            pvFields.ShortName8 = Value
        End Set
    End Property

    Public Property Name8() As String
        Get
            Name8 = pvFields.Name8
        End Get
        Set(ByVal Value As String)
            pvFields.Name8 = Value
        End Set
    End Property

    Public Property fldfawaegeldkurs8() As Decimal
        Get
            fldfawaegeldkurs8 = pvFields.fldfawaegeldkurs8
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldfawaegeldkurs8 = Value
        End Set
    End Property

    Public Property SmallestAmount8() As Decimal
        Get
            SmallestAmount8 = pvFields.SmallestAmount8
        End Get
        Set(ByVal Value As Decimal)
            pvFields.SmallestAmount8 = Value
        End Set
    End Property

    ''' <summary>
    ''' The last 39 characters of the record, bytes 246 to 284. They are read and written like the
    ''' names: padded on write, and trimmed on read only when TrimStrings is True.
    ''' </summary>
    Public Property fldfiller() As String
        Get
            fldfiller = pvFields.fldfiller
        End Get
        Set(ByVal Value As String)
            pvFields.fldfiller = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the whole file path; unlike the DataPath constructors, nothing of the default is
    ''' kept. The new value is used by the next btrOpen, not by a file already open.
    ''' </summary>
    Public Property DataPath() As String
        Get
            DataPath = pvDataPath
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Owner name sent by btrOpen, so it must be set before the open call to take effect.
    ''' </summary>
    Public Property Owner() As String
        Get
            Owner = pvOwnerName
        End Get
        Set(ByVal Value As String)
            pvOwnerName = Value
        End Set
    End Property

    ''' <summary>
    ''' Path sent by btrSetDirectory. After a successful btrGetDirectory it returns the path the
    ''' engine reported.
    ''' </summary>
    Public Property Directory() As String
        Get
            Directory = pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the KeysStruct object itself, not a copy, so changes made through the returned
    ''' object change pvKeys directly.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property

    ''' <summary>
    ''' DBtoStruct reads this flag on each call, so switching it affects only records read
    ''' afterwards. Values already in Fields keep their padding, or lack of it.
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
    ''' Returns the live FieldsClass object. Assigning another object redirects both the record
    ''' properties and StructtoDB to it, and handlers attached to the old object stop receiving
    ''' changes from reads.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Fields = pvFields
        End Get
        Set(ByVal value As FieldsClass)
            pvFields = value
        End Set
    End Property

    ''' <summary>
    ''' Records for btrInsertExtended. The array must be assigned before that call because its
    ''' Length sizes the data buffer; if it is Nothing, the size calculation throws
    ''' NullReferenceException.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing; only the Fields_ext setter fills it.
    ''' </summary>
    Dim pvFieldsExtr() As FieldsClass

    ''' <summary>
    ''' Holds the count read back after btrInsertExtended. It is updated after that call whatever
    ''' its status.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property

    Private pvStatExt As StatExtended

    ''' <summary>
    ''' Holds the values from the last successful btrGetStat; a failed call leaves the previous
    ''' values untouched.
    ''' </summary>
    Public ReadOnly Property StatInformation() As StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property

    Private pvStatInfo As StatInfo

    ''' <summary>
    ''' Fixed-layout copy of the record used at the unmanaged boundary. DBtoStruct replaces it with
    ''' the structure marshalled from the data buffer, and StructtoDB overwrites each of its fields
    ''' before marshalling it out.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv

    ''' <summary>
    ''' Unpacks one record from the unmanaged data buffer into pvFields. Text fields become strings,
    ''' trimmed if pvTrimStrings is set. Each four-byte packed number is rebuilt as a seven-digit
    ''' string, given a decimal separator and parsed, and a low nibble of 13 in its last byte makes
    ''' it negative. It is called only after a read returned status 0.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)

        Dim i As Integer, lVal As Integer
        Dim lSBld As System.Text.StringBuilder
        Dim lVRng As Integer

        ' Marshal copies the 285 bytes into a new FieldsClass_priv. Each ByValArray field gets a
        ' fresh array of its declared length, so the arrays sized by initi are replaced here.
        pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        '-------------------------------------------------------------------------------
        ' Alle Feldinhalte empfangen
        '-------------------------------------------------------------------------------
        If pvTrimStrings = True Then
            ' New String over the char array keeps all five characters. With trimming on, leading
            ' and trailing white space is removed, so a key stored as AB plus three spaces comes
            ' back as AB.
            pvFields.CurrencyKey = New String(pvFieldsIntern.Key).Trim()
        Else
            pvFields.CurrencyKey = New String(pvFieldsIntern.Key)
        End If

        If pvTrimStrings = True Then
            pvFields.ShortName1 = New String(pvFieldsIntern.ShortName1).Trim()
        Else
            pvFields.ShortName1 = New String(pvFieldsIntern.ShortName1)
        End If

        If pvTrimStrings = True Then
            pvFields.Name1 = New String(pvFieldsIntern.Name1).Trim()
        Else
            pvFields.Name1 = New String(pvFieldsIntern.Name1)
        End If


        ' Decodes ExchangeRate1Bytes: seven digits, one per nibble, from the high nibble of byte 0
        ' to the high nibble of byte 3, with byte 3's low nibble kept for the sign. Digits are
        ' inserted at the front, last digit first, so the builder ends in reading order.
        lSBld = New Text.StringBuilder(4)
        ' The high nibble of byte 3 is the last digit. And 240 keeps it and dividing by 16 shifts
        ' it down, which is exact because the masked value is a multiple of 16.
        lVRng = ((pvFieldsIntern.ExchangeRate1Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        ' i from 2 to 4 visits bytes 2, 1 and 0. Each byte's low nibble is inserted before its
        ' high nibble, both in front of the existing text, so for bytes 00 12 34 5C the string
        ' grows 5, 45, 345, 2345, 12345, 012345, 0012345.
        For i = 2 To 4
            lVal = pvFieldsIntern.ExchangeRate1Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        ' Putting the separator after the third of seven digits gives three whole and four
        ' fractional digits: 0012345 becomes 001.2345 and parses to 1.2345. The current culture's
        ' separator is used because Decimal.Parse reads with the current culture.
        pvFields.fldfawaegeldkurs1 = Decimal.Parse(lSBld.Insert(3, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        ' A low nibble of 13 in byte 3 marks a negative value, and the parsed number is negated.
        ' Any other value, such as the 12 StructtoDB writes for non-negative numbers, leaves it
        ' positive.
        lVRng = (pvFieldsIntern.ExchangeRate1Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.fldfawaegeldkurs1 = Decimal.Negate(pvFields.fldfawaegeldkurs1)
        End If

        ' SmallestAmount1Bytes uses the same nibble order as the rate; only the position of the
        ' decimal separator differs.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.SmallestAmount1Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.SmallestAmount1Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        ' Here the separator goes after the fifth digit: bytes 00 00 00 5C give 0000005, then
        ' 00000.05, which parses to 0.05.
        pvFields.SmallestAmount1 = Decimal.Parse(lSBld.Insert(5, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.SmallestAmount1Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.SmallestAmount1 = Decimal.Negate(pvFields.SmallestAmount1)
        End If

        If pvTrimStrings = True Then
            pvFields.ShortName2 = New String(pvFieldsIntern.ShortName2).Trim()
        Else
            pvFields.ShortName2 = New String(pvFieldsIntern.ShortName2)
        End If

        If pvTrimStrings = True Then
            pvFields.Name2 = New String(pvFieldsIntern.Name2).Trim()
        Else
            pvFields.Name2 = New String(pvFieldsIntern.Name2)
        End If


        ' Rate 2 is decoded exactly like rate 1. For example, bytes 01 25 00 0C give the digits
        ' 0125000, read as 012.5000 = 12.5, which stays positive because the low nibble is 12.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.ExchangeRate2Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.ExchangeRate2Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.fldfawaegeldkurs2 = Decimal.Parse(lSBld.Insert(3, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.ExchangeRate2Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.fldfawaegeldkurs2 = Decimal.Negate(pvFields.fldfawaegeldkurs2)
        End If

        ' Smallest amount 2 example: bytes 00 00 12 5D give 0000125, that is 00001.25, which the
        ' 13 in the low nibble negates to -1.25.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.SmallestAmount2Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.SmallestAmount2Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.SmallestAmount2 = Decimal.Parse(lSBld.Insert(5, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.SmallestAmount2Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.SmallestAmount2 = Decimal.Negate(pvFields.SmallestAmount2)
        End If

        If pvTrimStrings = True Then
            pvFields.ShortName3 = New String(pvFieldsIntern.ShortName3).Trim()
        Else
            pvFields.ShortName3 = New String(pvFieldsIntern.ShortName3)
        End If

        If pvTrimStrings = True Then
            pvFields.Name3 = New String(pvFieldsIntern.Name3).Trim()
        Else
            pvFields.Name3 = New String(pvFieldsIntern.Name3)
        End If


        ' Rate 3 example: bytes 99 99 99 9C hold the largest positive rate, as seven nines become
        ' 999.9999.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.ExchangeRate3Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.ExchangeRate3Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.fldfawaegeldkurs3 = Decimal.Parse(lSBld.Insert(3, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.ExchangeRate3Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.fldfawaegeldkurs3 = Decimal.Negate(pvFields.fldfawaegeldkurs3)
        End If

        ' Smallest amount 3 example: zero digit nibbles with a last byte of 0C parse as 00000.00,
        ' that is 0.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.SmallestAmount3Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.SmallestAmount3Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.SmallestAmount3 = Decimal.Parse(lSBld.Insert(5, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.SmallestAmount3Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.SmallestAmount3 = Decimal.Negate(pvFields.SmallestAmount3)
        End If

        If pvTrimStrings = True Then
            pvFields.ShortName4 = New String(pvFieldsIntern.ShortName4).Trim()
        Else
            pvFields.ShortName4 = New String(pvFieldsIntern.ShortName4)
        End If

        If pvTrimStrings = True Then
            pvFields.Name4 = New String(pvFieldsIntern.Name4).Trim()
        Else
            pvFields.Name4 = New String(pvFieldsIntern.Name4)
        End If


        ' Rate 4 example: bytes 00 00 00 1D give 0000001, then 000.0001, which is negated to
        ' -0.0001.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.ExchangeRate4Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.ExchangeRate4Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.fldfawaegeldkurs4 = Decimal.Parse(lSBld.Insert(3, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.ExchangeRate4Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.fldfawaegeldkurs4 = Decimal.Negate(pvFields.fldfawaegeldkurs4)
        End If

        ' Smallest amount 4 example: bytes 12 34 56 7C give 1234567, read as 12345.67.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.SmallestAmount4Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.SmallestAmount4Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.SmallestAmount4 = Decimal.Parse(lSBld.Insert(5, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.SmallestAmount4Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.SmallestAmount4 = Decimal.Negate(pvFields.SmallestAmount4)
        End If

        If pvTrimStrings = True Then
            pvFields.ShortName5 = New String(pvFieldsIntern.ShortName5).Trim()
        Else
            pvFields.ShortName5 = New String(pvFieldsIntern.ShortName5)
        End If

        If pvTrimStrings = True Then
            pvFields.Name5 = New String(pvFieldsIntern.Name5).Trim()
        Else
            pvFields.Name5 = New String(pvFieldsIntern.Name5)
        End If


        ' Rate 5 example: bytes 00 98 76 5C grow into 0098765 and parse as 009.8765 = 9.8765.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.ExchangeRate5Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.ExchangeRate5Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.fldfawaegeldkurs5 = Decimal.Parse(lSBld.Insert(3, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.ExchangeRate5Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.fldfawaegeldkurs5 = Decimal.Negate(pvFields.fldfawaegeldkurs5)
        End If

        ' Smallest amount 5 example: bytes 00 00 10 0C give 0000100, read as 00001.00, that is
        ' 1.00.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.SmallestAmount5Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.SmallestAmount5Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.SmallestAmount5 = Decimal.Parse(lSBld.Insert(5, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.SmallestAmount5Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.SmallestAmount5 = Decimal.Negate(pvFields.SmallestAmount5)
        End If

        If pvTrimStrings = True Then
            pvFields.ShortName6 = New String(pvFieldsIntern.ShortName6).Trim()
        Else
            pvFields.ShortName6 = New String(pvFieldsIntern.ShortName6)
        End If

        If pvTrimStrings = True Then
            pvFields.Name6 = New String(pvFieldsIntern.Name6).Trim()
        Else
            pvFields.Name6 = New String(pvFieldsIntern.Name6)
        End If


        ' Rate 6 uses the culture's separator as well. Under a culture whose separator is a comma,
        ' the string becomes 001,2345, which parses correctly under that same culture.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.ExchangeRate6Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.ExchangeRate6Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.fldfawaegeldkurs6 = Decimal.Parse(lSBld.Insert(3, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.ExchangeRate6Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.fldfawaegeldkurs6 = Decimal.Negate(pvFields.fldfawaegeldkurs6)
        End If

        ' Smallest amount 6: a sign nibble holding anything other than 13 is read as positive, so
        ' only 13 negates.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.SmallestAmount6Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.SmallestAmount6Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.SmallestAmount6 = Decimal.Parse(lSBld.Insert(5, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.SmallestAmount6Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.SmallestAmount6 = Decimal.Negate(pvFields.SmallestAmount6)
        End If

        If pvTrimStrings = True Then
            pvFields.ShortName7 = New String(pvFieldsIntern.ShortName7).Trim()
        Else
            pvFields.ShortName7 = New String(pvFieldsIntern.ShortName7)
        End If

        If pvTrimStrings = True Then
            pvFields.Name7 = New String(pvFieldsIntern.Name7).Trim()
        Else
            pvFields.Name7 = New String(pvFieldsIntern.Name7)
        End If


        ' Rate 7 example: 0.5 is stored as 00 05 00 0C, whose digits 0005000 become 000.5000.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.ExchangeRate7Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.ExchangeRate7Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.fldfawaegeldkurs7 = Decimal.Parse(lSBld.Insert(3, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.ExchangeRate7Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.fldfawaegeldkurs7 = Decimal.Negate(pvFields.fldfawaegeldkurs7)
        End If

        ' Smallest amount 7 example: -0.01 is stored as 00 00 00 1D and is decoded through 0000001
        ' and 00000.01 back to -0.01.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.SmallestAmount7Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.SmallestAmount7Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.SmallestAmount7 = Decimal.Parse(lSBld.Insert(5, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.SmallestAmount7Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.SmallestAmount7 = Decimal.Negate(pvFields.SmallestAmount7)
        End If

        If pvTrimStrings = True Then
            pvFields.ShortName8 = New String(pvFieldsIntern.ShortName8).Trim()
        Else
            pvFields.ShortName8 = New String(pvFieldsIntern.ShortName8)
        End If

        If pvTrimStrings = True Then
            pvFields.Name8 = New String(pvFieldsIntern.Name8).Trim()
        Else
            pvFields.Name8 = New String(pvFieldsIntern.Name8)
        End If


        ' Rate 8 example: a whole rate such as 2 comes from bytes 00 20 00 0C through 0020000 and
        ' 002.0000.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.ExchangeRate8Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.ExchangeRate8Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.fldfawaegeldkurs8 = Decimal.Parse(lSBld.Insert(3, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.ExchangeRate8Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.fldfawaegeldkurs8 = Decimal.Negate(pvFields.fldfawaegeldkurs8)
        End If

        ' Decimal.Parse keeps the written decimal places, so 00005.00 yields 5.00 with scale 2,
        ' not 5.
        lSBld = New Text.StringBuilder(4)
        lVRng = ((pvFieldsIntern.SmallestAmount8Bytes(3) And 240) / 16)
        lSBld.Insert(0, lVRng)
        For i = 2 To 4
            lVal = pvFieldsIntern.SmallestAmount8Bytes(4 - i)
            lVRng = (lVal And 15)
            lSBld.Insert(0, lVRng)
            lVRng = ((lVal And 240) / 16)
            lSBld.Insert(0, lVRng)
        Next
        pvFields.SmallestAmount8 = Decimal.Parse(lSBld.Insert(5, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        lVRng = (pvFieldsIntern.SmallestAmount8Bytes(3) And 15)
        If lVRng = 13 Then
            pvFields.SmallestAmount8 = Decimal.Negate(pvFields.SmallestAmount8)
        End If

        ' The filler is read last and trimmed by the same rule as the other text fields.
        If pvTrimStrings = True Then
            pvFields.fldfiller = New String(pvFieldsIntern.Filler).Trim()
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.Filler)
        End If

    End Sub

    ''' <summary>
    ''' Packs pvFields into pvFieldsIntern and marshals it to the 285-byte buffer at pPtr2. Text is
    ''' padded with spaces to each fixed width, and each one-byte z_ field is written as 0. Each
    ''' decimal is formatted with fixed places, stripped to its digits and packed as nibbles into
    ''' four bytes, with the last digit and the sign sharing byte 3. Each write operation calls it
    ''' just before handing the buffer to the engine.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        Dim i As Integer, lPos As Integer, lBrgInt As Integer, lVal As Integer
        Dim lSBld As String

        ' PadRight widens the key to five characters but never shortens it. A CurrencyKey of
        ' Nothing makes it throw NullReferenceException, so each text property must hold a string
        ' before a write.
        pvFieldsIntern.Key = pvFields.CurrencyKey.PadRight(5).ToCharArray()
        ' Each z_ byte sits just before the field in its name and is written as 0. The number in
        ' the name is its byte offset, for example 5, right after the five key characters.
        pvFieldsIntern.z_005_fawaekurz1_nullable = Nothing
        pvFieldsIntern.ShortName1 = pvFields.ShortName1.PadRight(3).ToCharArray()
        pvFieldsIntern.z_009_fawaebez1_nullable = Nothing
        pvFieldsIntern.Name1 = pvFields.Name1.PadRight(15).ToCharArray()
        pvFieldsIntern.z_025_fawaegeldkurs1_nullable = Nothing

        ' F4 fixes four decimals, so 2 becomes 2.0000. After stripping, the digit count is the
        ' number of whole digits plus four.
        lSBld = pvFields.fldfawaegeldkurs1.ToString("F4")
        ' Only the first character is checked: a leading minus selects sign nibble 13, anything
        ' else 12. The sign goes in the low nibble of byte 3, beside the last digit.
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        ' Walking backwards lets Remove drop characters without skipping any. The separator and
        ' minus sign vanish, so -1.2345 leaves 12345.
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        ' lBrgInt is the next byte to fill, counting from 2 down to 0, because byte 3 is taken by
        ' the last digit and the sign.
        lBrgInt = 2
        ' Example 1.2345: the digits are 12345 and the last digit is 5, so byte 3 becomes 12 + 5 *
        ' 16 = 92 (hex 5C).
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.ExchangeRate1Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        ' Each pass puts digit i in the low nibble and digit i - 1 in the high nibble, moving two
        ' digits left. The loop stops once byte 0 is filled or fewer than two digits remain.
        While (i > 0) And (lBrgInt >= 0)
            ' Continuing 12345: i = 3 writes 4 + 3 * 16 into byte 2 (hex 34), then i = 1 writes 2
            ' + 1 * 16 into byte 1 (hex 12), leaving i = -1.
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.ExchangeRate1Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        ' With an even count of remaining digits nothing is left over. With an odd count, one
        ' leading digit remains at index 0 and goes alone into the low nibble. For 125000 (12.5),
        ' the loop fills bytes 2 and 1, and this step puts 1 into byte 0.
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.ExchangeRate1Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        ' Bytes not reached are zeroed, so leading zeros pad a short value: 1.2345 ends as 00 12
        ' 34 5C. If more than seven digits exist, lBrgInt is already -1 and the extra leading
        ' digits are not stored, so a rate of 1000 is stored as 000.0000.
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.ExchangeRate1Bytes(i) = 0
        Next

        ' Smallest amount 1 uses F2, so seven nibble digits hold five whole and two fractional
        ' digits. The packing steps are the same as for the rate.
        pvFieldsIntern.z_030_fawaekleinsteszm1_nullable = Nothing

        ' 0.05 formats as 0.05 and strips to 005. Byte 3 gets 12 + 5 * 16, byte 2 gets the zero
        ' pair, and bytes 1 and 0 are zeroed.
        lSBld = pvFields.SmallestAmount1.ToString("F2")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.SmallestAmount1Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.SmallestAmount1Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.SmallestAmount1Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.SmallestAmount1Bytes(i) = 0
        Next

        pvFieldsIntern.z_035_fawaekurz2_nullable = Nothing
        pvFieldsIntern.ShortName2 = pvFields.ShortName2.PadRight(3).ToCharArray()
        pvFieldsIntern.z_039_fawaebez2_nullable = Nothing
        pvFieldsIntern.Name2 = pvFields.Name2.PadRight(15).ToCharArray()
        pvFieldsIntern.z_055_fawaegeldkurs2_nullable = Nothing

        ' Rate 2 is packed the same way. For -12.5, the text -12.5000 gives sign 13 and digits
        ' 125000, stored as 01 25 00 0D.
        lSBld = pvFields.fldfawaegeldkurs2.ToString("F4")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.ExchangeRate2Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.ExchangeRate2Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.ExchangeRate2Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.ExchangeRate2Bytes(i) = 0
        Next

        pvFieldsIntern.z_060_fawaekleinsteszm2_nullable = Nothing

        ' Smallest amount 2 of 1.25 formats as 1.25, strips to 125 and packs to 00 00 12 5C. The 5
        ' shares byte 3 with the sign, and the pair 1, 2 fills byte 2.
        lSBld = pvFields.SmallestAmount2.ToString("F2")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.SmallestAmount2Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.SmallestAmount2Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.SmallestAmount2Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.SmallestAmount2Bytes(i) = 0
        Next

        pvFieldsIntern.z_065_fawaekurz3_nullable = Nothing
        pvFieldsIntern.ShortName3 = pvFields.ShortName3.PadRight(3).ToCharArray()
        pvFieldsIntern.z_069_fawaebez3_nullable = Nothing
        pvFieldsIntern.Name3 = pvFields.Name3.PadRight(15).ToCharArray()
        pvFieldsIntern.z_085_fawaegeldkurs3_nullable = Nothing

        ' Rate 3 of 999.9999 produces seven nines and fills all four bytes as 99 99 99 9C, the
        ' largest value that keeps every digit.
        lSBld = pvFields.fldfawaegeldkurs3.ToString("F4")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.ExchangeRate3Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.ExchangeRate3Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.ExchangeRate3Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.ExchangeRate3Bytes(i) = 0
        Next

        pvFieldsIntern.z_090_fawaekleinsteszm3_nullable = Nothing

        ' Smallest amount 3 of zero formats as 0.00, leaving 000. The loop runs once for the digit
        ' pair and the rest is zeroed, giving 00 00 00 0C.
        lSBld = pvFields.SmallestAmount3.ToString("F2")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.SmallestAmount3Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.SmallestAmount3Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.SmallestAmount3Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.SmallestAmount3Bytes(i) = 0
        Next

        pvFieldsIntern.z_095_fawaekurz4_nullable = Nothing
        pvFieldsIntern.ShortName4 = pvFields.ShortName4.PadRight(3).ToCharArray()
        pvFieldsIntern.z_099_fawaebez4_nullable = Nothing
        pvFieldsIntern.Name4 = pvFields.Name4.PadRight(15).ToCharArray()
        pvFieldsIntern.z_115_fawaegeldkurs4_nullable = Nothing

        ' Rate 4 of 0.0001 strips to 00001. Byte 3 takes the 1, the remaining four zeros fill
        ' bytes 2 and 1 as pairs, and byte 0 is zeroed, giving 00 00 00 1C.
        lSBld = pvFields.fldfawaegeldkurs4.ToString("F4")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.ExchangeRate4Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.ExchangeRate4Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.ExchangeRate4Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.ExchangeRate4Bytes(i) = 0
        Next

        pvFieldsIntern.z_120_fawaekleinsteszm4_nullable = Nothing

        ' Smallest amount 4 of 12345.67 strips to 1234567 and uses every nibble: 12 34 56 7C.
        lSBld = pvFields.SmallestAmount4.ToString("F2")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.SmallestAmount4Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.SmallestAmount4Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.SmallestAmount4Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.SmallestAmount4Bytes(i) = 0
        Next

        pvFieldsIntern.z_125_fawaekurz5_nullable = Nothing
        pvFieldsIntern.ShortName5 = pvFields.ShortName5.PadRight(3).ToCharArray()
        pvFieldsIntern.z_129_fawaebez5_nullable = Nothing
        pvFieldsIntern.Name5 = pvFields.Name5.PadRight(15).ToCharArray()
        pvFieldsIntern.z_145_fawaegeldkurs5_nullable = Nothing

        ' Rate 5 follows the same steps. Only characters passing Cmmn_IsDigit are kept, so the
        ' culture's choice of separator does not change the bytes.
        lSBld = pvFields.fldfawaegeldkurs5.ToString("F4")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.ExchangeRate5Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.ExchangeRate5Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.ExchangeRate5Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.ExchangeRate5Bytes(i) = 0
        Next

        pvFieldsIntern.z_150_fawaekleinsteszm5_nullable = Nothing

        ' Smallest amount 5 of -0.01 formats as -0.01, takes sign 13, strips to 001 and packs to
        ' 00 00 00 1D.
        lSBld = pvFields.SmallestAmount5.ToString("F2")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.SmallestAmount5Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.SmallestAmount5Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.SmallestAmount5Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.SmallestAmount5Bytes(i) = 0
        Next

        pvFieldsIntern.z_155_fawaekurz6_nullable = Nothing
        pvFieldsIntern.ShortName6 = pvFields.ShortName6.PadRight(3).ToCharArray()
        pvFieldsIntern.z_159_fawaebez6_nullable = Nothing
        pvFieldsIntern.Name6 = pvFields.Name6.PadRight(15).ToCharArray()
        pvFieldsIntern.z_175_fawaegeldkurs6_nullable = Nothing

        ' Rate 6 of 9.8765 strips to the five digits 98765. Byte 3 takes 5, bytes 2 and 1 take 76
        ' and 98 as pairs, and byte 0 is zeroed, giving 00 98 76 5C.
        lSBld = pvFields.fldfawaegeldkurs6.ToString("F4")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.ExchangeRate6Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.ExchangeRate6Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.ExchangeRate6Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.ExchangeRate6Bytes(i) = 0
        Next

        pvFieldsIntern.z_180_fawaekleinsteszm6_nullable = Nothing

        ' Smallest amount 6 of 100 gives 100.00 and the digits 10000. It packs to 00 10 00 0C,
        ' which DBtoStruct reads back as 00100.00.
        lSBld = pvFields.SmallestAmount6.ToString("F2")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.SmallestAmount6Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.SmallestAmount6Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.SmallestAmount6Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.SmallestAmount6Bytes(i) = 0
        Next

        pvFieldsIntern.z_185_fawaekurz7_nullable = Nothing
        pvFieldsIntern.ShortName7 = pvFields.ShortName7.PadRight(3).ToCharArray()
        pvFieldsIntern.z_189_fawaebez7_nullable = Nothing
        pvFieldsIntern.Name7 = pvFields.Name7.PadRight(15).ToCharArray()
        pvFieldsIntern.z_205_fawaegeldkurs7_nullable = Nothing

        ' Rate 7 of 0.5 formats as 0.5000, strips to 05000 and packs to 00 05 00 0C.
        lSBld = pvFields.fldfawaegeldkurs7.ToString("F4")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.ExchangeRate7Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.ExchangeRate7Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.ExchangeRate7Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.ExchangeRate7Bytes(i) = 0
        Next

        pvFieldsIntern.z_210_fawaekleinsteszm7_nullable = Nothing

        ' Smallest amount 7 is written from the value as it stands in FieldsClass. A value with
        ' more decimals is rounded to two by F2 first, so reading it back gives two decimals.
        lSBld = pvFields.SmallestAmount7.ToString("F2")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.SmallestAmount7Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.SmallestAmount7Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.SmallestAmount7Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.SmallestAmount7Bytes(i) = 0
        Next

        pvFieldsIntern.z_215_fawaekurz8_nullable = Nothing
        pvFieldsIntern.ShortName8 = pvFields.ShortName8.PadRight(3).ToCharArray()
        pvFieldsIntern.z_219_fawaebez8_nullable = Nothing
        pvFieldsIntern.Name8 = pvFields.Name8.PadRight(15).ToCharArray()
        pvFieldsIntern.z_235_fawaegeldkurs8_nullable = Nothing

        ' Rate 8 of 2 formats as 2.0000, strips to 20000 and packs to 00 20 00 0C. The loop ends
        ' with i = -1, so the odd-digit step is skipped.
        lSBld = pvFields.fldfawaegeldkurs8.ToString("F4")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.ExchangeRate8Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.ExchangeRate8Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.ExchangeRate8Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.ExchangeRate8Bytes(i) = 0
        Next

        pvFieldsIntern.z_240_fawaekleinsteszm8_nullable = Nothing

        ' Smallest amount 8 of 99999.99 uses all seven digits, 99 99 99 9C. An amount of 100000.00
        ' has eight digits, and its leading 1 is not stored.
        lSBld = pvFields.SmallestAmount8.ToString("F2")
        If lSBld.Chars(0) = "-" Then
            lVal = 13
        Else
            lVal = 12
        End If
        For i = lSBld.Length - 1 To 0 Step -1
            If Cmmn_IsDigit(lSBld.Chars(i)) = False Then
                lSBld = lSBld.Remove(i, 1)
            End If
        Next
        lBrgInt = 2
        lPos = Cmmn_ChrToInt(lSBld.Chars(lSBld.Length - 1))
        pvFieldsIntern.SmallestAmount8Bytes(3) = lVal + (lPos * 16)
        i = lSBld.Length - 2
        While (i > 0) And (lBrgInt >= 0)
            lPos = Cmmn_ChrToInt(lSBld.Chars(i))
            lVal = Cmmn_ChrToInt(lSBld.Chars(i - 1))
            pvFieldsIntern.SmallestAmount8Bytes(lBrgInt) = lPos + (lVal * 16)
            lBrgInt -= 1
            i -= 2
        End While
        If (i >= 0) And (lBrgInt >= 0) Then
            pvFieldsIntern.SmallestAmount8Bytes(lBrgInt) = Cmmn_ChrToInt(lSBld.Chars(i))
            lBrgInt -= 1
        End If
        For i = lBrgInt To 0 Step -1
            pvFieldsIntern.SmallestAmount8Bytes(i) = 0
        Next

        pvFieldsIntern.z_245_filler_nullable = Nothing
        ' The filler is padded to 39 characters, the last bytes 246 to 284 of the record.
        pvFieldsIntern.Filler = pvFields.fldfiller.PadRight(39).ToCharArray()

        ' Copies the structure into the 285-byte buffer at pPtr2. The Char arrays go out one byte
        ' per character because the structure uses the default ANSI character set.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub

    ''' <summary>
    ''' Open mode, passed as the key-number argument of btrOpen. 0 opens normally, and the negative
    ''' values select the other modes named.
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
    ''' Added to the operation code of read calls. Get Equal (5) with Single_Wait_Record_Lock
    ''' becomes 105, and with Multiple_No_Wait_Record_Lock it becomes 405.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Opens the file at pvDataPath with operation 0. The path and optional owner name are copied
    ''' into unmanaged zero-terminated buffers, and the mode goes in the key-number slot. Both
    ''' buffers are freed after the call whether it succeeded or not. This overload sends ClientId
    ''' through BTRCALLID.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lOwnerNameLen As Short, lOwnerNamePtr As IntPtr
        ' Cmmn_GetChar(32) appends one character; the terminating zero is later written over the
        ' last copied byte.
        Dim lDataPath As String = pvDataPath & Cmmn_GetChar(32)
        Dim lDataPathPtr As IntPtr, lBtrRet As Short
        Dim lOpenMode As Short = Mode

        ' The buffer size is the encoded byte count plus one. If the appended character encodes to
        ' one byte, a 20-byte path counts 21 bytes and 22 are allocated.
        lBtrvDataLen = CShort(System.Text.Encoding.Default.GetByteCount(lDataPath) + 1)
        lDataPathPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        ' A blank owner is sent as a null pointer with length 0. Trim only decides this test; the
        ' untrimmed name is what gets copied.
        If pvOwnerName.Trim.Length = 0 Then
            lOwnerNameLen = 0
            lOwnerNamePtr = IntPtr.Zero
        Else
            ' The size is the character count plus one, and only that many bytes of the encoded
            ' name are copied, so the zero at offset Length ends the name.
            lOwnerNameLen = CShort(pvOwnerName.Length + 1)
            lOwnerNamePtr = Marshal.AllocHGlobal(lOwnerNameLen)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lOwnerNamePtr, lOwnerNameLen - 1)
            Cmmn_WriteByte(lOwnerNamePtr, lOwnerNameLen - 1, CByte(0))
        End If
        ' Copies every encoded byte of lDataPath, then writes the zero at lBtrvDataLen - 2, the
        ' last copied byte. With 21 bytes copied to offsets 0 to 20, offset 20 becomes 0.
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(lDataPath), 0, lDataPathPtr, lBtrvDataLen - 1)
        Cmmn_WriteByte(lDataPathPtr, lBtrvDataLen - 2, CByte(0))

        ' The path travels as the key buffer with length 255 rather than its real size, the owner
        ' name as the data buffer, and the open mode in the key-number position.
        lBtrRet = BTRCALLID(0, pvPB, lOwnerNamePtr, lOwnerNameLen, lDataPathPtr, 255, lOpenMode, ClientId)
        ' The owner buffer exists only when lOwnerNameLen is above 0, matching the allocation rule
        ' above.
        If lOwnerNameLen > 0 Then Marshal.FreeHGlobal(lOwnerNamePtr)
        Marshal.FreeHGlobal(lDataPathPtr)

        btrOpen = lBtrRet

    End Function

    ''' <summary>
    ''' Same steps as the overload above, but sent through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

        Dim lBtrvDataLen As Short, lOwnerNameLen As Short
        Dim lDataPath As String = pvDataPath & Cmmn_GetChar(32)
        Dim lDataPathPtr As IntPtr, lOwnerNamePtr As IntPtr, lBtrRet As Short
        Dim lOpenMode As Short = Mode

        lBtrvDataLen = CShort(System.Text.Encoding.Default.GetByteCount(lDataPath) + 1)
        lDataPathPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        If pvOwnerName.Trim.Length = 0 Then
            lOwnerNameLen = 0
            lOwnerNamePtr = IntPtr.Zero
        Else
            lOwnerNameLen = CShort(pvOwnerName.Length + 1)
            lOwnerNamePtr = Marshal.AllocHGlobal(lOwnerNameLen)
            Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, lOwnerNamePtr, lOwnerNameLen - 1)
            Cmmn_WriteByte(lOwnerNamePtr, lOwnerNameLen - 1, CByte(0))
        End If
        Marshal.Copy(System.Text.Encoding.Default.GetBytes(lDataPath), 0, lDataPathPtr, lBtrvDataLen - 1)
        Cmmn_WriteByte(lDataPathPtr, lBtrvDataLen - 2, CByte(0))

        lBtrRet = BTRCALL(0, pvPB, lOwnerNamePtr, lOwnerNameLen, lDataPathPtr, 255, lOpenMode)
        If lOwnerNameLen > 0 Then Marshal.FreeHGlobal(lOwnerNamePtr)
        Marshal.FreeHGlobal(lDataPathPtr)

        btrOpen = lBtrRet

    End Function

    ''' <summary>
    ''' Closes the file held in pvPB with operation 1; no data or key buffer is passed.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Short

        btrClose = BTRCALLID(1, pvPB, IntPtr.Zero, Nothing, IntPtr.Zero, Nothing, Nothing, ClientId)

    End Function

    Public Overridable Function btrClose() As Short

        btrClose = BTRCALL(1, pvPB, IntPtr.Zero, Nothing, IntPtr.Zero, Nothing, Nothing)

    End Function

    ''' <summary>
    ''' Inserts the current values of Fields as a new record with operation 2, packing them into a
    ''' fresh 285-byte buffer through StructtoDB. After a success with a Key_nr of 0 or more, the
    ''' returned key buffer goes to KBtoVar; with NoCurrencyChange (-1) that step is skipped.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short
        Dim lDataPtr, lKeyPtr As IntPtr
        Dim lBtrRet As Short

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        ' The key buffer is allocated but not filled before the insert; it is only read
        ' afterwards, through KBtoVar.
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        ' StructtoDB must run before the call because AllocHGlobal leaves the buffer
        ' uninitialized, and StructtoDB writes all 285 bytes.
        StructtoDB(lDataPtr)

        lBtrRet = BTRCALLID(2, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If (Key_nr >= 0) AndAlso (lBtrRet = 0) Then KBtoVar(lKeyPtr, Key_nr)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrInsert = lBtrRet

    End Function

    ''' <summary>
    ''' BTRCALL form of the insert above, with the same buffer and key rules.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short

        Dim lBtrvDataLen As Short
        Dim lDataPtr, lKeyPtr As IntPtr
        Dim lBtrRet As Short

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        StructtoDB(lDataPtr)

        lBtrRet = BTRCALL(2, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If (Key_nr >= 0) AndAlso (lBtrRet = 0) Then KBtoVar(lKeyPtr, Key_nr)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrInsert = lBtrRet

    End Function

    ''' <summary>
    ''' Writes Fields back with operation 3. StructtoDB rebuilds the whole 285-byte image, so every
    ''' field is written, not only the changed ones.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short
        Dim lDataPtr, lKeyPtr As IntPtr
        Dim lBtrRet As Short

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        StructtoDB(lDataPtr)

        lBtrRet = BTRCALLID(3, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If (Key_nr >= 0) AndAlso (lBtrRet = 0) Then KBtoVar(lKeyPtr, Key_nr)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrUpdate = lBtrRet

    End Function

    ''' <summary>
    ''' Same update through BTRCALL. As with the insert, a failed status leaves the key values
    ''' untouched.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short

        Dim lBtrvDataLen As Short
        Dim lDataPtr, lKeyPtr As IntPtr
        Dim lBtrRet As Short

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        StructtoDB(lDataPtr)

        lBtrRet = BTRCALL(3, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If (Key_nr >= 0) AndAlso (lBtrRet = 0) Then KBtoVar(lKeyPtr, Key_nr)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrUpdate = lBtrRet

    End Function

    ''' <summary>
    ''' Deletes the current record with operation 4, using only the position block, so a record must
    ''' first have been read through this instance.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Short

        btrDelete = BTRCALLID(4, pvPB, IntPtr.Zero, Nothing, IntPtr.Zero, Nothing, Nothing, ClientId)

    End Function

    Public Overridable Function btrDelete() As Short

        btrDelete = BTRCALL(4, pvPB, IntPtr.Zero, Nothing, IntPtr.Zero, Nothing, Nothing)

    End Function

    ''' <summary>
    ''' Defaults the lock to NoRecordLock (0), so the operation code stays 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short

        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Reads the record whose key matches the search value. VartoKB is given the key buffer before
    ''' the call. On status 0 the record goes through DBtoStruct and the key buffer through KBtoVar;
    ''' on any other status, Fields and the key values stay as they were.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        ' Whatever VartoKB writes into the key buffer is the value the engine searches for.
        VartoKB(lKeyPtr, Key_nr)

        ' Lock_Bias + 5 gives, for example, 205 for Single_No_Wait_Record_Lock.
        lBtrRet = BTRCALLID(Lock_Bias + 5, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then
            ' Both steps read the unmanaged buffers before they are freed below; after FreeHGlobal
            ' those pointers must not be used.
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetEqual = lBtrRet

    End Function

    ''' <summary>
    ''' Same read through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALL(Lock_Bias + 5, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetEqual = lBtrRet

    End Function

    ''' <summary>
    ''' Reads the next record in key order, operation 6 plus lock bias. A new key buffer is
    ''' allocated, given to VartoKB and freed on every call, so nothing of it carries over. The
    ''' KeyBuffer overloads keep one buffer across calls instead.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALLID(Lock_Bias + 6, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetNext = lBtrRet

    End Function

    ''' <summary>
    ''' BTRCALL form of the call above, with the same buffer handling.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALL(Lock_Bias + 6, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetNext = lBtrRet

    End Function

    ''' <summary>
    ''' Defaults the lock, so the operation code stays 6.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short

        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Keeps one key buffer across calls. When KeyBuffer is IntPtr.Zero, 255 bytes are allocated,
    ''' filled through VartoKB and returned through the ByRef argument. Later calls pass that buffer
    ''' back as the engine left it. The method never frees KeyBuffer and never calls KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        ' A zero pointer marks the first call of a scan. The allocated pointer stays valid after
        ' return until the caller frees it with Marshal.FreeHGlobal.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)

            lBtrRet = BTRCALLID(Lock_Bias + 6, pvPB, lDataPtr, lBtrvDataLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If lBtrRet = 0 Then
                DBtoStruct(lDataPtr, lBtrvDataLen)
            End If
        Else
            ' The existing buffer is not passed through VartoKB again, so nothing VartoKB would
            ' write now reaches it.
            lBtrRet = BTRCALLID(Lock_Bias + 6, pvPB, lDataPtr, lBtrvDataLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If lBtrRet = 0 Then
                DBtoStruct(lDataPtr, lBtrvDataLen)
            End If
        End If
        Marshal.FreeHGlobal(lDataPtr)

        btrGetNext = lBtrRet

    End Function

    ''' <summary>
    ''' BTRCALL form with the same KeyBuffer ownership: allocated here once, freed by the caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)

            lBtrRet = BTRCALL(Lock_Bias + 6, pvPB, lDataPtr, lBtrvDataLen, KeyBuffer, pbKBL, Key_nr)
            If lBtrRet = 0 Then
                DBtoStruct(lDataPtr, lBtrvDataLen)
            End If
        Else
            lBtrRet = BTRCALL(Lock_Bias + 6, pvPB, lDataPtr, lBtrvDataLen, KeyBuffer, pbKBL, Key_nr)
            If lBtrRet = 0 Then
                DBtoStruct(lDataPtr, lBtrvDataLen)
            End If
        End If
        Marshal.FreeHGlobal(lDataPtr)

        btrGetNext = lBtrRet

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short

        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Reads the previous record in key order, operation 7 plus lock bias, with the same buffer
    ''' handling as btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALLID(Lock_Bias + 7, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetPrevious = lBtrRet

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALL(Lock_Bias + 7, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetPrevious = lBtrRet

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Backward counterpart of the KeyBuffer btrGetNext. It allocates and fills KeyBuffer only when
    ''' it is zero, returns it to the caller and leaves freeing it to them.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)

            lBtrRet = BTRCALLID(Lock_Bias + 7, pvPB, lDataPtr, lBtrvDataLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Else
            lBtrRet = BTRCALLID(Lock_Bias + 7, pvPB, lDataPtr, lBtrvDataLen, KeyBuffer, pbKBL, Key_nr, ClientId)
            If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        End If
        Marshal.FreeHGlobal(lDataPtr)

        btrGetPrevious = lBtrRet

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)

            lBtrRet = BTRCALL(Lock_Bias + 7, pvPB, lDataPtr, lBtrvDataLen, KeyBuffer, pbKBL, Key_nr)
            If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Else
            lBtrRet = BTRCALL(Lock_Bias + 7, pvPB, lDataPtr, lBtrvDataLen, KeyBuffer, pbKBL, Key_nr)
            If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        End If
        Marshal.FreeHGlobal(lDataPtr)

        btrGetPrevious = lBtrRet

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short

        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)

    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Short

        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Reads the first record whose key is greater than the search value, operation 8 plus lock
    ''' bias. Buffer handling matches btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALLID(Lock_Bias + 8, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetGreater = lBtrRet

    End Function

    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALL(Lock_Bias + 8, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetGreater = lBtrRet

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short

        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 9 reads the first record whose key is equal to or greater than the search value;
    ''' with Single_Wait_Record_Lock the code becomes 109.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALLID(Lock_Bias + 9, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetGreaterThanOrEqual = lBtrRet

    End Function

    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALL(Lock_Bias + 9, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetGreaterThanOrEqual = lBtrRet

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short

        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 10 reads the last record whose key is less than the search value.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALLID(Lock_Bias + 10, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetLessThan = lBtrRet

    End Function

    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALL(Lock_Bias + 10, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetLessThan = lBtrRet

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short

        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 11, less than or equal; 11 + Multiple_Wait_Record_Lock (300) gives 311.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALLID(Lock_Bias + 11, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetLessThanOrEqual = lBtrRet

    End Function

    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALL(Lock_Bias + 11, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetLessThanOrEqual = lBtrRet

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short

        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Reads the first record in key order, operation 12 plus lock bias. No search value is needed,
    ''' so VartoKB is not called and the key buffer goes in unfilled. On success, KBtoVar reads the
    ''' key buffer as the engine returned it.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        lBtrRet = BTRCALLID(Lock_Bias + 12, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetFirst = lBtrRet

    End Function

    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        lBtrRet = BTRCALL(Lock_Bias + 12, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetFirst = lBtrRet

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short

        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 13 reads the last record in key order; like btrGetFirst, it sends an unfilled key
    ''' buffer.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        lBtrRet = BTRCALLID(Lock_Bias + 13, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetLast = lBtrRet

    End Function

    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        lBtrRet = BTRCALL(Lock_Bias + 13, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then
            DBtoStruct(lDataPtr, lBtrvDataLen)
            KBtoVar(lKeyPtr, Key_nr)
        End If
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetLast = lBtrRet

    End Function

    ''' <summary>
    ''' Requests file statistics with operation 15 and key number -1, then reads fixed offsets of
    ''' the returned data: record length (Int16 at 0), page size (Int16 at 2), index count (byte 4),
    ''' file version (byte 5) and record count (Int32 at 6). Each value is stored only when the
    ''' status is 0. There is no client-id overload.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        lBtrRet = BTRCALL(15, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, -1)
        If lBtrRet = 0 Then pvStatInfo.RecordLength = Cmmn_ReadInt16(lDataPtr, 0)
        If lBtrRet = 0 Then pvStatInfo.PageSize = Cmmn_ReadInt16(lDataPtr, 2)
        If lBtrRet = 0 Then pvStatInfo.NrOfIndexes = Cmmn_ReadByte(lDataPtr, 4)
        If lBtrRet = 0 Then pvStatInfo.FileVersion = Cmmn_ReadByte(lDataPtr, 5)
        If lBtrRet = 0 Then pvStatInfo.RecordCount = Cmmn_ReadInt32(lDataPtr, 6)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetStat = lBtrRet

    End Function

    ''' <summary>
    ''' Sends pvDirectory as a zero-terminated string in the key buffer with operation 17. No
    ''' position block, data buffer or key length is passed.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Short

        Dim lDataPtr As IntPtr
        Dim lBtrRet As Short

        ' Allocates one byte more than the encoded text for the zero written after it: for a
        ' 12-byte path, 13 bytes are allocated and offset 12 receives 0.
        lDataPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lDataPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lDataPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))

        lBtrRet = BTRCALLID(17, Nothing, IntPtr.Zero, Nothing, lDataPtr, Nothing, Nothing, ClientId)
        Marshal.FreeHGlobal(lDataPtr)

        btrSetDirectory = lBtrRet

    End Function

    Public Overridable Function btrSetDirectory() As Short

        Dim lDataPtr As IntPtr
        Dim lBtrRet As Short

        lDataPtr = Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)

        Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, lDataPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(lDataPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), CByte(0))

        lBtrRet = BTRCALL(17, Nothing, IntPtr.Zero, Nothing, lDataPtr, Nothing, Nothing)
        Marshal.FreeHGlobal(lDataPtr)

        btrSetDirectory = lBtrRet

    End Function

    ''' <summary>
    ''' Asks for the current directory of drive Disk_Drive_nr with operation 18. The drive number
    ''' goes in the key-number slot, and the answer lands in a 255-byte key buffer.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId As Byte()) As Short

        Dim lDataPtr As IntPtr
        Dim lBtrRet As Short

        lDataPtr = Marshal.AllocHGlobal(pbKBL)

        lBtrRet = BTRCALLID(18, Nothing, IntPtr.Zero, Nothing, lDataPtr, pbKBL, Disk_Drive_nr, ClientId)
        ' PtrToStringAnsi reads up to the first zero byte, so pvDirectory gets the path without
        ' its terminator. On failure, pvDirectory keeps its old value.
        If lBtrRet = 0 Then pvDirectory = Marshal.PtrToStringAnsi(lDataPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetDirectory = lBtrRet

    End Function

    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short

        Dim lDataPtr As IntPtr
        Dim lBtrRet As Short

        lDataPtr = Marshal.AllocHGlobal(pbKBL)

        lBtrRet = BTRCALL(18, Nothing, IntPtr.Zero, Nothing, lDataPtr, pbKBL, Disk_Drive_nr)
        If lBtrRet = 0 Then pvDirectory = Marshal.PtrToStringAnsi(lDataPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetDirectory = lBtrRet

    End Function

    ''' <summary>
    ''' Gets the position of the current record with operation 22. Position serves as the data
    ''' buffer with length 4, so it must point to at least four bytes owned by the caller. Those
    ''' bytes can later be passed to btrGetDirectRecord or btrUnlock.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetPosition = BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, Nothing, Nothing, ClientId)

    End Function

    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short

        btrGetPosition = BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, Nothing, Nothing)

    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short

        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short

        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Reads the record at a position from btrGetPosition with operation 23 plus lock bias. The
    ''' four bytes at Position are copied to the start of the data buffer, and on success the buffer
    ''' goes through DBtoStruct. The key buffer is allocated but neither filled nor read back, so
    ''' the key values are not updated.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        ' Copies only the four position bytes, so Position must point at readable memory holding
        ' them.
        Cmmn_WriteInt32(lDataPtr, 0, Cmmn_ReadInt32(Position, 0))

        lBtrRet = BTRCALLID(Lock_Bias + 23, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetDirectRecord = lBtrRet

    End Function

    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt32(lDataPtr, 0, Cmmn_ReadInt32(Position, 0))

        lBtrRet = BTRCALL(Lock_Bias + 23, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetDirectRecord = lBtrRet

    End Function

    ''' <summary>
    ''' Defaults the lock, so the operation code stays 24.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Short

        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepNext() As Short

        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Reads the next record in physical order, operation 24 plus lock bias. Step operations pass
    ''' no key buffer and do not call KBtoVar, so the key values stay as the last key-based call
    ''' left them.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        lBtrRet = BTRCALLID(Lock_Bias + 24, pvPB, lDataPtr, lBtrvDataLen, IntPtr.Zero, Nothing, Nothing, ClientId)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lDataPtr)

        btrStepNext = lBtrRet

    End Function

    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        lBtrRet = BTRCALL(Lock_Bias + 24, pvPB, lDataPtr, lBtrvDataLen, IntPtr.Zero, Nothing, Nothing)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lDataPtr)

        btrStepNext = lBtrRet

    End Function

    ''' <summary>
    ''' Passed as the key number of btrUnlock: 0 releases a single record lock, -1 one record of a
    ''' multiple lock identified by Position, and -2 all multiple record locks.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

    ''' <summary>
    ''' Releases locks with operation 27; the data length depends on whether a position is given.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short

        ' IntPtr has no null, so comparing with Nothing is the same as comparing with IntPtr.Zero.
        ' A zero pointer sends data length 0, and any other pointer sends the 4 bytes it points
        ' to.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            lBtrvDataLen = 0
        Else
            lBtrvDataLen = 4
        End If

        btrUnlock = BTRCALLID(27, pvPB, Position, lBtrvDataLen, IntPtr.Zero, Nothing, UnlockKey, ClientId)

    End Function

    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short

        Dim lBtrvDataLen As Short

        If Position = Nothing OrElse Position = IntPtr.Zero Then
            lBtrvDataLen = 0
        Else
            lBtrvDataLen = 4
        End If

        btrUnlock = BTRCALL(27, pvPB, Position, lBtrvDataLen, IntPtr.Zero, Nothing, UnlockKey)

    End Function

    ''' <summary>
    ''' Operation 30 is sent with a null data buffer and length 0.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Short

        btrClearOwner = BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, Nothing, Nothing, ClientId)

    End Function

    Public Overridable Function btrClearOwner() As Short

        btrClearOwner = BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, Nothing, Nothing)

    End Function

    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Short

        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepFirst() As Short

        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Reads the physically first record, operation 33 plus lock bias, with the same buffer rules
    ''' as btrStepNext.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        lBtrRet = BTRCALLID(Lock_Bias + 33, pvPB, lDataPtr, lBtrvDataLen, IntPtr.Zero, Nothing, Nothing, ClientId)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lDataPtr)

        btrStepFirst = lBtrRet

    End Function

    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        lBtrRet = BTRCALL(Lock_Bias + 33, pvPB, lDataPtr, lBtrvDataLen, IntPtr.Zero, Nothing, Nothing)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lDataPtr)

        btrStepFirst = lBtrRet

    End Function

    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Short

        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepLast() As Short

        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Reads the physically last record, operation 34 plus lock bias.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        lBtrRet = BTRCALLID(Lock_Bias + 34, pvPB, lDataPtr, lBtrvDataLen, IntPtr.Zero, Nothing, Nothing, ClientId)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lDataPtr)

        btrStepLast = lBtrRet

    End Function

    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        lBtrRet = BTRCALL(Lock_Bias + 34, pvPB, lDataPtr, lBtrvDataLen, IntPtr.Zero, Nothing, Nothing)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lDataPtr)

        btrStepLast = lBtrRet

    End Function

    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Short

        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepPrevious() As Short

        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Reads the previous record in physical order, operation 35 plus lock bias.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        lBtrRet = BTRCALLID(Lock_Bias + 35, pvPB, lDataPtr, lBtrvDataLen, IntPtr.Zero, Nothing, Nothing, ClientId)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lDataPtr)

        btrStepPrevious = lBtrRet

    End Function

    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)

        lBtrRet = BTRCALL(Lock_Bias + 35, pvPB, lDataPtr, lBtrvDataLen, IntPtr.Zero, Nothing, Nothing)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lDataPtr)

        btrStepPrevious = lBtrRet

    End Function

    ''' <summary>
    ''' Inserts all records in pvFieldsExtr in one call with operation 40. VartoDB_ext fills the
    ''' buffer. After the call, the Int16 at offset 0 is stored as AmountInserted whatever the
    ''' status. On success with a Key_nr of 0 or more, the key buffer goes to KBtoVar.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short
        Dim lDataPtr, lKeyPtr As IntPtr
        Dim lBtrRet As Short

        ' The buffer needs 287 bytes per record plus 2, so three records need 863 bytes. CType to
        ' Int16 throws OverflowException once the total passes 32767, which happens at 115 records
        ' (33007 bytes).
        lBtrvDataLen = CType((287 * pvFieldsExtr.Length) + 2, Int16)
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(lDataPtr)

        lBtrRet = BTRCALLID(40, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If ((Key_nr >= 0) AndAlso (lBtrRet = 0)) Then KBtoVar(lKeyPtr, Key_nr)
        ' This read also happens on failure, so AmountInserted then holds whatever the first two
        ' bytes contain.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lDataPtr, 0)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrInsertExtended = lBtrRet

    End Function

    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short

        Dim lBtrvDataLen As Short
        Dim lDataPtr, lKeyPtr As IntPtr
        Dim lBtrRet As Short

        lBtrvDataLen = CType((287 * pvFieldsExtr.Length) + 2, Int16)
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(lDataPtr)

        lBtrRet = BTRCALL(40, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If (Key_nr >= 0) AndAlso (lBtrRet = 0) Then KBtoVar(lKeyPtr, Key_nr)
        pvStatExt.AmountInserted = Cmmn_ReadInt16(lDataPtr, 0)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrInsertExtended = lBtrRet

    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId As Byte()) As Short

        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short

        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Reads a record located by Percentage, operation 44 plus lock bias. Percentage is written as
    ''' an Int16 at the start of the data buffer, and on success DBtoStruct unpacks the returned
    ''' record. The key buffer is neither filled nor read.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(lDataPtr, 0, Percentage)

        lBtrRet = BTRCALLID(Lock_Bias + 44, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetByPercentage = lBtrRet

    End Function

    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 285
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        Cmmn_WriteInt16(lDataPtr, 0, Percentage)

        lBtrRet = BTRCALL(Lock_Bias + 44, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then DBtoStruct(lDataPtr, lBtrvDataLen)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrGetByPercentage = lBtrRet

    End Function

    ''' <summary>
    ''' Operation 45 with a four-byte data buffer. VartoKB fills the key buffer, and on success the
    ''' Int16 at the start of the data buffer is copied to Percentage; otherwise Percentage keeps
    ''' the caller's value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId As Byte()) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 4
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALLID(45, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr, ClientId)
        If lBtrRet = 0 Then Percentage = Cmmn_ReadInt16(lDataPtr, 0)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrFindPercentage = lBtrRet

    End Function

    ''' <summary>
    ''' BTRCALL form of the call above, with the same Percentage rule.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short

        Dim lBtrvDataLen As Short, lBtrRet As Short
        Dim lDataPtr, lKeyPtr As IntPtr

        lBtrvDataLen = 4
        lDataPtr = Marshal.AllocHGlobal(lBtrvDataLen)
        lKeyPtr = Marshal.AllocHGlobal(pbKBL)

        VartoKB(lKeyPtr, Key_nr)

        lBtrRet = BTRCALL(45, pvPB, lDataPtr, lBtrvDataLen, lKeyPtr, pbKBL, Key_nr)
        If lBtrRet = 0 Then Percentage = Cmmn_ReadInt16(lDataPtr, 0)
        Marshal.FreeHGlobal(lKeyPtr)
        Marshal.FreeHGlobal(lDataPtr)

        btrFindPercentage = lBtrRet

    End Function


    ''' <summary>
    ''' Byte-exact image of one 285-byte record. Pack 1 prevents padding, and under the default ANSI
    ''' character set each Char takes one byte. The sizes add up as 5 key characters, 8 groups of 30
    ''' bytes, one flag byte and 39 filler characters: 5 + 240 + 1 + 39 = 285.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=285)>
    Friend Structure FieldsClass_priv

        ''' <summary>
        ''' Key characters at offsets 0 to 4. PtrToStructure fills them from the buffer, and
        ''' StructtoDB fills them from CurrencyKey padded to five.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend Key() As Char ' For Namingrules

        ''' <summary>
        ''' Flag byte at offset 5. Each z_ field carries its own offset in its name and is written
        ''' as 0 by StructtoDB; DBtoStruct reads none of them.
        ''' </summary>
        Friend z_005_fawaekurz1_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ShortName1() As Char ' For Namingrules

        Friend z_009_fawaebez1_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Friend Name1() As Char ' For Namingrules

        Friend z_025_fawaegeldkurs1_nullable As Byte


        ''' <summary>
        ''' Packed rate: seven digit nibbles, plus a sign nibble in the low half of the last byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ExchangeRate1Bytes() As Byte ' For Namingrules

        Friend z_030_fawaekleinsteszm1_nullable As Byte


        ''' <summary>
        ''' Packed smallest amount, with the same nibble layout as the rate but two decimals instead
        ''' of four.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend SmallestAmount1Bytes() As Byte ' For Namingrules

        Friend z_035_fawaekurz2_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ShortName2() As Char ' For Namingrules

        Friend z_039_fawaebez2_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Friend Name2() As Char ' For Namingrules

        Friend z_055_fawaegeldkurs2_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ExchangeRate2Bytes() As Byte ' For Namingrules

        Friend z_060_fawaekleinsteszm2_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend SmallestAmount2Bytes() As Byte ' For Namingrules

        Friend z_065_fawaekurz3_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ShortName3() As Char ' For Namingrules

        Friend z_069_fawaebez3_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Friend Name3() As Char ' For Namingrules

        Friend z_085_fawaegeldkurs3_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ExchangeRate3Bytes() As Byte ' For Namingrules

        Friend z_090_fawaekleinsteszm3_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend SmallestAmount3Bytes() As Byte ' For Namingrules

        Friend z_095_fawaekurz4_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ShortName4() As Char ' For Namingrules

        Friend z_099_fawaebez4_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Friend Name4() As Char ' For Namingrules

        Friend z_115_fawaegeldkurs4_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ExchangeRate4Bytes() As Byte ' For Namingrules

        Friend z_120_fawaekleinsteszm4_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend SmallestAmount4Bytes() As Byte ' For Namingrules

        Friend z_125_fawaekurz5_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ShortName5() As Char ' For Namingrules

        Friend z_129_fawaebez5_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Friend Name5() As Char ' For Namingrules

        Friend z_145_fawaegeldkurs5_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ExchangeRate5Bytes() As Byte ' For Namingrules

        Friend z_150_fawaekleinsteszm5_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend SmallestAmount5Bytes() As Byte ' For Namingrules

        Friend z_155_fawaekurz6_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ShortName6() As Char ' For Namingrules

        Friend z_159_fawaebez6_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Friend Name6() As Char ' For Namingrules

        Friend z_175_fawaegeldkurs6_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ExchangeRate6Bytes() As Byte ' For Namingrules

        Friend z_180_fawaekleinsteszm6_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend SmallestAmount6Bytes() As Byte ' For Namingrules

        Friend z_185_fawaekurz7_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ShortName7() As Char ' For Namingrules

        Friend z_189_fawaebez7_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Friend Name7() As Char ' For Namingrules

        Friend z_205_fawaegeldkurs7_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ExchangeRate7Bytes() As Byte ' For Namingrules

        Friend z_210_fawaekleinsteszm7_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend SmallestAmount7Bytes() As Byte ' For Namingrules

        Friend z_215_fawaekurz8_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ShortName8() As Char ' For Namingrules

        Friend z_219_fawaebez8_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> _
        Friend Name8() As Char ' For Namingrules

        Friend z_235_fawaegeldkurs8_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend ExchangeRate8Bytes() As Byte ' For Namingrules

        Friend z_240_fawaekleinsteszm8_nullable As Byte


        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend SmallestAmount8Bytes() As Byte ' For Namingrules

        Friend z_245_filler_nullable As Byte


        ''' <summary>
        ''' Filler at offsets 246 to 284.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=39)> _
        Friend Filler() As Char ' For Namingrules


        ' Initialisierung der Arrays
        Friend Sub initi()

            ' ReDim x(3) gives four elements, matching SizeConst:=4. StructtoDB writes indices 3
            ' down to 0, so smaller arrays would throw IndexOutOfRangeException.
            ReDim ExchangeRate1Bytes(3)
            ReDim SmallestAmount1Bytes(3)
            ReDim ExchangeRate2Bytes(3)
            ReDim SmallestAmount2Bytes(3)
            ReDim ExchangeRate3Bytes(3)
            ReDim SmallestAmount3Bytes(3)
            ReDim ExchangeRate4Bytes(3)
            ReDim SmallestAmount4Bytes(3)
            ReDim ExchangeRate5Bytes(3)
            ReDim SmallestAmount5Bytes(3)
            ReDim ExchangeRate6Bytes(3)
            ReDim SmallestAmount6Bytes(3)
            ReDim ExchangeRate7Bytes(3)
            ReDim SmallestAmount7Bytes(3)
            ReDim ExchangeRate8Bytes(3)
            ReDim SmallestAmount8Bytes(3)

        End Sub

    End Structure

    ''' <summary>
    ''' Managed record values with change notification. Each setter stores the value and raises
    ''' PropertyChanged with the property's name only when the new value differs. Assigning an equal
    ''' value, including through DBtoStruct after rereading an unchanged record, raises nothing.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Raised once per changed property, so a read that changes five fields raises five events.
        ''' </summary>
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) _
            Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Private fldfawaekey_priv As String = String.Empty
        Public Property CurrencyKey() As String
            Get
                CurrencyKey = fldfawaekey_priv
            End Get
            Set(Value As String)
                ' VB string comparison treats Nothing and an empty string as equal, so setting
                ' Nothing while the value is empty keeps the empty string and raises no event.
                ' Setting Nothing over other text stores Nothing, which then makes StructtoDB
                ' throw when it pads it.
                If fldfawaekey_priv <> Value Then
                    fldfawaekey_priv = Value
                    OnPropertyChanged("CurrencyKey")
                End If
            End Set
        End Property

        Private fldfawaekurz1_priv As String = String.Empty
        Public Property ShortName1() As String
            Get
                ShortName1 = fldfawaekurz1_priv
            End Get
            Set(Value As String)
                If fldfawaekurz1_priv <> Value Then
                    fldfawaekurz1_priv = Value
                    OnPropertyChanged("ShortName1")
                End If
            End Set
        End Property

        Private fldfawaebez1_priv As String = String.Empty
        Public Property Name1() As String
            Get
                Name1 = fldfawaebez1_priv
            End Get
            Set(Value As String)
                If fldfawaebez1_priv <> Value Then
                    fldfawaebez1_priv = Value
                    OnPropertyChanged("Name1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decimal comparison ignores scale, so setting 5.00 over 5 counts as no change: no event
        ''' fires, and the stored value keeps its old scale.
        ''' </summary>
        Private fldfawaegeldkurs1_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfawaegeldkurs1() As Decimal
            Get
                fldfawaegeldkurs1 = fldfawaegeldkurs1_priv
            End Get
            Set(Value As Decimal)
                If fldfawaegeldkurs1_priv <> Value Then
                    fldfawaegeldkurs1_priv = Value
                    OnPropertyChanged("fldfawaegeldkurs1")
                End If
            End Set
        End Property

        Private fldfawaekleinsteszm1_priv As Decimal = Convert.ToDecimal(0)
        Public Property SmallestAmount1() As Decimal
            Get
                SmallestAmount1 = fldfawaekleinsteszm1_priv
            End Get
            Set(Value As Decimal)
                If fldfawaekleinsteszm1_priv <> Value Then
                    fldfawaekleinsteszm1_priv = Value
                    OnPropertyChanged("SmallestAmount1")
                End If
            End Set
        End Property

        Private fldfawaekurz2_priv As String = String.Empty
        Public Property ShortName2() As String
            Get
                ShortName2 = fldfawaekurz2_priv
            End Get
            Set(Value As String)
                If fldfawaekurz2_priv <> Value Then
                    fldfawaekurz2_priv = Value
                    OnPropertyChanged("ShortName2")
                End If
            End Set
        End Property

        Private fldfawaebez2_priv As String = String.Empty
        Public Property Name2() As String
            Get
                Name2 = fldfawaebez2_priv
            End Get
            Set(Value As String)
                If fldfawaebez2_priv <> Value Then
                    fldfawaebez2_priv = Value
                    OnPropertyChanged("Name2")
                End If
            End Set
        End Property

        Private fldfawaegeldkurs2_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfawaegeldkurs2() As Decimal
            Get
                fldfawaegeldkurs2 = fldfawaegeldkurs2_priv
            End Get
            Set(Value As Decimal)
                If fldfawaegeldkurs2_priv <> Value Then
                    fldfawaegeldkurs2_priv = Value
                    OnPropertyChanged("fldfawaegeldkurs2")
                End If
            End Set
        End Property

        Private fldfawaekleinsteszm2_priv As Decimal = Convert.ToDecimal(0)
        Public Property SmallestAmount2() As Decimal
            Get
                SmallestAmount2 = fldfawaekleinsteszm2_priv
            End Get
            Set(Value As Decimal)
                If fldfawaekleinsteszm2_priv <> Value Then
                    fldfawaekleinsteszm2_priv = Value
                    OnPropertyChanged("SmallestAmount2")
                End If
            End Set
        End Property

        Private fldfawaekurz3_priv As String = String.Empty
        Public Property ShortName3() As String
            Get
                ShortName3 = fldfawaekurz3_priv
            End Get
            Set(Value As String)
                If fldfawaekurz3_priv <> Value Then
                    fldfawaekurz3_priv = Value
                    OnPropertyChanged("ShortName3")
                End If
            End Set
        End Property

        Private fldfawaebez3_priv As String = String.Empty
        Public Property Name3() As String
            Get
                Name3 = fldfawaebez3_priv
            End Get
            Set(Value As String)
                If fldfawaebez3_priv <> Value Then
                    fldfawaebez3_priv = Value
                    OnPropertyChanged("Name3")
                End If
            End Set
        End Property

        Private fldfawaegeldkurs3_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfawaegeldkurs3() As Decimal
            Get
                fldfawaegeldkurs3 = fldfawaegeldkurs3_priv
            End Get
            Set(Value As Decimal)
                If fldfawaegeldkurs3_priv <> Value Then
                    fldfawaegeldkurs3_priv = Value
                    OnPropertyChanged("fldfawaegeldkurs3")
                End If
            End Set
        End Property

        Private fldfawaekleinsteszm3_priv As Decimal = Convert.ToDecimal(0)
        Public Property SmallestAmount3() As Decimal
            Get
                SmallestAmount3 = fldfawaekleinsteszm3_priv
            End Get
            Set(Value As Decimal)
                If fldfawaekleinsteszm3_priv <> Value Then
                    fldfawaekleinsteszm3_priv = Value
                    OnPropertyChanged("SmallestAmount3")
                End If
            End Set
        End Property

        Private fldfawaekurz4_priv As String = String.Empty
        Public Property ShortName4() As String
            Get
                ShortName4 = fldfawaekurz4_priv
            End Get
            Set(Value As String)
                If fldfawaekurz4_priv <> Value Then
                    fldfawaekurz4_priv = Value
                    OnPropertyChanged("ShortName4")
                End If
            End Set
        End Property

        Private fldfawaebez4_priv As String = String.Empty
        Public Property Name4() As String
            Get
                Name4 = fldfawaebez4_priv
            End Get
            Set(Value As String)
                If fldfawaebez4_priv <> Value Then
                    fldfawaebez4_priv = Value
                    OnPropertyChanged("Name4")
                End If
            End Set
        End Property

        Private fldfawaegeldkurs4_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfawaegeldkurs4() As Decimal
            Get
                fldfawaegeldkurs4 = fldfawaegeldkurs4_priv
            End Get
            Set(Value As Decimal)
                If fldfawaegeldkurs4_priv <> Value Then
                    fldfawaegeldkurs4_priv = Value
                    OnPropertyChanged("fldfawaegeldkurs4")
                End If
            End Set
        End Property

        Private fldfawaekleinsteszm4_priv As Decimal = Convert.ToDecimal(0)
        Public Property SmallestAmount4() As Decimal
            Get
                SmallestAmount4 = fldfawaekleinsteszm4_priv
            End Get
            Set(Value As Decimal)
                If fldfawaekleinsteszm4_priv <> Value Then
                    fldfawaekleinsteszm4_priv = Value
                    OnPropertyChanged("SmallestAmount4")
                End If
            End Set
        End Property

        Private fldfawaekurz5_priv As String = String.Empty
        Public Property ShortName5() As String
            Get
                ShortName5 = fldfawaekurz5_priv
            End Get
            Set(Value As String)
                If fldfawaekurz5_priv <> Value Then
                    fldfawaekurz5_priv = Value
                    OnPropertyChanged("ShortName5")
                End If
            End Set
        End Property

        Private fldfawaebez5_priv As String = String.Empty
        Public Property Name5() As String
            Get
                Name5 = fldfawaebez5_priv
            End Get
            Set(Value As String)
                If fldfawaebez5_priv <> Value Then
                    fldfawaebez5_priv = Value
                    OnPropertyChanged("Name5")
                End If
            End Set
        End Property

        Private fldfawaegeldkurs5_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfawaegeldkurs5() As Decimal
            Get
                fldfawaegeldkurs5 = fldfawaegeldkurs5_priv
            End Get
            Set(Value As Decimal)
                If fldfawaegeldkurs5_priv <> Value Then
                    fldfawaegeldkurs5_priv = Value
                    OnPropertyChanged("fldfawaegeldkurs5")
                End If
            End Set
        End Property

        Private fldfawaekleinsteszm5_priv As Decimal = Convert.ToDecimal(0)
        Public Property SmallestAmount5() As Decimal
            Get
                SmallestAmount5 = fldfawaekleinsteszm5_priv
            End Get
            Set(Value As Decimal)
                If fldfawaekleinsteszm5_priv <> Value Then
                    fldfawaekleinsteszm5_priv = Value
                    OnPropertyChanged("SmallestAmount5")
                End If
            End Set
        End Property

        Private fldfawaekurz6_priv As String = String.Empty
        Public Property ShortName6() As String
            Get
                ShortName6 = fldfawaekurz6_priv
            End Get
            Set(Value As String)
                If fldfawaekurz6_priv <> Value Then
                    fldfawaekurz6_priv = Value
                    OnPropertyChanged("ShortName6")
                End If
            End Set
        End Property

        Private fldfawaebez6_priv As String = String.Empty
        Public Property Name6() As String
            Get
                Name6 = fldfawaebez6_priv
            End Get
            Set(Value As String)
                If fldfawaebez6_priv <> Value Then
                    fldfawaebez6_priv = Value
                    OnPropertyChanged("Name6")
                End If
            End Set
        End Property

        Private fldfawaegeldkurs6_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfawaegeldkurs6() As Decimal
            Get
                fldfawaegeldkurs6 = fldfawaegeldkurs6_priv
            End Get
            Set(Value As Decimal)
                If fldfawaegeldkurs6_priv <> Value Then
                    fldfawaegeldkurs6_priv = Value
                    OnPropertyChanged("fldfawaegeldkurs6")
                End If
            End Set
        End Property

        Private fldfawaekleinsteszm6_priv As Decimal = Convert.ToDecimal(0)
        Public Property SmallestAmount6() As Decimal
            Get
                SmallestAmount6 = fldfawaekleinsteszm6_priv
            End Get
            Set(Value As Decimal)
                If fldfawaekleinsteszm6_priv <> Value Then
                    fldfawaekleinsteszm6_priv = Value
                    OnPropertyChanged("SmallestAmount6")
                End If
            End Set
        End Property

        Private fldfawaekurz7_priv As String = String.Empty
        Public Property ShortName7() As String
            Get
                ShortName7 = fldfawaekurz7_priv
            End Get
            Set(Value As String)
                If fldfawaekurz7_priv <> Value Then
                    fldfawaekurz7_priv = Value
                    OnPropertyChanged("ShortName7")
                End If
            End Set
        End Property

        Private fldfawaebez7_priv As String = String.Empty
        Public Property Name7() As String
            Get
                Name7 = fldfawaebez7_priv
            End Get
            Set(Value As String)
                If fldfawaebez7_priv <> Value Then
                    fldfawaebez7_priv = Value
                    OnPropertyChanged("Name7")
                End If
            End Set
        End Property

        Private fldfawaegeldkurs7_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfawaegeldkurs7() As Decimal
            Get
                fldfawaegeldkurs7 = fldfawaegeldkurs7_priv
            End Get
            Set(Value As Decimal)
                If fldfawaegeldkurs7_priv <> Value Then
                    fldfawaegeldkurs7_priv = Value
                    OnPropertyChanged("fldfawaegeldkurs7")
                End If
            End Set
        End Property

        Private fldfawaekleinsteszm7_priv As Decimal = Convert.ToDecimal(0)
        Public Property SmallestAmount7() As Decimal
            Get
                SmallestAmount7 = fldfawaekleinsteszm7_priv
            End Get
            Set(Value As Decimal)
                If fldfawaekleinsteszm7_priv <> Value Then
                    fldfawaekleinsteszm7_priv = Value
                    OnPropertyChanged("SmallestAmount7")
                End If
            End Set
        End Property

        Private fldfawaekurz8_priv As String = String.Empty
        Public Property ShortName8() As String
            Get
                ShortName8 = fldfawaekurz8_priv
            End Get
            Set(Value As String)
                If fldfawaekurz8_priv <> Value Then
                    fldfawaekurz8_priv = Value
                    OnPropertyChanged("ShortName8")
                End If
            End Set
        End Property

        Private fldfawaebez8_priv As String = String.Empty
        Public Property Name8() As String
            Get
                Name8 = fldfawaebez8_priv
            End Get
            Set(Value As String)
                If fldfawaebez8_priv <> Value Then
                    fldfawaebez8_priv = Value
                    OnPropertyChanged("Name8")
                End If
            End Set
        End Property

        Private fldfawaegeldkurs8_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldfawaegeldkurs8() As Decimal
            Get
                fldfawaegeldkurs8 = fldfawaegeldkurs8_priv
            End Get
            Set(Value As Decimal)
                If fldfawaegeldkurs8_priv <> Value Then
                    fldfawaegeldkurs8_priv = Value
                    OnPropertyChanged("fldfawaegeldkurs8")
                End If
            End Set
        End Property

        Private fldfawaekleinsteszm8_priv As Decimal = Convert.ToDecimal(0)
        Public Property SmallestAmount8() As Decimal
            Get
                SmallestAmount8 = fldfawaekleinsteszm8_priv
            End Get
            Set(Value As Decimal)
                If fldfawaekleinsteszm8_priv <> Value Then
                    fldfawaekleinsteszm8_priv = Value
                    OnPropertyChanged("SmallestAmount8")
                End If
            End Set
        End Property

        Private fldfiller_priv As String = String.Empty
        Public Property fldfiller() As String
            Get
                fldfiller = fldfiller_priv
            End Get
            Set(Value As String)
                If fldfiller_priv <> Value Then
                    fldfiller_priv = Value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raises PropertyChanged with this object as sender. Protected Friend lets derived classes
        ''' and the rest of the assembly signal a property by name.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

    End Class


End Class

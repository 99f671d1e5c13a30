' Maps one 150-byte fixed-layout Btrieve record to managed properties and sends every file
' operation to the engine through Func.BTRCALL, or through Func.BTRCALLID when a client ID is
' passed. Each operation allocates unmanaged data and key buffers, passes the shared position
' block pvPB, and frees the buffers afterwards. Reads decode the returned record with DBtoStruct
' into pvFields and the returned key with KBtoVar into pvKeys. Insert and Update first encode
' pvFields with StructtoDB. Every Decimal column is stored as packed decimal, two digits per byte
' with a sign nibble in the low half of the last byte, so values pass through digit strings in
' both directions. btrOpen must succeed before any record operation, Update and Delete act on the
' record the last get or step reached, and btrClose ends use of the position block.
Imports lybtrcom
Imports lybtrcom.Translate

Partial Public Class BtrieveFaxTable
    ''' <summary>
    ''' Position block handed to every record call. The engine keeps the open file and its current
    ''' position in these 128 bytes, so one instance stands for one open file and one cursor.
    ''' Interleaving unrelated reads on the same instance moves that shared position.
    ''' </summary>
    Private pvPB(127) As Byte           'page buffer
    ''' <summary>
    ''' Size of every key buffer allocated here and the key length passed to the engine.
    ''' btrGetDirectory also uses it as the size of the buffer that receives the path.
    ''' </summary>
    Private pbKBL As Short = 255                'key buffer length
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As Runtime.InteropServices.GCHandle

    Private pvaBt(79) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Full path of the file btrOpen opens. The constructors that take a directory keep only the
    ''' file name of this default and place it under that directory, while the DataPath property
    ''' replaces the whole path.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kafaxsql.mkd"
    ''' <summary>
    ''' Directory string exchanged with the engine. btrSetDirectory sends it, and btrGetDirectory
    ''' overwrites it, but only when that call returns status zero.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen. An empty or whitespace-only value means no owner buffer is sent
    ''' at all.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Key values decoded from the last successful keyed call. KBtoVar fills in only index 0, and
    ''' the KeyBuffer overloads of Get Next and Get Previous never update it.
    ''' </summary>
    Private pvKeys As KeysStruct = New KeysStruct
    ''' <summary>
    ''' Read only by DBtoStruct. When it is True, the two text columns come back trimmed. When it is
    ''' False, they keep their full 80- and 11-character padding.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Managed copy of the current record. DBtoStruct overwrites it after each successful read, and
    ''' StructtoDB reads it before Insert and Update, so setting properties and then inserting is
    ''' the write path.
    ''' </summary>
    Private pvFields As FieldsClass = New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. It must be assigned through Fields_ext before that call,
    ''' because the buffer size is computed from its Length.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Marshalling image of the raw record. Being a structure, its byte arrays are Nothing until
    ''' initi runs, which every constructor does. DBtoStruct replaces it wholesale with a fresh copy
    ''' read from unmanaged memory.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Set by btrInsertExtended from the count it reads back out of its buffer.
    ''' </summary>
    Private pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Filled field by field by btrGetStat when the Stat call succeeds. On a failed call the
    ''' previous values stay.
    ''' </summary>
    Private pvStatInfo As Globals.StatInfo
    ''' <summary>
    ''' Lock biases are added to the operation code rather than passed on their own. For example,
    ''' Get Equal (code 5) with Single_No_Wait_Record_Lock goes to the engine as 205. NoRecordLock
    ''' leaves the code unchanged.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' Passed to the engine as the key number. Only key 0 has a decoder in KBtoVar. With
    ''' NoCurrencyChange (-1), Insert and Update skip KBtoVar, so pvKeys keeps its earlier value.
    ''' </summary>
    Public Enum KeyName
        Primary = 0
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' Passed as the key number of the Open operation. The values are the Btrieve open modes, with
    ''' zero for a normal open.
    ''' </summary>
    Public Enum OpenModes
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum
    ''' <summary>
    ''' Passed as the key number of the Unlock operation. When btrUnlock gets a non-zero Position,
    ''' it also sends that record's 4-byte position as the data buffer.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Keeps the default data path and untrimmed strings. initi must run so that StructtoDB finds
    ''' its byte arrays allocated before the first Insert or Update.
    ''' </summary>
    Public Sub New()
        pvFieldsIntern.initi()
    End Sub
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' DataPath names a directory, not a file. The default file name is joined to it by
    ''' IO.Path.Combine, which adds a separator when needed. An empty DataPath leaves just the bare
    ''' file name, which the engine then resolves on its own.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Combines the directory rule of the DataPath constructor with the TrimStrings choice, then
    ''' allocates the record arrays like every other constructor.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = IO.Path.Combine(DataPath, IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Each column property below forwards to whatever instance pvFields holds at the moment.
    ''' Replacing Fields through its setter redirects all of them, and PropertyChanged handlers
    ''' attached to the old instance stop seeing changes.
    ''' </summary>
    Public Property LineNumber As Decimal
        Get
            Return pvFields.LineNumber
        End Get
        Set(value As Decimal)
            pvFields.LineNumber = value
        End Set
    End Property
    Public Property fldfaxpseudozimmerv As Decimal
        Get
            Return pvFields.fldfaxpseudozimmerv
        End Get
        Set(value As Decimal)
            pvFields.fldfaxpseudozimmerv = value
        End Set
    End Property
    Public Property PseudoRoomB As Decimal
        Get
            Return pvFields.PseudoRoomB
        End Get
        Set(value As Decimal)
            pvFields.PseudoRoomB = value
        End Set
    End Property
    Public Property fldfaxbeginnartikel As Decimal
        Get
            Return pvFields.fldfaxbeginnartikel
        End Get
        Set(value As Decimal)
            pvFields.fldfaxbeginnartikel = value
        End Set
    End Property
    Public Property fldfaxendeartikel As Decimal
        Get
            Return pvFields.fldfaxendeartikel
        End Get
        Set(value As Decimal)
            pvFields.fldfaxendeartikel = value
        End Set
    End Property
    Public Property TimeInV As Decimal
        Get
            Return pvFields.TimeInV
        End Get
        Set(value As Decimal)
            pvFields.TimeInV = value
        End Set
    End Property
    Public Property TimeInB As Decimal
        Get
            Return pvFields.TimeInB
        End Get
        Set(value As Decimal)
            pvFields.TimeInB = value
        End Set
    End Property
    Public Property fldfaxminutenproeinheit As Decimal
        Get
            Return pvFields.fldfaxminutenproeinheit
        End Get
        Set(value As Decimal)
            pvFields.fldfaxminutenproeinheit = value
        End Set
    End Property
    Public Property fldfaxtoleranz As Decimal
        Get
            Return pvFields.fldfaxtoleranz
        End Get
        Set(value As Decimal)
            pvFields.fldfaxtoleranz = value
        End Set
    End Property
    Public Property fldfaxzeitprebene1 As Decimal
        Get
            Return pvFields.fldfaxzeitprebene1
        End Get
        Set(value As Decimal)
            pvFields.fldfaxzeitprebene1 = value
        End Set
    End Property
    Public Property fldfaxzeitprebene2 As Decimal
        Get
            Return pvFields.fldfaxzeitprebene2
        End Get
        Set(value As Decimal)
            pvFields.fldfaxzeitprebene2 = value
        End Set
    End Property
    Public Property fldfaxzeitprebene3 As Decimal
        Get
            Return pvFields.fldfaxzeitprebene3
        End Get
        Set(value As Decimal)
            pvFields.fldfaxzeitprebene3 = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in an 80-character column. StructtoDB pads shorter text with spaces, and reads return
    ''' it with that padding unless TrimStrings is set.
    ''' </summary>
    Public Property fldfaxdrtext As String
        Get
            Return pvFields.fldfaxdrtext
        End Get
        Set(value As String)
            pvFields.fldfaxdrtext = value
        End Set
    End Property
    Public Property fldfaxzimmerkontov As Decimal
        Get
            Return pvFields.fldfaxzimmerkontov
        End Get
        Set(value As Decimal)
            pvFields.fldfaxzimmerkontov = value
        End Set
    End Property
    Public Property fldfaxzimmerkontob As Decimal
        Get
            Return pvFields.fldfaxzimmerkontob
        End Get
        Set(value As Decimal)
            pvFields.fldfaxzimmerkontob = value
        End Set
    End Property
    ''' <summary>
    ''' Stored in an 11-character column, padded and trimmed by the same rules as fldfaxdrtext.
    ''' </summary>
    Public Property fldfiller As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(value As String)
            pvFields.fldfiller = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the directory constructors, the setter takes a complete file path. The next btrOpen
    ''' uses it as it is.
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
    ''' <summary>
    ''' btrSetDirectory sends this value. A successful btrGetDirectory replaces it with the path the
    ''' engine returned.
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
    ''' Returns the live KeysStruct, not a copy. A reference kept by a caller therefore sees later
    ''' KBtoVar updates, until the setter swaps in another instance.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            pvKeys = value
        End Set
    End Property
    ''' <summary>
    ''' Only affects later reads. Values already in pvFields are not re-trimmed when it changes.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal value As Boolean)
            pvTrimStrings = value
        End Set
    End Property
    ''' <summary>
    ''' Swapping the instance changes what StructtoDB writes next and where DBtoStruct puts the next
    ''' record.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(value As FieldsClass)
            pvFields = value
        End Set
    End Property
    ''' <summary>
    ''' btrInsertExtended derives its buffer size from this array's Length. The array must therefore
    ''' be set before that call and can hold at most 215 records.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(value As FieldsClass())
            pvFieldsExtr = value
        End Set
    End Property
    ''' <summary>
    ''' Only btrInsertExtended writes it.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property
    ''' <summary>
    ''' Only btrGetStat writes it.
    ''' </summary>
    Public ReadOnly Property StatInformation() As Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property
    ''' <summary>
    ''' Decodes the key buffer the engine returned into pvKeys. Only key number 0 is handled: its
    ''' buffer starts with the same 3-byte packed-decimal line number as the record, and it is
    ''' decoded digit by digit like LineNumberBcd in DBtoStruct. Any other key number leaves pvKeys
    ''' as it was.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Short)
        If pKey = 0 Then
            Dim _tmp As New System.Text.StringBuilder(3)
            Dim _ub As Integer
            Dim _c As Integer
            ' The high nibble of the byte at offset 2 is the fifth and last digit; its low nibble
            ' is the sign, read further down. Masking with 240 leaves a multiple of 16, so
            ' dividing by 16 is exact and gives 0 to 15.
            _c = (Cmmn_ReadByte(pPtr4, 2) And 240) / 16
            _tmp.Insert(0, _c)
            ' Bytes 1 and then 0 are visited. For each, the low nibble is inserted at the front
            ' and then the high nibble, so the string ends up as high0 low0 high1 low1 high2. For
            ' bytes 01 23 4C that is 01234.
            For _ub = 2 To 3
                Dim _tmpStore As Integer = Runtime.InteropServices.Marshal.ReadByte(pPtr4, 3 - _ub)
                _c = _tmpStore And 15          'first nibble
                _tmp.Insert(0, _c)
                _c = (_tmpStore And 240) / 16  'second nibble
                _tmp.Insert(0, _c)
            Next _ub
            ' Decimal.Parse drops the leading zeros, so 01234 becomes 1234.
            pvKeys.idx00_key0.sgm00_faxzeilennr = Decimal.Parse(_tmp.ToString)
            ' A sign nibble of 13 (hex D) negates the value, so 00 12 3D decodes to -123. Any
            ' other nibble, such as the 12 StructtoDB writes, leaves it positive.
            _c = Cmmn_ReadByte(pPtr4, 2) And 15 ' sign nibble
            If _c = 13 Then
                pvKeys.idx00_key0.sgm00_faxzeilennr = Decimal.Negate(pvKeys.idx00_key0.sgm00_faxzeilennr)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the 150 unmanaged bytes at pPtr1 into pvFieldsIntern, then rebuilds every column of
    ''' pvFields from them. Each packed-decimal column becomes a digit string built nibble by nibble
    ''' and is then parsed; a sign nibble of 13 negates it. The two text columns become strings.
    ''' Each pvFields setter raises PropertyChanged only on a real change, so a read signals just
    ''' the columns that differ from the previous record. Callers run it only after a zero status.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' PtrToStructure builds every array afresh at its SizeConst length, so the arrays initi
        ' created are replaced and no bytes from an earlier record remain.
        pvFieldsIntern = Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv))
        Dim _tmp As Integer
        Dim _ub2 As Integer
        Dim _c As Integer
        Dim _sb4 As New System.Text.StringBuilder(3)
        ' Same 3-byte decode as in KBtoVar. Byte 2 holds the fifth digit and the sign, and bytes 1
        ' and 0 hold four more digits, so the range is -99999 to 99999.
        _c = (pvFieldsIntern.LineNumberBcd(2) And 240) / 16
        _sb4.Insert(0, _c)
        For _ub2 = 2 To 3
            _tmp = pvFieldsIntern.LineNumberBcd(3 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb4.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb4.Insert(0, _c)
        Next _ub2
        ' The digits are parsed before the sign is applied, so a negative value passes through its
        ' positive form first.
        pvFields.LineNumber = Decimal.Parse(_sb4.ToString)
        _c = pvFieldsIntern.LineNumberBcd(2) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.LineNumber = Decimal.Negate(pvFields.LineNumber)
        End If
        Dim _sb5 As New System.Text.StringBuilder(3)
        ' PseudoRoomVBcd has the same 3-byte layout, and it is decoded the same way.
        _c = (pvFieldsIntern.PseudoRoomVBcd(2) And 240) / 16
        _sb5.Insert(0, _c)
        For _ub2 = 2 To 3
            _tmp = pvFieldsIntern.PseudoRoomVBcd(3 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb5.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb5.Insert(0, _c)
        Next _ub2
        pvFields.fldfaxpseudozimmerv = Decimal.Parse(_sb5.ToString)
        _c = pvFieldsIntern.PseudoRoomVBcd(2) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.fldfaxpseudozimmerv = Decimal.Negate(pvFields.fldfaxpseudozimmerv)
        End If
        Dim _sb6 As New System.Text.StringBuilder(3)
        ' PseudoRoomBBcd, again three bytes with five digits and the sign in the low nibble of
        ' byte 2.
        _c = (pvFieldsIntern.PseudoRoomBBcd(2) And 240) / 16
        _sb6.Insert(0, _c)
        For _ub2 = 2 To 3
            _tmp = pvFieldsIntern.PseudoRoomBBcd(3 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb6.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb6.Insert(0, _c)
        Next _ub2
        pvFields.PseudoRoomB = Decimal.Parse(_sb6.ToString)
        _c = pvFieldsIntern.PseudoRoomBBcd(2) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.PseudoRoomB = Decimal.Negate(pvFields.PseudoRoomB)
        End If
        Dim _sb7 As New System.Text.StringBuilder(3)
        ' ItemStartBcd uses the 3-byte layout as well.
        _c = (pvFieldsIntern.ItemStartBcd(2) And 240) / 16
        _sb7.Insert(0, _c)
        For _ub2 = 2 To 3
            _tmp = pvFieldsIntern.ItemStartBcd(3 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb7.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb7.Insert(0, _c)
        Next _ub2
        pvFields.fldfaxbeginnartikel = Decimal.Parse(_sb7.ToString)
        _c = pvFieldsIntern.ItemStartBcd(2) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.fldfaxbeginnartikel = Decimal.Negate(pvFields.fldfaxbeginnartikel)
        End If
        Dim _sb8 As New System.Text.StringBuilder(3)
        ' ItemEndBcd uses the 3-byte layout as well.
        _c = (pvFieldsIntern.ItemEndBcd(2) And 240) / 16
        _sb8.Insert(0, _c)
        For _ub2 = 2 To 3
            _tmp = pvFieldsIntern.ItemEndBcd(3 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb8.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb8.Insert(0, _c)
        Next _ub2
        pvFields.fldfaxendeartikel = Decimal.Parse(_sb8.ToString)
        _c = pvFieldsIntern.ItemEndBcd(2) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.fldfaxendeartikel = Decimal.Negate(pvFields.fldfaxendeartikel)
        End If
        Dim _sb9 As New System.Text.StringBuilder(8)
        ' TimeInVBcd is 8 bytes long. Byte 7 carries the fifteenth digit and the sign, and the
        ' seven other bytes carry fourteen digits. Bytes 00 00 00 12 34 56 78 9C decode to
        ' 000000123456789, which is 123456789.
        _c = (pvFieldsIntern.TimeInVBcd(7) And 240) / 16
        _sb9.Insert(0, _c)
        ' From 2 To 8 is seven passes, over bytes 6 down to 0.
        For _ub2 = 2 To 8
            _tmp = pvFieldsIntern.TimeInVBcd(8 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb9.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb9.Insert(0, _c)
        Next _ub2
        ' A Decimal holds all fifteen digits without loss, so no rounding happens here.
        pvFields.TimeInV = Decimal.Parse(_sb9.ToString)
        _c = pvFieldsIntern.TimeInVBcd(7) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.TimeInV = Decimal.Negate(pvFields.TimeInV)
        End If
        Dim _sb10 As New System.Text.StringBuilder(8)
        _c = (pvFieldsIntern.TimeInBBcd(7) And 240) / 16
        _sb10.Insert(0, _c)
        For _ub2 = 2 To 8
            _tmp = pvFieldsIntern.TimeInBBcd(8 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb10.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb10.Insert(0, _c)
        Next _ub2
        pvFields.TimeInB = Decimal.Parse(_sb10.ToString)
        _c = pvFieldsIntern.TimeInBBcd(7) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.TimeInB = Decimal.Negate(pvFields.TimeInB)
        End If
        Dim _sb11 As New System.Text.StringBuilder(2)
        ' Two bytes hold three digits: the high nibble of byte 1 and both nibbles of byte 0. 04 2C
        ' reads as 042, which is 42.
        _c = (pvFieldsIntern.MinutesPerUnitBcd(1) And 240) / 16
        _sb11.Insert(0, _c)
        ' A loop from 2 To 2 runs once, over byte 0 only.
        For _ub2 = 2 To 2
            _tmp = pvFieldsIntern.MinutesPerUnitBcd(2 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb11.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb11.Insert(0, _c)
        Next _ub2
        pvFields.fldfaxminutenproeinheit = Decimal.Parse(_sb11.ToString)
        _c = pvFieldsIntern.MinutesPerUnitBcd(1) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.fldfaxminutenproeinheit = Decimal.Negate(pvFields.fldfaxminutenproeinheit)
        End If
        Dim _sb12 As New System.Text.StringBuilder(2)
        _c = (pvFieldsIntern.ToleranceBcd(1) And 240) / 16
        _sb12.Insert(0, _c)
        For _ub2 = 2 To 2
            _tmp = pvFieldsIntern.ToleranceBcd(2 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb12.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb12.Insert(0, _c)
        Next _ub2
        pvFields.fldfaxtoleranz = Decimal.Parse(_sb12.ToString)
        _c = pvFieldsIntern.ToleranceBcd(1) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.fldfaxtoleranz = Decimal.Negate(pvFields.fldfaxtoleranz)
        End If
        Dim _sb13 As New System.Text.StringBuilder(1)
        ' A 1-byte column holds only its high nibble as a digit, so values run from -9 to 9. For
        ' example, 7C reads as 7 and 7D as -7.
        _c = (pvFieldsIntern.TimeLevel1Bcd(0) And 240) / 16
        _sb13.Insert(0, _c)
        ' A loop from 2 To 1 never runs, so the single digit above is the whole string.
        For _ub2 = 2 To 1
            _tmp = pvFieldsIntern.TimeLevel1Bcd(1 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb13.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb13.Insert(0, _c)
        Next _ub2
        pvFields.fldfaxzeitprebene1 = Decimal.Parse(_sb13.ToString)
        _c = pvFieldsIntern.TimeLevel1Bcd(0) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.fldfaxzeitprebene1 = Decimal.Negate(pvFields.fldfaxzeitprebene1)
        End If
        Dim _sb14 As New System.Text.StringBuilder(1)
        _c = (pvFieldsIntern.TimeLevel2Bcd(0) And 240) / 16
        _sb14.Insert(0, _c)
        For _ub2 = 2 To 1
            _tmp = pvFieldsIntern.TimeLevel2Bcd(1 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb14.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb14.Insert(0, _c)
        Next _ub2
        pvFields.fldfaxzeitprebene2 = Decimal.Parse(_sb14.ToString)
        _c = pvFieldsIntern.TimeLevel2Bcd(0) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.fldfaxzeitprebene2 = Decimal.Negate(pvFields.fldfaxzeitprebene2)
        End If
        Dim _sb15 As New System.Text.StringBuilder(1)
        _c = (pvFieldsIntern.TimeLevel3Bcd(0) And 240) / 16
        _sb15.Insert(0, _c)
        For _ub2 = 2 To 1
            _tmp = pvFieldsIntern.TimeLevel3Bcd(1 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb15.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb15.Insert(0, _c)
        Next _ub2
        pvFields.fldfaxzeitprebene3 = Decimal.Parse(_sb15.ToString)
        _c = pvFieldsIntern.TimeLevel3Bcd(0) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.fldfaxzeitprebene3 = Decimal.Negate(pvFields.fldfaxzeitprebene3)
        End If
        ' New String takes all 80 characters, including the spaces StructtoDB padded with. Trim
        ' removes leading as well as trailing whitespace.
        If pvTrimStrings Then
            pvFields.fldfaxdrtext = New String(pvFieldsIntern.DrTextChars).Trim()
        Else
            pvFields.fldfaxdrtext = New String(pvFieldsIntern.DrTextChars)
        End If
        ' RoomAccountVBcd and RoomAccountBBcd below return to the 3-byte, five-digit layout.
        Dim _sb19 As New System.Text.StringBuilder(3)
        _c = (pvFieldsIntern.RoomAccountVBcd(2) And 240) / 16
        _sb19.Insert(0, _c)
        For _ub2 = 2 To 3
            _tmp = pvFieldsIntern.RoomAccountVBcd(3 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb19.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb19.Insert(0, _c)
        Next _ub2
        pvFields.fldfaxzimmerkontov = Decimal.Parse(_sb19.ToString)
        _c = pvFieldsIntern.RoomAccountVBcd(2) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.fldfaxzimmerkontov = Decimal.Negate(pvFields.fldfaxzimmerkontov)
        End If
        Dim _sb20 As New System.Text.StringBuilder(3)
        _c = (pvFieldsIntern.RoomAccountBBcd(2) And 240) / 16
        _sb20.Insert(0, _c)
        For _ub2 = 2 To 3
            _tmp = pvFieldsIntern.RoomAccountBBcd(3 - _ub2)
            _c = _tmp And 15          'first nibble
            _sb20.Insert(0, _c)
            _c = (_tmp And 240) / 16  'second nibble
            _sb20.Insert(0, _c)
        Next _ub2
        pvFields.fldfaxzimmerkontob = Decimal.Parse(_sb20.ToString)
        _c = pvFieldsIntern.RoomAccountBBcd(2) And 15 ' sign nibble
        If _c = 13 Then
            pvFields.fldfaxzimmerkontob = Decimal.Negate(pvFields.fldfaxzimmerkontob)
        End If
        ' The 11-character filler follows the same TrimStrings rule as the text column above.
        If pvTrimStrings Then
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim()
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If
    End Sub
    ''' <summary>
    ''' Encodes pvFields into the 150-byte layout and writes it to pPtr2. Every Decimal column
    ''' follows one pattern. It is formatted with F0, given sign nibble 13 for a leading minus and
    ''' 12 otherwise, and stripped of non-digits. The last digit and the sign go into the last byte,
    ''' and digit pairs fill the earlier bytes from right to left. An unpaired leading digit sits
    ''' alone, and the bytes left over are zeroed. Digits that do not fit are dropped from the left.
    ''' The arrays it writes into must already exist, from initi or an earlier DBtoStruct.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim _strtmp As String
        Dim _ub2 As Integer
        Dim _ipos As Integer
        Dim _inib1 As Integer, _inib2 As Integer, _insign As Integer               'variables to store nibbles, sign nibble
        ' F0 formats with no decimal places, so a value with a fraction is stored as a whole
        ' number and the fraction never reaches the file.
        _strtmp = pvFields.LineNumber.ToString("F0")
        ' The sign is decided here, before the strip loop below removes the minus from the string.
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        ' Walks from the end so that Remove never shifts a character still to be checked.
        ' Afterwards only characters Cmmn_IsDigit accepts remain.
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        ' _ipos is the byte just before the sign byte. It is 1 for the 3-byte columns, 6 for the
        ' 8-byte ones, 0 for the 2-byte ones and -1 for the 1-byte ones.
        _ipos = 1
        ' The last digit goes into the high nibble of byte 2 and the sign into its low nibble. For
        ' 1234 that byte is 4 * 16 + 12 = 76, hex 4C.
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.LineNumberBcd(2) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        ' _ub2 now points at the tens digit. For 1234 the pair loop stores 23 in byte 1 and stops
        ' with _ub2 = 0 and _ipos = 0.
        _ub2 = _strtmp.Length - 2
        ' Each pass puts two digits into one byte, the lower digit in the low nibble. The loop
        ' runs down to byte 0, so the single-digit step below takes only an unpaired leading digit.
        Do While _ub2 > 0 And _ipos >= 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.LineNumberBcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        ' For 1234 this step puts the leading 1 into byte 0, giving 01 23 4C. With five digits the
        ' pairs fill both bytes and this step is skipped. With six digits, such as 123456, _ipos
        ' is already -1, so the leading 1 is lost and 23456 is stored.
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.LineNumberBcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        ' Zeroes the leading bytes no digit reached, since the array may still hold an earlier
        ' record's bytes. For 7, bytes 1 and 0 become 0, giving 00 00 7C; for -7 the result is 00
        ' 00 7D.
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.LineNumberBcd(_ipos) = 0
        Next _ipos
        ' Every _nullable byte is written as zero, so each column is stored as holding a value,
        ' including zero values.
        pvFieldsIntern.z_003_faxpseudozimmerv_nullable = 0
        ' The same encoding now repeats for PseudoRoomVBcd, with _ipos again starting at 1.
        _strtmp = pvFields.fldfaxpseudozimmerv.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        _ipos = 1
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.PseudoRoomVBcd(2) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos >= 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.PseudoRoomVBcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.PseudoRoomVBcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.PseudoRoomVBcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_007_faxpseudozimmerb_nullable = 0
        ' PseudoRoomB uses the 3-byte pattern, with a limit of five digits.
        _strtmp = pvFields.PseudoRoomB.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        _ipos = 1
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.PseudoRoomBBcd(2) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos >= 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.PseudoRoomBBcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.PseudoRoomBBcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.PseudoRoomBBcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_011_faxbeginnartikel_nullable = 0
        ' The item start column uses the 3-byte pattern.
        _strtmp = pvFields.fldfaxbeginnartikel.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        _ipos = 1
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.ItemStartBcd(2) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos >= 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.ItemStartBcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.ItemStartBcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.ItemStartBcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_015_faxendeartikel_nullable = 0
        ' The item end column uses the 3-byte pattern.
        _strtmp = pvFields.fldfaxendeartikel.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        _ipos = 1
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.ItemEndBcd(2) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos >= 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.ItemEndBcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.ItemEndBcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.ItemEndBcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_019_faxzeittinrv_nullable = 0
        ' TimeInV uses the 8-byte pattern below.
        _strtmp = pvFields.TimeInV.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        ' Starting _ipos at 6 lets the pair loop fill bytes 6 down to 0, fourteen digits, next to
        ' the digit in byte 7. For example, 123456789 becomes 00 00 00 12 34 56 78 9C, and the
        ' clearing loop zeroes bytes 2, 1 and 0.
        _ipos = 6
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.TimeInVBcd(7) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos >= 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.TimeInVBcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.TimeInVBcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.TimeInVBcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_028_faxzeittinrb_nullable = 0
        ' TimeInB uses the same 8-byte, fifteen-digit pattern as TimeInV.
        _strtmp = pvFields.TimeInB.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        _ipos = 6
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.TimeInBBcd(7) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos >= 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.TimeInBBcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.TimeInBBcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.TimeInBBcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_037_faxminutenproeinheit_nullable = 0
        ' Two-byte column; the step-by-step case follows in the comment further down.
        _strtmp = pvFields.fldfaxminutenproeinheit.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        ' For the 2-byte fields _ipos starts at 0, so the pair loop runs only for a hundreds digit. Byte 1 takes the
        ' units digit and the sign, and the step below puts the tens digit alone in the low nibble
        ' of byte 0, so 42 becomes 04 2C.
        _ipos = 0
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.MinutesPerUnitBcd(1) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos >= 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.MinutesPerUnitBcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.MinutesPerUnitBcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.MinutesPerUnitBcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_040_faxtoleranz_nullable = 0
        ' Tolerance uses the same 2-byte pattern.
        _strtmp = pvFields.fldfaxtoleranz.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        ' Values above 999 lose their leading digits. For example, 1234 gives byte 1 = 4C, the
        ' pair loop writes 23 into byte 0, and the leading 1 never gets a byte, so 234 is stored.
        _ipos = 0
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.ToleranceBcd(1) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos >= 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.ToleranceBcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.ToleranceBcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.ToleranceBcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_043_faxzeitprebene1_nullable = 0
        ' Level 1 time uses the 1-byte pattern below.
        _strtmp = pvFields.fldfaxzeitprebene1.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        ' With _ipos at -1, only the sign byte is written. The pair loop, the single-digit step
        ' and the clearing loop all skip, so just the units digit survives: 12 is stored as 2C and
        ' reads back as 2.
        _ipos = -1
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.TimeLevel1Bcd(0) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos > 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.TimeLevel1Bcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.TimeLevel1Bcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.TimeLevel1Bcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_045_faxzeitprebene2_nullable = 0
        ' Level 2 time has the same 1-byte, one-digit limit.
        _strtmp = pvFields.fldfaxzeitprebene2.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        _ipos = -1
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.TimeLevel2Bcd(0) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos > 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.TimeLevel2Bcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.TimeLevel2Bcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.TimeLevel2Bcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_047_faxzeitprebene3_nullable = 0
        ' Level 3 time has the same 1-byte, one-digit limit.
        _strtmp = pvFields.fldfaxzeitprebene3.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        _ipos = -1
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.TimeLevel3Bcd(0) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos > 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.TimeLevel3Bcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.TimeLevel3Bcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.TimeLevel3Bcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_049_faxdrtext_nullable = 0
        ' PadRight(80) fills shorter text with spaces up to the column width. The value must not
        ' be Nothing here, because PadRight is called on it.
        pvFieldsIntern.DrTextChars = pvFields.fldfaxdrtext.PadRight(80).ToCharArray()
        pvFieldsIntern.z_130_faxzimmerkontov_nullable = 0
        ' The room account columns use the 3-byte pattern.
        _strtmp = pvFields.fldfaxzimmerkontov.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        _ipos = 1
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.RoomAccountVBcd(2) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos >= 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.RoomAccountVBcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.RoomAccountVBcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.RoomAccountVBcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_134_faxzimmerkontob_nullable = 0
        ' The same 3-byte pattern applies here as well.
        _strtmp = pvFields.fldfaxzimmerkontob.ToString("F0")
        If _strtmp.Chars(0) = "-" Then
            _insign = 13
        Else
            _insign = 12
        End If
        For _ub2 = _strtmp.Length - 1 To 0 Step -1
            If Not Cmmn_IsDigit(_strtmp.Chars(_ub2)) Then
                _strtmp = _strtmp.Remove(_ub2, 1)
            End If
        Next _ub2
        _ipos = 1
        _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_strtmp.Length - 1))
        pvFieldsIntern.RoomAccountBBcd(2) = _insign + _inib2 * 16 'high nibble of last byte, low nibble sign
        _ub2 = _strtmp.Length - 2
        Do While _ub2 > 0 And _ipos >= 0
            _inib1 = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _inib2 = Cmmn_ChrToInt(_strtmp.Chars(_ub2 - 1))
            pvFieldsIntern.RoomAccountBBcd(_ipos) = _inib1 + _inib2 * 16 ' high nibble, low nibble
            _ipos -= 1
            _ub2 -= 2
        Loop
        If _ub2 >= 0 And _ipos >= 0 Then
            pvFieldsIntern.RoomAccountBBcd(_ipos) = Cmmn_ChrToInt(_strtmp.Chars(_ub2))
            _ipos -= 1
        End If
        For _ipos = _ipos To 0 Step -1
            pvFieldsIntern.RoomAccountBBcd(_ipos) = 0
        Next _ipos
        pvFieldsIntern.z_138_filler_nullable = 0
        ' The filler is padded to its 11-character width.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(11).ToCharArray()
        ' StructureToPtr writes all 150 bytes in declared order into the caller's buffer. That
        ' buffer must be at least that large, and every caller allocates exactly 150 bytes.
        Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
    ''' <summary>
    ''' Opens the file at DataPath with the Open operation (code 0) through the client-ID call, and
    ''' the position block is set up for later calls. The owner name, if any, travels in the data
    ''' buffer with its length, the path travels in the key buffer, and Mode is passed as the key
    ''' number. Both unmanaged copies are freed after the call, and the engine status is returned as
    ''' is.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Short
        Dim strTmp As String = pvDataPath & Cmmn_GetChar(32)
        ' Byte count in the system default ANSI code page, the same encoding used for the copy
        ' below, plus one extra byte of buffer.
        Dim iFL As Short = System.Text.Encoding.Default.GetByteCount(strTmp) + 1
        ' This local hides the class field of the same name for the rest of the method.
        Dim pvPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(iFL))
        Dim ptrOwner As IntPtr
        Dim iOL As Short
        ' A whitespace-only owner counts as none, so a null pointer with length 0 is sent.
        If pvOwnerName.Trim.Length = 0 Then
            iOL = 0
            ptrOwner = IntPtr.Zero
        Else
            ' One byte beyond the name's length holds the terminating zero written two lines down.
            iOL = pvOwnerName.Length + 1
            ptrOwner = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(iOL))
            '       add the name to owner name variable
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, ptrOwner, iOL - 1)
            Cmmn_WriteByte(ptrOwner, iOL - 1, 0)
        End If
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(strTmp), 0, pvPtr, iFL - 1)
        ' iFL is the encoded length plus one, so offset iFL - 2 is the character appended above,
        ' and the name sent to the engine ends in a zero byte there. For example, an 8-character
        ' path gives a 9-character string and iFL of 10, and the zero lands at offset 8.
        Cmmn_WriteByte(pvPtr, iFL - 2, 0)
        ' A key length of 255 is declared for the path buffer, and Mode travels in the key-number
        ' slot. A zero result means the file is open and pvPB is ready.
        btrOpen = Func.BTRCALLID(0, pvPB, ptrOwner, iOL, pvPtr, 255, Mode, ClientId)
        ' The owner buffer exists only when iOL is positive, so it is freed only then.
        If iOL > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(ptrOwner)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function
    ''' <summary>
    ''' Same steps as the client-ID overload, but sent through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim strTmp As String = pvDataPath & Cmmn_GetChar(32)
        Dim iFL As Short = System.Text.Encoding.Default.GetByteCount(strTmp) + 1
        Dim pvPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(iFL))
        Dim ptrOwner As IntPtr
        Dim iOL As Short
        If pvOwnerName.Trim.Length = 0 Then
            iOL = 0
            ptrOwner = IntPtr.Zero
        Else
            iOL = pvOwnerName.Length + 1
            ptrOwner = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(iOL))
            '       add the name to owner name variable
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, ptrOwner, iOL - 1)
            Cmmn_WriteByte(ptrOwner, iOL - 1, 0)
        End If
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(strTmp), 0, pvPtr, iFL - 1)
        Cmmn_WriteByte(pvPtr, iFL - 2, 0)
        btrOpen = Func.BTRCALL(0, pvPB, ptrOwner, iOL, pvPtr, 255, Mode)
        If iOL > 0 Then Runtime.InteropServices.Marshal.FreeHGlobal(ptrOwner)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
    End Function
    ''' <summary>
    ''' Close operation (code 1) on the file held by pvPB. No data or key buffer is needed, so null
    ''' pointers with zero lengths are passed. Record operations need a new btrOpen afterwards.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 0
        btrClose = Func.BTRCALLID(1, pvPB, IntPtr.Zero, irecl, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Close without a client ID, with the same empty buffers.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        Dim irecl As Short = 0
        btrClose = Func.BTRCALL(1, pvPB, IntPtr.Zero, irecl, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Inserts pvFields as a new record with the Insert operation (code 2). StructtoDB fills a
    ''' 150-byte buffer, and on success with a non-negative key number the key returned by the
    ''' engine is decoded into pvKeys. The Finally block frees both buffers even if encoding or the
    ''' call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        ' 150 matches the declared size of FieldsClass_priv.
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pvPtrFC)
            Dim i04 As Short = Func.BTRCALLID(2, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
            ' With NoCurrencyChange (-1) the key buffer is not decoded, and pvKeys keeps its
            ' earlier value.
            If Key_nr >= 0 AndAlso i04 = 0 Then
                KBtoVar(pvPtr3, Key_nr)
            End If
            btrInsert = i04
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        End Try
    End Function
    ''' <summary>
    ''' Same as the client-ID overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pvPtrFC)
            Dim i04 As Short = Func.BTRCALL(2, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
            If Key_nr >= 0 AndAlso i04 = 0 Then
                KBtoVar(pvPtr3, Key_nr)
            End If
            btrInsert = i04
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        End Try
    End Function
    ''' <summary>
    ''' Rewrites the record the position block currently points at with pvFields (Update, code 3). A
    ''' successful get or step must therefore come first on this instance. Buffer handling and key
    ''' decoding match btrInsert.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pvPtrFC)
            Dim i04 As Short = Func.BTRCALLID(3, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
            If Key_nr >= 0 AndAlso i04 = 0 Then
                KBtoVar(pvPtr3, Key_nr)
            End If
            btrUpdate = i04
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        End Try
    End Function
    ''' <summary>
    ''' Same as the client-ID Update, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(pvPtrFC)
            Dim i04 As Short = Func.BTRCALL(3, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
            If Key_nr >= 0 AndAlso i04 = 0 Then
                KBtoVar(pvPtr3, Key_nr)
            End If
            btrUpdate = i04
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
            Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        End Try
    End Function
    ''' <summary>
    ''' Deletes the current record (Delete, code 4). Like Update, it needs a current record from an
    ''' earlier get or step, and it leaves pvFields untouched.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 0
        btrDelete = Func.BTRCALLID(4, pvPB, IntPtr.Zero, irecl, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Delete without a client ID.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        Dim irecl As Short = 0
        btrDelete = Func.BTRCALL(4, pvPB, IntPtr.Zero, irecl, IntPtr.Zero, 0, 0)
    End Function
    ''' <summary>
    ''' Without a lock bias the operation code stays 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Reads the record whose key matches the key buffer prepared by VartoKB (Get Equal, code 5
    ''' plus the lock bias). On a zero status the record goes through DBtoStruct and the returned
    ''' key through KBtoVar. On any other status, pvFields and pvKeys keep their old values. Both
    ''' buffers are freed before the status is returned.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        ' Local that hides the pvPtr field for the rest of the method.
        Dim pvPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr, Key_nr)
        ' Adding the bias to 5 builds the final code; Single_Wait_Record_Lock, for example, gives
        ' 105.
        Dim i04 As Short = Func.BTRCALLID(Lock_Bias + 5, pvPB, pvPtrFC, irecl, pvPtr, pbKBL, Key_nr, ClientId)
        ' Record and key are decoded only on success. A not-found status leaves the previous
        ' record visible through the properties.
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr, Key_nr)
        End If
        ' The key buffer is freed here, so after this call no caller can reuse it for a following
        ' Get Next.
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetEqual = i04
    End Function
    ''' <summary>
    ''' Same as the client-ID Get Equal, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr, Key_nr)
        Dim i04 As Short = Func.BTRCALL(Lock_Bias + 5, pvPB, pvPtrFC, irecl, pvPtr, pbKBL, Key_nr)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetEqual = i04
    End Function
    ''' <summary>
    ''' Reads the next record in the order of Key_nr (code 6 plus the bias). The key buffer is new
    ''' on each call and is prepared by VartoKB. The KeyBuffer overloads below keep one buffer
    ''' across calls instead. On success the record and key are decoded as in btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' VartoKB is given the fresh buffer before the call, because AllocHGlobal does not clear
        ' memory.
        VartoKB(pvPtr, Key_nr)
        Dim i04 As Short = Func.BTRCALLID(Lock_Bias + 6, pvPB, pvPtrFC, irecl, pvPtr, pbKBL, Key_nr, ClientId)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetNext = i04
    End Function
    ''' <summary>
    ''' Same as the client-ID Get Next with lock bias, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr, Key_nr)
        Dim i04 As Short = Func.BTRCALL(Lock_Bias + 6, pvPB, pvPtrFC, irecl, pvPtr, pbKBL, Key_nr)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetNext = i04
    End Function
    ''' <summary>
    ''' Get Next with no lock, through the client-ID call.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Lets a caller keep one key buffer across a run of Get Next calls. When KeyBuffer is
    ''' IntPtr.Zero, a 255-byte buffer is allocated, prepared by VartoKB, and handed back through
    ''' the ByRef argument. The caller then owns it and must release it with Marshal.FreeHGlobal,
    ''' since nothing here frees it. Later calls pass it back as the previous call left it. Only the
    ''' record is decoded; pvKeys is not updated.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        Dim i04 As Short
        ' IntPtr.Zero marks the first call of a run.
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            ' This allocation outlives the method; it survives only through the ByRef KeyBuffer.
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            i04 = Func.BTRCALLID(Lock_Bias + 6, pvPB, pvPtrFC, irecl, KeyBuffer, pbKBL, Key_nr, ClientId)
            If i04 = 0 Then
                DBtoStruct(pvPtrFC, irecl)
            End If
        Else
            ' The buffer goes back to the engine untouched, with the key the previous call wrote
            ' into it.
            i04 = Func.BTRCALLID(Lock_Bias + 6, pvPB, pvPtrFC, irecl, KeyBuffer, pbKBL, Key_nr, ClientId)
            If i04 = 0 Then
                DBtoStruct(pvPtrFC, irecl)
            End If
        End If
        ' Only the record buffer is freed; KeyBuffer stays with the caller.
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetNext = i04
    End Function
    ''' <summary>
    ''' Same as the client-ID KeyBuffer overload, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        Dim i04 As Short
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            i04 = Func.BTRCALL(Lock_Bias + 6, pvPB, pvPtrFC, irecl, KeyBuffer, pbKBL, Key_nr)
            If i04 = 0 Then
                DBtoStruct(pvPtrFC, irecl)
            End If
        Else
            i04 = Func.BTRCALL(Lock_Bias + 6, pvPB, pvPtrFC, irecl, KeyBuffer, pbKBL, Key_nr)
            If i04 = 0 Then
                DBtoStruct(pvPtrFC, irecl)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetNext = i04
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Reads the previous record in key order (code 7 plus the bias). It works like btrGetNext with
    ''' a fresh key buffer, so both the record and the key are decoded on success.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr, Key_nr)
        Dim i04 As Short = Func.BTRCALLID(Lock_Bias + 7, pvPB, pvPtrFC, irecl, pvPtr, pbKBL, Key_nr, ClientId)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetPrevious = i04
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr, Key_nr)
        Dim i04 As Short = Func.BTRCALL(Lock_Bias + 7, pvPB, pvPtrFC, irecl, pvPtr, pbKBL, Key_nr)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetPrevious = i04
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' KeyBuffer form of Get Previous, with the same ownership rule as Get Next. A zero KeyBuffer
    ''' is allocated and returned to the caller, a non-zero one is reused, and only the record is
    ''' decoded.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        ' As in Get Next, IntPtr.Zero starts a run and gets a buffer the caller must later free.
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = Func.BTRCALLID(Lock_Bias + 7, pvPB, pvPtrFC, irecl, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(pvPtrFC, irecl)
            End If
        Else
            btrGetPrevious = Func.BTRCALLID(Lock_Bias + 7, pvPB, pvPtrFC, irecl, KeyBuffer, pbKBL, Key_nr, ClientId)
            If btrGetPrevious = 0 Then
                DBtoStruct(pvPtrFC, irecl)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    ''' <summary>
    ''' Same as the client-ID KeyBuffer Get Previous, but through Func.BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, Key_nr)
            btrGetPrevious = Func.BTRCALL(Lock_Bias + 7, pvPB, pvPtrFC, irecl, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                DBtoStruct(pvPtrFC, irecl)
            End If
        Else
            btrGetPrevious = Func.BTRCALL(Lock_Bias + 7, pvPB, pvPtrFC, irecl, KeyBuffer, pbKBL, Key_nr)
            If btrGetPrevious = 0 Then
                DBtoStruct(pvPtrFC, irecl)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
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
    ''' Get Greater (code 8 plus the bias) reads the first record whose key is strictly above the
    ''' one VartoKB put in the buffer. It decodes the record and key on success.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr3, Key_nr)
        Dim i04 As Short = Func.BTRCALLID(Lock_Bias + 8, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetGreater = i04
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr3, Key_nr)
        Dim i04 As Short = Func.BTRCALL(Lock_Bias + 8, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetGreater = i04
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Greater Or Equal (code 9 plus the bias), laid out like btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr3, Key_nr)
        Dim i04 As Short = Func.BTRCALLID(Lock_Bias + 9, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetGreaterThanOrEqual = i04
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr3, Key_nr)
        Dim i04 As Short = Func.BTRCALL(Lock_Bias + 9, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetGreaterThanOrEqual = i04
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Less Than (code 10 plus the bias), laid out like btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr3, Key_nr)
        Dim i04 As Short = Func.BTRCALLID(Lock_Bias + 10, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetLessThan = i04
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr3, Key_nr)
        Dim i04 As Short = Func.BTRCALL(Lock_Bias + 10, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetLessThan = i04
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Less Than Or Equal (code 11 plus the bias), laid out like btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr3, Key_nr)
        Dim i04 As Short = Func.BTRCALLID(Lock_Bias + 11, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetLessThanOrEqual = i04
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr3, Key_nr)
        Dim i04 As Short = Func.BTRCALL(Lock_Bias + 11, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetLessThanOrEqual = i04
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get First (code 12 plus the bias) reads the lowest record in the order of Key_nr.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' No VartoKB is called: the first record needs no search value. The key buffer goes in
        ' uninitialized and comes back holding that record's key, which KBtoVar then decodes.
        Dim i04 As Short = Func.BTRCALLID(Lock_Bias + 12, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetFirst = i04
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim i04 As Short = Func.BTRCALL(Lock_Bias + 12, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetFirst = i04
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Last (code 13 plus the bias). Like Get First, it sends an unprepared key buffer and
    ''' decodes the one returned.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim i04 As Short = Func.BTRCALLID(Lock_Bias + 13, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetLast = i04
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim i04 As Short = Func.BTRCALL(Lock_Bias + 13, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
            KBtoVar(pvPtr3, Key_nr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetLast = i04
    End Function
    ''' <summary>
    ''' Stat operation (code 15) with key number -1. On success the leading bytes of the returned
    ''' file description are copied into pvStatInfo: record length (Int16 at 0), page size (Int16 at
    ''' 2), index count (byte 4), file version (byte 5) and record count (Int32 at 6).
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' A 150-byte data buffer and a 255-byte key buffer are provided, but only the first 10
        ' bytes of the data buffer are read.
        Dim i04 As Short = Func.BTRCALL(15, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, -1)
        ' Every read is guarded by the status, so after a failure all of pvStatInfo keeps its
        ' earlier values.
        If i04 = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(pvPtrFC, 0)
        End If
        If i04 = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(pvPtrFC, 2)
        End If
        If i04 = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pvPtrFC, 4)
        End If
        If i04 = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(pvPtrFC, 5)
        End If
        If i04 = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(pvPtrFC, 6)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetStat = i04
    End Function
    ''' <summary>
    ''' Sends pvDirectory to the Set Directory operation (code 17) as a zero-terminated string in
    ''' the default ANSI code page. The string goes in the key buffer with a key length of 0.
    ''' Nothing is passed for the position block, because the operation does not use the open file.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Short
        Dim i04 As Short
        Dim readLength As Short = 0
        ' One byte more than the encoded length, for the terminating zero. An empty Directory
        ' gives a one-byte buffer holding only that zero.
        Dim pvDirectPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvDirectPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pvDirectPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim cmdArgument As Integer = 17
        ' The status is returned without any local change. pvDirectory itself is not modified by
        ' this call.
        i04 = Func.BTRCALLID(cmdArgument, Nothing, IntPtr.Zero, readLength, pvDirectPtr, 0, 0, ClientId)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvDirectPtr)
        btrSetDirectory = i04
    End Function
    Public Overridable Function btrSetDirectory() As Short
        Dim i04 As Short
        Dim readLength As Short = 0
        Dim pvDirectPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, pvDirectPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Cmmn_WriteByte(pvDirectPtr, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim cmdArgument As Integer = 17
        i04 = Func.BTRCALL(cmdArgument, Nothing, IntPtr.Zero, readLength, pvDirectPtr, 0, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvDirectPtr)
        btrSetDirectory = i04
    End Function
    ''' <summary>
    ''' Get Directory (code 18). Disk_Drive_nr goes in as the key number, and the engine writes a
    ''' zero-terminated path into the 255-byte key buffer. On success the Directory property holds
    ''' that path; otherwise it keeps its old value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId As Byte()) As Short
        Dim pvDirecPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim i04 As Short
        Dim readLength As Short = 0
        Dim cmdArgument As Integer = 18
        ' No position block is passed, as with Set Directory.
        i04 = Func.BTRCALLID(cmdArgument, Nothing, IntPtr.Zero, readLength, pvDirecPtr, pbKBL, Disk_Drive_nr, ClientId)
        If i04 = 0 Then
            ' PtrToStringAnsi stops at the first zero byte, so only the path itself is kept.
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pvDirecPtr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvDirecPtr)
        btrGetDirectory = i04
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim pvDirecPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Dim i04 As Short
        Dim readLength As Short = 0
        Dim cmdArgument As Integer = 18
        i04 = Func.BTRCALL(cmdArgument, Nothing, IntPtr.Zero, readLength, pvDirecPtr, pbKBL, Disk_Drive_nr)
        If i04 = 0 Then
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(pvDirecPtr)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvDirecPtr)
        btrGetDirectory = i04
    End Function
    ''' <summary>
    ''' Get Position (code 22). The engine writes the current record's 4-byte position into the
    ''' memory Position points to, so the caller must provide at least 4 bytes there. That value is
    ''' what btrGetDirectRecord and btrUnlock expect.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 4
        btrGetPosition = Func.BTRCALLID(22, pvPB, Position, irecl, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Dim irecl As Short = 4
        btrGetPosition = Func.BTRCALL(22, pvPB, Position, irecl, IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get Direct (code 23 plus the bias) fetches the record at a position taken from
    ''' btrGetPosition. The 4 bytes at Position are copied to the start of the data buffer, and the
    ''' engine replaces them with the record. Only the record is decoded; pvKeys is left as it was.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Only the first 4 bytes carry the position; the rest of the 150-byte buffer is
        ' uninitialized and receives the record.
        Cmmn_WriteInt32(pvPtrFC, 0, Cmmn_ReadInt32(Position, 0))
        btrGetDirectRecord = Func.BTRCALLID(Lock_Bias + 23, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
        If btrGetDirectRecord = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt32(pvPtrFC, 0, Cmmn_ReadInt32(Position, 0))
        Dim i04 = Func.BTRCALL(Lock_Bias + 23, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
        If i04 = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrGetDirectRecord = i04
    End Function
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Short
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Step Next (code 24 plus the bias) moves in physical order rather than key order. No key
    ''' buffer or key number is needed, and only pvFields is refreshed.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        btrStepNext = Func.BTRCALLID(Lock_Bias + 24, pvPB, pvPtrFC, irecl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepNext = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        btrStepNext = Func.BTRCALL(Lock_Bias + 24, pvPB, pvPtrFC, irecl, IntPtr.Zero, 0, 0)
        If btrStepNext = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    ''' <summary>
    ''' Unlock (code 27) with UnlockKey as the key number. A non-zero Position is sent as a 4-byte
    ''' data buffer, as releasing one record of a multiple lock requires. A zero Position sends an
    ''' empty data buffer.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short
        Dim irecl As Short
        ' Nothing for an IntPtr equals IntPtr.Zero, so both tests check the same condition.
        If Position = Nothing OrElse Position = System.IntPtr.Zero Then
            irecl = 0
        Else
            irecl = 4
        End If
        btrUnlock = Func.BTRCALLID(27, pvPB, Position, irecl, IntPtr.Zero, 0, UnlockKey, ClientId)
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim irecl As Short
        If Position = Nothing OrElse Position = System.IntPtr.Zero Then
            irecl = 0
        Else
            irecl = 4
        End If
        btrUnlock = Func.BTRCALL(27, pvPB, Position, irecl, IntPtr.Zero, 0, UnlockKey)
    End Function
    ''' <summary>
    ''' Clear Owner (code 30) on the open file. It uses no buffers and passes key number 0.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 0
        btrClearOwner = Func.BTRCALLID(30, pvPB, IntPtr.Zero, irecl, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrClearOwner() As Short
        Dim irecl As Short = 0
        btrClearOwner = Func.BTRCALL(30, pvPB, IntPtr.Zero, irecl, IntPtr.Zero, 0, 0)
    End Function
    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Step First (code 33 plus the bias) reads the first record in physical order into pvFields.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        btrStepFirst = Func.BTRCALLID(Lock_Bias + 33, pvPB, pvPtrFC, irecl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepFirst = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        btrStepFirst = Func.BTRCALL(Lock_Bias + 33, pvPB, pvPtrFC, irecl, IntPtr.Zero, 0, 0)
        If btrStepFirst = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Short
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Step Last (code 34 plus the bias) reads the last record in physical order into pvFields.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        btrStepLast = Func.BTRCALLID(Lock_Bias + 34, pvPB, pvPtrFC, irecl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepLast = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        btrStepLast = Func.BTRCALL(Lock_Bias + 34, pvPB, pvPtrFC, irecl, IntPtr.Zero, 0, 0)
        If btrStepLast = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Short
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Step Previous (code 35 plus the bias) reads the physically preceding record into pvFields.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        btrStepPrevious = Func.BTRCALLID(Lock_Bias + 35, pvPB, pvPtrFC, irecl, IntPtr.Zero, 0, 0, ClientId)
        If btrStepPrevious = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(irecl)
        btrStepPrevious = Func.BTRCALL(Lock_Bias + 35, pvPB, pvPtrFC, irecl, IntPtr.Zero, 0, 0)
        If btrStepPrevious = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    ''' <summary>
    ''' Insert Extended (code 40) inserts all records in pvFieldsExtr in one call. VartoDB_ext fills
    ''' the buffer, which is sized for a 2-byte count plus 152 bytes per record, 2 more than the
    ''' record size. Afterwards the Int16 at offset 0 goes into ExtendedStatInfo.AmountInserted. The
    ''' key is decoded as in btrInsert.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        ' The result must fit in a Short. 215 records give 32682, but 216 records give 152 * 216 +
        ' 2 = 32834, which does not fit. An empty array gives 2 bytes, just the count.
        Dim irecl As Short = 152 * pvFieldsExtr.Length + 2 '2 Bytes for the amount of records
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The buffer is filled from pvFieldsExtr, not pvFields.
        VartoDB_ext(pvPtrFC)
        Dim i04 As Short = Func.BTRCALLID(40, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
        If Key_nr >= 0 AndAlso i04 = 0 Then
            KBtoVar(pvPtr3, Key_nr)
        End If
        ' Read whatever the status, so a failed call still updates AmountInserted from whatever
        ' the buffer holds at offset 0.
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pvPtrFC, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrInsertExtended = i04
    End Function
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim irecl As Short = 152 * pvFieldsExtr.Length + 2 '2 Bytes for the amount of records
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(pvPtrFC)
        Dim i04 As Short = Func.BTRCALL(40, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
        If Key_nr >= 0 AndAlso i04 = 0 Then
            KBtoVar(pvPtr3, Key_nr)
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pvPtrFC, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
        btrInsertExtended = i04
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId As Byte()) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Get By Percentage (code 44 plus the bias). Percentage is written as an Int16 at the start of
    ''' the data buffer, and the record that comes back is decoded into pvFields. The key buffer is
    ''' neither prepared nor decoded.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The engine reads the percentage from here and then overwrites the buffer with the
        ' record.
        Cmmn_WriteInt16(pvPtrFC, 0, Percentage)
        btrGetByPercentage = Func.BTRCALLID(Lock_Bias + 44, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
        If btrGetByPercentage = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim irecl As Short = 150
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Cmmn_WriteInt16(pvPtrFC, 0, Percentage)
        btrGetByPercentage = Func.BTRCALL(Lock_Bias + 44, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
        If btrGetByPercentage = 0 Then
            DBtoStruct(pvPtrFC, irecl)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    ''' <summary>
    ''' Find Percentage (code 45) uses the key buffer prepared by VartoKB. On success it returns the
    ''' Int16 at offset 0 of the 4-byte data buffer through Percentage. No record is read, so
    ''' pvFields stays as it was.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId As Byte()) As Short
        Dim irecl As Short = 4
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr3, Key_nr)
        btrFindPercentage = Func.BTRCALLID(45, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr, ClientId)
        If btrFindPercentage = 0 Then
            ' Percentage changes only on a zero status.
            Percentage = Cmmn_ReadInt16(pvPtrFC, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim irecl As Short = 4
        Dim pvPtrFC As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(irecl))
        Dim pvPtr3 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(pvPtr3, Key_nr)
        btrFindPercentage = Func.BTRCALL(45, pvPB, pvPtrFC, irecl, pvPtr3, pbKBL, Key_nr)
        If btrFindPercentage = 0 Then
            Percentage = Cmmn_ReadInt16(pvPtrFC, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtr3)
        Runtime.InteropServices.Marshal.FreeHGlobal(pvPtrFC)
    End Function
    ''' <summary>
    ''' Byte-exact image of the 150-byte record. Pack 1 removes all padding, and a _nullable byte
    ''' sits before each column. The number in each _nullable name is its byte offset; for example,
    ''' z_049 follows 49 bytes of earlier columns and indicator bytes. The Char arrays marshal one
    ''' byte per character under the default ANSI character set, which keeps the two text columns at
    ''' 80 and 11 bytes.
    ''' </summary>
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=150)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' ByValArray with SizeConst embeds the bytes inline. initi and PtrToStructure both give
        ''' this array its declared length.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
        Friend LineNumberBcd() As Byte       '3 BYTE LineNumber
        ''' <summary>
        ''' Indicator byte before the next column. StructtoDB always writes zero into it, and
        ''' DBtoStruct never looks at it.
        ''' </summary>
        Friend z_003_faxpseudozimmerv_nullable As Byte        '1 BYTE fldfaxpseudozimmerv
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
        Friend PseudoRoomVBcd() As Byte       '3 BYTE fldfaxpseudozimmerv
        Friend z_007_faxpseudozimmerb_nullable As Byte        '1 BYTE PseudoRoomB
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
        Friend PseudoRoomBBcd() As Byte       '3 BYTE PseudoRoomB
        Friend z_011_faxbeginnartikel_nullable As Byte        '1 BYTE fldfaxbeginnartikel
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
        Friend ItemStartBcd() As Byte       '3 BYTE fldfaxbeginnartikel
        Friend z_015_faxendeartikel_nullable As Byte        '1 BYTE fldfaxendeartikel
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
        Friend ItemEndBcd() As Byte       '3 BYTE fldfaxendeartikel
        Friend z_019_faxzeittinrv_nullable As Byte        '1 BYTE TimeInV
        ''' <summary>
        ''' Eight bytes hold fifteen digits and the sign nibble.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend TimeInVBcd() As Byte       '8 BYTE TimeInV
        Friend z_028_faxzeittinrb_nullable As Byte        '1 BYTE TimeInB
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend TimeInBBcd() As Byte       '8 BYTE TimeInB
        Friend z_037_faxminutenproeinheit_nullable As Byte        '1 BYTE fldfaxminutenproeinheit
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
        Friend MinutesPerUnitBcd() As Byte       '2 BYTE fldfaxminutenproeinheit
        Friend z_040_faxtoleranz_nullable As Byte        '1 BYTE fldfaxtoleranz
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)> _
        Friend ToleranceBcd() As Byte       '2 BYTE fldfaxtoleranz
        Friend z_043_faxzeitprebene1_nullable As Byte        '1 BYTE fldfaxzeitprebene1
        ''' <summary>
        ''' One byte holds a single digit in the high nibble and the sign in the low one.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend TimeLevel1Bcd() As Byte       '1 BYTE fldfaxzeitprebene1
        Friend z_045_faxzeitprebene2_nullable As Byte        '1 BYTE fldfaxzeitprebene2
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend TimeLevel2Bcd() As Byte       '1 BYTE fldfaxzeitprebene2
        Friend z_047_faxzeitprebene3_nullable As Byte        '1 BYTE fldfaxzeitprebene3
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend TimeLevel3Bcd() As Byte       '1 BYTE fldfaxzeitprebene3
        Friend z_049_faxdrtext_nullable As Byte        '1 BYTE fldfaxdrtext
        ''' <summary>
        ''' Eighty characters of text, one byte each on disk.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=80)> _
        Friend DrTextChars() As Char      '80 BYTE fldfaxdrtext
        Friend z_130_faxzimmerkontov_nullable As Byte        '1 BYTE fldfaxzimmerkontov
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
        Friend RoomAccountVBcd() As Byte       '3 BYTE fldfaxzimmerkontov
        Friend z_134_faxzimmerkontob_nullable As Byte        '1 BYTE fldfaxzimmerkontob
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> _
        Friend RoomAccountBBcd() As Byte       '3 BYTE fldfaxzimmerkontob
        Friend z_138_filler_nullable As Byte        '1 BYTE fldfiller
        ''' <summary>
        ''' Eleven characters, which end exactly at byte 149.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=11)> _
        Friend FillerChars() As Char     '11 BYTE fldfiller
        ''' <summary>
        ''' Gives every packed-decimal array its on-disk length; each ReDim bound is one less than
        ''' the byte count. The two Char arrays stay Nothing until StructtoDB or PtrToStructure
        ''' assigns them.
        ''' </summary>
        Friend Sub initi()
            ReDim LineNumberBcd(2)
            ReDim PseudoRoomVBcd(2)
            ReDim PseudoRoomBBcd(2)
            ReDim ItemStartBcd(2)
            ReDim ItemEndBcd(2)
            ReDim TimeInVBcd(7)
            ReDim TimeInBBcd(7)
            ReDim MinutesPerUnitBcd(1)
            ReDim ToleranceBcd(1)
            ReDim TimeLevel1Bcd(0)
            ReDim TimeLevel2Bcd(0)
            ReDim TimeLevel3Bcd(0)
            ReDim RoomAccountVBcd(2)
            ReDim RoomAccountBBcd(2)
        End Sub
    End Structure
    ''' <summary>
    ''' Bindable managed form of one record. Each column has a Decimal or String backing field, and
    ''' each setter raises PropertyChanged under the property's own name only when the new value
    ''' differs. The trailing size comments give the on-disk widths that limit what survives
    ''' StructtoDB.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' Backing field names do not always match the property names, so PropertyChanged always
        ''' carries the property name.
        ''' </summary>
        Private fldfaxzeilennr_priv As Decimal = 0     '3 BYTE
        Private fldfaxpseudozimmerv_priv As Decimal = 0     '3 BYTE
        Private fldfaxpseudozimmerb_priv As Decimal = 0     '3 BYTE
        Private fldfaxbeginnartikel_priv As Decimal = 0     '3 BYTE
        Private fldfaxendeartikel_priv As Decimal = 0     '3 BYTE
        Private fldfaxzeittinrv_priv As Decimal = 0     '8 BYTE
        Private fldfaxzeittinrb_priv As Decimal = 0     '8 BYTE
        Private fldfaxminutenproeinheit_priv As Decimal = 0     '2 BYTE
        Private fldfaxtoleranz_priv As Decimal = 0     '2 BYTE
        Private fldfaxzeitprebene1_priv As Decimal = 0     '1 BYTE
        Private fldfaxzeitprebene2_priv As Decimal = 0     '1 BYTE
        Private fldfaxzeitprebene3_priv As Decimal = 0     '1 BYTE
        Private fldfaxdrtext_priv As String = String.Empty  '80 BYTE
        Private fldfaxzimmerkontov_priv As Decimal = 0     '3 BYTE
        Private fldfaxzimmerkontob_priv As Decimal = 0     '3 BYTE
        Private fldfiller_priv As String = String.Empty  '11 BYTE
        Public Property LineNumber As Decimal
            Get
                Return fldfaxzeilennr_priv
            End Get
            Set(value As Decimal)
                ' The comparison suppresses the event when a read sets an unchanged value, so
                ' DBtoStruct signals only the columns that changed.
                If fldfaxzeilennr_priv <> value Then
                    fldfaxzeilennr_priv = value
                    OnPropertyChanged("LineNumber")
                End If
            End Set
        End Property
        Public Property fldfaxpseudozimmerv As Decimal
            Get
                Return fldfaxpseudozimmerv_priv
            End Get
            Set(value As Decimal)
                If fldfaxpseudozimmerv_priv <> value Then
                    fldfaxpseudozimmerv_priv = value
                    OnPropertyChanged("fldfaxpseudozimmerv")
                End If
            End Set
        End Property
        Public Property PseudoRoomB As Decimal
            Get
                Return fldfaxpseudozimmerb_priv
            End Get
            Set(value As Decimal)
                If fldfaxpseudozimmerb_priv <> value Then
                    fldfaxpseudozimmerb_priv = value
                    OnPropertyChanged("PseudoRoomB")
                End If
            End Set
        End Property
        Public Property fldfaxbeginnartikel As Decimal
            Get
                Return fldfaxbeginnartikel_priv
            End Get
            Set(value As Decimal)
                If fldfaxbeginnartikel_priv <> value Then
                    fldfaxbeginnartikel_priv = value
                    OnPropertyChanged("fldfaxbeginnartikel")
                End If
            End Set
        End Property
        Public Property fldfaxendeartikel As Decimal
            Get
                Return fldfaxendeartikel_priv
            End Get
            Set(value As Decimal)
                If fldfaxendeartikel_priv <> value Then
                    fldfaxendeartikel_priv = value
                    OnPropertyChanged("fldfaxendeartikel")
                End If
            End Set
        End Property
        Public Property TimeInV As Decimal
            Get
                Return fldfaxzeittinrv_priv
            End Get
            Set(value As Decimal)
                If fldfaxzeittinrv_priv <> value Then
                    fldfaxzeittinrv_priv = value
                    OnPropertyChanged("TimeInV")
                End If
            End Set
        End Property
        Public Property TimeInB As Decimal
            Get
                Return fldfaxzeittinrb_priv
            End Get
            Set(value As Decimal)
                If fldfaxzeittinrb_priv <> value Then
                    fldfaxzeittinrb_priv = value
                    OnPropertyChanged("TimeInB")
                End If
            End Set
        End Property
        Public Property fldfaxminutenproeinheit As Decimal
            Get
                Return fldfaxminutenproeinheit_priv
            End Get
            Set(value As Decimal)
                If fldfaxminutenproeinheit_priv <> value Then
                    fldfaxminutenproeinheit_priv = value
                    OnPropertyChanged("fldfaxminutenproeinheit")
                End If
            End Set
        End Property
        Public Property fldfaxtoleranz As Decimal
            Get
                Return fldfaxtoleranz_priv
            End Get
            Set(value As Decimal)
                If fldfaxtoleranz_priv <> value Then
                    fldfaxtoleranz_priv = value
                    OnPropertyChanged("fldfaxtoleranz")
                End If
            End Set
        End Property
        Public Property fldfaxzeitprebene1 As Decimal
            Get
                Return fldfaxzeitprebene1_priv
            End Get
            Set(value As Decimal)
                If fldfaxzeitprebene1_priv <> value Then
                    fldfaxzeitprebene1_priv = value
                    OnPropertyChanged("fldfaxzeitprebene1")
                End If
            End Set
        End Property
        Public Property fldfaxzeitprebene2 As Decimal
            Get
                Return fldfaxzeitprebene2_priv
            End Get
            Set(value As Decimal)
                If fldfaxzeitprebene2_priv <> value Then
                    fldfaxzeitprebene2_priv = value
                    OnPropertyChanged("fldfaxzeitprebene2")
                End If
            End Set
        End Property
        Public Property fldfaxzeitprebene3 As Decimal
            Get
                Return fldfaxzeitprebene3_priv
            End Get
            Set(value As Decimal)
                If fldfaxzeitprebene3_priv <> value Then
                    fldfaxzeitprebene3_priv = value
                    OnPropertyChanged("fldfaxzeitprebene3")
                End If
            End Set
        End Property
        Public Property fldfaxdrtext As String
            Get
                Return fldfaxdrtext_priv
            End Get
            Set(value As String)
                ' VB string comparison treats Nothing as equal to an empty string. Assigning
                ' Nothing while the value is empty therefore stores nothing and raises no event.
                If fldfaxdrtext_priv <> value Then
                    fldfaxdrtext_priv = value
                    OnPropertyChanged("fldfaxdrtext")
                End If
            End Set
        End Property
        Public Property fldfaxzimmerkontov As Decimal
            Get
                Return fldfaxzimmerkontov_priv
            End Get
            Set(value As Decimal)
                If fldfaxzimmerkontov_priv <> value Then
                    fldfaxzimmerkontov_priv = value
                    OnPropertyChanged("fldfaxzimmerkontov")
                End If
            End Set
        End Property
        Public Property fldfaxzimmerkontob As Decimal
            Get
                Return fldfaxzimmerkontob_priv
            End Get
            Set(value As Decimal)
                If fldfaxzimmerkontob_priv <> value Then
                    fldfaxzimmerkontob_priv = value
                    OnPropertyChanged("fldfaxzimmerkontob")
                End If
            End Set
        End Property
        Public Property fldfiller As String
            Get
                Return fldfiller_priv
            End Get
            Set(value As String)
                If fldfiller_priv <> value Then
                    fldfiller_priv = value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Raised from OnPropertyChanged by every column setter in this class.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so no null check is needed.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub


    End Class
    ''' <summary>
    ''' A class despite its name, so the Keys property hands out a shared reference. It holds one
    ''' LineNumberKey for index 0, whose segment KBtoVar fills from the key buffer.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New LineNumberKey
        ''' <summary>
        ''' Its setter raises no change notification, unlike FieldsClass, so bound views do not see
        ''' key updates.
        ''' </summary>
        Public Class LineNumberKey
            Private sgm00_faxzeilennr_priv As Decimal = 0
            Public Property sgm00_faxzeilennr As Decimal
                Get
                    Return sgm00_faxzeilennr_priv
                End Get
                Set(value As Decimal)
                    sgm00_faxzeilennr_priv = value
                End Set
            End Property
        End Class
        Public Property idx00_key0 As LineNumberKey
            Get
                Return idx00_key0_priv
            End Get
            Set(value As LineNumberKey)
                idx00_key0_priv = value
            End Set
        End Property
    End Class
End Class

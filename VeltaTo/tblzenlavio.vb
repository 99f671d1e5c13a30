' Wraps one record file reached through lybtrcom.Func.BTRCALL and BTRCALLID. Each btr method
' allocates unmanaged data and key buffers, calls with an operation code (plus any lock bias) and
' the shared 128-byte pvPB block, then frees the buffers. Writes go from the public FieldsClass in
' pvFields through StructtoDB, which packs numbers as decimal digits with a sign nibble and pads
' text into the 195-byte FieldsClass_priv image. Reads come back through DBtoStruct only when the
' status is 0. Keyed reads pass the key buffer through VartoKB before the call and KBtoVar after a
' success, and every method returns the call's status.
Imports lybtrcom

Partial Public Class tblzenlavio

#Region " Variables-Properties "
    ''' <summary>
    ''' Position block of 128 bytes, indexes 0 to 127. The same array instance goes to btrOpen and
    ''' to every later file call, so one tblzenlavio instance works with one file at a time. Only
    ''' the directory calls pass Nothing in its place.
    ''' </summary>
    Private pvPB(127) As Byte '128Pos-Block(0-127)
    ''' <summary>
    ''' Size in bytes of every key buffer the keyed calls allocate, and also the key length handed
    ''' to the engine. btrGetDirectory reads the directory string back from a buffer of this size.
    ''' </summary>
    Private pbKBL As Int16 = 255 'Key-Buffer-Laenge

    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr

    Private pvGC As System.Runtime.InteropServices.GCHandle

    Private pvaBt(49) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double

    ''' <summary>
    ''' Path read only by btrOpen. The constructors that take a directory keep just the file-name
    ''' part of this default and combine it with that directory. Setting DataPath after btrOpen has
    ''' no effect on the file already opened, since no other method reads it.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\zenlavio.mkd"
    ''' <summary>
    ''' Directory string shared by two methods: btrSetDirectory sends it and btrGetDirectory
    ''' replaces it after a successful call.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen. An empty or whitespace-only name means no owner buffer is passed
    ''' at all.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Segment values for the three keys. KeysStruct is a class, so any code holding the object
    ''' returned by Keys changes this very instance.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' When True, DBtoStruct trims the text fields it reads. Writes always pad text back to full
    ''' width, so this setting never changes what StructtoDB stores.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Managed copy of the current record. StructtoDB reads it before inserts and updates, and
    ''' DBtoStruct overwrites it after each successful read through its setters, raising
    ''' PropertyChanged for each value that differs.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended. Its length at call time sets that call's buffer size, so it
    ''' must be assigned before the call.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' The 195-byte marshaling image of one record. It is a field, not a property, so initi and the
    ''' element writes in StructtoDB change it in place. DBtoStruct replaces it whole on each read.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Set by btrInsertExtended from the first two bytes of its buffer after the call.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Set by btrGetStat only when its call returns 0; after a failed call it keeps the earlier
    ''' values.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    ''' <summary>
    ''' Only btrOpen uses this value. The directory-taking constructors set it from their argument
    ''' before any call.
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
    ''' Read by btrOpen on each open. The name is sent untrimmed unless it is blank.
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
    ''' Read by btrSetDirectory and overwritten by a successful btrGetDirectory.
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
    ''' Returns the held KeysStruct itself, so setting idx00_key0.sgm00_prdatum through it changes
    ''' pvKeys directly. The setter swaps in another instance.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Keys = pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property

    ''' <summary>
    ''' Applies to reads only. Changing it affects the next DBtoStruct and leaves already decoded
    ''' strings as they are.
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
    ''' Replacing the object switches both the wrapped field properties below and the record
    ''' conversions to the new instance. PropertyChanged handlers attached to the old instance stop
    ''' receiving events.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Fields = pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the array reference, not a copy. btrInsertExtended sizes its buffer from the current
    ''' length, and a Nothing array makes that call throw.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Fields_ext = pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property

    ''' <summary>
    ''' Only AmountInserted is filled in this class, by btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            ExtendedStatInfo = pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Filled field by field by btrGetStat after a status of 0.
    ''' </summary>
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            StatInformation = pvStatInfo
        End Get
    End Property
#End Region

#Region "Structure Def."
    ''' <summary>
    ''' Byte-exact image of one record. Pack 1 leaves no gaps and Size fixes the length at 195
    ''' bytes. With one byte per Char the fields add up to exactly 195, and the number in each z_
    ''' field name is its byte offset. The nine leading fields take 36 bytes, so
    ''' z_036_prguid_nullable sits at offset 36 and its 50 chars end at 87. Numeric fields are byte
    ''' arrays of packed digits; text fields are Char arrays filled by StructtoDB.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout( _
    System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=195)> _
    Friend Structure FieldsClass_priv

        ' char prdatum[4]; // Addall
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend _dateBytes() As Byte

        ' char prsort[6]; // Addall
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend _sortKeyBytes() As Byte

        ' char prloedatum[4]; // Addall
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend _deletionDateBytes() As Byte

        ' char prloeke[2];
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend _deletionKeyChars() As Char

        ' char prloerenr[6]; // Addall
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend _deletionRecordNumberBytes() As Byte

        ' char prloearnr[3]; // Addall
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _deletionArticleNumberBytes() As Byte

        ' char prart[1]; // Addall
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend _recordTypeBytes() As Byte

        ' char prdatum2[4]; // Addall
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend _secondDateBytes() As Byte

        ' char prsort2[6]; // Addall
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend _secondSortKeyBytes() As Byte


        ' char prguid[50];NotNull
        Friend z_036_prguid_nullable As Byte
        ''' <summary>
        ''' StructtoDB sets the byte just above to 0, and DBtoStruct never reads it. The same holds
        ''' for each z_ byte that follows.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> _
        Friend _guidChars() As Char


        ' char prsatzart[2]; // Addall
        Friend z_087_prsatzart_nullable As Byte
        ''' <summary>
        ''' Two packed bytes hold three digits and the sign nibble, so values from -999 to 999
        ''' survive a write and read.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend _recordKindBytes() As Byte

        ' char pruhrz[3]; // Addall
        Friend z_090_pruhrz_nullable As Byte
        ''' <summary>
        ''' Three bytes hold five digits. A ClockTime of 1430 is stored as 01 43 0C and read back as
        ''' 1430.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _clockBytes() As Byte

        ' char prpassw[1]; // Addall
        Friend z_094_prpassw_nullable As Byte
        ''' <summary>
        ''' One byte carries a single digit in its high nibble and the sign in its low nibble, so
        ''' only -9 to 9 round-trip.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend _passwordBytes() As Byte

        ' char prloe[1]; // Addall
        Friend z_096_prloe_nullable As Byte
        ''' <summary>
        ''' Single-digit field like the one above. StructtoDB keeps only the last digit of larger
        ''' values.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend _deletedBytes() As Byte

        ' char prwsnr[3]; // Addall
        Friend z_098_prwsnr_nullable As Byte
        ''' <summary>
        ''' Three bytes, five digits: SerialNumber can range from -99999 to 99999.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _serialNumberBytes() As Byte

        ' char prlfnr[5]; // Addall
        Friend z_102_prlfnr_nullable As Byte
        ''' <summary>
        ''' Five bytes hold nine digits plus the sign nibble.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend _sequenceNumberBytes() As Byte


        ' char prke[3];NotNull
        Friend z_108_prke_nullable As Byte
        ''' <summary>
        ''' Three chars, space-padded on write. Like the other Char arrays it is not allocated by
        ''' initi, because StructtoDB assigns a new array each time.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _keyChars() As Char


        ' char prke2[3];NotNull
        Friend z_112_prke2_nullable As Byte
        ''' <summary>
        ''' Three chars, handled exactly like the key field above.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend _key2Chars() As Char


        ' char pruebung[1]; // Addall
        Friend z_116_pruebung_nullable As Byte
        ''' <summary>
        ''' One byte, single digit and sign.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend _exerciseBytes() As Byte

        ' char prtinr[9]; // Addall
        Friend z_118_prtinr_nullable As Byte
        ''' <summary>
        ''' Nine bytes hold seventeen digits. DBtoStruct places a decimal separator before the last
        ''' two digits, so the largest magnitude is 999999999999999.99.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
        Friend _amountBytes() As Byte

        ' char prtinrvorumbuaufint[9]; // Addall
        Friend z_128_prtinrvorumbuaufint_nullable As Byte
        ''' <summary>
        ''' Nine bytes with the same two-decimal reading as the amount field above.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
        Friend _amountBeforeRoundingBytes() As Byte

        ' char prtinrvorkomma[8]; // Addall
        Friend z_138_prtinrvorkomma_nullable As Byte
        ''' <summary>
        ''' Eight bytes hold fifteen digits, read and written as a whole number.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
        Friend _amountIntegerBytes() As Byte

        ' char prtinrnachkomma[2]; // Addall
        Friend z_147_prtinrnachkomma_nullable As Byte
        ''' <summary>
        ''' Two bytes hold three digits, written from a whole number (F0), so any fraction set on
        ''' the property is rounded away.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend _amountFractionBytes() As Byte


        ' char prganr[20];NotNull
        Friend z_150_prganr_nullable As Byte
        ''' <summary>
        ''' Twenty chars, space-padded on write and trimmed on read only when TrimStrings is on.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> _
        Friend _accountChars() As Char


        ' char prrenr[6]; // Addall
        Friend z_171_prrenr_nullable As Byte
        ''' <summary>
        ''' Six bytes hold eleven digits.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
        Friend _invoiceBytes() As Byte

        ' char przinr[4]; // Addall
        Friend z_178_przinr_nullable As Byte
        ''' <summary>
        ''' Four bytes hold seven digits.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend _interestBytes() As Byte

        ' char prbukz[1]; // Addall
        Friend z_183_prbukz_nullable As Byte
        ''' <summary>
        ''' One byte, single digit and sign.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend _bookingBytes() As Byte

        ' char prbisdatumbmfjournal[4]; // Addall
        Friend z_185_prbisdatumbmfjournal_nullable As Byte
        ''' <summary>
        ''' Four bytes, seven digits, same layout as the other four-byte fields.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend _bmfDateBytes() As Byte


        ' char filler[4];NotNull
        Friend z_190_filler_nullable As Byte
        ''' <summary>
        ''' Four chars closing the 195-byte image at offsets 191 to 194.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAsAttribute( _
        System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend _fillerChars() As Char

        ''' <summary>
        ''' Allocates each packed-digit byte array at its declared size; ReDim takes the upper
        ''' bound, so ReDim _dateBytes(3) gives 4 bytes. StructtoDB writes these arrays element by
        ''' element and would fail on Nothing without this step. Every constructor calls it before
        ''' any write.
        ''' </summary>
        Friend Sub initi()
            ' Each upper bound here is the SizeConst of the same field minus one. Changing a field
            ' width means changing both, and the matching l_Pos start in StructtoDB.
            ReDim _dateBytes(3)   'prdatum
            ReDim _sortKeyBytes(5)   'prsort
            ReDim _deletionDateBytes(3)   'prloedatum
            ReDim _deletionRecordNumberBytes(5)   'prloerenr
            ReDim _deletionArticleNumberBytes(2)   'prloearnr
            ReDim _recordTypeBytes(0)   'prart
            ReDim _secondDateBytes(3)   'prdatum2
            ReDim _secondSortKeyBytes(5)   'prsort2
            ReDim _recordKindBytes(1)   'prsatzart
            ReDim _clockBytes(2)   'pruhrz
            ReDim _passwordBytes(0)   'prpassw
            ReDim _deletedBytes(0)   'prloe
            ReDim _serialNumberBytes(2)   'prwsnr
            ReDim _sequenceNumberBytes(4)   'prlfnr
            ReDim _exerciseBytes(0)   'pruebung
            ' Nine bytes, matching the Insert at index 15 in DBtoStruct: seventeen digits, the
            ' last two being hundredths.
            ReDim _amountBytes(8)   'prtinr
            ReDim _amountBeforeRoundingBytes(8)   'prtinrvorumbuaufint
            ReDim _amountIntegerBytes(7)   'prtinrvorkomma
            ReDim _amountFractionBytes(1)   'prtinrnachkomma
            ReDim _invoiceBytes(5)   'prrenr
            ReDim _interestBytes(3)   'przinr
            ReDim _bookingBytes(0)   'prbukz
            ReDim _bmfDateBytes(3)   'prbisdatumbmfjournal
        End Sub
    End Structure
#End Region

#Region "New"
    ' Neu '
    Sub New()
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Sets TrimStrings at construction; the default path applies.
    ''' </summary>
    Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    Sub New(ByVal DataPath As String)
        ' Keeps the default file name and puts it in the given directory: "d:\data" gives
        ' "d:\data\zenlavio.mkd".
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines the directory as the one-argument form does and also sets TrimStrings. With an
    ''' empty DataPath, Path.Combine returns the file name alone.
    ''' </summary>
    Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
#End Region

#Region "Fields - wrapped to class"
    ''' <summary>
    ''' Each property in this region reads or writes the same-named member of pvFields. They
    ''' therefore follow a replaced Fields object and raise its PropertyChanged when a value
    ''' changes.
    ''' </summary>
    Public Property fldprdatum() As Decimal
        Get
            fldprdatum = pvFields.fldprdatum
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprdatum = Value
        End Set
    End Property

    Public Property fldprsort() As Decimal
        Get
            fldprsort = pvFields.fldprsort
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprsort = Value
        End Set
    End Property

    Public Property fldprloedatum() As Decimal
        Get
            fldprloedatum = pvFields.fldprloedatum
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprloedatum = Value
        End Set
    End Property

    ''' <summary>
    ''' Text properties such as this hold whatever length was set. Space padding to the file width
    ''' happens only when StructtoDB runs.
    ''' </summary>
    Public Property DeletionKey() As String
        Get
            DeletionKey = pvFields.DeletionKey
        End Get
        Set(ByVal Value As String)
            pvFields.DeletionKey = Value
        End Set
    End Property

    Public Property fldprloerenr() As Decimal
        Get
            fldprloerenr = pvFields.fldprloerenr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprloerenr = Value
        End Set
    End Property

    Public Property DeletionArticleNumber() As Decimal
        Get
            DeletionArticleNumber = pvFields.DeletionArticleNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.DeletionArticleNumber = Value
        End Set
    End Property

    Public Property fldprart() As Decimal
        Get
            fldprart = pvFields.fldprart
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprart = Value
        End Set
    End Property

    Public Property fldprdatum2() As Decimal
        Get
            fldprdatum2 = pvFields.fldprdatum2
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprdatum2 = Value
        End Set
    End Property

    Public Property fldprsort2() As Decimal
        Get
            fldprsort2 = pvFields.fldprsort2
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprsort2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Fifty chars in the file. A shorter value is padded with spaces on write and comes back
    ''' padded unless TrimStrings is on.
    ''' </summary>
    Public Property fldprguid() As String
        Get
            fldprguid = pvFields.fldprguid
        End Get
        Set(ByVal Value As String)
            pvFields.fldprguid = Value
        End Set
    End Property

    Public Property fldprsatzart() As Decimal
        Get
            fldprsatzart = pvFields.fldprsatzart
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprsatzart = Value
        End Set
    End Property

    Public Property ClockTime() As Decimal
        Get
            ClockTime = pvFields.ClockTime
        End Get
        Set(ByVal Value As Decimal)
            pvFields.ClockTime = Value
        End Set
    End Property

    Public Property fldprpassw() As Decimal
        Get
            fldprpassw = pvFields.fldprpassw
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprpassw = Value
        End Set
    End Property

    Public Property fldprloe() As Decimal
        Get
            fldprloe = pvFields.fldprloe
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprloe = Value
        End Set
    End Property

    Public Property SerialNumber() As Decimal
        Get
            SerialNumber = pvFields.SerialNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.SerialNumber = Value
        End Set
    End Property

    Public Property SequenceNumber() As Decimal
        Get
            SequenceNumber = pvFields.SequenceNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.SequenceNumber = Value
        End Set
    End Property

    Public Property fldprke() As String
        Get
            fldprke = pvFields.fldprke
        End Get
        Set(ByVal Value As String)
            pvFields.fldprke = Value
        End Set
    End Property

    Public Property fldprke2() As String
        Get
            fldprke2 = pvFields.fldprke2
        End Get
        Set(ByVal Value As String)
            pvFields.fldprke2 = Value
        End Set
    End Property

    Public Property fldpruebung() As Decimal
        Get
            fldpruebung = pvFields.fldpruebung
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldpruebung = Value
        End Set
    End Property

    ''' <summary>
    ''' This and fldprtinrvorumbuaufint are the only values written with two decimals. All other
    ''' Decimal properties are rounded to whole numbers by F0 when written.
    ''' </summary>
    Public Property fldprtinr() As Decimal
        Get
            fldprtinr = pvFields.fldprtinr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprtinr = Value
        End Set
    End Property

    Public Property fldprtinrvorumbuaufint() As Decimal
        Get
            fldprtinrvorumbuaufint = pvFields.fldprtinrvorumbuaufint
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprtinrvorumbuaufint = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a whole number of up to fifteen digits; a fraction set here is rounded away on
    ''' write.
    ''' </summary>
    Public Property fldprtinrvorkomma() As Decimal
        Get
            fldprtinrvorkomma = pvFields.fldprtinrvorkomma
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprtinrvorkomma = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a whole number of up to three digits, so a value like 0.45 is written as 0, while
    ''' 45 is written as 04 5C.
    ''' </summary>
    Public Property fldprtinrnachkomma() As Decimal
        Get
            fldprtinrnachkomma = pvFields.fldprtinrnachkomma
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprtinrnachkomma = Value
        End Set
    End Property

    Public Property fldprganr() As String
        Get
            fldprganr = pvFields.fldprganr
        End Get
        Set(ByVal Value As String)
            pvFields.fldprganr = Value
        End Set
    End Property

    Public Property fldprrenr() As Decimal
        Get
            fldprrenr = pvFields.fldprrenr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprrenr = Value
        End Set
    End Property

    Public Property InterestNumber() As Decimal
        Get
            InterestNumber = pvFields.InterestNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.InterestNumber = Value
        End Set
    End Property

    Public Property BookingCode() As Decimal
        Get
            BookingCode = pvFields.BookingCode
        End Get
        Set(ByVal Value As Decimal)
            pvFields.BookingCode = Value
        End Set
    End Property

    Public Property BmfJournalDate() As Decimal
        Get
            BmfJournalDate = pvFields.BmfJournalDate
        End Get
        Set(ByVal Value As Decimal)
            pvFields.BmfJournalDate = Value
        End Set
    End Property

    Public Property fldfiller() As String
        Get
            fldfiller = pvFields.fldfiller
        End Get
        Set(ByVal Value As String)
            pvFields.fldfiller = Value
        End Set
    End Property
#End Region


#Region "Struct <-> DB"
    ''' <summary>
    ''' Decodes one record from unmanaged memory. PtrToStructure copies the bytes into
    ''' pvFieldsIntern, then each packed field becomes a Decimal and each Char field a String,
    ''' stored through pvFields setters. Digits run from the high nibble of byte 0 onward, and the
    ''' low nibble of the last byte is the sign.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)

        ' Replaces the whole image, including new arrays sized by SizeConst, so nothing from an
        ' earlier record or from initi survives.
        pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)

        Dim l_bt As Integer
        Dim l_ii As Integer
        Dim l_x8 As Integer
        ' Each element starts a fresh builder. Insert(0, …) puts each digit in front of what is
        ' already there, so bytes are walked from last to first.
        Dim l_pvStBld As New System.Text.StringBuilder(4)
        '
        ' CHAR 8 Bit pure characters
        ' STR  8 Bit characters + Trailing Zero
        ' HIC 16 Bit high/low characters
        ' SDC 16 Bit high/low digits signed
        ' BIC Block filled with low/high characters
        ' SDT 16 Bit high/low digits signed + Trailing Zero
        ' BDT Block filled with low/high digits + Trailing Zero
        ' BDS Block filled with low/high digits Signed
        ' PDS Packed decimal digits signed (low)high (high)low
        ' BDB Block filled with low/high digits
        ' BFP Block for floating point allocated
        ' GFP garbage for later allocation for floating point
        '
        'char prdatum[4]; // Addall
        ' #### Element prdatum ####
        l_x8 = CType((pvFieldsIntern._dateBytes(3) And &HF0) / 16, Integer)
        ' The high nibble of the last byte is the lowest digit. Its low nibble is kept for the
        ' sign test below.
        l_pvStBld.Insert(0, l_x8)
        ' Bytes 2, 1 and 0 in turn, low nibble then high nibble, each pushed to the front. Bytes
        ' 01 23 45 6C build 6, then 456, then 23456, then 0123456.
        For l_ii = 2 To 4
            l_bt = pvFieldsIntern._dateBytes(4 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        ' Parsed with the current culture from digits only, so leading zeros fall away: 0123456
        ' becomes 123456.
        pvFields.fldprdatum = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._dateBytes(3) And &HF
        ' Only 13 (hex D) marks a negative value. 12, which StructtoDB writes for positives, and
        ' every other nibble leave it positive, so 01 23 45 6D reads as -123456.
        If l_x8 = 13 Then
            pvFields.fldprdatum = Decimal.Negate(pvFields.fldprdatum)
        End If
        ' #### End Element prdatum ####

        'char prsort[6]; // Addall
        ' #### Element prsort ####
        l_pvStBld = New System.Text.StringBuilder(6)
        ' Six-byte field: the sign and the lowest digit sit in byte 5.
        l_x8 = CType((pvFieldsIntern._sortKeyBytes(5) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Bytes 4 down to 0 add two digits each, giving eleven digits with the high nibble of byte
        ' 5.
        For l_ii = 2 To 6
            l_bt = pvFieldsIntern._sortKeyBytes(6 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        ' A stored 00 00 00 00 04 2C reads as 00000000042, that is 42.
        pvFields.fldprsort = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._sortKeyBytes(5) And &HF
        If l_x8 = 13 Then
            pvFields.fldprsort = Decimal.Negate(pvFields.fldprsort)
        End If
        ' #### End Element prsort ####

        'char prloedatum[4]; // Addall
        ' #### Element prloedatum ####
        l_pvStBld = New System.Text.StringBuilder(4)
        l_x8 = CType((pvFieldsIntern._deletionDateBytes(3) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Four bytes again, decoded exactly like prdatum into seven digits.
        For l_ii = 2 To 4
            l_bt = pvFieldsIntern._deletionDateBytes(4 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.fldprloedatum = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._deletionDateBytes(3) And &HF
        If l_x8 = 13 Then
            pvFields.fldprloedatum = Decimal.Negate(pvFields.fldprloedatum)
        End If
        ' #### End Element prloedatum ####

        'char prloeke[2];
        ' #### Element prloeke ####
        If pvTrimStrings Then
            ' Trim removes the space padding StructtoDB adds, but only when TrimStrings is on.
            ' Otherwise a key written as "A" reads back as "A" plus one space.
            pvFields.DeletionKey = (New String(pvFieldsIntern._deletionKeyChars)).Trim()
        Else
            pvFields.DeletionKey = (New String(pvFieldsIntern._deletionKeyChars))
        End If
        ' #### End Element prloeke ####

        'char prloerenr[6]; // Addall
        ' #### Element prloerenr ####
        l_pvStBld = New System.Text.StringBuilder(6)
        ' Six-byte field decoded into eleven digits.
        l_x8 = CType((pvFieldsIntern._deletionRecordNumberBytes(5) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        For l_ii = 2 To 6
            l_bt = pvFieldsIntern._deletionRecordNumberBytes(6 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.fldprloerenr = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._deletionRecordNumberBytes(5) And &HF
        If l_x8 = 13 Then
            pvFields.fldprloerenr = Decimal.Negate(pvFields.fldprloerenr)
        End If
        ' #### End Element prloerenr ####

        'char prloearnr[3]; // Addall
        ' #### Element prloearnr ####
        l_pvStBld = New System.Text.StringBuilder(3)
        l_x8 = CType((pvFieldsIntern._deletionArticleNumberBytes(2) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Three bytes: the loop covers bytes 1 and 0, giving five digits. Bytes 12 34 5C read as
        ' 12345.
        For l_ii = 2 To 3
            l_bt = pvFieldsIntern._deletionArticleNumberBytes(3 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.DeletionArticleNumber = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._deletionArticleNumberBytes(2) And &HF
        If l_x8 = 13 Then
            pvFields.DeletionArticleNumber = Decimal.Negate(pvFields.DeletionArticleNumber)
        End If
        ' #### End Element prloearnr ####

        'char prart[1]; // Addall
        ' #### Element prart ####
        l_pvStBld = New System.Text.StringBuilder(1)
        l_x8 = CType((pvFieldsIntern._recordTypeBytes(0) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' For a one-byte field the range 2 To 1 is empty, so the value is the single high-nibble
        ' digit. Byte 7C reads as 7 and 7D as -7.
        For l_ii = 2 To 1
            l_bt = pvFieldsIntern._recordTypeBytes(1 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        ' Parses a single digit character, so the result is always between -9 and 9.
        pvFields.fldprart = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._recordTypeBytes(0) And &HF
        If l_x8 = 13 Then
            pvFields.fldprart = Decimal.Negate(pvFields.fldprart)
        End If
        ' #### End Element prart ####

        'char prdatum2[4]; // Addall
        ' #### Element prdatum2 ####
        l_pvStBld = New System.Text.StringBuilder(4)
        ' Four-byte field, seven digits, same walk as the first date.
        l_x8 = CType((pvFieldsIntern._secondDateBytes(3) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        For l_ii = 2 To 4
            l_bt = pvFieldsIntern._secondDateBytes(4 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.fldprdatum2 = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._secondDateBytes(3) And &HF
        If l_x8 = 13 Then
            pvFields.fldprdatum2 = Decimal.Negate(pvFields.fldprdatum2)
        End If
        ' #### End Element prdatum2 ####

        'char prsort2[6]; // Addall
        ' #### Element prsort2 ####
        l_pvStBld = New System.Text.StringBuilder(6)
        l_x8 = CType((pvFieldsIntern._secondSortKeyBytes(5) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Six bytes, eleven digits, read like prsort.
        For l_ii = 2 To 6
            l_bt = pvFieldsIntern._secondSortKeyBytes(6 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.fldprsort2 = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._secondSortKeyBytes(5) And &HF
        If l_x8 = 13 Then
            pvFields.fldprsort2 = Decimal.Negate(pvFields.fldprsort2)
        End If
        ' #### End Element prsort2 ####

        'char prguid[50];NotNull
        ' #### Element prguid ####
        If pvTrimStrings Then
            ' Fifty chars come back as a fifty-char string unless TrimStrings is set.
            pvFields.fldprguid = (New String(pvFieldsIntern._guidChars)).Trim()
        Else
            pvFields.fldprguid = (New String(pvFieldsIntern._guidChars))
        End If
        ' #### End Element prguid ####

        'char prsatzart[2]; // Addall
        ' #### Element prsatzart ####
        l_pvStBld = New System.Text.StringBuilder(2)
        l_x8 = CType((pvFieldsIntern._recordKindBytes(1) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Two bytes: one pass over byte 0 gives three digits. Bytes 01 2C build 2, then 12, then
        ' 012, which parses to 12.
        For l_ii = 2 To 2
            l_bt = pvFieldsIntern._recordKindBytes(2 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.fldprsatzart = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._recordKindBytes(1) And &HF
        If l_x8 = 13 Then
            pvFields.fldprsatzart = Decimal.Negate(pvFields.fldprsatzart)
        End If
        ' #### End Element prsatzart ####

        'char pruhrz[3]; // Addall
        ' #### Element pruhrz ####
        l_pvStBld = New System.Text.StringBuilder(3)
        l_x8 = CType((pvFieldsIntern._clockBytes(2) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Three bytes: bytes 01 43 0C build 01430, so ClockTime becomes 1430.
        For l_ii = 2 To 3
            l_bt = pvFieldsIntern._clockBytes(3 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.ClockTime = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._clockBytes(2) And &HF
        If l_x8 = 13 Then
            pvFields.ClockTime = Decimal.Negate(pvFields.ClockTime)
        End If
        ' #### End Element pruhrz ####

        'char prpassw[1]; // Addall
        ' #### Element prpassw ####
        l_pvStBld = New System.Text.StringBuilder(1)
        ' Empty range again: only the high nibble of the single byte counts.
        l_x8 = CType((pvFieldsIntern._passwordBytes(0) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        For l_ii = 2 To 1
            l_bt = pvFieldsIntern._passwordBytes(1 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.fldprpassw = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._passwordBytes(0) And &HF
        If l_x8 = 13 Then
            pvFields.fldprpassw = Decimal.Negate(pvFields.fldprpassw)
        End If
        ' #### End Element prpassw ####

        'char prloe[1]; // Addall
        ' #### Element prloe ####
        l_pvStBld = New System.Text.StringBuilder(1)
        l_x8 = CType((pvFieldsIntern._deletedBytes(0) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        For l_ii = 2 To 1
            l_bt = pvFieldsIntern._deletedBytes(1 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.fldprloe = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._deletedBytes(0) And &HF
        If l_x8 = 13 Then
            pvFields.fldprloe = Decimal.Negate(pvFields.fldprloe)
        End If
        ' #### End Element prloe ####

        'char prwsnr[3]; // Addall
        ' #### Element prwsnr ####
        l_pvStBld = New System.Text.StringBuilder(3)
        l_x8 = CType((pvFieldsIntern._serialNumberBytes(2) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Three-byte field, five digits.
        For l_ii = 2 To 3
            l_bt = pvFieldsIntern._serialNumberBytes(3 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.SerialNumber = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._serialNumberBytes(2) And &HF
        If l_x8 = 13 Then
            pvFields.SerialNumber = Decimal.Negate(pvFields.SerialNumber)
        End If
        ' #### End Element prwsnr ####

        'char prlfnr[5]; // Addall
        ' #### Element prlfnr ####
        l_pvStBld = New System.Text.StringBuilder(5)
        l_x8 = CType((pvFieldsIntern._sequenceNumberBytes(4) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Five bytes: four passes plus the first high nibble give nine digits.
        For l_ii = 2 To 5
            l_bt = pvFieldsIntern._sequenceNumberBytes(5 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.SequenceNumber = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._sequenceNumberBytes(4) And &HF
        If l_x8 = 13 Then
            pvFields.SequenceNumber = Decimal.Negate(pvFields.SequenceNumber)
        End If
        ' #### End Element prlfnr ####

        'char prke[3];NotNull
        ' #### Element prke ####
        If pvTrimStrings Then
            ' Three chars, trimmed under the same flag as the other text fields.
            pvFields.fldprke = (New String(pvFieldsIntern._keyChars)).Trim()
        Else
            pvFields.fldprke = (New String(pvFieldsIntern._keyChars))
        End If
        ' #### End Element prke ####

        'char prke2[3];NotNull
        ' #### Element prke2 ####
        If pvTrimStrings Then
            ' Same trimming rule for the second three-char key.
            pvFields.fldprke2 = (New String(pvFieldsIntern._key2Chars)).Trim()
        Else
            pvFields.fldprke2 = (New String(pvFieldsIntern._key2Chars))
        End If
        ' #### End Element prke2 ####

        'char pruebung[1]; // Addall
        ' #### Element pruebung ####
        l_pvStBld = New System.Text.StringBuilder(1)
        l_x8 = CType((pvFieldsIntern._exerciseBytes(0) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Single-digit field; the loop body never runs.
        For l_ii = 2 To 1
            l_bt = pvFieldsIntern._exerciseBytes(1 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.fldpruebung = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._exerciseBytes(0) And &HF
        If l_x8 = 13 Then
            pvFields.fldpruebung = Decimal.Negate(pvFields.fldpruebung)
        End If
        ' #### End Element pruebung ####

        'char prtinr[9]; // Addall
        ' #### Element prtinr ####
        l_pvStBld = New System.Text.StringBuilder(9)
        l_x8 = CType((pvFieldsIntern._amountBytes(8) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Nine bytes give seventeen digits before the separator is added.
        For l_ii = 2 To 9
            l_bt = pvFieldsIntern._amountBytes(9 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        ' Inserting the culture's decimal separator at index 15 leaves two digits after it. The
        ' text 00000000000012345 becomes 000000000000123.45 and parses to 123.45 under the same
        ' culture.
        pvFields.fldprtinr = Decimal.Parse(l_pvStBld.Insert(15, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        l_x8 = pvFieldsIntern._amountBytes(8) And &HF
        If l_x8 = 13 Then
            pvFields.fldprtinr = Decimal.Negate(pvFields.fldprtinr)
        End If
        ' #### End Element prtinr ####

        'char prtinrvorumbuaufint[9]; // Addall
        ' #### Element prtinrvorumbuaufint ####
        l_pvStBld = New System.Text.StringBuilder(9)
        l_x8 = CType((pvFieldsIntern._amountBeforeRoundingBytes(8) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        For l_ii = 2 To 9
            l_bt = pvFieldsIntern._amountBeforeRoundingBytes(9 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        ' Same two-decimal reading as fldprtinr, for the second nine-byte amount.
        pvFields.fldprtinrvorumbuaufint = Decimal.Parse(l_pvStBld.Insert(15, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        l_x8 = pvFieldsIntern._amountBeforeRoundingBytes(8) And &HF
        If l_x8 = 13 Then
            pvFields.fldprtinrvorumbuaufint = Decimal.Negate(pvFields.fldprtinrvorumbuaufint)
        End If
        ' #### End Element prtinrvorumbuaufint ####

        'char prtinrvorkomma[8]; // Addall
        ' #### Element prtinrvorkomma ####
        l_pvStBld = New System.Text.StringBuilder(8)
        l_x8 = CType((pvFieldsIntern._amountIntegerBytes(7) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Eight bytes give fifteen digits.
        For l_ii = 2 To 8
            l_bt = pvFieldsIntern._amountIntegerBytes(8 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        ' No separator is inserted here, so the value is a whole number.
        pvFields.fldprtinrvorkomma = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._amountIntegerBytes(7) And &HF
        If l_x8 = 13 Then
            pvFields.fldprtinrvorkomma = Decimal.Negate(pvFields.fldprtinrvorkomma)
        End If
        ' #### End Element prtinrvorkomma ####

        'char prtinrnachkomma[2]; // Addall
        ' #### Element prtinrnachkomma ####
        l_pvStBld = New System.Text.StringBuilder(2)
        l_x8 = CType((pvFieldsIntern._amountFractionBytes(1) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Two bytes, three digits. A stored 04 5C reads as 045, that is 45.
        For l_ii = 2 To 2
            l_bt = pvFieldsIntern._amountFractionBytes(2 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        ' Parsed as a whole number like every field except the two nine-byte amounts.
        pvFields.fldprtinrnachkomma = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._amountFractionBytes(1) And &HF
        If l_x8 = 13 Then
            pvFields.fldprtinrnachkomma = Decimal.Negate(pvFields.fldprtinrnachkomma)
        End If
        ' #### End Element prtinrnachkomma ####

        'char prganr[20];NotNull
        ' #### Element prganr ####
        If pvTrimStrings Then
            ' Twenty chars, trimmed only when TrimStrings is on.
            pvFields.fldprganr = (New String(pvFieldsIntern._accountChars)).Trim()
        Else
            pvFields.fldprganr = (New String(pvFieldsIntern._accountChars))
        End If
        ' #### End Element prganr ####

        'char prrenr[6]; // Addall
        ' #### Element prrenr ####
        l_pvStBld = New System.Text.StringBuilder(6)
        l_x8 = CType((pvFieldsIntern._invoiceBytes(5) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Six bytes, eleven digits.
        For l_ii = 2 To 6
            l_bt = pvFieldsIntern._invoiceBytes(6 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.fldprrenr = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._invoiceBytes(5) And &HF
        If l_x8 = 13 Then
            pvFields.fldprrenr = Decimal.Negate(pvFields.fldprrenr)
        End If
        ' #### End Element prrenr ####

        'char przinr[4]; // Addall
        ' #### Element przinr ####
        l_pvStBld = New System.Text.StringBuilder(4)
        l_x8 = CType((pvFieldsIntern._interestBytes(3) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Four bytes, seven digits.
        For l_ii = 2 To 4
            l_bt = pvFieldsIntern._interestBytes(4 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.InterestNumber = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._interestBytes(3) And &HF
        If l_x8 = 13 Then
            pvFields.InterestNumber = Decimal.Negate(pvFields.InterestNumber)
        End If
        ' #### End Element przinr ####

        'char prbukz[1]; // Addall
        ' #### Element prbukz ####
        l_pvStBld = New System.Text.StringBuilder(1)
        l_x8 = CType((pvFieldsIntern._bookingBytes(0) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Single-digit field; the loop range is empty.
        For l_ii = 2 To 1
            l_bt = pvFieldsIntern._bookingBytes(1 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.BookingCode = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._bookingBytes(0) And &HF
        If l_x8 = 13 Then
            pvFields.BookingCode = Decimal.Negate(pvFields.BookingCode)
        End If
        ' #### End Element prbukz ####

        'char prbisdatumbmfjournal[4]; // Addall
        ' #### Element prbisdatumbmfjournal ####
        l_pvStBld = New System.Text.StringBuilder(4)
        l_x8 = CType((pvFieldsIntern._bmfDateBytes(3) And &HF0) / 16, Integer)
        l_pvStBld.Insert(0, l_x8)
        ' Four bytes, seven digits.
        For l_ii = 2 To 4
            l_bt = pvFieldsIntern._bmfDateBytes(4 - l_ii)
            l_x8 = l_bt And &HF
            l_pvStBld.Insert(0, l_x8)
            l_x8 = CType((l_bt And &HF0) / 16, Integer)
            l_pvStBld.Insert(0, l_x8)
        Next
        pvFields.BmfJournalDate = Decimal.Parse(l_pvStBld.ToString())
        l_x8 = pvFieldsIntern._bmfDateBytes(3) And &HF
        If l_x8 = 13 Then
            pvFields.BmfJournalDate = Decimal.Negate(pvFields.BmfJournalDate)
        End If
        ' #### End Element prbisdatumbmfjournal ####

        'char filler[4];NotNull
        ' #### Element fldfiller ####
        If pvTrimStrings Then
            ' Last text field, four chars wide.
            pvFields.fldfiller = (New String(pvFieldsIntern._fillerChars)).Trim()
        Else
            pvFields.fldfiller = (New String(pvFieldsIntern._fillerChars))
        End If
        ' #### End Element fldfiller ####
    End Sub

    ''' <summary>
    ''' Encodes pvFields into pvFieldsIntern and copies the image to pPtr2, which must point to at
    ''' least 195 bytes. Each numeric field is formatted, its sign taken from a leading minus, and
    ''' its non-digits removed. It is then packed from the right: the last byte gets the last digit
    ''' high and the sign low, earlier bytes get digit pairs, and bytes left over on the left are
    ''' zeroed. Text fields are space-padded to their width.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)

        Dim l_Str As String
        Dim l_ii As Integer
        Dim l_Pos, l_n1, l_n2, l_s1 As Int32

        ' F0 rounds to a whole number in the current culture, so 12.6 is written as 13 and any
        ' fraction is lost.
        l_Str = pvFields.fldprdatum.ToString("F0")
        ' Sign nibble: 13 for a leading minus, otherwise 12. DBtoStruct treats only 13 as
        ' negative.
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        ' Walking backwards keeps the indexes of unvisited characters valid while Remove shortens
        ' the string. This drops the minus sign, so only digits remain.
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Index of the byte just before the sign byte, the field length minus 2. Each field sets
        ' its own start.
        l_Pos = 2
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        ' Last byte: the last digit goes in the high nibble and the sign in the low nibble. For
        ' 123456 that is 6*16+12 = 108, hex 6C.
        pvFieldsIntern._dateBytes(3) = CByte(l_s1 + l_n1 * 16)
        ' Pairs are taken from the right: the digit at l_ii goes low and the one before it high.
        ' For 123456 this writes 45 into byte 2 and 23 into byte 1.
        For l_ii = l_Str.Length - 2 To 1 Step -2
            ' Tested before the write, so the loop stops once byte 0 has received a pair.
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._dateBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        ' After the loop, l_ii is 0 only when one digit is left in front, like the leading 1 of
        ' 123456, which goes alone into byte 0 as 01. For 12345, l_ii ends at -1 and nothing is
        ' written here.
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._dateBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        ' Zero-fills the bytes left of the digits, so 12345 becomes 00 12 34 5C. With more digits
        ' than the field holds, l_Pos is already -1 and the extra leading digits are not stored:
        ' 12345678 here keeps 2345678.
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._dateBytes(l_Pos) = 0
        Next


        ' Six-byte sort field, packed by the same steps.
        l_Str = pvFields.fldprsort.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' l_Pos starts at 4 for six bytes, so up to eleven digits fit.
        l_Pos = 4
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        ' A value of 42 ends as 00 00 00 00 04 2C: 2C here, 04 from the leftover step, zeros from
        ' the fill.
        pvFieldsIntern._sortKeyBytes(5) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._sortKeyBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._sortKeyBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._sortKeyBytes(l_Pos) = 0
        Next


        ' Four-byte date field, packed like prdatum.
        l_Str = pvFields.fldprloedatum.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Start at byte 2 of four; seven digits fit.
        l_Pos = 2
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._deletionDateBytes(3) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._deletionDateBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._deletionDateBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._deletionDateBytes(l_Pos) = 0
        Next


        ' PadRight fills with spaces to two chars. A longer value keeps its full length, since
        ' PadRight never shortens.
        pvFieldsIntern._deletionKeyChars = pvFields.DeletionKey.PadRight(2).ToCharArray

        ' Six-byte field, eleven digits.
        l_Str = pvFields.fldprloerenr.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' -305 gives sign 13, digits 305 and bytes 00 00 00 00 30 5D.
        l_Pos = 4
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._deletionRecordNumberBytes(5) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._deletionRecordNumberBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._deletionRecordNumberBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._deletionRecordNumberBytes(l_Pos) = 0
        Next


        ' Three-byte field, five digits.
        l_Str = pvFields.DeletionArticleNumber.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Start at byte 1 of three: 12345 fills it as 12 34 5C with no zero bytes left over.
        l_Pos = 1
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._deletionArticleNumberBytes(2) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._deletionArticleNumberBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._deletionArticleNumberBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._deletionArticleNumberBytes(l_Pos) = 0
        Next


        ' One-byte field.
        l_Str = pvFields.fldprart.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' l_Pos starts at -1, so the pair loop exits at once and the leftover and zero-fill steps
        ' do nothing; only the last digit is kept. 7 becomes 7C, and 12 also becomes 2C.
        l_Pos = 0 - 1
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._recordTypeBytes(0) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._recordTypeBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._recordTypeBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._recordTypeBytes(l_Pos) = 0
        Next


        ' Four-byte second date, seven digits.
        l_Str = pvFields.fldprdatum2.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Same start index as the other four-byte fields.
        l_Pos = 2
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._secondDateBytes(3) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._secondDateBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._secondDateBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._secondDateBytes(l_Pos) = 0
        Next


        ' Six-byte second sort key, eleven digits.
        l_Str = pvFields.fldprsort2.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Start at byte 4 of six, as for prsort.
        l_Pos = 4
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._secondSortKeyBytes(5) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._secondSortKeyBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._secondSortKeyBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._secondSortKeyBytes(l_Pos) = 0
        Next


        ' Text fields need no packing: the nullable byte is cleared and the string padded to 50
        ' chars.
        pvFieldsIntern.z_036_prguid_nullable = 0
        pvFieldsIntern._guidChars = pvFields.fldprguid.PadRight(50).ToCharArray

        ' From here on each numeric field starts by clearing its nullable byte.
        pvFieldsIntern.z_087_prsatzart_nullable = 0
        l_Str = pvFields.fldprsatzart.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Two-byte field: byte 1 takes the last digit and the sign, byte 0 the two digits before
        ' it. 12 becomes 01 2C, and 1234 keeps only 234 as 23 4C.
        l_Pos = 0
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._recordKindBytes(1) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._recordKindBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._recordKindBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._recordKindBytes(l_Pos) = 0
        Next

        ' Three-byte field, five digits.
        pvFieldsIntern.z_090_pruhrz_nullable = 0
        l_Str = pvFields.ClockTime.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' For 1430 the last byte is 0C, the pair loop writes 43 into byte 1 and the leftover 1
        ' goes into byte 0 as 01.
        l_Pos = 1
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._clockBytes(2) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._clockBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._clockBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._clockBytes(l_Pos) = 0
        Next

        ' One-byte field, same single-digit rule as fldprart.
        pvFieldsIntern.z_094_prpassw_nullable = 0
        l_Str = pvFields.fldprpassw.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' l_Pos of -1 again, so only the sign byte is written.
        l_Pos = 0 - 1
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._passwordBytes(0) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._passwordBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._passwordBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._passwordBytes(l_Pos) = 0
        Next

        ' One-byte field.
        pvFieldsIntern.z_096_prloe_nullable = 0
        l_Str = pvFields.fldprloe.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Only the last digit and the sign survive.
        l_Pos = 0 - 1
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._deletedBytes(0) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._deletedBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._deletedBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._deletedBytes(l_Pos) = 0
        Next

        ' Three-byte field.
        pvFieldsIntern.z_098_prwsnr_nullable = 0
        l_Str = pvFields.SerialNumber.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Start at byte 1 of three; five digits fit.
        l_Pos = 1
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._serialNumberBytes(2) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._serialNumberBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._serialNumberBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._serialNumberBytes(l_Pos) = 0
        Next

        ' Five-byte field.
        pvFieldsIntern.z_102_prlfnr_nullable = 0
        l_Str = pvFields.SequenceNumber.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Start at byte 3 of five; nine digits fit, and a tenth would be dropped.
        l_Pos = 3
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._sequenceNumberBytes(4) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._sequenceNumberBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._sequenceNumberBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._sequenceNumberBytes(l_Pos) = 0
        Next


        ' Three-char key, cleared nullable byte then space padding.
        pvFieldsIntern.z_108_prke_nullable = 0
        pvFieldsIntern._keyChars = pvFields.fldprke.PadRight(3).ToCharArray

        ' Same for the second three-char key.
        pvFieldsIntern.z_112_prke2_nullable = 0
        pvFieldsIntern._key2Chars = pvFields.fldprke2.PadRight(3).ToCharArray

        ' One-byte field.
        pvFieldsIntern.z_116_pruebung_nullable = 0
        l_Str = pvFields.fldpruebung.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Single digit kept, as in the other one-byte fields.
        l_Pos = 0 - 1
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._exerciseBytes(0) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._exerciseBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._exerciseBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._exerciseBytes(l_Pos) = 0
        Next


        ' Nine-byte amount field.
        pvFieldsIntern.z_118_prtinr_nullable = 0
        ' F2 keeps exactly two decimals, rounding any further ones, so after the separator is
        ' stripped the last two digits are hundredths. 123.4 formats as 123.40 and strips to
        ' 12340.
        l_Str = pvFields.fldprtinr.ToString("F2")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Start at byte 7 of nine: up to seventeen digits, fifteen before the separator and two
        ' after. 12340 packs as six zero bytes then 12 34 0C.
        l_Pos = 7
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._amountBytes(8) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._amountBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._amountBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._amountBytes(l_Pos) = 0
        Next


        ' Second nine-byte amount.
        pvFieldsIntern.z_128_prtinrvorumbuaufint_nullable = 0
        ' Same F2 formatting, so DBtoStruct's separator at index 15 restores the value.
        l_Str = pvFields.fldprtinrvorumbuaufint.ToString("F2")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        l_Pos = 7
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._amountBeforeRoundingBytes(8) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._amountBeforeRoundingBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._amountBeforeRoundingBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._amountBeforeRoundingBytes(l_Pos) = 0
        Next


        ' Eight-byte field written as a whole number.
        pvFieldsIntern.z_138_prtinrvorkomma_nullable = 0
        l_Str = pvFields.fldprtinrvorkomma.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Start at byte 6 of eight; fifteen digits fit.
        l_Pos = 6
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._amountIntegerBytes(7) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._amountIntegerBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._amountIntegerBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._amountIntegerBytes(l_Pos) = 0
        Next


        ' Two-byte field.
        pvFieldsIntern.z_147_prtinrnachkomma_nullable = 0
        ' F0 again: 0.45 would be written as 0, while 45 goes in as 04 5C.
        l_Str = pvFields.fldprtinrnachkomma.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Start at byte 0 of two, the same as fldprsatzart.
        l_Pos = 0
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._amountFractionBytes(1) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._amountFractionBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._amountFractionBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._amountFractionBytes(l_Pos) = 0
        Next

        ' Twenty-char text field.
        pvFieldsIntern.z_150_prganr_nullable = 0
        pvFieldsIntern._accountChars = pvFields.fldprganr.PadRight(20).ToCharArray

        ' Six-byte field.
        pvFieldsIntern.z_171_prrenr_nullable = 0
        l_Str = pvFields.fldprrenr.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Start at byte 4 of six; eleven digits fit.
        l_Pos = 4
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._invoiceBytes(5) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._invoiceBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._invoiceBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._invoiceBytes(l_Pos) = 0
        Next


        ' Four-byte field.
        pvFieldsIntern.z_178_przinr_nullable = 0
        l_Str = pvFields.InterestNumber.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Start at byte 2 of four; seven digits fit.
        l_Pos = 2
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._interestBytes(3) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._interestBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._interestBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._interestBytes(l_Pos) = 0
        Next

        ' One-byte field.
        pvFieldsIntern.z_183_prbukz_nullable = 0
        l_Str = pvFields.BookingCode.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Single digit only, as with the other one-byte fields.
        l_Pos = 0 - 1
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._bookingBytes(0) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._bookingBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._bookingBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._bookingBytes(l_Pos) = 0
        Next


        ' Four-byte field.
        pvFieldsIntern.z_185_prbisdatumbmfjournal_nullable = 0
        l_Str = pvFields.BmfJournalDate.ToString("F0")
        If l_Str.Chars(0) = "-" Then
            l_s1 = 13
        Else
            l_s1 = 12
        End If
        For l_ii = l_Str.Length - 1 To 0 Step -1
            If Not (Translate.Cmmn_IsDigit(l_Str.Chars(l_ii))) Then
                l_Str = l_Str.Remove(l_ii, 1)
            End If
        Next
        ' Same start and capacity as the other four-byte fields.
        l_Pos = 2
        l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_Str.Length - 1))
        pvFieldsIntern._bmfDateBytes(3) = CByte(l_s1 + l_n1 * 16)
        For l_ii = l_Str.Length - 2 To 1 Step -2
            If 0 > l_Pos Then
                Exit For
            End If
            l_n2 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii))
            l_n1 = Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii - 1))
            pvFieldsIntern._bmfDateBytes(l_Pos) = CByte(l_n2 + l_n1 * 16)
            l_Pos = l_Pos - 1
        Next
        If l_ii >= 0 AndAlso l_Pos >= 0 Then
            pvFieldsIntern._bmfDateBytes(l_Pos) = CByte(Translate.Cmmn_ChrToInt(l_Str.Chars(l_ii)))
            l_Pos = l_Pos - 1
        End If
        For l_Pos = l_Pos To 0 Step -1
            pvFieldsIntern._bmfDateBytes(l_Pos) = 0
        Next

        ' Last field, four chars wide.
        pvFieldsIntern.z_190_filler_nullable = 0
        pvFieldsIntern._fillerChars = pvFields.fldfiller.PadRight(4).ToCharArray

        ' Writes the whole 195-byte image into the caller's buffer. Every caller allocates exactly
        ' 195 bytes for it.
        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)

    End Sub
#End Region

#Region " BTR-Function Class "

#Region " Enums & Types "
    ''' <summary>
    ''' Sent in the key-number slot of the open call, since btrOpen casts Mode to Short. Normal is 0
    ''' and the others are negative.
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
    ''' Key numbers for the keyed calls. NoCurrencyChange (-1) is the only negative value, and the
    ''' insert and update methods skip KBtoVar for it through their Key_nr &gt;= 0 test.
    ''' </summary>
    Public Enum KeyName As Integer
        Index1 = 1
        Index2 = 2
        Index0 = 0
        NoCurrencyChange = -1
    End Enum


    ''' <summary>
    ''' Added to the operation code of reads and steps. With Single_Wait_Record_Lock, btrGetEqual's
    ''' 5 becomes 105 and btrStepNext's 24 becomes 124; NoRecordLock leaves the code unchanged.
    ''' </summary>
    Public Enum RecordLocks As Integer
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum


    ''' <summary>
    ''' Passed to btrUnlock in the key-number slot.
    ''' </summary>
    Public Enum Unlock As Integer
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum

#End Region

#Region "Functions"

#Region "Open"
    ''' <summary>
    ''' Opens the file at DataPath with operation 0, through BTRCALLID so the call carries ClientId.
    ''' The owner name goes in the data-buffer slot and the path in the key-buffer slot, both as
    ''' zero-terminated default-encoding bytes. Mode goes in the key-number slot.
    ''' </summary>
    Public Overridable Function btrOpen( _
    ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Short

        ' Translate.Cmmn_GetChar(32) appends one character to the path before encoding.
        Dim l_str As String = pvDataPath & Translate.Cmmn_GetChar(32)
        Dim l_bf As IntPtr
        ' Encoded length of the combined text plus one. A text of 32,767 bytes or more overflows
        ' the Short conversion and throws.
        Dim l_s3 As Short = CType(System.Text.Encoding.Default.GetByteCount(l_str) + 1, Short)
        Dim l_Owner As IntPtr

        Dim l_s4 As Short
        l_bf = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s3)

        ' An empty or whitespace-only owner sends a null data buffer of length 0. Otherwise the
        ' untrimmed name is sent.
        If pvOwnerName.Trim.Length = 0 Then
            l_s4 = 0
            l_Owner = IntPtr.Zero
        Else
            ' Counts characters; the extra byte holds the zero written by Cmmn_WriteByte at index
            ' l_s4 - 1.
            l_s4 = CType(pvOwnerName.Length + 1, Int16)
            l_Owner = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s4)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, l_Owner, l_s4 - 1)
            Translate.Cmmn_WriteByte(l_Owner, l_s4 - 1, 0)
        End If

        ' Copies l_s3 - 1 bytes, the whole encoded text, then writes a zero at l_s3 - 2, the last
        ' copied byte. For an 11-byte encoding l_s3 is 12, bytes 0 to 10 are copied and offset 10
        ' becomes the terminator.
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(l_str), 0, l_bf, l_s3 - 1)
        Translate.Cmmn_WriteByte(l_bf, l_s3 - 2, 0)

        ' 255 is passed as the key length, and Mode travels in the key-number slot.
        btrOpen = lybtrcom.Func.BTRCALLID(0, pvPB, l_Owner, l_s4, l_bf, 255, CType(Mode, Short), ClientId)
        ' The owner buffer is freed only when it was allocated, which is exactly when l_s4 > 0.
        If l_s4 > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(l_Owner)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf)

    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short

        Dim l_str As String = pvDataPath & Translate.Cmmn_GetChar(32)
        Dim l_bf As IntPtr
        Dim l_s3 As Short = CType(System.Text.Encoding.Default.GetByteCount(l_str) + 1, Short)
        Dim l_Owner As IntPtr

        Dim l_s4 As Short
        l_bf = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s3)

        If pvOwnerName.Trim.Length = 0 Then
            l_s4 = 0
            l_Owner = IntPtr.Zero
        Else
            l_s4 = CType(pvOwnerName.Length + 1, Int16)
            l_Owner = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s4)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, l_Owner, l_s4 - 1)
            Translate.Cmmn_WriteByte(l_Owner, l_s4 - 1, 0)
        End If

        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(l_str), 0, l_bf, l_s3 - 1)
        Translate.Cmmn_WriteByte(l_bf, l_s3 - 2, 0)

        btrOpen = lybtrcom.Func.BTRCALL(0, pvPB, l_Owner, l_s4, l_bf, 255, CType(Mode, Short))
        If l_s4 > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(l_Owner)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf)

    End Function

#End Region

#Region "Close"
    ''' <summary>
    ''' Operation 1 with no data or key buffer; only pvPB identifies the file.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Short
        btrClose = lybtrcom.Func.BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same close without a client id.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        btrClose = lybtrcom.Func.BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

#End Region

#Region "Insert"
    ''' <summary>
    ''' Writes pvFields as a new record. StructtoDB fills a 195-byte buffer, operation 2 runs with
    ''' it and a pbKBL-byte key buffer, and on status 0 KBtoVar receives the key buffer for Key_nr.
    ''' Try/Finally frees both buffers even if StructtoDB or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert( _
    ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        ' 195 matches Size in FieldsClass_priv, the amount StructtoDB writes.
        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            ' Runs inside Try, so a throw here still frees both buffers. For example, a Nothing
            ' text property fails at PadRight.
            StructtoDB(l_bf1)

            l_s2 = lybtrcom.Func.BTRCALLID(2, pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

            ' Skips KBtoVar for NoCurrencyChange (-1), the one negative KeyName.
            If Key_nr >= 0 Then
                If l_s2 = 0 Then KBtoVar(l_bf2, CShort(Key_nr))
            End If

        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)
        End Try

        btrInsert = l_s2
    End Function

    ''' <summary>
    ''' Same insert through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(l_bf1)

            l_s2 = lybtrcom.Func.BTRCALL(2, pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))
            If Key_nr >= 0 Then
                If l_s2 = 0 Then KBtoVar(l_bf2, CShort(Key_nr))
            End If

        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)
        End Try

        btrInsert = l_s2
    End Function

#End Region

#Region "Update"
    ''' <summary>
    ''' Operation 3 with the same buffer handling as btrInsert. Only pvPB and the new record image
    ''' are sent, with no position or search key.
    ''' </summary>
    Public Overridable Function btrUpdate( _
    ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short
        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(l_bf1)

            l_s2 = lybtrcom.Func.BTRCALLID(3, pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)
            If Key_nr >= 0 Then
                If l_s2 = 0 Then KBtoVar(l_bf2, CShort(Key_nr))
            End If

        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)
        End Try

        btrUpdate = l_s2
    End Function

    ''' <summary>
    ''' Same update through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        Try
            StructtoDB(l_bf1)

            l_s2 = lybtrcom.Func.BTRCALL(3, pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))
            If Key_nr >= 0 Then
                If l_s2 = 0 Then KBtoVar(l_bf2, CShort(Key_nr))
            End If

        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)
        End Try

        btrUpdate = l_s2
    End Function

#End Region

#Region "Delete"
    ''' <summary>
    ''' Operation 4 with no buffers, so only pvPB tells which record is meant.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Short
        btrDelete = lybtrcom.Func.BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same delete through BTRCALL.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        btrDelete = lybtrcom.Func.BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

#End Region

#Region "GetEqual"
    ''' <summary>
    ''' Forwards with NoRecordLock (0), so the operation code stays 5.
    ''' </summary>
    Public Overridable Function btrGetEqual( _
    ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked form through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual( _
    ByVal Key_nr As KeyName) As Short
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Looks up a record by key. VartoKB writes the key buffer for Key_nr, the call runs as 5 plus
    ''' Lock_Bias, and on status 0 the record goes into pvFields and the key buffer to KBtoVar. On
    ''' any other status pvFields is left as it was.
    ''' </summary>
    Public Overridable Function btrGetEqual( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' Fills the freshly allocated key buffer before the call, since AllocHGlobal memory starts
        ' with unspecified contents.
        VartoKB(l_bf2, CShort(Key_nr))

        ' The lock bias is added to 5: NoRecordLock gives 5 and Single_No_Wait_Record_Lock gives
        ' 205.
        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 5, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        ' Decodes only on status 0. Any other status leaves pvFields and the key values unchanged.
        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetEqual = l_s2
    End Function

    ''' <summary>
    ''' Same lookup through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual( _
    ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 5, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetEqual = l_s2
    End Function

#End Region

#Region "GetNext"
    ''' <summary>
    ''' Same flow as btrGetEqual with operation 6 plus Lock_Bias. The key buffer is rebuilt by
    ''' VartoKB on every call rather than carried over from the previous one.
    ''' </summary>
    Public Overridable Function btrGetNext( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 6, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetNext = l_s2
    End Function

    ''' <summary>
    ''' Same step through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 6, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetNext = l_s2
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 6.
    ''' </summary>
    Public Overridable Function btrGetNext( _
    ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetNext( _
    ByVal Key_nr As KeyName) As Short
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across calls. When KeyBuffer is IntPtr.Zero, a new
    ''' pbKBL-byte buffer is allocated, filled by VartoKB and handed back through the ByRef
    ''' argument; later calls send it as is. It is never freed here, so it belongs to the caller.
    ''' KBtoVar is not called, so KeysStruct is not updated from it.
    ''' </summary>
    Public Overridable Function btrGetNext( _
    ByVal Key_nr As KeyName, _
    ByRef KeyBuffer As IntPtr, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        ' Both branches make the same call; only the first, allocating call also runs VartoKB.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            ' The new pointer reaches the caller through ByRef and must be released there.
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))

            l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 6, Short), pvPB, l_bf1, l_s1, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)
        Else
            l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 6, Short), pvPB, l_bf1, l_s1, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetNext = l_s2
    End Function

    ''' <summary>
    ''' Same caller-owned key buffer handling through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext( _
    ByVal Key_nr As KeyName, _
    ByRef KeyBuffer As IntPtr, _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))

            l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 6, Short), pvPB, l_bf1, l_s1, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)
        Else
            l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 6, Short), pvPB, l_bf1, l_s1, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetNext = l_s2
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, keeping the caller's key buffer.
    ''' </summary>
    Public Overridable Function btrGetNext( _
    ByVal Key_nr As KeyName, _
    ByRef KeyBuffer As IntPtr, _
    ByVal ClientId() As Byte) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    ''' <summary>
    ''' Unlocked form through BTRCALL with the caller's key buffer.
    ''' </summary>
    Public Overridable Function btrGetNext( _
    ByVal Key_nr As KeyName, _
    ByRef KeyBuffer As IntPtr) As Short
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

#End Region

#Region "GetPrevious"
    ''' <summary>
    ''' Operation 7 plus Lock_Bias, with the same buffer and decode steps as btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 7, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetPrevious = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 7, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetPrevious = l_s2

    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 7.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
    ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious( _
    ByVal Key_nr As KeyName) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Caller-owned key buffer form of operation 7, with the same allocation and ownership rules as
    ''' the matching btrGetNext.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
    ByVal Key_nr As KeyName, _
    ByRef KeyBuffer As IntPtr, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))

            l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 7, Short), pvPB, l_bf1, l_s1, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)
        Else
            l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 7, Short), pvPB, l_bf1, l_s1, KeyBuffer, pbKBL, CType(Key_nr, Short), ClientId)
            If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetPrevious = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
    ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))

            l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 7, Short), pvPB, l_bf1, l_s1, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)
        Else
            l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 7, Short), pvPB, l_bf1, l_s1, KeyBuffer, pbKBL, CType(Key_nr, Short))
            If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetPrevious = l_s2
    End Function

    ''' <summary>
    ''' Forwards with NoRecordLock and the caller's key buffer.
    ''' </summary>
    Public Overridable Function btrGetPrevious( _
    ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetPrevious( _
    ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

#End Region

#Region "GetGreater"
    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 8.
    ''' </summary>
    Public Overridable Function btrGetGreater( _
    ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreater( _
    ByVal Key_nr As KeyName) As Short
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 8 plus Lock_Bias. VartoKB supplies the search value, and a match updates pvFields
    ''' and goes to KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetGreater( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 8, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetGreater = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater( _
    ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 8, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetGreater = l_s2
    End Function

#End Region

#Region "GetGreaterThanOrEqual"
    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 9.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual( _
    ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetGreaterThanOrEqual( _
    ByVal Key_nr As KeyName) As Short
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 9 plus Lock_Bias, built like btrGetGreater.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 9, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetGreaterThanOrEqual = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 9, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetGreaterThanOrEqual = l_s2
    End Function

#End Region

#Region "GetLessThan"
    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 10.
    ''' </summary>
    Public Overridable Function btrGetLessThan( _
    ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThan( _
    ByVal Key_nr As KeyName) As Short
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 10 plus Lock_Bias, built like the other key searches.
    ''' </summary>
    Public Overridable Function btrGetLessThan( _
    ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 10, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetLessThan = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan( _
    ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 10, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetLessThan = l_s2
    End Function

#End Region

#Region "GetLessThanOrEqual"
    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 11.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual( _
    ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLessThanOrEqual( _
    ByVal Key_nr As KeyName) As Short
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 11 plus Lock_Bias, built like the other key searches.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 11, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetLessThanOrEqual = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 11, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetLessThanOrEqual = l_s2
    End Function

#End Region

#Region "GetFirst"
    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 12.
    ''' </summary>
    Public Overridable Function btrGetFirst( _
    ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetFirst( _
    ByVal Key_nr As KeyName) As Short
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 12 plus Lock_Bias. Unlike the searches above, VartoKB is not called, so the key
    ''' buffer goes out unset and only what comes back reaches KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetFirst( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 12, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetFirst = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetFirst( _
    ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 12, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetFirst = l_s2
    End Function

#End Region

#Region "GetLast"
    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 13.
    ''' </summary>
    Public Overridable Function btrGetLast( _
    ByVal Key_nr As KeyName, _
    ByVal ClientId() As Byte) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetLast( _
    ByVal Key_nr As KeyName) As Short
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 13 plus Lock_Bias; like btrGetFirst it sends no search value.
    ''' </summary>
    Public Overridable Function btrGetLast( _
    ByVal Key_nr As KeyName, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 13, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetLast = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLast( _
    ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 13, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If l_s2 = 0 Then
            DBtoStruct(l_bf1, l_s1)
            KBtoVar(l_bf2, CShort(Key_nr))
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetLast = l_s2
    End Function

#End Region

#Region "GetStat"
    ''' <summary>
    ''' Operation 15 through BTRCALL only. On status 0 the statistics are read from fixed offsets of
    ''' the data buffer: record length (Int16, offset 0), page size (Int16, 2), index count (byte,
    ''' 4), file version (byte, 5), record count (Int32, 6).
    ''' </summary>
    Public Overridable Function btrGetStat() As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' Key number -1 and the 195-byte data buffer; the reads below use only its first 10 bytes.
        l_s2 = lybtrcom.Func.BTRCALL(15, pvPB, l_bf1, l_s1, l_bf2, pbKBL, -1)

        ' Each read repeats the status test, so after a failure none of the fields change.
        If l_s2 = 0 Then pvStatInfo.RecordLength = Translate.Cmmn_ReadInt16(l_bf1, 0)
        If l_s2 = 0 Then pvStatInfo.PageSize = Translate.Cmmn_ReadInt16(l_bf1, 2)
        If l_s2 = 0 Then pvStatInfo.NrOfIndexes = Translate.Cmmn_ReadByte(l_bf1, 4)
        If l_s2 = 0 Then pvStatInfo.FileVersion = Translate.Cmmn_ReadByte(l_bf1, 5)
        If l_s2 = 0 Then pvStatInfo.RecordCount = Translate.Cmmn_ReadInt32(l_bf1, 6)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetStat = l_s2

    End Function
#End Region

#Region "GetDirectory"
    ''' <summary>
    ''' Operation 17 with no position block. The directory goes in the key-buffer slot, and data and
    ''' key lengths are both passed as 0.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Short

        Dim l_s2 As Short
        Dim l_bf2 As IntPtr
        ' Encoded directory length plus one byte for the terminator written after it.
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, l_bf2, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(l_bf2, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)

        ' Nothing replaces pvPB here, so this call uses no file of the instance.
        l_s2 = lybtrcom.Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, l_bf2, 0, 0, ClientId)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        btrSetDirectory = l_s2

    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short

        Dim l_s2 As Short
        Dim l_bf2 As IntPtr
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, l_bf2, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(l_bf2, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)

        l_s2 = lybtrcom.Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, l_bf2, 0, 0)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        btrSetDirectory = l_s2

    End Function

    ''' <summary>
    ''' Operation 18 with Disk_Drive_nr in the key-number slot. On status 0 the zero-terminated ANSI
    ''' text in the pbKBL-byte key buffer becomes Directory.
    ''' </summary>
    Public Overridable Function btrGetDirectory( _
    ByVal Disk_Drive_nr As Short, ByVal ClientId() As Byte) As Short

        Dim l_s2 As Short
        Dim l_bf2 As IntPtr
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        l_s2 = lybtrcom.Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, l_bf2, pbKBL, Disk_Drive_nr, ClientId)

        ' PtrToStringAnsi reads up to the first zero byte.
        If l_s2 = 0 Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(l_bf2)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        btrGetDirectory = l_s2

    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short

        Dim l_s2 As Short
        Dim l_bf2 As IntPtr
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        l_s2 = lybtrcom.Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, l_bf2, pbKBL, Disk_Drive_nr)

        If l_s2 = 0 Then pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(l_bf2)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        btrGetDirectory = l_s2

    End Function

#End Region

#Region "GetPosition"
    ''' <summary>
    ''' Operation 22 with Position as the data buffer and a length of 4, so Position must point to
    ''' at least 4 bytes the caller allocated. The pointer itself is not reassigned despite ByRef.
    ''' The same memory can then go to btrGetDirectRecord or btrUnlock.
    ''' </summary>
    Public Overridable Function btrGetPosition( _
    ByRef Position As IntPtr, ByVal ClientId() As Byte) As Short
        ' The data length is 4, the size of the Int32 that btrGetDirectRecord later reads from
        ' this memory.
        Dim l_s3 As Short = 4
        btrGetPosition = lybtrcom.Func.BTRCALLID(22, pvPB, Position, l_s3, IntPtr.Zero, 0, 0, ClientId)
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Dim l_s3 As Short = 4
        btrGetPosition = lybtrcom.Func.BTRCALL(22, pvPB, Position, l_s3, IntPtr.Zero, 0, 0)
    End Function

#End Region

#Region "GetDirectRecord"
    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 23.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord( _
    ByVal Key_nr As KeyName, _
    ByVal Position As IntPtr, _
    ByVal ClientId() As Byte) As Short

        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrGetDirectRecord( _
    ByVal Key_nr As KeyName, _
    ByVal Position As IntPtr) As Short

        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Reads the record at a stored position. The Int32 at Position goes into the first four bytes
    ''' of the 195-byte data buffer, operation 23 plus Lock_Bias runs, and on status 0 the buffer is
    ''' decoded into pvFields. The key buffer is sent but never read back, so KeysStruct is not
    ''' refreshed.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord( _
    ByVal Key_nr As KeyName, _
    ByVal Position As IntPtr, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The position shares the data buffer with the record that replaces it on return.
        Translate.Cmmn_WriteInt32(l_bf1, 0, Translate.Cmmn_ReadInt32(Position, 0))

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 23, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetDirectRecord = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord( _
    ByVal Key_nr As KeyName, _
    ByVal Position As IntPtr, _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt32(l_bf1, 0, Translate.Cmmn_ReadInt32(Position, 0))

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 23, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))
        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrGetDirectRecord = l_s2

    End Function
#End Region

#Region "StepNext"
    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 24.
    ''' </summary>
    Public Overridable Function btrStepNext( _
    ByVal ClientId() As Byte) As Short

        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepNext() As Short

        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 24 plus Lock_Bias. On status 0 only pvFields is updated.
    ''' </summary>
    Public Overridable Function btrStepNext( _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        ' The key buffer is a null pointer with length 0 and key number 0, so no key is involved
        ' and KeysStruct stays as it was.
        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 24, Short), pvPB, l_bf1, l_s1, IntPtr.Zero, 0, 0, ClientId)

        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrStepNext = l_s2
    End Function

    ''' <summary>
    ''' Same step through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext( _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 24, Short), pvPB, l_bf1, l_s1, IntPtr.Zero, 0, 0)

        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrStepNext = l_s2
    End Function

#End Region

#Region "Unlock"
    ''' <summary>
    ''' Operation 27 with UnlockKey in the key-number slot. A zero Position is sent with data length
    ''' 0; any other pointer is sent with length 4, matching memory filled by btrGetPosition.
    ''' </summary>
    Public Overridable Function btrUnlock( _
    ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Short

        Dim l_lo As Short

        ' For an IntPtr, Nothing equals IntPtr.Zero, so both tests check the same value.
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            l_lo = 0         'Unlock single record
        Else
            ' Four bytes, the size btrGetPosition uses for a position.
            l_lo = 4
        End If

        btrUnlock = lybtrcom.Func.BTRCALLID(27, pvPB, Position, l_lo, IntPtr.Zero, 0, CType(UnlockKey, Short), ClientId)

    End Function

    ''' <summary>
    ''' Same unlock through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock( _
    ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short

        Dim l_lo As Short

        If Position = Nothing OrElse Position = IntPtr.Zero Then
            l_lo = 0         'Unlock single record
        Else
            l_lo = 4
        End If

        btrUnlock = lybtrcom.Func.BTRCALL(27, pvPB, Position, l_lo, IntPtr.Zero, 0, CType(UnlockKey, Short))

    End Function

#End Region

#Region "ClearOwner"
    ''' <summary>
    ''' Operation 30 with no buffers, acting on the file in pvPB.
    ''' </summary>
    Public Overridable Function btrClearOwner( _
    ByVal ClientId() As Byte) As Short

        btrClearOwner = lybtrcom.Func.BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function


    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        btrClearOwner = lybtrcom.Func.BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function

#End Region

#Region "StepFirst"
    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 33.
    ''' </summary>
    Public Overridable Function btrStepFirst( _
    ByVal ClientId() As Byte) As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrStepFirst() As Short
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 33 plus Lock_Bias, with no key buffer; on status 0 the record goes into pvFields.
    ''' </summary>
    Public Overridable Function btrStepFirst( _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 33, Short), pvPB, l_bf1, l_s1, IntPtr.Zero, 0, 0, ClientId)

        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrStepFirst = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst( _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 33, Short), pvPB, l_bf1, l_s1, IntPtr.Zero, 0, 0)

        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrStepFirst = l_s2
    End Function

#End Region

#Region "StepLast"

    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 34.
    ''' </summary>
    Public Overridable Function btrStepLast( _
    ByVal ClientId() As Byte) As Short

        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepLast() As Short

        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 34 plus Lock_Bias, built like btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast( _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 34, Short), pvPB, l_bf1, l_s1, IntPtr.Zero, 0, 0, ClientId)

        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrStepLast = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast( _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 34, Short), pvPB, l_bf1, l_s1, IntPtr.Zero, 0, 0)

        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrStepLast = l_s2
    End Function

#End Region

#Region "StepPrevious"

    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 35.
    ''' </summary>
    Public Overridable Function btrStepPrevious( _
    ByVal ClientId() As Byte) As Short

        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)

    End Function

    Public Overridable Function btrStepPrevious() As Short

        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)

    End Function

    ''' <summary>
    ''' Operation 35 plus Lock_Bias, built like btrStepNext.
    ''' </summary>
    Public Overridable Function btrStepPrevious( _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 35, Short), pvPB, l_bf1, l_s1, IntPtr.Zero, 0, 0, ClientId)

        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrStepPrevious = l_s2
    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious( _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 35, Short), pvPB, l_bf1, l_s1, IntPtr.Zero, 0, 0)

        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)

        btrStepPrevious = l_s2
    End Function

#End Region

#Region "InsertExtended"
    ''' <summary>
    ''' Inserts the records in Fields_ext with operation 40. VartoDB_ext fills the buffer, and after
    ''' the call the Int16 at offset 0 is stored as AmountInserted whatever the status. A Nothing
    ''' Fields_ext throws before anything is allocated.
    ''' </summary>
    Public Overridable Function btrInsertExtended( _
    ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        ' Two bytes plus 197 per record, two more than the 195-byte image: three records need 593
        ' bytes. More than 166 records exceed the Short range and the conversion throws.
        l_s1 = CType(pvFieldsExtr.Length * 197 + 2, Short)
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        ' Filled before the call; the key buffer is left as allocated.
        VartoDB_ext(l_bf1)

        l_s2 = lybtrcom.Func.BTRCALLID(40, pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        ' The key is read back only for a non-negative key number and status 0, as in btrInsert.
        If Key_nr >= 0 Then
            If l_s2 = 0 Then KBtoVar(l_bf2, CShort(Key_nr))
        End If

        ' Read before the buffer is freed, and also after a failed call.
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(l_bf1, 0)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)
        btrInsertExtended = l_s2

    End Function

    ''' <summary>
    ''' Same bulk insert through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended( _
    ByVal Key_nr As KeyName) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = CType(pvFieldsExtr.Length * 197 + 2, Short)
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)

        VartoDB_ext(l_bf1)

        l_s2 = lybtrcom.Func.BTRCALL(40, pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If Key_nr >= 0 Then
            If l_s2 = 0 Then KBtoVar(l_bf2, CShort(Key_nr))
        End If

        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(l_bf1, 0)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)
        btrInsertExtended = l_s2

    End Function
#End Region

#Region "GetByPercentage"
    ''' <summary>
    ''' Forwards with NoRecordLock, giving operation 44.
    ''' </summary>
    Public Overridable Function btrGetByPercentage( _
    ByVal Key_nr As KeyName, _
    ByVal Percentage As Short, _
    ByVal ClientId() As Byte) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function

    Public Overridable Function btrGetByPercentage( _
    ByVal Key_nr As KeyName, _
    ByVal Percentage As Short) As Short
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 44 plus Lock_Bias. On status 0 the returned buffer is decoded as a record. The key
    ''' buffer is neither filled nor read back.
    ''' </summary>
    Public Overridable Function btrGetByPercentage( _
    ByVal Key_nr As KeyName, _
    ByVal Percentage As Short, _
    ByVal Lock_Bias As RecordLocks, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' Percentage goes into the data buffer's first two bytes, which the record then
        ' overwrites.
        Translate.Cmmn_WriteInt16(l_bf1, 0, Percentage)

        l_s2 = lybtrcom.Func.BTRCALLID(CType(Lock_Bias + 44, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)
        btrGetByPercentage = l_s2

    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage( _
    ByVal Key_nr As KeyName, _
    ByVal Percentage As Short, _
    ByVal Lock_Bias As RecordLocks) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 195
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt16(l_bf1, 0, Percentage)

        l_s2 = lybtrcom.Func.BTRCALL(CType(Lock_Bias + 44, Short), pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If l_s2 = 0 Then DBtoStruct(l_bf1, l_s1)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)
        btrGetByPercentage = l_s2

    End Function
#End Region

#Region "FindPercentage"
    ''' <summary>
    ''' Operation 45. VartoKB fills the key buffer and a 4-byte data buffer is passed. On status 0
    ''' its first Int16 is returned through Percentage; otherwise Percentage keeps the caller's
    ''' value.
    ''' </summary>
    Public Overridable Function btrFindPercentage( _
    ByVal Key_nr As KeyName, _
    ByRef Percentage As Short, _
    ByVal ClientId() As Byte) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 4
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The key for Key_nr comes from VartoKB, as in the keyed reads.
        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALLID(45, pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short), ClientId)

        ' Only the first two of the four bytes are read.
        If l_s2 = 0 Then Percentage = Translate.Cmmn_ReadInt16(l_bf1, 0)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)
        btrFindPercentage = l_s2

    End Function

    ''' <summary>
    ''' Same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage( _
    ByVal Key_nr As KeyName, _
    ByRef Percentage As Short) As Short

        Dim l_s1, l_s2 As Short
        Dim l_bf1, l_bf2 As IntPtr

        l_s1 = 4
        l_bf1 = System.Runtime.InteropServices.Marshal.AllocHGlobal(l_s1)
        l_bf2 = System.Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(l_bf2, CShort(Key_nr))

        l_s2 = lybtrcom.Func.BTRCALL(45, pvPB, l_bf1, l_s1, l_bf2, pbKBL, CType(Key_nr, Short))

        If l_s2 = 0 Then Percentage = Translate.Cmmn_ReadInt16(l_bf1, 0)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf2)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(l_bf1)
        btrFindPercentage = l_s2

    End Function
#End Region

#End Region

#End Region

#Region "KeysStruct"

    ''' <summary>
    ''' Holds key segment values, one nested class per key and one property per segment, in the
    ''' order listed in the comments. The properties hand out the instances themselves, so setting a
    ''' segment through them changes this object.
    ''' </summary>
    Public Class KeysStruct

#Region "Variables"
        ' Segmentinfo - Key1Segments
        Private idx01_key1_priv As New Key1Segments
        ' Segmentinfo - Key2Segments
        Private idx02_key2_priv As New Key2Segments
        ' Segmentinfo - Key0Segments
        Private idx00_key0_priv As New Key0Segments
#End Region

#Region "Properties"
        ' prloedatum;prloeke;prloerenr;prloearnr
        Public Property idx01_key1() As Key1Segments
            Get
                ' Key 1 has four segments, and one of them, prloeke, is a String.
                idx01_key1 = idx01_key1_priv
            End Get
            Set(ByVal Value As Key1Segments)
                idx01_key1_priv = Value
            End Set
        End Property

        ' prart;prdatum2;prsort2
        Public Property idx02_key2() As Key2Segments
            Get
                idx02_key2 = idx02_key2_priv
            End Get
            Set(ByVal Value As Key2Segments)
                idx02_key2_priv = Value
            End Set
        End Property

        ' prdatum;prsort
        Public Property idx00_key0() As Key0Segments
            Get
                idx00_key0 = idx00_key0_priv
            End Get
            Set(ByVal Value As Key0Segments)
                idx00_key0_priv = Value
            End Set
        End Property
#End Region

#Region "Structure : Key0Segments"
        ''' <summary>
        ''' Key 0 segments, prdatum then prsort, both starting at 0.
        ''' </summary>
        Public Class Key0Segments

            Public Sub New()
            End Sub

            ' prdatum
            Private sgm00_prdatum_priv As System.Decimal = System.Convert.ToDecimal(0)

            ''' <summary>
            ''' Decimal like the field it names; it starts at 0.
            ''' </summary>
            Public Property sgm00_prdatum() As System.Decimal
                Get
                    sgm00_prdatum = sgm00_prdatum_priv
                End Get
                Set(ByVal Value As System.Decimal)
                    sgm00_prdatum_priv = Value
                End Set
            End Property

            ' prsort
            Private sgm01_prsort_priv As System.Decimal = System.Convert.ToDecimal(0)

            Public Property sgm01_prsort() As System.Decimal
                Get
                    sgm01_prsort = sgm01_prsort_priv
                End Get
                Set(ByVal Value As System.Decimal)
                    sgm01_prsort_priv = Value
                End Set
            End Property

        End Class
#End Region

#Region "Structure : Key2Segments"
        ''' <summary>
        ''' Key 2 segments: prart, prdatum2, prsort2.
        ''' </summary>
        Public Class Key2Segments

            Public Sub New()
            End Sub

            ' prart
            Private sgm00_prart_priv As System.Decimal = System.Convert.ToDecimal(0)

            Public Property sgm00_prart() As System.Decimal
                Get
                    sgm00_prart = sgm00_prart_priv
                End Get
                Set(ByVal Value As System.Decimal)
                    sgm00_prart_priv = Value
                End Set
            End Property

            ' prdatum2
            Private sgm01_prdatum2_priv As System.Decimal = System.Convert.ToDecimal(0)

            Public Property sgm01_prdatum2() As System.Decimal
                Get
                    sgm01_prdatum2 = sgm01_prdatum2_priv
                End Get
                Set(ByVal Value As System.Decimal)
                    sgm01_prdatum2_priv = Value
                End Set
            End Property

            ' prsort2
            Private sgm02_prsort2_priv As System.Decimal = System.Convert.ToDecimal(0)

            Public Property sgm02_prsort2() As System.Decimal
                Get
                    sgm02_prsort2 = sgm02_prsort2_priv
                End Get
                Set(ByVal Value As System.Decimal)
                    sgm02_prsort2_priv = Value
                End Set
            End Property

        End Class
#End Region

#Region "Structure : Key1Segments"
        ''' <summary>
        ''' Key 1 segments: prloedatum, prloeke, prloerenr, prloearnr. It is the only key with a
        ''' String segment.
        ''' </summary>
        Public Class Key1Segments

            Public Sub New()
            End Sub

            ' prloedatum
            Private sgm00_prloedatum_priv As System.Decimal = System.Convert.ToDecimal(0)

            Public Property sgm00_prloedatum() As System.Decimal
                Get
                    sgm00_prloedatum = sgm00_prloedatum_priv
                End Get
                Set(ByVal Value As System.Decimal)
                    sgm00_prloedatum_priv = Value
                End Set
            End Property

            ' prloeke
            Private sgm01_prloeke_priv As System.String = String.Empty

            ''' <summary>
            ''' Starts as String.Empty, unlike the Decimal segments, which start at 0.
            ''' </summary>
            Public Property sgm01_prloeke() As System.String
                Get
                    sgm01_prloeke = sgm01_prloeke_priv
                End Get
                Set(ByVal Value As System.String)
                    sgm01_prloeke_priv = Value
                End Set
            End Property

            ' prloerenr
            Private sgm02_prloerenr_priv As System.Decimal = System.Convert.ToDecimal(0)

            Public Property sgm02_prloerenr() As System.Decimal
                Get
                    sgm02_prloerenr = sgm02_prloerenr_priv
                End Get
                Set(ByVal Value As System.Decimal)
                    sgm02_prloerenr_priv = Value
                End Set
            End Property

            ' prloearnr
            Private sgm03_prloearnr_priv As System.Decimal = System.Convert.ToDecimal(0)

            Public Property sgm03_prloearnr() As System.Decimal
                Get
                    sgm03_prloearnr = sgm03_prloearnr_priv
                End Get
                Set(ByVal Value As System.Decimal)
                    sgm03_prloearnr_priv = Value
                End Set
            End Property

        End Class
#End Region

    End Class

#End Region

#Region "FieldsStruct"
    ''' <summary>
    ''' Managed record with one property per file field. Each setter stores the value and raises
    ''' PropertyChanged only when it differs, using the property's own name (DeletionKey, not
    ''' prloeke). Decimals default to 0 and Strings to String.Empty.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Sub New()
        End Sub


        ' char prdatum[4]; // Addall
        Private fldprdatum_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprdatum() As System.Decimal
            Get
                fldprdatum = fldprdatum_priv
            End Get
            Set(ByVal Value As System.Decimal)
                ' Decimal.Compare ignores scale, so setting 1.00 over 1.0 keeps 1.0 and raises
                ' nothing.
                If System.Decimal.Compare(fldprdatum_priv, Value) <> 0 Then
                    fldprdatum_priv = Value
                    OnPropertyChanged("fldprdatum")
                End If
            End Set
        End Property

        ' char prsort[6]; // Addall
        Private fldprsort_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprsort() As System.Decimal
            Get
                fldprsort = fldprsort_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprsort_priv, Value) <> 0 Then
                    fldprsort_priv = Value
                    OnPropertyChanged("fldprsort")
                End If
            End Set
        End Property

        ' char prloedatum[4]; // Addall
        Private fldprloedatum_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprloedatum() As System.Decimal
            Get
                fldprloedatum = fldprloedatum_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprloedatum_priv, Value) <> 0 Then
                    fldprloedatum_priv = Value
                    OnPropertyChanged("fldprloedatum")
                End If
            End Set
        End Property

        ' char prloeke[2];
        Private fldprloeke_priv As System.String = String.Empty

        Public Property DeletionKey() As System.String
            Get
                DeletionKey = fldprloeke_priv
            End Get
            Set(ByVal Value As System.String)
                ' VB string comparison treats Nothing as equal to an empty string, so setting
                ' Nothing while the value is empty keeps String.Empty and raises no event.
                If fldprloeke_priv <> Value Then
                    fldprloeke_priv = Value
                    OnPropertyChanged("DeletionKey")
                End If
            End Set
        End Property

        ' char prloerenr[6]; // Addall
        Private fldprloerenr_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprloerenr() As System.Decimal
            Get
                fldprloerenr = fldprloerenr_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprloerenr_priv, Value) <> 0 Then
                    fldprloerenr_priv = Value
                    OnPropertyChanged("fldprloerenr")
                End If
            End Set
        End Property

        ' char prloearnr[3]; // Addall
        Private fldprloearnr_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property DeletionArticleNumber() As System.Decimal
            Get
                DeletionArticleNumber = fldprloearnr_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprloearnr_priv, Value) <> 0 Then
                    fldprloearnr_priv = Value
                    OnPropertyChanged("DeletionArticleNumber")
                End If
            End Set
        End Property

        ' char prart[1]; // Addall
        Private fldprart_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprart() As System.Decimal
            Get
                fldprart = fldprart_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprart_priv, Value) <> 0 Then
                    fldprart_priv = Value
                    OnPropertyChanged("fldprart")
                End If
            End Set
        End Property

        ' char prdatum2[4]; // Addall
        Private fldprdatum2_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprdatum2() As System.Decimal
            Get
                fldprdatum2 = fldprdatum2_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprdatum2_priv, Value) <> 0 Then
                    fldprdatum2_priv = Value
                    OnPropertyChanged("fldprdatum2")
                End If
            End Set
        End Property

        ' char prsort2[6]; // Addall
        Private fldprsort2_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprsort2() As System.Decimal
            Get
                fldprsort2 = fldprsort2_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprsort2_priv, Value) <> 0 Then
                    fldprsort2_priv = Value
                    OnPropertyChanged("fldprsort2")
                End If
            End Set
        End Property

        ' char prguid[50];NotNull
        Private fldprguid_priv As System.String = String.Empty

        ''' <summary>
        ''' Any length is accepted here; the 50-char width applies only when StructtoDB pads it.
        ''' </summary>
        Public Property fldprguid() As System.String
            Get
                fldprguid = fldprguid_priv
            End Get
            Set(ByVal Value As System.String)
                If fldprguid_priv <> Value Then
                    fldprguid_priv = Value
                    OnPropertyChanged("fldprguid")
                End If
            End Set
        End Property

        ' char prsatzart[2]; // Addall
        Private fldprsatzart_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprsatzart() As System.Decimal
            Get
                fldprsatzart = fldprsatzart_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprsatzart_priv, Value) <> 0 Then
                    fldprsatzart_priv = Value
                    OnPropertyChanged("fldprsatzart")
                End If
            End Set
        End Property

        ' char pruhrz[3]; // Addall
        Private fldpruhrz_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property ClockTime() As System.Decimal
            Get
                ClockTime = fldpruhrz_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldpruhrz_priv, Value) <> 0 Then
                    fldpruhrz_priv = Value
                    OnPropertyChanged("ClockTime")
                End If
            End Set
        End Property

        ' char prpassw[1]; // Addall
        Private fldprpassw_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprpassw() As System.Decimal
            Get
                fldprpassw = fldprpassw_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprpassw_priv, Value) <> 0 Then
                    fldprpassw_priv = Value
                    OnPropertyChanged("fldprpassw")
                End If
            End Set
        End Property

        ' char prloe[1]; // Addall
        Private fldprloe_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprloe() As System.Decimal
            Get
                fldprloe = fldprloe_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprloe_priv, Value) <> 0 Then
                    fldprloe_priv = Value
                    OnPropertyChanged("fldprloe")
                End If
            End Set
        End Property

        ' char prwsnr[3]; // Addall
        Private fldprwsnr_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property SerialNumber() As System.Decimal
            Get
                SerialNumber = fldprwsnr_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprwsnr_priv, Value) <> 0 Then
                    fldprwsnr_priv = Value
                    OnPropertyChanged("SerialNumber")
                End If
            End Set
        End Property

        ' char prlfnr[5]; // Addall
        Private fldprlfnr_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property SequenceNumber() As System.Decimal
            Get
                SequenceNumber = fldprlfnr_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprlfnr_priv, Value) <> 0 Then
                    fldprlfnr_priv = Value
                    OnPropertyChanged("SequenceNumber")
                End If
            End Set
        End Property

        ' char prke[3];NotNull
        Private fldprke_priv As System.String = String.Empty

        Public Property fldprke() As System.String
            Get
                fldprke = fldprke_priv
            End Get
            Set(ByVal Value As System.String)
                If fldprke_priv <> Value Then
                    fldprke_priv = Value
                    OnPropertyChanged("fldprke")
                End If
            End Set
        End Property

        ' char prke2[3];NotNull
        Private fldprke2_priv As System.String = String.Empty

        Public Property fldprke2() As System.String
            Get
                fldprke2 = fldprke2_priv
            End Get
            Set(ByVal Value As System.String)
                If fldprke2_priv <> Value Then
                    fldprke2_priv = Value
                    OnPropertyChanged("fldprke2")
                End If
            End Set
        End Property

        ' char pruebung[1]; // Addall
        Private fldpruebung_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldpruebung() As System.Decimal
            Get
                fldpruebung = fldpruebung_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldpruebung_priv, Value) <> 0 Then
                    fldpruebung_priv = Value
                    OnPropertyChanged("fldpruebung")
                End If
            End Set
        End Property

        ' char prtinr[9]; // Addall
        Private fldprtinr_priv As System.Decimal = System.Convert.ToDecimal(0)

        ''' <summary>
        ''' Any scale is accepted; StructtoDB rounds it to two decimals when writing.
        ''' </summary>
        Public Property fldprtinr() As System.Decimal
            Get
                fldprtinr = fldprtinr_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprtinr_priv, Value) <> 0 Then
                    fldprtinr_priv = Value
                    OnPropertyChanged("fldprtinr")
                End If
            End Set
        End Property

        ' char prtinrvorumbuaufint[9]; // Addall
        Private fldprtinrvorumbuaufint_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprtinrvorumbuaufint() As System.Decimal
            Get
                fldprtinrvorumbuaufint = fldprtinrvorumbuaufint_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprtinrvorumbuaufint_priv, Value) <> 0 Then
                    fldprtinrvorumbuaufint_priv = Value
                    OnPropertyChanged("fldprtinrvorumbuaufint")
                End If
            End Set
        End Property

        ' char prtinrvorkomma[8]; // Addall
        Private fldprtinrvorkomma_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprtinrvorkomma() As System.Decimal
            Get
                fldprtinrvorkomma = fldprtinrvorkomma_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprtinrvorkomma_priv, Value) <> 0 Then
                    fldprtinrvorkomma_priv = Value
                    OnPropertyChanged("fldprtinrvorkomma")
                End If
            End Set
        End Property

        ' char prtinrnachkomma[2]; // Addall
        Private fldprtinrnachkomma_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprtinrnachkomma() As System.Decimal
            Get
                fldprtinrnachkomma = fldprtinrnachkomma_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprtinrnachkomma_priv, Value) <> 0 Then
                    fldprtinrnachkomma_priv = Value
                    OnPropertyChanged("fldprtinrnachkomma")
                End If
            End Set
        End Property

        ' char prganr[20];NotNull
        Private fldprganr_priv As System.String = String.Empty

        Public Property fldprganr() As System.String
            Get
                fldprganr = fldprganr_priv
            End Get
            Set(ByVal Value As System.String)
                If fldprganr_priv <> Value Then
                    fldprganr_priv = Value
                    OnPropertyChanged("fldprganr")
                End If
            End Set
        End Property

        ' char prrenr[6]; // Addall
        Private fldprrenr_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property fldprrenr() As System.Decimal
            Get
                fldprrenr = fldprrenr_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprrenr_priv, Value) <> 0 Then
                    fldprrenr_priv = Value
                    OnPropertyChanged("fldprrenr")
                End If
            End Set
        End Property

        ' char przinr[4]; // Addall
        Private fldprzinr_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property InterestNumber() As System.Decimal
            Get
                InterestNumber = fldprzinr_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprzinr_priv, Value) <> 0 Then
                    fldprzinr_priv = Value
                    OnPropertyChanged("InterestNumber")
                End If
            End Set
        End Property

        ' char prbukz[1]; // Addall
        Private fldprbukz_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property BookingCode() As System.Decimal
            Get
                BookingCode = fldprbukz_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprbukz_priv, Value) <> 0 Then
                    fldprbukz_priv = Value
                    OnPropertyChanged("BookingCode")
                End If
            End Set
        End Property

        ' char prbisdatumbmfjournal[4]; // Addall
        Private fldprbisdatumbmfjournal_priv As System.Decimal = System.Convert.ToDecimal(0)

        Public Property BmfJournalDate() As System.Decimal
            Get
                BmfJournalDate = fldprbisdatumbmfjournal_priv
            End Get
            Set(ByVal Value As System.Decimal)
                If System.Decimal.Compare(fldprbisdatumbmfjournal_priv, Value) <> 0 Then
                    fldprbisdatumbmfjournal_priv = Value
                    OnPropertyChanged("BmfJournalDate")
                End If
            End Set
        End Property

        ' char filler[4];NotNull
        Private fldfiller_priv As System.String = String.Empty

        Public Property fldfiller() As System.String
            Get
                fldfiller = fldfiller_priv
            End Get
            Set(ByVal Value As System.String)
                If fldfiller_priv <> Value Then
                    fldfiller_priv = Value
                    OnPropertyChanged("fldfiller")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Raised only through OnPropertyChanged below.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Called from every setter. Because DBtoStruct assigns through those setters, each read
        ''' announces every field whose value changed.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

    End Class
#End Region


End Class

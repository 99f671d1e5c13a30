Imports System.Text
Imports System.Runtime.InteropServices
Partial Public Class KaarxTable
    ''' <summary>
    ''' The engine keeps the open file's state and current position here between calls, so every
    ''' call on the file must pass this same block, from btrOpen through btrClose. One instance
    ''' therefore stands for one open file.
    ''' </summary>
    Private pvPB(127) As Byte 'The btrieve position block
    ''' <summary>
    ''' Every key buffer in this class is allocated with this length and passed to the engine
    ''' with it.
    ''' </summary>
    Private pbKBL As Int16 = 255 'KeyBufferLength
    Private pvStBld As New StringBuilder

    ''' <summary>
    ''' Default full path. The constructors that take a directory keep only its file name.
    ''' </summary>
    Private pvDataPath As String = "k:\testkasse\psql\kaarxsql.mkd"
    ''' <summary>
    ''' Stays empty until the Directory setter or a successful btrGetDirectory changes it. While it
    ''' is empty, btrSetDirectory allocates a one-byte key buffer and writes only the terminating
    ''' zero into it.
    ''' </summary>
    Private pvDirectory As String = String.Empty 'The directory for the client
    ''' <summary>
    ''' Empty by default, and btrOpen treats that as no owner: it sends a null pointer with length 0
    ''' and has nothing to free afterwards.
    ''' </summary>
    Private pvOwnerName As String = String.Empty 'The ownername for the location

    ''' <summary>
    ''' Passed as the engine's key number. btrInsert and btrUpdate also accept NoCurrencyChange
    ''' (-1) and then skip reading the key back.
    ''' </summary>
    Public Enum KeyName
        PrimaryKey = 0
        ''' <summary>
        ''' Besides btrInsert and btrUpdate, btrInsertExtended makes the same Key_nr &gt;= 0 test,
        ''' so -1 also skips KBtoVar there. The read methods pass -1 to the engine like any other
        ''' key number, and KBtoVar ignores it there because it decodes key 0 only.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum
#Region " Enumerators for btrOpen."
    ''' <summary>
    ''' Passed as the key number of the open call.
    ''' </summary>
    Public Enum OpenModes
        ''' <summary>
        ''' btrOpen narrows the chosen member with CShort and sends the resulting number unchanged.
        ''' A mode outside this list can still reach the engine through a cast, because nothing in
        ''' this class checks the value.
        ''' </summary>
        Normal = 0
        Accelerated = -1
        Read_Only = -2
        Verify = -3
        Exclusive = -4
        Single_Engine_File_Sharing = -32
        Multi_Engine_File_Sharing = -64
    End Enum
#End Region
#Region " Enumerators for btrGetEqual, btrGetNext, btrGetPrevious, btrGetGreater,"
#Region "  btrGetGreaterThanOrEqual, btrGetLessThan, btrGetLessThanOrEqual"
#Region "  btrGetFirst and btrGetLast."
    ''' <summary>
    ''' Added to the operation code of each read. For example, btrGetEqual with
    ''' Single_Wait_Record_Lock sends 5 + 100 = 105.
    ''' </summary>
    Public Enum RecordLocks
        ''' <summary>
        ''' With a bias of 0 the plain overloads send the bare operation codes: 5 for btrGetEqual
        ''' through 13 for btrGetLast, 23 for btrGetDirectRecord, 24, 33, 34 and 35 for the step
        ''' calls, and 44 for btrGetByPercentage.
        ''' </summary>
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        ''' <summary>
        ''' Example: btrGetNext with this bias sends 6 + 200 = 206.
        ''' </summary>
        Single_No_Wait_Record_Lock = 200
        ''' <summary>
        ''' Example: btrStepFirst with this bias sends 33 + 300 = 333.
        ''' </summary>
        Multiple_Wait_Record_Lock = 300
        ''' <summary>
        ''' The largest sum any method here builds is 44 + 400 = 444 from btrGetByPercentage, which
        ''' fits the Int16 that CShort produces.
        ''' </summary>
        Multiple_No_Wait_Record_Lock = 400
    End Enum
#End Region
#End Region
#End Region
#Region " Enumerator for btrUnlock."
    ''' <summary>
    ''' Passed as the key number of the unlock call, operation 27.
    ''' </summary>
    Public Enum Unlock
        ''' <summary>
        ''' btrUnlock narrows the chosen member with CShort and sends it as the key number, while
        ''' its Position argument travels separately as the data buffer.
        ''' </summary>
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
#End Region
    ''' <summary>
    ''' Every constructor calls initi so the packed-number arrays exist before the first write.
    ''' </summary>
    Public Sub New()
        ' pvFieldsIntern is a field, not a property, so initi runs on the stored structure itself
        ' and not on a copy. Without this call the packed-number arrays would be Nothing, and
        ' StructtoDB would fail at its first indexed write if an insert or update came before any
        ' read.
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Keeps the default path and sets only whether DBtoStruct trims the character fields it
    ''' decodes.
    ''' </summary>
    Public Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Keeps the file name of the default path and places it under DataPath. Example: d:\data
    ''' gives d:\data\kaarxsql.mkd.
    ''' </summary>
    Public Sub New(ByVal DataPath As String)
        ' Path.Combine adds a separator only when DataPath lacks one, so d:\data and d:\data\ give
        ' the same result. An empty DataPath leaves just the file name, and Nothing makes
        ' Path.Combine throw ArgumentNullException.
        pvDataPath = IO.Path.Combine( _
               DataPath, _
               IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub
    ''' <summary>
    ''' Applies the same path rule as the DataPath overload, then stores the trim setting before the
    ''' arrays are created.
    ''' </summary>
    Public Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = IO.Path.Combine( _
                  DataPath, _
                  IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    Private pvaBt(699) As Byte 'The data ptr to VB object for string actions
    Private pva16(0) As UInt16 'The data ptr to VB object for 16 bit actions
    Private pva32(0) As UInt32 'The data ptr to VB object for 32 bit actions
    Private pva64(0) As UInt64 'The data ptr to VB object for 64 bit actions
    Private pvaSng(0) As Single 'The data ptr to VB object for single actions
    Private pvaDbl(0) As Double 'The data ptr to VB object for double actions
    Private pvGC As System.Runtime.InteropServices.GCHandle
    Private pvPtr As IntPtr
    Private pvPtr2 As IntPtr
    ''' <summary>
    ''' Nothing until Fields_ext is assigned. btrInsertExtended computes its buffer size from this
    ''' array's Length, so it must hold the records to send before that call.
    ''' </summary>
    Private pvFieldsExtr As FieldsClass()
    ''' <summary>
    ''' Written only by btrInsertExtended, which updates AmountInserted after every call, failed
    ''' ones included.
    ''' </summary>
    Private pvStatExt As lybtrcom.Globals.StatExtended
    ''' <summary>
    ''' Written only by btrGetStat, and only when that call returns status 0.
    ''' </summary>
    Private pvStatInfo As lybtrcom.Globals.StatInfo

    ''' <summary>
    ''' These properties forward to Fields, so they follow whatever object Fields currently
    ''' holds.
    ''' </summary>
    Public Property ArxNumber() As Decimal
        Get
            ' Reads write into this same Fields object through its setters instead of replacing
            ' it, so these forwarders and any reference a caller took from Fields stay current
            ' across reads. ArxNumber lives in the three packed bytes at offsets 0 to 2, so whole
            ' numbers from -99999 to 99999 survive a write followed by a read.
            Return pvFields.ArxNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.ArxNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Stored at offsets 3 to 5 as five digits and a sign. StructtoDB formats with F0 before
    ''' packing, so a fractional line number such as 12.6 is written as 13.
    ''' </summary>
    Public Property fldarxzeilennr() As Decimal
        Get
            Return pvFields.fldarxzeilennr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxzeilennr = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 7 to 9, five digits and a sign. A larger value loses its leading digits on write:
    ''' 123456 is stored as 23 45 6C and comes back as 23456.
    ''' </summary>
    Public Property fldarxfolgemenge() As Decimal
        Get
            Return pvFields.fldarxfolgemenge
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxfolgemenge = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 11 to 13, five whole digits and a sign, with any fraction rounded away on write.
    ''' </summary>
    Public Property FollowArticleNumber() As Decimal
        Get
            Return pvFields.FollowArticleNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.FollowArticleNumber = value
        End Set
    End Property
    ''' <summary>
    ''' One character at offset 15. An empty value is written as one space, and with TrimStrings off
    ''' that space is what a later read returns.
    ''' </summary>
    Public Property fldarxfolgeart() As String
        Get
            Return pvFields.fldarxfolgeart
        End Get
        Set(ByVal value As String)
            pvFields.fldarxfolgeart = value
        End Set
    End Property
    ''' <summary>
    ''' One byte at offset 17 holds a single digit and the sign, so only -9 to 9 round-trip. A value
    ''' of 12 is written as 2C and reads back as 2.
    ''' </summary>
    Public Property fldarxfolgeschank() As Decimal
        Get
            Return pvFields.fldarxfolgeschank
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxfolgeschank = value
        End Set
    End Property
    ''' <summary>
    ''' The same one-digit form at offset 19: 0 to 9 and their negatives round-trip, and a larger
    ''' value keeps only its last digit.
    ''' </summary>
    Public Property TapNumber() As Decimal
        Get
            Return pvFields.TapNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.TapNumber = value
        End Set
    End Property
    ''' <summary>
    ''' One digit and a sign at offset 21, with the same limits as TapNumber.
    ''' </summary>
    Public Property fldarxbonterminal() As Decimal
        Get
            Return pvFields.fldarxbonterminal
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxbonterminal = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 23 to 25, five whole digits and a sign.
    ''' </summary>
    Public Property fldarxgleichmenge() As Decimal
        Get
            Return pvFields.fldarxgleichmenge
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxgleichmenge = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 27 to 29, five whole digits and a sign.
    ''' </summary>
    Public Property fldarxgleicharnr() As Decimal
        Get
            Return pvFields.fldarxgleicharnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxgleicharnr = value
        End Set
    End Property
    ''' <summary>
    ''' Two bytes at offsets 31 and 32 hold three digits and the sign, so the range is -999 to 999.
    ''' A value of 1234 is written as 23 4C and reads back as 234.
    ''' </summary>
    Public Property FlatRateGroupNumber() As Decimal
        Get
            Return pvFields.FlatRateGroupNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.FlatRateGroupNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Four bytes at offsets 34 to 37 with three fixed decimal places, so values up to 9999.999
    ''' round-trip. Further decimals are rounded on write, and after a read the value carries a
    ''' scale of 3, such as 12.500.
    ''' </summary>
    Public Property fldarxpauprozent() As Decimal
        Get
            Return pvFields.fldarxpauprozent
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxpauprozent = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 39 to 41, five whole digits and a sign.
    ''' </summary>
    Public Property fldarxbeilarnr() As Decimal
        Get
            Return pvFields.fldarxbeilarnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxbeilarnr = value
        End Set
    End Property
    ''' <summary>
    ''' One character at offset 43, written as a space when empty.
    ''' </summary>
    Public Property AttachmentGroup() As String
        Get
            Return pvFields.AttachmentGroup
        End Get
        Set(ByVal value As String)
            pvFields.AttachmentGroup = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 45 to 47, five whole digits and a sign.
    ''' </summary>
    Public Property fldarxvorarnr() As Decimal
        Get
            Return pvFields.fldarxvorarnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxvorarnr = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 49 to 51, five whole digits and a sign.
    ''' </summary>
    Public Property fldarxnacharnr() As Decimal
        Get
            Return pvFields.fldarxnacharnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxnacharnr = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 53 and 54, three digits and a sign, so -999 to 999.
    ''' </summary>
    Public Property ProductGroupNumber() As Decimal
        Get
            Return pvFields.ProductGroupNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.ProductGroupNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Four characters at offsets 56 to 59. Shorter values are padded with spaces on write, and
    ''' with TrimStrings off they read back at the full width of four.
    ''' </summary>
    Public Property Division() As String
        Get
            Return pvFields.Division
        End Get
        Set(ByVal value As String)
            pvFields.Division = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 61 and 62, three digits and a sign.
    ''' </summary>
    Public Property fldarxexporttofil() As Decimal
        Get
            Return pvFields.fldarxexporttofil
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxexporttofil = value
        End Set
    End Property
    ''' <summary>
    ''' Four bytes at offsets 64 to 67 hold seven whole digits. No decimal places are kept, so
    ''' values up to 9999999 round-trip.
    ''' </summary>
    Public Property DateFrom() As Decimal
        Get
            Return pvFields.DateFrom
        End Get
        Set(ByVal value As Decimal)
            pvFields.DateFrom = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 69 to 72, seven whole digits and a sign, packed exactly like DateFrom.
    ''' </summary>
    Public Property DateTo() As Decimal
        Get
            Return pvFields.DateTo
        End Get
        Set(ByVal value As Decimal)
            pvFields.DateTo = value
        End Set
    End Property
    ''' <summary>
    ''' Three bytes at offsets 74 to 76, five whole digits and a sign.
    ''' </summary>
    Public Property TimeFrom() As Decimal
        Get
            Return pvFields.TimeFrom
        End Get
        Set(ByVal value As Decimal)
            pvFields.TimeFrom = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 78 to 80, five whole digits and a sign.
    ''' </summary>
    Public Property TimeTo() As Decimal
        Get
            Return pvFields.TimeTo
        End Get
        Set(ByVal value As Decimal)
            pvFields.TimeTo = value
        End Set
    End Property
    ''' <summary>
    ''' One digit and a sign at offset 82.
    ''' </summary>
    Public Property fldarxwotag() As Decimal
        Get
            Return pvFields.fldarxwotag
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxwotag = value
        End Set
    End Property
    ''' <summary>
    ''' One digit and a sign at offset 84.
    ''' </summary>
    Public Property fldarxprnr() As Decimal
        Get
            Return pvFields.fldarxprnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxprnr = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 86 and 87, three digits and a sign.
    ''' </summary>
    Public Property fldarxlinr() As Decimal
        Get
            Return pvFields.fldarxlinr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxlinr = value
        End Set
    End Property
    ''' <summary>
    ''' Five bytes at offsets 89 to 93 hold nine digits with three fixed decimals, so values up to
    ''' 999999.999 round-trip.
    ''' </summary>
    Public Property ListPrice() As Decimal
        Get
            Return pvFields.ListPrice
        End Get
        Set(ByVal value As Decimal)
            pvFields.ListPrice = value
        End Set
    End Property
    ''' <summary>
    ''' 700 characters at offsets 95 to 794. With TrimStrings off, even a short value reads back
    ''' padded with spaces to that full width.
    ''' </summary>
    Public Property fldarxliarnr() As String
        Get
            Return pvFields.fldarxliarnr
        End Get
        Set(ByVal value As String)
            pvFields.fldarxliarnr = value
        End Set
    End Property
    ''' <summary>
    ''' Offsets 796 to 798, five whole digits and a sign.
    ''' </summary>
    Public Property fldarxrezeptarnr() As Decimal
        Get
            Return pvFields.fldarxrezeptarnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxrezeptarnr = value
        End Set
    End Property
    ''' <summary>
    ''' Four bytes at offsets 800 to 803 hold seven digits with four fixed decimals, so values up to
    ''' 999.9999 round-trip. Example: 1234.5 gives the digits 12345000, and the leading 1 is lost,
    ''' leaving 234.5.
    ''' </summary>
    Public Property fldarxrezeptmenge() As Decimal
        Get
            Return pvFields.fldarxrezeptmenge
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldarxrezeptmenge = value
        End Set
    End Property
    ''' <summary>
    ''' Two characters at offsets 805 and 806.
    ''' </summary>
    Public Property fldarxrezepteinheit() As String
        Get
            Return pvFields.fldarxrezepteinheit
        End Get
        Set(ByVal value As String)
            pvFields.fldarxrezepteinheit = value
        End Set
    End Property
    ''' <summary>
    ''' Two characters at offsets 808 and 809.
    ''' </summary>
    Public Property fldarxrezeptlanr() As String
        Get
            Return pvFields.fldarxrezeptlanr
        End Get
        Set(ByVal value As String)
            pvFields.fldarxrezeptlanr = value
        End Set
    End Property
    ''' <summary>
    ''' 189 characters at offsets 811 to 999. It is written padded like the other character fields
    ''' and read back under the same TrimStrings rule.
    ''' </summary>
    Public Property fldfiller() As String
        Get
            Return pvFields.fldfiller
        End Get
        Set(ByVal value As String)
            pvFields.fldfiller = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the constructors, this setter replaces the whole path, file name included. It
    ''' takes effect at the next btrOpen.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            ' Stored as given. btrOpen appends one character and later zero-terminates it in its
            ' own buffer, so the value itself needs no terminator.
            pvDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Sent with btrOpen. An empty or all-space value means no owner name is passed.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            ' Stored untouched. Trim is used only in btrOpen's emptiness test, so the bytes
            ' actually sent keep any leading or trailing spaces the caller supplied.
            pvOwnerName = value
        End Set
    End Property

    ''' <summary>
    ''' Input of btrSetDirectory and result of btrGetDirectory.
    ''' </summary>
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            ' Not checked here. btrSetDirectory encodes the value with Encoding.Default only when
            ' it is called.
            pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Created with both key-0 segments at 0, so Keys reads 0 and 0 until the first successful
    ''' keyed read, insert or update.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Refreshed by KBtoVar after a successful keyed read, insert or update.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            ' Assigning a new object makes later KBtoVar calls write into it. A reference to the
            ' old object taken earlier stops receiving updates.
            pvKeys = value
        End Set
    End Property
    ''' <summary>
    ''' A class despite its name, so Keys hands out a shared reference, not a copy.
    ''' </summary>
    Public Class KeysStruct
        ''' <summary>
        ''' Created together with its KeysStruct, so KBtoVar finds a Key0Segments instance ready
        ''' unless a caller replaces it.
        ''' </summary>
        Private idx00_key0_priv As New Key0Segments
        Public Property idx00_key0() As Key0Segments
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal value As Key0Segments)
                idx00_key0_priv = value
            End Set
        End Property
        ''' <summary>
        ''' The two segments of key 0, in key order: ArxNumber, then the line number.
        ''' </summary>
        Public Class Key0Segments
            ''' <summary>
            ''' Both segments start at 0 and change only when KBtoVar writes a decoded key-0 value.
            ''' </summary>
            Private sgm00_arxnr_priv As Decimal = Convert.ToDecimal(0)
            Private sgm01_arxzeilennr_priv As Decimal = Convert.ToDecimal(0)
            Public Property KeyArxNumber() As Decimal
                Get
                    Return sgm00_arxnr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm00_arxnr_priv = value
                End Set
            End Property
            Public Property KeyArxLineNumber() As Decimal
                Get
                    Return sgm01_arxzeilennr_priv
                End Get
                Set(ByVal value As Decimal)
                    sgm01_arxzeilennr_priv = value
                End Set
            End Property
        End Class
    End Class

    ''' <summary>
    ''' False by default, so character fields read back at their full declared width with the
    ''' padding the record holds.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Only DBtoStruct reads this, so a change affects later reads, not the values already in
    ''' Fields.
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
    ''' Byte image of one record. Pack:=1 leaves no gaps, and with CharSet.Ansi each Char takes
    ''' one byte, so the members add up to exactly the declared 1000 bytes that every data
    ''' buffer in this class uses. The number in each z_ name equals that byte's offset:
    ''' ArxNumber sits at 0 to 2, the line number at 3 to 5, and the first nullable byte at 6.
    ''' Changing any SizeConst shifts every later field, so the file's record layout and the
    ''' 1000 used as buffer length must change with it.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi, pack:=1, Size:=1000)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Creates each packed-number array at its SizeConst length; ReDim takes the upper
        ''' bound, so ReDim x(2) gives three bytes. StructtoDB writes into these arrays by
        ''' index, so they must exist before the first insert or update. A read replaces them
        ''' with arrays built by PtrToStructure. Character arrays are not created here because
        ''' StructtoDB assigns them whole.
        ''' </summary>
        Friend Sub initi()
            ' Each bound is one less than the SizeConst of the matching field: 2 for the
            ' three-byte fields, 0 for the one-byte fields, 1 for the two-byte fields, 3 for the
            ' four-byte fields and 4 for ListPriceBytes. A wrong bound would make StructureToPtr
            ' meet an array whose length differs from the declared size.
            ReDim ArxNumberBytes(2)
            ReDim ArxLineNumberBytes(2)
            ReDim FollowQuantityBytes(2)
            ReDim FollowArticleNumberBytes(2)
            ReDim FollowDraughtAmountBytes(0)
            ReDim TapNumberBytes(0)
            ReDim BonTerminalBytes(0)
            ReDim EqualQuantityBytes(2)
            ReDim EqualArticleNumberBytes(2)
            ReDim FlatRateGroupBytes(1)
            ReDim FlatRatePercentBytes(3)
            ReDim AttachmentArticleBytes(2)
            ReDim PreviousArticleBytes(2)
            ReDim NextArticleBytes(2)
            ReDim ProductGroupBytes(1)
            ReDim ExportToFileBytes(1)
            ReDim DateFromBytes(3)
            ReDim DateToBytes(3)
            ReDim TimeFromBytes(2)
            ReDim TimeToBytes(2)
            ReDim WeekDayBytes(0)
            ReDim PrintNumberBytes(0)
            ReDim LineNumberBytes(1)
            ReDim ListPriceBytes(4)
            ReDim RecipeArticleBytes(2)
            ReDim RecipeQuantityBytes(3)

        End Sub
        ''' <summary>
        ''' The two key-0 fields are the only ones with no nullable byte in front of them.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ArxNumberBytes() As Byte
        ''' <summary>
        ''' Offsets 3 to 5, the second key-0 segment. KBtoVar reads the same positions, bytes 3 to
        ''' 5, in the key buffer.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend ArxLineNumberBytes() As Byte
        ''' <summary>
        ''' Offset 6. StructtoDB sets this and every other nullable byte to 0 before the write, and
        ''' DBtoStruct never decodes them, so a nonzero value read from the file becomes 0 on the
        ''' next update.
        ''' </summary>
        Friend z_006_arxfolgemenge_nullable As Byte
        ''' <summary>
        ''' Offsets 7 to 9, three packed bytes.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend FollowQuantityBytes() As Byte
        Friend z_010_arxfolgearnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend FollowArticleNumberBytes() As Byte
        ''' <summary>
        ''' Offset 14, the nullable byte in front of the first character field.
        ''' </summary>
        Friend z_014_arxfolgeart_nullable As Byte
        ''' <summary>
        ''' A one-element Char array. With CharSet.Ansi it occupies the single byte at offset 15 and
        ''' goes through the ANSI conversion on read and write.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend FollowTypeChars() As Char
        Friend z_016_arxfolgeschank_nullable As Byte
        ''' <summary>
        ''' From here through offset 22, three fields in a row each pair a nullable byte with one
        ''' packed byte holding one digit and the sign.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend FollowDraughtAmountBytes() As Byte
        Friend z_018_arxzapfhahn_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend TapNumberBytes() As Byte
        Friend z_020_arxbonterminal_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend BonTerminalBytes() As Byte
        Friend z_022_arxgleichmenge_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend EqualQuantityBytes() As Byte
        Friend z_026_arxgleicharnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend EqualArticleNumberBytes() As Byte
        Friend z_030_arxpauwgnr_nullable As Byte
        ''' <summary>
        ''' Offsets 31 and 32, three digits and a sign.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend FlatRateGroupBytes() As Byte
        Friend z_033_arxpauprozent_nullable As Byte
        ''' <summary>
        ''' Offsets 34 to 37. StructtoDB packs the F3 digits of the value here, so it carries three
        ''' decimal places.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend FlatRatePercentBytes() As Byte
        Friend z_038_arxbeilarnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend AttachmentArticleBytes() As Byte
        Friend z_042_arxbeilgr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend AttachmentGroupChars() As Char
        Friend z_044_arxvorarnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend PreviousArticleBytes() As Byte
        Friend z_048_arxnacharnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend NextArticleBytes() As Byte
        Friend z_052_arxwgnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ProductGroupBytes() As Byte
        Friend z_055_arxdiv_nullable As Byte
        ''' <summary>
        ''' Four characters at offsets 56 to 59.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend DivisionChars() As Char
        Friend z_060_arxexporttofil_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend ExportToFileBytes() As Byte
        Friend z_063_arxdatv_nullable As Byte
        ''' <summary>
        ''' Offsets 64 to 67, seven whole digits, the same size as FlatRatePercentBytes but packed
        ''' without decimal places.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend DateFromBytes() As Byte
        Friend z_068_arxdatb_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend DateToBytes() As Byte
        Friend z_073_arxuhrzv_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend TimeFromBytes() As Byte
        Friend z_077_arxuhrzb_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend TimeToBytes() As Byte
        Friend z_081_arxwotag_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend WeekDayBytes() As Byte
        Friend z_083_arxprnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
        Friend PrintNumberBytes() As Byte
        Friend z_085_arxlinr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend LineNumberBytes() As Byte
        Friend z_088_arxliekp_nullable As Byte
        ''' <summary>
        ''' Offsets 89 to 93, the only five-byte number in the record.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> _
        Friend ListPriceBytes() As Byte
        Friend z_094_arxliarnr_nullable As Byte
        ''' <summary>
        ''' The widest field at 700 characters, spanning offsets 95 to 794.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=700)> _
        Friend ListArticleChars() As Char
        ''' <summary>
        ''' Offset 795, the nullable byte right after the 700-character field.
        ''' </summary>
        Friend z_795_arxrezeptarnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
        Friend RecipeArticleBytes() As Byte
        Friend z_799_arxrezeptmenge_nullable As Byte
        ''' <summary>
        ''' Offsets 800 to 803, packed from the F4 digits of the value, so it carries four decimal
        ''' places.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Friend RecipeQuantityBytes() As Byte
        Friend z_804_arxrezepteinheit_nullable As Byte
        ''' <summary>
        ''' Two characters at offsets 805 and 806.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend RecipeUnitChars() As Char
        Friend z_807_arxrezeptlanr_nullable As Byte
        ''' <summary>
        ''' Two characters at offsets 808 and 809.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Friend RecipeSupplierChars() As Char
        ''' <summary>
        ''' Offset 810, the last nullable byte, just before the filler.
        ''' </summary>
        Friend z_810_filler_nullable As Byte
        ''' <summary>
        ''' The filler runs to offset 999 and completes the 1000 bytes.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=189)> _
        Friend FillerChars() As Char
    End Structure
    ''' <summary>
    ''' The object that Fields returns. The forwarding properties, DBtoStruct and StructtoDB all go
    ''' through this reference, so replacing it redirects all of them at once.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Holds the byte image of the last record read or written. DBtoStruct replaces it whole, while
    ''' StructtoDB rewrites it field by field before marshaling.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Carries values both ways: reads overwrite it, and inserts and updates encode it. After
    ''' it is replaced, handlers attached to the old object stop seeing changes.
    ''' </summary>
    Public Property Fields() As FieldsClass
        '   The property Fields should be used inside your application 
        '   for setting or getting the values of the file database field(s).
        Get
            Return pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            ' A new object takes effect at once: the next write encodes its values, and the next
            ' read overwrites them through its setters.
            pvFields = Value
        End Set
    End Property
    ''' <summary>
    ''' The records btrInsertExtended sends. It must be set before that call.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            ' The array reference is kept, not copied.
            pvFieldsExtr = value
        End Set
    End Property
    Public ReadOnly Property ExtendedStatInfo() As lybtrcom.Globals.StatExtended
        Get
            ' Reflects the most recent btrInsertExtended call and holds its initial value until
            ' the first one.
            Return pvStatExt
        End Get
    End Property
    Public ReadOnly Property StatInformation() As lybtrcom.Globals.StatInfo
        Get
            ' Updated by btrGetStat only on status 0, so after a failed call it still shows the
            ' values of the last successful one.
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Copies the key-0 value that the engine returns in the key buffer into Keys. Key 0 is
    ''' ArxNumber in bytes 0 to 2 followed by the line number in bytes 3 to 5, each packed like
    ''' the record fields. Any other key number leaves Keys as it was.
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)
        ' Key 0 is the only layout this method knows. For any other key number the key buffer is
        ' not read at all.
        If pKey = 0 Then
            Dim bt, i As Integer
            ' The capacity is only a starting size. The builder grows to hold the five digits
            ' inserted below.
            Dim sb As New StringBuilder(3)
            ' Byte 5 is the sign byte of the line number; byte 2, read further down, is the
            ' sign byte of ArxNumber.
            Dim digit As Integer = CInt((lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 5) And 240) / 16)
            ' Worked example: key buffer bytes 00 12 3C 00 04 5C give the line number 45 from
            ' bytes 3 to 5 and ArxNumber 123 from bytes 0 to 2.
            sb.Insert(0, digit)
            ' Walks from byte 4 down to byte 3, inserting each byte's low and then high nibble at
            ' the front. With bytes 00 04 and sign byte 5C the string grows 5, 45, 045, 0045,
            ' 00045.
            For i = 2 To 3
                bt = Marshal.ReadByte(pPtr4, 6 - i)
                digit = bt And 15
                sb.Insert(0, digit)
                digit = CInt((bt And 240) / 16)
                sb.Insert(0, digit)
            Next
            ' Decimal.Parse drops the leading zeros, so 00045 becomes 45. It parses under the
            ' current culture, which a string of plain digits cannot conflict with.
            pvKeys.idx00_key0.KeyArxLineNumber = Decimal.Parse(sb.ToString())
            ' The sign nibble of 5C is 12, so 45 stays positive, while 5D would give -45.
            digit = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 5) And 15
            If digit = 13 Then
                pvKeys.idx00_key0.KeyArxLineNumber = Decimal.Negate(pvKeys.idx00_key0.KeyArxLineNumber)
            End If
            ' Same steps for ArxNumber, walking bytes 1 and 0 in front of sign byte 2.
            sb = New StringBuilder(3)
            digit = CInt((lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 2) And 240) / 16)
            sb.Insert(0, digit)
            For i = 2 To 3
                bt = Marshal.ReadByte(pPtr4, 3 - i)
                digit = bt And 15
                sb.Insert(0, digit)
                digit = CInt((bt And 240) / 16)
                sb.Insert(0, digit)
            Next
            ' With bytes 00 12 3C the string becomes 00123 and the segment 123.
            pvKeys.idx00_key0.KeyArxNumber = Decimal.Parse(sb.ToString())
            digit = lybtrcom.Translate.Cmmn_ReadByte(pPtr4, 2) And 15
            If digit = 13 Then
                pvKeys.idx00_key0.KeyArxNumber = Decimal.Negate(pvKeys.idx00_key0.KeyArxNumber)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the 1000-byte record at pPtr1 into pvFieldsIntern, then decodes every field into
    ''' Fields. Numbers are packed decimal. Each byte holds two digits, high nibble first. The
    ''' last byte holds the final digit in its high nibble and the sign in its low nibble, where
    ''' 13 marks a negative value. Example: bytes 01 23 4D read as the digits 01234 with sign
    ''' 13, giving -1234. Values go in through the Fields setters, so PropertyChanged fires only
    ''' for values that differ from what Fields already held.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        ' PtrToStructure reads the structure's 1000 bytes from the buffer, converting each
        ' character array from ANSI bytes to Chars, and gives every array a fresh instance of its
        ' declared length.
        Me.pvFieldsIntern = CType(Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)
        Dim bt, i As Integer
        Dim sb As StringBuilder
        Dim digit As Integer
        ' Every numeric field follows one template: the sign byte's high nibble first, then the
        ' earlier bytes from back to front, then Decimal.Parse, then the sign test. Only the byte
        ' count, the loop bound and, for three fields, the inserted separator differ.
        sb = New StringBuilder(3)
        ' The sign byte is read first for its high nibble. Each loop pass then steps one byte
        ' towards the front and inserts that byte's low and then high nibble at the start of
        ' the string, so the digits end up in reading order.
        digit = CInt((pvFieldsIntern.ArxNumberBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            ' 3 - i gives byte 1 on the first pass and byte 0 on the second.
            bt = pvFieldsIntern.ArxNumberBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        ' Example: bytes 00 00 7C give the string 00007, parsed as 7.
        pvFields.ArxNumber = Decimal.Parse(sb.ToString())
        ' Only 13 in the sign nibble negates. Any other value, including the 12 that
        ' StructtoDB writes, reads as positive.
        digit = pvFieldsIntern.ArxNumberBytes(2) And 15
        ' A negative value is first assigned as positive and then negated, so a binding can see
        ' two PropertyChanged events for one read, even when the record holds the same negative
        ' number that Fields already had.
        If digit = 13 Then
            pvFields.ArxNumber = Decimal.Negate(pvFields.ArxNumber)
        End If
        sb = New StringBuilder(3)
        digit = CInt((pvFieldsIntern.ArxLineNumberBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            ' Line number, bytes 3 to 5 of the record, decoded exactly like ArxNumber.
            bt = pvFieldsIntern.ArxLineNumberBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        ' Example: bytes 00 02 0C give 00020, read as 20.
        pvFields.fldarxzeilennr = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.ArxLineNumberBytes(2) And 15
        If digit = 13 Then
            pvFields.fldarxzeilennr = Decimal.Negate(pvFields.fldarxzeilennr)
        End If
        sb = New StringBuilder(3)
        ' Offsets 7 to 9 of the record.
        digit = CInt((pvFieldsIntern.FollowQuantityBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            bt = pvFieldsIntern.FollowQuantityBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        ' Example: bytes 00 10 0D give 00100 with sign 13, so the value ends as -100.
        pvFields.fldarxfolgemenge = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.FollowQuantityBytes(2) And 15
        If digit = 13 Then
            pvFields.fldarxfolgemenge = Decimal.Negate(pvFields.fldarxfolgemenge)
        End If
        sb = New StringBuilder(3)
        ' Offsets 11 to 13 of the record.
        digit = CInt((pvFieldsIntern.FollowArticleNumberBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            bt = pvFieldsIntern.FollowArticleNumberBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.FollowArticleNumber = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.FollowArticleNumberBytes(2) And 15
        If digit = 13 Then
            pvFields.FollowArticleNumber = Decimal.Negate(pvFields.FollowArticleNumber)
        End If
        ' With TrimStrings on, padding is removed on read. Trim drops whitespace only, so zero
        ' bytes in a character field stay in the string. With TrimStrings off, a blank field
        ' reads back as its full width of spaces, not as an empty string.
        If pvTrimStrings Then
            pvFields.fldarxfolgeart = New String(pvFieldsIntern.FollowTypeChars).Trim()
        Else
            pvFields.fldarxfolgeart = New String(pvFieldsIntern.FollowTypeChars)
        End If
        ' A capacity of 1 matches the one digit this field yields.
        sb = New StringBuilder(1)
        digit = CInt((pvFieldsIntern.FollowDraughtAmountBytes(0) And 240) / 16)
        sb.Insert(0, digit)
        ' For a one-byte field this loop never runs, so the field holds a single digit taken
        ' from the high nibble of its only byte; the low nibble is the sign. Example: 3C reads
        ' as 3.
        For i = 2 To 1
            ' 1 - i would be -1 on a first pass, but with the range 2 To 1 the body is skipped, so
            ' that index is never used.
            bt = pvFieldsIntern.FollowDraughtAmountBytes(1 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxfolgeschank = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.FollowDraughtAmountBytes(0) And 15
        If digit = 13 Then
            ' Example: byte 9D reads as 9 and is then negated to -9.
            pvFields.fldarxfolgeschank = Decimal.Negate(pvFields.fldarxfolgeschank)
        End If
        sb = New StringBuilder(1)
        ' Tap number at offset 19, the same one-digit form.
        digit = CInt((pvFieldsIntern.TapNumberBytes(0) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 1
            bt = pvFieldsIntern.TapNumberBytes(1 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.TapNumber = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.TapNumberBytes(0) And 15
        If digit = 13 Then
            pvFields.TapNumber = Decimal.Negate(pvFields.TapNumber)
        End If
        sb = New StringBuilder(1)
        ' Offset 21, one digit and a sign.
        digit = CInt((pvFieldsIntern.BonTerminalBytes(0) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 1
            bt = pvFieldsIntern.BonTerminalBytes(1 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxbonterminal = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.BonTerminalBytes(0) And 15
        If digit = 13 Then
            pvFields.fldarxbonterminal = Decimal.Negate(pvFields.fldarxbonterminal)
        End If
        sb = New StringBuilder(3)
        ' Offsets 23 to 25 of the record.
        digit = CInt((pvFieldsIntern.EqualQuantityBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            bt = pvFieldsIntern.EqualQuantityBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxgleichmenge = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.EqualQuantityBytes(2) And 15
        If digit = 13 Then
            pvFields.fldarxgleichmenge = Decimal.Negate(pvFields.fldarxgleichmenge)
        End If
        sb = New StringBuilder(3)
        ' Offsets 27 to 29 of the record.
        digit = CInt((pvFieldsIntern.EqualArticleNumberBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            bt = pvFieldsIntern.EqualArticleNumberBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxgleicharnr = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.EqualArticleNumberBytes(2) And 15
        If digit = 13 Then
            pvFields.fldarxgleicharnr = Decimal.Negate(pvFields.fldarxgleicharnr)
        End If
        sb = New StringBuilder(2)
        ' The sign byte, index 1, supplies the last digit, and byte 0 supplies two more.
        digit = CInt((pvFieldsIntern.FlatRateGroupBytes(1) And 240) / 16)
        sb.Insert(0, digit)
        ' For a two-byte field this runs once, giving three digits in all.
        For i = 2 To 2
            ' 2 - i points at byte 0 on the single pass.
            bt = pvFieldsIntern.FlatRateGroupBytes(2 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        ' Example: bytes 12 3C give 123, and 00 5D give 005, then -5.
        pvFields.FlatRateGroupNumber = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.FlatRateGroupBytes(1) And 15
        If digit = 13 Then
            pvFields.FlatRateGroupNumber = Decimal.Negate(pvFields.FlatRateGroupNumber)
        End If
        sb = New StringBuilder(4)
        ' Four bytes give the sign byte plus three more, seven digits in all.
        digit = CInt((pvFieldsIntern.FlatRatePercentBytes(3) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 4
            ' 4 - i runs through bytes 2, 1 and 0.
            bt = pvFieldsIntern.FlatRatePercentBytes(4 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        ' Seven digits with the separator placed after the fourth: four integer and three
        ' decimal places, matching the F3 format used on write. Example: bytes 00 12 50 0C
        ' give 0012500, read as 0012.500 = 12.5. The separator comes from the current culture,
        ' the same culture Decimal.Parse uses, so the parse also holds where the separator is
        ' a comma.
        pvFields.fldarxpauprozent = Decimal.Parse(sb.Insert(4, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        ' The sign is applied after the separator has been inserted and the string parsed, so
        ' 0012500 with sign 13 gives -12.500.
        digit = pvFieldsIntern.FlatRatePercentBytes(3) And 15
        If digit = 13 Then
            pvFields.fldarxpauprozent = Decimal.Negate(pvFields.fldarxpauprozent)
        End If
        sb = New StringBuilder(3)
        ' Offsets 39 to 41 of the record.
        digit = CInt((pvFieldsIntern.AttachmentArticleBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            bt = pvFieldsIntern.AttachmentArticleBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxbeilarnr = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.AttachmentArticleBytes(2) And 15
        If digit = 13 Then
            pvFields.fldarxbeilarnr = Decimal.Negate(pvFields.fldarxbeilarnr)
        End If
        If pvTrimStrings Then
            pvFields.AttachmentGroup = New String(pvFieldsIntern.AttachmentGroupChars).Trim()
        Else
            pvFields.AttachmentGroup = New String(pvFieldsIntern.AttachmentGroupChars)
        End If
        sb = New StringBuilder(3)
        ' Offsets 45 to 47 of the record.
        digit = CInt((pvFieldsIntern.PreviousArticleBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            bt = pvFieldsIntern.PreviousArticleBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxvorarnr = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.PreviousArticleBytes(2) And 15
        If digit = 13 Then
            pvFields.fldarxvorarnr = Decimal.Negate(pvFields.fldarxvorarnr)
        End If
        sb = New StringBuilder(3)
        ' Offsets 49 to 51 of the record.
        digit = CInt((pvFieldsIntern.NextArticleBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            bt = pvFieldsIntern.NextArticleBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxnacharnr = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.NextArticleBytes(2) And 15
        If digit = 13 Then
            pvFields.fldarxnacharnr = Decimal.Negate(pvFields.fldarxnacharnr)
        End If
        sb = New StringBuilder(2)
        ' Offsets 53 and 54, three digits.
        digit = CInt((pvFieldsIntern.ProductGroupBytes(1) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 2
            bt = pvFieldsIntern.ProductGroupBytes(2 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.ProductGroupNumber = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.ProductGroupBytes(1) And 15
        If digit = 13 Then
            pvFields.ProductGroupNumber = Decimal.Negate(pvFields.ProductGroupNumber)
        End If
        If pvTrimStrings Then
            pvFields.Division = New String(pvFieldsIntern.DivisionChars).Trim()
        Else
            pvFields.Division = New String(pvFieldsIntern.DivisionChars)
        End If
        sb = New StringBuilder(2)
        ' Offsets 61 and 62, three digits.
        digit = CInt((pvFieldsIntern.ExportToFileBytes(1) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 2
            bt = pvFieldsIntern.ExportToFileBytes(2 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxexporttofil = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.ExportToFileBytes(1) And 15
        If digit = 13 Then
            pvFields.fldarxexporttofil = Decimal.Negate(pvFields.fldarxexporttofil)
        End If
        sb = New StringBuilder(4)
        ' Offsets 64 to 67. No separator is inserted, unlike FlatRatePercentBytes of the same
        ' size, so all seven digits are whole digits.
        digit = CInt((pvFieldsIntern.DateFromBytes(3) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 4
            ' 4 - i steps through bytes 2, 1 and 0.
            bt = pvFieldsIntern.DateFromBytes(4 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        ' Example: bytes 01 23 45 6C give 0123456, read as 123456.
        pvFields.DateFrom = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.DateFromBytes(3) And 15
        If digit = 13 Then
            pvFields.DateFrom = Decimal.Negate(pvFields.DateFrom)
        End If
        sb = New StringBuilder(4)
        ' Offsets 69 to 72, decoded like DateFrom.
        digit = CInt((pvFieldsIntern.DateToBytes(3) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 4
            bt = pvFieldsIntern.DateToBytes(4 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.DateTo = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.DateToBytes(3) And 15
        If digit = 13 Then
            pvFields.DateTo = Decimal.Negate(pvFields.DateTo)
        End If
        sb = New StringBuilder(3)
        ' Offsets 74 to 76, five whole digits.
        digit = CInt((pvFieldsIntern.TimeFromBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            bt = pvFieldsIntern.TimeFromBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.TimeFrom = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.TimeFromBytes(2) And 15
        If digit = 13 Then
            pvFields.TimeFrom = Decimal.Negate(pvFields.TimeFrom)
        End If
        sb = New StringBuilder(3)
        ' Offsets 78 to 80, five whole digits.
        digit = CInt((pvFieldsIntern.TimeToBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            bt = pvFieldsIntern.TimeToBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.TimeTo = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.TimeToBytes(2) And 15
        If digit = 13 Then
            pvFields.TimeTo = Decimal.Negate(pvFields.TimeTo)
        End If
        sb = New StringBuilder(1)
        ' Offset 82, one digit and a sign.
        digit = CInt((pvFieldsIntern.WeekDayBytes(0) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 1
            bt = pvFieldsIntern.WeekDayBytes(1 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxwotag = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.WeekDayBytes(0) And 15
        If digit = 13 Then
            pvFields.fldarxwotag = Decimal.Negate(pvFields.fldarxwotag)
        End If
        sb = New StringBuilder(1)
        ' Offset 84, one digit and a sign.
        digit = CInt((pvFieldsIntern.PrintNumberBytes(0) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 1
            bt = pvFieldsIntern.PrintNumberBytes(1 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxprnr = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.PrintNumberBytes(0) And 15
        If digit = 13 Then
            pvFields.fldarxprnr = Decimal.Negate(pvFields.fldarxprnr)
        End If
        sb = New StringBuilder(2)
        ' Offsets 86 and 87, three digits.
        digit = CInt((pvFieldsIntern.LineNumberBytes(1) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 2
            bt = pvFieldsIntern.LineNumberBytes(2 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxlinr = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.LineNumberBytes(1) And 15
        If digit = 13 Then
            pvFields.fldarxlinr = Decimal.Negate(pvFields.fldarxlinr)
        End If
        sb = New StringBuilder(5)
        ' Five bytes give the sign byte plus four more, nine digits in all.
        digit = CInt((pvFieldsIntern.ListPriceBytes(4) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 5
            ' 5 - i runs from byte 3 down to byte 0.
            bt = pvFieldsIntern.ListPriceBytes(5 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        ' Nine digits with the separator after the sixth: six integer and three decimal
        ' places, matching F3 on write. Example: bytes 00 00 12 34 5C give 000012345, read as
        ' 000012.345 = 12.345.
        pvFields.ListPrice = Decimal.Parse(sb.Insert(6, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        ' With a final byte of 5D instead of 5C, the same digits read as -12.345.
        digit = pvFieldsIntern.ListPriceBytes(4) And 15
        If digit = 13 Then
            pvFields.ListPrice = Decimal.Negate(pvFields.ListPrice)
        End If
        If pvTrimStrings Then
            ' Trimming matters most for this 700-character field: without it, a short value comes
            ' back followed by hundreds of spaces.
            pvFields.fldarxliarnr = New String(pvFieldsIntern.ListArticleChars).Trim()
        Else
            pvFields.fldarxliarnr = New String(pvFieldsIntern.ListArticleChars)
        End If
        sb = New StringBuilder(3)
        ' Offsets 796 to 798 of the record.
        digit = CInt((pvFieldsIntern.RecipeArticleBytes(2) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 3
            bt = pvFieldsIntern.RecipeArticleBytes(3 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        pvFields.fldarxrezeptarnr = Decimal.Parse(sb.ToString())
        digit = pvFieldsIntern.RecipeArticleBytes(2) And 15
        If digit = 13 Then
            pvFields.fldarxrezeptarnr = Decimal.Negate(pvFields.fldarxrezeptarnr)
        End If
        sb = New StringBuilder(4)
        ' Offsets 800 to 803 of the record.
        digit = CInt((pvFieldsIntern.RecipeQuantityBytes(3) And 240) / 16)
        sb.Insert(0, digit)
        For i = 2 To 4
            bt = pvFieldsIntern.RecipeQuantityBytes(4 - i)
            digit = bt And 15
            sb.Insert(0, digit)
            digit = CInt((bt And 240) / 16)
            sb.Insert(0, digit)
        Next
        ' Seven digits with the separator after the third: three integer and four decimal
        ' places, matching F4 on write. Example: bytes 00 12 50 0C give 0012500, read as
        ' 001.2500 = 1.25.
        pvFields.fldarxrezeptmenge = Decimal.Parse(sb.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString())
        digit = pvFieldsIntern.RecipeQuantityBytes(3) And 15
        If digit = 13 Then
            pvFields.fldarxrezeptmenge = Decimal.Negate(pvFields.fldarxrezeptmenge)
        End If
        If pvTrimStrings Then
            pvFields.fldarxrezepteinheit = New String(pvFieldsIntern.RecipeUnitChars).Trim()
        Else
            pvFields.fldarxrezepteinheit = New String(pvFieldsIntern.RecipeUnitChars)
        End If
        If pvTrimStrings Then
            pvFields.fldarxrezeptlanr = New String(pvFieldsIntern.RecipeSupplierChars).Trim()
        Else
            pvFields.fldarxrezeptlanr = New String(pvFieldsIntern.RecipeSupplierChars)
        End If
        If pvTrimStrings Then
            ' A text field read with TrimStrings off keeps its full width, so the next StructtoDB
            ' writes it back unchanged. With trimming on, leading spaces are lost, and PadRight on
            ' write restores only the trailing ones.
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars).Trim()
        Else
            pvFields.fldfiller = New String(pvFieldsIntern.FillerChars)
        End If
    End Sub

    ''' <summary>
    ''' Encodes every property of Fields into pvFieldsIntern and marshals it into the buffer at
    ''' pPtr2. It writes into the byte arrays by index, so it relies on initi having created
    ''' them when no record has been read yet. Numbers are written in the layout DBtoStruct
    ''' reads. The last byte gets sign nibble 12 for positive or 13 for negative, with the final
    ''' digit above it. Earlier bytes take two digits each, moving towards the front, and
    ''' leading bytes no digit reaches are set to zero.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' pos walks the digit string from right to left, and idx walks the byte array from back to
        ' front.
        Dim idx, pos As Integer
        ' F0 writes no decimal places, so a fractional value is rounded to a whole number
        ' before it is packed.
        Dim txt As String = pvFields.ArxNumber.ToString("F0")
        Dim hi, lo, sign As Integer
        ' The sign is taken before the digit filter below strips the minus sign. Swapping the
        ' two steps would store every value as positive.
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        ' Keeps digits only, so the minus sign and any culture-specific separators never reach
        ' the nibbles.
        For pos = txt.Length - 1 To 0 Step -1
            ' Removing characters from the end backwards keeps the indexes still to be visited
            ' valid while characters are cut.
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        ' idx is the next byte to take a digit pair, counting down from the byte in front of
        ' the sign byte.
        idx = 1
        ' txt always has at least one character here, because F0 of any Decimal yields at least
        ' one digit, so txt.Length - 1 is a valid index.
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.ArxNumberBytes(2) = CByte(sign + hi * 16)
        ' pos now points at the digit before the last. For a one-digit value it becomes -1, and
        ' both the pair loop and the single-digit step are skipped.
        pos = txt.Length - 2
        ' Example for 1234 in this three-byte field: the sign byte becomes 4C, this loop
        ' writes 23 into byte 1, and the step below puts the remaining 1 into byte 0, giving
        ' 01 23 4C.
        Do While pos > 0 And idx >= 0
            ' The pair takes txt(pos) as the low nibble and txt(pos - 1) as the high one, so the
            ' digits keep their left-to-right order within the byte.
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.ArxNumberBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        ' A leftover single digit goes into the low nibble of the next byte, and its high
        ' nibble stays zero.
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.ArxNumberBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        ' Zero-fills the bytes no digit reached, so digits from an earlier record never
        ' survive into this one. For the value 0 only the sign byte, 0C, is nonzero.
        For idx = idx To 0 Step -1
            pvFieldsIntern.ArxNumberBytes(idx) = 0
        Next
        ' The line number uses the same three-byte template as ArxNumber.
        txt = pvFields.fldarxzeilennr.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        ' idx is 1 again: bytes 1 and 0 lie in front of the sign byte.
        idx = 1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        ' Example for 20: the sign byte becomes 0C, the single-digit step puts 2 into byte 1, and
        ' byte 0 is zero-filled, giving 00 02 0C.
        pvFieldsIntern.ArxLineNumberBytes(2) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.ArxLineNumberBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.ArxLineNumberBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.ArxLineNumberBytes(idx) = 0
        Next
        ' Each nullable byte is set to 0 before its field is written; DBtoStruct never reads
        ' these bytes.
        pvFieldsIntern.z_006_arxfolgemenge_nullable = 0
        ' Offsets 7 to 9 of the record.
        txt = pvFields.fldarxfolgemenge.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        ' A value of 123456 overflows the five digits: the pair loop fills bytes 1 and 0 with 45
        ' and 23, idx reaches -1, and the leading 1 is never written.
        pvFieldsIntern.FollowQuantityBytes(2) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.FollowQuantityBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.FollowQuantityBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.FollowQuantityBytes(idx) = 0
        Next
        pvFieldsIntern.z_010_arxfolgearnr_nullable = 0
        ' Offsets 11 to 13 of the record.
        txt = pvFields.FollowArticleNumber.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.FollowArticleNumberBytes(2) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.FollowArticleNumberBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.FollowArticleNumberBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.FollowArticleNumberBytes(idx) = 0
        Next
        pvFieldsIntern.z_014_arxfolgeart_nullable = 0
        ' PadRight brings a shorter string up to the SizeConst width, since the marshaler
        ' expects a full-length array. A Nothing value stops the write here with a
        ' NullReferenceException.
        pvFieldsIntern.FollowTypeChars = pvFields.fldarxfolgeart.PadRight(1).ToCharArray()
        pvFieldsIntern.z_016_arxfolgeschank_nullable = 0
        ' One-byte field at offset 17.
        txt = pvFields.fldarxfolgeschank.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        ' With idx at -1, a one-byte field stores only the sign and a single digit.
        idx = -1
        ' For 7 this gives 7C, and for -7 it gives 7D.
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.FollowDraughtAmountBytes(0) = CByte(sign + hi * 16)
        ' With idx at -1 neither the pair loop nor the single-digit step can run, and the
        ' zero-fill loop has nothing to fill.
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.FollowDraughtAmountBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.FollowDraughtAmountBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.FollowDraughtAmountBytes(idx) = 0
        Next
        pvFieldsIntern.z_018_arxzapfhahn_nullable = 0
        ' Tap number, the same one-byte form at offset 19.
        txt = pvFields.TapNumber.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = -1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        ' Example: 12 is written as 2C, keeping only its last digit.
        pvFieldsIntern.TapNumberBytes(0) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.TapNumberBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.TapNumberBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.TapNumberBytes(idx) = 0
        Next
        pvFieldsIntern.z_020_arxbonterminal_nullable = 0
        ' Offset 21, one digit and a sign.
        txt = pvFields.fldarxbonterminal.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = -1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.BonTerminalBytes(0) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.BonTerminalBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.BonTerminalBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.BonTerminalBytes(idx) = 0
        Next
        pvFieldsIntern.z_022_arxgleichmenge_nullable = 0
        ' Offsets 23 to 25 of the record.
        txt = pvFields.fldarxgleichmenge.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.EqualQuantityBytes(2) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.EqualQuantityBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.EqualQuantityBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.EqualQuantityBytes(idx) = 0
        Next
        pvFieldsIntern.z_026_arxgleicharnr_nullable = 0
        ' Offsets 27 to 29 of the record.
        txt = pvFields.fldarxgleicharnr.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.EqualArticleNumberBytes(2) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.EqualArticleNumberBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.EqualArticleNumberBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.EqualArticleNumberBytes(idx) = 0
        Next
        pvFieldsIntern.z_030_arxpauwgnr_nullable = 0
        ' Two-byte field at offsets 31 and 32.
        txt = pvFields.FlatRateGroupNumber.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        ' With idx at 0 the pair loop runs at most once. A two-byte field gets its last digit in
        ' the sign byte and at most two more digits in byte 0.
        idx = 0
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        ' For 5 the sign byte is 5C. The single-digit step is skipped because pos is -1, and the
        ' zero fill clears byte 0, giving 00 5C.
        pvFieldsIntern.FlatRateGroupBytes(1) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.FlatRateGroupBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        ' For 12 the sign byte takes the 2. The pair loop is skipped because pos is 0, and this
        ' step puts the 1 into byte 0, giving 01 2C.
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.FlatRateGroupBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.FlatRateGroupBytes(idx) = 0
        Next
        pvFieldsIntern.z_033_arxpauprozent_nullable = 0
        ' F3 keeps three decimals so the digits line up with the separator position DBtoStruct
        ' inserts. Example: 12.5 becomes 12.500, then the digits 12500, then bytes 00 12 50
        ' 0C.
        txt = pvFields.fldarxpauprozent.ToString("F3")
        ' F3 text keeps its minus sign, so -12.5 gets sign 13 and the bytes 00 12 50 0D.
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        ' idx 2 is the byte in front of the sign byte of this four-byte field.
        idx = 2
        ' For 12.500 the digits are 12500: the final 0 goes into the sign byte, 50 and 12 go into
        ' bytes 2 and 1, and byte 0 is zero-filled.
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.FlatRatePercentBytes(3) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.FlatRatePercentBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.FlatRatePercentBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.FlatRatePercentBytes(idx) = 0
        Next
        pvFieldsIntern.z_038_arxbeilarnr_nullable = 0
        ' Offsets 39 to 41 of the record.
        txt = pvFields.fldarxbeilarnr.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.AttachmentArticleBytes(2) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.AttachmentArticleBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.AttachmentArticleBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.AttachmentArticleBytes(idx) = 0
        Next
        pvFieldsIntern.z_042_arxbeilgr_nullable = 0
        ' One character at offset 43. An empty group becomes a single space.
        pvFieldsIntern.AttachmentGroupChars = pvFields.AttachmentGroup.PadRight(1).ToCharArray()
        pvFieldsIntern.z_044_arxvorarnr_nullable = 0
        ' Offsets 45 to 47 of the record.
        txt = pvFields.fldarxvorarnr.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.PreviousArticleBytes(2) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.PreviousArticleBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.PreviousArticleBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.PreviousArticleBytes(idx) = 0
        Next
        pvFieldsIntern.z_048_arxnacharnr_nullable = 0
        ' Offsets 49 to 51 of the record.
        txt = pvFields.fldarxnacharnr.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.NextArticleBytes(2) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.NextArticleBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.NextArticleBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.NextArticleBytes(idx) = 0
        Next
        pvFieldsIntern.z_052_arxwgnr_nullable = 0
        ' Two-byte field at offsets 53 and 54.
        txt = pvFields.ProductGroupNumber.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 0
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.ProductGroupBytes(1) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.ProductGroupBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.ProductGroupBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.ProductGroupBytes(idx) = 0
        Next
        pvFieldsIntern.z_055_arxdiv_nullable = 0
        ' Four characters, so AB is stored as AB followed by two spaces.
        pvFieldsIntern.DivisionChars = pvFields.Division.PadRight(4).ToCharArray()
        pvFieldsIntern.z_060_arxexporttofil_nullable = 0
        ' Offsets 61 and 62, three digits.
        txt = pvFields.fldarxexporttofil.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 0
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.ExportToFileBytes(1) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.ExportToFileBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.ExportToFileBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.ExportToFileBytes(idx) = 0
        Next
        pvFieldsIntern.z_063_arxdatv_nullable = 0
        ' Seven whole digits at offsets 64 to 67. F0 leaves no decimal places, unlike the
        ' percentage field of the same size.
        txt = pvFields.DateFrom.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        ' idx is 2, as for the other four-byte fields. 123456 puts 45, 23 and 01 into bytes 2, 1
        ' and 0 and 6C into the sign byte, the layout DBtoStruct reads back as 123456.
        idx = 2
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.DateFromBytes(3) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.DateFromBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.DateFromBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.DateFromBytes(idx) = 0
        Next
        pvFieldsIntern.z_068_arxdatb_nullable = 0
        ' Offsets 69 to 72, packed like DateFrom.
        txt = pvFields.DateTo.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 2
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.DateToBytes(3) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.DateToBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.DateToBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.DateToBytes(idx) = 0
        Next
        pvFieldsIntern.z_073_arxuhrzv_nullable = 0
        ' Offsets 74 to 76 of the record.
        txt = pvFields.TimeFrom.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.TimeFromBytes(2) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.TimeFromBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.TimeFromBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.TimeFromBytes(idx) = 0
        Next
        pvFieldsIntern.z_077_arxuhrzb_nullable = 0
        ' Offsets 78 to 80 of the record.
        txt = pvFields.TimeTo.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.TimeToBytes(2) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.TimeToBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.TimeToBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.TimeToBytes(idx) = 0
        Next
        pvFieldsIntern.z_081_arxwotag_nullable = 0
        ' Offset 82, one digit and a sign.
        txt = pvFields.fldarxwotag.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = -1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.WeekDayBytes(0) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.WeekDayBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.WeekDayBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.WeekDayBytes(idx) = 0
        Next
        pvFieldsIntern.z_083_arxprnr_nullable = 0
        ' Offset 84, one digit and a sign.
        txt = pvFields.fldarxprnr.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = -1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.PrintNumberBytes(0) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.PrintNumberBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.PrintNumberBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.PrintNumberBytes(idx) = 0
        Next
        pvFieldsIntern.z_085_arxlinr_nullable = 0
        ' Offsets 86 and 87, three digits.
        txt = pvFields.fldarxlinr.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 0
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.LineNumberBytes(1) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.LineNumberBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.LineNumberBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.LineNumberBytes(idx) = 0
        Next
        pvFieldsIntern.z_088_arxliekp_nullable = 0
        ' F3 matches the six-plus-three digit split DBtoStruct reads back.
        txt = pvFields.ListPrice.ToString("F3")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        ' idx is 3: four bytes lie in front of the sign byte. For 12.345 the digits 12345 give 00
        ' 00 12 34 5C, with the two leading bytes zero-filled.
        idx = 3
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.ListPriceBytes(4) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.ListPriceBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.ListPriceBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.ListPriceBytes(idx) = 0
        Next
        pvFieldsIntern.z_094_arxliarnr_nullable = 0
        ' Padded to 700 characters, so the whole field is rewritten on every insert or update,
        ' replacing whatever longer text an earlier record held.
        pvFieldsIntern.ListArticleChars = pvFields.fldarxliarnr.PadRight(700).ToCharArray()
        pvFieldsIntern.z_795_arxrezeptarnr_nullable = 0
        ' Offsets 796 to 798 of the record.
        txt = pvFields.fldarxrezeptarnr.ToString("F0")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        idx = 1
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.RecipeArticleBytes(2) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.RecipeArticleBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.RecipeArticleBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.RecipeArticleBytes(idx) = 0
        Next
        pvFieldsIntern.z_799_arxrezeptmenge_nullable = 0
        ' F4 matches the three-plus-four split DBtoStruct reads back. Any further decimals are
        ' rounded away here.
        txt = pvFields.fldarxrezeptmenge.ToString("F4")
        If txt(0) = "-" Then
            sign = 13
        Else
            sign = 12
        End If
        For pos = txt.Length - 1 To 0 Step -1
            If Not lybtrcom.Translate.Cmmn_IsDigit(txt(pos)) Then
                txt = txt.Remove(pos, 1)
            End If
        Next
        ' For 1.25 the F4 text 1.2500 gives the digits 12500 and the bytes 00 12 50 0C, the same
        ' bytes as 12.5 in the percentage field, but read back with the separator after three
        ' digits.
        idx = 2
        hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(txt.Length - 1))
        pvFieldsIntern.RecipeQuantityBytes(3) = CByte(sign + hi * 16)
        pos = txt.Length - 2
        Do While pos > 0 And idx >= 0
            lo = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos))
            hi = lybtrcom.Translate.Cmmn_ChrToInt(txt(pos - 1))
            pvFieldsIntern.RecipeQuantityBytes(idx) = CByte(lo + hi * 16)
            idx -= 1
            pos -= 2
        Loop
        If pos >= 0 And idx >= 0 Then
            pvFieldsIntern.RecipeQuantityBytes(idx) = CByte(lybtrcom.Translate.Cmmn_ChrToInt(txt(pos)))
            idx -= 1
        End If
        For idx = idx To 0 Step -1
            pvFieldsIntern.RecipeQuantityBytes(idx) = 0
        Next
        pvFieldsIntern.z_804_arxrezepteinheit_nullable = 0
        ' Two characters at offsets 805 and 806.
        pvFieldsIntern.RecipeUnitChars = pvFields.fldarxrezepteinheit.PadRight(2).ToCharArray()
        pvFieldsIntern.z_807_arxrezeptlanr_nullable = 0
        ' Two characters at offsets 808 and 809.
        pvFieldsIntern.RecipeSupplierChars = pvFields.fldarxrezeptlanr.PadRight(2).ToCharArray()
        pvFieldsIntern.z_810_filler_nullable = 0
        ' A filler read earlier with TrimStrings off is written back as the same 189 characters.
        pvFieldsIntern.FillerChars = pvFields.fldfiller.PadRight(189).ToCharArray()
        ' Copies the structure into the caller's unmanaged buffer, which must hold at least
        ' 1000 bytes.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' Opens DataPath with the given mode, operation 0. The path and owner name go to the
    ''' engine as zero-terminated ANSI strings in unmanaged buffers that are freed before
    ''' returning. The result is the engine status, with 0 treated as success throughout this
    ''' class. The ClientId overloads pass the id through BTRCALLID and otherwise match their
    ''' plain counterparts.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Int16
        Dim ownerPtr As IntPtr
        Dim ownerLen As Int16
        ' The path gets one extra character, which the zero terminator below overwrites. The
        ' last allocated byte is never written.
        Dim fileName As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim filePtr As IntPtr
        ' Example: d:\a.mkd plus the extra space is 9 bytes, so 10 are allocated. All 9 are
        ' copied, and byte 8, the space, becomes the zero terminator.
        Dim fileLen As Int16 = CShort(Encoding.Default.GetByteCount(fileName) + 1)
        filePtr = Marshal.AllocHGlobal(fileLen)
        ' An owner made of spaces only counts as none: no buffer is allocated and the length
        ' is 0.
        If pvOwnerName.Trim().Length = 0 Then
            ownerLen = 0
            ownerPtr = IntPtr.Zero
        Else
            ' The owner length includes the terminating zero byte.
            ownerLen = CShort(pvOwnerName.Length + 1)
            ' Example: owner abc gives length 4, three copied bytes and a zero at index 3.
            ownerPtr = Marshal.AllocHGlobal(ownerLen)
            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, ownerPtr, ownerLen - 1)
            lybtrcom.Translate.Cmmn_WriteByte(ownerPtr, ownerLen - 1, 0)
        End If
        Marshal.Copy(Encoding.Default.GetBytes(fileName), 0, filePtr, fileLen - 1)
        lybtrcom.Translate.Cmmn_WriteByte(filePtr, fileLen - 2, 0)
        ' The path travels in the key buffer, passed with length 255.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(0, pvPB, ownerPtr, ownerLen, filePtr, 255, CShort(Mode), ClientId)
        ' Freed only when it was allocated above.
        If ownerLen > 0 Then
            Marshal.FreeHGlobal(ownerPtr)
        End If
        Marshal.FreeHGlobal(filePtr)
        Return status
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload above, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim ownerPtr As IntPtr
        Dim ownerLen As Int16
        Dim fileName As String = pvDataPath & lybtrcom.Translate.Cmmn_GetChar(32)
        Dim filePtr As IntPtr
        Dim fileLen As Int16 = CShort(Encoding.Default.GetByteCount(fileName) + 1)
        filePtr = Marshal.AllocHGlobal(fileLen)
        If pvOwnerName.Trim().Length = 0 Then
            ownerLen = 0
            ownerPtr = IntPtr.Zero
        Else
            ownerLen = CShort(pvOwnerName.Length + 1)
            ownerPtr = Marshal.AllocHGlobal(ownerLen)
            Marshal.Copy(Encoding.Default.GetBytes(pvOwnerName), 0, ownerPtr, ownerLen - 1)
            lybtrcom.Translate.Cmmn_WriteByte(ownerPtr, ownerLen - 1, 0)
        End If
        Marshal.Copy(Encoding.Default.GetBytes(fileName), 0, filePtr, fileLen - 1)
        lybtrcom.Translate.Cmmn_WriteByte(filePtr, fileLen - 2, 0)
        Dim status As Int16 = lybtrcom.Func.BTRCALL(0, pvPB, ownerPtr, ownerLen, filePtr, 255, CShort(Mode))
        If ownerLen > 0 Then
            Marshal.FreeHGlobal(ownerPtr)
        End If
        Marshal.FreeHGlobal(filePtr)
        Return status
    End Function
    ''' <summary>
    ''' Close sends only the position block, with no data or key buffer.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 0
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(1, pvPB, Nothing, dataLen, IntPtr.Zero, 0, 0, ClientId)
        Return status
    End Function
    ''' <summary>
    ''' Plain counterpart of the close above, with the same empty buffers.
    ''' </summary>
    Public Overridable Function btrClose() As Int16
        Dim dataLen As Int16 = 0
        Dim status As Int16 = lybtrcom.Func.BTRCALL(1, pvPB, Nothing, dataLen, IntPtr.Zero, 0, 0)
        Return status
    End Function
    ''' <summary>
    ''' Encodes Fields into a 1000-byte buffer and inserts it, operation 2. On success the
    ''' engine returns the record's key in the key buffer. Both buffers are freed before
    ''' returning, on failure too.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        ' A length of 1000 matches the structure size, so StructureToPtr fills the whole data
        ' buffer.
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        ' pbKBL, 255 bytes, sizes the key buffer for every keyed call in this class. KBtoVar reads
        ' only its first six bytes.
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' The Try starts after both allocations, so the Finally frees exactly the two buffers that
        ' exist.
        Try
            ' An exception in StructtoDB, such as one raised by a Nothing string field, skips the
            ' engine call but still reaches the Finally.
            StructtoDB(dataPtr)
            Dim status As Int16 = lybtrcom.Func.BTRCALLID(2, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
            ' The key buffer is read back only for a real key number; with NoCurrencyChange (-1)
            ' it is skipped.
            If Key_nr >= 0 AndAlso status = 0 Then
                KBtoVar(keyPtr, CShort(Key_nr))
            End If
            ' The status is returned as is. A nonzero value leaves Keys unchanged and Fields as
            ' the caller set it.
            Return status
        Finally
            Marshal.FreeHGlobal(keyPtr)
            Marshal.FreeHGlobal(dataPtr)
        End Try
    End Function
    ''' <summary>
    ''' Same as above without a client id.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(dataPtr)
            Dim status As Int16 = lybtrcom.Func.BTRCALL(2, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso status = 0 Then
                KBtoVar(keyPtr, CShort(Key_nr))
            End If
            Return status
        Finally
            Marshal.FreeHGlobal(keyPtr)
            Marshal.FreeHGlobal(dataPtr)
        End Try
    End Function
    ''' <summary>
    ''' Same flow as btrInsert with operation 3. It acts on the record the position block
    ''' currently holds, so a read has to come first.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        ' The whole 1000-byte image is re-encoded from Fields, so fields left untouched since the
        ' read are written back with their decoded values.
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(dataPtr)
            Dim status As Int16 = lybtrcom.Func.BTRCALLID(3, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
            If Key_nr >= 0 AndAlso status = 0 Then
                KBtoVar(keyPtr, CShort(Key_nr))
            End If
            Return status
        Finally
            Marshal.FreeHGlobal(keyPtr)
            Marshal.FreeHGlobal(dataPtr)
        End Try
    End Function
    ''' <summary>
    ''' Same as above without a client id.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(dataPtr)
            Dim status As Int16 = lybtrcom.Func.BTRCALL(3, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
            If Key_nr >= 0 AndAlso status = 0 Then
                KBtoVar(keyPtr, CShort(Key_nr))
            End If
            Return status
        Finally
            Marshal.FreeHGlobal(keyPtr)
            Marshal.FreeHGlobal(dataPtr)
        End Try
    End Function
    ''' <summary>
    ''' Deletes the current record of the position block, operation 4.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 0
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(4, pvPB, Nothing, dataLen, IntPtr.Zero, 0, 0, ClientId)
        Return status
    End Function
    Public Overridable Function btrDelete() As Int16
        Dim dataLen As Int16 = 0
        Dim status As Int16 = lybtrcom.Func.BTRCALL(4, pvPB, Nothing, dataLen, IntPtr.Zero, 0, 0)
        Return status
    End Function
    ''' <summary>
    ''' Delegates with no lock, so the code sent stays 5.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Fills the key buffer with VartoKB and reads with operation 5 plus the lock bias. On
    ''' status 0 it decodes the record into Fields and the returned key into Keys.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' Lock_Bias + 5 is an enum sum narrowed by CShort. The largest value, 405, fits.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 5), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        ' A failed read leaves Fields and Keys as they were. Decoding happens before the frees
        ' below because DBtoStruct and KBtoVar read from these buffers.
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        ' The key buffer is freed first, then the data buffer. Neither is kept between calls.
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    ''' <summary>
    ''' Plain counterpart of the overload above, sent through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 5), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    ''' <summary>
    ''' Operation 6 plus the lock bias, with the same flow as btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Each call allocates and fills a fresh key buffer, unlike the KeyBuffer overloads below,
        ' which keep the buffer the engine returned between calls.
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    ''' <summary>
    ''' Same as above without a client id.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Lets the caller keep one key buffer across a run of calls. When KeyBuffer is
    ''' IntPtr.Zero, a pbKBL-byte buffer is allocated, filled by VartoKB and handed back through
    ''' the ByRef argument. Later calls pass it unchanged to the engine. This method never frees
    ''' it: the caller owns it and releases it with Marshal.FreeHGlobal. Keys is not updated by
    ''' these overloads.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Int16
        ' IntPtr.Zero marks the first call of a run. Any other value is taken as a buffer from an
        ' earlier call.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            status = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If status = 0 Then
                ' Only Fields is updated. The returned key stays in KeyBuffer for the next call.
                DBtoStruct(dataPtr, dataLen)
            End If
        Else
            ' VartoKB is not called, so the buffer is sent exactly as the previous call left it.
            status = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        End If
        ' Only the data buffer is freed. KeyBuffer outlives the call, even when the status is
        ' nonzero.
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    ''' <summary>
    ''' Same as the ClientId overload above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            status = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        Else
            status = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 6), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        End If
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    ''' <summary>
    ''' Runs with no lock. KeyBuffer is passed ByRef, so a buffer allocated inside reaches the
    ''' caller.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 7 plus the lock bias, with the same flow as btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Operation 7 plus Lock_Bias. With Multiple_Wait_Record_Lock that is 307.
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Same caller-owned key buffer rules as the matching btrGetNext overload; the caller frees
    ''' a buffer allocated here.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Int16
        ' As in btrGetNext, IntPtr.Zero starts a run, and the caller frees the buffer when the run
        ' ends.
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            status = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        Else
            status = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr), ClientId)
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        End If
        ' Only the data buffer is released here.
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Int16
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CShort(Key_nr))
            status = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        Else
            status = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 7), pvPB, dataPtr, dataLen, KeyBuffer, pbKBL, CShort(Key_nr))
            If status = 0 Then
                DBtoStruct(dataPtr, dataLen)
            End If
        End If
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 8 plus the lock bias, with the same flow as btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Example: Single_Wait_Record_Lock sends 108.
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 8), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 8), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 9 plus the lock bias, with the same flow as btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' 9 plus the bias. A failed search leaves Fields and Keys as they were.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 9), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 9), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 10 plus the lock bias, with the same flow as btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' 10 plus the bias. Fields and Keys change only on status 0.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 10), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 10), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 11 plus the lock bias, with the same flow as btrGetEqual.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        ' 11 plus the bias. Fields and Keys change only on status 0.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 11), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 11), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 12 plus the lock bias. There is no VartoKB here: the key buffer goes in unset
    ''' and comes back with the first record's key, which KBtoVar copies into Keys.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        ' The buffer holds whatever AllocHGlobal left there. Only its length matters to this call.
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' 12 plus the bias.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 12), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 12), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 13 plus the lock bias. As with btrGetFirst, the key buffer is only read back,
    ''' never filled first.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' 13 plus the bias.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 13), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 13), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    ''' <summary>
    ''' Operation 15. Reads only the leading fixed fields of the returned statistics: record
    ''' length (Int16 at 0), page size (Int16 at 2), index count (byte 4), file version (byte 5)
    ''' and record count (Int32 at 6). On a nonzero status, StatInformation keeps its previous
    ''' values. There is no ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        ' 1000 bytes receive the statistics, and only the first 10 are read.
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim status As Int16 = lybtrcom.Func.BTRCALL(15, pvPB, dataPtr, dataLen, keyPtr, pbKBL, -1)
        ' The five checks repeat the same test, so either all five fields change or none does.
        If status = 0 Then
            pvStatInfo.RecordLength = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 0)
        End If
        If status = 0 Then
            pvStatInfo.PageSize = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 2)
        End If
        If status = 0 Then
            pvStatInfo.NrOfIndexes = lybtrcom.Translate.Cmmn_ReadByte(dataPtr, 4)
        End If
        If status = 0 Then
            pvStatInfo.FileVersion = lybtrcom.Translate.Cmmn_ReadByte(dataPtr, 5)
        End If
        If status = 0 Then
            ' Int32 at offset 6, covering bytes 6 to 9.
            pvStatInfo.RecordCount = lybtrcom.Translate.Cmmn_ReadInt32(dataPtr, 6)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    ''' <summary>
    ''' Operation 17. The directory goes in the key buffer as a zero-terminated string. No
    ''' position block is needed, so Nothing is passed.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Int16
        ' One extra byte holds the terminator. An empty Directory gives a one-byte buffer
        ' containing only zero.
        Dim dirPtr As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        ' GetByteCount and GetBytes work on the same string, so the copy length equals the encoded
        ' length.
        Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, dirPtr, Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(dirPtr, Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim dataLen As Int16 = 0
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(17, Nothing, IntPtr.Zero, dataLen, dirPtr, 0, 0, ClientId)
        Marshal.FreeHGlobal(dirPtr)
        Return status
    End Function
    ''' <summary>
    ''' Same steps without a client id.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim dirPtr As IntPtr = Marshal.AllocHGlobal(Encoding.Default.GetByteCount(pvDirectory) + 1)
        Marshal.Copy(Encoding.Default.GetBytes(pvDirectory), 0, dirPtr, Encoding.Default.GetByteCount(pvDirectory))
        lybtrcom.Translate.Cmmn_WriteByte(dirPtr, Encoding.Default.GetByteCount(pvDirectory), 0)
        Dim dataLen As Int16 = 0
        Dim status As Int16 = lybtrcom.Func.BTRCALL(17, Nothing, IntPtr.Zero, dataLen, dirPtr, 0, 0)
        Marshal.FreeHGlobal(dirPtr)
        Return status
    End Function
    ''' <summary>
    ''' Operation 18. The drive number travels as the key number. On success, the
    ''' zero-terminated result in the pbKBL-byte buffer replaces Directory.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId As Byte()) As Int16
        ' pbKBL bytes, 255, receive the directory.
        Dim dirPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim dataLen As Int16 = 0
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(18, Nothing, IntPtr.Zero, dataLen, dirPtr, pbKBL, Disk_Drive_nr, ClientId)
        If status = 0 Then
            ' PtrToStringAnsi stops at the first zero byte, so only the text before it becomes
            ' Directory.
            pvDirectory = Marshal.PtrToStringAnsi(dirPtr)
        End If
        Marshal.FreeHGlobal(dirPtr)
        Return status
    End Function
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim dirPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        Dim dataLen As Int16 = 0
        Dim status As Int16 = lybtrcom.Func.BTRCALL(18, Nothing, IntPtr.Zero, dataLen, dirPtr, pbKBL, Disk_Drive_nr)
        If status = 0 Then
            pvDirectory = Marshal.PtrToStringAnsi(dirPtr)
        End If
        Marshal.FreeHGlobal(dirPtr)
        Return status
    End Function
    ''' <summary>
    ''' Operation 22. Position must point to at least 4 bytes of unmanaged memory, which receive
    ''' the current record's position.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Int16
        ' Position itself serves as the data buffer. This method neither allocates nor frees it.
        Dim dataLen As Int16 = 4
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(22, pvPB, Position, dataLen, IntPtr.Zero, 0, 0, ClientId)
        Return status
    End Function
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        Dim dataLen As Int16 = 4
        Dim status As Int16 = lybtrcom.Func.BTRCALL(22, pvPB, Position, dataLen, IntPtr.Zero, 0, 0)
        Return status
    End Function
    ''' <summary>
    ''' With no lock, the code sent is 23.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 23 plus the lock bias. The first 4 bytes at Position are copied into the start
    ''' of the data buffer, which the engine then overwrites with the record. Keys is not
    ''' updated.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Copies 4 bytes from Position, so the buffer that btrGetPosition filled can be passed
        ' straight in.
        lybtrcom.Translate.Cmmn_WriteInt32(dataPtr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 23), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt32(dataPtr, 0, lybtrcom.Translate.Cmmn_ReadInt32(Position, 0))
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 23), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrStepNext(ByVal ClientId As Byte()) As Int16
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 24 plus the lock bias. Steps without a key buffer, so only Fields changes.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        ' Key number 0 and an empty key buffer are sent, so the step depends neither on Keys nor
        ' on any key value.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 24), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 24), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    ''' <summary>
    ''' Operation 27. A 4-byte data length is sent only when Position is nonzero. For IntPtr,
    ''' Nothing and IntPtr.Zero are the same value.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            dataLen = 0
        Else
            ' 4 bytes, the size btrGetPosition fills.
            dataLen = 4
        End If
        ' Position goes as the data buffer, the key buffer is empty, and UnlockKey is the key
        ' number.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(27, pvPB, Position, dataLen, IntPtr.Zero, 0, CShort(UnlockKey), ClientId)
        Return status
    End Function
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim dataLen As Int16
        If Position = Nothing OrElse Position = IntPtr.Zero Then
            dataLen = 0
        Else
            dataLen = 4
        End If
        Dim status As Int16 = lybtrcom.Func.BTRCALL(27, pvPB, Position, dataLen, IntPtr.Zero, 0, CShort(UnlockKey))
        Return status
    End Function
    ''' <summary>
    ''' Operation 30, with no data or key buffer.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 0
        ' Uses this instance's position block, so it acts on the file this instance opened.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(30, pvPB, IntPtr.Zero, dataLen, IntPtr.Zero, 0, 0, ClientId)
        Return status
    End Function
    Public Overridable Function btrClearOwner() As Int16
        Dim dataLen As Int16 = 0
        Dim status As Int16 = lybtrcom.Func.BTRCALL(30, pvPB, IntPtr.Zero, dataLen, IntPtr.Zero, 0, 0)
        Return status
    End Function
    Public Overridable Function btrStepFirst(ByVal ClientId As Byte()) As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 plus the lock bias. Only Fields changes.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        ' 33 plus the bias.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 33), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 33), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrStepLast(ByVal ClientId As Byte()) As Int16
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 plus the lock bias. Only Fields changes.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        ' 34 plus the bias.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 34), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 34), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrStepPrevious(ByVal ClientId As Byte()) As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 35 plus the lock bias. Only Fields changes.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        ' 35 plus the bias.
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 35), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0, ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 35), pvPB, dataPtr, dataLen, IntPtr.Zero, 0, 0)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    ''' <summary>
    ''' Operation 40 with every record in Fields_ext; a Nothing Fields_ext fails at .Length. The
    ''' buffer takes 1002 bytes per record plus 2, so 3 records need 3008 bytes.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Int16
        ' The size is an Int16, so CShort throws an OverflowException above 32 records: 32
        ' give 32066, but 33 give 33068.
        Dim dataLen As Int16 = CShort(1002 * pvFieldsExtr.Length + 2)
        ' An empty Fields_ext gives a 2-byte buffer.
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(dataPtr)
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(40, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        ' As in btrInsert, a key number of -1 skips the key copy.
        If Key_nr >= 0 AndAlso status = 0 Then
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        ' Read whatever the status is.
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 0)
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim dataLen As Int16 = CShort(1002 * pvFieldsExtr.Length + 2)
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(dataPtr)
        Dim status As Int16 = lybtrcom.Func.BTRCALL(40, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If Key_nr >= 0 AndAlso status = 0 Then
            KBtoVar(keyPtr, CShort(Key_nr))
        End If
        pvStatExt.AmountInserted = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 0)
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId As Byte()) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 44 plus the lock bias. The percentage goes in the first two bytes of the data
    ''' buffer, which then receives the record. Keys is not updated.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        ' Int16 at offset 0. The rest of the 1000 bytes stays as allocated.
        lybtrcom.Translate.Cmmn_WriteInt16(dataPtr, 0, Percentage)
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(CShort(Lock_Bias + 44), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim dataLen As Int16 = 1000
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        lybtrcom.Translate.Cmmn_WriteInt16(dataPtr, 0, Percentage)
        Dim status As Int16 = lybtrcom.Func.BTRCALL(CShort(Lock_Bias + 44), pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            DBtoStruct(dataPtr, dataLen)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    ''' <summary>
    ''' Operation 45. Looks up the key built by VartoKB and returns its position as an Int16
    ''' read from the data buffer. Percentage is left unchanged on failure.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId As Byte()) As Int16
        ' 4 bytes are allocated, of which only the first two are read back.
        Dim dataLen As Int16 = 4
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALLID(45, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr), ClientId)
        If status = 0 Then
            ' Percentage is ByRef, so the caller sees a new value only when this line runs.
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 0)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim dataLen As Int16 = 4
        Dim dataPtr As IntPtr = Marshal.AllocHGlobal(dataLen)
        Dim keyPtr As IntPtr = Marshal.AllocHGlobal(pbKBL)
        VartoKB(keyPtr, CShort(Key_nr))
        Dim status As Int16 = lybtrcom.Func.BTRCALL(45, pvPB, dataPtr, dataLen, keyPtr, pbKBL, CShort(Key_nr))
        If status = 0 Then
            Percentage = lybtrcom.Translate.Cmmn_ReadInt16(dataPtr, 0)
        End If
        Marshal.FreeHGlobal(keyPtr)
        Marshal.FreeHGlobal(dataPtr)
        Return status
    End Function

    ''' <summary>
    ''' Public, change-notifying values of one record. Each setter returns early on an equal
    ''' value, so PropertyChanged fires only on a real change. Decimal equality ignores scale,
    ''' so 1.0 equals 1.00. VB string equality counts Nothing and an empty string as equal. Such
    ''' assignments raise nothing and keep the old value.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged
        Private fldarxnr_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' Part of key 0 together with fldarxzeilennr. Changing it here changes nothing in the file
        ''' until the next insert or update encodes it.
        ''' </summary>
        Public Property ArxNumber() As Decimal
            Get
                Return fldarxnr_priv
            End Get
            Set(ByVal value As Decimal)
                ' When the values compare equal, the old value is kept with its own scale. After
                ' 12.5, a read of 12.500 leaves 12.5 in place.
                If fldarxnr_priv = value Then Return
                fldarxnr_priv = value
                ' Raised after the field is updated, so handlers already read the new value.
                OnPropertyChanged("ArxNumber")
            End Set
        End Property
        Private fldarxzeilennr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxzeilennr() As Decimal
            Get
                Return fldarxzeilennr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxzeilennr_priv = value Then Return
                fldarxzeilennr_priv = value
                OnPropertyChanged("fldarxzeilennr")
            End Set
        End Property
        Private fldarxfolgemenge_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxfolgemenge() As Decimal
            Get
                Return fldarxfolgemenge_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxfolgemenge_priv = value Then Return
                fldarxfolgemenge_priv = value
                OnPropertyChanged("fldarxfolgemenge")
            End Set
        End Property
        Private fldarxfolgearnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property FollowArticleNumber() As Decimal
            Get
                Return fldarxfolgearnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxfolgearnr_priv = value Then Return
                fldarxfolgearnr_priv = value
                OnPropertyChanged("FollowArticleNumber")
            End Set
        End Property
        ''' <summary>
        ''' Starts as String.Empty rather than Nothing, so StructtoDB can pad it before any
        ''' record has been read.
        ''' </summary>
        Private fldarxfolgeart_priv As String = String.Empty
        Public Property fldarxfolgeart() As String
            Get
                Return fldarxfolgeart_priv
            End Get
            Set(ByVal value As String)
                ' VB's = compares strings exactly, so a trailing-space difference counts as a
                ' change. A read with TrimStrings off after one with it on raises the event for
                ' each padded field.
                If fldarxfolgeart_priv = value Then Return
                fldarxfolgeart_priv = value
                OnPropertyChanged("fldarxfolgeart")
            End Set
        End Property
        Private fldarxfolgeschank_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxfolgeschank() As Decimal
            Get
                Return fldarxfolgeschank_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxfolgeschank_priv = value Then Return
                fldarxfolgeschank_priv = value
                OnPropertyChanged("fldarxfolgeschank")
            End Set
        End Property
        ''' <summary>
        ''' The event name is the public property name, TapNumber, not the backing field's name.
        ''' Bindings must use the public names.
        ''' </summary>
        Private fldarxzapfhahn_priv As Decimal = Convert.ToDecimal(0)
        Public Property TapNumber() As Decimal
            Get
                Return fldarxzapfhahn_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxzapfhahn_priv = value Then Return
                fldarxzapfhahn_priv = value
                OnPropertyChanged("TapNumber")
            End Set
        End Property
        Private fldarxbonterminal_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxbonterminal() As Decimal
            Get
                Return fldarxbonterminal_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxbonterminal_priv = value Then Return
                fldarxbonterminal_priv = value
                OnPropertyChanged("fldarxbonterminal")
            End Set
        End Property
        Private fldarxgleichmenge_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxgleichmenge() As Decimal
            Get
                Return fldarxgleichmenge_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxgleichmenge_priv = value Then Return
                fldarxgleichmenge_priv = value
                OnPropertyChanged("fldarxgleichmenge")
            End Set
        End Property
        Private fldarxgleicharnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxgleicharnr() As Decimal
            Get
                Return fldarxgleicharnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxgleicharnr_priv = value Then Return
                fldarxgleicharnr_priv = value
                OnPropertyChanged("fldarxgleicharnr")
            End Set
        End Property
        Private fldarxpauwgnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property FlatRateGroupNumber() As Decimal
            Get
                Return fldarxpauwgnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxpauwgnr_priv = value Then Return
                fldarxpauwgnr_priv = value
                OnPropertyChanged("FlatRateGroupNumber")
            End Set
        End Property
        Private fldarxpauprozent_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxpauprozent() As Decimal
            Get
                Return fldarxpauprozent_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxpauprozent_priv = value Then Return
                fldarxpauprozent_priv = value
                OnPropertyChanged("fldarxpauprozent")
            End Set
        End Property
        Private fldarxbeilarnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxbeilarnr() As Decimal
            Get
                Return fldarxbeilarnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxbeilarnr_priv = value Then Return
                fldarxbeilarnr_priv = value
                OnPropertyChanged("fldarxbeilarnr")
            End Set
        End Property
        Private fldarxbeilgr_priv As String = String.Empty
        Public Property AttachmentGroup() As String
            Get
                Return fldarxbeilgr_priv
            End Get
            Set(ByVal value As String)
                If fldarxbeilgr_priv = value Then Return
                fldarxbeilgr_priv = value
                OnPropertyChanged("AttachmentGroup")
            End Set
        End Property
        Private fldarxvorarnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxvorarnr() As Decimal
            Get
                Return fldarxvorarnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxvorarnr_priv = value Then Return
                fldarxvorarnr_priv = value
                OnPropertyChanged("fldarxvorarnr")
            End Set
        End Property
        Private fldarxnacharnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxnacharnr() As Decimal
            Get
                Return fldarxnacharnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxnacharnr_priv = value Then Return
                fldarxnacharnr_priv = value
                OnPropertyChanged("fldarxnacharnr")
            End Set
        End Property
        Private fldarxwgnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property ProductGroupNumber() As Decimal
            Get
                Return fldarxwgnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxwgnr_priv = value Then Return
                fldarxwgnr_priv = value
                OnPropertyChanged("ProductGroupNumber")
            End Set
        End Property
        Private fldarxdiv_priv As String = String.Empty
        Public Property Division() As String
            Get
                Return fldarxdiv_priv
            End Get
            Set(ByVal value As String)
                If fldarxdiv_priv = value Then Return
                fldarxdiv_priv = value
                OnPropertyChanged("Division")
            End Set
        End Property
        Private fldarxexporttofil_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxexporttofil() As Decimal
            Get
                Return fldarxexporttofil_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxexporttofil_priv = value Then Return
                fldarxexporttofil_priv = value
                OnPropertyChanged("fldarxexporttofil")
            End Set
        End Property
        Private fldarxdatv_priv As Decimal = Convert.ToDecimal(0)
        Public Property DateFrom() As Decimal
            Get
                Return fldarxdatv_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxdatv_priv = value Then Return
                fldarxdatv_priv = value
                OnPropertyChanged("DateFrom")
            End Set
        End Property
        Private fldarxdatb_priv As Decimal = Convert.ToDecimal(0)
        Public Property DateTo() As Decimal
            Get
                Return fldarxdatb_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxdatb_priv = value Then Return
                fldarxdatb_priv = value
                OnPropertyChanged("DateTo")
            End Set
        End Property
        Private fldarxuhrzv_priv As Decimal = Convert.ToDecimal(0)
        Public Property TimeFrom() As Decimal
            Get
                Return fldarxuhrzv_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxuhrzv_priv = value Then Return
                fldarxuhrzv_priv = value
                OnPropertyChanged("TimeFrom")
            End Set
        End Property
        Private fldarxuhrzb_priv As Decimal = Convert.ToDecimal(0)
        Public Property TimeTo() As Decimal
            Get
                Return fldarxuhrzb_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxuhrzb_priv = value Then Return
                fldarxuhrzb_priv = value
                OnPropertyChanged("TimeTo")
            End Set
        End Property
        Private fldarxwotag_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxwotag() As Decimal
            Get
                Return fldarxwotag_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxwotag_priv = value Then Return
                fldarxwotag_priv = value
                OnPropertyChanged("fldarxwotag")
            End Set
        End Property
        Private fldarxprnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxprnr() As Decimal
            Get
                Return fldarxprnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxprnr_priv = value Then Return
                fldarxprnr_priv = value
                OnPropertyChanged("fldarxprnr")
            End Set
        End Property
        Private fldarxlinr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxlinr() As Decimal
            Get
                Return fldarxlinr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxlinr_priv = value Then Return
                fldarxlinr_priv = value
                OnPropertyChanged("fldarxlinr")
            End Set
        End Property
        ''' <summary>
        ''' After a read this holds the decoded price with a scale of 3, such as 12.345.
        ''' </summary>
        Private fldarxliekp_priv As Decimal = Convert.ToDecimal(0)
        Public Property ListPrice() As Decimal
            Get
                Return fldarxliekp_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxliekp_priv = value Then Return
                fldarxliekp_priv = value
                OnPropertyChanged("ListPrice")
            End Set
        End Property
        Private fldarxliarnr_priv As String = String.Empty
        Public Property fldarxliarnr() As String
            Get
                Return fldarxliarnr_priv
            End Get
            Set(ByVal value As String)
                If fldarxliarnr_priv = value Then Return
                fldarxliarnr_priv = value
                OnPropertyChanged("fldarxliarnr")
            End Set
        End Property
        Private fldarxrezeptarnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxrezeptarnr() As Decimal
            Get
                Return fldarxrezeptarnr_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxrezeptarnr_priv = value Then Return
                fldarxrezeptarnr_priv = value
                OnPropertyChanged("fldarxrezeptarnr")
            End Set
        End Property
        ''' <summary>
        ''' After a read this carries four decimal places, such as 1.2500, because DBtoStruct
        ''' inserts the separator after three of the seven digits.
        ''' </summary>
        Private fldarxrezeptmenge_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldarxrezeptmenge() As Decimal
            Get
                Return fldarxrezeptmenge_priv
            End Get
            Set(ByVal value As Decimal)
                If fldarxrezeptmenge_priv = value Then Return
                fldarxrezeptmenge_priv = value
                OnPropertyChanged("fldarxrezeptmenge")
            End Set
        End Property
        Private fldarxrezepteinheit_priv As String = String.Empty
        Public Property fldarxrezepteinheit() As String
            Get
                Return fldarxrezepteinheit_priv
            End Get
            Set(ByVal value As String)
                If fldarxrezepteinheit_priv = value Then Return
                fldarxrezepteinheit_priv = value
                OnPropertyChanged("fldarxrezepteinheit")
            End Set
        End Property
        Private fldarxrezeptlanr_priv As String = String.Empty
        Public Property fldarxrezeptlanr() As String
            Get
                Return fldarxrezeptlanr_priv
            End Get
            Set(ByVal value As String)
                If fldarxrezeptlanr_priv = value Then Return
                fldarxrezeptlanr_priv = value
                OnPropertyChanged("fldarxrezeptlanr")
            End Set
        End Property
        Private fldfiller_priv As String = String.Empty
        Public Property fldfiller() As String
            Get
                Return fldfiller_priv
            End Get
            Set(ByVal value As String)
                If fldfiller_priv = value Then Return
                fldfiller_priv = value
                OnPropertyChanged("fldfiller")
            End Set
        End Property


        ''' <summary>
        ''' Declared with Implements, so handlers attached through the interface and handlers
        ''' attached through this class see the same event.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raised on the thread that made the change.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            ' RaiseEvent does nothing when no handler is attached.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class
End Class

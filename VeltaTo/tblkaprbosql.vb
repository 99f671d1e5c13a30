' Maps one fixed 268-byte record layout between the managed FieldsClass record and unmanaged
' buffers, and wraps each call of an external record interface in a method that returns that
' call's Int16 status. Func.BTRCALL is used, or Func.BTRCALLID when a ClientId is given. A read
' allocates a data buffer and a key buffer, makes the call and, on status 0, unpacks the data
' through FieldsClass_priv into Fields with DBtoStruct. Inserts and updates first run StructtoDB
' to pack Fields into the buffer. Numbers travel as packed decimal digits with a sign in the last
' low nibble (12 positive, 13 negative), and text travels as fixed-width space-padded runs. Every
' record call on an instance passes the same 128-byte pvPB array, so btrOpen, the later calls and
' btrClose on one instance all share it.
Option Strict On
Option Explicit On

Imports lybtrcom
Partial Public Class tblkaprbosql
    ''' <summary>
    ''' A 128-byte array (upper bound 127) passed by reference as the first buffer of every call
    ''' except the two directory operations, which pass Nothing. Each instance has its own array, so
    ''' calls made through different instances never share it.
    ''' </summary>
    Private pvPB(127) As Byte
    ''' <summary>
    ''' Length of every key buffer these methods allocate and the length reported with it to the
    ''' call. btrGetDirectory also uses it as the size of the buffer that receives the directory
    ''' string.
    ''' </summary>
    Private pbKBL As Int16 = 255
    Private pvPtr As IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As IntPtr
    Private pvGC As System.Runtime.InteropServices.GCHandle
    Private pvaBt(59) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Default full path of the data file. The DataPath constructors keep just the file name from
    ''' this value and place it under the directory they are given. btrOpen reads the path at the
    ''' moment it is called, so a change after opening affects only the next btrOpen.
    ''' </summary>
    Private pvDataPath As String = "k:\testkassedemo\psql\kaprbosql.mkd"
    ''' <summary>
    ''' Text that btrSetDirectory sends, and where btrGetDirectory stores the string it reads back
    ''' on status 0.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen. A value that is empty or all blanks counts as no owner and is
    ''' not sent at all; any other value is sent untrimmed, with a zero terminator.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Key values. VartoKB and KBtoVar receive the key buffers that the access methods allocate.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Affects reading only. When True, DBtoStruct trims the fixed-width text columns. StructtoDB
    ''' pads text to full width either way.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' The public record that callers read and fill. DBtoStruct assigns it column by column, and
    ''' StructtoDB reads from it.
    ''' </summary>
    Private pvFields As New FieldsClass
    ''' <summary>
    ''' Records for btrInsertExtended, which sizes its buffer from this array's Length, so the array
    ''' has to be assigned before that call.
    ''' </summary>
    Private pvFieldsExtr() As FieldsClass
    ''' <summary>
    ''' Unmanaged image of one record. DBtoStruct replaces it as a whole from the buffer on each
    ''' read, while StructtoDB writes into its existing arrays and then marshals it out.
    ''' </summary>
    Private pvFieldsIntern As New FieldsClass_priv
    ''' <summary>
    ''' Written by btrInsertExtended from the first two bytes of its buffer after the call.
    ''' </summary>
    Private pvStatExt As Globals.StatExtended
    ''' <summary>
    ''' Filled field by field by btrGetStat, and only while the status is 0.
    ''' </summary>
    Private pvStatInfo As Globals.StatInfo

    ''' <summary>
    ''' Its value is passed as the key number. Insert and update call KBtoVar only when it is 0 or
    ''' more, so NoCurrencyChange (-1) skips that step. The read methods pass it through without any
    ''' such test.
    ''' </summary>
    Public Enum KeyName
        Primary = 0
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' Passed unchanged, as an Int16, in the key-number position of the open call, so these
    ''' negative values reach the interface as they stand.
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
    ''' Passed as the key number of the unlock call, with values 0, -1 or -2.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Added to each operation's base code to form the code that is sent. For example, btrGetNext
    ''' has base 6, so with Multiple_Wait_Record_Lock (300) it sends 306, and with NoRecordLock it
    ''' sends 6.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum

    ''' <summary>
    ''' Every constructor calls initi. StructtoDB writes into the numeric byte arrays by index, so
    ''' without this step an insert or update made before any read would hit arrays that are still
    ''' Nothing.
    ''' </summary>
    Sub New()
        With pvFieldsIntern
            .initi()
        End With
    End Sub
    ''' <summary>
    ''' Same as the default constructor, but sets whether DBtoStruct trims text columns.
    ''' </summary>
    Sub New(ByVal Trim_Strings As Boolean)
        pvTrimStrings = Trim_Strings
        With pvFieldsIntern
            .initi()
        End With
    End Sub

    ''' <summary>
    ''' Keeps the default file name and joins it to the given directory with Path.Combine. A
    ''' DataPath that is itself a full file path would therefore get that file name appended to it.
    ''' </summary>
    Sub New(ByVal DataPath As String)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        With pvFieldsIntern
            .initi()
        End With
    End Sub

    ''' <summary>
    ''' Combines the DataPath behaviour with the trimming choice. Both are set before initi runs.
    ''' </summary>
    Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvTrimStrings = Trim_Strings
        With pvFieldsIntern
            .initi()
        End With
    End Sub
    ''' <summary>
    ''' Each record property below passes straight through to pvFields, so assigning Fields to
    ''' another object changes what all of them read and write. Change events come from FieldsClass,
    ''' not from this class.
    ''' </summary>
    Public Property fldprboguid() As String
        Get
            Return pvFields.fldprboguid
        End Get
        Set(ByVal Value As String)
            pvFields.fldprboguid = Value
        End Set
    End Property

    ''' <summary>
    ''' Packed into 6 bytes as a whole number of up to 11 digits. StructtoDB formats it with F0, so
    ''' any fraction is rounded away before storage.
    ''' </summary>
    Public Property fldprbobonr() As Decimal
        Get
            Return pvFields.fldprbobonr
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbobonr = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a whole number of up to 13 digits in 7 bytes. A fraction is rounded off by F0 when
    ''' the record is written.
    ''' </summary>
    Public Property ArticleNumber() As Decimal
        Get
            Return pvFields.ArticleNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.ArticleNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Same 7-byte, 13-digit whole-number column as ArticleNumber.
    ''' </summary>
    Public Property fldprbobeilhauptartikel() As Decimal
        Get
            Return pvFields.fldprbobeilhauptartikel
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbobeilhauptartikel = Value
        End Set
    End Property

    ''' <summary>
    ''' A 60-character column. Text that is shorter is padded with spaces on write, and on read it
    ''' comes back with that padding unless TrimStrings is on.
    ''' </summary>
    Public Property Description() As String
        Get
            Return pvFields.Description
        End Get
        Set(ByVal Value As String)
            pvFields.Description = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept with exactly three decimals and at most four integer digits. For example, 12.5 reads
    ''' back as 12.500, which is equal in value.
    ''' </summary>
    Public Property fldprbomenge() As Decimal
        Get
            Return pvFields.fldprbomenge
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbomenge = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept with two decimals and at most seven integer digits, 9 digits in 5 bytes.
    ''' </summary>
    Public Property fldprbopreis() As Decimal
        Get
            Return pvFields.fldprbopreis
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbopreis = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept with three decimals and up to eight integer digits, 11 digits in 6 bytes.
    ''' </summary>
    Public Property fldprbopreismit3nachk() As Decimal
        Get
            Return pvFields.fldprbopreismit3nachk
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbopreismit3nachk = Value
        End Set
    End Property

    ''' <summary>
    ''' Same 6-byte, three-decimal format as fldprbopreismit3nachk.
    ''' </summary>
    Public Property fldprbopreis1() As Decimal
        Get
            Return pvFields.fldprbopreis1
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbopreis1 = Value
        End Set
    End Property

    ''' <summary>
    ''' One-character text column.
    ''' </summary>
    Public Property fldprbopraend() As String
        Get
            Return pvFields.fldprbopraend
        End Get
        Set(ByVal Value As String)
            pvFields.fldprbopraend = Value
        End Set
    End Property

    ''' <summary>
    ''' Packed into a single byte, so it keeps one digit and a sign, from -9 to 9.
    ''' </summary>
    Public Property fldprboumsneutral() As Decimal
        Get
            Return pvFields.fldprboumsneutral
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprboumsneutral = Value
        End Set
    End Property

    ''' <summary>
    ''' One-character text column.
    ''' </summary>
    Public Property fldprbotrans() As String
        Get
            Return pvFields.fldprbotrans
        End Get
        Set(ByVal Value As String)
            pvFields.fldprbotrans = Value
        End Set
    End Property

    ''' <summary>
    ''' Four-character text column.
    ''' </summary>
    Public Property fldprbokontointern() As String
        Get
            Return pvFields.fldprbokontointern
        End Get
        Set(ByVal Value As String)
            pvFields.fldprbokontointern = Value
        End Set
    End Property

    ''' <summary>
    ''' One byte, so only one digit with its sign survives a write. For example, 15 is stored as 5.
    ''' </summary>
    Public Property fldprborabatt() As Decimal
        Get
            Return pvFields.fldprborabatt
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprborabatt = Value
        End Set
    End Property

    ''' <summary>
    ''' Whole number of up to five digits in 3 bytes.
    ''' </summary>
    Public Property fldprbogramm() As Decimal
        Get
            Return pvFields.fldprbogramm
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbogramm = Value
        End Set
    End Property

    ''' <summary>
    ''' Same 3-byte, five-digit whole-number column as fldprbogramm.
    ''' </summary>
    Public Property fldprbotara() As Decimal
        Get
            Return pvFields.fldprbotara
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbotara = Value
        End Set
    End Property

    ''' <summary>
    ''' Two-character text column. fldprbolanach below has the same width.
    ''' </summary>
    Public Property fldprbolavon() As String
        Get
            Return pvFields.fldprbolavon
        End Get
        Set(ByVal Value As String)
            pvFields.fldprbolavon = Value
        End Set
    End Property

    Public Property fldprbolanach() As String
        Get
            Return pvFields.fldprbolanach
        End Get
        Set(ByVal Value As String)
            pvFields.fldprbolanach = Value
        End Set
    End Property

    ''' <summary>
    ''' One-byte column; this and the four properties after it each keep a single signed digit.
    ''' </summary>
    Public Property fldprbolaumbu() As Decimal
        Get
            Return pvFields.fldprbolaumbu
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbolaumbu = Value
        End Set
    End Property

    Public Property fldprbolabestnichtverae() As Decimal
        Get
            Return pvFields.fldprbolabestnichtverae
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbolabestnichtverae = Value
        End Set
    End Property

    Public Property fldprbotiumbu() As Decimal
        Get
            Return pvFields.fldprbotiumbu
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbotiumbu = Value
        End Set
    End Property

    Public Property fldprboprebene() As Decimal
        Get
            Return pvFields.fldprboprebene
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprboprebene = Value
        End Set
    End Property

    Public Property fldprbomwebene() As Decimal
        Get
            Return pvFields.fldprbomwebene
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbomwebene = Value
        End Set
    End Property

    Public Property fldprboumsneutral2() As Decimal
        Get
            Return pvFields.fldprboumsneutral2
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprboumsneutral2 = Value
        End Set
    End Property

    ''' <summary>
    ''' 50-character text column, the same width as fldprboguid.
    ''' </summary>
    Public Property fldprbofilenamegrafbeil() As String
        Get
            Return pvFields.fldprbofilenamegrafbeil
        End Get
        Set(ByVal Value As String)
            pvFields.fldprbofilenamegrafbeil = Value
        End Set
    End Property

    ''' <summary>
    ''' Whole number of up to 13 digits in 7 bytes.
    ''' </summary>
    Public Property fldprboean() As Decimal
        Get
            Return pvFields.fldprboean
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprboean = Value
        End Set
    End Property

    ''' <summary>
    ''' Two bytes hold three digits, so values from -999 to 999 round-trip.
    ''' </summary>
    Public Property GoodsGroupNumber() As Decimal
        Get
            Return pvFields.GoodsGroupNumber
        End Get
        Set(ByVal Value As Decimal)
            pvFields.GoodsGroupNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept with two decimals and at most three integer digits, 999.99 being the largest.
    ''' </summary>
    Public Property VatPrice() As Decimal
        Get
            Return pvFields.VatPrice
        End Get
        Set(ByVal Value As Decimal)
            pvFields.VatPrice = Value
        End Set
    End Property

    ''' <summary>
    ''' One signed digit in a single byte.
    ''' </summary>
    Public Property VatCode() As Decimal
        Get
            Return pvFields.VatCode
        End Get
        Set(ByVal Value As Decimal)
            pvFields.VatCode = Value
        End Set
    End Property

    ''' <summary>
    ''' One signed digit in a single byte. This is the last column of the record.
    ''' </summary>
    Public Property fldprbopauvorh() As Decimal
        Get
            Return pvFields.fldprbopauvorh
        End Get
        Set(ByVal Value As Decimal)
            pvFields.fldprbopauvorh = Value
        End Set
    End Property

    ''' <summary>
    ''' Full path used by btrOpen. Unlike the constructors, this setter replaces the whole path,
    ''' file name included.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal Value As String)
            pvDataPath = Value
        End Set
    End Property

    ''' <summary>
    ''' See pvOwnerName; a blank value means btrOpen sends no owner buffer.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return pvOwnerName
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
            Return pvDirectory
        End Get
        Set(ByVal Value As String)
            pvDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing this object swaps the key values that later calls hand to VartoKB and KBtoVar.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return pvKeys
        End Get
        Set(ByVal Value As KeysStruct)
            pvKeys = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes effect on the next read. Records already unpacked keep their padding as it was.
    ''' </summary>
    Public Property TrimStrings() As Boolean
        Get
            Return pvTrimStrings
        End Get
        Set(ByVal Value As Boolean)
            pvTrimStrings = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the record object means that handlers attached to the old object's PropertyChanged
    ''' no longer hear about later reads, because DBtoStruct writes into whatever object pvFields
    ''' holds at that moment.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return pvFields
        End Get
        Set(ByVal Value As FieldsClass)
            pvFields = Value
        End Set
    End Property


    ''' <summary>
    ''' Records for btrInsertExtended. Each one takes 270 bytes of the buffer, and the array length
    ''' limits the batch size.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return pvFieldsExtr
        End Get
        Set(ByVal Value As FieldsClass())
            pvFieldsExtr = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the count read back by the last btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As Globals.StatExtended
        Get
            Return pvStatExt
        End Get
    End Property

    ''' <summary>
    ''' Holds the values read by the last successful btrGetStat. After a failed call it keeps
    ''' whatever it held before.
    ''' </summary>
    Public ReadOnly Property StatInformation() As Globals.StatInfo
        Get
            Return pvStatInfo
        End Get
    End Property

    ''' <summary>
    ''' Holds one key, idx00_key0, with a single string segment.
    ''' </summary>
    Public Class KeysStruct
        Private idx00_key0_priv As New GuidKey
        Public Property idx00_key0() As GuidKey
            Get
                Return idx00_key0_priv
            End Get
            Set(ByVal Value As GuidKey)
                idx00_key0_priv = Value
            End Set
        End Property

        ''' <summary>
        ''' One key made of a single text segment, which starts as an empty string.
        ''' </summary>
        Public Class GuidKey
            Private sgm00_prboguid_priv As String = String.Empty
            Public Property sgm00_prboguid() As String
                Get
                    Return sgm00_prboguid_priv
                End Get
                Set(ByVal Value As String)
                    sgm00_prboguid_priv = Value
                End Set
            End Property

        End Class
    End Class


    ''' <summary>
    ''' Pack 1 and Size 268 make this structure's unmanaged image byte for byte the 268-byte buffer
    ''' that every record call uses. The number in each z_ name is that byte's offset. For example,
    ''' z_134 follows 50 + 1 + 6 + 1 + 7 + 1 + 7 + 1 + 60 = 134 bytes. The total reaches 268 only if
    ''' each Char takes one byte, as the default Ansi marshaling of Char arrays gives.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1, Size:=268)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Bytes 0 to 49 hold the 50-character text column. It is the only column with no zero byte
        ''' in front of it.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend _guidChars() As Char
        ''' <summary>
        ''' A separator byte before each later column. StructtoDB always writes 0 into it, and
        ''' DBtoStruct never looks at it.
        ''' </summary>
        Friend z_050_prbobonr_nullable As Byte
        ''' <summary>
        ''' Packed digits of fldprbobonr, at offsets 51 to 56. Byte 56 holds the last digit in its
        ''' high nibble and the sign in its low nibble.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend _documentNumberBytes() As Byte
        Friend z_057_prboarnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend _articleNumberBytes() As Byte
        Friend z_065_prbobeilhauptartikel_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend _mainArticleNumberBytes() As Byte
        Friend z_073_prbobez_nullable As Byte
        ''' <summary>
        ''' Offsets 74 to 133 hold the 60-character text column.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=60)> Friend _descriptionChars() As Char
        Friend z_134_prbomenge_nullable As Byte
        ''' <summary>
        ''' Offsets 135 to 138 hold the quantity as seven digits, the last three of which are
        ''' decimals.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend _quantityBytes() As Byte
        Friend z_139_prbopreis_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)> Friend _priceBytes() As Byte
        Friend z_145_prbopreismit3nachk_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend _priceThreeDecimalsBytes() As Byte
        Friend z_152_prbopreis1_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend _alternatePriceBytes() As Byte
        Friend z_159_prbopraend_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _priceChangeCodeChars() As Char
        Friend z_161_prboumsneutral_nullable As Byte
        ''' <summary>
        ''' A single-byte numeric column, in which the high nibble holds the digit and the low
        ''' nibble holds the sign.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _revenueNeutralBytes() As Byte
        Friend z_163_prbotrans_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _transactionCodeChars() As Char
        Friend z_165_prbokontointern_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend _internalAccountChars() As Char
        Friend z_170_prborabatt_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _discountRateBytes() As Byte
        Friend z_172_prbogramm_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend _gramWeightBytes() As Byte
        Friend z_176_prbotara_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend _tareWeightBytes() As Byte
        Friend z_180_prbolavon_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend _stockFromChars() As Char
        Friend z_183_prbolanach_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend _stockToChars() As Char
        Friend z_186_prbolaumbu_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _stockTransferBytes() As Byte
        Friend z_188_prbolabestnichtverae_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _unavailableStockBytes() As Byte
        Friend z_190_prbotiumbu_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _transferUnitsBytes() As Byte
        Friend z_192_prboprebene_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _priceLevelBytes() As Byte
        Friend z_194_prbomwebene_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _vatLevelBytes() As Byte
        Friend z_196_prboumsneutral2_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _secondRevenueNeutralBytes() As Byte
        Friend z_198_prbofilenamegrafbeil_nullable As Byte
        ''' <summary>
        ''' Offsets 199 to 248 hold the 50-character text column.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend _graphicFileNameChars() As Char
        Friend z_249_prboean_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend _eanCodeBytes() As Byte
        Friend z_257_prbowgnr_nullable As Byte
        ''' <summary>
        ''' Offsets 258 and 259 hold three digits plus the sign.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend _goodsGroupBytes() As Byte
        Friend z_260_prbomwpr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend _vatPriceBytes() As Byte
        Friend z_264_prbomwkz_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _vatCodeBytes() As Byte
        Friend z_266_prbopauvorh_nullable As Byte
        ''' <summary>
        ''' Offset 267, the final byte, which brings the layout to exactly 268 bytes.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend _palletsAvailableBytes As Byte()

        ''' <summary>
        ''' ReDim takes upper bounds, so each array ends up with exactly its SizeConst element
        ''' count, for example _documentNumberBytes(5) gives 6 bytes. The char arrays are left as
        ''' Nothing here because StructtoDB assigns each of them before it marshals.
        ''' </summary>
        Friend Sub initi()
            ReDim _documentNumberBytes(5)
            ReDim _articleNumberBytes(6)
            ReDim _mainArticleNumberBytes(6)
            ReDim _quantityBytes(3)
            ReDim _priceBytes(4)
            ReDim _priceThreeDecimalsBytes(5)
            ReDim _alternatePriceBytes(5)
            ReDim _revenueNeutralBytes(0)
            ReDim _discountRateBytes(0)
            ReDim _gramWeightBytes(2)
            ReDim _tareWeightBytes(2)
            ReDim _stockTransferBytes(0)
            ReDim _unavailableStockBytes(0)
            ReDim _transferUnitsBytes(0)
            ReDim _priceLevelBytes(0)
            ReDim _vatLevelBytes(0)
            ReDim _secondRevenueNeutralBytes(0)
            ReDim _eanCodeBytes(6)
            ReDim _goodsGroupBytes(1)
            ReDim _vatPriceBytes(2)
            ReDim _vatCodeBytes(0)
            ReDim _palletsAvailableBytes(0)

        End Sub
    End Structure


    ''' <summary>
    ''' Plain record object with change notification. Each setter stores the value and raises
    ''' PropertyChanged with the public property's name, and does neither when the new value equals
    ''' the old one.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        Private fldprboguid_priv As String = String.Empty
        ''' <summary>
        ''' VB's string &lt;&gt; treats Nothing and "" as equal. Setting Nothing while the value is
        ''' empty therefore changes nothing and raises no event, but setting Nothing over a
        ''' non-empty value stores Nothing, which StructtoDB cannot pad.
        ''' </summary>
        Public Property fldprboguid() As String
            Get
                Return fldprboguid_priv
            End Get
            Set(ByVal Value As String)
                If fldprboguid_priv <> Value Then
                    fldprboguid_priv = Value
                    OnPropertyChanged("fldprboguid")
                End If
            End Set
        End Property

        Private fldprbobonr_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' Decimal comparison ignores scale. Setting 5.00 while 5 is stored counts as no change, so
        ''' the stored value keeps its old scale and no event is raised.
        ''' </summary>
        Public Property fldprbobonr() As Decimal
            Get
                Return fldprbobonr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbobonr_priv <> Value Then
                    fldprbobonr_priv = Value
                    OnPropertyChanged("fldprbobonr")
                End If
            End Set
        End Property

        Private fldprboarnr_priv As Decimal = Convert.ToDecimal(0)
        ''' <summary>
        ''' The backing field keeps the column's name, but the event carries the property name
        ''' "ArticleNumber". A binding listens for that name.
        ''' </summary>
        Public Property ArticleNumber() As Decimal
            Get
                Return fldprboarnr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprboarnr_priv <> Value Then
                    fldprboarnr_priv = Value
                    OnPropertyChanged("ArticleNumber")
                End If
            End Set
        End Property

        Private fldprbobeilhauptartikel_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbobeilhauptartikel() As Decimal
            Get
                Return fldprbobeilhauptartikel_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbobeilhauptartikel_priv <> Value Then
                    fldprbobeilhauptartikel_priv = Value
                    OnPropertyChanged("fldprbobeilhauptartikel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Event name "Description", matching the property rather than the backing field.
        ''' </summary>
        Private fldprbobez_priv As String = String.Empty
        Public Property Description() As String
            Get
                Return fldprbobez_priv
            End Get
            Set(ByVal Value As String)
                If fldprbobez_priv <> Value Then
                    fldprbobez_priv = Value
                    OnPropertyChanged("Description")
                End If
            End Set
        End Property

        Private fldprbomenge_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbomenge() As Decimal
            Get
                Return fldprbomenge_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbomenge_priv <> Value Then
                    fldprbomenge_priv = Value
                    OnPropertyChanged("fldprbomenge")
                End If
            End Set
        End Property

        Private fldprbopreis_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbopreis() As Decimal
            Get
                Return fldprbopreis_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbopreis_priv <> Value Then
                    fldprbopreis_priv = Value
                    OnPropertyChanged("fldprbopreis")
                End If
            End Set
        End Property

        Private fldprbopreismit3nachk_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbopreismit3nachk() As Decimal
            Get
                Return fldprbopreismit3nachk_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbopreismit3nachk_priv <> Value Then
                    fldprbopreismit3nachk_priv = Value
                    OnPropertyChanged("fldprbopreismit3nachk")
                End If
            End Set
        End Property

        Private fldprbopreis1_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbopreis1() As Decimal
            Get
                Return fldprbopreis1_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbopreis1_priv <> Value Then
                    fldprbopreis1_priv = Value
                    OnPropertyChanged("fldprbopreis1")
                End If
            End Set
        End Property

        Private fldprbopraend_priv As String = String.Empty
        Public Property fldprbopraend() As String
            Get
                Return fldprbopraend_priv
            End Get
            Set(ByVal Value As String)
                If fldprbopraend_priv <> Value Then
                    fldprbopraend_priv = Value
                    OnPropertyChanged("fldprbopraend")
                End If
            End Set
        End Property

        Private fldprboumsneutral_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprboumsneutral() As Decimal
            Get
                Return fldprboumsneutral_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprboumsneutral_priv <> Value Then
                    fldprboumsneutral_priv = Value
                    OnPropertyChanged("fldprboumsneutral")
                End If
            End Set
        End Property

        Private fldprbotrans_priv As String = String.Empty
        Public Property fldprbotrans() As String
            Get
                Return fldprbotrans_priv
            End Get
            Set(ByVal Value As String)
                If fldprbotrans_priv <> Value Then
                    fldprbotrans_priv = Value
                    OnPropertyChanged("fldprbotrans")
                End If
            End Set
        End Property

        Private fldprbokontointern_priv As String = String.Empty
        Public Property fldprbokontointern() As String
            Get
                Return fldprbokontointern_priv
            End Get
            Set(ByVal Value As String)
                If fldprbokontointern_priv <> Value Then
                    fldprbokontointern_priv = Value
                    OnPropertyChanged("fldprbokontointern")
                End If
            End Set
        End Property

        Private fldprborabatt_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprborabatt() As Decimal
            Get
                Return fldprborabatt_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprborabatt_priv <> Value Then
                    fldprborabatt_priv = Value
                    OnPropertyChanged("fldprborabatt")
                End If
            End Set
        End Property

        Private fldprbogramm_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbogramm() As Decimal
            Get
                Return fldprbogramm_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbogramm_priv <> Value Then
                    fldprbogramm_priv = Value
                    OnPropertyChanged("fldprbogramm")
                End If
            End Set
        End Property

        Private fldprbotara_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbotara() As Decimal
            Get
                Return fldprbotara_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbotara_priv <> Value Then
                    fldprbotara_priv = Value
                    OnPropertyChanged("fldprbotara")
                End If
            End Set
        End Property

        Private fldprbolavon_priv As String = String.Empty
        Public Property fldprbolavon() As String
            Get
                Return fldprbolavon_priv
            End Get
            Set(ByVal Value As String)
                If fldprbolavon_priv <> Value Then
                    fldprbolavon_priv = Value
                    OnPropertyChanged("fldprbolavon")
                End If
            End Set
        End Property

        Private fldprbolanach_priv As String = String.Empty
        Public Property fldprbolanach() As String
            Get
                Return fldprbolanach_priv
            End Get
            Set(ByVal Value As String)
                If fldprbolanach_priv <> Value Then
                    fldprbolanach_priv = Value
                    OnPropertyChanged("fldprbolanach")
                End If
            End Set
        End Property

        Private fldprbolaumbu_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbolaumbu() As Decimal
            Get
                Return fldprbolaumbu_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbolaumbu_priv <> Value Then
                    fldprbolaumbu_priv = Value
                    OnPropertyChanged("fldprbolaumbu")
                End If
            End Set
        End Property

        Private fldprbolabestnichtverae_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbolabestnichtverae() As Decimal
            Get
                Return fldprbolabestnichtverae_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbolabestnichtverae_priv <> Value Then
                    fldprbolabestnichtverae_priv = Value
                    OnPropertyChanged("fldprbolabestnichtverae")
                End If
            End Set
        End Property

        Private fldprbotiumbu_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbotiumbu() As Decimal
            Get
                Return fldprbotiumbu_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbotiumbu_priv <> Value Then
                    fldprbotiumbu_priv = Value
                    OnPropertyChanged("fldprbotiumbu")
                End If
            End Set
        End Property

        Private fldprboprebene_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprboprebene() As Decimal
            Get
                Return fldprboprebene_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprboprebene_priv <> Value Then
                    fldprboprebene_priv = Value
                    OnPropertyChanged("fldprboprebene")
                End If
            End Set
        End Property

        Private fldprbomwebene_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbomwebene() As Decimal
            Get
                Return fldprbomwebene_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbomwebene_priv <> Value Then
                    fldprbomwebene_priv = Value
                    OnPropertyChanged("fldprbomwebene")
                End If
            End Set
        End Property

        Private fldprboumsneutral2_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprboumsneutral2() As Decimal
            Get
                Return fldprboumsneutral2_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprboumsneutral2_priv <> Value Then
                    fldprboumsneutral2_priv = Value
                    OnPropertyChanged("fldprboumsneutral2")
                End If
            End Set
        End Property

        Private fldprbofilenamegrafbeil_priv As String = String.Empty
        Public Property fldprbofilenamegrafbeil() As String
            Get
                Return fldprbofilenamegrafbeil_priv
            End Get
            Set(ByVal Value As String)
                If fldprbofilenamegrafbeil_priv <> Value Then
                    fldprbofilenamegrafbeil_priv = Value
                    OnPropertyChanged("fldprbofilenamegrafbeil")
                End If
            End Set
        End Property

        Private fldprboean_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprboean() As Decimal
            Get
                Return fldprboean_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprboean_priv <> Value Then
                    fldprboean_priv = Value
                    OnPropertyChanged("fldprboean")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Event name "GoodsGroupNumber". VatPrice and VatCode below follow the same pattern.
        ''' </summary>
        Private fldprbowgnr_priv As Decimal = Convert.ToDecimal(0)
        Public Property GoodsGroupNumber() As Decimal
            Get
                Return fldprbowgnr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbowgnr_priv <> Value Then
                    fldprbowgnr_priv = Value
                    OnPropertyChanged("GoodsGroupNumber")
                End If
            End Set
        End Property

        Private fldprbomwpr_priv As Decimal = Convert.ToDecimal(0)
        Public Property VatPrice() As Decimal
            Get
                Return fldprbomwpr_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbomwpr_priv <> Value Then
                    fldprbomwpr_priv = Value
                    OnPropertyChanged("VatPrice")
                End If
            End Set
        End Property

        Private fldprbomwkz_priv As Decimal = Convert.ToDecimal(0)
        Public Property VatCode() As Decimal
            Get
                Return fldprbomwkz_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbomwkz_priv <> Value Then
                    fldprbomwkz_priv = Value
                    OnPropertyChanged("VatCode")
                End If
            End Set
        End Property

        Private fldprbopauvorh_priv As Decimal = Convert.ToDecimal(0)
        Public Property fldprbopauvorh() As Decimal
            Get
                Return fldprbopauvorh_priv
            End Get
            Set(ByVal Value As Decimal)
                If fldprbopauvorh_priv <> Value Then
                    fldprbopauvorh_priv = Value
                    OnPropertyChanged("fldprbopauvorh")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Raised once for each setter call that actually changes a value, so a single DBtoStruct
        ''' read can raise up to one event per column.
        ''' </summary>
        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Protected Friend, so the outer class and derived classes can also raise change events
        ''' for any name.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub
    End Class

#Region " DataHandling Subs"
#Region "  Data to Structure"
    ''' <summary>
    ''' Unpacks one 268-byte record at pPtr1 into pvFields. Text columns become strings, trimmed
    ''' when TrimStrings is on. For each packed numeric column of n bytes, it takes the high nibble
    ''' of the last byte, then walks the bytes before it from right to left, putting each low nibble
    ''' and then each high nibble in front. This gives 2n - 1 digits, with a decimal separator
    ''' inserted for the decimal columns. A low nibble of 13 in the last byte negates the value.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Int16)
        Dim ivar As Int32
        Dim ibuf As Int32
        ' This local StringBuilder hides the class field of the same name. Each column gets its
        ' own builder, sized to its byte count.
        Dim pvStBld As System.Text.StringBuilder
        Dim tmpByte As Int32
        ' Copies the whole buffer into a new FieldsClass_priv with arrays of the SizeConst
        ' lengths, replacing whatever StructtoDB last left in pvFieldsIntern.
        pvFieldsIntern = CType(Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)


        ' The column is always 50 characters wide, so without trimming the value carries its
        ' padding.
        If pvTrimStrings Then
            pvFields.fldprboguid = New String(pvFieldsIntern._guidChars).Trim
        Else
            pvFields.fldprboguid = New String(pvFieldsIntern._guidChars)
        End If

        ' Example: bytes 00 00 00 12 34 5C. The high nibble of the last byte gives "5", then bytes
        ' 4 to 0 prepend "4", "3", "2", "1" and zeros, giving "00000012345", which parses to
        ' 12345. The low nibble C is not 13, so the value stays positive.
        pvStBld = New System.Text.StringBuilder(6)
        ' (b And 240) / 16 uses VB's floating division, but b And 240 is a multiple of 16, so the
        ' result is exact. For example, 0x5C gives 80 / 16 = 5.
        tmpByte = CType((pvFieldsIntern._documentNumberBytes(5) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 6
            ' ibuf 2 to 6 maps to bytes 4 down to 0, so every byte before the sign byte is read
            ' once.
            ivar = pvFieldsIntern._documentNumberBytes(6 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        ' Leading zeros parse away, so an all-zero field with a positive sign reads as 0.
        pvFields.fldprbobonr = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._documentNumberBytes(5) And CType(15, Byte)
        ' Only the exact nibble value 13 means negative. Any other value, including 12, leaves the
        ' number positive.
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbobonr = Decimal.Negate(pvFields.fldprbobonr)
        End If
        ' ArticleNumber uses 7 bytes, so the loop runs ibuf 2 to 7 over bytes 5 to 0 and builds 13
        ' digits.
        pvStBld = New System.Text.StringBuilder(7)
        tmpByte = CType((pvFieldsIntern._articleNumberBytes(6) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 7
            ivar = pvFieldsIntern._articleNumberBytes(7 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.ArticleNumber = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._articleNumberBytes(6) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.ArticleNumber = Decimal.Negate(pvFields.ArticleNumber)
        End If
        pvStBld = New System.Text.StringBuilder(7)
        tmpByte = CType((pvFieldsIntern._mainArticleNumberBytes(6) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 7
            ivar = pvFieldsIntern._mainArticleNumberBytes(7 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprbobeilhauptartikel = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._mainArticleNumberBytes(6) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbobeilhauptartikel = Decimal.Negate(pvFields.fldprbobeilhauptartikel)
        End If
        ' Same fixed-width text handling as the first column, here 60 characters.
        If pvTrimStrings Then
            pvFields.Description = New String(pvFieldsIntern._descriptionChars).Trim
        Else
            pvFields.Description = New String(pvFieldsIntern._descriptionChars)
        End If

        ' Quantity: bytes 00 12 50 0C build "0012500". Inserting the separator at position 4 gives
        ' "0012.500", which parses to 12.500.
        pvStBld = New System.Text.StringBuilder(4)
        tmpByte = CType((pvFieldsIntern._quantityBytes(3) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 4
            ivar = pvFieldsIntern._quantityBytes(4 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        ' The separator comes from the current culture, the same culture Decimal.Parse uses here,
        ' so the text parses the same way under any regional setting.
        pvFields.fldprbomenge = Decimal.Parse(pvStBld.Insert(4, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        tmpByte = pvFieldsIntern._quantityBytes(3) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbomenge = Decimal.Negate(pvFields.fldprbomenge)
        End If
        ' Price: bytes 00 01 23 45 0C build "000123450". Inserting the separator at position 7
        ' gives "0001234.50", which parses to 1234.50.
        pvStBld = New System.Text.StringBuilder(5)
        tmpByte = CType((pvFieldsIntern._priceBytes(4) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 5
            ivar = pvFieldsIntern._priceBytes(5 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprbopreis = Decimal.Parse(pvStBld.Insert(7, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        tmpByte = pvFieldsIntern._priceBytes(4) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbopreis = Decimal.Negate(pvFields.fldprbopreis)
        End If
        ' Eleven digits with the separator at 8 give eight integer and three decimal digits. For
        ' example, bytes 00 00 00 00 12 5C read as "00000000.125", which is 0.125.
        pvStBld = New System.Text.StringBuilder(6)
        tmpByte = CType((pvFieldsIntern._priceThreeDecimalsBytes(5) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 6
            ivar = pvFieldsIntern._priceThreeDecimalsBytes(6 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprbopreismit3nachk = Decimal.Parse(pvStBld.Insert(8, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        tmpByte = pvFieldsIntern._priceThreeDecimalsBytes(5) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbopreismit3nachk = Decimal.Negate(pvFields.fldprbopreismit3nachk)
        End If
        ' Same 6-byte, three-decimal layout as the column above.
        pvStBld = New System.Text.StringBuilder(6)
        tmpByte = CType((pvFieldsIntern._alternatePriceBytes(5) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 6
            ivar = pvFieldsIntern._alternatePriceBytes(6 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprbopreis1 = Decimal.Parse(pvStBld.Insert(8, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        tmpByte = pvFieldsIntern._alternatePriceBytes(5) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbopreis1 = Decimal.Negate(pvFields.fldprbopreis1)
        End If
        ' One-character text column; trimming turns a stored space into an empty string.
        If pvTrimStrings Then
            pvFields.fldprbopraend = New String(pvFieldsIntern._priceChangeCodeChars).Trim
        Else
            pvFields.fldprbopraend = New String(pvFieldsIntern._priceChangeCodeChars)
        End If

        ' In one-byte columns the loop bound is 2 To 1, so the loop body never runs and only the
        ' high nibble is used. For example, 0x7D reads as 7, which the sign nibble 13 then turns
        ' into -7.
        pvStBld = New System.Text.StringBuilder(1)
        tmpByte = CType((pvFieldsIntern._revenueNeutralBytes(0) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 1
            ivar = pvFieldsIntern._revenueNeutralBytes(1 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprboumsneutral = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._revenueNeutralBytes(0) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprboumsneutral = Decimal.Negate(pvFields.fldprboumsneutral)
        End If
        ' One-character and four-character text columns follow, with the same trim choice.
        If pvTrimStrings Then
            pvFields.fldprbotrans = New String(pvFieldsIntern._transactionCodeChars).Trim
        Else
            pvFields.fldprbotrans = New String(pvFieldsIntern._transactionCodeChars)
        End If
        If pvTrimStrings Then
            pvFields.fldprbokontointern = New String(pvFieldsIntern._internalAccountChars).Trim
        Else
            pvFields.fldprbokontointern = New String(pvFieldsIntern._internalAccountChars)
        End If

        ' One-digit column, decoded like the one above.
        pvStBld = New System.Text.StringBuilder(1)
        tmpByte = CType((pvFieldsIntern._discountRateBytes(0) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 1
            ivar = pvFieldsIntern._discountRateBytes(1 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprborabatt = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._discountRateBytes(0) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprborabatt = Decimal.Negate(pvFields.fldprborabatt)
        End If
        ' Three bytes give five digits. For example, bytes 01 23 4C read as 1234, and bytes 12 34
        ' 5C read as 12345.
        pvStBld = New System.Text.StringBuilder(3)
        tmpByte = CType((pvFieldsIntern._gramWeightBytes(2) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 3
            ivar = pvFieldsIntern._gramWeightBytes(3 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprbogramm = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._gramWeightBytes(2) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbogramm = Decimal.Negate(pvFields.fldprbogramm)
        End If
        ' Same 3-byte, five-digit column as the one above.
        pvStBld = New System.Text.StringBuilder(3)
        tmpByte = CType((pvFieldsIntern._tareWeightBytes(2) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 3
            ivar = pvFieldsIntern._tareWeightBytes(3 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprbotara = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._tareWeightBytes(2) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbotara = Decimal.Negate(pvFields.fldprbotara)
        End If
        ' Two two-character text columns.
        If pvTrimStrings Then
            pvFields.fldprbolavon = New String(pvFieldsIntern._stockFromChars).Trim
        Else
            pvFields.fldprbolavon = New String(pvFieldsIntern._stockFromChars)
        End If
        If pvTrimStrings Then
            pvFields.fldprbolanach = New String(pvFieldsIntern._stockToChars).Trim
        Else
            pvFields.fldprbolanach = New String(pvFieldsIntern._stockToChars)
        End If

        ' The five one-byte columns that follow each decode to a single digit from -9 to 9.
        pvStBld = New System.Text.StringBuilder(1)
        tmpByte = CType((pvFieldsIntern._stockTransferBytes(0) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 1
            ivar = pvFieldsIntern._stockTransferBytes(1 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprbolaumbu = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._stockTransferBytes(0) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbolaumbu = Decimal.Negate(pvFields.fldprbolaumbu)
        End If
        pvStBld = New System.Text.StringBuilder(1)
        tmpByte = CType((pvFieldsIntern._unavailableStockBytes(0) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 1
            ivar = pvFieldsIntern._unavailableStockBytes(1 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprbolabestnichtverae = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._unavailableStockBytes(0) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbolabestnichtverae = Decimal.Negate(pvFields.fldprbolabestnichtverae)
        End If
        pvStBld = New System.Text.StringBuilder(1)
        tmpByte = CType((pvFieldsIntern._transferUnitsBytes(0) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 1
            ivar = pvFieldsIntern._transferUnitsBytes(1 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprbotiumbu = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._transferUnitsBytes(0) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbotiumbu = Decimal.Negate(pvFields.fldprbotiumbu)
        End If
        pvStBld = New System.Text.StringBuilder(1)
        tmpByte = CType((pvFieldsIntern._priceLevelBytes(0) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 1
            ivar = pvFieldsIntern._priceLevelBytes(1 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprboprebene = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._priceLevelBytes(0) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprboprebene = Decimal.Negate(pvFields.fldprboprebene)
        End If
        pvStBld = New System.Text.StringBuilder(1)
        tmpByte = CType((pvFieldsIntern._vatLevelBytes(0) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 1
            ivar = pvFieldsIntern._vatLevelBytes(1 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprbomwebene = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._vatLevelBytes(0) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbomwebene = Decimal.Negate(pvFields.fldprbomwebene)
        End If
        pvStBld = New System.Text.StringBuilder(1)
        tmpByte = CType((pvFieldsIntern._secondRevenueNeutralBytes(0) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 1
            ivar = pvFieldsIntern._secondRevenueNeutralBytes(1 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprboumsneutral2 = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._secondRevenueNeutralBytes(0) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprboumsneutral2 = Decimal.Negate(pvFields.fldprboumsneutral2)
        End If
        ' Fixed 50-character text column.
        If pvTrimStrings Then
            pvFields.fldprbofilenamegrafbeil = New String(pvFieldsIntern._graphicFileNameChars).Trim
        Else
            pvFields.fldprbofilenamegrafbeil = New String(pvFieldsIntern._graphicFileNameChars)
        End If

        ' Seven bytes decode to 13 digits with no decimals.
        pvStBld = New System.Text.StringBuilder(7)
        tmpByte = CType((pvFieldsIntern._eanCodeBytes(6) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 7
            ivar = pvFieldsIntern._eanCodeBytes(7 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprboean = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._eanCodeBytes(6) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprboean = Decimal.Negate(pvFields.fldprboean)
        End If
        ' For 2 To 2 runs exactly once, over byte 0. For example, bytes 12 3C give "3", then "23",
        ' then "123", which is 123.
        pvStBld = New System.Text.StringBuilder(2)
        tmpByte = CType((pvFieldsIntern._goodsGroupBytes(1) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 2
            ivar = pvFieldsIntern._goodsGroupBytes(2 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.GoodsGroupNumber = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._goodsGroupBytes(1) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.GoodsGroupNumber = Decimal.Negate(pvFields.GoodsGroupNumber)
        End If
        ' Five digits with the separator at 3. For example, bytes 01 23 4C give "012.34", which is
        ' 12.34.
        pvStBld = New System.Text.StringBuilder(3)
        tmpByte = CType((pvFieldsIntern._vatPriceBytes(2) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 3
            ivar = pvFieldsIntern._vatPriceBytes(3 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.VatPrice = Decimal.Parse(pvStBld.Insert(3, Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        tmpByte = pvFieldsIntern._vatPriceBytes(2) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.VatPrice = Decimal.Negate(pvFields.VatPrice)
        End If
        ' Single signed digit.
        pvStBld = New System.Text.StringBuilder(1)
        tmpByte = CType((pvFieldsIntern._vatCodeBytes(0) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 1
            ivar = pvFieldsIntern._vatCodeBytes(1 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.VatCode = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._vatCodeBytes(0) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.VatCode = Decimal.Negate(pvFields.VatCode)
        End If
        ' Last column, a single signed digit. Its sign check finishes the record.
        pvStBld = New System.Text.StringBuilder(1)
        tmpByte = CType((pvFieldsIntern._palletsAvailableBytes(0) And CType(240, Byte)) / 16, Int32)
        pvStBld.Insert(0, tmpByte)
        For ibuf = 2 To 1
            ivar = pvFieldsIntern._palletsAvailableBytes(1 - ibuf)
            tmpByte = ivar And CType(15, Byte)
            pvStBld.Insert(0, tmpByte)
            tmpByte = CType((ivar And CType(240, Byte)) / 16, Int32)
            pvStBld.Insert(0, tmpByte)
        Next
        pvFields.fldprbopauvorh = Decimal.Parse(pvStBld.ToString)
        tmpByte = pvFieldsIntern._palletsAvailableBytes(0) And CType(15, Byte)
        If tmpByte = CType(13, Byte) Then
            pvFields.fldprbopauvorh = Decimal.Negate(pvFields.fldprbopauvorh)
        End If
    End Sub
#End Region
#Region "  Structure to DB"
    ''' <summary>
    ''' Packs pvFields into pvFieldsIntern and marshals it to pPtr2, which must point to at least
    ''' 268 writable bytes. Text columns are padded to their width. Each number is formatted with
    ''' the column's decimal count, reduced to its digits, and packed right to left: the last digit
    ''' and the sign go into the last byte, then pairs of digits fill the bytes before it, and any
    ''' bytes still unused are set to zero.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        Dim tmpStr As String
        Dim tmpSign As Int32
        Dim tmpd0 As Int32
        Dim tmpd1 As Int32
        Dim tmpi As Int32
        Dim ipt As Int32
        Dim ivar As Int32

        ' PadRight guarantees the 50 characters the layout needs when the text is shorter. This
        ' requires fldprboguid not to be Nothing.
        pvFieldsIntern._guidChars = pvFields.fldprboguid.PadRight(50).ToCharArray
        ' Each separator byte is written as 0 before its column.
        pvFieldsIntern.z_050_prbobonr_nullable = 0
        ' F0 gives a whole number, so the decimals of a non-integer value are lost by rounding
        ' before packing.
        tmpStr = pvFields.fldprbobonr.ToString("F0")
        ' Sign 12 for zero or positive values and 13 for negative ones, matching the single value
        ' that DBtoStruct reads as negative.
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        ' The loop walks backwards so that Remove doesn't shift characters it has not yet checked.
        ' It strips the minus sign and any decimal separator, leaving only digits.
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ' ipt starts at the byte just before the sign byte. The last digit has already gone
        ' into the sign byte. Digits are then taken in pairs from the right, the earlier digit
        ' going into the high nibble. The While runs down to byte 0, so these 6 bytes hold at
        ' most 11 digits, the 11 digit positions DBtoStruct reads, and any further leading
        ' digits are dropped without an error.
        ipt = 4
        ' The last digit goes into the high nibble next to the sign. For example, digit 5 with
        ' sign 12 gives 5 * 16 + 12 = 92, which is 0x5C.
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._documentNumberBytes(5) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        ' Each pass packs tmpStr(tmpi) into the low nibble and the digit before it into the high
        ' nibble. For "12345" this writes 0x34 and then 0x12, after which tmpi reaches -1.
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._documentNumberBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        ' Handles an even digit count, where one leading digit remains at tmpi = 0. For "1234",
        ' that digit '1' is stored as 0x01 in the low nibble.
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._documentNumberBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        ' Zeroes the bytes to the left of the last digit written, so no digits from a previous
        ' record remain in pvFieldsIntern.
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._documentNumberBytes(ivar) = 0
        Next
        pvFieldsIntern.z_057_prboarnr_nullable = 0
        tmpStr = pvFields.ArticleNumber.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ' 7 bytes hold at most 13 digits here, under the same packing rule as fldprbobonr.
        ipt = 5
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._articleNumberBytes(6) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._articleNumberBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._articleNumberBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._articleNumberBytes(ivar) = 0
        Next
        pvFieldsIntern.z_065_prbobeilhauptartikel_nullable = 0
        tmpStr = pvFields.fldprbobeilhauptartikel.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ' 7 bytes, at most 13 digits, packed like ArticleNumber.
        ipt = 5
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._mainArticleNumberBytes(6) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._mainArticleNumberBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._mainArticleNumberBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._mainArticleNumberBytes(ivar) = 0
        Next
        pvFieldsIntern.z_073_prbobez_nullable = 0
        ' Padded to the 60-character column width. Like the other text columns, it requires a
        ' non-Nothing value.
        pvFieldsIntern._descriptionChars = pvFields.Description.PadRight(60).ToCharArray
        pvFieldsIntern.z_134_prbomenge_nullable = 0
        ' F3 keeps exactly the three decimals that DBtoStruct restores by the position of its
        ' separator. 4 bytes hold 7 digits, so at most 9999.999 is kept. Example: 12.5 becomes
        ' "12.500", then "12500", then bytes 00 12 50 0C.
        tmpStr = pvFields.fldprbomenge.ToString("F3")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = 2
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._quantityBytes(3) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._quantityBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._quantityBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._quantityBytes(ivar) = 0
        Next
        pvFieldsIntern.z_139_prbopreis_nullable = 0
        ' F2, and 5 bytes hold 9 digits, so at most 9999999.99 is kept. Example: 3.99 becomes
        ' "399", then bytes 00 00 00 39 9C.
        tmpStr = pvFields.fldprbopreis.ToString("F2")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = 3
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._priceBytes(4) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._priceBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._priceBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._priceBytes(ivar) = 0
        Next
        pvFieldsIntern.z_145_prbopreismit3nachk_nullable = 0
        ' F3, and 6 bytes hold 11 digits, so at most 99999999.999 is kept.
        tmpStr = pvFields.fldprbopreismit3nachk.ToString("F3")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = 4
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._priceThreeDecimalsBytes(5) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._priceThreeDecimalsBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._priceThreeDecimalsBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._priceThreeDecimalsBytes(ivar) = 0
        Next
        pvFieldsIntern.z_152_prbopreis1_nullable = 0
        ' Three decimals, packed the same way as fldprbopreismit3nachk, up to 99999999.999.
        tmpStr = pvFields.fldprbopreis1.ToString("F3")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = 4
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._alternatePriceBytes(5) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._alternatePriceBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._alternatePriceBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._alternatePriceBytes(ivar) = 0
        Next
        pvFieldsIntern.z_159_prbopraend_nullable = 0
        ' One-character column. An empty value becomes a single space.
        pvFieldsIntern._priceChangeCodeChars = pvFields.fldprbopraend.PadRight(1).ToCharArray
        pvFieldsIntern.z_161_prboumsneutral_nullable = 0
        tmpStr = pvFields.fldprboumsneutral.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ' One-byte field. ipt = -1 skips both the pair loop and the zeroing loop, so only the
        ' last digit is stored, together with the sign. The value must lie in -9 to 9. With
        ' two or more digits, tmpi is 0 or more, but the If below needs ipt >= 0, so the other
        ' digits are dropped. For example, 7 is stored as 0x7C and -7 as 0x7D.
        ipt = -1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._revenueNeutralBytes(0) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._revenueNeutralBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._revenueNeutralBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._revenueNeutralBytes(ivar) = 0
        Next
        pvFieldsIntern.z_163_prbotrans_nullable = 0
        ' The transaction code is padded to 1 character and the internal account to 4 characters.
        pvFieldsIntern._transactionCodeChars = pvFields.fldprbotrans.PadRight(1).ToCharArray
        pvFieldsIntern.z_165_prbokontointern_nullable = 0
        pvFieldsIntern._internalAccountChars = pvFields.fldprbokontointern.PadRight(4).ToCharArray
        pvFieldsIntern.z_170_prborabatt_nullable = 0
        ' F0 first rounds to a whole number, and then only the final digit is stored. For example,
        ' 23 is kept as 3 with a positive sign.
        tmpStr = pvFields.fldprborabatt.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = -1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._discountRateBytes(0) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._discountRateBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._discountRateBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._discountRateBytes(ivar) = 0
        Next
        pvFieldsIntern.z_172_prbogramm_nullable = 0
        tmpStr = pvFields.fldprbogramm.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ' 3 bytes hold 5 digits, so at most 99999 is kept.
        ipt = 1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._gramWeightBytes(2) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._gramWeightBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._gramWeightBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._gramWeightBytes(ivar) = 0
        Next
        pvFieldsIntern.z_176_prbotara_nullable = 0
        tmpStr = pvFields.fldprbotara.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ' 3 bytes hold 5 digits, so at most 99999 is kept.
        ipt = 1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._tareWeightBytes(2) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._tareWeightBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._tareWeightBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._tareWeightBytes(ivar) = 0
        Next
        pvFieldsIntern.z_180_prbolavon_nullable = 0
        ' Stock-from and stock-to codes, each padded to two characters.
        pvFieldsIntern._stockFromChars = pvFields.fldprbolavon.PadRight(2).ToCharArray
        pvFieldsIntern.z_183_prbolanach_nullable = 0
        pvFieldsIntern._stockToChars = pvFields.fldprbolanach.PadRight(2).ToCharArray
        pvFieldsIntern.z_186_prbolaumbu_nullable = 0
        ' A single-digit column, handled like the other one-byte numbers. Only the units digit and
        ' the sign survive.
        tmpStr = pvFields.fldprbolaumbu.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = -1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._stockTransferBytes(0) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._stockTransferBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._stockTransferBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._stockTransferBytes(ivar) = 0
        Next
        pvFieldsIntern.z_188_prbolabestnichtverae_nullable = 0
        ' A one-digit column. The next four numeric columns use the same one-byte packing.
        tmpStr = pvFields.fldprbolabestnichtverae.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = -1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._unavailableStockBytes(0) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._unavailableStockBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._unavailableStockBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._unavailableStockBytes(ivar) = 0
        Next
        pvFieldsIntern.z_190_prbotiumbu_nullable = 0
        tmpStr = pvFields.fldprbotiumbu.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = -1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._transferUnitsBytes(0) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._transferUnitsBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._transferUnitsBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._transferUnitsBytes(ivar) = 0
        Next
        pvFieldsIntern.z_192_prboprebene_nullable = 0
        tmpStr = pvFields.fldprboprebene.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = -1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._priceLevelBytes(0) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._priceLevelBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._priceLevelBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._priceLevelBytes(ivar) = 0
        Next
        pvFieldsIntern.z_194_prbomwebene_nullable = 0
        tmpStr = pvFields.fldprbomwebene.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = -1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._vatLevelBytes(0) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._vatLevelBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._vatLevelBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._vatLevelBytes(ivar) = 0
        Next
        pvFieldsIntern.z_196_prboumsneutral2_nullable = 0
        tmpStr = pvFields.fldprboumsneutral2.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = -1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._secondRevenueNeutralBytes(0) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._secondRevenueNeutralBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._secondRevenueNeutralBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._secondRevenueNeutralBytes(ivar) = 0
        Next
        pvFieldsIntern.z_198_prbofilenamegrafbeil_nullable = 0
        ' Padded to 50 characters.
        pvFieldsIntern._graphicFileNameChars = pvFields.fldprbofilenamegrafbeil.PadRight(50).ToCharArray
        pvFieldsIntern.z_249_prboean_nullable = 0
        tmpStr = pvFields.fldprboean.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ' 7 bytes hold at most 13 digits. Any further leading digits are dropped.
        ipt = 5
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._eanCodeBytes(6) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._eanCodeBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._eanCodeBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._eanCodeBytes(ivar) = 0
        Next
        pvFieldsIntern.z_257_prbowgnr_nullable = 0
        tmpStr = pvFields.GoodsGroupNumber.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ' ipt = 0, so at most one pair is packed, into byte 0. That means at most 999 is kept
        ' and a thousands digit is dropped: 123 is stored as 0x12 0x3C, 1234 as 0x23 0x4C.
        ipt = 0
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._goodsGroupBytes(1) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._goodsGroupBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._goodsGroupBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._goodsGroupBytes(ivar) = 0
        Next
        pvFieldsIntern.z_260_prbomwpr_nullable = 0
        tmpStr = pvFields.VatPrice.ToString("F2")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ' F2, and 3 bytes hold 5 digits, so at most 999.99 is kept. Example: 12.34 becomes
        ' "1234", then bytes 01 23 4C.
        ipt = 1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._vatPriceBytes(2) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._vatPriceBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._vatPriceBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._vatPriceBytes(ivar) = 0
        Next
        pvFieldsIntern.z_264_prbomwkz_nullable = 0
        ' Only one digit is kept. For example, a VatCode of 2 is stored as 0x2C.
        tmpStr = pvFields.VatCode.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = -1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._vatCodeBytes(0) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._vatCodeBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._vatCodeBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._vatCodeBytes(ivar) = 0
        Next
        pvFieldsIntern.z_266_prbopauvorh_nullable = 0
        ' The last column: a single digit with its sign.
        tmpStr = pvFields.fldprbopauvorh.ToString("F0")
        If tmpStr(0) = "-"c Then
            tmpSign = CType(13, Byte)
        Else
            tmpSign = CType(12, Byte)
        End If
        For tmpi = tmpStr.Length - 1 To 0 Step -1
            If Not Translate.Cmmn_IsDigit(tmpStr(tmpi)) Then
                tmpStr = tmpStr.Remove(tmpi, 1)
            End If
        Next
        ipt = -1
        tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpStr.Length - 1))
        pvFieldsIntern._palletsAvailableBytes(0) = CType(tmpSign + (tmpd0 * 16), Byte)
        tmpi = tmpStr.Length - 2
        While (tmpi > 0) And (ipt >= 0)
            tmpd1 = Translate.Cmmn_ChrToInt(tmpStr(tmpi))
            tmpd0 = Translate.Cmmn_ChrToInt(tmpStr(tmpi - 1))
            pvFieldsIntern._palletsAvailableBytes(ipt) = CType(tmpd1 + (tmpd0 * 16), Byte)
            ipt -= 1
            tmpi -= 2
        End While
        If tmpi >= 0 And ipt >= 0 Then
            pvFieldsIntern._palletsAvailableBytes(ipt) = CType(Translate.Cmmn_ChrToInt(tmpStr(tmpi)), Byte)
            ipt -= 1
        End If
        For ivar = ipt To 0 Step -1
            pvFieldsIntern._palletsAvailableBytes(ivar) = 0
        Next
        ' Writes the finished 268-byte image to pPtr2. Passing True also asks the marshaler to
        ' release any structure contents already at that address first.
        System.Runtime.InteropServices.Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub
#End Region
#End Region

#Region " BTRCALL ..."

#Region " BtrOpen"
    ''' <summary>
    ''' Opens the file at DataPath, with an optional owner, in the given mode, by sending operation
    ''' 0 through BTRCALLID with the caller's ClientId. It returns the interface's status unchanged,
    ''' with 0 treated as success, and frees both temporary buffers after the call.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim apvUser As IntPtr
        Dim ivUserLength As Int16
        Dim intPtr1 As IntPtr
        Dim ivPathLength As Int16
        Dim ivPath As String
        ' Example: a path of 10 bytes, with one byte appended, gives 11 bytes, and adding 1 makes
        ' ivPathLength 12. A 12-byte block is allocated, bytes 0 to 10 are copied in, and byte 10
        ' is then set to 0, so the appended byte becomes the path's terminator.
        ivPath = pvDataPath & Translate.Cmmn_GetChar(32)
        ivPathLength = CType(System.Text.Encoding.Default.GetByteCount(ivPath) + 1, Int16)
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(CType(ivPathLength, Int32))
        ' A blank owner sends a null data buffer of length 0. Otherwise the name is copied with a
        ' trailing 0, and its length counts that terminator.
        If (pvOwnerName.Trim.Length = 0) Then
            ivUserLength = 0
            apvUser = IntPtr.Zero
        Else
            ivUserLength = CType(pvOwnerName.Length + 1, Int16)
            apvUser = Runtime.InteropServices.Marshal.AllocHGlobal(CType(ivUserLength, Int32))
            ' The length comes from pvOwnerName.Length in characters, and exactly that many bytes
            ' of the encoded name are copied.
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, apvUser, ivUserLength - 1)
            Translate.Cmmn_WriteByte(apvUser, ivUserLength - 1, 0)
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(ivPath), 0, intPtr1, ivPathLength - 1)
        Translate.Cmmn_WriteByte(intPtr1, ivPathLength - 2, 0)

        ' The owner travels as the data buffer, the path as the key buffer with a stated length of
        ' 255, and the open mode in the key-number position.
        lErg = Func.BTRCALLID(0, pvPB, apvUser, ivUserLength, intPtr1, 255, CType(Mode, Int16), ClientId)
        ' apvUser was allocated only when ivUserLength is above zero, so that same test decides
        ' whether to free it.
        If ivUserLength > 0 Then
            Runtime.InteropServices.Marshal.FreeHGlobal(apvUser)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrOpen = lErg
    End Function

    ''' <summary>
    ''' Same steps as the ClientId overload, but through BTRCALL without a client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Int16
        Dim lErg As Int16
        Dim apvUser As IntPtr
        Dim ivUserLength As Int16
        Dim intPtr1 As IntPtr
        Dim ivPathLength As Int16
        Dim ivPath As String
        ivPath = pvDataPath & Translate.Cmmn_GetChar(32)
        ivPathLength = CType(System.Text.Encoding.Default.GetByteCount(ivPath) + 1, Int16)
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(CType(ivPathLength, Int32))
        If (pvOwnerName.Trim.Length = 0) Then
            ivUserLength = 0
            apvUser = IntPtr.Zero
        Else
            ivUserLength = CType(pvOwnerName.Length + 1, Int16)
            apvUser = Runtime.InteropServices.Marshal.AllocHGlobal(CType(ivUserLength, Int32))
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvOwnerName), 0, apvUser, ivUserLength - 1)
            Translate.Cmmn_WriteByte(apvUser, ivUserLength - 1, 0)
        End If
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(ivPath), 0, intPtr1, ivPathLength - 1)
        Translate.Cmmn_WriteByte(intPtr1, ivPathLength - 2, 0)

        lErg = Func.BTRCALL(0, pvPB, apvUser, ivUserLength, intPtr1, 255, CType(Mode, Int16))
        If ivUserLength > 0 Then
            Runtime.InteropServices.Marshal.FreeHGlobal(apvUser)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrOpen = lErg
    End Function

#End Region

#Region " BtrClose"
    ''' <summary>
    ''' Sends operation 1 with no data or key buffer. The shared pvPB is the only buffer it passes.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId() As Byte) As Int16
        btrClose = Func.BTRCALLID(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Same as above, without a client id.
    ''' </summary>
    Public Overridable Function btrClose() As Int16
        btrClose = Func.BTRCALL(1, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
#End Region

#Region " BtrInsert"
    ''' <summary>
    ''' Packs Fields with StructtoDB, then sends operation 2 with the 268-byte record and an empty
    ''' key buffer. On status 0, and when Key_nr is 0 or more, it gives the returned key buffer to
    ''' KBtoVar. The Finally block frees both buffers even if packing throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            ' This must run before the call, because the buffer is uninitialised until StructtoDB
            ' fills it.
            StructtoDB(intPtr1)
            lErg = Func.BTRCALLID(2, pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            ' A negative key number such as NoCurrencyChange skips KBtoVar, whatever the status.
            If Key_nr >= 0 Then
                If lErg = 0 Then
                    KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
                End If
            End If
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        End Try
        btrInsert = lErg
    End Function
    ''' <summary>
    ''' Same as the ClientId overload, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(intPtr1)
            lErg = Func.BTRCALL(2, pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
            If Key_nr >= 0 Then
                If lErg = 0 Then
                    KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
                End If
            End If
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        End Try
        btrInsert = lErg
    End Function
#End Region

#Region " BtrUpdate"
    ''' <summary>
    ''' Same steps as insert, but with operation 3. The record written is whatever Fields holds at
    ''' that moment, packed by StructtoDB.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(intPtr1)
            lErg = Func.BTRCALLID(3, pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If Key_nr >= 0 Then
                If lErg = 0 Then
                    KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
                End If
            End If
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        End Try
        btrUpdate = lErg
    End Function
    ''' <summary>
    ''' Update through BTRCALL, without a client id.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Try
            StructtoDB(intPtr1)
            lErg = Func.BTRCALL(3, pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
            If Key_nr >= 0 Then
                If lErg = 0 Then
                    KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
                End If
            End If
        Finally
            Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
            Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        End Try
        btrUpdate = lErg
    End Function
#End Region

#Region " BtrDelete"
    ''' <summary>
    ''' Sends operation 4, which carries no record or key data. Only pvPB identifies what it acts
    ''' on.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId() As Byte) As Int16
        btrDelete = Func.BTRCALLID(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    Public Overridable Function btrDelete() As Int16
        btrDelete = Func.BTRCALL(4, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
#End Region

#Region " BtrGetEqual"
    ''' <summary>
    ''' Convenience overload: no record lock and the given ClientId.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName) As Int16
        btrGetEqual = btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Hands the key buffer to VartoKB, then sends Lock_Bias + 5, for example 5 with no lock or 205
    ''' with Single_No_Wait_Record_Lock. On status 0 it unpacks the record into Fields and gives the
    ''' key buffer to KBtoVar. On any other status, Fields and Keys stay as they were.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The key buffer is prepared before the call because the call searches by its contents.
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALLID(CType(Lock_Bias + 5, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        ' Both blocks are freed on the normal return path, after unpacking has finished with them.
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetEqual = lErg
    End Function
    ''' <summary>
    ''' The same search through BTRCALL. Its result depends on the key contents set through Keys
    ''' before the call.
    ''' </summary>
    Public Overridable Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALL(CType(Lock_Bias + 5, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetEqual = lErg
    End Function
#End Region

#Region " BtrGetNext"
    ''' <summary>
    ''' Sends Lock_Bias + 6 with the key buffer that VartoKB prepared. On success it unpacks the
    ''' record and passes the key buffer to KBtoVar, as the search methods do.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALLID(CType(Lock_Bias + 6, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetNext = lErg
    End Function
    ''' <summary>
    ''' The BTRCALL form of the read above.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALL(CType(Lock_Bias + 6, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetNext = lErg
    End Function
    ''' <summary>
    ''' No lock, with a ClientId. The next overload is the same without one.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName) As Int16
        btrGetNext = btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Lets the caller keep one key buffer across calls. When KeyBuffer is IntPtr.Zero, a 255-byte
    ''' block is allocated, handed to VartoKB and returned through the ByRef argument; later calls
    ''' pass that block back as the call left it. This method never frees KeyBuffer, so the caller
    ''' owns it and must free it with Marshal.FreeHGlobal. Keys is not updated, because KBtoVar is
    ''' not called.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Int16))
            lErg = Func.BTRCALLID(CType(Lock_Bias + 6, Int16), pvPB, intPtr1, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If lErg = 0 Then
                DBtoStruct(intPtr1, DataLen)
            End If
        Else
            ' A non-zero KeyBuffer is sent as it stands, without VartoKB, so the key contents come
            ' from the previous call or from the caller.
            lErg = Func.BTRCALLID(CType(Lock_Bias + 6, Int16), pvPB, intPtr1, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If lErg = 0 Then
                DBtoStruct(intPtr1, DataLen)
            End If
        End If
        ' Only the data buffer is freed here; the key buffer belongs to the caller.
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetNext = lErg
    End Function
    ''' <summary>
    ''' The caller-owned key buffer version through BTRCALL, with the same allocation and ownership
    ''' rules.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Int16))
            lErg = Func.BTRCALL(CType(Lock_Bias + 6, Int16), pvPB, intPtr1, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If lErg = 0 Then
                DBtoStruct(intPtr1, DataLen)
            End If
        Else
            lErg = Func.BTRCALL(CType(Lock_Bias + 6, Int16), pvPB, intPtr1, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If lErg = 0 Then
                DBtoStruct(intPtr1, DataLen)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetNext = lErg
    End Function
    ''' <summary>
    ''' Wrappers without a lock bias for the caller-owned key buffer form.
    ''' </summary>
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetNext = btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
#End Region

#Region " BtrGetPrevious"
    ''' <summary>
    ''' Operation base 7 plus Lock_Bias. The flow is the same as btrGetNext: VartoKB before the
    ''' call, and DBtoStruct and KBtoVar after a status of 0.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALLID(CType(Lock_Bias + 7, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetPrevious = lErg
    End Function
    ''' <summary>
    ''' The BTRCALL form of the same read.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALL(CType(Lock_Bias + 7, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetPrevious = lErg
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Caller-owned key buffer form. When KeyBuffer is zero it is allocated and filled once, and
    ''' later calls reuse it unchanged. The caller frees it.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Int16))
            lErg = Func.BTRCALLID(CType(Lock_Bias + 7, Int16), pvPB, intPtr1, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If lErg = 0 Then
                DBtoStruct(intPtr1, DataLen)
            End If
        Else
            lErg = Func.BTRCALLID(CType(Lock_Bias + 7, Int16), pvPB, intPtr1, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
            If lErg = 0 Then
                DBtoStruct(intPtr1, DataLen)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetPrevious = lErg
    End Function
    ''' <summary>
    ''' Same as above, through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        If KeyBuffer.Equals(IntPtr.Zero) Then
            KeyBuffer = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Int16))
            lErg = Func.BTRCALL(CType(Lock_Bias + 7, Int16), pvPB, intPtr1, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If lErg = 0 Then
                DBtoStruct(intPtr1, DataLen)
            End If
        Else
            lErg = Func.BTRCALL(CType(Lock_Bias + 7, Int16), pvPB, intPtr1, DataLen, KeyBuffer, pbKBL, CType(Key_nr, Int16))
            If lErg = 0 Then
                DBtoStruct(intPtr1, DataLen)
            End If
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetPrevious = lErg
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Int16
        btrGetPrevious = btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
#End Region

#Region " BtrGetGreater"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName) As Int16
        btrGetGreater = btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation base 8. VartoKB fills the key buffer before the call, and on status 0 the record
    ''' and the key go back to Fields and KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALLID(CType(Lock_Bias + 8, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetGreater = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALL(CType(Lock_Bias + 8, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetGreater = lErg
    End Function
#End Region

#Region " BtrGetGreaterThanOrEqual"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetGreaterThanOrEqual = btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation base 9. Otherwise it follows the same key-buffer flow as the other search reads.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALLID(CType(Lock_Bias + 9, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetGreaterThanOrEqual = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALL(CType(Lock_Bias + 9, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetGreaterThanOrEqual = lErg
    End Function
#End Region

#Region " BtrGetLessThan"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName) As Int16
        btrGetLessThan = btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation base 10, with the same key-buffer flow.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALLID(CType(Lock_Bias + 10, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetLessThan = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALL(CType(Lock_Bias + 10, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetLessThan = lErg
    End Function
#End Region

#Region " BtrGetLessThanOrEqual"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Int16
        btrGetLessThanOrEqual = btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation base 11, with the same key-buffer flow.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALLID(CType(Lock_Bias + 11, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetLessThanOrEqual = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALL(CType(Lock_Bias + 11, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetLessThanOrEqual = lErg
    End Function
#End Region

#Region " BtrGetFirst"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName) As Int16
        btrGetFirst = btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation base 12. Unlike the search reads, the key buffer is sent uninitialised, with no
    ''' VartoKB call. On success the record is unpacked and the returned key buffer goes to KBtoVar.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lErg = Func.BTRCALLID(CType(Lock_Bias + 12, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetFirst = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lErg = Func.BTRCALL(CType(Lock_Bias + 12, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetFirst = lErg
    End Function
#End Region

#Region " BtrGetLast"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName) As Int16
        btrGetLast = btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation base 13. Like btrGetFirst, it sends an unfilled key buffer and reads both buffers
    ''' back on status 0.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lErg = Func.BTRCALLID(CType(Lock_Bias + 13, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetLast = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lErg = Func.BTRCALL(CType(Lock_Bias + 13, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
            KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetLast = lErg
    End Function
#End Region

#Region " BTRGetStat"
    ''' <summary>
    ''' Sends operation 15 with key number -1 and a 268-byte data buffer. On status 0 it reads from
    ''' that buffer the record length (Int16 at offset 0), page size (Int16 at 2), number of indexes
    ''' (byte at 4), file version (byte at 5) and record count (Int32 at 6) into pvStatInfo. There
    ''' is no ClientId overload.
    ''' </summary>
    Public Overridable Function btrGetStat() As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lErg = Func.BTRCALL(15, pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(-1, Int16))
        ' Each read repeats the status test, so after a failed call none of the pvStatInfo fields
        ' change.
        If lErg = 0 Then
            pvStatInfo.RecordLength = Translate.Cmmn_ReadInt16(intPtr1, 0)
        End If
        If lErg = 0 Then
            pvStatInfo.PageSize = Translate.Cmmn_ReadInt16(intPtr1, 2)
        End If
        If lErg = 0 Then
            pvStatInfo.NrOfIndexes = Translate.Cmmn_ReadByte(intPtr1, 4)
        End If
        If lErg = 0 Then
            pvStatInfo.FileVersion = Translate.Cmmn_ReadByte(intPtr1, 5)
        End If
        If lErg = 0 Then
            pvStatInfo.RecordCount = Translate.Cmmn_ReadInt32(intPtr1, 6)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetStat = lErg
    End Function
#End Region

#Region " BtrSetDirectory"
    ''' <summary>
    ''' Sends operation 17, with the zero-terminated bytes of Directory in the key-buffer position.
    ''' pvPB is passed as Nothing, and there is no data buffer.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        ' One extra byte for the terminator. For example, 12 encoded bytes give a 13-byte block,
        ' with bytes 0 to 11 copied and byte 12 set to 0.
        Dim intPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, intPtr1, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(intPtr1, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        lErg = Func.BTRCALLID(17, Nothing, IntPtr.Zero, 0, intPtr1, 0, 0, ClientId)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrSetDirectory = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Int16
        Dim lErg As Int16
        Dim intPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(pvDirectory) + 1)
        Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(pvDirectory), 0, intPtr1, System.Text.Encoding.Default.GetByteCount(pvDirectory))
        Translate.Cmmn_WriteByte(intPtr1, System.Text.Encoding.Default.GetByteCount(pvDirectory), 0)
        lErg = Func.BTRCALL(17, Nothing, IntPtr.Zero, 0, intPtr1, 0, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrSetDirectory = lErg
    End Function
#End Region

#Region " BtrGetDirectory"
    ''' <summary>
    ''' Sends operation 18 with Disk_Drive_nr in the key-number position and a 255-byte receive
    ''' buffer. On status 0 it stores the returned string in Directory; on failure Directory keeps
    ''' its old value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim intPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lErg = Func.BTRCALLID(18, Nothing, IntPtr.Zero, 0, intPtr1, pbKBL, Disk_Drive_nr, ClientId)
        If lErg = 0 Then
            ' PtrToStringAnsi reads up to the first zero byte, so the reply must be
            ' zero-terminated within the 255 bytes.
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(intPtr1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetDirectory = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Int16) As Int16
        Dim lErg As Int16
        Dim intPtr1 As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        lErg = Func.BTRCALL(18, Nothing, IntPtr.Zero, 0, intPtr1, pbKBL, Disk_Drive_nr)
        If lErg = 0 Then
            pvDirectory = Runtime.InteropServices.Marshal.PtrToStringAnsi(intPtr1)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetDirectory = lErg
    End Function
#End Region

#Region " BTRGetPosition"
    ''' <summary>
    ''' Sends operation 22 with the caller's block as a 4-byte data buffer. The caller allocates and
    ''' frees at least 4 bytes there. The pointer itself is not reassigned, and the result is
    ''' written into the block it points to.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetPosition = Func.BTRCALLID(22, pvPB, Position, 4, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Int16
        btrGetPosition = Func.BTRCALL(22, pvPB, Position, 4, IntPtr.Zero, 0, 0)
    End Function
#End Region

#Region " BtrGetDirectRecord"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Int16
        btrGetDirectRecord = btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Copies the 4-byte value at Position into the first bytes of the data buffer and sends
    ''' Lock_Bias + 23. A block filled by btrGetPosition can be passed straight in. On status 0 the
    ''' record is unpacked; Keys is not touched.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The value is copied in rather than the caller's block being passed, because the same
        ' 268-byte buffer has to take the whole record back.
        Translate.Cmmn_WriteInt32(intPtr1, 0, Translate.Cmmn_ReadInt32(Position, 0))
        lErg = Func.BTRCALLID(CType(Lock_Bias + 23, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetDirectRecord = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt32(intPtr1, 0, Translate.Cmmn_ReadInt32(Position, 0))
        lErg = Func.BTRCALL(CType(Lock_Bias + 23, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetDirectRecord = lErg
    End Function
#End Region

#Region " BtrStepNext"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal ClientId() As Byte) As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepNext() As Int16
        btrStepNext = btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Sends Lock_Bias + 24 with only a data buffer. No key buffer or key number is involved, and
    ''' on status 0 the record is unpacked into Fields.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        lErg = Func.BTRCALLID(CType(Lock_Bias + 24, Int16), pvPB, intPtr1, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrStepNext = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        lErg = Func.BTRCALL(CType(Lock_Bias + 24, Int16), pvPB, intPtr1, DataLen, IntPtr.Zero, 0, 0)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrStepNext = lErg
    End Function
#End Region

#Region " BtrUnlock"
    ''' <summary>
    ''' Sends operation 27 with UnlockKey in the key-number position. A zero Position sends no data,
    ''' and any other Position sends the 4 bytes it points to, as produced by btrGetPosition.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId() As Byte) As Int16
        Dim intPtr2Len As Int16
        ' For an IntPtr, Nothing is IntPtr.Zero, so both tests check the same thing.
        If (Position = Nothing) OrElse (Position = System.IntPtr.Zero) Then
            intPtr2Len = 0
        Else
            intPtr2Len = 4
        End If
        btrUnlock = Func.BTRCALLID(27, pvPB, Position, intPtr2Len, IntPtr.Zero, 0, CType(UnlockKey, Int16), ClientId)
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Int16
        Dim intPtr2Len As Int16
        If (Position = Nothing) OrElse (Position = System.IntPtr.Zero) Then
            intPtr2Len = 0
        Else
            intPtr2Len = 4
        End If
        btrUnlock = Func.BTRCALL(27, pvPB, Position, intPtr2Len, IntPtr.Zero, 0, CType(UnlockKey, Int16))
    End Function
#End Region

#Region " BtrClearOwner"
    ''' <summary>
    ''' Sends operation 30 with no buffers besides pvPB.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId() As Byte) As Int16
        btrClearOwner = Func.BTRCALLID(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Int16
        btrClearOwner = Func.BTRCALL(30, pvPB, IntPtr.Zero, 0, IntPtr.Zero, 0, 0)
    End Function
#End Region

#Region " BtrStepFirst"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal ClientId() As Byte) As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepFirst() As Int16
        btrStepFirst = btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation base 33, with no key buffer. The record is unpacked on status 0.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        lErg = Func.BTRCALLID(CType(Lock_Bias + 33, Int16), pvPB, intPtr1, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrStepFirst = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        lErg = Func.BTRCALL(CType(Lock_Bias + 33, Int16), pvPB, intPtr1, DataLen, IntPtr.Zero, 0, 0)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrStepFirst = lErg
    End Function
#End Region

#Region " BtrStepLast"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal ClientId() As Byte) As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepLast() As Int16
        btrStepLast = btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation base 34, with the same data-only flow as btrStepFirst.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        lErg = Func.BTRCALLID(CType(Lock_Bias + 34, Int16), pvPB, intPtr1, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrStepLast = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        lErg = Func.BTRCALL(CType(Lock_Bias + 34, Int16), pvPB, intPtr1, DataLen, IntPtr.Zero, 0, 0)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrStepLast = lErg
    End Function
#End Region

#Region " BtrStepPrevious"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal ClientId() As Byte) As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrStepPrevious() As Int16
        btrStepPrevious = btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation base 35, with the same data-only flow.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        lErg = Func.BTRCALLID(CType(Lock_Bias + 35, Int16), pvPB, intPtr1, DataLen, IntPtr.Zero, 0, 0, ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrStepPrevious = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        lErg = Func.BTRCALL(CType(Lock_Bias + 35, Int16), pvPB, intPtr1, DataLen, IntPtr.Zero, 0, 0)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrStepPrevious = lErg
    End Function
#End Region

#Region " BtrInsertExtended"
    ''' <summary>
    ''' Allocates 270 bytes per entry of Fields_ext plus 2, lets VartoDB_ext fill the buffer, and
    ''' sends operation 40. KBtoVar runs on status 0 when Key_nr is 0 or more. The first two bytes
    ''' of the buffer are then stored as ExtendedStatInfo.AmountInserted.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        ' The length must fit an Int16. For example, 121 records give 32672 bytes, but 122 give
        ' 32942, which is above 32767, so CType throws an OverflowException before anything is
        ' allocated. An empty array gives 2 bytes, and Fields_ext set to Nothing throws here.
        Dim DataLen As Int16 = CType(270 * pvFieldsExtr.Length + 2, Int16)
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(intPtr1)
        lErg = Func.BTRCALLID(40, pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If Key_nr >= 0 Then
            If lErg = 0 Then
                KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
            End If
        End If
        ' This is read whatever the status, so after a failure AmountInserted holds whatever those
        ' two bytes contain.
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(intPtr1, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrInsertExtended = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrInsertExtended(ByVal Key_nr As KeyName) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = CType(270 * pvFieldsExtr.Length + 2, Int16)
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoDB_ext(intPtr1)
        lErg = Func.BTRCALL(40, pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If Key_nr >= 0 Then
            If lErg = 0 Then
                KBtoVar(apKeyBuffer, CType(Key_nr, Int16))
            End If
        End If
        pvStatExt.AmountInserted = Translate.Cmmn_ReadInt16(intPtr1, 0)
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrInsertExtended = lErg
    End Function
#End Region

#Region " BtrGetByPercentage"
    ''' <summary>
    ''' Wrapper with no record lock.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal ClientId() As Byte) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16) As Int16
        btrGetByPercentage = btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Writes Percentage as an Int16 into the first two bytes of the data buffer and sends
    ''' Lock_Bias + 44. On status 0, the record returned in that same buffer is unpacked into
    ''' Fields. The key buffer is sent without VartoKB and is not read back.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        ' The input and the returned record share one buffer, which is why the percentage goes in
        ' before the call.
        Translate.Cmmn_WriteInt16(intPtr1, 0, Percentage)
        lErg = Func.BTRCALLID(CType(Lock_Bias + 44, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetByPercentage = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Int16, ByVal Lock_Bias As RecordLocks) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 268
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        Translate.Cmmn_WriteInt16(intPtr1, 0, Percentage)
        lErg = Func.BTRCALL(CType(Lock_Bias + 44, Int16), pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            DBtoStruct(intPtr1, DataLen)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrGetByPercentage = lErg
    End Function
#End Region

#Region " BTRFindPercentage"
    ''' <summary>
    ''' Hands the key buffer to VartoKB, sends operation 45 with a 4-byte data buffer, and on status
    ''' 0 writes the Int16 found at offset 0 into the ByRef Percentage. On any other status,
    ''' Percentage keeps the caller's value.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16, ByVal ClientId() As Byte) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 4
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALLID(45, pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16), ClientId)
        If lErg = 0 Then
            Percentage = Translate.Cmmn_ReadInt16(intPtr1, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrFindPercentage = lErg
    End Function
    ''' <summary>
    ''' The same through BTRCALL.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Int16) As Int16
        Dim lErg As Int16
        Dim DataLen As Int16 = 4
        Dim intPtr1 As IntPtr
        intPtr1 = Runtime.InteropServices.Marshal.AllocHGlobal(DataLen)
        Dim apKeyBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(pbKBL)
        VartoKB(apKeyBuffer, CType(Key_nr, Int16))
        lErg = Func.BTRCALL(45, pvPB, intPtr1, DataLen, apKeyBuffer, pbKBL, CType(Key_nr, Int16))
        If lErg = 0 Then
            Percentage = Translate.Cmmn_ReadInt16(intPtr1, 0)
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(apKeyBuffer)
        Runtime.InteropServices.Marshal.FreeHGlobal(intPtr1)
        btrFindPercentage = lErg
    End Function

#End Region
#End Region

End Class

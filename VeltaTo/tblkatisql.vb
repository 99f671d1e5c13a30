' Reads and writes one fixed 251-byte record type through numbered engine operations sent with
' BTRCALL, or with BTRCALLID when a client id is given, and exposes that record as bindable
' properties. Each read allocates an unmanaged 251-byte data buffer and a 255-byte key buffer and
' passes them with the shared 128-byte position block pvPB. On status 0 it runs DBtoStruct to
' unpack the data into Fields and, for most keyed reads, KBtoVar to copy the key buffer into Keys.
' Inserts and updates go the other way: StructtoDB packs Fields into the data buffer before the
' call. Numbers are stored as packed decimals, two digits per byte with a sign nibble last, and
' text as fixed-width one-byte characters. The btr methods return the engine's status code as they
' receive it.
Imports lybtrcom.Func
Imports lybtrcom.Translate
Imports lybtrcom.Globals

Partial Public Class tblkatisql
#Region "Klassendefinition"
    ''' <summary>
    ''' Position block of 128 bytes. The same array goes to every engine call on this file that
    ''' takes a position block, starting with btrOpen. Whatever the engine leaves in it therefore
    ''' carries from one call to the next on this instance, so it must stay the same array for as
    ''' long as the file is in use.
    ''' </summary>
    Private pvPB(0 To 128 - 1) As Byte
    ''' <summary>
    ''' Key buffer length used throughout. Every key buffer is allocated with these 255 bytes, and
    ''' the same value is passed to the engine as the key buffer's length.
    ''' </summary>
    Private pbKBL As Short = 255
    Private pvPtr As System.IntPtr
    Private pvStBld As New System.Text.StringBuilder
    Private pvPtr2 As System.IntPtr
    Private pvGC As System.Runtime.InteropServices.GCHandle
    Private pvaBt(49) As Byte
    Private pva16(0) As UInt16
    Private pva32(0) As UInt32
    Private pva64(0) As UInt64
    Private pvaSng(0) As Single
    Private pvaDbl(0) As Double
    ''' <summary>
    ''' Full path of the data file, used only by btrOpen. The constructors that take a directory
    ''' keep only this default's file name and place it under that directory, while the DataPath
    ''' property replaces the whole path.
    ''' </summary>
    Private pvDataPath As String = _
    "k:\testkasseuser\psql\katisql.mkd"
    ''' <summary>
    ''' Directory text exchanged with the engine: btrSetDirectory sends it, and a successful
    ''' btrGetDirectory overwrites it.
    ''' </summary>
    Private pvDirectory As String = String.Empty
    ''' <summary>
    ''' Owner name sent by btrOpen. Empty or whitespace-only means that no owner buffer is passed at
    ''' all.
    ''' </summary>
    Private pvOwnerName As String = String.Empty
    ''' <summary>
    ''' Key segment values for both indexes. The Keys property hands out this same object, not a
    ''' copy.
    ''' </summary>
    Private pvKeys As New KeysStruct
    ''' <summary>
    ''' Key numbers passed to the engine as the key-number argument. The index number equals the
    ''' enum value.
    ''' </summary>
    Public Enum KeyName
        Index1 = 1
        Index0 = 0
        ''' <summary>
        ''' Negative key number. btrInsert, btrUpdate and btrInsertExtended test Key_nr &gt;= 0, so
        ''' with this value the returned key buffer is never copied into Keys.
        ''' </summary>
        NoCurrencyChange = -1
    End Enum
    ''' <summary>
    ''' Values passed as the key-number argument of operation 0 in btrOpen. Normal is 0 and every
    ''' other mode is negative.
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
    ''' Lock biases are added to the operation code rather than passed on their own. btrGetEqual
    ''' with Single_Wait_Record_Lock sends 100 + 5 = 105, and btrStepNext with
    ''' Multiple_No_Wait_Record_Lock sends 400 + 24 = 424. NoRecordLock leaves the code unchanged.
    ''' </summary>
    Public Enum RecordLocks
        NoRecordLock = 0
        Single_Wait_Record_Lock = 100
        Single_No_Wait_Record_Lock = 200
        Multiple_Wait_Record_Lock = 300
        Multiple_No_Wait_Record_Lock = 400
    End Enum
    ''' <summary>
    ''' Passed as the key-number argument of operation 27 in btrUnlock.
    ''' </summary>
    Public Enum Unlock
        SingleRecordLock = 0
        OneRecordFromMultipleRecordLock = -1
        AllMultipleRecordLocks = -2
    End Enum
    ''' <summary>
    ''' Only DBtoStruct reads this flag. When it is True, text columns are trimmed as they are read.
    ''' StructtoDB pads back to the column width either way, so a value that only lost trailing
    ''' blanks is written back as the same bytes.
    ''' </summary>
    Private pvTrimStrings As Boolean = False
    ''' <summary>
    ''' Byte image of one record. Sequential layout with Pack 1 and Ansi characters stores each Char
    ''' of a by-value array in one byte, so the column widths plus the one-byte null flags add up to
    ''' exactly 251. The last column has 20 bytes and starts at offset 231. The number in each z_
    ''' flag's name is that flag's byte offset: z_029 follows the columns of 2, 9, 3, 2, 9, 1 and 3
    ''' bytes, which sum to 29.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout( _
    System.Runtime.InteropServices.LayoutKind.Sequential, _
    Pack:=1, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, _
    Size:=251)> _
    Private Structure FieldsClass_priv
        ''' <summary>
        ''' The first seven columns, at offsets 0 to 28, have no null-flag byte. From offset 29 on,
        ''' each column is preceded by one.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend ShortCodeChars() As Char 'tibdkurz, size 2
        ''' <summary>
        ''' Packed decimal column. Its array is sized in initi, and StructtoDB writes every one of
        ''' its bytes by index.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend TinrPacked() As Byte 'titinr, size 9
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend PosPacked() As Byte 'tipos, size 3
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend AltShortCodeChars() As Char 'tiabdkurz, size 2
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> Friend AltTinrPacked() As Byte 'tiatinr, size 9
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PrintedPacked() As Byte 'tibongedruckt, size 1
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend AltPosPacked() As Byte 'tiapos, size 3
        ''' <summary>
        ''' StructtoDB sets each of these flags to 0 before it fills the column that follows.
        ''' DBtoStruct never reads them.
        ''' </summary>
        Friend z_029_tibd_nullable As Byte ' NullFlag for: tibd
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DescriptionChars() As Char 'tibd, size 2
        Friend z_032_tibd2_nullable As Byte ' NullFlag for: tibd2
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Description2Chars() As Char 'tibd2, size 2
        Friend z_035_tireart_nullable As Byte ' NullFlag for: tireart
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend ArticleTypeChars() As Char 'tireart, size 6
        Friend z_042_tiarnr_nullable As Byte ' NullFlag for: tiarnr
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend ArticleNumberPacked() As Byte 'tiarnr, size 7
        Friend z_050_tiean_nullable As Byte ' NullFlag for: tiean
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> Friend EanPacked() As Byte 'tiean, size 7
        Friend z_058_tibeilhauptartikel_nullable As Byte ' NullFlag for: tibeilhauptartikel
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend MainArticleAttachPacked() As Byte 'tibeilhauptartikel, size 3
        Friend z_062_tiposhauptartikel_nullable As Byte ' NullFlag for: tiposhauptartikel
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend MainArticlePosPacked() As Byte 'tiposhauptartikel, size 4
        Friend z_067_tifilenamegrafbeil_nullable As Byte ' NullFlag for: tifilenamegrafbeil
        ''' <summary>
        ''' Widest text column, at 50 bytes. StructtoDB pads it with PadRight(50), which only
        ''' lengthens a string and never shortens it.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend GraphicFileChars() As Char 'tifilenamegrafbeil, size 50
        Friend z_118_timenge_nullable As Byte ' NullFlag for: timenge
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend QuantityPacked() As Byte 'timenge, size 4
        Friend z_123_tipreis_nullable As Byte ' NullFlag for: tipreis
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend PricePacked() As Byte 'tipreis, size 4
        Friend z_128_tipreis1_nullable As Byte ' NullFlag for: tipreis1
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Price1Packed() As Byte 'tipreis1, size 4
        Friend z_133_tiprebene_nullable As Byte ' NullFlag for: tiprebene
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceLevelPacked() As Byte 'tiprebene, size 1
        Friend z_135_tipraend_nullable As Byte ' NullFlag for: tipraend
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceChangeChars() As Char 'tipraend, size 1
        Friend z_137_tiarbez_nullable As Byte ' NullFlag for: tiarbez
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend ArticleDescChars() As Char 'tiarbez, size 20
        Friend z_158_timee_nullable As Byte ' NullFlag for: timee
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=10)> Friend UnitChars() As Char 'timee, size 10
        Friend z_169_tibonkz_nullable As Byte ' NullFlag for: tibonkz
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend BonCodeChars() As Char 'tibonkz, size 4
        Friend z_174_tibonsort_nullable As Byte ' NullFlag for: tibonsort
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend BonSortPacked() As Byte 'tibonsort, size 2
        Friend z_177_tisplittom_nullable As Byte ' NullFlag for: tisplittom
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend SplitPacked() As Byte 'tisplittom, size 1
        Friend z_179_tirechnungsteiler_nullable As Byte ' NullFlag for: tirechnungsteiler
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend InvoiceDivPacked() As Byte 'tirechnungsteiler, size 3
        Friend z_183_tineutral_nullable As Byte ' NullFlag for: tineutral
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend NeutralPacked() As Byte 'tineutral, size 1
        Friend z_185_tineutral2_nullable As Byte ' NullFlag for: tineutral2
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend Neutral2Packed() As Byte 'tineutral2, size 1
        Friend z_187_tikredit_nullable As Byte ' NullFlag for: tikredit
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend CreditChars() As Char 'tikredit, size 1
        Friend z_189_titrans_nullable As Byte ' NullFlag for: titrans
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend TransChars() As Char 'titrans, size 1
        Friend z_191_tidatumzeile_nullable As Byte ' NullFlag for: tidatumzeile
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LineDatePacked() As Byte 'tidatumzeile, size 4
        Friend z_196_tiuhrz_nullable As Byte ' NullFlag for: tiuhrz
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend LineTimePacked() As Byte 'tiuhrz, size 3
        Friend z_200_tipreisnachbon_nullable As Byte ' NullFlag for: tipreisnachbon
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceAfterBonPacked() As Byte 'tipreisnachbon, size 1
        Friend z_202_tipreis0rech_nullable As Byte ' NullFlag for: tipreis0rech
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend ZeroPricePacked() As Byte 'tipreis0rech, size 1
        Friend z_204_titara_nullable As Byte ' NullFlag for: titara
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend TarePacked() As Byte 'titara, size 3
        Friend z_208_tigramm_nullable As Byte ' NullFlag for: tigramm
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend GramPacked() As Byte 'tigramm, size 3
        Friend z_212_tirabattarprozent_nullable As Byte ' NullFlag for: tirabattarprozent
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend DiscountPacked() As Byte 'tirabattarprozent, size 3
        Friend z_216_tiwgnr_nullable As Byte ' NullFlag for: tiwgnr
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend GoodsGroupPacked() As Byte 'tiwgnr, size 2
        Friend z_219_timwpr_nullable As Byte ' NullFlag for: timwpr
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend VatRatePacked() As Byte 'timwpr, size 3
        Friend z_223_timwkz_nullable As Byte ' NullFlag for: timwkz
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend VatCodePacked() As Byte 'timwkz, size 2
        Friend z_226_timwebene_nullable As Byte ' NullFlag for: timwebene
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend VatLevelPacked() As Byte 'timwebene, size 1
        Friend z_228_tipauvorh_nullable As Byte ' NullFlag for: tipauvorh
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend PackagingPacked() As Byte 'tipauvorh, size 1
        Friend z_230_tiarbez_2_nullable As Byte ' NullFlag for: tiarbez_2
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Friend ArticleDesc2Chars() As Char 'tiarbez_2, size 20

        ''' <summary>
        ''' Sizes each packed byte array to its column width, with the upper bound one less than the
        ''' width, because a structure cannot declare a parameterless constructor to do this. Each
        ''' tblkatisql constructor calls it. The Char arrays are left alone: StructtoDB assigns them
        ''' from PadRight before each write, and DBtoStruct replaces the whole structure on each
        ''' read.
        ''' </summary>
        Friend Sub initi()
            'Ersetzt sub _new() !!!
            ReDim Me.TinrPacked(8) 'dimany: 'titinr'
            ' Bound 2 gives the 3 bytes of tipos, matching SizeConst 3. Every ReDim here follows
            ' the same rule of width minus one.
            ReDim Me.PosPacked(2) 'dimany: 'tipos'
            ReDim Me.AltTinrPacked(8) 'dimany: 'tiatinr'
            ReDim Me.PrintedPacked(0) 'dimany: 'tibongedruckt'
            ReDim Me.AltPosPacked(2) 'dimany: 'tiapos'
            ReDim Me.ArticleNumberPacked(6) 'dimany: 'tiarnr'
            ReDim Me.EanPacked(6) 'dimany: 'tiean'
            ReDim Me.MainArticleAttachPacked(2) 'dimany: 'tibeilhauptartikel'
            ReDim Me.MainArticlePosPacked(3) 'dimany: 'tiposhauptartikel'
            ReDim Me.QuantityPacked(3) 'dimany: 'timenge'
            ReDim Me.PricePacked(3) 'dimany: 'tipreis'
            ReDim Me.Price1Packed(3) 'dimany: 'tipreis1'
            ReDim Me.PriceLevelPacked(0) 'dimany: 'tiprebene'
            ReDim Me.BonSortPacked(1) 'dimany: 'tibonsort'
            ReDim Me.SplitPacked(0) 'dimany: 'tisplittom'
            ReDim Me.InvoiceDivPacked(2) 'dimany: 'tirechnungsteiler'
            ReDim Me.NeutralPacked(0) 'dimany: 'tineutral'
            ReDim Me.Neutral2Packed(0) 'dimany: 'tineutral2'
            ReDim Me.LineDatePacked(3) 'dimany: 'tidatumzeile'
            ReDim Me.LineTimePacked(2) 'dimany: 'tiuhrz'
            ReDim Me.PriceAfterBonPacked(0) 'dimany: 'tipreisnachbon'
            ReDim Me.ZeroPricePacked(0) 'dimany: 'tipreis0rech'
            ReDim Me.TarePacked(2) 'dimany: 'titara'
            ReDim Me.GramPacked(2) 'dimany: 'tigramm'
            ReDim Me.DiscountPacked(2) 'dimany: 'tirabattarprozent'
            ReDim Me.GoodsGroupPacked(1) 'dimany: 'tiwgnr'
            ReDim Me.VatRatePacked(2) 'dimany: 'timwpr'
            ReDim Me.VatCodePacked(1) 'dimany: 'timwkz'
            ReDim Me.VatLevelPacked(0) 'dimany: 'timwebene'
            ReDim Me.PackagingPacked(0) 'dimany: 'tipauvorh'

        End Sub
    End Structure
    ''' <summary>
    ''' Bindable copy of the record. DBtoStruct writes every column into these properties after a
    ''' read, and StructtoDB reads them all for a write. Decimal columns hold the unpacked number
    ''' with its decimal point already placed, and text columns hold the characters as read.
    ''' </summary>
    Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged
        Private fldtibdkurz_priv As String = String.Empty
        ''' <summary>
        ''' Each setter raises PropertyChanged only when the value differs. VB string comparison
        ''' treats Nothing like an empty string, so assigning Nothing over an empty value changes
        ''' nothing and raises no event. StructtoDB calls PadRight on every string column, so none
        ''' of them may hold Nothing when a record is written.
        ''' </summary>
        Public Property ShortDescription() As String
            Get
                Return Me.fldtibdkurz_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtibdkurz_priv <> value Then
                    Me.fldtibdkurz_priv = value
                    Me.OnPropertyChanged("ShortDescription")
                End If
            End Set
        End Property
        Private fldtitinr_priv As Decimal = 0
        ''' <summary>
        ''' Read from 9 packed bytes with two decimals. Written back with at most 17 digits, 15 of
        ''' them before the decimals.
        ''' </summary>
        Public Property fldtitinr() As Decimal
            Get
                Return Me.fldtitinr_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtitinr_priv <> value Then
                    Me.fldtitinr_priv = value
                    Me.OnPropertyChanged("fldtitinr")
                End If
            End Set
        End Property
        Private fldtipos_priv As Decimal = 0
        ''' <summary>
        ''' Read from 3 packed bytes as an integer. Written back with at most 5 digits, so up to
        ''' 99999 in either sign.
        ''' </summary>
        Public Property fldtipos() As Decimal
            Get
                Return Me.fldtipos_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtipos_priv <> value Then
                    Me.fldtipos_priv = value
                    Me.OnPropertyChanged("fldtipos")
                End If
            End Set
        End Property
        Private fldtiabdkurz_priv As String = String.Empty
        Public Property AltShortDescription() As String
            Get
                Return Me.fldtiabdkurz_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtiabdkurz_priv <> value Then
                    Me.fldtiabdkurz_priv = value
                    Me.OnPropertyChanged("AltShortDescription")
                End If
            End Set
        End Property
        Private fldtiatinr_priv As Decimal = 0
        ''' <summary>
        ''' Same 9-byte layout as fldtitinr: two decimals and up to 15 digits before them.
        ''' </summary>
        Public Property fldtiatinr() As Decimal
            Get
                Return Me.fldtiatinr_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtiatinr_priv <> value Then
                    Me.fldtiatinr_priv = value
                    Me.OnPropertyChanged("fldtiatinr")
                End If
            End Set
        End Property
        Private fldtibongedruckt_priv As Decimal = 0
        ''' <summary>
        ''' One packed byte holds a single digit and the sign, so only whole numbers from -9 to 9
        ''' survive a write and a read.
        ''' </summary>
        Public Property fldtibongedruckt() As Decimal
            Get
                Return Me.fldtibongedruckt_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtibongedruckt_priv <> value Then
                    Me.fldtibongedruckt_priv = value
                    Me.OnPropertyChanged("fldtibongedruckt")
                End If
            End Set
        End Property
        Private fldtiapos_priv As Decimal = 0
        ''' <summary>
        ''' Three packed bytes, as for fldtipos: whole numbers up to 99999 in either sign.
        ''' </summary>
        Public Property fldtiapos() As Decimal
            Get
                Return Me.fldtiapos_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtiapos_priv <> value Then
                    Me.fldtiapos_priv = value
                    Me.OnPropertyChanged("fldtiapos")
                End If
            End Set
        End Property
        Private fldtibd_priv As String = String.Empty
        ''' <summary>
        ''' Two characters in the record. The value is read as it is or trimmed, and written padded
        ''' to 2.
        ''' </summary>
        Public Property fldtibd() As String
            Get
                Return Me.fldtibd_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtibd_priv <> value Then
                    Me.fldtibd_priv = value
                    Me.OnPropertyChanged("fldtibd")
                End If
            End Set
        End Property
        Private fldtibd2_priv As String = String.Empty
        ''' <summary>
        ''' Two characters, handled like fldtibd.
        ''' </summary>
        Public Property fldtibd2() As String
            Get
                Return Me.fldtibd2_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtibd2_priv <> value Then
                    Me.fldtibd2_priv = value
                    Me.OnPropertyChanged("fldtibd2")
                End If
            End Set
        End Property
        Private fldtireart_priv As String = String.Empty
        ''' <summary>
        ''' Six characters in the record, written with PadRight(6).
        ''' </summary>
        Public Property fldtireart() As String
            Get
                Return Me.fldtireart_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtireart_priv <> value Then
                    Me.fldtireart_priv = value
                    Me.OnPropertyChanged("fldtireart")
                End If
            End Set
        End Property
        Private fldtiarnr_priv As Decimal = 0
        ''' <summary>
        ''' Seven packed bytes hold a whole number of up to 13 digits. StructtoDB formats it with
        ''' F0, so any fraction is rounded away on write.
        ''' </summary>
        Public Property fldtiarnr() As Decimal
            Get
                Return Me.fldtiarnr_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtiarnr_priv <> value Then
                    Me.fldtiarnr_priv = value
                    Me.OnPropertyChanged("fldtiarnr")
                End If
            End Set
        End Property
        Private fldtiean_priv As Decimal = 0
        ''' <summary>
        ''' Seven packed bytes, a whole number of up to 13 digits, handled like fldtiarnr.
        ''' </summary>
        Public Property fldtiean() As Decimal
            Get
                Return Me.fldtiean_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtiean_priv <> value Then
                    Me.fldtiean_priv = value
                    Me.OnPropertyChanged("fldtiean")
                End If
            End Set
        End Property
        Private fldtibeilhauptartikel_priv As Decimal = 0
        ''' <summary>
        ''' Three packed bytes: a whole number of up to 5 digits.
        ''' </summary>
        Public Property fldtibeilhauptartikel() As Decimal
            Get
                Return Me.fldtibeilhauptartikel_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtibeilhauptartikel_priv <> value Then
                    Me.fldtibeilhauptartikel_priv = value
                    Me.OnPropertyChanged("fldtibeilhauptartikel")
                End If
            End Set
        End Property
        Private fldtiposhauptartikel_priv As Decimal = 0
        ''' <summary>
        ''' Four packed bytes: a whole number of up to 7 digits.
        ''' </summary>
        Public Property fldtiposhauptartikel() As Decimal
            Get
                Return Me.fldtiposhauptartikel_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtiposhauptartikel_priv <> value Then
                    Me.fldtiposhauptartikel_priv = value
                    Me.OnPropertyChanged("fldtiposhauptartikel")
                End If
            End Set
        End Property
        Private fldtifilenamegrafbeil_priv As String = String.Empty
        ''' <summary>
        ''' Fifty characters in the record, written with PadRight(50).
        ''' </summary>
        Public Property fldtifilenamegrafbeil() As String
            Get
                Return Me.fldtifilenamegrafbeil_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtifilenamegrafbeil_priv <> value Then
                    Me.fldtifilenamegrafbeil_priv = value
                    Me.OnPropertyChanged("fldtifilenamegrafbeil")
                End If
            End Set
        End Property
        Private fldtimenge_priv As Decimal = 0
        ''' <summary>
        ''' Three decimals. Written back with at most 7 digits, so up to 9999.999.
        ''' </summary>
        Public Property fldtimenge() As Decimal
            Get
                Return Me.fldtimenge_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtimenge_priv <> value Then
                    Me.fldtimenge_priv = value
                    Me.OnPropertyChanged("fldtimenge")
                End If
            End Set
        End Property
        Private fldtipreis_priv As Decimal = 0
        ''' <summary>
        ''' Two decimals. Written back with at most 7 digits, so up to 99999.99.
        ''' </summary>
        Public Property fldtipreis() As Decimal
            Get
                Return Me.fldtipreis_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtipreis_priv <> value Then
                    Me.fldtipreis_priv = value
                    Me.OnPropertyChanged("fldtipreis")
                End If
            End Set
        End Property
        Private fldtipreis1_priv As Decimal = 0
        ''' <summary>
        ''' Same layout and limit as fldtipreis: two decimals, at most 99999.99.
        ''' </summary>
        Public Property fldtipreis1() As Decimal
            Get
                Return Me.fldtipreis1_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtipreis1_priv <> value Then
                    Me.fldtipreis1_priv = value
                    Me.OnPropertyChanged("fldtipreis1")
                End If
            End Set
        End Property
        Private fldtiprebene_priv As Decimal = 0
        ''' <summary>
        ''' One packed byte: a single digit from -9 to 9.
        ''' </summary>
        Public Property fldtiprebene() As Decimal
            Get
                Return Me.fldtiprebene_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtiprebene_priv <> value Then
                    Me.fldtiprebene_priv = value
                    Me.OnPropertyChanged("fldtiprebene")
                End If
            End Set
        End Property
        Private fldtipraend_priv As String = String.Empty
        ''' <summary>
        ''' One character. An empty string is written as one blank by PadRight(1).
        ''' </summary>
        Public Property fldtipraend() As String
            Get
                Return Me.fldtipraend_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtipraend_priv <> value Then
                    Me.fldtipraend_priv = value
                    Me.OnPropertyChanged("fldtipraend")
                End If
            End Set
        End Property
        Private fldtiarbez_priv As String = String.Empty
        ''' <summary>
        ''' Twenty characters, written with PadRight(20).
        ''' </summary>
        Public Property fldtiarbez() As String
            Get
                Return Me.fldtiarbez_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtiarbez_priv <> value Then
                    Me.fldtiarbez_priv = value
                    Me.OnPropertyChanged("fldtiarbez")
                End If
            End Set
        End Property
        Private fldtimee_priv As String = String.Empty
        ''' <summary>
        ''' Ten characters, written with PadRight(10).
        ''' </summary>
        Public Property fldtimee() As String
            Get
                Return Me.fldtimee_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtimee_priv <> value Then
                    Me.fldtimee_priv = value
                    Me.OnPropertyChanged("fldtimee")
                End If
            End Set
        End Property
        Private fldtibonkz_priv As String = String.Empty
        ''' <summary>
        ''' Four characters, written with PadRight(4).
        ''' </summary>
        Public Property fldtibonkz() As String
            Get
                Return Me.fldtibonkz_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtibonkz_priv <> value Then
                    Me.fldtibonkz_priv = value
                    Me.OnPropertyChanged("fldtibonkz")
                End If
            End Set
        End Property
        Private fldtibonsort_priv As Decimal = 0
        ''' <summary>
        ''' Two packed bytes: up to 999.
        ''' </summary>
        Public Property fldtibonsort() As Decimal
            Get
                Return Me.fldtibonsort_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtibonsort_priv <> value Then
                    Me.fldtibonsort_priv = value
                    Me.OnPropertyChanged("fldtibonsort")
                End If
            End Set
        End Property
        Private fldtisplittom_priv As Decimal = 0
        ''' <summary>
        ''' One packed byte: a single digit from -9 to 9.
        ''' </summary>
        Public Property fldtisplittom() As Decimal
            Get
                Return Me.fldtisplittom_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtisplittom_priv <> value Then
                    Me.fldtisplittom_priv = value
                    Me.OnPropertyChanged("fldtisplittom")
                End If
            End Set
        End Property
        Private fldtirechnungsteiler_priv As Decimal = 0
        ''' <summary>
        ''' Three packed bytes: a whole number of up to 5 digits.
        ''' </summary>
        Public Property fldtirechnungsteiler() As Decimal
            Get
                Return Me.fldtirechnungsteiler_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtirechnungsteiler_priv <> value Then
                    Me.fldtirechnungsteiler_priv = value
                    Me.OnPropertyChanged("fldtirechnungsteiler")
                End If
            End Set
        End Property
        Private fldtineutral_priv As Decimal = 0
        ''' <summary>
        ''' One packed byte: a single digit from -9 to 9.
        ''' </summary>
        Public Property fldtineutral() As Decimal
            Get
                Return Me.fldtineutral_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtineutral_priv <> value Then
                    Me.fldtineutral_priv = value
                    Me.OnPropertyChanged("fldtineutral")
                End If
            End Set
        End Property
        Private fldtineutral2_priv As Decimal = 0
        ''' <summary>
        ''' One packed byte, as for fldtineutral.
        ''' </summary>
        Public Property fldtineutral2() As Decimal
            Get
                Return Me.fldtineutral2_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtineutral2_priv <> value Then
                    Me.fldtineutral2_priv = value
                    Me.OnPropertyChanged("fldtineutral2")
                End If
            End Set
        End Property
        Private fldtikredit_priv As String = String.Empty
        ''' <summary>
        ''' One character. An empty string is written as one blank.
        ''' </summary>
        Public Property fldtikredit() As String
            Get
                Return Me.fldtikredit_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtikredit_priv <> value Then
                    Me.fldtikredit_priv = value
                    Me.OnPropertyChanged("fldtikredit")
                End If
            End Set
        End Property
        Private fldtitrans_priv As String = String.Empty
        ''' <summary>
        ''' One character, handled like fldtikredit.
        ''' </summary>
        Public Property fldtitrans() As String
            Get
                Return Me.fldtitrans_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtitrans_priv <> value Then
                    Me.fldtitrans_priv = value
                    Me.OnPropertyChanged("fldtitrans")
                End If
            End Set
        End Property
        Private fldtidatumzeile_priv As Decimal = 0
        ''' <summary>
        ''' Four packed bytes read and written as a plain whole number of up to 7 digits. No
        ''' separator or other structure is applied to it.
        ''' </summary>
        Public Property fldtidatumzeile() As Decimal
            Get
                Return Me.fldtidatumzeile_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtidatumzeile_priv <> value Then
                    Me.fldtidatumzeile_priv = value
                    Me.OnPropertyChanged("fldtidatumzeile")
                End If
            End Set
        End Property
        Private fldtiuhrz_priv As Decimal = 0
        ''' <summary>
        ''' Backed by fldtiuhrz_priv, but the event carries the name LineTime. Three packed bytes
        ''' hold a whole number of up to 5 digits.
        ''' </summary>
        Public Property LineTime() As Decimal
            Get
                Return Me.fldtiuhrz_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtiuhrz_priv <> value Then
                    Me.fldtiuhrz_priv = value
                    Me.OnPropertyChanged("LineTime")
                End If
            End Set
        End Property
        Private fldtipreisnachbon_priv As Decimal = 0
        ''' <summary>
        ''' One packed byte: a single digit from -9 to 9.
        ''' </summary>
        Public Property fldtipreisnachbon() As Decimal
            Get
                Return Me.fldtipreisnachbon_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtipreisnachbon_priv <> value Then
                    Me.fldtipreisnachbon_priv = value
                    Me.OnPropertyChanged("fldtipreisnachbon")
                End If
            End Set
        End Property
        Private fldtipreis0rech_priv As Decimal = 0
        ''' <summary>
        ''' One packed byte: a single digit from -9 to 9.
        ''' </summary>
        Public Property fldtipreis0rech() As Decimal
            Get
                Return Me.fldtipreis0rech_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtipreis0rech_priv <> value Then
                    Me.fldtipreis0rech_priv = value
                    Me.OnPropertyChanged("fldtipreis0rech")
                End If
            End Set
        End Property
        Private fldtitara_priv As Decimal = 0
        ''' <summary>
        ''' Three packed bytes: a whole number of up to 5 digits, with any fraction rounded away on
        ''' write.
        ''' </summary>
        Public Property fldtitara() As Decimal
            Get
                Return Me.fldtitara_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtitara_priv <> value Then
                    Me.fldtitara_priv = value
                    Me.OnPropertyChanged("fldtitara")
                End If
            End Set
        End Property
        Private fldtigramm_priv As Decimal = 0
        ''' <summary>
        ''' Three packed bytes, handled like fldtitara.
        ''' </summary>
        Public Property fldtigramm() As Decimal
            Get
                Return Me.fldtigramm_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtigramm_priv <> value Then
                    Me.fldtigramm_priv = value
                    Me.OnPropertyChanged("fldtigramm")
                End If
            End Set
        End Property
        Private fldtirabattarprozent_priv As Decimal = 0
        ''' <summary>
        ''' Two decimals in 3 bytes. Written back with at most 5 digits, so up to 999.99.
        ''' </summary>
        Public Property fldtirabattarprozent() As Decimal
            Get
                Return Me.fldtirabattarprozent_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtirabattarprozent_priv <> value Then
                    Me.fldtirabattarprozent_priv = value
                    Me.OnPropertyChanged("fldtirabattarprozent")
                End If
            End Set
        End Property
        Private fldtiwgnr_priv As Decimal = 0
        ''' <summary>
        ''' Two packed bytes: up to 999.
        ''' </summary>
        Public Property GoodsGroupNumber() As Decimal
            Get
                Return Me.fldtiwgnr_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtiwgnr_priv <> value Then
                    Me.fldtiwgnr_priv = value
                    Me.OnPropertyChanged("GoodsGroupNumber")
                End If
            End Set
        End Property
        Private fldtimwpr_priv As Decimal = 0
        ''' <summary>
        ''' Two decimals in 3 bytes, up to 999.99, as for the discount.
        ''' </summary>
        Public Property VatRate() As Decimal
            Get
                Return Me.fldtimwpr_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtimwpr_priv <> value Then
                    Me.fldtimwpr_priv = value
                    Me.OnPropertyChanged("VatRate")
                End If
            End Set
        End Property
        Private fldtimwkz_priv As Decimal = 0
        ''' <summary>
        ''' Two packed bytes: 0 to 999 in either sign, as for GoodsGroupNumber.
        ''' </summary>
        Public Property VatCode() As Decimal
            Get
                Return Me.fldtimwkz_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtimwkz_priv <> value Then
                    Me.fldtimwkz_priv = value
                    Me.OnPropertyChanged("VatCode")
                End If
            End Set
        End Property
        Private fldtimwebene_priv As Decimal = 0
        ''' <summary>
        ''' One packed byte: a single digit from -9 to 9.
        ''' </summary>
        Public Property fldtimwebene() As Decimal
            Get
                Return Me.fldtimwebene_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtimwebene_priv <> value Then
                    Me.fldtimwebene_priv = value
                    Me.OnPropertyChanged("fldtimwebene")
                End If
            End Set
        End Property
        Private fldtipauvorh_priv As Decimal = 0
        ''' <summary>
        ''' One packed byte: a single digit from -9 to 9.
        ''' </summary>
        Public Property fldtipauvorh() As Decimal
            Get
                Return Me.fldtipauvorh_priv
            End Get
            Set(ByVal value As Decimal)
                If Me.fldtipauvorh_priv <> value Then
                    Me.fldtipauvorh_priv = value
                    Me.OnPropertyChanged("fldtipauvorh")
                End If
            End Set
        End Property
        Private fldtiarbez_2_priv As String = String.Empty
        ''' <summary>
        ''' Twenty characters, written with PadRight(20).
        ''' </summary>
        Public Property ArticleDescription2() As String
            Get
                Return Me.fldtiarbez_2_priv
            End Get
            Set(ByVal value As String)
                If Me.fldtiarbez_2_priv <> value Then
                    Me.fldtiarbez_2_priv = value
                    Me.OnPropertyChanged("ArticleDescription2")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raises the event with the name string it is given. Each setter passes its own property
        ''' name as a literal, so renaming a property means changing that literal as well. With no
        ''' handler attached, RaiseEvent does nothing.
        ''' </summary>
        Protected Friend Sub OnPropertyChanged(ByVal pPropName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(pPropName))
        End Sub

    End Class
    ''' <summary>
    ''' Holds the segment values of both indexes. Unlike FieldsClass, its setters raise no change
    ''' events. The segment properties share base names and types with record columns: key 0 with
    ''' tibdkurz, titinr and tipos, and key 1 with tiabdkurz, tiatinr, tibongedruckt and tiapos.
    ''' </summary>
    Public Class KeysStruct        'Selection-Keys
        Private idx01_key1_priv As New KeyOneSegments
        ''' <summary>
        ''' The setter swaps in another segment object, and every later read of idx01_key1 returns
        ''' that object.
        ''' </summary>
        Public Property idx01_key1() As KeyOneSegments
            Get
                Return Me.idx01_key1_priv
            End Get
            Set(ByVal value As KeyOneSegments)
                Me.idx01_key1_priv = value
            End Set
        End Property
        Private idx00_key0_priv As New KeyZeroSegments
        Public Property idx00_key0() As KeyZeroSegments
            Get
                Return Me.idx00_key0_priv
            End Get
            Set(ByVal value As KeyZeroSegments)
                Me.idx00_key0_priv = value
            End Set
        End Property
        ''' <summary>
        ''' The three segments of key 0. The sgm prefix number gives each segment's place within the
        ''' key, from 00 to 02.
        ''' </summary>
        Public Class KeyZeroSegments
            Private sgm00_tibdkurz_priv As String = String.Empty
            Public Property ShortDescription() As String
                Get
                    Return Me.sgm00_tibdkurz_priv
                End Get
                Set(ByVal value As String)
                    Me.sgm00_tibdkurz_priv = value
                End Set
            End Property
            Private sgm01_titinr_priv As Decimal = 0
            Public Property sgm01_titinr() As Decimal
                Get
                    Return Me.sgm01_titinr_priv
                End Get
                Set(ByVal value As Decimal)
                    Me.sgm01_titinr_priv = value
                End Set
            End Property
            Private sgm02_tipos_priv As Decimal = 0
            Public Property sgm02_tipos() As Decimal
                Get
                    Return Me.sgm02_tipos_priv
                End Get
                Set(ByVal value As Decimal)
                    Me.sgm02_tipos_priv = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' The four segments of key 1, from sgm00 to sgm03, with string and Decimal types matching
        ''' the record columns of the same base names.
        ''' </summary>
        Public Class KeyOneSegments
            Private sgm00_tiabdkurz_priv As String = String.Empty
            Public Property AltShortDescription() As String
                Get
                    Return Me.sgm00_tiabdkurz_priv
                End Get
                Set(ByVal value As String)
                    Me.sgm00_tiabdkurz_priv = value
                End Set
            End Property
            Private sgm01_tiatinr_priv As Decimal = 0
            Public Property sgm01_tiatinr() As Decimal
                Get
                    Return Me.sgm01_tiatinr_priv
                End Get
                Set(ByVal value As Decimal)
                    Me.sgm01_tiatinr_priv = value
                End Set
            End Property
            Private sgm02_tibongedruckt_priv As Decimal = 0
            Public Property sgm02_tibongedruckt() As Decimal
                Get
                    Return Me.sgm02_tibongedruckt_priv
                End Get
                Set(ByVal value As Decimal)
                    Me.sgm02_tibongedruckt_priv = value
                End Set
            End Property
            Private sgm03_tiapos_priv As Decimal = 0
            Public Property sgm03_tiapos() As Decimal
                Get
                    Return Me.sgm03_tiapos_priv
                End Get
                Set(ByVal value As Decimal)
                    Me.sgm03_tiapos_priv = value
                End Set
            End Property
        End Class
    End Class
    ''' <summary>
    ''' Returns the held KeysStruct itself. Assigning a new one replaces it for every later call on
    ''' this instance.
    ''' </summary>
    Public Property Keys() As KeysStruct
        Get
            Return Me.pvKeys
        End Get
        Set(ByVal value As KeysStruct)
            Me.pvKeys = value
        End Set
    End Property
    ''' <summary>
    ''' Checked only while a record is unpacked, so changing it affects the next read and not the
    ''' values already in Fields.
    ''' </summary>
    Public Property TrimStrings As Boolean
        Get
            Return Me.pvTrimStrings
        End Get
        Set(value As Boolean)
            Me.pvTrimStrings = value
        End Set
    End Property

    ''' <summary>
    ''' Hands over the FieldsClass object itself. DBtoStruct and StructtoDB work on whatever object
    ''' is held here when they run, so replacing it redirects later reads and writes. Handlers bound
    ''' to the old object see no further updates, and Nothing makes both methods fail.
    ''' </summary>
    Public Property Fields() As FieldsClass
        Get
            Return Me.pvFields
        End Get
        Set(ByVal value As FieldsClass)
            Me.pvFields = value
        End Set
    End Property
    Private pvFields As FieldsClass
    ''' <summary>
    ''' Working record image reused by every read and write. DBtoStruct overwrites it whole from the
    ''' unmanaged buffer, and StructtoDB refills its arrays before marshalling.
    ''' </summary>
    Private pvFieldsIntern As FieldsClass_priv
    ''' <summary>
    ''' Record array for btrInsertExtended, which sizes its buffer from this array's Length. It has
    ''' no default value, so it must be set before that call.
    ''' </summary>
    Public Property Fields_ext() As FieldsClass()
        Get
            Return Me.pvFieldsExtr
        End Get
        Set(ByVal value As FieldsClass())
            Me.pvFieldsExtr = value
        End Set
    End Property
    Private pvFieldsExtr As FieldsClass()
    ''' <summary>
    ''' Holds AmountInserted from the last btrInsertExtended.
    ''' </summary>
    Public ReadOnly Property ExtendedStatInfo() As StatExtended
        Get
            Return Me.pvStatExt
        End Get
    End Property
    Private pvStatExt As StatExtended
    ''' <summary>
    ''' Filled field by field by btrGetStat on success. A failed call leaves the figures from the
    ''' previous success.
    ''' </summary>
    Public ReadOnly Property StatInformation() As StatInfo
        Get
            Return Me.pvStatInfo
        End Get
    End Property
    Private pvStatInfo As StatInfo
#End Region

    ''' <summary>
    ''' Unpacks one record from unmanaged memory into pvFields. PtrToStructure first copies the
    ''' whole record into pvFieldsIntern, then each column is converted in record order, each one
    ''' raising PropertyChanged when its value changes.
    ''' </summary>
    Private Sub DBtoStruct(ByRef pPtr1 As IntPtr, ByVal pDBL As Short)
        ' pPtr1 must address at least 251 readable bytes. Every caller passes a buffer allocated
        ' with a length of 251.
        Me.pvFieldsIntern = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(pPtr1, GetType(FieldsClass_priv)), FieldsClass_priv)  ' len: 251
        Dim l3 As Integer 'Schleifenzähler bin_to_asc
        Dim l5 As Integer 'temp Byte bin_to_asc
        Dim l6 As Integer 'temp Byte Modulo
        Dim l7 As Integer 'temp Byte Division
        ' This local shadows the class field pvStBld, so the field keeps its value through this
        ' method. A new builder is created for each packed column.
        Dim pvStBld As System.Text.StringBuilder 'lokal für bin_to_asc
        'FROM DB
        'packed fields: each byte holds 2 digits, the low nibble of the last byte holds the sign (13 = negative)
        ' 1 tibdkurz, size 2
        If pvTrimStrings = True Then
            ' A text column's Char array becomes a String of the full column width. With
            ' TrimStrings on, leading and trailing white space is removed, so a 2-character column
            ' holding a letter and a blank comes back as the letter alone.
            pvFields.ShortDescription = CType(Me.pvFieldsIntern.ShortCodeChars, String).Trim
        Else
            pvFields.ShortDescription = CType(Me.pvFieldsIntern.ShortCodeChars, String)
        End If
        ' 2 titinr, size 9
        pvStBld = New System.Text.StringBuilder(9)
        ' Decoding starts with the last byte, whose high nibble is the final digit. Masking with
        ' &HF0 and dividing by 16 moves that nibble down. The / operator yields a Double, which is
        ' exact here because the masked value is a multiple of 16.
        l7 = ((Me.pvFieldsIntern.TinrPacked(8) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        ' Bytes 7 down to 0 are visited through index 9 - l3. Each one prepends its low nibble and
        ' then its high nibble, so the builder ends up with the digits in stored order, 17 of them
        ' for 9 bytes.
        For l3 = 2 To 9
            l5 = Me.pvFieldsIntern.TinrPacked(9 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 00 00 00 00 00 00 01 23 4C give the digits 00000000000001234, and the separator at
        ' position 15 makes 000000000000012.34, which parses as 12.34. The separator comes from
        ' the current culture, which is also what Decimal.Parse uses.
        pvFields.fldtitinr = Decimal.Parse(pvStBld.Insert(15, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        l6 = Me.pvFieldsIntern.TinrPacked(8) And &HF
        ' 13 is the negative sign nibble, and any other value leaves the number positive. A
        ' negative value is assigned twice, first positive and then negated, so bound handlers see
        ' two PropertyChanged events.
        If l6 = 13 Then
            pvFields.fldtitinr = Decimal.Negate(pvFields.fldtitinr)
        End If

        ' 3 tipos, size 3
        pvStBld = New System.Text.StringBuilder(3)
        ' Three bytes give 2 × 2 + 1 = 5 digits. The loop below reads bytes 1 and 0.
        l7 = ((Me.pvFieldsIntern.PosPacked(2) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 3
            l5 = Me.pvFieldsIntern.PosPacked(3 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' No separator is inserted because this column is a whole number. Bytes 00 04 2C give
        ' 00042, which parses as 42.
        pvFields.fldtipos = Decimal.Parse(pvStBld.ToString)
        ' The sign nibble comes from byte 2, which also held the last digit.
        l6 = Me.pvFieldsIntern.PosPacked(2) And &HF
        If l6 = 13 Then
            pvFields.fldtipos = Decimal.Negate(pvFields.fldtipos)
        End If

        ' 4 tiabdkurz, size 2
        If pvTrimStrings = True Then
            ' Text column, trimmed only when TrimStrings is on.
            pvFields.AltShortDescription = CType(Me.pvFieldsIntern.AltShortCodeChars, String).Trim
        Else
            pvFields.AltShortDescription = CType(Me.pvFieldsIntern.AltShortCodeChars, String)
        End If
        ' 5 tiatinr, size 9
        pvStBld = New System.Text.StringBuilder(9)
        ' Same 9-byte decode as titinr, applied to the second 9-byte column.
        l7 = ((Me.pvFieldsIntern.AltTinrPacked(8) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 9
            l5 = Me.pvFieldsIntern.AltTinrPacked(9 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 01 00 00 00 00 00 00 00 0C give 01000000000000000. The separator at 15 makes
        ' 010000000000000.00, which is 10000000000000.
        pvFields.fldtiatinr = Decimal.Parse(pvStBld.Insert(15, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        l6 = Me.pvFieldsIntern.AltTinrPacked(8) And &HF
        If l6 = 13 Then
            pvFields.fldtiatinr = Decimal.Negate(pvFields.fldtiatinr)
        End If

        ' 6 tibongedruckt, size 1
        pvStBld = New System.Text.StringBuilder(1)
        ' Single-byte column: only the high nibble of byte 0 is a digit.
        l7 = ((Me.pvFieldsIntern.PrintedPacked(0) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        ' The bounds 2 To 1 make an empty loop, so no other byte is read.
        For l3 = 2 To 1
            l5 = Me.pvFieldsIntern.PrintedPacked(1 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' A byte of 3C gives 3, and a byte of 5D gives 5 before the sign test below turns it into
        ' -5.
        pvFields.fldtibongedruckt = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.PrintedPacked(0) And &HF
        If l6 = 13 Then
            pvFields.fldtibongedruckt = Decimal.Negate(pvFields.fldtibongedruckt)
        End If

        ' 7 tiapos, size 3
        pvStBld = New System.Text.StringBuilder(3)
        ' Three-byte whole number, decoded like tipos.
        l7 = ((Me.pvFieldsIntern.AltPosPacked(2) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 3
            l5 = Me.pvFieldsIntern.AltPosPacked(3 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 12 34 5D give 12345, and the D nibble then makes it -12345.
        pvFields.fldtiapos = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.AltPosPacked(2) And &HF
        If l6 = 13 Then
            pvFields.fldtiapos = Decimal.Negate(pvFields.fldtiapos)
        End If

        ' 8 tibd, size 2
        If pvTrimStrings = True Then
            ' Two-character text column.
            pvFields.fldtibd = CType(Me.pvFieldsIntern.DescriptionChars, String).Trim
        Else
            pvFields.fldtibd = CType(Me.pvFieldsIntern.DescriptionChars, String)
        End If
        ' 9 tibd2, size 2
        If pvTrimStrings = True Then
            ' Two-character text column.
            pvFields.fldtibd2 = CType(Me.pvFieldsIntern.Description2Chars, String).Trim
        Else
            pvFields.fldtibd2 = CType(Me.pvFieldsIntern.Description2Chars, String)
        End If
        ' 10 tireart, size 6
        If pvTrimStrings = True Then
            ' Six-character text column.
            pvFields.fldtireart = CType(Me.pvFieldsIntern.ArticleTypeChars, String).Trim
        Else
            pvFields.fldtireart = CType(Me.pvFieldsIntern.ArticleTypeChars, String)
        End If
        ' 11 tiarnr, size 7
        pvStBld = New System.Text.StringBuilder(7)
        ' Seven bytes: byte 6 gives one digit and bytes 5 to 0 give two each, 13 digits in all.
        l7 = ((Me.pvFieldsIntern.ArticleNumberPacked(6) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 7
            l5 = Me.pvFieldsIntern.ArticleNumberPacked(7 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 00 00 00 00 12 34 5C give 0000000012345, which is 12345.
        pvFields.fldtiarnr = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.ArticleNumberPacked(6) And &HF
        If l6 = 13 Then
            pvFields.fldtiarnr = Decimal.Negate(pvFields.fldtiarnr)
        End If

        ' 12 tiean, size 7
        pvStBld = New System.Text.StringBuilder(7)
        ' Seven-byte whole number, decoded like tiarnr.
        l7 = ((Me.pvFieldsIntern.EanPacked(6) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 7
            l5 = Me.pvFieldsIntern.EanPacked(7 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 12 34 56 78 90 12 3C give 1234567890123. That is the full 13 digits, with nothing
        ' left for a 14th.
        pvFields.fldtiean = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.EanPacked(6) And &HF
        If l6 = 13 Then
            pvFields.fldtiean = Decimal.Negate(pvFields.fldtiean)
        End If

        ' 13 tibeilhauptartikel, size 3
        pvStBld = New System.Text.StringBuilder(3)
        ' Three-byte whole number.
        l7 = ((Me.pvFieldsIntern.MainArticleAttachPacked(2) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 3
            l5 = Me.pvFieldsIntern.MainArticleAttachPacked(3 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 00 00 7C give 00007, which is 7.
        pvFields.fldtibeilhauptartikel = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.MainArticleAttachPacked(2) And &HF
        If l6 = 13 Then
            pvFields.fldtibeilhauptartikel = Decimal.Negate(pvFields.fldtibeilhauptartikel)
        End If

        ' 14 tiposhauptartikel, size 4
        pvStBld = New System.Text.StringBuilder(4)
        ' Four bytes: the loop reads bytes 2 to 0, which with the last byte gives 7 digits.
        l7 = ((Me.pvFieldsIntern.MainArticlePosPacked(3) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 4
            l5 = Me.pvFieldsIntern.MainArticlePosPacked(4 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 00 00 10 0C give 0000100, which is 100.
        pvFields.fldtiposhauptartikel = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.MainArticlePosPacked(3) And &HF
        If l6 = 13 Then
            pvFields.fldtiposhauptartikel = Decimal.Negate(pvFields.fldtiposhauptartikel)
        End If

        ' 15 tifilenamegrafbeil, size 50
        If pvTrimStrings = True Then
            ' Fifty-character text column.
            pvFields.fldtifilenamegrafbeil = CType(Me.pvFieldsIntern.GraphicFileChars, String).Trim
        Else
            pvFields.fldtifilenamegrafbeil = CType(Me.pvFieldsIntern.GraphicFileChars, String)
        End If
        ' 16 timenge, size 4
        pvStBld = New System.Text.StringBuilder(4)
        ' Four-byte column with three decimals.
        l7 = ((Me.pvFieldsIntern.QuantityPacked(3) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 4
            l5 = Me.pvFieldsIntern.QuantityPacked(4 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' The separator goes at position 4 of the 7 digits. Bytes 00 01 25 0D give 0001250, then
        ' 0001.250. The D nibble below makes the result -1.250, and Decimal keeps all three
        ' decimals.
        pvFields.fldtimenge = Decimal.Parse(pvStBld.Insert(4, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        l6 = Me.pvFieldsIntern.QuantityPacked(3) And &HF
        If l6 = 13 Then
            pvFields.fldtimenge = Decimal.Negate(pvFields.fldtimenge)
        End If

        ' 17 tipreis, size 4
        pvStBld = New System.Text.StringBuilder(4)
        ' Four-byte column with two decimals.
        l7 = ((Me.pvFieldsIntern.PricePacked(3) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 4
            l5 = Me.pvFieldsIntern.PricePacked(4 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' The separator goes at position 5. Bytes 00 12 34 5C give 0012345, then 00123.45, which
        ' is 123.45.
        pvFields.fldtipreis = Decimal.Parse(pvStBld.Insert(5, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        l6 = Me.pvFieldsIntern.PricePacked(3) And &HF
        If l6 = 13 Then
            pvFields.fldtipreis = Decimal.Negate(pvFields.fldtipreis)
        End If

        ' 18 tipreis1, size 4
        pvStBld = New System.Text.StringBuilder(4)
        ' Same decode as tipreis.
        l7 = ((Me.pvFieldsIntern.Price1Packed(3) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 4
            l5 = Me.pvFieldsIntern.Price1Packed(4 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 99 99 99 9C give 9999999, then 99999.99, the largest value this column holds.
        pvFields.fldtipreis1 = Decimal.Parse(pvStBld.Insert(5, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        l6 = Me.pvFieldsIntern.Price1Packed(3) And &HF
        If l6 = 13 Then
            pvFields.fldtipreis1 = Decimal.Negate(pvFields.fldtipreis1)
        End If

        ' 19 tiprebene, size 1
        pvStBld = New System.Text.StringBuilder(1)
        ' Single-byte column: one digit from the high nibble.
        l7 = ((Me.pvFieldsIntern.PriceLevelPacked(0) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 1
            l5 = Me.pvFieldsIntern.PriceLevelPacked(1 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' A byte of 2C gives 2.
        pvFields.fldtiprebene = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.PriceLevelPacked(0) And &HF
        If l6 = 13 Then
            pvFields.fldtiprebene = Decimal.Negate(pvFields.fldtiprebene)
        End If

        ' 20 tipraend, size 1
        If pvTrimStrings = True Then
            ' One-character text column. Trimming a lone blank leaves an empty string.
            pvFields.fldtipraend = CType(Me.pvFieldsIntern.PriceChangeChars, String).Trim
        Else
            pvFields.fldtipraend = CType(Me.pvFieldsIntern.PriceChangeChars, String)
        End If
        ' 21 tiarbez, size 20
        If pvTrimStrings = True Then
            ' Twenty-character text column.
            pvFields.fldtiarbez = CType(Me.pvFieldsIntern.ArticleDescChars, String).Trim
        Else
            pvFields.fldtiarbez = CType(Me.pvFieldsIntern.ArticleDescChars, String)
        End If
        ' 22 timee, size 10
        If pvTrimStrings = True Then
            ' Ten-character text column.
            pvFields.fldtimee = CType(Me.pvFieldsIntern.UnitChars, String).Trim
        Else
            pvFields.fldtimee = CType(Me.pvFieldsIntern.UnitChars, String)
        End If
        ' 23 tibonkz, size 4
        If pvTrimStrings = True Then
            ' Four-character text column.
            pvFields.fldtibonkz = CType(Me.pvFieldsIntern.BonCodeChars, String).Trim
        Else
            pvFields.fldtibonkz = CType(Me.pvFieldsIntern.BonCodeChars, String)
        End If
        ' 24 tibonsort, size 2
        pvStBld = New System.Text.StringBuilder(2)
        ' Two bytes: the loop runs once, for byte 0, so there are 3 digits.
        l7 = ((Me.pvFieldsIntern.BonSortPacked(1) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 2
            l5 = Me.pvFieldsIntern.BonSortPacked(2 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 01 2C give 012, which is 12.
        pvFields.fldtibonsort = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.BonSortPacked(1) And &HF
        If l6 = 13 Then
            pvFields.fldtibonsort = Decimal.Negate(pvFields.fldtibonsort)
        End If

        ' 25 tisplittom, size 1
        pvStBld = New System.Text.StringBuilder(1)
        ' Single-byte column.
        l7 = ((Me.pvFieldsIntern.SplitPacked(0) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 1
            l5 = Me.pvFieldsIntern.SplitPacked(1 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' A byte of 1C gives 1.
        pvFields.fldtisplittom = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.SplitPacked(0) And &HF
        If l6 = 13 Then
            pvFields.fldtisplittom = Decimal.Negate(pvFields.fldtisplittom)
        End If

        ' 26 tirechnungsteiler, size 3
        pvStBld = New System.Text.StringBuilder(3)
        ' Three-byte whole number.
        l7 = ((Me.pvFieldsIntern.InvoiceDivPacked(2) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 3
            l5 = Me.pvFieldsIntern.InvoiceDivPacked(3 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 00 00 2C give 2.
        pvFields.fldtirechnungsteiler = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.InvoiceDivPacked(2) And &HF
        If l6 = 13 Then
            pvFields.fldtirechnungsteiler = Decimal.Negate(pvFields.fldtirechnungsteiler)
        End If

        ' 27 tineutral, size 1
        pvStBld = New System.Text.StringBuilder(1)
        ' Single-byte column.
        l7 = ((Me.pvFieldsIntern.NeutralPacked(0) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 1
            l5 = Me.pvFieldsIntern.NeutralPacked(1 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' A byte of 0C gives 0.
        pvFields.fldtineutral = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.NeutralPacked(0) And &HF
        If l6 = 13 Then
            pvFields.fldtineutral = Decimal.Negate(pvFields.fldtineutral)
        End If

        ' 28 tineutral2, size 1
        pvStBld = New System.Text.StringBuilder(1)
        ' Single-byte column.
        l7 = ((Me.pvFieldsIntern.Neutral2Packed(0) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 1
            l5 = Me.pvFieldsIntern.Neutral2Packed(1 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' A byte of 1D gives 1, and the D nibble then makes it -1.
        pvFields.fldtineutral2 = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.Neutral2Packed(0) And &HF
        If l6 = 13 Then
            pvFields.fldtineutral2 = Decimal.Negate(pvFields.fldtineutral2)
        End If

        ' 29 tikredit, size 1
        If pvTrimStrings = True Then
            ' One-character text column.
            pvFields.fldtikredit = CType(Me.pvFieldsIntern.CreditChars, String).Trim
        Else
            pvFields.fldtikredit = CType(Me.pvFieldsIntern.CreditChars, String)
        End If
        ' 30 titrans, size 1
        If pvTrimStrings = True Then
            ' One-character text column.
            pvFields.fldtitrans = CType(Me.pvFieldsIntern.TransChars, String).Trim
        Else
            pvFields.fldtitrans = CType(Me.pvFieldsIntern.TransChars, String)
        End If
        ' 31 tidatumzeile, size 4
        pvStBld = New System.Text.StringBuilder(4)
        ' Four-byte whole number taken as it stands. No separator or split is applied.
        l7 = ((Me.pvFieldsIntern.LineDatePacked(3) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 4
            l5 = Me.pvFieldsIntern.LineDatePacked(4 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 01 23 45 6C give 0123456, which is 123456.
        pvFields.fldtidatumzeile = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.LineDatePacked(3) And &HF
        If l6 = 13 Then
            pvFields.fldtidatumzeile = Decimal.Negate(pvFields.fldtidatumzeile)
        End If

        ' 32 tiuhrz, size 3
        pvStBld = New System.Text.StringBuilder(3)
        ' Three-byte whole number.
        l7 = ((Me.pvFieldsIntern.LineTimePacked(2) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 3
            l5 = Me.pvFieldsIntern.LineTimePacked(3 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 12 30 0C give 12300.
        pvFields.LineTime = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.LineTimePacked(2) And &HF
        If l6 = 13 Then
            pvFields.LineTime = Decimal.Negate(pvFields.LineTime)
        End If

        ' 33 tipreisnachbon, size 1
        pvStBld = New System.Text.StringBuilder(1)
        ' Single-byte column.
        l7 = ((Me.pvFieldsIntern.PriceAfterBonPacked(0) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 1
            l5 = Me.pvFieldsIntern.PriceAfterBonPacked(1 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' A byte of 0C gives 0.
        pvFields.fldtipreisnachbon = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.PriceAfterBonPacked(0) And &HF
        If l6 = 13 Then
            pvFields.fldtipreisnachbon = Decimal.Negate(pvFields.fldtipreisnachbon)
        End If

        ' 34 tipreis0rech, size 1
        pvStBld = New System.Text.StringBuilder(1)
        ' Single-byte column.
        l7 = ((Me.pvFieldsIntern.ZeroPricePacked(0) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 1
            l5 = Me.pvFieldsIntern.ZeroPricePacked(1 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' A byte of 1C gives 1.
        pvFields.fldtipreis0rech = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.ZeroPricePacked(0) And &HF
        If l6 = 13 Then
            pvFields.fldtipreis0rech = Decimal.Negate(pvFields.fldtipreis0rech)
        End If

        ' 35 titara, size 3
        pvStBld = New System.Text.StringBuilder(3)
        ' Three-byte whole number.
        l7 = ((Me.pvFieldsIntern.TarePacked(2) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 3
            l5 = Me.pvFieldsIntern.TarePacked(3 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 00 25 0C give 00250, which is 250.
        pvFields.fldtitara = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.TarePacked(2) And &HF
        If l6 = 13 Then
            pvFields.fldtitara = Decimal.Negate(pvFields.fldtitara)
        End If

        ' 36 tigramm, size 3
        pvStBld = New System.Text.StringBuilder(3)
        ' Three-byte whole number.
        l7 = ((Me.pvFieldsIntern.GramPacked(2) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 3
            l5 = Me.pvFieldsIntern.GramPacked(3 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 01 50 0C give 1500.
        pvFields.fldtigramm = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.GramPacked(2) And &HF
        If l6 = 13 Then
            pvFields.fldtigramm = Decimal.Negate(pvFields.fldtigramm)
        End If

        ' 37 tirabattarprozent, size 3
        pvStBld = New System.Text.StringBuilder(3)
        ' Three-byte column with two decimals.
        l7 = ((Me.pvFieldsIntern.DiscountPacked(2) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 3
            l5 = Me.pvFieldsIntern.DiscountPacked(3 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' The separator goes at position 3 of the 5 digits. Bytes 01 95 0C give 01950, then
        ' 019.50, which is 19.50.
        pvFields.fldtirabattarprozent = Decimal.Parse(pvStBld.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        l6 = Me.pvFieldsIntern.DiscountPacked(2) And &HF
        If l6 = 13 Then
            pvFields.fldtirabattarprozent = Decimal.Negate(pvFields.fldtirabattarprozent)
        End If

        ' 38 tiwgnr, size 2
        pvStBld = New System.Text.StringBuilder(2)
        ' Two-byte whole number of 3 digits.
        l7 = ((Me.pvFieldsIntern.GoodsGroupPacked(1) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 2
            l5 = Me.pvFieldsIntern.GoodsGroupPacked(2 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 99 9C give 999, the largest value this column holds.
        pvFields.GoodsGroupNumber = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.GoodsGroupPacked(1) And &HF
        If l6 = 13 Then
            pvFields.GoodsGroupNumber = Decimal.Negate(pvFields.GoodsGroupNumber)
        End If

        ' 39 timwpr, size 3
        pvStBld = New System.Text.StringBuilder(3)
        ' Three-byte column with two decimals, like the discount.
        l7 = ((Me.pvFieldsIntern.VatRatePacked(2) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 3
            l5 = Me.pvFieldsIntern.VatRatePacked(3 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 01 90 0C give 01900, then 019.00, which is 19.00. Bytes 00 70 0C give 7.00.
        pvFields.VatRate = Decimal.Parse(pvStBld.Insert(3, System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator).ToString)
        l6 = Me.pvFieldsIntern.VatRatePacked(2) And &HF
        If l6 = 13 Then
            pvFields.VatRate = Decimal.Negate(pvFields.VatRate)
        End If

        ' 40 timwkz, size 2
        pvStBld = New System.Text.StringBuilder(2)
        ' Two-byte whole number of 3 digits.
        l7 = ((Me.pvFieldsIntern.VatCodePacked(1) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 2
            l5 = Me.pvFieldsIntern.VatCodePacked(2 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' Bytes 00 1C give 001, which is 1.
        pvFields.VatCode = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.VatCodePacked(1) And &HF
        If l6 = 13 Then
            pvFields.VatCode = Decimal.Negate(pvFields.VatCode)
        End If

        ' 41 timwebene, size 1
        pvStBld = New System.Text.StringBuilder(1)
        ' Single-byte column.
        l7 = ((Me.pvFieldsIntern.VatLevelPacked(0) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 1
            l5 = Me.pvFieldsIntern.VatLevelPacked(1 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' A byte of 3C gives 3.
        pvFields.fldtimwebene = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.VatLevelPacked(0) And &HF
        If l6 = 13 Then
            pvFields.fldtimwebene = Decimal.Negate(pvFields.fldtimwebene)
        End If

        ' 42 tipauvorh, size 1
        pvStBld = New System.Text.StringBuilder(1)
        ' Single-byte column.
        l7 = ((Me.pvFieldsIntern.PackagingPacked(0) And &HF0) / 16)
        pvStBld.Insert(0, l7)
        For l3 = 2 To 1
            l5 = Me.pvFieldsIntern.PackagingPacked(1 - l3)
            l6 = l5 And &HF
            pvStBld.Insert(0, l6)
            l7 = ((l5 And &HF0) / 16)
            pvStBld.Insert(0, l7)
        Next l3
        ' A byte of 0C gives 0.
        pvFields.fldtipauvorh = Decimal.Parse(pvStBld.ToString)
        l6 = Me.pvFieldsIntern.PackagingPacked(0) And &HF
        If l6 = 13 Then
            pvFields.fldtipauvorh = Decimal.Negate(pvFields.fldtipauvorh)
        End If

        ' 43 tiarbez_2, size 20
        If pvTrimStrings = True Then
            ' Twenty-character text column, the last of the record.
            pvFields.ArticleDescription2 = CType(Me.pvFieldsIntern.ArticleDesc2Chars, String).Trim
        Else
            pvFields.ArticleDescription2 = CType(Me.pvFieldsIntern.ArticleDesc2Chars, String)
        End If

    End Sub

    ''' <summary>
    ''' Packs pvFields into the record image and copies it to pPtr2, which must point to 251
    ''' writable bytes. All columns are converted into pvFieldsIntern first. The unmanaged buffer is
    ''' written only by StructureToPtr at the end, so an exception part-way through leaves it
    ''' untouched.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' 1 tibdkurz, size 2
        Me.pvFieldsIntern.ShortCodeChars = Me.pvFields.ShortDescription.PadRight(2).ToCharArray
        Dim l3 As Integer 'Schleifenzähler
        Dim l10 As Integer 'temp digit
        Dim l5 As Integer 'temp Byte index
        Dim l6 As Integer 'temp digit
        Dim pvStBld As System.Text.StringBuilder
        Dim l8 As Integer 'sign nibble
        'principle: remove all non-digits, put the last digit with the sign nibble
        '('C' = positive, 'D' = negative) into the last byte, then pack
        'the remaining digits two per byte from right to left and fill with zeros

        ' 2 titinr, size 9
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtitinr.ToString("F2")) 'string
        ' The sign is taken from the formatted text before the digits are stripped. -12.34 gives
        ' 13, and any text without a leading minus gives 12.
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        'remove all not numeric characters
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            ' Removes the minus sign and the decimal separator, whatever character the culture
            ' uses for it. Walking backwards means each Remove leaves the indexes still to be
            ' visited in place. -12.34 becomes 1234.
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' Byte 8 takes the last digit and the sign, so the digit pairs start at byte 7.
        l5 = 7 'l5 als temp Byte index
        ' Reads the final digit. F2 output always contains digits, so Length - 1 is never
        ' negative.
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' The last digit goes into the high nibble and the sign into the low nibble. Digit 4 with
        ' sign 13 gives 13 + 4 × 16 = 77, which is 4D.
        Me.pvFieldsIntern.TinrPacked(8) = CType(l8 + (l6 * (&H10)), Byte)
        ' l3 now points at the second-to-last digit. Pairs are taken as (l3 - 1, l3), so the left
        ' digit of each pair lands in the high nibble.
        l3 = pvStBld.Length - 2  'l3 als source String Index
        ' Pairs of digits fill the bytes from l5 down to 0. A field of n bytes therefore holds at
        ' most 2n-1 digits, which is 17 here. Longer values lose their leading digits without an
        ' error: a 4-byte price of 123456.78 is stored as 23 45 67 8C and reads back as 23456.78.
        While (l3 > 0 And l5 >= 0)
            ' For 1234, the first pass has l3 = 2 and packs 2 and 3 into byte 7 as 23. l3 then
            ' becomes 0, which ends the loop because the condition needs l3 > 0.
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3))) 'modulo
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1))) 'division
            ' The sum is at most 9 + 9 × 16 = 153, so narrowing it to Byte cannot overflow for
            ' digit input.
            Me.pvFieldsIntern.TinrPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        ' One digit may be left over. While a byte is free, it goes into the low nibble of byte
        ' l5, with the high nibble zero. Example: '2345'
        ' (23.45 as F2) in 4 bytes gives 00 02 34 5C.
        If l3 >= 0 And l5 >= 0 Then
            ' one nibble left
            Me.pvFieldsIntern.TinrPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            ' For 1234, the leftover 1 has now gone into byte 6 as 01, and l5 is 5.
            l5 -= 1
        End If
        ' Clears bytes l5 down to 0. The arrays in pvFieldsIntern carry whatever the last read or
        ' write left there, so without this the leading bytes would keep stale digits. For -12.34
        ' the final image is 00 00 00 00 00 00 01 23 4D.
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.TinrPacked(l5) = &H0
        Next
        ' 3 tipos, size 3
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtipos.ToString("F0")) 'string
        ' The F0 format rounds any fraction to a whole number before the sign is checked.
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' tipos is 3 bytes: up to 5 digits, 0 to 99999 in either sign.
        l5 = 1
        ' For 42 the digits are 42. Byte 2 becomes 12 + 2 × 16 = 44, which is 2C.
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.PosPacked(2) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        ' For 42, l3 is 0, so the loop is skipped. The leftover branch then writes the 4 into byte
        ' 1 as 04, and the clear loop zeroes byte 0, giving 00 04 2C.
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.PosPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.PosPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.PosPacked(l5) = &H0
        Next
        ' 4 tiabdkurz, size 2
        Me.pvFieldsIntern.AltShortCodeChars = Me.pvFields.AltShortDescription.PadRight(2).ToCharArray
        ' 5 tiatinr, size 9
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtiatinr.ToString("F2")) 'string
        ' Same steps as titinr, applied to the second 9-byte column.
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' Same layout as titinr: up to 17 digits, 15 before the two decimals.
        l5 = 7
        ' For 0 the F2 text is 0.00, which becomes the digits 000. Byte 8 becomes 0C, one pair
        ' gives byte 7 = 00, and the clear loop zeroes bytes 6 to 0.
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.AltTinrPacked(8) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.AltTinrPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.AltTinrPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.AltTinrPacked(l5) = &H0
        Next
        ' 6 tibongedruckt, size 1
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtibongedruckt.ToString("F0")) 'string
        ' The sign nibble is still written for a negative single digit, so -3 becomes 3D.
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' Single-byte field with l5 = -1: only the digit-and-sign byte is written, because the
        ' loop never runs. The value must be a single digit from -9 to 9. With two or more digits,
        ' the odd-digit branch below is skipped as well, so only the last digit is kept.
        l5 = -1
        ' For 7 the only digit is 7, and byte 0 becomes 12 + 7 × 16 = 124, which is 7C.
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.PrintedPacked(0) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.PrintedPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.PrintedPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.PrintedPacked(l5) = &H0
        Next
        ' 7 tiapos, size 3
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtiapos.ToString("F0")) 'string
        ' Three-byte whole number, packed like tipos.
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' tiapos: up to 5 digits, as for tipos.
        l5 = 1
        ' For 12345, byte 2 becomes 5C.
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.AltPosPacked(2) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        ' For 12345, the first pass packs 3 and 4 into byte 1 as 34 and the second packs 1 and 2
        ' into byte 0 as 12. Both l3 and l5 end at -1, so the leftover branch and the clear loop
        ' do nothing. The result is 12 34 5C.
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.AltPosPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.AltPosPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.AltPosPacked(l5) = &H0
        Next
        ' 8 tibd, size 2
        Me.pvFieldsIntern.z_029_tibd_nullable = 0
        ' Pads to the 2-character width. PadRight only lengthens, so a longer string keeps its
        ' extra characters.
        Me.pvFieldsIntern.DescriptionChars = Me.pvFields.fldtibd.PadRight(2).ToCharArray
        ' 9 tibd2, size 2
        Me.pvFieldsIntern.z_032_tibd2_nullable = 0
        ' Pads to 2 characters, as for tibd.
        Me.pvFieldsIntern.Description2Chars = Me.pvFields.fldtibd2.PadRight(2).ToCharArray
        ' 10 tireart, size 6
        Me.pvFieldsIntern.z_035_tireart_nullable = 0
        ' Pads to 6 characters.
        Me.pvFieldsIntern.ArticleTypeChars = Me.pvFields.fldtireart.PadRight(6).ToCharArray
        ' 11 tiarnr, size 7
        Me.pvFieldsIntern.z_042_tiarnr_nullable = 0
        ' F0 rounds any fraction away before packing.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtiarnr.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 7 bytes: up to 13 digits, integer.
        l5 = 5
        ' For 123456, byte 6 becomes 6C. The pairs 45 and 23 fill bytes 5 and 4, and l3 reaches 0,
        ' so the leftover branch puts 1 into byte 3 as 01. The clear loop zeroes bytes 2 to 0,
        ' giving 00 00 00 01 23 45 6C.
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.ArticleNumberPacked(6) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.ArticleNumberPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        ' The leftover branch runs only when the digit count is even, because removing the last
        ' digit then leaves an odd number of digits. 12345 leaves 1234, which pairs off
        ' completely.
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.ArticleNumberPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.ArticleNumberPacked(l5) = &H0
        Next
        ' 12 tiean, size 7
        Me.pvFieldsIntern.z_050_tiean_nullable = 0
        ' Seven-byte whole number, packed like tiarnr.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtiean.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 7 bytes: up to 13 digits, integer.
        l5 = 5
        ' A 13-digit value leaves 12 digits for the loop: six pairs fill bytes 5 to 0, and the
        ' loop ends with both l5 and l3 at -1.
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.EanPacked(6) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.EanPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.EanPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.EanPacked(l5) = &H0
        Next
        ' 13 tibeilhauptartikel, size 3
        Me.pvFieldsIntern.z_058_tibeilhauptartikel_nullable = 0
        ' Three-byte whole number.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtibeilhauptartikel.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 3 bytes: up to 5 digits.
        l5 = 1
        ' For 7, byte 2 becomes 7C, and bytes 1 and 0 are cleared to 00.
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.MainArticleAttachPacked(2) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.MainArticleAttachPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.MainArticleAttachPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.MainArticleAttachPacked(l5) = &H0
        Next
        ' 14 tiposhauptartikel, size 4
        Me.pvFieldsIntern.z_062_tiposhauptartikel_nullable = 0
        ' Four-byte whole number of up to 7 digits.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtiposhauptartikel.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 4 bytes: up to 7 digits.
        l5 = 2
        ' For 100, byte 3 becomes 0C and the pair 1 0 gives byte 2 = 10. l3 is then 0 and l5 is 1,
        ' so nothing is left over and the clear loop zeroes bytes 1 and 0.
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.MainArticlePosPacked(3) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.MainArticlePosPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.MainArticlePosPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.MainArticlePosPacked(l5) = &H0
        Next
        ' 15 tifilenamegrafbeil, size 50
        Me.pvFieldsIntern.z_067_tifilenamegrafbeil_nullable = 0
        ' Pads to 50 characters.
        Me.pvFieldsIntern.GraphicFileChars = Me.pvFields.fldtifilenamegrafbeil.PadRight(50).ToCharArray
        ' 16 timenge, size 4
        Me.pvFieldsIntern.z_118_timenge_nullable = 0
        ' The F3 format keeps three decimals, so after the digits are stripped the number is
        ' stored as thousandths.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtimenge.ToString("F3")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' F3 keeps three decimals, and 4 bytes take up to 7 digits, so at most 9999.999. 2.5
        ' becomes '2500' and is stored as 00 02 50 0C.
        l5 = 2
        ' For -0.125 the text is -0.125 and the digits are 0125. Byte 3 becomes 5D and the pair 12
        ' gives byte 2. l3 reaches 0, so the leftover 0 goes into byte 1 and byte 0 is cleared,
        ' giving 00 00 12 5D. DBtoStruct reads this back as -0.125.
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.QuantityPacked(3) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.QuantityPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.QuantityPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.QuantityPacked(l5) = &H0
        Next
        ' 17 tipreis, size 4
        Me.pvFieldsIntern.z_123_tipreis_nullable = 0
        ' F2 fixes two decimals, so the digits stand for hundredths.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtipreis.ToString("F2")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' F2 and 4 bytes: at most 99999.99.
        l5 = 2
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 19.99 the digits are 1999. Byte 3 becomes 9C and the pair 99 fills byte 2. The
        ' leftover 1 goes into byte 1, and byte 0 is cleared, giving 00 01 99 9C.
        Me.pvFieldsIntern.PricePacked(3) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.PricePacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.PricePacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.PricePacked(l5) = &H0
        Next
        ' 18 tipreis1, size 4
        Me.pvFieldsIntern.z_128_tipreis1_nullable = 0
        ' Same layout as tipreis.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtipreis1.ToString("F2")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' Same limit as tipreis: at most 99999.99.
        l5 = 2
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 5.00 the digits are 500. Byte 3 becomes 0C, the pair 50 fills byte 2, and bytes 1
        ' and 0 are cleared.
        Me.pvFieldsIntern.Price1Packed(3) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.Price1Packed(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.Price1Packed(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.Price1Packed(l5) = &H0
        Next
        ' 19 tiprebene, size 1
        Me.pvFieldsIntern.z_133_tiprebene_nullable = 0
        ' F0 rounds any fraction away.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtiprebene.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' l5 = -1 leaves only the last-digit byte to write, as for tibongedruckt. For 3 the digits
        ' are 3, and the byte becomes 3C.
        l5 = -1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.PriceLevelPacked(0) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.PriceLevelPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.PriceLevelPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.PriceLevelPacked(l5) = &H0
        Next
        ' 20 tipraend, size 1
        Me.pvFieldsIntern.z_135_tipraend_nullable = 0
        ' PadRight(1) turns an empty string into one blank.
        Me.pvFieldsIntern.PriceChangeChars = Me.pvFields.fldtipraend.PadRight(1).ToCharArray
        ' 21 tiarbez, size 20
        Me.pvFieldsIntern.z_137_tiarbez_nullable = 0
        ' Pads to 20 characters.
        Me.pvFieldsIntern.ArticleDescChars = Me.pvFields.fldtiarbez.PadRight(20).ToCharArray
        ' 22 timee, size 10
        Me.pvFieldsIntern.z_158_timee_nullable = 0
        ' Pads to 10 characters.
        Me.pvFieldsIntern.UnitChars = Me.pvFields.fldtimee.PadRight(10).ToCharArray
        ' 23 tibonkz, size 4
        Me.pvFieldsIntern.z_169_tibonkz_nullable = 0
        ' Pads to 4 characters.
        Me.pvFieldsIntern.BonCodeChars = Me.pvFields.fldtibonkz.PadRight(4).ToCharArray
        ' 24 tibonsort, size 2
        Me.pvFieldsIntern.z_174_tibonsort_nullable = 0
        ' F0 rounds any fraction away before packing.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtibonsort.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 2 bytes with l5 = 0: the loop runs at most once and byte 0 takes up to two digits, so 0
        ' to 999.
        l5 = 0
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 123, byte 1 becomes 3C, and the single loop pass packs 1 and 2 into byte 0 as 12.
        ' For 1000 the pair is 00 and l5 then becomes -1, so the leading 1 has no byte left: the
        ' stored 00 0C reads back as 0.
        Me.pvFieldsIntern.BonSortPacked(1) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.BonSortPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.BonSortPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.BonSortPacked(l5) = &H0
        Next
        ' 25 tisplittom, size 1
        Me.pvFieldsIntern.z_177_tisplittom_nullable = 0
        ' Single-byte column.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtisplittom.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' l5 = -1 means only byte 0 is written. For 1 that byte becomes 1C.
        l5 = -1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.SplitPacked(0) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.SplitPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.SplitPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.SplitPacked(l5) = &H0
        Next
        ' 26 tirechnungsteiler, size 3
        Me.pvFieldsIntern.z_179_tirechnungsteiler_nullable = 0
        ' Three-byte whole number.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtirechnungsteiler.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 3 bytes: up to 5 digits.
        l5 = 1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 2, byte 2 becomes 2C, and bytes 1 and 0 are cleared.
        Me.pvFieldsIntern.InvoiceDivPacked(2) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.InvoiceDivPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.InvoiceDivPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.InvoiceDivPacked(l5) = &H0
        Next
        ' 27 tineutral, size 1
        Me.pvFieldsIntern.z_183_tineutral_nullable = 0
        ' Single-byte column.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtineutral.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' l5 = -1 means only byte 0 is written, with the last digit and the sign.
        l5 = -1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.NeutralPacked(0) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.NeutralPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.NeutralPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.NeutralPacked(l5) = &H0
        Next
        ' 28 tineutral2, size 1
        Me.pvFieldsIntern.z_185_tineutral2_nullable = 0
        ' Single-byte column.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtineutral2.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' For -1 the minus sign gives 13 and the digit gives 1, so the byte becomes 1D.
        l5 = -1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.Neutral2Packed(0) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.Neutral2Packed(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.Neutral2Packed(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.Neutral2Packed(l5) = &H0
        Next
        ' 29 tikredit, size 1
        Me.pvFieldsIntern.z_187_tikredit_nullable = 0
        ' PadRight(1): an empty string is written as one blank.
        Me.pvFieldsIntern.CreditChars = Me.pvFields.fldtikredit.PadRight(1).ToCharArray
        ' 30 titrans, size 1
        Me.pvFieldsIntern.z_189_titrans_nullable = 0
        ' PadRight(1), as for tikredit.
        Me.pvFieldsIntern.TransChars = Me.pvFields.fldtitrans.PadRight(1).ToCharArray
        ' 31 tidatumzeile, size 4
        Me.pvFieldsIntern.z_191_tidatumzeile_nullable = 0
        ' The value is formatted with F0 and packed as a whole number, with nothing else applied
        ' to it.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtidatumzeile.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 4 bytes: up to 7 digits.
        l5 = 2
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 123456, byte 3 becomes 6C. The pairs 45 and 23 fill bytes 2 and 1, and the leftover
        ' 1 goes into byte 0, giving 01 23 45 6C.
        Me.pvFieldsIntern.LineDatePacked(3) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.LineDatePacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.LineDatePacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.LineDatePacked(l5) = &H0
        Next
        ' 32 tiuhrz, size 3
        Me.pvFieldsIntern.z_196_tiuhrz_nullable = 0
        ' Three-byte whole number.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.LineTime.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 3 bytes: up to 5 digits.
        l5 = 1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 12300, byte 2 becomes 0C. The pairs 30 and 12 fill bytes 1 and 0, giving 12 30 0C.
        Me.pvFieldsIntern.LineTimePacked(2) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.LineTimePacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.LineTimePacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.LineTimePacked(l5) = &H0
        Next
        ' 33 tipreisnachbon, size 1
        Me.pvFieldsIntern.z_200_tipreisnachbon_nullable = 0
        ' Single-byte column.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtipreisnachbon.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' l5 = -1 means only byte 0 is written.
        l5 = -1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.PriceAfterBonPacked(0) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.PriceAfterBonPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.PriceAfterBonPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.PriceAfterBonPacked(l5) = &H0
        Next
        ' 34 tipreis0rech, size 1
        Me.pvFieldsIntern.z_202_tipreis0rech_nullable = 0
        ' Single-byte column.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtipreis0rech.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' l5 = -1 means only byte 0 is written.
        l5 = -1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.ZeroPricePacked(0) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.ZeroPricePacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.ZeroPricePacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.ZeroPricePacked(l5) = &H0
        Next
        ' 35 titara, size 3
        Me.pvFieldsIntern.z_204_titara_nullable = 0
        ' Three-byte whole number, with any fraction rounded away by F0.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtitara.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 3 bytes: up to 5 digits.
        l5 = 1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 250, byte 2 becomes 0C. The pair 25 fills byte 1, and byte 0 is cleared.
        Me.pvFieldsIntern.TarePacked(2) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.TarePacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.TarePacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.TarePacked(l5) = &H0
        Next
        ' 36 tigramm, size 3
        Me.pvFieldsIntern.z_208_tigramm_nullable = 0
        ' Three-byte whole number.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtigramm.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 3 bytes: up to 5 digits.
        l5 = 1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 1500, byte 2 becomes 0C and the pair 50 fills byte 1. The leftover 1 goes into byte
        ' 0, giving 01 50 0C.
        Me.pvFieldsIntern.GramPacked(2) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.GramPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.GramPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.GramPacked(l5) = &H0
        Next
        ' 37 tirabattarprozent, size 3
        Me.pvFieldsIntern.z_212_tirabattarprozent_nullable = 0
        ' F2 fixes two decimals in a 3-byte column.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtirabattarprozent.ToString("F2")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' F2 in 3 bytes: up to 5 digits, so at most 999.99, which is stored as 99 99 9C.
        l5 = 1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 7.5 the text is 7.50 and the digits are 750. Byte 2 becomes 0C, the pair 75 fills
        ' byte 1, and byte 0 is cleared, giving 00 75 0C, which reads back as 7.50.
        Me.pvFieldsIntern.DiscountPacked(2) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.DiscountPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.DiscountPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.DiscountPacked(l5) = &H0
        Next
        ' 38 tiwgnr, size 2
        Me.pvFieldsIntern.z_216_tiwgnr_nullable = 0
        ' Two-byte whole number.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.GoodsGroupNumber.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 2 bytes: 0 to 999, as for tibonsort.
        l5 = 0
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 42, byte 1 becomes 2C, and the leftover 4 goes into byte 0 as 04.
        Me.pvFieldsIntern.GoodsGroupPacked(1) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.GoodsGroupPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.GoodsGroupPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.GoodsGroupPacked(l5) = &H0
        Next
        ' 39 timwpr, size 3
        Me.pvFieldsIntern.z_219_timwpr_nullable = 0
        ' F2 fixes two decimals in a 3-byte column.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.VatRate.ToString("F2")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' F2 in 3 bytes: at most 999.99, as for the discount.
        l5 = 1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 19 the text is 19.00 and the digits are 1900. Byte 2 becomes 0C and the pair 90
        ' fills byte 1. The leftover 1 goes into byte 0, giving 01 90 0C.
        Me.pvFieldsIntern.VatRatePacked(2) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.VatRatePacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.VatRatePacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.VatRatePacked(l5) = &H0
        Next
        ' 40 timwkz, size 2
        Me.pvFieldsIntern.z_223_timwkz_nullable = 0
        ' Two-byte whole number.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.VatCode.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' 2 bytes: 0 to 999, as for tibonsort.
        l5 = 0
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        ' For 1, byte 1 becomes 1C. l3 is -1, so byte 0 is only cleared.
        Me.pvFieldsIntern.VatCodePacked(1) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.VatCodePacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.VatCodePacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.VatCodePacked(l5) = &H0
        Next
        ' 41 timwebene, size 1
        Me.pvFieldsIntern.z_226_timwebene_nullable = 0
        ' Single-byte column.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtimwebene.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' l5 = -1 means only byte 0 is written.
        l5 = -1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.VatLevelPacked(0) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.VatLevelPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.VatLevelPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.VatLevelPacked(l5) = &H0
        Next
        ' 42 tipauvorh, size 1
        Me.pvFieldsIntern.z_228_tipauvorh_nullable = 0
        ' Single-byte column.
        pvStBld = New System.Text.StringBuilder(Me.pvFields.fldtipauvorh.ToString("F0")) 'string
        If pvStBld.Chars(0) = "-" Then
            l8 = 13 '&Hd&
        Else
            l8 = 12 '&Hc&
        End If
        For l3 = (pvStBld.Length - 1) To 0 Step -1
            If Cmmn_IsDigit(pvStBld.Chars(l3)) = False Then
                pvStBld.Remove(l3, 1)
            End If
        Next l3
        ' l5 = -1 means only byte 0 is written.
        l5 = -1
        l6 = (Cmmn_ChrToInt(pvStBld.Chars(pvStBld.Length - 1)))
        Me.pvFieldsIntern.PackagingPacked(0) = CType(l8 + (l6 * (&H10)), Byte)
        l3 = pvStBld.Length - 2
        While (l3 > 0 And l5 >= 0)
            l10 = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l6 = (Cmmn_ChrToInt(pvStBld.Chars(l3 - 1)))
            Me.pvFieldsIntern.PackagingPacked(l5) = l10 + (l6 * (&H10))
            l5 -= 1
            l3 -= 2
        End While
        If l3 >= 0 And l5 >= 0 Then
            Me.pvFieldsIntern.PackagingPacked(l5) = (Cmmn_ChrToInt(pvStBld.Chars(l3)))
            l5 -= 1
        End If
        For l5 = (l5) To 0 Step -1
            Me.pvFieldsIntern.PackagingPacked(l5) = &H0
        Next
        ' 43 tiarbez_2, size 20
        Me.pvFieldsIntern.z_230_tiarbez_2_nullable = 0
        ' Pads to 20 characters, the last column of the record.
        Me.pvFieldsIntern.ArticleDesc2Chars = Me.pvFields.ArticleDescription2.PadRight(20).ToCharArray


        ' Copies the finished 251-byte image into the caller's buffer. This is the only line in
        ' the method that writes unmanaged memory.
        System.Runtime.InteropServices.Marshal.StructureToPtr(Me.pvFieldsIntern, pPtr2, True)
    End Sub


    'Implementierung der Methoden
    ' ========================================================================
    ' ========================================================================
    Sub New()
        ' The default path and no trimming are kept. initi must run before any write, because
        ' StructtoDB writes into the packed arrays by index.
        MyBase.New()
        ' Fields must exist before any read, because DBtoStruct assigns its properties directly.
        pvFields = New FieldsClass
        pvFieldsIntern.initi()

    End Sub

    ''' <summary>
    ''' Like the default constructor, but it also sets whether text is trimmed on read.
    ''' </summary>
    Sub New(ByVal Trim_Strings As Boolean)
        MyBase.New()
        pvFields = New FieldsClass
        Me.pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Keeps only the file name of the default path and places it under DataPath. A DataPath of
    ''' D:\data gives D:\data followed by that file name.
    ''' </summary>
    Sub New(ByVal DataPath As String)
        MyBase.New()
        pvFields = New FieldsClass
        ' Path.Combine inserts the directory separator when DataPath lacks a trailing one.
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Combines the two constructors above: the path is moved under DataPath and trimming is set.
    ''' </summary>
    Sub New(ByVal DataPath As String, ByVal Trim_Strings As Boolean)
        MyBase.New()
        pvFields = New FieldsClass
        pvDataPath = System.IO.Path.Combine(DataPath, System.IO.Path.GetFileName(pvDataPath))
        Me.pvTrimStrings = Trim_Strings
        pvFieldsIntern.initi()
    End Sub

    ''' <summary>
    ''' Forwards to pvFields. Setting it raises PropertyChanged from the FieldsClass object, and
    ''' this class raises no event of its own.
    ''' </summary>
    Public Property ShortDescription() As String
        Get
            Return pvFields.ShortDescription
        End Get
        Set(ByVal value As String)
            pvFields.ShortDescription = value
        End Set
    End Property
    ''' <summary>
    ''' StructtoDB writes the value with F2, so a third decimal is rounded away.
    ''' </summary>
    Public Property fldtitinr() As Decimal
        Get
            Return pvFields.fldtitinr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtitinr = value
        End Set
    End Property
    Public Property fldtipos() As Decimal
        Get
            Return pvFields.fldtipos
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtipos = value
        End Set
    End Property
    Public Property AltShortDescription() As String
        Get
            Return pvFields.AltShortDescription
        End Get
        Set(ByVal value As String)
            pvFields.AltShortDescription = value
        End Set
    End Property
    Public Property fldtiatinr() As Decimal
        Get
            Return pvFields.fldtiatinr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtiatinr = value
        End Set
    End Property
    ''' <summary>
    ''' Only a single digit from -9 to 9 survives a write.
    ''' </summary>
    Public Property fldtibongedruckt() As Decimal
        Get
            Return pvFields.fldtibongedruckt
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtibongedruckt = value
        End Set
    End Property
    Public Property fldtiapos() As Decimal
        Get
            Return pvFields.fldtiapos
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtiapos = value
        End Set
    End Property
    Public Property fldtibd() As String
        Get
            Return pvFields.fldtibd
        End Get
        Set(ByVal value As String)
            pvFields.fldtibd = value
        End Set
    End Property
    Public Property fldtibd2() As String
        Get
            Return pvFields.fldtibd2
        End Get
        Set(ByVal value As String)
            pvFields.fldtibd2 = value
        End Set
    End Property
    Public Property fldtireart() As String
        Get
            Return pvFields.fldtireart
        End Get
        Set(ByVal value As String)
            pvFields.fldtireart = value
        End Set
    End Property
    Public Property fldtiarnr() As Decimal
        Get
            Return pvFields.fldtiarnr
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtiarnr = value
        End Set
    End Property
    Public Property fldtiean() As Decimal
        Get
            Return pvFields.fldtiean
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtiean = value
        End Set
    End Property
    Public Property fldtibeilhauptartikel() As Decimal
        Get
            Return pvFields.fldtibeilhauptartikel
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtibeilhauptartikel = value
        End Set
    End Property
    Public Property fldtiposhauptartikel() As Decimal
        Get
            Return pvFields.fldtiposhauptartikel
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtiposhauptartikel = value
        End Set
    End Property
    Public Property fldtifilenamegrafbeil() As String
        Get
            Return pvFields.fldtifilenamegrafbeil
        End Get
        Set(ByVal value As String)
            pvFields.fldtifilenamegrafbeil = value
        End Set
    End Property
    ''' <summary>
    ''' Written with F3: up to 9999.999.
    ''' </summary>
    Public Property fldtimenge() As Decimal
        Get
            Return pvFields.fldtimenge
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtimenge = value
        End Set
    End Property
    Public Property fldtipreis() As Decimal
        Get
            Return pvFields.fldtipreis
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtipreis = value
        End Set
    End Property
    Public Property fldtipreis1() As Decimal
        Get
            Return pvFields.fldtipreis1
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtipreis1 = value
        End Set
    End Property
    Public Property fldtiprebene() As Decimal
        Get
            Return pvFields.fldtiprebene
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtiprebene = value
        End Set
    End Property
    Public Property fldtipraend() As String
        Get
            Return pvFields.fldtipraend
        End Get
        Set(ByVal value As String)
            pvFields.fldtipraend = value
        End Set
    End Property
    Public Property fldtiarbez() As String
        Get
            Return pvFields.fldtiarbez
        End Get
        Set(ByVal value As String)
            pvFields.fldtiarbez = value
        End Set
    End Property
    Public Property fldtimee() As String
        Get
            Return pvFields.fldtimee
        End Get
        Set(ByVal value As String)
            pvFields.fldtimee = value
        End Set
    End Property
    Public Property fldtibonkz() As String
        Get
            Return pvFields.fldtibonkz
        End Get
        Set(ByVal value As String)
            pvFields.fldtibonkz = value
        End Set
    End Property
    Public Property fldtibonsort() As Decimal
        Get
            Return pvFields.fldtibonsort
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtibonsort = value
        End Set
    End Property
    Public Property fldtisplittom() As Decimal
        Get
            Return pvFields.fldtisplittom
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtisplittom = value
        End Set
    End Property
    Public Property fldtirechnungsteiler() As Decimal
        Get
            Return pvFields.fldtirechnungsteiler
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtirechnungsteiler = value
        End Set
    End Property
    Public Property fldtineutral() As Decimal
        Get
            Return pvFields.fldtineutral
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtineutral = value
        End Set
    End Property
    Public Property fldtineutral2() As Decimal
        Get
            Return pvFields.fldtineutral2
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtineutral2 = value
        End Set
    End Property
    Public Property fldtikredit() As String
        Get
            Return pvFields.fldtikredit
        End Get
        Set(ByVal value As String)
            pvFields.fldtikredit = value
        End Set
    End Property
    Public Property fldtitrans() As String
        Get
            Return pvFields.fldtitrans
        End Get
        Set(ByVal value As String)
            pvFields.fldtitrans = value
        End Set
    End Property
    Public Property fldtidatumzeile() As Decimal
        Get
            Return pvFields.fldtidatumzeile
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtidatumzeile = value
        End Set
    End Property
    ''' <summary>
    ''' Forwards to the LineTime property of Fields, which is backed by fldtiuhrz_priv.
    ''' </summary>
    Public Property LineTime() As Decimal
        Get
            Return pvFields.LineTime
        End Get
        Set(ByVal value As Decimal)
            pvFields.LineTime = value
        End Set
    End Property
    Public Property fldtipreisnachbon() As Decimal
        Get
            Return pvFields.fldtipreisnachbon
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtipreisnachbon = value
        End Set
    End Property
    Public Property fldtipreis0rech() As Decimal
        Get
            Return pvFields.fldtipreis0rech
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtipreis0rech = value
        End Set
    End Property
    Public Property fldtitara() As Decimal
        Get
            Return pvFields.fldtitara
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtitara = value
        End Set
    End Property
    Public Property fldtigramm() As Decimal
        Get
            Return pvFields.fldtigramm
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtigramm = value
        End Set
    End Property
    Public Property fldtirabattarprozent() As Decimal
        Get
            Return pvFields.fldtirabattarprozent
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtirabattarprozent = value
        End Set
    End Property
    Public Property GoodsGroupNumber() As Decimal
        Get
            Return pvFields.GoodsGroupNumber
        End Get
        Set(ByVal value As Decimal)
            pvFields.GoodsGroupNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Written with F2 into 3 bytes.
    ''' </summary>
    Public Property VatRate() As Decimal
        Get
            Return pvFields.VatRate
        End Get
        Set(ByVal value As Decimal)
            pvFields.VatRate = value
        End Set
    End Property
    Public Property VatCode() As Decimal
        Get
            Return pvFields.VatCode
        End Get
        Set(ByVal value As Decimal)
            pvFields.VatCode = value
        End Set
    End Property
    Public Property fldtimwebene() As Decimal
        Get
            Return pvFields.fldtimwebene
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtimwebene = value
        End Set
    End Property
    Public Property fldtipauvorh() As Decimal
        Get
            Return pvFields.fldtipauvorh
        End Get
        Set(ByVal value As Decimal)
            pvFields.fldtipauvorh = value
        End Set
    End Property
    Public Property ArticleDescription2() As String
        Get
            Return pvFields.ArticleDescription2
        End Get
        Set(ByVal value As String)
            pvFields.ArticleDescription2 = value
        End Set
    End Property
    ''' <summary>
    ''' Full path read by btrOpen. Unlike the constructors, the setter does not combine the value
    ''' with the default file name.
    ''' </summary>
    Public Property DataPath() As String
        Get
            Return pvDataPath
        End Get
        Set(ByVal value As String)
            pvDataPath = value
        End Set
    End Property
    ''' <summary>
    ''' Read by btrOpen only.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return pvOwnerName
        End Get
        Set(ByVal value As String)
            pvOwnerName = value
        End Set
    End Property
    ''' <summary>
    ''' Sent by btrSetDirectory and replaced by a successful btrGetDirectory.
    ''' </summary>
    Public Property Directory() As String
        Get
            Return pvDirectory
        End Get
        Set(ByVal value As String)
            pvDirectory = value
        End Set
    End Property

    ''' <summary>
    ''' Operation 0 with Mode as the key number. The file name goes in the key-buffer slot as a
    ''' zero-terminated ANSI string. The owner name, if there is one, goes in the data-buffer slot
    ''' with a length that includes its terminator. Both unmanaged buffers are freed after the call,
    ''' whatever the status.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes, ByVal ClientId As Byte()) As Short
        Dim pOwner As IntPtr
        Dim pOwnerLen As Short
        ' Cmmn_GetChar(&H20) appends one character. The terminator written at fileSpecLen - 2
        ' lands on that character's byte, so the engine sees the path followed directly by a zero.
        Dim fileSpec As String = Me.pvDataPath & Cmmn_GetChar(&H20)
        ' The byte count under the system ANSI code page, plus one. A path of more than 32766
        ' bytes makes the conversion to Short throw an OverflowException.
        Dim fileSpecLen As Short = CType(System.Text.Encoding.Default.GetByteCount(fileSpec) + 1, Short)
        Dim pFileSpec As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(fileSpecLen)
        ' An owner that is blank after trimming counts as none: a null pointer with length 0 is
        ' passed.
        If Me.pvOwnerName.Trim.Length = 0 Then
            pOwnerLen = CType(0, Short)
            pOwner = IntPtr.Zero
        Else
            ' Otherwise the length is the name's length plus one for the terminator.
            pOwnerLen = CType(Me.pvOwnerName.Length + 1, Short)
            pOwner = System.Runtime.InteropServices.Marshal.AllocHGlobal(pOwnerLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, pOwner, pOwnerLen - 1)
            ' Puts the zero terminator in the last allocated byte.
            Cmmn_WriteByte(pOwner, pOwnerLen - 1, CType(0, Byte))
        End If
        'Transfer data to allocated memory
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(fileSpec), 0, pFileSpec, fileSpecLen - 1)
        ' Replaces the appended character with the zero terminator.
        Cmmn_WriteByte(pFileSpec, fileSpecLen - 2, CType(0, Byte))
        ' Passes a literal 255 as the key-buffer length rather than fileSpecLen.
        Dim FuncRet As Short = BTRCALLID(0, Me.pvPB, pOwner, pOwnerLen, pFileSpec, 255, Mode, ClientId)
        ' pOwnerLen > 0 is exactly the case in which pOwner was allocated.
        If pOwnerLen > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwner)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pFileSpec)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Same steps as the ClientId overload, through BTRCALL, which takes no client id.
    ''' </summary>
    Public Overridable Function btrOpen(ByVal Mode As OpenModes) As Short
        Dim pOwner As IntPtr
        Dim pOwnerLen As Short
        Dim fileSpec As String = Me.pvDataPath & Cmmn_GetChar(&H20)
        Dim fileSpecLen As Short = CType(System.Text.Encoding.Default.GetByteCount(fileSpec) + 1, Short)
        Dim pFileSpec As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(fileSpecLen)
        If Me.pvOwnerName.Trim.Length = 0 Then
            pOwnerLen = CType(0, Short)
            pOwner = IntPtr.Zero
        Else
            pOwnerLen = CType(Me.pvOwnerName.Length + 1, Short)
            pOwner = System.Runtime.InteropServices.Marshal.AllocHGlobal(pOwnerLen)
            System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvOwnerName), 0, pOwner, pOwnerLen - 1)
            Cmmn_WriteByte(pOwner, pOwnerLen - 1, CType(0, Byte))
        End If
        'Transfer data to allocated memory
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(fileSpec), 0, pFileSpec, fileSpecLen - 1)
        Cmmn_WriteByte(pFileSpec, fileSpecLen - 2, CType(0, Byte))
        Dim FuncRet As Short = BTRCALL(0, Me.pvPB, pOwner, pOwnerLen, pFileSpec, 255, Mode)
        If pOwnerLen > 0 Then System.Runtime.InteropServices.Marshal.FreeHGlobal(pOwner)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pFileSpec)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Operation 1. Only the position block is passed, with no data or key buffer.
    ''' </summary>
    Public Overridable Function btrClose(ByVal ClientId As Byte()) As Short
        Return BTRCALLID(1, Me.pvPB, Nothing, 0, IntPtr.Zero, 0, 0, ClientId)
    End Function
    ''' <summary>
    ''' Operation 1 through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClose() As Short
        Return BTRCALL(1, Me.pvPB, Nothing, 0, IntPtr.Zero, 0, 0)
    End Function

    ''' <summary>
    ''' Operation 2. StructtoDB packs Fields into a fresh 251-byte buffer, and the key buffer goes
    ''' in unfilled. On status 0 with a non-negative key number, KBtoVar receives what the engine
    ''' left in it. Try/Finally frees both buffers even when StructtoDB or the call throws.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        ' Nothing is written into the key buffer before the call, so its contents going in are
        ' whatever AllocHGlobal returned.
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Try
            StructtoDB(pBuffer)

            Dim FuncRet As Short = BTRCALLID(2, Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

            ' With NoCurrencyChange (-1) or a nonzero status, Keys stays as it was.
            If Key_nr >= 0 AndAlso FuncRet = 0 Then
                KBtoVar(pKeyBuffer, CType(Key_nr, Short))
            End If
            Return FuncRet
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        End Try
    End Function

    ''' <summary>
    ''' Operation 2 through BTRCALL, with the same buffer handling.
    ''' </summary>
    Public Overridable Function btrInsert(ByVal Key_nr As KeyName) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Try
            StructtoDB(pBuffer)

            Dim FuncRet As Short = BTRCALL(2, Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

            If Key_nr >= 0 AndAlso FuncRet = 0 Then
                KBtoVar(pKeyBuffer, CType(Key_nr, Short))
            End If
            Return FuncRet
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        End Try
    End Function

    ''' <summary>
    ''' Operation 3. StructtoDB writes every column of Fields, not only the changed ones, so Fields
    ''' must hold the complete record to be stored.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Try
            StructtoDB(pBuffer)

            Dim FuncRet As Short = BTRCALLID(3, Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

            If Key_nr >= 0 AndAlso FuncRet = 0 Then
                ' The key buffer is copied back only on status 0 with a non-negative key number.
                KBtoVar(pKeyBuffer, CType(Key_nr, Short))
            End If
            Return FuncRet
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        End Try
    End Function

    ''' <summary>
    ''' Operation 3 through BTRCALL.
    ''' </summary>
    Public Overridable Function btrUpdate(ByVal Key_nr As KeyName) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Try
            StructtoDB(pBuffer)

            Dim FuncRet As Short = BTRCALL(3, Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

            If Key_nr >= 0 AndAlso FuncRet = 0 Then
                KBtoVar(pKeyBuffer, CType(Key_nr, Short))
            End If
            Return FuncRet
        Finally
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        End Try
    End Function

    ''' <summary>
    ''' Operation 4. No record data or key is sent, so the only thing that tells the engine which
    ''' record is meant is the position block.
    ''' </summary>
    Public Overridable Function btrDelete(ByVal ClientId As Byte()) As Short
        Return BTRCALLID(CType(4, Short), Me.pvPB, Nothing, CType(0, Short), IntPtr.Zero, CType(0, Short), CType(0, Short), ClientId)
    End Function
    ''' <summary>
    ''' Operation 4 through BTRCALL.
    ''' </summary>
    Public Overridable Function btrDelete() As Short
        Return BTRCALL(CType(4, Short), Me.pvPB, Nothing, CType(0, Short), IntPtr.Zero, CType(0, Short), CType(0, Short))
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock, which adds 0 to the operation code.
    ''' </summary>
    Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 5 plus the lock bias: 5 + 200 = 205 for a single no-wait lock. VartoKB receives
    ''' the key buffer and key number before the call. On status 0, DBtoStruct unpacks the record
    ''' and KBtoVar takes the returned key. On any other status, Fields and Keys keep their previous
    ''' values.
    ''' </summary>
    Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        ' An enum plus an Integer gives an Integer. The largest code built here, 400 + 5, fits
        ' easily into a Short.
        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 5, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 5 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrGetEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 5, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Operation 6 plus the lock bias. The key buffer is prepared, sent, and copied back on
    ''' success, as in btrGetEqual.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 6, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 6 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 6, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName) As Short
        Return btrGetNext(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Lets the caller keep one key buffer across a run of calls. When KeyBuffer is IntPtr.Zero, a
    ''' 255-byte buffer is allocated, seeded through VartoKB and handed back through the ByRef. This
    ''' method never frees it: the caller owns it and must release it with Marshal.FreeHGlobal.
    ''' KBtoVar is not called, so Keys does not follow the moves.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short

        ' Only the first call of a run, with KeyBuffer still zero, allocates and seeds the buffer.
        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Short))

            FuncRet = BTRCALLID(CType(Lock_Bias + 6, Short), Me.pvPB, pBuffer, BufferLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

            If FuncRet = 0 Then DBtoStruct(pBuffer, BufferLen)
        Else
            ' Later calls send the caller's buffer as the engine left it, without seeding it
            ' through VartoKB again.
            FuncRet = BTRCALLID(CType(Lock_Bias + 6, Short), Me.pvPB, pBuffer, BufferLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If FuncRet = 0 Then DBtoStruct(pBuffer, BufferLen)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 6 plus the bias through BTRCALL, with the same rules for owning the caller's key
    ''' buffer.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short

        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Short))

            FuncRet = BTRCALL(CType(Lock_Bias + 6, Short), Me.pvPB, pBuffer, BufferLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))

            If FuncRet = 0 Then DBtoStruct(pBuffer, BufferLen)
        Else
            FuncRet = BTRCALL(CType(Lock_Bias + 6, Short), Me.pvPB, pBuffer, BufferLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))
            If FuncRet = 0 Then DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock. KeyBuffer is passed on by reference, so a newly allocated
    ''' buffer reaches the caller.
    ''' </summary>
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetNext(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetNext(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 7 plus the lock bias, with the same buffer handling as btrGetNext.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 7, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 7 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 7, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName) As Short
        Return btrGetPrevious(Key_nr, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Operation 7 with a caller-owned key buffer. It is allocated and seeded on the first call
    ''' when zero and is never freed here.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short

        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Short))

            FuncRet = BTRCALLID(CType(Lock_Bias + 7, Short), Me.pvPB, pBuffer, BufferLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

            If FuncRet = 0 Then DBtoStruct(pBuffer, BufferLen)
        Else
            FuncRet = BTRCALLID(CType(Lock_Bias + 7, Short), Me.pvPB, pBuffer, BufferLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)
            If FuncRet = 0 Then DBtoStruct(pBuffer, BufferLen)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' BTRCALL form of the overload above, under the same ownership rule.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short

        If KeyBuffer.Equals(System.IntPtr.Zero) Then
            KeyBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
            VartoKB(KeyBuffer, CType(Key_nr, Short))

            FuncRet = BTRCALL(CType(Lock_Bias + 7, Short), Me.pvPB, pBuffer, BufferLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))

            If FuncRet = 0 Then DBtoStruct(pBuffer, BufferLen)
        Else
            FuncRet = BTRCALL(CType(Lock_Bias + 7, Short), Me.pvPB, pBuffer, BufferLen, KeyBuffer, Me.pbKBL, CType(Key_nr, Short))
            If FuncRet = 0 Then DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock and passes KeyBuffer on by reference.
    ''' </summary>
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr, ByVal ClientId As Byte()) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetPrevious(ByVal Key_nr As KeyName, ByRef KeyBuffer As IntPtr) As Short
        Return btrGetPrevious(Key_nr, KeyBuffer, RecordLocks.NoRecordLock)
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName) As Short
        Return btrGetGreater(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 8 plus the lock bias. The key buffer is prepared by VartoKB, and on status 0 both
    ''' the record and the returned key are taken over.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 8, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 8 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreater(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 8, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetGreaterThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 9 plus the lock bias, with the same buffer handling as btrGetGreater.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 9, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 9 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrGetGreaterThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 9, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThan(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 10 plus the lock bias. VartoKB prepares the key first, and the record and the key
    ''' are taken over only on status 0.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 10, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 10 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThan(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 10, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName) As Short
        Return btrGetLessThanOrEqual(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 11 plus the lock bias, with the same buffer handling as the other keyed reads.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 11, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 11 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrGetLessThanOrEqual(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))

        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 11, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName) As Short
        Return btrGetFirst(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 12 plus the lock bias. VartoKB is not called, so the key buffer goes in unfilled.
    ''' On status 0, KBtoVar copies whatever the engine returned in it, and DBtoStruct unpacks the
    ''' record.
    ''' </summary>
    Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 12, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 12 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrGetFirst(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 12, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName) As Short
        Return btrGetLast(Key_nr, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 13 plus the lock bias. As in btrGetFirst, the key buffer is not seeded before the
    ''' call.
    ''' </summary>
    Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 13, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 13 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrGetLast(ByVal Key_nr As KeyName, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 13, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Operation 15 with key number -1. On status 0, values are read from the data buffer at fixed
    ''' byte offsets: 16-bit values at 0 and 2, single bytes at 4 and 5, and a 32-bit count at 6.
    ''' The Cmmn_Read helpers take a pointer and a byte offset.
    ''' </summary>
    Public Overridable Function btrGetStat() As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)

        Dim FuncRet As Short = BTRCALL(CType(15, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, CType(-1, Short))

        ' Each assignment is guarded by the same status test, so on failure all five values keep
        ' what the last successful call stored.
        If FuncRet = 0 Then
            pvStatInfo.RecordLength = Cmmn_ReadInt16(pBuffer, 0)
        End If
        If FuncRet = 0 Then
            pvStatInfo.PageSize = Cmmn_ReadInt16(pBuffer, 2)
        End If
        If FuncRet = 0 Then
            pvStatInfo.NrOfIndexes = Cmmn_ReadByte(pBuffer, 4)
        End If
        If FuncRet = 0 Then
            pvStatInfo.FileVersion = Cmmn_ReadByte(pBuffer, 5)
        End If
        If FuncRet = 0 Then
            pvStatInfo.RecordCount = Cmmn_ReadInt32(pBuffer, 6)
        End If

        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function


    ''' <summary>
    ''' Operation 17, without a position block. Directory travels as a zero-terminated ANSI string
    ''' in the key buffer.
    ''' </summary>
    Public Overridable Function btrSetDirectory(ByVal ClientId As Byte()) As Short
        ' The buffer is sized from the ANSI byte count plus one. An empty Directory gives a
        ' one-byte buffer that holds only the terminator.
        Dim Buffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, Buffer, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory))
        ' Writes the terminator at the index equal to the byte count, just after the copied text.
        Cmmn_WriteByte(Buffer, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory), CType(0, Byte))
        ' CType(Nothing, Byte()) passes a null array where the position block would go, and the
        ' key length is 0.
        Dim FuncRet As Short = BTRCALLID(CType(17, Short), CType(Nothing, Byte()), IntPtr.Zero, CType(0, Short), Buffer, CType(0, Short), CType(0, Short), ClientId)

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Buffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' BTRCALL form of btrSetDirectory, with the same buffer built from Directory.
    ''' </summary>
    Public Overridable Function btrSetDirectory() As Short
        Dim Buffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Text.Encoding.Default.GetByteCount(Me.pvDirectory) + 1)
        System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Default.GetBytes(Me.pvDirectory), 0, Buffer, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory))
        Cmmn_WriteByte(Buffer, System.Text.Encoding.Default.GetByteCount(Me.pvDirectory), CType(0, Byte))
        Dim FuncRet As Short = BTRCALL(CType(17, Short), CType(Nothing, Byte()), IntPtr.Zero, CType(0, Short), Buffer, CType(0, Short), CType(0, Short))

        System.Runtime.InteropServices.Marshal.FreeHGlobal(Buffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 18 with Disk_Drive_nr as the key number. The 255-byte key buffer receives the
    ''' text, and PtrToStringAnsi reads it up to the first zero byte. On a nonzero status, Directory
    ''' keeps its previous value.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short, ByVal ClientId As Byte()) As Short
        Dim Buffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Dim FuncRet As Short = BTRCALLID(CType(18, Short), CType(Nothing, Byte()), IntPtr.Zero, CType(0, Short), Buffer, Me.pbKBL, Disk_Drive_nr, ClientId)

        If FuncRet = 0 Then
            Me.pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(Buffer)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Buffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 18 through BTRCALL, with the same handling of the result.
    ''' </summary>
    Public Overridable Function btrGetDirectory(ByVal Disk_Drive_nr As Short) As Short
        Dim Buffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Dim FuncRet As Short = BTRCALL(CType(18, Short), CType(Nothing, Byte()), IntPtr.Zero, CType(0, Short), Buffer, Me.pbKBL, Disk_Drive_nr)

        If FuncRet = 0 Then
            Me.pvDirectory = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(Buffer)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(Buffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 22. Position serves as the data buffer with length 4, so the caller must pass a
    ''' pointer to at least 4 writable bytes, such as one from AllocHGlobal(4). The pointer itself
    ''' is not reassigned despite ByRef, and the same memory can then go to btrGetDirectRecord or
    ''' btrUnlock.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr, ByVal ClientId As Byte()) As Short
        Return BTRCALLID(CType(22, Short), _
                         pvPB, Position, _
                         CType(4, Short), _
                         IntPtr.Zero, _
                         CType(0, Short), CType(0, Short), ClientId)
    End Function
    ''' <summary>
    ''' Operation 22 through BTRCALL.
    ''' </summary>
    Public Overridable Function btrGetPosition(ByRef Position As IntPtr) As Short
        Return BTRCALL(CType(22, Short), _
                       pvPB, Position, _
                       CType(4, Short), _
                       IntPtr.Zero, _
                       CType(0, Short), CType(0, Short))
    End Function
    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr) As Short
        Return btrGetDirectRecord(Key_nr, Position, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 23 plus the lock bias. The 4-byte position read from Position is placed at the
    ''' start of the data buffer, and the engine then overwrites that buffer with the record.
    ''' Position must point at a value obtained from btrGetPosition. The key buffer receives the
    ''' key, but Keys stays as it is.
    ''' </summary>
    Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim datalen As Short = 251
        Dim dataBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(datalen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        ' Copies 4 bytes from Position into offset 0 of the data buffer.
        Cmmn_WriteInt32(dataBuffer, 0, Cmmn_ReadInt32(Position, 0))
        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 23, Short), Me.pvPB, dataBuffer, datalen, pKeyBuffer, _
                                         Me.pbKBL, CType(Key_nr, Short), ClientId)
        If FuncRet = 0 Then
            ' Only the record is unpacked on success.
            DBtoStruct(dataBuffer, datalen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(dataBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' BTRCALL form of the overload above.
    ''' </summary>
    Public Overridable Overloads Function btrGetDirectRecord(ByVal Key_nr As KeyName, ByVal Position As IntPtr, ByVal Lock_Bias As RecordLocks) As Short
        Dim datalen As Short = 251
        Dim dataBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(datalen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Cmmn_WriteInt32(dataBuffer, 0, Cmmn_ReadInt32(Position, 0))
        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 23, Short), Me.pvPB, dataBuffer, datalen, pKeyBuffer, _
                                       Me.pbKBL, CType(Key_nr, Short))
        If FuncRet = 0 Then
            DBtoStruct(dataBuffer, datalen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(dataBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrStepNext(ByVal ClientId As Byte()) As Short
        Return btrStepNext(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrStepNext() As Short
        Return btrStepNext(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 24 plus the lock bias. No key buffer is sent and the key number is 0, so only
    ''' Fields changes, on status 0. Keys is never updated by step operations.
    ''' </summary>
    Public Overridable Overloads Function btrStepNext(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 24, Short), Me.pvPB, pBuffer, BufferLen, IntPtr.Zero, CType(0, Short), _
                                         CType(0, Short), ClientId)
        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 24 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrStepNext(ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 24, Short), Me.pvPB, pBuffer, BufferLen, IntPtr.Zero, CType(0, Short), _
                                       CType(0, Short))
        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 27 with UnlockKey as the key number. A zero pointer sends a data length of 0, and
    ''' any other pointer sends 4, the size of a position from btrGetPosition. For example,
    ''' AllMultipleRecordLocks (-2) with IntPtr.Zero sends key number -2 and no data.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr, ByVal ClientId As Byte()) As Short
        Dim FuncRet As Short
        Dim len As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then len = 0 Else len = 4
        FuncRet = BTRCALLID(CType(27, Short), _
           Me.pvPB, Position, CType(len, Short), _
           IntPtr.Zero, CType(0, Short), CType(UnlockKey, Short), ClientId)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 27 through BTRCALL, with the same length rule.
    ''' </summary>
    Public Overridable Function btrUnlock(ByVal UnlockKey As Unlock, ByVal Position As IntPtr) As Short
        Dim FuncRet As Short
        Dim len As Short
        If Position = Nothing OrElse Position = IntPtr.Zero Then len = 0 Else len = 4
        FuncRet = BTRCALL(CType(27, Short), _
           Me.pvPB, Position, CType(len, Short), _
           IntPtr.Zero, CType(0, Short), CType(UnlockKey, Short))
        Return FuncRet
    End Function

    ''' <summary>
    ''' Operation 30. Only the position block is passed.
    ''' </summary>
    Public Overridable Function btrClearOwner(ByVal ClientId As Byte()) As Short
        Return BTRCALLID(CType(30, Short), _
                         pvPB, IntPtr.Zero, _
                         CType(0, Short), _
                         IntPtr.Zero, _
                         CType(0, Short), CType(0, Short), ClientId)
    End Function
    ''' <summary>
    ''' Operation 30 through BTRCALL.
    ''' </summary>
    Public Overridable Function btrClearOwner() As Short
        Return BTRCALL(CType(30, Short), _
                       pvPB, IntPtr.Zero, _
                       CType(0, Short), _
                       IntPtr.Zero, _
                         CType(0, Short), CType(0, Short))
    End Function
    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrStepFirst(ByVal ClientId As Byte()) As Short
        Return btrStepFirst(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrStepFirst() As Short
        Return btrStepFirst(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 33 plus the lock bias, with no key buffer. On status 0 only Fields is filled.
    ''' </summary>
    Public Overridable Overloads Function btrStepFirst(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 33, Short), Me.pvPB, pBuffer, BufferLen, IntPtr.Zero, CType(0, Short), _
                                         CType(0, Short), ClientId)
        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 33 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrStepFirst(ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 33, Short), Me.pvPB, pBuffer, BufferLen, IntPtr.Zero, CType(0, Short), _
                                       CType(0, Short))
        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrStepLast(ByVal ClientId As Byte()) As Short
        Return btrStepLast(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrStepLast() As Short
        Return btrStepLast(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 34 plus the lock bias, with no key buffer.
    ''' </summary>
    Public Overridable Overloads Function btrStepLast(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 34, Short), Me.pvPB, pBuffer, BufferLen, IntPtr.Zero, CType(0, Short), _
                                         CType(0, Short), ClientId)
        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 34 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrStepLast(ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 34, Short), Me.pvPB, pBuffer, BufferLen, IntPtr.Zero, CType(0, Short), _
                                       CType(0, Short))
        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrStepPrevious(ByVal ClientId As Byte()) As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrStepPrevious() As Short
        Return btrStepPrevious(RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 35 plus the lock bias, with no key buffer.
    ''' </summary>
    Public Overridable Overloads Function btrStepPrevious(ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 35, Short), Me.pvPB, pBuffer, BufferLen, IntPtr.Zero, CType(0, Short), _
                                         CType(0, Short), ClientId)
        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 35 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrStepPrevious(ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 35, Short), Me.pvPB, pBuffer, BufferLen, IntPtr.Zero, CType(0, Short), _
                                       CType(0, Short))
        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Operation 40. Fields_ext must be set: a Nothing array fails at Length before anything is
    ''' allocated. VartoDB_ext receives the data buffer before the call. AmountInserted is read from
    ''' offset 0 of that buffer whatever the status returned.
    ''' </summary>
    Public Overridable Overloads Function btrInsertExtended(ByVal Key_nr As KeyName, ByVal ClientId As Byte()) As Short
        ' 253 bytes per entry, two more than the 251-byte record, plus 2. Ten entries give 2532
        ' bytes. 129 entries give 32639, the most that fits in a Short; at 130 or more, the
        ' conversion throws an OverflowException.
        Dim BufferLen As Short = CType(253 * Me.pvFieldsExtr.Length + 2, Short)
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoDB_ext(pBuffer)
        Dim FuncRet As Short = BTRCALLID(CType(40, Short), Me.pvPB, pBuffer, BufferLen, _
                                         pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

        ' Keys is updated only on status 0 with a non-negative key number.
        If Key_nr >= 0 AndAlso FuncRet = 0 Then
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pBuffer, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 40 through BTRCALL, with the same buffer size and the same rule for
    ''' AmountInserted.
    ''' </summary>
    Public Overridable Overloads Function btrInsertExtended(ByVal Key_nr As KeyName) As Short
        Dim BufferLen As Short = CType(253 * Me.pvFieldsExtr.Length + 2, Short)
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoDB_ext(pBuffer)
        Dim FuncRet As Short = BTRCALL(CType(40, Short), Me.pvPB, pBuffer, BufferLen, _
                                       pKeyBuffer, Me.pbKBL, CType(Key_nr, Short))

        If Key_nr >= 0 AndAlso FuncRet = 0 Then
            KBtoVar(pKeyBuffer, CType(Key_nr, Short))
        End If
        pvStatExt.AmountInserted = Cmmn_ReadInt16(pBuffer, 0)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Delegates with NoRecordLock.
    ''' </summary>
    Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal ClientId As Byte()) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock, ClientId)
    End Function
    Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short) As Short
        Return btrGetByPercentage(Key_nr, Percentage, RecordLocks.NoRecordLock)
    End Function
    ''' <summary>
    ''' Operation 44 plus the lock bias. Percentage goes in as a 16-bit value at offset 0 of the
    ''' data buffer, and on status 0 DBtoStruct reads the record from that same buffer. The key
    ''' buffer is neither seeded nor copied back, so Keys does not change.
    ''' </summary>
    Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Cmmn_WriteInt16(pBuffer, 0, Percentage)
        Dim FuncRet As Short = BTRCALLID(CType(Lock_Bias + 44, Short), Me.pvPB, pBuffer, BufferLen, _
                                         pKeyBuffer, Me.pbKBL, CType(Key_nr, Short), ClientId)

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 44 plus the bias, through BTRCALL.
    ''' </summary>
    Public Overridable Overloads Function btrGetByPercentage(ByVal Key_nr As KeyName, ByVal Percentage As Short, ByVal Lock_Bias As RecordLocks) As Short
        Dim BufferLen As Short = 251
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        Cmmn_WriteInt16(pBuffer, 0, Percentage)
        Dim FuncRet As Short = BTRCALL(CType(Lock_Bias + 44, Short), Me.pvPB, pBuffer, BufferLen, pKeyBuffer, Me.pbKBL, _
                                       CType(Key_nr, Short))

        If FuncRet = 0 Then
            DBtoStruct(pBuffer, BufferLen)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function

    ''' <summary>
    ''' Operation 45. VartoKB prepares the key, and the data buffer is only 4 bytes. On status 0,
    ''' the 16-bit value at offset 0 is written to Percentage. Otherwise Percentage keeps the
    ''' caller's value. No record is unpacked, so Fields does not change.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short, ByVal ClientId As Byte()) As Short
        Dim BufferLen As Short = 4
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))
        Dim FuncRet As Short = BTRCALLID(CType(45, Short), _
                                         Me.pvPB, pBuffer, CType(BufferLen, Short), _
                                         pKeyBuffer, Me.pbKBL, _
                                         CType(Key_nr, Short), ClientId)
        If FuncRet = 0 Then
            Percentage = Cmmn_ReadInt16(pBuffer, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
    ''' <summary>
    ''' Operation 45 through BTRCALL, with the same handling of Percentage.
    ''' </summary>
    Public Overridable Function btrFindPercentage(ByVal Key_nr As KeyName, ByRef Percentage As Short) As Short
        Dim BufferLen As Short = 4
        Dim pBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(BufferLen)
        Dim pKeyBuffer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(Me.pbKBL)
        VartoKB(pKeyBuffer, CType(Key_nr, Short))
        Dim FuncRet As Short = BTRCALL(CType(45, Short), _
                                       Me.pvPB, pBuffer, CType(BufferLen, Short), _
                                       pKeyBuffer, Me.pbKBL, _
                                       CType(Key_nr, Short))
        If FuncRet = 0 Then
            Percentage = Cmmn_ReadInt16(pBuffer, 0)
        End If
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pKeyBuffer)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
        Return FuncRet
    End Function
End Class

' Describes one fixed-size record of 2045 bytes as a managed structure, plus the managed field
' holders for its decoded values. FieldsClass_priv lays out a flat byte image. It starts with a
' three-character header. After that, each value is preceded by a single byte named as its
' nullable indicator. Byte and Char arrays are sized to the exact widths the layout needs. initi
' allocates the Byte arrays so that they fill their slots when marshaled. FieldsClass holds the
' same values as Decimal or String and raises PropertyChanged through INotifyPropertyChanged.
Partial Public Class BtrieveTable6
    ''' <summary>
    ''' Pack:=1 removes all alignment padding, so fields sit back to back in declaration order.
    ''' Size:=2045 fixes the total that Marshal.SizeOf reports. The declared widths add up to
    ''' exactly that total: the filler ends at offset 2044. Resizing or inserting any field shifts
    ''' every later offset, so the filler width or Size must change with it.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, _
                                         Pack:=1, Size:=2045)> _
    Friend Structure FieldsClass_priv
        ''' <summary>
        ''' The default CharSet for StructLayout is Ansi, so each marshaled Char takes one byte.
        ''' That makes the header occupy offsets 0 to 2. It is the only value with no indicator byte
        ''' in front of it.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=3)> Friend Header() As Char
        ''' <summary>
        ''' The number in each indicator's name equals its byte offset under this packing. Here, 3
        ''' follows the three header bytes. Each later name can be checked the same way, which shows
        ''' whether an edit has shifted the layout.
        ''' </summary>
        Friend z_003_bdsqlname_nullable As Byte
        ''' <summary>
        ''' 25 one-byte characters occupy offsets 4 to 28, which puts the next indicator at 29. Char
        ''' arrays pass through Ansi conversion when marshaled, unlike the Byte arrays in this
        ''' structure.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=25)> Friend NameValue() As Char
        ''' <summary>
        ''' Offset 29 follows the 25-byte name ending at 28.
        ''' </summary>
        Friend z_029_bdsqlcode_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=20)> Friend CodeValue() As Char
        ''' <summary>
        ''' Offset 50 follows the 20 characters at 30 to 49.
        ''' </summary>
        Friend z_050_bdsqlcode2_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=20)> Friend Code2Value() As Char
        Friend z_071_bdsqlcommis_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=2)> Friend CommisValue() As Char
        ''' <summary>
        ''' Offset 74 follows the two characters at 72 and 73.
        ''' </summary>
        Friend z_074_bdsqlzinr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=4)> Friend ZinrValue() As Byte
        Friend z_079_bdsqlabgerechnet_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend AbgerechnetValue() As Byte
        Friend z_081_bdsqlerlaubtewsnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=64)> Friend ErlaubtewsnrValue() As Char
        ''' <summary>
        ''' Offset 146 follows the 64 characters ending at 145.
        ''' </summary>
        Friend z_146_bdsqlbonsteuerungnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=2)> Friend BonsteuerungnrValue() As Byte
        ''' <summary>
        ''' From here on, most values are one byte wide, so one indicator plus one value advances
        ''' the offset by 2. For example, 149 leads to 151, then 153.
        ''' </summary>
        Friend z_149_bdsqlmwstre_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend MwstreValue() As Byte
        Friend z_151_bdsqlzeit_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend ZeitValue() As Byte
        Friend z_153_bdsqlpocketpcwsnr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=3)> Friend PocketpcwsnrValue() As Char
        Friend z_157_bdsqlfunkt2standard_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend Funkt2standardValue() As Byte
        Friend z_159_bdsqlbestand_nullable As Byte
        ''' <summary>
        ''' Two bytes at 160 and 161 put the next indicator at 162, a step of 3.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=2)> Friend BestandValue() As Byte
        Friend z_162_bdsqlfassungaufla0_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend Fassungaufla0Value() As Byte
        Friend z_164_bdsqllabestnichtaend_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend LabestnichtaendValue() As Byte
        Friend z_166_bdsqlumbulavorgabe_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend UmbulavorgabeValue() As Byte
        Friend z_168_bdsqlumbulavorgabev_nullable As Byte
        ''' <summary>
        ''' Two bytes at offsets 169 and 170.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=2)> Friend UmbulavorgabevValue() As Byte
        Friend z_171_bdsqlumbulavorgaben_nullable As Byte
        ''' <summary>
        ''' Two bytes at offsets 172 and 173, so the next indicator lands at 174.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=2)> Friend UmbulavorgabenValue() As Byte
        Friend z_174_bdsqlsond_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend SondValue() As Char
        Friend z_176_bdsqlbs_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend BsValue() As Byte
        Friend z_178_bdsqlpe_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend PeValue() As Byte
        Friend z_180_bdsqlev_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend EvValue() As Byte
        Friend z_182_bdsqlku_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend KuValue() As Byte
        Friend z_184_bdsqlai_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend AiValue() As Byte
        Friend z_186_bdsqlbr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend BrValue() As Byte
        Friend z_188_bdsqlsc_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend ScValue() As Byte
        Friend z_190_bdsqlvw_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend VwValue() As Byte
        Friend z_192_bdsqlbedentgelt_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend BedentgeltValue() As Byte
        Friend z_194_bdsqltinrsa_nullable As Byte
        ''' <summary>
        ''' Eight raw bytes at offsets 195 to 202, which puts the next indicator at 203.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=8)> Friend TinrsaValue() As Byte
        Friend z_203_bdsqlvorgabetinr_nullable As Byte
        ''' <summary>
        ''' Eight raw bytes at offsets 204 to 211, which puts the next indicator at 212.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=8)> Friend VorgabetinrValue() As Byte
        Friend z_212_bdsqlpersonalnr_nullable As Byte
        ''' <summary>
        ''' Four raw bytes at offsets 213 to 216.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=4)> Friend PersonalnrValue() As Byte
        Friend z_217_bdsqlladenr_nullable As Byte
        ''' <summary>
        ''' A single byte at 218. The one-byte pairs then resume at 219 and 221.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend LadenrValue() As Byte
        Friend z_219_bdsqlminus_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend MinusValue() As Byte
        Friend z_221_bdsqlrabattart_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend RabattartValue() As Byte
        Friend z_223_bdsqlprotkette_nullable As Byte
        ''' <summary>
        ''' 64 characters at offsets 224 to 287.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=64)> Friend ProtketteValue() As Char
        ''' <summary>
        ''' Offset 288 follows the 64 characters ending at 287.
        ''' </summary>
        Friend z_288_bdsqlinventurkette_nullable As Byte
        ''' <summary>
        ''' 64 characters at offsets 289 to 352.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=64)> Friend InventurketteValue() As Char
        ''' <summary>
        ''' From 353 to 454, the indicators step by 2, with one exception: the two-byte slot at 362
        ''' and 363 pushes the next indicator to 364.
        ''' </summary>
        Friend z_353_bdsqlketteumsatz0_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend Ketteumsatz0Value() As Byte
        Friend z_355_bdsqltiverschieben_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend TiverschiebenValue() As Byte
        Friend z_357_bdsqltigestaltung_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend TigestaltungValue() As Byte
        Friend z_359_bdsqlraumgestaltung_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend RaumgestaltungValue() As Byte
        Friend z_361_bdsqlvorgaberaumnr_nullable As Byte
        ''' <summary>
        ''' Two raw bytes at offsets 362 and 363.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=2)> Friend VorgaberaumnrValue() As Byte
        ''' <summary>
        ''' Offset 364, three after 361, because of the two-byte slot before it.
        ''' </summary>
        Friend z_364_bdsqlmitzistarten_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend MitzistartenValue() As Byte
        Friend z_366_bdsqlstammgaanzeigen_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend StammgaanzeigenValue() As Byte
        Friend z_368_bdsqlautotizuordnung_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend AutotizuordnungValue() As Byte
        Friend z_370_bdsqlmitbeltistarten_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend MitbeltistartenValue() As Byte
        Friend z_372_bdsqlscreenshot_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend ScreenshotValue() As Byte
        Friend z_374_bdsqltireservierung_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend TireservierungValue() As Byte
        Friend z_376_bdsqlrekorraendernza_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend RekorraendernzaValue() As Byte
        Friend z_378_bdsqlrekorraendheute_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend RekorraendheuteValue() As Byte
        Friend z_380_bdsqlrekorransfrueh_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend RekorransfruehValue() As Byte
        Friend z_382_bdsqlrekorransheute_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend RekorransheuteValue() As Byte
        Friend z_384_bdsqlrekorrrgstorno_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend RekorrrgstornoValue() As Byte
        Friend z_386_bdsqlsperrestoumbu_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend SperrestoumbuValue() As Byte
        Friend z_388_bdsqlumbutimitbon_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend UmbutimitbonValue() As Byte
        Friend z_390_bdsqlumbuti_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend UmbutiValue() As Byte
        Friend z_392_bdsqlumbuzi_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend UmbuziValue() As Byte
        Friend z_394_bdsqlumbuaufsati_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend UmbuaufsatiValue() As Byte
        Friend z_396_bdsqltiuebergabe_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend TiuebergabeValue() As Byte
        Friend z_398_bdsqltiuebernahme_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend TiuebernahmeValue() As Byte
        Friend z_400_bdsqlfassung_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend FassungValue() As Byte
        Friend z_402_bdsqlwareneingang_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend WareneingangValue() As Byte
        Friend z_404_bdsqlumbulager_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend UmbulagerValue() As Byte
        Friend z_406_bdsqlrechnung_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend RechnungValue() As Byte
        Friend z_408_bdsqlzwrechnung_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend ZwrechnungValue() As Byte
        ''' <summary>
        ''' The backing fields in FieldsClass start with this value.
        ''' </summary>
        Friend z_410_bdsqlabrsatisch_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend AbrsatischValue() As Byte
        Friend z_412_bdsqlzwbonsb_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend ZwbonsbValue() As Byte
        Friend z_414_bdsqlmaison_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend MaisonValue() As Byte
        Friend z_416_bdsqlnureigeneti_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend NureigenetiValue() As Byte
        Friend z_418_bdsqlalletiabrechnen_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend AlletiabrechnenValue() As Byte
        Friend z_420_bdsqlkartenwechsel_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend KartenwechselValue() As Byte
        Friend z_422_bdsqlsofortkorr_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend SofortkorrValue() As Byte
        Friend z_424_bdsqlbelegtetidruck_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend BelegtetidruckValue() As Byte
        Friend z_426_bdsqlkartei_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend KarteiValue() As Byte
        Friend z_428_bdsqladruebersicht_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend AdruebersichtValue() As Byte
        Friend z_430_bdsqlumsatzabfrage_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend UmsatzabfrageValue() As Byte
        Friend z_432_bdsqlanzahlung_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend AnzahlungValue() As Byte
        Friend z_434_bdsqlmenuebestuebern_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend MenuebestuebernValue() As Byte
        Friend z_436_bdsqlccjourn_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend CcjournValue() As Byte
        Friend z_438_bdsqlpgm_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend PgmValue() As Byte
        Friend z_440_bdsqlpreisaenderung_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend PreisaenderungValue() As Byte
        Friend z_442_bdsqlschankanabmeld_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend SchankanabmeldValue() As Byte
        Friend z_444_bdsqlschanktimode_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend SchanktimodeValue() As Byte
        Friend z_446_bdsqlchipauf_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend ChipaufValue() As Byte
        Friend z_448_bdsqlchiploe_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend ChiploeValue() As Byte
        Friend z_450_bdsqlchipdat_nullable As Byte
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend ChipdatValue() As Byte
        Friend z_452_bdsqlistbestand_nullable As Byte
        ''' <summary>
        ''' Offset 453 is the last one-byte value in the record.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1)> Friend IstbestandValue() As Byte
        ''' <summary>
        ''' Offset 454 follows the single byte at 453.
        ''' </summary>
        Friend z_454_bdsqlkurzschank_nullable As Byte
        ''' <summary>
        ''' Two characters at offsets 455 and 456. They are held as a String in FieldsClass.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=2)> Friend KurzschankValue() As Char
        Friend z_457_bdsqlkarte_nullable As Byte
        ''' <summary>
        ''' Four characters at offsets 458 to 461. They are held as a String in FieldsClass.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=4)> Friend KarteValue() As Char
        ''' <summary>
        ''' Offset 462 follows the four characters ending at 461. This is the only indicator whose
        ''' name lacks the sql part shared by the others.
        ''' </summary>
        Friend z_462_bdheutebarkassiert_nullable As Byte
        ''' <summary>
        ''' Five raw bytes at offsets 463 to 467. They are held as a Decimal in FieldsClass, not
        ''' converted here.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=5)> Friend BarkassiertValue() As Byte
        ''' <summary>
        ''' Offset 468 is the last indicator in the record.
        ''' </summary>
        Friend z_468_filler_nullable As Byte
        ''' <summary>
        ''' 1576 characters at offsets 469 to 2044 make the record end at exactly the 2045 bytes the
        ''' layout requires. Shrinking or widening any earlier field means adjusting this width by
        ''' the same amount.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, _
                                                  SizeConst:=1576)> Friend FillerValue() As Char

        ''' <summary>
        ''' Gives each Byte array a length equal to its SizeConst, so that the array fills its slot
        ''' exactly when the structure is marshaled. The Char arrays are not allocated here and keep
        ''' whatever reference they already hold. Because this is a Structure, calling initi on a
        ''' copy, such as one returned by a property or taken out of a collection, sizes only that
        ''' copy's arrays. Each ReDim replaces the array with a new zero-filled one, so calling it
        ''' again clears any bytes already stored.
        ''' </summary>
        Friend Sub initi()
            ' ReDim takes the upper bound, not the length, so 3 gives 4 elements, matching
            ' SizeConst 4.
            ReDim Me.ZinrValue(3)
            ReDim Me.AbgerechnetValue(0)
            ' Upper bound 1 gives two elements, matching SizeConst 2.
            ReDim Me.BonsteuerungnrValue(1)
            ReDim Me.MwstreValue(0)
            ReDim Me.ZeitValue(0)
            ReDim Me.Funkt2standardValue(0)
            ReDim Me.BestandValue(1)
            ReDim Me.Fassungaufla0Value(0)
            ReDim Me.LabestnichtaendValue(0)
            ReDim Me.UmbulavorgabeValue(0)
            ' Upper bound 1 gives two elements, for the two-byte slot at offsets 169 and 170.
            ReDim Me.UmbulavorgabevValue(1)
            ReDim Me.UmbulavorgabenValue(1)
            ReDim Me.BsValue(0)
            ReDim Me.PeValue(0)
            ReDim Me.EvValue(0)
            ReDim Me.KuValue(0)
            ReDim Me.AiValue(0)
            ReDim Me.BrValue(0)
            ReDim Me.ScValue(0)
            ReDim Me.VwValue(0)
            ReDim Me.BedentgeltValue(0)
            ' Upper bound 7 gives eight elements, matching SizeConst 8. The next line does the
            ' same for the other eight-byte slot.
            ReDim Me.TinrsaValue(7)
            ReDim Me.VorgabetinrValue(7)
            ' Upper bound 3 gives four elements, for the slot at offsets 213 to 216.
            ReDim Me.PersonalnrValue(3)
            ReDim Me.LadenrValue(0)
            ReDim Me.MinusValue(0)
            ReDim Me.RabattartValue(0)
            ReDim Me.Ketteumsatz0Value(0)
            ReDim Me.TiverschiebenValue(0)
            ReDim Me.TigestaltungValue(0)
            ReDim Me.RaumgestaltungValue(0)
            ' Upper bound 1 gives two elements, for offsets 362 and 363.
            ReDim Me.VorgaberaumnrValue(1)
            ReDim Me.MitzistartenValue(0)
            ReDim Me.StammgaanzeigenValue(0)
            ReDim Me.AutotizuordnungValue(0)
            ReDim Me.MitbeltistartenValue(0)
            ReDim Me.ScreenshotValue(0)
            ReDim Me.TireservierungValue(0)
            ReDim Me.RekorraendernzaValue(0)
            ReDim Me.RekorraendheuteValue(0)
            ReDim Me.RekorransfruehValue(0)
            ReDim Me.RekorransheuteValue(0)
            ReDim Me.RekorrrgstornoValue(0)
            ReDim Me.SperrestoumbuValue(0)
            ReDim Me.UmbutimitbonValue(0)
            ReDim Me.UmbutiValue(0)
            ReDim Me.UmbuziValue(0)
            ReDim Me.UmbuaufsatiValue(0)
            ReDim Me.TiuebergabeValue(0)
            ReDim Me.TiuebernahmeValue(0)
            ReDim Me.FassungValue(0)
            ReDim Me.WareneingangValue(0)
            ReDim Me.UmbulagerValue(0)
            ReDim Me.RechnungValue(0)
            ReDim Me.ZwrechnungValue(0)
            ReDim Me.AbrsatischValue(0)
            ReDim Me.ZwbonsbValue(0)
            ReDim Me.MaisonValue(0)
            ReDim Me.NureigenetiValue(0)
            ReDim Me.AlletiabrechnenValue(0)
            ReDim Me.KartenwechselValue(0)
            ReDim Me.SofortkorrValue(0)
            ReDim Me.BelegtetidruckValue(0)
            ReDim Me.KarteiValue(0)
            ReDim Me.AdruebersichtValue(0)
            ReDim Me.UmsatzabfrageValue(0)
            ReDim Me.AnzahlungValue(0)
            ReDim Me.MenuebestuebernValue(0)
            ReDim Me.CcjournValue(0)
            ReDim Me.PgmValue(0)
            ReDim Me.PreisaenderungValue(0)
            ReDim Me.SchankanabmeldValue(0)
            ReDim Me.SchanktimodeValue(0)
            ReDim Me.ChipaufValue(0)
            ReDim Me.ChiploeValue(0)
            ReDim Me.ChipdatValue(0)
            ReDim Me.IstbestandValue(0)
            ' Upper bound 4 gives five elements, matching SizeConst 5. It is the last Byte array
            ' in the layout, since the filler that follows is a Char array.
            ReDim Me.BarkassiertValue(4)

        End Sub
    End Structure

    Partial Public Class FieldsClass
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The managed values are typed by their slot: each value stored as a Byte array in the
        ''' record has a Decimal backing field, and each Char array has a String. For example, the
        ''' one-byte slot at offset 411 maps to this Decimal.
        ''' </summary>
        Private fldbdsqlabrsatisch_priv As Decimal
        Private fldbdsqlzwbonsb_priv As Decimal
        Private fldbdsqlmaison_priv As Decimal
        Private fldbdsqlnureigeneti_priv As Decimal
        Private fldbdsqlalletiabrechnen_priv As Decimal
        Private fldbdsqlkartenwechsel_priv As Decimal
        Private fldbdsqlsofortkorr_priv As Decimal
        Private fldbdsqlbelegtetidruck_priv As Decimal
        Private fldbdsqlkartei_priv As Decimal
        Private fldbdsqladruebersicht_priv As Decimal
        Private fldbdsqlumsatzabfrage_priv As Decimal
        Private fldbdsqlanzahlung_priv As Decimal
        Private fldbdsqlmenuebestuebern_priv As Decimal
        Private fldbdsqlccjourn_priv As Decimal
        Private fldbdsqlpgm_priv As Decimal
        Private fldbdsqlpreisaenderung_priv As Decimal
        Private fldbdsqlschankanabmeld_priv As Decimal
        Private fldbdsqlschanktimode_priv As Decimal
        Private fldbdsqlchipauf_priv As Decimal
        Private fldbdsqlchiploe_priv As Decimal
        Private fldbdsqlchipdat_priv As Decimal
        ''' <summary>
        ''' This is the last Decimal that mirrors a one-byte slot (offset 453).
        ''' </summary>
        Private fldbdsqlistbestand_priv As Decimal
        ''' <summary>
        ''' A String for the two-character slot at offsets 455 and 456.
        ''' </summary>
        Private fldbdsqlkurzschank_priv As String
        ''' <summary>
        ''' A String for the four-character slot at offsets 458 to 461.
        ''' </summary>
        Private fldbdsqlkarte_priv As String
        ''' <summary>
        ''' A Decimal for the five-byte slot at offsets 463 to 467, the widest Byte array in the
        ''' record.
        ''' </summary>
        Private fldbdheutebarkassiert_priv As Decimal
        ''' <summary>
        ''' A String for the 1576-character slot that pads the record to 2045 bytes.
        ''' </summary>
        Private fldfiller_priv As String


        ''' <summary>
        ''' This event is the single member required by INotifyPropertyChanged. Binding clients
        ''' subscribe to it to learn when one of the values above changes.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    End Class

End Class

Option Explicit On

Imports System.Runtime.InteropServices

Partial Public Class BtrieveFile3

#Region "FieldsClass"

#Region "Fields"

    <StructLayoutAttribute(LayoutKind.Sequential, Size:=1200, CharSet:=CharSet.Ansi, Pack:=1)> _
    Partial Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Layout of one 1200-byte record. Pack 1 places every field directly after the one before
        ''' it with no padding, so the order and SizeConst of the fields below fix each field's byte
        ''' offset in the record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Name As Char()
        ''' <summary>
        ''' The z_ fields are plain Byte values, not arrays, so each takes exactly one byte and
        ''' needs no MarshalAs attribute. The number in each z_ name matches that field's zero-based
        ''' offset. Name fills 0–1, so this byte is at 2. After any change to the layout, comparing
        ''' each name with the sum of the widths before it quickly confirms that every later offset
        ''' is still in place.
        ''' </summary>
        Friend z_002_faname_nullable As Byte
        ''' <summary>
        ''' Although named as a count, this field is 25 characters of text rather than a binary
        ''' number, so any numeric use has to parse it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=25)> Friend UserCount As Char()
        ''' <summary>
        ''' UserCount's 25 characters fill 3–27, and 3 + 25 = 28, so this byte is at 28, which
        ''' matches the number in its name.
        ''' </summary>
        Friend z_028_faanzuser_nullable As Byte
        ''' <summary>
        ''' This count is two raw bytes at offsets 29–30; their byte order and encoding are decided
        ''' by the code that reads them, not by this layout.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CashDeskCount As Byte()
        ''' <summary>
        ''' This byte is at offset 31, right after CashDeskCount ends at 30. CashDeskCount is a Byte
        ''' array, so its two bytes are copied unchanged. The Char arrays in this structure go
        ''' through ANSI conversion instead.
        ''' </summary>
        Friend z_031_faanzkassen_nullable As Byte
        ''' <summary>
        ''' License6 is at 32–33. Because it is a Byte array, marshaling does no character
        ''' conversion, so a value held as text has to be turned into two bytes by the caller before
        ''' it is stored.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend License6 As Byte()
        ''' <summary>
        ''' This byte is at 34, which closes the License6 pair. The next field starts at 35.
        ''' </summary>
        Friend z_034_falizenznr6_nullable As Byte
        ''' <summary>
        ''' ExpiryDate is four raw bytes at 35–38. This layout does not say how those bytes encode a
        ''' date, so their meaning depends entirely on the code that reads and writes them.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ExpiryDate As Byte()
        Friend z_039_faablaufdatum_nullable As Byte
        ''' <summary>
        ''' DemoVersion is four raw bytes at 40–43, straight after the byte at 39. Its own byte is
        ''' therefore at 44.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DemoVersion As Byte()
        Friend z_044_fademoversion_nullable As Byte
        ''' <summary>
        ''' License12 is declared as a one-element array rather than a single Byte. It has to be
        ''' supplied as an array when the structure is marshaled, and it comes back as a one-element
        ''' array when a record is read into the structure.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend License12 As Byte()
        Friend z_046_falizenznr12_nullable As Byte
        ''' <summary>
        ''' Place is 12 characters at offsets 47–58; longer text must be cut to 12 characters before
        ''' it is stored.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Place As Char()
        ''' <summary>
        ''' Place's 12 characters run from 47 to 58, so this byte is at 59.
        ''' </summary>
        Friend z_059_faort_nullable As Byte
        ''' <summary>
        ''' State is 30 characters at offsets 60–89.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend State As Char()
        ''' <summary>
        ''' This byte is at 90, after State's 30 characters at 60–89.
        ''' </summary>
        Friend z_090_fastaat_nullable As Byte
        ''' <summary>
        ''' Operation is three characters at 91–93. Under CharSet.Ansi each Char becomes one byte in
        ''' the record, so three characters take three bytes, not six.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Operation As Char()
        ''' <summary>
        ''' This byte is at 94. The seven characters of ModuleStorageBasis begin right after it, at
        ''' 95.
        ''' </summary>
        Friend z_094_fabetrieb_nullable As Byte
        ''' <summary>
        ''' ModuleStorageBasis is 7 characters at offsets 95–101, unlike the single-byte module
        ''' entries that follow it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> Friend ModuleStorageBasis As Char()
        ''' <summary>
        ''' This byte is at 102, right after ModuleStorageBasis ends at 101. The module pairs begin
        ''' at 103.
        ''' </summary>
        Friend z_102_famodullagerbasis_nullable As Byte
        ''' <summary>
        ''' Most module entries from here on are one byte plus their one-byte field, so each pair
        ''' takes two bytes. For example, ModuleStorageControl is at 103 and its byte is at 104.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleStorageControl As Byte()
        Friend z_104_famodullagerkontr_nullable As Byte
        ''' <summary>
        ''' ModuleStoragePurchase is at 105 and its byte at 106. The next module entries go on in
        ''' the same two-byte steps.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleStoragePurchase As Byte()
        Friend z_106_famodullagereinkauf_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleLabels As Byte()
        Friend z_108_famoduletiketten_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleMobileInventory As Byte()
        Friend z_110_famodulmobileinv_nullable As Byte
        ''' <summary>
        ''' ModuleImportSupplier is at 111 and its byte at 112.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleImportSupplier As Byte()
        Friend z_112_famodulimportlief_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModulePck As Byte()
        Friend z_114_famodulpck_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleCabinet As Byte()
        Friend z_116_famodulschank_nullable As Byte
        ''' <summary>
        ''' ModuleScConnect is at 117 and its byte at 118. It is the last pair in the odd-value,
        ''' even-byte pattern that began at 103; the two-byte entry after it breaks that pattern.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScConnect As Byte()
        Friend z_118_famodulsc_anschl_nullable As Byte
        ''' <summary>
        ''' ModuleScWalla is two bytes wide (119–120), so its byte is at 121 and every later pair
        ''' shifts by one. The other two-byte entries in this block have the same effect.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ModuleScWalla As Byte()
        Friend z_121_famodulsc_walla_nullable As Byte
        ''' <summary>
        ''' After the shift, the single-byte values fall on even offsets. ModuleScNoris is at 122
        ''' and its byte at 123, and the next entries keep this pattern.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScNoris As Byte()
        Friend z_123_famodulsc_noris_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScHartek1 As Byte()
        Friend z_125_famodulsc_hartek1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScHartekAlt As Byte()
        Friend z_127_famodulsc_hartekalt_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScHartek2 As Byte()
        Friend z_129_famodulsc_hartek2_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScElResta As Byte()
        Friend z_131_famodulsc_elresta_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScNews As Byte()
        Friend z_133_famodulsc_news_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScGruber As Byte()
        Friend z_135_famodulsc_gruber_nullable As Byte
        ''' <summary>
        ''' ModuleScE8 is at 136 and ModuleScE9 at 138. Each is followed by its own byte, at 137 and
        ''' 139.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScE8 As Byte()
        Friend z_137_famodulsc_e8_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScE9 As Byte()
        Friend z_139_famodulsc_e9_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScTbtAlt As Byte()
        Friend z_141_famodulsc_tbtalt_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScTbt As Byte()
        Friend z_143_famodulsc_tbt_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScAddimat As Byte()
        Friend z_145_famodulsc_addimat_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScMelitta As Byte()
        Friend z_147_famodulsc_melitta_nullable As Byte
        ''' <summary>
        ''' ModuleScDin66019 is at 148 and its byte at 149, which closes the run of single-byte Sc
        ''' entries.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScDin66019 As Byte()
        Friend z_149_famodulsc_din66019_nullable As Byte
        ''' <summary>
        ''' ModuleChip is at 150 and its byte at 151. ModuleChipConnect follows at 152.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleChip As Byte()
        Friend z_151_famodulchip_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleChipConnect As Byte()
        Friend z_153_famodulchip_anschl_nullable As Byte
        ''' <summary>
        ''' ModuleChipEvis is two bytes at 154–155, with its byte at 156.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ModuleChipEvis As Byte()
        Friend z_156_famodulchip_evis_nullable As Byte
        ''' <summary>
        ''' ModuleChipDialock is at 157 and its byte at 158. Single bytes resume here after
        ''' ModuleChipEvis widened the layout, so the values are on odd offsets again.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleChipDialock As Byte()
        Friend z_158_famodulchip_dialock_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleChipKaba As Byte()
        Friend z_160_famodulchip_kaba_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleChipKaufmann As Byte()
        Friend z_162_famodulchip_kaufmann_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleChipGantner As Byte()
        Friend z_164_famodulchip_gantner_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleChipDallmayr As Byte()
        Friend z_166_famodulchip_dallmayr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleChipSiemens As Byte()
        Friend z_168_famodulchip_siemens_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleChipOrderC As Byte()
        Friend z_170_famodulchip_orderc_nullable As Byte
        ''' <summary>
        ''' ModuleCc is at 171 and its byte at 172. ModuleCcConnect follows at 173.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleCc As Byte()
        Friend z_172_famodulcc_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleCcConnect As Byte()
        Friend z_174_famodulcc_anschl_nullable As Byte
        ''' <summary>
        ''' ModuleCcKiew is two bytes at 175–176, with its byte at 177. This two-byte entry moves
        ''' every later offset along by one again, so ModuleCcPepper is at 178.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ModuleCcKiew As Byte()
        Friend z_177_famodulcc_kiew_nullable As Byte
        ''' <summary>
        ''' ModuleCcPepper is at 178 and its byte at 179. The radio entries start at 180.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleCcPepper As Byte()
        Friend z_179_famodulcc_pepper_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleRadio As Byte()
        Friend z_181_famodulfunk_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleRadioPpc As Byte()
        Friend z_183_famodulfunk_ppc_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleRadioOmdonmax As Byte()
        Friend z_185_famodulfunk_omdonmax_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleRadioOmsol As Byte()
        Friend z_187_famodulfunk_omsol_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleRadioConnect As Byte()
        Friend z_189_famodulfunk_anschl_nullable As Byte
        ''' <summary>
        ''' ModuleRadioChConnect is two bytes at 190–191, with its byte at 192.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ModuleRadioChConnect As Byte()
        Friend z_192_famodulfunkch_anschl_nullable As Byte
        ''' <summary>
        ''' ModuleECard is two bytes at 193–194, with its byte at 195. It directly follows another
        ''' two-byte entry, so two widened pairs sit side by side here.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ModuleECard As Byte()
        Friend z_195_famodulekarte_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleECardConnect As Byte()
        Friend z_197_famodulekarte_anschl_nullable As Byte
        ''' <summary>
        ''' ModuleECardIpad is two bytes at 198–199, with its byte at 200.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ModuleECardIpad As Byte()
        Friend z_200_famodulekarte_ipad_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScale As Byte()
        Friend z_202_famodulwaage_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScaleConnect As Byte()
        Friend z_204_famodulwaage_anschl_nullable As Byte
        ''' <summary>
        ''' ModuleScale0204 is two bytes at 205–206, with its byte at 207.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ModuleScale0204 As Byte()
        Friend z_207_famodulwaage_0204_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScanner As Byte()
        Friend z_209_famodulscanner_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleScannerConnect As Byte()
        Friend z_211_famodulscan_anschl_nullable As Byte
        ''' <summary>
        ''' ModuleTableGroups is two bytes at 212–213, with its byte at 214.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ModuleTableGroups As Byte()
        Friend z_214_famodultischgr_nullable As Byte
        ''' <summary>
        ''' ModuleHotel is at 215. The fifteen hotel entries up to ModuleHotelAnzzi are all single
        ''' bytes, so their values run in steps of two from 215 to 243, with their bytes at 216 to
        ''' 244.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotel As Byte()
        Friend z_216_famodulhotel_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelLima As Byte()
        Friend z_218_famodulhot_lima_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelFidelio As Byte()
        Friend z_220_famodulhot_fidelio_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelGastrodat As Byte()
        Friend z_222_famodulhot_gastrodat_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelAida As Byte()
        Friend z_224_famodulhot_aida_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelProtel As Byte()
        Friend z_226_famodulhot_protel_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelHotcom As Byte()
        Friend z_228_famodulhot_hotcom_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelGalretor As Byte()
        Friend z_230_famodulhot_galretor_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelBap As Byte()
        Friend z_232_famodulhot_bap_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelElite As Byte()
        Friend z_234_famodulhot_elite_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelCasa As Byte()
        Friend z_236_famodulhot_casa_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelCasaNeu As Byte()
        Friend z_238_famodulhot_casaneu_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelGms As Byte()
        Friend z_240_famodulhot_gms_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelHogatex As Byte()
        Friend z_242_famodulhot_hogatex_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelAnzzi As Byte()
        Friend z_244_famodulhot_anzzi_nullable As Byte
        ''' <summary>
        ''' ModuleTires is at 245. From ModuleHotel at 215 through ModuleChipBalanceCard at 289,
        ''' every entry is one byte, so each value is at an odd offset.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleTires As Byte()
        Friend z_246_famodultires_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleCashBook As Byte()
        Friend z_248_famodulkassabuch_nullable As Byte
        ''' <summary>
        ''' ModuleAccounting is at 249. The four accounting entries after it follow at 251, 253, 255
        ''' and 257.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleAccounting As Byte()
        Friend z_250_famodulfibu_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleAccountingIkra As Byte()
        Friend z_252_famodulfibu_ikra_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleAccountingMettler As Byte()
        Friend z_254_famodulfibu_mettler_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleAccountingNavision As Byte()
        Friend z_256_famodulfibu_navision_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleAccountingWinline As Byte()
        Friend z_258_famodulfibu_winline_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleBulkFunction As Byte()
        Friend z_260_famodulsammelfunkt_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleMb As Byte()
        Friend z_262_famodulmb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleBranchAdmin As Byte()
        Friend z_264_famodulfilialverw_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleImportArticle As Byte()
        Friend z_266_famodulimportar_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleCustomerDispatch As Byte()
        Friend z_268_famodulkdisp_nullable As Byte
        ''' <summary>
        ''' ModuleStorage is at 269 and its byte at 270.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleStorage As Byte()
        Friend z_270_falager_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleEkvk As Byte()
        Friend z_272_faekvk_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleInventoryEntry As Byte()
        Friend z_274_fainveintragen_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleOrderMinCheck As Byte()
        Friend z_276_fabestklmindpruefen_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleOrderMinusCheck As Byte()
        Friend z_278_fabestminuspruefen_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleMobileInv As Byte()
        Friend z_280_famobileinv_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleWarehouseSelection As Byte()
        Friend z_282_fawelagerauswahl_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleDuplicateVersion As Byte()
        Friend z_284_faduplikatfassung_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModulePckGeneral As Byte()
        Friend z_286_fapck_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModulePckImport As Byte()
        Friend z_288_fapckimportar_nullable As Byte
        ''' <summary>
        ''' ModuleChipBalanceCard is at 289 and its byte at 290. It ends the unbroken single-byte
        ''' run that started at 215.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleChipBalanceCard As Byte()
        Friend z_290_fachipsaldeninkartei_nullable As Byte
        ''' <summary>
        ''' Settings that follow the module block keep the same value-then-byte pattern; mixed
        ''' widths of one, two and eight bytes mean each offset has to be counted from the previous
        ''' field.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HotelSetting As Byte()
        Friend z_292_fahotel_nullable As Byte
        ''' <summary>
        ''' FidelioBookingRg is two bytes at 293–294, with its byte at 295.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend FidelioBookingRg As Byte()
        Friend z_295_fafidelioverbuchenrg_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ProtelPrebeneHotel As Byte()
        Friend z_297_faprotelprebenehotel_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HotelBookingKi As Byte()
        Friend z_299_fahotelverbuchenki_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HotelBookingArt As Byte()
        Friend z_301_fahotelverbuart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend HotelCheckoutCheck As Byte()
        Friend z_303_fahotelcheckoutpruef_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccountingSetting As Byte()
        Friend z_305_fafibu_nullable As Byte
        ''' <summary>
        ''' CollectiveReceiptType is two bytes at 306–307, with its byte at 308.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CollectiveReceiptType As Byte()
        Friend z_308_fasammelrgart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CollectiveReceiptDateRange As Byte()
        Friend z_310_fasammelrgvonbisdat_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CollectiveReceiptUpcharge As Byte()
        Friend z_312_fasammelraufzi_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OperationAdministration As Byte()
        Friend z_314_fabetriebsverwaltung_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend OperationType As Byte()
        Friend z_316_fabetriebsart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BranchImportLa As Byte()
        Friend z_318_fafilialverwimportla_nullable As Byte
        ''' <summary>
        ''' PasswordSpecial is one raw byte at 319 and its byte at 320. The block of ten-character
        ''' password slots starts right after it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PasswordSpecial As Byte()
        Friend z_320_fapasswortspezial_nullable As Byte
        ''' <summary>
        ''' Each password slot is exactly 10 characters, with PasswordChief at offsets 321–330.
        ''' Shorter entries must be padded to 10 elements before marshaling, and longer ones are not
        ''' accepted.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PasswordChief As Char()
        Friend z_331_fapasswortchef_nullable As Byte
        ''' <summary>
        ''' Each password slot plus its following byte takes 11 bytes. Slot n therefore starts at
        ''' 321 + 11 × (n − 1), with PasswordChief as slot 1. For example, Password5 is at 321 + 44
        ''' = 365 and runs to 374.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Password2 As Char()
        Friend z_342_fapasswort2_nullable As Byte
        ''' <summary>
        ''' Password3 is at 343–352 and its byte at 353, which agrees with 321 + 11 × 2 = 343.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Password3 As Char()
        Friend z_353_fapasswort3_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Password4 As Char()
        Friend z_364_fapasswort4_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Password5 As Char()
        Friend z_375_fapasswort5_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Password6 As Char()
        Friend z_386_fapasswort6_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Password7 As Char()
        Friend z_397_fapasswort7_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Password8 As Char()
        Friend z_408_fapasswort8_nullable As Byte
        ''' <summary>
        ''' Password9 is at 409–418, from 321 + 11 × 8 = 409, and its byte is at 419. Like the other
        ''' slots, it goes through ANSI conversion, so each character is stored as one byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Password9 As Char()
        Friend z_419_fapasswort9_nullable As Byte
        ''' <summary>
        ''' PriceLevelAbs is 10 characters at offsets 420–429, while the other price level entries
        ''' below are one character each.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PriceLevelAbs As Char()
        Friend z_430_fabsprebene_nullable As Byte
        ''' <summary>
        ''' PriceLevelPe is one character at 431. The eight one-character price level entries from
        ''' Pe to Fa fall at 431, 433 and so on up to 445, each followed by its byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceLevelPe As Char()
        Friend z_432_fapeprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceLevelEv As Char()
        Friend z_434_faevprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceLevelKu As Char()
        Friend z_436_fakuprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceLevelAi As Char()
        Friend z_438_faaiprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceLevelBr As Char()
        Friend z_440_fabrprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceLevelSc As Char()
        Friend z_442_fascprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceLevelVw As Char()
        Friend z_444_favwprebene_nullable As Byte
        ''' <summary>
        ''' PriceLevelFa is at 445 and its byte at 446, which ends the price level block.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PriceLevelFa As Char()
        Friend z_446_fafaprebene_nullable As Byte
        ''' <summary>
        ''' CallPriceAbs1 is a single character, while the CallPrice entries after it are two raw
        ''' bytes each, so they cannot be handled the same way.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend CallPriceAbs1 As Char()
        Friend z_448_fabsprozvonpreis1_nullable As Byte
        ''' <summary>
        ''' Each two-byte CallPrice entry plus its byte takes three bytes, so the eight entries
        ''' start at 449, 452, 455 and so on. CallPricePe1 is at 449–450 and its byte at 451.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CallPricePe1 As Byte()
        Friend z_451_fapeprozvonpreis1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CallPriceEv1 As Byte()
        Friend z_454_faevprozvonpreis1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CallPriceKu1 As Byte()
        Friend z_457_fakuprozvonpreis1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CallPriceAi1 As Byte()
        Friend z_460_faaiprozvonpreis1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CallPriceBr1 As Byte()
        Friend z_463_fabrprozvonpreis1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CallPriceSc1 As Byte()
        Friend z_466_fascprozvonpreis1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CallPriceVw1 As Byte()
        Friend z_469_favwprozvonpreis1_nullable As Byte
        ''' <summary>
        ''' CallPriceFa1 is at 470–471, from 449 + 3 × 7 = 470, and its byte is at 472.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CallPriceFa1 As Byte()
        Friend z_472_fafaprozvonpreis1_nullable As Byte
        ''' <summary>
        ''' SortGas is two bytes at 473–474, with its byte at 475. The two one-byte sort entries
        ''' after it are at 476 and 478.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SortGas As Byte()
        Friend z_475_fagasort_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SortAr As Byte()
        Friend z_477_faarsort_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SortJederAufJedenTisch As Byte()
        Friend z_479_fajederaufjedentisch_nullable As Byte
        ''' <summary>
        ''' TinRv is one raw byte at 480, with its byte at 481. It is the last single byte before
        ''' the eight-byte TinRb.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TinRv As Byte()
        Friend z_481_fatinrv_nullable As Byte
        ''' <summary>
        ''' TinRb is 8 raw bytes at offsets 482–489, and RefreshTableType after it is also 8 bytes,
        ''' at 491–498.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TinRb As Byte()
        Friend z_490_fatinrb_nullable As Byte
        ''' <summary>
        ''' RefreshTableType is at 491–498 and its byte at 499.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RefreshTableType As Byte()
        Friend z_499_farefreshtischart_nullable As Byte
        ''' <summary>
        ''' PosRegister is at 500 and PosSecondRegister at 502. Each is one byte followed by its own
        ''' byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PosRegister As Byte()
        Friend z_501_faposregetr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PosSecondRegister As Byte()
        Friend z_503_faposzwregetr_nullable As Byte
        ''' <summary>
        ''' DuplicateAmount is a single raw byte at 504, so any amount it holds fits in one byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DuplicateAmount As Byte()
        Friend z_505_faduplikatabbetrag_nullable As Byte
        ''' <summary>
        ''' TableTransfer is four raw bytes at 506–509, with its byte at 510.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TableTransfer As Byte()
        Friend z_510_fatischueb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SalesTransfer As Byte()
        Friend z_512_faumsatzueb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FirstTableCard As Byte()
        Friend z_514_faersterstischkartei_nullable As Byte
        ''' <summary>
        ''' FirstTableName is eight raw bytes at 515–522, with its byte at 523. Because it is a Byte
        ''' array, no ANSI conversion happens, so any name text has to be turned into exactly eight
        ''' bytes by the caller.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FirstTableName As Byte()
        Friend z_523_faerstertischname_nullable As Byte
        ''' <summary>
        ''' Price1Usage is eight raw bytes at 524–531, with its byte at 532.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Price1Usage As Byte()
        Friend z_532_fapreis1verw_nullable As Byte
        ''' <summary>
        ''' SwitchMwLevel is at 533, TibarForm at 535 and KiForm at 537. Each is one byte, and their
        ''' bytes are at 534, 536 and 538.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SwitchMwLevel As Byte()
        Friend z_534_faswitchmwebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TibarForm As Byte()
        Friend z_536_fatibarformular_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend KiForm As Byte()
        Friend z_538_fakiformular_nullable As Byte
        ''' <summary>
        ''' TimeStartArNr is one character of text at 539, while TimeEndArNr after it is three raw
        ''' bytes at 541–543.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TimeStartArNr As Char()
        Friend z_540_fazeitstartarnr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend TimeEndArNr As Byte()
        Friend z_544_fazeitendearnr_nullable As Byte
        ''' <summary>
        ''' The date and time entries below are raw byte arrays of three, four or five bytes with no
        ''' conversion here. For example, LastGaaEndDate takes 554–558 and LastGaaEndTime takes
        ''' 560–563.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend LastAraEndDate As Byte()
        ''' <summary>
        ''' This byte is at 548, after the three bytes of LastAraEndDate at 545–547. LastAraEndTime
        ''' follows at 549–552.
        ''' </summary>
        Friend z_548_faomletztearaenddate_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LastAraEndTime As Byte()
        Friend z_553_faomletztearaendtime_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend LastGaaEndDate As Byte()
        Friend z_559_faomletztegaaenddate_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LastGaaEndTime As Byte()
        Friend z_564_faomletztegaaendtime_nullable As Byte
        ''' <summary>
        ''' LastBdaEndDate is five bytes at 565–569 and LastBdaEndTime is four bytes at 571–574.
        ''' These are the same widths as the Gaa pair above them.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend LastBdaEndDate As Byte()
        Friend z_570_faomletztebdaenddate_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LastBdaEndTime As Byte()
        Friend z_575_faomletztebdaendtime_nullable As Byte
        ''' <summary>
        ''' BonierLimit is five raw bytes at 576–580.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)> Friend BonierLimit As Byte()
        Friend z_581_fabonierlimit_nullable As Byte
        ''' <summary>
        ''' BonLimitForwardAmount is one byte at 582, while BonLimitBlockAmount after it is four
        ''' bytes at 584–587. The two amounts therefore cannot be read with the same width.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BonLimitForwardAmount As Byte()
        Friend z_583_fabonlimhinwabbetr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BonLimitBlockAmount As Byte()
        Friend z_588_fabonlimsperreabbetr_nullable As Byte
        ''' <summary>
        ''' BonLimitArNr is four raw bytes at 589–592, with its byte at 593.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BonLimitArNr As Byte()
        Friend z_593_fabonlimarnr_nullable As Byte
        ''' <summary>
        ''' BonLimitTinr is three raw bytes at 594–596, with its byte at 597.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend BonLimitTinr As Byte()
        Friend z_597_fabonlimtinr_nullable As Byte
        ''' <summary>
        ''' BonLimitShortCode is nine raw bytes at 598–606.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend BonLimitShortCode As Byte()
        Friend z_607_fabonlimzakurz_nullable As Byte
        ''' <summary>
        ''' BdabrWg is two characters at 608–609, with its byte at 610. It is text that goes through
        ''' ANSI conversion, unlike the raw byte arrays around it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BdabrWg As Char()
        Friend z_610_fabdabrwg_nullable As Byte
        ''' <summary>
        ''' The nine one-byte Bdabr entries from BdabrStornoBons to BdabrMerge are at 611, 613 and
        ''' so on up to 627, each followed by its byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BdabrStornoBons As Byte()
        Friend z_612_fabdabrstornobons_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BdabrServiceCharge As Byte()
        Friend z_614_fabdabrbedentgelt_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BdabrTimeTracking As Byte()
        Friend z_616_fabdabrzeiterfassung_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BdabrHouseVouchers As Byte()
        Friend z_618_fabdabrhausbelege_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BdabrRoomTotal As Byte()
        Friend z_620_fabdabrzimmersumme_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BdabrFile As Byte()
        Friend z_622_fabdabrfile_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BdabrIsEntry As Byte()
        Friend z_624_fabdabristeingabe_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BdabrIsEntry1x As Byte()
        Friend z_626_fabdabristeingabe1x_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BdabrMerge As Byte()
        Friend z_628_fabdabrzusammenf_nullable As Byte
        ''' <summary>
        ''' The brackets are needed because Date is a Visual Basic keyword; they are not part of the
        ''' field name. The field is a single byte at 629.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend [Date] As Byte()
        Friend z_630_fadatum_nullable As Byte
        ''' <summary>
        ''' TaType is four raw bytes at 631–634, with its byte at 635.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TaType As Byte()
        Friend z_635_fataart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaTime As Byte()
        Friend z_637_fatauhrz_nullable As Byte
        ''' <summary>
        ''' TaBdabr is three raw bytes at 638–640, with its byte at 641. TaBdabrCopies follows at
        ''' 642.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend TaBdabr As Byte()
        Friend z_641_fatabdabr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaBdabrCopies As Byte()
        Friend z_643_fatabdabrcopies_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaBdabrDetails As Byte()
        Friend z_645_fatabdabrdetails_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaDayPrint As Byte()
        Friend z_647_fatatagesabdrucken_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaTibar As Byte()
        Friend z_649_fatatibar_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaTibarPrint As Byte()
        Friend z_651_fatatibardrucken_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaBon0 As Byte()
        Friend z_653_fatabon0_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaWsNr As Byte()
        Friend z_655_fatawsnr_nullable As Byte
        ''' <summary>
        ''' TaTimeWsNr is two raw bytes at 656–657, with its byte at 658.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend TaTimeWsNr As Byte()
        Friend z_658_fataderzeitbeiwsnr_nullable As Byte
        ''' <summary>
        ''' TaProgramEnd is three characters at 659–661, with its byte at 662.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend TaProgramEnd As Char()
        Friend z_662_fataprogende_nullable As Byte
        ''' <summary>
        ''' TaProtocolChain is at 663 and its byte at 664. The 128-character TaTaxEvaluation starts
        ''' right after it, at 665.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaProtocolChain As Byte()
        Friend z_664_fataprotokollkette_nullable As Byte
        ''' <summary>
        ''' TaTaxEvaluation is 128 characters at offsets 665–792, one of the two widest fields in
        ''' the record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> Friend TaTaxEvaluation As Char()
        ''' <summary>
        ''' This byte is at 793, which is 665 + 128, right after the end of TaTaxEvaluation.
        ''' </summary>
        Friend z_793_fatasteuerauswertung_nullable As Byte
        ''' <summary>
        ''' TaHideNeutral is at 794. The thirteen one-byte entries from here through WgProtocolChain
        ''' fall at 794, 796 and so on up to 818, each followed by its byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaHideNeutral As Byte()
        Friend z_795_fatahideneutral_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaTiOpen As Byte()
        Friend z_797_fatatioffen_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaOpenListEti As Byte()
        Friend z_799_fatalisteoffeneti_nullable As Byte
        ''' <summary>
        ''' TaStornoBons at 800 is a different field from BdabrStornoBons at 611. The two names
        ''' differ only in their prefix, and they point to different bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaStornoBons As Byte()
        Friend z_801_fatastornobons_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaZi As Byte()
        Friend z_803_fatazi_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaZiProrg As Byte()
        Friend z_805_fataziprorg_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaBd As Byte()
        Friend z_807_fatabd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaBdOwnPage As Byte()
        Friend z_809_fatabdeigeneseite_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaAusgProbeTrStand As Byte()
        Friend z_811_fataausgprobetrstand_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaBookHotel As Byte()
        Friend z_813_fataverbuchenhotel_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TaBookHotelRz As Byte()
        Friend z_815_fataverbuchenhotelrz_nullable As Byte
        ''' <summary>
        ''' TimeTracking at 816 is separate from BdabrTimeTracking at 615. Writing one of them
        ''' leaves the other unchanged.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TimeTracking As Byte()
        Friend z_817_fazeiterfassung_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend WgProtocolChain As Byte()
        Friend z_819_fawgprotokollkette_nullable As Byte
        ''' <summary>
        ''' ZaAmountZeroLead is 128 characters at offsets 820–947, the other of the two widest
        ''' fields.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)> Friend ZaAmountZeroLead As Char()
        ''' <summary>
        ''' This byte is at 948, which is 820 + 128, right after the end of ZaAmountZeroLead.
        ''' </summary>
        Friend z_948_fazabetrag0anfuehren_nullable As Byte
        ''' <summary>
        ''' FlatPriceLevel is one raw byte at 949, with its byte at 950.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FlatPriceLevel As Byte()
        Friend z_950_fapauschprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleFilverwAnzFil As Byte()
        Friend z_952_famodulfilverwanzfil_nullable As Byte
        ''' <summary>
        ''' ModuleAccountingBmd is two bytes at 953–954, with its byte at 955. It is separate from
        ''' the accounting module entries at 249–257.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ModuleAccountingBmd As Byte()
        Friend z_955_famodulfibu_bmd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleRadioCcConnect As Byte()
        Friend z_957_famodulfunkccanschl_nullable As Byte
        ''' <summary>
        ''' CustomerDispBonsOfort is two raw bytes at 958–959, with its byte at 960.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CustomerDispBonsOfort As Byte()
        Friend z_960_fakdispbonsofortdr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleCcElpay As Byte()
        Friend z_962_famodulcc_elpay_nullable As Byte
        ''' <summary>
        ''' FileNameLogo is one raw byte at 963, not text, with its byte at 964.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FileNameLogo As Byte()
        Friend z_964_fafilenamelogo_nullable As Byte
        ''' <summary>
        ''' ModuleImportGa is 30 characters of text at offsets 965–994, although the module entries
        ''' around it are single raw bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend ModuleImportGa As Char()
        ''' <summary>
        ''' This byte is at 995, which is 965 + 30, right after the end of ModuleImportGa's text.
        ''' </summary>
        Friend z_995_famodulimportga_nullable As Byte
        ''' <summary>
        ''' ImportGa is a separate one-byte field at 996, with its byte at 997. It holds no part of
        ''' the text in ModuleImportGa.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ImportGa As Byte()
        Friend z_997_faimportga_nullable As Byte
        ''' <summary>
        ''' The ten one-byte entries from ModuleHotelHs3 to TablePlanChange fall at 998, 1000 and so
        ''' on up to 1016, each followed by its byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleHotelHs3 As Byte()
        Friend z_999_famodulhot_hs3_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleRadioSpwp As Byte()
        Friend z_1001_famodulfunk_spwp_nullable As Byte
        ''' <summary>
        ''' ModuleChipGantner2 at 1002 is a different byte from ModuleChipGantner at 163.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleChipGantner2 As Byte()
        Friend z_1003_famodulchip_gantner2_nullable As Byte
        ''' <summary>
        ''' Tibar989Form at 1004 is separate from TibarForm at 535.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Tibar989Form As Byte()
        Friend z_1005_fatibar989formular_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleVoucher As Byte()
        Friend z_1007_famodulgutschein_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleVoucherEguma As Byte()
        Friend z_1009_famodulgutsch_eguma_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BranchExportBd As Byte()
        Friend z_1011_fafilialverwexportbd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ModuleMarketing As Byte()
        Friend z_1013_famodulmarketing_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Marketing As Byte()
        Friend z_1015_famarketing_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend TablePlanChange As Byte()
        Friend z_1017_fatischplanaenderung_nullable As Byte
        ''' <summary>
        ''' ProtQuantityComma is 8 characters at offsets 1018–1025.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ProtQuantityComma As Char()
        ''' <summary>
        ''' This byte is at 1026, which is 1018 + 8, right after the end of ProtQuantityComma.
        ''' </summary>
        Friend z_1026_faprotmengekomma_nullable As Byte
        ''' <summary>
        ''' ProtAmountComma is one raw byte at 1027, while ProtQuantityComma before it is eight
        ''' characters. The two related entries therefore differ in both width and type.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ProtAmountComma As Byte()
        Friend z_1028_faprotbetragkomma_nullable As Byte
        ''' <summary>
        ''' FillerCode is one byte at 1029, with its byte at 1030, which is the last one-byte field
        ''' in the record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend FillerCode As Byte()
        ''' <summary>
        ''' This byte is at 1030. Remainder starts at 1031, and 1031 + 169 = 1200, which matches the
        ''' declared Size.
        ''' </summary>
        Friend z_1030_filler1_nullable As Byte
        ''' <summary>
        ''' Remainder fills offsets 1031–1199, so the fields add up to exactly 1200 bytes and match
        ''' Size; any new field must take its bytes from here. Because it is a Char array, it passes
        ''' through the ANSI conversion instead of being copied byte for byte, and it must still
        ''' hold exactly 169 elements when marshaled.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=169)> Friend Remainder As Char()
    End Structure

#End Region

#End Region

End Class

Imports System.Runtime.InteropServices

Partial Public Class BtrieveFile3

#Region "Keys <-> Schlüsselpuffer"

    ''' <summary>
    ''' Schreibt den einzigen Schlüssel, key0 fakey (2 Zeichen), aus Keys in den Schlüsselpuffer.
    ''' Andere Schlüsselnummern lassen den Puffer wie angelegt.
    ''' </summary>
    Private Sub VartoKB(ByRef pPtr As IntPtr, ByVal pKey As Int16)
        ' Only key number 0 is written, as 2 characters at offset 0; any other pKey returns
        ' without touching the buffer. The width matches the 2 characters StructtoDB gives
        ' fldfakey at the start of the record, so key and record carry the same number of
        ' characters.
        If pKey = 0 Then TextSchreiben(pPtr, 0, 2, pvKeys.idx00_key0.sgm00_fakey)
    End Sub

    ''' <summary>
    ''' Überträgt key0 aus dem Schlüsselpuffer nach Keys (Umkehrung von VartoKB).
    ''' </summary>
    Private Sub KBtoVar(ByRef pPtr4 As IntPtr, ByVal pKey As Int16)
        ' Reads the same offset and width that VartoKB writes, so a key written there reads back
        ' through here; pvTrimStrings is handed on to TextLesen. For any pKey other than 0, pvKeys
        ' keeps its previous value.
        If pKey = 0 Then pvKeys.idx00_key0.sgm00_fakey = TextLesen(pPtr4, 0, 2, pvTrimStrings)
    End Sub

#End Region

#Region "Fields -> Satz"

    ''' <summary>
    ''' Umkehrung von DBtoStruct: überträgt jedes Feld aus pvFields in die Satzstruktur, Feld für
    ''' Feld in dieselben Glieder, die DBtoStruct liest (gepackte Zahlen mit ihren Nachkommastellen,
    ''' Texte mit Leerzeichen aufgefüllt), setzt jede Null-Kennung auf 0 (Wert vorhanden) und
    ''' kopiert den Satz (1200 Bytes) nach pPtr2.
    ''' </summary>
    Private Sub StructtoDB(ByRef pPtr2 As IntPtr)
        ' The record is built front to back in one fixed rhythm: a value, then a one-byte flag set
        ' to 0, then the next value. Strings go through TextFeld with a fixed character count;
        ' Decimals go through BcdPacken into a byte array that initi allocated, so initi must have
        ' run on pvFieldsIntern first. Nothing reaches pPtr2 until the last line.
        pvFieldsIntern.Name = TextFeld(pvFields.fldfakey, 2)
        ' The number in each flag name grows by the flag byte plus the width of the value written
        ' next. Here 2 + 1 + 25 characters of fldfaname gives the next flag, z_028. The sum holds
        ' all the way down, so a changed TextFeld count or initi width breaks it for every later
        ' member.
        pvFieldsIntern.z_002_faname_nullable = 0
        ' fldfaname lands in the member named UserCount. Throughout this method, the value written
        ' after a flag goes into the member that follows that flag, whatever that member is
        ' called, so match source and target by position, not by name.
        pvFieldsIntern.UserCount = TextFeld(pvFields.fldfaname, 25)
        pvFieldsIntern.z_028_faanzuser_nullable = 0
        ' CashDeskCount is a 2-byte buffer from initi, and 28 + 1 + 2 gives the next flag, z_031.
        ' Every BcdPacken call in this method passes 0 as its second argument, except three in the
        ' BonLimit group.
        BcdPacken(pvFields.fldfaanzuser, 0, pvFieldsIntern.CashDeskCount)
        pvFieldsIntern.z_031_faanzkassen_nullable = 0
        ' License6 is 2 bytes as well: 31 + 1 + 2 = 34.
        BcdPacken(pvFields.fldfaanzkassen, 0, pvFieldsIntern.License6)
        pvFieldsIntern.z_034_falizenznr6_nullable = 0
        ' ExpiryDate is 4 bytes: 34 + 1 + 4 = 39. DemoVersion on the next call is also 4 bytes,
        ' which gives 44.
        BcdPacken(pvFields.fldfalizenznr6, 0, pvFieldsIntern.ExpiryDate)
        pvFieldsIntern.z_039_faablaufdatum_nullable = 0
        BcdPacken(pvFields.fldfaablaufdatum, 0, pvFieldsIntern.DemoVersion)
        pvFieldsIntern.z_044_fademoversion_nullable = 0
        ' License12 is one byte, so 44 + 1 + 1 = 46. Most module values below use one-byte
        ' buffers, and each of them moves the flag number on by 2.
        BcdPacken(pvFields.fldfademoversion, 0, pvFieldsIntern.License12)
        pvFieldsIntern.z_046_falizenznr12_nullable = 0
        ' fldfalizenznr12 is a String field, so it takes the TextFeld path into Place as 12
        ' characters: 46 + 1 + 12 = 59.
        pvFieldsIntern.Place = TextFeld(pvFields.fldfalizenznr12, 12)
        pvFieldsIntern.z_059_faort_nullable = 0
        ' 30 characters: 59 + 1 + 30 = 90.
        pvFieldsIntern.State = TextFeld(pvFields.fldfaort, 30)
        pvFieldsIntern.z_090_fastaat_nullable = 0
        ' 3 characters: 90 + 1 + 3 = 94.
        pvFieldsIntern.Operation = TextFeld(pvFields.fldfastaat, 3)
        pvFieldsIntern.z_094_fabetrieb_nullable = 0
        ' 7 characters: 94 + 1 + 7 = 102. The long run of one-byte module values starts after this
        ' line.
        pvFieldsIntern.ModuleStorageBasis = TextFeld(pvFields.fldfabetrieb, 7)
        pvFieldsIntern.z_102_famodullagerbasis_nullable = 0
        BcdPacken(pvFields.fldfamodullagerbasis, 0, pvFieldsIntern.ModuleStorageControl)
        pvFieldsIntern.z_104_famodullagerkontr_nullable = 0
        BcdPacken(pvFields.fldfamodullagerkontr, 0, pvFieldsIntern.ModuleStoragePurchase)
        pvFieldsIntern.z_106_famodullagereinkauf_nullable = 0
        BcdPacken(pvFields.fldfamodullagereinkauf, 0, pvFieldsIntern.ModuleLabels)
        pvFieldsIntern.z_108_famoduletiketten_nullable = 0
        BcdPacken(pvFields.fldfamoduletiketten, 0, pvFieldsIntern.ModuleMobileInventory)
        pvFieldsIntern.z_110_famodulmobileinv_nullable = 0
        BcdPacken(pvFields.fldfamodulmobileinv, 0, pvFieldsIntern.ModuleImportSupplier)
        pvFieldsIntern.z_112_famodulimportlief_nullable = 0
        BcdPacken(pvFields.fldfamodulimportlief, 0, pvFieldsIntern.ModulePck)
        pvFieldsIntern.z_114_famodulpck_nullable = 0
        BcdPacken(pvFields.fldfamodulpck, 0, pvFieldsIntern.ModuleCabinet)
        pvFieldsIntern.z_116_famodulschank_nullable = 0
        BcdPacken(pvFields.fldfamodulschank, 0, pvFieldsIntern.ModuleScConnect)
        pvFieldsIntern.z_118_famodulsc_anschl_nullable = 0
        ' ModuleScWalla is one of the few 2-byte buffers among the module values, so the step here
        ' is 3: 118 + 1 + 2 = 121.
        BcdPacken(pvFields.fldfamodulsc_anschl, 0, pvFieldsIntern.ModuleScWalla)
        pvFieldsIntern.z_121_famodulsc_walla_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_walla, 0, pvFieldsIntern.ModuleScNoris)
        pvFieldsIntern.z_123_famodulsc_noris_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_noris, 0, pvFieldsIntern.ModuleScHartek1)
        pvFieldsIntern.z_125_famodulsc_hartek1_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_hartek1, 0, pvFieldsIntern.ModuleScHartekAlt)
        pvFieldsIntern.z_127_famodulsc_hartekalt_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_hartekalt, 0, pvFieldsIntern.ModuleScHartek2)
        pvFieldsIntern.z_129_famodulsc_hartek2_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_hartek2, 0, pvFieldsIntern.ModuleScElResta)
        pvFieldsIntern.z_131_famodulsc_elresta_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_elresta, 0, pvFieldsIntern.ModuleScNews)
        pvFieldsIntern.z_133_famodulsc_news_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_news, 0, pvFieldsIntern.ModuleScGruber)
        pvFieldsIntern.z_135_famodulsc_gruber_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_gruber, 0, pvFieldsIntern.ModuleScE8)
        pvFieldsIntern.z_137_famodulsc_e8_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_e8, 0, pvFieldsIntern.ModuleScE9)
        pvFieldsIntern.z_139_famodulsc_e9_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_e9, 0, pvFieldsIntern.ModuleScTbtAlt)
        pvFieldsIntern.z_141_famodulsc_tbtalt_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_tbtalt, 0, pvFieldsIntern.ModuleScTbt)
        pvFieldsIntern.z_143_famodulsc_tbt_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_tbt, 0, pvFieldsIntern.ModuleScAddimat)
        pvFieldsIntern.z_145_famodulsc_addimat_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_addimat, 0, pvFieldsIntern.ModuleScMelitta)
        pvFieldsIntern.z_147_famodulsc_melitta_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_melitta, 0, pvFieldsIntern.ModuleScDin66019)
        pvFieldsIntern.z_149_famodulsc_din66019_nullable = 0
        BcdPacken(pvFields.fldfamodulsc_din66019, 0, pvFieldsIntern.ModuleChip)
        pvFieldsIntern.z_151_famodulchip_nullable = 0
        BcdPacken(pvFields.fldfamodulchip, 0, pvFieldsIntern.ModuleChipConnect)
        pvFieldsIntern.z_153_famodulchip_anschl_nullable = 0
        ' ModuleChipEvis is 2 bytes: 153 + 1 + 2 = 156.
        BcdPacken(pvFields.fldfamodulchip_anschl, 0, pvFieldsIntern.ModuleChipEvis)
        pvFieldsIntern.z_156_famodulchip_evis_nullable = 0
        BcdPacken(pvFields.fldfamodulchip_evis, 0, pvFieldsIntern.ModuleChipDialock)
        pvFieldsIntern.z_158_famodulchip_dialock_nullable = 0
        BcdPacken(pvFields.fldfamodulchip_dialock, 0, pvFieldsIntern.ModuleChipKaba)
        pvFieldsIntern.z_160_famodulchip_kaba_nullable = 0
        BcdPacken(pvFields.fldfamodulchip_kaba, 0, pvFieldsIntern.ModuleChipKaufmann)
        pvFieldsIntern.z_162_famodulchip_kaufmann_nullable = 0
        BcdPacken(pvFields.fldfamodulchip_kaufmann, 0, pvFieldsIntern.ModuleChipGantner)
        pvFieldsIntern.z_164_famodulchip_gantner_nullable = 0
        BcdPacken(pvFields.fldfamodulchip_gantner, 0, pvFieldsIntern.ModuleChipDallmayr)
        pvFieldsIntern.z_166_famodulchip_dallmayr_nullable = 0
        BcdPacken(pvFields.fldfamodulchip_dallmayr, 0, pvFieldsIntern.ModuleChipSiemens)
        pvFieldsIntern.z_168_famodulchip_siemens_nullable = 0
        BcdPacken(pvFields.fldfamodulchip_siemens, 0, pvFieldsIntern.ModuleChipOrderC)
        pvFieldsIntern.z_170_famodulchip_orderc_nullable = 0
        BcdPacken(pvFields.fldfamodulchip_orderc, 0, pvFieldsIntern.ModuleCc)
        pvFieldsIntern.z_172_famodulcc_nullable = 0
        BcdPacken(pvFields.fldfamodulcc, 0, pvFieldsIntern.ModuleCcConnect)
        pvFieldsIntern.z_174_famodulcc_anschl_nullable = 0
        ' ModuleCcKiew is 2 bytes: 174 + 1 + 2 = 177.
        BcdPacken(pvFields.fldfamodulcc_anschl, 0, pvFieldsIntern.ModuleCcKiew)
        pvFieldsIntern.z_177_famodulcc_kiew_nullable = 0
        BcdPacken(pvFields.fldfamodulcc_kiew, 0, pvFieldsIntern.ModuleCcPepper)
        pvFieldsIntern.z_179_famodulcc_pepper_nullable = 0
        BcdPacken(pvFields.fldfamodulcc_pepper, 0, pvFieldsIntern.ModuleRadio)
        pvFieldsIntern.z_181_famodulfunk_nullable = 0
        BcdPacken(pvFields.fldfamodulfunk, 0, pvFieldsIntern.ModuleRadioPpc)
        pvFieldsIntern.z_183_famodulfunk_ppc_nullable = 0
        BcdPacken(pvFields.fldfamodulfunk_ppc, 0, pvFieldsIntern.ModuleRadioOmdonmax)
        pvFieldsIntern.z_185_famodulfunk_omdonmax_nullable = 0
        BcdPacken(pvFields.fldfamodulfunk_omdonmax, 0, pvFieldsIntern.ModuleRadioOmsol)
        pvFieldsIntern.z_187_famodulfunk_omsol_nullable = 0
        BcdPacken(pvFields.fldfamodulfunk_omsol, 0, pvFieldsIntern.ModuleRadioConnect)
        pvFieldsIntern.z_189_famodulfunk_anschl_nullable = 0
        ' ModuleRadioChConnect is 2 bytes, 189 + 1 + 2 = 192. ModuleECard on the next call is also
        ' 2 bytes, which gives 195.
        BcdPacken(pvFields.fldfamodulfunk_anschl, 0, pvFieldsIntern.ModuleRadioChConnect)
        pvFieldsIntern.z_192_famodulfunkch_anschl_nullable = 0
        BcdPacken(pvFields.fldfamodulfunkch_anschl, 0, pvFieldsIntern.ModuleECard)
        pvFieldsIntern.z_195_famodulekarte_nullable = 0
        BcdPacken(pvFields.fldfamodulekarte, 0, pvFieldsIntern.ModuleECardConnect)
        pvFieldsIntern.z_197_famodulekarte_anschl_nullable = 0
        ' ModuleECardIpad is 2 bytes: 197 + 1 + 2 = 200.
        BcdPacken(pvFields.fldfamodulekarte_anschl, 0, pvFieldsIntern.ModuleECardIpad)
        pvFieldsIntern.z_200_famodulekarte_ipad_nullable = 0
        BcdPacken(pvFields.fldfamodulekarte_ipad, 0, pvFieldsIntern.ModuleScale)
        pvFieldsIntern.z_202_famodulwaage_nullable = 0
        BcdPacken(pvFields.fldfamodulwaage, 0, pvFieldsIntern.ModuleScaleConnect)
        pvFieldsIntern.z_204_famodulwaage_anschl_nullable = 0
        ' ModuleScale0204 is 2 bytes: 204 + 1 + 2 = 207.
        BcdPacken(pvFields.fldfamodulwaage_anschl, 0, pvFieldsIntern.ModuleScale0204)
        pvFieldsIntern.z_207_famodulwaage_0204_nullable = 0
        BcdPacken(pvFields.fldfamodulwaage_0204, 0, pvFieldsIntern.ModuleScanner)
        pvFieldsIntern.z_209_famodulscanner_nullable = 0
        BcdPacken(pvFields.fldfamodulscanner, 0, pvFieldsIntern.ModuleScannerConnect)
        pvFieldsIntern.z_211_famodulscan_anschl_nullable = 0
        ' ModuleTableGroups is 2 bytes: 211 + 1 + 2 = 214.
        BcdPacken(pvFields.fldfamodulscan_anschl, 0, pvFieldsIntern.ModuleTableGroups)
        pvFieldsIntern.z_214_famodultischgr_nullable = 0
        BcdPacken(pvFields.fldfamodultischgr, 0, pvFieldsIntern.ModuleHotel)
        pvFieldsIntern.z_216_famodulhotel_nullable = 0
        BcdPacken(pvFields.fldfamodulhotel, 0, pvFieldsIntern.ModuleHotelLima)
        pvFieldsIntern.z_218_famodulhot_lima_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_lima, 0, pvFieldsIntern.ModuleHotelFidelio)
        pvFieldsIntern.z_220_famodulhot_fidelio_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_fidelio, 0, pvFieldsIntern.ModuleHotelGastrodat)
        pvFieldsIntern.z_222_famodulhot_gastrodat_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_gastrodat, 0, pvFieldsIntern.ModuleHotelAida)
        pvFieldsIntern.z_224_famodulhot_aida_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_aida, 0, pvFieldsIntern.ModuleHotelProtel)
        pvFieldsIntern.z_226_famodulhot_protel_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_protel, 0, pvFieldsIntern.ModuleHotelHotcom)
        pvFieldsIntern.z_228_famodulhot_hotcom_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_hotcom, 0, pvFieldsIntern.ModuleHotelGalretor)
        pvFieldsIntern.z_230_famodulhot_galretor_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_galretor, 0, pvFieldsIntern.ModuleHotelBap)
        pvFieldsIntern.z_232_famodulhot_bap_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_bap, 0, pvFieldsIntern.ModuleHotelElite)
        pvFieldsIntern.z_234_famodulhot_elite_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_elite, 0, pvFieldsIntern.ModuleHotelCasa)
        pvFieldsIntern.z_236_famodulhot_casa_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_casa, 0, pvFieldsIntern.ModuleHotelCasaNeu)
        pvFieldsIntern.z_238_famodulhot_casaneu_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_casaneu, 0, pvFieldsIntern.ModuleHotelGms)
        pvFieldsIntern.z_240_famodulhot_gms_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_gms, 0, pvFieldsIntern.ModuleHotelHogatex)
        pvFieldsIntern.z_242_famodulhot_hogatex_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_hogatex, 0, pvFieldsIntern.ModuleHotelAnzzi)
        pvFieldsIntern.z_244_famodulhot_anzzi_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_anzzi, 0, pvFieldsIntern.ModuleTires)
        pvFieldsIntern.z_246_famodultires_nullable = 0
        BcdPacken(pvFields.fldfamodultires, 0, pvFieldsIntern.ModuleCashBook)
        pvFieldsIntern.z_248_famodulkassabuch_nullable = 0
        BcdPacken(pvFields.fldfamodulkassabuch, 0, pvFieldsIntern.ModuleAccounting)
        pvFieldsIntern.z_250_famodulfibu_nullable = 0
        BcdPacken(pvFields.fldfamodulfibu, 0, pvFieldsIntern.ModuleAccountingIkra)
        pvFieldsIntern.z_252_famodulfibu_ikra_nullable = 0
        BcdPacken(pvFields.fldfamodulfibu_ikra, 0, pvFieldsIntern.ModuleAccountingMettler)
        pvFieldsIntern.z_254_famodulfibu_mettler_nullable = 0
        BcdPacken(pvFields.fldfamodulfibu_mettler, 0, pvFieldsIntern.ModuleAccountingNavision)
        pvFieldsIntern.z_256_famodulfibu_navision_nullable = 0
        BcdPacken(pvFields.fldfamodulfibu_navision, 0, pvFieldsIntern.ModuleAccountingWinline)
        pvFieldsIntern.z_258_famodulfibu_winline_nullable = 0
        BcdPacken(pvFields.fldfamodulfibu_winline, 0, pvFieldsIntern.ModuleBulkFunction)
        pvFieldsIntern.z_260_famodulsammelfunkt_nullable = 0
        BcdPacken(pvFields.fldfamodulsammelfunkt, 0, pvFieldsIntern.ModuleMb)
        pvFieldsIntern.z_262_famodulmb_nullable = 0
        BcdPacken(pvFields.fldfamodulmb, 0, pvFieldsIntern.ModuleBranchAdmin)
        pvFieldsIntern.z_264_famodulfilialverw_nullable = 0
        BcdPacken(pvFields.fldfamodulfilialverw, 0, pvFieldsIntern.ModuleImportArticle)
        pvFieldsIntern.z_266_famodulimportar_nullable = 0
        BcdPacken(pvFields.fldfamodulimportar, 0, pvFieldsIntern.ModuleCustomerDispatch)
        pvFieldsIntern.z_268_famodulkdisp_nullable = 0
        BcdPacken(pvFields.fldfamodulkdisp, 0, pvFieldsIntern.ModuleStorage)
        pvFieldsIntern.z_270_falager_nullable = 0
        BcdPacken(pvFields.fldfalager, 0, pvFieldsIntern.ModuleEkvk)
        pvFieldsIntern.z_272_faekvk_nullable = 0
        BcdPacken(pvFields.fldfaekvk, 0, pvFieldsIntern.ModuleInventoryEntry)
        pvFieldsIntern.z_274_fainveintragen_nullable = 0
        BcdPacken(pvFields.fldfainveintragen, 0, pvFieldsIntern.ModuleOrderMinCheck)
        pvFieldsIntern.z_276_fabestklmindpruefen_nullable = 0
        BcdPacken(pvFields.fldfabestklmindpruefen, 0, pvFieldsIntern.ModuleOrderMinusCheck)
        pvFieldsIntern.z_278_fabestminuspruefen_nullable = 0
        BcdPacken(pvFields.fldfabestminuspruefen, 0, pvFieldsIntern.ModuleMobileInv)
        pvFieldsIntern.z_280_famobileinv_nullable = 0
        BcdPacken(pvFields.fldfamobileinv, 0, pvFieldsIntern.ModuleWarehouseSelection)
        pvFieldsIntern.z_282_fawelagerauswahl_nullable = 0
        BcdPacken(pvFields.fldfawelagerauswahl, 0, pvFieldsIntern.ModuleDuplicateVersion)
        pvFieldsIntern.z_284_faduplikatfassung_nullable = 0
        BcdPacken(pvFields.fldfaduplikatfassung, 0, pvFieldsIntern.ModulePckGeneral)
        pvFieldsIntern.z_286_fapck_nullable = 0
        BcdPacken(pvFields.fldfapck, 0, pvFieldsIntern.ModulePckImport)
        pvFieldsIntern.z_288_fapckimportar_nullable = 0
        BcdPacken(pvFields.fldfapckimportar, 0, pvFieldsIntern.ModuleChipBalanceCard)
        pvFieldsIntern.z_290_fachipsaldeninkartei_nullable = 0
        BcdPacken(pvFields.fldfachipsaldeninkartei, 0, pvFieldsIntern.HotelSetting)
        pvFieldsIntern.z_292_fahotel_nullable = 0
        ' FidelioBookingRg is 2 bytes: 292 + 1 + 2 = 295.
        BcdPacken(pvFields.fldfahotel, 0, pvFieldsIntern.FidelioBookingRg)
        pvFieldsIntern.z_295_fafidelioverbuchenrg_nullable = 0
        BcdPacken(pvFields.fldfafidelioverbuchenrg, 0, pvFieldsIntern.ProtelPrebeneHotel)
        pvFieldsIntern.z_297_faprotelprebenehotel_nullable = 0
        BcdPacken(pvFields.fldfaprotelprebenehotel, 0, pvFieldsIntern.HotelBookingKi)
        pvFieldsIntern.z_299_fahotelverbuchenki_nullable = 0
        BcdPacken(pvFields.fldfahotelverbuchenki, 0, pvFieldsIntern.HotelBookingArt)
        pvFieldsIntern.z_301_fahotelverbuart_nullable = 0
        BcdPacken(pvFields.fldfahotelverbuart, 0, pvFieldsIntern.HotelCheckoutCheck)
        pvFieldsIntern.z_303_fahotelcheckoutpruef_nullable = 0
        BcdPacken(pvFields.fldfahotelcheckoutpruef, 0, pvFieldsIntern.AccountingSetting)
        pvFieldsIntern.z_305_fafibu_nullable = 0
        ' CollectiveReceiptType is 2 bytes: 305 + 1 + 2 = 308.
        BcdPacken(pvFields.fldfafibu, 0, pvFieldsIntern.CollectiveReceiptType)
        pvFieldsIntern.z_308_fasammelrgart_nullable = 0
        BcdPacken(pvFields.fldfasammelrgart, 0, pvFieldsIntern.CollectiveReceiptDateRange)
        pvFieldsIntern.z_310_fasammelrgvonbisdat_nullable = 0
        BcdPacken(pvFields.fldfasammelrgvonbisdat, 0, pvFieldsIntern.CollectiveReceiptUpcharge)
        pvFieldsIntern.z_312_fasammelraufzi_nullable = 0
        BcdPacken(pvFields.fldfasammelraufzi, 0, pvFieldsIntern.OperationAdministration)
        pvFieldsIntern.z_314_fabetriebsverwaltung_nullable = 0
        BcdPacken(pvFields.fldfabetriebsverwaltung, 0, pvFieldsIntern.OperationType)
        pvFieldsIntern.z_316_fabetriebsart_nullable = 0
        BcdPacken(pvFields.fldfabetriebsart, 0, pvFieldsIntern.BranchImportLa)
        pvFieldsIntern.z_318_fafilialverwimportla_nullable = 0
        ' The Decimal fldfafilialverwimportla fills the one-byte PasswordSpecial (318 + 1 + 1 =
        ' 320). After this line the text run of the password Strings begins.
        BcdPacken(pvFields.fldfafilialverwimportla, 0, pvFieldsIntern.PasswordSpecial)
        pvFieldsIntern.z_320_fapasswortspezial_nullable = 0
        ' The ten password Strings take 10 characters each. Their flags therefore run 320, 331,
        ' 342 and on up to 419, in steps of 11.
        pvFieldsIntern.PasswordChief = TextFeld(pvFields.fldfapasswortspezial, 10)
        pvFieldsIntern.z_331_fapasswortchef_nullable = 0
        pvFieldsIntern.Password2 = TextFeld(pvFields.fldfapasswortchef, 10)
        pvFieldsIntern.z_342_fapasswort2_nullable = 0
        pvFieldsIntern.Password3 = TextFeld(pvFields.fldfapasswort2, 10)
        pvFieldsIntern.z_353_fapasswort3_nullable = 0
        pvFieldsIntern.Password4 = TextFeld(pvFields.fldfapasswort3, 10)
        pvFieldsIntern.z_364_fapasswort4_nullable = 0
        pvFieldsIntern.Password5 = TextFeld(pvFields.fldfapasswort4, 10)
        pvFieldsIntern.z_375_fapasswort5_nullable = 0
        pvFieldsIntern.Password6 = TextFeld(pvFields.fldfapasswort5, 10)
        pvFieldsIntern.z_386_fapasswort6_nullable = 0
        pvFieldsIntern.Password7 = TextFeld(pvFields.fldfapasswort6, 10)
        pvFieldsIntern.z_397_fapasswort7_nullable = 0
        pvFieldsIntern.Password8 = TextFeld(pvFields.fldfapasswort7, 10)
        pvFieldsIntern.z_408_fapasswort8_nullable = 0
        pvFieldsIntern.Password9 = TextFeld(pvFields.fldfapasswort8, 10)
        pvFieldsIntern.z_419_fapasswort9_nullable = 0
        ' The last password goes into PriceLevelAbs, ending at flag 430. The nine prebene Strings
        ' that follow take 1 character each, and their flags step by 2 from 430 to 446.
        pvFieldsIntern.PriceLevelAbs = TextFeld(pvFields.fldfapasswort9, 10)
        pvFieldsIntern.z_430_fabsprebene_nullable = 0
        pvFieldsIntern.PriceLevelPe = TextFeld(pvFields.fldfabsprebene, 1)
        pvFieldsIntern.z_432_fapeprebene_nullable = 0
        pvFieldsIntern.PriceLevelEv = TextFeld(pvFields.fldfapeprebene, 1)
        pvFieldsIntern.z_434_faevprebene_nullable = 0
        pvFieldsIntern.PriceLevelKu = TextFeld(pvFields.fldfaevprebene, 1)
        pvFieldsIntern.z_436_fakuprebene_nullable = 0
        pvFieldsIntern.PriceLevelAi = TextFeld(pvFields.fldfakuprebene, 1)
        pvFieldsIntern.z_438_faaiprebene_nullable = 0
        pvFieldsIntern.PriceLevelBr = TextFeld(pvFields.fldfaaiprebene, 1)
        pvFieldsIntern.z_440_fabrprebene_nullable = 0
        pvFieldsIntern.PriceLevelSc = TextFeld(pvFields.fldfabrprebene, 1)
        pvFieldsIntern.z_442_fascprebene_nullable = 0
        pvFieldsIntern.PriceLevelVw = TextFeld(pvFields.fldfascprebene, 1)
        pvFieldsIntern.z_444_favwprebene_nullable = 0
        pvFieldsIntern.PriceLevelFa = TextFeld(pvFields.fldfavwprebene, 1)
        pvFieldsIntern.z_446_fafaprebene_nullable = 0
        ' The ninth prebene String goes into CallPriceAbs1 as 1 character: 446 + 1 + 1 = 448.
        pvFieldsIntern.CallPriceAbs1 = TextFeld(pvFields.fldfafaprebene, 1)
        pvFieldsIntern.z_448_fabsprozvonpreis1_nullable = 0
        ' The nine prozvonpreis1 Decimals are packed into the eight 2-byte CallPrice buffers and
        ' then into the 2-byte SortGas. Their flags step by 3, from 448 up to 475.
        BcdPacken(pvFields.fldfabsprozvonpreis1, 0, pvFieldsIntern.CallPricePe1)
        pvFieldsIntern.z_451_fapeprozvonpreis1_nullable = 0
        BcdPacken(pvFields.fldfapeprozvonpreis1, 0, pvFieldsIntern.CallPriceEv1)
        pvFieldsIntern.z_454_faevprozvonpreis1_nullable = 0
        BcdPacken(pvFields.fldfaevprozvonpreis1, 0, pvFieldsIntern.CallPriceKu1)
        pvFieldsIntern.z_457_fakuprozvonpreis1_nullable = 0
        BcdPacken(pvFields.fldfakuprozvonpreis1, 0, pvFieldsIntern.CallPriceAi1)
        pvFieldsIntern.z_460_faaiprozvonpreis1_nullable = 0
        BcdPacken(pvFields.fldfaaiprozvonpreis1, 0, pvFieldsIntern.CallPriceBr1)
        pvFieldsIntern.z_463_fabrprozvonpreis1_nullable = 0
        BcdPacken(pvFields.fldfabrprozvonpreis1, 0, pvFieldsIntern.CallPriceSc1)
        pvFieldsIntern.z_466_fascprozvonpreis1_nullable = 0
        BcdPacken(pvFields.fldfascprozvonpreis1, 0, pvFieldsIntern.CallPriceVw1)
        pvFieldsIntern.z_469_favwprozvonpreis1_nullable = 0
        BcdPacken(pvFields.fldfavwprozvonpreis1, 0, pvFieldsIntern.CallPriceFa1)
        pvFieldsIntern.z_472_fafaprozvonpreis1_nullable = 0
        BcdPacken(pvFields.fldfafaprozvonpreis1, 0, pvFieldsIntern.SortGas)
        pvFieldsIntern.z_475_fagasort_nullable = 0
        BcdPacken(pvFields.fldfagasort, 0, pvFieldsIntern.SortAr)
        pvFieldsIntern.z_477_faarsort_nullable = 0
        BcdPacken(pvFields.fldfaarsort, 0, pvFieldsIntern.SortJederAufJedenTisch)
        pvFieldsIntern.z_479_fajederaufjedentisch_nullable = 0
        ' fldfatinrv goes into TinRb, which is 8 bytes: 481 + 1 + 8 = 490. The next call, into
        ' RefreshTableType, is also 8 bytes and gives 499.
        BcdPacken(pvFields.fldfajederaufjedentisch, 0, pvFieldsIntern.TinRv)
        pvFieldsIntern.z_481_fatinrv_nullable = 0
        BcdPacken(pvFields.fldfatinrv, 0, pvFieldsIntern.TinRb)
        pvFieldsIntern.z_490_fatinrb_nullable = 0
        BcdPacken(pvFields.fldfatinrb, 0, pvFieldsIntern.RefreshTableType)
        pvFieldsIntern.z_499_farefreshtischart_nullable = 0
        BcdPacken(pvFields.fldfarefreshtischart, 0, pvFieldsIntern.PosRegister)
        pvFieldsIntern.z_501_faposregetr_nullable = 0
        BcdPacken(pvFields.fldfaposregetr, 0, pvFieldsIntern.PosSecondRegister)
        pvFieldsIntern.z_503_faposzwregetr_nullable = 0
        BcdPacken(pvFields.fldfaposzwregetr, 0, pvFieldsIntern.DuplicateAmount)
        pvFieldsIntern.z_505_faduplikatabbetrag_nullable = 0
        ' TableTransfer is 4 bytes: 505 + 1 + 4 = 510.
        BcdPacken(pvFields.fldfaduplikatabbetrag, 0, pvFieldsIntern.TableTransfer)
        pvFieldsIntern.z_510_fatischueb_nullable = 0
        BcdPacken(pvFields.fldfatischueb, 0, pvFieldsIntern.SalesTransfer)
        pvFieldsIntern.z_512_faumsatzueb_nullable = 0
        ' This call reads the FieldsClass member TurnoverOverview; the flag just above is
        ' z_512_faumsatzueb. Several later reads use such names as well: LastTegaaEndDate,
        ' LastTegaaEndTime, LastTebdaEndDate, LastTebdaEndTime, BonusLimitShortCode, BdAbrWg,
        ' TimeClock and TableTimeWsNo. Whatever those members return is what gets written.
        BcdPacken(pvFields.TurnoverOverview, 0, pvFieldsIntern.FirstTableCard)
        pvFieldsIntern.z_514_faersterstischkartei_nullable = 0
        ' FirstTableName is 8 bytes, 514 + 1 + 8 = 523. Price1Usage on the next call is also 8
        ' bytes, which gives 532.
        BcdPacken(pvFields.fldfaersterstischkartei, 0, pvFieldsIntern.FirstTableName)
        pvFieldsIntern.z_523_faerstertischname_nullable = 0
        BcdPacken(pvFields.fldfaerstertischname, 0, pvFieldsIntern.Price1Usage)
        pvFieldsIntern.z_532_fapreis1verw_nullable = 0
        BcdPacken(pvFields.fldfapreis1verw, 0, pvFieldsIntern.SwitchMwLevel)
        pvFieldsIntern.z_534_faswitchmwebene_nullable = 0
        BcdPacken(pvFields.fldfaswitchmwebene, 0, pvFieldsIntern.TibarForm)
        pvFieldsIntern.z_536_fatibarformular_nullable = 0
        ' fldfatibarformular is a Decimal and is packed. Its neighbour fldfakiformular is a String
        ' and takes TextFeld with one character, 538 + 1 + 1 = 540. The two form values take
        ' different paths because their backing fields differ in type.
        BcdPacken(pvFields.fldfatibarformular, 0, pvFieldsIntern.KiForm)
        pvFieldsIntern.z_538_fakiformular_nullable = 0
        pvFieldsIntern.TimeStartArNr = TextFeld(pvFields.fldfakiformular, 1)
        pvFieldsIntern.z_540_fazeitstartarnr_nullable = 0
        ' TimeEndArNr is 3 bytes, 540 + 1 + 3 = 544. LastAraEndDate on the next call is also 3
        ' bytes, which gives 548.
        BcdPacken(pvFields.fldfazeitstartarnr, 0, pvFieldsIntern.TimeEndArNr)
        pvFieldsIntern.z_544_fazeitendearnr_nullable = 0
        BcdPacken(pvFields.fldfazeitendearnr, 0, pvFieldsIntern.LastAraEndDate)
        pvFieldsIntern.z_548_faomletztearaenddate_nullable = 0
        ' LastAraEndTime is 4 bytes (548 + 1 + 4 = 553), and LastGaaEndDate is 5 bytes (553 + 1 +
        ' 5 = 559).
        BcdPacken(pvFields.fldfaomletztearaenddate, 0, pvFieldsIntern.LastAraEndTime)
        pvFieldsIntern.z_553_faomletztearaendtime_nullable = 0
        BcdPacken(pvFields.fldfaomletztearaendtime, 0, pvFieldsIntern.LastGaaEndDate)
        pvFieldsIntern.z_559_faomletztegaaenddate_nullable = 0
        ' From here to BonierLimit the date and time values alternate between 4-byte and 5-byte
        ' buffers: 559, 564, 570, 575, 581.
        BcdPacken(pvFields.LastTegaaEndDate, 0, pvFieldsIntern.LastGaaEndTime)
        pvFieldsIntern.z_564_faomletztegaaendtime_nullable = 0
        BcdPacken(pvFields.LastTegaaEndTime, 0, pvFieldsIntern.LastBdaEndDate)
        pvFieldsIntern.z_570_faomletztebdaenddate_nullable = 0
        BcdPacken(pvFields.LastTebdaEndDate, 0, pvFieldsIntern.LastBdaEndTime)
        pvFieldsIntern.z_575_faomletztebdaendtime_nullable = 0
        ' BonierLimit is 5 bytes: 575 + 1 + 5 = 581.
        BcdPacken(pvFields.LastTebdaEndTime, 0, pvFieldsIntern.BonierLimit)
        pvFieldsIntern.z_581_fabonierlimit_nullable = 0
        BcdPacken(pvFields.fldfabonierlimit, 0, pvFieldsIntern.BonLimitForwardAmount)
        pvFieldsIntern.z_583_fabonlimhinwabbetr_nullable = 0
        ' This is one of the three BcdPacken calls here whose second argument is 2 instead of 0;
        ' the others are fldfabonlimsperreabbetr and fldfabonlimtinr. The target,
        ' BonLimitBlockAmount, is 4 bytes: 583 + 1 + 4 = 588. The width stays the one initi set,
        ' whatever that argument is.
        BcdPacken(pvFields.fldfabonlimhinwabbetr, 2, pvFieldsIntern.BonLimitBlockAmount)
        pvFieldsIntern.z_588_fabonlimsperreabbetr_nullable = 0
        BcdPacken(pvFields.fldfabonlimsperreabbetr, 2, pvFieldsIntern.BonLimitArNr)
        pvFieldsIntern.z_593_fabonlimarnr_nullable = 0
        BcdPacken(pvFields.fldfabonlimarnr, 0, pvFieldsIntern.BonLimitTinr)
        pvFieldsIntern.z_597_fabonlimtinr_nullable = 0
        ' fldfabonlimtinr, with 2, goes into BonLimitShortCode, the widest buffer at 9 bytes: 597
        ' + 1 + 9 = 607.
        BcdPacken(pvFields.fldfabonlimtinr, 2, pvFieldsIntern.BonLimitShortCode)
        pvFieldsIntern.z_607_fabonlimzakurz_nullable = 0
        ' The String read through BonusLimitShortCode takes 2 characters: 607 + 1 + 2 = 610.
        pvFieldsIntern.BdabrWg = TextFeld(pvFields.BonusLimitShortCode, 2)
        pvFieldsIntern.z_610_fabdabrwg_nullable = 0
        ' The Decimal read through BdAbrWg starts the run of one-byte Bdabr buffers. Each of them
        ' moves the flag number on by 2, up to 630.
        BcdPacken(pvFields.BdAbrWg, 0, pvFieldsIntern.BdabrStornoBons)
        pvFieldsIntern.z_612_fabdabrstornobons_nullable = 0
        BcdPacken(pvFields.fldfabdabrstornobons, 0, pvFieldsIntern.BdabrServiceCharge)
        pvFieldsIntern.z_614_fabdabrbedentgelt_nullable = 0
        BcdPacken(pvFields.fldfabdabrbedentgelt, 0, pvFieldsIntern.BdabrTimeTracking)
        pvFieldsIntern.z_616_fabdabrzeiterfassung_nullable = 0
        BcdPacken(pvFields.fldfabdabrzeiterfassung, 0, pvFieldsIntern.BdabrHouseVouchers)
        pvFieldsIntern.z_618_fabdabrhausbelege_nullable = 0
        BcdPacken(pvFields.fldfabdabrhausbelege, 0, pvFieldsIntern.BdabrRoomTotal)
        pvFieldsIntern.z_620_fabdabrzimmersumme_nullable = 0
        BcdPacken(pvFields.fldfabdabrzimmersumme, 0, pvFieldsIntern.BdabrFile)
        pvFieldsIntern.z_622_fabdabrfile_nullable = 0
        BcdPacken(pvFields.fldfabdabrfile, 0, pvFieldsIntern.BdabrIsEntry)
        pvFieldsIntern.z_624_fabdabristeingabe_nullable = 0
        BcdPacken(pvFields.fldfabdabristeingabe, 0, pvFieldsIntern.BdabrIsEntry1x)
        pvFieldsIntern.z_626_fabdabristeingabe1x_nullable = 0
        BcdPacken(pvFields.fldfabdabristeingabe1x, 0, pvFieldsIntern.BdabrMerge)
        pvFieldsIntern.z_628_fabdabrzusammenf_nullable = 0
        ' [Date] is one byte, 628 + 1 + 1 = 630. TaType, filled on the next call, is 4 bytes and
        ' gives 635.
        BcdPacken(pvFields.fldfabdabrzusammenf, 0, pvFieldsIntern.[Date])
        pvFieldsIntern.z_630_fadatum_nullable = 0
        BcdPacken(pvFields.fldfadatum, 0, pvFieldsIntern.TaType)
        pvFieldsIntern.z_635_fataart_nullable = 0
        BcdPacken(pvFields.fldfataart, 0, pvFieldsIntern.TaTime)
        pvFieldsIntern.z_637_fatauhrz_nullable = 0
        ' TimeClock is packed into TaBdabr, which is 3 bytes: 637 + 1 + 3 = 641.
        BcdPacken(pvFields.TimeClock, 0, pvFieldsIntern.TaBdabr)
        pvFieldsIntern.z_641_fatabdabr_nullable = 0
        BcdPacken(pvFields.fldfatabdabr, 0, pvFieldsIntern.TaBdabrCopies)
        pvFieldsIntern.z_643_fatabdabrcopies_nullable = 0
        BcdPacken(pvFields.fldfatabdabrcopies, 0, pvFieldsIntern.TaBdabrDetails)
        pvFieldsIntern.z_645_fatabdabrdetails_nullable = 0
        BcdPacken(pvFields.fldfatabdabrdetails, 0, pvFieldsIntern.TaDayPrint)
        pvFieldsIntern.z_647_fatatagesabdrucken_nullable = 0
        BcdPacken(pvFields.fldfatatagesabdrucken, 0, pvFieldsIntern.TaTibar)
        pvFieldsIntern.z_649_fatatibar_nullable = 0
        BcdPacken(pvFields.fldfatatibar, 0, pvFieldsIntern.TaTibarPrint)
        pvFieldsIntern.z_651_fatatibardrucken_nullable = 0
        BcdPacken(pvFields.fldfatatibardrucken, 0, pvFieldsIntern.TaBon0)
        pvFieldsIntern.z_653_fatabon0_nullable = 0
        BcdPacken(pvFields.fldfatabon0, 0, pvFieldsIntern.TaWsNr)
        pvFieldsIntern.z_655_fatawsnr_nullable = 0
        ' TaTimeWsNr is 2 bytes: 655 + 1 + 2 = 658.
        BcdPacken(pvFields.fldfatawsnr, 0, pvFieldsIntern.TaTimeWsNr)
        pvFieldsIntern.z_658_fataderzeitbeiwsnr_nullable = 0
        ' The String read through TableTimeWsNo takes 3 characters: 658 + 1 + 3 = 662.
        pvFieldsIntern.TaProgramEnd = TextFeld(pvFields.TableTimeWsNo, 3)
        pvFieldsIntern.z_662_fataprogende_nullable = 0
        BcdPacken(pvFields.fldfataprogende, 0, pvFieldsIntern.TaProtocolChain)
        pvFieldsIntern.z_664_fataprotokollkette_nullable = 0
        ' The protocol-chain String gets 128 characters, the widest text in the record so far: 664
        ' + 1 + 128 = 793.
        pvFieldsIntern.TaTaxEvaluation = TextFeld(pvFields.fldfataprotokollkette, 128)
        pvFieldsIntern.z_793_fatasteuerauswertung_nullable = 0
        BcdPacken(pvFields.fldfatasteuerauswertung, 0, pvFieldsIntern.TaHideNeutral)
        pvFieldsIntern.z_795_fatahideneutral_nullable = 0
        BcdPacken(pvFields.fldfatahideneutral, 0, pvFieldsIntern.TaTiOpen)
        pvFieldsIntern.z_797_fatatioffen_nullable = 0
        BcdPacken(pvFields.fldfatatioffen, 0, pvFieldsIntern.TaOpenListEti)
        pvFieldsIntern.z_799_fatalisteoffeneti_nullable = 0
        BcdPacken(pvFields.fldfatalisteoffeneti, 0, pvFieldsIntern.TaStornoBons)
        pvFieldsIntern.z_801_fatastornobons_nullable = 0
        BcdPacken(pvFields.fldfatastornobons, 0, pvFieldsIntern.TaZi)
        pvFieldsIntern.z_803_fatazi_nullable = 0
        BcdPacken(pvFields.fldfatazi, 0, pvFieldsIntern.TaZiProrg)
        pvFieldsIntern.z_805_fataziprorg_nullable = 0
        BcdPacken(pvFields.fldfataziprorg, 0, pvFieldsIntern.TaBd)
        pvFieldsIntern.z_807_fatabd_nullable = 0
        BcdPacken(pvFields.fldfatabd, 0, pvFieldsIntern.TaBdOwnPage)
        pvFieldsIntern.z_809_fatabdeigeneseite_nullable = 0
        BcdPacken(pvFields.fldfatabdeigeneseite, 0, pvFieldsIntern.TaAusgProbeTrStand)
        pvFieldsIntern.z_811_fataausgprobetrstand_nullable = 0
        BcdPacken(pvFields.fldfataausgprobetrstand, 0, pvFieldsIntern.TaBookHotel)
        pvFieldsIntern.z_813_fataverbuchenhotel_nullable = 0
        BcdPacken(pvFields.fldfataverbuchenhotel, 0, pvFieldsIntern.TaBookHotelRz)
        pvFieldsIntern.z_815_fataverbuchenhotelrz_nullable = 0
        BcdPacken(pvFields.fldfataverbuchenhotelrz, 0, pvFieldsIntern.TimeTracking)
        pvFieldsIntern.z_817_fazeiterfassung_nullable = 0
        BcdPacken(pvFields.fldfazeiterfassung, 0, pvFieldsIntern.WgProtocolChain)
        pvFieldsIntern.z_819_fawgprotokollkette_nullable = 0
        ' This is the second 128-character text: 819 + 1 + 128 = 948.
        pvFieldsIntern.ZaAmountZeroLead = TextFeld(pvFields.fldfawgprotokollkette, 128)
        pvFieldsIntern.z_948_fazabetrag0anfuehren_nullable = 0
        BcdPacken(pvFields.fldfazabetrag0anfuehren, 0, pvFieldsIntern.FlatPriceLevel)
        pvFieldsIntern.z_950_fapauschprebene_nullable = 0
        BcdPacken(pvFields.fldfapauschprebene, 0, pvFieldsIntern.ModuleFilverwAnzFil)
        pvFieldsIntern.z_952_famodulfilverwanzfil_nullable = 0
        ' ModuleAccountingBmd is 2 bytes, 952 + 1 + 2 = 955. CustomerDispBonsOfort, two calls on,
        ' is also 2 bytes, which gives 960.
        BcdPacken(pvFields.fldfamodulfilverwanzfil, 0, pvFieldsIntern.ModuleAccountingBmd)
        pvFieldsIntern.z_955_famodulfibu_bmd_nullable = 0
        BcdPacken(pvFields.fldfamodulfibu_bmd, 0, pvFieldsIntern.ModuleRadioCcConnect)
        pvFieldsIntern.z_957_famodulfunkccanschl_nullable = 0
        BcdPacken(pvFields.fldfamodulfunkccanschl, 0, pvFieldsIntern.CustomerDispBonsOfort)
        pvFieldsIntern.z_960_fakdispbonsofortdr_nullable = 0
        BcdPacken(pvFields.fldfakdispbonsofortdr, 0, pvFieldsIntern.ModuleCcElpay)
        pvFieldsIntern.z_962_famodulcc_elpay_nullable = 0
        BcdPacken(pvFields.fldfamodulcc_elpay, 0, pvFieldsIntern.FileNameLogo)
        pvFieldsIntern.z_964_fafilenamelogo_nullable = 0
        ' The logo file name takes 30 characters: 964 + 1 + 30 = 995.
        pvFieldsIntern.ModuleImportGa = TextFeld(pvFields.fldfafilenamelogo, 30)
        pvFieldsIntern.z_995_famodulimportga_nullable = 0
        ' fldfamodulimportga and fldfaimportga are packed by separate calls into separate buffers,
        ' ImportGa and ModuleHotelHs3, so neither value is taken from the other.
        BcdPacken(pvFields.fldfamodulimportga, 0, pvFieldsIntern.ImportGa)
        pvFieldsIntern.z_997_faimportga_nullable = 0
        BcdPacken(pvFields.fldfaimportga, 0, pvFieldsIntern.ModuleHotelHs3)
        pvFieldsIntern.z_999_famodulhot_hs3_nullable = 0
        BcdPacken(pvFields.fldfamodulhot_hs3, 0, pvFieldsIntern.ModuleRadioSpwp)
        pvFieldsIntern.z_1001_famodulfunk_spwp_nullable = 0
        BcdPacken(pvFields.fldfamodulfunk_spwp, 0, pvFieldsIntern.ModuleChipGantner2)
        pvFieldsIntern.z_1003_famodulchip_gantner2_nullable = 0
        BcdPacken(pvFields.fldfamodulchip_gantner2, 0, pvFieldsIntern.Tibar989Form)
        pvFieldsIntern.z_1005_fatibar989formular_nullable = 0
        BcdPacken(pvFields.fldfatibar989formular, 0, pvFieldsIntern.ModuleVoucher)
        pvFieldsIntern.z_1007_famodulgutschein_nullable = 0
        BcdPacken(pvFields.fldfamodulgutschein, 0, pvFieldsIntern.ModuleVoucherEguma)
        pvFieldsIntern.z_1009_famodulgutsch_eguma_nullable = 0
        BcdPacken(pvFields.fldfamodulgutsch_eguma, 0, pvFieldsIntern.BranchExportBd)
        pvFieldsIntern.z_1011_fafilialverwexportbd_nullable = 0
        BcdPacken(pvFields.fldfafilialverwexportbd, 0, pvFieldsIntern.ModuleMarketing)
        pvFieldsIntern.z_1013_famodulmarketing_nullable = 0
        BcdPacken(pvFields.fldfamodulmarketing, 0, pvFieldsIntern.Marketing)
        pvFieldsIntern.z_1015_famarketing_nullable = 0
        BcdPacken(pvFields.fldfamarketing, 0, pvFieldsIntern.TablePlanChange)
        pvFieldsIntern.z_1017_fatischplanaenderung_nullable = 0
        ' The String fldfatischplanaenderung takes 8 characters: 1017 + 1 + 8 = 1026.
        pvFieldsIntern.ProtQuantityComma = TextFeld(pvFields.fldfatischplanaenderung, 8)
        pvFieldsIntern.z_1026_faprotmengekomma_nullable = 0
        ' The two comma values go through separate one-byte buffers, ProtAmountComma and
        ' FillerCode. That gives flags 1028 and 1030.
        BcdPacken(pvFields.fldfaprotmengekomma, 0, pvFieldsIntern.ProtAmountComma)
        pvFieldsIntern.z_1028_faprotbetragkomma_nullable = 0
        BcdPacken(pvFields.fldfaprotbetragkomma, 0, pvFieldsIntern.FillerCode)
        pvFieldsIntern.z_1030_filler1_nullable = 0
        ' The last text takes 169 characters: 1030 + 1 + 169 = 1200. That is the record length
        ' VartoDB_ext writes before each record and uses in its 1202-byte step. Any width change
        ' above must be balanced here, or the record no longer totals 1200.
        pvFieldsIntern.Remainder = TextFeld(pvFields.fldfiller1, 169)
        ' Copies the finished structure to pPtr2 in one step, so the memory there must hold at
        ' least the marshalled size of that structure type. True makes the marshaller first
        ' release any sub-allocations of a structure of this type already stored at pPtr2.
        Marshal.StructureToPtr(pvFieldsIntern, pPtr2, True)
    End Sub

    ''' <summary>
    ''' Füllt den Puffer von btrInsertExtended: Anzahl der Sätze (Int16), dann je Satz seine Länge
    ''' (Int16, 1200) und den Satz aus Fields_ext, gepackt wie StructtoDB es für Fields tut.
    ''' </summary>
    Private Sub VartoDB_ext(ByRef pPtr As IntPtr)
        ' FieldsClass is a class, so Aktuell holds the same object as pvFields, not a copy.
        ' Assigning it back after the loop restores exactly the object the caller had.
        Dim Aktuell As FieldsClass = pvFields
        Dim Satz As IntPtr
        ' The buffer begins with the record count as an Int16. CShort checks the range, so more
        ' than 32767 entries throws OverflowException before any record is written. An empty array
        ' writes 0 and the loop body never runs.
        lybtrcom.Translate.Cmmn_WriteInt16(pPtr, 0, CShort(pvFieldsExtr.Length))
        For i As Integer = 0 To pvFieldsExtr.Length - 1
            ' Each entry takes 1202 bytes: a 2-byte length of 1200, then the record. For i = 1 the
            ' length goes at 2 + 1202 = 1204 and the record at 1206. The whole buffer needs 2 + n
            ' × 1202 bytes, for example 3608 for three records.
            lybtrcom.Translate.Cmmn_WriteInt16(pPtr, 2 + i * 1202, 1200S)
            ' StructtoDB reads its input only from pvFields, so each element is put there for the
            ' length of one call.
            pvFields = pvFieldsExtr(i)
            ' Satz points just past this entry's 2-byte length word. IntPtr.Add returns a new
            ' pointer and leaves pPtr itself unchanged.
            Satz = IntPtr.Add(pPtr, 4 + i * 1202)
            ' Each record is assembled in the one shared pvFieldsIntern and then copied out to its
            ' own offset. The copy at Satz is therefore separate from the ones before it in pPtr.
            StructtoDB(Satz)
        Next
        ' Puts the caller's record back, so pvFields is as it was before the loop.
        pvFields = Aktuell
    End Sub

#End Region

End Class

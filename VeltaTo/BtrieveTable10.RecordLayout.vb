Imports System.Runtime.InteropServices


Partial Public Class BtrieveTable10


    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=750)>
    Partial Friend Structure FieldsClass_priv

        ''' <summary>
        ''' This structure is the whole 750-byte record. Sequential layout with Pack 1 starts each
        ''' member at the byte right after the previous one, so every offset follows from
        ''' declaration order and array sizes alone. Reordering, resizing or inserting a member
        ''' shifts every later offset and misreads existing records. FapBez takes offsets 0 and 1.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapBez() As Byte
        ''' <summary>
        ''' Every value is followed by a one-byte companion whose name carries that byte's record
        ''' offset, here 2, right after the two bytes of FapBez. Keep these numbers in step with the
        ''' layout, because they are the quickest check that a change has not moved anything.
        ''' </summary>
        Friend z_002_fapbez_nullable As Byte
        ''' <summary>
        ''' Char arrays are marshaled with the layout's default ANSI character set, one byte per
        ''' character. These 20 characters take offsets 3 to 22, and the companion lands at 23.
        ''' Setting CharSet to Unicode would double every Char width and break the record.
        ''' Characters missing from the ANSI code page do not survive a write and read back.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Friend FapWsart() As Char
        ''' <summary>
        ''' FapWsart ends at 22, so this companion sits at 23 and the next value starts at 24. Any
        ''' companion offset can be checked the same way: the previous companion offset plus the
        ''' value's SizeConst plus one, here 2 + 20 + 1 = 23.
        ''' </summary>
        Friend z_023_fapwsart_nullable As Byte
        ''' <summary>
        ''' Single-byte values are still declared as one-element arrays. Each array must be
        ''' allocated with SizeConst elements before marshaling, because a shorter array makes the
        ''' marshaler throw instead of writing the record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapVollbild() As Byte
        ''' <summary>
        ''' FapVollbild is the single byte at 24, so its companion is at 25. Between one-byte values
        ''' the companion numbers step by two, as in 25, 27 and 29 for the three members after
        ''' FapWsart.
        ''' </summary>
        Friend z_025_fapvollbild_nullable As Byte
        ''' <summary>
        ''' FapPasswVorgabe is a raw byte at offset 26. A Byte element is written with its numeric
        ''' value unchanged, while a Char element goes through the ANSI conversion first.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapPasswVorgabe() As Byte
        Friend z_027_fappasswvorgabe_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapBenr() As Byte
        ''' <summary>
        ''' FapBenr is at 28 with its companion at 29. The two-byte members that follow widen the
        ''' step between companion numbers to three: 29, then 32, then 35.
        ''' </summary>
        Friend z_029_fapbenr_nullable As Byte
        ''' <summary>
        ''' FapOmcom covers offsets 30 and 31, and FapOmip covers 33 and 34. Each array must hold
        ''' exactly two elements when the record is written.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapOmcom() As Byte
        Friend z_032_fapomcom_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapOmip() As Byte
        ''' <summary>
        ''' The check rule gives 32 + 2 + 1 = 35 for this companion, and the 30-character text after
        ''' it starts at 36.
        ''' </summary>
        Friend z_035_fapomip_nullable As Byte
        ''' <summary>
        ''' These are 30 characters from offset 36 to 65, with the companion at 66. Shorter text has
        ''' to be padded to the full 30 characters, because the array length must match SizeConst.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Friend FapOmart() As Char
        ''' <summary>
        ''' 35 + 30 + 1 = 66, so this companion closes the text that began at 36. Offset 67 holds
        ''' the next single byte.
        ''' </summary>
        Friend z_066_fapomart_nullable As Byte
        ''' <summary>
        ''' FapOmrgVorza, FapOmrgNachza and FapGalvoNiaInix are single bytes at 67, 69 and 71, each
        ''' followed directly by its companion.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapOmrgVorza() As Byte
        Friend z_068_fapomrgvorza_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapOmrgNachza() As Byte
        Friend z_070_fapomrgnachza_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapGalvoNiaInix() As Byte
        Friend z_072_fapgalvoniainix_nullable As Byte
        ''' <summary>
        ''' FapOmbudispSort is a Char array of two, so offsets 73 and 74 hold two ANSI characters
        ''' rather than two raw bytes. Numeric values have to become Char before they can be stored
        ''' here.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapOmbudispSort() As Char
        ''' <summary>
        ''' 70 + 1 + 1 = 72 for the byte at 71. The two-character member that follows pushes the
        ''' next companion to 72 + 2 + 1 = 75.
        ''' </summary>
        Friend z_075_fapombudispsort_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapOmsammelnNachBon() As Byte
        Friend z_077_fapomsammelnnachbon_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapOmbdCodeStellenX() As Byte
        Friend z_079_fapombdcodestellenx_nullable As Byte
        ''' <summary>
        ''' FapKraeftigeFarben is another two-character Char member, at offsets 80 and 81, with its
        ''' companion at 82.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapKraeftigeFarben() As Char
        Friend z_082_fapkraeftigefarben_nullable As Byte
        ''' <summary>
        ''' The companion closes the characters at 80 and 81. The run that follows, from
        ''' FapSchnelleArbuttons at 83 through FapAutoBd at 101, is all single bytes, so its
        ''' companions fall on the even offsets 84 to 102.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchnelleArbuttons() As Byte
        Friend z_084_fapschnellearbuttons_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSb() As Byte
        Friend z_086_fapsb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapPrebene() As Byte
        Friend z_088_fapprebene_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapRabattProArtikel() As Byte
        Friend z_090_faprabattproartikel_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapRgpflicht() As Byte
        Friend z_092_faprgpflicht_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapRgOhneAusdruck() As Byte
        Friend z_094_faprgohneausdruck_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapRgFragen() As Byte
        Friend z_096_faprgfragen_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapHauptmaske() As Byte
        Friend z_098_faphauptmaske_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapZurueckZu() As Byte
        Friend z_100_fapzurueckzu_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapAutoBd() As Byte
        Friend z_102_fapautobd_nullable As Byte
        ''' <summary>
        ''' FapAutoBonierMaske holds two characters at 103 and 104. Its companion at 105 breaks the
        ''' even pattern of the run before it.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapAutoBonierMaske() As Char
        Friend z_105_fapautoboniermaske_nullable As Byte
        ''' <summary>
        ''' From FapAltTab at 106 through FapKarte at 116 every value is a single byte, so the
        ''' companions sit on the odd offsets 107 to 117.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapAltTab() As Byte
        Friend z_107_fapalttab_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapBonSort() As Byte
        Friend z_109_fapbonsort_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapRgSort() As Byte
        Friend z_111_faprgsort_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSofortBon() As Byte
        Friend z_113_fapsofortbon_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapRetrueberspringen() As Byte
        Friend z_115_fapretrueberspringen_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapKarte() As Byte
        Friend z_117_fapkarte_nullable As Byte
        ''' <summary>
        ''' FapKarteLa, FapKarteMb and FapLanRx are four-character Char members at 118–121, 123–126
        ''' and 128–131. Their companions, 122, 127 and 132, step by five.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend FapKarteLa() As Char
        Friend z_122_fapkartela_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend FapKarteMb() As Char
        Friend z_127_fapkartemb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend FapLanRx() As Char
        Friend z_132_faplanrx_nullable As Byte
        ''' <summary>
        ''' FapKredit holds two characters at 133 and 134, with its companion at 135.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapKredit() As Char
        Friend z_135_fapkredit_nullable As Byte
        ''' <summary>
        ''' From FapTigrStatistik at 136 through FapVorgabeTinr at 152 every value is one byte, so
        ''' the companions fall on the odd offsets 137 to 153.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapTigrStatistik() As Byte
        Friend z_137_faptigrstatistik_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapExit1Min() As Byte
        Friend z_139_fapexit1min_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapAutoLoetisch() As Byte
        Friend z_141_fapautoloetisch_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapLogti() As Byte
        Friend z_143_faplogti_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapLogBonierSystem() As Byte
        Friend z_145_faplogboniersystem_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapBdaBrMitCode() As Byte
        Friend z_147_fapbdabrmitcode_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapTelvevex() As Byte
        ''' <summary>
        ''' This companion's name uses a different word from the value above it, but the marshaler
        ''' pairs fields by order and not by name. This byte is offset 149, the one right after
        ''' FapTelvevex at 148, and renaming either field leaves the layout unchanged.
        ''' </summary>
        Friend z_149_faptiplan_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapTelvevexZi() As Byte
        ''' <summary>
        ''' In the same way, this byte at 151 follows FapTelvevexZi at 150. Only its position ties
        ''' it to that value.
        ''' </summary>
        Friend z_151_faptiplanzi_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapVorgabeTinr() As Byte
        Friend z_153_fapvorgabetinr_nullable As Byte
        ''' <summary>
        ''' These are three raw bytes at offsets 154 to 156. Nothing in this layout fixes how
        ''' multi-byte members combine into a value, so the code that reads them decides that.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend FapVorgabeRaumnr() As Byte
        ''' <summary>
        ''' 153 + 3 + 1 = 157, the byte right after the three raw bytes that start at 154.
        ''' </summary>
        Friend z_157_fapvorgaberaumnr_nullable As Byte
        ''' <summary>
        ''' FapTinrUeberspringen takes offsets 158 and 159, with its companion at 160.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapTinrUeberspringen() As Byte
        Friend z_160_faptinrueberspringen_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapTischGleichZimmer() As Byte
        Friend z_162_faptischgleichzimmer_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapAutoTizuordnung() As Byte
        ''' <summary>
        ''' This companion's name spells its member differently. Only its position matters to
        ''' marshaling: it is offset 164, directly after FapAutoTizuordnung at 163.
        ''' </summary>
        Friend z_164_fapautotizizuordnung_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapAutoZitizuordnung() As Byte
        Friend z_166_fapautozitizuordnung_nullable As Byte
        ''' <summary>
        ''' FapErlaubterRaumnrn is the single byte at 167. Its companion at 168 is the last byte
        ''' before the two 64-character members.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapErlaubterRaumnrn() As Byte
        Friend z_168_faperlaubteraumnrn_nullable As Byte
        ''' <summary>
        ''' The two 64-character fields are the widest in the record. They take offsets 169 to 232
        ''' with the companion at 233, and 234 to 297 with the companion at 298.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Friend FapErlaubteTigr() As Char
        Friend z_233_faperlaubtetigr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=64)>
        Friend FapTischTimeoutFarbe() As Char
        ''' <summary>
        ''' 233 + 64 + 1 = 298 confirms that the second wide member ends at 297.
        ''' </summary>
        Friend z_298_faptischtimeoutfarbe_nullable As Byte
        ''' <summary>
        ''' FapMengenkzZw is three raw bytes at 299 to 301. Its companion at 302 is 298 + 3 + 1.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend FapMengenkzZw() As Byte
        Friend z_302_fapmengenkzzw_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapBonSteuerung() As Byte
        Friend z_304_fapbonsteuerung_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapBonSteuerungChef() As Byte
        Friend z_306_fapbonsteuerungchef_nullable As Byte
        ''' <summary>
        ''' FapParkenBeiDrucker is the single byte at 307 and its companion is at 308. The
        ''' eight-character member after it therefore starts at 309.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapParkenBeiDrucker() As Byte
        Friend z_308_fapparkenbeidrucker_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Friend FapKommentarErot() As Char
        ''' <summary>
        ''' FapKommentarErot fills 309 to 316, so this companion is 308 + 8 + 1 = 317.
        ''' </summary>
        Friend z_317_fapkommentarerot_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapBeilagenRot() As Byte
        Friend z_319_fapbeilagenrot_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapStornoRot() As Byte
        Friend z_321_fapstornorot_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapCopyDatumKasseOff() As Byte
        Friend z_323_fapcopydatumkasseoff_nullable As Byte
        ''' <summary>
        ''' FapAusgabeA4 is four raw bytes at 324 to 327. Unlike the earlier four-wide members, it
        ''' is declared as Byte, so its elements carry numeric values and bypass the ANSI
        ''' conversion.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend FapAusgabeA4() As Byte
        Friend z_328_fapausgabea4_nullable As Byte
        ''' <summary>
        ''' FapPfadCrw is a single byte at 329, with its companion at 330.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapPfadCrw() As Byte
        Friend z_330_fappfadcrw_nullable As Byte
        ''' <summary>
        ''' FapDruckerKasseOff holds ten ANSI characters at 331 to 340. Its companion is 330 + 10 +
        ''' 1 = 341.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
        Friend FapDruckerKasseOff() As Char
        Friend z_341_fapdruckerkasseoff_nullable As Byte
        ''' <summary>
        ''' FapLade holds eight characters at 342 to 349, with its companion at 350.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
        Friend FapLade() As Char
        Friend z_350_faplade_nullable As Byte
        ''' <summary>
        ''' FapLadeCom, FapLade2Com, FapLade3Com and FapLadeAufsBleererti are two-byte members
        ''' starting at 351, 354, 357 and 360. Their companions, 353, 356, 359 and 362, step by
        ''' three.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapLadeCom() As Byte
        Friend z_353_fapladecom_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapLade2Com() As Byte
        Friend z_356_faplade2com_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapLade3Com() As Byte
        Friend z_359_faplade3com_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapLadeAufsBleererti() As Byte
        Friend z_362_fapladeaufsbleererti_nullable As Byte
        ''' <summary>
        ''' FapDisplay is the single byte at 363. The two-byte members after it start at 365 and
        ''' 368, and FapDisplayPreisBetr is the single byte at 371.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapDisplay() As Byte
        Friend z_364_fapdisplay_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapDisplayCom() As Byte
        Friend z_367_fapdisplaycom_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapDisplayOhnePreis() As Byte
        Friend z_370_fapdisplayohnepreis_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapDisplayPreisBetr() As Byte
        Friend z_372_fapdisplaypreisbetr_nullable As Byte
        ''' <summary>
        ''' FapChip is the single byte at 373. The two-byte members FapChipCom and
        ''' FapChipPreisUmrechn follow at 375–376 and 378–379.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapChip() As Byte
        Friend z_374_fapchip_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapChipCom() As Byte
        Friend z_377_fapchipcom_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapChipPreisUmrechn() As Byte
        Friend z_380_fapchippreisumrechn_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapHandyChip() As Byte
        Friend z_382_faphandychip_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapHandyChipZi() As Byte
        Friend z_384_faphandychipzi_nullable As Byte
        ''' <summary>
        ''' FapCc is the single byte at 385. FapCcCom and FapBk follow as two-byte members at
        ''' 387–388 and 390–391.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapCc() As Byte
        Friend z_386_fapcc_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapCcCom() As Byte
        Friend z_389_fapcccom_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapBk() As Byte
        Friend z_392_fapbk_nullable As Byte
        ''' <summary>
        ''' FapWaage is the single byte at 393. FapWaageCom and FapWaageProbergrenze follow at
        ''' 395–396 and 398–399.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapWaage() As Byte
        Friend z_394_fapwaage_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapWaageCom() As Byte
        Friend z_397_fapwaagecom_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapWaageProbergrenze() As Byte
        Friend z_400_fapwaageprobergrenze_nullable As Byte
        ''' <summary>
        ''' Unlike its one-element neighbours, this member is Char. It holds one ANSI character at
        ''' offset 401 rather than a raw byte value.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapScanner() As Char
        Friend z_402_fapscanner_nullable As Byte
        ''' <summary>
        ''' FapScannerPreisProKg is two raw bytes at 403 and 404. Its companion is 402 + 2 + 1 =
        ''' 405.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapScannerPreisProKg() As Byte
        Friend z_405_fapscannerpreisprokg_nullable As Byte
        ''' <summary>
        ''' FapSchluessel is the single byte at 406. FapSchluesselCom and FapSchluesselAutoAb follow
        ''' as two-byte members at 408–409 and 411–412.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchluessel() As Byte
        Friend z_407_fapschluessel_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapSchluesselCom() As Byte
        Friend z_410_fapschluesselcom_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapSchluesselAutoAb() As Byte
        Friend z_413_fapschluesselautoab_nullable As Byte
        ''' <summary>
        ''' FapManuellAnmelden is at 414 and FapTransfer at 416. FapTransferCom and FapTransferIp
        ''' take 418–419 and 421–422, which leaves the companion at 423 directly before the next
        ''' 30-character member.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapManuellAnmelden() As Byte
        Friend z_415_fapmanuellanmelden_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapTransfer() As Byte
        Friend z_417_faptransfer_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapTransferCom() As Byte
        Friend z_420_faptransfercom_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapTransferIp() As Byte
        Friend z_423_faptransferip_nullable As Byte
        ''' <summary>
        ''' These are 30 characters at offsets 424 to 453, with the companion at 454.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Friend FapSchankErsteplu() As Char
        Friend z_454_fapschankersteplu_nullable As Byte
        ''' <summary>
        ''' FapSchankDebit1Zu1 is three raw bytes at 455 to 457. Its companion is 454 + 3 + 1 = 458.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend FapSchankDebit1Zu1() As Byte
        Friend z_458_fapschankdebit1zu1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankDebitAdd1() As Byte
        Friend z_460_fapschankdebitadd1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankDebitSubtr1() As Byte
        Friend z_462_fapschankdebitsubtr1_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankDebitSubtrV() As Byte
        Friend z_464_fapschankdebitsubtrv_nullable As Byte
        ''' <summary>
        ''' FapSchankDebitSubtrB is at 465–467 and FapSchankAusgang at 469–471. Both are three bytes
        ''' wide, so their companions are 468 and 472.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend FapSchankDebitSubtrB() As Byte
        Friend z_468_fapschankdebitsubtrb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend FapSchankAusgang() As Byte
        Friend z_472_fapschankausgang_nullable As Byte
        ''' <summary>
        ''' FapSchankAusgangV is five raw bytes at 473 to 477. It is the widest Byte member before
        ''' the schedule group, and its companion is 472 + 5 + 1 = 478.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
        Friend FapSchankAusgangV() As Byte
        Friend z_478_fapschankausgangv_nullable As Byte
        ''' <summary>
        ''' FapSchankAusgangB and FapSchankUmschalter are two-byte members at 479–480 and 482–483.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapSchankAusgangB() As Byte
        Friend z_481_fapschankausgangb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapSchankUmschalter() As Byte
        Friend z_484_fapschankumschalter_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankTiEingabe() As Byte
        Friend z_486_fapschanktieingabe_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankIsb() As Byte
        Friend z_488_fapschankisb_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankKreditBed() As Byte
        Friend z_490_fapschankkreditbed_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankKreditMenge() As Byte
        Friend z_492_fapschankkreditmenge_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankChecksumme() As Byte
        Friend z_494_fapschankchecksumme_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankKasMast() As Byte
        Friend z_496_fapschankkasmast_nullable As Byte
        ''' <summary>
        ''' FapSchankAnzZapf is two bytes at 497 and 498. The single-byte members on either side
        ''' keep their companions on even offsets, 496 before it and 501 after the next byte.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapSchankAnzZapf() As Byte
        Friend z_499_fapschankanzzapf_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankAnzBon() As Byte
        Friend z_501_fapschankanzbon_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankAnzBd() As Byte
        Friend z_503_fapschankanzbd_nullable As Byte
        ''' <summary>
        ''' FapSchankMitPreis takes 504 and 505, with its companion at 506.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapSchankMitPreis() As Byte
        Friend z_506_fapschankmitpreis_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankAnzNachk() As Byte
        Friend z_508_fapschankanznachk_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankWallaMini() As Byte
        Friend z_510_fapschankwallamini_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankWallaAdd() As Byte
        Friend z_512_fapschankwallaadd_nullable As Byte
        ''' <summary>
        ''' FapSchankWallaEurom is three raw bytes at 513 to 515, with its companion at 516.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend FapSchankWallaEurom() As Byte
        Friend z_516_fapschankwallaeurom_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankWallaWvs() As Byte
        Friend z_518_fapschankwallawvs_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapZiAktualisieren() As Byte
        Friend z_520_fapziaktualisieren_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapFilialVerwTcp() As Byte
        Friend z_522_fapfilialverwtcp_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankTisch() As Byte
        Friend z_524_fapschanktisch_nullable As Byte
        ''' <summary>
        ''' FapSchankTischAddBd is three raw bytes at 525 to 527, with its companion at 528.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend FapSchankTischAddBd() As Byte
        Friend z_528_fapschanktischaddbd_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankBdAn() As Byte
        Friend z_530_fapschankbdan_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSchankBdAb() As Byte
        Friend z_532_fapschankbdab_nullable As Byte
        ''' <summary>
        ''' The four transfer flags from here on are single bytes at 533, 535, 537 and 539. The last
        ''' companion, at 540, sits right before the schedule members that start at 541.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapTransferMinimize() As Byte
        Friend z_534_faptransferminimize_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapTransferPruefen() As Byte
        Friend z_536_faptransferpruefen_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapTransferStart() As Byte
        Friend z_538_faptransferstart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapTransferPause() As Byte
        Friend z_540_faptransferpause_nullable As Byte
        ''' <summary>
        ''' The schedule members that follow have fixed widths of 3, 4 or 5 bytes. Their declared
        ''' sizes, not their names, decide where each value is read. For example, FapAruebertrDate
        ''' covers 541 to 543 with its companion at 544, and the next member starts at 545.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend FapAruebertrDate() As Byte
        Friend z_544_faparuebertrdate_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend FapAruebertrTime() As Byte
        ''' <summary>
        ''' FapAruebertrTime is four bytes at 545 to 548, with its companion at 549.
        ''' </summary>
        Friend z_549_faparuebertrtime_nullable As Byte
        ''' <summary>
        ''' FapBduebertrDate is five bytes at 550 to 554, while FapAruebertrDate is only three.
        ''' Members with similar names do not share a width here, so code that reads one cannot be
        ''' reused for another without checking its SizeConst.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
        Friend FapBduebertrDate() As Byte
        Friend z_555_fapbduebertrdate_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend FapBduebertrTime() As Byte
        Friend z_560_fapbduebertrtime_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
        Friend FapGauebertrDate() As Byte
        Friend z_566_fapgauebertrdate_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend FapGauebertrTime() As Byte
        Friend z_571_fapgauebertrtime_nullable As Byte
        ''' <summary>
        ''' FapKostimpMittagDate is five bytes at 572 to 576, while FapKostimpAbendDate is four
        ''' bytes at 578 to 581.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
        Friend FapKostimpMittagDate() As Byte
        Friend z_577_fapkostimpmittagdate_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend FapKostimpAbendDate() As Byte
        Friend z_582_fapkostimpabenddate_nullable As Byte
        ''' <summary>
        ''' FapKreditLoeschDatum and FapDellogFiles are four bytes each, at 583–586 and 588–591.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend FapKreditLoeschDatum() As Byte
        Friend z_587_fapkreditloeschdatum_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Friend FapDellogFiles() As Byte
        Friend z_592_fapdellogfiles_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapLadeAnzImpulse() As Byte
        Friend z_594_fapladeanzimpulse_nullable As Byte
        ''' <summary>
        ''' FapHandyCc is two bytes at 595 and 596. It sits between the single bytes
        ''' FapLadeAnzImpulse at 593 and FapElpayClient at 598.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapHandyCc() As Byte
        Friend z_597_faphandycc_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapElpayClient() As Byte
        Friend z_599_fapelpayclient_nullable As Byte
        ''' <summary>
        ''' FapReportKommentarDr takes 600 and 601. FapCcip follows as the single byte at 603, with
        ''' its companion at 604.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapReportKommentarDr() As Byte
        Friend z_602_fapreportkommentardr_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapCcip() As Byte
        Friend z_604_fapccip_nullable As Byte
        ''' <summary>
        ''' These are 30 characters at offsets 605 to 634, with the companion at 635.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Friend FapPepperTerminalTyp() As Char
        Friend z_635_fappepperterminaltyp_nullable As Byte
        ''' <summary>
        ''' FapChipHks is three raw bytes at 636 to 638. Its companion is 635 + 3 + 1 = 639.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
        Friend FapChipHks() As Byte
        Friend z_639_fapchiphks_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapSpart() As Byte
        Friend z_641_fapspart_nullable As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapGutschein() As Byte
        Friend z_643_fapgutschein_nullable As Byte
        ''' <summary>
        ''' FapChipOrderCardArt takes 644 and 645, with its companion at 646.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
        Friend FapChipOrderCardArt() As Byte
        Friend z_646_fapchipordercardart_nullable As Byte
        ''' <summary>
        ''' This is a single byte at offset 647, with its companion at 648.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Friend FapFiller() As Byte
        ''' <summary>
        ''' This companion is the last byte before FillerText at 649. If a member is removed instead
        ''' of added, Size:=750 still pads the marshaled structure to 750 bytes. The total length
        ''' then looks correct while every later offset, FillerText's start included, moves back.
        ''' </summary>
        Friend z_648_filler_nullable As Byte
        ''' <summary>
        ''' FillerText fills offsets 649 to 749, so the members add up to exactly 750 bytes: 649 +
        ''' 101 = 750. A new member has to take its bytes, companion included, from this array. For
        ''' example, a 4-byte value plus its companion leaves 96 characters here. Size:=750 does not
        ''' cut off members that run past it, so an overflow makes the structure longer than the
        ''' record.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=101)>
        Friend FillerText() As Char

    End Structure

End Class

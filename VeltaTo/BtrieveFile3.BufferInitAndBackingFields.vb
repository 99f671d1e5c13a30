' Holds two nested parts of BtrieveFile3: a Friend structure whose initi method gives every one of
' its byte-array members a fresh, zero-filled buffer of fixed length, and a public FieldsClass
' that declares private String and Decimal fields and implements INotifyPropertyChanged. The
' structure's array members stay Nothing until initi runs, so it must be called before any of them
' is indexed or written. Because FieldsClass_priv is a value type, initi has to be called on the
' variable that is kept, not on a temporary copy. In VB the number in New Byte(n) {} is the upper
' bound, so each buffer holds n + 1 bytes.
Partial Public Class BtrieveFile3

    Partial Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Allocates every buffer at its fixed length, with each new array zero-filled. Calling it
        ''' again throws away the old arrays and their contents and starts from zeros. Copies of the
        ''' structure made after this call share the same array objects, so a write through one copy
        ''' is seen through the others. A copy taken before the call still holds Nothing in these
        ''' members.
        ''' </summary>
        Friend Sub initi()
            ' Upper bound 1 gives a two-byte buffer with valid indexes 0 and 1; index 2 would
            ' throw IndexOutOfRangeException.
            CashDeskCount = New Byte(1) {}
            License6 = New Byte(1) {}
            ' Upper bound 3, so four bytes, indexes 0 to 3.
            ExpiryDate = New Byte(3) {}
            DemoVersion = New Byte(3) {}
            ' Upper bound 0 still gives one byte (index 0), not an empty array. Most of the
            ' one-flag members below are sized the same way.
            License12 = New Byte(0) {}
            ModuleStorageControl = New Byte(0) {}
            ModuleStoragePurchase = New Byte(0) {}
            ModuleLabels = New Byte(0) {}
            ModuleMobileInventory = New Byte(0) {}
            ModuleImportSupplier = New Byte(0) {}
            ModulePck = New Byte(0) {}
            ModuleCabinet = New Byte(0) {}
            ModuleScConnect = New Byte(0) {}
            ' Two bytes, unlike the one-byte members on either side of it.
            ModuleScWalla = New Byte(1) {}
            ModuleScNoris = New Byte(0) {}
            ModuleScHartek1 = New Byte(0) {}
            ModuleScHartekAlt = New Byte(0) {}
            ModuleScHartek2 = New Byte(0) {}
            ModuleScElResta = New Byte(0) {}
            ModuleScNews = New Byte(0) {}
            ModuleScGruber = New Byte(0) {}
            ModuleScE8 = New Byte(0) {}
            ModuleScE9 = New Byte(0) {}
            ModuleScTbtAlt = New Byte(0) {}
            ModuleScTbt = New Byte(0) {}
            ModuleScAddimat = New Byte(0) {}
            ModuleScMelitta = New Byte(0) {}
            ModuleScDin66019 = New Byte(0) {}
            ModuleChip = New Byte(0) {}
            ModuleChipConnect = New Byte(0) {}
            ' Another two-byte buffer within a run of one-byte members.
            ModuleChipEvis = New Byte(1) {}
            ModuleChipDialock = New Byte(0) {}
            ModuleChipKaba = New Byte(0) {}
            ModuleChipKaufmann = New Byte(0) {}
            ModuleChipGantner = New Byte(0) {}
            ModuleChipDallmayr = New Byte(0) {}
            ModuleChipSiemens = New Byte(0) {}
            ModuleChipOrderC = New Byte(0) {}
            ' One byte, like most of the module buffers that follow.
            ModuleCc = New Byte(0) {}
            ModuleCcConnect = New Byte(0) {}
            ' Two bytes.
            ModuleCcKiew = New Byte(1) {}
            ModuleCcPepper = New Byte(0) {}
            ModuleRadio = New Byte(0) {}
            ModuleRadioPpc = New Byte(0) {}
            ModuleRadioOmdonmax = New Byte(0) {}
            ModuleRadioOmsol = New Byte(0) {}
            ModuleRadioConnect = New Byte(0) {}
            ' Two bytes; the two members after it repeat the pattern, with one two-byte buffer,
            ' then one single byte, then another two-byte buffer.
            ModuleRadioChConnect = New Byte(1) {}
            ModuleECard = New Byte(1) {}
            ModuleECardConnect = New Byte(0) {}
            ModuleECardIpad = New Byte(1) {}
            ModuleScale = New Byte(0) {}
            ModuleScaleConnect = New Byte(0) {}
            ' Two bytes, while the two scale members before it are one byte each.
            ModuleScale0204 = New Byte(1) {}
            ModuleScanner = New Byte(0) {}
            ModuleScannerConnect = New Byte(0) {}
            ' Two bytes.
            ModuleTableGroups = New Byte(1) {}
            ModuleHotel = New Byte(0) {}
            ModuleHotelLima = New Byte(0) {}
            ModuleHotelFidelio = New Byte(0) {}
            ModuleHotelGastrodat = New Byte(0) {}
            ModuleHotelAida = New Byte(0) {}
            ModuleHotelProtel = New Byte(0) {}
            ModuleHotelHotcom = New Byte(0) {}
            ModuleHotelGalretor = New Byte(0) {}
            ModuleHotelBap = New Byte(0) {}
            ModuleHotelElite = New Byte(0) {}
            ModuleHotelCasa = New Byte(0) {}
            ModuleHotelCasaNeu = New Byte(0) {}
            ModuleHotelGms = New Byte(0) {}
            ModuleHotelHogatex = New Byte(0) {}
            ModuleHotelAnzzi = New Byte(0) {}
            ModuleTires = New Byte(0) {}
            ModuleCashBook = New Byte(0) {}
            ModuleAccounting = New Byte(0) {}
            ModuleAccountingIkra = New Byte(0) {}
            ModuleAccountingMettler = New Byte(0) {}
            ModuleAccountingNavision = New Byte(0) {}
            ModuleAccountingWinline = New Byte(0) {}
            ModuleBulkFunction = New Byte(0) {}
            ModuleMb = New Byte(0) {}
            ModuleBranchAdmin = New Byte(0) {}
            ModuleImportArticle = New Byte(0) {}
            ModuleCustomerDispatch = New Byte(0) {}
            ModuleStorage = New Byte(0) {}
            ModuleEkvk = New Byte(0) {}
            ModuleInventoryEntry = New Byte(0) {}
            ModuleOrderMinCheck = New Byte(0) {}
            ModuleOrderMinusCheck = New Byte(0) {}
            ModuleMobileInv = New Byte(0) {}
            ModuleWarehouseSelection = New Byte(0) {}
            ModuleDuplicateVersion = New Byte(0) {}
            ModulePckGeneral = New Byte(0) {}
            ModulePckImport = New Byte(0) {}
            ModuleChipBalanceCard = New Byte(0) {}
            ' One-byte buffers again, up to the two-byte member on the next line.
            HotelSetting = New Byte(0) {}
            ' Two bytes, indexes 0 and 1.
            FidelioBookingRg = New Byte(1) {}
            ProtelPrebeneHotel = New Byte(0) {}
            HotelBookingKi = New Byte(0) {}
            HotelBookingArt = New Byte(0) {}
            HotelCheckoutCheck = New Byte(0) {}
            AccountingSetting = New Byte(0) {}
            ' Two bytes, followed by two single-byte members.
            CollectiveReceiptType = New Byte(1) {}
            CollectiveReceiptDateRange = New Byte(0) {}
            CollectiveReceiptUpcharge = New Byte(0) {}
            OperationAdministration = New Byte(0) {}
            OperationType = New Byte(0) {}
            BranchImportLa = New Byte(0) {}
            PasswordSpecial = New Byte(0) {}
            ' First of eight consecutive two-byte buffers, 8 × 2 = 16 bytes in total for the
            ' group.
            CallPricePe1 = New Byte(1) {}
            CallPriceEv1 = New Byte(1) {}
            CallPriceKu1 = New Byte(1) {}
            CallPriceAi1 = New Byte(1) {}
            CallPriceBr1 = New Byte(1) {}
            CallPriceSc1 = New Byte(1) {}
            CallPriceVw1 = New Byte(1) {}
            CallPriceFa1 = New Byte(1) {}
            ' Two bytes; the two sort members after it are one byte each.
            SortGas = New Byte(1) {}
            SortAr = New Byte(0) {}
            SortJederAufJedenTisch = New Byte(0) {}
            TinRv = New Byte(0) {}
            ' Upper bound 7 gives eight bytes, indexes 0 to 7; the next member is the same size.
            TinRb = New Byte(7) {}
            RefreshTableType = New Byte(7) {}
            PosRegister = New Byte(0) {}
            PosSecondRegister = New Byte(0) {}
            DuplicateAmount = New Byte(0) {}
            ' Four bytes, between single-byte members.
            TableTransfer = New Byte(3) {}
            SalesTransfer = New Byte(0) {}
            FirstTableCard = New Byte(0) {}
            ' Eight bytes, and the member below it is eight bytes as well.
            FirstTableName = New Byte(7) {}
            Price1Usage = New Byte(7) {}
            SwitchMwLevel = New Byte(0) {}
            TibarForm = New Byte(0) {}
            KiForm = New Byte(0) {}
            ' Three bytes, indexes 0 to 2; the next member has the same length.
            TimeEndArNr = New Byte(2) {}
            LastAraEndDate = New Byte(2) {}
            ' Four bytes, then five, four, five and four for the members that follow, so the six
            ' members from here down take 4 + 5 + 4 + 5 + 4 + 3 (counting this one's predecessor)
            ' bytes as declared.
            LastAraEndTime = New Byte(3) {}
            LastGaaEndDate = New Byte(4) {}
            LastGaaEndTime = New Byte(3) {}
            LastBdaEndDate = New Byte(4) {}
            LastBdaEndTime = New Byte(3) {}
            ' Upper bound 4 gives five bytes.
            BonierLimit = New Byte(4) {}
            BonLimitForwardAmount = New Byte(0) {}
            ' Four bytes each for this member and the next; the one after that is three.
            BonLimitBlockAmount = New Byte(3) {}
            BonLimitArNr = New Byte(3) {}
            BonLimitTinr = New Byte(2) {}
            ' Upper bound 8 gives nine bytes, the longest buffer in the method, indexes 0 to 8.
            BonLimitShortCode = New Byte(8) {}
            BdabrStornoBons = New Byte(0) {}
            BdabrServiceCharge = New Byte(0) {}
            BdabrTimeTracking = New Byte(0) {}
            BdabrHouseVouchers = New Byte(0) {}
            BdabrRoomTotal = New Byte(0) {}
            BdabrFile = New Byte(0) {}
            BdabrIsEntry = New Byte(0) {}
            BdabrIsEntry1x = New Byte(0) {}
            BdabrMerge = New Byte(0) {}
            ' The brackets are needed because Date is a Visual Basic keyword; without them this
            ' line would not compile.
            [Date] = New Byte(0) {}
            ' Four bytes; the time member after it is one byte and the one after that is three.
            TaType = New Byte(3) {}
            TaTime = New Byte(0) {}
            TaBdabr = New Byte(2) {}
            TaBdabrCopies = New Byte(0) {}
            TaBdabrDetails = New Byte(0) {}
            TaDayPrint = New Byte(0) {}
            TaTibar = New Byte(0) {}
            TaTibarPrint = New Byte(0) {}
            TaBon0 = New Byte(0) {}
            TaWsNr = New Byte(0) {}
            ' Two bytes, among one-byte members.
            TaTimeWsNr = New Byte(1) {}
            TaProtocolChain = New Byte(0) {}
            TaHideNeutral = New Byte(0) {}
            TaTiOpen = New Byte(0) {}
            TaOpenListEti = New Byte(0) {}
            TaStornoBons = New Byte(0) {}
            TaZi = New Byte(0) {}
            TaZiProrg = New Byte(0) {}
            TaBd = New Byte(0) {}
            TaBdOwnPage = New Byte(0) {}
            TaAusgProbeTrStand = New Byte(0) {}
            TaBookHotel = New Byte(0) {}
            TaBookHotelRz = New Byte(0) {}
            TimeTracking = New Byte(0) {}
            WgProtocolChain = New Byte(0) {}
            FlatPriceLevel = New Byte(0) {}
            ModuleFilverwAnzFil = New Byte(0) {}
            ' Two bytes.
            ModuleAccountingBmd = New Byte(1) {}
            ModuleRadioCcConnect = New Byte(0) {}
            ' Two bytes; the remaining members down to the end are one byte each.
            CustomerDispBonsOfort = New Byte(1) {}
            ModuleCcElpay = New Byte(0) {}
            FileNameLogo = New Byte(0) {}
            ImportGa = New Byte(0) {}
            ModuleHotelHs3 = New Byte(0) {}
            ModuleRadioSpwp = New Byte(0) {}
            ModuleChipGantner2 = New Byte(0) {}
            Tibar989Form = New Byte(0) {}
            ModuleVoucher = New Byte(0) {}
            ModuleVoucherEguma = New Byte(0) {}
            BranchExportBd = New Byte(0) {}
            ModuleMarketing = New Byte(0) {}
            Marketing = New Byte(0) {}
            TablePlanChange = New Byte(0) {}
            ProtAmountComma = New Byte(0) {}
            ' Last buffer set here, one byte long.
            FillerCode = New Byte(0) {}
        End Sub
    End Structure

    Partial Public Class FieldsClass
        Implements ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The fields below are Private, so code outside FieldsClass reaches them only through
        ''' members of the class. A String field stays Nothing until it is assigned.
        ''' </summary>
        Private fldfakey_priv As String

        Private fldfaname_priv As String

        ''' <summary>
        ''' A Decimal field starts at 0 when the object is created, so a count, a flag or a date
        ''' held this way reads as 0 until it is assigned.
        ''' </summary>
        Private fldfaanzuser_priv As Decimal

        Private fldfaanzkassen_priv As Decimal

        Private fldfalizenznr6_priv As Decimal

        ''' <summary>
        ''' Held as a Decimal rather than a Date, so no date checking happens when a value is stored
        ''' here.
        ''' </summary>
        Private fldfaablaufdatum_priv As Decimal

        Private fldfademoversion_priv As Decimal

        ''' <summary>
        ''' A String, unlike the other licence-number field above, which is a Decimal.
        ''' </summary>
        Private fldfalizenznr12_priv As String

        Private fldfaort_priv As String

        Private fldfastaat_priv As String

        Private fldfabetrieb_priv As String

        ''' <summary>
        ''' The module fields from here on are all Decimal.
        ''' </summary>
        Private fldfamodullagerbasis_priv As Decimal

        Private fldfamodullagerkontr_priv As Decimal

        Private fldfamodullagereinkauf_priv As Decimal

        Private fldfamoduletiketten_priv As Decimal

        Private fldfamodulmobileinv_priv As Decimal

        Private fldfamodulimportlief_priv As Decimal

        Private fldfamodulpck_priv As Decimal

        Private fldfamodulschank_priv As Decimal

        Private fldfamodulsc_anschl_priv As Decimal

        Private fldfamodulsc_walla_priv As Decimal

        Private fldfamodulsc_noris_priv As Decimal

        Private fldfamodulsc_hartek1_priv As Decimal

        Private fldfamodulsc_hartekalt_priv As Decimal

        Private fldfamodulsc_hartek2_priv As Decimal

        Private fldfamodulsc_elresta_priv As Decimal

        Private fldfamodulsc_news_priv As Decimal

        Private fldfamodulsc_gruber_priv As Decimal

        Private fldfamodulsc_e8_priv As Decimal

        Private fldfamodulsc_e9_priv As Decimal

        Private fldfamodulsc_tbtalt_priv As Decimal

        Private fldfamodulsc_tbt_priv As Decimal

        Private fldfamodulsc_addimat_priv As Decimal

        Private fldfamodulsc_melitta_priv As Decimal

        Private fldfamodulsc_din66019_priv As Decimal

        Private fldfamodulchip_priv As Decimal

        Private fldfamodulchip_anschl_priv As Decimal

        Private fldfamodulchip_evis_priv As Decimal

        Private fldfamodulchip_dialock_priv As Decimal

        Private fldfamodulchip_kaba_priv As Decimal

        Private fldfamodulchip_kaufmann_priv As Decimal

        Private fldfamodulchip_gantner_priv As Decimal

        Private fldfamodulchip_dallmayr_priv As Decimal

        Private fldfamodulchip_siemens_priv As Decimal

        Private fldfamodulchip_orderc_priv As Decimal

        Private fldfamodulcc_priv As Decimal

        Private fldfamodulcc_anschl_priv As Decimal

        Private fldfamodulcc_kiew_priv As Decimal

        Private fldfamodulcc_pepper_priv As Decimal

        Private fldfamodulfunk_priv As Decimal

        Private fldfamodulfunk_ppc_priv As Decimal

        Private fldfamodulfunk_omdonmax_priv As Decimal

        Private fldfamodulfunk_omsol_priv As Decimal

        Private fldfamodulfunk_anschl_priv As Decimal

        Private fldfamodulfunkch_anschl_priv As Decimal

        Private fldfamodulekarte_priv As Decimal

        Private fldfamodulekarte_anschl_priv As Decimal

        Private fldfamodulekarte_ipad_priv As Decimal

        Private fldfamodulwaage_priv As Decimal

        Private fldfamodulwaage_anschl_priv As Decimal

        Private fldfamodulwaage_0204_priv As Decimal

        Private fldfamodulscanner_priv As Decimal

        Private fldfamodulscan_anschl_priv As Decimal

        Private fldfamodultischgr_priv As Decimal

        Private fldfamodulhotel_priv As Decimal

        Private fldfamodulhot_lima_priv As Decimal

        Private fldfamodulhot_fidelio_priv As Decimal

        Private fldfamodulhot_gastrodat_priv As Decimal

        Private fldfamodulhot_aida_priv As Decimal

        Private fldfamodulhot_protel_priv As Decimal

        Private fldfamodulhot_hotcom_priv As Decimal

        Private fldfamodulhot_galretor_priv As Decimal

        Private fldfamodulhot_bap_priv As Decimal

        Private fldfamodulhot_elite_priv As Decimal

        Private fldfamodulhot_casa_priv As Decimal

        Private fldfamodulhot_casaneu_priv As Decimal

        Private fldfamodulhot_gms_priv As Decimal

        Private fldfamodulhot_hogatex_priv As Decimal

        Private fldfamodulhot_anzzi_priv As Decimal

        Private fldfamodultires_priv As Decimal

        Private fldfamodulkassabuch_priv As Decimal

        Private fldfamodulfibu_priv As Decimal

        Private fldfamodulfibu_ikra_priv As Decimal

        Private fldfamodulfibu_mettler_priv As Decimal

        Private fldfamodulfibu_navision_priv As Decimal

        Private fldfamodulfibu_winline_priv As Decimal

        Private fldfamodulsammelfunkt_priv As Decimal

        Private fldfamodulmb_priv As Decimal

        Private fldfamodulfilialverw_priv As Decimal

        Private fldfamodulimportar_priv As Decimal

        Private fldfamodulkdisp_priv As Decimal

        Private fldfalager_priv As Decimal

        Private fldfaekvk_priv As Decimal

        Private fldfainveintragen_priv As Decimal

        Private fldfabestklmindpruefen_priv As Decimal

        Private fldfabestminuspruefen_priv As Decimal

        Private fldfamobileinv_priv As Decimal

        Private fldfawelagerauswahl_priv As Decimal

        Private fldfaduplikatfassung_priv As Decimal

        Private fldfapck_priv As Decimal

        Private fldfapckimportar_priv As Decimal

        Private fldfachipsaldeninkartei_priv As Decimal

        Private fldfahotel_priv As Decimal

        Private fldfafidelioverbuchenrg_priv As Decimal

        Private fldfaprotelprebenehotel_priv As Decimal

        Private fldfahotelverbuchenki_priv As Decimal

        Private fldfahotelverbuart_priv As Decimal

        Private fldfahotelcheckoutpruef_priv As Decimal

        Private fldfafibu_priv As Decimal

        Private fldfasammelrgart_priv As Decimal

        Private fldfasammelrgvonbisdat_priv As Decimal

        Private fldfasammelraufzi_priv As Decimal

        Private fldfabetriebsverwaltung_priv As Decimal

        Private fldfabetriebsart_priv As Decimal

        Private fldfafilialverwimportla_priv As Decimal

        ''' <summary>
        ''' Ten password Strings begin here: this one, the next one and eight numbered ones. Each is
        ''' Nothing until it is assigned.
        ''' </summary>
        Private fldfapasswortspezial_priv As String

        Private fldfapasswortchef_priv As String

        Private fldfapasswort2_priv As String

        Private fldfapasswort3_priv As String

        Private fldfapasswort4_priv As String

        Private fldfapasswort5_priv As String

        Private fldfapasswort6_priv As String

        Private fldfapasswort7_priv As String

        Private fldfapasswort8_priv As String

        Private fldfapasswort9_priv As String

        ''' <summary>
        ''' Nine String fields, each with a two-letter prefix. The nine Decimal fields after them
        ''' use the same prefixes in the same order.
        ''' </summary>
        Private fldfabsprebene_priv As String

        Private fldfapeprebene_priv As String

        Private fldfaevprebene_priv As String

        Private fldfakuprebene_priv As String

        Private fldfaaiprebene_priv As String

        Private fldfabrprebene_priv As String

        Private fldfascprebene_priv As String

        Private fldfavwprebene_priv As String

        Private fldfafaprebene_priv As String

        ''' <summary>
        ''' Nine Decimal fields, paired by prefix with the nine Strings above.
        ''' </summary>
        Private fldfabsprozvonpreis1_priv As Decimal

        Private fldfapeprozvonpreis1_priv As Decimal

        Private fldfaevprozvonpreis1_priv As Decimal

        Private fldfakuprozvonpreis1_priv As Decimal

        Private fldfaaiprozvonpreis1_priv As Decimal

        Private fldfabrprozvonpreis1_priv As Decimal

        Private fldfascprozvonpreis1_priv As Decimal

        Private fldfavwprozvonpreis1_priv As Decimal

        Private fldfafaprozvonpreis1_priv As Decimal

        ''' <summary>
        ''' The sort fields are Decimal, so they read as 0 until they are set.
        ''' </summary>
        Private fldfagasort_priv As Decimal

        Private fldfaarsort_priv As Decimal

        Private fldfajederaufjedentisch_priv As Decimal

        Private fldfatinrv_priv As Decimal

        Private fldfatinrb_priv As Decimal

        Private fldfarefreshtischart_priv As Decimal

        Private fldfaposregetr_priv As Decimal

        Private fldfaposzwregetr_priv As Decimal

        Private fldfaduplikatabbetrag_priv As Decimal

        Private fldfatischueb_priv As Decimal

        Private fldfaumsatzueb_priv As Decimal

        Private fldfaersterstischkartei_priv As Decimal

        Private fldfaerstertischname_priv As Decimal

        Private fldfapreis1verw_priv As Decimal

        Private fldfaswitchmwebene_priv As Decimal

        ''' <summary>
        ''' A Decimal, while the other form field on the next line is a String.
        ''' </summary>
        Private fldfatibarformular_priv As Decimal

        ''' <summary>
        ''' A String, unlike the Decimal form fields around it.
        ''' </summary>
        Private fldfakiformular_priv As String

        Private fldfazeitstartarnr_priv As Decimal

        Private fldfazeitendearnr_priv As Decimal

        ''' <summary>
        ''' Three pairs of end date and end time, all held as Decimal, each 0 until assigned.
        ''' </summary>
        Private fldfaomletztearaenddate_priv As Decimal

        Private fldfaomletztearaendtime_priv As Decimal

        Private fldfaomletztegaaenddate_priv As Decimal

        Private fldfaomletztegaaendtime_priv As Decimal

        Private fldfaomletztebdaenddate_priv As Decimal

        Private fldfaomletztebdaendtime_priv As Decimal

        ''' <summary>
        ''' The limit fields are Decimal, except for the short-code field, which is a String.
        ''' </summary>
        Private fldfabonierlimit_priv As Decimal

        Private fldfabonlimhinwabbetr_priv As Decimal

        Private fldfabonlimsperreabbetr_priv As Decimal

        Private fldfabonlimarnr_priv As Decimal

        Private fldfabonlimtinr_priv As Decimal

        ''' <summary>
        ''' A String among the Decimal limit fields.
        ''' </summary>
        Private fldfabonlimzakurz_priv As String

        Private fldfabdabrwg_priv As Decimal

        Private fldfabdabrstornobons_priv As Decimal

        Private fldfabdabrbedentgelt_priv As Decimal

        Private fldfabdabrzeiterfassung_priv As Decimal

        Private fldfabdabrhausbelege_priv As Decimal

        Private fldfabdabrzimmersumme_priv As Decimal

        Private fldfabdabrfile_priv As Decimal

        Private fldfabdabristeingabe_priv As Decimal

        Private fldfabdabristeingabe1x_priv As Decimal

        Private fldfabdabrzusammenf_priv As Decimal

        ''' <summary>
        ''' A Decimal date field; a value of 0 here means it was never assigned.
        ''' </summary>
        Private fldfadatum_priv As Decimal

        Private fldfataart_priv As Decimal

        Private fldfatauhrz_priv As Decimal

        Private fldfatabdabr_priv As Decimal

        Private fldfatabdabrcopies_priv As Decimal

        Private fldfatabdabrdetails_priv As Decimal

        Private fldfatatagesabdrucken_priv As Decimal

        Private fldfatatibar_priv As Decimal

        Private fldfatatibardrucken_priv As Decimal

        Private fldfatabon0_priv As Decimal

        Private fldfatawsnr_priv As Decimal

        ''' <summary>
        ''' A String in a run of Decimal fields.
        ''' </summary>
        Private fldfataderzeitbeiwsnr_priv As String

        Private fldfataprogende_priv As Decimal

        ''' <summary>
        ''' A String, like the other protocol-chain field further down.
        ''' </summary>
        Private fldfataprotokollkette_priv As String

        Private fldfatasteuerauswertung_priv As Decimal

        Private fldfatahideneutral_priv As Decimal

        Private fldfatatioffen_priv As Decimal

        Private fldfatalisteoffeneti_priv As Decimal

        Private fldfatastornobons_priv As Decimal

        Private fldfatazi_priv As Decimal

        Private fldfataziprorg_priv As Decimal

        Private fldfatabd_priv As Decimal

        Private fldfatabdeigeneseite_priv As Decimal

        Private fldfataausgprobetrstand_priv As Decimal

        Private fldfataverbuchenhotel_priv As Decimal

        Private fldfataverbuchenhotelrz_priv As Decimal

        Private fldfazeiterfassung_priv As Decimal

        ''' <summary>
        ''' A String; the protocol-chain field above it is also a String.
        ''' </summary>
        Private fldfawgprotokollkette_priv As String

        Private fldfazabetrag0anfuehren_priv As Decimal

        Private fldfapauschprebene_priv As Decimal

        Private fldfamodulfilverwanzfil_priv As Decimal

        Private fldfamodulfibu_bmd_priv As Decimal

        Private fldfamodulfunkccanschl_priv As Decimal

        Private fldfakdispbonsofortdr_priv As Decimal

        Private fldfamodulcc_elpay_priv As Decimal

        ''' <summary>
        ''' A String holding a file name. It is Nothing until assigned.
        ''' </summary>
        Private fldfafilenamelogo_priv As String

        Private fldfamodulimportga_priv As Decimal

        Private fldfaimportga_priv As Decimal

        Private fldfamodulhot_hs3_priv As Decimal

        Private fldfamodulfunk_spwp_priv As Decimal

        Private fldfamodulchip_gantner2_priv As Decimal

        Private fldfatibar989formular_priv As Decimal

        Private fldfamodulgutschein_priv As Decimal

        Private fldfamodulgutsch_eguma_priv As Decimal

        Private fldfafilialverwexportbd_priv As Decimal

        Private fldfamodulmarketing_priv As Decimal

        Private fldfamarketing_priv As Decimal

        ''' <summary>
        ''' A String, while the fields around it are Decimal.
        ''' </summary>
        Private fldfatischplanaenderung_priv As String

        ''' <summary>
        ''' This Decimal and the next one both start at 0.
        ''' </summary>
        Private fldfaprotmengekomma_priv As Decimal

        Private fldfaprotbetragkomma_priv As Decimal

        ''' <summary>
        ''' The last field of the class, a String that stays Nothing until it is assigned.
        ''' </summary>
        Private fldfiller1_priv As String

    End Class
End Class

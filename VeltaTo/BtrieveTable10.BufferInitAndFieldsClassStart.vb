' Sets up two kinds of record state inside BtrieveTable10: the FieldsClass_priv structure, whose
' initi method gives each of its arrays a fixed size, and the FieldsClass class, which keeps one
' private backing value per field and exposes some of them as change-notifying properties. VB
' structures cannot declare array members with an initial size, so initi must run on a structure
' value before any of its arrays are indexed; until then they are Nothing. In FieldsClass every
' property setter stores a new value only when it differs from the current one, then calls
' OnPropertyChanged with the property's name. Decimal fields start at zero and String fields at
' String.Empty.
Imports System.ComponentModel

Partial Public Class BtrieveTable10

#Region "Structures"

    Partial Friend Structure FieldsClass_priv
        ''' <summary>
        ''' Replaces each array member with a new array whose upper bound is the number given, so
        ''' ReDim X(0) holds one element and ReDim X(3) holds four, all at the element type's
        ''' default value. ReDim without Preserve discards earlier contents, so calling initi again
        ''' on a filled structure clears every array it sizes. Structure copies made after initi
        ''' share the same array references, so an element written through one copy is seen through
        ''' the other, while running initi on one copy gives only that copy fresh arrays.
        ''' </summary>
        Friend Sub initi()
            ' Upper bound 1 gives FapBez two slots, indices 0 and 1; code that reads index 1
            ' depends on this size.
            ReDim FapBez(1)
            ' Most members here get upper bound 0, a single slot at index 0; only the entries with
            ' a larger bound allow indices above 0.
            ReDim FapVollbild(0)
            ReDim FapPasswVorgabe(0)
            ReDim FapBenr(0)
            ' FapOmcom and FapOmip both get two slots, indices 0 and 1.
            ReDim FapOmcom(1)
            ReDim FapOmip(1)
            ReDim FapOmrgVorza(0)
            ReDim FapOmrgNachza(0)
            ReDim FapGalvoNiaInix(0)
            ReDim FapOmsammelnNachBon(0)
            ReDim FapOmbdCodeStellenX(0)
            ReDim FapSchnelleArbuttons(0)
            ReDim FapSb(0)
            ReDim FapPrebene(0)
            ReDim FapRabattProArtikel(0)
            ReDim FapRgpflicht(0)
            ReDim FapRgOhneAusdruck(0)
            ReDim FapRgFragen(0)
            ReDim FapHauptmaske(0)
            ReDim FapZurueckZu(0)
            ReDim FapAutoBd(0)
            ReDim FapAltTab(0)
            ReDim FapBonSort(0)
            ReDim FapRgSort(0)
            ReDim FapSofortBon(0)
            ReDim FapRetrueberspringen(0)
            ReDim FapKarte(0)
            ReDim FapTigrStatistik(0)
            ReDim FapExit1Min(0)
            ReDim FapAutoLoetisch(0)
            ReDim FapLogti(0)
            ReDim FapLogBonierSystem(0)
            ReDim FapBdaBrMitCode(0)
            ReDim FapTelvevex(0)
            ReDim FapTelvevexZi(0)
            ReDim FapVorgabeTinr(0)
            ' FapVorgabeRaumnr gets upper bound 2, three slots with indices 0 to 2, while
            ' FapTinrUeberspringen right after it gets two.
            ReDim FapVorgabeRaumnr(2)
            ReDim FapTinrUeberspringen(1)
            ReDim FapTischGleichZimmer(0)
            ReDim FapAutoTizuordnung(0)
            ReDim FapAutoZitizuordnung(0)
            ReDim FapErlaubterRaumnrn(0)
            ' FapMengenkzZw also gets three slots, indices 0 to 2.
            ReDim FapMengenkzZw(2)
            ReDim FapBonSteuerung(0)
            ReDim FapBonSteuerungChef(0)
            ReDim FapParkenBeiDrucker(0)
            ReDim FapBeilagenRot(0)
            ReDim FapStornoRot(0)
            ReDim FapCopyDatumKasseOff(0)
            ' Upper bound 3 makes FapAusgabeA4 four slots long, the same size later given to
            ' several of the date and time arrays.
            ReDim FapAusgabeA4(3)
            ReDim FapPfadCrw(0)
            ' The three FapLade...Com arrays and FapLadeAufsBleererti each get two slots, while
            ' FapDisplay and FapChip below fall back to one.
            ReDim FapLadeCom(1)
            ReDim FapLade2Com(1)
            ReDim FapLade3Com(1)
            ReDim FapLadeAufsBleererti(1)
            ReDim FapDisplay(0)
            ReDim FapDisplayCom(1)
            ReDim FapDisplayOhnePreis(1)
            ReDim FapDisplayPreisBetr(0)
            ReDim FapChip(0)
            ReDim FapChipCom(1)
            ReDim FapChipPreisUmrechn(1)
            ReDim FapHandyChip(0)
            ReDim FapHandyChipZi(0)
            ReDim FapCc(0)
            ReDim FapCcCom(1)
            ReDim FapBk(1)
            ReDim FapWaage(0)
            ReDim FapWaageCom(1)
            ReDim FapWaageProbergrenze(1)
            ReDim FapScannerPreisProKg(1)
            ReDim FapSchluessel(0)
            ReDim FapSchluesselCom(1)
            ReDim FapSchluesselAutoAb(1)
            ReDim FapManuellAnmelden(0)
            ReDim FapTransfer(0)
            ReDim FapTransferCom(1)
            ReDim FapTransferIp(1)
            ' The FapSchank group mixes sizes: FapSchankDebit1Zu1, FapSchankDebitSubtrB and
            ' FapSchankAusgang get three slots, FapSchankAusgangV gets five (upper bound 4), and
            ' FapSchankAusgangB and FapSchankUmschalter get two. Any index used on these must stay
            ' within that array's own bound, or an IndexOutOfRangeException is thrown.
            ReDim FapSchankDebit1Zu1(2)
            ReDim FapSchankDebitAdd1(0)
            ReDim FapSchankDebitSubtr1(0)
            ReDim FapSchankDebitSubtrV(0)
            ReDim FapSchankDebitSubtrB(2)
            ReDim FapSchankAusgang(2)
            ReDim FapSchankAusgangV(4)
            ReDim FapSchankAusgangB(1)
            ReDim FapSchankUmschalter(1)
            ReDim FapSchankTiEingabe(0)
            ReDim FapSchankIsb(0)
            ReDim FapSchankKreditBed(0)
            ReDim FapSchankKreditMenge(0)
            ReDim FapSchankChecksumme(0)
            ReDim FapSchankKasMast(0)
            ReDim FapSchankAnzZapf(1)
            ReDim FapSchankAnzBon(0)
            ReDim FapSchankAnzBd(0)
            ReDim FapSchankMitPreis(1)
            ReDim FapSchankAnzNachk(0)
            ReDim FapSchankWallaMini(0)
            ReDim FapSchankWallaAdd(0)
            ReDim FapSchankWallaEurom(2)
            ReDim FapSchankWallaWvs(0)
            ReDim FapZiAktualisieren(0)
            ReDim FapFilialVerwTcp(0)
            ReDim FapSchankTisch(0)
            ReDim FapSchankTischAddBd(2)
            ReDim FapSchankBdAn(0)
            ReDim FapSchankBdAb(0)
            ReDim FapTransferMinimize(0)
            ReDim FapTransferPruefen(0)
            ReDim FapTransferStart(0)
            ReDim FapTransferPause(0)
            ' From here the date and time arrays use upper bounds 2 to 4, giving three to five
            ' slots. For instance FapBduebertrDate(4) has indices 0 to 4 while FapBduebertrTime(3)
            ' has 0 to 3, so paired date and time arrays are not all the same length.
            ReDim FapAruebertrDate(2)
            ReDim FapAruebertrTime(3)
            ReDim FapBduebertrDate(4)
            ReDim FapBduebertrTime(3)
            ReDim FapGauebertrDate(4)
            ReDim FapGauebertrTime(3)
            ReDim FapKostimpMittagDate(4)
            ReDim FapKostimpAbendDate(3)
            ReDim FapKreditLoeschDatum(3)
            ReDim FapDellogFiles(3)
            ReDim FapLadeAnzImpulse(0)
            ReDim FapHandyCc(1)
            ReDim FapElpayClient(0)
            ReDim FapReportKommentarDr(1)
            ReDim FapCcip(0)
            ReDim FapChipHks(2)
            ReDim FapSpart(0)
            ReDim FapGutschein(0)
            ReDim FapChipOrderCardArt(1)
            ' FapFiller is sized last, with a single slot. Because initi is where these arrays get
            ' their size, any array member added to the structure also needs a ReDim line here, or
            ' it stays Nothing after initi.
            ReDim FapFiller(0)
        End Sub
    End Structure

#End Region

#Region "Classes"
    Partial Public Class FieldsClass
        Implements INotifyPropertyChanged
        ''' <summary>
        ''' The constructor is empty, but the field initializers below still run on construction, so
        ''' a new instance starts with every Decimal at zero and every String at String.Empty.
        ''' OnPropertyChanged is not called for these starting values, because the initializers
        ''' write the backing fields directly.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Backing value for WorkstationNumber; the property and the notified name differ from this
        ''' field's name, so trace notifications by the property name.
        ''' </summary>
        Private fldfapwsnr_priv As Decimal = CDec(0)
        ''' <summary>
        ''' The getter returns the backing value with no side effect; the setter is the only place
        ''' that notifies.
        ''' </summary>
        Public Property WorkstationNumber() As Decimal
            Get
                Dim value As Decimal = fldfapwsnr_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                ' Decimal inequality compares numeric value, not scale. With 1.0 stored, assigning
                ' 1.00 finds the two equal, so the field keeps its old scale and no notification
                ' is raised.
                If fldfapwsnr_priv <> Value Then
                    ' The value is stored before OnPropertyChanged is called, so a handler that
                    ' reads WorkstationNumber during the notification already sees the new value.
                    fldfapwsnr_priv = Value
                    OnPropertyChanged("WorkstationNumber")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Starts as String.Empty rather than Nothing, so Description reads as an empty string on a
        ''' new instance.
        ''' </summary>
        Private fldfapbez_priv As String = String.Empty
        Public Property Description() As String
            Get
                Dim value As String = fldfapbez_priv
                Return value
            End Get
            Set(ByVal Value As String)
                ' VB string comparison treats Nothing as equal to an empty string. Assigning
                ' Nothing while the field holds String.Empty is therefore skipped: the field stays
                ' empty and OnPropertyChanged is not called. Assigning Nothing over a non-empty
                ' value does store Nothing.
                If fldfapbez_priv <> Value Then
                    fldfapbez_priv = Value
                    OnPropertyChanged("Description")
                End If
            End Set
        End Property
        Private fldfapwsart_priv As Decimal = CDec(0)
        ''' <summary>
        ''' The property and the notified name keep the raw field form fldfapwsart. The name passed
        ''' to OnPropertyChanged is a literal, so renaming the property without changing the literal
        ''' makes the notification report a property name that no longer exists.
        ''' </summary>
        Public Property fldfapwsart() As Decimal
            Get
                Dim value As Decimal = fldfapwsart_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapwsart_priv <> Value Then
                    fldfapwsart_priv = Value
                    OnPropertyChanged("fldfapwsart")
                End If
            End Set
        End Property
        Private fldfapvollbild_priv As Decimal = CDec(0)
        Public Property fldfapvollbild() As Decimal
            Get
                Dim value As Decimal = fldfapvollbild_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapvollbild_priv <> Value Then
                    fldfapvollbild_priv = Value
                    OnPropertyChanged("fldfapvollbild")
                End If
            End Set
        End Property
        Private fldfappasswvorgabe_priv As Decimal = CDec(0)
        Public Property fldfappasswvorgabe() As Decimal
            Get
                Dim value As Decimal = fldfappasswvorgabe_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfappasswvorgabe_priv <> Value Then
                    fldfappasswvorgabe_priv = Value
                    OnPropertyChanged("fldfappasswvorgabe")
                End If
            End Set
        End Property
        Private fldfapbenr_priv As Decimal = CDec(0)
        Public Property fldfapbenr() As Decimal
            Get
                Dim value As Decimal = fldfapbenr_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                ' On a new instance, assigning 0 to fldfapbenr is ignored, because the field
                ' already holds zero and the inequality test fails.
                If fldfapbenr_priv <> Value Then
                    fldfapbenr_priv = Value
                    OnPropertyChanged("fldfapbenr")
                End If
            End Set
        End Property
        Private fldfapomcom_priv As Decimal = CDec(0)
        Public Property fldfapomcom() As Decimal
            Get
                Dim value As Decimal = fldfapomcom_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapomcom_priv <> Value Then
                    fldfapomcom_priv = Value
                    OnPropertyChanged("fldfapomcom")
                End If
            End Set
        End Property
        ''' <summary>
        ''' String backing value for fldfapomip, starting empty like the other String fields.
        ''' </summary>
        Private fldfapomip_priv As String = String.Empty
        Public Property fldfapomip() As String
            Get
                Dim value As String = fldfapomip_priv
                Return value
            End Get
            Set(ByVal Value As String)
                ' The same Nothing-equals-empty rule as in Description applies: setting Nothing on
                ' a fresh instance raises nothing and leaves the field empty.
                If fldfapomip_priv <> Value Then
                    fldfapomip_priv = Value
                    OnPropertyChanged("fldfapomip")
                End If
            End Set
        End Property
        Private fldfapomart_priv As Decimal = CDec(0)
        Public Property fldfapomart() As Decimal
            Get
                Dim value As Decimal = fldfapomart_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapomart_priv <> Value Then
                    fldfapomart_priv = Value
                    OnPropertyChanged("fldfapomart")
                End If
            End Set
        End Property
        Private fldfapomrgvorza_priv As Decimal = CDec(0)
        ''' <summary>
        ''' The event must name "GalvoNiaagerMarginBefore", not the backing field
        ''' fldfapomrgvorza_priv.
        ''' </summary>
        Public Property GalvoNiaagerMarginBefore() As Decimal
            Get
                Dim value As Decimal = fldfapomrgvorza_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                ' The test is against the stored field, so assigning the value already held is a
                ' no-op with no notification.
                If fldfapomrgvorza_priv <> Value Then
                    fldfapomrgvorza_priv = Value
                    OnPropertyChanged("GalvoNiaagerMarginBefore")
                End If
            End Set
        End Property
        Private fldfapomrgnachza_priv As Decimal = CDec(0)
        Public Property fldfapomrgnachza() As Decimal
            Get
                Dim value As Decimal = fldfapomrgnachza_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapomrgnachza_priv <> Value Then
                    fldfapomrgnachza_priv = Value
                    OnPropertyChanged("fldfapomrgnachza")
                End If
            End Set
        End Property
        ''' <summary>
        ''' This String setter follows the same compare, store, then notify order, so handlers that
        ''' read fldfapgalvoniainix see the new value.
        ''' </summary>
        Private fldfapgalvoniainix_priv As String = String.Empty
        Public Property fldfapgalvoniainix() As String
            Get
                Dim value As String = fldfapgalvoniainix_priv
                Return value
            End Get
            Set(ByVal Value As String)
                If fldfapgalvoniainix_priv <> Value Then
                    fldfapgalvoniainix_priv = Value
                    OnPropertyChanged("fldfapgalvoniainix")
                End If
            End Set
        End Property
        Private fldfapombudispsort_priv As Decimal = CDec(0)
        Public Property fldfapombudispsort() As Decimal
            Get
                Dim value As Decimal = fldfapombudispsort_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapombudispsort_priv <> Value Then
                    fldfapombudispsort_priv = Value
                    OnPropertyChanged("fldfapombudispsort")
                End If
            End Set
        End Property
        Private fldfapomsammelnnachbon_priv As Decimal = CDec(0)
        Public Property fldfapomsammelnnachbon() As Decimal
            Get
                Dim value As Decimal = fldfapomsammelnnachbon_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapomsammelnnachbon_priv <> Value Then
                    fldfapomsammelnnachbon_priv = Value
                    OnPropertyChanged("fldfapomsammelnnachbon")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Stored as a string with no parsing or validation in the setter. Any value, including
        ''' Nothing over a non-empty value, is accepted as long as it differs from the current one.
        ''' </summary>
        Private fldfapombdcodestellenx_priv As String = String.Empty
        Public Property fldfapombdcodestellenx() As String
            Get
                Dim value As String = fldfapombdcodestellenx_priv
                Return value
            End Get
            Set(ByVal Value As String)
                If fldfapombdcodestellenx_priv <> Value Then
                    fldfapombdcodestellenx_priv = Value
                    OnPropertyChanged("fldfapombdcodestellenx")
                End If
            End Set
        End Property
        Private fldfapkraeftigefarben_priv As Decimal = CDec(0)
        Public Property fldfapkraeftigefarben() As Decimal
            Get
                Dim value As Decimal = fldfapkraeftigefarben_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapkraeftigefarben_priv <> Value Then
                    fldfapkraeftigefarben_priv = Value
                    OnPropertyChanged("fldfapkraeftigefarben")
                End If
            End Set
        End Property
        Private fldfapschnellearbuttons_priv As Decimal = CDec(0)
        Public Property fldfapschnellearbuttons() As Decimal
            Get
                Dim value As Decimal = fldfapschnellearbuttons_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapschnellearbuttons_priv <> Value Then
                    fldfapschnellearbuttons_priv = Value
                    OnPropertyChanged("fldfapschnellearbuttons")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing field for ScreenBrightness; the setter accepts any Decimal, including negative
        ''' values, with no range check.
        ''' </summary>
        Private fldfapsb_priv As Decimal = CDec(0)
        Public Property ScreenBrightness() As Decimal
            Get
                Dim value As Decimal = fldfapsb_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapsb_priv <> Value Then
                    fldfapsb_priv = Value
                    OnPropertyChanged("ScreenBrightness")
                End If
            End Set
        End Property
        Private fldfapprebene_priv As Decimal = CDec(0)
        Public Property fldfapprebene() As Decimal
            Get
                Dim value As Decimal = fldfapprebene_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapprebene_priv <> Value Then
                    fldfapprebene_priv = Value
                    OnPropertyChanged("fldfapprebene")
                End If
            End Set
        End Property
        Private fldfaprabattproartikel_priv As Decimal = CDec(0)
        Public Property fldfaprabattproartikel() As Decimal
            Get
                Dim value As Decimal = fldfaprabattproartikel_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfaprabattproartikel_priv <> Value Then
                    fldfaprabattproartikel_priv = Value
                    OnPropertyChanged("fldfaprabattproartikel")
                End If
            End Set
        End Property
        Private fldfaprgpflicht_priv As Decimal = CDec(0)
        Public Property fldfaprgpflicht() As Decimal
            Get
                Dim value As Decimal = fldfaprgpflicht_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfaprgpflicht_priv <> Value Then
                    fldfaprgpflicht_priv = Value
                    OnPropertyChanged("fldfaprgpflicht")
                End If
            End Set
        End Property
        Private fldfaprgohneausdruck_priv As Decimal = CDec(0)
        ''' <summary>
        ''' ReceiptWithoutPrint is exposed under an English name while its backing field keeps the
        ''' raw name, and the notification uses the English name.
        ''' </summary>
        Public Property ReceiptWithoutPrint() As Decimal
            Get
                Dim value As Decimal = fldfaprgohneausdruck_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfaprgohneausdruck_priv <> Value Then
                    fldfaprgohneausdruck_priv = Value
                    OnPropertyChanged("ReceiptWithoutPrint")
                End If
            End Set
        End Property
        Private fldfaprgfragen_priv As Decimal = CDec(0)
        Public Property fldfaprgfragen() As Decimal
            Get
                Dim value As Decimal = fldfaprgfragen_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfaprgfragen_priv <> Value Then
                    fldfaprgfragen_priv = Value
                    OnPropertyChanged("fldfaprgfragen")
                End If
            End Set
        End Property
        Private fldfaphauptmaske_priv As Decimal = CDec(0)
        Public Property fldfaphauptmaske() As Decimal
            Get
                Dim value As Decimal = fldfaphauptmaske_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfaphauptmaske_priv <> Value Then
                    fldfaphauptmaske_priv = Value
                    OnPropertyChanged("fldfaphauptmaske")
                End If
            End Set
        End Property
        Private fldfapzurueckzu_priv As Decimal = CDec(0)
        ''' <summary>
        ''' Like the other Decimal setters, ReturnTo does no clamping; the inequality test is the
        ''' only check before storing.
        ''' </summary>
        Public Property ReturnTo() As Decimal
            Get
                Dim value As Decimal = fldfapzurueckzu_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapzurueckzu_priv <> Value Then
                    fldfapzurueckzu_priv = Value
                    OnPropertyChanged("ReturnTo")
                End If
            End Set
        End Property
        ''' <summary>
        ''' fldfapautobd is a String, unlike the Decimal fields around it, so its inequality test
        ''' follows string rules rather than numeric ones: "01" and "1" count as different and both
        ''' notify.
        ''' </summary>
        Private fldfapautobd_priv As String = String.Empty
        Public Property fldfapautobd() As String
            Get
                Dim value As String = fldfapautobd_priv
                Return value
            End Get
            Set(ByVal Value As String)
                If fldfapautobd_priv <> Value Then
                    fldfapautobd_priv = Value
                    OnPropertyChanged("fldfapautobd")
                End If
            End Set
        End Property
        Private fldfapautoboniermaske_priv As Decimal = CDec(0)
        Public Property fldfapautoboniermaske() As Decimal
            Get
                Dim value As Decimal = fldfapautoboniermaske_priv
                Return value
            End Get
            Set(ByVal Value As Decimal)
                If fldfapautoboniermaske_priv <> Value Then
                    fldfapautoboniermaske_priv = Value
                    OnPropertyChanged("fldfapautoboniermaske")
                End If
            End Set
        End Property
        ''' <summary>
        ''' From here the backing values are listed one per line. Each Decimal starts at CDec(0) and
        ''' each String at String.Empty, the same starting state as the fields above.
        ''' </summary>
        Private fldfapalttab_priv As Decimal = CDec(0)
        Private fldfapbonsort_priv As Decimal = CDec(0)
        Private fldfaprgsort_priv As Decimal = CDec(0)
        Private fldfapsofortbon_priv As Decimal = CDec(0)
        Private fldfapretrueberspringen_priv As Decimal = CDec(0)
        ''' <summary>
        ''' fldfapkarte and the three fields after it are Strings, so they read as empty text rather
        ''' than Nothing until assigned.
        ''' </summary>
        Private fldfapkarte_priv As String = String.Empty
        Private fldfapkartela_priv As String = String.Empty
        Private fldfapkartemb_priv As String = String.Empty
        Private fldfaplanrx_priv As String = String.Empty
        Private fldfapkredit_priv As Decimal = CDec(0)
        Private fldfaptigrstatistik_priv As Decimal = CDec(0)
        Private fldfapexit1min_priv As Decimal = CDec(0)
        Private fldfapautoloetisch_priv As Decimal = CDec(0)
        Private fldfaplogti_priv As Decimal = CDec(0)
        Private fldfaplogboniersystem_priv As Decimal = CDec(0)
        Private fldfapbdabrmitcode_priv As Decimal = CDec(0)
        Private fldfaptiplan_priv As Decimal = CDec(0)
        Private fldfaptiplanzi_priv As Decimal = CDec(0)
        Private fldfapvorgabetinr_priv As Decimal = CDec(0)
        Private fldfapvorgaberaumnr_priv As Decimal = CDec(0)
        Private fldfaptinrueberspringen_priv As Decimal = CDec(0)
        Private fldfaptischgleichzimmer_priv As Decimal = CDec(0)
        Private fldfapautotizizuordnung_priv As Decimal = CDec(0)
        Private fldfapautozitizuordnung_priv As Decimal = CDec(0)
        ''' <summary>
        ''' fldfaperlaubteraumnrn and fldfaperlaubtetigr are Strings among Decimals, so code reading
        ''' them gets String.Empty by default, not zero.
        ''' </summary>
        Private fldfaperlaubteraumnrn_priv As String = String.Empty
        Private fldfaperlaubtetigr_priv As String = String.Empty
        Private fldfaptischtimeoutfarbe_priv As Decimal = CDec(0)
        Private fldfapmengenkzzw_priv As Decimal = CDec(0)
        Private fldfapbonsteuerung_priv As Decimal = CDec(0)
        Private fldfapbonsteuerungchef_priv As Decimal = CDec(0)
        Private fldfapparkenbeidrucker_priv As String = String.Empty
        Private fldfapkommentarerot_priv As Decimal = CDec(0)
        Private fldfapbeilagenrot_priv As Decimal = CDec(0)
        Private fldfapstornorot_priv As Decimal = CDec(0)
        Private fldfapcopydatumkasseoff_priv As Decimal = CDec(0)
        Private fldfapausgabea4_priv As Decimal = CDec(0)
        Private fldfappfadcrw_priv As String = String.Empty
        Private fldfapdruckerkasseoff_priv As String = String.Empty
        Private fldfaplade_priv As Decimal = CDec(0)
        Private fldfapladecom_priv As Decimal = CDec(0)
        Private fldfaplade2com_priv As Decimal = CDec(0)
        Private fldfaplade3com_priv As Decimal = CDec(0)
        Private fldfapladeaufsbleererti_priv As Decimal = CDec(0)
        Private fldfapdisplay_priv As Decimal = CDec(0)
        Private fldfapdisplaycom_priv As Decimal = CDec(0)
        Private fldfapdisplayohnepreis_priv As Decimal = CDec(0)
        Private fldfapdisplaypreisbetr_priv As Decimal = CDec(0)
        Private fldfapchip_priv As Decimal = CDec(0)
        Private fldfapchipcom_priv As Decimal = CDec(0)
        Private fldfapchippreisumrechn_priv As Decimal = CDec(0)
        Private fldfaphandychip_priv As Decimal = CDec(0)
        Private fldfaphandychipzi_priv As Decimal = CDec(0)
        Private fldfapcc_priv As Decimal = CDec(0)
        Private fldfapcccom_priv As Decimal = CDec(0)
        Private fldfapbk_priv As Decimal = CDec(0)
        Private fldfapwaage_priv As Decimal = CDec(0)
        Private fldfapwaagecom_priv As Decimal = CDec(0)
        ''' <summary>
        ''' fldfapwaageprobergrenze is a String although most of its neighbours are Decimal, so its
        ''' default and any comparison on it follow string rules.
        ''' </summary>
        Private fldfapwaageprobergrenze_priv As String = String.Empty
        Private fldfapscanner_priv As Decimal = CDec(0)
        Private fldfapscannerpreisprokg_priv As Decimal = CDec(0)
        Private fldfapschluessel_priv As Decimal = CDec(0)
        Private fldfapschluesselcom_priv As Decimal = CDec(0)
        Private fldfapschluesselautoab_priv As Decimal = CDec(0)
        Private fldfapmanuellanmelden_priv As Decimal = CDec(0)
        Private fldfaptransfer_priv As Decimal = CDec(0)
        Private fldfaptransfercom_priv As Decimal = CDec(0)
        Private fldfaptransferip_priv As String = String.Empty
        ''' <summary>
        ''' The fldfapschank group begins here, and each of its fields is a Decimal that starts at
        ''' zero.
        ''' </summary>
        Private fldfapschankersteplu_priv As Decimal = CDec(0)
        Private fldfapschankdebit1zu1_priv As Decimal = CDec(0)
        Private fldfapschankdebitadd1_priv As Decimal = CDec(0)
        Private fldfapschankdebitsubtr1_priv As Decimal = CDec(0)
        Private fldfapschankdebitsubtrv_priv As Decimal = CDec(0)
        Private fldfapschankdebitsubtrb_priv As Decimal = CDec(0)
        Private fldfapschankausgang_priv As Decimal = CDec(0)
        Private fldfapschankausgangv_priv As Decimal = CDec(0)
        Private fldfapschankausgangb_priv As Decimal = CDec(0)
        Private fldfapschankumschalter_priv As Decimal = CDec(0)
        Private fldfapschanktieingabe_priv As Decimal = CDec(0)
        Private fldfapschankisb_priv As Decimal = CDec(0)
        Private fldfapschankkreditbed_priv As Decimal = CDec(0)
        Private fldfapschankkreditmenge_priv As Decimal = CDec(0)
        Private fldfapschankchecksumme_priv As Decimal = CDec(0)
        Private fldfapschankkasmast_priv As Decimal = CDec(0)
        Private fldfapschankanzzapf_priv As Decimal = CDec(0)
        Private fldfapschankanzbon_priv As Decimal = CDec(0)
        Private fldfapschankanzbd_priv As Decimal = CDec(0)
        Private fldfapschankmitpreis_priv As Decimal = CDec(0)
        Private fldfapschankanznachk_priv As Decimal = CDec(0)
        Private fldfapschankwallamini_priv As Decimal = CDec(0)
        Private fldfapschankwallaadd_priv As Decimal = CDec(0)
        Private fldfapschankwallaeurom_priv As Decimal = CDec(0)
        Private fldfapschankwallawvs_priv As Decimal = CDec(0)
        Private fldfapziaktualisieren_priv As Decimal = CDec(0)
        Private fldfapfilialverwtcp_priv As Decimal = CDec(0)
        Private fldfapschanktisch_priv As Decimal = CDec(0)
        Private fldfapschanktischaddbd_priv As Decimal = CDec(0)
        Private fldfapschankbdan_priv As Decimal = CDec(0)
        Private fldfapschankbdab_priv As Decimal = CDec(0)
        Private fldfaptransferminimize_priv As Decimal = CDec(0)
        Private fldfaptransferpruefen_priv As Decimal = CDec(0)
        Private fldfaptransferstart_priv As Decimal = CDec(0)
        Private fldfaptransferpause_priv As Decimal = CDec(0)
        ''' <summary>
        ''' These date and time values are held as Decimal, not DateTime, so a fresh instance holds
        ''' zero rather than any date.
        ''' </summary>
        Private fldfaparuebertrdate_priv As Decimal = CDec(0)
        Private fldfaparuebertrtime_priv As Decimal = CDec(0)
        Private fldfapbduebertrdate_priv As Decimal = CDec(0)
        Private fldfapbduebertrtime_priv As Decimal = CDec(0)
        Private fldfapgauebertrdate_priv As Decimal = CDec(0)
        Private fldfapgauebertrtime_priv As Decimal = CDec(0)
        Private fldfapkostimpmittagdate_priv As Decimal = CDec(0)
        Private fldfapkostimpabenddate_priv As Decimal = CDec(0)
        Private fldfapkreditloeschdatum_priv As Decimal = CDec(0)
        Private fldfapdellogfiles_priv As Decimal = CDec(0)
        Private fldfapladeanzimpulse_priv As Decimal = CDec(0)
        Private fldfaphandycc_priv As Decimal = CDec(0)
        Private fldfapelpayclient_priv As Decimal = CDec(0)
        Private fldfapreportkommentardr_priv As Decimal = CDec(0)
        ''' <summary>
        ''' fldfapccip is a String starting as String.Empty, unlike the Decimal fields on either
        ''' side of it.
        ''' </summary>
        Private fldfapccip_priv As String = String.Empty
        Private fldfappepperterminaltyp_priv As Decimal = CDec(0)
        Private fldfapchiphks_priv As Decimal = CDec(0)
        Private fldfapspart_priv As Decimal = CDec(0)
        Private fldfapgutschein_priv As Decimal = CDec(0)
        Private fldfapchipordercardart_priv As Decimal = CDec(0)
        ''' <summary>
        ''' fldfiller is the last backing value and starts as String.Empty.
        ''' </summary>
        Private fldfiller_priv As String = String.Empty

    End Class
#End Region

End Class

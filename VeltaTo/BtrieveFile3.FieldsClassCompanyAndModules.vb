Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Public Class BtrieveFile3


    Partial Public Class FieldsClass
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Every field is written directly to its backing variable, so building a record raises no
        ''' change events. Bindings attached later read these starting values as they are.
        ''' </summary>
        Public Sub New()
            ' The starting value follows the field's declared type: CHAR fields start as
            ' String.Empty and NUMERIC fields start at zero. If a field's type changes, its line
            ' here must change with it.
            fldfakey_priv = String.Empty
            ' Like fldfakey above, this CHAR field starts as String.Empty rather than Nothing. Its
            ' setter's first comparison is therefore against empty text, so assigning "" or
            ' Nothing to a fresh record leaves the field as it is and reports nothing.
            fldfaname_priv = String.Empty
            ' Convert.ToDecimal(0) gives a Decimal zero. It compares equal to any zero later
            ' assigned, such as 0.00, so loading a zero into a fresh record raises no event.
            fldfaanzuser_priv = Convert.ToDecimal(0)
            ' No line in this constructor reads another field, so the order of these assignments
            ' does not change the result. A new field can go anywhere in the list, as long as its
            ' starting value matches its own declared type.
            fldfaanzkassen_priv = Convert.ToDecimal(0)
            ' Convert.ToDecimal(0) gives a zero with no decimal places, and ToString on it gives
            ' "0". The setters keep the stored value when an equal zero such as 0.00 arrives. A
            ' fresh record loaded with 0.00 therefore still holds this zero and still formats as
            ' "0", not "0.00".
            fldfalizenznr6_priv = Convert.ToDecimal(0)
            fldfaablaufdatum_priv = Convert.ToDecimal(0)
            fldfademoversion_priv = Convert.ToDecimal(0)
            ' fldfalizenznr12_priv starts as text while fldfalizenznr6_priv just above starts as a
            ' Decimal zero. The two names look alike, but each line must follow its own field's
            ' type.
            fldfalizenznr12_priv = String.Empty
            fldfaort_priv = String.Empty
            fldfastaat_priv = String.Empty
            fldfabetrieb_priv = String.Empty
            ' From here to fldfafilialverwimportla_priv every field is NUMERIC, so the whole run
            ' starts at zero. The next String.Empty comes only with fldfapasswortspezial_priv.
            fldfamodullagerbasis_priv = Convert.ToDecimal(0)
            fldfamodullagerkontr_priv = Convert.ToDecimal(0)
            fldfamodullagereinkauf_priv = Convert.ToDecimal(0)
            fldfamoduletiketten_priv = Convert.ToDecimal(0)
            fldfamodulmobileinv_priv = Convert.ToDecimal(0)
            fldfamodulimportlief_priv = Convert.ToDecimal(0)
            fldfamodulpck_priv = Convert.ToDecimal(0)
            fldfamodulschank_priv = Convert.ToDecimal(0)
            ' The record's field name here is FAMODULSC-ANSCHL, as the property header further
            ' down shows. A hyphen cannot appear in a Visual Basic identifier, so the backing
            ' variable uses an underscore in its place.
            fldfamodulsc_anschl_priv = Convert.ToDecimal(0)
            ' The fields are listed in the same order as the properties below, from fldfakey
            ' through hartek1, hartekalt and hartek2 to fldfamodulchip_kaufmann. Each line can
            ' therefore be matched to its property by position.
            fldfamodulsc_walla_priv = Convert.ToDecimal(0)
            fldfamodulsc_noris_priv = Convert.ToDecimal(0)
            fldfamodulsc_hartek1_priv = Convert.ToDecimal(0)
            fldfamodulsc_hartekalt_priv = Convert.ToDecimal(0)
            fldfamodulsc_hartek2_priv = Convert.ToDecimal(0)
            fldfamodulsc_elresta_priv = Convert.ToDecimal(0)
            fldfamodulsc_news_priv = Convert.ToDecimal(0)
            fldfamodulsc_gruber_priv = Convert.ToDecimal(0)
            fldfamodulsc_e8_priv = Convert.ToDecimal(0)
            fldfamodulsc_e9_priv = Convert.ToDecimal(0)
            fldfamodulsc_tbtalt_priv = Convert.ToDecimal(0)
            fldfamodulsc_tbt_priv = Convert.ToDecimal(0)
            fldfamodulsc_addimat_priv = Convert.ToDecimal(0)
            fldfamodulsc_melitta_priv = Convert.ToDecimal(0)
            fldfamodulsc_din66019_priv = Convert.ToDecimal(0)
            ' Each assignment writes a separate variable. A later change to one module field never
            ' alters another, even where names share a stem, such as fldfamodulchip and
            ' fldfamodulchip_anschl.
            fldfamodulchip_priv = Convert.ToDecimal(0)
            fldfamodulchip_anschl_priv = Convert.ToDecimal(0)
            fldfamodulchip_evis_priv = Convert.ToDecimal(0)
            fldfamodulchip_dialock_priv = Convert.ToDecimal(0)
            fldfamodulchip_kaba_priv = Convert.ToDecimal(0)
            fldfamodulchip_kaufmann_priv = Convert.ToDecimal(0)
            fldfamodulchip_gantner_priv = Convert.ToDecimal(0)
            fldfamodulchip_dallmayr_priv = Convert.ToDecimal(0)
            fldfamodulchip_siemens_priv = Convert.ToDecimal(0)
            fldfamodulchip_orderc_priv = Convert.ToDecimal(0)
            fldfamodulcc_priv = Convert.ToDecimal(0)
            fldfamodulcc_anschl_priv = Convert.ToDecimal(0)
            fldfamodulcc_kiew_priv = Convert.ToDecimal(0)
            fldfamodulcc_pepper_priv = Convert.ToDecimal(0)
            fldfamodulfunk_priv = Convert.ToDecimal(0)
            fldfamodulfunk_ppc_priv = Convert.ToDecimal(0)
            fldfamodulfunk_omdonmax_priv = Convert.ToDecimal(0)
            fldfamodulfunk_omsol_priv = Convert.ToDecimal(0)
            fldfamodulfunk_anschl_priv = Convert.ToDecimal(0)
            fldfamodulfunkch_anschl_priv = Convert.ToDecimal(0)
            fldfamodulekarte_priv = Convert.ToDecimal(0)
            fldfamodulekarte_anschl_priv = Convert.ToDecimal(0)
            fldfamodulekarte_ipad_priv = Convert.ToDecimal(0)
            fldfamodulwaage_priv = Convert.ToDecimal(0)
            fldfamodulwaage_anschl_priv = Convert.ToDecimal(0)
            fldfamodulwaage_0204_priv = Convert.ToDecimal(0)
            fldfamodulscanner_priv = Convert.ToDecimal(0)
            fldfamodulscan_anschl_priv = Convert.ToDecimal(0)
            fldfamodultischgr_priv = Convert.ToDecimal(0)
            fldfamodulhotel_priv = Convert.ToDecimal(0)
            fldfamodulhot_lima_priv = Convert.ToDecimal(0)
            fldfamodulhot_fidelio_priv = Convert.ToDecimal(0)
            fldfamodulhot_gastrodat_priv = Convert.ToDecimal(0)
            fldfamodulhot_aida_priv = Convert.ToDecimal(0)
            fldfamodulhot_protel_priv = Convert.ToDecimal(0)
            fldfamodulhot_hotcom_priv = Convert.ToDecimal(0)
            fldfamodulhot_galretor_priv = Convert.ToDecimal(0)
            fldfamodulhot_bap_priv = Convert.ToDecimal(0)
            fldfamodulhot_elite_priv = Convert.ToDecimal(0)
            fldfamodulhot_casa_priv = Convert.ToDecimal(0)
            fldfamodulhot_casaneu_priv = Convert.ToDecimal(0)
            fldfamodulhot_gms_priv = Convert.ToDecimal(0)
            fldfamodulhot_hogatex_priv = Convert.ToDecimal(0)
            fldfamodulhot_anzzi_priv = Convert.ToDecimal(0)
            fldfamodultires_priv = Convert.ToDecimal(0)
            fldfamodulkassabuch_priv = Convert.ToDecimal(0)
            fldfamodulfibu_priv = Convert.ToDecimal(0)
            fldfamodulfibu_ikra_priv = Convert.ToDecimal(0)
            fldfamodulfibu_mettler_priv = Convert.ToDecimal(0)
            fldfamodulfibu_navision_priv = Convert.ToDecimal(0)
            fldfamodulfibu_winline_priv = Convert.ToDecimal(0)
            fldfamodulsammelfunkt_priv = Convert.ToDecimal(0)
            fldfamodulmb_priv = Convert.ToDecimal(0)
            fldfamodulfilialverw_priv = Convert.ToDecimal(0)
            fldfamodulimportar_priv = Convert.ToDecimal(0)
            fldfamodulkdisp_priv = Convert.ToDecimal(0)
            ' This starting zero is also what the setter compares against on the first load. A
            ' loaded value of 0 leaves the field unreported, while any non-zero value stores it
            ' and raises exactly one event.
            fldfalager_priv = Convert.ToDecimal(0)
            fldfaekvk_priv = Convert.ToDecimal(0)
            fldfainveintragen_priv = Convert.ToDecimal(0)
            fldfabestklmindpruefen_priv = Convert.ToDecimal(0)
            fldfabestminuspruefen_priv = Convert.ToDecimal(0)
            fldfamobileinv_priv = Convert.ToDecimal(0)
            fldfawelagerauswahl_priv = Convert.ToDecimal(0)
            fldfaduplikatfassung_priv = Convert.ToDecimal(0)
            fldfapck_priv = Convert.ToDecimal(0)
            fldfapckimportar_priv = Convert.ToDecimal(0)
            fldfachipsaldeninkartei_priv = Convert.ToDecimal(0)
            fldfahotel_priv = Convert.ToDecimal(0)
            fldfafidelioverbuchenrg_priv = Convert.ToDecimal(0)
            fldfaprotelprebenehotel_priv = Convert.ToDecimal(0)
            fldfahotelverbuchenki_priv = Convert.ToDecimal(0)
            fldfahotelverbuart_priv = Convert.ToDecimal(0)
            fldfahotelcheckoutpruef_priv = Convert.ToDecimal(0)
            fldfafibu_priv = Convert.ToDecimal(0)
            fldfasammelrgart_priv = Convert.ToDecimal(0)
            fldfasammelrgvonbisdat_priv = Convert.ToDecimal(0)
            fldfasammelraufzi_priv = Convert.ToDecimal(0)
            fldfabetriebsverwaltung_priv = Convert.ToDecimal(0)
            fldfabetriebsart_priv = Convert.ToDecimal(0)
            fldfafilialverwimportla_priv = Convert.ToDecimal(0)
            ' From this line through fldfafaprebene_priv, nineteen fields in a row are CHAR and
            ' start as String.Empty. The NUMERIC run resumes with the nine prozvonpreis1 fields
            ' that follow.
            fldfapasswortspezial_priv = String.Empty
            fldfapasswortchef_priv = String.Empty
            fldfapasswort2_priv = String.Empty
            fldfapasswort3_priv = String.Empty
            fldfapasswort4_priv = String.Empty
            fldfapasswort5_priv = String.Empty
            fldfapasswort6_priv = String.Empty
            fldfapasswort7_priv = String.Empty
            fldfapasswort8_priv = String.Empty
            fldfapasswort9_priv = String.Empty
            ' The nine prebene fields here are Strings. The nine prozvonpreis1 fields below, with
            ' the same letter pairs bs, pe, ev, ku, ai, br, sc, vw and fa, are Decimal. Each field
            ' in a pair takes the starting value of its own type, not that of its partner.
            fldfabsprebene_priv = String.Empty
            fldfapeprebene_priv = String.Empty
            fldfaevprebene_priv = String.Empty
            fldfakuprebene_priv = String.Empty
            fldfaaiprebene_priv = String.Empty
            fldfabrprebene_priv = String.Empty
            fldfascprebene_priv = String.Empty
            fldfavwprebene_priv = String.Empty
            fldfafaprebene_priv = String.Empty
            ' These nine lines list the letter pairs in the same order as the nine String lines
            ' above, which makes a missing or doubled entry easy to spot. The order itself has no
            ' effect on the result.
            fldfabsprozvonpreis1_priv = Convert.ToDecimal(0)
            fldfapeprozvonpreis1_priv = Convert.ToDecimal(0)
            fldfaevprozvonpreis1_priv = Convert.ToDecimal(0)
            fldfakuprozvonpreis1_priv = Convert.ToDecimal(0)
            fldfaaiprozvonpreis1_priv = Convert.ToDecimal(0)
            fldfabrprozvonpreis1_priv = Convert.ToDecimal(0)
            fldfascprozvonpreis1_priv = Convert.ToDecimal(0)
            fldfavwprozvonpreis1_priv = Convert.ToDecimal(0)
            fldfafaprozvonpreis1_priv = Convert.ToDecimal(0)
            fldfagasort_priv = Convert.ToDecimal(0)
            fldfaarsort_priv = Convert.ToDecimal(0)
            fldfajederaufjedentisch_priv = Convert.ToDecimal(0)
            fldfatinrv_priv = Convert.ToDecimal(0)
            fldfatinrb_priv = Convert.ToDecimal(0)
            fldfarefreshtischart_priv = Convert.ToDecimal(0)
            fldfaposregetr_priv = Convert.ToDecimal(0)
            fldfaposzwregetr_priv = Convert.ToDecimal(0)
            fldfaduplikatabbetrag_priv = Convert.ToDecimal(0)
            fldfatischueb_priv = Convert.ToDecimal(0)
            fldfaumsatzueb_priv = Convert.ToDecimal(0)
            fldfaersterstischkartei_priv = Convert.ToDecimal(0)
            fldfaerstertischname_priv = Convert.ToDecimal(0)
            fldfapreis1verw_priv = Convert.ToDecimal(0)
            fldfaswitchmwebene_priv = Convert.ToDecimal(0)
            fldfatibarformular_priv = Convert.ToDecimal(0)
            ' This field is a String while the similarly named fldfatibarformular is a Decimal.
            ' Each line here must match the declared type of its own field, not the pattern of its
            ' neighbours.
            fldfakiformular_priv = String.Empty
            fldfazeitstartarnr_priv = Convert.ToDecimal(0)
            fldfazeitendearnr_priv = Convert.ToDecimal(0)
            fldfaomletztearaenddate_priv = Convert.ToDecimal(0)
            fldfaomletztearaendtime_priv = Convert.ToDecimal(0)
            fldfaomletztegaaenddate_priv = Convert.ToDecimal(0)
            fldfaomletztegaaendtime_priv = Convert.ToDecimal(0)
            fldfaomletztebdaenddate_priv = Convert.ToDecimal(0)
            fldfaomletztebdaendtime_priv = Convert.ToDecimal(0)
            fldfabonierlimit_priv = Convert.ToDecimal(0)
            fldfabonlimhinwabbetr_priv = Convert.ToDecimal(0)
            fldfabonlimsperreabbetr_priv = Convert.ToDecimal(0)
            fldfabonlimarnr_priv = Convert.ToDecimal(0)
            fldfabonlimtinr_priv = Convert.ToDecimal(0)
            ' fldfabonlimzakurz_priv is the only String among the fields whose names begin with
            ' fldfabonlim. The four before it are Decimal and start at zero.
            fldfabonlimzakurz_priv = String.Empty
            fldfabdabrwg_priv = Convert.ToDecimal(0)
            fldfabdabrstornobons_priv = Convert.ToDecimal(0)
            fldfabdabrbedentgelt_priv = Convert.ToDecimal(0)
            fldfabdabrzeiterfassung_priv = Convert.ToDecimal(0)
            fldfabdabrhausbelege_priv = Convert.ToDecimal(0)
            fldfabdabrzimmersumme_priv = Convert.ToDecimal(0)
            fldfabdabrfile_priv = Convert.ToDecimal(0)
            fldfabdabristeingabe_priv = Convert.ToDecimal(0)
            fldfabdabristeingabe1x_priv = Convert.ToDecimal(0)
            fldfabdabrzusammenf_priv = Convert.ToDecimal(0)
            fldfadatum_priv = Convert.ToDecimal(0)
            fldfataart_priv = Convert.ToDecimal(0)
            fldfatauhrz_priv = Convert.ToDecimal(0)
            fldfatabdabr_priv = Convert.ToDecimal(0)
            fldfatabdabrcopies_priv = Convert.ToDecimal(0)
            fldfatabdabrdetails_priv = Convert.ToDecimal(0)
            fldfatatagesabdrucken_priv = Convert.ToDecimal(0)
            fldfatatibar_priv = Convert.ToDecimal(0)
            fldfatatibardrucken_priv = Convert.ToDecimal(0)
            fldfatabon0_priv = Convert.ToDecimal(0)
            fldfatawsnr_priv = Convert.ToDecimal(0)
            ' In the run from fldfataart_priv to fldfataverbuchenhotelrz_priv, only this field and
            ' fldfataprotokollkette_priv are Strings and the rest are Decimal. No single pattern
            ' can fill in the run.
            fldfataderzeitbeiwsnr_priv = String.Empty
            fldfataprogende_priv = Convert.ToDecimal(0)
            fldfataprotokollkette_priv = String.Empty
            fldfatasteuerauswertung_priv = Convert.ToDecimal(0)
            fldfatahideneutral_priv = Convert.ToDecimal(0)
            fldfatatioffen_priv = Convert.ToDecimal(0)
            fldfatalisteoffeneti_priv = Convert.ToDecimal(0)
            fldfatastornobons_priv = Convert.ToDecimal(0)
            fldfatazi_priv = Convert.ToDecimal(0)
            fldfataziprorg_priv = Convert.ToDecimal(0)
            fldfatabd_priv = Convert.ToDecimal(0)
            fldfatabdeigeneseite_priv = Convert.ToDecimal(0)
            fldfataausgprobetrstand_priv = Convert.ToDecimal(0)
            fldfataverbuchenhotel_priv = Convert.ToDecimal(0)
            fldfataverbuchenhotelrz_priv = Convert.ToDecimal(0)
            fldfazeiterfassung_priv = Convert.ToDecimal(0)
            ' fldfawgprotokollkette_priv is a String, like fldfataprotokollkette_priv above, in a
            ' stretch that is otherwise Decimal.
            fldfawgprotokollkette_priv = String.Empty
            fldfazabetrag0anfuehren_priv = Convert.ToDecimal(0)
            ' fldfapauschprebene_priv starts as a Decimal although the nine prebene fields higher
            ' up are Strings. A shared name ending does not mean a shared type in this record.
            fldfapauschprebene_priv = Convert.ToDecimal(0)
            fldfamodulfilverwanzfil_priv = Convert.ToDecimal(0)
            fldfamodulfibu_bmd_priv = Convert.ToDecimal(0)
            fldfamodulfunkccanschl_priv = Convert.ToDecimal(0)
            fldfakdispbonsofortdr_priv = Convert.ToDecimal(0)
            fldfamodulcc_elpay_priv = Convert.ToDecimal(0)
            fldfafilenamelogo_priv = String.Empty
            fldfamodulimportga_priv = Convert.ToDecimal(0)
            fldfaimportga_priv = Convert.ToDecimal(0)
            fldfamodulhot_hs3_priv = Convert.ToDecimal(0)
            fldfamodulfunk_spwp_priv = Convert.ToDecimal(0)
            fldfamodulchip_gantner2_priv = Convert.ToDecimal(0)
            ' fldfatibar989formular_priv is a Decimal like fldfatibarformular_priv, while
            ' fldfakiformular_priv is a String. The three formular fields therefore do not share
            ' one starting value.
            fldfatibar989formular_priv = Convert.ToDecimal(0)
            fldfamodulgutschein_priv = Convert.ToDecimal(0)
            fldfamodulgutsch_eguma_priv = Convert.ToDecimal(0)
            fldfafilialverwexportbd_priv = Convert.ToDecimal(0)
            fldfamodulmarketing_priv = Convert.ToDecimal(0)
            fldfamarketing_priv = Convert.ToDecimal(0)
            ' fldfatischplanaenderung_priv is a String between Decimal neighbours and, like
            ' fldfafilenamelogo_priv a little above, takes its starting value from its declared
            ' type.
            fldfatischplanaenderung_priv = String.Empty
            fldfaprotmengekomma_priv = Convert.ToDecimal(0)
            ' This is the last Decimal field set here. Only the String filler follows, and it
            ' closes the constructor.
            fldfaprotbetragkomma_priv = Convert.ToDecimal(0)
            ' This filler field starts empty like the other CHAR fields, so a fresh record holds
            ' no Nothing in any string field.
            fldfiller1_priv = String.Empty

        End Sub

#Region "Properties"
        '-------------------------------------------------------------------------------------------------
        'Feld FAKEY vom Typ CHAR
        '-------------------------------------------------------------------------------------------------
        Public Property fldfakey() As String
            Get
                ' The getter returns the stored value unchanged. Whatever the setter kept,
                ' including the original scale of a Decimal, is exactly what bound controls
                ' display.
                Return fldfakey_priv
            End Get
            Set(ByVal value As String)
                ' Visual Basic's = treats Nothing and an empty string as equal. If the field holds
                ' String.Empty and value is Nothing, this test fails: the field keeps String.Empty
                ' and no event is raised. A string getter that starts empty therefore never
                ' returns Nothing.
                If Not (fldfakey_priv) = (value) Then
                    ' The new value is stored before the change is reported. A handler that reads
                    ' the property back during the event then sees the new value, not the old one.
                    fldfakey_priv = value
                    ' The string passed here must match the property name exactly. A binding looks
                    ' the property up by that name, so after a rename a stale literal leaves bound
                    ' controls showing the old value.
                    OnPropertyChanged("fldfakey")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FANAME vom Typ CHAR
        '-------------------------------------------------------------------------------------------------
        Public Property fldfaname() As String
            Get
                ' The getter does no work and raises no event, so bound controls may read it as
                ' often as they need. A String cannot be changed in place, so no caller can alter
                ' the stored text through the returned value.
                Return fldfaname_priv
            End Get
            Set(ByVal value As String)
                ' Once the field holds text, this test no longer keeps Nothing out. With "abc"
                ' stored, an assignment of Nothing passes it, because "abc" differs from the empty
                ' text that Nothing counts as. Nothing is then stored, the event is raised, and
                ' the getter returns Nothing until text is assigned again.
                If Not (fldfaname_priv) = (value) Then
                    ' If the OnPropertyChanged call on the next line throws, this assignment
                    ' already stands. The field keeps the new value even though the change report
                    ' did not finish.
                    fldfaname_priv = value
                    ' Assigning the same text twice raises one event, not two. On the second call
                    ' the test finds the stored value equal and skips this block.
                    OnPropertyChanged("fldfaname")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAANZUSER vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfaanzuser() As Decimal
            Get
                ' A NUMERIC field is held as Decimal, so whole counts and fractional amounts both
                ' come back without rounding.
                Return fldfaanzuser_priv
            End Get
            Set(ByVal value As Decimal)
                ' Decimal equality ignores scale, so 5.0 and 5.00 count as the same value. With
                ' the field at 5.0, assigning 5.00 keeps 5.0 and raises nothing. A change that
                ' only adds or drops trailing zeros is never stored.
                If Not (fldfaanzuser_priv) = (value) Then
                    ' Assigning Nothing to this Decimal property passes 0, because Nothing stands
                    ' for a value type's default. With 7 stored, that stores 0 and raises the
                    ' event; with 0 stored, nothing happens.
                    fldfaanzuser_priv = value
                    OnPropertyChanged("fldfaanzuser")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAANZKASSEN vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfaanzkassen() As Decimal
            Get
                ' Decimal is a value type, so the caller gets a copy. Changing that copy touches
                ' neither the stored field nor any binding.
                Return fldfaanzkassen_priv
            End Get
            Set(ByVal value As Decimal)
                ' No range is checked here: -3 or 2.5 is stored as given. A value too large for
                ' Decimal, such as a Double of 1E30, fails with an OverflowException in the
                ' caller's conversion before this setter runs.
                If Not (fldfaanzkassen_priv) = (value) Then
                    fldfaanzkassen_priv = value
                    OnPropertyChanged("fldfaanzkassen")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FALIZENZNR6 vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfalizenznr6() As Decimal
            Get
                Return fldfalizenznr6_priv
            End Get
            Set(ByVal value As Decimal)
                ' The same scale rule applies here: assigning 123456.00 over a stored 123456
                ' changes neither the field nor the bound controls.
                If Not (fldfalizenznr6_priv) = (value) Then
                    fldfalizenznr6_priv = value
                    OnPropertyChanged("fldfalizenznr6")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAABLAUFDATUM vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfaablaufdatum() As Decimal
            Get
                Return fldfaablaufdatum_priv
            End Get
            Set(ByVal value As Decimal)
                ' This value is numeric and starts at zero. A change is reported only when the
                ' number itself differs, not when it is written with a different number of decimal
                ' places.
                If Not (fldfaablaufdatum_priv) = (value) Then
                    ' Within this region, this setter is the only code that writes the backing
                    ' variable after construction, so every change made through the property
                    ' passes the test. Code that writes fldfaablaufdatum_priv directly bypasses
                    ' both the test and the event.
                    fldfaablaufdatum_priv = value
                    OnPropertyChanged("fldfaablaufdatum")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FADEMOVERSION vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfademoversion() As Decimal
            Get
                Return fldfademoversion_priv
            End Get
            Set(ByVal value As Decimal)
                ' The test is exact decimal equality with no tolerance. Decimal arithmetic gives
                ' 0.1 + 0.2 as exactly 0.3, so with 0.3 stored that sum is not a change. By
                ' contrast, 1.0000000001 over a stored 1 is a change and is stored.
                If Not (fldfademoversion_priv) = (value) Then
                    fldfademoversion_priv = value
                    OnPropertyChanged("fldfademoversion")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FALIZENZNR12 vom Typ CHAR
        '-------------------------------------------------------------------------------------------------
        Public Property fldfalizenznr12() As String
            Get
                Return fldfalizenznr12_priv
            End Get
            Set(ByVal value As String)
                ' This licence value is held as text, unlike fldfalizenznr6, which is numeric.
                ' Leading zeros and non-digit characters are kept as given, and only an exact text
                ' difference counts as a change.
                If Not (fldfalizenznr12_priv) = (value) Then
                    fldfalizenznr12_priv = value
                    OnPropertyChanged("fldfalizenznr12")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAORT vom Typ CHAR
        '-------------------------------------------------------------------------------------------------
        Public Property fldfaort() As String
            Get
                Return fldfaort_priv
            End Get
            Set(ByVal value As String)
                ' For strings, Visual Basic's = follows the Option Compare setting in force. Under
                ' Binary, "abc" and "ABC" differ, so the new casing is stored and reported. Under
                ' Text they are equal, so the setter keeps the old casing and raises no event.
                If Not (fldfaort_priv) = (value) Then
                    ' The text is stored with no trimming and no length check. "A1 " and "A1" are
                    ' therefore different values, and switching between them raises the event each
                    ' time.
                    fldfaort_priv = value
                    OnPropertyChanged("fldfaort")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FASTAAT vom Typ CHAR
        '-------------------------------------------------------------------------------------------------
        Public Property fldfastaat() As String
            Get
                Return fldfastaat_priv
            End Get
            Set(ByVal value As String)
                ' Not (a = b) gives the same result here as a <> b, for String and Decimal alike.
                ' That includes the rule that Nothing and empty text are equal.
                If Not (fldfastaat_priv) = (value) Then
                    fldfastaat_priv = value
                    OnPropertyChanged("fldfastaat")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FABETRIEB vom Typ CHAR
        '-------------------------------------------------------------------------------------------------
        Public Property fldfabetrieb() As String
            Get
                Return fldfabetrieb_priv
            End Get
            Set(ByVal value As String)
                ' The test reads the backing variable directly, not the property, so no getter
                ' runs during a set. The comparison sees the value this setter or the constructor
                ' last stored.
                If Not (fldfabetrieb_priv) = (value) Then
                    fldfabetrieb_priv = value
                    OnPropertyChanged("fldfabetrieb")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULLAGERBASIS vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodullagerbasis() As Decimal
            Get
                Return fldfamodullagerbasis_priv
            End Get
            Set(ByVal value As Decimal)
                ' Each setter reads and writes only its own backing variable. When a record is
                ' loaded, the properties may be set in any order and end in the same state, with
                ' one event for each field whose value actually changed.
                If Not (fldfamodullagerbasis_priv) = (value) Then
                    fldfamodullagerbasis_priv = value
                    OnPropertyChanged("fldfamodullagerbasis")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULLAGERKONTR vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodullagerkontr() As Decimal
            Get
                Return fldfamodullagerkontr_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodullagerkontr_priv) = (value) Then
                    fldfamodullagerkontr_priv = value
                    ' Loading a record whose values all equal the current ones raises no events at
                    ' all, so bound controls receive no change reports for an unchanged record.
                    OnPropertyChanged("fldfamodullagerkontr")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULLAGEREINKAUF vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodullagereinkauf() As Decimal
            Get
                Return fldfamodullagereinkauf_priv
            End Get
            Set(ByVal value As Decimal)
                ' Decimal negative zero equals zero. Assigning -0.0 to a field that holds 0
                ' therefore counts as no change and keeps the stored zero.
                If Not (fldfamodullagereinkauf_priv) = (value) Then
                    fldfamodullagereinkauf_priv = value
                    OnPropertyChanged("fldfamodullagereinkauf")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULETIKETTEN vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamoduletiketten() As Decimal
            Get
                Return fldfamoduletiketten_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamoduletiketten_priv) = (value) Then
                    fldfamoduletiketten_priv = value
                    OnPropertyChanged("fldfamoduletiketten")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULMOBILEINV vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulmobileinv() As Decimal
            Get
                Return fldfamodulmobileinv_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulmobileinv_priv) = (value) Then
                    fldfamodulmobileinv_priv = value
                    OnPropertyChanged("fldfamodulmobileinv")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULIMPORTLIEF vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulimportlief() As Decimal
            Get
                Return fldfamodulimportlief_priv
            End Get
            Set(ByVal value As Decimal)
                ' When this block is copied for another field, the property name, both uses of the
                ' backing variable and the literal must all change together. A half-edited block
                ' reads or writes another field's variable, or reports under another property's
                ' name.
                If Not (fldfamodulimportlief_priv) = (value) Then
                    fldfamodulimportlief_priv = value
                    OnPropertyChanged("fldfamodulimportlief")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULPCK vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulpck() As Decimal
            Get
                Return fldfamodulpck_priv
            End Get
            Set(ByVal value As Decimal)
                ' A change back to the starting value is reported like any other: with 3 stored,
                ' assigning 0 stores 0 and raises the event.
                If Not (fldfamodulpck_priv) = (value) Then
                    fldfamodulpck_priv = value
                    OnPropertyChanged("fldfamodulpck")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSCHANK vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulschank() As Decimal
            Get
                Return fldfamodulschank_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulschank_priv) = (value) Then
                    fldfamodulschank_priv = value
                    OnPropertyChanged("fldfamodulschank")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-ANSCHL vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_anschl() As Decimal
            Get
                ' Each property name is the header's field name in lower case, with fld in front
                ' and an underscore in place of any hyphen, so FAMODULSC-ANSCHL becomes
                ' fldfamodulsc_anschl. Every property in this region follows that rule.
                Return fldfamodulsc_anschl_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_anschl_priv) = (value) Then
                    fldfamodulsc_anschl_priv = value
                    OnPropertyChanged("fldfamodulsc_anschl")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-WALLA vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_walla() As Decimal
            Get
                Return fldfamodulsc_walla_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_walla_priv) = (value) Then
                    fldfamodulsc_walla_priv = value
                    OnPropertyChanged("fldfamodulsc_walla")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-NORIS vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_noris() As Decimal
            Get
                Return fldfamodulsc_noris_priv
            End Get
            Set(ByVal value As Decimal)
                ' The setter writes only this field. It does not adjust any other field of the
                ' record, so a value that depends on this one is not updated here.
                If Not (fldfamodulsc_noris_priv) = (value) Then
                    fldfamodulsc_noris_priv = value
                    OnPropertyChanged("fldfamodulsc_noris")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-HARTEK1 vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_hartek1() As Decimal
            Get
                Return fldfamodulsc_hartek1_priv
            End Get
            Set(ByVal value As Decimal)
                ' fldfamodulsc_hartek1, fldfamodulsc_hartekalt and fldfamodulsc_hartek2 are three
                ' separate fields. Setting one neither changes nor reports the others.
                If Not (fldfamodulsc_hartek1_priv) = (value) Then
                    fldfamodulsc_hartek1_priv = value
                    OnPropertyChanged("fldfamodulsc_hartek1")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-HARTEKALT vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_hartekalt() As Decimal
            Get
                Return fldfamodulsc_hartekalt_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_hartekalt_priv) = (value) Then
                    fldfamodulsc_hartekalt_priv = value
                    OnPropertyChanged("fldfamodulsc_hartekalt")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-HARTEK2 vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_hartek2() As Decimal
            Get
                Return fldfamodulsc_hartek2_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_hartek2_priv) = (value) Then
                    fldfamodulsc_hartek2_priv = value
                    OnPropertyChanged("fldfamodulsc_hartek2")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-ELRESTA vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_elresta() As Decimal
            Get
                Return fldfamodulsc_elresta_priv
            End Get
            Set(ByVal value As Decimal)
                ' Raising the event only on a real change keeps a two-way binding from looping.
                ' When a bound control writes back the value it has just read, the test finds it
                ' equal and stops there.
                If Not (fldfamodulsc_elresta_priv) = (value) Then
                    fldfamodulsc_elresta_priv = value
                    OnPropertyChanged("fldfamodulsc_elresta")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-NEWS vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_news() As Decimal
            Get
                Return fldfamodulsc_news_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_news_priv) = (value) Then
                    fldfamodulsc_news_priv = value
                    OnPropertyChanged("fldfamodulsc_news")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-GRUBER vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_gruber() As Decimal
            Get
                Return fldfamodulsc_gruber_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_gruber_priv) = (value) Then
                    fldfamodulsc_gruber_priv = value
                    OnPropertyChanged("fldfamodulsc_gruber")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-E8 vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_e8() As Decimal
            Get
                Return fldfamodulsc_e8_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_e8_priv) = (value) Then
                    fldfamodulsc_e8_priv = value
                    OnPropertyChanged("fldfamodulsc_e8")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-E9 vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_e9() As Decimal
            Get
                Return fldfamodulsc_e9_priv
            End Get
            Set(ByVal value As Decimal)
                ' A handler that sets this property again from inside the event runs this setter
                ' anew. With the same value, the test ends that call at once; with a different
                ' value, a second event follows.
                If Not (fldfamodulsc_e9_priv) = (value) Then
                    fldfamodulsc_e9_priv = value
                    OnPropertyChanged("fldfamodulsc_e9")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-TBTALT vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_tbtalt() As Decimal
            Get
                Return fldfamodulsc_tbtalt_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_tbtalt_priv) = (value) Then
                    fldfamodulsc_tbtalt_priv = value
                    OnPropertyChanged("fldfamodulsc_tbtalt")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-TBT vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_tbt() As Decimal
            Get
                Return fldfamodulsc_tbt_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_tbt_priv) = (value) Then
                    fldfamodulsc_tbt_priv = value
                    OnPropertyChanged("fldfamodulsc_tbt")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-ADDIMAT vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_addimat() As Decimal
            Get
                Return fldfamodulsc_addimat_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_addimat_priv) = (value) Then
                    fldfamodulsc_addimat_priv = value
                    OnPropertyChanged("fldfamodulsc_addimat")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-MELITTA vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_melitta() As Decimal
            Get
                Return fldfamodulsc_melitta_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_melitta_priv) = (value) Then
                    fldfamodulsc_melitta_priv = value
                    OnPropertyChanged("fldfamodulsc_melitta")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULSC-DIN66019 vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulsc_din66019() As Decimal
            Get
                Return fldfamodulsc_din66019_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulsc_din66019_priv) = (value) Then
                    ' The literal passed here must belong to this property alone. If two setters
                    ' passed the same name, a change to either would refresh the same bindings and
                    ' leave the other property's bindings showing a stale value.
                    fldfamodulsc_din66019_priv = value
                    OnPropertyChanged("fldfamodulsc_din66019")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULCHIP vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulchip() As Decimal
            Get
                Return fldfamodulchip_priv
            End Get
            Set(ByVal value As Decimal)
                ' A stored value keeps its own scale. With 0 stored, assigning 1.0 stores 1.0; a
                ' later 1.00 keeps 1.0. So the first assignment that changes the value decides how
                ' the field formats until the value changes again.
                If Not (fldfamodulchip_priv) = (value) Then
                    fldfamodulchip_priv = value
                    OnPropertyChanged("fldfamodulchip")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULCHIP-ANSCHL vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulchip_anschl() As Decimal
            Get
                Return fldfamodulchip_anschl_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulchip_anschl_priv) = (value) Then
                    fldfamodulchip_anschl_priv = value
                    OnPropertyChanged("fldfamodulchip_anschl")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULCHIP-EVIS vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulchip_evis() As Decimal
            Get
                Return fldfamodulchip_evis_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulchip_evis_priv) = (value) Then
                    fldfamodulchip_evis_priv = value
                    OnPropertyChanged("fldfamodulchip_evis")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULCHIP-DIALOCK vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulchip_dialock() As Decimal
            Get
                Return fldfamodulchip_dialock_priv
            End Get
            Set(ByVal value As Decimal)
                ' The setter passes only the name and discards the previous value once it is
                ' replaced. A handler that needs the old value must keep its own copy from an
                ' earlier read.
                If Not (fldfamodulchip_dialock_priv) = (value) Then
                    fldfamodulchip_dialock_priv = value
                    OnPropertyChanged("fldfamodulchip_dialock")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULCHIP-KABA vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulchip_kaba() As Decimal
            Get
                Return fldfamodulchip_kaba_priv
            End Get
            Set(ByVal value As Decimal)
                If Not (fldfamodulchip_kaba_priv) = (value) Then
                    fldfamodulchip_kaba_priv = value
                    OnPropertyChanged("fldfamodulchip_kaba")
                End If
            End Set
        End Property
        '-------------------------------------------------------------------------------------------------
        'Feld FAMODULCHIP-KAUFMANN vom Typ NUMERIC
        '-------------------------------------------------------------------------------------------------
        Public Property fldfamodulchip_kaufmann() As Decimal
            Get
                Return fldfamodulchip_kaufmann_priv
            End Get
            Set(ByVal value As Decimal)
                ' Only this property is named in the report. A binding to any other property of
                ' the same record is told nothing by this assignment.
                If Not (fldfamodulchip_kaufmann_priv) = (value) Then
                    fldfamodulchip_kaufmann_priv = value
                    ' The event carries the property name, not the header's field name
                    ' FAMODULCHIP-KAUFMANN. A binding set up with the record's own field name
                    ' would never match it.
                    OnPropertyChanged("fldfamodulchip_kaufmann")
                End If
            End Set
        End Property
#End Region

    End Class

End Class

/*
 * Holds the shared state of clsKahelp: an internal and an optional external Pervasive connection,
 * per-area flags that send tables to the external database, Btrieve record handles, and a large
 * set of settings exposed as properties. Most settings properties hold nothing themselves and call
 * a Refresh_ method on every read, so the property caches nothing. The constructor stores the
 * connections and flags, derives SQL name prefixes and working directories, runs OpenBtrieve, and
 * only then builds the kalock helper from the record handles. A splash form can be started on a
 * background thread and closed later from the calling thread, which waits until the form exists.
 */
using System;
using System.Data.Common;
using System.Threading;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.Windows.Forms;
using kalock;
using kalog;

namespace kahelp
{
    public partial class clsKahelp
    {
        /// <summary>
        /// Main connection; the shared cmd is bound to it in the constructor, so queries on
        /// external tables have to reach the other database through the name prefixes below.
        /// </summary>
        private Pervasive.Data.SqlClient.PsqlConnection connection;
        /// <summary>
        /// Second connection, used for its Database name when building the prefixes; only
        /// dereferenced for areas whose external flag is true.
        /// </summary>
        private Pervasive.Data.SqlClient.PsqlConnection externalConnection;

        /// <summary>
        /// One SQL string, command, adapter and reader shared by the whole instance, so a query
        /// overwrites the state left by the previous one.
        /// </summary>
        private string sSQL;
        private Pervasive.Data.SqlClient.PsqlCommand cmd;
        private Pervasive.Data.SqlClient.PsqlDataAdapter dataAdapter;
        private Pervasive.Data.SqlClient.PsqlDataReader dataReader;

        /// <summary>
        /// Per-area prefixes for table names in SQL: the external database name plus a dot when
        /// that area is external, otherwise empty so the table name stays unqualified.
        /// </summary>
        private string sDB_NameEX_AR;
        private string sDB_NameEX_BD;
        private string sDB_NameEX_CD;
        private string sDB_NameEX_GA;
        private string sDB_NameEX_GS;
        private string sDB_NameEX_KB;
        private string sDB_NameEX_KI;
        private string sDB_NameEX_LI;
        private string sDB_NameEX_ZI;
        private string sDB_NameEX_FAP;

        private string sDataPath;
        private string sDataPathEX;
        private string sPRSTART;
        private bool bDB_extern;
        private bool externalAr;
        private bool externalBd;
        private bool externalCd;
        private bool externalGa;
        private bool externalGs;
        private bool externalKb;
        private bool externalKi;
        private bool externalLi;
        private bool externalZi;
        private bool externalFap;

        BtLib.Ddf btrieveDdf;
        BtLib.Ddf btrieveDdfExternal;
        BtLib.Record _recKafa;
        BtLib.Record _recKafaX;
        BtLib.Record _recKafaSt;
        BtLib.Record _recKafaLw;
        BtLib.Record _recKafaNr;
        BtLib.Record _recKafaUp;
        BtLib.Record _recKafaP;
        BtLib.Record _recKafaPx;
        BtLib.Record _recKafaPbs;
        BtLib.Record _recKafaPpr;
        BtLib.Record _recKafaPcom;
        BtLib.Record _recKafaWae;
        BtLib.Record _recKaar;
        BtLib.Record _recKaar2;
        BtLib.Record _recKaarX;
        BtLib.Record _recKaarPr;
        BtLib.Record _recKaarLa;
        BtLib.Record _recKaarGr;
        BtLib.Record _recKaarRz;
        BtLib.Record _recKaarRzZu;
        BtLib.Record _recKaarSc;
        BtLib.Record _recKaarScAr;
        BtLib.Record _recKaarScZu;
        BtLib.Record _recKaarMm;
        BtLib.Record _recKaarMmZu;
        BtLib.Record _recKaarPrBz;
        BtLib.Record _recKaarSg;
        BtLib.Record _recKaarBx;
        BtLib.Record _recKalk;
        BtLib.Record _recKawg;
        BtLib.Record _recKawgX;
        BtLib.Record _recKawh;
        BtLib.Record _recKaka;
        BtLib.Record _recKakaKu;
        BtLib.Record _recKakaEk;
        BtLib.Record _recKakaBs;
        BtLib.Record _recKaki;
        BtLib.Record _recKaga;
        BtLib.Record _recKagaMo;
        BtLib.Record _recKagaRa;
        BtLib.Record _recKagaBem;
        BtLib.Record _recKagaAnreden;
        BtLib.Record _recKagaTitel;
        BtLib.Record _recKagaMotive;
        BtLib.Record _recKagaStaaten;
        BtLib.Record _recKagaOrte;
        BtLib.Record _recKags;
        BtLib.Record _recKapr;
        BtLib.Record _recKaprBo;
        BtLib.Record _recKaprBoX;
        BtLib.Record _recKaprZl;
        BtLib.Record _recKaprZlqu;
        BtLib.Record _recKarp;
        BtLib.Record _recKarpX;
        BtLib.Record _recKarz;
        BtLib.Record _recKaza;
        BtLib.Record _recKazaTi;
        BtLib.Record _recKabd;
        BtLib.Record _recKabdTi;
        BtLib.Record _recKabdRa;
        BtLib.Record _recKabdBx;
        BtLib.Record _recKabe;
        BtLib.Record _recKacd;
        BtLib.Record _recKacdAr;
        BtLib.Record _recKacg;
        BtLib.Record _recKala;
        BtLib.Record _recKali;
        BtLib.Record _recKatg;
        BtLib.Record _recKatgTi;
        BtLib.Record _recKawp;
        BtLib.Record _recKawz;
        BtLib.Record _recKatpRaum;
        BtLib.Record _recKatpIxvaza;
        BtLib.Record _recKatpBitm;
        BtLib.Record _recKazi;
        BtLib.Record _recKazi2;
        BtLib.Record _recKaze;
        BtLib.Record _recKati;
        BtLib.Record _recKaketi;
        BtLib.Record _recKalock;
        BtLib.Record _recKalockEX;
        BtLib.Record _recKakb;
        BtLib.Record _recKakbKo;
        BtLib.Record _recKakbBu;

        /// <summary>
        /// Maps from Table to its Btrieve record and to a string per table; the public properties
        /// return these same instances, so callers that change them change the shared maps.
        /// </summary>
        private Dictionary<Table, BtLib.Record> _BtrvRec;
        private Dictionary<Table, string> _BtrvFiller;

        /// <summary>
        /// Read-only views of the constructor flags; they cannot change after construction.
        /// </summary>
        public bool ExternalAr { get { return externalAr; } }
        public bool ExternalBd { get { return externalBd; } }
        public bool ExternalCd { get { return externalCd; } }
        public bool ExternalGa { get { return externalGa; } }
        public bool ExternalGs { get { return externalGs; } }
        public bool ExternalKb { get { return externalKb; } }
        public bool ExternalKi { get { return externalKi; } }
        public bool ExternalLi { get { return externalLi; } }
        public bool ExternalZi { get { return externalZi; } }
        public bool ExternalFap { get { return externalFap; } }

        public string DB_NameEX_AR { get { return sDB_NameEX_AR; } }
        public string DB_NameEX_BD { get { return sDB_NameEX_BD; } }
        public string DB_NameEX_CD { get { return sDB_NameEX_CD; } }
        public string DB_NameEX_GA { get { return sDB_NameEX_GA; } }
        public string DB_NameEX_GS { get { return sDB_NameEX_GS; } }
        public string DB_NameEX_KB { get { return sDB_NameEX_KB; } }
        public string DB_NameEX_KI { get { return sDB_NameEX_KI; } }
        public string DB_NameEX_LI { get { return sDB_NameEX_LI; } }
        public string DB_NameEX_ZI { get { return sDB_NameEX_ZI; } }
        public string DB_NameEX_FAP { get { return sDB_NameEX_FAP; } }

        public Dictionary<Table, BtLib.Record> BtrvRec { get { return _BtrvRec; } }
        public Dictionary<Table, string> BtrvFiller { get { return _BtrvFiller; } }

        private Int16 retval;

        /// <summary>
        /// Re-read on every access through Refresh_Kassendatum; the value is a six-digit
        /// year-month-day string.
        /// </summary>
        public string KassendatumYYMMDD { get { return Refresh_Kassendatum(); } }
        /// <summary>
        /// Prefixes "20" to the six-digit value so it fits the yyyyMMdd pattern, so every two-digit
        /// year maps into the 2000s; a value that is not six valid digits makes ParseExact throw
        /// FormatException.
        /// </summary>
        public DateTime KassendatumDateTime { get { return DateTime.ParseExact("20" + Refresh_Kassendatum(), "yyyyMMdd", null); } }
        public string WorkingDirectory { get { return sWorkingDirectory; } }
        public string WorkingDirectoryEX { get { return sWorkingDirectoryEX; } }

        /// <summary>
        /// Compares the lower-cased working directory with a fixed path, so the check ignores case
        /// but not a trailing backslash or other spelling of the same folder.
        /// </summary>
        public bool Offline { get { return sWorkingDirectory.ToLower() == @"c:\kasseoff"; } }
        public string FaName { get { return Refresh_FaName(); } }
        public string TextLautStammdaten1und2 { get { return Refresh_TextLautStammdaten1und2(); } }
        public bool Kassenplatz { get { return Refresh_Kassenplatz(); } }
        public bool KorrekturMoeglich { get { return Refresh_KorrekturMoeglich(); } }
        public string Staat_Vorgabe { get { return Refresh_Staat_Vorgabe(); } }
        public List<string> WaehrungenKurzBez { get { return Refresh_WaehrungenKurzBez(); } }
        public string Heimatwaehrung { get { return Refresh_Heimatwaehrung(); } }
        public bool LagerBasisModul { get { return Refresh_LagerBasisModul(); } }
        public bool EK_gleich_VK { get { return Refresh_EK_gleich_VK(); } }
        public bool LagerauswahlBeiWareneingang { get { return Refresh_LagerauswahlBeiWareneingang(); } }
        public List<bool> BestandAbspeichernNullEintragen_SollbestandUeberschreiten { get { return Refresh_BestandAbspeichernNullEintragen_SollbestandUeberschreiten(); } }
        public bool Modul_CC_Kiew { get { return Refresh_Modul_CC_Kiew(); } }
        public string Sonderpreis_Fassung { get { return Refresh_Sonderpreis_Fassung(); } }
        public bool MobileInventurPPC { get { return Refresh_MobileInventurPPC(); } }
        public bool Betriebsverwaltung { get { return Refresh_Betriebsverwaltung(); } }
        public bool Filialverwaltung { get { return Refresh_Filialverwaltung(); } }
        public bool FilialverwaltungZentrale { get { return Refresh_FilialverwaltungZentrale(); } }
        public List<object> ParameterArtikelstammKAFA { get { return Refresh_ParameterArtikelstammKAFA(); } }
        /// <summary>
        /// BusinessUnit and Betriebszuordnung call the same method and always return the same
        /// value.
        /// </summary>
        public int BusinessUnit { get { return Refresh_Betriebszuordnung(); } }
        public int Betriebszuordnung { get { return Refresh_Betriebszuordnung(); } }
        private double dblPreisrundung;
        /// <summary>
        /// Refresh_Preisrundung updates the backing field, which is then returned; the field itself
        /// is only current right after such a read.
        /// </summary>
        public double Preisrundung { get { Refresh_Preisrundung(); return dblPreisrundung; } }

        private List<double> dblListMwSt_Saetze;
        /// <summary>
        /// Same pattern as Preisrundung: the refresh fills dblListMwSt_Saetze, and the property
        /// returns that list, so callers get the field instance, not a copy.
        /// </summary>
        public List<double> MwSt_Saetze { get { Refresh_MwSt_Saetze(); return dblListMwSt_Saetze; } }

        public int SammeltischAb { get { return Refresh_SammeltischAb(); } }
        /// <summary>
        /// Warenwirtschaft_Necta and PC_Kueche both read Refresh_WawiNecta and always agree.
        /// </summary>
        public bool Warenwirtschaft_Necta { get { return Refresh_WawiNecta(); } }
        // alter Name: famodulpck/fapck heißen seit Version 11.1.1 famodulwawinecta/fawawi
        public bool PC_Kueche { get { return Refresh_WawiNecta(); } }
        private bool bEtikettenDruck;
        /// <summary>
        /// The refresh sets bEtikettenDruck before it is returned, in the same way as Preisrundung.
        /// </summary>
        public bool EtikettenDruck { get { Refresh_EtikettenDruck(); return bEtikettenDruck; } }


        public bool Hotelverbund { get { return Refresh_Hotelverbund(); } }
        public bool Hotelverbund_HS3_Komfort { get { return Refresh_Hotelverbund_HS3_Komfort(); } }
        public List<int> HotelPseudozimmer { get { return Refresh_HotelPseudozimmer(); } }
        public bool Modul_GS_Incert { get { return Refresh_Modul_GS_Incert(); } }

        public List<bool> HotelverbundFidelioUndVerbuchungHotel { get { return Refresh_HotelverbundFidelioUndVerbuchungHotel(); } }

        public bool TischplanZimmeruebersicht { get { return Refresh_TischplanZimmeruebersicht(); } }
        public int TischplanStammgaesteSort { get { return Refresh_TischplanStammgaesteSort(); } }
        private string sTelveVexStammgaesteText;
        /// <summary>
        /// Held only in memory: unlike its neighbours it has no Refresh_ call, so it keeps whatever
        /// a caller last assigned and starts as null.
        /// </summary>
        public string TelveVexStammgaesteText
        {
            get { return sTelveVexStammgaesteText; }
            set
            {
                sTelveVexStammgaesteText = value;
            }
        }

        public string PfadFibu { get { return Refresh_PfadFibu(); } }

        public List<int> Warengruppenstatistik_Protokollketten { get { return Refresh_Warengruppenstatistik_Protokollketten(); } }
        public List<int> Tagesabschluss_Protokollketten { get { return Refresh_Tagesabschluss_Protokollketten(); } }

        public bool TischeAbgerechnetAusserSammelt { get { return Refresh_TischeAbgerechnetAusserSammelt(); } }
        public bool SammelTischeAbgerechnet { get { return Refresh_SammelTischeAbgerechnet(); } }
        public bool HeuteBereitsBoniert { get { return Refresh_HeuteBereitsBoniert(); } }
        public bool HeuteBereitsRgAbgeschlossen { get { return Refresh_HeuteBereitsRgAbgeschlossen(); } }

        public List<object> TagesabschlussParameter { get { return Refresh_TagesabschlussParameter(); } }
        public List<object> BedAbrechnungParameter { get { return Refresh_BedAbrechnungParameter(); } }
        public List<bool> PasswoerterParameter { get { return Refresh_PasswoerterParameter(); } }
        public bool Vollbild { get { return Refresh_Vollbild(); } }
        public bool AusgabeA4 { get { return Refresh_AusgabeA4(); } }
        public bool SB_Modus { get { return Refresh_SB_Modus(); } }
        public List<object> ProtokollParameter { get { return Refresh_ProtokollParameter(); } }

        public List<object> OrdercardGalvoniaNFCSettings { get { return Refresh_OrdercardGalvoniaNFCSettings(); } }

        public List<bool> Chip_QickACR { get { return Refresh_Chip_QuickACR(); } }
        public bool BedAbrechnungPasswort2Code { get { return Refresh_BedAbrechnungPasswort2Code(); } }

        public List<string> ZahlungsartenBedAbrRgEinzeln { get { return Refresh_ZahlungsartenBedAbrRgEinzeln(); } }

        public List<object> XBonusParameter { get { return Refresh_XBonusParameter(); } }


        /// <summary>
        /// State for the monthly evaluations; these are plain fields set by callers and not loaded
        /// by this class.
        /// </summary>
        private bool bMonatsauswertungen;
        private DateTime dtMonatsauswertungenVon;
        private DateTime dtMonatsauswertungenBis;
        private bool bMonatsauswertungenAutom;
        private bool bMonatsauswertungenDrucker;
        private bool bMonatsauswertungenEmail;
        private string bMonatsauswertungenGUID;
        private string sMonatsauswertungenDruckerName;
        /// <summary>
        /// Created in the constructor, so it is non-null until a caller assigns null through the
        /// property.
        /// </summary>
        private PrinterSettings printsetMonatsauswertungen;
        private uint uiMonatsauswertungenTimeout;
        /// <summary>
        /// Not assigned in the constructor, so the property returns null until a caller sets a
        /// list.
        /// </summary>
        private List<int> iListMonatsauswertungenProtokollKetten;

        /// <summary>
        /// Plain get/set properties over the fields above; nothing is validated, so for example a
        /// Von date later than the Bis date is stored as given.
        /// </summary>
        public bool Monatsauswertungen
        {
            get { return bMonatsauswertungen; }
            set { bMonatsauswertungen = value; }
        }

        public DateTime MonatsauswertungenDatumVon
        {
            get { return dtMonatsauswertungenVon; }
            set { dtMonatsauswertungenVon = value; }
        }

        public DateTime MonatsauswertungenDatumBis
        {
            get { return dtMonatsauswertungenBis; }
            set { dtMonatsauswertungenBis = value; }
        }

        public bool MonatsauswertungenAutomatisch
        {
            get { return bMonatsauswertungenAutom; }
            set { bMonatsauswertungenAutom = value; }
        }

        public bool MonatsauswertungenDrucker
        {
            get { return bMonatsauswertungenDrucker; }
            set { bMonatsauswertungenDrucker = value; }
        }

        public bool MonatsauswertungenEmail
        {
            get { return bMonatsauswertungenEmail; }
            set { bMonatsauswertungenEmail = value; }
        }

        public string MonatsauswertungenGUID
        {
            get { return bMonatsauswertungenGUID; }
            set { bMonatsauswertungenGUID = value; }
        }

        public string MonatsauswertungenDruckerName
        {
            get { return sMonatsauswertungenDruckerName; }
            set { sMonatsauswertungenDruckerName = value; }
        }

        public PrinterSettings MonatsauswertungenPrinterSettings
        {
            get { return printsetMonatsauswertungen; }
            set { printsetMonatsauswertungen = value; }
        }

        public uint MonatsauswertungenTimeout
        {
            get { return uiMonatsauswertungenTimeout; }
            set { uiMonatsauswertungenTimeout = value; }
        }

        public List<int> MonatsauswertungenProtokollKetten
        {
            get { return iListMonatsauswertungenProtokollKetten; }
            set { iListMonatsauswertungenProtokollKetten = value; }
        }

        public List<object> Auswertungen_FaName_Kassendatum_AuswFrueherNurChef { get { return Refresh_Auswertungen_FaName_Kassendatum_AuswFrueherNurChef(); } }

        public List<object> BedienerstammParameter { get { return Refresh_BedienerstammParameter(); } }

        public int GutscheinGueltigAnzahlTage { get { return Refresh_GutscheinGueltigAnzahlTage(); } }

        /// <summary>
        /// Lock helper built at the end of the constructor; null until the constructor has
        /// finished.
        /// </summary>
        public kalock.clsKalock kalock;
        /// <summary>
        /// Public logger passed in by the caller and stored as is.
        /// </summary>
        public kalog.clsKalog log;

        /// <summary>
        /// Workstation number from the constructor, passed on to the lock helper.
        /// </summary>
        private string workstationNr;

        private double dblEK_PreisLief;
        private double dblWE_MengeWE;
        private double dblWE_PreisWE;
        private double dblEK_PreisWE;
        private int iMinusFaktor;
        private int iEinheitInhaltFaktor;
        private int iEinheitOffeneFaktor;
        private double dblInhalt;
        private string sEinheitInhalt;
        private double dblSchwund;
        private string sEinheitSchwund;
        private string sEinheitOffene;
        private int iEinhProGebinde;
        private double dblGebindeInKlEinh;
        private double dblGanzeInKlEinh;

        /// <summary>
        /// Set to true in the constructor before any other code of this file can read it.
        /// </summary>
        private bool bKlEinhUmrechnArtikelLesen;
        private double dblKlEinh;

        /// <summary>
        /// Folder part of the data paths, derived in the constructor.
        /// </summary>
        private string sWorkingDirectory;
        private string sWorkingDirectoryEX;

        /// <summary>
        /// Selects between the two MaxWG limits and can be changed at any time through
        /// WG_dreistellig.
        /// </summary>
        private bool bWG_dreistellig;

        /// <summary>
        /// Fixed limits returned as constants; no configuration or database value changes them.
        /// </summary>
        public int MaxArtikelNummer { get { return 99999; } }
        public int MaxZeilenArtikel { get { return 40; } }
        public int MaxZeilenKaarX { get { return 40; } }
        public int MaxArtikelPreisebenen { get { return 9; } }
        public int MaxArtikelLieferanten { get { return 9; } }
        public int MaxArtikelFolgeArt { get { return 10; } }
        public int MaxArtikelGleich { get { return 10; } }
        public int MaxArtikelPauschalen { get { return 10; } }
        public int MaxArtikelBeilagen { get { return 40; } }
        public int MaxArtikelVS_Tasten { get { return 20; } }
        public int MaxArtikelKonditionen { get { return 5; } }
        public int MaxArtikelRezepturen { get { return 30; } }
        public int MaxArtikelEAN_Codes { get { return 20; } }
        public Char MaxArtikelEAN_Char { get { return 't'; } }
        public int MaxFilialen { get { return 30; } }
        public int MaxLager { get { return 30; } }
        public int MaxArtikelKartenZuordnungen { get { return 14; } }
        public int MaxLieferanten { get { return 999; } }
        public int MaxChipNrStellen { get { return 18; } }
        public int MaxChipPersonalNrStellen { get { return 16; } }
        public int MaxChipGruppenNrStellen { get { return 9; } }
        public int MaxChipGruppenPreiskategorieStellen { get { return 6; } }
        public int MaxChipGruppenBenutzerkategorieStellen { get { return 6; } }
        public int MaxChipGruppenKostenstellenNrStellen { get { return 6; } }
        public int MaxRabattStaffeln { get { return 10; } }
        public bool WG_dreistellig { get { return bWG_dreistellig; } set { bWG_dreistellig = value; } }
        /// <summary>
        /// Highest product group number: 999 when group numbers have three digits, otherwise 99;
        /// for example with WG_dreistellig false a group 150 is above the limit.
        /// </summary>
        public int MaxWG { get { return bWG_dreistellig ? 999 : 99; } }
        public int MaxComSchnittstellen { get { return 32; } }

        /// <summary>
        /// Re-evaluated on every read through Refresh_ProtokollFilter.
        /// </summary>
        public object[] ProtokollFilter { get { return Refresh_ProtokollFilter(); } }

        public string MailAdresse { get { return "mailservice@pos-vendor.example"; } }
        public string MailDisplayName { get { return "Example POS Systems"; } }
        public string MailSMTP { get { return "mail.pos-vendor.example"; } }
        public string MailPasswort { get { return "<SMTP_PASSWORD>"; } }

        /// <summary>
        /// Separators taken from the thread culture once in the constructor; later changes of
        /// CurrentCulture are not reflected.
        /// </summary>
        public string DecSep { get { return sDecSep; } }
        public string GroupSep { get { return sGroupSep; }}
        private string sDecSep, sGroupSep;

        /// <summary>
        /// Callers must pass a non-null conEX whenever any DB_extern flag is true, and a DataPath
        /// that contains a backslash.
        /// </summary>
        public clsKahelp(
            Pervasive.Data.SqlClient.PsqlConnection con,
            Pervasive.Data.SqlClient.PsqlConnection conEX,
            string DataPath,
            string DataPathEX,
            bool DB_extern_AR,
            bool DB_extern_BD,
            bool DB_extern_CD,
            bool DB_extern_GA,
            bool DB_extern_GS,
            bool DB_extern_KB,
            bool DB_extern_KI,
            bool DB_extern_LI,
            bool DB_extern_ZI,
            bool DB_extern_FAP,
            string PRSTART,
            string WSNR,
            kalog.clsKalog log)
        {
            connection = con;
            externalConnection = conEX;

            externalAr = DB_extern_AR;
            externalBd = DB_extern_BD;
            externalCd = DB_extern_CD;
            externalGa = DB_extern_GA;
            externalGs = DB_extern_GS;
            externalKb = DB_extern_KB;
            externalKi = DB_extern_KI;
            externalLi = DB_extern_LI;
            externalZi = DB_extern_ZI;
            externalFap = DB_extern_FAP;

            // Combined flag computed from the individual area flags listed in this expression.
            bDB_extern = DB_extern_AR | DB_extern_BD | DB_extern_CD | DB_extern_GA | DB_extern_KB | DB_extern_KI | DB_extern_LI | DB_extern_ZI | DB_extern_FAP;
            // For example, with the flag set and an external database named EXT the prefix is
            // "EXT.", so "EXT." + table name selects the table there; with the flag off the empty
            // prefix leaves the name unqualified and the main connection is used.
            sDB_NameEX_AR = DB_extern_AR ? externalConnection.Database + "." : string.Empty;
            sDB_NameEX_BD = DB_extern_BD ? externalConnection.Database + "." : string.Empty;
            sDB_NameEX_CD = DB_extern_CD ? externalConnection.Database + "." : string.Empty;
            sDB_NameEX_GA = DB_extern_GA ? externalConnection.Database + "." : string.Empty;
            sDB_NameEX_GS = DB_extern_GS ? externalConnection.Database + "." : string.Empty;
            sDB_NameEX_KB = DB_extern_KB ? externalConnection.Database + "." : string.Empty;
            sDB_NameEX_KI = DB_extern_KI ? externalConnection.Database + "." : string.Empty;
            sDB_NameEX_LI = DB_extern_LI ? externalConnection.Database + "." : string.Empty;
            sDB_NameEX_ZI = DB_extern_ZI ? externalConnection.Database + "." : string.Empty;
            sDB_NameEX_FAP = DB_extern_FAP ? externalConnection.Database + "." : string.Empty;

            // The shared command always runs on the main connection; external tables are reached
            // through the prefixes above rather than by switching connection.
            cmd = new Pervasive.Data.SqlClient.PsqlCommand();
            cmd.Connection = connection;

            sDataPath = DataPath;
            sDataPathEX = DataPathEX;
            sPRSTART = PRSTART;
            workstationNr = WSNR;
            // this. is needed because the parameter log hides the field of the same name; without
            // it the field would stay null.
            this.log = log;

            // Captured from the culture of the thread that creates the instance.
            sDecSep = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;
            sGroupSep = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator;
            
            // Default for the small-unit conversion when articles are read.
            bKlEinhUmrechnArtikelLesen = true;
            // Must run before clsKalock is created: the record fields handed to it are not
            // assigned in this constructor, so their values at that point are whatever OpenBtrieve
            // left there.
            OpenBtrieve();
            // Cuts the path at its last backslash, for example a DataPath of C:\kasse\data gives
            // C:\kasse; a path without a backslash gives -1 from LastIndexOf and Substring then
            // throws ArgumentOutOfRangeException.
            sWorkingDirectory = DataPath.Substring(0, DataPath.LastIndexOf(@"\"));
            // An empty or null external path yields an empty working directory instead of an
            // exception; a non-empty one without a backslash still throws.
            sWorkingDirectoryEX = string.IsNullOrEmpty(DataPathEX) ? string.Empty : DataPathEX.Substring(0, DataPathEX.LastIndexOf(@"\"));

            // Receives the external flags, the working directory and the record handles, so it
            // must come after OpenBtrieve and after sWorkingDirectory is set.
            kalock = new clsKalock(workstationNr, sPRSTART, sWorkingDirectory, externalAr, externalBd, externalCd, externalGa, externalGs, externalKb, externalKi, externalLi, externalZi, externalFap, _recKalock, _recKalockEX, _recKafa, _recKafaP);
            // Gives the monthly evaluations a non-null default PrinterSettings.
            printsetMonatsauswertungen = new PrinterSettings();
        }

        /// <summary>
        /// Volatile because the form is assigned on the splash thread and polled from the calling
        /// thread in SplashScreenClose; without it the polling loop might not see the assignment.
        /// </summary>
        private volatile formSplashScreen splash = null;
        private formSplashScreen2 splash2 = null;

        /// <summary>
        /// Stores position and size before the thread starts, because the thread reads these fields
        /// when it creates the form.
        /// </summary>
        public void SplashScreenShow(System.Drawing.Point location, System.Drawing.Size size)
        {
            splashLocation = location;
            splashSize = size;
            StartSplashThread();
        }

        private Thread splashthread;
        private System.Drawing.Point splashLocation;
        private System.Drawing.Size splashSize;
        private Thread splashthread2;
        private System.Drawing.Point splash2location;

        /// <summary>
        /// Each call creates a new thread and overwrites splashthread, so only the latest thread is
        /// waited for by SplashScreenClose.
        /// </summary>
        void StartSplashThread()
        {
            // A background thread does not keep the process alive if the splash is never closed.
            splashthread = new Thread(new System.Threading.ThreadStart(SplashScreenShow));
            // Mark the thread as a background thread.
            splashthread.IsBackground = true;   
            // Start the thread.
            splashthread.Start();
        }

        /// <summary>
        /// Runs on the splash thread; if a form already exists, the thread does nothing and ends.
        /// </summary>
        private void SplashScreenShow()
        {
                if (splash == null)
                {
                    splash = new formSplashScreen(splashLocation, splashSize);
                    splash.ShowSplashScreen();
                }
        }

        /// <summary>
        /// Safe to call when no splash was started: with no thread and a null form nothing happens.
        /// </summary>
        public void SplashScreenClose()
        {
                // Waits while a started splash thread has not yet assigned its form.
                Thread pending = splashthread;
                // Polls every 10 ms until the form is assigned or the thread has ended; without
                // this wait a close right after the start would see null, skip the close and leave
                // the form open.
                while (splash == null && pending != null && pending.IsAlive)
                    Thread.Sleep(10);
                // If the thread ended without creating a form, the wait above ends and this block
                // is skipped.
                if (splash != null)
                {
                    splash.CloseSplashScreen();
                    // Reset before the join so SplashIsNull reports true and a later show creates
                    // a new form.
                    splash = null;
                    // Blocks until the splash thread has finished after the close request.
                    splashthread.Join();
                }
        }

        /// <summary>
        /// True before any splash is shown, after a close, and while a started thread has not yet
        /// created its form.
        /// </summary>
        public bool SplashIsNull { get { return splash == null; } }     

    }
}

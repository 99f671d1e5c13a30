/*
 * Reads database and site settings from PARAM.INI in a working directory and exposes the resulting
 * connection strings, data paths, branch-management values and other settings through read-only
 * properties. Both constructors store the working directory first and then call Initialize.
 * Initialize resets the error state, sets the mode, creates the log, calls CreateColumnArrays,
 * runs ReadParam and finally derives the lock-file path. ReadParam picks one of three setups:
 * normal, offline when Modus is 2, or offline settings loaded alongside the normal ones. It can
 * also enable an external database for individual areas. It reports failures by logging and
 * returning false, and Initialize turns that into ErrorNumber -1.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.IO;
using System.Threading;
using KAFASTSQL;
using Pervasive.Data.SqlClient;
using readParam;
using kalog;
using kahelp;

namespace DorraVo
{
    public partial class clsSqlHandler
    {
        #region Variablendeklaration

        /// <summary>
        /// Four connection fields. Of these, _conExec and _conEX are handed out through the con and
        /// conEX properties; _con and _conOFF have no public accessor.
        /// </summary>
        private PsqlConnection _con;
        private PsqlConnection _conOFF;
        private PsqlConnection _conEX;
        private PsqlConnection _conExec;

        /// <summary>
        /// Created at the end of Initialize without a connection or command text, even when reading
        /// PARAM.INI failed.
        /// </summary>
        private PsqlCommand cmd;
        private PsqlDataReader _dr;
        private string sSQL;
        private string sParam;
        private clsReadParam param;
        /// <summary>
        /// Full path of CheckDB.bew, built in Initialize after a successful ReadParam: inside
        /// PRSTART when that is set, otherwise inside the working directory. It stays null when
        /// ReadParam returns false.
        /// </summary>
        private string sLockfile;
        private string sServer;
        private string sServerOFF;
        private string sDatabase;
        private string sDatabaseOFF;
        private string sDatabaseEX;
        private string sDataPath;
        private string sDataPathOFF;
        private string sDataPathEX;
        private string sDataPathExec;
        private string sConnectionString;
        private string sConnectionStringOFF;
        private string sConnectionStringEX;
        /// <summary>
        /// Read from PARAM.INI only when not offline. In Modus 2 it therefore stays null, and the
        /// lock file falls back to the working directory even if PRSTART is configured.
        /// </summary>
        private string sPRSTART;
        /// <summary>
        /// Mode passed to the constructor; the value 2 switches bOffline on in Initialize, and any
        /// other value leaves it false.
        /// </summary>
        private int iModusKonstruktor;
        private int iModusOpenDB;
        private string sWSNR;
        private bool bOffline;
        /// <summary>
        /// Starts as true when a fixed local directory exists. ReadParam clears it again when
        /// PARAM.INI has no offline connection string, so the directory alone never loads offline
        /// settings.
        /// </summary>
        private bool bKasseoff;
        /// <summary>
        /// Set only by ReadParam, when not offline, an external connection string is present and at
        /// least one area switch is true. The per-area flags below are reset to false in Initialize
        /// before PARAM.INI is read.
        /// </summary>
        private bool bDB_extern;
        private bool bDB_extern_AR;
        private bool bDB_extern_BD;
        private bool bDB_extern_CD;
        private bool bDB_extern_GA;
        private bool bDB_extern_GS;
        private bool bDB_extern_KB;
        private bool bDB_extern_KI;
        private bool bDB_extern_LI;
        private bool bDB_extern_ZI;
        private bool bDB_extern_FAP;

        private string sWorkingDirectory;

        // Artikelstamm (KAFASQL)
        private int iArtRetVal;

        // Gästekartei (KAFASQL)
        private string sGaestekarteiRetVal;

        // Formulare
        private KAFAEAGSQL.formKAFAEAGSQL frmKafaEAg;
        private KAFAEAPSQL.formKAFAEAPSQL frmKafaEAp;
        private KAFANRSQL.formKAFANRSQL frmKafaNr;
        private KAFAUPSQL.formKAFAUPSQL frmKafaUp;
        private KAFASTSQL.formKAFASTSQL frmKafaSt;
        private KAFAWAESQL.formKAFAWAESQL frmKafaWae;
        private KAARSQL.formKAARSQL frmKaar;
        private KABDSQL.formKABDSQL frmKabd;
        private KABESQL.formKABESQL frmKabe;
        private KACDSQL.formKACDSQL frmKacd;
        private KACGSQL.formKACGSQL frmKacg;
        private KAGASQL.formKAGASQL frmKaga;
        private KAKASQL.formKAKASQL frmKaka;
        private KAKISQL.formKAKISQL frmKaki;
        private KALASQL.formKALASQL frmKala;
        private KALISQL.formKALISQL frmKali;
        private KATGSQL.formKATGSQL frmKatg;
        private KAWGSQL.formKAWGSQL frmKawg;
        private KAWHSQL.formKAWHSQL frmKawh;
        private KAZASQL.formKAZASQL frmKaza;
        private ZENLAVIO.formZENLAVIO frmKapr;
        private KAPRARSQL.formKAPRARSQL frmKaprAr;
        private KAPRWGSQL.formKAPRWGSQL frmKaprWg;
        private KAPRSTSQL.formKAPRSTSQL frmKaprSt;
        private KAPRTGSQL.formKAPRTGSQL frmKaprTg;
        private KAPRZASQL.formKAPRZASQL frmKaprZa;
        private KAPRZESQL.formKAPRZESQL frmKaprZe;
        private KAPRBASQL.formKAPRBASQL frmKaprBa;
        private KAPRTASQL.formKAPRTASQL frmKaprTa;
        private TELDANIA.formTELDANIA frmKawe;
        private KAWEBASQL.formKAWEBASQL frmKaweBa;
        private KAWEBVSQL.formKAWEBVSQL frmKaweBv;
        private KAWEIVSQL.formKAWEIVSQL frmKaweIv;
        private Tischplan.formTischplan frmTischplan;
        private KAGSSQL.formKAGSSQL frmKags;
        private KAKBSQL.formKAKBSQL frmKakb;

        // Logfile-Handling
        private clsKalog log;

        // Hilfe-Modul
        public clsKahelp help;

        // Fehlerbehandlung
        private int _errorNumber;
        /// <summary>
        /// splashthread is the thread the splash form runs on, and splash is the form it creates.
        /// StopSplashScreen depends on both: it waits for splash to be assigned while the thread is
        /// alive.
        /// </summary>
        private Thread splashthread;
        private formSplashScreen splash;
        /// <summary>
        /// Set to an empty string by Initialize and passed to the splash form when it is created.
        /// </summary>
        private string sStatusText;

        // Anpassung aller Tabellen eines SQL-Schemas
        private string sTable;
        private string sDictionaryTable;
        private string sDictionaryIndex;
        private bool bMBoxAnpassungTabSchema;
        private System.IO.StreamWriter sw;
        private List<string> sListDatatypesWithDefault;
        private DataTable dtTables;
        private DataTable dtTablesEX;
        private DataTable dtColumns;
        private DataTable dtColumnsEX;
        private List<string> sTableList;
        private List<string> sTableListEX;
        private string sColumnDefault;
        private string sNullable;
        private string sFiller;
        private string sSQL1;
        private string sSQL2;
        private string sFieldNameExist;
        private bool bModify;

        // Korrekturen
        private bool bKaprKorr;
        private bool bCheckDB1501;

        // Kapr-Filter
        private bool bKabdShutDown;
        private bool bKaprKey3;
        private bool bFormulareRotInversDruck;
        private bool bKafasqlAuswFrueherDatum;
        private bool bFaModulWawi;
        private bool bArxrabattgruppe;
        private bool bArEanPruefziffer;
        private bool bPasswArtikelEK;
        private bool bArEan6_20;
        private bool bKabdStartModus;
        private bool bPreisProGramm;
        private bool bKaarRzzu;
        private bool bKazaSummeCash;
        private bool bKarpSort;
        private bool bKazeZeuhrz;
        private bool bKabd_pgm_artikelstamm;
        private bool bKaprFilter;
        /// <summary>
        /// Static, so one value is shared by every clsSqlHandler instance rather than held per
        /// object.
        /// </summary>
        public static bool bCreateIndexKapr;

        private string sFilVerwPfadZentrale_Server;
        private string sFilVerwPfadZentrale_Client;
        private string sFilVerwClients;
        private string sFilVerwPfadFiliale_Server;
        private string sFilVerwPfadFiliale_Client;
        private string sFilVerwServerIP;
        private int iFilVerwPortZentrale;
        private int iFilVerwPortFiliale;

        // RKSV
        private string sRKSV_URL;
        private string sRKSV_CashboxID;

        /// <summary>
        /// Held only through the FormHauptmaske property, which both reads and writes it.
        /// </summary>
        private Form formParent;

        private bool bWSistKassenplatz;

        // Fidelio-Schnittstelle
        private string sFidelioBedAbgerechnet;
        private string sFidelioDatumVon;
        private string sFidelioDatumBis;

        private int iBedAbrAufrufAus;

        // Funktionstasten
        private bool bTA_TransProg;

        private string sDatenexportDatumVon;
        private string sDatenexportDatumBis;
        private bool bDatenexport;

        private bool bRKSV_Ausgabe;

        // Tagesabschluss-Rückgabe (Eye4Pass)
        private TA_Rueck _TagesabschlussRueckgabe;

        private formMonatsAuswertungen frmMonatsAuswertungen;

        private int iPasswortEbeneAktiv;

        // Tischplan
        private enumTelvevexReturnValue telvevexReturnValue;
        private string sTelvevexRaumNr;
        private string sTelvevexTischNr;
        private string sTelvevexTischname;
        private string sTelvevexOrdercardID;
        private bool bTelvevexSchlossOUT;
        #endregion Variablendeklaration


        #region Arrays der Overlayintermec-Aufrufe
        
        /// <summary>
        /// Declared without initializers, so each array is null until it is assigned.
        /// </summary>
        private string[,] sArrayKalock;
        private string[,] sArrayKafa;
        private string[,] sArrayKafaX;
        private string[,] sArrayKafaLw;
        private string[,] sArrayKafaNr;
        private string[,] sArrayKafaE;
        private string[,] sArrayKafaUp;
        private string[,] sArrayKafaSt;
        private string[,] sArrayKafaWae;
        private string[,] sArrayKafaP;
        private string[,] sArrayKafaPx;
        private string[,] sArrayKafaPpr;
        private string[,] sArrayKafaPbs;
        private string[,] sArrayKafaPcom;
        private string[,] sArrayKaar;
        private string[,] sArrayKaarX;
        private string[,] sArrayKaarPr;
        private string[,] sArrayKaarLa;
        private string[,] sArrayKaarGr;
        private string[,] sArrayKaarRz;
        private string[,] sArrayKaarRzzu;
        private string[,] sArrayKaarSc;
        private string[,] sArrayKaarScar;
        private string[,] sArrayKaarSczu;
        private string[,] sArrayKaarPrBz;
        private string[,] sArrayKaarSg;
        private string[,] sArrayKaarBx;
        private string[,] sArrayKawg;
        private string[,] sArrayKawgX;
        private string[,] sArrayKawh;
        private string[,] sArrayKabd;
        private string[,] sArrayKabdti;
        private string[,] sArrayKabdra;
        private string[,] sArrayKabdBx;
        private string[,] sArrayKabe;
        private string[,] sArrayKacg;
        private string[,] sArrayKacd;
        private string[,] sArrayKacdar;
        private string[,] sArrayKaga;
        private string[,] sArrayKagamo;
        private string[,] sArrayKagara;
        private string[,] sArrayKagamotive;
        private string[,] sArrayKagaorte;
        private string[,] sArrayKagatitel;
        private string[,] sArrayKagaanreden;
        private string[,] sArrayKagastaaten;
        private string[,] sArrayKagabem;
        private string[,] sArrayKagabm;
        private string[,] sArrayKaki;
        private string[,] sArrayKala;
        private string[,] sArrayKali;
        private string[,] sArrayKatg;
        private string[,] sArrayKatgti;
        private string[,] sArrayKati;
        private string[,] sArrayKatix;
        private string[,] sArrayKaza;
        private string[,] sArrayKazati;
        private string[,] sArrayKazt;
        private string[,] sArrayKatpsqltipl;
        private string[,] sArrayKatpsqlraum;
        private string[,] sArrayKatpsqllabel;
        private string[,] sArrayKatpsqlbitm;
        private string[,] sArrayKatpsqltizu;
        private string[,] sArrayKatpsqlzizu;
        private string[,] sArrayKazi;
        private string[,] sArrayKares;
        private string[,] sArrayKaressqlsettings;
        private string[,] sArrayKaressqlgainfo;
        private string[,] sArrayBondisplay;
        private string[,] sArrayBonDisplayEinst;
        private string[,] sArrayKaka;
        private string[,] sArrayKakaek;
        private string[,] sArrayKakaku;
        private string[,] sArrayKakafarben;
        private string[,] sArrayKakabs;
        private string[,] sArrayKalk;
        private string[,] sArrayKapr;
        private string[,] sArrayKaprbo;
        private string[,] sArrayKaprbox;
        private string[,] sArrayKaprzl;
        private string[,] sArrayKaprzlqu;
        private string[,] sArrayKarp;
        private string[,] sArrayKarpx;
        private string[,] sArrayKarz;
        private string[,] sArrayKarzx;
        private string[,] sArrayKawz;
        private string[,] sArrayKawp;
        private string[,] sArrayKaketi;
        private string[,] sArrayFilter;
        private string[,] sArrayFilterDetails;
        private string[,] sArrayFilterArtikel;
        private string[,] sArrayKaze;
        private string[,] sArrayKaprFilter;
        private string[,] sArrayKaweivFilter;
        private string[,] sArrayKaCctj;
        private string[,] sArrayKags;
        private string[,] sArrayKakb;
        private string[,] sArrayKakbX;
        private string[,] sArrayKakbBu;
        private string[,] sArrayKakbKo;
        private string[,] sArrayKaarMm;
        private string[,] sArrayKaarMmzu;

        #endregion Arrays der Overlayintermec-Aufrufe
        
        #region Rückgabewerte

        /// <summary>
        /// Initialize sets this to 0 first and to -1 when ReadParam returns false. Callers can
        /// check it right after construction to learn whether the configuration was usable.
        /// </summary>
        public int ErrorNumber
        {
            get { return _errorNumber; }
        }

        public Form FormHauptmaske
        {
            get { return formParent; }
            set { formParent = value; }
        }

        /// <summary>
        /// Returns _conExec, not _con; callers using con get whichever connection has been stored
        /// in that field.
        /// </summary>
        public PsqlConnection con
        {
            get { return _conExec; }
        }

        public PsqlConnection conEX
        {
            get { return _conEX; }
        }

        public string ConnectionString
        {
            get { return sConnectionString; }
        }

        /// <summary>
        /// Null unless ReadParam ran in non-offline mode and found both an external connection
        /// string and at least one enabled area.
        /// </summary>
        public string ConnectionStringEX
        {
            get { return sConnectionStringEX; }
        }

        /// <summary>
        /// Filled only when Modus 2 or the offline directory is active and PARAM.INI supplies a
        /// non-empty offline connection string; otherwise null.
        /// </summary>
        public string ConnectionStringOFF
        {
            get { return sConnectionStringOFF; }
        }

        /// <summary>
        /// Holds the server or client data path from PARAM.INI, chosen by whether the machine is
        /// marked as the server.
        /// </summary>
        public string DataPath
        {
            get { return sDataPath; }
        }

        public string DataPathEX
        {
            get { return sDataPathEX; }
        }

        /// <summary>
        /// Rückgabewert für den Hilfe-Pfad
        /// </summary>
        public clsKahelp _help
        {
            get { return help; }
        }

        /// <summary>
        /// Rückgabewert für Kafasql.start(int iModi)
        /// </summary>
        public int ArtikelReturnValue
        {
            get { return iArtRetVal; }
        }

        /// <summary>
        /// Rückgabewert für Gästekartei
        /// </summary>
        public string GaestekarteiReturnValue
        {
            get { return sGaestekarteiRetVal; }
        }

        /// <summary>
        /// The branch-management values behind these properties are copied at the very end of
        /// ReadParam, after all directory checks. Any earlier failure leaves the strings null and
        /// the ports 0.
        /// </summary>
        public string FilVerwPfadZentrale_Server
        {
            get { return sFilVerwPfadZentrale_Server; }
        }

        public string FilVerwPfadZentrale_Client
        {
            get { return sFilVerwPfadZentrale_Client; }
        }

        public string FilVerwClients
        {
            get { return sFilVerwClients; }
        }

        public int FilVerwPortZentrale
        {
            get { return iFilVerwPortZentrale; }
        }

        public string FilVerwPfadFiliale_Server
        {
            get { return sFilVerwPfadFiliale_Server; }
        }

        public string FilVerwPfadFiliale_Client
        {
            get { return sFilVerwPfadFiliale_Client; }
        }

        public string FilVerwServerIP
        {
            get { return sFilVerwServerIP; }
        }

        public int FilVerwPortFiliale
        {
            get { return iFilVerwPortFiliale; }
        }

        /// <summary>
        /// Rückgabewert für Fidelio Bed-Abgerechnet
        /// </summary>
        public string FidelioBedAbgerechnet
        {
            get { return sFidelioBedAbgerechnet; }
        }
        
        /// <summary>
        /// Rückgabewert für Fidelio DatumVon
        /// </summary>
        public string FidelioDatumVon
        {
            get { return sFidelioDatumVon; }
        }

        /// <summary>
        /// Rückgabewert für Fidelio DatumBis
        /// </summary>
        public string FidelioDatumBis
        {
            get { return sFidelioDatumBis; }
        }

        /// <summary>
        /// Rückgabewert Datenexport Datum von
        /// </summary>
        public string DatenexportDatumVon
        {
            get { return sDatenexportDatumVon; }
        }

        /// <summary>
        /// Rückgabewert Datenexport Datum bis
        /// </summary>
        public string DatenexportDatumBis
        {
            get { return sDatenexportDatumBis; }
        }

        /// <summary>
        /// Rückgabewert für Datenexport noch nicht exportiert?
        /// </summary>
        public bool Datenexport
        {
            get { return bDatenexport; }
        }

        /// <summary>
        /// Rückgabewert für Rechnung RKSV
        /// </summary>
        public bool RKSV_Ausgabe
        {
            get { return bRKSV_Ausgabe; }
        }

        /// <summary>
        /// Rückgabewert für Tagesabschluss Eye4Pass-Export
        /// </summary>
        public TA_Rueck TagesabschlussRueckgabe
        {
            get { return _TagesabschlussRueckgabe; }
        }

        /// <summary>
        /// Read and write, unlike most properties here, so callers can change the active password
        /// level after construction.
        /// </summary>
        public int PasswortEbeneAktiv
        {
            get { return iPasswortEbeneAktiv; }
            set { iPasswortEbeneAktiv = value; }
        }

        // Tischplan
        public Tischplan.formTischplan TelvevexForm
        {
            get { return frmTischplan; }
        }
        /// <summary>
        /// Rückgabewert für den Rückgabezustand des Tischplans
        /// </summary>
        public enumTelvevexReturnValue TelvevexReturnValue
        {
            get { return telvevexReturnValue; }
        }

        /// <summary>
        /// Raumnummer nach Eingabe im Tischplan
        /// </summary>
        public string TelvevexRaumNr
        {
            get { return sTelvevexRaumNr; }
        }

        /// <summary>
        /// Tischnummer nach Eingabe im Tischplan
        /// </summary>
        public string TelvevexTischNr
        {
            get { return sTelvevexTischNr; }
        }

        /// <summary>
        /// Tischname nach Eingabe im Tischplan
        /// </summary>
        public string TelvevexTischName
        {
            get { return sTelvevexTischname; }
        }

        /// <summary>
        /// OrdercardID nach Eingabe im Tischplan
        /// </summary>
        public string TelvevexOrdercardID
        {
            get { return sTelvevexOrdercardID; }
        }

        #endregion Rückgabewerte

        #region Konstruktoren

        /// <summary>
        /// Uses the process's current directory at the moment of construction, so PARAM.INI and the
        /// log are looked up there.
        /// </summary>
        public clsSqlHandler(string WSNR, int Modus)
        {
            sWorkingDirectory = Directory.GetCurrentDirectory();
            Initialize(WSNR, Modus);
        }

        /// <summary>
        /// The working directory must be stored before Initialize runs, because the log and the
        /// PARAM.INI path are both built from it.
        /// </summary>
        public clsSqlHandler(string WSNR, int Modus, string WorkingDirectory)
        {
            sWorkingDirectory = WorkingDirectory;
            Initialize(WSNR, Modus);
        }

        #endregion Konstruktoren

        #region Subroutinen

        /// <summary>
        /// The order matters. The log is created before ReadParam because every failure path there
        /// writes to it, and sWorkingDirectory is already set by the constructor. Example: Modus 2
        /// sets bOffline, ReadParam skips PRSTART, and the lock file ends up as the working
        /// directory plus \CheckDB.bew.
        /// </summary>
        private void Initialize(string WSNR, int Modus)
        {
            _errorNumber = 0;
            sStatusText = string.Empty;

            bDB_extern_AR = false;
            bDB_extern_BD = false;
            bDB_extern_CD = false;
            bDB_extern_GA = false;
            bDB_extern_GS = false;
            bDB_extern_KB = false;
            bDB_extern_KI = false;
            bDB_extern_LI = false;
            bDB_extern_ZI = false;
            bDB_extern_FAP = false;

            // Offline mode is decided once here from Modus; ReadParam reads bOffline but never
            // changes it.
            bOffline = false;
            sWSNR = WSNR;
            iModusKonstruktor = Modus;
            if (Modus == 2)
            {
                bOffline = true;
            }
            // Only a starting value. ReadParam may reset it to false when no offline connection
            // string is configured.
            bKasseoff = Directory.Exists(@"C:\kasseoff");

            BtLib.Record logRecord = null;
            log = new clsKalog(sWSNR, sWorkingDirectory, logRecord);

            // Array für alle Spalten, die ein Default haben
            CreateColumnArrays();

            // Built by plain concatenation with a backslash, so a working directory like D:\kasse
            // gives D:\kasse\PARAM.INI. A trailing separator in the directory would produce a
            // doubled backslash.
            sParam = sWorkingDirectory + @"\PARAM.INI";
            if (ReadParam())
            {
                // The file name is appended to PRSTART directly. A value of X:\start\ gives
                // X:\start\CheckDB.bew, so the configured value has to end with a path separator.
                if (string.IsNullOrEmpty(sPRSTART))
                    sLockfile = sWorkingDirectory + @"\CheckDB.bew";
                else
                    sLockfile = sPRSTART + @"CheckDB.bew";
            }
            else
            {
                // ReadParam may already have set -1 itself; here it is set for every false return.
                // sLockfile is left unset in this case.
                _errorNumber = -1;
            }

            // Runs whether ReadParam succeeded or not, so cmd is never null after construction.
            cmd = new PsqlCommand();
        }

        /// <summary>
        /// Creates the splash form with the current status text and keeps it on top. It assigns the
        /// splash field that StopSplashScreen waits for before closing the form.
        /// </summary>
        private void ShowSplashScreen()
        {
            splash = new formSplashScreen(sStatusText);
            splash.TopMost = true;
            splash.ShowSplashScreen();
        }

        /// <summary>
        /// Closes the form, clears the field and joins the thread, so the caller continues only
        /// once the splash thread has finished. Exceptions are swallowed, so a call without a
        /// started splash thread returns without any effect.
        /// </summary>
        private void StopSplashScreen()
        {
            try
            {
                // The splash thread may not have created the form yet; wait for it, or it stays open.
                while (splash == null && splashthread.IsAlive)
                    Thread.Sleep(10);
                splash.CloseSplashScreen();
                splash = null;
                splashthread.Join();
            }
            catch
            {
            }
        }

        #endregion Subroutinen

        /// <summary>
        /// Parameter aus PARAM.INI lesen
        /// </summary>
        private bool ReadParam()
        {
            // Returns true only when PARAM.INI was read and every directory required for the
            // chosen mode exists. Each false return writes a log entry first, and the exception
            // handler covers anything thrown while reading or checking paths.
            try
            {
                param = new clsReadParam(sParam);

                // Datei nicht vorhanden
                if (param.ErrorNumber == -1)
                {
                    log.Logfiles_write((kalog.clsKalog.enumTabellen.Start), @"Datei nicht vorhanden: " + sParam, clsKalog.enumLogModus.Both);
                    return false;
                }

                // Fehler beim Lesen der Datei (Exception)
                if (param.ErrorNumber == -2)
                {
                    log.Logfiles_write((kalog.clsKalog.enumTabellen.Start), @"Fehler beim Auslesen der Datei " + sParam, clsKalog.enumLogModus.Both);
                    return false;
                }

                // Copied before any mode or directory check, so these fields are filled even when
                // a later step returns false.
                sServer = param.ServerName;
                sDatabase = param.DatabaseName;

                // The same PARAM.INI can serve both roles: a machine flagged as the server uses
                // the server-side path, and every other machine uses the client path.
                if (param.MachineIsServer)
                    sDataPath = param.DataPath_Server; 
                else
                    sDataPath = param.DataPath_Client; 

                sConnectionString = param.ConnectionString;

                // Clearing bKasseoff here means the following block runs for the offline directory
                // only when an offline connection string actually exists.
                if (string.IsNullOrEmpty(param.ConnectionStringOFF)) bKasseoff = false;
                if (bOffline || bKasseoff)
                {
                    // Abfrage, ob die effektive Connection-String gefüllt ist
                    if (bOffline && string.IsNullOrEmpty(param.ConnectionStringOFF))
                    {
                        log.Logfiles_write((kalog.clsKalog.enumTabellen.Start), "In der Datei '" + sParam + "' wurde keine Offline-Datenbank angegeben!", clsKalog.enumLogModus.Both);
                        _errorNumber = -1;
                        return false;
                    }

                    // In offline-directory mode without Modus 2 these offline values are loaded in
                    // addition to the normal server, database and path, not instead of them.
                    sServerOFF = param.ServerNameOFF;
                    sDatabaseOFF = param.DatabaseNameOFF;
                    sDataPathOFF = param.DataPathOFF;
                    sConnectionStringOFF = param.ConnectionStringOFF;
                }

                // Offline mode never configures the external database, so bDB_extern and the area
                // flags stay false there.
                if (!bOffline)
                {
                    // The GS switch is not part of this condition, so GS alone does not enable the
                    // external database. Its value is still copied once any other listed area is
                    // enabled.
                    if (!string.IsNullOrEmpty(param.ConnectionStringEX) && (param.ExternAR || param.ExternBD || param.ExternCD || param.ExternGA ||
                                                                            param.ExternKB || param.ExternKI || param.ExternLI || param.ExternZI || param.ExternFAP))
                    {
                        bDB_extern = true;
                        bDB_extern_AR = param.ExternAR;
                        bDB_extern_BD = param.ExternBD;
                        bDB_extern_CD = param.ExternCD;
                        bDB_extern_GA = param.ExternGA;
                        bDB_extern_GS = param.ExternGS;
                        bDB_extern_KB = param.ExternKB;
                        bDB_extern_KI = param.ExternKI;
                        bDB_extern_LI = param.ExternLI;
                        bDB_extern_ZI = param.ExternZI;
                        bDB_extern_FAP = param.ExternFAP;
                        sDatabaseEX = param.DatabaseNameEX;
                        // Same server/client choice as for the main data path, applied to the
                        // external database path.
                        if (param.MachineIsServer)
                            sDataPathEX = param.DataPathEX_Server; 
                        else
                            sDataPathEX = param.DataPathEX_Client; 
                        sConnectionStringEX = param.ConnectionStringEX;
                    }
                }

                #region Verzeichnisse prüfen

                if (!bOffline)
                {
                    // PRSTART is optional. An empty value skips the check, while a non-empty value
                    // that does not exist as a directory aborts with false.
                    sPRSTART = param.PRSTART;
                    if (!string.IsNullOrEmpty(sPRSTART))
                    {
                        DirectoryInfo diPRSTART = new DirectoryInfo(sPRSTART);
                        if (!diPRSTART.Exists)
                        {
                            log.Logfiles_write((kalog.clsKalog.enumTabellen.Start), @"PRSTART: Der Pfad " + sPRSTART + " ist nicht erreichbar!", clsKalog.enumLogModus.Both);
                            return false;
                        }
                    }
                }

                // Modus 2 checks only the offline data path. Otherwise the main path is checked,
                // and the external path too when bDB_extern is set, even if offline settings were
                // loaded through the offline directory.
                if (bOffline)
                {
                    // Verzeichnis existiert?
                    DirectoryInfo diOFF = new DirectoryInfo(sDataPathOFF);
                    if (!diOFF.Exists)
                    {
                        log.Logfiles_write((kalog.clsKalog.enumTabellen.Start), @"SQLDATENBANKOFF: Der Pfad " + sDataPathOFF + " existiert nicht!", clsKalog.enumLogModus.Both);
                        return false;
                    }
                }
                else
                {
                    // Verzeichnis existiert?
                    DirectoryInfo diDB = new DirectoryInfo(sDataPath);
                    if (!diDB.Exists)
                    {
                        // A leading backslash is taken as a network path and logged as not
                        // reachable instead of not existing; both cases return false.
                        if (sDataPath.StartsWith(@"\"))
                            log.Logfiles_write((kalog.clsKalog.enumTabellen.Start), @"SQLDATENBANK: Der Neztwerkpfad " + sDataPath + " ist nicht erreichbar!", clsKalog.enumLogModus.Both);
                        else
                            log.Logfiles_write((kalog.clsKalog.enumTabellen.Start), @"SQLDATENBANK: Der Pfad " + sDataPath + " existiert nicht!", clsKalog.enumLogModus.Both);

                        return false;
                    }
                    if (bDB_extern)
                    {
                        // Verzeichnis existiert?
                        diDB = new DirectoryInfo(sDataPathEX);
                        if (!diDB.Exists)
                        {
                            if (sDataPathEX.StartsWith(@"\"))
                                log.Logfiles_write((kalog.clsKalog.enumTabellen.Start), @"SQLDATENBANKAR: Der Neztwerkpfad " + sDataPathEX + " ist nicht erreichbar!", clsKalog.enumLogModus.Both);
                            else
                                log.Logfiles_write((kalog.clsKalog.enumTabellen.Start), @"SQLDATENBANKAR: Der Pfad " + sDataPathEX + " existiert nicht!", clsKalog.enumLogModus.Both);

                            return false;
                        }
                    }
                }

                #endregion Verzeichnisse prüfen

                // Reached only after every directory check has passed, so these values are present
                // only in a fully successful read.
                sFilVerwPfadZentrale_Server = param.FilVerwPfadZentrale_Server;
                sFilVerwPfadZentrale_Client = param.FilVerwPfadZentrale_Client;
                sFilVerwClients = param.FilVerwClients;
                sFilVerwPfadFiliale_Server = param.FilVerwPfadFiliale_Server;
                sFilVerwPfadFiliale_Client = param.FilVerwPfadFiliale_Client;
                sFilVerwServerIP = param.FilVerwServerIP;
                iFilVerwPortZentrale = param.FilVerwPortZentrale;
                iFilVerwPortFiliale = param.FilVerwPortFiliale;

                sRKSV_URL = param.RKSV_URL;
                sRKSV_CashboxID = param.RKSV_CashboxID;
            }
            catch (Exception ex)
            {
                // Only the exception message is logged. Initialize then sets ErrorNumber to -1
                // just as it does for the other false returns.
                log.Logfiles_write((kalog.clsKalog.enumTabellen.Start), ex.Message, clsKalog.enumLogModus.Both);
                return false;
            }

            return true;
        }

    }
}

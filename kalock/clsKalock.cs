/*
 * Keeps record locks shared between workstations as rows in a lock table. Each row holds a key
 * made of a table prefix and a padded index, plus the owning workstation's number, name and host
 * name. Try_insert_lock first runs Check_lock_exists, which sorts any existing row into free, own,
 * held by a live workstation, or stale, and then inserts a new row, removing own or stale rows
 * first. Tabelle_einstellen must run before any key is built, because it sets the prefix, pad
 * width, pad character, label, log table and whether the main or the external lock record is used.
 * Check_lock_exists leaves its verdict and the owner's data in fields that the insert and cleanup
 * steps read afterwards. BtLib and system exceptions around the record calls are caught and shown
 * through clsKalog rather than passed to the caller.
 */
using System;
using System.Windows.Forms;
using BtLib;
using kalog;

namespace kalock
{
    public class clsKalock
    {
        
        /// <summary>
        /// Lock record that the reads, inserts and deletes go through. Tabelle_einstellen points it
        /// at _recKalock or _recKalockEX, depending on the table and its external-database flag, so
        /// it must be set again before each operation.
        /// </summary>
        private Record _recKalockExec;
        /// <summary>
        /// Lock table for tables kept locally; also the choice for every table whose external flag
        /// is false or that has no flag at all.
        /// </summary>
        private Record _recKalock;
        /// <summary>
        /// Lock table used when the external flag that Tabelle_einstellen checks for the table is
        /// true.
        /// </summary>
        private Record _recKalockEX;
        /// <summary>
        /// Workstation settings record. Insert_lock looks up this workstation's number here to get
        /// the name it writes into each new lock row.
        /// </summary>
        private Record _recKafaP;

        /// <summary>
        /// Status of the latest record call; 0 means success. Check_lock_exists reads any other
        /// value from its lookup as "no lock row".
        /// </summary>
        short retval;
        /// <summary>
        /// Filler column names of the two lock tables, found in the constructor. Each stays null
        /// when its table has neither filler nor filler1.
        /// </summary>
        string sFillerKalock;
        string sFillerKalockEX;
        /// <summary>
        /// Filler name that belongs to _recKalockExec. Tabelle_einstellen always sets it together
        /// with the record, so the two describe the same table.
        /// </summary>
        string sFillerKalockExec;
        /// <summary>
        /// Key prefix of the current table, for example AR for Artikel. sTabBezeichnung is the
        /// readable label used in messages.
        /// </summary>
        string sTabelle;
        string sTabBezeichnung;
        /// <summary>
        /// Width the lock index is left-padded to with chLockKeyFiller. At 0 the index is used
        /// exactly as given. PadLeft never shortens, so a longer index is kept whole: "B001" with
        /// width 3 stays "B001".
        /// </summary>
        int iLockKeyStellen;
        /// <summary>
        /// Set only for tables whose pad width is above 0. With width 0, PadLeft returns the string
        /// unchanged, so a character left over from an earlier table has no effect.
        /// </summary>
        char chLockKeyFiller;
        /// <summary>
        /// This workstation's number as passed to the constructor. It is written into new lock rows
        /// and compared with the owner number read back, which is padded to three digits. It must
        /// therefore be in that form, for example 007, for the own-lock case to be detected.
        /// </summary>
        string sMyWSNR;
        /// <summary>
        /// Owner data of the last lock row read by Check_lock_exists. iWSNR is the number
        /// Delete_locks_WSNR searches for. sWSNR is its three-digit text form, used in messages and
        /// in the start-file name.
        /// </summary>
        string sWSNR;
        int iWSNR;
        string sMyWSName;
        string sWSName;
        /// <summary>
        /// Upper-cased computer name of this machine; it is stored in each lock row this instance
        /// inserts.
        /// </summary>
        string sMyHostName;
        string sHostName;
        string sKassendatum;
        /// <summary>
        /// Folder holding the workstations' PRSTART start files. The constructor makes sure it ends
        /// with the platform's directory separator.
        /// </summary>
        string sPRSTART;
        string sWorkingDir;
        /// <summary>
        /// Result of the current insert attempt. _Try_insert_lock resets it at the start of each
        /// pass, and only an insert with status 0 sets it.
        /// </summary>
        bool bInsertOK;

        /// <summary>
        /// Flags from the constructor for each area. When a flag is true, Tabelle_einstellen stores
        /// locks for that area's tables in _recKalockEX. The Artikel, Waren, Karten and Lager
        /// tables all follow the AR flag.
        /// </summary>
        bool bDB_EX_AR;
        bool bDB_EX_BD;
        bool bDB_EX_CD;
        bool bDB_EX_GA;
        bool bDB_EX_GS;
        bool bDB_EX_KB;
        bool bDB_EX_KI;
        bool bDB_EX_LI;
        bool bDB_EX_ZI;
        bool bDB_EX_FAP;


        /// <summary>
        /// Logger that shows every message box and writes every log entry here; each call passes
        /// _LogTab to tell it which table the entry belongs to.
        /// </summary>
        clsKalog log;
        /// <summary>
        /// Answer of the last dialog. A Retry answer makes the calling loop run the lock check
        /// again.
        /// </summary>
        DialogResult result;

        // vorhandene Tabellen
        #region
        public enum enumTabellen
        {
            /// <summary>
            /// In Tabelle_einstellen, each member selects a key prefix, pad width, label, log table
            /// and lock record. Several members share one prefix; for example, Chipdetails and
            /// ChipdetailsAktualLoe both lock under CD.
            /// </summary>
            Firmenstamm,
            EinstellungenArbeitsplatz,
            BelegNummern,
            Steuertabelle,
            Waehrungen,
            Artikel,
            ArtikelRezepturen,
            ArtikelSchankzuordnung,
            ArtikelGruppen,
            ArtikelMixAndMatch,
            ArtikelPreisebenenBez,
            ArtikelKALK,
            ArtikelStornoGruende,
            Warengruppen,
            Warenhauptgruppen,
            Bediener,
            Betriebe,
            Chipgruppen,
            Chipdetails,
            ChipdetailsAktualLoe,
            Gaestekartei,
            GaestekarteiAnreden,
            GaestekarteiMotive,
            GaestekarteiOrte,
            GaestekarteiStaaten,
            GaestekarteiTitel,
            Gutscheine,
            InterneKonten,
            Karten,
            Kassabuch,
            KassabuchKonten,
            KassabuchBuchung,
            Lager,
            Lieferanten,
            Reservierung,
            Tischgruppen,
            Zahlungsarten,
            Zimmer,
            ZimmerTisch,
            AuswArbeitszeitauswertung,
            AuswTagesabschluss,
            Wareneingangsbuch,
            Lagerumbuchungen,
            KARZ,
            Tischplan,
            Tisch,
            Protokoll,

            // Schreibweisen der Aufrufer: gleicher Wert, also gleicher Sperrschlüssel wie der vorhandene Bereich
            Kaar = Artikel,
            KABDSQL = Bediener, bdsqlkurz = Bediener, kassenbedsql = Bediener,
            Chipdetail = Chipdetails, mascsql = Chipdetails,
            FA = Firmenstamm,
            GASQL = Gaestekartei, KAGASQL = Gaestekartei, kagasql = Gaestekartei, _gasql = Gaestekartei,
            location = GaestekarteiOrte,
            kakasql = Karten,
            BKAPR = Protokoll, Kapr = Protokoll, _kapr = Protokoll,
            tischplan = Tischplan, When = Tischplan, Zuordnung = Tischplan, katpsqlbitm = Tischplan,
        }
        #endregion

        /// <summary>
        /// Table of the current operation. Each public path sets it before Tabelle_einstellen reads
        /// it, and Insert_lock reuses it when it retries.
        /// </summary>
        enumTabellen _LockTab;
        /// <summary>
        /// Log table handed to each clsKalog call. Tabelle_einstellen overwrites it from _LockTab
        /// only when its LockTabIsLogTab argument is true; the overloads that take a LogTab pass
        /// false.
        /// </summary>
        clsKalog.enumTabellen _LogTab;

        // mögliche Sperrstatus
        #region
        enum enumLock
        {
            /// <summary>
            /// No row exists for the key, so the insert can go ahead at once.
            /// </summary>
            NoLock,
            /// <summary>
            /// The row belongs to another workstation that still counts as active, so nothing is
            /// inserted.
            /// </summary>
            ValidLock,
            /// <summary>
            /// The row belongs to this workstation. Try_insert_lock deletes that single row and
            /// writes it again.
            /// </summary>
            DeleteLock,
            /// <summary>
            /// The row belongs to another workstation judged stale. Try_insert_lock removes all of
            /// that workstation's rows from the selected lock table before inserting.
            /// </summary>
            DeleteLocksWSNR,
        }
        #endregion

        /// <summary>
        /// Sets what Check_lock_exists shows when it finds a lock held elsewhere: nothing, a
        /// Retry/Cancel box whose Retry repeats the check, or an OK box saying the entry cannot be
        /// deleted. The aliases carry the same values, so they act exactly like Lock or Delete.
        /// </summary>
        public enum enumShowMessage
        {
            NoMessage,
            Lock,
            Delete,

            // Schreibweisen der Aufrufer
            MessageBoxPopup = Delete,
            YES = Lock,
            Ja = Lock,
        }

        /// <summary>
        /// Verdict of the last Check_lock_exists call. _Try_insert_lock reads it right after that
        /// call to choose its branch.
        /// </summary>
        enumLock _lock;

        #region constructor
        /// <summary>
        /// Stores the workstation number, folders, host name, external flags and record objects.
        /// recKalock and recKalockEX must not be null, because their column sets are read here. The
        /// clsKalog logger is built with the same workstation number and working folder.
        /// </summary>
        public clsKalock(string WSNR, string PRSTART, string WorkingDir, bool DB_extern_AR, bool DB_extern_BD, bool DB_extern_CD, 
            bool DB_extern_GA, bool DB_extern_GS, bool DB_extern_KB, bool DB_extern_KI, bool DB_extern_LI, bool DB_extern_ZI, bool DB_extern_FAP,
            Record recKalock, Record recKalockEX, Record recKafa, Record recKafaP)
        {
            sMyWSNR = WSNR;
            // A null or empty PRSTART falls back to the working folder. Example on a Unix path:
            // /data/kasse gets a backslash appended and becomes /data/kasse/ after the replace
            // below.
            sPRSTART = String.IsNullOrEmpty(PRSTART) ? WorkingDir : PRSTART;
            if (!sPRSTART.EndsWith("\\")) sPRSTART += "\\";
            // Unter Mono sehen File.Exists/File.Delete keine Backslash-Pfade (MONO_IOMAP wirkt nur beim Öffnen).
            sPRSTART = sPRSTART.Replace('\\', System.IO.Path.DirectorySeparatorChar);
            sWorkingDir = WorkingDir;
            // Upper-cased so that the host name stored in lock rows always has one spelling.
            sMyHostName = SystemInformation.ComputerName.ToUpper();

            bDB_EX_AR = DB_extern_AR;
            bDB_EX_BD = DB_extern_BD;
            bDB_EX_CD = DB_extern_CD;
            bDB_EX_GA = DB_extern_GA;
            bDB_EX_GS = DB_extern_GS;
            bDB_EX_KB = DB_extern_KB;
            bDB_EX_KI = DB_extern_KI;
            bDB_EX_LI = DB_extern_LI;
            bDB_EX_ZI = DB_extern_ZI;
            bDB_EX_FAP = DB_extern_FAP;

            _recKalock = recKalock;
            _recKalockEX = recKalockEX;
            _recKafaP = recKafaP;

            // If a table has both columns, the second check wins and filler1 is used. If it has
            // neither, the name stays null.
            if (_recKalock.GetDataTable().Columns.Contains("filler"))
                sFillerKalock = "filler";
            if (_recKalock.GetDataTable().Columns.Contains("filler1"))
                sFillerKalock = "filler1";
            if (_recKalockEX.GetDataTable().Columns.Contains("filler"))
                sFillerKalockEX = "filler";
            if (_recKalockEX.GetDataTable().Columns.Contains("filler1"))
                sFillerKalockEX = "filler1";

            log = new clsKalog(sMyWSNR, WorkingDir, recKafa);
        }
        #endregion

        #region Tabelle_einstellen()
        /// <summary>
        /// Sets the per-table fields from _LockTab: prefix, label, pad width and character, the
        /// lock record with its filler name, and the log table when LockTabIsLogTab is true. Every
        /// public operation calls it before building a key, so these fields always belong to the
        /// current call's table. Example: Artikel with index 42 uses prefix AR and width 5, which
        /// gives the key AR00042; with bDB_EX_AR set, the row goes to the external lock table.
        /// </summary>
        void Tabelle_einstellen(bool LockTabIsLogTab)
        {
            switch (_LockTab)
            {
                case enumTabellen.Firmenstamm:
                    sTabelle = "FAFA";
                    sTabBezeichnung = "Firmenstamm";
                    // Width 0 leaves the index as given, so the key is FAFA followed directly by
                    // the caller's index.
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Firmenstamm;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.EinstellungenArbeitsplatz:
                    sTabelle = "FAP";
                    sTabBezeichnung = "Einstellungen pro Arbeitsplatz";
                    iLockKeyStellen = 3;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.EinstellungenArbeitsplatz;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Steuertabelle:
                    sTabelle = "FAST";
                    sTabBezeichnung = "Steuertabelle";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Steuertabelle;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Waehrungen:
                    sTabelle = "FAWAE";
                    sTabBezeichnung = "Währungen";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Waehrungen;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.BelegNummern:
                    sTabelle = "FANR";
                    sTabBezeichnung = "Belegnummern";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.BelegNummern;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Artikel:
                    sTabelle = "AR";
                    sTabBezeichnung = "Artikel";
                    iLockKeyStellen = 5;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Artikel;

                    // Artikel and every Artikel sub-table below pick their lock table from the AR
                    // flag.
                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.ArtikelRezepturen:
                    sTabelle = "ARRZ";
                    sTabBezeichnung = "ArtikelRezepturen";
                    iLockKeyStellen = 3;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.ArtikelRezepturen;

                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.ArtikelSchankzuordnung:
                    sTabelle = "ARSC";
                    sTabBezeichnung = "ArtikelSchankzuordnung";
                    iLockKeyStellen = 3;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.ArtikelSchankzuordnung;

                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.ArtikelGruppen:
                    sTabelle = "ARGR";
                    sTabBezeichnung = "ArtikelGruppen";
                    iLockKeyStellen = 2;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.ArtikelGruppen;

                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.ArtikelMixAndMatch:
                    sTabelle = "ARMM";
                    sTabBezeichnung = "ArtikelMixAndMatch";
                    iLockKeyStellen = 3;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.ArtikelMixAndMatch;

                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.ArtikelPreisebenenBez:
                    sTabelle = "ARPB";
                    sTabBezeichnung = "ArtikelPreisebenenBez";
                    iLockKeyStellen = 2;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.ArtikelPreisebenenBez;

                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.ArtikelKALK:
                    sTabelle = "LK"; // gleich wie Tabelle "ARTIKEL_KALK"       
                    sTabBezeichnung = "Artikel_KALK";
                    iLockKeyStellen = 5;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.ArtikelKALK;

                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.ArtikelStornoGruende:
                    sTabelle = "ARSGGESAMT";
                    sTabBezeichnung = "ArtikelStornoGruende";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.ArtikelStornoGruende;

                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Warengruppen:
                    sTabelle = "WG";
                    sTabBezeichnung = "Warengruppen";
                    iLockKeyStellen = 3;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Warengruppen;

                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Warenhauptgruppen:
                    sTabelle = "WH";
                    sTabBezeichnung = "Warenhauptgruppen";
                    iLockKeyStellen = 2;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Warenhauptgruppen;

                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Bediener:
                    sTabelle = "BD";
                    sTabBezeichnung = "Bediener";
                    // Operator keys are four digits wide: index 7 becomes BD0007. The BD flag
                    // chooses the lock table.
                    iLockKeyStellen = 4;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Bediener;

                    _recKalockExec = bDB_EX_BD ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_BD ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Betriebe:
                    sTabelle = "BE";
                    sTabBezeichnung = "Betrieb";
                    iLockKeyStellen = 3;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Betriebe;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Chipgruppen:
                    sTabelle = "CG";
                    sTabBezeichnung = "Chipgruppe";
                    // Chip groups pad to 9 digits and follow the CD flag, just like the chip
                    // details below.
                    iLockKeyStellen = 9;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Chipgruppen;

                    _recKalockExec = bDB_EX_CD ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_CD ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Chipdetails:
                // Both members share prefix CD and width 18, so a lock taken through one blocks
                // the other. Example: index 12345 becomes CD000000000000012345.
                case enumTabellen.ChipdetailsAktualLoe:
                    sTabelle = "CD";
                    sTabBezeichnung = "Chip";
                    iLockKeyStellen = 18;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Chipdetails;

                    _recKalockExec = bDB_EX_CD ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_CD ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Gaestekartei:
                    sTabelle = "GAGA";
                    sTabBezeichnung = "Gast";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Gaestekartei;

                    _recKalockExec = bDB_EX_GA ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_GA ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.GaestekarteiAnreden:
                    sTabelle = "GAAN";
                    sTabBezeichnung = "Anrede";
                    iLockKeyStellen = 0;
                    // Anreden, Motive, Orte, Staaten and Titel each have their own prefix, but all
                    // of them log under Gaestekartei.
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Gaestekartei;

                    _recKalockExec = bDB_EX_GA ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_GA ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.GaestekarteiMotive:
                    sTabelle = "GAMO";
                    sTabBezeichnung = "Motiv";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Gaestekartei;

                    _recKalockExec = bDB_EX_GA ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_GA ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.GaestekarteiOrte:
                    sTabelle = "GAOR";
                    sTabBezeichnung = "Ort";
                    iLockKeyStellen = 6;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Gaestekartei;

                    _recKalockExec = bDB_EX_GA ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_GA ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.GaestekarteiStaaten:
                    sTabelle = "GAST";
                    sTabBezeichnung = "Staat";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Gaestekartei;

                    _recKalockExec = bDB_EX_GA ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_GA ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.GaestekarteiTitel:
                    sTabelle = "GATI";
                    sTabBezeichnung = "Titel";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Gaestekartei;

                    _recKalockExec = bDB_EX_GA ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_GA ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Gutscheine:
                    sTabelle = "GS";
                    sTabBezeichnung = "Gutschein";
                    // Voucher numbers pad to 13 digits and follow the GS flag.
                    iLockKeyStellen = 13;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Gutscheine;

                    _recKalockExec = bDB_EX_GS ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_GS ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.InterneKonten:
                    sTabelle = "KI";
                    sTabBezeichnung = "Internes Konto";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.InterneKonten;

                    _recKalockExec = bDB_EX_KI ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_KI ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Karten:
                    sTabelle = "KA";
                    sTabBezeichnung = "Karte";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Karten;

                    // Karten uses the AR flag, not a flag of its own, to choose the lock table;
                    // Lager below does the same.
                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Lager:
                    sTabelle = "LA";
                    sTabBezeichnung = "Lager";
                    iLockKeyStellen = 3;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Lager;

                    _recKalockExec = bDB_EX_AR ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_AR ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Lieferanten:
                    sTabelle = "LI";
                    sTabBezeichnung = "Lieferant";
                    iLockKeyStellen = 3;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Lieferanten;

                    _recKalockExec = bDB_EX_LI ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_LI ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Reservierung:
                    sTabelle = "RES";
                    sTabBezeichnung = "Reservierung";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Reservierung;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Tischgruppen:
                    sTabelle = "TG";
                    sTabBezeichnung = "Tischgruppe";
                    iLockKeyStellen = 2;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Tischgruppen;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Zahlungsarten:
                    sTabelle = "ZA";
                    sTabBezeichnung = "Zahlungsart";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Zahlungsarten;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Zimmer:
                    sTabelle = "ZI";
                    sTabBezeichnung = "Zimmer";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Zimmer;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.ZimmerTisch:
                    sTabelle = "ZT";
                    sTabBezeichnung = "ZimmerTisch";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.ZimmerTisch;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.AuswArbeitszeitauswertung:
                    sTabelle = "AUSW_ZE";
                    sTabBezeichnung = "Arbeitszeitauswertung";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.AuswArbeitszeitauswertung;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.AuswTagesabschluss:
                    sTabelle = "KTGESAMT";
                    sTabBezeichnung = "Tagesabschluss";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.AuswTagesabschluss;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Wareneingangsbuch:
                    sTabelle = "WZ";
                    sTabBezeichnung = "Wareneingangsbuch";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Wareneingangsbuch;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Lagerumbuchungen:
                    sTabelle = "LAUMBU";
                    sTabBezeichnung = "Lagerumbuchungen";
                    iLockKeyStellen = 0;
                    // Lagerumbuchungen keeps its own prefix LAUMBU but logs under
                    // Wareneingangsbuch.
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Wareneingangsbuch;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.KARZ:
                    sTabelle = "RZ";
                    sTabBezeichnung = "KARZSQL";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.KARZ;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Tischplan:
                    sTabelle = "TELVEVEX";
                    sTabBezeichnung = "Tischplan";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Tischplan;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Tisch:
                    sTabelle = "TI";
                    sTabBezeichnung = "Tisch";
                    iLockKeyStellen = 16;
                    chLockKeyFiller = '0';
                    // Single tables lock under TI with width 16 but log under Tischplan, like the
                    // whole table plan above.
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Tischplan;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                case enumTabellen.Kassabuch:
                    sTabelle = "KB"; // gleich wie Tabelle "KASSABUCH"       
                    sTabBezeichnung = "Kassabuch";
                    iLockKeyStellen = 4;
                    chLockKeyFiller = '0';
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Kassabuch;

                    _recKalockExec = bDB_EX_KB ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_KB ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.KassabuchKonten:
                    sTabelle = "KBKO"; // gleich wie Tabelle "KASSABUCH_KONTEN"     
                    sTabBezeichnung = "Kassabuch Konto";
                    iLockKeyStellen = 4;
                    chLockKeyFiller = '0';
                    // Cash-book accounts have their own prefix KBKO but log under Kassabuch and
                    // follow the KB flag, like bookings below.
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Kassabuch;

                    _recKalockExec = bDB_EX_KB ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_KB ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.KassabuchBuchung:
                    sTabelle = "KBBU"; // gleich wie Tabelle "KASSABUCH_BELEG"      
                    sTabBezeichnung = "Kassabuch Beleg";
                    // The index is used as given, without padding.
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Kassabuch;

                    _recKalockExec = bDB_EX_KB ? _recKalockEX : _recKalock;
                    sFillerKalockExec = bDB_EX_KB ? sFillerKalockEX : sFillerKalock;
                    break;

                case enumTabellen.Protokoll:
                    sTabelle = "PRGESAMT";
                    sTabBezeichnung = "Protokoll";
                    iLockKeyStellen = 0;
                    if (LockTabIsLogTab) _LogTab = clsKalog.enumTabellen.Protokoll;

                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;

                // Reached only by a value outside the named members. It selects only the main lock
                // record and leaves prefix, width and label as the previous call set them.
                default:
                    _recKalockExec = _recKalock;
                    sFillerKalockExec = sFillerKalock;
                    break;
            }
        }
        #endregion

        #region Try_insert_lock
        /// <summary>
        /// Shortest form: no message when another workstation holds the key, default button 0,
        /// Retry/Cancel layout, timeout 0. Every overload returns true only when a new lock row was
        /// written.
        /// </summary>
        public bool Try_insert_lock(string LockIndex, enumTabellen LockTab)
        {
            return _Try_insert_lock(LockIndex, LockTab, false, 0, true, 0, true);
        }

        public bool Try_insert_lock(string LockIndex, enumTabellen LockTab, bool ShowMessage)
        {
            return _Try_insert_lock(LockIndex, LockTab, ShowMessage, 0, true, 0, true);
        }

        /// <summary>
        /// The timeout is passed on unchanged to the clsKalog message box; the shorter overloads
        /// pass 0.
        /// </summary>
        public bool Try_insert_lock(string LockIndex, enumTabellen LockTab, bool ShowMessage, uint Timeout)
        {
            return _Try_insert_lock(LockIndex, LockTab, ShowMessage, 0, true, Timeout, true);
        }

        public bool Try_insert_lock(string LockIndex, enumTabellen LockTab, bool ShowMessage, uint defaultButton, uint Timeout)
        {
            return _Try_insert_lock(LockIndex, LockTab, ShowMessage, defaultButton, true, Timeout, true);
        }

        /// <summary>
        /// With MessageboxRetryCancel false, the wait box offers only OK instead of Retry and
        /// Cancel.
        /// </summary>
        public bool Try_insert_lock(string LockIndex, enumTabellen LockTab, bool ShowMessage, uint defaultButton, bool MessageboxRetryCancel, uint Timeout)
        {
            return _Try_insert_lock(LockIndex, LockTab, ShowMessage, defaultButton, MessageboxRetryCancel, Timeout, true);
        }

        /// <summary>
        /// Stores the caller's log table and passes false, so that this method's own
        /// Tabelle_einstellen call does not replace it.
        /// </summary>
        public bool Try_insert_lock(string LockIndex, enumTabellen LockTab, bool ShowMessage, clsKalog.enumTabellen LogTab)
        {
            _LogTab = LogTab;
            return _Try_insert_lock(LockIndex, LockTab, ShowMessage, 0, true, 0, false);
        }

        /// <summary>
        /// Loops until a pass ends without a Retry answer. Each pass sets up the table, clears
        /// bInsertOK and lets Check_lock_exists set _lock, then acts on it. NoLock inserts. An own
        /// row is deleted and rewritten. A stale foreign row first removes all of that
        /// workstation's rows and then inserts. A live foreign row inserts nothing. Only a Retry in
        /// the wait box starts another pass; otherwise the trailing break ends the loop, also after
        /// a caught exception.
        /// </summary>
        bool _Try_insert_lock(string LockIndex, enumTabellen LockTab, bool ShowMessage, uint defaultButton, bool MessageboxRetryCancel, uint Timeout, bool LockTabIsLogTab)
        {
            while (true)
            {
                try
                {
                    _LockTab = LockTab;
                    Tabelle_einstellen(LockTabIsLogTab);
                    bInsertOK = false;
                    string sLockkey = sTabelle + LockIndex.PadLeft(this.iLockKeyStellen, this.chLockKeyFiller);
                    // The check runs silently. Any message about a held lock comes from the wait
                    // box below, which shows the owner data the check has just stored.
                    Check_lock_exists(LockIndex, _LockTab, enumShowMessage.NoMessage);

                    switch (_lock)
                    {
                        case enumLock.NoLock:
                            Insert_lock(LockIndex, ShowMessage, defaultButton, MessageboxRetryCancel, Timeout, LockTabIsLogTab);
                            break;

                        case enumLock.ValidLock:
                            if (ShowMessage)
                            {
                                string Message = "Bitte warten - Sperre " + sTabBezeichnung + " " + LockIndex
                                      + " durch folgenden Arbeitsplatz: " + sWSNR + " " + sWSName + "\tHostname: " + sHostName;

                                result = log.Show_MessageBox(_LogTab, Message, MessageboxRetryCancel ? MessageBoxButtons.RetryCancel : MessageBoxButtons.OK, defaultButton, Timeout);
                                // Retry returns to the top of the loop and repeats the whole
                                // check, so by then the lock may be free or stale.
                                if (result == DialogResult.Retry) continue;
                            }
                            break;

                        case enumLock.DeleteLock:
                            // The own row is removed by key and written again, so it then carries
                            // this workstation's current name and host name.
                            Delete_lock(LockIndex, _LockTab);
                            Insert_lock(LockIndex, ShowMessage, defaultButton, MessageboxRetryCancel, Timeout, LockTabIsLogTab);
                            break;

                        case enumLock.DeleteLocksWSNR:
                            // Uses iWSNR from the check, so only the stale workstation's rows in
                            // the currently selected lock table are removed before the insert.
                            Delete_locks_WSNR();
                            Insert_lock(LockIndex, ShowMessage, defaultButton, MessageboxRetryCancel, Timeout, LockTabIsLogTab);
                            break;

                        default:
                            break;
                    }

                }
                catch (BtLib.Exception ex)
                {
                    this.log.Show_MessageBox_BtrieveException(_LogTab, ex, MessageBoxButtons.OK);
                }
                catch (System.Exception ex)
                {
                    this.log.Show_MessageBox_Exception(_LogTab, ex, MessageBoxButtons.OK);
                }
                break;
            }
            return bInsertOK;
        }
        #endregion

        #region Check_lock_exists
        /// <summary>
        /// Überprüft, ob Kalock-Eintrag von fremden Rechner gesperrt wird. 
        /// Antwortet ein fremder Rechner auf den Ping auch nach 2 weiteren Versuchen (siehe Ping) nicht, gilt der Eintrag als veraltet
        /// und somit als nicht gesperrt. Sperrung wird vom aufrufenden Programm entfernt.
        /// </summary>
        /// <param name="LockIndex">der letzte Teil des LockKeys, ohne Tabellenkürzel, z.B. "B001" bei Lockkey "BEB001"</param>
        /// <param name="LockTab">für welche Tabelle die Sperre abgefragt werden soll</param>
        /// <param name="ShowMessage">
        /// <para>NoMessage - keine Meldung/kein Rahmen.</para>
        /// <para>Lock - bei gefundener Sperre wird Rahmen und Fehlermeldung eingeblendet.</para>
        /// <para>Delete - bei gefundener Sperre wird Rahmen und Fehlermeldung eingeblendet, dass Eintrag nicht gelöscht werden kann.</para>
        /// </param>
        /// <returns>wenn Datensatz gesperrt, Rückgabe true</returns>
        public bool Check_lock_exists(string LockIndex, enumTabellen LockTab)
        {
            return _Check_lock_exists(LockIndex, LockTab, enumShowMessage.NoMessage, true);
        }

        public bool Check_lock_exists(string LockIndex, enumTabellen LockTab, enumShowMessage ShowMessage)
        {
            return _Check_lock_exists(LockIndex, LockTab, ShowMessage, true);
        }

        public bool Check_lock_exists(string LockIndex, enumTabellen LockTab, enumShowMessage ShowMessage, clsKalog.enumTabellen LogTab)
        {
            _LogTab = LogTab;
            return _Check_lock_exists(LockIndex, LockTab, ShowMessage, false);
        }

        /// <summary>
        /// Returns true when another workstation that still counts as active holds the key. The
        /// verdict is left in _lock and the owner data in the sWSNR fields. A foreign row counts as
        /// stale, and so not locking, when the host does not answer the ping, when its start file
        /// is missing, or when that file can be opened exclusively and deleted. Example: owner 12
        /// on a host that answers, with sPRSTART /data/kasse/, makes the code look for
        /// /data/kasse/PRSTART012.BEW.
        /// </summary>
        bool _Check_lock_exists(string LockIndex, enumTabellen LockTab, enumShowMessage ShowMessage, bool LockTabIsLogTab)
        {
            // Each pass resets this to true; the tests below lower it whenever the key does not
            // count as locked.
            bool Check_lock_OK = true;

            do
            {
                _LockTab = LockTab;
                Tabelle_einstellen(LockTabIsLogTab);
                Check_lock_OK = true;
                // Built the same way as in Insert_lock and _Delete_lock, so all three address the
                // same row.
                string sLockkey = sTabelle + LockIndex.PadLeft(iLockKeyStellen, chLockKeyFiller);

                try
                {
                    _recKalockExec["locksqlkey"] = sLockkey;
                    // GetEqual looks up the exact key. Any nonzero status is taken below as "no
                    // row".
                    retval = _recKalockExec.Read(Operation.GetEqual);
                }
                catch (BtLib.Exception ex)
                {
                    log.Show_MessageBox_BtrieveException(_LogTab, ex, MessageBoxButtons.OK);
                }
                catch (System.Exception ex)
                {
                    log.Show_MessageBox_Exception(_LogTab, ex, MessageBoxButtons.OK);
                }

                //aktueller Kalock-Eintrag nicht vorhanden
                if (retval != 0)
                {
                    Check_lock_OK = false; // nicht gesperrt
                    _lock = enumLock.NoLock;
                }
                else // Abfrage, ob fremder oder eigener Kalock-Eintrag
                {
                    _lock = enumLock.ValidLock;
                    // The stored number is read as an int and padded back to three digits, so
                    // stored 7 and 007 both give 007.
                    iWSNR = Convert.ToInt32(_recKalockExec["locksqlwsnr"]);
                    sWSNR = iWSNR.ToString().PadLeft(3, '0');
                    sWSName = _recKalockExec["locksqlwsname"].ToString();
                    sHostName = _recKalockExec["locksqlhostname"].ToString();
                    
                    // ToUpper does not change digits; the match needs sMyWSNR in the same
                    // three-digit form.
                    if (sWSNR.ToUpper() == sMyWSNR)
                    {
                        Check_lock_OK = false; // nicht gesperrt
                        _lock = enumLock.DeleteLock;
                    }
                    else // fremder Eintrag; je nach Rückgabe von Ping-Klasse wird unterschieden, ob Hostname vorhanden oder nicht (nicht verbunden z.B. ok)
                    {
                        // Only ping result 1 (the host answered) leads to the start-file test. Any
                        // other code, including a timeout after three tries, counts the row as
                        // stale.
                        if (PingHost(sHostName, sLockkey) == 1)
                        {
                            // For a host that answers, the workstation's start file decides: if it
                            // is missing, the row counts as stale and all rows of that workstation
                            // may be removed.
                            if (System.IO.File.Exists(sPRSTART + "PRSTART" + sWSNR + ".BEW"))
                            {
                                try
                                {
                                    // A successful delete means the lock counts as stale. If the
                                    // delete throws, the lock stays valid. Unter Mono lässt sich auch
                                    // eine offene Datei löschen: erst exklusiv öffnen, das scheitert,
                                    // solange der Arbeitsplatz seine Startdatei offen hält.
                                    using (new System.IO.FileStream(sPRSTART + "PRSTART" + sWSNR + ".BEW", System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)) { }
                                    System.IO.File.Delete(sPRSTART + "PRSTART" + sWSNR + ".BEW");
                                    Check_lock_OK = false; // nicht gesperrt
                                    _lock = enumLock.DeleteLocksWSNR;
                                }
                                catch
                                {
                                    Check_lock_OK = true; // gesperrt
                                    _lock = enumLock.ValidLock;
                                }
                            }
                            else
                            {
                                Check_lock_OK = false; // nicht gesperrt
                                _lock = enumLock.DeleteLocksWSNR;
                            }
                        }
                        else
                        {
                            Check_lock_OK = false; // nicht gesperrt
                            _lock = enumLock.DeleteLocksWSNR;
                        }
                    }
                }

                // Messages appear only when the key is held by another active workstation; free,
                // own or stale rows stay silent.
                if (Check_lock_OK)
                {
                    string LockwaehlerIndex;
                    if (_LockTab == enumTabellen.KassabuchBuchung)
                    {
                        // For cash-book bookings, the first four characters are dropped and
                        // leading zeros trimmed for display, so "ABCD000123" shows as 123.
                        // Substring(4) needs at least four characters.
                        LockwaehlerIndex = LockIndex.Substring(4).TrimStart(new char[] { '0' });
                    }
                    else
                    {
                        LockwaehlerIndex = LockIndex;
                    }
                    if (ShowMessage == enumShowMessage.Delete)
                    {
                        // The Delete box only informs; whatever the answer, the method returns
                        // true so the caller does not delete the entry.
                        log.Show_MessageBox(_LogTab, sTabBezeichnung + " " + LockwaehlerIndex + " kann nicht gelöscht werden. \n" +
                            " Sperre durch folgenden Arbeitsplatz: " + sWSNR + " " + sWSName + "\tHostname: " + sHostName, MessageBoxButtons.OK);
                    }
                    if (ShowMessage == enumShowMessage.Lock)
                    {
                        result = log.Show_MessageBox(_LogTab, sTabBezeichnung + " " + LockwaehlerIndex + " ist an folgendem Arbeitsplatz gesperrt: " +
                            sWSNR + " " + sWSName + "\tHostname: " + sHostName, MessageBoxButtons.RetryCancel);
                        // In a do-while(true), continue re-tests the always-true condition, so
                        // Retry repeats the whole check from the top, including the ping.
                        if (result == DialogResult.Retry) continue;
                    }
                }

                // Reached after a pass with no Retry: one pass is the normal case.
                break;
            } while (true);

            return Check_lock_OK;
        }
        #endregion

        #region Insert_lock
        /// <summary>
        /// Writes a lock row for the current table's key, owned by this workstation. It reuses
        /// sTabelle, the pad settings and _recKalockExec without setting them, so
        /// Tabelle_einstellen must have run in the caller. It sets bInsertOK only on status 0 and
        /// never clears it.
        /// </summary>
        void Insert_lock(string LockIndex, bool ShowMessage, uint defaultButton, bool MessageboxRetryCancel, uint Timeout, bool LockTabIsLogTab)
        {
            string sLockkey = sTabelle + LockIndex.PadLeft(iLockKeyStellen, chLockKeyFiller);

            try
            {
                _recKafaP["fapwsnr"] = sMyWSNR;
                // The workstation name comes from its settings row. Workstation 999 may have none
                // and then gets an empty name. For any other missing number, a hint is shown and
                // the method returns without inserting, leaving bInsertOK false.
                if (_recKafaP.Read(Operation.GetEqual) == 0)
                {
                    sMyWSName = _recKafaP["fapbez"].ToString();
                }
                else
                {
                    if (sMyWSNR == "999") sMyWSName = String.Empty;
                    else
                    {
                        log.Show_MessageBox(_LogTab, " \nVergewissern Sie sich, ob Arbeitsstation " + sMyWSNR + " in der Datenbank angelegt ist", MessageBoxButtons.OK);
                        return;
                    }
                }
                // Each column of the row is set before the insert: key, owner number, owner name
                // and host name, so a later Check_lock_exists can name the owner.
                _recKalockExec["locksqlkey"] = sLockkey;
                _recKalockExec["locksqlwsnr"] = sMyWSNR;
                _recKalockExec["locksqlwsname"] = sMyWSName;
                _recKalockExec["locksqlhostname"] = sMyHostName;
                // Uses the filler column name of the chosen lock file, since the two files may
                // name it differently. Eine Sperrtabelle ohne filler/filler1 (ältere Anlage, z.B.
                // locksqlFiller) hat keinen Namen dafür: dann bleibt der Filler unberührt.
                if (sFillerKalockExec != null) _recKalockExec[sFillerKalockExec] = string.Empty;
                retval = _recKalockExec.Write(Operation.Insert);
                if (retval == 0) bInsertOK = true;
                // Btrieve status 5 means the key already exists, for example because another
                // workstation inserted it between the check and this write. The whole attempt then
                // runs again, checking the new row, and the bInsertOK it sets is what the outer
                // call returns.
                if (retval == 5) _Try_insert_lock(LockIndex, _LockTab, ShowMessage, defaultButton, MessageboxRetryCancel, Timeout, LockTabIsLogTab);
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(_LogTab, ex, MessageBoxButtons.OK, Timeout);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(_LogTab, ex, MessageBoxButtons.OK, Timeout);
            }
        }
        #endregion

        #region Delete_lock
        /// <summary>
        /// Removes the row for the given table's key from the lock table that Tabelle_einstellen
        /// chooses for it, without checking who owns the row.
        /// </summary>
        public void Delete_lock(string LockIndex, enumTabellen LockTab)
        {
            _Delete_lock(LockIndex, LockTab, true);
        }

        /// <summary>
        /// Same as above, but the caller's log table is kept, because _Delete_lock is told not to
        /// derive it from LockTab.
        /// </summary>
        public void Delete_lock(string LockIndex, enumTabellen LockTab, clsKalog.enumTabellen LogTab)
        {
            _LogTab = LogTab;
            _Delete_lock(LockIndex, LockTab, false);
        }

        void _Delete_lock(string LockIndex, enumTabellen LockTab, bool LockTabIsLogTab)
        {
            _LockTab = LockTab;
            Tabelle_einstellen(LockTabIsLogTab);
            string sLockkey = sTabelle + LockIndex.PadLeft(iLockKeyStellen, chLockKeyFiller);

            try
            {
                _recKalockExec["locksqlkey"] = sLockkey;
                // Places the record on the row with this key; Delete then removes the current row.
                _recKalockExec.Read(Operation.GetEqual);
                _recKalockExec.Delete();
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(_LogTab, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(_LogTab, ex, MessageBoxButtons.OK);
            }
        }
        #endregion

        #region Delete_locks_WSNR
        /// <summary>
        /// Deletes every row in _recKalockExec whose owner number equals iWSNR, as set by the last
        /// Check_lock_exists. It switches to index 1, starts at the first row at or after that
        /// number and walks with GetNext until a read fails, deleting each matching row. The
        /// finally block switches back to index 0, so later lookups by locksqlkey run on that index
        /// again.
        /// </summary>
        void Delete_locks_WSNR()
        {
            try
            {
                retval = 0;
                _recKalockExec.IndexNumber = 1;
                _recKalockExec["locksqlwsnr"] = iWSNR;
                retval = _recKalockExec.Read(Operation.GetGreaterOrEqual);
                // Both sides are compared as text, so the int iWSNR 12 matches a stored value 12.
                if (retval == 0 && _recKalockExec["locksqlwsnr"].ToString() == iWSNR.ToString())
                    _recKalockExec.Delete();
                // The walk does not stop at the first row of another workstation. It goes on until
                // a read fails and deletes each matching row it meets.
                while (retval == 0)
                {
                    retval = _recKalockExec.Read(Operation.GetNext);
                    if (retval == 0 && _recKalockExec["locksqlwsnr"].ToString() == iWSNR.ToString())
                        _recKalockExec.Delete();
                }
            }
            catch (BtLib.Exception ex)
            {
                log.Show_MessageBox_BtrieveException(_LogTab, ex, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                log.Show_MessageBox_Exception(_LogTab, ex, MessageBoxButtons.OK);
            }
            finally
            {
                _recKalockExec.IndexNumber = 0;
            }
        }
        #endregion


        /// <summary>
        /// Pingt einen Rechner an und unterscheidet verschiedene Antwort-Status.
        /// </summary>
        /// <param name="host">Computer-Name, der angepingt werden soll.</param>
        /// <param name="Lockkey">ausschliesslich für Fehler-Log-Dateien, um die Lockkey-Sperre nachvollziehen zu können.</param>
        /// <returns>1: Rechner antwortet; -2: Ping-Versuch wurde nach gesetztem Timeout abgebrochen, d.h. dass Rechner nicht erreichbar ist; andere Rückgabewerte sollten immer im Fehler-Log stehen</returns>
        public int PingHost(string host, string Lockkey)
        {
            // Makes up to three attempts with a half-second timeout each and stops at the first
            // success. The result is therefore 1 or the code from the last failed attempt. Each
            // failed attempt is written to the internal log with host, workstation number and lock
            // key.
            const int MAX_NUM = 3;
            // Stays -1 when every attempt raises a PingException, since that catch leaves the code
            // unchanged.
            int iPingErgebnis = -1;
            System.Net.NetworkInformation.Ping ping = new System.Net.NetworkInformation.Ping();
            System.Net.NetworkInformation.PingReply response;
            int iTimeout = 500; // = 1/2 Sekunde
            for (int i = 0; i < MAX_NUM; i++)
            {
                try
                {
                    response = ping.Send(host, iTimeout);
                    // Each non-success status gets its own negative code, from -2 for a timeout
                    // down to -6 for any status not listed.
                    switch (response.Status)
                    {
                        case System.Net.NetworkInformation.IPStatus.Success:
                            iPingErgebnis = 1;
                            break;
                        case System.Net.NetworkInformation.IPStatus.TimedOut:
                            iPingErgebnis = -2;
                            log.Logfiles_write(_LogTab, "PingError: " + iPingErgebnis.ToString().PadLeft(3, ' ') + " (TimedOut) Hostname: " + host + " WSNR: " + sWSNR + " Lockkey: " + Lockkey, clsKalog.enumLogModus.Internal);
                            break;
                        case System.Net.NetworkInformation.IPStatus.TimeExceeded:
                            iPingErgebnis = -3;
                            log.Logfiles_write(_LogTab, "PingError: " + iPingErgebnis.ToString().PadLeft(3, ' ') + " (TimeExceeded) Hostname: " + host + " WSNR: " + sWSNR + " Lockkey: " + Lockkey, clsKalog.enumLogModus.Internal);
                            break;
                        case System.Net.NetworkInformation.IPStatus.DestinationHostUnreachable:
                            iPingErgebnis = -4;
                            log.Logfiles_write(_LogTab, "PingError: " + iPingErgebnis.ToString().PadLeft(3, ' ') + " (DestinationHostUnreachable) Hostname: " + host + " WSNR: " + sWSNR + " Lockkey: " + Lockkey, clsKalog.enumLogModus.Internal);
                            break;
                        case System.Net.NetworkInformation.IPStatus.HardwareError:
                            iPingErgebnis = -5;
                            log.Logfiles_write(_LogTab, "PingError: " + iPingErgebnis.ToString().PadLeft(3, ' ') + " (HardwareError) Hostname: " + host + " WSNR: " + sWSNR + " Lockkey: " + Lockkey, clsKalog.enumLogModus.Internal);
                            break;
                        default:
                            iPingErgebnis = -6;
                            log.Logfiles_write(_LogTab, "PingError: " + iPingErgebnis.ToString().PadLeft(3, ' ') + " (DefaultError) Hostname: " + host + " WSNR: " + sWSNR + " Lockkey: " + Lockkey, clsKalog.enumLogModus.Internal);
                            break;
                    }
                }
                catch (System.Net.NetworkInformation.PingException)
                {
                    // The code from before this attempt is logged, so the entry shows -1 on a
                    // first-attempt exception, or the previous attempt's code otherwise.
                    log.Logfiles_write(_LogTab, "PingError: " + iPingErgebnis.ToString().PadLeft(3, ' ') + " (PingException) Hostname: " + host + " WSNR: " + sWSNR + " Lockkey: " + Lockkey, clsKalog.enumLogModus.Internal);
                }
                catch
                {
                    // Any other exception, for example ArgumentNullException for a null host name,
                    // maps to -10.
                    iPingErgebnis = -10;
                    log.Logfiles_write(_LogTab, "PingError: " + iPingErgebnis.ToString().PadLeft(3, ' ') + " (PingException) Hostname: " + host + " WSNR: " + sWSNR + " Lockkey: " + Lockkey, clsKalog.enumLogModus.Internal);
                }
                if (iPingErgebnis == 1)
                {
                    break;
                }
            }
            return iPingErgebnis;
        }
    }
}

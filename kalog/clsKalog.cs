/*
 * Appends timestamped lines to two log files per workstation and shows message boxes whose text
 * and answer are logged as well. One file sits under the working directory and the other under a
 * fixed local folder, and every line goes to both. The public overloads only fill in defaults and
 * call one private worker each. Tabelle_einstellen stores a section prefix in sProgramm, and
 * _Logfiles_write reads it after rotating oversized files and refreshing the register date in
 * sKassendatum. Those fields persist on the instance between calls, so the prefix must be set
 * before each write and a register date stays until it is replaced.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;

using BtLib;
using Pervasive.Data.SqlClient;
using kalog;

namespace kalog
{
    /// <summary>
    /// Each instance is bound to one workstation number and its two log paths, fixed at
    /// construction, and optionally to a company record that supplies the register date.
    /// </summary>
    public class clsKalog
    {
        // Die weiteren Namen der Aufrufer schreiben alle eine normale Zeile in die Logdateien.
        public enum enumLogModus { Standard = 0, Messagebox = 1, MessageboxAntwort = 2,
            All_files = Standard, Both = Standard, file = Standard, Internal = Standard, Nachricht = Standard,
            NichtOefnenErstellen = Standard, no_echo = Standard, norm = Standard, Normal = Standard,
            nurTextdatei = Standard, ProgrammFELog = Standard, Protimess = Standard, Protokoll = Standard, TO_FILE = Standard };

        /// <summary>
        /// The numeric value alone picks the prefix in Tabelle_einstellen, so an alias gets exactly
        /// the prefix of the value it equals. Values 52 to 83, and kalock (42), which has no case,
        /// fall to the default branch and log with no prefix.
        /// </summary>
        public enum enumTabellen
        {
            Firmenstamm = 0,
            EinstellungenArbeitsplatz = 1,
            BelegNummern = 2,
            Steuertabelle = 3,
            Waehrungen = 4,
            CheckDB = 5,
            Artikel = 6,
            ArtikelSchankzuordnung = 7,
            ArtikelGruppen = 8,
            ArtikelMixAndMatch = 9,
            ArtikelPreisebenenBez = 10,
            ArtikelKALK = 11,
            ArtikelRezepturen = 12,
            ArtikelStornoGruende = 13,
            Warengruppen = 14,
            Warenhauptgruppen = 15,
            Bediener = 16,
            Betriebe = 17,
            Chipgruppen = 18,
            Chipdetails = 19,
            Gaestekartei = 20,
            Gutscheine = 21,
            InterneKonten = 22,
            Karten = 23,
            Kassabuch = 24,
            Lager = 25,
            Lieferanten = 26,
            Reservierung = 27,
            Tischgruppen = 28,
            Zahlungsarten = 29,
            Zimmer = 30,			
            ZimmerTisch = 31,			
            AuswProtokoll = 32,			
            AuswArtikelstatistik = 33,			
            AuswWarengruppenstatistik = 34,
            AuswTischgruppenstatistik = 35,
            AuswZahlungsaufstellung = 36,
            AuswArbeitszeitauswertung = 37,
            AuswSteuerauswertung = 38,
            Bedienerabrechnung = 39,
            Tagesabschluss = 40,
            kahelp = 41,
            kalock = 42,
            ReportMRT = 43,
            Tischplan = 44,
            Wareneingangsbuch = 45,
            InventurDifferenzenListe = 46,
            LagerkorrBestandAbspeichern = 47,
            Bestellvorschlag = 48,
            KARZ = 49,
            Protokoll = 50,
            Moduleinstellungen = 51,

            // Schreibweisen der Aufrufer für vorhandene Bereiche: gleicher Wert, gleiches Kürzel im Log
            AuswTagesabschluss = Tagesabschluss,
            BAS_QL = Bedienerabrechnung, Prg_Bedienerabrechnung_gv_kahelp = Bedienerabrechnung,
            BDESQL = Bediener, BDSQL = Bediener, KABD = Bediener, tabKABDSQL = Bediener, kassenbedsql_ = Bediener,
            FA = Firmenstamm, kafa = Firmenstamm,
            fapreise = EinstellungenArbeitsplatz,
            kaarsql = Artikel,
            besql = Betriebe,
            kacdsql = Chipdetails,
            GASQL = Gaestekartei, KAGASQL = Gaestekartei, _KAGASQL = Gaestekartei, Kagasql = Gaestekartei,
            kagasql = Gaestekartei, Tablekagasql = Gaestekartei, location = Gaestekartei,
            kakasql = Karten, KAKASQLfarben = Karten,
            kalasql = Lager, lasql = Lager,
            kapr = AuswProtokoll, zenlaviofilter = AuswProtokoll,
            _kahelp = kahelp,
            MRT = ReportMRT,
            tischplan = Tischplan, Tischplanänderungen = Tischplan,

            // weitere Bereiche der Aufrufer (ohne eigenes Kürzel im Log)
            Keiner = 52,
            Start = 53,
            DEB = 54,
            Error_log = 55,
            KaSQL = 56,
            kasql = 57,
            kasqlnet = 58,
            katgsql = 59,
            kalog = 60,
            kamanagerErr = 61,
            etSQLErrorlog = 62,
            Prog = 63,
            alle = 64,
            PSQLStrukturanpassung = 65,
            IXVAZA = 66,
            GaxTelvevex_ID = 67,
            Monatsstatistik = 68,
            EXTRA = 69,
            NULL = 70,
            fehler = 71,
            Sonstiges = 72,
            WriteCheckfile = 73,
            StammdatenAend_Ins_Del = 74,
            AutoMrp = 75,
            Messages_New = 76,
            Kassendaten = 77,
            Kellner = 78,
            When = 79,
            Zuordnung = 80,
            unused = 81,
            EXCEPTION = 82,
            Tische_gruppieren_4 = 83
        };

        /// <summary>
        /// When set, the register date is reread from this record before every write, and any date
        /// passed by the caller is ignored.
        /// </summary>
        private BtLib.Record _recKafa;
        /// <summary>
        /// Workstation number; it becomes part of both log file names and of the archive name used
        /// on rotation.
        /// </summary>
        private string sMyWSNR = string.Empty;
        /// <summary>
        /// Starts as eight spaces, the width of a dd.MM.yy date, so the KD: column keeps its
        /// alignment until a real date is known. Once set, it is kept for later writes that supply
        /// no date.
        /// </summary>
        private string sKassendatum = string.Empty;
        /// <summary>
        /// Fixed local copy of the log; it is first in sFileList, so it is written before the
        /// working-directory copy.
        /// </summary>
        private string sFileLokal = string.Empty;
        private string sFileKasse = string.Empty;
        private string sProgramm = string.Empty;
        /// <summary>
        /// Both paths in a fixed order; size checking and writing loop over this list, so a path
        /// added here is rotated and written like the others.
        /// </summary>
        private List<string> sFileList;
        /// <summary>
        /// Holds the most recent error or exception text; it is overwritten by every box shown.
        /// </summary>
        private string sMessageText;
        /// <summary>
        /// Answer of the most recent box; it is logged as text and returned to the caller.
        /// </summary>
        private DialogResult result;
        private string sWorkingDirectory;

        /// <summary>
        /// Use this overload when the register date should come from the company record on each
        /// write.
        /// </summary>
        public clsKalog(string WSNR, string WorkingDir, BtLib.Record recKafa)
        {
            _recKafa = recKafa;
            Initialize(WSNR, WorkingDir);
        }

        /// <summary>
        /// Without a record, the register date is only taken from the KassendatumYYMMDD argument of
        /// the dated Logfiles_write overload.
        /// </summary>
        public clsKalog(string WSNR, string WorkingDir)
        {
            Initialize(WSNR, WorkingDir);
        }

        /// <summary>
        /// Builds both log paths from the workstation number. For example, WSNR "03" and WorkingDir
        /// "D:\Kasse" give "D:\Kasse\KALOG03.LOG" and "c:\mfserver\KALOG03.LOG".
        /// </summary>
        private void Initialize(string WSNR, string WorkingDir)
        {
            sMyWSNR = WSNR;

            // An empty or null directory falls back to the current directory as it is at
            // construction time; later changes of the current directory do not move the log.
            if (string.IsNullOrEmpty(WorkingDir))
                sWorkingDirectory = Directory.GetCurrentDirectory();
            else
                sWorkingDirectory = WorkingDir;

            sKassendatum = "        ";
            sFileKasse = sWorkingDirectory + @"\" + "KALOG" + sMyWSNR + ".LOG";
            sFileLokal = @"c:\mfserver\" + "KALOG" + sMyWSNR + ".LOG";

            sFileList = new List<string>();
            sFileList.Add(sFileLokal);
            sFileList.Add(sFileKasse);
        }

        /// <summary>
        /// Sets the prefix written before the text of each line. Every prefix carries a trailing
        /// space, so the text follows it directly without a separator.
        /// </summary>
        private void Tabelle_einstellen(enumTabellen tab)
        {
            switch (tab)
            {
                case enumTabellen.Firmenstamm:
                    sProgramm = "FIRMENSTAMM ";
                    break;
                case enumTabellen.EinstellungenArbeitsplatz:
                    sProgramm = "EINSTELLUNGEN-ARBEITSPLATZ ";
                    break;
                case enumTabellen.BelegNummern:
                    sProgramm = "BELEGNUMMERN ";
                    break;
                case enumTabellen.Steuertabelle:
                    sProgramm = "STEUERTABELLE ";
                    break;
                case enumTabellen.Waehrungen:
                    sProgramm = "WAEHRUNGEN ";
                    break;
                case enumTabellen.CheckDB:
                    sProgramm = "CheckDatabase ";
                    break;
                case enumTabellen.Artikel:
                    sProgramm = "ARTIKELSTAMM ";
                    break;
                case enumTabellen.ArtikelRezepturen:
                    sProgramm = "ARTIKELREZEPTUREN ";
                    break;
                case enumTabellen.ArtikelSchankzuordnung:
                    sProgramm = "ARTIKELSCHANKZUORDNUNG ";
                    break;
                case enumTabellen.ArtikelGruppen:
                    sProgramm = "ARTIKELGRUPPEN ";
                    break;
                case enumTabellen.ArtikelMixAndMatch:
                    sProgramm = "ARTIKELMIXANDMATCH ";
                    break;
                case enumTabellen.ArtikelPreisebenenBez:
                    sProgramm = "ARTIKELPREISEBENENBEZ ";
                    break;
                case enumTabellen.ArtikelKALK:
                    sProgramm = "ARTIKEL_KALK ";
                    break;
                case enumTabellen.ArtikelStornoGruende:
                    sProgramm = "ARTIKEL_STORNOGRUENDE ";
                    break;
                case enumTabellen.Warengruppen:
                    sProgramm = "WARENGRUPPEN ";
                    break;
                case enumTabellen.Warenhauptgruppen:
                    sProgramm = "WARENHAUPTGRUPPEN ";
                    break;
                case enumTabellen.Bediener:
                    sProgramm = "BEDIENERSTAMM ";
                    break;
                case enumTabellen.Betriebe:
                    sProgramm = "BETRIEBE ";
                    break;
                case enumTabellen.Chipgruppen:
                    sProgramm = "CHIPGRUPPEN ";
                    break;
                case enumTabellen.Chipdetails:
                    sProgramm = "CHIPDETAILS ";
                    break;
                case enumTabellen.Gaestekartei:
                    sProgramm = "GAESTEKARTEI ";
                    break;
                case enumTabellen.Gutscheine:
                    sProgramm = "GUTSCHEINE ";
                    break;
                case enumTabellen.InterneKonten:
                    sProgramm = "INTERNE_KONTEN ";
                    break;
                case enumTabellen.Karten:
                    sProgramm = "KARTEN ";
                    break;
                case enumTabellen.Kassabuch:
                    sProgramm = "KASSABUCH ";
                    break;
                case enumTabellen.Lager:
                    sProgramm = "LAGERSTAMM ";
                    break;
                case enumTabellen.Lieferanten:
                    sProgramm = "LIEFERANTENSTAMM ";
                    break;
                case enumTabellen.Reservierung:
                    sProgramm = "RESERVIERUNG ";
                    break;
                case enumTabellen.Tischgruppen:
                    sProgramm = "TISCHGRUPPEN ";
                    break;
                case enumTabellen.Zahlungsarten:
                    sProgramm = "ZAHLUNGSARTEN ";
                    break;
                case enumTabellen.Zimmer:
                    sProgramm = "ZIMMER ";
                    break;
                case enumTabellen.ZimmerTisch:
                    sProgramm = "ZIMMER_TISCH ";
                    break;
                case enumTabellen.AuswProtokoll:
                    sProgramm = "AUSW_PR ";
                    break;
                case enumTabellen.AuswArtikelstatistik:
                    sProgramm = "AUSW_AR ";
                    break;
                case enumTabellen.AuswWarengruppenstatistik:
                    sProgramm = "AUSW_WG ";
                    break;
                case enumTabellen.AuswTischgruppenstatistik:
                    sProgramm = "AUSW_TG ";
                    break;
                case enumTabellen.AuswZahlungsaufstellung:
                    sProgramm = "AUSW_ZA ";
                    break;
                case enumTabellen.AuswArbeitszeitauswertung:
                    sProgramm = "AUSW_ZE ";
                    break;
                case enumTabellen.AuswSteuerauswertung:
                    sProgramm = "AUSW_ST ";
                    break;
                case enumTabellen.Bedienerabrechnung:
                    sProgramm = "BED.ABR. ";
                    break;
                case enumTabellen.Tagesabschluss:
                    sProgramm = "TAGESABSCHLUSS ";
                    break;
                case enumTabellen.kahelp:
                    sProgramm = "KAHELP.DLL ";
                    break;
                case enumTabellen.Tischplan:
                    sProgramm = "TISCHPLAN ";
                    break;
                case enumTabellen.Wareneingangsbuch:
                    sProgramm = "WARENEINGANGSBUCH ";
                    break;
                case enumTabellen.InventurDifferenzenListe:
                    sProgramm = "INVENTURLISTE ";
                    break;
                case enumTabellen.LagerkorrBestandAbspeichern:
                    sProgramm = "LAGERKORR_BEST_ABSPEICHERN ";
                    break;
                case enumTabellen.Bestellvorschlag:
                    sProgramm = "BESTELLVORSCHLAG ";
                    break;
                case enumTabellen.ReportMRT:
                    sProgramm = "ReportMRT ";
                    break;
                case enumTabellen.KARZ:
                    sProgramm = "KARZSQL ";
                    break;
                case enumTabellen.Protokoll:
                    sProgramm = "Protokoll ";
                    break;
                case enumTabellen.Moduleinstellungen:
                    sProgramm = "Moduleinstellungen ";
                    break;
                // Unmatched values clear the prefix instead of keeping the previous one, so no
                // earlier section name leaks into the line.
                default:
                    sProgramm = string.Empty;
                    break;
            }
        }

        /// <summary>
        /// Positions the record on key "FA" and converts its fadatum field from yyMMdd to dd.MM.yy.
        /// A five-digit value is padded with a leading zero first so the two-digit year parses.
        /// </summary>
        private void Refresh_Kassendatum()
        {
            if (_recKafa != null)
            {
                // If the record is closed, sKassendatum keeps whatever value it had, possibly the
                // initial blanks.
                if (_recKafa.IsOpen)
                {
                    _recKafa["fakey"] = "FA";
                    _recKafa.Read(BtLib.Operation.GetEqual);
                    // ParseExact throws on a value that is not a valid yyMMdd date; the exception
                    // leaves _Logfiles_write before any line is written.
                    sKassendatum = DateTime.ParseExact(_recKafa["fadatum"].ToString().PadLeft(6, '0'), "yyMMdd", null).ToString("dd.MM.yy");
                }
            }
        }

        /// <summary>
        /// Rotates each log that exceeds 50 MB by renaming it to KALOG&lt;WSNR&gt;-yyMMdd.log in
        /// its own folder; the next write then creates a fresh file.
        /// </summary>
        private void Logfiles_check_size()
        {
            foreach (var p in sFileList)
            {
                try
                {
                    if (File.Exists(p))
                    {
                        FileInfo datei = new FileInfo(p);
                        // 52428800 is 50 × 1024 × 1024 bytes.
                        if (datei.Length > 52428800)  // Datei 50 MB
                        {
                            DateTime moment = DateTime.Now;
                            var p2 = datei.DirectoryName + @"\KALOG" + sMyWSNR + "-" + moment.ToString("yyMMdd") + ".log";
                            // An archive with today's name is deleted first because File.Move
                            // fails when the target exists. A second rotation on the same day
                            // therefore replaces the earlier archive.
                            if (File.Exists(p2))
                            {
                                File.Delete(p2);
                            }
                            File.Move(p, p2);
                        }
                    }
                }
                catch (System.Exception)
                {
                }
            }
        }

        /// <summary>
        /// The public overloads always pass true, so each call sets its own prefix from LogTab.
        /// </summary>
        public void Logfiles_write(enumTabellen LogTab, string Logtext)
        {
            this._Logfiles_write(LogTab, true, Logtext, enumLogModus.Standard, 0, string.Empty);
        }

        public void Logfiles_write(enumTabellen LogTab, string Logtext, enumLogModus modus)
        {
            this._Logfiles_write(LogTab, true, Logtext, modus, 0, string.Empty);
        }

        /// <summary>
        /// KassendatumYYMMDD is only used when no company record was given. It is a yyMMdd string
        /// and is padded to six digits like the record field.
        /// </summary>
        public void Logfiles_write(enumTabellen LogTab, string Logtext, enumLogModus modus, string KassendatumYYMMDD)
        {
            this._Logfiles_write(LogTab, true, Logtext, modus, 0, KassendatumYYMMDD);
        }

        /// <summary>
        /// Timeout only affects the box shown when a log file cannot be written; the line itself is
        /// written the same way.
        /// </summary>
        public void Logfiles_write(enumTabellen LogTab, string Logtext, enumLogModus modus, uint Timeout)
        {
            this._Logfiles_write(LogTab, true, Logtext, modus, Timeout, string.Empty);
        }

        /// <summary>
        /// TabelleEinstellen is false when the message-box methods have already set the prefix,
        /// which avoids setting it twice. Rotation and the register date are refreshed on every
        /// call.
        /// </summary>
        private void _Logfiles_write(enumTabellen LogTab, bool TabelleEinstellen, string Logtext, enumLogModus modus, uint Timeout, string KassendatumYYMMDD)
        {
            if (TabelleEinstellen)
                Tabelle_einstellen(LogTab);

            Logfiles_check_size();

            string Text = Logtext;
            // The time is taken once, before the loop, so both files get an identical timestamp
            // even if one of them needs retries.
            DateTime Datetime = DateTime.Now;
            string sDatum;
            string sZeit;
            string line = string.Empty;

            if (_recKafa != null)
                Refresh_Kassendatum();
            else
            {
                // An empty argument leaves sKassendatum unchanged, so the last date passed in, or
                // the initial blanks, stay in the KD: column.
                if (KassendatumYYMMDD != string.Empty)
                    sKassendatum = DateTime.ParseExact(KassendatumYYMMDD.PadLeft(6, '0'), "yyMMdd", null).ToString("dd.MM.yy");
            }

            foreach (var sFile in sFileList)
            {
                // A line looks like "CD:<clock date> KD:<register date> HH:mm:ss,ff
                // <prefix><text>". The time has hundredths of a second, and the message-box modes
                // insert "Messagebox: " and, for answers, "Antwort: " around the prefix.
                sDatum = Datetime.ToString("dd.MM.yy");
                sZeit = Datetime.ToString("HH:mm:ss,ff");

                // Every modus name equals 0, 1 or 2, so exactly one case matches and line is
                // always rebuilt for the current file.
                switch (modus)
                {
                    case enumLogModus.Standard:
                        line = "CD:" + sDatum + " KD:" + sKassendatum + " " + sZeit + "      " + sProgramm + Text;
                        break;

                    case enumLogModus.Messagebox:
                        line = "CD:" + sDatum + " KD:" + sKassendatum + " " + sZeit + "      Messagebox: " + sProgramm + Text;
                        break;

                    case enumLogModus.MessageboxAntwort:
                        line = "CD:" + sDatum + " KD:" + sKassendatum + " " + sZeit + "      Messagebox: " + sProgramm + "Antwort: " + Text;
                        break;
                }

                // Each file is tried up to 100 times in a tight loop with no pause, so a briefly
                // locked file usually succeeds on a later attempt. Success breaks out at once.
                int count = 0;
                while (count < 100)
                {
                    count++;
                    try
                    {
                        // The file is opened in append mode and created if missing, using Windows
                        // code page 1252 so German umlauts are stored as single bytes.
                        StreamWriter TextFile = new StreamWriter(sFile, true, Encoding.GetEncoding(1252));
                        TextFile.WriteLine(line);
                        TextFile.Close();
                        break;
                    }
                    catch
                    {
                        // Only the 100th failure reports the problem. The report itself is not
                        // logged, and the loop then moves on to the next file, so one unwritable
                        // path does not stop the other.
                        if (count == 100)
                        {
                            sMessageText = "Schreibfehler Logbuch: " + sFile;
                            // A zero timeout shows a standard box that waits for the user; any
                            // other value goes to clsMessageBoxEx with the timeout.
                            if (Timeout == 0)
                                MessageBox.Show(sMessageText, "", MessageBoxButtons.OK);
                            else
                                clsMessageBoxEx.Show(sMessageText, "", MessageBoxButtons.OK, Timeout);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The overloads default to OK only, no timeout, first button as default and no topmost
        /// owner.
        /// </summary>
        public DialogResult Show_MessageBox(enumTabellen LogTab, string MessageText)
        {
            return this._Show_MessageBox(LogTab, MessageText, MessageBoxButtons.OK, 0, 0, false);
        }

        public DialogResult Show_MessageBox(enumTabellen LogTab, string MessageText, MessageBoxButtons buttons)
        {
            return this._Show_MessageBox(LogTab, MessageText, buttons, 0, 0, false);
        }

        public DialogResult Show_MessageBox(enumTabellen LogTab, string MessageText, MessageBoxButtons buttons, bool TopMost)
        {
            return this._Show_MessageBox(LogTab, MessageText, buttons, 0, 0, TopMost);
        }

        public DialogResult Show_MessageBox(enumTabellen LogTab, string MessageText, MessageBoxButtons buttons, uint Timeout)
        {
            return this._Show_MessageBox(LogTab, MessageText, buttons, 0, Timeout, false);
        }

        /// <summary>
        /// defaultButton is 1-based: 2 and 3 select the second and third button, and any other
        /// value, including 0, keeps the first.
        /// </summary>
        public DialogResult Show_MessageBox(enumTabellen LogTab, string MessageText, MessageBoxButtons buttons, uint defaultButton, uint Timeout)
        {
            return this._Show_MessageBox(LogTab, MessageText, buttons, defaultButton, Timeout, false);
        }

        /// <summary>
        /// Logs the text before showing the box, then logs the answer, so the log shows a question
        /// even when the box never returns. Both writes pass false because the prefix is set once
        /// at the start.
        /// </summary>
        private DialogResult _Show_MessageBox(enumTabellen LogTab, string MessageText, MessageBoxButtons buttons, uint defaultButton, uint Timeout, bool TopMost)
        {
            Tabelle_einstellen(LogTab);
            this._Logfiles_write(LogTab, false, MessageText, enumLogModus.Messagebox, Timeout, string.Empty);
            MessageBoxDefaultButton button = MessageBoxDefaultButton.Button1;

            if (defaultButton == 2)
                button = MessageBoxDefaultButton.Button2;

            if (defaultButton == 3)
                button = MessageBoxDefaultButton.Button3;

            // TopMost is honoured only without a timeout; with a timeout the box goes through
            // clsMessageBoxEx, which receives no owner.
            if (Timeout == 0)
            {
                // A new Form with TopMost set serves as the owner so the box comes to the front.
                // It is never shown or disposed here.
                if (TopMost)
                    result = MessageBox.Show(new Form() { TopMost = true }, MessageText, string.Empty, buttons, MessageBoxIcon.Asterisk, button);
                else
                    result = MessageBox.Show(MessageText, string.Empty, buttons, MessageBoxIcon.Asterisk, button);
            }
            else
            {
                result = clsMessageBoxEx.Show(MessageText, string.Empty, buttons, MessageBoxIcon.Asterisk, button, Timeout);
            }

            // The answer is logged by its enum name, for example "Messagebox: ARTIKELSTAMM
            // Antwort: Yes".
            this._Logfiles_write(LogTab, false, result.ToString(), enumLogModus.MessageboxAntwort, Timeout, string.Empty);
            return result;
        }

        public DialogResult Show_MessageBox_Exception(enumTabellen LogTab, System.Exception ex)
        {
            return this._Show_MessageBox_Exception(LogTab, ex, MessageBoxButtons.OK, 0);
        }

        public DialogResult Show_MessageBox_Exception(enumTabellen LogTab, System.Exception ex, MessageBoxButtons buttons)
        {
            return this._Show_MessageBox_Exception(LogTab, ex, buttons, 0);
        }

        public DialogResult Show_MessageBox_Exception(enumTabellen LogTab, System.Exception ex, MessageBoxButtons buttons, uint Timeout)
        {
            return this._Show_MessageBox_Exception(LogTab, ex, buttons, Timeout);
        }

        /// <summary>
        /// The log entry and the box share one text. The embedded newline splits the entry so the
        /// stack trace appears on lines of its own in the file, without the date prefix.
        /// </summary>
        private DialogResult _Show_MessageBox_Exception(enumTabellen LogTab, System.Exception ex, MessageBoxButtons buttons, uint Timeout)
        {
            Tabelle_einstellen(LogTab);
            // StackTrace is null for an exception that was never thrown; string concatenation then
            // simply adds nothing after the newline.
            sMessageText = "Exception: " + ex.Message + " \n" + ex.StackTrace;
            this._Logfiles_write(LogTab, false, sMessageText, enumLogModus.Messagebox, Timeout, string.Empty);
            if (Timeout == 0)
                result = MessageBox.Show(sMessageText, "", buttons);
            else
                result = clsMessageBoxEx.Show(sMessageText, "", buttons, Timeout);

            this._Logfiles_write(LogTab, false, result.ToString(), enumLogModus.MessageboxAntwort, Timeout, string.Empty);
            return result;
        }

        public DialogResult Show_MessageBox_PSQLException(enumTabellen LogTab, PsqlException pex)
        {
            return this._Show_MessageBox_PSQLException(LogTab, pex, MessageBoxButtons.OK, 0);
        }

        // Aufrufer, die die PsqlException als Exception übergeben
        public DialogResult Show_MessageBox_PSQLException(enumTabellen LogTab, System.Exception pex, MessageBoxButtons buttons)
        {
            // The cast throws InvalidCastException for any other exception type before anything is
            // logged or shown. A null argument passes the cast and fails later when its Number is
            // read.
            return this._Show_MessageBox_PSQLException(LogTab, (PsqlException)pex, buttons, 0);
        }

        public DialogResult Show_MessageBox_PSQLException(enumTabellen LogTab, PsqlException pex, MessageBoxButtons buttons)
        {
            return this._Show_MessageBox_PSQLException(LogTab, pex, buttons, 0);
        }

        public DialogResult Show_MessageBox_PSQLException(enumTabellen LogTab, PsqlException pex, MessageBoxButtons buttons, uint Timeout)
        {
            return this._Show_MessageBox_PSQLException(LogTab, pex, buttons, Timeout);
        }

        /// <summary>
        /// Same sequence as the general exception handler, with the Pervasive error number added
        /// after the type name so the log records the database status code.
        /// </summary>
        private DialogResult _Show_MessageBox_PSQLException(enumTabellen LogTab, PsqlException pex, MessageBoxButtons buttons, uint Timeout)
        {
            Tabelle_einstellen(LogTab);
            sMessageText = "PsqlException " + pex.Number.ToString() + ": " + pex.Message + " \n" + pex.StackTrace;
            this._Logfiles_write(LogTab, false, sMessageText, enumLogModus.Messagebox, Timeout, string.Empty);

            if (Timeout == 0)
                result = MessageBox.Show(sMessageText, "", buttons);
            else
                result = clsMessageBoxEx.Show(sMessageText, "", buttons, Timeout);

            this._Logfiles_write(LogTab, false, result.ToString(), enumLogModus.MessageboxAntwort, Timeout, string.Empty);
            return result;
        }

        public DialogResult Show_MessageBox_BtrieveException(enumTabellen LogTab, BtLib.Exception bex)
        {
            return this._Show_MessageBox_BtrieveException(LogTab, bex, MessageBoxButtons.OK, 0);
        }

        public DialogResult Show_MessageBox_BtrieveException(enumTabellen LogTab, BtLib.Exception bex, MessageBoxButtons buttons)
        {
            return this._Show_MessageBox_BtrieveException(LogTab, bex, buttons, 0);
        }

        public DialogResult Show_MessageBox_BtrieveException(enumTabellen LogTab, BtLib.Exception bex, MessageBoxButtons buttons, uint Timeout)
        {
            return this._Show_MessageBox_BtrieveException(LogTab, bex, buttons, Timeout);
        }

        /// <summary>
        /// Same sequence again, with the BtLib error code added after the type name. The box title
        /// stays empty, and the text alone identifies the source.
        /// </summary>
        private DialogResult _Show_MessageBox_BtrieveException(enumTabellen LogTab, BtLib.Exception bex, MessageBoxButtons buttons, uint Timeout)
        {
            Tabelle_einstellen(LogTab);
            sMessageText = "BtLib.Exception " + bex.ErrorCode.ToString() + ": " + bex.Message + " \n" + bex.StackTrace;
            this._Logfiles_write(LogTab, false, sMessageText, enumLogModus.Messagebox, Timeout, string.Empty);
            if (Timeout == 0)
                result = MessageBox.Show(sMessageText, "", buttons);
            else
                result = clsMessageBoxEx.Show(sMessageText, "", buttons, Timeout);

            // The answer is logged even when the box uses a timeout, so the log records whatever
            // DialogResult clsMessageBoxEx returns in that case.
            this._Logfiles_write(LogTab, false, result.ToString(), enumLogModus.MessageboxAntwort, Timeout, string.Empty);
            return result;
        }
    }
}

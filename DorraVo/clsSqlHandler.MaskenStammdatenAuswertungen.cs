/*
 * Opens the program's master-data, settings and report dialogs as modal windows, finds a free
 * operator number, and rewrites the table-layout tables. Each Show method keeps one form per
 * field. On the first call it creates the form and registers it with formAddClosingEvent; on later
 * calls it restores the form's earlier size, location and window state. It then stores the
 * caller's station flag in bWSistKassenplatz, shows the form modally and calls
 * help.BtrieveIndexNumber0 once the form has closed. Results such as iArtRetVal,
 * sGaestekarteiRetVal and the export dates are copied into fields for the caller to read
 * afterwards. The report forms are shared, so whichever method creates one first fixes its
 * constructor flags for every later caller.
 */
using System;
using System.Linq;
using System.Threading;
using System.Collections.Generic;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;

using KAFAEAGSQL;
using KAFAEAPSQL;
using KAFANRSQL;
using KAFAUPSQL;
using KAFASTSQL;
using KAFAWAESQL;
using KAARSQL;
using KABDSQL;
using KABESQL;
using KACDSQL;
using KACGSQL;
using KAGASQL;
using KAKASQL;
using KAKISQL;
using KALASQL;
using KALISQL;
using KATGSQL;
using KAWGSQL;
using KAWHSQL;
using KAZASQL;
using ZENLAVIO;
using KAPRARSQL;
using KAPRWGSQL;
using KAPRSTSQL;
using KAPRTGSQL;
using KAPRZASQL;
using KAPRZESQL;
using KAPRBASQL;
using KAPRTASQL;
using TELDANIA;
using KAWEBASQL;
using KAWEBVSQL;
using KAWEIVSQL;
using Tischplan;
using KAGSSQL;
using KAKBSQL;

namespace DorraVo
{
    public partial class clsSqlHandler
    {
        /// <summary>
        /// Returns the lowest free number from 1 to 9999 as text, or string.Empty if every number
        /// is taken. Index picks the entry whose format decides the search range and must be a
        /// valid index into ListBed. Example: with ListBed {"01","02","4A"} and Index 0, 1 and 2
        /// are found as "01" and "02", so "3" is returned unpadded. With Index 2 the search jumps
        /// to 50 and returns "50".
        /// </summary>
        private string BedienerNeueNr(List<string> ListBed, int Index)
        {
            // Counting starts at 1, so 0 is never returned even when it is free.
            int iTemp = 1;
            while (iTemp <= 9999)
            {
                // The reserved numbers 10, 98 and 99 are skipped before any other test, so they
                // are never returned.
                if ((iTemp == 10 || iTemp == 98 || iTemp == 99)) // Nicht 10, 98 und 99 (Reservierung für Hoflieferanten und Personalverkauf)
                {
                    // Diese Nummern sind Reserviert und dürfen nicht vergeben werden
                }
                else if (!(
                       ListBed[Index].StartsWith("0")
                    || ListBed[Index].StartsWith("1")
                    || ListBed[Index].StartsWith("2")
                    || ListBed[Index].StartsWith("3")
                    || ListBed[Index].StartsWith("4")
                    || ListBed[Index].StartsWith("5")
                    || ListBed[Index].StartsWith("6")
                    || ListBed[Index].StartsWith("7")
                    || ListBed[Index].StartsWith("8")
                    || ListBed[Index].StartsWith("9")
                    || ListBed[Index].StartsWith("X")) && iTemp < 50)
                {
                    // Setting 49 and then incrementing at the end of the loop moves the search
                    // straight to 50. The prefix test looks at the same entry on every pass and
                    // does not depend on iTemp, so only the iTemp < 50 part decides whether this
                    // branch runs.
                    iTemp = 49;
                    // Wenn die neue Nummer dem Aufbau der alten Nummer nicht entspricht (z.B. Erlaubt sind: 04, 05, 06; Verboten sind: 4A, 5B, 6C) soll die Suche direkt in den dreistelligen Bereich springen
                }
                else if (!ListBed.Contains(iTemp.ToString()) && !ListBed.Contains(iTemp.ToString().PadLeft(2, '0')))
                {
                    // Wenn die neue Nummer NOCH NICHT vergeben ist, soll die Suche logischerweise beendet werden
                    return iTemp.ToString();
                }
                // This is reached after a skipped reserved number, after the jump to 49, or when
                // either spelling of the number is already in the list.
                ++iTemp;
            }
            // Every number from 1 to 9999 is reserved or in use.
            return string.Empty;
        }
        /// <summary>
        /// Rewrites the table-layout tables in place with a shared command. The first failing
        /// statement logs its message under IXVAZA and ends the run with false. Statements already
        /// run are not undone here.
        /// </summary>
        private bool TischplanNeu(PsqlConnection _conIxvaza)
        {
            // The statements run in a fixed order that matters. The new zusatzelement column must
            // exist before it is filled, and the size swap reads tischbutton and tischrund before
            // tischbutton is dropped and tischrund is changed to BIT. The schema is not checked
            // first, so running this on tables that were already rewritten fails at the first
            // ALTER and returns false.
            try
            {
                sStatusText = "Tischplan umschreiben";
                // The status text is set first so the splash screen can show it. A new splash
                // thread starts only when no splash is open; as a background thread it does not
                // keep the process alive.
                if (splash == null)
                {
                    splashthread = new Thread(ShowSplashScreen);
                    splashthread.IsBackground = true;
                    splashthread.Start();
                }
                
                // cmd is a shared command, so its parameters from earlier use are cleared before
                // the plain statements below run.
                cmd.Connection = _conIxvaza;
                cmd.Parameters.Clear();
                // CommandTimeout is counted in seconds, so each statement may run for up to 60000
                // seconds before it times out.
                cmd.CommandTimeout = 60000;

                sSQL = "ALTER TABLE katpsqltipl ADD zusatzelement BIT NOT NULL";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Swaps width and height on rows that are round or are not table buttons. It runs
                // before the tischbutton column is dropped.
                sSQL = "UPDATE katpsqltipl SET sizew = sizeh, sizeh = sizew WHERE tischrund = 1 OR tischbutton = 0";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "UPDATE katpsqltipl SET schriftart = 'Microsoft Sans Serif'";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // FLOOR drops the fractional part of the font size, for example 8.25 becomes 8.
                sSQL = "UPDATE katpsqltipl SET schriftgroesse = FLOOR(schriftgroesse)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Marks extra layout elements by their buttontag prefix, using the zusatzelement
                // column added at the start of this method.
                sSQL = "UPDATE katpsqltipl SET zusatzelement = 1 WHERE buttontag LIKE 'Zusatzelement%'";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "ALTER TABLE katpsqltipl MODIFY sichtbar BIT";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "ALTER TABLE katpsqltipl MODIFY tischrund BIT";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "ALTER TABLE katpsqltipl MODIFY winkel INTEGER DEFAULT 0 NOT NULL";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Removes the bezeichnung, tischbutton and tischkomma columns in turn; nothing
                // here reads them after this point.
                sSQL = "ALTER TABLE katpsqltipl DROP COLUMN bezeichnung";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "ALTER TABLE katpsqltipl DROP COLUMN tischbutton";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "ALTER TABLE katpsqltipl DROP COLUMN tischkomma";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "UPDATE katpsqlraum SET raumschriftart = 'Microsoft Sans Serif'";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "UPDATE katpsqlraum SET schriftgroesse = FLOOR(schriftgroesse)";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "ALTER TABLE katpsqllabel MODIFY labelkursiv BIT";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "ALTER TABLE katpsqllabel MODIFY labelfett BIT";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "ALTER TABLE katpsqllabel MODIFY gedreht BIT";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "ALTER TABLE katpsqlbitm ADD sizemode INT DEFAULT 0 NOT NULL";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                // Drops the katpsqltizu table as the last step, after the katpsqlraum,
                // katpsqllabel and katpsqlbitm tables have been updated.
                sSQL = "DROP TABLE katpsqltizu;";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                return true;
            }
            catch (PsqlException e)
            {
                // PsqlException is caught before the general Exception, but both paths do the same
                // work: close the splash, log e.Message under IXVAZA and return false.
                StopSplashScreen();

                log.Logfiles_write(kalog.clsKalog.enumTabellen.IXVAZA, e.Message, kalog.clsKalog.enumLogModus.Protimess);
                return false;
            }
            catch (Exception e)
            {
                StopSplashScreen();

                log.Logfiles_write(kalog.clsKalog.enumTabellen.IXVAZA, e.Message, kalog.clsKalog.enumLogModus.Protimess);
                return false;
            }
            finally
            {
                // The finally block closes the splash on every path, so on failure
                // StopSplashScreen runs both here and in the catch block.
                StopSplashScreen();
            }
        }
        /// <summary>
        /// Sets up the form, shows it and tidies up in the order every Show method in this class
        /// follows. After the dialog closes, iArtRetVal becomes 1111 if the form set bArtikeldatei2
        /// and 0 otherwise. If the form set bWawiNecta_refresh, the product-group, layout and stock
        /// text files are written again.
        /// </summary>
        public void ShowEinstAllg(bool WSistKassenplatz)
        {
            // The station flag is stored before the form is created or shown.
            bWSistKassenplatz = WSistKassenplatz;

            // Only the first call creates the form and registers its closing handler. Later calls
            // reuse the same instance and restore its earlier size, location and window state.
            if (frmKafaEAg == null)
            {
                frmKafaEAg = new formKAFAEAGSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKafaEAg);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKafaEAg);
            }
            // _formParent is set on every call, not only when the form is created, so a changed
            // formParent reaches a reused form too.
            frmKafaEAg._formParent = formParent;

            frmKafaEAg.ShowDialog();

            // iArtRetVal is overwritten on every call, so any earlier value is lost.
            if (frmKafaEAg.bArtikeldatei2) iArtRetVal = 1111; else iArtRetVal = 0;
            if (frmKafaEAg.bWawiNecta_refresh)
            {
                help.Write_warengruppen_txt();
                help.Write_Layout_txt();
                help.Write_Lager_txt();
            }
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the document-number settings form, using the same create-or-reuse, modal-show and
        /// BtrieveIndexNumber0 steps as ShowEinstAllg, and returns nothing.
        /// </summary>
        public void ShowBelegnummern(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKafaNr == null)
            {
                frmKafaNr = new formKAFANRSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKafaNr);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKafaNr);
            }
            frmKafaNr._formParent = formParent;

            frmKafaNr.ShowDialog();

            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the password form in the same way and leaves no result in a field.
        /// </summary>
        public void ShowPasswoerter(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKafaUp == null)
            {
                frmKafaUp = new formKAFAUPSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKafaUp);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKafaUp);
            }
            frmKafaUp._formParent = formParent;

            frmKafaUp.ShowDialog();

            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the tax-table form in the same way and leaves no result in a field.
        /// </summary>
        public void ShowSteuertabelle(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKafaSt == null)
            {
                frmKafaSt = new formKAFASTSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKafaSt);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKafaSt);
            }
            frmKafaSt._formParent = formParent;

            frmKafaSt.ShowDialog();

            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the currency form in the same way and leaves no result in a field.
        /// </summary>
        public void ShowWaehrungen(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKafaWae == null)
            {
                frmKafaWae = new formKAFAWAESQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKafaWae);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKafaWae);
            }
            frmKafaWae._formParent = formParent;

            frmKafaWae.ShowDialog();

            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Also adjusts the main window if the dialog switched full-screen mode.
        /// </summary>
        public void ShowEinstArbPlatz(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            // help.Vollbild is read before the dialog so it can be compared afterwards.
            bool IntVollbild = help.Vollbild;

            if (frmKafaEAp == null)
            {
                frmKafaEAp = new formKAFAEAPSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKafaEAp);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKafaEAp);
            }
            frmKafaEAp._formParent = formParent;

            frmKafaEAp.ShowDialog();

            // The window state changes only if the setting changed in the dialog. If it was on
            // before and is now off, the main window goes back to Normal; if it was off and is now
            // on, the window is maximized.
            if (help.Vollbild != IntVollbild)
            {
                if (IntVollbild == true)
                {
                    formParent.WindowState = FormWindowState.Normal;
                }
                else
                {
                    formParent.WindowState = FormWindowState.Maximized;
                }
            }

            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the article form through form_show instead of ShowDialog and copies its
        /// ReturnValue into iArtRetVal.
        /// </summary>
        public void ShowArtikel(bool WSistKassenplatz, bool AufrufAusBoniersystem, int StartModus, int PasswortEbeneAktiv)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKaar == null)
            {
                frmKaar = new formKAARSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, true);
                formAddClosingEvent(frmKaar);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaar);
            }
            // bStandardModus is static, so it applies to every instance of the article form. A
            // StartModus of 0, 1 or 2 turns it on; 3 or higher turns it off.
            if (StartModus <= 2) formKAARSQL.bStandardModus = true; else formKAARSQL.bStandardModus = false;
            frmKaar.iPasswortEbeneAktiv = PasswortEbeneAktiv;
            frmKaar._formParent = formParent;
            // The form is told whether the call came from the ordering screen; any other call is
            // passed as Unknown, with zeros and an empty string for the other arguments.
            frmKaar.form_show((AufrufAusBoniersystem ? formKAARSQL.AufrufAus.Boniersystem : formKAARSQL.AufrufAus.Unknown), 0, 0, string.Empty);

            iArtRetVal = frmKaar.ReturnValue;
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the product-group form. Afterwards iArtRetVal becomes 1100 if the form set
        /// bArtikeldatei2 and 0 otherwise.
        /// </summary>
        public void ShowWarengruppen(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKawg == null)
            {
                frmKawg = new formKAWGSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKawg);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKawg);
            }
            frmKawg._formParent = formParent;

            frmKawg.ShowDialog();

            if (frmKawg.bArtikeldatei2) iArtRetVal = 1100; else iArtRetVal = 0;
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the main product-group form in the standard way and leaves no result in a field.
        /// </summary>
        public void ShowWarenhauptgruppen(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKawh == null)
            {
                frmKawh = new formKAWHSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKawh);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKawh);
            }
            frmKawh._formParent = formParent;
            frmKawh.ShowDialog();
           
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the operator form through form_show and passes Code straight to it.
        /// </summary>
        public void ShowBediener(bool WSistKassenplatz, string Code)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKabd == null)
            {
                frmKabd = new formKABDSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKabd);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKabd);
            }
            frmKabd._formParent = formParent;
            frmKabd.form_show(Code);
            
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the form for businesses in the standard way and leaves no result in a field.
        /// </summary>
        public void ShowBetriebe(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKabe == null)
            {
                frmKabe = new formKABESQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKabe);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKabe);
            }
            frmKabe._formParent = formParent;
            frmKabe.ShowDialog();
            
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the chip-details form. ShowGaestekartei uses the same frmKacd instance, so
        /// whichever method creates it first fixes the last constructor flag: true here, false
        /// there.
        /// </summary>
        public void ShowChipdetails(bool WSistKassenplatz, long ChipNr)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKacd == null)
            {
                frmKacd = new formKACDSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, true);
                formAddClosingEvent(frmKacd);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKacd);
            }
            frmKacd._formParent = formParent;
            // A ChipNr of 0 opens the form as called from an unknown source; any other number
            // opens it as called from the guest file for that chip.
            if (ChipNr == 0) frmKacd.form_show(formKACDSQL.AufrufAus.Unknown, ChipNr); else frmKacd.form_show(formKACDSQL.AufrufAus.Gaestekartei, ChipNr);
            
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the chip-group form in the standard way and leaves no result in a field.
        /// </summary>
        public void ShowChipgruppen(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKacg == null)
            {
                frmKacg = new formKACGSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKacg);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKacg);
            }
            frmKacg._formParent = formParent;
            frmKacg.ShowDialog();
            
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the guest-file form, which receives the chip-details form in its constructor, so
        /// frmKacd is created first if it does not exist yet.
        /// </summary>
        public void ShowGaestekartei(bool WSistKassenplatz, bool AufrufAusBoniersystem, int PasswortEbeneAktiv)
        {
            bWSistKassenplatz = WSistKassenplatz;

            // frmKacd is only created here, never shown or resized, because the guest-file form
            // uses it.
            if (frmKacd == null)
            {
                frmKacd = new formKACDSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, false);
                formAddClosingEvent(frmKacd);
            }
            if (frmKaga == null)
            {
                frmKaga = new formKAGASQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, frmKacd);
                formAddClosingEvent(frmKaga);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaga);
            }
            frmKaga._formParent = formParent;

            frmKaga.form_show(AufrufAusBoniersystem, PasswortEbeneAktiv);

            // sGaestekarteiRetVal is updated only for calls from the ordering screen; otherwise it
            // keeps its earlier value.
            if (AufrufAusBoniersystem) sGaestekarteiRetVal = frmKaga.Kurzbezeichnung;
            
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the card form in the standard way and leaves no result in a field.
        /// </summary>
        public void ShowKarten(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKaka == null)
            {
                frmKaka = new formKAKASQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKaka);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaka);
            }
            frmKaka._formParent = formParent;
            frmKaka.ShowDialog();
            
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the internal-accounts form in the standard way and leaves no result in a field.
        /// </summary>
        public void ShowInterneKonten(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKaki == null)
            {
                frmKaki = new formKAKISQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKaki);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaki);
            }
            frmKaki._formParent = formParent;
            frmKaki.ShowDialog();
            
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the stock form in the standard way and leaves no result in a field.
        /// </summary>
        public void ShowLager(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKala == null)
            {
                frmKala = new formKALASQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKala);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKala);
            }
            frmKala._formParent = formParent;
            frmKala.ShowDialog();
            
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the supplier form in the standard way and leaves no result in a field.
        /// </summary>
        public void ShowLieferanten(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKali == null)
            {
                frmKali = new formKALISQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKali);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKali);
            }
            frmKali._formParent = formParent;
            frmKali.ShowDialog();
            
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the table-group form in the standard way and leaves no result in a field.
        /// </summary>
        public void ShowTischgruppen(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKatg == null)
            {
                frmKatg = new formKATGSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKatg);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKatg);
            }
            frmKatg._formParent = formParent;
            frmKatg.ShowDialog();
            
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the payment-type form in the standard way and leaves no result in a field.
        /// </summary>
        public void ShowZahlungsarten(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKaza == null)
            {
                frmKaza = new formKAZASQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKaza);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaza);
            }
            frmKaza._formParent = formParent;
            frmKaza.ShowDialog();
            
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the protocol report. If the user asked for a correction, this method then runs a
        /// correction day-close for the chosen date range.
        /// </summary>
        public void ShowAuswProtokoll(bool WSistKassenplatz, bool ShowGUI, int PasswortEbene)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKapr == null)
            {
                // ShowGUI takes effect only if this call creates frmKapr. Other methods create it
                // with false, and a form created there keeps that setting.
                frmKapr = new formZENLAVIO(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, ShowGUI);
                formAddClosingEvent(frmKapr);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKapr);
            }
            frmKapr._formParent = formParent;

            frmKapr.form_show(PasswortEbene);
            // bKaprKorr is set before the day-close runs because ShowAuswTagesabschluss passes it
            // to the day-close form.
            bKaprKorr = frmKapr.Korr;

            try
            {
                // The correction day-close runs with password level 1, no automatic day change, no
                // call from the transfer program and no data export. It prints one copy, and its
                // dates are formatted as two-digit year, month and day.
                if (frmKapr.Korr) ShowAuswTagesabschluss(WSistKassenplatz, 1, false, false, false, frmKapr.KorrDatumVon.ToString("yyMMdd"), frmKapr.KorrDatumBis.ToString("yyMMdd"), true, 1);
            }
            catch
            {
            }
            finally
            {
                // Any exception from the correction day-close is swallowed. The flag is always
                // reset here, so later day-close calls do not run in correction mode.
                bKaprKorr = false;
            }
            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the article statistics using the stored password level iPasswortEbeneAktiv, not a
        /// parameter.
        /// </summary>
        public void ShowAuswArtikelstatistik(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKaprAr == null)
            {
                frmKaprAr = new formKAPRARSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKaprAr);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaprAr);
            }
            frmKaprAr._formParent = formParent;

            frmKaprAr.form_show(iPasswortEbeneAktiv);

            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the product-group statistics, whose form is built with the shared protocol form,
        /// so frmKapr is created first (with false) if it does not exist yet.
        /// </summary>
        public void ShowAuswWarengruppenstatistik(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKapr == null)
            {
                frmKapr = new formZENLAVIO(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, false);
                formAddClosingEvent(frmKapr);
            }
            if (frmKaprWg == null)
            {
                frmKaprWg = new formKAPRWGSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, frmKapr);
                formAddClosingEvent(frmKaprWg);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaprWg);
            }
            frmKaprWg._formParent = formParent;

            frmKaprWg.form_show(iPasswortEbeneAktiv);

            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the table-group statistics with the stored password level.
        /// </summary>
        public void ShowAuswTischgruppenstatistik(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKaprTg == null)
            {
                frmKaprTg = new formKAPRTGSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKaprTg);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaprTg);
            }
            frmKaprTg._formParent = formParent;

            frmKaprTg.form_show(iPasswortEbeneAktiv);

            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the payment summary. ShowGUI takes effect only if this call creates frmKaprZa;
        /// otherwise the form keeps the flag it was first built with.
        /// </summary>
        public void ShowAuswZahlungsaufstellung(bool WSistKassenplatz, bool ShowGUI)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKaprZa == null)
            {
                frmKaprZa = new formKAPRZASQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, ShowGUI);
                formAddClosingEvent(frmKaprZa);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaprZa);
            }
            frmKaprZa._formParent = formParent;

            frmKaprZa.form_show(iPasswortEbeneAktiv);

            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the working-time report with the stored password level.
        /// </summary>
        public void ShowAuswArbeitszeitauswertung(bool WSistKassenplatz)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKaprZe == null)
            {
                frmKaprZe = new formKAPRZESQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent);
                formAddClosingEvent(frmKaprZe);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaprZe);
            }
            frmKaprZe._formParent = formParent;
            frmKaprZe.form_show(iPasswortEbeneAktiv);

            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Opens the tax report. ShowGUI takes effect only if this call creates frmKaprSt.
        /// </summary>
        public void ShowAuswSteuerauswertung(bool WSistKassenplatz, bool ShowGUI)
        {
            bWSistKassenplatz = WSistKassenplatz;

            if (frmKaprSt == null)
            {
                frmKaprSt = new formKAPRSTSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, ShowGUI);
                formAddClosingEvent(frmKaprSt);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaprSt);
            }
            frmKaprSt._formParent = formParent;

            frmKaprSt.form_show(iPasswortEbeneAktiv);

            help.BtrieveIndexNumber0();
        }
        /// <summary>
        /// Runs the operator settlement. Its form needs the protocol, inventory, payment and tax
        /// forms, so each is created first (with false) if it does not exist yet.
        /// </summary>
        public void ShowAuswBedienerabrechnung(bool WSistKassenplatz, int PasswortEbene, int AufrufAus, string DatumVonYYMMDD, string DatumBisYYMMDD, int BedNr, bool AusgabeDrucker, int AnzahlAusdrucke, int BonsteuerungAktiv)
        {
            bWSistKassenplatz = WSistKassenplatz;
            // The call source is also kept in iBedAbrAufrufAus for code outside this method.
            iBedAbrAufrufAus = AufrufAus;

            if (frmKapr == null)
            {
                frmKapr = new formZENLAVIO(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, false);
                formAddClosingEvent(frmKapr);
            }
            if (frmKaweIv == null)
            {
                frmKaweIv = new formKAWEIVSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, false);
                formAddClosingEvent(frmKaweIv);
            }
            if (frmKaprZa == null)
            {
                frmKaprZa = new formKAPRZASQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, false);
                formAddClosingEvent(frmKaprZa);
            }
            if (frmKaprSt == null)
            {
                frmKaprSt = new formKAPRSTSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, false);
                formAddClosingEvent(frmKaprSt);
            }
            if (frmKaprBa == null)
            {
                // The operator settlement form gets true here but false when
                // ShowAuswTagesabschluss creates it first. Whichever method creates it first fixes
                // that flag.
                frmKaprBa = new formKAPRBASQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, frmKapr, frmKaweIv, frmKaprZa, frmKaprSt, true);
                formAddClosingEvent(frmKaprBa);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaprBa);
            }
            frmKaprBa._formParent = formParent;

            frmKaprBa.form_show(PasswortEbene, AufrufAus, DatumVonYYMMDD, DatumBisYYMMDD, BedNr, AusgabeDrucker, AnzahlAusdrucke, BonsteuerungAktiv);

            help.BtrieveIndexNumber0();

            // These three results are read only after form_show returns and overwrite the earlier
            // values in the fields.
            sFidelioBedAbgerechnet = frmKaprBa.FidelioBedAbgerechnet;
            sFidelioDatumVon = frmKaprBa.FidelioDatumVon;
            sFidelioDatumBis = frmKaprBa.FidelioDatumBis;
        }
        /// <summary>
        /// Runs the day-close. It builds the form chain, shows the day-close form, then turns the
        /// form's outcome into _TagesabschlussRueckgabe and copies the export settings into fields.
        /// </summary>
        public void ShowAuswTagesabschluss(bool WSistKassenplatz, int PasswortEbene, bool AutomTageswechsel, bool AufrufAusTransProg, bool Datenexport, string DatumVonYYMMDD, string DatumBisYYMMDD, bool AusgabeDrucker, int AnzahlAusdrucke)
        {
            // A call from the transfer program always includes the data export, whatever was
            // passed in.
            if (AufrufAusTransProg) Datenexport = true;
            // The result is reset first so an earlier outcome cannot remain when the dialog does
            // nothing.
            _TagesabschlussRueckgabe = TA_Rueck.KeineAktion;
            bWSistKassenplatz = WSistKassenplatz;
            bTA_TransProg = AufrufAusTransProg;

            if (frmKapr == null)
            {
                frmKapr = new formZENLAVIO(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, false);
                formAddClosingEvent(frmKapr);
            }
            // These are created in dependency order. The settlement form needs the protocol,
            // inventory, payment and tax forms, and the day-close form needs the protocol, tax,
            // payment and settlement forms.
            if (frmKaprZa == null)
            {
                frmKaprZa = new formKAPRZASQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, false);
                formAddClosingEvent(frmKaprZa);
            }
            if (frmKaprSt == null)
            {
                frmKaprSt = new formKAPRSTSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, false);
                formAddClosingEvent(frmKaprSt);
            }
            if (frmKaweIv == null)
            {
                frmKaweIv = new formKAWEIVSQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, false);
                formAddClosingEvent(frmKaweIv);
            }
            if (frmKaprBa == null)
            {
                frmKaprBa = new formKAPRBASQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, frmKapr, frmKaweIv, frmKaprZa, frmKaprSt, false);
                formAddClosingEvent(frmKaprBa);
            }
            if (frmKaprTa == null)
            {
                frmKaprTa = new formKAPRTASQL(_conExec, sDataPath, sPRSTART, help, sWSNR, formParent, frmKapr, frmKaprSt, frmKaprZa, frmKaprBa);
                formAddClosingEvent(frmKaprTa);
            }
            else
            {
                SetSizeLocationWindowStateBefore(frmKaprTa);
            }
            frmKaprTa._formParent = formParent;

            // The last argument is true only when both sRKSV_URL and sRKSV_CashboxID are
            // non-empty. bKaprKorr is true only while ShowAuswProtokoll runs a correction.
            frmKaprTa.form_show(AutomTageswechsel, bTA_TransProg, bKaprKorr, Datenexport, DatumVonYYMMDD, DatumBisYYMMDD, AusgabeDrucker, AnzahlAusdrucke, iPasswortEbeneAktiv, (!string.IsNullOrEmpty(sRKSV_URL) && !string.IsNullOrEmpty(sRKSV_CashboxID)));
            help.BtrieveIndexNumber0();

            // Settling tables takes priority over the data export. The export result is chosen
            // only when DatenexportDatumVon differs from the empty string; otherwise the result
            // stays KeineAktion.
            if (frmKaprTa.TagesabschlussTischeAbrechnen) _TagesabschlussRueckgabe = TA_Rueck.TischeAutomAbrechnen;
            else if (frmKaprTa.DatenexportDatumVon != string.Empty) _TagesabschlussRueckgabe = TA_Rueck.Datenexport;
            // The export dates and flags are copied on every run, even when the result is not the
            // data export.
            sDatenexportDatumVon = frmKaprTa.DatenexportDatumVon;
            sDatenexportDatumBis = frmKaprTa.DatenexportDatumBis;
            bDatenexport = frmKaprTa.Datenexport;
            bRKSV_Ausgabe = frmKaprTa.RKSV_Ausgabe;
        }
    }
}

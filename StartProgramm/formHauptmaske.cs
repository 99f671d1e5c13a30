/*
 * Starts the back office on a workstation without a till. The constructor locks the start file by
 * holding it open, then registers this form as the main mask of the shared clsSqlHandler. Each
 * button click forwards to one Show method of that handler, always with false as the first
 * argument. Calls that take a password level read sqlHandler.PasswortEbeneAktiv at click time.
 * Closing the form ends the handler's database connections, releases the start file and deletes
 * it, so the file exists only while this mask runs.
 */
using System;
using System.IO;
using System.Windows.Forms;
using DorraVo;

namespace StartProgramm
{
    /// <summary>
    /// Hauptmaske des Back office: je Maske des clsSqlHandler ein Knopf. Sie ist die FormHauptmaske,
    /// zu der die Masken zurückkehren; beim Schließen werden die Datenbankverbindungen geschlossen.
    /// Solange sie offen ist, hält sie die Startdatei des Arbeitsplatzes offen (kalock erkennt daran,
    /// dass seine Sperren gelten); beim Schließen wird sie gelöscht.
    /// Alle Aufrufe laufen als Arbeitsplatz ohne Kasse (WSistKassenplatz false).
    /// </summary>
    public partial class formHauptmaske : Form
    {
        // Tischplan zur Gestaltung: Stellen 0, 1, 3, 7, 9 und 14 der Kennzeichen (Tisch-, Raumgestaltung,
        // Tische verschieben, jeder auf jeden Tisch, Drucken, Tischreservierung), danach die Liste ab Stelle 23:
        // Raum 1, kein Tisch, kein Bediener, keine Zeiten, kein Ordercard-Leser.
        private const string TISCHPLAN = "11010001010000100000000" + "1|0|0|0| | | |0| |0|0| || |0| |0";

        /// <summary>
        /// Shared with every mask opened from here; the constructor makes this form its
        /// FormHauptmaske.
        /// </summary>
        private clsSqlHandler sqlHandler;
        /// <summary>
        /// Path kept so FormClosed deletes exactly the file the constructor opened.
        /// </summary>
        private string sStartdatei;
        /// <summary>
        /// Open for the whole life of the form; FileShare.None makes any other attempt to open the
        /// file fail until FormClosed closes it.
        /// </summary>
        private FileStream fsStartdatei;

        public formHauptmaske(clsSqlHandler SqlHandler, string Startdatei)
        {
            sqlHandler = SqlHandler;
            sStartdatei = Startdatei;
            // FileMode.Create creates the file or truncates an existing one. If another process
            // holds it, the IOException leaves the constructor and the form is never built.
            fsStartdatei = new FileStream(sStartdatei, FileMode.Create, FileAccess.ReadWrite, FileShare.None);
            InitializeComponent();
            // Registered last, once the controls exist; the masks opened through the handler
            // return to this form.
            sqlHandler.FormHauptmaske = this;
        }

        private void formHauptmaske_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The connections end with the main mask, since every mask is opened through this
            // handler.
            sqlHandler.CloseDB_Connection();
            // The handle must be closed before File.Delete, because the stream was opened with
            // FileShare.None and deleting a file still open that way fails.
            fsStartdatei.Close();
            File.Delete(sStartdatei);
        }

        private void ubtnEinstAllg_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowEinstAllg(false);
        }

        private void ubtnBelegnummern_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowBelegnummern(false);
        }

        private void ubtnPasswoerter_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowPasswoerter(false);
        }

        private void ubtnSteuertabelle_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowSteuertabelle(false);
        }

        private void ubtnWaehrungen_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowWaehrungen(false);
        }

        private void ubtnEinstArbPlatz_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowEinstArbPlatz(false);
        }

        private void ubtnArtikel_Click(object sender, EventArgs e)
        {
            // The password level is read on each click, so the mask opens with the level active at
            // that moment.
            sqlHandler.ShowArtikel(false, false, 1, sqlHandler.PasswortEbeneAktiv);
        }

        private void ubtnWarengruppen_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowWarengruppen(false);
        }

        private void ubtnWarenhauptgruppen_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowWarenhauptgruppen(false);
        }

        private void ubtnBediener_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowBediener(false, string.Empty);
        }

        private void ubtnBetriebe_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowBetriebe(false);
        }

        private void ubtnChipdetails_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowChipdetails(false, 0);
        }

        private void ubtnChipgruppen_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowChipgruppen(false);
        }

        private void ubtnGaestekartei_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowGaestekartei(false, false, sqlHandler.PasswortEbeneAktiv);
        }

        private void ubtnKarten_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowKarten(false);
        }

        private void ubtnInterneKonten_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowInterneKonten(false);
        }

        private void ubtnLager_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowLager(false);
        }

        private void ubtnLieferanten_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowLieferanten(false);
        }

        private void ubtnTischgruppen_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowTischgruppen(false);
        }

        private void ubtnZahlungsarten_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowZahlungsarten(false);
        }

        private void ubtnGutscheine_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowGutscheine(false);
        }

        private void ubtnKassabuch_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowKassabuch(false);
        }

        private void ubtnAuswProtokoll_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowAuswProtokoll(false, true, sqlHandler.PasswortEbeneAktiv);
        }

        private void ubtnAuswArtikelstatistik_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowAuswArtikelstatistik(false);
        }

        private void ubtnAuswWarengruppenstatistik_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowAuswWarengruppenstatistik(false);
        }

        private void ubtnAuswTischgruppenstatistik_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowAuswTischgruppenstatistik(false);
        }

        private void ubtnAuswZahlungsaufstellung_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowAuswZahlungsaufstellung(false, true);
        }

        private void ubtnAuswArbeitszeitauswertung_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowAuswArbeitszeitauswertung(false);
        }

        private void ubtnAuswSteuerauswertung_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowAuswSteuerauswertung(false, true);
        }

        private void ubtnAuswBedienerabrechnung_Click(object sender, EventArgs e)
        {
            // The from and to dates are both the current till date from help, read at click time,
            // so both bounds name the same day.
            sqlHandler.ShowAuswBedienerabrechnung(false, sqlHandler.PasswortEbeneAktiv, 0, sqlHandler.help.KassendatumYYMMDD, sqlHandler.help.KassendatumYYMMDD, 0, false, 1, 0);
        }

        private void ubtnAuswTagesabschluss_Click(object sender, EventArgs e)
        {
            // Same single-day range as the operator statement above.
            sqlHandler.ShowAuswTagesabschluss(false, sqlHandler.PasswortEbeneAktiv, false, false, false, sqlHandler.help.KassendatumYYMMDD, sqlHandler.help.KassendatumYYMMDD, true, 1);
        }

        private void ubtnAuswMonatsAuswertungen_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowAuswMonatsAuswertungen(false, sqlHandler.PasswortEbeneAktiv);
        }

        private void ubtnLagerBestellungWareneingang_Click(object sender, EventArgs e)
        {
            // This button and the next one open the same mask and differ only in the second
            // argument, false here and true there.
            sqlHandler.ShowLagerBestellungWareneingang(false, false, sqlHandler.PasswortEbeneAktiv);
        }

        private void ubtnLagerWareneingang_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowLagerBestellungWareneingang(false, true, sqlHandler.PasswortEbeneAktiv);
        }

        private void ubtnLagerInventurlisteDifferenzenliste_Click(object sender, EventArgs e)
        {
            // Differs from the next button only in the second argument.
            sqlHandler.ShowLagerInventurlisteDifferenzenliste(false, true, sqlHandler.PasswortEbeneAktiv, true);
        }

        private void ubtnLagerDifferenzenliste_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowLagerInventurlisteDifferenzenliste(false, false, sqlHandler.PasswortEbeneAktiv, true);
        }

        private void ubtnLagerKorrBestandAbspeichernDiffKorr_Click(object sender, EventArgs e)
        {
            // Differs from the next button only in the second argument.
            sqlHandler.ShowLagerKorrBestandAbspeichernDiffKorr(false, true, sqlHandler.PasswortEbeneAktiv);
        }

        private void ubtnLagerDiffKorr_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowLagerKorrBestandAbspeichernDiffKorr(false, false, sqlHandler.PasswortEbeneAktiv);
        }

        private void ubtnLagerBestellvorschlag_Click(object sender, EventArgs e)
        {
            sqlHandler.ShowLagerBestellvorschlag(false);
        }

        private void ubtnTischplan_Click(object sender, EventArgs e)
        {
            // The fixed settings string TISCHPLAN is passed whole as the last argument, so a
            // change to one of its positions changes every table plan opened from here.
            sqlHandler.ShowTischplan(false, true, false, TISCHPLAN);
        }
    }
}

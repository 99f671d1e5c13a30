/*
 * Collects a date range, report choices, protocol chain numbers and output targets for the monthly
 * evaluations in a modal dialog and hands them back through public fields. The caller builds the
 * form with a clsKahelp instance, calls form_show, and after the dialog closes checks Parameter[0]
 * to learn whether the user confirmed. DatumVon, DatumBis, DruckerName, EmailAdressen and
 * ProtokollKetten are only assigned in the start handler, after every input has been checked; any
 * failed check shows a message and leaves the dialog open.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Printing;
using System.Windows.Forms;
using kahelp;

namespace DorraVo
{
    /// <summary>
    /// Auswahl der Monatsauswertungen (clsSqlHandler.ShowAuswMonatsAuswertungen): Zeitraum, Statistiken,
    /// Protokollketten und Ausgabe. Parameter[0] = Starten, [1] Warengruppenstatistik, [2] Artikelstatistik,
    /// [3] Zahlungsaufstellung, [4] Steuerauswertung, [5] Arbeitszeitauswertung, [6] Protokolle,
    /// [7] automatisch, [8] Drucker, [9] E-Mail.
    /// </summary>
    public partial class formMonatsAuswertungen : Form
    {
        private clsKahelp help;
        private int iPasswortEbene;

        public bool[] Parameter = new bool[10];
        public DateTime DatumVon;
        public DateTime DatumBis;
        public string DruckerName = string.Empty;
        public List<string> EmailAdressen = new List<string>();
        public List<int> ProtokollKetten = new List<int>();

        public formMonatsAuswertungen(clsKahelp _help)
        {
            help = _help;
            InitializeComponent();

            // Vorgabe: der Vormonat
            DateTime dtErster = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1);
            // Example: on 15 March dtErster is 1 March, so the range defaults to 1 February
            // through the last day of February, leap years included.
            udtDatumVon.DateTime = dtErster.AddMonths(-1);
            udtDatumBis.DateTime = dtErster.AddDays(-1);

            foreach (string sDrucker in PrinterSettings.InstalledPrinters)
                uceDrucker.Items.Add(sDrucker, sDrucker);
            // With no installed printers nothing is selected, and the start handler rejects
            // printing when no printer value is set.
            if (uceDrucker.Items.Count > 0) uceDrucker.SelectedIndex = 0;
        }

        public void form_show(int PasswortEbene)
        {
            iPasswortEbene = PasswortEbene;
            // Reset before showing so that closing the window any other way than through Starten
            // reads as cancelled, even when the form is reused.
            Parameter[0] = false;
            ShowDialog();
        }

        private void ubtnStarten_Click(object sender, EventArgs e)
        {
            // Only the date parts are compared, so a range from and to the same day is accepted.
            if (udtDatumBis.DateTime.Date < udtDatumVon.DateTime.Date)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Monatsstatistik, "Das Datum bis liegt vor dem Datum von!", MessageBoxButtons.OK);
                udtDatumBis.Focus();
                return;
            }

            // Protokollketten: Filternummern, getrennt mit '/' (wie in den Firmendaten)
            List<int> listKetten = new List<int>();
            // The text is parsed even when the protocol box is unchecked, so invalid text stops
            // the start either way. Example: "3/ 7//12" gives 3, 7, 12, because empty parts are
            // dropped and each part is trimmed.
            foreach (string s in utbProtokollKetten.Text.Split(new char[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int iKette;
                if (!int.TryParse(s.Trim(), out iKette))
                {
                    help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Monatsstatistik, "Ungültige Protokollkette: " + s, MessageBoxButtons.OK);
                    utbProtokollKetten.Focus();
                    return;
                }
                listKetten.Add(iKette);
            }
            if (ucbProtokolle.Checked && listKetten.Count == 0)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Monatsstatistik, "Bitte die Protokollketten angeben!", MessageBoxButtons.OK);
                utbProtokollKetten.Focus();
                return;
            }

            if (ucbDrucker.Checked && uceDrucker.Value == null)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Monatsstatistik, "Bitte einen Drucker wählen!", MessageBoxButtons.OK);
                return;
            }

            if (ucbEmail.Checked && !help.EmailAdresseGueltigesFormat(utbEmail.Text.Trim(), ";"))
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Monatsstatistik, "Bitte gültige E-Mail-Adressen angeben (getrennt mit ';')!", MessageBoxButtons.OK);
                utbEmail.Focus();
                return;
            }

            DatumVon = udtDatumVon.DateTime.Date;
            DatumBis = udtDatumBis.DateTime.Date;
            // Value cannot be null here when printing is checked, because the check above has
            // already returned in that case.
            DruckerName = ucbDrucker.Checked ? uceDrucker.Value.ToString() : string.Empty;
            EmailAdressen = new List<string>();
            if (ucbEmail.Checked)
                foreach (string s in utbEmail.Text.Split(new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                    EmailAdressen.Add(s.Trim());
            // The parsed chains are passed on only when protocols are requested; otherwise the
            // caller gets an empty list.
            ProtokollKetten = ucbProtokolle.Checked ? listKetten : new List<int>();

            // The flags are written last, after all checks have passed, so a caller never sees a
            // confirmed result with half-set values.
            Parameter[0] = true;
            Parameter[1] = ucbWarengruppenstatistik.Checked;
            Parameter[2] = ucbArtikelstatistik.Checked;
            Parameter[3] = ucbZahlungsaufstellung.Checked;
            Parameter[4] = ucbSteuerauswertung.Checked;
            Parameter[5] = ucbArbeitszeitauswertung.Checked;
            Parameter[6] = ucbProtokolle.Checked;
            Parameter[7] = ucbAutomatisch.Checked;
            Parameter[8] = ucbDrucker.Checked;
            Parameter[9] = ucbEmail.Checked;
            Close();
        }

        private void ubtnAbbrechen_Click(object sender, EventArgs e)
        {
            Parameter[0] = false;
            Close();
        }
    }
}

/*
 * Runs the day-end closing for one date range, either silently or through a dialog, and leaves its
 * outcome in public fields for the caller to read afterwards. form_show resets those result
 * fields, stores the run flags and fills the controls with the preset values. It then calls
 * Tagesabschluss directly for the transfer program or a correction, or shows the dialog, whose
 * button validates the range first. Tagesabschluss reads the output choice from the controls and
 * takes the report switches from one parameter list. It marks this workstation as busy for the
 * duration of the run and clears that mark in a finally block.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kalog;

namespace KAPRTASQL
{
    /// <summary>
    /// Tagesabschluss: schließt den Zeitraum (Vorgabe das Kassendatum) ab. Offene Tische meldet er
    /// dem Aufrufer zum automatischen Abrechnen zurück; sonst vergibt er die laufenden
    /// Protokollnummern neu, gibt die im Firmenstamm gewählten Berichte aus (Bedienerabrechnungen,
    /// Zahlungsaufstellung, Steuerauswertung, Protokollkette) und setzt das Kassendatum auf den Tag
    /// nach dem Zeitraum (help.Tageswechsel). Eine Korrektur wiederholt nur die Berichte.
    /// </summary>
    public partial class formKAPRTASQL : Form
    {
        #region Deklarationen
        /// <summary>
        /// The shared connection; cmd runs on it, and so does the operator query in Bediener.
        /// </summary>
        private PsqlConnection _con;
        /// <summary>
        /// One command reused for every query of this form; its parameters are cleared before each
        /// new statement.
        /// </summary>
        private PsqlCommand cmd;
        private PsqlDataAdapter _da;
        private string sDataPath;
        private string sPRSTART;
        public string sMyWSNR;
        public kahelp.clsKahelp help;
        public Form _formParent;

        /// <summary>
        /// The report forms come from the caller and are reused rather than created here: frmKapr
        /// prints protocol chains, frmKaprBa prints operator reports and frmKaprZa and frmKaprSt
        /// print the payment and tax reports.
        /// </summary>
        private ZENLAVIO.formZENLAVIO frmKapr;
        private KAPRSTSQL.formKAPRSTSQL frmKaprSt;
        private KAPRZASQL.formKAPRZASQL frmKaprZa;
        private KAPRBASQL.formKAPRBASQL frmKaprBa;

        /// <summary>
        /// Run flags stored by form_show and read by Tagesabschluss, which is why form_show has to
        /// come first.
        /// </summary>
        private bool bAutomTageswechsel;
        private bool bTransProg;
        private bool bKorr;
        private bool bRKSV;
        private int iPasswortEbeneAktiv;

        /// <summary>Es sind noch Tische offen: der Aufrufer rechnet sie ab, der Tagesabschluss ist nicht gelaufen.</summary>
        public bool TagesabschlussTischeAbrechnen;
        /// <summary>Zeitraum des Datenexports (yyMMdd), leer ohne Export.</summary>
        public string DatenexportDatumVon = string.Empty;
        /// <summary>
        /// Filled only when the export box is ticked and the closing got past the correction exit,
        /// in the same yyMMdd format as DatenexportDatumVon.
        /// </summary>
        public string DatenexportDatumBis = string.Empty;
        public bool Datenexport;
        /// <summary>Nach dem Tageswechsel folgt die RKSV-Ausgabe.</summary>
        public bool RKSV_Ausgabe;
        #endregion

        #region Form Init
        public formKAPRTASQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent,
                             ZENLAVIO.formZENLAVIO frmKapr, KAPRSTSQL.formKAPRSTSQL frmKaprSt, KAPRZASQL.formKAPRZASQL frmKaprZa, KAPRBASQL.formKAPRBASQL frmKaprBa)
        {
            _con = con;
            cmd = new PsqlCommand();
            cmd.Connection = _con;
            _da = new PsqlDataAdapter();

            sDataPath = DataPath;
            sPRSTART = PRSTART;
            help = kahelp;
            sMyWSNR = WSNR;
            _formParent = formParent;
            this.frmKapr = frmKapr;
            this.frmKaprSt = frmKaprSt;
            this.frmKaprZa = frmKaprZa;
            this.frmKaprBa = frmKaprBa;

            help.SetWindowStateLocationSize(true, _formParent, this);

            InitializeComponent();
        }

        /// <summary>
        /// Aus dem Übertragungsprogramm und als Korrektur läuft der Tagesabschluss ohne Maske mit den
        /// übergebenen Werten; sonst öffnet die Maske mit ihnen als Vorgabe. Leere Daten bedeuten
        /// das Kassendatum.
        /// </summary>
        public void form_show(bool AutomTageswechsel, bool TransProg, bool Korr, bool Datenexport, string DatumVonYYMMDD, string DatumBisYYMMDD,
                              bool AusgabeDrucker, int AnzahlAusdrucke, int PasswortEbene, bool RKSV)
        {
            // Every flag is overwritten on each call, so one instance of the form can serve
            // repeated closings.
            bAutomTageswechsel = AutomTageswechsel;
            bTransProg = TransProg;
            bKorr = Korr;
            bRKSV = RKSV;
            iPasswortEbeneAktiv = PasswortEbene;

            // The result fields are reset before anything else, so a caller never reads values
            // left over from an earlier run.
            TagesabschlussTischeAbrechnen = false;
            DatenexportDatumVon = string.Empty;
            DatenexportDatumBis = string.Empty;
            this.Datenexport = false;
            RKSV_Ausgabe = false;

            DateTime dtKassendatum = help.KassendatumDateTime;
            ulblKassendatum.Text = "Kassendatum: " + dtKassendatum.ToString("dd.MM.yyyy");
            // An empty string selects the cash date; any other value goes through help.DatumParsen
            // as yyMMdd.
            udteVon.Value = string.IsNullOrEmpty(DatumVonYYMMDD) ? dtKassendatum : help.DatumParsen(DatumVonYYMMDD);
            udteBis.Value = string.IsNullOrEmpty(DatumBisYYMMDD) ? dtKassendatum : help.DatumParsen(DatumBisYYMMDD);
            rbAusgabeDrucker.Checked = AusgabeDrucker;
            rbAusgabeBildschirm.Checked = !AusgabeDrucker;
            // Keeps the number of copies inside the control's range: 0 or a negative count becomes
            // 1, and a count above nudAnzahl.Maximum is cut to that maximum.
            nudAnzahl.Value = Math.Max(1, Math.Min(AnzahlAusdrucke, (int)nudAnzahl.Maximum));
            cbDatenexport.Checked = Datenexport;
            Text = bKorr ? "Tagesabschluss - Korrektur" : "Tagesabschluss";

            // Without the dialog the controls still hold the preset values, and Tagesabschluss
            // reads the output choice, the copy count and the export box from them. The range
            // check of the button is not applied on this path.
            if (bTransProg || bKorr)
            {
                Tagesabschluss((DateTime)udteVon.Value, (DateTime)udteBis.Value);
                return;
            }
            // Modal: the caller resumes only after the form closes, and then reads
            // TagesabschlussTischeAbrechnen, the export fields and RKSV_Ausgabe.
            ShowDialog();
        }

        private void formKAPRTASQL_Shown(object sender, EventArgs e)
        {
            // The parent stays hidden for as long as the dialog is open; nothing in this form
            // shows it again.
            if (_formParent != null) _formParent.Hide();
        }
        #endregion

        #region Tagesabschluss
        private void btnTagesabschluss_Click(object sender, EventArgs e)
        {
            if (!Masken.Gemeinsam.formAuswertung.Zeitraum_gueltig(udteVon.Value, udteBis.Value))
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.Tagesabschluss, "Bitte einen gültigen Zeitraum angeben: Datum von und bis, von nicht nach bis.", MessageBoxButtons.OK);
                return;
            }
            // .Date drops any time part, so the yyMMdd strings and the day change below are based
            // on whole days.
            Tagesabschluss(((DateTime)udteVon.Value).Date, ((DateTime)udteBis.Value).Date);
            // The form closes after every run, including the early return for open tables.
            Close();
        }

        private void Tagesabschluss(DateTime DatumVon, DateTime DatumBis)
        {
            bool bDrucker = rbAusgabeDrucker.Checked;
            int iAnzahl = (int)nudAnzahl.Value;

            // Offene Tische: der Aufrufer rechnet sie ab (aus dem Übertragungsprogramm ohne Frage); der Abschluss folgt danach
            if (!bKorr && (!help.TischeAbgerechnetAusserSammelt || !help.SammelTischeAbgerechnet))
            {
                if (bTransProg || help.log.Show_MessageBox(clsKalog.enumTabellen.Tagesabschluss,
                        "Es sind noch Tische offen. Sollen sie automatisch abgerechnet werden?", MessageBoxButtons.YesNo) == DialogResult.Yes)
                    TagesabschlussTischeAbrechnen = true;
                // The return comes before the workstation mark and the try block, so nothing has
                // been renumbered or printed at this point.
                return;
            }

            // Indices used below: 2 switches operator reports on, 3 is their copy count, 5
            // switches the payment summary, 10 switches the tax report and 9 holds the protocol
            // chain numbers as a List<int>.
            List<object> lParameter = help.TagesabschlussParameter;
            // Marks this workstation as running the closing; the finally block resets the mark to
            // an empty string, even after an exception or the correction return.
            help.TagesabschlussDerzeitBeiWSNR(sMyWSNR);
            try
            {
                help.log.Logfiles_write(clsKalog.enumTabellen.Tagesabschluss, (bKorr ? "Korrektur " : "") + "Tagesabschluss " +
                    DatumVon.ToString("dd.MM.yyyy") + " - " + DatumBis.ToString("dd.MM.yyyy"), clsKalog.enumLogModus.Normal);

                // Renumbering happens only in a real closing, so a correction repeats the reports
                // without touching the protocol numbers.
                if (!bKorr) help.TagesabschlussPrlfnrNeuVergeben(DatumVon);

                // Bedienerabrechnung jedes Bedieners mit Buchungen im Zeitraum (Firmenstamm: Anzahl Ausdrucke)
                if (Parameter(lParameter, 2))
                    foreach (int iBedNr in Bediener(DatumVon, DatumBis))
                        frmKaprBa.form_show(iPasswortEbeneAktiv, 0, DatumVon.ToString("yyMMdd"), DatumBis.ToString("yyMMdd"), iBedNr, true, Convert.ToInt32(lParameter[3]), 0);

                // The payment and tax reports use the output target and copy count chosen in the
                // controls.
                if (Parameter(lParameter, 5)) frmKaprZa.Ausgabe(DatumVon, DatumBis, bDrucker, iAnzahl);
                if (Parameter(lParameter, 10)) frmKaprSt.Ausgabe(DatumVon, DatumBis, bDrucker, iAnzahl);
                // The chain is printed only when index 9 exists and its list is not empty.
                if (lParameter != null && lParameter.Count > 9 && ((List<int>)lParameter[9]).Count > 0)
                    frmKapr.Protokollkette_ausgeben((List<int>)lParameter[9], DatumVon, DatumBis, 0);

                // A correction ends here, with no day change and no export request; the finally
                // block still clears the workstation mark.
                if (bKorr) return;

                // The new cash date is the day after DatumBis, whatever DatumVon is: a range
                // ending on the last day of a month moves the cash date to the first day of the
                // next month.
                DateTime dtNeu = DatumBis.AddDays(1);
                if (bAutomTageswechsel || bTransProg || help.log.Show_MessageBox(clsKalog.enumTabellen.Tagesabschluss,
                        "Tageswechsel auf " + dtNeu.ToString("dd.MM.yyyy") + " durchführen?", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    // RKSV_Ausgabe is set only when the day change reports success and RKSV output
                    // was requested.
                    if (help.Tageswechsel(dtNeu, 0)) RKSV_Ausgabe = bRKSV;
                }

                // The export request is recorded even when the day change was declined, because
                // this check lies outside the day-change branch.
                if (cbDatenexport.Checked)
                {
                    this.Datenexport = true;
                    DatenexportDatumVon = DatumVon.ToString("yyMMdd");
                    DatenexportDatumBis = DatumBis.ToString("yyMMdd");
                }
            }
            catch (PsqlException pex)
            {
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.Tagesabschluss, pex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.Tagesabschluss, ex, MessageBoxButtons.OK);
            }
            finally
            {
                help.TagesabschlussDerzeitBeiWSNR(string.Empty);
            }
        }

        /// <summary>Ein Schalter des Firmenstamms aus TagesabschlussParameter (falsch, wenn er nicht gelesen wurde).</summary>
        private static bool Parameter(List<object> lParameter, int Index)
        {
            // True only for a bool value of true at that index; a null list, a list that is too
            // short or a value of another type all give false.
            return lParameter != null && lParameter.Count > Index && lParameter[Index] is bool && (bool)lParameter[Index];
        }

        /// <summary>Die Bediener mit Buchungen im Zeitraum.</summary>
        private List<int> Bediener(DateTime DatumVon, DateTime DatumBis)
        {
            // Returns each operator number (prke) once, in ascending order, from the rows in the
            // range that have prloe and pruebung equal to 0.
            cmd.CommandText = "SELECT DISTINCT CAST(prke AS INTEGER) AS Bediener FROM zenlavio"
                + " WHERE prdatum BETWEEN ? AND ? AND prloe = 0 AND pruebung = 0 ORDER BY 1";
            cmd.Parameters.Clear();
            // The ? markers are filled in the order the parameters are added; the dates are
            // compared as yyMMdd integers, and BETWEEN includes both ends.
            cmd.Parameters.AddWithValue("von", Convert.ToInt32(DatumVon.ToString("yyMMdd")));
            cmd.Parameters.AddWithValue("bis", Convert.ToInt32(DatumBis.ToString("yyMMdd")));
            _da.SelectCommand = cmd;
            DataTable tbl = new DataTable();
            _da.Fill(tbl);

            List<int> iListBediener = new List<int>();
            // Rows with a null operator and operator numbers of 0 or below are not included in the
            // list.
            foreach (DataRow dr in tbl.Rows)
                if (dr[0] != DBNull.Value && Convert.ToInt32(dr[0]) > 0) iListBediener.Add(Convert.ToInt32(dr[0]));
            return iListBediener;
        }
        #endregion

        #region ABSCHLIESSENDE METHODEN
        private void btnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }
        #endregion
    }
}

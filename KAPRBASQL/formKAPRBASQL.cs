/*
 * Produces an operator settlement for a date range and shows it on screen or prints it. form_show
 * is the entry point: it loads options from help.BedAbrechnungParameter, fills the operator list,
 * then takes one of three paths: a code dialog, direct printing, or this form as a dialog.
 * Abrechnung builds a DataSet from a header row plus query tables read through Lesen, and hands it
 * to a Stimulsoft report. One command and one adapter are shared by all queries. The static help
 * is set in the constructor, so an instance must be constructed before form_show runs.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing.Printing;
using System.Threading;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using Stimulsoft.Report;
using kalog;

namespace KAPRBASQL
{
    /// <summary>
    /// Bedienerabrechnung: Umsatz, Zahlungen und Kassen-Istbestand eines Bedieners im Zeitraum aus dem
    /// Protokoll (zenlavio mit kaprbosql und kaprzlqusql), auf Bildschirm oder Drucker.
    /// </summary>
    public partial class formKAPRBASQL : Form
    {
        #region statische Werte für die Dialoge

        /// <summary>
        /// Assigned by every constructor, so the newest instance replaces it for all code that
        /// reads formKAPRBASQL.help.
        /// </summary>
        public static kahelp.clsKahelp help;
        public static int iPasswortEbeneAktiv;
        /// <summary>
        /// Defaulted from lParameter[10] in form_show, then overwritten by the checkbox or the code
        /// dialog just before Abrechnung reads it.
        /// </summary>
        public static bool bBA_Artikeldetails;
        public static bool bBA_Istbestand;
        public static bool bBA_Istbestand_1x;
        // Darstellung Dezimal- und Tausender-Separator
        public static string sDecSep = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;
        public static string sGroupSep = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator;

        #endregion

        #region private Variablen

        private PsqlConnection _con;
        /// <summary>
        /// Shared by Bediener_lesen and every Lesen call; each call replaces CommandText and clears
        /// the parameters, so queries must run one after another.
        /// </summary>
        private PsqlCommand cmd;
        private PsqlDataAdapter _da;
        private string sDataPath;
        private string sPRSTART;
        private string sMyWSNR;

        private ZENLAVIO.formZENLAVIO frmKapr;
        private Form frmKaweIv;
        private Form frmKaprZa;
        private Form frmKaprSt;

        private int iAufrufAus;
        private int iAnzahlAusdrucke;
        private int iBonsteuerung;
        private List<object> lParameter;
        private DataTable tblBediener;

        /// <summary>
        /// Cleared on each form_show and filled only after a successful print, so a screen preview
        /// or a failure leaves all three empty.
        /// </summary>
        private string sFidelioBedAbgerechnet = string.Empty;
        private string sFidelioDatumVon = string.Empty;
        private string sFidelioDatumBis = string.Empty;

        #endregion

        #region public Variablen

        public Form _formParent;

        /// <summary>
        /// Abgerechneter Bediener (leer, wenn nicht gedruckt wurde), für die Fidelio-Übergabe.
        /// </summary>
        public string FidelioBedAbgerechnet { get { return sFidelioBedAbgerechnet; } }

        /// <summary>
        /// Zeitraum der gedruckten Abrechnung (yyMMdd).
        /// </summary>
        public string FidelioDatumVon { get { return sFidelioDatumVon; } }

        /// <summary>
        /// Same six-digit yyMMdd format as FidelioDatumVon.
        /// </summary>
        public string FidelioDatumBis { get { return sFidelioDatumBis; } }

        #endregion

        public formKAPRBASQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent,
                             ZENLAVIO.formZENLAVIO frmKapr, Form frmKaweIv, Form frmKaprZa, Form frmKaprSt, bool ShowGUI)
        {
            _con = con;
            cmd = new PsqlCommand();
            cmd.Connection = _con;
            cmd.CommandTimeout = 60000;
            _da = new PsqlDataAdapter();

            sDataPath = DataPath;
            sPRSTART = PRSTART;
            help = kahelp;
            sMyWSNR = WSNR;
            this.frmKapr = frmKapr;
            this.frmKaweIv = frmKaweIv;
            this.frmKaprZa = frmKaprZa;
            this.frmKaprSt = frmKaprSt;

            _formParent = formParent;
            if (ShowGUI)
            {
                help.SetWindowStateLocationSize(true, _formParent, this);
            }
            InitializeComponent();
        }

        /// <summary>
        /// Mit Code-Abfrage (Arbeitsplatz-Parameter) gibt der Bediener seinen Code ein und die Abrechnung wird
        /// gedruckt; mit Bediener und Drucker wird sofort gedruckt; sonst öffnet die Maske. Leere Daten
        /// bedeuten das Kassendatum.
        /// </summary>
        public void form_show(int PasswortEbene, int AufrufAus, string DatumVonYYMMDD, string DatumBisYYMMDD, int BedNr, bool AusgabeDrucker, int AnzahlAusdrucke, int BonsteuerungAktiv)
        {
            iPasswortEbeneAktiv = PasswortEbene;
            iAufrufAus = AufrufAus;
            // Clamps the copy count to at least one: 0 or -2 becomes 1, and 3 stays 3.
            iAnzahlAusdrucke = AnzahlAusdrucke < 1 ? 1 : AnzahlAusdrucke;
            iBonsteuerung = BonsteuerungAktiv;
            sFidelioBedAbgerechnet = string.Empty;
            sFidelioDatumVon = string.Empty;
            sFidelioDatumBis = string.Empty;

            // The list is read by position: 7, 8 and 10 here, 22 for the code dialog, 11 for the
            // file export, and 18 and 21 for SetBedienerAbgerechnet.
            lParameter = help.BedAbrechnungParameter;
            bBA_Istbestand = (bool)lParameter[7];
            bBA_Istbestand_1x = (bool)lParameter[8];
            bBA_Artikeldetails = (bool)lParameter[10];

            // A null or empty string uses the cash date; otherwise the yyMMdd text is parsed.
            udtDatumVon.DateTime = string.IsNullOrEmpty(DatumVonYYMMDD) ? help.KassendatumDateTime : help.DatumParsen(DatumVonYYMMDD);
            udtDatumBis.DateTime = string.IsNullOrEmpty(DatumBisYYMMDD) ? help.KassendatumDateTime : help.DatumParsen(DatumBisYYMMDD);
            ucbArtikeldetails.Checked = bBA_Artikeldetails;
            rbDrucker.Checked = AusgabeDrucker;
            rbBildschirm.Checked = !AusgabeDrucker;

            // Must run before the code dialog, which receives tblBediener to check the entered
            // code.
            Bediener_lesen();

            if ((bool)lParameter[22])
            {
                formKAPRBASQLcode frmCode = new formKAPRBASQLcode(tblBediener);
                frmCode.ShowDialog();
                // An empty sBedKurz means the dialog was cancelled; nothing is printed, and the
                // main form is not shown in either case.
                if (frmCode.sBedKurz != string.Empty)
                {
                    bBA_Artikeldetails = frmCode.bArtikeldetails;
                    // The code path always prints, whatever AusgabeDrucker says.
                    Abrechnung(Convert.ToInt32(frmCode.sBedKurz), true);
                }
                return;
            }

            // Printing without the dialog needs both an operator above 0 and printer output;
            // screen output always goes through the dialog with the operator preselected.
            if (BedNr > 0 && AusgabeDrucker)
            {
                Abrechnung(BedNr, true);
                return;
            }

            uceBediener.Value = BedNr;
            ShowDialog();
        }

        private void Bediener_lesen()
        {
            // Spalte 0 Bedienernummer, 1 Name, 2 und 3 die Codes (formKAPRBASQLcode vergleicht mit beiden)
            try
            {
                cmd.CommandText = "SELECT bdsqlkurz, RTRIM(bdsqlname), RTRIM(bdsqlcode), RTRIM(bdsqlcode2) FROM " + help.DB_NameEX_BD + "kabdsql ORDER BY bdsqlkurz";
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;
                tblBediener = new DataTable();
                _da.Fill(tblBediener);

                uceBediener.Items.Clear();
                foreach (DataRow row in tblBediener.Rows)
                    uceBediener.Items.Add(Convert.ToInt32(row[0]), row[0] + " " + row[1]);
            }
            catch (PsqlException pe)
            {
                // On failure the combo is not refilled, and tblBediener may be left empty.
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.BAS_QL, pe, MessageBoxButtons.OK);
            }
        }

        private void btnAusgabe_Click(object sender, EventArgs e)
        {
            // With no operator chosen, focus moves to the combo without any message.
            if (uceBediener.Value == null)
            {
                uceBediener.Focus();
                return;
            }
            // Only the date parts are compared, so the same day with different times passes.
            if (udtDatumVon.DateTime.Date > udtDatumBis.DateTime.Date)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.BAS_QL, "Datum von ist größer als Datum bis", MessageBoxButtons.OK);
                udtDatumVon.Focus();
                return;
            }
            // The checkbox overrides the parameter default for this run only.
            bBA_Artikeldetails = ucbArtikeldetails.Checked;
            Abrechnung(Convert.ToInt32(uceBediener.Value), rbDrucker.Checked);
        }

        private void btnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Rechnet den Bediener für den Zeitraum ab und gibt die Abrechnung aus. Gedruckt gilt der Bediener als
        /// abgerechnet; danach folgt seine Protokollkette.
        /// </summary>
        private void Abrechnung(int BedNr, bool Drucker)
        {
            // The date becomes an integer in the same form as prdatum; for example, 15.03.2024
            // gives "240315", which becomes 240315, and BETWEEN includes both ends.
            int iDatumVon = Convert.ToInt32(udtDatumVon.DateTime.ToString("yyMMdd"));
            int iDatumBis = Convert.ToInt32(udtDatumBis.DateTime.ToString("yyMMdd"));
            // The three ? placeholders are filled by Lesen in the order operator, from date, to
            // date; prke is cast to integer to compare with the operator number.
            const string sBedingung = " WHERE prloe = 0 AND pruebung = 0 AND CAST(prke AS INTEGER) = ? AND prdatum BETWEEN ? AND ?";

            // The DataSet and table names are what the report sees through RegData; the header
            // table always holds exactly one row.
            DataSet ds = new DataSet("Bedienerabrechnung");
            DataTable tblKopf = ds.Tables.Add("Bedienerabrechnung");
            tblKopf.Columns.Add("Bediener", typeof(int));
            tblKopf.Columns.Add("Name", typeof(string));
            tblKopf.Columns.Add("DatumVon", typeof(string));
            tblKopf.Columns.Add("DatumBis", typeof(string));
            tblKopf.Columns.Add("Arbeitsstation", typeof(string));
            // The header shows dates as dd.MM.yyyy, while the queries use the yyMMdd integers.
            tblKopf.Rows.Add(BedNr, help.BedienerName(BedNr).Trim(), udtDatumVon.DateTime.ToString("dd.MM.yyyy"), udtDatumBis.DateTime.ToString("dd.MM.yyyy"), sMyWSNR);

            try
            {
                // Umsatz aus den Artikelzeilen: Anzahl Bons, Menge, Brutto = Menge * Preis
                DataTable tblUmsatz = Lesen(ds, "Umsatz", "SELECT COUNT(DISTINCT prbobonr) AS Bons, CAST(SUM(prbomenge) AS DECIMAL(15,3)) AS Menge, CAST(SUM(prbomenge * prbopreis) AS DECIMAL(15,3)) AS Brutto " +
                                            "FROM zenlavio INNER JOIN kaprbosql ON prguid = prboguid" + sBedingung, BedNr, iDatumVon, iDatumBis);
                // SUM over no matching rows yields NULL, which becomes 0 here; this value later
                // decides whether the protocol chain is output.
                decimal decBrutto = tblUmsatz.Rows[0]["Brutto"] is DBNull ? 0 : Convert.ToDecimal(tblUmsatz.Rows[0]["Brutto"]);

                // The "Artikel" table exists in the DataSet only when details are requested.
                if (bBA_Artikeldetails)
                    Lesen(ds, "Artikel", "SELECT prboarnr AS ArtikelNr, prbobez AS Bezeichnung, CAST(SUM(prbomenge) AS DECIMAL(15,3)) AS Menge, CAST(SUM(prbomenge * prbopreis) AS DECIMAL(15,3)) AS Brutto " +
                          "FROM zenlavio INNER JOIN kaprbosql ON prguid = prboguid" + sBedingung + " GROUP BY prboarnr, prbobez ORDER BY prboarnr", BedNr, iDatumVon, iDatumBis);

                // Zahlungen je Zahlungsart und Währung; die Isteingaben (Satzart 5) stehen gesondert
                DataTable tblZahlungen = Lesen(ds, "Zahlungen", "SELECT przlquart AS Zahlungsart, przlqufw AS Waehrung, CAST(SUM(przlqubetr) AS DECIMAL(15,2)) AS Betrag " +
                                               "FROM zenlavio INNER JOIN kaprzlqusql ON prguid = przlquguid" + sBedingung + " AND prsatzart <> 5 " +
                                               "GROUP BY przlquart, przlqufw ORDER BY przlquart, przlqufw", BedNr, iDatumVon, iDatumBis);
                // Inserted at position 1 so the name follows Zahlungsart, then filled per row from
                // the trimmed payment type code.
                tblZahlungen.Columns.Add("Bezeichnung", typeof(string)).SetOrdinal(1);
                foreach (DataRow row in tblZahlungen.Rows)
                    row["Bezeichnung"] = help.ZahlungsartBezeichnung(row["Zahlungsart"].ToString().Trim()).Trim();

                // Kassen-Istbestand: nur die Summenzeilen der Isteingabe (Anzahl 0), nicht die einzelnen Stückelungen
                Lesen(ds, "Istbestand", "SELECT przlqufw AS Waehrung, CAST(SUM(przlqubetr) AS DECIMAL(15,2)) AS Betrag " +
                      "FROM zenlavio INNER JOIN kaprzlqusql ON prguid = przlquguid" + sBedingung + " AND prsatzart = 5 AND przlquisteingabeanz = 0 " +
                      "GROUP BY przlqufw ORDER BY przlqufw", BedNr, iDatumVon, iDatumBis);

                StiReport rpt = new StiReport();
                rpt.ReportName = "Bedienerabrechnung";
                rpt.RegData(ds);
                // The report is rendered once, before either Show or Print.
                rpt.Render(false);

                // Screen output returns here, so the operator is not marked as settled and the
                // Fidelio values stay empty.
                if (!Drucker)
                {
                    rpt.Show(this);
                    return;
                }

                PrinterSettings ps = new PrinterSettings();
                // An empty name keeps the default printer from PrinterSettings; a non-numeric
                // sMyWSNR throws and is caught by the general handler below.
                string sDrucker = help.BedAbrechnung_Drucker(Convert.ToInt32(sMyWSNR), iBonsteuerung);
                if (sDrucker != string.Empty) ps.PrinterName = sDrucker;
                // The cast to short assumes the copy count fits in a short.
                ps.Copies = (short)iAnzahlAusdrucke;
                rpt.Print(false, ps);

                // Bedienerabrechnung zusätzlich als Datei (Firmenparameter)
                if ((bool)lParameter[11] && help.BedAbrechnung_Filename(Convert.ToInt32(sMyWSNR)) != string.Empty)
                    rpt.ExportDocument(StiExportFormat.Text, help.WorkingDirectory + "\\" + help.BedAbrechnung_Filename(Convert.ToInt32(sMyWSNR)));

                // Reached only after printing succeeds; an exception anywhere above leaves the
                // operator unmarked.
                help.SetBedienerAbgerechnet(BedNr, true, (bool)lParameter[18], (int)lParameter[21]);
                sFidelioBedAbgerechnet = BedNr.ToString();
                // The "000000" format keeps a leading zero; for example, 50315 (year 05) becomes
                // "050315".
                sFidelioDatumVon = iDatumVon.ToString("000000");
                sFidelioDatumBis = iDatumBis.ToString("000000");

                List<int> iListKette = help.BedienerProtokollKette(BedNr);
                // The chain is output only when it has entries and either turnover is non-zero or
                // the helper allows a zero-turnover inventory chain.
                if (iListKette.Count > 0 && (decBrutto != 0 || help.BedienerProtokollInventurKetteUmsatz0(BedNr)))
                    frmKapr.Protokollkette_ausgeben(iListKette, udtDatumVon.DateTime, udtDatumBis.DateTime, BedNr);
            }
            catch (PsqlException pe)
            {
                // Errors are shown but not rethrown, so the caller sees only the empty Fidelio
                // properties.
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.BAS_QL, pe, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.BAS_QL, ex, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Runs SQL with the three shared parameters and fills a new table named Tabelle in ds;
        /// each name may be added only once per DataSet, and ds is new on each Abrechnung call.
        /// </summary>
        private DataTable Lesen(DataSet ds, string Tabelle, string SQL, int BedNr, int DatumVon, int DatumBis)
        {
            cmd.CommandText = SQL;
            cmd.Parameters.Clear();
            // The ? placeholders take the parameters in the order they are added, so this order
            // must match sBedingung.
            cmd.Parameters.Add("bediener", PsqlDbType.Integer).Value = BedNr;
            cmd.Parameters.Add("datumvon", PsqlDbType.Integer).Value = DatumVon;
            cmd.Parameters.Add("datumbis", PsqlDbType.Integer).Value = DatumBis;
            _da.SelectCommand = cmd;
            // The table is added before Fill so the filled rows belong to the DataSet registered
            // with the report.
            DataTable tbl = ds.Tables.Add(Tabelle);
            _da.Fill(tbl);
            return tbl;
        }
    }
}

using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using Stimulsoft.Report;
using Infragistics.Win.UltraWinGrid;
using kalog;

namespace Masken.Gemeinsam
{
    /// <summary>
    /// Gemeinsame Grundform der Auswertungen und Lagerlisten: Zeitraum (oder Stichtag), die Zeilen
    /// aus einer SQL-Abfrage mit Parametern, ein Raster der Zeilen und die Ausgabe über Stimulsoft
    /// auf Bildschirm oder Drucker. Jede Maske gibt nur ihren Namen und ihre Abfrage an.
    /// </summary>
    public abstract partial class formAuswertung : Form
    {
        #region Deklarationen
        /// <summary>Welche Datumsfelder die Maske zeigt.</summary>
        public enum Datumsauswahl { Zeitraum, Stichtag, Keine }

        protected PsqlConnection _con;
        protected PsqlCommand cmd;
        protected PsqlDataAdapter _da;
        protected string sDataPath;
        protected string sPRSTART;
        public string sMyWSNR;
        public kahelp.clsKahelp help;
        public Form _formParent;
        protected int iPasswortEbeneAktiv;

        /// <summary>Die zuletzt berechneten Zeilen und ihr Zeitraum.</summary>
        protected DataTable tblZeilen;
        /// <summary>Die Spalten der Abfrage, wie die Datenbank sie beschreibt (GetSchemaTable).</summary>
        private DataTable tblSchema;
        protected DateTime dtVon;
        protected DateTime dtBis;
        #endregion

        #region Form Init
        /// <summary>Nur für den Designer.</summary>
        protected formAuswertung()
        {
            InitializeComponent();
        }

        /// <summary>
        /// ShowGUI false: die Maske wird von einer anderen (Tagesabschluss, Bedienerabrechnung)
        /// ohne Fenster gebaut; Lage und Größe des Fensters werden dann nicht übernommen.
        /// </summary>
        protected formAuswertung(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent, bool ShowGUI)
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

            if (ShowGUI) help.SetWindowStateLocationSize(true, _formParent, this);

            InitializeComponent();
        }
        #endregion

        #region Was jede Maske angibt
        /// <summary>Name des Berichts: Fenstertitel, Name der Tabelle im Bericht und der Ausgabedatei.</summary>
        protected abstract string Berichtsname { get; }

        /// <summary>Bereich der Meldungen im Logbuch.</summary>
        protected abstract clsKalog.enumTabellen LogBereich { get; }

        /// <summary>Die Abfrage der Zeilen; beim Zeitraum mit ? für Datum von und bis (yyMMdd).</summary>
        protected abstract string SQL_Zeilen();

        protected virtual Datumsauswahl Datum { get { return Datumsauswahl.Zeitraum; } }

        /// <summary>Beim Zeitraum: Datum von und bis als Zahl yyMMdd, wie prdatum.</summary>
        protected virtual void Parameter_setzen(PsqlCommand command, DateTime von, DateTime bis)
        {
            if (Datum != Datumsauswahl.Zeitraum) return;
            command.Parameters.AddWithValue("von", Convert.ToInt32(von.ToString("yyMMdd")));
            command.Parameters.AddWithValue("bis", Convert.ToInt32(bis.ToString("yyMMdd")));
        }

        /// <summary>Nacharbeit an den gelesenen Zeilen (Spalten berechnen, Zeilen paaren); gibt die Zeilen der Maske.</summary>
        protected virtual DataTable Zeilen_aufbereiten(DataTable tbl, DateTime von, DateTime bis)
        {
            return tbl;
        }

        /// <summary>Was nach einer Ausgabe der Zeilen noch folgt (Protokollketten).</summary>
        protected virtual void Nach_Ausgabe(bool AusgabeDrucker)
        {
        }

        /// <summary>Weitere Einstellungen des Rasters nach den gemeinsamen.</summary>
        protected virtual void Spalten_einrichten(UltraGridLayout layout)
        {
        }
        #endregion

        #region Anzeigen
        public DialogResult form_show(int PasswortEbene)
        {
            iPasswortEbeneAktiv = PasswortEbene;
            return Zeigen();
        }

        /// <summary>
        /// Zeigt die Maske mit dem Kassendatum als Vorgabe und den Zeilen dazu. Für die
        /// Monatsauswertungen gilt deren Zeitraum; die Zeilen gehen dann gleich auf Drucker und als
        /// Datei in den Ordner für die E-Mail, und bei "automatisch" bleibt die Maske zu.
        /// </summary>
        protected DialogResult Zeigen()
        {
            Text = Berichtsname;
            DateTime dtKassendatum = help.KassendatumDateTime;
            ulblKassendatum.Text = "Kassendatum: " + dtKassendatum.ToString("dd.MM.yyyy");

            ulblVon.Visible = udteVon.Visible = Datum == Datumsauswahl.Zeitraum;
            ulblBis.Visible = udteBis.Visible = Datum != Datumsauswahl.Keine;
            ulblBis.Text = Datum == Datumsauswahl.Stichtag ? "Stichtag" : "bis";
            btnBerechnen.Text = Datum == Datumsauswahl.Keine ? "Aktualisieren" : "Berechnen";
            udteVon.Value = dtKassendatum;
            udteBis.Value = dtKassendatum;
            rbAusgabeBildschirm.Checked = true;

            if (help.Monatsauswertungen)
            {
                udteVon.Value = help.MonatsauswertungenDatumVon;
                udteBis.Value = help.MonatsauswertungenDatumBis;
                if (Berechnen()) Monatsauswertung_ausgeben();
                if (help.MonatsauswertungenAutomatisch) return DialogResult.OK;
            }
            else
            {
                Berechnen();
            }

            return ShowDialog();
        }

        private void formAuswertung_Shown(object sender, EventArgs e)
        {
            if (_formParent != null) _formParent.Hide();
        }
        #endregion

        #region Zeilen berechnen
        /// <summary>Ein Zeitraum gilt, wenn beide Daten da sind und von nicht nach bis liegt.</summary>
        internal static bool Zeitraum_gueltig(object von, object bis)
        {
            return von is DateTime && bis is DateTime && ((DateTime)von).Date <= ((DateTime)bis).Date;
        }

        /// <summary>Berechnet die Zeilen für die Daten der Maske.</summary>
        protected bool Berechnen()
        {
            object von = Datum == Datumsauswahl.Zeitraum ? udteVon.Value : udteBis.Value;
            object bis = udteBis.Value;
            if (Datum == Datumsauswahl.Keine) von = bis = help.KassendatumDateTime;

            if (!Zeitraum_gueltig(von, bis))
            {
                help.log.Show_MessageBox(LogBereich, Datum == Datumsauswahl.Stichtag ? "Bitte einen Stichtag angeben." : "Bitte einen gültigen Zeitraum angeben: Datum von und bis, von nicht nach bis.", MessageBoxButtons.OK);
                return false;
            }
            return Zeilen_berechnen(((DateTime)von).Date, ((DateTime)bis).Date);
        }

        /// <summary>Liest die Zeilen des Zeitraums mit der Abfrage der Maske und zeigt sie im Raster.</summary>
        protected bool Zeilen_berechnen(DateTime von, DateTime bis)
        {
            try
            {
                cmd.CommandText = SQL_Zeilen();
                cmd.Parameters.Clear();
                Parameter_setzen(cmd, von, bis);
                using (PsqlDataReader r = cmd.ExecuteReader(CommandBehavior.SchemaOnly)) tblSchema = r.GetSchemaTable();
                _da.SelectCommand = cmd;

                DataTable tbl = new DataTable(Berichtsname);
                _da.Fill(tbl);
                tblZeilen = Zeilen_aufbereiten(tbl, von, bis);
                dtVon = von;
                dtBis = bis;
                ultraGrid1.DataSource = tblZeilen;
                return true;
            }
            catch (PsqlException pex)
            {
                help.log.Show_MessageBox_PSQLException(LogBereich, pex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(LogBereich, ex, MessageBoxButtons.OK);
            }
            return false;
        }

        private void btnBerechnen_Click(object sender, EventArgs e)
        {
            Berechnen();
        }

        private void ultraGrid1_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            e.Layout.Appearance.ForeColor = Color.FromArgb(53, 79, 112);
            e.Layout.Appearance.BackColor = Color.FromArgb(231, 235, 239);
            e.Layout.Override.ActiveRowAppearance.BackColor = Color.FromArgb(251, 230, 148);
            e.Layout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
            e.Layout.Override.AllowAddNew = AllowAddNew.No;
            e.Layout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            e.Layout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False;
            e.Layout.Override.CellClickAction = CellClickAction.RowSelect;
            e.Layout.Override.HeaderClickAction = HeaderClickAction.SortSingle;
            e.Layout.Override.FilterUIType = FilterUIType.FilterRow;

            // Zahlen rechtsbündig, Beträge und Mengen mit zwei bis vier Nachkommastellen, ganze Zahlen (z. B. Artikelnummern) ohne
            foreach (UltraGridColumn col in e.Layout.Bands[0].Columns)
            {
                if (col.DataType == typeof(string)) continue;
                col.CellAppearance.TextHAlign = Infragistics.Win.HAlign.Right;
                if (col.DataType == typeof(decimal) || col.DataType == typeof(double)) col.Format = Ganzzahlig(col.Key) ? null : "#,##0.00##";
            }

            Spalten_einrichten(e.Layout);
        }

        /// <summary>Eine Spalte der Abfrage, die die Datenbank ohne Nachkommastellen angibt (DECIMAL(n,0)).</summary>
        private bool Ganzzahlig(string spalte)
        {
            foreach (DataRow dr in tblSchema.Rows)
                if (Convert.ToString(dr["ColumnName"]) == spalte) return Convert.ToString(dr["NumericScale"]) == "0";
            return false;
        }
        #endregion

        #region Ausgabe
        /// <summary>
        /// Für Masken, die eine andere ohne Fenster aufruft (Tagesabschluss): berechnet die Zeilen
        /// des Zeitraums und gibt sie auf Drucker (AnzahlAusdrucke mal) oder Bildschirm aus.
        /// </summary>
        public bool Ausgabe(DateTime DatumVon, DateTime DatumBis, bool AusgabeDrucker, int AnzahlAusdrucke)
        {
            if (!Zeitraum_gueltig(DatumVon, DatumBis))
            {
                help.log.Show_MessageBox(LogBereich, "Bitte einen gültigen Zeitraum angeben: Datum von und bis, von nicht nach bis.", MessageBoxButtons.OK);
                return false;
            }
            if (!Zeilen_berechnen(DatumVon.Date, DatumBis.Date)) return false;

            StiReport rpt = Bericht();
            if (AusgabeDrucker)
            {
                rpt.PrinterSettings.ShowDialog = false;
                for (int i = 0; i < Math.Max(1, AnzahlAusdrucke); i++) rpt.Print();
            }
            else
                rpt.Show();
            Nach_Ausgabe(AusgabeDrucker);
            return true;
        }

        /// <summary>Der Bericht: ein Kopf (Firma, Bericht, Zeitraum) und die berechneten Zeilen.</summary>
        protected StiReport Bericht()
        {
            DataTable tblKopf = new DataTable("Kopf");
            tblKopf.Columns.Add("Firma");
            tblKopf.Columns.Add("Bericht");
            tblKopf.Columns.Add(Datum == Datumsauswahl.Stichtag ? "Stichtag" : Datum == Datumsauswahl.Keine ? "Kassendatum" : "Zeitraum");
            tblKopf.Rows.Add(help.FaName, Berichtsname,
                Datum == Datumsauswahl.Zeitraum ? dtVon.ToString("dd.MM.yyyy") + " - " + dtBis.ToString("dd.MM.yyyy") : dtBis.ToString("dd.MM.yyyy"));

            StiReport rpt = new StiReport();
            rpt.ReportName = Berichtsname;
            rpt.RegData(tblKopf);
            rpt.RegData(tblZeilen);
            rpt.Render(false);
            return rpt;
        }

        /// <summary>Monatsauswertungen: auf den gewählten Drucker und als Datei in den Ordner der E-Mail.</summary>
        private void Monatsauswertung_ausgeben()
        {
            try
            {
                StiReport rpt = Bericht();
                if (help.MonatsauswertungenDrucker) rpt.Print(false, help.MonatsauswertungenPrinterSettings);
                if (help.MonatsauswertungenEmail)
                    rpt.ExportDocument(StiExportFormat.Pdf, help.WorkingDirectory + "\\" + help.MonatsauswertungenGUID + "\\" + Berichtsname + ".pdf");
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(LogBereich, ex, MessageBoxButtons.OK);
            }
        }

        /// <summary>Gibt die Zeilen aus; sind sie nicht für die Daten der Maske berechnet, zuerst berechnen.</summary>
        private void btnAusgabe_Click(object sender, EventArgs e)
        {
            object von = Datum == Datumsauswahl.Zeitraum ? udteVon.Value : udteBis.Value;
            if (tblZeilen == null || Datum != Datumsauswahl.Keine && (!(von is DateTime) || !(udteBis.Value is DateTime) ||
                ((DateTime)von).Date != dtVon || ((DateTime)udteBis.Value).Date != dtBis))
            {
                if (!Berechnen()) return;
            }

            try
            {
                StiReport rpt = Bericht();
                if (rbAusgabeDrucker.Checked)
                {
                    // Der Druckdialog nur bei A4-Ausgabe, wie bei den anderen Berichten
                    rpt.PrinterSettings.ShowDialog = help.AusgabeA4;
                    rpt.Print();
                }
                else
                    rpt.Show(this);
                Nach_Ausgabe(rbAusgabeDrucker.Checked);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(LogBereich, ex, MessageBoxButtons.OK);
            }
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

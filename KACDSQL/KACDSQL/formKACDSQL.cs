using System;
using System.Data;
using System.Threading;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;

namespace KACDSQL
{
    /// <summary>
    /// Chipdetails: Liste der Chips (kacdsql), aus der Kopieren und Löschen geöffnet werden.
    /// Aus der Gästekartei (formKAGASQLdetails) geöffnet, gibt die Maske den übernommenen Chip in
    /// ChipNr zurück.
    /// </summary>
    public partial class formKACDSQL : Form
    {
        public enum AufrufAus
        {
            Unknown,
            Gaestekartei,
            FormKAGASQL
        }

        public static kahelp.clsKahelp help;
        public static string sGroupSep = Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator;

        private string sSQL;
        public PsqlCommand cmd;
        private PsqlDataAdapter _da;
        private DataSet _ds;

        public Form _formParent;
        private bool bAufrufAusMenue;
        private AufrufAus _AufrufAus = AufrufAus.Unknown;
        private long i64ChipNr = 0;

        /// <summary>
        /// Der mit "Übernehmen" gewählte Chip, 0 wenn keiner übernommen wurde.
        /// </summary>
        public long ChipNr { get { return i64ChipNr; } }

        /// <summary>
        /// AufrufAusMenue = true: die Maske steht für sich (Chipdetails aus dem Menü) und blendet
        /// die Hauptmaske aus; false: sie wird für die Gästekartei gebaut und über deren Maske
        /// geöffnet.
        /// </summary>
        public formKACDSQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent, bool AufrufAusMenue)
        {
            // Verbindung mit Datenbank übergeben; cmd nutzen auch Kopieren und Löschen
            cmd = new PsqlCommand();
            cmd.Connection = con;
            _da = new PsqlDataAdapter();
            _ds = new DataSet();

            help = kahelp;
            _formParent = formParent;
            bAufrufAusMenue = AufrufAusMenue;

            InitializeComponent();

            if (_formParent != null) help.SetWindowStateLocationSize(true, _formParent, this);
        }

        /// <summary>
        /// Zeigt die Liste; ein ChipNr größer 0 wird in der Liste aktiviert.
        /// </summary>
        public void form_show(AufrufAus aufrufAus, long ChipNr)
        {
            _AufrufAus = aufrufAus;
            i64ChipNr = 0;
            // Übernehmen gibt es nur für die Gästekartei-Details, die den Chip zurücklesen
            ubtnUebernehmen.Visible = (_AufrufAus == AufrufAus.FormKAGASQL);

            ultraGrid1_refresh();
            Zeile_aktivieren(ChipNr);

            ShowDialog();
        }

        private void formKACDSQL_Shown(object sender, EventArgs e)
        {
            if (bAufrufAusMenue && _formParent != null) _formParent.Hide();
        }

        private void ultraGrid1_refresh()
        {
            try
            {
                sSQL = "SELECT * FROM kacdsql ORDER BY cdnr";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;

                _ds.Clear();
                _da.Fill(_ds, "kacdsql");
                ultraGrid1.DataSource = _ds.Tables["kacdsql"];
            }
            catch (PsqlException ex)
            {
                help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.kacdsql, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.kacdsql, ex, MessageBoxButtons.OK);
            }
        }

        private void Zeile_aktivieren(long ChipNr)
        {
            if (ChipNr <= 0) return;
            for (int i = 0; i < ultraGrid1.Rows.Count; i++)
            {
                if (Convert.ToInt64(ultraGrid1.Rows[i].Cells["cdnr"].Value) == ChipNr)
                {
                    ultraGrid1.Rows[i].Activate();
                    break;
                }
            }
        }

        /// <summary>
        /// Chipnummer der aktiven Zeile, 0 wenn keine Zeile gewählt ist (mit Meldung).
        /// </summary>
        private long AktiveChipNr()
        {
            if (ultraGrid1.ActiveRow == null || ultraGrid1.ActiveRow.Index < 0)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.kacdsql, "Bitte eine Zeile auswählen", MessageBoxButtons.OK);
                return 0;
            }
            return Convert.ToInt64(ultraGrid1.ActiveRow.Cells["cdnr"].Value);
        }

        private void ubtnKopieren_Click(object sender, EventArgs e)
        {
            long i64Chip = AktiveChipNr();
            if (i64Chip == 0) return;

            using (formKACDSQLkopieren fKopieren = new formKACDSQLkopieren(this, i64Chip))
            {
                fKopieren.ShowDialog();

                if (fKopieren.bRefresh)
                {
                    ultraGrid1_refresh();
                    Zeile_aktivieren(i64Chip);
                }
            }
        }

        private void ubtnLoeschen_Click(object sender, EventArgs e)
        {
            using (formKACDSQLcdloeschen fLoeschen = new formKACDSQLcdloeschen(this))
            {
                fLoeschen.ShowDialog();

                if (fLoeschen.bRefresh) ultraGrid1_refresh();
            }
        }

        private void ubtnUebernehmen_Click(object sender, EventArgs e)
        {
            long i64Chip = AktiveChipNr();
            if (i64Chip == 0) return;

            i64ChipNr = i64Chip;
            Close();
        }

        private void ultraGrid1_DoubleClickRow(object sender, Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs e)
        {
            if (ubtnUebernehmen.Visible) ubtnUebernehmen_Click(ubtnUebernehmen, new EventArgs());
        }

        private void uBtnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}

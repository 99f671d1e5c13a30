/*
 * Books goods receipts or prints purchase orders for one supplier, chosen by the flag passed to
 * form_show. form_show resets the mask, fills the supplier and store lists from the database and
 * opens it modally. Articles entered by number or picked in the article master become rows of the
 * in-memory table tblPos behind the grid. Buchen then either writes positions, stock movements,
 * stock updates and finally a document header through the one shared command cmd, or hands a copy
 * of the rows to a Stimulsoft report.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Pervasive.Data.SqlClient;
using Stimulsoft.Report;
using kalog;

namespace TELDANIA
{
    /// <summary>
    /// Warenwirtschaft Einkauf: Wareneingang (Beleg in kawzsql/kawpsql, Bestand in kaarlasql)
    /// oder Bestellung (Ausdruck über Reports\DA4_Bestellung.mrt) bei einem Lieferanten. Artikel
    /// werden per Nummer oder über den Artikelstamm (formKAARSQL) gewählt; die Statistik der
    /// Wareneingänge öffnet formTELDANIAstatistik.
    /// </summary>
    public partial class formTELDANIA : Form
    {
        #region Deklarationen
        // Die Statistik (formTELDANIAstatistik) liest help und sReportPath statisch und teilt
        // Verbindung, Kommando und Adapter.
        public static kahelp.clsKahelp help;
        /// <summary>
        /// Static, so it holds the path computed by the most recently constructed instance.
        /// </summary>
        public static string sReportPath;
        /// <summary>
        /// Supplied by the caller; this form only runs commands on it and never opens or closes it.
        /// </summary>
        public PsqlConnection _con;
        /// <summary>
        /// One command reused for every statement. Each step clears its parameters before setting
        /// new text, because the ? placeholders bind by position.
        /// </summary>
        public PsqlCommand cmd;
        public PsqlDataAdapter _da;
        public bool bFilialverwaltung;
        /// <summary>
        /// Betrieb number written into every document row; form_show sets it to
        /// help.Betriebszuordnung under branch management and to 0 otherwise.
        /// </summary>
        public int iBetriebNr;

        private string sSQL;
        /// <summary>
        /// A field rather than a local so FormClosing can reach it.
        /// </summary>
        private PsqlDataReader _dr;
        private string sDataPath;
        private string sPRSTART;
        private string sFilVerwPfad;
        public string sMyWSNR;
        /// <summary>
        /// Set on each form_show call; decides the captions, the visible invoice fields and what
        /// btnBuchen does.
        /// </summary>
        private bool bWareneingang;
        private int iPasswortEbeneAktiv;
        private KAARSQL.formKAARSQL frmKaar;
        /// <summary>
        /// Rows to be booked or printed; cleared on each form_show and after a successful booking
        /// or print.
        /// </summary>
        private DataTable tblPos;

        public Form _formParent;
        #endregion

        #region Form Init, Shown
        public formTELDANIA(PsqlConnection con, string DataPath, string PRSTART, string FilVerwPfad, kahelp.clsKahelp kahelp, string WSNR, Form formParent, KAARSQL.formKAARSQL formKaar)
        {
            _con = con;
            cmd = new PsqlCommand();
            cmd.Connection = _con;
            _da = new PsqlDataAdapter();

            sDataPath = DataPath;
            // Wie bei den anderen Masken: "C:\App\psql\Data\" ergibt "C:\App\Reports"; die
            // Statistik hängt den Trenner selbst an.
            sReportPath = sDataPath.Remove(sDataPath.ToUpper().LastIndexOf("PSQL")) + "Reports";
            sPRSTART = PRSTART;
            sFilVerwPfad = FilVerwPfad;

            help = kahelp;
            sMyWSNR = WSNR;
            _formParent = formParent;
            frmKaar = formKaar;

            // The splash screen opened here is closed in formTELDANIA_Shown, once this form is on
            // screen.
            help.SplashScreenShow(_formParent.Location, _formParent.Size);
            help.SetWindowStateLocationSize(true, _formParent, this);

            InitializeComponent();

            // Column order matters: the grid hides every column after index 5, and
            // Artikel_hinzufuegen adds rows by position in this order.
            tblPos = new DataTable("Positionen");
            tblPos.Columns.Add("ArtikelNr", typeof(int));
            tblPos.Columns.Add("Bezeichnung", typeof(string));
            tblPos.Columns.Add("Mengeneinheit", typeof(string));
            tblPos.Columns.Add("Menge", typeof(double));
            tblPos.Columns.Add("EK_Preis", typeof(double));
            tblPos.Columns.Add("MwSt", typeof(double));
            // Für die Umrechnung der Menge in kleinste Einheiten (Bestand)
            tblPos.Columns.Add("Inhalt", typeof(double));
            tblPos.Columns.Add("EinheitInhalt", typeof(string));
            tblPos.Columns.Add("EinheitOffen", typeof(string));
            tblPos.Columns.Add("EinhProGebinde", typeof(int));
            ultraGridPos.DataSource = tblPos;
        }

        private void formTELDANIA_Shown(object sender, EventArgs e)
        {
            // The parent is hidden only now, so it stays visible until this mask appears.
            _formParent.Hide();
            help.SplashScreenClose();
        }

        /// <summary>
        /// Wareneingang = true bucht Wareneingänge, sonst werden Bestellungen gedruckt.
        /// </summary>
        public DialogResult form_show(bool Wareneingang, int PasswortEbeneAktiv)
        {
            bWareneingang = Wareneingang;
            iPasswortEbeneAktiv = PasswortEbeneAktiv;
            bFilialverwaltung = help.Filialverwaltung;
            iBetriebNr = bFilialverwaltung ? help.Betriebszuordnung : 0;

            Text = bWareneingang ? " Wareneingang" : " Bestellung";
            uGroupBox1.Text = bWareneingang ? "Wareneingang" : "Bestellung";
            btnBuchen.Text = bWareneingang ? "Buchen" : "Drucken";
            // The invoice number, its label and the paid checkbox are shown only for receipts;
            // printing an order never reads them.
            ultraLabel4.Visible = tbRechnungNr.Visible = ucbBezahlt.Visible = bWareneingang;

            // The lists are reloaded on every call, so suppliers or stores added in the meantime
            // appear.
            Auswahllisten_fuellen();
            udtDatum.DateTime = help.KassendatumDateTime;
            tbRechnungNr.Text = string.Empty;
            ucbBezahlt.Checked = false;
            tbArtikelNr.Text = string.Empty;
            tblPos.Clear();

            // ShowDialog blocks until the mask closes, so the caller gets the result only after
            // all booking or printing is done.
            return ShowDialog();
        }
        #endregion

        #region Auswahllisten
        private void Auswahllisten_fuellen()
        {
            uceLief.Items.Clear();
            uceLager.Items.Clear();
            // Store 0 is added by hand before the database rows. It is therefore always the first
            // entry, even when kalasql is empty or the query fails.
            uceLager.Items.Add(0, "0 - Hauptlager");
            try
            {
                cmd.Parameters.Clear();
                cmd.CommandText = "SELECT lisqlnr, RTRIM(lisqlname) FROM " + help.DB_NameEX_LI + "kalisql ORDER BY lisqlnr";
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                    uceLief.Items.Add(Convert.ToInt32(_dr.GetValue(0)), _dr.GetValue(0).ToString() + " - " + _dr.GetValue(1).ToString());
                _dr.Close();

                cmd.CommandText = "SELECT lasqlnr, RTRIM(lasqlbez) FROM " + help.DB_NameEX_AR + "kalasql ORDER BY lasqlnr";
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                    uceLager.Items.Add(Convert.ToInt32(_dr.GetValue(0)), _dr.GetValue(0).ToString() + " - " + _dr.GetValue(1).ToString());
                _dr.Close();
            }
            catch (PsqlException psqle)
            {
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.Wareneingangsbuch, psqle, MessageBoxButtons.OK);
            }
            catch (Exception e)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.Wareneingangsbuch, e, MessageBoxButtons.OK);
            }
            // No supplier is preselected; btnBuchen will not proceed until one is chosen.
            uceLief.Value = null;
            // Index 0 is the Hauptlager entry added first.
            uceLager.SelectedIndex = 0;
        }
        #endregion

        #region Artikel
        private void tbArtikelNr_KeyDown(object sender, KeyEventArgs e)
        {
            int iArtNr;
            // Only Enter with a whole number adds an article. Any other text leaves the box as it
            // is and the key is not marked handled.
            if (e.KeyValue == (int)Keys.Enter && int.TryParse(tbArtikelNr.Text.Trim(), out iArtNr))
            {
                Artikel_hinzufuegen(iArtNr);
                e.Handled = true;
            }
        }

        /// <summary>
        /// Wählt den Artikel im Artikelstamm; dessen ReturnValue ist die Artikelnummer. Beim
        /// Schließen des Artikelstamms zeigt clsSqlHandler diese Maske wieder.
        /// </summary>
        private void btnArtikelstamm_Click(object sender, EventArgs e)
        {
            // Reset so that leaving the article master without a choice adds nothing, rather than
            // re-adding the previous pick.
            frmKaar.ReturnValue = 0;
            KAARSQL.formKAARSQL.bStandardModus = true;
            frmKaar.iPasswortEbeneAktiv = iPasswortEbeneAktiv;
            help.SetWindowStateLocationSize(true, this, frmKaar);
            Hide();
            frmKaar.form_show(KAARSQL.formKAARSQL.AufrufAus.AArtWare, 0, 0, string.Empty);
            // A ReturnValue of 0 or less means no article was chosen.
            if (frmKaar.ReturnValue > 0) Artikel_hinzufuegen(frmKaar.ReturnValue);
        }

        private void Artikel_hinzufuegen(int ArtikelNr)
        {
            // The info depends on the selected store. Index 0 says whether the article can be
            // purchased; indices 1 to 5 and 13 fill Bezeichnung through EinhProGebinde in column
            // order.
            List<object> lInfo = help.ArtikelEK_Info(ArtikelNr, Convert.ToInt32(uceLager.Value));
            if (!(bool)lInfo[0])
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.Wareneingangsbuch, "Artikel " + ArtikelNr + " ist kein Einkaufsartikel", MessageBoxButtons.OK);
                tbArtikelNr.Focus();
                return;
            }

            // Each call adds a new row, even for an article already listed. Quantity starts at 1,
            // and the price is 0 until a supplier is chosen. VAT is the rate of the product group
            // that help.Artikel_WG_1 returns.
            tblPos.Rows.Add(new object[] { ArtikelNr, lInfo[1], lInfo[2], 1d,
                uceLief.Value == null ? 0d : help.ArtikelEK_Preis(ArtikelNr, Convert.ToInt32(uceLief.Value)),
                help.Warengruppe_MwStProzent(help.Artikel_WG_1(ArtikelNr)),
                Convert.ToDouble(lInfo[3]), lInfo[4], lInfo[5], Convert.ToInt32(lInfo[13]) });
            // Cleared only on success; a rejected number stays in the box and the box gets the
            // focus.
            tbArtikelNr.Text = string.Empty;
        }

        private void ultraGridPos_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            e.Layout.AutoFitStyle = AutoFitStyle.ResizeAllColumns;
            foreach (UltraGridColumn col in e.Layout.Bands[0].Columns)
            {
                // Nur Menge und Einkaufspreis sind änderbar; die Umrechnungswerte bleiben verborgen.
                col.CellActivation = (col.Key == "Menge" || col.Key == "EK_Preis") ? Activation.AllowEdit : Activation.NoEdit;
                // Index 5 is MwSt in the constructor's column order, so the four conversion
                // columns after it are hidden; inserting a column before MwSt shifts this.
                col.Hidden = col.Index > 5;
            }
        }
        #endregion

        #region Buchen, Drucken
        private void btnBuchen_Click(object sender, EventArgs e)
        {
            // Without a supplier or without rows nothing is booked or printed; the focus moves to
            // the missing input and no message appears.
            if (uceLief.Value == null)
            {
                uceLief.Focus();
                return;
            }
            if (tblPos.Rows.Count == 0)
            {
                tbArtikelNr.Focus();
                return;
            }

            if (bWareneingang)
                Wareneingang_buchen();
            else
                Bestellung_drucken();
        }

        /// <summary>
        /// Ein Beleg (wzart 'R') mit einer Position je Artikel; der Bestand des gewählten Lagers
        /// wächst um die Menge in kleinsten Einheiten (negative Mengen sind Warenausgänge), je Position
        /// mit einer Lagerbewegung der Art 1 in kalksql.
        /// </summary>
        private void Wareneingang_buchen()
        {
            int iLief = Convert.ToInt32(uceLief.Value);
            int iLager = Convert.ToInt32(uceLager.Value);
            // The date is kept as a six-digit number, year first, in every table written below.
            int iDatum = Convert.ToInt32(udtDatum.DateTime.ToString("yyMMdd"));
            long lReNr;
            // Text that is not a number leaves lReNr at 0, which is then stored as the invoice
            // number.
            long.TryParse(tbRechnungNr.Text.Trim(), out lReNr);
            double dNetto = 0, dSteuer = 0;

            try
            {
                cmd.Parameters.Clear();
                // The next document number per Betrieb for type 'R' is the highest so far plus
                // one, or 1 when none exists; 41 becomes 42.
                cmd.CommandText = "SELECT ISNULL(MAX(wzbelegnr), 0) + 1 FROM kawzsql WHERE wzbenr = ? AND wzart = 'R'";
                cmd.Parameters.Add(new PsqlParameter("wzbenr", iBetriebNr));
                long lBelegNr = Convert.ToInt64(cmd.ExecuteScalar());

                foreach (DataRow row in tblPos.Rows)
                {
                    double dMenge = Convert.ToDouble(row["Menge"]);
                    // A row with quantity 0 writes neither a position nor a stock movement. If
                    // every row is 0, the header is still written with zero totals.
                    if (dMenge == 0) continue;
                    // Rounded per position before summing: quantity 3 at 1.25 gives 3.75 net, and
                    // MwSt 20 gives 0.75 tax. The header totals are sums of these rounded values.
                    double dPosNetto = Math.Round(dMenge * Convert.ToDouble(row["EK_Preis"]), 2);
                    double dPosSteuer = Math.Round(dPosNetto * Convert.ToDouble(row["MwSt"]) / 100, 2);
                    dNetto += dPosNetto;
                    dSteuer += dPosSteuer;

                    cmd.Parameters.Clear();
                    cmd.CommandText = "INSERT INTO kawpsql (wpbenr, wpbenr1, wpdatum, wpdatum1, wpart, wpart1, wpbelegnr, wparnr, wparnr1, wparbez, wplinr, wpmengeinant, wpnetto, wpsteuer) " +
                        "VALUES (?, ?, ?, ?, 'R', 'R', ?, ?, ?, ?, ?, ?, ?, ?)";
                    // Twelve values for the twelve placeholders, in column-list order; the names
                    // p0, p1 and so on only keep the parameters distinct.
                    foreach (object o in new object[] { iBetriebNr, iBetriebNr, iDatum, iDatum, lBelegNr, row["ArtikelNr"], row["ArtikelNr"], row["Bezeichnung"], iLief, dMenge, dPosNetto, dPosSteuer })
                        cmd.Parameters.Add(new PsqlParameter("p" + cmd.Parameters.Count, o));
                    cmd.ExecuteNonQuery();

                    // The entered quantity goes in as the second amount with the other two at 0.
                    // It is converted with the row's Inhalt, unit texts and EinhProGebinde into
                    // the smallest units the stock columns hold.
                    double dKlEinheiten = help.GebGanzeOffeneUmrechnenInKlEinheiten(0d, dMenge, 0d, row["EinheitInhalt"].ToString(), Convert.ToDouble(row["Inhalt"]), row["EinheitOffen"].ToString(), Convert.ToInt32(row["EinhProGebinde"]));
                    cmd.Parameters.Clear();
                    cmd.CommandText = "SELECT arlabestinkle FROM " + help.DB_NameEX_AR + "kaarlasql WHERE arlanr = ? AND arlalagernr = ?";
                    cmd.Parameters.Add(new PsqlParameter("arlanr", row["ArtikelNr"]));
                    cmd.Parameters.Add(new PsqlParameter("arlalagernr", iLager));
                    object oBestand = cmd.ExecuteScalar();
                    // A missing stock row counts as stock 0; the UPDATE below then changes nothing
                    // and the row is inserted.
                    double dBestandAlt = oBestand == null || oBestand == DBNull.Value ? 0 : Convert.ToDouble(oBestand);

                    // Zugangsbuchung (Art 1); lksort zählt je Artikel und Tag über alle Buchungsarten
                    cmd.Parameters.Clear();
                    // With two movements already recorded for this article on this day, the result
                    // is 3.
                    cmd.CommandText = "SELECT ISNULL(MAX(lksort1), 0) + 1 FROM " + help.DB_NameEX_AR + "kalksql WHERE lkekarnr1 = ? AND lkdatum1 = ?";
                    cmd.Parameters.Add(new PsqlParameter("lkekarnr1", row["ArtikelNr"]));
                    cmd.Parameters.Add(new PsqlParameter("lkdatum1", iDatum));
                    long lSort = Convert.ToInt64(cmd.ExecuteScalar());
                    cmd.Parameters.Clear();
                    cmd.CommandText = "INSERT INTO " + help.DB_NameEX_AR + "kalksql (lkart1, lkekarnr1, lkdatum1, lksort1, lklagernrnum2, lkekarnr2, lkdatum2, lksort2" +
                        ", lkbestandaltinkle, lkbestandneuinkle, lkbestveraendinkle, lkbestveraendinant, lkekbetragnetto, lkdatensatznichtverw" +
                        ", lkdatum, lkekarnr, lksort, lkekarnr3, lklagernrnum3, lkdatum3, lksort3) VALUES (1, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, 0, ?, ?, ?, ?, ?, ?, ?)";
                    // Nineteen values for the nineteen placeholders; the article, date and sort
                    // number repeat across the numbered key columns. New stock is old plus change,
                    // so 10 plus 24 gives 34.
                    foreach (object o in new object[] { row["ArtikelNr"], iDatum, lSort, iLager, row["ArtikelNr"], iDatum, lSort, dBestandAlt, dBestandAlt + dKlEinheiten, dKlEinheiten, dMenge, dPosNetto, iDatum, row["ArtikelNr"], lSort, row["ArtikelNr"], iLager, iDatum, lSort })
                        cmd.Parameters.Add(new PsqlParameter("p" + cmd.Parameters.Count, o));
                    cmd.ExecuteNonQuery();

                    cmd.Parameters.Clear();
                    cmd.CommandText = "UPDATE " + help.DB_NameEX_AR + "kaarlasql SET arlabestinkle = arlabestinkle + ? WHERE arlanr = ? AND arlalagernr = ?";
                    cmd.Parameters.Add(new PsqlParameter("arlabestinkle", dKlEinheiten));
                    cmd.Parameters.Add(new PsqlParameter("arlanr", row["ArtikelNr"]));
                    cmd.Parameters.Add(new PsqlParameter("arlalagernr", iLager));
                    // ExecuteNonQuery returns the number of updated rows; 0 means no stock row
                    // exists yet for this article and store.
                    if (cmd.ExecuteNonQuery() == 0)
                    {
                        // Erster Zugang des Artikels in diesem Lager
                        cmd.CommandText = "INSERT INTO " + help.DB_NameEX_AR + "kaarlasql (arlabestinkle, arlanr, arlalagernr, arlamindinkle, arlasollinkle, arlaeinheitengebinde) VALUES (?, ?, ?, 0, 0, 0)";
                        // The UPDATE's parameters stay in place and already match this column
                        // order: amount, article, store.
                        cmd.ExecuteNonQuery();
                    }
                }

                // The header is written last because its net, tax and gross are the sums gathered
                // over the positions.
                cmd.Parameters.Clear();
                cmd.CommandText = "INSERT INTO kawzsql (wzbenr, wzbenr1, wzdatum, wzdatum1, wzart, wzbelegnr, wzrenr, wzlinr, wznetto, wzsteuer, wzbrutto, wzbezahlt, wzlanrx) " +
                    "VALUES (?, ?, ?, ?, 'R', ?, ?, ?, ?, ?, ?, ?, ?)";
                // The store is stored as text padded to two digits, so 3 becomes 03 and 12 stays
                // 12; the checkbox becomes 1 or 0.
                foreach (object o in new object[] { iBetriebNr, iBetriebNr, iDatum, iDatum, lBelegNr, lReNr, iLief, dNetto, dSteuer, dNetto + dSteuer, ucbBezahlt.Checked ? 1 : 0, iLager.ToString().PadLeft(2, '0') })
                    cmd.Parameters.Add(new PsqlParameter("p" + cmd.Parameters.Count, o));
                cmd.ExecuteNonQuery();

                // Cleared only after the header is written, so after an exception the positions
                // stay in the grid.
                tblPos.Clear();
                tbRechnungNr.Text = string.Empty;
            }
            catch (PsqlException psqle)
            {
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.Wareneingangsbuch, psqle, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.Wareneingangsbuch, ex, MessageBoxButtons.OK);
            }
        }

        private void Bestellung_drucken()
        {
            // sReportPath has no trailing separator, so one is added here.
            string sFileName = sReportPath + "\\DA4_Bestellung.mrt";
            if (!File.Exists(sFileName))
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.Wareneingangsbuch, "Datei nicht vorhanden: " + sFileName, MessageBoxButtons.OK);
                return;
            }

            // A copy, so removing columns for the report leaves tblPos and the grid unchanged.
            DataTable tblBestellung = tblPos.Copy();
            tblBestellung.TableName = "Bestellung";
            // An expression column the DataTable computes for each row without rounding, e.g. 3 *
            // 1.25 = 3.75.
            tblBestellung.Columns.Add("Netto", typeof(double), "Menge * EK_Preis");
            // Only ArtikelNr, Bezeichnung, Mengeneinheit, Menge, EK_Preis and Netto reach the
            // report.
            foreach (string sSpalte in new[] { "MwSt", "Inhalt", "EinheitInhalt", "EinheitOffen", "EinhProGebinde" })
                tblBestellung.Columns.Remove(sSpalte);

            DataTable tblStatischeFelder = new DataTable("StatischeFelder");
            tblStatischeFelder.Columns.Add("Lizenzname", typeof(String));
            tblStatischeFelder.Columns.Add("Lieferant", typeof(String));
            tblStatischeFelder.Columns.Add("Lager", typeof(String));
            tblStatischeFelder.Columns.Add("Datum", typeof(DateTime));
            // One row of header data; the supplier and store texts are the displayed entries,
            // number plus name.
            tblStatischeFelder.Rows.Add(new object[] { help.FaName, uceLief.Text, uceLager.Text, udtDatum.DateTime });

            try
            {
                StiReport rpt = new StiReport();
                rpt.Load(sFileName);
                // Both tables are registered under their TableName, Bestellung and
                // StatischeFelder.
                rpt.RegData(tblBestellung);
                rpt.RegData(tblStatischeFelder);
                rpt.Render(true);
                // help.AusgabeA4 decides whether the print dialog appears before printing.
                rpt.PrinterSettings.ShowDialog = help.AusgabeA4;
                rpt.Print();
                // Cleared only when rendering and printing raised no exception.
                tblPos.Clear();
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.Wareneingangsbuch, ex, MessageBoxButtons.OK);
            }
        }
        #endregion

        #region Statistik, Schließen
        /// <summary>
        /// Die Statistik verdeckt diese Maske und gibt beim Schließen ihre Lage zurück.
        /// </summary>
        private void btnStatistik_Click(object sender, EventArgs e)
        {
            // Both arguments are this form. The using block disposes the statistics form once
            // form_Show returns, and Show then makes this mask visible again.
            using (formTELDANIAstatistik frmStatistik = new formTELDANIAstatistik(this, this))
                frmStatistik.form_Show();
            Show();
        }

        private void btnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void formTELDANIA_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closes a reader left open, for example when Auswahllisten_fuellen failed between
            // ExecuteReader and Close.
            if (_dr != null && !_dr.IsClosed) _dr.Close();
        }
        #endregion
    }
}

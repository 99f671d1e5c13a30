/*
 * Shows the stock of every article in every store as an editable list and books the entries made
 * there. form_show selects one of two modes: counted stock, or differences. The mode sets the
 * button text, the report name and the input column that Zeilen_aufbereiten adds and
 * Spalten_einrichten leaves editable. The save button turns each entered row into a new stock
 * value. For each row, Bestand_buchen writes an inventory booking and then updates the store
 * stock. Afterwards the list is calculated again.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using Infragistics.Win.UltraWinGrid;
using kalog;

namespace KAWEBASQL
{
    /// <summary>
    /// Lagerkorrektur je Lager und Artikel (kaarlasql): "Bestand abspeichern" übernimmt die
    /// gezählten Mengen als Bestand (ohne Eingabe 0, wenn der Firmenstamm das vorgibt),
    /// "Differenzkorrektur" bucht die eingegebenen Zu- und Abgänge. Jede Änderung steht als
    /// Inventurbuchung (Art 4) mit altem und neuem Bestand in kalksql, wie die Differenzenliste sie
    /// liest.
    /// </summary>
    public partial class formKAWEBASQL : Masken.Gemeinsam.formAuswertung
    {
        /// <summary>
        /// Chooses the mode; it must be set by form_show before Zeigen, because the input column
        /// and the names depend on it.
        /// </summary>
        private bool bBestandAbspeichern;

        public formKAWEBASQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent, true)
        {
            InitializeComponent();
        }

        public DialogResult form_show(bool BestandAbspeichern)
        {
            bBestandAbspeichern = BestandAbspeichern;
            btnSpeichern.Text = bBestandAbspeichern ? "Bestand abspeichern" : "Differenzen buchen";
            return Zeigen();
        }

        protected override string Berichtsname { get { return bBestandAbspeichern ? "Lagerkorrektur Bestand" : "Lagerkorrektur Differenzen"; } }

        /// <summary>
        /// Both modes log under the same area.
        /// </summary>
        protected override clsKalog.enumTabellen LogBereich { get { return clsKalog.enumTabellen.LagerkorrBestandAbspeichern; } }

        /// <summary>
        /// No date selection: the list always shows the current stock.
        /// </summary>
        protected override Datumsauswahl Datum { get { return Datumsauswahl.Keine; } }

        /// <summary>Die Spalte der Eingabe: gezählter Bestand oder Differenz.</summary>
        private string Eingabespalte { get { return bBestandAbspeichern ? "Gezählt" : "Differenz"; } }

        protected override string SQL_Zeilen()
        {
            return "SELECT arlalagernr AS Lager, arlanr AS ArtikelNr, RTRIM(arbez) AS Bezeichnung, CAST(arlabestinkle AS DECIMAL(13,3)) AS Bestand"
                + " FROM " + help.DB_NameEX_AR + "kaarlasql LEFT JOIN " + help.DB_NameEX_AR + "kaarsql ON arnr = arlanr"
                + " ORDER BY arlalagernr, arlanr";
        }

        protected override DataTable Zeilen_aufbereiten(DataTable tbl, DateTime von, DateTime bis)
        {
            // The input column starts empty (DBNull) in every row, so only rows the user fills in
            // are booked, apart from the null option below.
            tbl.Columns.Add(Eingabespalte, typeof(decimal));
            return tbl;
        }

        /// <summary>Nur die Spalte der Eingabe ist änderbar.</summary>
        protected override void Spalten_einrichten(UltraGridLayout layout)
        {
            // Updates are allowed on the layout as a whole, and every column except the input
            // column is then locked.
            layout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
            foreach (UltraGridColumn col in layout.Bands[0].Columns)
                col.CellActivation = col.Key == Eingabespalte ? Activation.AllowEdit : Activation.NoEdit;
        }

        private void btnSpeichern_Click(object sender, EventArgs e)
        {
            // Nothing has been loaded yet, so there is nothing to book.
            if (tblZeilen == null) return;

            // Beim Abspeichern des Bestands zählt ein Artikel ohne Eingabe als 0, wenn der Firmenstamm es so vorgibt
            bool bNullEintragen = bBestandAbspeichern && help.BestandAbspeichernNullEintragen_SollbestandUeberschreiten[0];
            // Every booking of this run is dated on the cash date as a yyMMdd integer.
            int iDatum = Convert.ToInt32(help.KassendatumYYMMDD);
            int iAnzahl = 0;

            try
            {
                foreach (DataRow dr in tblZeilen.Rows)
                {
                    decimal dEingabe;
                    if (dr[Eingabespalte] != DBNull.Value) dEingabe = Convert.ToDecimal(dr[Eingabespalte]);
                    else if (bNullEintragen) dEingabe = 0;
                    else continue;

                    // A missing stock is treated as 0.
                    decimal dAlt = dr["Bestand"] == DBNull.Value ? 0 : Convert.ToDecimal(dr["Bestand"]);
                    // With stock 10 and input 7, counted mode sets the new stock to 7 and
                    // difference mode sets it to 17.
                    decimal dNeu = bBestandAbspeichern ? dEingabe : dAlt + dEingabe;
                    // There is no transaction around the rows: rows booked before an error stay
                    // booked.
                    Bestand_buchen(Convert.ToInt32(dr["Lager"]), Convert.ToInt32(dr["ArtikelNr"]), dAlt, dNeu, iDatum);
                    iAnzahl++;
                }
                // The count is logged only when every row went through.
                help.log.Logfiles_write(LogBereich, Berichtsname + ": " + iAnzahl + " Artikel gebucht", clsKalog.enumLogModus.Normal);
            }
            catch (PsqlException pex)
            {
                help.log.Show_MessageBox_PSQLException(LogBereich, pex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(LogBereich, ex, MessageBoxButtons.OK);
            }

            // Runs after success and after an error alike.
            Berechnen();
        }

        /// <summary>
        /// Setzt den Bestand eines Artikels in einem Lager und schreibt die Inventurbuchung dazu.
        /// lksort zählt je Artikel und Tag über alle Buchungsarten und Lager, damit alle vier Schlüssel
        /// (Datum/Artikel, Art/Artikel/Datum, Lager/Artikel/Datum und Artikel/Lager/Datum) eindeutig bleiben.
        /// </summary>
        private void Bestand_buchen(int LagerNr, int ArtikelNr, decimal BestandAlt, decimal BestandNeu, int DatumYYMMDD)
        {
            cmd.Parameters.Clear();
            // The next sort number is the highest one for this article and date plus 1, across all
            // booking kinds and stores: a highest value of 3 gives 4, and no booking at all gives
            // 1.
            cmd.CommandText = "SELECT MAX(lksort1) FROM " + help.DB_NameEX_AR + "kalksql WHERE lkekarnr1 = ? AND lkdatum1 = ?";
            cmd.Parameters.AddWithValue("lkekarnr1", ArtikelNr);
            cmd.Parameters.AddWithValue("lkdatum1", DatumYYMMDD);
            object oSort = cmd.ExecuteScalar();
            long lSort = (oSort == null || oSort == DBNull.Value ? 0 : Convert.ToInt64(oSort)) + 1;

            cmd.Parameters.Clear();
            // Kind 4 is fixed. The same article, date and sort number fill every key group, and
            // the store goes into groups 2 and 3. The recorded change is the new stock minus the
            // old stock.
            cmd.CommandText = "INSERT INTO " + help.DB_NameEX_AR + "kalksql"
                + " (lkart1, lkekarnr1, lkdatum1, lksort1, lklagernrnum2, lkekarnr2, lkdatum2, lksort2"
                + ", lkbestandaltinkle, lkbestandneuinkle, lkbestveraendinkle, lkdatensatznichtverw"
                + ", lkdatum, lkekarnr, lksort, lkekarnr3, lklagernrnum3, lkdatum3, lksort3)"
                + " VALUES (4, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, 0, ?, ?, ?, ?, ?, ?, ?)";
            cmd.Parameters.AddWithValue("lkekarnr1", ArtikelNr);
            cmd.Parameters.AddWithValue("lkdatum1", DatumYYMMDD);
            cmd.Parameters.AddWithValue("lksort1", lSort);
            cmd.Parameters.AddWithValue("lklagernrnum2", LagerNr);
            cmd.Parameters.AddWithValue("lkekarnr2", ArtikelNr);
            cmd.Parameters.AddWithValue("lkdatum2", DatumYYMMDD);
            cmd.Parameters.AddWithValue("lksort2", lSort);
            cmd.Parameters.AddWithValue("lkbestandaltinkle", BestandAlt);
            cmd.Parameters.AddWithValue("lkbestandneuinkle", BestandNeu);
            cmd.Parameters.AddWithValue("lkbestveraendinkle", BestandNeu - BestandAlt);
            cmd.Parameters.AddWithValue("lkdatum", DatumYYMMDD);
            cmd.Parameters.AddWithValue("lkekarnr", ArtikelNr);
            cmd.Parameters.AddWithValue("lksort", lSort);
            cmd.Parameters.AddWithValue("lkekarnr3", ArtikelNr);
            cmd.Parameters.AddWithValue("lklagernrnum3", LagerNr);
            cmd.Parameters.AddWithValue("lkdatum3", DatumYYMMDD);
            cmd.Parameters.AddWithValue("lksort3", lSort);
            cmd.ExecuteNonQuery();

            cmd.Parameters.Clear();
            // Runs after the insert. The new value is written as both stock and counted stock, the
            // old value is kept and the difference is stored, all dated on the booking date.
            cmd.CommandText = "UPDATE " + help.DB_NameEX_AR + "kaarlasql"
                + " SET arlabestinkle = ?, arlabestaltinkle = ?, arlaistinkle = ?, arlaistdatum = ?, arladiffinkle = ?"
                + " WHERE arlanr = ? AND arlalagernr = ?";
            cmd.Parameters.AddWithValue("arlabestinkle", BestandNeu);
            cmd.Parameters.AddWithValue("arlabestaltinkle", BestandAlt);
            cmd.Parameters.AddWithValue("arlaistinkle", BestandNeu);
            cmd.Parameters.AddWithValue("arlaistdatum", DatumYYMMDD);
            cmd.Parameters.AddWithValue("arladiffinkle", BestandNeu - BestandAlt);
            cmd.Parameters.AddWithValue("arlanr", ArtikelNr);
            cmd.Parameters.AddWithValue("arlalagernr", LagerNr);
            cmd.ExecuteNonQuery();
        }
    }
}

/*
 * Shows one database table in an UltraGrid and edits it through StammdatenDetails; each derived
 * mask fills in the table, key, columns and options in its constructor. Whenever the form becomes
 * visible, it builds a SELECT from Spalten and Vorgaben, reads the schema and the data on the
 * shared command, and binds the result to the grid. Neu, Ändern and double-click open the details
 * dialog, which calls back into Speichern, while Löschen removes the row and its LoeschenMit rows
 * in one transaction. bGeaendert records writes so that closing can write the check file.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinGrid;
using kahelp;
using kalock;
using kalog;
using Pervasive.Data.SqlClient;
using Stimulsoft.Report;
using Stimulsoft.Report.Components;
using Stimulsoft.Report.Dictionary;

namespace Masken.Gemeinsam
{
    /// <summary>
    /// Grundmaske der Stammdaten: zeigt die Zeilen einer Tabelle im UltraGrid, legt über den
    /// Detaildialog an (ein schon vorhandener Schlüssel wird abgewiesen), ändert, löscht und gibt die
    /// Liste über Stimulsoft aus. Jede Maske (KAWGSQL, KALASQL, ...) nennt in ihrem Konstruktor nur
    /// ihre Tabelle, ihren Schlüssel und ihre Spalten.
    /// </summary>
    public partial class StammdatenMaske : Form
    {
        /// <summary>
        /// The caller owns the connection; Untermaske passes it on, and Loeschen opens its
        /// transaction on it.
        /// </summary>
        protected PsqlConnection _con;
        /// <summary>
        /// One command serves every statement; each builder clears its Parameters before adding its
        /// own, so the parameter order must follow the order of the "?" placeholders.
        /// </summary>
        protected PsqlCommand cmd;
        private PsqlDataAdapter _da;
        /// <summary>
        /// Holds a single table named sTabelle, which the grid is bound to and whose column types
        /// Spaltentyp reports.
        /// </summary>
        private DataSet _ds;
        /// <summary>Die Spalten der Abfrage, wie die Datenbank sie beschreibt (GetSchemaTable).</summary>
        private DataTable _tblSchema;
        /// <summary>
        /// Text of the last built statement, shared by reading, writing and deleting.
        /// </summary>
        private string sSQL;

        protected string sDataPath;
        protected string sPRSTART;
        protected string sMyWSNR;
        protected clsKahelp help;
        /// <summary>
        /// Supplies the window position and is hidden while this mask is shown.
        /// </summary>
        public Form _formParent;

        #region Beschreibung der Tabelle (setzt die Maske in ihrem Konstruktor)
        /// <summary>Tabelle, z. B. "kawgsql".</summary>
        internal string sTabelle;
        /// <summary>help.DB_NameEX_..., wenn die Tabelle in der externen Datenbank liegen kann.</summary>
        internal string sDBPraefix = string.Empty;
        /// <summary>Die Spalten des Schlüssels key0.</summary>
        internal string[] sSchluessel;
        /// <summary>
        /// The order here sets the SELECT order, the dialog field order and the INSERT/UPDATE
        /// column order; each column is aliased to its Ueberschrift, so grid cells are addressed by
        /// Ueberschrift and value dictionaries by Name.
        /// </summary>
        internal readonly List<StammdatenSpalte> Spalten = new List<StammdatenSpalte>();
        /// <summary>Für den Namen der Füllspalte (help.BtrvFiller), die beim Anlegen leer geschrieben wird.</summary>
        internal clsKahelp.Table BtrvTabelle;
        /// <summary>
        /// Category passed with every message and exception box of this mask.
        /// </summary>
        internal clsKalog.enumTabellen LogTabelle = clsKalog.enumTabellen.Sonstiges;
        /// <summary>Sperre (kalock) während des Änderns; null: ohne Sperre.</summary>
        internal clsKalock.enumTabellen? SperrTabelle;
        /// <summary>Prüfdateien für die anderen Betriebe, nachdem in der Maske gespeichert wurde; null: keine.</summary>
        internal clsKahelp.CheckfileModus? Checkfile;
        /// <summary>
        /// Both flags are applied to button visibility each time the form is shown and are checked
        /// again in the click handlers.
        /// </summary>
        internal bool bNeuErlaubt = true;
        internal bool bLoeschenErlaubt = true;
        /// <summary>Die aufrufende Maske wird verborgen, solange diese gezeigt wird (nicht bei Untermasken).</summary>
        internal bool bElternAusblenden = true;
        /// <summary>Feste Werte: nur Zeilen mit diesen Werten werden gezeigt, neue bekommen sie.</summary>
        internal readonly Dictionary<string, object> Vorgaben = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        /// <summary>Untertabellen {Tabelle, Spalte}, deren Zeilen mit der Zeile gelöscht werden (Spalte = Schlüssel der Zeile).</summary>
        internal readonly List<string[]> LoeschenMit = new List<string[]>();
        #endregion

        /// <summary>Seit dem Öffnen wurde gespeichert oder gelöscht.</summary>
        protected bool bGeaendert;

        /// <summary>
        /// Only stores the connection and environment; the table description is set afterwards by
        /// the derived constructor, and nothing is read until the form becomes visible.
        /// </summary>
        public StammdatenMaske(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
        {
            // Verbindung mit Datenbank übergeben
            _con = con;
            cmd = new PsqlCommand();
            cmd.Connection = _con;
            _da = new PsqlDataAdapter();
            _ds = new DataSet();

            sDataPath = DataPath;
            sPRSTART = PRSTART;
            help = kahelp;
            sMyWSNR = WSNR;
            _formParent = formParent;

            InitializeComponent();

            // Takes window state, location and size from the parent before the first show.
            if (_formParent != null) help.SetWindowStateLocationSize(true, _formParent, this);
        }

        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
            // Hiding also raises VisibleChanged; only becoming visible reloads.
            if (!Visible) return;

            // Die Maske wird wiederverwendet (clsSqlHandler.Show*): bei jedem Zeigen neu lesen.
            bGeaendert = false;
            // The derived mask may change these flags after construction, so they are applied here
            // rather than in the constructor.
            uBtnNeu.Visible = bNeuErlaubt;
            uBtnLoeschen.Visible = bLoeschenErlaubt;
            ultraGrid1_refresh();
            // The parent is hidden only after loading; sub masks clear bElternAusblenden so the
            // calling mask stays visible behind them.
            if (bElternAusblenden && _formParent != null) _formParent.Hide();
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            base.OnFormClosing(e);
            // If another handler has cancelled closing, no check file is written.
            if (e.Cancel) return;
            // Written once per closing, and only if something was saved or deleted since the form
            // was last shown.
            if (bGeaendert && Checkfile != null) help.Write_Checkfile(Checkfile.Value);
        }

        #region Lesen

        // Daten holen und im UltraGrid darstellen
        internal void ultraGrid1_refresh()
        {
            // Name selects the column and Ueberschrift becomes its alias: a Schalter column
            // "aktiv" headed "Aktiv" gives "CAST(aktiv AS BIT) AS Aktiv", so the grid gets bool
            // values and shows check boxes.
            sSQL = "SELECT ";
            for (int i = 0; i < Spalten.Count; i++)
            {
                if (i > 0) sSQL += ", ";
                sSQL += (Spalten[i].Schalter ? "CAST(" + Spalten[i].Name + " AS BIT)" : Spalten[i].Name) + " AS " + Spalten[i].Ueberschrift;
            }
            // Cleared before Bedingung adds the Vorgaben parameters for this SELECT.
            cmd.Parameters.Clear();
            // With sDBPraefix empty, Vorgaben {gruppe = 3} and key {nr}, this appends " FROM
            // <table> WHERE gruppe = ? ORDER BY nr" with one parameter.
            sSQL += " FROM " + sDBPraefix + sTabelle + Bedingung() + " ORDER BY " + string.Join(", ", sSchluessel);
            try
            {
                cmd.CommandText = sSQL;
                // A schema-only pass fills _tblSchema for Nachkommastellen; the same parameters
                // then serve the Fill.
                using (PsqlDataReader r = cmd.ExecuteReader(CommandBehavior.SchemaOnly)) _tblSchema = r.GetSchemaTable();
                _da.SelectCommand = cmd;
                // Clearing keeps the table object, so Fill reloads it under the same name and the
                // grid is rebound to it.
                _ds.Clear();
                _da.Fill(_ds, sTabelle);
                ultraGrid1.DataSource = _ds.Tables[sTabelle];
                // Hook for derived masks, called only after a successful read.
                NachLesen();
            }
            catch (PsqlException ex)
            {
                help.log.Show_MessageBox_PSQLException(LogTabelle, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(LogTabelle, ex, MessageBoxButtons.OK);
            }
            // Runs after an error too, so the count always reflects what the grid shows.
            lblDatensaetze_refresh();
        }

        /// <summary>WHERE mit den Vorgaben; hängt ihre Werte als Parameter an cmd.</summary>
        private string Bedingung()
        {
            string s = string.Empty;
            foreach (KeyValuePair<string, object> v in Vorgaben)
            {
                // Each Vorgabe becomes "name = ?", joined with AND; its parameter is added in the
                // same pass, so placeholders and parameters stay in step.
                s += (s.Length == 0 ? " WHERE " : " AND ") + v.Key + " = ?";
                cmd.Parameters.Add(Parameter(v.Key, v.Value));
            }
            return s;
        }

        /// <summary>Nach jedem Lesen (z. B. Filter setzen).</summary>
        protected virtual void NachLesen()
        {
        }

        private void lblDatensaetze_refresh()
        {
            // Counts the rows that pass the grid filter, not all loaded rows.
            lblDatensaetze.Text = "Anzahl Datensätze: " + ultraGrid1.Rows.FilteredInRowCount.ToString();
        }

        /// <summary>Typ der Spalte, wie die Datenbank sie liefert (string, wenn noch nicht gelesen).</summary>
        internal Type Spaltentyp(StammdatenSpalte spalte)
        {
            // Answers string before the first read or when the heading is not a column of the
            // result.
            DataTable t = _ds.Tables[sTabelle];
            if (t == null || !t.Columns.Contains(spalte.Ueberschrift)) return typeof(string);
            return t.Columns[spalte.Ueberschrift].DataType;
        }

        /// <summary>Nachkommastellen einer Zahlenspalte: die Skala, die die Datenbank angibt (DECIMAL(n,s)), sonst 4 bei Kommazahlen.</summary>
        internal int Nachkommastellen(StammdatenSpalte spalte, Type typ)
        {
            // Matches by Ueberschrift because the schema lists the aliases; a DBNull scale falls
            // through to the default. Example: DECIMAL(9,3) gives 3, a double column without a
            // scale gives 4, an int column without one gives 0.
            if (_tblSchema != null)
                foreach (DataRow dr in _tblSchema.Rows)
                    if (Convert.ToString(dr["ColumnName"]) == spalte.Ueberschrift && !(dr["NumericScale"] is DBNull)) return Convert.ToInt32(dr["NumericScale"]);
            return (typ == typeof(decimal) || typ == typeof(double) || typ == typeof(float)) ? 4 : 0;
        }

        /// <summary>Meldung unter dem Bereich der Maske.</summary>
        internal DialogResult Meldung(string sText)
        {
            return help.log.Show_MessageBox(LogTabelle, sText, MessageBoxButtons.OK);
        }

        internal bool IstSchluessel(string spalte)
        {
            // Plain string equality, so the name is compared case-sensitively, unlike the value
            // dictionaries; callers must spell it as in sSchluessel.
            return Array.IndexOf(sSchluessel, spalte) >= 0;
        }

        /// <summary>Die Werte einer Zeile des Grids nach Spaltennamen.</summary>
        internal Dictionary<string, object> ZeilenWerte(UltraGridRow row)
        {
            Dictionary<string, object> werte = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            // Reads cells by Ueberschrift, the SELECT alias, but stores them under Name, the form
            // Speichern and SchluesselBedingung expect.
            foreach (StammdatenSpalte sp in Spalten) werte[sp.Name] = row.Cells[sp.Ueberschrift].Value;
            return werte;
        }

        /// <summary>Die Werte der aktiven Zeile; null, wenn keine Zeile aktiv ist.</summary>
        protected Dictionary<string, object> AktiveZeile()
        {
            UltraGridRow row = ultraGrid1.ActiveRow;
            // A negative Index means the active row is not a data row.
            if (row == null || row.Index < 0) return null;
            return ZeilenWerte(row);
        }

        private string Schluesseltext(Dictionary<string, object> werte)
        {
            string s = string.Empty;
            // Joins the trimmed key values with "/": keys {filiale, nr} with 2 and "A12 " give
            // "2/A12". The text serves messages, lock names and finding the row again.
            foreach (string k in sSchluessel) s += (s.Length == 0 ? string.Empty : "/") + Convert.ToString(werte[k]).Trim();
            return s;
        }

        private void ZeileAktivieren(Dictionary<string, object> werte)
        {
            string sSchluesseltext = Schluesseltext(werte);
            for (int i = 0; i < ultraGrid1.Rows.Count; i++)
            {
                // Compares key texts rather than values, so a key typed in the dialog matches the
                // reloaded grid row even when the two values differ in type.
                if (Schluesseltext(ZeilenWerte(ultraGrid1.Rows[i])) == sSchluesseltext)
                {
                    // Only the first match is activated; if none matches, no row is activated
                    // here.
                    ultraGrid1.Rows[i].Activate();
                    break;
                }
            }
        }

        #endregion

        #region Schreiben

        /// <summary>
        /// Legt die Zeile an (bNeu) oder ändert die Zeile mit dem Schlüssel aus werte. Ein Schlüssel,
        /// den es schon gibt, wird mit einer Meldung abgewiesen. Gibt true zurück, wenn gespeichert wurde.
        /// </summary>
        internal bool Speichern(Dictionary<string, object> werte, bool bNeu)
        {
            List<string> spalten = new List<string>();
            List<object> werteListe = new List<object>();
            foreach (StammdatenSpalte sp in Spalten)
            {
                // Read-only columns and columns missing from werte are never written.
                if (sp.NurLesen || !werte.ContainsKey(sp.Name)) continue;
                // When changing, key columns are never SET; they only identify the row in the
                // WHERE.
                if (!bNeu && IstSchluessel(sp.Name)) continue;
                object wert = werte[sp.Name];
                // A Schalter value arrives as bool from the check box and is written as 1 or 0.
                if (sp.Schalter && wert is bool) wert = (bool)wert ? 1 : 0;
                spalten.Add(sp.Name);
                werteListe.Add(wert);
            }

            cmd.Parameters.Clear();
            if (bNeu)
            {
                // Die Füllspalte der Btrieve-Datei wird wie in den anderen Masken leer geschrieben.
                string sFiller;
                // The filler column is appended only if the helper maps BtrvTabelle to a non-empty
                // name that is not already listed; it is written as an empty string.
                if (help.BtrvFiller != null && help.BtrvFiller.TryGetValue(BtrvTabelle, out sFiller) && sFiller != string.Empty && !spalten.Contains(sFiller))
                {
                    spalten.Add(sFiller);
                    werteListe.Add(string.Empty);
                }
                // Columns [nr, name] give "INSERT INTO <table> (nr, name) VALUES (?, ?)", with the
                // parameters added in that order.
                sSQL = "INSERT INTO " + sDBPraefix + sTabelle + " (" + string.Join(", ", spalten) + ") VALUES (";
                for (int i = 0; i < spalten.Count; i++)
                {
                    sSQL += (i > 0 ? ", ?" : "?");
                    cmd.Parameters.Add(Parameter(spalten[i], werteListe[i]));
                }
                sSQL += ")";
            }
            else
            {
                // An update with no settable column counts as success without touching the
                // database.
                if (spalten.Count == 0) return true;
                sSQL = "UPDATE " + sDBPraefix + sTabelle + " SET ";
                for (int i = 0; i < spalten.Count; i++)
                {
                    sSQL += (i > 0 ? ", " : string.Empty) + spalten[i] + " = ?";
                    cmd.Parameters.Add(Parameter(spalten[i], werteListe[i]));
                }
                // The key parameters are added after the SET parameters, matching the order of the
                // placeholders.
                sSQL += SchluesselBedingung(werte);
            }

            try
            {
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();
                // The changed flag and the hook follow only a statement that succeeded.
                bGeaendert = true;
                NachSpeichern(werte, bNeu);
                return true;
            }
            catch (PsqlException ex)
            {
                // -4994: doppelter Schlüssel
                if (ex.Number == -4994)
                    help.log.Show_MessageBox(LogTabelle, Text + " " + Schluesseltext(werte) + " bereits vorhanden!", MessageBoxButtons.OK);
                else
                    help.log.Show_MessageBox_PSQLException(LogTabelle, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(LogTabelle, ex, MessageBoxButtons.OK);
            }
            // Returning false keeps the details dialog open so the input can be corrected.
            return false;
        }

        /// <summary>
        /// Löscht die Zeile mit dem Schlüssel aus werte und die Zeilen ihrer Untertabellen (LoeschenMit)
        /// in einer Transaktion. Gibt true zurück, wenn gelöscht wurde.
        /// </summary>
        internal bool Loeschen(Dictionary<string, object> werte)
        {
            // The transaction covers the main row and every LoeschenMit delete; the finally block
            // detaches it from cmd so later statements run without it.
            PsqlTransaction _trans = _con.BeginTransaction();
            cmd.Transaction = _trans;
            try
            {
                cmd.Parameters.Clear();
                sSQL = "DELETE FROM " + sDBPraefix + sTabelle + SchluesselBedingung(werte);
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                foreach (string[] unter in LoeschenMit)
                {
                    cmd.Parameters.Clear();
                    sSQL = "DELETE FROM " + unter[0] + " WHERE " + unter[1] + " = ?";
                    cmd.CommandText = sSQL;
                    // Rows in the sub tables are matched by the value of the first key column
                    // only, whatever the number of key columns.
                    cmd.Parameters.Add(Parameter(unter[1], werte[sSchluessel[0]]));
                    cmd.ExecuteNonQuery();
                }

                // Committed before the flag and the hook, so both only follow deletes that are
                // stored.
                _trans.Commit();
                bGeaendert = true;
                NachLoeschen(werte);
                return true;
            }
            catch (PsqlException ex)
            {
                help.log.Show_MessageBox_PSQLException(LogTabelle, ex, MessageBoxButtons.OK);
                // Rollback errors are swallowed so the original error stays the message shown.
                try { _trans.Rollback(); }
                catch { }
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(LogTabelle, ex, MessageBoxButtons.OK);
                try { _trans.Rollback(); }
                catch { }
            }
            finally
            {
                cmd.Transaction = null;
            }
            return false;
        }

        /// <summary>WHERE über die Schlüsselspalten; hängt ihre Werte als Parameter an cmd.</summary>
        private string SchluesselBedingung(Dictionary<string, object> werte)
        {
            // Key {filiale, nr} gives " WHERE filiale = ? AND nr = ?"; every key column must be
            // present in werte, or the dictionary throws.
            string s = string.Empty;
            foreach (string k in sSchluessel)
            {
                s += (s.Length == 0 ? " WHERE " : " AND ") + k + " = ?";
                cmd.Parameters.Add(Parameter(k, werte[k]));
            }
            return s;
        }

        /// <summary>Nach dem Speichern einer Zeile.</summary>
        protected virtual void NachSpeichern(Dictionary<string, object> werte, bool bNeu)
        {
        }

        /// <summary>Nach dem Löschen einer Zeile.</summary>
        protected virtual void NachLoeschen(Dictionary<string, object> werte)
        {
        }

        /// <summary>Parameter mit dem Pervasive-Typ, der zum Wert passt.</summary>
        internal static PsqlParameter Parameter(string name, object wert)
        {
            // Char is the fallback for strings and null; for example 5 maps to Integer, 5L to
            // BigInt and 2.5m to Decimal, and null is sent as DBNull.
            PsqlDbType typ = PsqlDbType.Char;
            if (wert is bool) typ = PsqlDbType.Bit;
            else if (wert is long) typ = PsqlDbType.BigInt;
            else if (wert is int || wert is short || wert is byte) typ = PsqlDbType.Integer;
            else if (wert is decimal || wert is double || wert is float) typ = PsqlDbType.Decimal;
            else if (wert is DateTime) typ = PsqlDbType.Timestamp;
            PsqlParameter p = new PsqlParameter(name, typ);
            p.Value = wert ?? DBNull.Value;
            return p;
        }

        #endregion

        #region Knöpfe

        private void uBtnNeu_Click(object sender, EventArgs e)
        {
            if (bNeuErlaubt) DetailsZeigen(null);
        }

        private void uBtnAendern_Click(object sender, EventArgs e)
        {
            UltraGridRow row = ultraGrid1.ActiveRow;
            if (row == null || row.Index < 0)
                Meldung("Bitte eine Zeile auswählen");
            else
                Bearbeiten(row);
        }

        protected void Bearbeiten(UltraGridRow row)
        {
            // Read from the grid once; the same values feed the lock name and the dialog.
            Dictionary<string, object> werte = ZeilenWerte(row);
            string sSperre = Schluesseltext(werte);

            // Check Sperre
            if (SperrTabelle != null && help.kalock.Try_insert_lock(sSperre, SperrTabelle.Value, true) == false) return;
            try
            {
                DetailsZeigen(werte);
            }
            finally
            {
                if (SperrTabelle != null) help.kalock.Delete_lock(sSperre, SperrTabelle.Value);
            }
        }

        /// <summary>Detaildialog für eine neue (werte null) oder die gegebene Zeile; liest danach neu.</summary>
        private void DetailsZeigen(Dictionary<string, object> werte)
        {
            // Gespeichert is read before the using block disposes the dialog.
            using (StammdatenDetails formDetails = new StammdatenDetails(this, werte))
            {
                formDetails.ShowDialog(this);
                if (formDetails.Gespeichert != null)
                {
                    // Reload first, then find the saved row by its key text, since its position is
                    // known only after ORDER BY.
                    ultraGrid1_refresh();
                    ZeileAktivieren(formDetails.Gespeichert);
                }
            }
        }

        private void uBtnLoeschen_Click(object sender, EventArgs e)
        {
            Dictionary<string, object> werte = AktiveZeile();
            if (!bLoeschenErlaubt) return;
            if (werte == null)
            {
                Meldung("Bitte eine Zeile auswählen");
                return;
            }

            // Prüfen ob Datensatz mit Sperre ausgestattet
            if (SperrTabelle != null && help.kalock.Check_lock_exists(Schluesseltext(werte), SperrTabelle.Value, clsKalock.enumShowMessage.MessageBoxPopup)) return;

            // Deletion goes ahead only on an explicit Yes.
            if (help.log.Show_MessageBox(LogTabelle, "\"" + Schluesseltext(werte) + "\" löschen?", MessageBoxButtons.YesNo) != DialogResult.Yes) return;

            // Auch nach einem Fehler neu lesen, damit das Grid den Stand der Datenbank zeigt.
            Loeschen(werte);
            ultraGrid1_refresh();
        }

        private void uBtnAusgabe_Click(object sender, EventArgs e)
        {
            // With Bildschirm selected the report opens in a preview; otherwise it goes to the
            // printer.
            Ausgabe(rbAusgabeBildschirm.Checked);
        }

        private void uBtnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void ultraGrid1_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            // A negative index excludes rows that are not data rows.
            if (e.Row != null && e.Row.Index >= 0) ZeileGewaehlt(e.Row);
        }

        /// <summary>Doppelklick auf eine Zeile: ändern.</summary>
        protected virtual void ZeileGewaehlt(UltraGridRow row)
        {
            // Derived masks may override this to open something other than the edit dialog.
            Bearbeiten(row);
        }

        private void ultraGrid1_AfterRowFilterChanged(object sender, AfterRowFilterChangedEventArgs e)
        {
            // Keeps the row count in step with the grid filter.
            lblDatensaetze_refresh();
        }

        /// <summary>Weiterer Knopf neben Neu/Ändern/Löschen.</summary>
        protected UltraButton KnopfHinzufuegen(string sText, EventHandler click)
        {
            // Extra buttons flow left to right in flpKnoepfe, with a smaller font than
            // Neu/Ändern/Löschen; the button is returned so the caller can adjust it.
            UltraButton knopf = new UltraButton();
            knopf.Appearance = KnopfAppearance();
            knopf.ButtonStyle = Infragistics.Win.UIElementButtonStyle.FlatBorderless;
            knopf.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold, GraphicsUnit.Point, 0);
            knopf.Size = new Size(120, 53);
            knopf.Text = sText;
            knopf.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
            knopf.Click += click;
            flpKnoepfe.Controls.Add(knopf);
            return knopf;
        }

        /// <summary>Darstellung der Knöpfe (wie in den anderen Masken).</summary>
        internal static Infragistics.Win.Appearance KnopfAppearance()
        {
            // Each call creates a new Appearance, so buttons never share one object.
            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
            appearance.BackColor = System.Drawing.Color.FromArgb(89, 135, 214);
            appearance.BackColor2 = System.Drawing.Color.FromArgb(7, 59, 150);
            appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance.BorderColor = System.Drawing.Color.White;
            appearance.ForeColor = System.Drawing.Color.White;
            return appearance;
        }

        /// <summary>
        /// Knopf, der eine Untermaske öffnet (z. B. die Tischbereiche einer Tischgruppe). erzeugen
        /// bekommt die Werte der aktiven Zeile; mit bZeileNoetig muss eine Zeile gewählt sein.
        /// </summary>
        protected void UntermaskeHinzufuegen(string sText, bool bZeileNoetig, Func<Dictionary<string, object>, StammdatenMaske> erzeugen)
        {
            KnopfHinzufuegen(sText, delegate (object sender, EventArgs e)
            {
                // Read at click time, so the sub mask opens for whichever row is active then.
                Dictionary<string, object> werte = AktiveZeile();
                if (bZeileNoetig && werte == null)
                {
                    Meldung("Bitte eine Zeile auswählen");
                    return;
                }
                // erzeugen receives null when no row is active and bZeileNoetig is false.
                using (StammdatenMaske unter = erzeugen(werte))
                {
                    // Opened modally while this mask stays visible; the using block disposes it
                    // afterwards.
                    unter.bElternAusblenden = false;
                    unter.ShowDialog(this);
                    // Änderungen in der Untermaske zählen wie Änderungen dieser Maske.
                    if (unter.bGeaendert) bGeaendert = true;
                }
                // Reloads after the sub mask closes, because it may have changed data shown here.
                ultraGrid1_refresh();
            });
        }

        /// <summary>Eine Untermaske dieser Maske auf derselben Verbindung.</summary>
        protected StammdatenMaske Untermaske(string sTitel)
        {
            // Shares the connection and the helper; this mask becomes its parent and supplies its
            // window position.
            StammdatenMaske unter = new StammdatenMaske(_con, sDataPath, sPRSTART, help, sMyWSNR, this);
            unter.Text = sTitel;
            unter.LogTabelle = LogTabelle;
            return unter;
        }

        #endregion

        #region Ausgabe

        /// <summary>
        /// Gibt die sichtbaren Zeilen und Spalten des Grids als Liste aus: auf dem Bildschirm
        /// (Vorschau) oder auf dem Drucker. Der Bericht wird hier aus Titel-, Kopf- und Datenband gebaut.
        /// </summary>
        internal void Ausgabe(bool bBildschirm)
        {
            try
            {
                // Only columns not hidden in the grid are copied, named by their Key, which is the
                // SELECT alias.
                DataTable tblDaten = new DataTable(sTabelle);
                List<UltraGridColumn> sichtbar = new List<UltraGridColumn>();
                foreach (UltraGridColumn col in ultraGrid1.DisplayLayout.Bands[0].Columns)
                {
                    if (col.Hidden) continue;
                    sichtbar.Add(col);
                    tblDaten.Columns.Add(col.Key, col.DataType);
                }
                // Nur die Zeilen, die der Filter zeigt
                for (int i = 0; i < ultraGrid1.Rows.Count; i++)
                {
                    if (ultraGrid1.Rows[i].HiddenResolved) continue;
                    object[] args = new object[sichtbar.Count];
                    for (int x = 0; x < sichtbar.Count; x++) args[x] = ultraGrid1.Rows[i].Cells[sichtbar[x].Key].Value;
                    tblDaten.Rows.Add(args);
                }

                StiReport rpt = new StiReport();
                rpt.ReportName = Text;
                rpt.ReportAlias = Text;
                rpt.ReportUnit = StiReportUnitType.Centimeters;
                // Both the registered data and the data source use the name sTabelle, to which the
                // data band and the {table.column} expressions refer.
                rpt.RegData(tblDaten);

                StiDataTableSource quelle = new StiDataTableSource(sTabelle, sTabelle);
                foreach (DataColumn dc in tblDaten.Columns) quelle.Columns.Add(dc.ColumnName, dc.ColumnName, dc.DataType);
                rpt.Dictionary.DataSources.Add(quelle);

                StiPage seite = null;
                // Uses the first page of the new report, or adds one if there is none.
                foreach (StiPage s in rpt.Pages) { seite = s; break; }
                if (seite == null)
                {
                    seite = new StiPage();
                    rpt.Pages.AddRange(new StiPage[] { seite });
                }

                StiReportTitleBand fReportTitleBand = new StiReportTitleBand();
                fReportTitleBand.Name = "ReportTitleBand1";
                fReportTitleBand.Height = 1;
                // Title line with the company name, mask title and print time, 19 cm wide.
                fReportTitleBand.Components.Add(Textfeld("Titel", help.FaName + "   " + Text + "   " + DateTime.Now.ToString("dd.MM.yyyy HH:mm"), 0, 19, FontStyle.Bold));

                StiHeaderBand fHeaderBand = new StiHeaderBand();
                fHeaderBand.Name = "HeaderBand1";
                fHeaderBand.Height = 0.5;

                StiDataBand fDataBand = new StiDataBand();
                fDataBand.Name = "DataBand";
                fDataBand.DataSourceName = sTabelle;
                fDataBand.Height = 0.5;

                // Spalten nebeneinander von links; Breite nach dem längsten Wert (0,2 cm je Zeichen)
                double iLeftPointer = 0;
                foreach (DataColumn dc in tblDaten.Columns)
                {
                    int iZeichen = dc.ColumnName.Length;
                    foreach (DataRow dr in tblDaten.Rows) iZeichen = Math.Max(iZeichen, Convert.ToString(dr[dc]).Trim().Length);
                    // The longest value of 12 characters gives 12 * 0.2 + 0.2 = 2.6 cm; the width
                    // is clamped to 1.5–6 cm, so 3 characters give 1.5 and 40 give 6.
                    double fBreite = Math.Min(6, Math.Max(1.5, iZeichen * 0.2 + 0.2));

                    fHeaderBand.Components.Add(Textfeld("hd" + dc.ColumnName, dc.ColumnName, iLeftPointer, fBreite, FontStyle.Bold));
                    // Bool columns, such as Schalter columns cast to BIT, print as a check box
                    // bound to the same field.
                    if (dc.DataType == typeof(bool))
                    {
                        StiCheckBox fCheck = new StiCheckBox();
                        fCheck.Name = "dt" + dc.ColumnName;
                        fCheck.Checked = new StiCheckedExpression("{" + sTabelle + "." + dc.ColumnName + "}");
                        fCheck.Left = iLeftPointer;
                        fCheck.Top = 0.05;
                        fCheck.Width = 0.4;
                        fCheck.Height = 0.4;
                        fDataBand.Components.Add(fCheck);
                    }
                    else
                    {
                        fDataBand.Components.Add(Textfeld("dt" + dc.ColumnName, "{" + sTabelle + "." + dc.ColumnName + "}", iLeftPointer, fBreite, FontStyle.Regular));
                    }
                    iLeftPointer += fBreite;
                }
                // Up to 19 cm in total stays portrait, anything wider turns landscape; five
                // columns of 4 cm (20 cm) print landscape.
                seite.Orientation = iLeftPointer <= 19 ? StiPageOrientation.Portrait : StiPageOrientation.Landscape;
                seite.Components.AddRange(new StiComponent[] { fReportTitleBand, fHeaderBand, fDataBand });

                // The report is rendered before it is shown or printed.
                rpt.Render(false);
                if (bBildschirm) rpt.Show();
                else rpt.Print();
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(LogTabelle, ex, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// One line of text at the top of its band, 0.5 cm high, in Arial 8; sText may hold a
        /// {table.column} expression for data fields.
        /// </summary>
        private static StiText Textfeld(string sName, string sText, double fLinks, double fBreite, FontStyle stil)
        {
            StiText fText = new StiText();
            fText.Name = sName;
            fText.Text = sText;
            fText.Left = fLinks;
            fText.Top = 0;
            fText.Width = fBreite;
            fText.Height = 0.5;
            fText.Font = new Font("Arial", 8, stil);
            return fText;
        }

        #endregion
    }
}

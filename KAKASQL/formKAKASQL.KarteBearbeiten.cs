/*
 * Maintains the card list of table kakasql in a grid and edits one card at a time. Selecting a
 * card fills sKurzbez, and the Bearbeiten button takes a kalock lock on that card and switches the
 * form into edit mode; Speichern or Abbrechen end that mode and release the lock. Felder_leeren is
 * the central reset: each caller chooses which parts to clear, and every call sets the enabled
 * state of buttons, grid and menu from bBearbeiten. Saving and deleting run their statements on
 * the shared command cmd inside one transaction and roll back on any exception. Loading fills the
 * Tischgruppe list before the first reset so that its index 0 exists.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using kalock;
using kalog;
using kahelp;
using Pervasive.Data.SqlClient;
using Exception = System.Exception;

namespace KAKASQL
{
    /// <summary>
    /// Karten: Liste der Karten (kakasql) mit Einstellungen und den Gültigkeiten der elektronischen
    /// Karte (kakaeksql, Zeilen 1 bis 10). Bearbeiten sperrt die Karte (kalock) bis Speichern oder
    /// Abbrechen; Duplizieren, Bonsteuerung und Farben stehen im Menü.
    /// </summary>
    public partial class formKAKASQL : Form
    {
        /// <summary>
        /// Static, so it holds the helper of the most recently constructed form; every database
        /// prefix, lock and message call in this class goes through it.
        /// </summary>
        public static kahelp.clsKahelp help;

        public Form _formParent;
        private PsqlConnection _con;
        public PsqlCommand cmd;
        private PsqlCommand cmd1;
        private PsqlDataAdapter _da;
        private PsqlDataReader _dr;
        private DataSet _ds1;
        private DataSet _ds2;
        private DataSet _dsRpt;
        private DataColumn col1;
        private DataColumn col2;
        private string sSQL;
        /// <summary>
        /// Key of the active card, bound as Char(4) in every statement; empty means no card is
        /// chosen, which blocks editing and deleting.
        /// </summary>
        private string sKurzbez = string.Empty;
        /// <summary>
        /// True only while this form holds the kalock lock on sKurzbez; Felder_leeren reads it to
        /// release the lock and to enable or disable controls.
        /// </summary>
        private bool bBearbeiten = false;

        public formKAKASQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent)
        {
            // Verbindung mit Datenbank übergeben; cmd nutzt auch formKAKASQLfarben
            _con = con;
            cmd = new PsqlCommand();
            cmd.Connection = _con;
            cmd1 = new PsqlCommand();
            cmd1.Connection = _con;
            _da = new PsqlDataAdapter();
            _ds1 = new DataSet();
            _ds2 = new DataSet();

            help = kahelp;
            _formParent = formParent;

            InitializeComponent();

            // Wochentag einer Gültigkeit: 0 gilt an allen Tagen, 1 bis 7 Montag bis Sonntag
            string[] sTage = { "Alle Tage", "Montag", "Dienstag", "Mittwoch", "Donnerstag", "Freitag", "Samstag", "Sonntag" };
            // Fills the day combo of each of the ten validity rows with eight items whose value is
            // the day number 0 to 7, so index 0 and value 0 both mean all days; the controls are
            // looked up by name, so each row needs a control named uceTag_ followed by its number.
            for (int i = 1; i <= 10; i++)
                for (int iTag = 0; iTag < sTage.Length; iTag++)
                    ((UltraComboEditor)groupBoxElektrKarte.Controls["uceTag_" + i]).Items.Add(iTag, sTage[iTag]);

            help.SetWindowStateLocationSize(true, _formParent, this);
        }

        private void formKAKASQL_Load(object sender, EventArgs e)
        {
            // Must run before Felder_leeren, whose Tischgruppe reset selects index 0 only when the
            // list has items.
            Tischgruppen_fuellen();
            // Clears everything and loads the grid; Bearbeiten is false because no lock exists
            // yet.
            Felder_leeren(true, true, true, true, true, false);
            _formParent.Hide();
        }

        /// <summary>
        /// Auswahlliste der Tischgruppen (katgsql); der erste Eintrag 0 steht für keine Tischgruppe.
        /// </summary>
        private void Tischgruppen_fuellen()
        {
            try
            {
                sSQL = "SELECT tgnr, RTRIM(tgbez) AS tgbez FROM katgsql ORDER BY tgnr";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;
                // Cleared first so a repeated call does not append rows to the previous result.
                _ds2.Clear();
                _da.Fill(_ds2, "katgsql");

                // A failed query leaves the combo unchanged, since it is cleared only after Fill
                // succeeds.
                uComboEditorTG.Items.Clear();
                uComboEditorTG.Items.Add(0, "keine");
                foreach (DataRow dr in _ds2.Tables["katgsql"].Rows)
                    uComboEditorTG.Items.Add(dr["tgnr"], dr["tgnr"] + " " + dr["tgbez"]);
            }
            catch (PsqlException psqlEx)
            {
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kakasql, psqlEx, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kakasql, ex, MessageBoxButtons.OK);
            }
        }

        private void ultraGrid1_refresh()
        {
            try
            {
                // The table name carries the help.DB_NameEX_AR prefix, unlike the Tischgruppe
                // query, and kagesperrt is cast to BIT for the Gesperrt column.
                sSQL = "SELECT RTRIM(kakurz) AS Kurzbez, RTRIM(kabez) AS Bezeichnung, CAST(kagesperrt AS BIT) AS Gesperrt " +
                       "FROM " + help.DB_NameEX_AR + "kakasql ORDER BY kakurz";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;
                _ds1.Clear();
                _da.Fill(_ds1, "kakasql");
                // Rebinding replaces all grid rows; the first cell of each row is Kurzbez, which
                // the save handler matches to reactivate the saved card.
                ultraGrid1.DataSource = _ds1.Tables["kakasql"];
            }
            catch (PsqlException psqlEx)
            {
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kakasql, psqlEx, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kakasql, ex, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Kurzbez: gewählte Karte vergessen; Karte: Einstellungen (Zeile 2, Lager, elektr. Karte) leeren; ElektrKarte:
        /// Gültigkeiten 1 bis 10 leeren; Tischgruppe: erste Tischgruppe wählen; Grid: Liste neu lesen;
        /// Bearbeiten: Bearbeiten beenden und die Sperre der Karte freigeben.
        /// </summary>
        private void Felder_leeren(bool Kurzbez, bool Karte, bool ElektrKarte, bool Tischgruppe, bool Grid, bool Bearbeiten)
        {
            if (Bearbeiten)
            {
                // The lock is released before bBearbeiten is reset, and only when edit mode was on
                // and a key exists, so a reset outside edit mode never deletes a lock.
                if (bBearbeiten && sKurzbez != string.Empty) help.kalock.Delete_lock(sKurzbez, clsKalock.enumTabellen.kakasql);
                bBearbeiten = false;
            }
            if (Kurzbez) sKurzbez = string.Empty;
            if (Karte)
            {
                xtbZeile2.Text = string.Empty;
                ucbLager.Checked = false;
                ucbElektrKarte.Checked = false;
            }
            if (ElektrKarte)
            {
                // Resets all ten validity rows to exactly the state the save loop skips: no dates
                // or times, day index 0, empty price and code.
                for (int i = 1; i <= 10; i++)
                {
                    ((UltraDateTimeEditor)groupBoxElektrKarte.Controls["uDateTimeBeginn" + i]).Value = null;
                    ((UltraDateTimeEditor)groupBoxElektrKarte.Controls["uDateTimeEnde" + i]).Value = null;
                    ((UltraComboEditor)groupBoxElektrKarte.Controls["uceTag_" + i]).SelectedIndex = 0;
                    ((UltraDateTimeEditor)groupBoxElektrKarte.Controls["uDateTimeVon" + i]).Value = null;
                    ((UltraDateTimeEditor)groupBoxElektrKarte.Controls["uDateTimeBis" + i]).Value = null;
                    groupBoxElektrKarte.Controls["xtbPreis" + i].Text = string.Empty;
                    groupBoxElektrKarte.Controls["tbKZ" + i].Text = string.Empty;
                }
            }
            // Index 0 is the "keine" entry added by Tischgruppen_fuellen, which is stored as group
            // 0.
            if (Tischgruppe && uComboEditorTG.Items.Count > 0) uComboEditorTG.SelectedIndex = 0;
            if (Grid) ultraGrid1_refresh();

            // Runs on every call, even with all flags false. While editing, only the card fields
            // and Speichern are live, and the grid, menu and Loeschen are disabled, which also
            // keeps the active card from changing while its lock is held.
            groupBoxKarte.Enabled = bBearbeiten;
            ubtnKarteSpeichern.Enabled = bBearbeiten;
            ubtnKarteLoeschen.Enabled = !bBearbeiten;
            ultraGrid1.Enabled = !bBearbeiten;
            menuStrip1.Enabled = !bBearbeiten;
            ubtnKarteBearbeiten.Text = bBearbeiten ? "Abbrechen" : "Bearbeiten";
        }

        /// <summary>
        /// Bearbeiten sperrt die aktive Karte und gibt ihre Felder frei; als "Abbrechen" verwirft es
        /// die Änderungen, gibt die Sperre frei und liest die Karte neu.
        /// </summary>
        private void ubtnKarteBearbeiten_Click(object sender, EventArgs e)
        {
            if (bBearbeiten)
            {
                // Cancel path: clears the fields, releases the lock and leaves edit mode, but
                // keeps sKurzbez and does not reload the grid.
                Felder_leeren(false, true, true, true, false, true);
                // The row-activate handler is called directly for the still active row, in place
                // of a real activation event.
                ultraGrid1_AfterRowActivate(ultraGrid1, new EventArgs());
                return;
            }

            if (ultraGrid1.ActiveRow == null || sKurzbez == string.Empty)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.kakasql, "Bitte Karte auswählen", MessageBoxButtons.OK);
                return;
            }
            // A lock named GESAMT on kakasql blocks editing of every card.
            if (help.kalock.Check_lock_exists("GESAMT", clsKalock.enumTabellen.kakasql, clsKalock.enumShowMessage.Ja)) return;
            // Fails when the card is already locked, and then edit mode is not entered.
            if (!help.kalock.Try_insert_lock(sKurzbez, clsKalock.enumTabellen.kakasql, true)) return;

            bBearbeiten = true;
            // With all flags false nothing is cleared; the call only switches the controls into
            // edit mode.
            Felder_leeren(false, false, false, false, false, false);
        }

        /// <summary>
        /// Schreibt die Einstellungen der Karte und ersetzt ihre Gültigkeiten, in einer
        /// Transaktion; danach ist die Sperre frei.
        /// </summary>
        private void ubtnKarteSpeichern_Click(object sender, EventArgs e)
        {
            PsqlTransaction trans = null;
            try
            {
                // Opened before the first statement so that the update, delete and inserts commit
                // together or not at all.
                trans = _con.BeginTransaction();

                sSQL = "UPDATE " + help.DB_NameEX_AR + "kakasql SET kazeile2 = ?, kalagerkarte = ?, kaekarte = ?, katigr = ? WHERE kakurz = ?";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                // An empty field stores 0; text that is not a number throws, and the general catch
                // then rolls back.
                cmd.Parameters.Add("kazeile2", PsqlDbType.SmallInt).Value = xtbZeile2.Text == string.Empty ? 0 : Convert.ToInt32(xtbZeile2.Text);
                cmd.Parameters.Add("kalagerkarte", PsqlDbType.SmallInt).Value = ucbLager.Checked ? 1 : 0;
                cmd.Parameters.Add("kaekarte", PsqlDbType.SmallInt).Value = ucbElektrKarte.Checked ? 1 : 0;
                // Null when nothing is selected, and stored as 0 like the "keine" entry.
                cmd.Parameters.Add("katigr", PsqlDbType.SmallInt).Value = uComboEditorTG.Value ?? 0;
                cmd.Parameters.Add("kakurz", PsqlDbType.Char, 4).Value = sKurzbez;
                cmd.ExecuteNonQuery();

                // Validities are replaced, not merged: all rows of the card are deleted and the
                // non-empty rows are inserted again.
                sSQL = "DELETE " + help.DB_NameEX_AR + "kakaeksql WHERE kaekkurz = ?";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                cmd.Parameters.Add("kaekkurz", PsqlDbType.Char, 4).Value = sKurzbez;
                cmd.ExecuteNonQuery();

                // Nur Zeilen mit einem Wert werden geschrieben; Datum als JJMMTT, Uhrzeit als HHMM.
                for (int i = 1; i <= 10; i++)
                {
                    object oBeginn = ((UltraDateTimeEditor)groupBoxElektrKarte.Controls["uDateTimeBeginn" + i]).Value;
                    object oEnde = ((UltraDateTimeEditor)groupBoxElektrKarte.Controls["uDateTimeEnde" + i]).Value;
                    object oTag = ((UltraComboEditor)groupBoxElektrKarte.Controls["uceTag_" + i]).Value ?? 0;
                    object oVon = ((UltraDateTimeEditor)groupBoxElektrKarte.Controls["uDateTimeVon" + i]).Value;
                    object oBis = ((UltraDateTimeEditor)groupBoxElektrKarte.Controls["uDateTimeBis" + i]).Value;
                    string sPreis = groupBoxElektrKarte.Controls["xtbPreis" + i].Text;
                    string sKZ = groupBoxElektrKarte.Controls["tbKZ" + i].Text;
                    // A row counts as empty only if every field is empty and the day is 0; skipped
                    // rows leave gaps, because kaekzeilennr is the row number i, not a running
                    // count.
                    if (oBeginn == null && oEnde == null && Convert.ToInt32(oTag) == 0 && oVon == null && oBis == null && sPreis == string.Empty && sKZ == string.Empty)
                        continue;

                    // The filler column name comes from help.BtrvFiller for the KakaEk table and
                    // receives the tenth placeholder.
                    sSQL = "INSERT INTO " + help.DB_NameEX_AR + "kakaeksql (kaekkurz, kaekzeilennr, kaekdatv, kaekdatb, kaekwotag, kaekuhrzv, kaekuhrzb, kaekprebene, kaekarkz, " +
                           help.BtrvFiller[clsKahelp.Table.KakaEk] + ") VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)";
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Clear();
                    cmd.Parameters.Add("kaekkurz", PsqlDbType.Char, 4).Value = sKurzbez;
                    cmd.Parameters.Add("kaekzeilennr", PsqlDbType.SmallInt).Value = i;
                    // yyMMdd keeps only a two-digit year, so a year ending in 05 loses its leading
                    // zero in the integer; a missing date stores 0.
                    cmd.Parameters.Add("kaekdatv", PsqlDbType.Integer).Value = oBeginn == null ? 0 : Convert.ToInt32(((DateTime)oBeginn).ToString("yyMMdd"));
                    cmd.Parameters.Add("kaekdatb", PsqlDbType.Integer).Value = oEnde == null ? 0 : Convert.ToInt32(((DateTime)oEnde).ToString("yyMMdd"));
                    cmd.Parameters.Add("kaekwotag", PsqlDbType.SmallInt).Value = oTag;
                    // HHmm becomes an integer, e.g. 08:05 gives "0805" and is stored as 805; the
                    // largest value, 2359, fits in SmallInt.
                    cmd.Parameters.Add("kaekuhrzv", PsqlDbType.SmallInt).Value = oVon == null ? 0 : Convert.ToInt32(((DateTime)oVon).ToString("HHmm"));
                    cmd.Parameters.Add("kaekuhrzb", PsqlDbType.SmallInt).Value = oBis == null ? 0 : Convert.ToInt32(((DateTime)oBis).ToString("HHmm"));
                    // An empty price level stores 0; non-numeric text throws and leads to a
                    // rollback.
                    cmd.Parameters.Add("kaekprebene", PsqlDbType.SmallInt).Value = sPreis == string.Empty ? 0 : Convert.ToInt32(sPreis);
                    cmd.Parameters.Add("kaekarkz", PsqlDbType.Char).Value = sKZ;
                    cmd.Parameters.Add("filler", PsqlDbType.Char).Value = string.Empty;
                    cmd.ExecuteNonQuery();
                }

                trans.Commit();
            }
            catch (PsqlException psqlEx)
            {
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kakasql, psqlEx, MessageBoxButtons.OK);
                // Rollback errors are swallowed so that the first error is the one shown; trans is
                // still null if BeginTransaction itself threw.
                try { trans.Rollback(); }
                catch { }
                // Returning keeps edit mode and the lock, so the input can be corrected and saved
                // again.
                return;
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kakasql, ex, MessageBoxButtons.OK);
                try { trans.Rollback(); }
                catch { }
                return;
            }

            // Kept in a local before the reset and grid reload, then matched against the first
            // cell of each new row.
            string sKurzbezGespeichert = sKurzbez;
            // Releases the lock, leaves edit mode and reloads the grid, while the fields and
            // sKurzbez stay.
            Felder_leeren(false, false, false, false, true, true);
            foreach (UltraGridRow oGridRow in ultraGrid1.Rows)
            {
                if (oGridRow.Cells[0].Value.ToString() == sKurzbezGespeichert)
                {
                    // Makes the saved card the active row again; if no row matches, none is
                    // activated.
                    oGridRow.Activate();
                    break;
                }
            }
        }

        /// <summary>
        /// Löscht die aktive Karte mit ihren Gültigkeiten, Warengruppensteuerung und Bonsteuerung, nach
        /// Rückfrage; eine gesperrte Karte wird nicht gelöscht.
        /// </summary>
        private void ubtnKarteLoeschen_Click(object sender, EventArgs e)
        {
            if (ultraGrid1.ActiveRow == null || sKurzbez == string.Empty)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.kakasql, "Bitte Karte auswählen", MessageBoxButtons.OK);
                return;
            }
            // Same GESAMT check as for editing; the question comes before the card lock, so a
            // declined dialog leaves no lock to remove.
            if (help.kalock.Check_lock_exists("GESAMT", clsKalock.enumTabellen.kakasql, clsKalock.enumShowMessage.Ja)) return;
            if (help.log.Show_MessageBox(clsKalog.enumTabellen.kakasql, "Karte " + sKurzbez + " löschen?", MessageBoxButtons.YesNo) != DialogResult.Yes) return;
            // Edit mode cannot be on here, because Felder_leeren disables this button while
            // editing; if the card is already locked, nothing is deleted.
            if (!help.kalock.Try_insert_lock(sKurzbez, clsKalock.enumTabellen.kakasql, true)) return;

            PsqlTransaction trans = null;
            try
            {
                trans = _con.BeginTransaction();
                // Each pair is a table and its card-key column; all four deletes use the same key
                // inside one transaction.
                foreach (string[] sTabSpalte in new string[][] { new string[] { "kakasql", "kakurz" }, new string[] { "kakaeksql", "kaekkurz" },
                                                                 new string[] { "kakakusql", "kakukurz" }, new string[] { "kakabssql", "kabskurz" } })
                {
                    sSQL = "DELETE " + help.DB_NameEX_AR + sTabSpalte[0] + " WHERE " + sTabSpalte[1] + " = ?";
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Clear();
                    cmd.Parameters.Add(sTabSpalte[1], PsqlDbType.Char, 4).Value = sKurzbez;
                    cmd.ExecuteNonQuery();
                }
                trans.Commit();
            }
            catch (PsqlException psqlEx)
            {
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kakasql, psqlEx, MessageBoxButtons.OK);
                try { trans.Rollback(); }
                catch { }
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kakasql, ex, MessageBoxButtons.OK);
                try { trans.Rollback(); }
                catch { }
            }
            finally
            {
                // Runs after both success and failure, so the lock taken above is always released.
                help.kalock.Delete_lock(sKurzbez, clsKalock.enumTabellen.kakasql);
            }

            // Bearbeiten is false because edit mode was never entered; the grid reload drops the
            // deleted card.
            Felder_leeren(true, true, true, true, true, false);
        }

        private void farbenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Passes this form so the colour dialog can use its public cmd; ShowDialog blocks
            // until the dialog is closed.
            formKAKASQLfarben fQKAKASQLfarben = new formKAKASQLfarben(this);
            help.SetWindowStateLocationSize(true, this, fQKAKASQLfarben);
            fQKAKASQLfarben.ShowDialog();
        }
    }
}

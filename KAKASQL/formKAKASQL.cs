/*
 * Backs a grid of cards stored in kakasql. It can duplicate a card, together with its rows in
 * kakaeksql, kakakusql and kakabssql, inside one Pervasive transaction. It also opens a link
 * dialog, cleans up when the form closes, and loads the detail editors whenever a grid row is
 * activated. The handlers share form fields: sKurzbez holds the active key, sSQL holds the
 * statement text, cmd and cmd1 are the commands, _dr is the reader and _con is the connection.
 * AfterRowActivate sets sKurzbez before the other handlers read it, and cmd must not be reused
 * while _dr is still open on it.
 */
using System;
using System.Windows.Forms;
using System.Data;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using kalock;
using kalog;
using kahelp;
using XTextBox;
using BtLib;
using Pervasive.Data.SqlClient;
using Exception = System.Exception;

namespace KAKASQL
{
    public partial class formKAKASQL : Form
    {
        #region "Karte_kopieren"
        /// <summary>
        /// Copies the active card under a new key that the user enters in formKAKASQLneu. Any child
        /// rows already stored under that new key are deleted first. The master row is then copied,
        /// followed by the child rows, and everything is committed only if every step succeeds.
        /// </summary>
        private void karteDuplizierenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // An empty grid gives a silent return, while a missing active row shows a message
            // instead.
            if (ultraGrid1.Rows.Count == 0)
                return;

            if (ultraGrid1.ActiveRow == null)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.kakasql, "Bitte Karte auswählen", MessageBoxButtons.OK);
                return;
            }

            // The lock check uses sKurzbez as it stands now, which is the key last set by
            // AfterRowActivate. It also checks a "GESAMT" lock, and either lock ends the method.
            if (help.kalock.Check_lock_exists(sKurzbez, clsKalock.enumTabellen.kakasql, clsKalock.enumShowMessage.Ja) ||
                help.kalock.Check_lock_exists("GESAMT", clsKalock.enumTabellen.kakasql, clsKalock.enumShowMessage.Ja))
            {
                return;
            }

            // The key is read from the first cell of the active row.
            sKurzbez = ultraGrid1.ActiveRow.Cells[0].Value.ToString();
            formKAKASQLneu fQKAKASQLneu = new formKAKASQLneu(sKurzbez);
            // The dialog is modal, so the new key, description and line-2 value are read only
            // after it closes.
            fQKAKASQLneu.ShowDialog();
            string sKurzbezNeu = fQKAKASQLneu.sKurzbez;
            // The grid is refreshed whenever the dialog asks for it, even if the copy is then
            // abandoned.
            if (fQKAKASQLneu.bRefresh)
                ultraGrid1_refresh();
            // An empty new key means no copy was requested, so nothing touches the database.
            if (string.IsNullOrEmpty(sKurzbezNeu))
                return;

            string sBezeichnung = fQKAKASQLneu.sBezeichnung;
            string sZeile2 = fQKAKASQLneu.sZeile2;

            // Doubling single quotes lets the keys sit inside SQL string literals; for example,
            // A'B becomes A''B.
            string sKurzbezSQL = sKurzbez.Replace("'", "''");
            string sKurzbezNeuSQL = sKurzbezNeu.Replace("'", "''");

            // trans stays null until BeginTransaction succeeds, which is why the rollbacks in the
            // catch blocks sit in their own try blocks.
            PsqlTransaction trans = null;

            try
            {
                this.cmd.Parameters.Clear();
                // Both commands must join the transaction, because cmd1 writes rows while a reader
                // on cmd is still open in the kakaeksql loop.
                trans = _con.BeginTransaction();
                cmd.Transaction = trans;
                cmd1.Transaction = trans;

                #region "Lösche evtl. schon vorhandene Datenbankeinträge"

                // These three deletes clear any child rows already stored under the new key, so
                // the copies below cannot collide with or add to them; the kakasql master table is
                // not deleted from here.
                sSQL = "DELETE " + help.DB_NameEX_AR + "kakaeksql " +
                       "WHERE kaekkurz = '" + sKurzbezNeuSQL + "'";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "DELETE " + help.DB_NameEX_AR + "kakakusql " +
                       "WHERE kakukurz = '" + sKurzbezNeuSQL + "'";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                sSQL = "DELETE " + help.DB_NameEX_AR + "kakabssql " +
                       "WHERE kabskurz = '" + sKurzbezNeuSQL + "'";
                cmd.CommandText = sSQL;
                cmd.ExecuteNonQuery();

                #endregion

                #region "Datensätze zu Elektr. Karte"

                // This is an INSERT…SELECT that copies the remaining master columns from the old
                // card, while the key, the description and, optionally, kazeile2 come from
                // parameters. The filler column receives ''.
                sSQL = "INSERT INTO " + help.DB_NameEX_AR + "kakasql (kakurz, kabez, ";
                if (sZeile2 != string.Empty)
                    sSQL += "kazeile2, ";
                sSQL += "kalagerkarte, kaekarte, katigr, kagesperrt, " + help.BtrvFiller[clsKahelp.Table.kakasql] + ") " +
                        "SELECT ?, ?, ";
                if (sZeile2 != string.Empty)
                    sSQL += "?, ";
                sSQL += "kalagerkarte, kaekarte, katigr, kagesperrt, '' " +
                        "FROM " + help.DB_NameEX_AR + "kakasql " +
                        "WHERE kakurz = ?";
                // The parameters are positional, so the order of the Add calls must match the
                // order of the ? marks. With an empty sZeile2 there are three parameters (new key,
                // description, old key); otherwise kazeile2 sits third.
                cmd.CommandText = sSQL;
                this.cmd.Parameters.Clear();
                this.cmd.Parameters.Add("kakurz", PsqlDbType.Char, 4).Value = sKurzbezNeu;
                this.cmd.Parameters.Add("kabez", PsqlDbType.Char).Value = sBezeichnung;
                if (sZeile2 != string.Empty)
                    this.cmd.Parameters.Add("kazeile2", PsqlDbType.SmallInt).Value = sZeile2;
                this.cmd.Parameters.Add("kakurzalt", PsqlDbType.Char, 4).Value = sKurzbez;
                cmd.ExecuteNonQuery();
                this.cmd.Parameters.Clear();

                for (int i = 1; i <= 10; i++)
                {
                    sSQL = "SELECT kaekkurz FROM " + help.DB_NameEX_AR + "kakaeksql " +
                           "WHERE kaekkurz = '" + sKurzbezSQL + "' AND kaekzeilennr = " + i;
                    cmd.CommandText = sSQL;
                    this._dr = this.cmd.ExecuteReader();
                    this._dr.Read();
                    // HasRows is true here only if the SELECT for line i returned a row.
                    if (this._dr.HasRows)
                    {
                        sSQL = "INSERT INTO " + help.DB_NameEX_AR + "kakaeksql (kaekkurz, kaekzeilennr, kaekdatv, kaekdatb, " +
                                "kaekwotag, kaekuhrzv, kaekuhrzb, kaekprebene, kaekarkz) " +
                               "SELECT '" + sKurzbezNeu.Replace("'", "''") + "', kaekzeilennr, kaekdatv, kaekdatb, " +
                                "kaekwotag, kaekuhrzv, kaekuhrzb, kaekprebene, kaekarkz " +
                               "FROM " + help.DB_NameEX_AR + "kakaeksql " +
                               "WHERE kaekkurz = '" + sKurzbezSQL + "' AND kaekzeilennr = " + i;
                        cmd1.CommandText = sSQL;
                        cmd1.ExecuteNonQuery();
                    }
                    // The reader must be closed before the next pass assigns new text to cmd.
                    this._dr.Close();
                }

                #endregion

                #region "Datensätze zur Warengruppensteuerung"

                // The first column is a subquery count of all rows for the old key, repeated on
                // every row. It is used to size the buffer when the first row is read.
                sSQL = "SELECT (SELECT COUNT(kakuindex) FROM " + help.DB_NameEX_AR + "kakakusql WHERE kakukurz = '" + sKurzbezSQL + "') " +
                       ", kakuindex, kakuindexug, RTRIM(kakukurzbez), RTRIM(kakubez), RTRIM(kakubeil), kakupreisanzeigenppc, kakuzeile2, kakugesperrt " +
                       "FROM " + help.DB_NameEX_AR + "kakakusql " +
                       "WHERE kakukurz = '" + sKurzbezSQL + "'";
                cmd.CommandText = sSQL;
                this.cmd.Parameters.Clear();
                this._dr = this.cmd.ExecuteReader();

                // A 0×0 array stands for "no rows read", so on empty input the insert loop below
                // runs zero times.
                Object[,] sWert = new Object[0, 0];
                for (int i = 0; this._dr.Read(); i++)
                {
                    // Only the first row allocates the buffer. For example, a count of 3 gives a
                    // [3, 8] array, which rows i = 0..2 fill.
                    if (sWert.GetLength(0) == 0)
                    {
                        sWert = new Object[(int)this._dr.GetValue(0), 8];
                    }
                    sWert[i, 0] = this._dr.GetValue(1);
                    sWert[i, 1] = this._dr.GetValue(2);
                    sWert[i, 2] = this._dr.GetValue(3);
                    sWert[i, 3] = this._dr.GetValue(4);
                    sWert[i, 4] = this._dr.GetValue(5);
                    sWert[i, 5] = this._dr.GetValue(6);
                    sWert[i, 6] = this._dr.GetValue(7);
                    sWert[i, 7] = this._dr.GetValue(8);
                }
                // All rows are buffered and the reader is closed first, because the inserts below
                // run on the same cmd that owned the reader.
                this._dr.Close();

                // Each buffered row is inserted with the new key. The ten parameters match the ten
                // ? marks, and the last one is the filler column.
                for (int i = 0; i < sWert.GetLength(0); i++)
                {
                    sSQL = "INSERT INTO " + help.DB_NameEX_AR + "kakakusql (" +
                           "kakukurz, kakuindex, kakuindexug, kakukurzbez, kakubez, kakubeil, kakupreisanzeigenppc" +
                           ", kakuzeile2, kakugesperrt, " + help.BtrvFiller[clsKahelp.Table.kakakusql] + ") VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)";

                    cmd.CommandText = sSQL;
                    this.cmd.Parameters.Clear();
                    this.cmd.Parameters.Add("kakukurz", PsqlDbType.Char, 4).Value = sKurzbezNeu;
                    this.cmd.Parameters.Add("kakuindex", PsqlDbType.SmallInt).Value = sWert[i, 0];
                    this.cmd.Parameters.Add("kakuindexug", PsqlDbType.SmallInt).Value = sWert[i, 1];
                    this.cmd.Parameters.Add("kakukurzbez", PsqlDbType.Char, 4).Value = sWert[i, 2];
                    this.cmd.Parameters.Add("kakubez", PsqlDbType.Char, 20).Value = sWert[i, 3];
                    this.cmd.Parameters.Add("kakubeil", PsqlDbType.Char, 4).Value = sWert[i, 4];
                    this.cmd.Parameters.Add("kakupreisanzeigenppc", PsqlDbType.SmallInt).Value = sWert[i, 5];
                    this.cmd.Parameters.Add("kakuzeile2", PsqlDbType.SmallInt).Value = sWert[i, 6];
                    // kakugesperrt passes through Convert.ToInt32 before it is bound as a
                    // SmallInt.
                    this.cmd.Parameters.Add("kakugesperrt", PsqlDbType.SmallInt).Value = Convert.ToInt32(sWert[i, 7]);
                    this.cmd.Parameters.Add("filler", PsqlDbType.Char).Value = string.Empty;
                    this.cmd.ExecuteNonQuery();
                }
                #endregion

                #region "Datensätze kakabssql"

                // This uses the same count-then-buffer pattern as the kakakusql copy, here with
                // two value columns, kabswsnr and kabsnr.
                sSQL = "SELECT (SELECT COUNT(kabskurz) FROM " + help.DB_NameEX_AR + "kakabssql WHERE kabskurz = '" + sKurzbezSQL + "'), kabswsnr, kabsnr " +
                       "FROM " + help.DB_NameEX_AR + "kakabssql " +
                       "WHERE kabskurz = '" + sKurzbezSQL + "'";
                cmd.CommandText = sSQL;
                this.cmd.Parameters.Clear();
                this._dr = this.cmd.ExecuteReader();

                sWert = new Object[0, 0];
                for (int i = 0; this._dr.Read(); i++)
                {
                    if (sWert.GetLength(0) == 0)
                    {
                        sWert = new Object[(int)this._dr.GetValue(0), 2];
                    }
                    sWert[i, 0] = this._dr.GetValue(1);
                    sWert[i, 1] = this._dr.GetValue(2);
                }
                this._dr.Close();

                for (int i = 0; i < sWert.GetLength(0); i++)
                {
                    sSQL = "INSERT INTO " + help.DB_NameEX_AR + "kakabssql (kabskurz, kabswsnr, kabsnr, " + help.BtrvFiller[clsKahelp.Table.kakabssql] + ") " +
                           "VALUES (?, ?, ?, ?)";

                    cmd.CommandText = sSQL;
                    this.cmd.Parameters.Clear();
                    this.cmd.Parameters.Add("kabskurz", PsqlDbType.Char, 4).Value = sKurzbezNeu;
                    this.cmd.Parameters.Add("kabswsnr", PsqlDbType.SmallInt).Value = sWert[i, 0];
                    this.cmd.Parameters.Add("kabsnr", PsqlDbType.SmallInt).Value = sWert[i, 1];
                    this.cmd.Parameters.Add("filler", PsqlDbType.Char).Value = string.Empty;
                    this.cmd.ExecuteNonQuery();
                }
                #endregion

                // The transaction is committed only after all four tables have been written, and
                // the commands are then detached from it.
                trans.Commit();
                cmd.Transaction = null;
                cmd1.Transaction = null;

                // The grid is reloaded and the row with the new key is made the active row.
                ultraGrid1_refresh();
                foreach (UltraGridRow oGridRow in ultraGrid1.Rows)
                {
                    if (oGridRow.Cells[0].Value.ToString() == sKurzbezNeu)
                    {
                        oGridRow.Activate();
                        break;
                    }
                }
            }
            catch (PsqlException psqlEx)
            {
                // After the error message, the copy is rolled back. The inner try swallows a
                // failed rollback, such as one on a null trans.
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
                // Both commands are detached from the transaction on every path, whether it
                // committed, rolled back or failed.
                cmd.Transaction = null;
                cmd1.Transaction = null;
            }
        }
        #endregion

        #region "Karte_Verknuepfungen"
        /// <summary>
        /// Opens the formKAKASQLbs dialog modally, passing this form and applying the window
        /// settings from help first.
        /// </summary>
        private void verknuepfungKarteUndBonsteuerungToolStripMenuItem_Click(object sender, EventArgs e)
        {
            formKAKASQLbs fQKAKASQLbs = new formKAKASQLbs(this);
            help.SetWindowStateLocationSize(true, this, fQKAKASQLbs);
            fQKAKASQLbs.ShowDialog();
        }
        #endregion

        #region "Eventhandlers"
        /// <summary>
        /// If editing is in progress (bBearbeiten), the user must confirm before the form closes,
        /// and answering No cancels the close. The handler then clears and disposes the shared data
        /// objects.
        /// </summary>
        private void formKAKASQL_FormClosing(object sender, FormClosingEventArgs e)
        {
            // The layout file is written only when help.PC_Kueche is set.
            if (help.PC_Kueche)
                help.Write_Layout_txt();

            if (bBearbeiten)
            {
                DialogResult dResult = help.log.Show_MessageBox(clsKalog.enumTabellen.kakasql, "Beenden ohne zu Speichern?", MessageBoxButtons.YesNo);
                if (dResult == DialogResult.No)
                {
                    e.Cancel = true;
                    return;
                }

                // Felder_leeren is called only after the user has agreed to close without saving.
                Felder_leeren(false, true, true, true, false, true);
            }

            // The empty catch swallows any error raised during cleanup, so the close itself goes
            // ahead.
            try
            {
                _ds1.Clear();
                _ds2.Clear();
                uComboEditorTG.Items.Clear();

                if (cmd != null)
                    this.cmd.Dispose();

                if (_da != null)
                    this._da.Dispose();

                if (_ds1 != null)
                    this._ds1.Dispose();

                if (_ds2 != null)
                    this._ds2.Dispose();

                if (_dr != null)
                    this._dr.Dispose();

                if (col1 != null)
                    this.col1.Dispose();

                if (col2 != null)
                    this.col2.Dispose();

                if (_dsRpt != null)
                    this._dsRpt.Dispose();

                // A full collection is forced and the method waits for finalizers after the
                // disposals.
                System.GC.Collect();
                System.GC.WaitForPendingFinalizers();
            }
            catch
            {
            }
        }

        private void uBtnSchliessen_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void ultraGrid1_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            // The first three columns cannot be edited in the grid, and the first two are given
            // fixed widths.
            ultraGrid1.DisplayLayout.Bands[0].Columns[0].CellActivation = Activation.NoEdit;
            ultraGrid1.DisplayLayout.Bands[0].Columns[1].CellActivation = Activation.NoEdit;
            ultraGrid1.DisplayLayout.Bands[0].Columns[2].CellActivation = Activation.NoEdit;
            ultraGrid1.DisplayLayout.Bands[0].Columns[0].Width = 80;
            ultraGrid1.DisplayLayout.Bands[0].Columns[1].Width = 150;
        }

        private void ultraGrid1_BeforeColumnChooserDisplayed(object sender, BeforeColumnChooserDisplayedEventArgs e)
        {
            // Cancelling the event keeps the column chooser from ever opening.
            e.Cancel = true;
        }

        /// <summary>
        /// Loads the master fields and the ten kakaeksql line editors for the newly activated row.
        /// It also sets sKurzbez, which the duplicate and the lock checks read later.
        /// </summary>
        private void ultraGrid1_AfterRowActivate(object sender, EventArgs e)
        {
            if (ultraGrid1.Rows.Count == 0)
                return;

            if (ultraGrid1.ActiveRow == null)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.kakasql, "Bitte eine Zeile auswählen", MessageBoxButtons.OK);
                return;
            }

            sKurzbez = ultraGrid1.ActiveRow.Cells[0].Value.ToString();
            string sKurzbezSQL = sKurzbez.Replace("'", "''");
            try
            {
                #region "Datensätze Elektr. Karte"

                #region "SELECT-Kommando"

                sSQL = "SELECT kazeile2, CAST(kalagerkarte AS BIT), CAST(kaekarte AS BIT), katigr, ";
                            for (int i = 1; i <= 10; i++)
                            {
                                sSQL += "(SELECT kaekdatv FROM " + help.DB_NameEX_AR + "kakaeksql WHERE kaekkurz = '" + sKurzbezSQL + "' AND kaekzeilennr = " + i + "), " +
                                        "(SELECT kaekdatb FROM " + help.DB_NameEX_AR + "kakaeksql WHERE kaekkurz = '" + sKurzbezSQL + "' AND kaekzeilennr = " + i + "), " +
                                        "(SELECT kaekwotag FROM " + help.DB_NameEX_AR + "kakaeksql WHERE kaekkurz = '" + sKurzbezSQL + "' AND kaekzeilennr = " + i + "), " +
                                        "(SELECT kaekuhrzv FROM " + help.DB_NameEX_AR + "kakaeksql WHERE kaekkurz = '" + sKurzbezSQL + "' AND kaekzeilennr = " + i + "), " +
                                        "(SELECT kaekuhrzb FROM " + help.DB_NameEX_AR + "kakaeksql WHERE kaekkurz = '" + sKurzbezSQL + "' AND kaekzeilennr = " + i + "), " +
                                        "(SELECT kaekprebene FROM " + help.DB_NameEX_AR + "kakaeksql WHERE kaekkurz = '" + sKurzbezSQL + "' AND kaekzeilennr = " + i + "), " +
                                        "(SELECT RTRIM(kaekarkz) FROM " + help.DB_NameEX_AR + "kakaeksql WHERE kaekkurz = '" + sKurzbezSQL + "' AND kaekzeilennr = " + i + "), ";
                            }
                            // Removes the trailing ", " left by the last subquery before FROM is
                            // appended.
                            sSQL = sSQL.Remove(sSQL.Length - 2);
                            sSQL += " FROM " + help.DB_NameEX_AR + "kakasql WHERE kakurz = '" + sKurzbezSQL + "'";
                #endregion
                
                cmd.CommandText = sSQL;
                this.cmd.Parameters.Clear();
                this._dr = this.cmd.ExecuteReader();
                this._dr.Read();
                // HasRows is false when no kakasql row exists for the key, and in that case the
                // editors are left unchanged.
                if (this._dr.HasRows)
                {
                    xtbZeile2.Text = this._dr.GetValue(0).ToString();

                    if (!(this._dr.IsDBNull(1)))
                        ucbLager.Checked = this._dr.GetBoolean(1);
                    if (!(this._dr.IsDBNull(2)))
                        ucbElektrKarte.Checked = this._dr.GetBoolean(2);

                    // If the stored value leaves the combo without a value, its first entry is
                    // selected instead.
                    this.uComboEditorTG.Value = this._dr.GetValue(3);
                    if (this.uComboEditorTG.Value == null)
                        this.uComboEditorTG.SelectedIndex = 0;

                    int iSQL = 4;
                    for (int i = 1; i <= 10; i++)
                    {
                        // Each line's controls are found by name plus the line number i, so the
                        // control names must keep this pattern.
                        UltraDateTimeEditor uDTEditorBeginn = (UltraDateTimeEditor)this.groupBoxElektrKarte.Controls["uDateTimeBeginn" + i];
                        UltraDateTimeEditor uDTEditorEnde = (UltraDateTimeEditor)this.groupBoxElektrKarte.Controls["uDateTimeEnde" + i];

                        UltraComboEditor uComboEditor = (UltraComboEditor)this.groupBoxElektrKarte.Controls["uceTag_" + i];

                        UltraDateTimeEditor uDTEditorVon = (UltraDateTimeEditor)this.groupBoxElektrKarte.Controls["uDateTimeVon" + i];
                        UltraDateTimeEditor uDTEditBis = (UltraDateTimeEditor)this.groupBoxElektrKarte.Controls["uDateTimeBis" + i];

                        XTextBox.XTextBox xTextBoxPreis = (XTextBox.XTextBox)this.groupBoxElektrKarte.Controls["xtbPreis" + i];

                        TextBox tbKZ = (TextBox)this.groupBoxElektrKarte.Controls["tbKZ" + i];

                        // For the numeric fields, a stored value greater than 0 counts as set, and
                        // 0 or NULL clears the editor. The date and time columns are read as
                        // integers and then parsed from their string form by help.
                        if (!(this._dr.IsDBNull(iSQL)) && this._dr.GetInt32(iSQL) > 0)
                            uDTEditorBeginn.DateTime = help.DatumParsen(this._dr.GetValue(iSQL).ToString());
                        else
                            uDTEditorBeginn.Value = null;
                        iSQL++;

                        if (!(this._dr.IsDBNull(iSQL)) && this._dr.GetInt32(iSQL) > 0)
                            uDTEditorEnde.DateTime = help.DatumParsen(this._dr.GetValue(iSQL).ToString());
                        else
                            uDTEditorEnde.Value = null;
                        iSQL++;

                        // For the weekday field, 0 or NULL selects the first combo entry.
                        if (!(this._dr.IsDBNull(iSQL)) && this._dr.GetInt32(iSQL) > 0)
                            uComboEditor.Value = this._dr.GetValue(iSQL);
                        else
                            uComboEditor.SelectedIndex = 0;
                        iSQL++;

                        if (!(this._dr.IsDBNull(iSQL)) && this._dr.GetInt32(iSQL) > 0)
                            uDTEditorVon.DateTime = help.UhrzeitParsen(this._dr.GetValue(iSQL).ToString());
                        else
                            uDTEditorVon.Value = null;
                        iSQL++;

                        if (!(this._dr.IsDBNull(iSQL)) && this._dr.GetInt32(iSQL) > 0)
                            uDTEditBis.DateTime = help.UhrzeitParsen(this._dr.GetValue(iSQL).ToString());
                        else
                            uDTEditBis.Value = null;
                        iSQL++;

                        if (!(this._dr.IsDBNull(iSQL)) && this._dr.GetInt32(iSQL) > 0)
                            xTextBoxPreis.Text = this._dr.GetValue(iSQL).ToString();
                        else
                            xTextBoxPreis.Text = string.Empty;
                        iSQL++;

                        // The flag text is taken as-is, and a NULL yields an empty string because
                        // DBNull converts to "".
                        tbKZ.Text = this._dr.GetValue(iSQL).ToString();
                        iSQL++;
                    }
                }

                #endregion


            }
            catch (PsqlException psqlEx)
            {
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kakasql, psqlEx, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kakasql, ex, MessageBoxButtons.OK);
            }
            finally
            {
                // The reader is closed whether loading succeeded or failed.
                this._dr.Close();
            }
        }

        /// <summary>
        /// Starts editing the clicked row by calling the edit button's handler. Rows with a
        /// negative index and disabled rows are ignored, as is a click made while the edit button
        /// reads "Abbrechen".
        /// </summary>
        private void ultraGrid1_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            if (e.Row.Index < 0)
                return;
            if (e.Row.Activation == Activation.Disabled)
                return;
            if (this.ubtnKarteBearbeiten.Text == "Abbrechen")
                return;

            this.ubtnKarteBearbeiten_Click(new System.Object(), new System.EventArgs());
        }

        private void ultraGrid1_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if (e.KeyValue == (int)Keys.Enter && !bBearbeiten &&
                    ultraGrid1.ActiveRow != null)
                {
                    // Enter outside edit mode behaves like a double-click on the active row.
                    this.ultraGrid1_DoubleClickRow(this.ultraGrid1, new  DoubleClickRowEventArgs(this.ultraGrid1.ActiveRow, RowArea.DataArea));
                }

                // Delete outside edit mode runs the delete button's handler. Any exception raised
                // in this handler is swallowed by the empty catch.
                if (e.KeyValue == (int)Keys.Delete && !bBearbeiten && ultraGrid1.ActiveRow.Index > -1)
                {
                    this.ubtnKarteLoeschen_Click(this.ubtnKarteLoeschen, new System.EventArgs());
                }
            }
            catch
            {
            }
        }

        #endregion
    }
}

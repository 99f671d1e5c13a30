/*
 * Lets the user save the list's current column filters, hidden columns and sort order under a name
 * as rows of kabdsqlfilter, or pick a saved filter by its ID. The constructor borrows the list
 * form's command and fills the list of saved filters; saving refills it afterwards. Saving finds
 * or allocates a filter ID, removes the old rows of a same-named filter, clears the default flag
 * everywhere when the new one is the default, and inserts one row per filter column before
 * committing. Loading only stores the chosen ID in iFilterLadenID and closes the dialog.
 */
using System;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;

namespace KABDSQL
{
    /// <summary>
    /// Filtereinstellungen der Bedienerliste: speichert die aktuellen Filter, die ausgeblendeten
    /// Spalten und die Sortierung unter einem Namen in kabdsqlfilter (eine Zeile je Spalte, wie
    /// formKABDSQL.Filter_laden sie liest) und wählt einen gespeicherten Filter zum Laden.
    /// </summary>
    public partial class formKABDSQLfilter : Form
    {
        /// <summary>
        /// Der gewählte Filter (filterID), den formKABDSQL nach dem Schließen lädt; 0: keiner.
        /// </summary>
        public int iFilterLadenID = 0;

        private string sSortierung;
        private object[,] pFilter;
        private string sSQL;
        /// <summary>
        /// Shared with the list form, so every use below sets CommandText and clears Parameters
        /// first instead of relying on earlier state.
        /// </summary>
        private PsqlCommand cmd;
        private PsqlDataReader _dr;

        /// <param name="Sortierung">Schlüssel der sortierten Spalte und Richtung, durch "\r\n" getrennt (leer: keine)</param>
        /// <param name="Filter">je Spalte: [i, 0] Schlüssel, [i, 1] Operatoren, [i, 2] logischer Operator, [i, 3] Vergleichswerte, [i, 4] ausgeblendet</param>
        public formKABDSQLfilter(formKABDSQL _form, string Sortierung, object[,] Filter)
        {
            cmd = _form.cmd;
            sSortierung = Sortierung;
            pFilter = Filter;

            InitializeComponent();

            Filterliste_fuellen();
        }

        // gespeicherte Filter, der Standardfilter (beim Öffnen der Liste geladen) gekennzeichnet
        private void Filterliste_fuellen()
        {
            ulvFilter.Items.Clear();
            try
            {
                // Each filter is stored as one row per column, all with the same ID, name and
                // flag, so DISTINCT yields one entry per filter; a filter over 3 columns gives one
                // list line, not 3.
                sSQL = "SELECT DISTINCT filterID, RTRIM(filterName), standard FROM kabdsqlfilter ORDER BY filterID";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                    ulvFilter.Items.Add(_dr.GetValue(0).ToString(), _dr.GetString(1) + (Convert.ToBoolean(_dr.GetValue(2)) ? " (Standard)" : string.Empty));
                _dr.Close();
            }
            catch (PsqlException ex)
            {
                formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
            }
        }

        private void ubtnSpeichern_Click(object sender, EventArgs e)
        {
            string sName = tbFilterName.Text.Trim();
            // A blank or whitespace-only name saves nothing and just returns focus to the name
            // box.
            if (sName == string.Empty)
            {
                tbFilterName.Focus();
                return;
            }

            PsqlTransaction _trans = cmd.Connection.BeginTransaction();
            try
            {
                // Ein Filter gleichen Namens wird ersetzt und behält seine filterID, sonst die nächste
                int iFilterID = 0;
                sSQL = "SELECT filterID FROM kabdsqlfilter WHERE filterName = ?";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                cmd.Parameters.Add(new PsqlParameter("filterName", sName));
                _dr = cmd.ExecuteReader();
                // Only the first row's ID is read, which is enough because all rows of one name
                // share one ID.
                if (_dr.Read()) iFilterID = Convert.ToInt32(_dr.GetValue(0));
                _dr.Close();

                if (iFilterID > 0)
                {
                    // All old rows go first, so a filter saved again with fewer columns keeps no
                    // stale rows.
                    sSQL = "DELETE kabdsqlfilter WHERE filterID = ?";
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Clear();
                    cmd.Parameters.Add(new PsqlParameter("filterID", iFilterID));
                    cmd.ExecuteNonQuery();
                }
                else
                {
                    sSQL = "SELECT MAX(filterID) FROM kabdsqlfilter";
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Clear();
                    _dr = cmd.ExecuteReader();
                    // MAX is NULL on an empty table, so the ID stays 0 and the first filter gets
                    // 1; with a highest ID of 4 the new filter gets 5.
                    if (_dr.Read() && !_dr.IsDBNull(0)) iFilterID = Convert.ToInt32(_dr.GetValue(0));
                    _dr.Close();
                    iFilterID++;
                }

                // Es gibt nur einen Standardfilter
                if (ucbStandard.Checked)
                {
                    // Clears the flag on every stored row before the inserts below write it as
                    // true only on the new filter's rows.
                    sSQL = "UPDATE kabdsqlfilter SET standard = 0";
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Clear();
                    cmd.ExecuteNonQuery();
                }

                sSQL = "INSERT INTO kabdsqlfilter (filterID, filterName, colName, colSort, colOperator, colLogicaloperator, colValue, colHidden, standard) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)";
                // One row per entry in the first dimension of pFilter, each repeating the same
                // sort string; with zero entries no rows are inserted.
                for (int i = 0; i < pFilter.GetLength(0); i++)
                {
                    cmd.CommandText = sSQL;
                    cmd.Parameters.Clear();
                    cmd.Parameters.Add(new PsqlParameter("filterID", iFilterID));
                    cmd.Parameters.Add(new PsqlParameter("filterName", sName));
                    cmd.Parameters.Add(new PsqlParameter("colName", pFilter[i, 0]));
                    cmd.Parameters.Add(new PsqlParameter("colSort", sSortierung));
                    cmd.Parameters.Add(new PsqlParameter("colOperator", pFilter[i, 1]));
                    cmd.Parameters.Add(new PsqlParameter("colLogicaloperator", pFilter[i, 2]));
                    cmd.Parameters.Add(new PsqlParameter("colValue", pFilter[i, 3]));
                    // Convert.ToBoolean turns a null entry into false.
                    cmd.Parameters.Add(new PsqlParameter("colHidden", Convert.ToBoolean(pFilter[i, 4])));
                    cmd.Parameters.Add(new PsqlParameter("standard", ucbStandard.Checked));
                    cmd.ExecuteNonQuery();
                }

                _trans.Commit();
            }
            catch (PsqlException ex)
            {
                formKABDSQL.help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                // The rollback has its own try so a failing rollback cannot replace the error
                // already shown; the dialog stays open either way.
                try { _trans.Rollback(); }
                catch { }
            }
            catch (Exception ex)
            {
                formKABDSQL.help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bediener, ex, MessageBoxButtons.OK);
                try { _trans.Rollback(); }
                catch { }
            }

            // Refilled even after a failed save, so the list shows what is actually stored.
            Filterliste_fuellen();
        }

        private void ubtnLaden_Click(object sender, EventArgs e)
        {
            // Without a selection nothing happens and iFilterLadenID keeps its value.
            if (ulvFilter.ActiveItem == null) return;

            iFilterLadenID = Convert.ToInt32(ulvFilter.ActiveItem.Key);
            Close();
        }

        private void ubtnSchliessen_Click(object sender, EventArgs e)
        {
            // Closing here leaves iFilterLadenID at 0, since only ubtnLaden_Click sets it and that
            // also closes the dialog.
            Close();
        }
    }
}

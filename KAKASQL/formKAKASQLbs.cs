/*
 * Lists the card-to-receipt-control links stored in kakabssql and lets the user replace or remove
 * them. A grid shows every row; activating a row copies its three values into the text boxes.
 * Saving first deletes the link for the entered card and workstation and then inserts the new one.
 * Deleting removes the link of the selected grid row. Each action reloads the grid. All SQL runs
 * through one command object that the form borrows from its caller.
 */
using System;
using System.Data;
using System.Windows.Forms;
using kahelp;
using kalog;
using Pervasive.Data.SqlClient;
using Exception = System.Exception;

namespace KAKASQL
{
    /// <summary>
    /// Verknüpfung Karte und Bonsteuerung (kakabssql): je Karte und Arbeitsplatz die Nummer der
    /// Bonsteuerung. Speichern ersetzt die Verknüpfung der Karte an diesem Arbeitsplatz, Löschen
    /// entfernt die gewählte.
    /// </summary>
    public partial class formKAKASQLbs : Form
    {
        /// <summary>
        /// Shared with formKAKASQL, so each use first sets CommandText and clears Parameters;
        /// otherwise leftover parameters from an earlier statement would be sent along.
        /// </summary>
        private PsqlCommand cmd;
        private PsqlDataAdapter _da;
        private DataSet _ds;
        private string sSQL;

        public formKAKASQLbs(formKAKASQL _form)
        {
            // Befehl und Verbindung gehören der Kartenmaske
            cmd = _form.cmd;
            _da = new PsqlDataAdapter();
            _ds = new DataSet();

            // Must run before the refresh, because the refresh binds data to ultraGrid1, which
            // only exists after this call.
            InitializeComponent();

            ultraGrid1_refresh();
        }

        private void ultraGrid1_refresh()
        {
            try
            {
                // RTRIM strips the padding from the card code, so the value shown in the grid and
                // copied into xtbKarte equals the trimmed text that Save and Delete send.
                sSQL = "SELECT RTRIM(kabskurz) AS Karte, kabswsnr AS Arbeitsplatz, kabsnr AS Bonsteuerung FROM " + formKAKASQL.help.DB_NameEX_AR + "kakabssql ORDER BY kabskurz, kabswsnr";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;
                // Without this, every Fill would append the reloaded rows to those already in the
                // table.
                _ds.Clear();
                _da.Fill(_ds, "kakabssql");
                ultraGrid1.DataSource = _ds.Tables["kakabssql"];
            }
            catch (PsqlException psqlEx)
            {
                formKAKASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kakasql, psqlEx, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                formKAKASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kakasql, ex, MessageBoxButtons.OK);
            }
        }

        private void ultraGrid1_AfterRowActivate(object sender, EventArgs e)
        {
            if (ultraGrid1.ActiveRow == null) return;
            // Cells are taken by position, so indexes 0, 1 and 2 depend on the column order of the
            // SELECT in ultraGrid1_refresh.
            xtbKarte.Text = ultraGrid1.ActiveRow.Cells[0].Value.ToString();
            xtbArbeitsplatz.Text = ultraGrid1.ActiveRow.Cells[1].Value.ToString();
            xtbBonsteuerung.Text = ultraGrid1.ActiveRow.Cells[2].Value.ToString();
        }

        private void ubtnSpeichern_Click(object sender, EventArgs e)
        {
            if (xtbKarte.Text.Trim() == string.Empty || xtbArbeitsplatz.Text == string.Empty || xtbBonsteuerung.Text == string.Empty)
            {
                formKAKASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.kakasql, "Bitte Karte, Arbeitsplatz und Bonsteuerung eingeben", MessageBoxButtons.OK);
                return;
            }
            try
            {
                // Removing the old link first leaves at most one row per card and workstation from
                // this form. For example, card "AB" at workstation 3 with receipt control 1
                // becomes control 2, not a second row.
                Verknuepfung_loeschen(xtbKarte.Text.Trim(), Convert.ToInt32(xtbArbeitsplatz.Text));

                // The placeholders are positional, so the parameters below must be added in the
                // same order as this column list.
                sSQL = "INSERT INTO " + formKAKASQL.help.DB_NameEX_AR + "kakabssql (kabskurz, kabswsnr, kabsnr, " + formKAKASQL.help.BtrvFiller[clsKahelp.Table.kakabssql] + ") VALUES (?, ?, ?, ?)";
                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                cmd.Parameters.Add("kabskurz", PsqlDbType.Char, 4).Value = xtbKarte.Text.Trim();
                cmd.Parameters.Add("kabswsnr", PsqlDbType.SmallInt).Value = Convert.ToInt32(xtbArbeitsplatz.Text);
                cmd.Parameters.Add("kabsnr", PsqlDbType.SmallInt).Value = Convert.ToInt32(xtbBonsteuerung.Text);
                cmd.Parameters.Add("filler", PsqlDbType.Char).Value = string.Empty;
                cmd.ExecuteNonQuery();
            }
            catch (PsqlException psqlEx)
            {
                formKAKASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kakasql, psqlEx, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                formKAKASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kakasql, ex, MessageBoxButtons.OK);
            }
            // Runs even when the insert failed, so the grid shows what the table actually holds.
            ultraGrid1_refresh();
        }

        private void ubtnLoeschen_Click(object sender, EventArgs e)
        {
            if (ultraGrid1.ActiveRow == null)
            {
                formKAKASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.kakasql, "Bitte eine Zeile auswählen", MessageBoxButtons.OK);
                return;
            }
            try
            {
                // Uses the grid row's values, not the text boxes, so editing the text boxes before
                // deleting does not change which row is removed.
                Verknuepfung_loeschen(ultraGrid1.ActiveRow.Cells[0].Value.ToString(), Convert.ToInt32(ultraGrid1.ActiveRow.Cells[1].Value));
            }
            catch (PsqlException psqlEx)
            {
                formKAKASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kakasql, psqlEx, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                formKAKASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kakasql, ex, MessageBoxButtons.OK);
            }
            ultraGrid1_refresh();
        }

        /// <summary>
        /// Has no exception handling of its own; both callers catch Psql and general exceptions
        /// around it.
        /// </summary>
        private void Verknuepfung_loeschen(string Karte, int Arbeitsplatz)
        {
            sSQL = "DELETE " + formKAKASQL.help.DB_NameEX_AR + "kakabssql WHERE kabskurz = ? AND kabswsnr = ?";
            cmd.CommandText = sSQL;
            cmd.Parameters.Clear();
            cmd.Parameters.Add("kabskurz", PsqlDbType.Char, 4).Value = Karte;
            cmd.Parameters.Add("kabswsnr", PsqlDbType.SmallInt).Value = Arbeitsplatz;
            cmd.ExecuteNonQuery();
        }

        private void uBtnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}

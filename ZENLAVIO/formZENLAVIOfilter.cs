/*
 * Lets the user store the filter values passed in under a name in table zenlaviofilter, list
 * stored filters, delete one, or pick one to load. All queries go through formZENLAVIO's shared
 * static cmd and _da, so each step clears the parameters and sets CommandText before running.
 * After every write the list is read again from the table. The caller reads iFilterLadenID once
 * the dialog has closed; only btnLaden sets it to a nonzero id.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kalog;

namespace ZENLAVIO
{
    /// <summary>
    /// Gespeicherte Filter der Protokollauswertung (zenlaviofilter): den aktuellen Filter unter einem Namen
    /// speichern, einen gespeicherten zum Laden wählen (iFilterLadenID) oder löschen.
    /// </summary>
    public partial class formZENLAVIOfilter : Form
    {
        /// <summary>
        /// Gewählter Filter zum Laden; 0 = keiner.
        /// </summary>
        public int iFilterLadenID;

        /// <summary>
        /// Filter values from the caller, matched to sSpalten by index; it must hold at least as
        /// many entries as sSpalten, or the insert loop throws.
        /// </summary>
        private object[] oArrayFilter;
        /// <summary>
        /// Bound as the list's DataSource; a new table replaces it on every reload.
        /// </summary>
        private DataTable tblFilter;

        // Spalten in der Reihenfolge des Filter-Arrays (Index 0 bis 85), wie formZENLAVIO.FilterLaden sie liest
        private static readonly string[] sSpalten = {
            "zeitvon", "zeitbis", "zeitanfangendedatum", "wochentag", "bediener", "commis", "bedinkluebung", "artikel", "artikelkz", "wg", "ean", "tisch", "tischgruppe",
            "bonrgnr", "karte", "arbeitsstation", "betrieb", "lagervon", "lagerauf", "ik", "preis", "preisebene", "kartei", "zimmer", "gastnr", "stundenintervall", "auswahl2art", "auswahl2lager",
            "auswahl2rglsmitrgpos", "auswahl2rglsmitnamen", "auswahl2rgposnormal", "auswahl2rgposli", "auswahl2rgpossr",
            "auswahl2bmfpfad", "zahlungsarten", "chipgruppe", "chipbenutzer", "chippersonalnr", "chipseriennr", "chippreiskat", "chipbenutzerkat",
            "chipkostenstelle", "chipnuraufwertungen", "chipnurabbuchungen", "chipnurgeloeschte", "chipnurnichtabbuchen", "chipnurabbuchen", "chipausgabechip", "chipausgabeartikel",
            "auswahl3kassenbon", "auswahl3nurkredit", "auswahl3debit", "auswahl3nurschankbed",
            "auswahl4bs", "auswahl4pe", "auswahl4ev", "auswahl4ku", "auswahl4ai", "auswahl4vw", "auswahl4br", "auswahl4sc", "auswahl4fa", "auswahl4umsneutr", "auswahl4nurumsneutr", "auswahl4nurpauschal",
            "auswahl5art", "auswahl5kompartsort", "auswahl5kompartwe", "auswahl5kompartek", "auswahl5kompartmgtab",
            "auswahl5kompwgwe", "auswahl5kompwgek", "auswahl5grafbeil", "auswahl5diagramm", "ausgabebildschirm",
            "chipgr_andere_za", "wg_haupt", "auswahl5kompwggrupp", "auswahl5kompartbeil",
            "motive", "auswahl2stornogrund", "auswahl5kompartalle", "chipartikelgesamt", "plzgrupp_nursummen", "gruppierung", "rksv_belege" };

        public formZENLAVIOfilter(object[] ArrayFilter)
        {
            InitializeComponent();
            oArrayFilter = ArrayFilter;
            iFilterLadenID = 0;
            // The list is filled here, before the dialog is shown.
            FilterListeLesen();
        }

        private void FilterListeLesen()
        {
            try
            {
                // RTRIM strips the padding, so the names show without trailing blanks when the
                // list box displays them.
                formZENLAVIO.cmd.CommandText = "SELECT filterid, RTRIM(filtername) AS filtername FROM zenlaviofilter ORDER BY filtername";
                formZENLAVIO.cmd.Parameters.Clear();
                tblFilter = new DataTable();
                formZENLAVIO._da.SelectCommand = formZENLAVIO.cmd;
                formZENLAVIO._da.Fill(tblFilter);
                lbFilter.DataSource = tblFilter;
                lbFilter.DisplayMember = "filtername";
                lbFilter.ValueMember = "filterid";
            }
            catch (PsqlException pe)
            {
                formZENLAVIO.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.zenlaviofilter, pe, MessageBoxButtons.OK);
            }
        }

        private void lbFilter_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Selecting an entry copies its name into the text box, so pressing Speichern next
            // overwrites that filter.
            if (lbFilter.SelectedIndex >= 0) tbFiltername.Text = lbFilter.Text;
        }

        /// <summary>
        /// Speichert den Filter unter dem Namen; ein Filter gleichen Namens wird ersetzt.
        /// </summary>
        private void btnSpeichern_Click(object sender, EventArgs e)
        {
            // An empty or whitespace-only name saves nothing and returns focus to the box.
            if (tbFiltername.Text.Trim() == string.Empty)
            {
                tbFiltername.Focus();
                return;
            }
            try
            {
                formZENLAVIO.cmd.Parameters.Clear();
                // Removing any row with the same trimmed name first makes saving replace the old
                // filter, which then gets a new id.
                formZENLAVIO.cmd.CommandText = "DELETE FROM zenlaviofilter WHERE filtername = ?";
                formZENLAVIO.cmd.Parameters.AddWithValue("filtername", tbFiltername.Text.Trim());
                formZENLAVIO.cmd.ExecuteNonQuery();

                formZENLAVIO.cmd.Parameters.Clear();
                formZENLAVIO.cmd.CommandText = "SELECT MAX(filterid) FROM zenlaviofilter";
                object oMax = formZENLAVIO.cmd.ExecuteScalar();
                // The next id is the highest plus one, or 1 on an empty table (MAX gives DBNull);
                // for ids 3 and 7 the new id is 8.
                int iFilterID = (oMax == null || oMax is DBNull) ? 1 : Convert.ToInt32(oMax) + 1;

                // Each comma of new string(',', n) becomes ", ?", adding n placeholders; for n = 2
                // ",," turns into ", ?, ?", giving "VALUES (?, ?, ?, ?)". The placeholders are
                // positional, so the parameters must be added in this column order.
                formZENLAVIO.cmd.CommandText = "INSERT INTO zenlaviofilter (filterid, filtername, " + string.Join(", ", sSpalten) + ") VALUES (?, ?" +
                                               new string(',', sSpalten.Length).Replace(",", ", ?") + ")";
                formZENLAVIO.cmd.Parameters.AddWithValue("filterid", iFilterID);
                formZENLAVIO.cmd.Parameters.AddWithValue("filtername", tbFiltername.Text.Trim());
                for (int i = 0; i < sSpalten.Length; i++)
                    formZENLAVIO.cmd.Parameters.AddWithValue(sSpalten[i], oArrayFilter[i] ?? DBNull.Value);
                formZENLAVIO.cmd.ExecuteNonQuery();

                FilterListeLesen();
            }
            catch (PsqlException pe)
            {
                formZENLAVIO.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.zenlaviofilter, pe, MessageBoxButtons.OK);
            }
        }

        private void btnLaden_Click(object sender, EventArgs e)
        {
            if (lbFilter.SelectedIndex < 0) return;
            // SelectedValue is the filterid because ValueMember points at that column; the dialog
            // closes at once, so this is the only way the id becomes nonzero.
            iFilterLadenID = Convert.ToInt32(lbFilter.SelectedValue);
            Close();
        }

        private void btnLoeschen_Click(object sender, EventArgs e)
        {
            if (lbFilter.SelectedIndex < 0) return;
            // Any answer but Yes leaves the filter in place.
            if (formZENLAVIO.help.log.Show_MessageBox(clsKalog.enumTabellen.zenlaviofilter, "Filter '" + lbFilter.Text + "' löschen?", MessageBoxButtons.YesNo) != DialogResult.Yes) return;
            try
            {
                formZENLAVIO.cmd.Parameters.Clear();
                // Deletes by id, so only the selected row goes even where names repeat.
                formZENLAVIO.cmd.CommandText = "DELETE FROM zenlaviofilter WHERE filterid = ?";
                formZENLAVIO.cmd.Parameters.AddWithValue("filterid", Convert.ToInt32(lbFilter.SelectedValue));
                formZENLAVIO.cmd.ExecuteNonQuery();
                FilterListeLesen();
            }
            catch (PsqlException pe)
            {
                formZENLAVIO.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.zenlaviofilter, pe, MessageBoxButtons.OK);
            }
        }

        private void btnAbbrechen_Click(object sender, EventArgs e)
        {
            // Closing here leaves iFilterLadenID at 0, which tells the caller that nothing is to
            // be loaded.
            Close();
        }
    }
}

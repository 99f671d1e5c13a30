/*
 * Lets the user pick a place from kagasqlorte by prefix match on postcode and place name,
 * optionally restricted to one exact state. The constructor stores the starting filter and loads
 * the grid straight away, using the command and adapter of the guest list. OK or a double click
 * copies state, postcode and place name of the active row into the public fields and sets
 * bOrtAusgewaehlt. Cancelling closes the dialog with the starting values and the flag still false.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;

using kalog;

namespace KAGASQL
{
    /// <summary>
    /// Auswahl eines Ortes aus kagasqlorte für die Gäste-Details: die Liste zeigt die Orte, deren
    /// PLZ und Ortsname mit den Eingaben beginnen (und des Staates, wenn einer gewählt ist). Der
    /// übernommene Ort steht danach in sStaat, sPLZ und sOrt.
    /// </summary>
    public partial class formKAGASQLauswahlOrt : Form
    {
        private string sSQL;
        private PsqlCommand cmd;
        private PsqlDataAdapter _da;
        private DataSet _ds;

        public bool bOrtAusgewaehlt = false;
        public string sStaat;
        public string sPLZ;
        public string sOrt;

        public formKAGASQLauswahlOrt(formKAGASQL form, string Staat, string PLZ, string Ort)
        {
            // These are the list's objects; this dialog replaces their command text and
            // parameters.
            cmd = form.cmd;
            _da = form._da;
            _ds = new DataSet();
            sStaat = Staat;
            sPLZ = PLZ;
            sOrt = Ort;

            InitializeComponent();

            UltraGrid1_refresh();
        }

        private void UltraGrid1_refresh()
        {
            try
            {
                sSQL = "SELECT ortid, RTRIM(staat) AS Staat, RTRIM(plz) AS PLZ, RTRIM(ortsname) AS Ortsname FROM kagasqlorte WHERE plz LIKE ? AND ortsname LIKE ?";
                // Example: Staat "A", PLZ "10", Ort "" gives plz LIKE '10%', ortsname LIKE '%' and
                // staat = 'A'. An empty place name therefore matches every name.
                if (sStaat != string.Empty) sSQL += " AND staat = ?";
                sSQL += " ORDER BY staat, plz";

                cmd.CommandText = sSQL;
                cmd.Parameters.Clear();
                cmd.Parameters.Add("plz", PsqlDbType.VarChar).Value = sPLZ + "%";
                cmd.Parameters.Add("ortsname", PsqlDbType.VarChar).Value = sOrt + "%";
                // The ? placeholders are bound by position, so the Add calls must follow the order
                // of the WHERE clause: plz, ortsname, then staat.
                if (sStaat != string.Empty) cmd.Parameters.Add("staat", PsqlDbType.Char, 4).Value = sStaat;
                _da.SelectCommand = cmd;

                _ds.Clear();
                _da.Fill(_ds, "kagasqlorte");
                ultraGrid1.DataSource = _ds.Tables["kagasqlorte"];

                //die Sortier-Spalte ausblenden
                ultraGrid1.DisplayLayout.Bands[0].Columns[0].Hidden = true;
            }
            catch (PsqlException pe)
            {
                formKAGASQL.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.location, pe, MessageBoxButtons.OK);
            }
            catch (System.Exception ex)
            {
                formKAGASQL.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.location, ex, MessageBoxButtons.OK);
            }
        }

        private void uBtnOK_Click(object sender, EventArgs e)
        {
            if (ultraGrid1.ActiveRow == null || ultraGrid1.ActiveRow.Index < 0)
            {
                formKAGASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.location, "Bitte eine Zeile auswählen", MessageBoxButtons.OK);
                return;
            }

            // Cells 1 to 3 follow the SELECT order after the hidden ortid in cell 0.
            sStaat = ultraGrid1.ActiveRow.Cells[1].Value.ToString();
            sPLZ = ultraGrid1.ActiveRow.Cells[2].Value.ToString();
            sOrt = ultraGrid1.ActiveRow.Cells[3].Value.ToString();
            // Close alone does not tell OK from cancel; the caller checks this flag.
            bOrtAusgewaehlt = true;
            Close();
        }

        private void ultraGrid1_DoubleClickRow(object sender, Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs e)
        {
            uBtnOK_Click(uBtnOK, new EventArgs());
        }

        private void uBtnAbbrechen_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}

/*
 * Shows the reservations of one table on one day in a grid and lets the user mark the selected one
 * as arrived. form_show turns a list of clsReservierung into a DataTable, binds it to the grid,
 * hides the id column and shows the dialog modally over the table plan. btnAngekommen_Click writes
 * the new status through the table plan's shared cmd, updates the grid cell and sets the flag that
 * Refresh returns.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;

namespace Tischplan
{
    /// <summary>
    /// Reservierungen eines Tisches an einem Tag (Reservierungs-Info im Tischplan). "Angekommen"
    /// setzt die gewählte Reservierung in karessql auf angekommen; Refresh meldet dem Tischplan
    /// danach, dass er seine Reservierungen neu lesen muss.
    /// </summary>
    public partial class formTischplanRes : Form
    {
        /// <summary>
        /// Owner of the modal dialog and provider of the shared command and the static help.
        /// </summary>
        private formTischplan _formTischplan;
        private DataTable tblReservierungen;
        /// <summary>
        /// Reset at the start of each form_show. Set only after the UPDATE returns without an
        /// exception.
        /// </summary>
        private bool bRefresh;

        public formTischplanRes(formTischplan Tischplan)
        {
            InitializeComponent();
            _formTischplan = Tischplan;
        }

        /// <summary>
        /// true, wenn beim letzten Anzeigen eine Reservierung geändert wurde.
        /// </summary>
        public new bool Refresh
        {
            // Declared with new, so it hides Control.Refresh only when called through a
            // formTischplanRes reference. Through a Control or Form reference the base repaint
            // method still runs.
            get { return bRefresh; }
        }

        public void form_show(long TischNr, DateTime Datum, List<clsReservierung> Reservierungen)
        {
            bRefresh = false;
            // TischNr is a long and prints without padding. The date comes out as, for example,
            // 05.03.2024.
            Text = "Reservierungen Tisch " + TischNr + " am " + Datum.ToString("dd.MM.yyyy");

            tblReservierungen = new DataTable();
            tblReservierungen.Columns.Add("id", typeof(string));
            tblReservierungen.Columns.Add("Zeit", typeof(string));
            tblReservierungen.Columns.Add("Name", typeof(string));
            tblReservierungen.Columns.Add("Personen", typeof(int));
            tblReservierungen.Columns.Add("Status", typeof(string));
            tblReservierungen.Columns.Add("Bemerkung", typeof(string));
            tblReservierungen.Columns.Add("Bemerkung intern", typeof(string));
            foreach (clsReservierung res in Reservierungen)
            {
                // The time column reads, for example, "18:30 - 20:00". Trim strips only the outer
                // spaces, so Anrede "Herr", an empty Titel, Vorname "A" and Nachname "B" give
                // "Herr  A B" with two spaces inside.
                tblReservierungen.Rows.Add(res.GUID, res.ZeitVon.ToString("HH:mm") + " - " + res.ZeitBis.ToString("HH:mm"),
                    (res.Anrede + " " + res.Titel + " " + res.Vorname + " " + res.Nachname).Trim(), res.Personen,
                    res.StatusBezeichnung, res.Bemerkung, res.BemerkungIntern);
            }
            ultraGridReservierungen.DataSource = tblReservierungen;
            // The id column is hidden but stays in the row, because btnAngekommen_Click reads it
            // from the active row.
            ultraGridReservierungen.DisplayLayout.Bands[0].Columns["id"].Hidden = true;

            // ShowDialog blocks until the dialog closes, so Refresh can be read as soon as
            // form_show returns.
            ShowDialog(_formTischplan);
        }

        private void btnAngekommen_Click(object sender, EventArgs e)
        {
            // Stamped before the row check, so a click with no active row still counts as input.
            formTischplan.dtInput = DateTime.Now;
            if (ultraGridReservierungen.ActiveRow == null) return;

            try
            {
                // Status wie im Reservierungsprogramm: N = angekommen
                _formTischplan.cmd.Parameters.Clear();
                _formTischplan.cmd.CommandText = "UPDATE karessql SET status = ?, statusbez = ? WHERE id = ?";
                _formTischplan.cmd.Parameters.Add(new PsqlParameter("status", "N"));
                _formTischplan.cmd.Parameters.Add(new PsqlParameter("statusbez", "Angekommen"));
                _formTischplan.cmd.Parameters.Add(new PsqlParameter("id", ultraGridReservierungen.ActiveRow.Cells["id"].Value.ToString()));
                _formTischplan.cmd.ExecuteNonQuery();
                _formTischplan.cmd.Parameters.Clear();

                // Only the local grid cell changes. No reload from karessql happens here.
                ultraGridReservierungen.ActiveRow.Cells["Status"].Value = "Angekommen";
                bRefresh = true;
            }
            catch (Exception ex)
            {
                // Shows the message and stack trace through the table plan's static help. In that
                // case bRefresh and the grid stay unchanged.
                formTischplan.help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
            }
        }

        private void btnSchliessen_Click(object sender, EventArgs e)
        {
            // Closing only hides the dialog state. bRefresh keeps its value for the Refresh
            // property.
            formTischplan.dtInput = DateTime.Now;
            Close();
        }
    }
}

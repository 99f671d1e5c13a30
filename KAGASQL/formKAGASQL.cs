/*
 * Shows the guest table kagasql in a grid and opens the detail, place and rename dialogs for the
 * selected row, always keyed by the short name in cell 0. The constructor has to run before
 * form_show: it fills sSpaltennamen, which the list query is built from, and it creates cmd and
 * _da, which the place selection dialog takes over. Static fields carry results back from the
 * sub-dialogs. Nach_Dialog then reloads the grid if bRefresh is set, and reactivates the row with
 * the returned short name. When called from the ordering system, taking over a row stores its
 * short name in Kurzbezeichnung and closes the dialog.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;

using kalock;
using kalog;
using KACDSQL;

namespace KAGASQL
{
    /// <summary>
    /// Gästekartei: Liste der Gäste (kagasql), aus der die Details (Neu/Bearbeiten), die Orte und
    /// das Umbenennen der Kurzbezeichnung geöffnet werden. Aus dem Boniersystem aufgerufen, wird ein
    /// Gast übernommen; seine Kurzbezeichnung steht danach in Kurzbezeichnung.
    /// </summary>
    public partial class formKAGASQL : Form
    {
        /// <summary>
        /// Static, so the sub-dialogs reach logging and locking as formKAGASQL.help; each new
        /// instance overwrites it with its own helper.
        /// </summary>
        public static kahelp.clsKahelp help;
        /// <summary>
        /// [i, 0] Spalte in kagasql, [i, 1] Spaltenüberschrift. formKAGASQLdetails liest die Spalten
        /// über ihre Indizes; die übrigen Indizes bleiben leer.
        /// </summary>
        public static string[,] sSpaltennamen = new string[35, 2];
        public static PictureBox pictureBoxSave;
        /// <summary>
        /// Static, so it outlives the sub-dialog that set it; Nach_Dialog resets it to false before
        /// reloading, so one request causes one reload.
        /// </summary>
        public static bool bRefresh = false;
        /// <summary>
        /// Short name to activate after a new entry; ubtnNeu_Click reads it once the details return
        /// and then empties it, so a later call does not reactivate a stale row.
        /// </summary>
        public static string sNewRow = string.Empty;

        private string sSQL;
        public PsqlCommand cmd;
        public PsqlDataAdapter _da;
        private DataSet _ds;

        public Form _formParent;
        public formKACDSQL _formKacd;
        public bool bAufrufAusBoniersystem = false;
        /// <summary>
        /// Emptied in form_show, so closing without taking over a row leaves Kurzbezeichnung empty.
        /// </summary>
        private string sKurzbezeichnung = string.Empty;
        /// <summary>
        /// Created on first use and reused for every later new or edit call.
        /// </summary>
        private formKAGASQLdetails formDetails = null;

        // Ordercard: Modul freigeschaltet, am Arbeitsplatz aktiviert, COM-Schnittstelle und Baudrate
        public bool bOrdercardModul = false;
        public bool bOrdercardAktiv = false;
        public int iOrdercardCOM = 0;
        public int iOrdercardBaud = 0;
        public Ordercard.frmOrdercard formOrdercard = null;

        /// <summary>
        /// Die beim Aufruf aus dem Boniersystem übernommene Kurzbezeichnung, sonst leer.
        /// </summary>
        public string Kurzbezeichnung { get { return sKurzbezeichnung; } }

        public formKAGASQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent, formKACDSQL frmKacd)
        {
            // Verbindung mit Datenbank übergeben; cmd und _da nutzen auch die Unterdialoge
            cmd = new PsqlCommand();
            cmd.Connection = con;
            _da = new PsqlDataAdapter();
            _ds = new DataSet();

            help = kahelp;
            _formParent = formParent;
            _formKacd = frmKacd;

            // help is assigned before this and before the positioning call below, because both the
            // column setup and SetWindowStateLocationSize depend on it being set.
            InitializeComponent();

            // Anzeige "gespeichert" der Unterdialoge (leerer Platzhalter)
            pictureBoxSave = new PictureBox();
            pictureBoxSave.Size = new Size(96, 96);
            pictureBoxSave.BackColor = Color.FromArgb(89, 135, 214);
            pictureBoxSave.Visible = false;

            // Must happen before the first ultraGrid1_refresh, whose SELECT takes its column names
            // and aliases from this table.
            sSpaltennamen_fuellen();

            // Without a parent the dialog keeps its designer position and size.
            if (_formParent != null) help.SetWindowStateLocationSize(true, _formParent, this);
        }

        public void form_show(bool AufrufAusBoniersystem, int PasswortEbeneAktiv)
        {
            // Every mode flag is reset on each call, so the same instance can be shown again in
            // the other mode.
            bAufrufAusBoniersystem = AufrufAusBoniersystem;
            sKurzbezeichnung = string.Empty;
            ubtnUebernehmen.Visible = bAufrufAusBoniersystem;

            // [0] Ordercard-Modul freigeschaltet, [1] am Arbeitsplatz aktiviert, [7] COM, [8] Baudrate;
            // ohne Modul bleibt auch das Lesen der Ordercard gesperrt
            List<object> lOrdercard = help.OrdercardGalvoniaNFCSettings;
            // The casts throw if the settings list holds other types or has fewer than nine
            // entries. Example: [0] = true and [1] = false gives module on but reader inactive.
            bOrdercardModul = (bool)lOrdercard[0];
            bOrdercardAktiv = bOrdercardModul && (bool)lOrdercard[1];
            iOrdercardCOM = (int)lOrdercard[7];
            iOrdercardBaud = (int)lOrdercard[8];

            // The grid is filled before ShowDialog, which blocks until the dialog closes; callers
            // read Kurzbezeichnung after form_show returns.
            ultraGrid1_refresh();

            ShowDialog();
        }

        private void formKAGASQL_Shown(object sender, EventArgs e)
        {
            // The parent is hidden only once this dialog is actually on screen.
            if (_formParent != null) _formParent.Hide();
        }

        private void sSpaltennamen_fuellen()
        {
            // The heading in [i, 1] becomes the column alias in the SELECT, so it must be a valid
            // identifier without spaces.
            sSpaltennamen[0, 0] = "gasqlkurz"; sSpaltennamen[0, 1] = "Kurzbez";
            sSpaltennamen[1, 0] = "gasqlanrede"; sSpaltennamen[1, 1] = "Anrede";
            sSpaltennamen[2, 0] = "gasqltitel"; sSpaltennamen[2, 1] = "Titel";
            sSpaltennamen[3, 0] = "gasqlnachname"; sSpaltennamen[3, 1] = "Nachname";
            sSpaltennamen[4, 0] = "gasqlvorname"; sSpaltennamen[4, 1] = "Vorname";
            sSpaltennamen[5, 0] = "gasqlname2"; sSpaltennamen[5, 1] = "Name2";
            sSpaltennamen[7, 0] = "gasqlstr"; sSpaltennamen[7, 1] = "Adresse";
            sSpaltennamen[9, 0] = "gasqlpostfach"; sSpaltennamen[9, 1] = "Postfach";
            sSpaltennamen[10, 0] = "gasqlstaat"; sSpaltennamen[10, 1] = "Staat";
            sSpaltennamen[11, 0] = "gasqlplz"; sSpaltennamen[11, 1] = "PLZ";
            sSpaltennamen[12, 0] = "gasqlort"; sSpaltennamen[12, 1] = "Ort";
            sSpaltennamen[13, 0] = "gasqltel"; sSpaltennamen[13, 1] = "Telefon";
            sSpaltennamen[14, 0] = "gasqlfax"; sSpaltennamen[14, 1] = "Fax";
            sSpaltennamen[15, 0] = "gasqlemail"; sSpaltennamen[15, 1] = "Email";
            sSpaltennamen[16, 0] = "gasqlkundennr"; sSpaltennamen[16, 1] = "KundenNr";
            sSpaltennamen[17, 0] = "gasqluid"; sSpaltennamen[17, 1] = "UID";
            sSpaltennamen[18, 0] = "gasqlbem"; sSpaltennamen[18, 1] = "Bemerkung";
            sSpaltennamen[20, 0] = "gasqlkonto"; sSpaltennamen[20, 1] = "Konto";
            sSpaltennamen[22, 0] = "gasqltinrka"; sSpaltennamen[22, 1] = "Sammeltisch";
            sSpaltennamen[24, 0] = "gasqlkartennr"; sSpaltennamen[24, 1] = "ChipNr";
            sSpaltennamen[25, 0] = "gasqlkarteauf"; sSpaltennamen[25, 1] = "ChipAuf";
            sSpaltennamen[26, 0] = "gasqlkarteab"; sSpaltennamen[26, 1] = "ChipAb";
            sSpaltennamen[27, 0] = "gasqlpreisebene"; sSpaltennamen[27, 1] = "Preisebene";
            sSpaltennamen[28, 0] = "gasqlmwebene"; sSpaltennamen[28, 1] = "MwStEbene";
            sSpaltennamen[29, 0] = "gasqlrabbetr"; sSpaltennamen[29, 1] = "RabattBetrag";
            sSpaltennamen[30, 0] = "gasqlrabstandard"; sSpaltennamen[30, 1] = "RabattStandard";
            sSpaltennamen[31, 0] = "gasqlstammga"; sSpaltennamen[31, 1] = "Stammgast";
            sSpaltennamen[32, 0] = "gasqlgesperrt"; sSpaltennamen[32, 1] = "Gesperrt";
            sSpaltennamen[33, 0] = "gasqlakonto"; sSpaltennamen[33, 1] = "AkontoAb";
            sSpaltennamen[34, 0] = "gasqlrahmen"; sSpaltennamen[34, 1] = "AkontoRahmen";
        }

        private void ultraGrid1_refresh()
        {
            // Spalte 0 (Kurzbez) ist der Schlüssel für Details, Umbenennen und Übernehmen
            int[] iSpalten = { 0, 3, 4, 10, 11, 12, 13, 24 };
            try
            {
                sSQL = "SELECT ";
                foreach (int i in iSpalten)
                    sSQL += "RTRIM(" + sSpaltennamen[i, 0] + ") AS " + sSpaltennamen[i, 1] + ", ";
                // Each column adds ", " after itself, and Remove cuts the last two characters.
                // Example: columns 0 and 3 give "SELECT RTRIM(gasqlkurz) AS Kurzbez,
                // RTRIM(gasqlnachname) AS Nachname FROM kagasql ORDER BY gasqlkurz".
                sSQL = sSQL.Remove(sSQL.Length - 2) + " FROM kagasql ORDER BY " + sSpaltennamen[0, 0];
                cmd.CommandText = sSQL;
                // cmd is shared with the place selection, which leaves its own parameters on it;
                // this query has none.
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;

                // Without clearing, Fill would append the rows again to the existing kagasql
                // table.
                _ds.Clear();
                _da.Fill(_ds, "kagasql");
                ultraGrid1.DataSource = _ds.Tables["kagasql"];
            }
            catch (PsqlException ex)
            {
                // On an error the message is shown and the grid keeps its previous data source.
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kagasql, ex, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kagasql, ex, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Lädt die Liste neu, wenn ein Unterdialog bRefresh gesetzt hat, und aktiviert die Zeile
        /// mit der Kurzbezeichnung.
        /// </summary>
        private void Nach_Dialog(string Kurzbezeichnung)
        {
            if (!bRefresh) return;
            bRefresh = false;
            ultraGrid1_refresh();
            for (int i = 0; i < ultraGrid1.Rows.Count; i++)
            {
                // Linear search on the cell 0 text. An empty or unknown short name matches no row,
                // so nothing is activated after the reload.
                if (ultraGrid1.Rows[i].Cells[0].Value.ToString() == Kurzbezeichnung)
                {
                    ultraGrid1.Rows[i].Activate();
                    break;
                }
            }
        }

        /// <summary>
        /// Kurzbezeichnung der aktiven Zeile, leer wenn keine Zeile gewählt ist (mit Meldung).
        /// </summary>
        private string AktiveKurzbezeichnung()
        {
            // A row with a negative index is treated the same as no selection.
            if (ultraGrid1.ActiveRow == null || ultraGrid1.ActiveRow.Index < 0)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.kagasql, "Bitte eine Zeile auswählen", MessageBoxButtons.OK);
                return string.Empty;
            }
            return ultraGrid1.ActiveRow.Cells[0].Value.ToString();
        }

        private void Details_zeigen(string Kurzbezeichnung)
        {
            if (formDetails == null) formDetails = new formKAGASQLdetails(this);
            // The details are placed relative to this list, not to the caller's parent.
            help.SetWindowStateLocationSize(true, this, formDetails);
            formDetails.form_show(Kurzbezeichnung);
        }

        private void ubtnNeu_Click(object sender, EventArgs e)
        {
            Details_zeigen(string.Empty);
            // The new record's short name is known only after the details return, so it is read
            // from sNewRow instead of being passed in.
            Nach_Dialog(sNewRow);
            sNewRow = string.Empty;
        }

        private void ubtnBearbeiten_Click(object sender, EventArgs e)
        {
            string sKurz = AktiveKurzbezeichnung();
            // An empty result means no row was selected; the message has already been shown.
            if (sKurz == string.Empty) return;

            // Sperre auf kagasql; die Details geben sie beim Schließen frei
            if (!help.kalock.Try_insert_lock(sKurz, clsKalock.enumTabellen.kagasql, true)) return;

            Details_zeigen(sKurz);
            Nach_Dialog(sKurz);
        }

        private void ubtnOrte_Click(object sender, EventArgs e)
        {
            // nicht freigeben: die Maske hält pictureBoxSave, die auch die Details zeigen
            formKAGASQLorte fOrte = new formKAGASQLorte(this);
            help.SetWindowStateLocationSize(true, this, fOrte);
            fOrte.ShowDialog();
            // The place dialog has no record to return, so the list may reload but no row is
            // activated.
            Nach_Dialog(string.Empty);
        }

        private void ubtnUmbenennen_Click(object sender, EventArgs e)
        {
            string sKurz = AktiveKurzbezeichnung();
            if (sKurz == string.Empty) return;

            using (formKAGASQLkurbezumbenennen fUmbenennen = new formKAGASQLkurbezumbenennen(this, sKurz))
            {
                fUmbenennen.ShowDialog();

                // The rename dialog's own flag replaces the shared one, and both fields are read
                // before the using block disposes the dialog.
                bRefresh = fUmbenennen.bRefresh;
                Nach_Dialog(fUmbenennen.sKurzbezNeu);
            }
        }

        private void ubtnUebernehmen_Click(object sender, EventArgs e)
        {
            string sKurz = AktiveKurzbezeichnung();
            if (sKurz == string.Empty) return;

            // Set before Close, so the caller finds it once ShowDialog in form_show has returned.
            sKurzbezeichnung = sKurz;
            Close();
        }

        private void ultraGrid1_DoubleClickRow(object sender, Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs e)
        {
            // In ordering-system mode a double click takes the guest over; otherwise it opens the
            // guest for editing, including the lock.
            if (bAufrufAusBoniersystem)
                ubtnUebernehmen_Click(ubtnUebernehmen, new EventArgs());
            else
                ubtnBearbeiten_Click(ubtnBearbeiten, new EventArgs());
        }

        private void uBtnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}

/*
 * Shows one day's reservations for the tables of a room, or for hotel rooms read from the room
 * file, and creates, changes or deletes one reservation through a ReservationHandler. The
 * constructor fills the combos while bLaden is set, then calls TischeLaden, TagLaden and
 * NeueReservierung in that order, because the day list is filtered by the loaded tables.
 * Activating a grid row finds the matching ReservationData in lstTag and shows it in the fields.
 * Saving checks for overlaps through CheckReservationDataReader, whose table arrives in
 * dtUeberschneidung through the ReservationDataReceived event. The inserted and deleted events
 * reload the day.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DorraVo;
using Pervasive.Data.SqlClient;

namespace Reservierung
{
    /// <summary>
    /// Hauptmaske der Reservierung für einen Raum (bzw. die Hotelzimmer): die Reservierungen des Tages an
    /// den Tischen des Raumes, Neuanlage, Ändern und Löschen einer Reservierung über den ReservationHandler.
    /// </summary>
    public partial class frmMain : Form
    {
        private ReservationHandler resHandler;
        private clsSqlHandler sqlHandler;
        private PsqlConnection con;
        private bool bZimmer;                               // true: Hotelzimmer statt der Tische eines Raumes

        private List<ResTables> lstTische = new List<ResTables>();              // Tische des Raumes (bzw. Zimmer)
        private List<ReservationData> lstTag = new List<ReservationData>();     // Reservierungen des Tages an diesen Tischen
        private ReservationData rdAktuell = null;                               // gewählte Reservierung, null: neue
        private clsKundendaten kunde = null;                                    // Gast aus der Gästekartei
        /// <summary>
        /// Set to null before each overlap check, so a non-null value means the handler delivered
        /// rows during that check.
        /// </summary>
        private DataTable dtUeberschneidung = null;                             // Ergebnis von CheckReservationDataReader
        /// <summary>
        /// True while the constructor fills the combos and the date, so the change handlers return
        /// early instead of loading with half-set values.
        /// </summary>
        private bool bLaden = false;

        public frmMain(bool vollbild, PsqlConnection con, clsSqlHandler sqlhandler, Point p, Size s, long raumnr, bool zimmer, Form hintergrundform)
        {
            InitializeComponent();
            this.con = con;
            sqlHandler = sqlhandler;
            bZimmer = zimmer;
            Owner = hintergrundform;                        // Hintergrundschirm der Kasse

            // Full screen wins over position and size; an empty size keeps the designer's
            // placement.
            if (vollbild)
                WindowState = FormWindowState.Maximized;
            else if (!s.IsEmpty)
            {
                StartPosition = FormStartPosition.Manual;
                Location = p;
                Size = s;
            }

            // Der Handler arbeitet auf derselben Datenbank wie die Verbindung des Aufrufers
            resHandler = new ReservationHandler(con.DataSource, con.Database);
            // Both insert and delete use one handler, which stamps the update, reloads the day and
            // clears the fields.
            resHandler.ReservationInserted += new ReservationHandlerEventHandler(resHandler_ReservationGeaendert);
            resHandler.ReservationDeleted += new ReservationHandlerEventHandler(resHandler_ReservationGeaendert);
            resHandler.ReservationDataReceived += new ReservationHandlerEventHandler(resHandler_ReservationDataReceived);

            bLaden = true;
            ucmbStatus.Items.Add("A", "Aktiv");
            ucmbStatus.Items.Add("N", "Angekommen");
            ucmbStatus.Items.Add("V", "Verspätet");
            ucmbStatus.Items.Add("U", "Überfällig");
            ucmbStatus.Items.Add("E", "Erledigt");
            if (bZimmer)
            {
                Text = "Reservierung Hotelzimmer";
                lblRaum.Visible = false;
                ucmbRaum.Visible = false;
                lblTisch.Text = "Zimmer";
            }
            else
            {
                foreach (ResRooms rr in resHandler.GetExistingRooms())
                    ucmbRaum.Items.Add(rr.RoomNumber, rr.RoomNumber + " " + rr.RoomBez);
                // If no room has the number raumnr, the selection stays negative and the first
                // room is taken instead.
                ucmbRaum.Value = raumnr;
                if (ucmbRaum.SelectedIndex < 0 && ucmbRaum.Items.Count > 0) ucmbRaum.SelectedIndex = 0;
            }
            // bLaden is still true here, so udteDatum_ValueChanged does not load yet; the three
            // calls below do it once.
            udteDatum.Value = DateTime.Today;
            bLaden = false;

            TischeLaden();
            TagLaden();
            NeueReservierung();
        }

        private long Raum
        {
            // Yields 0 when no room is chosen, which is also the case for hotel rooms, because
            // that combo stays hidden and empty.
            get { return ucmbRaum.Value == null ? 0 : Convert.ToInt64(ucmbRaum.Value); }
        }

        private DateTime Datum
        {
            // Drops the time part, so all loads and saves work on midnight of the chosen day.
            get { return udteDatum.DateTime.Date; }
        }

        /// <summary>
        /// Die Tische des gewählten Raumes, bei Zimmern die belegten Hotelzimmer der Zimmerdatei.
        /// </summary>
        private void TischeLaden()
        {
            if (bZimmer)
            {
                // Only Tablenr is filled for hotel rooms, so Personen and Raucher keep the
                // defaults of a new ResTables.
                lstTische = new List<ResTables>();
                PsqlCommand cmd = new PsqlCommand("SELECT DISTINCT zizinr FROM " + sqlHandler._help.DB_NameEX_ZI + "kazisql WHERE zizinr > 0 ORDER BY zizinr", con);
                using (PsqlDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        ResTables rt = new ResTables();
                        rt.Tablenr = Convert.ToInt64(dr.GetValue(0));
                        lstTische.Add(rt);
                    }
                }
            }
            else
                lstTische = resHandler.GetExistingTables(Raum, "A", 0, "T");

            // Items are keyed by table number, so ucmbTisch.Value is the number later read when
            // saving.
            ucmbTisch.Items.Clear();
            foreach (ResTables rt in lstTische)
                ucmbTisch.Items.Add(rt.Tablenr, bZimmer ? rt.Tablenr.ToString() : rt.Tablenr + " (" + rt.Personen + " Pers.)");
        }

        /// <summary>
        /// Die Reservierungen des Tages an den Tischen des Raumes in das Raster.
        /// </summary>
        private void TagLaden()
        {
            // Both lists are cut to the tables loaded by TischeLaden: lstTag keeps the objects for
            // row activation, and the grid table shows the same reservations.
            List<long> nummern = lstTische.ConvertAll(rt => rt.Tablenr);
            lstTag = resHandler.GetExistingReservations(Datum, new List<string>()).FindAll(rd => nummern.Contains(rd.Table));

            DataTable dtRes = resHandler.GetExistingReservations(Datum, true);
            // Runs backwards so that RemoveAt does not shift rows still to be checked; with rows 0
            // to 4, removing row 3 leaves 0 to 2 in place.
            for (int i = dtRes.Rows.Count - 1; i >= 0; i--)
                if (!nummern.Contains(Convert.ToInt64(dtRes.Rows[i]["Tisch"]))) dtRes.Rows.RemoveAt(i);
            ugReservierungen.DataSource = dtRes;
            // No row is preselected, so AfterRowActivate fires only on the user's choice.
            ugReservierungen.ActiveRow = null;
        }

        private void ugReservierungen_InitializeLayout(object sender, Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs e)
        {
            if (e.Layout.Bands.Count == 0 || e.Layout.Bands[0].Columns.Count == 0) return;
            e.Layout.Bands[0].Columns["ID"].Hidden = true;
            e.Layout.Bands[0].Columns["Datum"].Hidden = true;
            e.Layout.Bands[0].Columns["Beginn"].Format = "HH:mm";
            e.Layout.Bands[0].Columns["Ende"].Format = "HH:mm";
        }

        /// <summary>
        /// Leert die Felder für eine neue Reservierung.
        /// </summary>
        private void NeueReservierung()
        {
            rdAktuell = null;
            xtbGastKurz.Text = string.Empty;
            tbName.Text = string.Empty;
            tbVorname.Text = string.Empty;
            tbTelefon.Text = string.Empty;
            // Defaults for a new entry: 2 persons, 18:00 to 20:00 on the chosen day, status Aktiv.
            xtbPersonen.Text = "2";
            ucmbTisch.SelectedIndex = -1;
            udteVon.DateTime = Datum.AddHours(18);
            udteBis.DateTime = Datum.AddHours(20);
            ucmbStatus.Value = "A";
            tbNotiz.Text = string.Empty;
            // Nothing to delete while rdAktuell is null.
            ubtnLoeschen.Enabled = false;
        }

        private void ZeigeReservierung(ReservationData rd)
        {
            rdAktuell = rd;
            xtbGastKurz.Text = rd.GuestID.Trim();
            tbName.Text = rd.Name.Trim();
            tbVorname.Text = rd.Vorname.Trim();
            tbTelefon.Text = rd.Telefon.Trim();
            xtbPersonen.Text = rd.PersonenAnzahl.ToString();
            ucmbTisch.Value = rd.Table;
            udteVon.DateTime = rd.TimeFrom;
            udteBis.DateTime = rd.TimeTo;
            ucmbStatus.Value = rd.Status.Trim();
            tbNotiz.Text = rd.Notiz.Trim();
            ubtnLoeschen.Enabled = true;
        }

        private void udteDatum_ValueChanged(object sender, EventArgs e)
        {
            if (bLaden) return;
            TagLaden();
            NeueReservierung();
        }

        private void ucmbRaum_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (bLaden) return;
            // Tables must be reloaded before the day, because TagLaden filters by lstTische.
            TischeLaden();
            TagLaden();
            NeueReservierung();
        }

        private void ugReservierungen_AfterRowActivate(object sender, EventArgs e)
        {
            if (ugReservierungen.ActiveRow == null) return;
            string id = ugReservierungen.ActiveRow.Cells["ID"].Value.ToString();
            // Compares the string form of the reservation's ID parameter with the grid's ID cell;
            // without a match the fields stay as they are.
            ReservationData rd = lstTag.Find(r => r.GetIDSqlParameter().Value.ToString() == id);
            if (rd != null) ZeigeReservierung(rd);
        }

        private void ubtnNeu_Click(object sender, EventArgs e)
        {
            NeueReservierung();
        }

        /// <summary>
        /// Holt Anrede, Titel, Name, Telefon und E-Mail des Gastes mit der Kurzbezeichnung aus der Gästekartei.
        /// </summary>
        private void ubtnGast_Click(object sender, EventArgs e)
        {
            // The result stays in kunde, so saving can copy Anrede, Titel and Email as long as the
            // short code is unchanged; an empty GaKurz means not found.
            kunde = resHandler.GetKundenDaten(xtbGastKurz.Text.Trim());
            if (kunde.GaKurz == string.Empty)
            {
                MessageBox.Show("Gast " + xtbGastKurz.Text.Trim() + " ist in der Gästekartei nicht vorhanden!", "Reservierung");
                return;
            }
            tbName.Text = kunde.GaNachname;
            tbVorname.Text = kunde.GaVorname;
            tbTelefon.Text = kunde.GaTelefon;
            // An existing note is kept and is filled from the guest card only when empty.
            if (tbNotiz.Text == string.Empty) tbNotiz.Text = kunde.GaBemerkung;
        }

        /// <summary>
        /// Speichert die Reservierung (neu oder geändert), wenn der Tisch in der Zeit frei ist.
        /// </summary>
        private void ubtnSpeichern_Click(object sender, EventArgs e)
        {
            long personen;
            // Name, table and a positive whole number of persons are required; text such as "2a"
            // or "0" is rejected.
            if (tbName.Text.Trim() == string.Empty || ucmbTisch.Value == null || !long.TryParse(xtbPersonen.Text, out personen) || personen <= 0)
            {
                MessageBox.Show("Bitte Name, Personen und " + lblTisch.Text + " angeben!", "Reservierung");
                return;
            }
            // Only the time of day of both pickers counts and is put on the chosen day, so a stay
            // from 22:00 to 01:00 gives bis before von and is rejected below.
            DateTime von = Datum + udteVon.DateTime.TimeOfDay;
            DateTime bis = Datum + udteBis.DateTime.TimeOfDay;
            if (bis <= von)
            {
                MessageBox.Show("Die Zeit bis muss nach der Zeit von liegen!", "Reservierung");
                return;
            }
            long tisch = Convert.ToInt64(ucmbTisch.Value);

            // Überschneidung mit einer anderen Reservierung des Tisches (die eigene zählt nicht)
            ReservationData rd = rdAktuell != null ? rdAktuell : new ReservationData();
            dtUeberschneidung = null;
            // dtUeberschneidung is read directly after this call, so the check finds rows only if
            // the handler raises ReservationDataReceived before returning.
            resHandler.CheckReservationDataReader(Datum, von, bis, tisch);
            if (dtUeberschneidung != null)
            {
                foreach (DataRow dr in dtUeberschneidung.Rows)
                {
                    // The edited reservation's own row is skipped; the first other row stops
                    // saving and reports its times.
                    if (dr["ID"].ToString() != rd.GetIDSqlParameter().Value.ToString())
                    {
                        MessageBox.Show(lblTisch.Text + " " + tisch + " ist von " + Convert.ToDateTime(dr["TimeFrom"]).ToShortTimeString() + " bis " +
                            Convert.ToDateTime(dr["TimeTo"]).ToShortTimeString() + " bereits reserviert!", "Reservierung");
                        return;
                    }
                }
            }

            if (kunde != null && kunde.GaKurz == xtbGastKurz.Text.Trim())
            {
                rd.Anrede = kunde.GaAnrede;
                rd.Titel = kunde.GaTitel;
                rd.Email = kunde.GaEmail;
            }
            // Art is set only for new reservations; a changed one keeps its value.
            if (rdAktuell == null) rd.Art = "R";
            rd.GuestID = xtbGastKurz.Text.Trim();
            rd.Name = tbName.Text.Trim();
            rd.Vorname = tbVorname.Text.Trim();
            rd.Telefon = tbTelefon.Text.Trim();
            rd.PersonenAnzahl = personen;
            rd.DateFrom = Datum;
            rd.DateTo = Datum;
            rd.TimeFrom = von;
            rd.TimeTo = bis;
            rd.Table = tisch;
            rd.RoomNumber = Raum;
            // The table number comes from the combo built from lstTische, so Find returns the
            // loaded entry.
            rd.Raucher = lstTische.Find(rt => rt.Tablenr == tisch).Raucher;
            rd.Status = ucmbStatus.Value == null ? "A" : ucmbStatus.Value.ToString();
            rd.Notiz = tbNotiz.Text.Trim();

            // New entries are inserted, shown ones updated; the field reset comes from the
            // handler's events.
            bool ok = rdAktuell == null ? resHandler.InsertReservation(rd) : resHandler.UpdateReservation(rd);
            if (!ok) MessageBox.Show("Die Reservierung konnte nicht gespeichert werden!", "Reservierung");
        }

        private void ubtnLoeschen_Click(object sender, EventArgs e)
        {
            if (rdAktuell == null) return;
            if (MessageBox.Show("Reservierung von " + rdAktuell.Name.Trim() + " löschen?", "Reservierung", MessageBoxButtons.YesNo) != DialogResult.Yes) return;
            if (!resHandler.DeleteReservation(rdAktuell))
                MessageBox.Show("Die Reservierung konnte nicht gelöscht werden!", "Reservierung");
        }

        private void ubtnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Nach Speichern und Löschen: Aktualisierungszeitpunkt setzen (die Tischpläne fragen ihn ab) und den Tag neu lesen.
        /// </summary>
        private void resHandler_ReservationGeaendert(ReservationEventArgs e)
        {
            resHandler.UpdateSettings();
            TagLaden();
            // rdAktuell is reset here, so the next save creates a new reservation.
            NeueReservierung();
        }

        private void resHandler_ReservationDataReceived(ReservationEventArgs e)
        {
            // Delivers the overlapping reservations for ubtnSpeichern_Click, which reads them
            // after CheckReservationDataReader.
            dtUeberschneidung = e.DtRes;
        }

        private void frmMain_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Only the handler's database objects are closed here; the connection passed into the
            // constructor is left to the caller.
            resHandler.CloseDatabaseObjects();
        }
    }
}

/*
 * Manages the rooms of the table plan form and what is shown in them. It loads the reservations
 * for the chosen date onto the table buttons and detects changes to the plan, either through a
 * change GUID or through the list of rooms this workstation may use; on a change it rebuilds the
 * rooms and reselects the one that was shown. Room buttons and the Zimmer/Gäste/Belegte-Tische
 * buttons all route through btnRaum_Click, which sets RaumAktuell, recolors every button and
 * carries out a pending edit or delete from the room menu. Rooms are created either as new
 * database rows or in memory while the plan is rebuilt, and are added to one of four lists by
 * kind. These lists, RaumAktuell, RaumMenuStatus and the shared command cmd, with its reader _dr
 * and text sSQL, are the state every method here reads and changes.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using kalog;
using kalock;
using kahelp;
using Ordercard;
using Pervasive.Data.SqlClient;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;

namespace Tischplan
{
    public partial class formTischplan : Form
    {
        #region RefreshReservierungen()

        /// <summary>
        /// Works in two passes. First it empties the reservation lists of all tables in ordinary
        /// rooms, refreshing only those that had entries. Then, if table reservation is switched
        /// on, it reads the rows for the date in dtPickerRes in start-time order and attaches each
        /// row to a matching table. The clearing runs even when bTischreservierung is false, so
        /// switching the feature off removes reservations already on screen.
        /// </summary>
        void RefreshReservierungen()                //·Reservierungen auffrischen
        {
            // zuerst alle Reservierungen löschen
            for (int i = 0; i < ListTische.Count; i++)
            {
                // Tables whose room is of another kind (Zimmer, Gäste, Belegte Tische) are never
                // cleared here and never receive reservations below.
                if (ListTische[i].Raum.Raumart == Tischplan.clsRaum.RaumArt.Raum)
                {
                    if (ListTische[i].Reservierungen.Count > 0)
                    {
                        ListTische[i].Reservierungen.Clear();
                        // Refresh only when something was removed, so tables without reservations
                        // are not repainted.
                        ListTische[i].Refresh();
                    }
                }
            }


            // dann die Reservierung eintragen
            if (bTischreservierung == false) return;

            try
            {
                // Reservierungen lesen
                sSQL = "SELECT id, tablenr, RTRIM(status), RTRIM(statusbez), timefrom, timeto, RTRIM(anrede), RTRIM(titel), RTRIM(vorname), RTRIM(name), "
                     + "personen, kinder, klkinder, notiz, notizs, hotelgast, hotelganr "
                     + "FROM karessql WHERE datefrom = ? ORDER BY timefrom";
                // cmd is shared by the whole form, so parameters from an earlier statement must be
                // cleared; the single positional ? is then bound to the selected date.
                cmd.Parameters.Clear();
                cmd.Parameters.Add("datefrom", PsqlDbType.Timestamp).Value = dtPickerRes.Value;    // Datum gewählt
                cmd.CommandText = sSQL;
                // The reader is held in the field _dr so that the finally block can still reach it
                // after an exception.
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    // jetzt passende Tische suchen
                    foreach (clsTischButton tisch in ListTische)
                    {
                        // Column 1 (tablenr) is read as Int64 and compared with TischNr. The break
                        // after the assignments gives each row to at most the first matching table
                        // in ListTische order. A row whose table number matches no table is
                        // silently skipped.
                        if (tisch.Raum.Raumart == Tischplan.clsRaum.RaumArt.Raum && tisch.TischNr == _dr.GetInt64(1))
                        {
                            // Reservierung eintragen
                            tisch.Reservierungen.Add(new clsReservierung(_dr.GetString(0)));
                            // Column 15 decides the hotel-guest case; only then is column 16
                            // passed to help.ReservierungHotelgaesteInfo to read the guest
                            // details.
                            if (_dr.GetBoolean(15)) // hotelgast
                            {
                                tisch.Reservierungen[tisch.Reservierungen.Count - 1].Hotelgast = true;
                                // Hotelgaste extra lesen, wenn die zugehörigen Reservierungen hotelgast = true haben
                                tisch.Reservierungen[tisch.Reservierungen.Count - 1].HotelGaesteInfo =
                                    help.ReservierungHotelgaesteInfo(_dr.GetString(16));
                            }

                            // Column 2 is trimmed by RTRIM in the SQL, so padded codes still
                            // match. A and H both map to Offen, N to Angekommen, V to Verspaetet,
                            // U to Ueberfaellig and E to Erledigt. Any other code leaves Status as
                            // the clsReservierung constructor set it.
                            switch (_dr.GetString(2))
                            {
                                case "A":
                                case "H":
                                    tisch.Reservierungen[tisch.Reservierungen.Count - 1].Status = clsReservierung.enumStatus.Offen;
                                    break;
                                case "N":
                                    tisch.Reservierungen[tisch.Reservierungen.Count - 1].Status = clsReservierung.enumStatus.Angekommen;
                                    break;
                                case "V":
                                    tisch.Reservierungen[tisch.Reservierungen.Count - 1].Status = clsReservierung.enumStatus.Verspaetet;
                                    break;
                                case "U":
                                    tisch.Reservierungen[tisch.Reservierungen.Count - 1].Status = clsReservierung.enumStatus.Ueberfaellig;
                                    break;
                                case "E":
                                    tisch.Reservierungen[tisch.Reservierungen.Count - 1].Status = clsReservierung.enumStatus.Erledigt;
                                    break;
                            }

                            tisch.Reservierungen[tisch.Reservierungen.Count - 1].StatusBezeichnung = _dr.GetString(3);
                            tisch.Reservierungen[tisch.Reservierungen.Count - 1].ZeitVon = _dr.GetDateTime(4);
                            tisch.Reservierungen[tisch.Reservierungen.Count - 1].ZeitBis = _dr.GetDateTime(5);

                            // Relies on the Hotelgast flag set a few lines above; for hotel guests
                            // column 6 is ignored.
                            if (tisch.Reservierungen[tisch.Reservierungen.Count - 1].Hotelgast) // Anrede bei Hotelgästen leer
                                tisch.Reservierungen[tisch.Reservierungen.Count - 1].Anrede = string.Empty;
                            else
                                tisch.Reservierungen[tisch.Reservierungen.Count - 1].Anrede = _dr.GetString(6);

                            tisch.Reservierungen[tisch.Reservierungen.Count - 1].Titel = _dr.GetString(7);
                            tisch.Reservierungen[tisch.Reservierungen.Count - 1].Vorname = _dr.GetString(8);
                            tisch.Reservierungen[tisch.Reservierungen.Count - 1].Nachname = _dr.GetString(9);
                            // Columns 10 to 12 are read with GetInt32, so the columns must hold
                            // integer values for these casts to succeed.
                            tisch.Reservierungen[tisch.Reservierungen.Count - 1].Personen = _dr.GetInt32(10);
                            tisch.Reservierungen[tisch.Reservierungen.Count - 1].Kinder = _dr.GetInt32(11);
                            tisch.Reservierungen[tisch.Reservierungen.Count - 1].Kleinkinder = _dr.GetInt32(12);
                            tisch.Reservierungen[tisch.Reservierungen.Count - 1].Bemerkung = _dr.GetString(13);
                            tisch.Reservierungen[tisch.Reservierungen.Count - 1].BemerkungIntern = _dr.GetString(14);

                            // Repaint once per reservation, after all of its fields are filled.
                            tisch.Refresh();
                            break;
                        }
                    }
                }
                // The reader is closed here on success; after an exception the message is shown
                // and the reader is closed afterwards.
                _dr.Close();
            }
            catch (PsqlException oError)
            {
                // An error mid-loop leaves the tables that were already filled as they are; the
                // reservations after the failing row are missing.
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, oError.Message + " \n" + oError.StackTrace, MessageBoxButtons.OK);
            }
            catch (Exception oError)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, oError.Message + " \n" + oError.StackTrace, MessageBoxButtons.OK);
            }
            finally
            {
                // Covers the exception path, where the Close inside the try was not reached.
                if (_dr != null && !_dr.IsClosed) _dr.Close();
            }
        }

        #endregion

        #region TischplanAenderungPruefen()

        /// <summary>
        /// Decides whether the room lists must be rebuilt. A rebuild happens when ForceRefresh is
        /// set, when help.TischplanAenderungGUID differs from the stored sIxvazaAendGUID, or when
        /// the allowed-rooms list for this workstation has changed. On the first call the list is
        /// only stored, never compared. With AktuellenRaumWiederAktivieren set, the room kind that
        /// was shown is selected again after the rebuild.
        /// </summary>
        private void TischplanAenderungPruefen(bool ForceRefresh, bool AktuellenRaumWiederAktivieren)   //·Änderungen prüfen
        {
            // TischplanAenderungGUID prüfen
            // ForceRefresh = true ==> Tischplan-Aktualisierung wird ohne Prüfung durchgeführt

            bool bRefreshAendPruefen = false;
            string sNewIxvazaAendGUID;

            // globale Funktionen
            if (bErsterAufruf)
            {
                // sMyWSNR must hold a number; int.Parse throws on anything else.
                iListErlaubteRaeume = help.TischplanErlaubteRaeume(int.Parse(sMyWSNR));
            }
            else
            {
                // Änderungen prüfen
                List<int> li = help.TischplanErlaubteRaeume(int.Parse(sMyWSNR));
                // The comparison is by position, so the same rooms in a different order also count
                // as a change. Example: stored [1,2,3] and new [1,3,2] differ at index 1.
                if (li.Count != iListErlaubteRaeume.Count)
                {
                    bRefreshAendPruefen = true;
                }
                else
                {
                    for (int i = 0; i < iListErlaubteRaeume.Count; i++)
                    {
                        if (iListErlaubteRaeume[i] != li[i])
                        {
                            bRefreshAendPruefen = true;
                            break;
                        }
                    }
                }
                if (bRefreshAendPruefen)
                {
                    // The existing list object is refilled rather than replaced, so any other
                    // reference to iListErlaubteRaeume sees the new contents.
                    iListErlaubteRaeume.Clear();
                    foreach (int i in li)
                        iListErlaubteRaeume.Add(i);
                }
            }

            // Read once, so the value compared below is the same one stored after the rebuild.
            sNewIxvazaAendGUID = help.TischplanAenderungGUID;

            if (ForceRefresh || sIxvazaAendGUID != sNewIxvazaAendGUID || bRefreshAendPruefen)
            {
                // merken (wird evtl. in RefreshRaeume() überschrieben)
                clsRaum.RaumArt artRaumAktuell = RaumAktuell.Raumart;
                // Only the kind and the number are kept, not the object; the number is used below
                // as a 1-based index into the rebuilt ListRaeume.
                int istRaumAktuell = RaumAktuell.RaumNr;

                // Räume,Zimmer,Gäste,BelTische Button holen
                RefreshRaeume();

                // Stored only after RefreshRaeume has returned, so an exception during the rebuild
                // leaves the old GUID and the next check rebuilds again.
                sIxvazaAendGUID = sNewIxvazaAendGUID;

                // aktuell angezeigten Raum (wenn vorhanden) wieder aktiv schalten
                if (AktuellenRaumWiederAktivieren)
                {
                    // If the former room number no longer exists, the first room is selected
                    // instead, and with no rooms at all the first Belegte-Tische entry. Example:
                    // room 5 was shown and only 4 rooms remain, so 4 >= 5 fails and ListRaeume[0]
                    // is selected.
                    if (artRaumAktuell == Tischplan.clsRaum.RaumArt.Raum)
                    {
                        // Re-Select Raum (Raumnummer eine kleiner weil Array, z.B. Nr 4 = Listenindex 3
                        if (ListRaeume.Count >= istRaumAktuell)
                            btnRaum_Click(ListRaeume[istRaumAktuell - 1].RaumButton, new EventArgs());
                        else
                        {
                            if (ListRaeume.Count > 0)
                                btnRaum_Click(ListRaeume[0].RaumButton, new EventArgs());
                            else
                                btnRaum_Click(ListBelTischeRaeume[0].RaumButton, new EventArgs());
                        }
                    }
                    // For Zimmer, and likewise for Gäste, always the first entry of the list is
                    // selected, not the page that was shown before; with an empty list the first
                    // Belegte-Tische entry is used.
                    if (artRaumAktuell == Tischplan.clsRaum.RaumArt.Zimmer)
                    {
                        if (ListZimmerRaeume.Count > 0)
                            btnRaum_Click(ListZimmerRaeume[0].RaumButton, new EventArgs()); // Re-Select Zimmer
                        else
                            btnRaum_Click(ListBelTischeRaeume[0].RaumButton, new EventArgs());
                    }

                    if (artRaumAktuell == Tischplan.clsRaum.RaumArt.Gaeste)
                    {
                        if (ListGaesteRaeume.Count > 0)
                            btnRaum_Click(ListGaesteRaeume[0].RaumButton, new EventArgs()); // Re-Select Gäste
                        else
                            btnRaum_Click(ListBelTischeRaeume[0].RaumButton, new EventArgs());
                    }

                    // Belegte Tische always reselects its first entry.
                    if (artRaumAktuell == Tischplan.clsRaum.RaumArt.BelegteTische)
                    {
                        btnRaum_Click(ListBelTischeRaeume[0].RaumButton, new EventArgs()); // Re-Select Belegte Tische
                    }
                }
            }
        }

        #endregion

        #region btnRaum_Click()

        /// <summary>
        /// Shared click handler for room buttons and clsZimmerGastButton buttons; other methods in
        /// this file also call it directly to select a room by code. The sender must be one of
        /// these two types, because the else branch casts to clsZimmerGastButton. It sets
        /// RaumAktuell from the sender's Raum, recolors all four room lists, brings the room's
        /// panel to the front, shows the paging panel when needed and applies move mode. Finally it
        /// carries out the current RaumMenuStatus: edit, delete, or only a hierarchy fix while
        /// graphics are being edited.
        /// </summary>
        private void btnRaum_Click(object sender, EventArgs e)          //·wählt einen angezeigten Raum aus
        {
            // hier wird zuerst ein neuer Raum gewählt ( Raum- Zimmer- Gäste- Belegte Tische- ) Button anlegen ist in RaumAnlegen()

            dtInput = DateTime.Now;

            // alle Buttons und Panels unteschiedlich einfärben
            if (RaumAktuell != null)
                RaumAktuell.ChangeRaumButtonColors(false, (sender is clsZimmerGastButton ? true : false));

            // An Button den Raum holen (da Raum und Button eindeutig sind)
            if (sender is clsRaumButton)
                RaumAktuell = ((clsRaumButton)sender).Raum;
            else
                RaumAktuell = ((clsZimmerGastButton)sender).Raum;

            // The second argument is true only when the click came through a clsZimmerGastButton,
            // so the two button kinds are colored differently.
            RaumAktuell.ChangeRaumButtonColors(true, (sender is clsZimmerGastButton ? true : false));

            // Every other ordinary room is switched to its inactive colors.
            for (int i = 0; i < ListRaeume.Count; i++)
            {
                if (ListRaeume[i] != RaumAktuell)
                    ListRaeume[i].ChangeRaumButtonColors(false, false);
            }

            // The empty statement is the intended no-op branch: it keeps index 0 from being reset
            // when that entry was just activated through its clsZimmerGastButton.
            for (int i = 0; i < ListZimmerRaeume.Count; i++)
            {
                // clsZimmerGastButton der ausgewählte Raum wurde schon auf true gesetzt (von sechs Zeilen oben)
                if (i == 0 && sender is clsZimmerGastButton && RaumAktuell.Raumart == clsRaum.RaumArt.Zimmer)
                    ;
                else if (ListZimmerRaeume[i] != RaumAktuell)
                    ListZimmerRaeume[i].ChangeRaumButtonColors(false, false);
            }

            for (int i = 0; i < ListGaesteRaeume.Count; i++)
            {
                // clsZimmerGastButton der ausgewählte Raum wurde schon auf true gesetzt (von sechs Zeilen oben)
                if (i == 0 && sender is clsZimmerGastButton && RaumAktuell.Raumart == clsRaum.RaumArt.Gaeste)
                    ;
                else if (ListGaesteRaeume[i] != RaumAktuell)
                    ListGaesteRaeume[i].ChangeRaumButtonColors(false, false);
            }

            for (int i = 0; i < ListBelTischeRaeume.Count; i++)
            {
                // clsZimmerGastButton der ausgewählte Raum wurde schon auf true gesetzt (von sechs Zeilen oben)
                if (i == 0 && sender is clsZimmerGastButton && RaumAktuell.Raumart == clsRaum.RaumArt.BelegteTische)
                    ;
                else if (ListBelTischeRaeume[i] != RaumAktuell)
                    ListBelTischeRaeume[i].ChangeRaumButtonColors(false, false);
            }

            // entsprechendes Panel in den Vordergrund holen
            RaumAktuell.TischPanel.Parent = this;
            // Parent is set to the form first, so the panel is on the form before it is brought to
            // the front.
            RaumAktuell.TischPanel.BringToFront();

            // Controls tblZiGaBelTi in den Vordergrund wenn mehr angezeigt werden müssen als maximal pro Seite (bei Zimmern nur am Hauptbutton)
            if ((RaumAktuell.IstZimmerGastBelTischeHauptbutton &&
                 RaumAktuell.Raumart == Tischplan.clsRaum.RaumArt.Zimmer && ListZimmer.Count > iMaxTischeProSeite) ||
                (RaumAktuell.Raumart == Tischplan.clsRaum.RaumArt.Gaeste && ListGaesteAnzeigen.Count > iMaxTischeProSeite) ||
                (RaumAktuell.Raumart == Tischplan.clsRaum.RaumArt.BelegteTische && iCountBelTische > iMaxTischeProSeite))
            {
                // Controls nur für den aktuellen Raum anzeigen
                foreach (Control oControl in this.panelZiGaBelTi.Controls)
                {
                    // Only clsZimmerGastButton controls are shown or hidden, and only those of the
                    // current room kind stay visible; other controls in panelZiGaBelTi keep their
                    // visibility. This branch runs only when the count exceeds iMaxTischeProSeite,
                    // and for Zimmer only on the main button.
                    if (oControl is clsZimmerGastButton)
                        oControl.Visible = ((clsZimmerGastButton)oControl).Raum.Raumart == RaumAktuell.Raumart;
                }
                panelZiGaBelTi.BringToFront();
            }

            // evtl Button Verschieben sichtbar machen
            btnVerschieben.Visible = (RaumAktuell.Raumart == Tischplan.clsRaum.RaumArt.Raum && bBedTischVerschieben);

            // In move mode the grid is shown only for ordinary rooms. For the other three kinds
            // the Verschieben handler is called as well.
            if (bVerschieben)
            {
                // Verschieben-Raster aus- einblenden
                VerschiebenRasterShowHide(RaumAktuell.Raumart == clsRaum.RaumArt.Raum);

                // Verschieben anschalten wenn im Raum auf Gästezimmer-Hauptbutton, etc. gedrückt wird
                if (RaumAktuell.Raumart == clsRaum.RaumArt.Zimmer ||
                    RaumAktuell.Raumart == clsRaum.RaumArt.Gaeste ||
                    RaumAktuell.Raumart == clsRaum.RaumArt.BelegteTische)
                    btnVerschieben_Click(this.btnVerschieben, new EventArgs());
            }

            // bei Raumwechsel Buttons wieder schwarz
            ButtonBorderColorAktiv(false, this.btnTischZusammen.Parent, this.btnTischZusammen);

            // Kein and the two menu states decide what the click does beyond selecting the room.
            switch (RaumMenuStatus)
            {
                case enumRaumMenuStatus.Kein:
                    if (GrafikMenuStatus == enumGrafikMenuStatus.GrafikBearbeiten)
                        OverlappingControlsHierarchy();
                    break;
                case enumRaumMenuStatus.RaumBearbeiten:
                    // Edit applies only to ordinary rooms; returning here also skips the focus
                    // reset at the end of the method.
                    if (RaumAktuell.Raumart != clsRaum.RaumArt.Raum)
                        return;
                    uGroupBoxRaumBearb_Show();

                    break;
                case enumRaumMenuStatus.RaumLoeschen:
                    if (RaumAktuell.Raumart != clsRaum.RaumArt.Raum)
                        return;

                    // Stops without any change when the user answers No.
                    DialogResult result = help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, "Raum wirklich löschen?", MessageBoxButtons.YesNo);
                    if (result == DialogResult.No)
                        return;

                    // Kept outside the try so both catch blocks can roll it back; it is null again
                    // after a successful commit.
                    PsqlTransaction t = null;
                    try
                    {
                        cmd.Parameters.Clear();

                        t = cmd.Connection.BeginTransaction();

                        // First removes the room row and every row tied to its number in
                        // katpsqltipl, katpsqllabel and katpsqlbitm.
                        sSQL = "DELETE katpsqlraum WHERE raumnummer = " + RaumAktuell.RaumNr;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        sSQL = "DELETE katpsqltipl WHERE raum = " + RaumAktuell.RaumNr;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        sSQL = "DELETE katpsqllabel WHERE raum = " + RaumAktuell.RaumNr;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        sSQL = "DELETE katpsqlbitm WHERE raum = " + RaumAktuell.RaumNr;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        // Then closes the gap in the numbering of all four tables. Example:
                        // deleting room 3 of 5 turns rooms 4 and 5 into 3 and 4. This keeps room
                        // numbers usable as RaumNr - 1 list indexes in TischplanAenderungPruefen.
                        sSQL = "UPDATE katpsqlraum SET raumnummer = raumnummer - 1 WHERE raumnummer > " + RaumAktuell.RaumNr;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        sSQL = "UPDATE katpsqltipl SET raum = raum - 1 WHERE raum > " + RaumAktuell.RaumNr;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        sSQL = "UPDATE katpsqllabel SET raum = raum - 1 WHERE raum > " + RaumAktuell.RaumNr;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();
                        sSQL = "UPDATE katpsqlbitm SET raum = raum - 1 WHERE raum > " + RaumAktuell.RaumNr;
                        cmd.CommandText = sSQL;
                        cmd.ExecuteNonQuery();

                        // t is set to null after the commit, so an exception in the refreshes
                        // below does not try to roll back a committed transaction.
                        t.Commit();
                        t.Dispose();
                        t = null;

                        // All four room lists are rebuilt from the database, because numbers and
                        // lists have changed.
                        RefreshRaeume();

                        RefreshZimmer();
                        RefreshGaeste();
                        RefreshBelegteTische();

                        // The status is set to Kein for the nested call, so selecting the first
                        // room does not start another delete; it is then restored so the user can
                        // go on deleting.
                        RaumMenuStatus = enumRaumMenuStatus.Kein;
                        btnRaum_Click(ListRaeume.Count > 0 ? ListRaeume[0].RaumButton : ListBelTischeRaeume[0].RaumButton, new EventArgs());
                        RaumMenuStatus = enumRaumMenuStatus.RaumLoeschen;
                    }
                    catch (PsqlException oError)
                    {
                        // On any failure the work is rolled back and the method returns, skipping
                        // the focus reset.
                        if (t != null) { t.Rollback(); t.Dispose(); }
                        help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, oError.Message + " \n" + oError.StackTrace, MessageBoxButtons.OK);
                        return;
                    }
                    catch (Exception oError)
                    {
                        if (t != null) { t.Rollback(); t.Dispose(); }
                        help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, oError.Message + " \n" + oError.StackTrace, MessageBoxButtons.OK);
                        return;
                    }

                    break;
            }

            // Focus zurück auf Tischnummer - markiert wegen Gäste-Suche
            xtbTischNr.Focus();
            // Selecting the whole text lets the next input replace the table number.
            xtbTischNr.SelectAll();
        }

        #endregion

        #region ** Räume anordnen **

        /// <summary>
        /// Places the ordinary-room buttons in two columns. The button height shrinks with the room
        /// count: up to 6 rooms gives 60, up to 8 gives 54, up to 10 gives 43 and more gives 35,
        /// each times dblHeightFaktor. i2 counts only rooms of kind Raum, so other entries leave no
        /// gap in the grid.
        /// </summary>
        private void Raeume_anordnen()                  //·zeigt die Räume an
        {
            int iButtonHeight = 0;

            if (ListRaeume.Count <= 6)
                iButtonHeight = (int)(60 * dblHeightFaktor);
            else if (ListRaeume.Count <= 8)
                iButtonHeight = (int)(54 * dblHeightFaktor);
            else if (ListRaeume.Count <= 10)
                iButtonHeight = (int)(43 * dblHeightFaktor);
            else
                iButtonHeight = (int)(35 * dblHeightFaktor);

            // Raeume anordnen - jeweils untereinander zwei Spalten
            int i2 = 0;
            for (int i = 0; i < this.ListRaeume.Count; i++)
            {
                // The name is set from the list index, replacing the RaumNr-based name given in
                // RaumAnlegen.
                this.ListRaeume[i].RaumButton.Name = "btnRaum" + i;

                if (ListRaeume[i].Raumart == Tischplan.clsRaum.RaumArt.Raum)
                {
                    this.ListRaeume[i].RaumButton.Width = (int)(88 * dblWidthFaktor);
                    this.ListRaeume[i].RaumButton.Height = iButtonHeight;
                    // The row is floor((i2 + 0.9) / 2), so i2 0 and 1 share row 0 and i2 2 and 3
                    // share row 1. With both factors at 1 and 5 rooms the height is 60, so i2 = 3
                    // gives Top = 3 + 63 * 1 = 66. Vertical spacing is scaled with dblWidthFaktor.
                    this.ListRaeume[i].RaumButton.Top = (int)(3 * dblWidthFaktor) + (this.ListRaeume[i].RaumButton.Height + (int)(3 * dblWidthFaktor)) * (int)Math.Floor((i2 + 0.9) / 2);
                    // Even i2 goes to x = 5 and odd i2 to x = 96, both scaled. With width 88 the
                    // left column ends at 93, before the right column starts.
                    this.ListRaeume[i].RaumButton.Left = (int)((i2 % 2 == 0 ? 5 : 96) * dblWidthFaktor);

                    ++i2;
                }
            }
        }

        #endregion

        #region btnRaumMenu_Click()

        /// <summary>
        /// Opens the room menu. A table join that is still shown in orange is undone first by
        /// calling its handler. Nothing more happens unless help.kalock.Try_insert_lock succeeds.
        /// Changes are then checked without forcing a rebuild, the shown room is reselected, and
        /// the menu is displayed.
        /// </summary>
        private void btnRaumMenu_Click(object sender, EventArgs e)      //·Menü Raum bearbeiten, löschen oder beenden
        {
            dtInput = DateTime.Now;

            // evtl. bestehende Tischzuordnung löschen, da simuliert wurde
            if (btnTischZusammen.BackColor == Color.Orange)
                btnTischZusammen_Click(this.btnTischZusammen, new EventArgs());

            if (!help.kalock.Try_insert_lock(string.Empty, kalock.clsKalock.enumTabellen.Tischplan, true)) return;

            TischplanAenderungPruefen(false, true); // Änderungen prüfen

            uGroupBoxRaum_Show();
        }

        #endregion

        #region uGroupBoxRaum_Show()

        /// <summary>
        /// Builds the menu group box once, on the first call, and only shows it on later calls. The
        /// box spans from the top of xtbTischNr to the bottom of btnOK. Three buttons of height 48
        /// are stacked at y = 6, 60 and 114 (6 px gaps), and Beenden sits 54 px above the bottom
        /// edge. Each call blocks panelBottom, resets the button borders and disables the table
        /// panels of the ordinary rooms.
        /// </summary>
        private void uGroupBoxRaum_Show()
        {
            // neu erstellen
            if (this.uGroupBoxRaum == null)
            {
                Font fontButton = new Font("Microsoft Sans Serif", 10.0F);

                this.uGroupBoxRaum = new UltraGroupBox();
                this.uGroupBoxRaum.Name = "uGroupBoxRaum";
                this.uGroupBoxRaum.Size = new Size(this.panelRight.Width, this.btnOK.Location.Y + this.btnOK.Height - this.xtbTischNr.Location.Y);
                this.uGroupBoxRaum.Location = new Point(0, this.xtbTischNr.Location.Y);
                this.uGroupBoxRaum.ViewStyle = GroupBoxViewStyle.Office2003;

                this.btnRaumAnlegen = new System.Windows.Forms.Button();
                this.btnRaumAnlegen.Name = "btnRaumAnlegen";
                this.btnRaumAnlegen.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
                this.btnRaumAnlegen.BackColor = System.Drawing.Color.SteelBlue;
                this.btnRaumAnlegen.ForeColor = System.Drawing.Color.White;
                this.btnRaumAnlegen.Size = new System.Drawing.Size(this.panelRight.Width - 12, 48);
                this.btnRaumAnlegen.Location = new System.Drawing.Point(6, 6);
                this.btnRaumAnlegen.Text = "Raum anlegen";
                this.btnRaumAnlegen.Font = fontButton;
                this.btnRaumAnlegen.Click += new EventHandler(btnRaumAnlegen_Click);
                uGroupBoxRaum.Controls.Add(this.btnRaumAnlegen);

                this.btnRaumBearbeiten = new System.Windows.Forms.Button();
                btnRaumBearbeiten.FlatAppearance.BorderSize = 1;
                this.btnRaumBearbeiten.Name = "btnRaumBearbeiten";
                this.btnRaumBearbeiten.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
                this.btnRaumBearbeiten.BackColor = System.Drawing.Color.SteelBlue;
                this.btnRaumBearbeiten.ForeColor = System.Drawing.Color.White;
                this.btnRaumBearbeiten.Size = new System.Drawing.Size(this.panelRight.Width - 12, 48);
                this.btnRaumBearbeiten.Location = new System.Drawing.Point(6, 60);
                this.btnRaumBearbeiten.Text = "Raum bearbeiten";
                this.btnRaumBearbeiten.Font = fontButton;
                this.btnRaumBearbeiten.Click += new EventHandler(btnRaumBearbeiten_Click);
                uGroupBoxRaum.Controls.Add(this.btnRaumBearbeiten);

                this.btnRaumLoeschen = new System.Windows.Forms.Button();
                btnRaumLoeschen.FlatAppearance.BorderSize = 1;
                this.btnRaumLoeschen.Name = "btnRaumLoeschen";
                this.btnRaumLoeschen.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
                this.btnRaumLoeschen.BackColor = System.Drawing.Color.SteelBlue;
                this.btnRaumLoeschen.ForeColor = System.Drawing.Color.White;
                this.btnRaumLoeschen.Size = new System.Drawing.Size(this.panelRight.Width - 12, 48);
                this.btnRaumLoeschen.Location = new System.Drawing.Point(6, 114);
                this.btnRaumLoeschen.Text = "Raum löschen";
                this.btnRaumLoeschen.Font = fontButton;
                this.btnRaumLoeschen.Click += new EventHandler(btnRaumLoeschen_Click);
                uGroupBoxRaum.Controls.Add(this.btnRaumLoeschen);

                this.btnRaumBeenden = new System.Windows.Forms.Button();
                this.btnRaumBeenden.Name = "btnRaumBeenden";
                this.btnRaumBeenden.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
                this.btnRaumBeenden.BackColor = System.Drawing.Color.SteelBlue;
                this.btnRaumBeenden.ForeColor = System.Drawing.Color.White;
                this.btnRaumBeenden.Size = new System.Drawing.Size(this.panelRight.Width - 12, 48);
                // Depends on the group box Size assigned above, so this line must come after that
                // assignment.
                this.btnRaumBeenden.Location = new System.Drawing.Point(6, this.uGroupBoxRaum.Height - 54);
                this.btnRaumBeenden.Text = "Beenden";
                this.btnRaumBeenden.Font = fontButton;
                this.btnRaumBeenden.Click += new EventHandler(btnRaumBeenden_Click);
                uGroupBoxRaum.Controls.Add(this.btnRaumBeenden);

                panelRight.Controls.Add(this.uGroupBoxRaum);
            }

            // MenüButtons blockieren
            panelBottom.Enabled = false;

            // jetzt ist uGroupBoxRaum sicher verfügbar
            uGroupBoxRaum.Visible = true;
            // Buttons are then reset to black borders, which undoes any highlight set earlier
            // through ButtonBorderColorAktiv.
            uGroupBoxRaum.BringToFront();

            // Buttons in der GroupBox auf BorderColor Schwarz
            foreach (Control c in uGroupBoxRaum.Controls)
                if (c is Button) ((Button)c).FlatAppearance.BorderColor = Color.FromArgb(0, 0, 0);

            // TischPanel unbedienbar machen
            foreach (clsRaum raum in ListRaeume)
            {
                // Only the panels in ListRaeume are disabled; the Zimmer, Gäste and Belegte-Tische
                // panels stay enabled.
                raum.TischPanel.Enabled = false;
            }
        }

        #endregion

        #region btnRaumAnlegen_Click()

        /// <summary>
        /// Refuses once ListRaeume.Count equals iRaeumeMax. Otherwise it highlights the clicked
        /// button, creates a room in the database and selects the last list entry. RaumMenuStatus
        /// is set to Kein first, so that selection does not run the edit or delete branch. If
        /// RaumAnlegen returns early after showing an error, the last entry is the previously last
        /// room.
        /// </summary>
        private void btnRaumAnlegen_Click(object sender, EventArgs e)   //·Raum anlegen
        {
            dtInput = DateTime.Now;

            if (ListRaeume.Count == iRaeumeMax)
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, "Max. " + iRaeumeMax + " Räume möglich", MessageBoxButtons.OK);
            else
            {
                ButtonBorderColorAktiv(true, ((Button)sender).Parent, (Button)sender);

                RaumMenuStatus = enumRaumMenuStatus.Kein;
                RaumAnlegen(0, false);
                btnRaum_Click(ListRaeume[ListRaeume.Count - 1].RaumButton, new EventArgs());
            }
        }

        #endregion

        #region RaumAnlegen()

        /// <summary>
        /// Raum anlegen 
        /// </summary>
        /// <param name="Modus"></param>
        /// 
        /// 0; Standard-Modus: legt einen neuen Raum an (Datenbank wird auch aktualisiert)
        /// 1; Raum (bei Neuaufbau)
        /// 2; Zimmer, 3; Gäste, 4; Belegte Tische (bei Neuaufbau)
        private void RaumAnlegen(uint Modus, bool IstZiGaBelTiHauptbutton)
        {
            // Modus is unsigned, so values above 4 are the only invalid input; they are ignored
            // without a message.
            if (Modus > 4)
                return;

            #region *** Neuen Raum anlegen
            try
            {
                clsRaum oRaum = null;
                switch (Modus)
                {
                    // Standard
                    case 0:
                        try
                        {
                            // The inline comments mark entry 0 of the help result as the room
                            // index and entry 1 as the room number. The new row gets an empty
                            // name, LightGray and Black as ARGB integers, the font family name of
                            // fontLabel, size 14 and raucher 0.
                            List<int> iNumsID = help.TischplanNeueRaumIDundNummer();
                            Font fontLabel = new Font("Microsoft Sans Serif", 12F);
                            // Raum einfügen
                            sSQL = "INSERT INTO katpsqlraum (raumindex, raumnummer, raumbezeichnung, raumfarbe, "
                                 + "schriftfarbe, raumschriftart, schriftgroesse, raucher) VALUES ("
                                 + iNumsID[0] + ", "                      // Raumindex
                                 + iNumsID[1] + ", '"                     // Raumnummer
                                 + "', "                                  // Raumbezeichnung
                                 + Color.LightGray.ToArgb()   // Raumfarbe
                                 + ", "
                                 + Color.Black.ToArgb()   // schriftfarbe
                                 + ", '"
                                 + fontLabel.OriginalFontName  // raumschriftart
                                 + "', "
                                 + 14                             // schriftgroesse
                                 + ", "
                                 + 0                              // raucher
                                 + ")";
                            cmd.Parameters.Clear();
                            cmd.CommandText = sSQL;
                            cmd.ExecuteNonQuery();
                            // The object is created only after the INSERT succeeded. A database
                            // error returns above, before anything is added to the lists.
                            oRaum = new clsRaum(iNumsID[0], iNumsID[1], clsRaum.RaumArt.Raum, false,
                                this, sizePanelLeft, panelZiGaBelTi, panelRight, Color.LightGray, Color.Black);
                            oRaum.RaumButton.Font = fontLabel;
                        }
                        catch (PsqlException oError)
                        {
                            help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, oError.Message + " \n" + oError.StackTrace, MessageBoxButtons.OK);
                            return;
                        }
                        catch (Exception oError)
                        {
                            help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, oError.Message + " \n" + oError.StackTrace, MessageBoxButtons.OK);
                            return;
                        }
                        break;
                    // Raum (bei Neuaufbau)
                    case 1:
                        // Rebuild modes 1 to 4 write nothing to the database and create the room
                        // with index and number 0.
                        oRaum = new clsRaum(0, 0, clsRaum.RaumArt.Raum, false,
                            this, sizePanelLeft, panelZiGaBelTi, panelRight, Color.LightGray, Color.Black);
                        break;

                    // Zimmer (bei Neuaufbau)
                    case 2:
                        // When more entries exist than fit on one page, the panel width is reduced
                        // by the width of panelZiGaBelTi, leaving space for the paging buttons.
                        // Gäste and Belegte Tische use the same rule with their own counts.
                        oRaum = new clsRaum(0, 0, clsRaum.RaumArt.Zimmer, IstZiGaBelTiHauptbutton,
                            this, new Size(sizePanelLeft.Width - (ListZimmer.Count > iMaxTischeProSeite ? panelZiGaBelTi.Width : 0), sizePanelLeft.Height), panelZiGaBelTi, panelRight, Color.MistyRose, Color.Black);

                        // Klick auf den Zimmer-Gäste-Button
                        oRaum.ZimmerGastBelTischeButton.Click += new System.EventHandler(btnRaum_Click);
                        break;

                    // Gäste (bei Neuaufbau)
                    case 3:
                        oRaum = new clsRaum(0, 0, clsRaum.RaumArt.Gaeste, IstZiGaBelTiHauptbutton,
                            this, new Size(sizePanelLeft.Width - (ListGaesteAnzeigen.Count > iMaxTischeProSeite ? panelZiGaBelTi.Width : 0), sizePanelLeft.Height), panelZiGaBelTi, panelRight, Color.PaleGreen, Color.Black);

                        oRaum.ZimmerGastBelTischeButton.Click += new System.EventHandler(btnRaum_Click);
                        break;

                    // Belegte Tische (bei Neuaufbau)
                    case 4:
                        oRaum = new clsRaum(0, 0, clsRaum.RaumArt.BelegteTische, IstZiGaBelTiHauptbutton,
                            this, new Size(sizePanelLeft.Width - (iCountBelTische > iMaxTischeProSeite ? panelZiGaBelTi.Width : 0), sizePanelLeft.Height), panelZiGaBelTi, panelRight, Color.White, Color.Black);

                        oRaum.ZimmerGastBelTischeButton.Click += new System.EventHandler(btnRaum_Click);
                        break;
                }

                // Every panel gets MouseDown, but only ordinary rooms also get MouseMove and
                // MouseUp for drawing a new table.
                oRaum.TischPanel.MouseDown += new MouseEventHandler(TischPanel_MouseDown);

                if (oRaum.Raumart == Tischplan.clsRaum.RaumArt.Raum)
                {
                    ListRaeume.Add(oRaum);

                    oRaum.TischPanel.MouseMove += new MouseEventHandler(TischPanel_MouseMove);
                    oRaum.TischPanel.MouseUp += new MouseEventHandler(TischPanel_MouseUp);
                }

                if (oRaum.Raumart == Tischplan.clsRaum.RaumArt.Zimmer)
                    ListZimmerRaeume.Add(oRaum);

                if (oRaum.Raumart == Tischplan.clsRaum.RaumArt.Gaeste)
                    ListGaesteRaeume.Add(oRaum);

                if (oRaum.Raumart == Tischplan.clsRaum.RaumArt.BelegteTische)
                    ListBelTischeRaeume.Add(oRaum);

                // In rebuild modes RaumNr is 0, so the name is btnRaum_0 for every room of those
                // modes; Raeume_anordnen later renames Raum-type buttons by list index.
                oRaum.RaumButton.Name = "btnRaum_" + oRaum.RaumNr;
                oRaum.RaumButton.Click += new System.EventHandler(this.btnRaum_Click);

                // Only a newly inserted room triggers a re-layout here.
                if (Modus == 0)
                    Raeume_anordnen();

                // The new room becomes current and its panel is raised; its button colors are not
                // updated here, which is left to btnRaum_Click.
                RaumAktuell = oRaum;
                RaumAktuell.TischPanel.BringToFront();
            }
            catch (PsqlException oError)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, oError.Message + " \n" + oError.StackTrace, MessageBoxButtons.OK);
            }
            catch (Exception oError)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, oError.Message + " \n" + oError.StackTrace, MessageBoxButtons.OK);
            }

            #endregion
        }
        #endregion

        #region TischPanel_MouseDown

        /// <summary>
        /// Starts drawing a new table, and only while TischMenuStatus is TischAnlegen in an
        /// ordinary room. It stores the press position in locMouseDownAbs and places
        /// panelTischPanelMouseMove there as a zero-size, visible child of the current room's
        /// panel. The MouseMove and MouseUp handlers wired in RaumAnlegen then continue from this
        /// state.
        /// </summary>
        private void TischPanel_MouseDown(object sender, MouseEventArgs e)
        {
            dtInput = DateTime.Now;

            try
            {
                // wenn bei Modus Tisch anlegen ohne TischPanel die TischButtons angeklickt werden ==> ein Panel zum Ziehen anzeigen
                if (TischMenuStatus != enumTischMenuStatus.TischAnlegen || RaumAktuell.Raumart != clsRaum.RaumArt.Raum)
                    return;

                // e.Location is relative to the panel that raised the event, which is the frame
                // used for positioning the drag panel below.
                locMouseDownAbs = e.Location;

                // Panel zum Ziehen für Tisch-Neu mit temporärem Button
                panelTischPanelMouseMove.Parent = RaumAktuell.TischPanel;
                panelTischPanelMouseMove.Location = e.Location;
                // Zero size keeps the panel invisible on screen until the mouse moves.
                panelTischPanelMouseMove.Width = 0;
                panelTischPanelMouseMove.Height = 0;
                panelTischPanelMouseMove.Visible = true;
            }
            catch (Exception oError)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Tischplan, oError.Message + " \n" + oError.StackTrace, MessageBoxButtons.OK);
            }
        }
        #endregion
    }
}

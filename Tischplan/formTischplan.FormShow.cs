/*
 * Configures and opens the table-plan dialog, keeps a clock and an inactivity logout running while
 * it is open, sizes table buttons, and rebuilds the normal rooms from the database. form_show
 * copies its flags and operator data into form fields and sets which buttons are visible. It
 * scales a 1024x768 reference layout to the screen or form size and lays out the panels and
 * buttons. It then refreshes the lists, selects a start room and only then calls ShowDialog.
 * RefreshRaeume multiplies every stored position by the scale factors that form_show computed, so
 * those factors must be set before it runs. The database command and reader fields are shared by
 * every query.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Drawing2D;
using System.Text;
using System.Windows.Forms;
using System.Data;
using System.Data.OleDb;
using System.Diagnostics;
using System.Data.SqlTypes;
using Pervasive.Data.SqlClient;

using System.Xml.Linq;
using System.Xml.XPath;


using System.Drawing;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;


namespace Tischplan
{
    public partial class formTischplan : System.Windows.Forms.Form
    {
        /// <summary>
        /// Returns the result of the modal ShowDialog once the form closes. Every field and layout
        /// value below is set before the dialog opens. For example, returnValue is set to Abmeldung
        /// when the timer logs the operator out.
        /// </summary>
        public System.Windows.Forms.DialogResult form_show(bool RaeumeUndTischeAktualisieren, bool Kellnerschloss, bool Tischgestaltung, bool Raumgestaltung, bool TischVerschieben, bool ZimmerUebersicht, bool StammgaesteUebersicht, bool JederAufJedenTisch, bool TischplanDrucken, bool Uebungskellner, bool ReKorrAnzeigen, bool NurEigeneTischeCheckBoxAnzeigen, bool NurEigeneTischeOnOff, 
                                                             bool Tischreservierung, bool KarteiButtonAnzeigen, bool ZimmerButtonAnzeigen, bool ChipButtonAnzeigen, bool LockButtonAnzeigen, bool SB_Modus, int RaumVorgabe, double TischVorgabe, int BedNr, int CommisBedNr, string BedName, string Bonsteuerung, int TischFarbeTimeout, int GaesteSortKurzbezSammeltischNachname, long TischsucheAbNr, 
                                                             int OrdercardCOM, int OrdercardBaud, int AbmeldenNachMinuten, string ChipButtonArt, bool GalvoniaNFCnum)
        {
            //Kellnerschloss
            bKellnerschloss = Kellnerschloss;
            // With the waiter lock on, the logout button is hidden, and timerZeit_Tick also skips
            // the automatic logout.
            btnAbmelden.Visible = !bKellnerschloss;

            //Tischgestaltung
            btnTischMenu.Visible = Tischgestaltung;
            btnGrafikMenu.Visible = Tischgestaltung;

            //Raumgestaltung
            btnRaumMenu.Visible = Raumgestaltung;

            //Tisch_Verschieben
            bBedTischVerschieben = TischVerschieben;
            btnVerschieben.Visible = TischVerschieben;
            btnTischZusammen.Visible = TischVerschieben;

            //Zimmerübersicht
            bZimmerUebersicht = ZimmerUebersicht;

            //Stammgästeliste
            bBedStammgAnzeigen = StammgaesteUebersicht;

            //Jeder auf jeden Tisch
            bJederAufJedenTisch = JederAufJedenTisch;

            //Label: Drucken
            btnDrucken.Visible = TischplanDrucken;

            //Übungskellner
            bBedUebung = Uebungskellner;

            //R-E-u-K-Korrespondenz
            btnReKorr.Visible = ReKorrAnzeigen;

            //Nur eigene Tische
            bRefreshBelTische = false;

            // bRefreshBelTische is false only while the checkbox is being set from code, and it is
            // true again right after.
            cbNurEigeneTische.Visible = NurEigeneTischeCheckBoxAnzeigen;
            // The box is checked only if it is also shown. For example, OnOff true with the
            // checkbox hidden leaves it unchecked.
            cbNurEigeneTische.Checked = NurEigeneTischeCheckBoxAnzeigen & NurEigeneTischeOnOff;

            bRefreshBelTische = true; //Reset der Variable

            //Tischreservierung
            bTischreservierung = Tischreservierung;
            btnReservierung.Visible = Tischreservierung;
            // The quick-reservation button always starts hidden, whatever the reservation flag is.
            btnResSchnell.Visible = false;
            btnResInfo.Visible = Tischreservierung; // immer mit Tischreservierung

            //Kartei-Button
            btnKartei.Visible = KarteiButtonAnzeigen;

            //Zimmer-Button
            btnZimmer.Visible = ZimmerButtonAnzeigen;

            //Chip-Button
            btnOrdercard.Text = ChipButtonArt == "O" ? "OC" : "NFC";
            // Any ChipButtonArt other than "O" is labelled "NFC". Only "O" turns on Ordercard and
            // only "N" turns on NFC, so another letter shows the button with both features off.
            btnOrdercard.Visible = ChipButtonAnzeigen;
            bOrdercardAktiv = ChipButtonAnzeigen && ChipButtonArt == "O";
            bGalvoniaNFC_Aktiv = ChipButtonAnzeigen && ChipButtonArt == "N";
            bGalvoniaNFC_Num = GalvoniaNFCnum;
            iOrdercardCOM = OrdercardCOM;
            iOrdercardBaud = OrdercardBaud;

            //Lock-Button
            btnLock.Visible = LockButtonAnzeigen;

            //Bediener-Angaben
            iBedNr = BedNr;
            iCommisBedNr = CommisBedNr;
            lblBedienerName.Text = BedName;
            // Operator number 9999 selects collective mode, and that mode hides the name button.
            bSammelmodus = (BedNr == 9999);
            btnName.Visible = !bSammelmodus;
            // A null or empty value leaves the label blank. Otherwise "Bon-Strg: " is put in front
            // of the value.
            lblBonsteuerung.Text = (string.IsNullOrEmpty(Bonsteuerung) ? string.Empty : "Bon-Strg: " + Bonsteuerung);
            iTischFarbeTimeout = TischFarbeTimeout;
            iGaesteSortKurzbezSammeltischNachname = GaesteSortKurzbezSammeltischNachname;
            i64TischsucheAbNr = TischsucheAbNr;
            iAbmeldenNachMinuten = AbmeldenNachMinuten;

            bSB_Modus = SB_Modus;

            Size sizeThis = new Size();

            // The factors scale from a 1024x768 reference and are rounded to 4 places. A maximized
            // form uses the full primary-screen bounds, so 1920x1080 gives 1.875 and 1.4063.
            // Otherwise the form's own size is used.
            if (this.WindowState == FormWindowState.Maximized)
            {
                System.Drawing.Rectangle rec = Screen.PrimaryScreen.Bounds;
                sizeThis.Width = rec.Width;
                sizeThis.Height = rec.Height;
                dblWidthFaktor = Math.Round(rec.Width / 1024.0, 4);
                dblHeightFaktor = Math.Round(rec.Height / 768.0, 4);
            }
            else
            {
                sizeThis.Width = this.Width;
                sizeThis.Height = this.Height;
                dblWidthFaktor = Math.Round(this.Width / 1024.0, 4);
                dblHeightFaktor = Math.Round(this.Height / 768.0, 4);
            }

            bool bForceRefreshOfRooms = false;
            // bForceRefreshOfRooms is still false at this point, so only the caller's flag reloads
            // the pseudo-room list here.
            if (RaeumeUndTischeAktualisieren | bForceRefreshOfRooms)
            {
                iListPseudozimmer = help.HotelPseudozimmer;
            }

            // The right panel is 189 reference pixels wide and stands against the right edge at
            // full height. At factor 1.875 it is 354 pixels wide.
            panelRight.Width = (int)(189 * dblWidthFaktor);
            panelRight.Height = sizeThis.Height;
            panelRight.Left = sizeThis.Width - panelRight.Width;
            panelRight.Top = 0;

            // The bottom panel fills the width left of the right panel and is 128 reference pixels
            // high, measured up from the bottom edge.
            panelBottom.Width = sizeThis.Width - panelRight.Width;
            panelBottom.Height = (int)(128 * dblHeightFaktor);
            panelBottom.Left = 0;
            panelBottom.Top = sizeThis.Height - panelBottom.Height;

            // The remaining top-left area is the size given to every room panel of the
            // occupied-table, room and guest lists.
            sizePanelLeft.Width = sizeThis.Width - panelRight.Width;
            sizePanelLeft.Height = sizeThis.Height - panelBottom.Height;

            foreach (clsRaum R in ListBelTischeRaeume)
            {
                R.TischPanel.Size = this.sizePanelLeft;
            }
            foreach (clsRaum R in ListZimmerRaeume)
            {
                R.TischPanel.Size = this.sizePanelLeft;
            }
            foreach (clsRaum R in ListGaesteRaeume)
            {
                R.TischPanel.Size = this.sizePanelLeft;
            }


            // The right column is built from the bottom up. The logout button sits 3 pixels above
            // the bottom, OK sits 6 above it, then come the keypad rows with 1-pixel gaps, then
            // the table-number box and the first occupied-tables room button.
            btnAbmelden.Width = panelRight.Width - 10;
            btnAbmelden.Height = (int)(69 * dblHeightFaktor);
            btnAbmelden.Left = 5;
            btnAbmelden.Top = panelRight.Height - btnAbmelden.Height - 3;

            btnOK.Width = btnAbmelden.Width;
            btnOK.Height = (int)(55 * dblHeightFaktor);
            btnOK.Left = btnAbmelden.Left;
            btnOK.Top = btnAbmelden.Top - btnOK.Height - 6;

            // Each keypad key is a third of the logout button width after 2 pixels for the gaps.
            // For example, a width of 344 gives 342 / 3 = 114.
            int btnTischplanRightW = ((btnAbmelden.Width - 2) / 3);
            int btnTischplanRightH = (int)(59 * dblHeightFaktor);
            // The digit keys are looked up by name, so btn0 to btn9 must all exist directly in
            // panelRight.
            for (int i = 0; i <= 9; i++)
            {
                Control thisControl = panelRight.Controls["btn" + i];
                thisControl.Width = btnTischplanRightW;
                thisControl.Height = btnTischplanRightH;
            }
            btnDecSep.Width = btnTischplanRightW;
            btnDecSep.Height = btnTischplanRightH;
            btnC.Width = btnTischplanRightW;
            btnC.Height = btnTischplanRightH;
            // The bottom row holds decimal separator, 0 and C. The rows above it are 1-2-3, then
            // 4-5-6, then 7-8-9 at the top, as on a calculator.
            btnDecSep.Top = btnOK.Top - btnTischplanRightH - 1; ;
            btn0.Top = btnDecSep.Top;
            btnC.Top = btnDecSep.Top;
            btn1.Top = btnDecSep.Top - btnTischplanRightH - 1;
            btn2.Top = btn1.Top;
            btn3.Top = btn1.Top;
            btn4.Top = btn1.Top - btnTischplanRightH - 1;
            btn5.Top = btn4.Top;
            btn6.Top = btn4.Top;
            btn7.Top = btn4.Top - btnTischplanRightH - 1;
            btn8.Top = btn7.Top;
            btn9.Top = btn7.Top;

            btnDecSep.Left = btnAbmelden.Left;
            btn1.Left = btnAbmelden.Left;
            btn4.Left = btnAbmelden.Left;
            btn7.Left = btnAbmelden.Left;

            // The right column ends flush with the logout button, and the middle column sits 1
            // pixel right of the left column. With Left 5, width 344 and key 114, the columns
            // start at 5, 120 and 235.
            btnC.Left = btnAbmelden.Left + (btnAbmelden.Width - btnTischplanRightW);
            btn3.Left = btnC.Left;
            btn6.Left = btnC.Left;
            btn9.Left = btnC.Left;

            btn0.Left = btnDecSep.Left + btnTischplanRightW + 1;
            btn2.Left = btn0.Left;
            btn5.Left = btn0.Left;
            btn8.Left = btn0.Left;

            xtbTischNr.Width = btnAbmelden.Width;
            xtbTischNr.Left = btnAbmelden.Left;
            xtbTischNr.Top = btn7.Top - xtbTischNr.Height - 6;


            // The occupied-tables list must hold at least one room here, because its first room
            // button is placed above the table-number box.
            ListBelTischeRaeume[0].RaumButton.Width = btnAbmelden.Width;
            ListBelTischeRaeume[0].RaumButton.Height = (int)(60 * dblHeightFaktor);
            ListBelTischeRaeume[0].RaumButton.Left = btnAbmelden.Left;
            ListBelTischeRaeume[0].RaumButton.Top = xtbTischNr.Top - ListBelTischeRaeume[0].RaumButton.Height - 3;

            // An 80-reference-pixel strip is placed directly left of the right panel and is as
            // high as the room area.
            panelZiGaBelTi.Width = (int)(80 * dblWidthFaktor);
            panelZiGaBelTi.Height = sizePanelLeft.Height;
            panelZiGaBelTi.Left = panelRight.Left - panelZiGaBelTi.Width;
            panelZiGaBelTi.Top = 0;

            // The right and bottom panels are raised to the top of the form's z-order so that they
            // stay visible over other controls.
            panelRight.BringToFront();
            panelBottom.BringToFront();


            // The controls from here to the end of the layout use fixed reference coordinates
            // times the factors. Later ones are placed relative to earlier ones, so the order of
            // these blocks matters.
            lblBedienerName.Left = (int)(9 * dblWidthFaktor);
            lblBedienerName.Top = (int)(3 * dblHeightFaktor);
            lblBedienerName.Width = (int)(252 * dblWidthFaktor);
            lblBedienerName.Height = (int)(20 * dblHeightFaktor);

            cbNurEigeneTische.Left = (int)(274 * dblWidthFaktor);
            cbNurEigeneTische.Top = (int)(5 * dblHeightFaktor);
            cbNurEigeneTische.Width = (int)(154 * dblWidthFaktor);
            cbNurEigeneTische.Height = (int)(20 * dblHeightFaktor);

            lblZeit.Left = (int)(422 * dblWidthFaktor);
            lblZeit.Top = (int)(6 * dblHeightFaktor);
            lblZeit.Width = (int)(51 * dblWidthFaktor);
            lblZeit.Height = (int)(16 * dblHeightFaktor);

            btnLock.Left = (int)(479 * dblWidthFaktor);
            btnLock.Top = (int)(3 * dblHeightFaktor);
            btnLock.Width = (int)(80 * dblWidthFaktor);
            btnLock.Height = (int)(44 * dblHeightFaktor);

            panelAndocken.Left = (int)(565 * dblWidthFaktor);
            panelAndocken.Top = (int)(1 * dblHeightFaktor);
            panelAndocken.Width = (int)(161 * dblWidthFaktor);
            panelAndocken.Height = (int)(49 * dblHeightFaktor);

            btnLetzteBon.Left = (int)(565 * dblWidthFaktor);
            btnLetzteBon.Top = (int)(3 * dblHeightFaktor);
            btnLetzteBon.Width = (int)(264 * dblWidthFaktor);
            btnLetzteBon.Height = (int)(44 * dblHeightFaktor);

            dtPickerRes.Left = lblBedienerName.Left;
            dtPickerRes.Top = lblBedienerName.Top + lblBedienerName.Height + 3;
            dtPickerRes.Width = (int)(252 * dblWidthFaktor);
            dtPickerRes.Height = (int)(26 * dblHeightFaktor);

            lblBonsteuerung.Left = cbNurEigeneTische.Left;
            lblBonsteuerung.Top = cbNurEigeneTische.Top + cbNurEigeneTische.Height + 1;
            lblBonsteuerung.Width = (int)(202 * dblWidthFaktor);
            lblBonsteuerung.Height = (int)(20 * dblHeightFaktor);

            btnReservierung.Left = lblBedienerName.Left;
            // The second button row starts 4 pixels below btnLock, the tallest control of the
            // first row. btnResInfo's row starts 6 pixels below that, and later pairs align their
            // Top values to these two.
            btnReservierung.Top = btnLock.Top + btnLock.Height + 4;
            btnReservierung.Width = (int)(146 * dblWidthFaktor);
            btnReservierung.Height = (int)(34 * dblHeightFaktor);

            btnResInfo.Left = lblBedienerName.Left;
            btnResInfo.Top = btnReservierung.Top + btnReservierung.Height + 6;
            btnResInfo.Width = (int)(70 * dblWidthFaktor);
            btnResInfo.Height = btnReservierung.Height;

            btnResSchnell.Width = btnResInfo.Width;
            btnResSchnell.Height = btnResInfo.Height;
            btnResSchnell.Top = btnResInfo.Top;
            // The quick-reservation button is right-aligned under the reservation button, on the
            // same row as btnResInfo.
            btnResSchnell.Left = btnReservierung.Left + btnReservierung.Width - btnResSchnell.Width;


            btnTischMenu.Left = btnReservierung.Left + btnReservierung.Width + 6;
            btnTischMenu.Top = btnReservierung.Top;
            btnTischMenu.Width = (int)(100 * dblWidthFaktor);
            btnTischMenu.Height = btnReservierung.Height;

            btnRaumMenu.Left = btnTischMenu.Left;
            btnRaumMenu.Top = btnResInfo.Top;
            btnRaumMenu.Width = btnTischMenu.Width;
            btnRaumMenu.Height = btnTischMenu.Height;


            btnName.Left = btnTischMenu.Left + btnTischMenu.Width + 6;
            btnName.Top = btnReservierung.Top;
            btnName.Width = (int)(80 * dblWidthFaktor);
            btnName.Height = btnReservierung.Height;

            btnGrafikMenu.Left = btnName.Left;
            btnGrafikMenu.Top = btnResInfo.Top;
            btnGrafikMenu.Width = btnName.Width;
            btnGrafikMenu.Height = btnName.Height;

            btnReKorr.Left = btnName.Left + btnName.Width + 6;
            btnReKorr.Top = btnReservierung.Top;
            btnReKorr.Width = (int)(116 * dblWidthFaktor);
            btnReKorr.Height = btnReservierung.Height;

            btnFunktionen.Left = btnReKorr.Left;
            btnFunktionen.Top = btnResInfo.Top;
            btnFunktionen.Width = btnReKorr.Width;
            btnFunktionen.Height = btnReservierung.Height;

            btnKartei.Left = btnLock.Left;
            btnKartei.Top = btnReservierung.Top;
            btnKartei.Width = btnLock.Width;
            btnKartei.Height = btnReservierung.Height;

            btnZimmer.Left = btnLock.Left;
            btnZimmer.Top = btnResInfo.Top;
            btnZimmer.Width = btnLock.Width;
            btnZimmer.Height = btnReservierung.Height;

            btnVerschieben.Left = btnLetzteBon.Left;
            btnVerschieben.Top = btnReservierung.Top;
            btnVerschieben.Width = (int)(160 * dblWidthFaktor);
            btnVerschieben.Height = btnReservierung.Height;

            btnTischZusammen.Left = btnLetzteBon.Left;
            btnTischZusammen.Top = btnResInfo.Top;
            btnTischZusammen.Width = btnVerschieben.Width;
            btnTischZusammen.Height = btnReservierung.Height;

            // The chip button takes the rest of btnLetzteBon's width after btnVerschieben and a
            // 6-pixel gap, right-aligned. At factor 1 that is 264 - 160 - 6 = 98.
            btnOrdercard.Width = btnLetzteBon.Width - btnVerschieben.Width - 6;
            btnOrdercard.Left = btnLetzteBon.Left + btnLetzteBon.Width - btnOrdercard.Width;
            btnOrdercard.Top = btnReservierung.Top;
            btnOrdercard.Height = btnReservierung.Height;

            btnDrucken.Left = btnOrdercard.Left;
            btnDrucken.Top = btnResInfo.Top;
            btnDrucken.Width = btnOrdercard.Width;
            btnDrucken.Height = btnReservierung.Height;


            // sizeThisCompare remembers the last layout size. A change forces a room and table
            // reload and sets the cached editor group boxes to null.
            if (sizeThis.Width != sizeThisCompare.Width || sizeThis.Height != sizeThisCompare.Height)
            {
                bForceRefreshOfRooms = true;
                sizeThisCompare.Width = sizeThis.Width;
                sizeThisCompare.Height = sizeThis.Height;
                uGroupBoxRaum = null;
                uGroupBoxRaumBearb = null;
                uGroupBoxTisch = null;
                uGroupBoxTischBearb = null;
                uGroupBoxGrafik = null;
            }


            // The current room's button colours are reset before a start room is chosen below.
            if (RaumAktuell != null) RaumAktuell.ChangeRaumButtonColors(false, false);


            if (RaeumeUndTischeAktualisieren | bForceRefreshOfRooms)
            {
                // The force flag is passed on, so a size change alone also reloads even when the
                // caller did not ask for it.
                TischplanAenderungPruefen(bForceRefreshOfRooms, false);
            }
            RefreshZimmer();
            RefreshGaeste();
            RefreshBelegteTische();
            // bRefreshRes is false only while the date picker is set to today from code. The
            // reservations are then refreshed once, explicitly.
            bRefreshRes = false;
            dtPickerRes.Value = System.DateTime.Today;
            bRefreshRes = true;
            RefreshReservierungen();
            RefreshLetzteBon();


            // The preset table number is shown through double.ToString, so its decimal separator
            // follows the current culture.
            this.xtbTischNr.Text = TischVorgabe.ToString();
            xtbTischNr.FormateXTextBox();
            // dtInput is the starting point for the inactivity logout that timerZeit_Tick checks.
            dtInput = DateTime.Now;
            lblZeit.Text = DateTime.Now.ToString("HH:mm");
            timerZeit.Start();

            // Any table chosen on a previous showing is cleared.
            dblTischNr = 0;
            sTischname = string.Empty;

            // RaumVorgabe picks the start room. A value from 1 to iRaeumeMax matches RaumNr,
            // 70-79, 80-89 and 90-99 index the occupied-table, room and guest lists, and anything
            // else opens the first room. The first range is tested first, so it wins where the
            // ranges overlap.
            if (RaumVorgabe >= 1 && RaumVorgabe <= iRaeumeMax)
            {
                bool bRaumGefunden = false;
                foreach (clsRaum R in ListRaeume)
                {
                    if (R.RaumNr == RaumVorgabe)
                    {
                        btnRaum_Click(R.RaumButton, new System.EventArgs());
                        bRaumGefunden = true;
                        break;
                    }
                }

                //Wenn Raumvorgabe nicht gefunden wurde, dann ersten belegbaren Raum wählen
                if (!bRaumGefunden)
                {
                    // An unmatched room number falls back to the first normal room, or to the
                    // occupied-tables room if there are no normal rooms.
                    if (ListRaeume.Count > 0) btnRaum_Click(ListRaeume[0].RaumButton, new System.EventArgs());
                    else btnRaum_Click(ListBelTischeRaeume[0].RaumButton, new System.EventArgs());
                }
            }
            else if (RaumVorgabe >= 80 && RaumVorgabe <= 89)
            {
                // The index is RaumVorgabe minus 80. For example, 82 needs at least three entries.
                // The first entry is clicked before the target entry.
                if (ListZimmerRaeume.Count - 1 >= (RaumVorgabe - 80))
                {
                    btnRaum_Click(ListZimmerRaeume[0].RaumButton, new System.EventArgs());
                    btnRaum_Click(ListZimmerRaeume[RaumVorgabe - 80].RaumButton, new System.EventArgs());
                }
                else
                {
                    if (ListZimmerRaeume.Count > 0)
                    {
                        btnRaum_Click(ListZimmerRaeume[0].RaumButton, new System.EventArgs());
                    }
                    else
                    {
                        if (ListRaeume.Count > 0) btnRaum_Click(ListRaeume[0].RaumButton, new System.EventArgs());
                        else btnRaum_Click(ListBelTischeRaeume[0].RaumButton, new System.EventArgs());
                    }
                }
            }
            else if (RaumVorgabe >= 90 && RaumVorgabe <= 99)
            {
                // The guest list uses the same rule with base 90. For example, 91 needs at least
                // two guest rooms.
                if (ListGaesteRaeume.Count - 1 >= (RaumVorgabe - 90))
                {
                    btnRaum_Click(ListGaesteRaeume[0].RaumButton, new System.EventArgs());
                    btnRaum_Click(ListGaesteRaeume[RaumVorgabe - 90].RaumButton, new System.EventArgs());
                }
                else
                {
                    if (ListGaesteRaeume.Count > 0)
                    {
                        btnRaum_Click(ListGaesteRaeume[0].RaumButton, new System.EventArgs());
                    }
                    else
                    {
                        if (ListRaeume.Count > 0) btnRaum_Click(ListRaeume[0].RaumButton, new System.EventArgs());
                        else btnRaum_Click(ListBelTischeRaeume[0].RaumButton, new System.EventArgs());
                    }
                }
            }
            else if (RaumVorgabe >= 70 && RaumVorgabe <= 79)
            {
                btnRaum_Click(ListBelTischeRaeume[0].RaumButton, new System.EventArgs());
                // For 70 the first room is clicked twice. An index past the end leaves only the
                // first room selected.
                if (ListBelTischeRaeume.Count - 1 >= (RaumVorgabe - 70)) btnRaum_Click(ListBelTischeRaeume[RaumVorgabe - 70].RaumButton, new System.EventArgs()); //70...79
            }
            else
            { 
                if (ListRaeume.Count > 0) btnRaum_Click(ListRaeume[0].RaumButton, new System.EventArgs());
                else btnRaum_Click(ListBelTischeRaeume[0].RaumButton, new System.EventArgs());

                //Falscher Raumvorgabe: Wenn keine Räume angelegt sind, dann BelegungsRaum anzeigen
            }

            // The call blocks until the form closes, and its result becomes form_show's return
            // value.
            return base.ShowDialog();
        }

        private void formTischplan_Load(object sender, EventArgs e)
        {
            // bIsOpen is set once the form has loaded.
            bIsOpen = true;
        }

        private void formTischplan_Shown(object sender, EventArgs e)
        {
            // The preset table number is selected, so the first typed digit replaces it.
            this.xtbTischNr.Focus();
            this.xtbTischNr.SelectAll();
        }

        private void timerZeit_Tick(object sender, EventArgs e)
        {
            try
            {
                lblZeit.Text = DateTime.Now.ToString("HH:mm");

                // The automatic logout runs only with the waiter lock off and a positive minute
                // limit. With 5 minutes and the last key at 12:00, the tick at or after 12:05
                // closes the form.
                if (!bKellnerschloss && iAbmeldenNachMinuten > 0)
                {
                    if ((DateTime.Now - dtInput).TotalMinutes >= iAbmeldenNachMinuten)
                    {
                        //Offene Gestaltungsmenüs schließen
                        if (uGroupBoxRaumBearb != null && uGroupBoxRaumBearb.Visible) btnRaumBearbAbbrechen_Click(btnRaumBearbAbbrechen, new System.EventArgs());
                        // Open room or table editors are cancelled through their own cancel
                        // handlers before the form closes.
                        if (uGroupBoxTischBearb != null && uGroupBoxTischBearb.Visible) btnTischBearbAbbrechen_Click(btnTischBearbAbbrechen, new System.EventArgs());

                        //Tisch-Namensvergabe-Menü schließen
                        if (frmTischname != null && frmTischname.Visible) frmTischname.Close();

                        // returnValue tells the caller that this close was an automatic logout.
                        returnValue = enumReturnValue.Abmeldung;
                        this.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged and not rethrown, so the timer keeps ticking.
                help.log.Logfiles_write(kalog.clsKalog.enumTabellen.Kellner, "Fehler bei timerZeit_Tick: " + ex.Message + " \n" + ex.StackTrace);
            }
        }

        private void formTischplan_KeyDown(object sender, KeyEventArgs e)
        {
            // Every key press that reaches this handler resets the inactivity clock.
            dtInput = DateTime.Now;
        }

        private void TischButtonSizeUndFontsizeEinstellen(int ButtonsCount, bool bPanelZimmerGaesteEingeblendet)
        {
            // The button count picks the grid divisor and font size. Up to 16 gives 4 and 14pt, up
            // to 25 gives 5 and 13pt, up to 36 gives 6 and 12pt, and more gives 7 and 10pt.
            double faktor = 0;
            float schriftgroesse = 0;

            if (ButtonsCount <= 16) { faktor = 4; schriftgroesse = 14; }
            else if (ButtonsCount <= 25) { faktor = 5; schriftgroesse = 13; }
            else if (ButtonsCount <= 36) { faktor = 6; schriftgroesse = 12; }
            else { faktor = 7; schriftgroesse = 10; }

            // The size is the panel dimension divided by the divisor, rounded to 3 places,
            // floored, and reduced by the padding. An 800-pixel panel with divisor 6 gives
            // 133.333, then 133 minus the padding. RaumAktuell must be set.
            sizeTischButtons.Width = (int)(Math.Floor(Math.Round((RaumAktuell.TischPanel.Width / faktor), 3)) - iTischButtonsPadding);
            sizeTischButtons.Height = (int)(Math.Floor(Math.Round((RaumAktuell.TischPanel.Height / faktor), 3)) - iTischButtonsPadding);
            // A new Font object is created on every call.
            fontTischButtons = new Font("Microsoft Sans Serif", schriftgroesse);
        }


        //-------------------------------------------------------
        //Methods
        //-------------------------------------------------------
        #region Methods
        private void RefreshRaeume()
        {
            // Each room's button and panel are disposed before the list is replaced, so none of
            // the old room controls stay alive.
            for (int i = 0; i < ListRaeume.Count; i++)
            {
                ListRaeume[i].RaumButton.Dispose();
                ListRaeume[i].TischPanel.Dispose();
            }
            ListRaeume = new List<clsRaum>();

            VerschiebenRasterLoeschen();

            try
            {
                sSQL = "SELECT raumindex, raumnummer, RTRIM(raumbezeichnung), raumfarbe, schriftfarbe, CAST(schriftgroesse AS INT) FROM katpsqlraum ";
                // A non-empty allowed-room list adds an IN filter. For example, [1, 3] gives
                // "WHERE raumnummer IN (1, 3) " after the trailing ", " is removed. An empty list
                // loads every room.
                if (iListErlaubteRaeume.Count > 0)
                {
                    sSQL += "WHERE raumnummer IN (";
                    foreach (int i in iListErlaubteRaeume)
                    {
                        sSQL += i.ToString() + ", ";
                    }
                    sSQL = sSQL.Remove(sSQL.Length - 2) + ") ";
                }

                sSQL += "ORDER BY raumnummer";

                // cmd is shared by all queries, so old parameters are cleared first.
                cmd.Parameters.Clear();
                cmd.CommandText = sSQL;

                _dr = cmd.ExecuteReader();

                // x counts rooms from 1, and reading stops once iRaeumeMax rooms are loaded. The
                // code relies on RaumAnlegen appending the new room, so that index x - 1 addresses
                // it.
                int x = 1;
                while (_dr.Read())
                {
                    if (x > iRaeumeMax) break;

                    RaumAnlegen(1, false);
                    ListRaeume[x - 1].Index = _dr.GetInt32(0);
                    ListRaeume[x - 1].RaumNr = _dr.GetInt32(1);
                    ListRaeume[x - 1].RaumButton.Text = _dr.GetString(2);
                    // Colours are stored as ARGB integers and turned back into Color values here.
                    ListRaeume[x - 1].RaumButtonBackcolorOrig = Color.FromArgb(_dr.GetInt32(3));
                    ListRaeume[x - 1].RaumButtonForecolorOrig = Color.FromArgb(_dr.GetInt32(4));
                    ListRaeume[x - 1].RaumButton.Font = new Font("Microsoft Sans Serif", (float)Convert.ToDouble(_dr.GetValue(5)));
                    x++;
                }
                _dr.Close();


                Raeume_anordnen();

                // Only tables that belong to rooms of kind Raum are disposed and removed. The j--
                // keeps the index valid after RemoveAt, and tables of other room kinds stay.
                for (int j = 0; j < ListTische.Count; j++)
                {
                    if (ListTische[j].Raum.Raumart == clsRaum.RaumArt.Raum)
                    {
                        ListTische[j].DisposeTisch();
                        ListTische.RemoveAt(j);
                        j--;
                    }
                }
                // Every label and graphic is disposed and cleared, whatever room it belongs to,
                // because they are all reloaded below.
                for (int j = 0; j < ListLabels.Count; j++)
                {
                    ListLabels[j].Dispose();
                }
                ListLabels.Clear();
                for (int j = 0; j < ListGrafik.Count; j++)
                {
                    ListGrafik[j].Dispose();
                }
                ListGrafik.Clear();

                foreach (clsRaum Raum in ListRaeume)
                {
                    // RaumAktuell is set to each room before its items are created. After the loop
                    // it holds the last room, or stays unchanged if no room was read.
                    RaumAktuell = Raum;

                    sSQL = "SELECT id, tischnummer, buttonx, buttony, sizew, sizeh, CAST(tischfarbe AS INT), CAST(schriftfarbe AS INT), schriftgroesse, tischrund, winkel, sichtbar, zusatzelement FROM katpsqltipl WHERE raum = " + Raum.RaumNr;
                    cmd.Parameters.Clear();
                    cmd.CommandText = sSQL;

                    _dr = cmd.ExecuteReader();
                    while (_dr.Read())
                    {
                        // Stored positions and sizes are in 1024x768 reference units. For example,
                        // x = 100 at factor 1.875 gives 187.5, which Convert.ToInt32 rounds to the
                        // even value 188.
                        TischAnlegen(_dr.GetInt32(0), Convert.ToInt64(_dr.GetValue(1)),
                                     new Point(Convert.ToInt32(_dr.GetInt32(2) * dblWidthFaktor), Convert.ToInt32(_dr.GetInt32(3) * dblHeightFaktor)),
                                     new Size(Convert.ToInt32(_dr.GetInt32(4) * dblWidthFaktor), Convert.ToInt32(_dr.GetInt32(5) * dblHeightFaktor)),
                                     Color.FromArgb(_dr.GetInt32(6)), Color.FromArgb(_dr.GetInt32(7)), (float)Convert.ToDouble(_dr.GetValue(8)), _dr.GetBoolean(9), _dr.GetInt32(10), _dr.GetBoolean(11), _dr.GetBoolean(12));
                    }
                    _dr.Close();


                    sSQL = "SELECT id, RTRIM(bezeichnung), buttonx, buttony, labelfarbe, labelfett FROM katpsqllabel WHERE raum = " + Raum.RaumNr;
                    cmd.CommandText = sSQL;
                    _dr = cmd.ExecuteReader();
                    while (_dr.Read())
                    {
                        LabelAnlegen(_dr.GetInt32(0), _dr.GetString(1), new Point(Convert.ToInt32(_dr.GetInt32(2) * dblWidthFaktor), Convert.ToInt32(_dr.GetInt32(3) * dblHeightFaktor)), Color.FromArgb(_dr.GetInt32(4)), _dr.GetBoolean(5));
                    }
                    _dr.Close();


                    sSQL = "SELECT id, RTRIM(bezeichnung), buttonx, buttony, buttonw, buttonh, buttontag, raum, sizemode FROM katpsqlbitm WHERE raum = " + Raum.RaumNr;
                    cmd.CommandText = sSQL;
                    _dr = cmd.ExecuteReader();
                    // A sizemode of 1 means AutoSize, 2 means StretchImage, and any other value
                    // means Normal.
                    PictureBoxSizeMode sizemode = PictureBoxSizeMode.Normal;
                    while (_dr.Read())
                    {
                        sizemode = PictureBoxSizeMode.Normal;
                        if (_dr.GetInt32(8) == 1) sizemode = PictureBoxSizeMode.AutoSize;
                        if (_dr.GetInt32(8) == 2) sizemode = PictureBoxSizeMode.StretchImage;
                        GrafikAnlegen(false, _dr.GetInt32(0), _dr.GetString(1), new Point(Convert.ToInt32(_dr.GetInt32(2) * dblWidthFaktor), Convert.ToInt32(_dr.GetInt32(3) * dblHeightFaktor)), new Size(Convert.ToInt32(_dr.GetInt32(4) * dblWidthFaktor), Convert.ToInt32(_dr.GetInt32(5) * dblHeightFaktor)), sizemode);
                    }
                    _dr.Close();
                }


                // The overlap order of the controls is set only after every room's items exist.
                OverlappingControlsHierarchy();

            }
            catch (PsqlException ex)
            {
                // Database and other errors are shown in a message box and are not rethrown, so
                // rooms loaded before the error stay in place.
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Kellner, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Kellner, ex.Message + " \n" + ex.StackTrace, MessageBoxButtons.OK);
            }
            finally
            {
                // This closes the reader if an exception left it open in the middle of a read.
                if (_dr != null && !_dr.IsClosed) _dr.Close();
            }
        }
        #endregion
    }
}

/*
 * Builds three generated button areas of the table plan form from database tables: guest rooms
 * (kazisql), regular guests with a collective table (kagasql) and occupied tables (kaketisql).
 * Each refresh disposes its earlier buttons and pages, reads rows through the shared cmd and _dr,
 * and lays the buttons out row by row on pages of at most iMaxTischeProSeite buttons. There are at
 * most iMaxGaZiBelTiRaeume pages, each reached by a ZimmerGastBelTischeButton stacked under the
 * one before it. RefreshBelegteTische reads ListZimmer, ListGaesteNichtAnzeigen and the existing
 * room and guest buttons, so it reflects whatever the last RefreshZimmer and RefreshGaeste loaded.
 * The checkbox handler reruns it and switches to the first page.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Drawing;
using System.Data;

using Pervasive.Data.SqlClient;
using Infragistics.Win.UltraWinGrid;
using Stimulsoft.Report.Print;
using Stimulsoft.Report;
using System.Diagnostics;


namespace Tischplan
{
    public partial class formTischplan : Form
    {
        #region erstellen Zimmer

        /// <summary>
        /// Reloads ListZimmer from kazisql and, when bZimmerUebersicht is set, rebuilds the light
        /// green room buttons with one page per iMaxTischeProSeite rooms.
        /// </summary>
        private void RefreshZimmer()
        {
            // vorhandene Tischbuttons löschen, dabei auch gleich die Referenzliste

            for (int i = 0; i < ListTische.Count; i++)
            {
                // Only buttons linked to a room are removed; guest and occupied-table buttons stay
                // in ListTische. The i-- after RemoveAt keeps the loop from skipping the element
                // that moves into slot i.
                if (ListTische[i].Zimmer != null)
                {
                    ListTische[i].DisposeTisch();
                    ListTische.RemoveAt(i);
                    i--;
                }
            }

            // The list is replaced before the query runs, so a failed query leaves it empty rather
            // than holding stale rooms.
            ListZimmer = new List<clsZimmer>();
            // vorhandene Räume löschen
            for (int i = 0; i < ListZimmerRaeume.Count; i++)
            {
                // zuerst den button löschen...
                ListZimmerRaeume[i].RaumButton.Dispose();
                // ...dann das Panel mit den Tischbuttons...
                ListZimmerRaeume[i].TischPanel.Dispose();
                // ...zuletzt den panel Button
                ListZimmerRaeume[i].ZimmerGastBelTischeButton.Dispose();
            }

            // ...und die Referenzliste
            ListZimmerRaeume = new List<clsRaum>();

            try
            {
                // The room number is read twice: as an integer and as the decimal-bearing value,
                // which is later divided by 10.
                sSQL = "SELECT CAST(zizinr AS INT), CAST(zizinrmitnachkomma AS DOUBLE), RTRIM(ziname), RTRIM(zianrede), " +
                    "CAST(zitinr AS DOUBLE), RTRIM(ziinfo), ziank, ziabr, RTRIM(ziganr), RTRIM(ziarra) " +
                    "FROM " + help.DB_NameEX_ZI + "kazisql ";
                // iListPseudozimmer is read as pairs of inclusive lower and upper room numbers,
                // and each pair excludes one range. For example, [900, 999] adds "WHERE NOT
                // (zizinr >= 900 AND zizinr <= 999)". The list needs an even count, because the
                // loop reads i + 1.
                if (iListPseudozimmer != null && iListPseudozimmer.Count > 0)
                {
                    for (int i = 0; i < iListPseudozimmer.Count; i += 2)
                    {
                        // The first pair opens the WHERE clause and every later pair is joined
                        // with AND, so a room must lie outside all ranges.
                        if (i == 0)
                            sSQL += "WHERE NOT (";
                        else
                            sSQL += "AND NOT (";
                        sSQL += "zizinr >= " + iListPseudozimmer[i] + " AND zizinr <= " + iListPseudozimmer[i + 1] + ") ";
                    }
                }

                sSQL += "ORDER BY zizinr, zizinrmitnachkomma";

                // cmd is shared with the other queries on this form, so leftover parameters are
                // cleared before it is reused.
                cmd.Parameters.Clear();
                cmd.CommandText = sSQL;
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    ListZimmer.Add(new clsZimmer(_dr.GetInt32(0)));
                    // The stored value carries one implied decimal digit. For example, 1015
                    // becomes 101.5. RefreshBelegteTische divides the number after "+" in
                    // ketisqlreart by 10 the same way, so the two values can be compared.
                    ListZimmer[ListZimmer.Count -1].ZimmerNrNachkomma = (_dr.GetDouble(1)/10);
                    ListZimmer[ListZimmer.Count - 1].Name = _dr.GetString(2);
                    ListZimmer[ListZimmer.Count - 1].Anrede = _dr.GetString(3);
                    ListZimmer[ListZimmer.Count - 1].TischNr = _dr.GetDouble(4);
                    ListZimmer[ListZimmer.Count - 1].Gastinfo = _dr.GetString(5);
                    // A zero arrival or departure value means no date; the property is then left
                    // unset instead of being parsed.
                    if (Convert.ToInt32(_dr.GetValue(6)) > 0) ListZimmer[ListZimmer.Count - 1].Ankunft = help.DatumParsen(_dr.GetValue(6).ToString());
                    if (Convert.ToInt32(_dr.GetValue(7)) > 0) ListZimmer[ListZimmer.Count - 1].Abreise = help.DatumParsen(_dr.GetValue(7).ToString());
                    ListZimmer[ListZimmer.Count - 1].GastNr = _dr.GetString(8);
                    ListZimmer[ListZimmer.Count - 1].Arrangement = _dr.GetString(9);
                }
                // The reader is closed before any buttons are built. The finally block also closes
                // it if an exception leaves it open.
                _dr.Close();

                // Without the room overview, ListZimmer is still filled so that
                // RefreshBelegteTische can match rooms, but no buttons or pages are created.
                if (!bZimmerUebersicht) return;

                RaumAnlegen(2, true);
                // With more than six pages' worth of rooms, the first page button is moved up by
                // one slot (height plus padding) for each extra page, rounded up, and never higher
                // than 3. Example: 150 rooms at 20 per page gives 7.5; 7.5 - 6 = 1.5, which rounds
                // up to 2 slots.
                if ((double)ListZimmer.Count / iMaxTischeProSeite > 6)
                {
                    double dCount = (double)ListZimmer.Count / iMaxTischeProSeite;
                    dCount -= 6;
                    dCount = Math.Ceiling(dCount);
                    ListZimmerRaeume[0].ZimmerGastBelTischeButton.Top -= ((int)dCount * (ListZimmerRaeume[0].ZimmerGastBelTischeButton.Height + iTischButtonsPadding));
                    if (ListZimmerRaeume[0].ZimmerGastBelTischeButton.Top < 3) ListZimmerRaeume[0].ZimmerGastBelTischeButton.Top = 3;
                }
                // A page label only appears when more than one page is needed. It shows the first
                // and last room number on the page, on two lines.
                if (ListZimmer.Count > iMaxTischeProSeite)
                {
                    ListZimmerRaeume[0].ZimmerGastBelTischeButton.Text = ListZimmer[0].ZimmerNr + " - " + Environment.NewLine + ListZimmer[iMaxTischeProSeite - 1].ZimmerNr;
                    ListZimmerRaeume[0].ZimmerGastBelTischeButton.Visible = true;
                }

                // Button size and font are chosen from the total room count and from whether
                // paging is active.
                TischButtonSizeUndFontsizeEinstellen(ListZimmer.Count, ListZimmer.Count > iMaxTischeProSeite);

                Point pointNextTischButtonPosition = new Point(iTischButtonsPadding, iTischButtonsPadding);

                int iRaumButtonNr = 0;
                int iCount = 0;
                // iCount counts the buttons on the current page. When it reaches
                // iMaxTischeProSeite, a new page is created and placement restarts at the top.
                for (int i = 0; i < ListZimmer.Count; i++)
                {
                    if (iCount == iMaxTischeProSeite)
                    {
                        iRaumButtonNr++;
                        // Rooms past the last allowed page get no button. For example, with 3
                        // pages of 20 rooms, the loop stops at the 61st room.
                        if (iRaumButtonNr >= iMaxGaZiBelTiRaeume) break;
                        RaumAnlegen(2, false);
                        ListZimmerRaeume[ListZimmerRaeume.Count - 1].ZimmerGastBelTischeButton.Text = ListZimmer[i].ZimmerNr + " - " + Environment.NewLine;
                        // The last index of a full page is i + iMaxTischeProSeite - 1. That index
                        // only exists when Count >= i + iMaxTischeProSeite; otherwise the label
                        // ends with the last room.
                        if (ListZimmer.Count >= (i + iMaxTischeProSeite))
                            ListZimmerRaeume[ListZimmerRaeume.Count - 1].ZimmerGastBelTischeButton.Text += ListZimmer[i + iMaxTischeProSeite - 1].ZimmerNr;
                        else
                            ListZimmerRaeume[ListZimmerRaeume.Count - 1].ZimmerGastBelTischeButton.Text += ListZimmer[ListZimmer.Count - 1].ZimmerNr;
                        // Each new page button is placed directly below the previous one, using
                        // its Top, its Height and the padding.
                        ListZimmerRaeume[ListZimmerRaeume.Count - 1].ZimmerGastBelTischeButton.Top = ListZimmerRaeume[ListZimmerRaeume.Count - 2].ZimmerGastBelTischeButton.Top
                            + ListZimmerRaeume[ListZimmerRaeume.Count - 2].ZimmerGastBelTischeButton.Height + iTischButtonsPadding;
                        ListZimmerRaeume[ListZimmerRaeume.Count - 1].ZimmerGastBelTischeButton.Visible = true;
                        // Only Y is reset here. X is already back at the padding, because the wrap
                        // below resets it once the row is full.
                        pointNextTischButtonPosition.Y = iTischButtonsPadding;
                        iCount = 0;
                    }
                    TischAnlegen(0, ListZimmer[i].ZimmerNr, pointNextTischButtonPosition, sizeTischButtons, Color.LightGreen, 
                                                                Color.Black, 0, false, 0, true, false);
                    // The button and the room reference each other. RefreshBelegteTische reaches
                    // the button through Zimmer.TischButton to mark it as occupied.
                    ListTische[ListTische.Count - 1].Zimmer = ListZimmer[i];
                    ListZimmer[i].TischButton = ListTische[ListTische.Count - 1];
                    ListTische[ListTische.Count - 1].TischBeschriften();
                    
                    pointNextTischButtonPosition.X += sizeTischButtons.Width + iTischButtonsPadding;
                    // Wraps to a new row when the next button would extend past the width of
                    // RaumAktuell's panel.
                    if (pointNextTischButtonPosition.X + sizeTischButtons.Width > RaumAktuell.TischPanel.Width)
                    {
                        pointNextTischButtonPosition.X = iTischButtonsPadding;
                        pointNextTischButtonPosition.Y += sizeTischButtons.Height + iTischButtonsPadding;
                    }
                    iCount++;
                }
            }
            catch (Pervasive.Data.SqlClient.PsqlException exc)
            {
                // Database errors and all other errors are shown in a message box through the log,
                // and the method then ends with whatever was built up to that point.
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.EXCEPTION, exc.Message + " \n" + exc.StackTrace, MessageBoxButtons.OK);
            }
            catch (Exception exc)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.EXCEPTION, exc.Message + " \n" + exc.StackTrace, MessageBoxButtons.OK);
            }
            finally
            {
                if (_dr != null && !_dr.IsClosed) _dr.Close();
            }
        }

        #endregion erstellen Zimmer

        #region erstellen Gäste

        /// <summary>
        /// Rebuilds the sky blue buttons for regular guests, splitting the rows into shown and
        /// hidden guests. Guests without a button remain available for RefreshBelegteTische.
        /// </summary>
        private void RefreshGaeste()
        {
            // vorhandene Tischbuttons löschen, dabei auch gleich die Referenzliste
            for (int i = 0; i < ListTische.Count; i++)
            {
                // Only buttons linked to a guest are removed; the i-- compensates for RemoveAt
                // shifting the list.
                if (ListTische[i].Gast != null)
                {
                    ListTische[i].DisposeTisch();

                    ListTische.RemoveAt(i);
                    i--;
                }
            }

            // Both lists are emptied before the bBedStammgAnzeigen check, so when guests are not
            // shown, both stay empty. RefreshBelegteTische then finds no fallback guest.
            ListGaesteAnzeigen = new List<clsGaeste>();
            ListGaesteNichtAnzeigen = new List<clsGaeste>();
            // vorhandene Räume löschen
            for (int i = 0; i < ListGaesteRaeume.Count; i++)
            {
                // zuerst den button löschen...
                ListGaesteRaeume[i].RaumButton.Dispose();
                // ...dann das Panel mit den Tischbuttons...
                ListGaesteRaeume[i].TischPanel.Dispose();
                // ...zuletzt den panel Button
                ListGaesteRaeume[i].ZimmerGastBelTischeButton.Dispose();
            }

            ListGaesteRaeume = new List<clsRaum>();

            if (!bBedStammgAnzeigen) return;

            try
            {
                // Only guests with a collective table above 0 who are not locked are read. The
                // sort column comes from iGaesteSortKurzbezSammeltischNachname: 0 sorts by short
                // name, 1 by collective table, and any other value by last name. The same setting
                // picks the label text below, where only 0 to 2 produce a label.
                sSQL = "SELECT RTRIM(gasqlkurz), RTRIM(gasqlnachname), RTRIM(gasqlvorname), gasqltinrka, CAST(gasqlstammga AS BIT) " +
                    "FROM " + help.DB_NameEX_GA + "kagasql WHERE gasqltinrka > 0 AND gasqlgesperrt = 0 " +
                    "ORDER BY " + help.SQL_SonderzeichenErsetzen((iGaesteSortKurzbezSammeltischNachname == 0 ? "gasqlkurz" :
                                                                 (iGaesteSortKurzbezSammeltischNachname == 1 ? "gasqltinrka" :
                                                                                                               "gasqlnachname")));

                cmd.Parameters.Clear();
                cmd.CommandText = sSQL;
                _dr = cmd.ExecuteReader();
                // At most this many guests can get a button: the page size times the page limit.
                int iMaxAnzahlButton = iMaxTischeProSeite * iMaxGaZiBelTiRaeume;
                while (_dr.Read())
                {
                    // A row is hidden when its regular-guest flag is false or when the shown list
                    // is already full. Example: with room for 60 buttons, the 61st flagged guest
                    // goes into ListGaesteNichtAnzeigen.
                    if (_dr.GetBoolean(4) == false || ListGaesteAnzeigen.Count == iMaxAnzahlButton)
                    {
                        ListGaesteNichtAnzeigen.Add(new clsGaeste(_dr.GetString(0)));
                        ListGaesteNichtAnzeigen[ListGaesteNichtAnzeigen.Count - 1].Nachname = _dr.GetString(1);
                        ListGaesteNichtAnzeigen[ListGaesteNichtAnzeigen.Count - 1].Vorname = _dr.GetString(2);
                        ListGaesteNichtAnzeigen[ListGaesteNichtAnzeigen.Count - 1].Sammeltisch = _dr.GetInt64(3);
                    }
                    else
                    {
                        ListGaesteAnzeigen.Add(new clsGaeste(_dr.GetString(0)));
                        ListGaesteAnzeigen[ListGaesteAnzeigen.Count - 1].Nachname = _dr.GetString(1);
                        ListGaesteAnzeigen[ListGaesteAnzeigen.Count - 1].Vorname = _dr.GetString(2);
                        ListGaesteAnzeigen[ListGaesteAnzeigen.Count - 1].Sammeltisch = _dr.GetInt64(3);
                    }
                }
                _dr.Close();

                RaumAnlegen(3, true);
                // Same shift of the first page button as for rooms: one slot for each page beyond
                // six, rounded up, and not above 3.
                if ((double)ListGaesteAnzeigen.Count / iMaxTischeProSeite > 6)
                {
                    double dCount = (double)ListGaesteAnzeigen.Count / iMaxTischeProSeite;
                    dCount -= 6;
                    dCount = Math.Ceiling(dCount);
                    ListGaesteRaeume[0].ZimmerGastBelTischeButton.Top -= ((int)dCount * (ListGaesteRaeume[0].ZimmerGastBelTischeButton.Height + iTischButtonsPadding));
                    if (ListGaesteRaeume[0].ZimmerGastBelTischeButton.Top < 3) ListGaesteRaeume[0].ZimmerGastBelTischeButton.Top = 3;
                }
                if (ListGaesteAnzeigen.Count > iMaxTischeProSeite)
                {
                    switch (iGaesteSortKurzbezSammeltischNachname)
                    {
                        case 0:
                            // Names are padded to three characters before Substring(0, 3), so
                            // shorter names don't throw, and then trimmed. "Ab" gives "Ab" and
                            // "Müller" gives "Mül".
                            ListGaesteRaeume[0].ZimmerGastBelTischeButton.Text = ListGaesteAnzeigen[0].KurzBez.PadRight(3, ' ').Substring(0, 3).Trim() + " -" + Environment.NewLine + ListGaesteAnzeigen[iMaxTischeProSeite - 1].KurzBez.PadRight(3, ' ').Substring(0, 3).Trim();
                            break;
                        case 1:
                            // For collective-table sorting, the full table numbers of the first
                            // and last guest on the page form the label.
                            ListGaesteRaeume[0].ZimmerGastBelTischeButton.Text = ListGaesteAnzeigen[0].Sammeltisch + " -" + Environment.NewLine + ListGaesteAnzeigen[iMaxTischeProSeite - 1].Sammeltisch;
                            break;
                        case 2:
                            ListGaesteRaeume[0].ZimmerGastBelTischeButton.Text = ListGaesteAnzeigen[0].Nachname.PadRight(3, ' ').Substring(0, 3).Trim() + " -" + Environment.NewLine + ListGaesteAnzeigen[iMaxTischeProSeite - 1].Nachname.PadRight(3, ' ').Substring(0, 3).Trim();
                            break;
                    }

                    ListGaesteRaeume[0].ZimmerGastBelTischeButton.Visible = true;
                }

                // Size and font are based only on the shown guests, not on the hidden ones.
                TischButtonSizeUndFontsizeEinstellen(ListGaesteAnzeigen.Count, ListGaesteAnzeigen.Count > iMaxTischeProSeite);

                Point pointNextTischButtonPosition = new Point(iTischButtonsPadding, iTischButtonsPadding);

                int iRaumButtonNr = 0;
                int iCount = 0;
                // Paging works as in RefreshZimmer: a new page every iMaxTischeProSeite buttons,
                // and a stop once iMaxGaZiBelTiRaeume pages exist.
                for (int i = 0; i < ListGaesteAnzeigen.Count; i++)
                {
                    if (iCount == iMaxTischeProSeite)
                    {
                        iRaumButtonNr++;
                        if (iRaumButtonNr >= iMaxGaZiBelTiRaeume) break;
                        RaumAnlegen(3, false);
                        // The label starts with the first guest of the new page, shortened the
                        // same way as on the first page.
                        switch (iGaesteSortKurzbezSammeltischNachname)
                        {
                            case 0:
                                ListGaesteRaeume[ListGaesteRaeume.Count - 1].ZimmerGastBelTischeButton.Text = ListGaesteAnzeigen[i].KurzBez.PadRight(3, ' ').Substring(0, 3).Trim() + " -" + Environment.NewLine;
                                break;
                            case 1:
                                ListGaesteRaeume[ListGaesteRaeume.Count - 1].ZimmerGastBelTischeButton.Text = ListGaesteAnzeigen[i].Sammeltisch + " -" + Environment.NewLine;
                                break;
                            case 2:
                                ListGaesteRaeume[ListGaesteRaeume.Count - 1].ZimmerGastBelTischeButton.Text = ListGaesteAnzeigen[i].Nachname.PadRight(3, ' ').Substring(0, 3).Trim() + " -" + Environment.NewLine;
                                break;
                        }

                        // When a full page still follows, the label ends with the guest at i +
                        // iMaxTischeProSeite - 1; otherwise it ends with the last shown guest.
                        if (ListGaesteAnzeigen.Count >= (i + iMaxTischeProSeite))
                            switch (iGaesteSortKurzbezSammeltischNachname)
                            {
                                case 0:
                                    ListGaesteRaeume[ListGaesteRaeume.Count - 1].ZimmerGastBelTischeButton.Text += ListGaesteAnzeigen[i + iMaxTischeProSeite - 1].KurzBez.PadRight(3, ' ').Substring(0, 3).Trim();
                                    break;
                                case 1:
                                    ListGaesteRaeume[ListGaesteRaeume.Count - 1].ZimmerGastBelTischeButton.Text += ListGaesteAnzeigen[i + iMaxTischeProSeite - 1].Sammeltisch;
                                    break;
                                case 2:
                                    ListGaesteRaeume[ListGaesteRaeume.Count - 1].ZimmerGastBelTischeButton.Text += ListGaesteAnzeigen[i + iMaxTischeProSeite - 1].Nachname.PadRight(3, ' ').Substring(0, 3).Trim();
                                    break;
                            }
                        else
                            switch (iGaesteSortKurzbezSammeltischNachname)
                            {
                                case 0:
                                    ListGaesteRaeume[ListGaesteRaeume.Count - 1].ZimmerGastBelTischeButton.Text += ListGaesteAnzeigen[ListGaesteAnzeigen.Count - 1].KurzBez.PadRight(3, ' ').Substring(0, 3).Trim();
                                    break;
                                case 1:
                                    ListGaesteRaeume[ListGaesteRaeume.Count - 1].ZimmerGastBelTischeButton.Text += ListGaesteAnzeigen[ListGaesteAnzeigen.Count - 1].Sammeltisch;
                                    break;
                                case 2:
                                    ListGaesteRaeume[ListGaesteRaeume.Count - 1].ZimmerGastBelTischeButton.Text += ListGaesteAnzeigen[ListGaesteAnzeigen.Count - 1].Nachname.PadRight(3, ' ').Substring(0, 3).Trim();
                                    break;
                            }

                        // New page buttons stack under the previous one with the padding between
                        // them.
                        ListGaesteRaeume[ListGaesteRaeume.Count - 1].ZimmerGastBelTischeButton.Top = ListGaesteRaeume[ListGaesteRaeume.Count - 2].ZimmerGastBelTischeButton.Top + ListGaesteRaeume[ListGaesteRaeume.Count - 2].ZimmerGastBelTischeButton.Height + iTischButtonsPadding;
                        ListGaesteRaeume[ListGaesteRaeume.Count - 1].ZimmerGastBelTischeButton.Visible = true;
                        pointNextTischButtonPosition.Y = iTischButtonsPadding;
                        iCount = 0;
                    }
                    // The guest's collective table number serves as the button's table number.
                    // RefreshBelegteTische matches on its integer part.
                    TischAnlegen(0, ListGaesteAnzeigen[i].Sammeltisch, pointNextTischButtonPosition, sizeTischButtons,
                                                                Color.SkyBlue, Color.Black, 0, false, 0, true, false);

                    // Unlike rooms, the guest gets no back reference to its button. The link only
                    // goes from button to guest.
                    ListTische[ListTische.Count - 1].Gast = ListGaesteAnzeigen[i];
                    ListTische[ListTische.Count - 1].TischBeschriften();
                    pointNextTischButtonPosition.X += sizeTischButtons.Width + iTischButtonsPadding;
                    // Wraps to the next row once another button would pass the panel width.
                    if (pointNextTischButtonPosition.X + sizeTischButtons.Width > RaumAktuell.TischPanel.Width)
                    {
                        pointNextTischButtonPosition.X = iTischButtonsPadding;
                        pointNextTischButtonPosition.Y += sizeTischButtons.Height + iTischButtonsPadding;
                    }
                    iCount++;
                }
            }
            catch (Pervasive.Data.SqlClient.PsqlException exc)
            {
                // Errors are shown in a message box, and the method ends with the buttons built so
                // far.
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.EXCEPTION, exc.Message + " \n" + exc.StackTrace, MessageBoxButtons.OK);
            }
            catch (Exception exc)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.EXCEPTION, exc.Message + " \n" + exc.StackTrace, MessageBoxButtons.OK);
            }
            finally
            {
                if (_dr != null && !_dr.IsClosed) _dr.Close();
            }
        }

        #endregion erstellen Gäste

        #region erstellen belegte Tische

        /// <summary>
        /// Rebuilds the occupied-table buttons from kaketisql. Each open table also marks the
        /// matching room and guest buttons as occupied and gets the room or guest linked to it.
        /// </summary>
        private void RefreshBelegteTische()
        {
            // vorhandene Tischbuttons löschen, dabei auch gleich die Referenzliste

            // nur Bel. Tische löschen; Zimmer- u Gästbtn 

            for (int i = 0; i < ListTische.Count; i++)
            {
                // Buttons in occupied-table rooms are removed. All other buttons are reset to not
                // occupied first, so only tables that are still open get marked again below.
                if (ListTische[i].Raum.Raumart == clsRaum.RaumArt.BelegteTische)
                {
                    ListTische[i].DisposeTisch();
                    
                    ListTische.RemoveAt(i);
                    i--;
                }
                else
                {
                    //Zimmer-Btn & Gäste-Btn rücksetzen  (Farbe periodische Erinnerung)und Btn-Höhe setzen
                    ListTische[i].BelegtStatusAendern(false, false, false);
                }
            }
            // vorhandene Räume löschen
            for (int i = 1; i < ListBelTischeRaeume.Count; i++)
            {
                // zuerst den button löschen...
                ListBelTischeRaeume[i].RaumButton.Dispose();

                ListBelTischeRaeume[i].ZimmerGastBelTischeButton.Dispose();

                // ...dann das Panel mit den Tischbuttons...                
                ListBelTischeRaeume[i].TischPanel.Dispose();

                ListBelTischeRaeume.RemoveAt(i);
                i--;
            }

            try
            {
                // Placement starts on the kept first page, and its panel width limits the row
                // wrap.
                RaumAktuell = ListBelTischeRaeume[0];

                cmd.Parameters.Clear();

                sSQL = "SELECT COUNT(ketisqltinr) FROM kaketisql WHERE ketisqlke = ";

                // Table selection by mode: collective mode reads ketisqlke 9999. With
                // bJederAufJedenTisch (and iBedNr not 98 and not practice), tables under 0 are
                // read, and "own tables only" limits them to those opened by iBedNr. Otherwise the
                // operator's own number iBedNr is used. Outside collective mode, 9999 is always
                // excluded.
                if (bSammelmodus)
                {
                    sSQL += "9999";
                }
                else
                {
                    if (bJederAufJedenTisch && iBedNr != 98 && !bBedUebung)
                    {
                        sSQL += "0";
                        if (cbNurEigeneTische.Checked)
                            sSQL += " AND ketisqleroeffvonke = " + iBedNr;
                    }
                    else
                    {
                        // alle x bearbeiten / an allen immer bearbeiten
                        sSQL += iBedNr;
                    }
                    sSQL += " AND ketisqlke != 9999";
                }

                // The count decides button size and paging before any button exists, which is why
                // it is queried separately from the rows.
                cmd.CommandText = sSQL;
                _dr = cmd.ExecuteReader();
                _dr.Read();
                iCountBelTische = 0;
                // COUNT returns one row. The checks leave the count at 0 if there is no row or the
                // value is null.
                if (_dr.HasRows && _dr.GetValue(0) != DBNull.Value) iCountBelTische = Convert.ToInt32(_dr.GetValue(0));
                _dr.Close();

                // With more than one page, the panel is narrowed by the width of panelZiGaBelTi,
                // the area holding the page buttons.
                ListBelTischeRaeume[0].TischPanel.Width = sizePanelLeft.Width - (iCountBelTische > iMaxTischeProSeite ? panelZiGaBelTi.Width : 0);

                TischButtonSizeUndFontsizeEinstellen(iCountBelTische, iCountBelTische > iMaxTischeProSeite);

                Point pointNextTischButtonPosition = new Point(iTischButtonsPadding, iTischButtonsPadding);

                // This query has no ketisqleroeffvonke filter, unlike the count. Every open table
                // can therefore mark its room and guest, while the "own tables only" check further
                // down decides which ones get a button. That keeps the number of buttons equal to
                // the count.
                sSQL = "SELECT CAST(ketisqltinr AS DOUBLE), RTRIM(ketisqlname), ketisqleroeffvonke, RTRIM(ketisqlreart), " +
                    "ketisqldatum, ketisqluhrz, CAST(ketisqlsperrereko AS BIT) " +
                "FROM kaketisql WHERE ketisqlke = ";

                if (bSammelmodus)
                {
                    sSQL += "9999";
                }
                else
                {
                    if (bJederAufJedenTisch && iBedNr != 98 && !bBedUebung) sSQL += "0"; else sSQL += iBedNr;
                    sSQL += " AND ketisqlke != 9999";
                }

                sSQL += " ORDER BY ketisqltinr";

                cmd.CommandText = sSQL;
                _dr = cmd.ExecuteReader();

                // Pages here are labelled by number, starting at "1". The first page button is
                // shifted up for each page beyond five, rounded up. Example: 130 tables at 20 per
                // page gives 6.5; 6.5 - 5 = 1.5, which rounds up to 2 slots.
                if (iCountBelTische > iMaxTischeProSeite)
                {
                    ListBelTischeRaeume[0].ZimmerGastBelTischeButton.Text = "1";
                    ListBelTischeRaeume[0].ZimmerGastBelTischeButton.Visible = true;
                    if ((double)iCountBelTische / iMaxTischeProSeite > 5)
                    {
                        double dCount = (double)iCountBelTische / iMaxTischeProSeite;
                        dCount -= 5;
                        dCount = Math.Ceiling(dCount);
                        ListBelTischeRaeume[0].ZimmerGastBelTischeButton.Top -= ((int)dCount * (ListBelTischeRaeume[0].ZimmerGastBelTischeButton.Height + iTischButtonsPadding));
                        if (ListBelTischeRaeume[0].ZimmerGastBelTischeButton.Top < 3)
                            ListBelTischeRaeume[0].ZimmerGastBelTischeButton.Top = 3;
                    }
                }

                clsZimmer Zimmer = null;
                clsGaeste Gast = null;

                int iCount = 0;

                // iRaumNr is the number of the page being filled, and page 1 already exists. Once
                // it would pass iMaxGaZiBelTiRaeume, the remaining rows are not read.
                int iRaumNr = 1;

                while (_dr.Read())
                {
                    if (iCount == iMaxTischeProSeite)
                    {
                        iRaumNr++;
                        if (iRaumNr > iMaxGaZiBelTiRaeume) break;
                        RaumAnlegen(4, false);
                        ListBelTischeRaeume[ListBelTischeRaeume.Count - 1].ZimmerGastBelTischeButton.Text = iRaumNr.ToString();
                        ListBelTischeRaeume[ListBelTischeRaeume.Count - 1].ZimmerGastBelTischeButton.Top = ListBelTischeRaeume[ListBelTischeRaeume.Count - 2].ZimmerGastBelTischeButton.Top
                           + ListBelTischeRaeume[ListBelTischeRaeume.Count - 2].ZimmerGastBelTischeButton.Height + iTischButtonsPadding;
                        ListBelTischeRaeume[ListBelTischeRaeume.Count - 1].ZimmerGastBelTischeButton.Visible = true;
                        pointNextTischButtonPosition.Y = iTischButtonsPadding;
                        iCount = 0;
                    }
                    //tiefste Datum+Uhrzeit raus suchen, wenns überm Timout ist, buttons rot
                    if (DateTime.ParseExact("20" + _dr.GetValue(4).ToString().PadLeft(6, '0') + _dr.GetValue(5).ToString().PadLeft(4, '0'), "yyyyMMddHHmm", null) < dtTischFarbeTimeout)
                        dtTischFarbeTimeout = DateTime.ParseExact("20" + _dr.GetValue(4).ToString().PadLeft(6, '0') + _dr.GetValue(5).ToString().PadLeft(4, '0'),
                                                                  "yyyyMMddHHmm", null);
                    // True once the table has been open at least iTischFarbeTimeout minutes.
                    // Example: with 30 minutes, a table opened at 10:00 counts at 10:45, because
                    // 10:15 >= 10:00.
                    bool bEinTimeoutReached = DateTime.Now.AddMinutes(iTischFarbeTimeout * -1) >=
                                              DateTime.ParseExact("20" + _dr.GetValue(4).ToString().PadLeft(6, '0') + _dr.GetValue(5).ToString().PadLeft(4, '0'), "yyyyMMddHHmm", null);

                    // Tischstatus
                    foreach (clsTischButton oneTischButton in ListTische)
                    {
                        // Only the integer part of the table number is compared, so a table like
                        // 12.3 matches the room or guest button with 12. The loop stops at the
                        // first match, and that button's guest is kept.
                        if (oneTischButton.Raum.Raumart == clsRaum.RaumArt.Raum || oneTischButton.Raum.Raumart == clsRaum.RaumArt.Gaeste)
                        {
                            if (Math.Floor(oneTischButton.TischNr) == Math.Floor(_dr.GetDouble(0)))
                            {
                                // The second argument is true when bJederAufJedenTisch is active
                                // and another operator opened the table.
                                oneTischButton.BelegtStatusAendern(true, bJederAufJedenTisch && Convert.ToInt32(_dr.GetValue(2)) != iBedNr, bEinTimeoutReached);
                                Gast = oneTischButton.Gast;
                                break;
                            }
                        }
                    }
                    // Zimmer
                    if (_dr.GetString(3) != string.Empty && _dr.GetString(3).StartsWith("+"))
                    {
                        double dblZimmerNachkomma = double.Parse(_dr.GetString(3).Substring(1)) / 10;
                        foreach (clsZimmer oneZimmer in ListZimmer)
                        {
                            if (oneZimmer.ZimmerNrNachkomma == dblZimmerNachkomma)
                            {
                                // Room buttons exist only with the room overview. Without it, the
                                // room is still linked to the table but nothing is marked.
                                if (bZimmerUebersicht) oneZimmer.TischButton.BelegtStatusAendern(true, bJederAufJedenTisch && Convert.ToInt32(_dr.GetValue(2)) != iBedNr, bEinTimeoutReached);
                                Zimmer = oneZimmer;
                                break;
                            }
                        }
                    }

                    // Only tables opened by iBedNr get a button when both bJederAufJedenTisch and
                    // "own tables only" are active. Otherwise every row does. Rows without a
                    // button have still updated the room and guest buttons above.
                    if (!bJederAufJedenTisch || !cbNurEigeneTische.Checked || Convert.ToInt32(_dr.GetValue(2)) == iBedNr)
                    {
                        TischAnlegen(0, _dr.GetDouble(0), pointNextTischButtonPosition, sizeTischButtons, Color.White, Color.White, 0, false, 0, true ,false);

                        ListTische[ListTische.Count - 1].TischNr = _dr.GetDouble(0);
                        ListTische[ListTische.Count - 1].TischName = _dr.GetString(1);
                        ListTische[ListTische.Count - 1].Zimmer = Zimmer;
                        // With neither room nor guest found, the table is matched against the
                        // hidden guests by collective table number. For example, table 40.2 is
                        // matched against Sammeltisch 40.
                        if (Zimmer == null && Gast == null)
                        {
                            //Sammelkonto ohne Gast = StammG
                            foreach (clsGaeste oneGast in ListGaesteNichtAnzeigen)
                            {
                                if (oneGast.Sammeltisch == Math.Floor(ListTische[ListTische.Count - 1].TischNr))
                                {
                                    ListTische[ListTische.Count - 1].Gast = oneGast;
                                    break;
                                }
                            }
                        }
                        else
                        {
                            // Here Gast may still be null when only a room was found; the room
                            // link was set above.
                            ListTische[ListTische.Count - 1].Gast = Gast;
                        }
                        ListTische[ListTische.Count - 1].TischBeschriften();
                        // The white colours passed when the button was created are replaced by the
                        // occupied state set here, which includes the timeout flag.
                        ListTische[ListTische.Count - 1].BelegtStatusAendern(true, bJederAufJedenTisch && Convert.ToInt32(_dr.GetValue(2)) != iBedNr, bEinTimeoutReached);
                        pointNextTischButtonPosition.X += sizeTischButtons.Width + iTischButtonsPadding;
                        if (pointNextTischButtonPosition.X + sizeTischButtons.Width > RaumAktuell.TischPanel.Width)
                        {
                            pointNextTischButtonPosition.X = iTischButtonsPadding;
                            pointNextTischButtonPosition.Y += sizeTischButtons.Height + iTischButtonsPadding;
                        }
                        iCount++;
                    }

                    // Both references are reset for each row, so a match from one table doesn't
                    // carry over to the next.
                    Zimmer = null;
                    Gast = null;
                }
                _dr.Close();
            }
            catch (Pervasive.Data.SqlClient.PsqlException exc)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.EXCEPTION, exc.Message + " \n" + exc.StackTrace, MessageBoxButtons.OK);
            }
            catch (Exception exc)
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.EXCEPTION, exc.Message + " \n" + exc.StackTrace, MessageBoxButtons.OK);
            }
            finally
            {
                if (_dr != null && !_dr.IsClosed) _dr.Close();
            }
        }

        #endregion erstellen belegte Tische

        /// <summary>
        /// Reacts to "own tables only": notes the input time, resets the current page button
        /// colours, rebuilds the occupied tables if bRefreshBelTische is set, and then opens the
        /// first occupied-table page.
        /// </summary>
        private void cbNurEigeneTische_CheckedChanged(object sender, EventArgs e)
        {
            dtInput = DateTime.Now;
            if (RaumAktuell != null)
                RaumAktuell.ChangeRaumButtonColors(false, false);
            if (bRefreshBelTische)
            {
                RefreshBelegteTische();
            }
            
            // Calls the click handler directly with the first page's RaumButton, so the first page
            // is shown. It runs even when no rebuild took place.
            btnRaum_Click(ListBelTischeRaeume[0].RaumButton, new EventArgs());
        }
    }
}

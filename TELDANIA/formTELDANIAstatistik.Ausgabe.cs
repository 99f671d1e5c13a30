/*
 * Turns the filter settings of the statistics form into a Stimulsoft report about goods receipts,
 * external transfers or internal warehouse transfers. Ausgabe first checks the date range and the
 * supplier, article, article-code and product-group lists, then the other selections; it leaves
 * the parsed lists in form fields, and any failure sets focus and stops. It then picks a report
 * template by mode and removes bands from it. It builds one query, or two for documents per
 * product group, by appending filter terms and ? markers in a fixed order, and fills the shared
 * DataSet _ds through _da and cmd. The fetched rows are reshaped in memory (dates converted,
 * neighbouring rows merged, lookups and unit splits added) before the report is bound and
 * previewed or printed.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using kalog;
using Stimulsoft.Report;
using Stimulsoft.Report.Components;
using System.Drawing.Printing;
using System.IO;
using XTextBox;
using kahelp;
using Infragistics.Win.UltraWinEditors;
using Pervasive.Data.SqlClient;
using Infragistics.Win.UltraWinListView;
using System.Text.RegularExpressions;

namespace TELDANIA
{
    public partial class formTELDANIAstatistik : Form
    {
        #region Stimulsoft Report Ausgabe

        /// <summary>
        /// Does the whole output in one pass. Each filter control is checked in turn, and the first
        /// problem ends the run with a message or just with focus on the control. Only then are the
        /// SQL built, _ds filled, the rows reshaped and the report rendered. Each validation step
        /// leaves its parsed values in form fields (iArrayLief, iArrayArtikel, sArrayArtikelKZ2,
        /// iArrayWG). The filter-building part further down reads those fields, so the two halves
        /// must stay in step when either is changed.
        /// </summary>
        private void Ausgabe()
        {
            // A missing date, or a start after the end, only moves focus to the start date; no
            // message is shown and nothing else runs.
            if (udtDatumVon.Value == null || udtDatumBis.Value == null || udtDatumVon.DateTime > udtDatumBis.DateTime)
                udtDatumVon.Focus();
            else
            {
                //0-Lieferantenwerte
                if (tbLief.Enabled && tbLief.Text.Trim() != String.Empty)
                {
                    // Writing the trimmed text back means the later filter step, which only tests
                    // for non-empty Text, sees exactly the value validated here.
                    tbLief.Text = tbLief.Text.Trim();
                    // Clears what a previous run left in these fields; both arrays are replaced
                    // below when the pattern matches.
                    if (sArrayLief != null) Array.Clear(sArrayLief, 0, sArrayLief.GetLength(0));
                    if (iArrayLief != null) Array.Clear(iArrayLief, 0, iArrayLief.GetLength(0));
                    // Accepts comma-separated entries, each a number or a number-number range,
                    // with spaces allowed around every token. For example "3, 10 - 20,25" passes,
                    // while "3,,4", "-5" or "a" fail and get the sMessageFormat message.
                    if (Regex.IsMatch(tbLief.Text, @"^\s*\d+\s*(\-\s*\d+\s*)?(\,\s*\d+\s*(\-\s*\d+\s*)?)*$"))
                    {
                        // Spaces are removed first so that Split and the hyphen test work on bare
                        // tokens: "3, 10 - 20" becomes "3,10-20" and splits into "3" and "10-20".
                        sLief = tbLief.Text.Replace(" ", String.Empty);
                        sArrayLief = sLief.Split(',');
                        // Row i holds entry i. Column 0 is the single value or the range start,
                        // and column 1 is the range end, or -1 for a single value. The -1 marker
                        // is what all later code tests to tell single values from ranges.
                        iArrayLief = new int[sArrayLief.GetLength(0), 2];
                        for (int i = 0; i < sArrayLief.GetLength(0); i++)
                        {
                            // The pattern allows at most one hyphen per entry, so a hyphen here
                            // always separates a range start from its end.
                            if (sArrayLief[i].Contains("-"))
                            {
                                // Splits at the hyphen: "10-20" gives 10 in column 0 and 20 in
                                // column 1. The pattern guarantees digit runs on both sides.
                                iArrayLief[i, 0] = Int32.Parse(sArrayLief[i].Substring(0, sArrayLief[i].IndexOf("-")));
                                iArrayLief[i, 1] = Int32.Parse(sArrayLief[i].Substring(sArrayLief[i].IndexOf("-") + 1));
                            }
                            else
                            {
                                iArrayLief[i, 0] = Int32.Parse(sArrayLief[i]);
                                // -1 cannot clash with a real value, because the pattern admits no
                                // minus sign in front of a number.
                                iArrayLief[i, 1] = -1;
                            }
                        }
                        for (int i = 0; i < iArrayLief.GetLength(0); i++)
                        {
                            // A range must strictly increase, so "5-5" and "9-3" are refused;
                            // single entries carry -1 in column 1 and skip this test.
                            if (iArrayLief[i, 1] > -1 && iArrayLief[i, 1] <= iArrayLief[i, 0])
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Bei Bereichsangaben muss der Bis-Wert größer sein als der Von-Wert", MessageBoxButtons.OK);
                                tbLief.Focus();
                                return;
                            }

                            // The upper bound comes from help.MaxLieferanten and applies to both
                            // ends of a range. Unlike the article and product-group lists,
                            // suppliers get no zero or ordering check here, so "0" or "9,3" pass.
                            if (iArrayLief[i, 0] > formTELDANIA.help.MaxLieferanten || iArrayLief[i, 1] > formTELDANIA.help.MaxLieferanten)
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Max. Wert Lieferant = " + 
                                    formTELDANIA.help.MaxLieferanten, MessageBoxButtons.OK);
                                tbLief.Focus();
                                return;
                            }
                        }
                    }
                    else
                    {
                        // Text that fails the pattern gets the shared format message held in
                        // sMessageFormat.
                        formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, sMessageFormat, MessageBoxButtons.OK);
                        tbLief.Focus();
                        return;
                    }
                }
                else
                {
                    // A disabled or blank field is reset to empty, which the filter step later
                    // reads as no supplier restriction.
                    tbLief.Text = String.Empty;
                }

                //1-Artikelwerte
                if (tbArtikel.Enabled && tbArtikel.Text.Trim() != String.Empty)
                {
                    tbArtikel.Text = tbArtikel.Text.Trim();
                    if (sArrayArtikel != null) Array.Clear(sArrayArtikel, 0, sArrayArtikel.GetLength(0));
                    if (iArrayArtikel != null) Array.Clear(iArrayArtikel, 0, iArrayArtikel.GetLength(0));
                    // Uses the same list pattern as the supplier field; the loop below adds zero,
                    // ordering and overlap rules and a fixed maximum.
                    if (Regex.IsMatch(tbArtikel.Text, @"^\s*\d+\s*(\-\s*\d+\s*)?(\,\s*\d+\s*(\-\s*\d+\s*)?)*$"))
                    {
                        sArtikel = tbArtikel.Text.Replace(" ", String.Empty);
                        sArrayArtikel = sArtikel.Split(',');
                        iArrayArtikel = new int[sArrayArtikel.GetLength(0), 2];
                        for (int i = 0; i < sArrayArtikel.GetLength(0); i++)
                        {
                            if (sArrayArtikel[i].Contains("-"))
                            {
                                iArrayArtikel[i, 0] = Int32.Parse(sArrayArtikel[i].Substring(0, sArrayArtikel[i].IndexOf("-")));
                                iArrayArtikel[i, 1] = Int32.Parse(sArrayArtikel[i].Substring(sArrayArtikel[i].IndexOf("-") + 1));
                            }
                            else
                            {
                                iArrayArtikel[i, 0] = Int32.Parse(sArrayArtikel[i]);
                                iArrayArtikel[i, 1] = -1;
                            }
                        }
                        for (int i = 0; i < iArrayArtikel.GetLength(0); i++)
                        {
                            // Zero is refused as a single value, a range start or a range end. The
                            // -1 marker of single entries is never zero, so it does not trigger
                            // this.
                            if (iArrayArtikel[i, 0] == 0 || iArrayArtikel[i, 1] == 0)
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "0-Werte sind nicht zulässig", MessageBoxButtons.OK);
                                tbArtikel.Focus();
                                return;
                            }

                            if (iArrayArtikel[i, 1] > -1 && iArrayArtikel[i, 1] <= iArrayArtikel[i, 0])
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Bei Bereichsangaben muss der Bis-Wert größer sein als der Von-Wert", MessageBoxButtons.OK);
                                tbArtikel.Focus();
                                return;
                            }

                            // Each entry is compared only with its direct predecessor, so
                            // ascending order plus these two checks is what rules out overlaps
                            // across the whole list.
                            if (i > 0)
                            {
                                // After a single value the next entry must start above it, so
                                // "8,3" or "8,8-10" is refused here.
                                if (iArrayArtikel[i - 1, 1] == -1 && !(iArrayArtikel[i, 0] > iArrayArtikel[i - 1, 0]))
                                {
                                    formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Artikel müssen in aufsteigender Reihenfolge angeführt werden", MessageBoxButtons.OK);
                                    tbArtikel.Focus();
                                    return;
                                }

                                // After a range the next entry must start above the range end:
                                // "1-10,5" is refused as an overlap, while "1-10,11" passes.
                                if (iArrayArtikel[i - 1, 1] > -1 && !(iArrayArtikel[i, 0] > iArrayArtikel[i - 1, 1]))
                                {
                                    formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Überschneidung bei Artikelbereichen", MessageBoxButtons.OK);
                                    tbArtikel.Focus();
                                    return;
                                }
                            }

                            // Article numbers are limited to 99999 at both ends of a range.
                            if (iArrayArtikel[i, 0] > 99999 || iArrayArtikel[i, 1] > 99999)
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Max. Wert Artikel = 99999", MessageBoxButtons.OK);
                                tbArtikel.Focus();
                                return;
                            }
                        }
                    }
                    else
                    {
                        formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, sMessageFormat, MessageBoxButtons.OK);
                        tbArtikel.Focus();
                        return;
                    }
                }
                else
                {
                    tbArtikel.Text = String.Empty;
                }

                //2-Artikel-Kennzeichenwerte
                if (tbArtikelKZ.Enabled && tbArtikelKZ.Text.Trim() != String.Empty)
                {
                    tbArtikelKZ.Text = tbArtikelKZ.Text.Trim();
                    if (sArrayArtikelKZ != null) Array.Clear(sArrayArtikelKZ, 0, sArrayArtikelKZ.GetLength(0));
                    if (sArrayArtikelKZ2 != null) Array.Clear(sArrayArtikelKZ2, 0, sArrayArtikelKZ2.GetLength(0));
                    // Allows only digits, the upper-case letters of the character class, hyphen,
                    // comma and space. Lower-case input fails the pattern, so codes must be typed
                    // in upper case.
                    if (Regex.IsMatch(tbArtikelKZ.Text, @"^[0-9A-ZÄ-Ü-, ]+$"))
                    {
                        sArtikelKZ = tbArtikelKZ.Text.Replace(" ", String.Empty);
                        //Wenn pot. Bindestrich-Fehler im String-Fehler in Methode
                        if (Check_string_field_is_incorrect(sArtikelKZ))
                        {
                            // A true result from Check_string_field_is_incorrect ends the run with
                            // focus on this field; no message is raised at this point.
                            tbArtikelKZ.Focus();
                            return;
                        }

                        // bBindestrich records whether a hyphen has already appeared in the
                        // current comma-separated item, and each comma resets it. A second hyphen
                        // before the next comma is refused, so "A-B-C" fails while "A-B,C-D"
                        // passes.
                        bBindestrich = false;
                        foreach (char c in sArtikelKZ)
                        {
                            if (bBindestrich && c == '-')
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, sMessageFormat, MessageBoxButtons.OK);
                                tbArtikelKZ.Focus();
                                return;
                            }

                            if (c == '-')
                                bBindestrich = true;
                            if (c == ',')
                                bBindestrich = false;
                        }

                        // Uses the same two-column layout as the numeric lists, but holds strings;
                        // an empty string in column 1 plays the role of -1 and marks a single
                        // code.
                        sArrayArtikelKZ = sArtikelKZ.Split(',');
                        sArrayArtikelKZ2 = new String[sArrayArtikelKZ.GetLength(0), 2];
                        for (int i = 0; i < sArrayArtikelKZ.GetLength(0); i++)
                        {
                            if (sArrayArtikelKZ[i].Contains("-"))
                            {
                                sArrayArtikelKZ2[i, 0] = sArrayArtikelKZ[i].Substring(0, sArrayArtikelKZ[i].IndexOf("-"));
                                sArrayArtikelKZ2[i, 1] = sArrayArtikelKZ[i].Substring(sArrayArtikelKZ[i].IndexOf("-") + 1);
                            }
                            else
                            {
                                sArrayArtikelKZ2[i, 0] = sArrayArtikelKZ[i];
                                sArrayArtikelKZ2[i, 1] = String.Empty;
                            }

                            // Each code, and each end of a range, may have at most four
                            // characters: "ABCD" passes, "ABCDE" is refused.
                            if (sArrayArtikelKZ2[i, 0].Length > 4 || sArrayArtikelKZ2[i, 1].Length > 4)
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Artikel-Kennzeichen darf max. vierstellig sein", MessageBoxButtons.OK);
                                tbArtikelKZ.Focus();
                                return;
                            }
                        }

                        for (int i = 0; i < sArrayArtikelKZ2.GetLength(0); i++)
                        {
                            // Codes are compared as text with String.Compare, not as numbers, so
                            // order follows string sorting. A range "9-10" is refused, because "9"
                            // sorts after "10".
                            if (sArrayArtikelKZ2[i, 1] != String.Empty && String.Compare(sArrayArtikelKZ2[i, 0], sArrayArtikelKZ2[i, 1]) > -1)
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Bei Bereichsangaben muss der Bis-Wert größer sein als der Von-Wert", MessageBoxButtons.OK);
                                tbArtikelKZ.Focus();
                                return;
                            }

                            if (i > 0)
                            {
                                // After a single code the next entry must sort strictly after it,
                                // so "B,A" and "A,A" fail here.
                                if (sArrayArtikelKZ2[i - 1, 1] == String.Empty && String.Compare(sArrayArtikelKZ2[i - 1, 0], sArrayArtikelKZ2[i, 0]) > -1)
                                {
                                    formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Artikel-Kennzeichen müssen in aufsteigender Reihenfolge angeführt werden",
                                        MessageBoxButtons.OK);
                                    tbArtikelKZ.Focus();
                                    return;
                                }

                                // After a range the next entry must sort after the range end, so
                                // "A-C,B" fails as overlapping.
                                if (sArrayArtikelKZ2[i - 1, 1] != String.Empty && String.Compare(sArrayArtikelKZ2[i - 1, 1], sArrayArtikelKZ2[i, 0]) > -1)
                                {
                                    formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Überschneidung bei Artikel-Kennzeichen-Bereichen", MessageBoxButtons.OK);
                                    tbArtikelKZ.Focus();
                                    return;
                                }
                            }
                        }
                    }
                    else
                    {
                        formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, sMessageFormat, MessageBoxButtons.OK);
                        tbArtikelKZ.Focus();
                        return;
                    }
                }
                else
                {
                    tbArtikelKZ.Text = String.Empty;
                }

                //3-Warengruppenwerte
                if (tbWG.Enabled && tbWG.Text.Trim() != String.Empty)
                {
                    tbWG.Text = tbWG.Text.Trim();
                    if (sArrayWG != null) Array.Clear(sArrayWG, 0, sArrayWG.GetLength(0));
                    if (iArrayWG != null) Array.Clear(iArrayWG, 0, iArrayWG.GetLength(0));
                    // Product groups use the same pattern and the same zero, range, ordering and
                    // overlap rules as articles; only the maximum differs.
                    if (Regex.IsMatch(tbWG.Text, @"^\s*\d+\s*(\-\s*\d+\s*)?(\,\s*\d+\s*(\-\s*\d+\s*)?)*$"))
                    {
                        sWG = tbWG.Text.Replace(" ", String.Empty);
                        sArrayWG = sWG.Split(',');
                        iArrayWG = new int[sArrayWG.GetLength(0), 2];
                        for (int i = 0; i < sArrayWG.GetLength(0); i++)
                        {
                            if (sArrayWG[i].Contains("-"))
                            {
                                iArrayWG[i, 0] = Int32.Parse(sArrayWG[i].Substring(0, sArrayWG[i].IndexOf("-")));
                                iArrayWG[i, 1] = Int32.Parse(sArrayWG[i].Substring(sArrayWG[i].IndexOf("-") + 1));
                            }
                            else
                            {
                                iArrayWG[i, 0] = Int32.Parse(sArrayWG[i]);
                                iArrayWG[i, 1] = -1;
                            }
                        }
                        for (int i = 0; i < iArrayWG.GetLength(0); i++)
                        {
                            if (iArrayWG[i, 0] == 0 || iArrayWG[i, 1] == 0)
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "0-Werte sind nicht zulässig", MessageBoxButtons.OK);
                                tbWG.Focus();
                                return;
                            }

                            if (iArrayWG[i, 1] > -1 && iArrayWG[i, 1] <= iArrayWG[i, 0])
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Bei Bereichsangaben muss der Bis-Wert größer sein als der Von-Wert", MessageBoxButtons.OK);
                                tbWG.Focus();
                                return;
                            }

                            // Compares only with the previous entry, exactly as for articles:
                            // after "5" the next start must exceed 5, and after "5-9" it must
                            // exceed 9.
                            if (i > 0)
                            {
                                if (iArrayWG[i - 1, 1] == -1 && !(iArrayWG[i, 0] > iArrayWG[i - 1, 0]))
                                {
                                    formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Warengruppen müssen in aufsteigender Reihenfolge angeführt werden", MessageBoxButtons.OK);
                                    tbWG.Focus();
                                    return;
                                }

                                if (iArrayWG[i - 1, 1] > -1 && !(iArrayWG[i, 0] > iArrayWG[i - 1, 1]))
                                {
                                    formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Überschneidung bei Warengruppen-Bereichen",
                                        MessageBoxButtons.OK);
                                    tbWG.Focus();
                                    return;
                                }
                            }

                            // Product group numbers are limited to 99 at both ends of a range.
                            if (iArrayWG[i, 0] > 99 || iArrayWG[i, 1] > 99)
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Max. Wert Warengruppe = 99", MessageBoxButtons.OK);
                                tbWG.Focus();
                                return;
                            }
                        }
                    }
                    else
                    {
                        formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, sMessageFormat, MessageBoxButtons.OK);
                        tbWG.Focus();
                        return;
                    }
                }
                else
                {
                    tbWG.Text = String.Empty;
                }

                //1- Lagerwerte
                if (uDropDownBtnLager.Enabled && uDropDownBtnLager.Text == "Lager: Keine")
                {
                    // The button text "Lager: Keine" means no warehouse is ticked, so output stops
                    // with focus on the button and no message.
                    uDropDownBtnLager.Focus();
                    return;
                }

                //1a-Lagerwerte UmbuIntern
                if (rbUmbuIntern.Checked)
                {
                    // Index 0 of the from and to combos stands for all warehouses, as the protocol
                    // text below shows. The same specific warehouse on both sides is refused,
                    // while "all" on both sides passes.
                    if (uceLagerVon.SelectedIndex > 0 && uceLagerVon.SelectedIndex == uceLagerAuf.SelectedIndex)
                    {
                        uceLagerAuf.Focus();
                        return;
                    }
                }

                //1b-Betriebswerte UmbuExtern
                if (rbUmbuExtern.Checked)
                {
                    // The same rule applies to the branch combos of external transfers.
                    if (uceBetriebVon.SelectedIndex > 0 && uceBetriebVon.SelectedIndex == uceBetriebAuf.SelectedIndex)
                    {
                        uceBetriebAuf.Focus();
                        return;
                    }
                }

                //4-Karten
                if (bKeineKarten)
                {
                    // When bKeineKarten is set, the card dropdown is opened so a card can be
                    // ticked straight away.
                    formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Es muss mind. eine Karte ausgewählt sein", MessageBoxButtons.OK);
                    uDropDownBtnKarten.DropDown();
                    return;
                }

                //5-Rechnungsmerkmale
                if (!ucbRgOffen.Checked && !ucbRgBezahlt.Checked)
                {
                    // Two unticked invoice boxes would select nothing, so at least one is
                    // required. With both ticked, no paid/open condition is added later.
                    ucbRgOffen.Focus();
                    return;
                }

                //6-Pflicht-Warenhauptgruppenwarenhauptgruppe
                if (rbUmbuIntern.Checked && uceUmbuInternKomp.SelectedIndex == (int)LagerUmbuInternKomprimierung.Warenhauptgruppe)
                {
                    // Compression by main product group is allowed only when
                    // help.WarenhauptgruppenOK() returns true; the message spells out the
                    // condition it stands for.
                    if (!formTELDANIA.help.WarenhauptgruppenOK())
                    {
                        formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Komprimierung nach Warenhauptgruppen nicht möglich: \nAlle WG müssen auf eine Hauptgruppe zugeordnet sein. \nIn einer Hauptgruppe dürfen sich nur WG mit jeweils gleichem Steuersatz befinden.", MessageBoxButtons.OK);
                        return;
                    }
                }

                // Any text other than "Lager: Alle" means a restricted selection, since "Lager:
                // Keine" was already refused above; the ticked warehouses are collected from the
                // list view below.
                bool bLager = uDropDownBtnLager.Enabled && uDropDownBtnLager.Text != "Lager: Alle"; //Prüfe, ob Lager eingeschränkt werden soll
                List<string> sListLag = new List<string>(); //Enthält die ausgewählten Lager

                // The template name depends on the mode: receipts and external transfers choose by
                // list type, and internal transfers choose by compression level. If no branch
                // matches, only the directory path remains, File.Exists is false for it, and the
                // "Datei nicht vorhanden" message appears.
                sFileName = formTELDANIA.sReportPath + "\\";

                //Externe Umbuchungen
                if (rbWareneingaenge.Checked || rbUmbuExtern.Checked)
                {
                    // Article compression and the supplier-article list share one template; the
                    // bands removed further down tell them apart.
                    if (rbArtikelKomp.Checked || rbLieferantArtikel.Checked)
                        sFileName += "DA4_WareneingangLieferantArtikel.mrt";

                    if (rbBelegeWG.Checked)
                        sFileName += "DA4_WareneingangBelegeWarengruppen.mrt";

                    if (rbEingangLieferant.Checked)
                        sFileName += "DA4_WareneingangProLieferant.mrt";
                }

                //Interne Umbuchungen
                if (rbUmbuIntern.Checked)
                {
                    if (uceUmbuInternKomp.SelectedIndex == (int)LagerUmbuInternKomprimierung.Artikel)
                        sFileName += "DA4_WareneingangLieferantArtikel.mrt";

                    if (uceUmbuInternKomp.SelectedIndex == (int)LagerUmbuInternKomprimierung.Warengruppe)
                        sFileName += "DA4_WareneingangUmbuInternWG.mrt";

                    if (uceUmbuInternKomp.SelectedIndex == (int)LagerUmbuInternKomprimierung.Warenhauptgruppe)
                        sFileName += "DA4_WareneingangUmbuInternWG_Haupt.mrt";
                }

                if (!File.Exists(sFileName))
                    formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Datei nicht vorhanden: " + sFileName, MessageBoxButtons.OK);
                else
                {
                    if (bLager)
                    {
                        // The first list item (index 0) is skipped. Each ticked item after it
                        // contributes its Key text, which is zero-padded to two characters when
                        // the SQL is built.
                        foreach (UltraListViewItem ulvi in ulvLager.Items)
                        {
                            if (ulvi.Index == 0)
                                continue;

                            if (ulvi.CheckState == CheckState.Checked)
                                sListLag.Add(ulvi.Key);
                        }
                    }

                    // Both filter descriptions start empty and grow by one line per active filter.
                    // They end up in the StatischeFelder table for the report header.
                    sFilterKriterien = String.Empty;
                    sFilterWerte = String.Empty;

                    // A fresh report is loaded from the template on every run, so bands removed
                    // below affect only this run.
                    rpt = new StiReport();
                    rpt.Load(sFileName);

                    lblAusgabe.Text = "Lese Daten...";
                    // DoEvents lets the label repaint before the long-running work starts.
                    Application.DoEvents();

                    //Lagergruppierung
                    if (!ucbLagerGrupp.Checked)
                    {
                        // Without warehouse grouping, the warehouse group header and footer bands
                        // are removed. Each removal has its own try, so a template lacking one
                        // band still loses the other.
                        try
                        {
                            rpt.Pages[0].Components.Remove(rpt.Pages[0].Components["GruppenkopfLager"]);
                        }
                        catch { }
                        try
                        {
                            rpt.Pages[0].Components.Remove(rpt.Pages[0].Components["GruppenfussLager"]);
                        }
                        catch { }
                    }

                    //Artikelbezeichnung aus Historie
                    if (rbArbezHist.Checked && (((rbWareneingaenge.Checked || rbUmbuExtern.Checked) && (rbArtikelKomp.Checked || rbLieferantArtikel.Checked)) || rbUmbuIntern.Checked))
                    {
                        // With historic article descriptions, the article group condition gets
                        // {kawpsql.ArtikelBez} appended, so rows of one article with different
                        // stored descriptions form separate groups. Any failure, such as a
                        // template without that band, is ignored.
                        try
                        {
                            StiGroupConditionExpression sgce = ((StiGroupHeaderBand)rpt.Pages[0].Components["GruppenkopfArtikel"]).Condition;
                            sgce.Value += "{kawpsql.ArtikelBez}";
                        }
                        catch { }
                    }

                    //Zeigt die Lagergruppe im UB-Protokoll nicht an
                    if ((rbWareneingaenge.Checked || rbUmbuExtern.Checked) && (rbArtikelKomp.Checked || rbLieferantArtikel.Checked))
                    {
                        // For article lists of receipts or external transfers, the bands for
                        // internal-transfer warehouses are removed from the template that internal
                        // transfers by article also use.
                        try
                        {
                            rpt.Pages[0].Components.Remove(rpt.Pages[0].Components["GruppenkopfLagerUmbuIntern"]);
                        }
                        catch { }
                        try
                        {
                            rpt.Pages[0].Components.Remove(rpt.Pages[0].Components["GruppenfussLagerUmbuIntern"]);
                        }
                        catch { }
                    }

                    //Bei Artikelkomprimierung bzw. bei interner Umbuchung wird der Lieferant im Kopf- Fußband nicht genutzt
                    if ((rbWareneingaenge.Checked || rbUmbuExtern.Checked) && rbArtikelKomp.Checked || rbUmbuIntern.Checked)
                    {
                        // && binds tighter than ||, so this reads: (receipts or external
                        // transfers) with article compression, or any internal transfer. In those
                        // cases the supplier header and footer bands are removed.
                        try
                        {
                            rpt.Pages[0].Components.Remove(rpt.Pages[0].Components["GruppenkopfLief"]);
                        }
                        catch { }
                        try
                        {
                            rpt.Pages[0].Components.Remove(rpt.Pages[0].Components["GruppenfussLief"]);
                        }
                        catch { }
                    }

                    //ProtokollArt ausgeben
                    sProtokollArt = String.Empty;
                    // sProtokollArt is built line by line for the report header, e.g. "Umbuchungen
                    // intern von Lager 2 auf [alle Lager]" followed by the compression text on a
                    // new line.
                    if (rbWareneingaenge.Checked)
                    {
                        sProtokollArt += "Warenein-/ausgänge";
                    }

                    if (rbUmbuIntern.Checked)
                    {
                        sProtokollArt += "Umbuchungen intern von ";
                        if (uceLagerVon.SelectedIndex == 0)
                            sProtokollArt += "[alle Lager]";
                        else
                            sProtokollArt += "Lager " + uceLagerVon.Value;
                        sProtokollArt += " auf ";
                        if (uceLagerAuf.SelectedIndex == 0)
                            sProtokollArt += "[alle Lager]";
                        else
                            sProtokollArt += "Lager " + uceLagerAuf.Value;
                        sProtokollArt += Environment.NewLine + uceUmbuInternKomp.Text;
                    }

                    if (rbUmbuExtern.Checked)
                    {
                        sProtokollArt += "Umbuchungen extern von ";
                        if (uceBetriebVon.SelectedIndex == 0)
                            sProtokollArt += "[alle Betriebe]";
                        else
                            sProtokollArt += "Betrieb " + uceBetriebVon.Value;
                        sProtokollArt += " auf ";
                        if (uceBetriebAuf.SelectedIndex == 0)
                            sProtokollArt += "[alle Betriebe]";
                        else
                            sProtokollArt += "Betrieb " + uceBetriebAuf.Value;
                    }

                    if (rbArtikelKomp.Checked)
                        sProtokollArt += Environment.NewLine + rbArtikelKomp.Text;
                    if (rbLieferantArtikel.Checked)
                        sProtokollArt += Environment.NewLine + rbLieferantArtikel.Text;
                    if (rbBelegeWG.Checked)
                        sProtokollArt += Environment.NewLine + rbBelegeWG.Text;
                    if (rbEingangLieferant.Checked)
                        sProtokollArt += Environment.NewLine + rbEingangLieferant.Text;

                    if (ucbLagerGrupp.Checked)
                        sProtokollArt += Environment.NewLine + ucbLagerGrupp.Text;

                    // Reached only when exactly one invoice box is ticked, because both unticked
                    // was refused earlier; it adds either "offene Rechnungen" or "bezahlte
                    // Rechnungen".
                    if (!ucbRgBezahlt.Checked || !ucbRgOffen.Checked)
                    {
                        sProtokollArt += Environment.NewLine;
                        if (ucbRgOffen.Checked)
                            sProtokollArt += "offene Rechnungen";
                        if (ucbRgBezahlt.Checked)
                            sProtokollArt += "bezahlte Rechnungen";
                    }

                    if (rbLieferantArtikel.Checked && ucbLieferantArtikelKomp.Checked)
                        sProtokollArt += ", Artikel komprimiert";

                    //SQL-Statements
                    //Wareneingänge + Ausgänge + externe Umbuchungen
                    if ((rbWareneingaenge.Checked || rbUmbuExtern.Checked))
                    {
                        //Lieferantenartikelliste
                        if (rbLieferantArtikel.Checked)
                        {
                            // The supplier-article list gives one row per line in kawpsql, without
                            // aggregation, joined to supplier, article and the first
                            // article-extension row. Gebinde and Einzelpreis start as 0
                            // placeholders and are filled after the fetch.
                            sSQL = "SELECT wpdatum, CAST(wplinr AS INT) AS LieferantNr, ISNULL(RTRIM(lisqlname), '') AS LieferantName, CAST(wparnr AS INT) AS ArtikelNr, ";

                            if (rbArbezArtikelstamm.Checked)
                                sSQL += "ISNULL(RTRIM(arbez), 'Artikel fehlt') AS ArtikelBez, ";
                            else
                                sSQL += "RTRIM(wparbez) AS ArtikelBez, ";

                            sSQL += "ISNULL(CAST(arxwgnr AS INT), 99) AS WG, CAST(0 AS INT) AS Gebinde, wpmengeinant AS Einheiten, ISNULL(CAST(arinhalt AS DOUBLE), 1) AS Inhalt, ISNULL(RTRIM(areinheit), 'ST') AS EinheitInhalt, ISNULL(RTRIM(areinheitoffen), 'ST') AS EinheitOffen, " +
                                "ISNULL(RTRIM(arme), '') AS Mengeneinheit, ISNULL((SELECT CAST(arlaeinheitengebinde AS INT) FROM " + formTELDANIA.help.DB_NameEX_AR + "kaarlasql WHERE arlanr = wparnr AND arlalagernr = wzlanrx), 0) AS EinhProGebinde, CAST(wpnetto AS DOUBLE) AS Netto, CAST(0 AS DOUBLE) AS Einzelpreis, ";

                            // Without warehouse grouping, LagerNr and LagerBez become constants,
                            // so the report always sees the same columns. The CASE turns the
                            // stored code '00' into number 0 and the label "Hauptlager".
                            if (ucbLagerGrupp.Checked)
                                sSQL += "CAST(CASE wzlanrx WHEN '00' THEN 0 ELSE wzlanrx END AS INT) AS LagerNr, CASE wzlanrx WHEN '00' THEN 'Hauptlager' ELSE RTRIM(lasqlbez) END AS LagerBez";
                            else
                                sSQL += "CAST(0 AS INT) AS LagerNr, '' AS LagerBez";

                            sSQL += " FROM kawpsql ";

                            // The kalasql join is needed only for the warehouse label, so it is
                            // nested into the kawzsql join only when grouping by warehouse.
                            if (ucbLagerGrupp.Checked)
                                sSQL += "LEFT JOIN (kawzsql LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kalasql ON CAST(wzlanrx AS INT) = lasqlnr) ON wpbenr = wzbenr AND wpdatum = wzdatum AND wpart = wzart AND wpbelegnr = wzbelegnr ";
                            else
                                sSQL += "LEFT JOIN kawzsql ON wpbenr = wzbenr AND wpdatum = wzdatum AND wpart = wzart AND wpbelegnr = wzbelegnr ";

                            sSQL += "LEFT JOIN " + formTELDANIA.help.DB_NameEX_LI + "kalisql ON wplinr = lisqlnr LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kaarsql ON wparnr = arnr LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kaarxsql ON wparnr = arxnr AND arxzeilennr = 1 ";

                            // Receipts and external transfers read rows whose type column holds
                            // 'R'; internal transfers further down read 'U'.
                            sSQL += "WHERE wpart = 'R' ";
                            if (rbUmbuExtern.Checked)
                            {
                                // External transfers are the 'R' rows with a positive source
                                // branch; a branch chosen in a combo (index above 0) narrows the
                                // result further.
                                sSQL += "AND wzlaumbuvonbetr > 0 ";
                                if (uceBetriebVon.SelectedIndex > 0)
                                    sSQL += "AND wzlaumbuvonbetr = " + uceBetriebVon.Value + " ";
                                if (uceBetriebAuf.SelectedIndex > 0)
                                    sSQL += "AND wzlaumbuaufbetr = " + uceBetriebAuf.Value + " ";
                            }

                            // Dates are compared as yyMMdd numbers: six digits with the year
                            // first, so numeric order follows date order within one century.
                            sSQL += "AND wpdatum BETWEEN " + udtDatumVon.DateTime.ToString("yyMMdd") + " AND " + udtDatumBis.DateTime.ToString("yyMMdd") + " ";

                            //Filialbetrieb: Artikelwareneingänge beziehen, Einstellung greift immer, unabhängig von der Gruppenauswahl des Users
                            if (_formKawe.bFilialverwaltung) sSQL += "AND wpbenr = " + _formKawe.iBetriebNr + " ";
                        }

                        //Belege je Warengruppe
                        if (rbBelegeWG.Checked)
                        {
                            // Documents per product group use two queries. sSQL reads document
                            // headers from kawzsql, one row per document, and sSQL2 sums kawpsql
                            // lines per document and product group. Both are filled into _ds
                            // further down.
                            sSQL = "SELECT CAST(wzbelegnr AS BIGINT) AS BelegNr, CAST(wzrenr AS BIGINT) AS RechnungNr, wzdatum, CAST(wzlinr AS INT) AS LieferantNr, ISNULL(RTRIM(lisqlname), '') AS LieferantName, " +
                                "CAST(wznetto AS DOUBLE) AS Netto, CAST(wzsteuer AS DOUBLE) AS Steuer, CAST(wzbrutto AS DOUBLE) AS Brutto, RTRIM(wztext) AS Text, RTRIM(wzzart) AS Zahlungsart, CAST(wzbezahlt AS BIT) AS Bezahlt, ";

                            // Warehouse columns are always selected here, whether or not warehouse
                            // grouping is ticked; without grouping the warehouse bands were
                            // already removed from the template.
                            sSQL += "CAST(CASE wzlanrx WHEN '00' THEN 0 ELSE wzlanrx END AS INT) AS LagerNr, CASE wzlanrx WHEN '00' THEN 'Hauptlager' ELSE RTRIM(lasqlbez) END AS LagerBez ";
                            sSQL += "FROM kawzsql LEFT JOIN " + formTELDANIA.help.DB_NameEX_LI + "kalisql ON wzlinr = lisqlnr LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kalasql ON CAST(wzlanrx AS INT) = lasqlnr WHERE wzart = 'R' ";
                            if (rbUmbuExtern.Checked)
                            {
                                sSQL += "AND wzlaumbuvonbetr > 0 ";
                                if (uceBetriebVon.SelectedIndex > 0)
                                    sSQL += "AND wzlaumbuvonbetr = " + uceBetriebVon.Value + " ";
                                if (uceBetriebAuf.SelectedIndex > 0)
                                    sSQL += "AND wzlaumbuaufbetr = " + uceBetriebAuf.Value + " ";
                            }
                            sSQL += "AND wzdatum BETWEEN " + udtDatumVon.DateTime.ToString("yyMMdd") + " AND " + udtDatumBis.DateTime.ToString("yyMMdd") + " ";

                            //Filialbetrieb: Belege beziehen, Einstellung greift immer, unabhängig von der Gruppenauswahl des Users
                            if (_formKawe.bFilialverwaltung) sSQL += "AND wzbenr = " + _formKawe.iBetriebNr + " ";

                            //Auftraggeschriebne Artikel aus kawpsql
                            sSQL2 = "SELECT CAST(wpbelegnr AS BIGINT) AS BelegNr, wpdatum, SUM(wpnetto) AS Netto, SUM(wpsteuer) AS Steuer, SUM(wpnetto + wpsteuer) AS Brutto, CAST(ISNULL(arxwgnr, 0) AS INT) AS WG, RTRIM(ISNULL(wgbez, '')) AS WG_Bezeichnung " +
                                "FROM kawpsql LEFT JOIN kawzsql ON wpbenr = wzbenr AND wpdatum = wzdatum AND wpart = wzart AND wpbelegnr = wzbelegnr LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kaarsql ON wparnr = arnr LEFT JOIN (" + formTELDANIA.help.DB_NameEX_AR + "kaarxsql LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kawgsql ON arxwgnr = wgnr) ON wparnr = arxnr " +
                                "AND arxzeilennr = 1 WHERE wpart = 'R' ";

                            // The branch and date conditions are repeated for sSQL2, so the line
                            // sums cover the same documents as the headers.
                            if (rbUmbuExtern.Checked)
                            {
                                sSQL2 += "AND wzlaumbuvonbetr > 0 ";
                                if (uceBetriebVon.SelectedIndex > 0)
                                    sSQL2 += "AND wzlaumbuvonbetr = " + uceBetriebVon.Value + " ";
                                if (uceBetriebAuf.SelectedIndex > 0)
                                    sSQL2 += "AND wzlaumbuaufbetr = " + uceBetriebAuf.Value + " ";
                            }
                            sSQL2 += "AND wpdatum BETWEEN " + udtDatumVon.DateTime.ToString("yyMMdd") + " AND " + udtDatumBis.DateTime.ToString("yyMMdd") + " ";
                            //Filialbetrieb: Artikelwareneingänge je Warengruppe beziehen, Einstellung greift immer, unabhängig von der Gruppenauswahl des Users
                            if (_formKawe.bFilialverwaltung) sSQL2 += "AND wpbenr = " + _formKawe.iBetriebNr + " ";
                        }

                        //Wareneingänge je Lieferant
                        if (rbEingangLieferant.Checked)
                        {
                            // Receipts per supplier sums net, tax and gross per supplier and
                            // warehouse; the GROUP BY is appended after all filter terms.
                            sSQL = "SELECT CAST(wplinr AS INT) AS LieferantNr, ISNULL(RTRIM(lisqlname), '') AS LieferantName, SUM (wpnetto) AS Netto, SUM (wpsteuer) AS Steuer, SUM (wpnetto + wpsteuer) AS Brutto, ";

                            if (ucbLagerGrupp.Checked)
                                sSQL += "CAST(CASE wzlanrx WHEN '00' THEN 0 ELSE wzlanrx END AS INT) AS LagerNr, CASE wzlanrx WHEN '00' THEN 'Hauptlager' ELSE RTRIM(lasqlbez) END AS LagerBez ";
                            else
                                sSQL += "CAST(0 AS INT) AS LagerNr, '' AS LagerBez ";

                            sSQL += "FROM kawpsql LEFT JOIN " + formTELDANIA.help.DB_NameEX_LI + "kalisql ON wplinr = lisqlnr LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kaarsql ON wparnr = arnr LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kaarxsql ON wparnr = arxnr AND arxzeilennr = 1 ";

                            if (ucbLagerGrupp.Checked)
                                sSQL += "LEFT JOIN (kawzsql LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kalasql ON CAST(wzlanrx AS INT) = lasqlnr) ON wpbenr = wzbenr AND wpdatum = wzdatum AND wpart = wzart AND wpbelegnr = wzbelegnr ";
                            else
                                sSQL += "LEFT JOIN kawzsql ON wpbenr = wzbenr AND wpdatum = wzdatum AND wpart = wzart AND wpbelegnr = wzbelegnr ";

                            sSQL += "WHERE wpart = 'R' ";
                            if (rbUmbuExtern.Checked)
                            {
                                sSQL += "AND wzlaumbuvonbetr > 0 ";
                                if (uceBetriebVon.SelectedIndex > 0)
                                    sSQL += "AND wzlaumbuvonbetr = " + uceBetriebVon.Value + " ";
                                if (uceBetriebAuf.SelectedIndex > 0)
                                    sSQL += "AND wzlaumbuaufbetr = " + uceBetriebAuf.Value + " ";
                            }
                            sSQL += "AND wpdatum BETWEEN " + udtDatumVon.DateTime.ToString("yyMMdd") + " AND " + udtDatumBis.DateTime.ToString("yyMMdd") + " ";

                            //Filialbetrieb: Artikelwareneingänge beziehen, Einstellung greift immer, unabhängig von der Gruppenauswahl des Users
                            if (_formKawe.bFilialverwaltung) sSQL += "AND wpbenr = " + _formKawe.iBetriebNr + " ";
                        }

                        //Artikelkomprimierung
                        if (rbArtikelKomp.Checked)
                        {
                            // Article compression sums units and net per article (and warehouse
                            // when grouped); GROUP BY and ORDER BY follow once every filter is in
                            // place.
                            sSQL = "SELECT CAST(wparnr AS INT) AS ArtikelNr, ";

                            if (rbArbezArtikelstamm.Checked)
                                sSQL += "ISNULL(RTRIM(arbez), 'Artikel fehlt') AS ArtikelBez, ";
                            else
                                sSQL += "RTRIM(wparbez) AS ArtikelBez, ";

                            sSQL += "ISNULL(CAST(arxwgnr AS INT), 99) AS WG, CAST(0 AS INT) AS Gebinde, SUM(wpmengeinant) AS Einheiten, ISNULL(CAST(arinhalt AS DOUBLE), 1) AS Inhalt, ISNULL(RTRIM(areinheit), 'ST') AS EinheitInhalt, ISNULL(RTRIM(areinheitoffen), 'ST') AS EinheitOffen, " +
                                "ISNULL(RTRIM(arme), '') AS Mengeneinheit, ISNULL((SELECT CAST(arlaeinheitengebinde AS INT) FROM " + formTELDANIA.help.DB_NameEX_AR + "kaarlasql WHERE arlanr = wparnr AND arlalagernr = wzlanrx), 0) AS EinhProGebinde, CAST(SUM(wpnetto) AS DOUBLE) AS Netto, CAST(0 AS DOUBLE) AS Einzelpreis";

                            if (ucbLagerGrupp.Checked)
                                sSQL += ", CAST(CASE wzlanrx WHEN '00' THEN 0 ELSE wzlanrx END AS INT) AS LagerNr, CASE wzlanrx WHEN '00' THEN 'Hauptlager' ELSE RTRIM(lasqlbez) END AS LagerBez";

                            sSQL += " FROM kawpsql ";

                            if (ucbLagerGrupp.Checked)
                                sSQL += "LEFT JOIN (kawzsql LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kalasql ON CAST(wzlanrx AS INT) = lasqlnr) ON wpbenr = wzbenr AND wpdatum = wzdatum AND wpart = wzart AND wpbelegnr = wzbelegnr ";
                            else
                                sSQL += "LEFT JOIN kawzsql ON wpbenr = wzbenr AND wpdatum = wzdatum AND wpart = wzart AND wpbelegnr = wzbelegnr ";

                            sSQL += "LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kaarsql ON wparnr = arnr LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kaarxsql ON wparnr = arxnr AND arxzeilennr = 1 ";
                            sSQL += "WHERE wpart = 'R' ";
                            if (rbUmbuExtern.Checked)
                            {
                                sSQL += "AND wzlaumbuvonbetr > 0 ";
                                if (uceBetriebVon.SelectedIndex > 0)
                                    sSQL += "AND wzlaumbuvonbetr = " + uceBetriebVon.Value + " ";
                                if (uceBetriebAuf.SelectedIndex > 0)
                                    sSQL += "AND wzlaumbuaufbetr = " + uceBetriebAuf.Value + " ";
                            }
                            sSQL += "AND wpdatum BETWEEN " + udtDatumVon.DateTime.ToString("yyMMdd") + " AND " + udtDatumBis.DateTime.ToString("yyMMdd") + " ";

                            //Filialbetrieb: Artikelwareneingänge beziehen, Einstellung greift immer, unabhängig von der Gruppenauswahl des Users
                            if (_formKawe.bFilialverwaltung) sSQL += "AND wpbenr = " + _formKawe.iBetriebNr + " ";
                        }
                    }

                    //Interne Umbuchungen
                    if (rbUmbuIntern.Checked)
                    {
                        // Internal transfers read 'U' rows with their from and to warehouse
                        // numbers. The warehouse description columns start empty and are filled
                        // after the fetch through help.Lager_Bezeichnung.
                        sSQL = "SELECT wpdatum, CAST(wplinr AS INT) AS LieferantNr, ISNULL(RTRIM(lisqlname), '') AS LieferantName, CAST(wparnr AS INT) AS ArtikelNr, ";

                        if (rbArbezArtikelstamm.Checked)
                            sSQL += "ISNULL(RTRIM(arbez), 'Artikel fehlt') AS ArtikelBez, ";
                        else
                            sSQL += "RTRIM(wparbez) AS ArtikelBez, ";

                        sSQL += "ISNULL(CAST(arxwgnr AS INT), 99) AS WG, CAST(0 AS INT) AS Gebinde, wpmengeinant AS Einheiten, ISNULL(CAST(arinhalt AS DOUBLE), 1) AS Inhalt, ISNULL(RTRIM(areinheit), 'ST') AS EinheitInhalt, ISNULL(RTRIM(areinheitoffen), 'ST') AS EinheitOffen, ISNULL(RTRIM(arme), '') AS Mengeneinheit, ISNULL((SELECT CAST(arlaeinheitengebinde AS INT) FROM " + formTELDANIA.help.DB_NameEX_AR + "kaarlasql WHERE arlanr = wparnr AND arlalagernr = wzlanrx), 0) AS EinhProGebinde, CAST(wpnetto AS DOUBLE) AS Netto, CAST(0 AS DOUBLE) AS Einzelpreis, CAST(0 AS INT) AS LagerNr, '' AS LagerBez, CAST(wzumbuinternvonlager AS INT) AS LagerUmbuInternVon, CAST(wzumbuinternauflager AS INT) AS LagerUmbuInternAuf, '' AS LagerUmbuInternVonBez, '' AS LagerUmbuInternAufBez, CAST(wzumbuinternvonlager AS INT) AS LagerUmbuInternVon, CAST(wzumbuinternauflager AS INT) AS LagerUmbuInternAuf, '' AS LagerUmbuInternVonBez, '' AS LagerUmbuInternAufBez FROM kawpsql LEFT JOIN kawzsql ON wpbenr = wzbenr AND wpdatum = wzdatum AND wpart = wzart AND wpbelegnr = wzbelegnr LEFT JOIN " + formTELDANIA.help.DB_NameEX_LI + "kalisql ON wplinr = lisqlnr LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kaarsql ON wparnr = arnr LEFT JOIN " + formTELDANIA.help.DB_NameEX_AR + "kaarxsql ON wparnr = arxnr AND arxzeilennr = 1 WHERE wpart = 'U' ";

                        // Warehouses are compared as two-character text, so a combo value of 3
                        // becomes '03'.
                        if (uceLagerVon.SelectedIndex > 0)
                            sSQL += "AND wzumbuinternvonlager = '" + uceLagerVon.Value.ToString().PadLeft(2, '0') + "' ";
                        if (uceLagerAuf.SelectedIndex > 0)
                            sSQL += "AND wzumbuinternauflager = '" + uceLagerAuf.Value.ToString().PadLeft(2, '0') + "' ";
                        sSQL += "AND wpdatum BETWEEN " + udtDatumVon.DateTime.ToString("yyMMdd") + " AND " + udtDatumBis.DateTime.ToString("yyMMdd") + " ";

                        //Filialbetrieb: UmbuIntern-Artikelwareneingänge beziehen, Einstellung greift immer, unabhängig von der Gruppenauswahl des Users
                        if (_formKawe.bFilialverwaltung) sSQL += "AND wpbenr = " + _formKawe.iBetriebNr + " ";
                    }

                    // These two flags route each filter. With bDatei_kawpsql every condition goes
                    // into sSQL. With bBelegeWG the line-level conditions go into sSQL2, and sSQL,
                    // the header query, gets only the supplier, warehouse and invoice conditions.
                    bool bDatei_kawpsql = ((rbWareneingaenge.Checked || rbUmbuExtern.Checked) && (rbArtikelKomp.Checked || rbLieferantArtikel.Checked || rbEingangLieferant.Checked)) || rbUmbuIntern.Checked; //Wenn die Datei kawpsql bearbeitet wird
                    bool bBelegeWG = (rbWareneingaenge.Checked || rbUmbuExtern.Checked) && rbBelegeWG.Checked; //Wenn die Belege je Warengruppe berechnet werden (belegweise ->Tabelle kawzsql)
                    List<string> sListKZWerte = new List<string>(); //Parameterwerte der Artikel-Kennzeichen

                    //Lieferanten eingrenzen
                    if (tbLief.Enabled && tbLief.Text != String.Empty)
                    {
                        sFilterKriterien += "Lieferanten:" + Environment.NewLine;
                        sFilterWerte += tbLief.Text.Replace(" ", String.Empty) + Environment.NewLine;

                        // Each entry becomes one OR term followed by " OR ". After the loop,
                        // Remove(Length - 4) cuts the last " OR " and the bracket is closed, e.g.
                        // "AND (wplinr = 5 OR wplinr BETWEEN 10 AND 20) ".
                        sSQL += "AND (";
                        if (bBelegeWG) sSQL2 += "AND (";

                        for (int i = 0; i < iArrayLief.GetLength(0); i++)
                        {
                            if (iArrayLief[i, 1] == -1)
                            {
                                // In document mode the header query matches suppliers on wzlinr
                                // and the line query on wplinr.
                                if (bDatei_kawpsql)
                                    sSQL += "wplinr = " + iArrayLief[i, 0];
                                else
                                {
                                    sSQL += "wzlinr = " + iArrayLief[i, 0];
                                    sSQL2 += "wplinr = " + iArrayLief[i, 0];
                                }
                            }
                            else //Wenn Bereich
                            {
                                if (bDatei_kawpsql)
                                    sSQL += "wplinr BETWEEN " + iArrayLief[i, 0] + " AND " + iArrayLief[i, 1];
                                else
                                {
                                    sSQL += "wzlinr BETWEEN " + iArrayLief[i, 0] + " AND " + iArrayLief[i, 1];
                                    sSQL2 += "wplinr BETWEEN " + iArrayLief[i, 0] + " AND " + iArrayLief[i, 1];
                                }
                            }
                            sSQL += " OR ";
                            if (bBelegeWG) sSQL2 += " OR ";
                        }
                        sSQL = sSQL.Remove(sSQL.Length - 4) + ") ";
                        if (bBelegeWG) sSQL2 = sSQL2.Remove(sSQL2.Length - 4) + ") ";
                    }

                    //Artikel eingrenzen
                    if (tbArtikel.Text != String.Empty)
                    {
                        sFilterKriterien += "Artikel:" + Environment.NewLine;
                        sFilterWerte += tbArtikel.Text.Replace(" ", String.Empty) + Environment.NewLine;

                        // In document mode only sSQL2 gets article terms, because the header query
                        // has no article column.
                        if (bDatei_kawpsql) sSQL += "AND (";
                        if (bBelegeWG) sSQL2 += "AND (";

                        for (int i = 0; i < iArrayArtikel.GetLength(0); i++)
                        {
                            if (iArrayArtikel[i, 1] == -1)
                            {
                                if (bDatei_kawpsql)
                                    sSQL += "wparnr = " + iArrayArtikel[i, 0];
                                if (bBelegeWG)
                                    sSQL2 += "wparnr = " + iArrayArtikel[i, 0];
                            }
                            else //Wenn Bereich
                            {
                                if (bDatei_kawpsql)
                                    sSQL += "wparnr BETWEEN " + iArrayArtikel[i, 0] + " AND " + iArrayArtikel[i, 1];
                                if (bBelegeWG)
                                    sSQL2 += "wparnr BETWEEN " + iArrayArtikel[i, 0] + " AND " + iArrayArtikel[i, 1];
                            }
                            if (bDatei_kawpsql)
                                sSQL += " OR ";
                            if (bBelegeWG)
                                sSQL2 += " OR ";
                        }

                        if (bDatei_kawpsql)
                            sSQL = sSQL.Remove(sSQL.Length - 4) + ") ";
                        if (bBelegeWG)
                            sSQL2 = sSQL2.Remove(sSQL2.Length - 4) + ") ";
                    }

                    //Artikel-Kennzeichen eingrenzen
                    if (tbArtikelKZ.Text != String.Empty)
                    {
                        sFilterKriterien += "Artikel-Kennzeichen:" + Environment.NewLine;
                        sFilterWerte += tbArtikelKZ.Text.Replace(" ", String.Empty) + Environment.NewLine;

                        // Article codes are matched through a subquery on kaarxsql. The values go
                        // in as ? markers, and sListKZWerte collects them in marker order: one per
                        // single code and two per range, e.g. "A,C-F" gives A, C, F.
                        if (bDatei_kawpsql)
                            sSQL += "AND (wparnr IN (SELECT arxnr FROM " + formTELDANIA.help.DB_NameEX_AR + "kaarxsql WHERE ";
                        if (bBelegeWG)
                            sSQL2 += "AND (wparnr IN (SELECT arxnr FROM " + formTELDANIA.help.DB_NameEX_AR + "kaarxsql WHERE ";

                        for (int i = 0; i < sArrayArtikelKZ2.GetLength(0); i++)
                        {
                            if (sArrayArtikelKZ2[i, 1] == String.Empty)
                            {
                                if (bDatei_kawpsql)
                                    sSQL += "arxdiv = ?";
                                if (bBelegeWG)
                                    sSQL2 += "arxdiv = ?";
                                sListKZWerte.Add(sArrayArtikelKZ2[i, 0]);
                            }
                            else //Wenn Bereich
                            {
                                if (bDatei_kawpsql)
                                    sSQL += "arxdiv BETWEEN ? AND ?";
                                if (bBelegeWG)
                                    sSQL2 += "arxdiv BETWEEN ? AND ?";
                                sListKZWerte.Add(sArrayArtikelKZ2[i, 0]);
                                sListKZWerte.Add(sArrayArtikelKZ2[i, 1]);
                            }

                            if (bDatei_kawpsql)
                                sSQL += " OR ";
                            if (bBelegeWG)
                                sSQL2 += " OR ";
                        }

                        // Here the cut is followed by two closing brackets, one for the subquery
                        // and one for the AND group.
                        if (bDatei_kawpsql)
                            sSQL = sSQL.Remove(sSQL.Length - 4) + ")) ";
                        if (bBelegeWG)
                            sSQL2 = sSQL2.Remove(sSQL2.Length - 4) + ")) ";
                    }

                    //Warengruppen eingrenzen
                    if (tbWG.Text != String.Empty)
                    {
                        sFilterKriterien += "Warengruppe:" + Environment.NewLine;
                        sFilterWerte += tbWG.Text.Replace(" ", String.Empty) + Environment.NewLine;

                        if (bDatei_kawpsql)
                            sSQL += "AND (";
                        if (bBelegeWG)
                            sSQL2 += "AND (";

                        for (int i = 0; i < iArrayWG.GetLength(0); i++)
                        {
                            if (iArrayWG[i, 1] == -1)
                            {
                                if (bDatei_kawpsql)
                                    sSQL += "arxwgnr = " + iArrayWG[i, 0];
                                if (bBelegeWG)
                                    sSQL2 += "arxwgnr = " + iArrayWG[i, 0];
                            }
                            else //Wenn Bereich
                            {
                                if (bDatei_kawpsql)
                                    sSQL += "arxwgnr BETWEEN " + iArrayWG[i, 0] + " AND " + iArrayWG[i, 1];
                                if (bBelegeWG)
                                    sSQL2 += "arxwgnr BETWEEN " + iArrayWG[i, 0] + " AND " + iArrayWG[i, 1];
                            }

                            if (bDatei_kawpsql)
                                sSQL += " OR ";
                            if (bBelegeWG)
                                sSQL2 += " OR ";
                        }

                        if (bDatei_kawpsql)
                            sSQL = sSQL.Remove(sSQL.Length - 4) + ") ";
                        if (bBelegeWG)
                            sSQL2 = sSQL2.Remove(sSQL2.Length - 4) + ") ";
                    }

                    //Lager eingrenzen
                    if (bLager)
                    {
                        sFilterKriterien += "Lager:" + Environment.NewLine;
                        // Each selected key is zero-padded and quoted, so keys "1" and "12" give
                        // "AND wzlanrx IN ('01', '12') ". The trailing ", " is cut with
                        // Remove(Length - 2), and sFilterWerte gets the unpadded keys.
                        sSQL += "AND wzlanrx IN (";
                        if (bBelegeWG)
                            sSQL2 += "AND wzlanrx IN (";
                        for (int i = 0; i < sListLag.Count; i++)
                        {
                            sSQL += "'" + sListLag[i].PadLeft(2, '0') + "', ";
                            if (bBelegeWG)
                                sSQL2 += "'" + sListLag[i].PadLeft(2, '0') + "', ";
                            sFilterWerte += sListLag[i] + ", ";
                        }
                        sSQL = sSQL.Remove(sSQL.Length - 2) + ") ";
                        if (bBelegeWG)
                            sSQL2 = sSQL2.Remove(sSQL2.Length - 2) + ") ";
                        sFilterWerte = sFilterWerte.Remove(sFilterWerte.Length - 2) + Environment.NewLine;
                    }

                    //Karten eingrenzen
                    if (sListKarten.Count > 0)
                    {
                        sFilterKriterien += "Karte:" + Environment.NewLine;

                        // sListKarten entries lose their first four characters and duplicates are
                        // dropped, so two entries with the same remainder give one card value.
                        sListKarten2.Clear();
                        for (int i = 0; i < sListKarten.Count; i++)
                        {
                            if (!sListKarten2.Contains(sListKarten[i].Substring(4)))
                                sListKarten2.Add(sListKarten[i].Substring(4));
                        }

                        if (bDatei_kawpsql)
                            sSQL += "AND (";
                        if (bBelegeWG)
                            sSQL2 += "AND (";

                        String sK = String.Empty;
                        for (int i = 0; i < sListKarten2.Count; i++)
                        {
                            // Each card adds fourteen ? markers, one per arku_a to arku_n column,
                            // all joined with OR. The parameters added later follow the same order
                            // for every card.
                            sK += "SUBSTRING(arku_a, 0, 4) = ? OR SUBSTRING(arku_b, 0, 4) = ? OR SUBSTRING(arku_c, 0, 4) = ? OR SUBSTRING(arku_d, 0, 4) = ? OR " +
                                "SUBSTRING(arku_e, 0, 4) = ? OR SUBSTRING(arku_f, 0, 4) = ? OR SUBSTRING(arku_g, 0, 4) = ? OR SUBSTRING(arku_h, 0, 4) = ? OR " +
                                "SUBSTRING(arku_i, 0, 4) = ? OR SUBSTRING(arku_j, 0, 4) = ? OR SUBSTRING(arku_k, 0, 4) = ? OR SUBSTRING(arku_l, 0, 4) = ? OR " +
                                "SUBSTRING(arku_m, 0, 4) = ? OR SUBSTRING(arku_n, 0, 4) = ? OR ";
                            sFilterWerte += sListKarten2[i] + ", ";
                        }
                        if (bDatei_kawpsql)
                            sSQL += sK;
                        if (bBelegeWG)
                            sSQL2 += sK;

                        if (bDatei_kawpsql)
                            sSQL = sSQL.Remove(sSQL.Length - 4) + ") ";
                        if (bBelegeWG)
                            sSQL2 = sSQL2.Remove(sSQL2.Length - 4) + ") ";
                        sFilterWerte = sFilterWerte.Remove(sFilterWerte.Length - 2) + Environment.NewLine;
                    }

                    //Rechnungsmerkmale eingrenzen
                    if (!ucbRgOffen.Checked || !ucbRgBezahlt.Checked)
                    {
                        // Exactly one box is ticked at this point: open invoices only filters
                        // wzbezahlt = 0, and paid invoices only filters wzbezahlt = 1.
                        sSQL += "AND wzbezahlt = " + (ucbRgOffen.Checked ? 0 : 1) + " ";
                        if (bBelegeWG) sSQL2 += "AND wzbezahlt = " + (ucbRgOffen.Checked ? 0 : 1) + " ";
                    }

                    //Wareneingänge + Externe Umbuchungen
                    if (rbWareneingaenge.Checked || rbUmbuExtern.Checked)
                    {
                        //Artikelkomprimierung
                        if (rbArtikelKomp.Checked)
                        {
                            // GROUP BY and ORDER BY come last because the WHERE terms above were
                            // appended in sequence. The resulting row order is what the merge
                            // loops after the fetch rely on.
                            sSQL += "GROUP BY ";
                            if (ucbLagerGrupp.Checked)
                                sSQL += "LagerNr, LagerBez, ";
                            sSQL += "wparnr, ArtikelBez, WG, arinhalt, areinheit, areinheitoffen, arme ";
                            sSQL += "ORDER BY ";
                            if (ucbLagerGrupp.Checked)
                                sSQL += "LagerNr, ";
                            sSQL += "wparnr, ArtikelBez";
                        }

                        //Lieferantenartikelliste
                        if (rbLieferantArtikel.Checked)
                        {
                            sSQL += "ORDER BY ";
                            if (ucbLagerGrupp.Checked)
                                sSQL += "LagerNr, ";
                            // Sorting by warehouse, supplier, article, description and date places
                            // the lines that the optional compression later merges next to each
                            // other.
                            sSQL += "wplinr, wparnr, ArtikelBez, wpdatum";
                        }

                        //Belege je Warengruppe
                        if (rbBelegeWG.Checked)
                        {
                            sSQL += "ORDER BY ";
                            if (ucbLagerGrupp.Checked)
                                sSQL += "LagerNr, ";
                            sSQL += "wzdatum, wzbelegnr";

                            // sSQL2 yields one row per document and product group, ordered by
                            // product group.
                            sSQL2 += "GROUP BY wpbelegnr, wpdatum, arxwgnr, wgbez ORDER BY arxwgnr";
                        }

                        //Wareneingänge je Lieferant
                        if (rbEingangLieferant.Checked)
                        {
                            // LagerNr and LagerBez are always in the GROUP BY; without warehouse
                            // grouping they are constants and do not split the groups.
                            sSQL += "GROUP BY LagerNr, LagerBez, wplinr, lisqlname ORDER BY ";
                            if (ucbLagerGrupp.Checked)
                                sSQL += "LagerNr, ";
                            sSQL += "wplinr";
                        }
                    }

                    //Interne Umbuchungen
                    if (rbUmbuIntern.Checked)
                    {
                        // Internal transfers sort by from and to warehouse first, then by article
                        // when not compressed, otherwise by product group. This matches the
                        // neighbour comparison of the merge loop further down.
                        sSQL += "ORDER BY LagerUmbuInternVon, LagerUmbuInternAuf, ";
                        if (uceUmbuInternKomp.SelectedIndex == (int)LagerUmbuInternKomprimierung.Artikel) //nicht komprimiert
                            sSQL += "wparnr, ArtikelBez, wpdatum";
                        else
                            sSQL += "WG"; //warengruppen- bzw. warenhauptgruppenkomprimiert
                    }

                    try
                    {
                        try
                        {
                            // In document mode the command first runs sSQL2 (the lines) into the
                            // table "kawpsql"; sSQL (the headers) follows after the first Fill.
                            if (bDatei_kawpsql)
                                cmd.CommandText = sSQL;
                            if (bBelegeWG)
                                cmd.CommandText = sSQL2; //bei Belegen je Warengruppe

                            // Clearing drops parameters left from a previous run. The ? markers
                            // carry no names, so values bind in the order they are added: article
                            // codes first, then cards, matching the order in which their
                            // conditions were appended.
                            cmd.Parameters.Clear();

                            _da.SelectCommand = cmd;
                            // Reset empties the DataSet, so tables from a previous run,
                            // StatischeFelder among them, do not clash with the ones added now.
                            _ds.Reset();

                            //Parameter der Artikel-Kennzeichen
                            if (bDatei_kawpsql || bBelegeWG)
                            {
                                for (int i = 0; i < sListKZWerte.Count; i++)
                                    cmd.Parameters.Add("ArtikelKZ" + i, PsqlDbType.VarChar).Value = sListKZWerte[i];
                            }

                            //In Abhängigkeit der Karten-Daten das Select-Statements
                            if (uDropDownBtnKarten.Enabled && sListKarten2.Count > 0)
                            {
                                // Fourteen values per card, one for each marker written by the
                                // card filter, all holding the same card text.
                                for (int i = 0; i < sListKarten2.Count; i++)
                                {
                                    cmd.Parameters.Add("Karte_A" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_B" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_C" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_D" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_E" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_F" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_G" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_H" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_I" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_J" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_K" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_L" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_M" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                    cmd.Parameters.Add("Karte_N" + i, PsqlDbType.VarChar).Value = sListKarten2[i];
                                }
                            }

                            _da.Fill(_ds, "kawpsql");

                            if (bBelegeWG)
                            {
                                // In document mode the header query sSQL has no ? markers, because
                                // article-code and card terms went only into sSQL2. The parameters
                                // are therefore cleared before the second Fill.
                                cmd.Parameters.Clear();
                                cmd.CommandText = sSQL; //Belege je Warengruppe: Belegdaten
                                _da.Fill(_ds, "kawzsql");
                            }

                            // Tables[0] is the first table filled, which is "kawpsql" in every
                            // mode. An empty result stops with a message, and the finally block
                            // below still runs.
                            if (_ds.Tables[0].Rows.Count == 0)
                            {
                                formTELDANIA.help.log.Show_MessageBox(clsKalog.enumTabellen.AutoMrp, "Keine Daten mit den gewählten Filterkriterien", MessageBoxButtons.OK);
                                return;
                            }

                            lblAusgabe.Text = "Berechne Daten...";
                            Application.DoEvents();

                            //Date-Time-Conversion: von INT nach DateTime + Überschreiben der Dateen; diese Arbeiten können nicht mit Report-Variablen erledigt werden
                            if ((rbWareneingaenge.Checked || rbUmbuExtern.Checked) && (rbLieferantArtikel.Checked || rbBelegeWG.Checked)) //Wenn Artikelliste oder Belege je WG
                            {
                                // Replaces the numeric wpdatum with a DateTime column "Datum"
                                // built by help.DatumParsen from the number's text, because the
                                // report reads "Datum". Document mode does the same with wzdatum
                                // on the header table.
                                _ds.Tables["kawpsql"].Columns.Add("Datum", typeof(DateTime)); //Für Lieferantenartikelliste notwendig
                                foreach (DataRow dr in _ds.Tables["kawpsql"].Rows)
                                {
                                    dr["Datum"] = formTELDANIA.help.DatumParsen(dr["wpdatum"].ToString());
                                }
                                _ds.Tables["kawpsql"].Columns.Remove("wpdatum");

                                if (rbBelegeWG.Checked)
                                {
                                    _ds.Tables["kawzsql"].Columns.Add("Datum", typeof(DateTime)); //Für Belege je WG notwendig
                                    foreach (DataRow dr in _ds.Tables["kawzsql"].Rows)
                                    {
                                        dr["Datum"] = formTELDANIA.help.DatumParsen(dr["wzdatum"].ToString());
                                    }
                                    _ds.Tables["kawzsql"].Columns.Remove("wzdatum");
                                }
                            }

                            //Artikelkomprimierung durchführen
                            if ((rbWareneingaenge.Checked || rbUmbuExtern.Checked) && rbLieferantArtikel.Checked && ucbLieferantArtikelKomp.Checked)
                            {
                                // Supplier-article compression walks the sorted rows and merges
                                // each row into its predecessor while supplier, article and, when
                                // grouped, warehouse match. Articles match by number or by
                                // historic description, depending on the description choice.
                                // Example: (supplier 5, article 10, 2 units, net 4.0) and (5, 10,
                                // 3 units, net 6.0) become one row with 5 units and net 10.0.
                                for (int i = 0; i < _ds.Tables["kawpsql"].Rows.Count; i++)
                                {
                                    row2 = _ds.Tables["kawpsql"].Rows[i];
                                    // In this mode every row loses its date, including rows that
                                    // are never merged.
                                    row2["Datum"] = DBNull.Value;

                                    // The last row has no successor to compare with, so the loop
                                    // ends after clearing its date.
                                    if (i == _ds.Tables["kawpsql"].Rows.Count - 1)
                                        break;

                                    row3 = _ds.Tables["kawpsql"].Rows[i + 1];

                                    if ((!ucbLagerGrupp.Checked || Convert.ToInt32(row2["LagerNr"]) == Convert.ToInt32(row3["LagerNr"])) && Convert.ToInt32(row2["LieferantNr"]) == Convert.ToInt32(row3["LieferantNr"]) &&
                                        ((rbArbezArtikelstamm.Checked && Convert.ToInt32(row2["ArtikelNr"]) == Convert.ToInt32(row3["ArtikelNr"])) || (rbArbezHist.Checked && row2["ArtikelBez"].ToString() == row3["ArtikelBez"].ToString())))
                                    {
                                        row2["Einheiten"] = Convert.ToDouble(row2["Einheiten"]) + Convert.ToDouble(row3["Einheiten"]);
                                        row2["Netto"] = Convert.ToDouble(row2["Netto"]) + Convert.ToDouble(row3["Netto"]);
                                        // Delete only marks the row; AcceptChanges then removes
                                        // it, so Rows[i + 1] points to the next row. i-- makes the
                                        // loop compare the same row again with that new neighbour,
                                        // so a run of three or more equal rows collapses into one.
                                        row3.Delete();

                                        _ds.Tables["kawpsql"].AcceptChanges();
                                        i--;
                                    }
                                }
                            }

                            //Artikelkomprimierung bei internen Umbuchungen durchführen
                            if (rbUmbuIntern.Checked)
                            {
                                //Bei warengruppenkomprimierung WG-Bezeichnung und Steuersatz ermitteln und hinzufügen
                                if (uceUmbuInternKomp.SelectedIndex == (int)LagerUmbuInternKomprimierung.Warengruppe)
                                {
                                    // With product-group compression, each row gets its group name
                                    // and VAT rate. Lookups are cached in three parallel lists
                                    // with matching indexes, so help is called once per distinct
                                    // WG: WG values 3, 3, 7 cause two lookups.
                                    _ds.Tables["kawpsql"].Columns.Add("WG_Bez", typeof(String));
                                    _ds.Tables["kawpsql"].Columns.Add("Steuersatz", typeof(Double));
                                    List<int> iListWG = new List<int>();
                                    List<string> sListWG_Bez = new List<string>();
                                    List<double> dListSteuersatz = new List<double>();

                                    foreach (DataRow dr in _ds.Tables["kawpsql"].Rows)
                                    {
                                        if (!iListWG.Contains(Convert.ToInt32(dr["WG"])))
                                        {
                                            iListWG.Add(Convert.ToInt32(dr["WG"]));
                                            sListWG_Bez.Add(formTELDANIA.help.Warengruppe_Bezeichnung(Convert.ToInt32(dr["WG"])));
                                            dListSteuersatz.Add(formTELDANIA.help.Warengruppe_MwStProzent(Convert.ToInt32(dr["WG"])));
                                        }
                                        dr["WG_Bez"] = sListWG_Bez[iListWG.IndexOf(Convert.ToInt32(dr["WG"]))];
                                        dr["Steuersatz"] = dListSteuersatz[iListWG.IndexOf(Convert.ToInt32(dr["WG"]))];
                                    }
                                }

                                //Bei warenhauptgruppenkomprimierung WG-Bezeichnung und Steuersatz ermitteln und hinzufügen
                                if (uceUmbuInternKomp.SelectedIndex == (int)LagerUmbuInternKomprimierung.Warenhauptgruppe)
                                {
                                    // With main-group compression, the same caching pattern stores
                                    // the main group number, its name and the VAT rate of each
                                    // distinct WG.
                                    _ds.Tables["kawpsql"].Columns.Add("WG_Haupt", typeof(int));
                                    _ds.Tables["kawpsql"].Columns.Add("WG_Haupt_Bez", typeof(String));
                                    _ds.Tables["kawpsql"].Columns.Add("Steuersatz", typeof(Double));

                                    List<int> iListWG = new List<int>();
                                    List<int> iListWGHauptNr = new List<int>();
                                    List<string> sListWG_HauptBez = new List<string>();
                                    List<double> dListSteuersatz = new List<double>();
                                    List<object> objListHilf = new List<object>();
                                    foreach (DataRow dr in _ds.Tables["kawpsql"].Rows)
                                    {
                                        if (!iListWG.Contains(Convert.ToInt32(dr["WG"])))
                                        {
                                            objListHilf = formTELDANIA.help.WarengruppeHauptgruppe(Convert.ToInt32(dr["WG"]));
                                            iListWG.Add(Convert.ToInt32(dr["WG"]));
                                            // Element 0 of the help.WarengruppeHauptgruppe result
                                            // is unboxed with an (Int32) cast, so it must be a
                                            // boxed int. Any other type throws
                                            // InvalidCastException, which the general handler
                                            // below reports.
                                            iListWGHauptNr.Add((Int32)objListHilf[0]);
                                            sListWG_HauptBez.Add(objListHilf[1].ToString());
                                            dListSteuersatz.Add(formTELDANIA.help.Warengruppe_MwStProzent(Convert.ToInt32(dr["WG"])));
                                        }

                                        dr["WG_Haupt"] = iListWGHauptNr[iListWG.IndexOf(Convert.ToInt32(dr["WG"]))];
                                        dr["WG_Haupt_Bez"] = sListWG_HauptBez[iListWG.IndexOf(Convert.ToInt32(dr["WG"]))];
                                        dr["Steuersatz"] = dListSteuersatz[iListWG.IndexOf(Convert.ToInt32(dr["WG"]))];
                                    }

                                    // The query sorts by WG, not by main group, so rows are
                                    // re-sorted by from warehouse, to warehouse and WG_Haupt
                                    // before merging. ToTable copies the view in sorted order into
                                    // a new table named after the source table, and that copy
                                    // replaces the removed one.
                                    DataView dv = _ds.Tables["kawpsql"].DefaultView; //Sortieren nach Hauptgruppe
                                    dv.Sort = "LagerUmbuInternVon, LagerUmbuInternAuf, WG_Haupt"; //Auf Basis der ausgegebenen Views

                                    _ds.Tables.Remove("kawpsql");
                                    dv.Table.TableName = "kawpsql";
                                    _ds.Tables.Add(dv.ToTable());
                                }

                                //Wenn Daten komprimiert werden sollen
                                for (int i = 0; i < _ds.Tables["kawpsql"].Rows.Count - 1; i++)
                                {
                                    row2 = _ds.Tables["kawpsql"].Rows[i];
                                    row3 = _ds.Tables["kawpsql"].Rows[i + 1];

                                    if (((uceUmbuInternKomp.SelectedIndex == (int)LagerUmbuInternKomprimierung.Artikel && Convert.ToInt32(row2["ArtikelNr"]) == Convert.ToInt32(row3["ArtikelNr"])) || //Wenn pro Artikel gewählt
                                        (uceUmbuInternKomp.SelectedIndex == (int)LagerUmbuInternKomprimierung.Warengruppe && Convert.ToInt32(row2["WG"]) == Convert.ToInt32(row3["WG"])) || //Wenn pro WG gewählt
                                        (uceUmbuInternKomp.SelectedIndex == (int)LagerUmbuInternKomprimierung.Warenhauptgruppe && Convert.ToInt32(row2["WG_Haupt"]) == Convert.ToInt32(row3["WG_Haupt"]))) //Wenn pro Hauptgruppe gewählt
                                        && Convert.ToInt32(row2["LagerUmbuInternVon"]) == Convert.ToInt32(row3["LagerUmbuInternVon"]) && Convert.ToInt32(row2["LagerUmbuInternAuf"]) == Convert.ToInt32(row3["LagerUmbuInternAuf"])) //Wenn auch die Lagerdaten passen
                                    {
                                        row2["Einheiten"] = Convert.ToDouble(row2["Einheiten"]) + Convert.ToDouble(row3["Einheiten"]);
                                        row2["Netto"] = Convert.ToDouble(row2["Netto"]) + Convert.ToDouble(row3["Netto"]);
                                        row3.Delete();

                                        _ds.Tables["kawpsql"].AcceptChanges();
                                        i--;
                                    }
                                }

                                //Lagerbezeichnung ergänzen und Einzelpreis berechnen
                                foreach (DataRow dr in _ds.Tables["kawpsql"].Rows)
                                {
                                    // Warehouse names come from help.Lager_Bezeichnung.
                                    // Einzelpreis is net per unit rounded to three decimals, so
                                    // net 10.0 over 4 units gives 2.5.
                                    dr["LagerUmbuInternVonBez"] = formTELDANIA.help.Lager_Bezeichnung(Convert.ToInt32(dr["LagerUmbuInternVon"]));
                                    dr["LagerUmbuInternAufBez"] = formTELDANIA.help.Lager_Bezeichnung(Convert.ToInt32(dr["LagerUmbuInternAuf"]));
                                    dr["Einzelpreis"] = Math.Round(Convert.ToDouble(dr["Netto"]) / Convert.ToDouble(dr["Einheiten"]), 3);
                                }
                            }

                            //Wenn Einheitenaufteilung und Einzelpreisberechnung (in Gebinde, Einh. pro Gebinde und angebrochener Einheit) durchzuführen ist
                            if (((rbWareneingaenge.Checked || rbUmbuExtern.Checked) && (rbArtikelKomp.Checked || rbLieferantArtikel.Checked)) || (rbUmbuIntern.Checked && uceUmbuInternKomp.SelectedIndex == (int)LagerUmbuInternKomprimierung.Artikel))
                            {
                                double dKlEinheiten;
                                List<double> dListHilf;
                                foreach (DataRow dr in _ds.Tables["kawpsql"].Rows)
                                {
                                    // Used only for article-level output. Units are converted into
                                    // the smallest unit and back into whole containers, units, and
                                    // units including broken ones, read from the list by
                                    // GebGanzeOffeneEinhAnteilIndex positions. For internal
                                    // transfers by article this overwrites the Einzelpreis
                                    // computed above.
                                    dKlEinheiten = formTELDANIA.help.GebGanzeOffeneUmrechnenInKlEinheiten(0d, Convert.ToDouble(dr["Einheiten"]), 0d, dr["EinheitInhalt"].ToString(), Convert.ToDouble(dr["Inhalt"]),
                                        dr["EinheitOffen"].ToString(), Convert.ToInt32(dr["EinhProGebinde"]));

                                    dListHilf = formTELDANIA.help.KlEinheitenUmrechnenInGebGanzeOffeneEinhAnteile(dKlEinheiten, dr["EinheitInhalt"].ToString(), Convert.ToDouble(dr["Inhalt"]),
                                        dr["EinheitOffen"].ToString(), Convert.ToInt32(dr["EinhProGebinde"]));

                                    dr["Gebinde"] = dListHilf[(int)GebGanzeOffeneEinhAnteilIndex.GebindeGanze];
                                    dr["Einheiten"] = dListHilf[(int)GebGanzeOffeneEinhAnteilIndex.Einheiten];
                                    // With a zero count including broken units, Einzelpreis keeps
                                    // its earlier value: the 0 from the query, or the per-unit
                                    // price set above for internal transfers.
                                    if (dListHilf[(int)GebGanzeOffeneEinhAnteilIndex.EinheitenInklAngebrochen] != 0)
                                        dr["Einzelpreis"] = Math.Round(Convert.ToDouble(dr["Netto"]) / dListHilf[(int)GebGanzeOffeneEinhAnteilIndex.EinheitenInklAngebrochen], 3);
                                }
                            }

                            //Belege je Warengruppe
                            if ((rbWareneingaenge.Checked || rbUmbuExtern.Checked) && rbBelegeWG.Checked)
                            {
                                // Removes any existing WG_gesamt table so that Add below cannot
                                // fail on a duplicate name.
                                if (_ds.Tables.IndexOf("WG_gesamt") > -1)
                                    _ds.Tables.Remove("WG_gesamt");

                                // WG_gesamt is a copy of the line sums sorted by WG, and the loop
                                // folds adjacent rows of one WG into a total per product group.
                                // Example: (WG 3, net 10) and (WG 3, net 5) become WG 3 with net
                                // 15, with tax and gross summed the same way.
                                DataView dv = _ds.Tables["kawpsql"].DefaultView;
                                dv.Sort = "WG";
                                _ds.Tables.Add(dv.ToTable("WG_gesamt"));

                                for (int i = 0; i < _ds.Tables["WG_gesamt"].Rows.Count - 1; i++)
                                {
                                    row2 = _ds.Tables["WG_gesamt"].Rows[i];
                                    row3 = _ds.Tables["WG_gesamt"].Rows[i + 1];
                                    if (Convert.ToInt32(row3["WG"]) == Convert.ToInt32(row2["WG"]))
                                    {
                                        row2["Netto"] = Convert.ToDouble(row2["Netto"]) + Convert.ToDouble(row3["Netto"]);
                                        row2["Steuer"] = Convert.ToDouble(row2["Steuer"]) + Convert.ToDouble(row3["Steuer"]);
                                        row2["Brutto"] = Convert.ToDouble(row2["Brutto"]) + Convert.ToDouble(row3["Brutto"]);
                                        row3.Delete();

                                        _ds.Tables["WG_gesamt"].AcceptChanges();
                                        i--;
                                    }
                                }
                            }

                            //Datei mit variablen Anfangsdatum/Enddatum/Programmname/ProtokollArt/Filterkriterien
                            _ds.Tables.Add("StatischeFelder");
                            // StatischeFelder holds a single row with licence name, protocol text,
                            // date range and the filter description for the report header.
                            _ds.Tables["StatischeFelder"].Columns.Add("Lizenzname", typeof(String));
                            _ds.Tables["StatischeFelder"].Columns.Add("ProtokollArt", typeof(String));
                            _ds.Tables["StatischeFelder"].Columns.Add("DatumVon", typeof(DateTime));
                            _ds.Tables["StatischeFelder"].Columns.Add("DatumBis", typeof(DateTime));
                            _ds.Tables["StatischeFelder"].Columns.Add("FilterKriterien", typeof(String));
                            _ds.Tables["StatischeFelder"].Columns.Add("FilterWerte", typeof(String));
                            _ds.Tables["StatischeFelder"].Rows.Add(new object[] { formTELDANIA.help.FaName, sProtokollArt, udtDatumVon.DateTime, udtDatumBis.DateTime, sFilterKriterien, sFilterWerte });
                        }
                        catch (PsqlException PSE)
                        {
                            // Both handlers show the error and return, and the finally block below
                            // runs in these cases too.
                            formTELDANIA.help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.AutoMrp, PSE, MessageBoxButtons.OK);
                            return;
                        }
                        catch (Exception e)
                        {
                            formTELDANIA.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.AutoMrp, e, MessageBoxButtons.OK);
                            return;
                        }
                    }
                    finally
                    {
                        // Runs whenever the data block is left, including the returns for an empty
                        // result and for exceptions.
                        Refresh_Kassendatum(true);
                    }

                    try
                    {
                        lblAusgabe.Text = "Bericht wird erstellt...";
                        Application.DoEvents();

                        //Datenbindung an Stimulsoft Report
                        rpt.RegData(_ds);
                        // The template refers to fields by table name, as in {kawpsql.ArtikelBez},
                        // so the table names built above must match the template's data sources.
                        CloseSplashScreen2();
                        rpt.Render(true);

                        if (rbAusgabeBildschirm.Checked)
                        {
                            //Vorschau
                            try
                            {
                                // A localization file that fails to load is ignored, and the
                                // preview still opens.
                                StiConfig.LoadLocalization("Localization\\de.xml");
                            }
                            catch { }
                            rpt.Show(_form);
                        }
                        else
                        {
                            // The printer dialog appears only when bAusgabe_A4 is set.
                            rpt.PrinterSettings.ShowDialog = bAusgabe_A4;
                            rpt.Print();
                        }
                    }
                    catch (Exception ex)
                    {
                        // Errors from rendering, preview or printing are shown here; unlike the
                        // data block, this part has no finally.
                        formTELDANIA.help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.AutoMrp, ex, MessageBoxButtons.OK);
                    }
                }
            }
        }

        #endregion
    }
}

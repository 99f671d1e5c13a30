/*
 * Builds an order proposal from the article, store-stock and supplier tables and passes it to a
 * Stimulsoft template for screen or printer output. The click handler first reads the checked
 * stores and, optionally, a single supplier from the form. It then walks one reader row per
 * article and store, merging all stores of one article into a single DataRow; this works because
 * the query is ordered by article and then store. Afterwards each total is optionally rounded up
 * to whole packs, split into packs and loose units, and priced. The sorted table and a one-row
 * table of header fields are then registered on the loaded template. The form's command and reader
 * fields are reused here, and the status label is updated at each phase.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using Stimulsoft.Report;

namespace KAWEBVSQL
{
    public partial class formKAWEBVSQL : Form
    {
        #region Stimulsoft Report Ausgabe

        /// <summary>
        /// Bestellvorschlag: Einkaufsartikel, deren Bestand in einem gewählten Lager unter dem
        /// Mindestbestand liegt, mit der Menge bis zum Sollbestand (pro Lager auf ganze Einheiten
        /// aufgerundet, über alle Lager kumuliert, auf Wunsch auf ganze Gebinde). Ausgabe über die
        /// Vorlage Reports\DA4_Bestellvorschlag.mrt mit den Tabellen "Bestellvorschlag" und
        /// "StatischeFelder".
        /// </summary>
        private void btnAusgabe_Click(object sender, EventArgs e)
        {
            //Lagerwerte
            List<int> iListLag = new List<int>();
            // The loop starts at index 1, so the item at index 0 is never treated as a store, even
            // when it is checked.
            for (int i = 1; i < ulvLager.Items.Count; i++)
            {
                if (ulvLager.Items[i].CheckState == CheckState.Checked) iListLag.Add(Convert.ToInt32(ulvLager.Items[i].Key));
            }
            // With no store checked, nothing is queried; focus goes back to the store selector.
            if (iListLag.Count == 0)
            {
                uDropDownBtnLager.Focus();
                return;
            }

            //Lieferant: der Text lautet nach der Auswahl "Nr - Name"
            int iLief = -1;
            if (rbLiefEinzeln.Checked)
            {
                if (!uDropDownBtnLief.Text.Contains(" - "))
                {
                    uDropDownBtnLief.Focus();
                    return;
                }
                // The supplier number is the text before the first " - ", e.g. "120 - Name" gives
                // 120.
                iLief = Convert.ToInt32(uDropDownBtnLief.Text.Substring(0, uDropDownBtnLief.Text.IndexOf(" - ")));
            }

            string sFileName = sReportPath + "DA4_Bestellvorschlag.mrt";
            if (!File.Exists(sFileName))
            {
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bestellvorschlag, "Datei nicht vorhanden: " + sFileName, MessageBoxButtons.OK);
                return;
            }

            lblAusgabe.Text = "Lese Daten...";
            // Lets the label repaint before the blocking database work starts.
            Application.DoEvents();

            DataTable tblBv = new DataTable("Bestellvorschlag");
            tblBv.Columns.Add("LieferantNr", typeof(int));
            tblBv.Columns.Add("LieferantName", typeof(string));
            tblBv.Columns.Add("ArtikelNr", typeof(int));
            tblBv.Columns.Add("ArtikelBez", typeof(string));
            tblBv.Columns.Add("Mengeneinheit", typeof(string));
            tblBv.Columns.Add("EinhProGebinde", typeof(int));
            tblBv.Columns.Add("Bestellmenge", typeof(double));
            tblBv.Columns.Add("Gebinde", typeof(double));
            tblBv.Columns.Add("Einheiten", typeof(double));
            tblBv.Columns.Add("Bestand", typeof(double));
            tblBv.Columns.Add("Mindestbestand", typeof(double));
            tblBv.Columns.Add("Sollbestand", typeof(double));
            tblBv.Columns.Add("Preis", typeof(double));
            tblBv.Columns.Add("Wert", typeof(double));

            try
            {
                // Eine Zeile je Artikel und Lager; Lieferant und EK-Preis aus der ersten Lieferantenzeile.
                sSQL = "SELECT arnr, RTRIM(arbez), ISNULL(RTRIM(arbezlang), ''), ISNULL(RTRIM(arme), ''), ISNULL(CAST(arinhalt AS DOUBLE), 1), ISNULL(RTRIM(areinheit), 'ST'), ISNULL(RTRIM(areinheitoffen), 'ST'), ISNULL(RTRIM(arlagernr), ''), "
                    + "CAST(arlalagernr AS INT), CAST(arlabestinkle AS DOUBLE), CAST(arlamindinkle AS DOUBLE), CAST(arlasollinkle AS DOUBLE), ISNULL(CAST(arlaeinheitengebinde AS INT), 0), "
                    + "ISNULL(CAST(arxlinr AS INT), 0), ISNULL(CAST(arxliekp AS DOUBLE), 0), "
                    + "ISNULL((SELECT CAST(arprpreis AS DOUBLE) FROM " + help.DB_NameEX_AR + "kaarprsql WHERE arprnr = arnr AND arprpreisebene = 1 AND arprfilnr = 0), 0) "
                    + "FROM " + help.DB_NameEX_AR + "kaarsql INNER JOIN " + help.DB_NameEX_AR + "kaarlasql ON arlanr = arnr "
                    + "LEFT JOIN " + help.DB_NameEX_AR + "kaarxsql ON arxnr = arnr AND arxzeilennr = 1 "
                    + "WHERE areinkauf = 1 ORDER BY arnr, arlalagernr";
                cmd.CommandText = sSQL;
                // The command object is shared, so parameters left from earlier statements are
                // removed; this statement uses none.
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();

                DataRow row = null;
                double dEinheitInKl = 1;
                // Rows come sorted by article, then store, so all stores of one article arrive in
                // a row and can be summed into one DataRow.
                while (_dr.Read())
                {
                    int iArtNr = Convert.ToInt32(_dr.GetValue(0));
                    int iLagerNr = Convert.ToInt32(_dr.GetValue(8));
                    // Ein fixes Lager beschränkt den Artikel auf dieses Lager und das Hauptlager.
                    string sFixLager = _dr.GetValue(7).ToString().Trim();
                    // A store that is not checked is skipped. If a fixed store is set, only that
                    // store and store 0 pass; for fixed store 3, rows for stores 0 and 3 pass and
                    // store 5 is skipped.
                    if (!iListLag.Contains(iLagerNr) || (sFixLager != string.Empty && iLagerNr != 0 && Convert.ToInt32(sFixLager) != iLagerNr))
                        continue;

                    int iArtLief = Convert.ToInt32(_dr.GetValue(13));
                    // A missing supplier (0) is replaced by help.MaxLieferanten before filtering
                    // and grouping, so such articles can still match a supplier filter on that
                    // value.
                    if (iArtLief == 0) iArtLief = help.MaxLieferanten;
                    if (iLief > -1 && iArtLief != iLief)
                        continue;

                    // A new article begins. The fields below are taken from the first store row
                    // that passed the filters.
                    if (row == null || Convert.ToInt32(row["ArtikelNr"]) != iArtNr)
                    {
                        // The previous article's row is kept only if at least one store produced
                        // an order quantity.
                        if (row != null && Convert.ToDouble(row["Bestellmenge"]) > 0) tblBv.Rows.Add(row);
                        row = tblBv.NewRow();
                        row["LieferantNr"] = iArtLief;
                        // Looks up the supplier name in the form's supplier table; an unknown
                        // number leaves the name empty.
                        DataRow[] rowsLief = tblLief.Select("Nr = " + iArtLief);
                        row["LieferantName"] = rowsLief.Length > 0 ? rowsLief[0]["Name"].ToString() : string.Empty;
                        row["ArtikelNr"] = iArtNr;
                        row["ArtikelBez"] = (cbArtikelBezLang.Checked && _dr.GetValue(2).ToString() != string.Empty) ? _dr.GetValue(2).ToString() : _dr.GetValue(1).ToString();
                        row["Mengeneinheit"] = _dr.GetValue(3).ToString();
                        // Einheiten pro Gebinde: Wert des ersten ausgewählten Lagers.
                        row["EinhProGebinde"] = Convert.ToInt32(_dr.GetValue(12));
                        row["Bestellmenge"] = 0d;
                        row["Bestand"] = 0d;
                        row["Mindestbestand"] = 0d;
                        row["Sollbestand"] = 0d;
                        // Column 15 is the price of price level 1 and branch 0 from the subquery;
                        // column 14 is the supplier price. Both become 0 when missing.
                        row["Preis"] = cbVKPreis.Checked ? Convert.ToDouble(_dr.GetValue(15)) : Convert.ToDouble(_dr.GetValue(14));
                        // Calculated once per article. Stock, minimum and target are divided by
                        // this value, so it acts as the size of one unit in the measure of the
                        // stock columns.
                        dEinheitInKl = help.GebGanzeOffeneUmrechnenInKlEinheiten(0d, 1d, 0d, _dr.GetValue(5).ToString(), Convert.ToDouble(_dr.GetValue(4)), _dr.GetValue(6).ToString(), Convert.ToInt32(_dr.GetValue(12)));
                    }

                    double dBestand = Convert.ToDouble(_dr.GetValue(9));
                    double dMind = Convert.ToDouble(_dr.GetValue(10));
                    double dSoll = Convert.ToDouble(_dr.GetValue(11));

                    // Nur Lager unter dem Mindestbestand lösen einen Vorschlag aus.
                    if (dBestand >= dMind)
                        continue;
                    // Mindest-Bestellmenge ist eine ganze Einheit.
                    if (!bSollbestandUeberschreiten && dBestand + dEinheitInKl > dSoll)
                        continue;

                    // Rounding to 3 decimals before the ceiling keeps float noise from adding a
                    // unit. Example: target 10, stock 3.5, unit 2 gives 6.5 / 2 = 3.25, which
                    // rounds up to 4. The floor of 1 guarantees at least one unit per store below
                    // minimum.
                    row["Bestellmenge"] = Convert.ToDouble(row["Bestellmenge"]) + Math.Max(1d, Math.Ceiling(Math.Round((dSoll - dBestand) / dEinheitInKl, 3)));
                    // Stock, minimum and target are summed across the stores that triggered an
                    // order, also expressed in units.
                    row["Bestand"] = Convert.ToDouble(row["Bestand"]) + Math.Round(dBestand / dEinheitInKl, 3);
                    row["Mindestbestand"] = Convert.ToDouble(row["Mindestbestand"]) + Math.Round(dMind / dEinheitInKl, 3);
                    row["Sollbestand"] = Convert.ToDouble(row["Sollbestand"]) + Math.Round(dSoll / dEinheitInKl, 3);
                }
                // Flushes the last article, which the change check inside the loop never reaches.
                if (row != null && Convert.ToDouble(row["Bestellmenge"]) > 0) tblBv.Rows.Add(row);
                _dr.Close();
            }
            catch (PsqlException psqle)
            {
                // Closes the shared reader so the command can be used again after the error.
                if (_dr != null) _dr.Close();
                lblAusgabe.Text = string.Empty;
                help.log.Show_MessageBox_PSQLException(kalog.clsKalog.enumTabellen.Bestellvorschlag, psqle, MessageBoxButtons.OK);
                return;
            }
            catch (Exception ex)
            {
                if (_dr != null) _dr.Close();
                lblAusgabe.Text = string.Empty;
                help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bestellvorschlag, ex, MessageBoxButtons.OK);
                return;
            }

            // No article produced a quantity, so there is nothing to print.
            if (tblBv.Rows.Count == 0)
            {
                lblAusgabe.Text = string.Empty;
                help.log.Show_MessageBox(kalog.clsKalog.enumTabellen.Bestellvorschlag, "Keine Daten mit den gewählten Filterkriterien", MessageBoxButtons.OK);
                return;
            }

            lblAusgabe.Text = "Berechne Daten...";
            Application.DoEvents();

            foreach (DataRow dr in tblBv.Rows)
            {
                int iEinhProGebinde = Convert.ToInt32(dr["EinhProGebinde"]);
                double dMenge = Convert.ToDouble(dr["Bestellmenge"]);
                // Die Gesamtmenge aller Lager wird auf ganze Gebinde aufgerundet.
                if (cbGebindeAufrunden.Checked && iEinhProGebinde > 0)
                    dMenge = Math.Ceiling(dMenge / iEinhProGebinde) * iEinhProGebinde;
                dr["Bestellmenge"] = dMenge;
                // Splits the quantity into full packs and loose units. For 7 units with 6 per
                // pack: 1 pack and 1 unit; for 12 units: 2 packs and 0 units. Without a pack size,
                // everything counts as loose units.
                dr["Gebinde"] = iEinhProGebinde > 0 ? Math.Floor(dMenge / iEinhProGebinde) : 0d;
                dr["Einheiten"] = iEinhProGebinde > 0 ? dMenge - Convert.ToDouble(dr["Gebinde"]) * iEinhProGebinde : dMenge;
                // The value uses the final (possibly pack-rounded) quantity and is rounded to
                // cents.
                dr["Wert"] = Math.Round(dMenge * Convert.ToDouble(dr["Preis"]), 2);
            }

            if (!cbBestMindSoll.Checked)
            {
                // Without the stock option, these columns are removed from the table passed to the
                // report.
                tblBv.Columns.Remove("Bestand");
                tblBv.Columns.Remove("Mindestbestand");
                tblBv.Columns.Remove("Sollbestand");
            }

            // Nach Lieferanten gruppiert steht der Lieferant vorne in der Sortierung.
            bool bLiefGrupp = rbLiefEinzeln.Checked || cbLiefAlleGrupp.Checked;
            DataView dv = tblBv.DefaultView;
            // Option 1 of the sort combo sorts by description, with the article number as
            // tie-break; every other choice sorts by number only.
            dv.Sort = (bLiefGrupp ? "LieferantNr, " : string.Empty) + (uceSort.SelectedIndex == 1 ? "ArtikelBez, ArtikelNr" : "ArtikelNr");
            // ToTable makes a sorted copy. Keeping the name "Bestellvorschlag" keeps it under the
            // table name the report gets.
            tblBv = dv.ToTable("Bestellvorschlag");

            // The report's header text lists, one per line, the store selection, the supplier
            // choice and the active rounding and price options.
            string sProtokollArt = "Bestellvorschlag" + Environment.NewLine + uDropDownBtnLager.Text + Environment.NewLine + (rbLiefAlle.Checked ? rbLiefAlle.Text : uDropDownBtnLief.Text)
                + (cbGebindeAufrunden.Checked ? Environment.NewLine + cbGebindeAufrunden.Text : string.Empty)
                + (cbVKPreis.Checked ? Environment.NewLine + cbVKPreis.Text : string.Empty);

            DataTable tblStatischeFelder = new DataTable("StatischeFelder");
            tblStatischeFelder.Columns.Add("Lizenzname", typeof(String));
            tblStatischeFelder.Columns.Add("ProtokollArt", typeof(String));
            tblStatischeFelder.Columns.Add("Kassendatum", typeof(DateTime));
            // A single row carries the license name, the header text and the cash date for the
            // whole report.
            tblStatischeFelder.Rows.Add(new object[] { sFaName, sProtokollArt, dtKassendatum });

            try
            {
                lblAusgabe.Text = "Bericht wird erstellt...";
                Application.DoEvents();

                StiReport rpt = new StiReport();
                rpt.Load(sFileName);

                // Without supplier grouping, the supplier group header and footer bands are
                // removed from the first page.
                if (!bLiefGrupp)
                {
                    // Fehlt das Band in der Vorlage, wird der Fehler übergangen.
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

                rpt.RegData(tblBv);
                rpt.RegData(tblStatischeFelder);
                rpt.Render(true);

                if (rbAusgabeBildschirm.Checked)
                {
                    rpt.Show(this);
                }
                else
                {
                    // The printer dialog appears only when bAusgabe_A4 is set; otherwise printing
                    // starts directly.
                    rpt.PrinterSettings.ShowDialog = bAusgabe_A4;
                    rpt.Print();
                }
            }
            catch (Exception ex)
            {
                help.log.Show_MessageBox_Exception(kalog.clsKalog.enumTabellen.Bestellvorschlag, ex, MessageBoxButtons.OK);
            }
            finally
            {
                // Runs after success or error, so the status label never keeps showing a finished
                // phase.
                lblAusgabe.Text = string.Empty;
            }
        }

        #endregion
    }
}

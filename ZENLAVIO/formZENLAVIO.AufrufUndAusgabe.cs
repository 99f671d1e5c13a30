/*
 * Runs the protocol evaluation form: opening it as a dialog or, for monthly evaluations, running
 * stored filter chains without showing it; filling its selection lists from the database; building
 * its popup panels in code; and producing the chronological sales protocol report. The methods
 * share one command (cmd), one reader (_dr) and one adapter (_da). Each query therefore clears the
 * command's parameters first and closes the reader before the next query runs.
 * Standardeinstellungen_laden runs before every dialog or chain output. The flag
 * bAusgabeAlsProtKette, set only during a chain, makes btnAusgabe_Click's messages time out and
 * sends monthly output to export or printer.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Pervasive.Data.SqlClient;
using Stimulsoft.Report;
using kalog;

namespace ZENLAVIO
{
    public partial class formZENLAVIO : Form
    {
        #region Aufruf

        /// <summary>
        /// Öffnet die Protokollauswertung mit der Passwortebene des Aufrufers. Läuft eine Monatsauswertung
        /// (help.Monatsauswertungen), werden stattdessen ihre Protokollketten ohne Maske ausgegeben.
        /// </summary>
        public void form_show(int PasswortEbene)
        {
            // Stores the caller's password level for the rest of this session with the form.
            iPasswortEbeneAktiv = PasswortEbene;
            // Clears any correction request from an earlier opening, so a caller that checks bKorr
            // after ShowDialog returns sees only a correction chosen in this session.
            bKorr = false;

            if (help.Monatsauswertungen)
            {
                // Bediener number 0 leaves tbBediener as Standardeinstellungen_laden set it. The
                // form is never shown on this path.
                Protokollkette_ausgeben(help.MonatsauswertungenProtokollKetten, help.MonatsauswertungenDatumVon, help.MonatsauswertungenDatumBis, 0);
                return;
            }

            // Resets the filter controls before the dialog opens, so values from an earlier
            // session or chain run do not carry over.
            Standardeinstellungen_laden();
            ShowDialog();
        }

        /// <summary>
        /// Gibt die gespeicherten Filter der Kette (filterid aus zenlaviofilter) nacheinander für den Zeitraum aus,
        /// mit BedNr > 0 nur für diesen Bediener. Meldungen schließen sich dabei nach 5 Sekunden selbst.
        /// </summary>
        public void Protokollkette_ausgeben(List<int> FilterIDs, DateTime DatumVon, DateTime DatumBis, int BedNr)
        {
            // Each stored filter is loaded on top of these defaults, so any field a filter leaves
            // unset keeps its default value.
            Standardeinstellungen_laden();
            bAusgabeAlsProtKette = true;
            try
            {
                foreach (int id in FilterIDs)
                {
                    // A filter that FilterLaden reports as not loadable is skipped, and the chain
                    // continues with the next ID.
                    if (!FilterLaden(id)) continue;
                    // The chain's period overrides whatever dates the loaded filter carried; only
                    // the date part is used, and the time fields stay as the filter set them.
                    udtDatumVon.DateTime = DatumVon.Date;
                    udtDatumBis.DateTime = DatumBis.Date;
                    if (BedNr > 0) tbBediener.Text = BedNr.ToString();
                    // Chain output always goes to print; btnAusgabe_Click then either prints
                    // directly or, during a monthly evaluation, exports or prints with that
                    // evaluation's settings.
                    rbAusgabeDrucker.Checked = true;
                    btnAusgabe_Click(btnAusgabe, new EventArgs());
                }
            }
            finally
            {
                // Reset in finally so that an exception in one filter does not leave later
                // interactive output in chain mode with self-closing messages.
                bAusgabeAlsProtKette = false;
            }
        }

        private void btnSchliessen_Click(object sender, EventArgs e)
        {
            Close();
        }

        #endregion Aufruf

        #region Korrektur

        // 20.03.2013 MODIF Korrektur: Zeitraum wählen, danach schließt die Maske und der Aufrufer
        // (clsSqlHandler.ShowAuswProtokoll) wiederholt den Tagesabschluss für diesen Zeitraum.
        private void Korrektur()
        {
            // Without bKorrMoeglich the correction does nothing at all, and neither the dialog nor
            // the form reacts.
            if (!bKorrMoeglich) return;

            // The correction dialog is created once and reused; its dates are overwritten from the
            // current period before every showing.
            if (formKorr == null) formKorr = new formZENLAVIOkorr();
            formKorr.DatumVon = udtDatumVon.DateTime.Date;
            formKorr.DatumBis = udtDatumBis.DateTime.Date;
            // Cancelling the dialog leaves bKorr false and the form open.
            if (formKorr.ShowDialog() != DialogResult.OK) return;

            dtKorrDatumVon = formKorr.DatumVon;
            dtKorrDatumBis = formKorr.DatumBis;
            bKorr = true;
            // Closing ends the ShowDialog call made in form_show, which returns control to the
            // caller with bKorr and the two correction dates set.
            Close();
        }

        #endregion Korrektur

        #region Kassendatum, Auswahllisten, Status

        /// <summary>
        /// Übernimmt das Kassendatum; ohne NurKassendatum wird auch der Zeitraum auf diesen ganzen Tag gesetzt.
        /// </summary>
        private void Refresh_Kassendatum(DateTime Kassendatum, bool NurKassendatum)
        {
            dtKassendatum = Kassendatum.Date;
            // yyMMdd is the same form as the integer dates stored in prdatum; for example, 15
            // March 2024 becomes "240315".
            sKassendatum = dtKassendatum.ToString("yyMMdd");
            ulblKassendatum.Text = "Kassendatum: " + dtKassendatum.ToString("dd.MM.yyyy");

            if (NurKassendatum) return;

            udtDatumVon.DateTime = dtKassendatum;
            udtDatumBis.DateTime = dtKassendatum;
            udtZeitVon.DateTime = dtKassendatum;
            // 23 * 60 + 59 = 1439 minutes, so the end time is 23:59 of the same day and the time
            // window covers the whole day.
            udtZeitBis.DateTime = dtKassendatum.AddMinutes(23 * 60 + 59);
        }

        private void Auswahllisten_fuellen()
        {
            // ComboFuellen stores column 0 as the item value and shows "value name". For example,
            // operator 12 named Meier appears as "12 Meier".
            ComboFuellen(uceBediener, "SELECT bdsqlkurz, RTRIM(bdsqlname) FROM " + help.DB_NameEX_BD + "kabdsql ORDER BY bdsqlkurz");
            ComboFuellen(uceWgHaupt, "SELECT DISTINCT wghauptgruppe, wghauptgruppe FROM " + help.DB_NameEX_AR + "kawgsql ORDER BY wghauptgruppe");
            ComboFuellen(uceWG, "SELECT wgnr, RTRIM(wgbez) FROM " + help.DB_NameEX_AR + "kawgsql ORDER BY wgnr");
            ComboFuellen(uceBetriebe, "SELECT besqlnr, RTRIM(besqlbez) FROM kabesql ORDER BY besqlnr");

            // Lager: Eintrag 0 steht für alle Lager
            uceLagerVon.Items.Add(0, "Alle");
            // Added before the database rows, so index 0 is the "Alle" entry with value 0, which
            // the two SelectedIndex = 0 lines below select.
            uceLagerAuf.Items.Add(0, "Alle");
            ComboFuellen(uceLagerVon, "SELECT lasqlnr, RTRIM(lasqlbez) FROM " + help.DB_NameEX_AR + "kalasql ORDER BY lasqlnr");
            ComboFuellen(uceLagerAuf, "SELECT lasqlnr, RTRIM(lasqlbez) FROM " + help.DB_NameEX_AR + "kalasql ORDER BY lasqlnr");
            uceLagerVon.SelectedIndex = 0;
            uceLagerAuf.SelectedIndex = 0;

            // Listen mit Eintrag 0 "Alle" (setzt alle übrigen); Lager, Zahlungsarten und Motive anfangs alle gewählt
            ListeFuellen(ulvLager, "SELECT lasqlnr, RTRIM(lasqlbez) FROM " + help.DB_NameEX_AR + "kalasql ORDER BY lasqlnr");
            ListeFuellen(ulvZA, "SELECT RTRIM(zakurz), RTRIM(zabez) FROM kazasql ORDER BY zakurz");
            // Motive get no query, so this list holds only its "Alle" item.
            ListeFuellen(ulvMotive, null);
            ulvLager.Items.SetCheckState(CheckState.Checked);
            ulvZA.Items.SetCheckState(CheckState.Checked);
            ulvMotive.Items.SetCheckState(CheckState.Checked);
            // Interne Konten also start with only "Alle"; they are not checked initially, unlike
            // Lager, Zahlungsarten and Motive.
            ListeFuellen(ulvIK, null);
            // Interne Konten sind die Sondertische
            for (int i = 0; i < oArraySondertischeMwSt.GetLength(0); i++)
                ulvIK.Items.Add(oArraySondertischeMwSt[i, 0].ToString(), oArraySondertischeMwSt[i, 0].ToString());

            ultraGridArtikel_refresh();

            try
            {
                cmd.CommandText = "SELECT fapwsnr AS Nr, RTRIM(fapbez) AS Bezeichnung FROM kafapsql ORDER BY fapwsnr";
                cmd.Parameters.Clear();
                _da.SelectCommand = cmd;
                // Clearing first keeps repeated calls from adding the same workstations to tblWS
                // twice.
                tblWS.Clear();
                _da.Fill(tblWS);
                ultraGridWS.DataSource = tblWS;
            }
            catch (PsqlException ex)
            {
                // A failed workstation query only shows the message; the grid keeps its previous
                // data source.
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kapr, ex, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Appends to the combo without clearing it, so entries added beforehand, such as the Lager
        /// "Alle" item, stay in front.
        /// </summary>
        private void ComboFuellen(UltraComboEditor uce, string SQL)
        {
            try
            {
                cmd.CommandText = SQL;
                cmd.Parameters.Clear();
                // Uses the shared command, so its text and parameters are replaced for this query.
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                    uce.Items.Add(_dr.GetValue(0), _dr.GetValue(0) + " " + _dr.GetValue(1));
                _dr.Close();
            }
            catch (PsqlException ex)
            {
                // The reader is closed on error too, so the shared command can run the next query.
                if (_dr != null) _dr.Close();
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kapr, ex, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// With SQL null, the list ends up holding only the "Alle" item.
        /// </summary>
        private void ListeFuellen(UltraListView ulv, string SQL)
        {
            ulv.Items.Clear();
            ulv.Items.Add("Alle", "Alle");
            if (SQL == null) return;
            try
            {
                cmd.CommandText = SQL;
                cmd.Parameters.Clear();
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                    ulv.Items.Add(_dr.GetValue(0).ToString(), _dr.GetValue(0) + " " + _dr.GetValue(1));
                _dr.Close();
            }
            catch (PsqlException ex)
            {
                if (_dr != null) _dr.Close();
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kapr, ex, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Called from btnAusgabe_Click's finally block, so the button and cursor are restored
        /// whether the output succeeds or fails.
        /// </summary>
        private void Ausgabe_Status_Reset()
        {
            btnAusgabe.Enabled = true;
            Cursor = Cursors.Default;
        }

        #endregion Kassendatum, Auswahllisten, Status

        #region Popups

        private void Initialize_PopupControls()
        {
            // Each list is built in code, hung into its popup container, and opened by its
            // drop-down button; the handlers passed in are wired to that list alone.
            ulvIK = ListeAnlegen(upccIK, uDropDownBtnIK, ulvIK_ItemActivating, ulvIK_ItemCheckStateChanged, ulvIK_Leave);
            ulvLager = ListeAnlegen(upccLager, uDropDownBtnLager, ulvLager_ItemActivating, ulvLager_ItemCheckStateChanged, ulvLager_Leave);
            ulvMotive = ListeAnlegen(upccMotive, uDropDownBtnMotive, ulvMotive_ItemActivating, ulvMotive_ItemCheckStateChanged, ulvMotive_Leave);
            ulvZA = ListeAnlegen(upccZA, uDropDownBtnZA, ulvZA_ItemActivating, ulvZA_ItemCheckStateChanged, ulvZA_Leave);

            #region Chip-Selektionen
            // This box must exist before ChipFeld runs, because ChipFeld adds its controls
            // directly to uGroupBoxChip.
            uGroupBoxChip = new UltraGroupBox();
            // The size must be set before the Option calls, because Option derives each check
            // box's width from the box's width.
            uGroupBoxChip.Size = new Size(330, 330);
            lblChipGruppe = ChipFeld("Chipgruppe", 0, out tbChipGruppe);
            lblChipBenutzerNr = ChipFeld("Benutzer-Nr", 1, out tbChipBenutzerNr);
            lblChipPersonalNr = ChipFeld("Personal-Nr", 2, out tbChipPersonalNr);
            lblChipSerienNr = ChipFeld("Serien-Nr", 3, out tbChipSerienNr);
            lblChipPreisKat = ChipFeld("Preiskategorie", 4, out tbChipPreisKat);
            lblChipBenutzerKat = ChipFeld("Benutzerkategorie", 5, out tbChipBenutzerKat);
            lblChipKostenstelle = ChipFeld("Kostenstelle", 6, out tbChipKostenstelle);
            uceChipGruppen = new UltraComboEditor();
            uceChipGruppen.Location = new Point(240, 10);
            uceChipGruppen.Size = new Size(80, 21);
            uGroupBoxChip.Controls.Add(uceChipGruppen);
            // ChipFeld rows 0 to 6 end at y = 12 + 6 * 25 = 162, so the options start below them
            // at 190. The two columns of options sit at x 10 and x 170.
            ucbChipNurAufwertungen = Option(uGroupBoxChip, "Nur Aufwertungen", 10, 190);
            ucbChipNurAbbuchungen = Option(uGroupBoxChip, "Nur Abbuchungen", 10, 210);
            ucbChipNurGeloeschte = Option(uGroupBoxChip, "Nur gelöschte", 10, 230);
            ucbChipNurNichtAbbuchen = Option(uGroupBoxChip, "Nur 'nicht abbuchen'", 10, 250);
            ucbChipNurAbbuchen = Option(uGroupBoxChip, "Nur 'abbuchen'", 10, 270);
            ucbChipAusgabeChip = Option(uGroupBoxChip, "Ausgabe pro Chip", 170, 190);
            ucbChipAusgabeArtikel = Option(uGroupBoxChip, "Ausgabe pro Artikel", 170, 210);
            ucbChipAusgabeArtikelGesamt = Option(uGroupBoxChip, "Artikel gesamt", 170, 230);
            ucbChipAndere_ZA_beruecksichtigen = Option(uGroupBoxChip, "Andere Zahlungsarten", 170, 250);
            upccChip.PopupControl = uGroupBoxChip;
            uDropDownBtnChip.PopupItemProvider = upccChip;
            #endregion

            #region Kompakt Artikel
            // ChipFeld has the same rule as Sortierung: this box must exist before Sortierung adds
            // its radio buttons.
            uGroupBoxKompArt = new UltraGroupBox();
            uGroupBoxKompArt.Size = new Size(330, 180);
            lblKompArtSort = new Label();
            lblKompArtSort.Text = "Sortierung";
            lblKompArtSort.Location = new Point(10, 12);
            lblKompArtSort.AutoSize = true;
            uGroupBoxKompArt.Controls.Add(lblKompArtSort);
            rbKompArtSortNr = Sortierung("Nr", 80);
            rbKompArtSortMenge = Sortierung("Menge", 130);
            rbKompArtSortBrutto = Sortierung("Brutto", 200);
            btnKompArtSort = new Button();
            btnKompArtSort.Text = "Aufsteigend";
            btnKompArtSort.Location = new Point(10, 34);
            btnKompArtSort.Size = new Size(100, 23);
            // The button text is the only record of the sort direction kept here; the click
            // handler toggles it.
            btnKompArtSort.Click += new EventHandler(btnKompArtSort_Click);
            uGroupBoxKompArt.Controls.Add(btnKompArtSort);
            ucbKompArtWE = Option(uGroupBoxKompArt, "Mit Wareneinsatz", 10, 64);
            ucbKompArtEK = Option(uGroupBoxKompArt, "Mit Einkaufspreis", 10, 84);
            ucbKompArtMengentabelle = Option(uGroupBoxKompArt, "Mengentabelle", 10, 104);
            ucbKompArtZugeordneteArtikel = Option(uGroupBoxKompArt, "Zugeordnete Artikel mit anzeigen", 10, 124);
            ucbKompArtAlleArtikel = Option(uGroupBoxKompArt, "Alle Artikel", 10, 144);
            upccKompArt.PopupControl = uGroupBoxKompArt;
            uDropDownBtn5kompArt.PopupItemProvider = upccKompArt;
            #endregion

            #region Kompakt WG / Nur Summen
            // The two options sit 22 pixels apart in a box that is 60 pixels high.
            uGroupBoxKompWG = new UltraGroupBox();
            uGroupBoxKompWG.Size = new Size(230, 60);
            ucbKompWG_NurSummen_WE = Option(uGroupBoxKompWG, "Mit Wareneinsatz", 10, 10);
            ucbKompWG_NurSummen_EK = Option(uGroupBoxKompWG, "Mit Einkaufspreis", 10, 32);
            upccKompWG.PopupControl = uGroupBoxKompWG;
            uDropDownBtn5kompWG_NurSummen.PopupItemProvider = upccKompWG;
            #endregion
        }

        private UltraListView ListeAnlegen(UltraPopupControlContainer upcc, UltraDropDownButton btn, ItemActivatingEventHandler activating,
                                           ItemCheckStateChangedEventHandler checkStateChanged, EventHandler leave)
        {
            UltraListView ulv = new UltraListView();
            // wie ulvRgArten: einspaltige Liste mit Kontrollkästchen
            ulv.View = UltraListViewStyle.List;
            ulv.ViewSettingsList.MultiColumn = false;
            ulv.ViewSettingsList.CheckBoxStyle = Infragistics.Win.UltraWinListView.CheckBoxStyle.CheckBox;
            ulv.ViewSettingsList.ImageSize = Size.Empty;
            ulv.ItemActivating += activating;
            ulv.ItemCheckStateChanged += checkStateChanged;
            ulv.Leave += leave;
            // Matching the drop-down button's width makes the popup open flush under it; the
            // height is fixed at 200.
            ulv.Width = btn.Width;
            ulv.Height = 200;
            // The "Alle" item exists from creation on, before any database fill.
            ulv.Items.Add("Alle", "Alle");
            upcc.PopupControl = ulv;
            btn.PopupItemProvider = upcc;
            return ulv;
        }

        private Label ChipFeld(string Text, int Zeile, out System.Windows.Forms.TextBox tb)
        {
            Label lbl = new Label();
            lbl.Text = Text;
            // Rows are 25 pixels apart, and the text box sits 2 pixels above its label. Row 3, for
            // example, places the label at y 87 and the text box at y 85.
            lbl.Location = new Point(10, 12 + Zeile * 25);
            lbl.Size = new Size(110, 20);
            tb = new System.Windows.Forms.TextBox();
            tb.Location = new Point(125, 10 + Zeile * 25);
            tb.Size = new Size(110, 20);
            uGroupBoxChip.Controls.Add(lbl);
            uGroupBoxChip.Controls.Add(tb);
            return lbl;
        }

        private UltraCheckEditor Option(UltraGroupBox ugb, string Text, int x, int y)
        {
            UltraCheckEditor ucb = new UltraCheckEditor();
            ucb.Text = Text;
            ucb.Location = new Point(x, y);
            // Fills the box's width to 10 pixels before the right edge. For example, in the
            // 330-wide chip box at x 170, the width is 330 - 170 - 10 = 150.
            ucb.Size = new Size(ugb.Width - x - 10, 20);
            ugb.Controls.Add(ucb);
            return ucb;
        }

        /// <summary>
        /// All sort radio buttons share the row at y 10 in uGroupBoxKompArt. Being in one
        /// container, they are mutually exclusive.
        /// </summary>
        private RadioButton Sortierung(string Text, int x)
        {
            RadioButton rb = new RadioButton();
            rb.Text = Text;
            rb.Location = new Point(x, 10);
            rb.AutoSize = true;
            uGroupBoxKompArt.Controls.Add(rb);
            return rb;
        }

        private void btnKompArtSort_Click(object sender, EventArgs e)
        {
            // Toggles between "Aufsteigend" and "Absteigend"; any other text becomes
            // "Aufsteigend".
            btnKompArtSort.Text = btnKompArtSort.Text == "Aufsteigend" ? "Absteigend" : "Aufsteigend";
        }

        #endregion Popups

        #region Grids Karten, Kartei, Arbeitsstationen, Tischgruppen

        private void ultraGridKarten_Initialize()
        {
            ultraGridKarten = PopupGrid(upccKarten, uDropDownBtnKarten);
            // The grid is bound to an empty "Karten" table here; its content and bands come from
            // elsewhere.
            _dsKarten.Tables.Add("Karten");
            ultraGridKarten.DataSource = _dsKarten.Tables[0];
        }

        private void ultraGridKartei_Initialize()
        {
            ultraGridKartei = PopupGrid(upccKartei, uDropDownBtnKartei2);
            // Two buttons open the same Kartei popup: uDropDownBtnKartei2 through PopupGrid and
            // uDropDownBtnKartei directly.
            uDropDownBtnKartei.PopupItemProvider = upccKartei;
            tblKartei = new DataTable();
            ultraGridKartei.DataSource = tblKartei;
        }

        private void ultraGridWS_Initialize()
        {
            ultraGridWS = PopupGrid(upccWS, uDropDownBtnWS);
            // A double-click on a workstation row adds its number to tbKasse, which
            // btnAusgabe_Click turns into a prwsnr condition.
            ultraGridWS.DoubleClickRow += new DoubleClickRowEventHandler(ultraGridWS_DoubleClickRow);
        }

        private UltraGrid PopupGrid(UltraPopupControlContainer upcc, UltraDropDownButton btn)
        {
            UltraGrid ug = new UltraGrid();
            // Every popup grid gets a fixed 400 x 300 size and is also added to the form's
            // controls.
            ug.Size = new Size(400, 300);
            this.Controls.Add(ug);
            upcc.PopupControl = ug;
            btn.PopupItemProvider = upcc;
            return ug;
        }

        private void ultraGridWS_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            // wie bei den Artikeln: Nummer an die Eingabe anhängen
            tbKasse.Text = tbKasse.Text.Trim();
            // A comma is inserted only if the text is not empty and does not already end in a
            // separator. For example, "3" becomes "3,7", while "3-" becomes the range "3-7". The
            // result is in the format Eingabefilter reads.
            if (tbKasse.Text != string.Empty && !tbKasse.Text.EndsWith(",") && !tbKasse.Text.EndsWith("-")) tbKasse.Text += ",";
            tbKasse.Text += e.Row.Cells[0].Value;
        }

        private void ultraGridTischGr_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            ultraGridTischGr.Size = new Size(400, 300);
            // The table-group grid is read-only, and clicking selects the whole row rather than a
            // single cell.
            ultraGridTischGr.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.False;
            ultraGridTischGr.DisplayLayout.Override.CellClickAction = CellClickAction.RowSelect;
        }

        private void ultraGridTischGr_DoubleClickRow(object sender, DoubleClickRowEventArgs e)
        {
            tbTischgruppen.Text = tbTischgruppen.Text.Trim();
            // Appends the same way as the workstation grid. For example, "1,2" followed by a
            // double-click on group 4 gives "1,2,4".
            if (tbTischgruppen.Text != string.Empty && !tbTischgruppen.Text.EndsWith(",") && !tbTischgruppen.Text.EndsWith("-")) tbTischgruppen.Text += ",";
            tbTischgruppen.Text += e.Row.Cells[0].Value;
        }

        /// <summary>
        /// Setzt das Auswahlkästchen (Zelle 0) aller Zeilen unter den Karten (Mandanten und deren Parameter).
        /// </summary>
        private void ultraGridKarten_AlleChecken_Unchecken(bool Checked)
        {
            // Three levels: card rows, their Mandanten rows, then each Mandant's parameter rows.
            // Cell 0 is the check box on the two lower levels; the card rows themselves are not
            // changed.
            foreach (UltraGridRow ugr in ultraGridKarten.Rows)
                foreach (UltraGridChildBand band in ugr.ChildBands)
                    foreach (UltraGridRow ugrMandanten in band.Rows)
                    {
                        ugrMandanten.Cells[0].SetValue(Checked, false);
                        foreach (UltraGridChildBand band2 in ugrMandanten.ChildBands)
                            foreach (UltraGridRow ugr_k_parameter in band2.Rows)
                                ugr_k_parameter.Cells[0].SetValue(Checked, false);
                    }
            // Rebuilds sListKarten and the button text right away, so the selection takes effect
            // without the popup being opened and closed.
            uDropDownBtnKarten_ClosedUp(uDropDownBtnKarten, new EventArgs());
        }

        private void ucbKarten_CheckedChanged(object sender, EventArgs e)
        {
            ultraGridKarten_AlleChecken_Unchecken(ucbKarten.Checked);
        }

        /// <summary>
        /// Sammelt die angehakten Zeilen als Karte (4 Stellen) + Parameterschlüssel in sListKarten, so wie
        /// FilterLaden sie wieder liest.
        /// </summary>
        private void uDropDownBtnKarten_ClosedUp(object sender, EventArgs e)
        {
            // Starts by assuming that everything is selected; any unchecked row found in the loop
            // turns bAlleKarten false.
            sListKarten.Clear();
            bAlleKarten = true;
            foreach (UltraGridRow ugr in ultraGridKarten.Rows)
                foreach (UltraGridChildBand band in ugr.ChildBands)
                    foreach (UltraGridRow ugrMandanten in band.Rows)
                    {
                        List<UltraGridRow> zeilen = new List<UltraGridRow>();
                        foreach (UltraGridChildBand band2 in ugrMandanten.ChildBands)
                            foreach (UltraGridRow ugr_k_parameter in band2.Rows) zeilen.Add(ugr_k_parameter);
                        // A Mandant without parameter rows counts as a selectable row itself,
                        // using its own cells 0 and 3.
                        if (zeilen.Count == 0) zeilen.Add(ugrMandanten);
                        foreach (UltraGridRow z in zeilen)
                        {
                            if (Convert.ToBoolean(z.Cells[0].Value))
                                sListKarten.Add(ugr.Cells[0].Value.ToString().PadRight(4) + z.Cells[3].Value);
                            else
                                bAlleKarten = false;
                        }
                    }
            // If nothing is checked, the state is "Keine". An empty grid leaves bAlleKarten true
            // with an empty list, which shows as "Alle".
            bKeineKarten = sListKarten.Count == 0 && !bAlleKarten;
            uDropDownBtnKarten.Text = bAlleKarten ? "Karten: Alle" : (bKeineKarten ? "Karten: Keine" : "Karten: Auswahl");
            // Any partial or empty selection shows in red, so a restricted card filter is visible
            // on the closed button.
            uDropDownBtnKarten.Appearance.ForeColor = bAlleKarten ? this.ForeColor : Color.Red;
            tooltipKarten.SetToolTip(uDropDownBtnKarten, uDropDownBtnKarten.Text);
        }

        #endregion Grids

        #region Ausgabe

        /// <summary>
        /// Gibt das Verkaufsprotokoll aus: die Buchungszeilen (zenlavio mit ihren Artikelzeilen aus kaprbosql)
        /// des Zeitraums in zeitlicher Reihenfolge, mit Mengen- und Bruttosumme, über den Bericht ProtChron
        /// auf Bildschirm oder Drucker.
        /// </summary>
        private void btnAusgabe_Click(object sender, EventArgs e)
        {
            // Only the chronological layout with Alle Bons, Minusbons or Preisänderungen is
            // produced; every other combination stops here with a message.
            if (!rb5chron.Checked || !(rb2AlleBons.Checked || rb2Minusbons.Checked || rb2Preisaenderungen.Checked))
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.kapr, "Ausgabe nur chronologisch für Alle Bons, Minusbons und Preisänderungen möglich",
                                         MessageBoxButtons.OK, (bAusgabeAlsProtKette) ? Convert.ToUInt32(5000) : Convert.ToUInt32(0));
                return;
            }
            // Compares dates only; on the same day, a start time later than the end time is not
            // checked here.
            if (udtDatumVon.DateTime.Date > udtDatumBis.DateTime.Date)
            {
                help.log.Show_MessageBox(clsKalog.enumTabellen.kapr, "Datum von ist größer als Datum bis", MessageBoxButtons.OK,
                                         (bAusgabeAlsProtKette) ? Convert.ToUInt32(5000) : Convert.ToUInt32(0));
                udtDatumVon.Focus();
                return;
            }

            // Disabled during the query so a second click cannot start another output; the finally
            // block re-enables it.
            btnAusgabe.Enabled = false;
            Cursor = Cursors.WaitCursor;
            try
            {
                cmd.Parameters.Clear();
                sSQL = "SELECT prdatum, pruhrz, prsort, prart, prsatzart, prpassw, prwsnr, prlfnr, RTRIM(prke), RTRIM(prke2), pruebung, prtinr, RTRIM(prganr), prrenr, przinr, " +
                       "prbobonr, prboarnr, RTRIM(prbobez), prbomenge, prbopreis, RTRIM(prbokontointern), prborabatt, prbogramm, prbotara, RTRIM(prbolavon), RTRIM(prbolanach), RTRIM(prbofilenamegrafbeil) " +
                       "FROM zenlavio INNER JOIN kaprbosql ON prguid = prboguid WHERE prloe = 0 AND prdatum BETWEEN ? AND ?";
                // The "?" placeholders are positional, so parameters must be added in the same
                // order as the placeholders appear in sSQL. Dates become integers; for example, 1
                // March 2024 becomes 240301.
                cmd.Parameters.Add("datumvon", PsqlDbType.Integer).Value = Convert.ToInt32(udtDatumVon.DateTime.ToString("yyMMdd"));
                cmd.Parameters.Add("datumbis", PsqlDbType.Integer).Value = Convert.ToInt32(udtDatumBis.DateTime.ToString("yyMMdd"));

                // Uhrzeit: nur am Anfangs- und Enddatum, sonst an jedem Tag des Zeitraums
                int iZeitVon = Convert.ToInt32(udtZeitVon.DateTime.ToString("HHmm"));
                int iZeitBis = Convert.ToInt32(udtZeitBis.DateTime.ToString("HHmm"));
                if (ucbUhrzeitAnfangEndeDatum.Checked)
                {
                    // The start time applies only on the start date, and the end time only on the
                    // end date. For example, with 240301 08:00 to 240303 12:00, a row on 240302 at
                    // 06:00 passes, while a row on 240301 at 07:00 does not.
                    sSQL += " AND (prdatum > ? OR pruhrz >= ?) AND (prdatum < ? OR pruhrz <= ?)";
                    // Copies the date values at index 0 and 1, which are the first two parameters
                    // after the Clear above.
                    cmd.Parameters.Add("datumvon2", PsqlDbType.Integer).Value = cmd.Parameters[0].Value;
                    cmd.Parameters.Add("zeitvon", PsqlDbType.Integer).Value = iZeitVon;
                    cmd.Parameters.Add("datumbis2", PsqlDbType.Integer).Value = cmd.Parameters[1].Value;
                    cmd.Parameters.Add("zeitbis", PsqlDbType.Integer).Value = iZeitBis;
                }
                else
                {
                    // Without the check box, the time window applies on every day. For example,
                    // 08:00 to 12:00 keeps only morning rows on each day of the period.
                    sSQL += " AND pruhrz BETWEEN ? AND ?";
                    cmd.Parameters.Add("zeitvon", PsqlDbType.Integer).Value = iZeitVon;
                    cmd.Parameters.Add("zeitbis", PsqlDbType.Integer).Value = iZeitBis;
                }

                if (!ucbUebung.Checked) sSQL += " AND pruebung = 0";
                if (rb2Minusbons.Checked) sSQL += " AND prbomenge < 0";
                if (rb2Preisaenderungen.Checked) sSQL += " AND prbopraend <> ''";

                // Each call appends its own parameters after all earlier ones, matching the order
                // of its placeholders. The operator fields are compared as integers, and empty
                // text boxes add nothing.
                sSQL += Eingabefilter(tbBediener.Text, "CAST(prke AS INTEGER)");
                sSQL += Eingabefilter(tbCommis.Text, "CAST(prke2 AS INTEGER)");
                sSQL += Eingabefilter(tbArtikel.Text, "prboarnr");
                sSQL += Eingabefilter(tbTisch.Text, "prtinr");
                sSQL += Eingabefilter(tbBonRgNr.Text, "prbobonr");
                sSQL += Eingabefilter(tbKasse.Text, "prwsnr");
                sSQL += Eingabefilter(tbZimmer.Text, "przinr");
                // Gruppierung: Kriterien mit eigener Spalte ordnen vor der zeitlichen Reihenfolge
                sSQL += " ORDER BY ";
                // Each group criterion that has its own column becomes a sort key in the chosen
                // order; criteria without a column add nothing. For example, Bediener followed by
                // Datum gives "ORDER BY prke, prdatum, prdatum, prsort".
                foreach (formZENLAVIOgroup.GroupItems gi in frmGroup.GroupCriteria)
                {
                    if (gi == formZENLAVIOgroup.GroupItems.Datum) sSQL += "prdatum, ";
                    if (gi == formZENLAVIOgroup.GroupItems.Arbeitsstation) sSQL += "prwsnr, ";
                    if (gi == formZENLAVIOgroup.GroupItems.Bediener) sSQL += "prke, ";
                    if (gi == formZENLAVIOgroup.GroupItems.Bon_Nr) sSQL += "prbobonr, ";
                    if (gi == formZENLAVIOgroup.GroupItems.Zimmer) sSQL += "przinr, ";
                    if (gi == formZENLAVIOgroup.GroupItems.Internes_Konto) sSQL += "prbokontointern, ";
                }
                sSQL += "prdatum, prsort";

                DataSet dsProtokoll = new DataSet("Protokoll");
                DataTable tbl = dsProtokoll.Tables.Add("zenlavio");
                // The columns are filled by position, so their order must match the SELECT list
                // one for one: 27 columns for 27 reader fields.
                foreach (string s in new[] { "Datum", "Uhrzeit" }) tbl.Columns.Add(s, typeof(DateTime));
                foreach (string s in new[] { "Sort", "Art", "Satzart", "Passwortebene", "WSNR", "LaufendeNr" }) tbl.Columns.Add(s, typeof(decimal));
                foreach (string s in new[] { "Bediener", "Bediener2" }) tbl.Columns.Add(s, typeof(string));
                tbl.Columns.Add("Übung", typeof(bool));
                tbl.Columns.Add("Tisch", typeof(decimal));
                tbl.Columns.Add("Gastkurzbez", typeof(string));
                foreach (string s in new[] { "RgNr", "ZimmerNr", "BonNr" }) tbl.Columns.Add(s, typeof(decimal));
                tbl.Columns.Add("ArtikelNr", typeof(int));
                tbl.Columns.Add("ArtikelBez", typeof(string));
                foreach (string s in new[] { "Menge", "Preis" }) tbl.Columns.Add(s, typeof(decimal));
                tbl.Columns.Add("InternesKonto", typeof(string));
                tbl.Columns.Add("Rabatt", typeof(decimal));
                foreach (string s in new[] { "Gramm", "Tara" }) tbl.Columns.Add(s, typeof(int));
                foreach (string s in new[] { "LagerVon", "LagerNach", "GrafBeilage" }) tbl.Columns.Add(s, typeof(string));

                cmd.CommandText = sSQL;
                _dr = cmd.ExecuteReader();
                while (_dr.Read())
                {
                    DateTime dtDatum = help.DatumParsen(_dr.GetValue(0).ToString());
                    // Wochentag: Eintrag 0 = alle, 1 bis 7 = Montag bis Sonntag
                    if (uceWochentag.SelectedIndex > 0 && ((int)dtDatum.DayOfWeek + 6) % 7 + 1 != uceWochentag.SelectedIndex) continue;

                    DataRow row = tbl.NewRow();
                    row[0] = dtDatum;
                    // The time of day from pruhrz is added onto the parsed date, so Uhrzeit holds
                    // the full timestamp.
                    row[1] = dtDatum.Add(help.UhrzeitParsen(_dr.GetValue(1).ToString()).TimeOfDay);
                    for (int i = 2; i < _dr.FieldCount; i++)
                        if (!_dr.IsDBNull(i)) row[i] = (tbl.Columns[i].DataType == typeof(bool)) ? Convert.ToInt32(_dr.GetValue(i)) != 0 : _dr.GetValue(i);
                    tbl.Rows.Add(row);
                }
                _dr.Close();

                // A new report instance is created for each output, so data registered for an
                // earlier output does not carry over.
                rpt = new Reports.ProtChron();
                rpt.RegData(dsProtokoll);
                ((Reports.ProtChron)rpt).Text7.Text = sFaName;
                ((Reports.ProtChron)rpt).Text13.Text = "Zeitraum: " + udtDatumVon.DateTime.ToString("dd.MM.yyyy") + " " + udtZeitVon.DateTime.ToString("HH:mm") +
                                                      " - " + udtDatumBis.DateTime.ToString("dd.MM.yyyy") + " " + udtZeitBis.DateTime.ToString("HH:mm");
                ((Reports.ProtChron)rpt).Filter.Text = tbTitel.Text;
                // The report is rendered once, before it is exported, printed or shown.
                rpt.Render(false);

                if (bAusgabeAlsProtKette && help.Monatsauswertungen)
                {
                    // Monatsauswertungen: für die E-Mail in das Verzeichnis der Auswertung, sonst auf deren Drucker
                    if (help.MonatsauswertungenEmail)
                        rpt.ExportDocument(StiExportFormat.Pdf, help.WorkingDirectory + "\\" + help.MonatsauswertungenGUID + "\\Protokoll_" + DateTime.Now.ToString("HHmmssfff") + ".pdf");
                    if (help.MonatsauswertungenDrucker)
                        rpt.Print(false, help.MonatsauswertungenPrinterSettings);
                }
                else if (rbAusgabeBildschirm.Checked)
                    rpt.Show(this);
                else
                    rpt.Print();
            }
            catch (PsqlException pe)
            {
                // Each handler closes a reader that is still open, so the shared command can be
                // used again.
                if (_dr != null && !_dr.IsClosed) _dr.Close();
                help.log.Show_MessageBox_PSQLException(clsKalog.enumTabellen.kapr, pe, MessageBoxButtons.OK);
            }
            catch (FormatException)
            {
                if (_dr != null && !_dr.IsClosed) _dr.Close();
                // A FormatException thrown by Eingabefilter for badly formed input ends up here
                // and shows sMessageFormat, which times out during chain output.
                help.log.Show_MessageBox(clsKalog.enumTabellen.kapr, sMessageFormat, MessageBoxButtons.OK,
                                         (bAusgabeAlsProtKette) ? Convert.ToUInt32(5000) : Convert.ToUInt32(0));
            }
            catch (Exception ex)
            {
                if (_dr != null && !_dr.IsClosed) _dr.Close();
                help.log.Show_MessageBox_Exception(clsKalog.enumTabellen.kapr, ex, MessageBoxButtons.OK);
            }
            finally
            {
                Ausgabe_Status_Reset();
            }
        }

        /// <summary>
        /// Bedingung für eine Eingabe wie "3,5,10-20" (Einzelwerte und Bereiche, durch Komma getrennt) auf das
        /// Feld, mit den Werten als Parameter. Leere Eingabe gibt keine Bedingung; ein falsches Format wirft
        /// FormatException.
        /// </summary>
        private string Eingabefilter(string Eingabe, string Feld)
        {
            // Whitespace-only input also yields no condition, so an empty text box means no
            // restriction on the field.
            if (Eingabe.Trim() == string.Empty) return string.Empty;

            List<string> sListBedingung = new List<string>();
            foreach (string s in Eingabe.Split(','))
            {
                // More than one "-" in a part is rejected here. A part with nothing before or
                // after its dash, such as "-5" or "5-", fails in decimal.Parse instead.
                string[] sVonBis = s.Split('-');
                if (sVonBis.Length > 2) throw new FormatException();
                // Each parameter is named "p" followed by the current parameter count, so names
                // never collide with the ones already added. Values are parsed as decimals.
                cmd.Parameters.Add("p" + cmd.Parameters.Count, PsqlDbType.Decimal).Value = decimal.Parse(sVonBis[0].Trim());
                if (sVonBis.Length == 1)
                    sListBedingung.Add(Feld + " = ?");
                else
                {
                    cmd.Parameters.Add("p" + cmd.Parameters.Count, PsqlDbType.Decimal).Value = decimal.Parse(sVonBis[1].Trim());
                    sListBedingung.Add(Feld + " BETWEEN ? AND ?");
                }
            }
            // For example, "3,10-20" on prwsnr gives " AND (prwsnr = ? OR prwsnr BETWEEN ? AND ?)"
            // with three parameters: 3, 10 and 20.
            return " AND (" + string.Join(" OR ", sListBedingung) + ")";
        }

        #endregion Ausgabe
    }
}

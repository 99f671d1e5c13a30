/*
 * Builds the touch-screen grids of article buttons on the booking form and turns presses on them
 * into bookings. DisplayArtikelNeu fills one panel per group and page from
 * clsVariablen.tabArtikel. It takes each button's price line by position from the pipe-separated
 * Daten2 string and caches the finished panel in clsVariablen.hashArtikelPanel, so later calls
 * only rewrite the prices. DisplayFixeBeilagenArtikel builds a panel that is not cached, from
 * prepared text entries for side dishes. The buttons' handlers only queue the pressed button in
 * _clickBuffer; tmClickBuffer_Tick later hands the newest queued button to ArtikelButtonClicked
 * while no busy flag is set, and that method pages, edits the article set or writes the booking.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Sysbytes.ControlLibrary;

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonieren : Form
    {
        /// <summary>
        /// Shows the buttons of group sparte, page 1 or, with nextsite, page 2, and leaves the
        /// shown panel in pnArtikel. Page 1 holds at most 71 articles followed by a forward button.
        /// Page 2 relies on lastIndex, which is set while page 1 is built.
        /// </summary>
        private void DisplayArtikelNeu(string sparte, Boolean nextsite)
        {
            // Kept so the paging buttons and bookings in ArtikelButtonClicked know the current
            // group.
            aktSparte = sparte;

            // Cache key: the group name for page 1, and the group name followed by "2" for page 2.
            string dispTabNr = sparte;
            if (nextsite)
                dispTabNr = sparte + "2";

            // left and top are the next button's pixel position in the panel. 105 wide by 113 high
            // is the size used for up to 25 articles.
            int left = 0;
            int top = 0;
            int arSizeY = 113;
            int arSizeX = 105;

            // Only rows whose art column matches V are shown, or E when tiFassung is set.
            string article = "V";
            if (tiFassung)
                article = "E";

            // groupBuffer counts the buttons in the current row, nextPageCount the buttons on the
            // page and pgmCount the position in the price list. abortFlag marks that the forward
            // button was placed.
            int groupBuffer = 0;
            int ArcountOnPage = 0;
            int nextPageCount = 0;
            int pgmCount = 0;
            Boolean abortFlag = false;

            Font arFont = new Font("Sans Serif", (int)(12 * scaleFont), FontStyle.Bold);

            // The default of 4 gives five buttons per row, because a row breaks only once
            // groupBuffer exceeds groupCount.
            int groupCount = 4;

            DataRow[] tabArticle;

            try
            {
                // Position n of this list is the price of the n-th article button of the group in
                // selection order, and page 2 continues at position 71.
                string[] liData = _MKD.KasseDaten.Daten2.Split('|');

                // A null cache or a set isArtikelChanged flag drops all cached panels, so every
                // group is rebuilt on its next display.
                if (clsVariablen.hashArtikelPanel == null || clsVariablen.isArtikelChanged)
                {
                    clsVariablen.isArtikelChanged = false;
                    clsVariablen.hashArtikelPanel = new Hashtable();
                    Panel pnDummy = new Panel();
                    clsVariablen.hashArtikelPanel.Add("PNNULL", pnDummy);
                }

                // Cached panel: it is swapped in and only the price line of each button is
                // rewritten from its Tag2, which holds the label without the price. Paging buttons
                // carry "####" in Tag2 and keep their arrow text.
                if (clsVariablen.hashArtikelPanel.Contains(dispTabNr))
                {
                    string stampedPgmData = string.Empty;

                    this.Controls.Remove(pnArtikel);
                    pnArtikel = (Panel)clsVariablen.hashArtikelPanel[dispTabNr];
                    // Price positions on page 2 start at 71, right after the 71 articles of page
                    // 1.
                    int pgmIndex = nextsite ? 71 : 0;

                    foreach (Control ctr in pnArtikel.Controls)
                    {
                        stampedPgmData = string.Empty;

                        if (ctr is SBButton)
                        {
                            SBButton sbtn = (SBButton)ctr;
                            // pgmIndex counts every SBButton in control order from 0 on page 1 and
                            // from 71 on page 2, paging buttons included. Buttons beyond the end of liData get an empty
                            // price line.
                            if (pgmIndex < liData.Length)
                            {
                                // A price of 0 or below shows no price line. A non-numeric entry
                                // makes double.Parse throw into the catch below.
                                if (double.Parse(liData[pgmIndex]) > 0)
                                    stampedPgmData = clsHelpFunc.GetFormatedDouble2(liData[pgmIndex]);
                                else
                                    stampedPgmData = string.Empty;
                                pgmIndex++;
                            }

                            if (sbtn.Tag2 != null)
                            {
                                if (sbtn.Tag2.ToString() != "####")
                                    ctr.Text = sbtn.Tag2.ToString() + Environment.NewLine + stampedPgmData;
                            }
                        }
                    }

                    this.Controls.Add(pnArtikel);
                    pnArtikel.Visible = true;
                    return;
                }

                // Not cached: a new panel takes the old one's place and size and stays hidden
                // until its buttons are placed.
                Panel pEref = new Panel();

                pEref.Location = pnArtikel.Location;
                pEref.Size = pnArtikel.Size;
                pEref.Visible = false;
                pnArtikel.Visible = false;

                this.Controls.Add(pEref);

                foreach (Control ctr in pEref.Controls)
                {
                    pEref.Controls.Remove(ctr);
                }

                pEref.Controls.Clear();

                // Page 2 selects only rows with index above lastIndex, which page 1 set from its
                // last article button. The row that page 1 turned into the forward button is
                // therefore still offered on page 2.
                if (nextsite)
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                    {
                        tabArticle = clsVariablen.tabArtikel.Select("art LIKE '" + article + "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex.ToString());
                    }
                    else tabArticle = clsVariablen.tabArtikel.Select("art LIKE '" + article + "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex.ToString());
                    // Price positions continue where page 1 stopped.
                    pgmCount = 71;
                }
                else
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                    {
                        tabArticle = clsVariablen.tabArtikel.Select("art LIKE '" + article + "' AND sparte LIKE '" + sparte + "'");
                    }
                    else
                    {
                        tabArticle = clsVariablen.tabArtikel.Select("art LIKE '" + article + "' AND sparte LIKE '" + sparte + "'");
                    }
                }

                // The row count chooses the button size. On page 2 one slot is added for the back
                // button.
                ArcountOnPage = tabArticle.GetLength(0);

                Double fontStd = 9;

                Double fontSmall = 10;

                Double fontSmallest = 11;

                if (nextsite)
                    ArcountOnPage++;

                // Size tiers by count, with groupCount + 1 buttons per row: 26 to 36 give 88 by 96
                // with 6 per row, 37 to 49 give 75 by 82 with 7, 50 to 56 give 75 by 71 with 7,
                // and above 56 give 65 by 64 with 8. Example: 40 articles fall in the 37 to 49
                // tier and fill five rows of 7 and one row of 5.
                if (ArcountOnPage > 56 | nextsite)
                {
                    arSizeY = 64;
                    arSizeX = 65;
                    groupCount = 7;
                    // Font size 9 above 56 articles, 10 for 37 to 56, 11 for 26 to 36 and 12 up to
                    // 25, each multiplied by scaleFont and cut to an integer.
                    arFont = new Font("Sans Serif", (int)(fontStd * scaleFont), FontStyle.Regular);
                }

                if (ArcountOnPage > 36 && !(ArcountOnPage > 49))
                {
                    arSizeY = 82;
                    arSizeX = 75;
                    groupCount = 6;
                    arFont = new Font("Sans Serif", (int)(fontSmall * scaleFont), FontStyle.Bold);
                }

                if (ArcountOnPage > 25 && !(ArcountOnPage > 36))
                {
                    arSizeY = 96;
                    arSizeX = 88;
                    groupCount = 5;
                    arFont = new Font("Sans Serif", (int)(fontSmallest * scaleFont), FontStyle.Bold);
                }

                if (ArcountOnPage > 49 && !(ArcountOnPage > 56))
                {
                    arSizeY = 71;
                    arSizeX = 75;
                    groupCount = 6;
                    arFont = new Font("Sans Serif", (int)(fontSmall * scaleFont), FontStyle.Bold);
                }

                // Page 2 always uses the smallest tier with a bold font, whatever the count tiers
                // above chose.
                if (nextsite)
                {
                    arSizeY = 64;
                    arSizeX = 65;
                    groupCount = 7;
                    arFont = new Font("Sans Serif", (int)(fontStd * scaleFont), FontStyle.Bold);
                }

                // In full-screen mode the chosen sizes are scaled by scaleX and scaleY. groupCount
                // stays, so the buttons per row do not change.
                if (_MKD.KasseDaten.Vollbild)
                {
                    arSizeY = (int)(arSizeY * scaleY);
                    arSizeX = (int)(arSizeX * scaleX);
                }

                foreach (DataRow row in tabArticle)
                {
                    // Row break before placing: once groupCount + 1 buttons fill a row, the next
                    // one starts at left 0 one button height lower.
                    if (groupBuffer > groupCount)
                    {
                        top += arSizeY;
                        left = 0;
                        groupBuffer = 0;
                    }

                    SBButton ctrl = new SBButton();

                    ctrl.RoundedCorners = false;
                    ctrl.ShowFocusCue = false;

                    // After 71 buttons, the 72nd row becomes the red forward button tagged
                    // NEXTSITE instead of an article. abortFlag ends the loop once it is added, so
                    // lastIndex still points at the 71st article.
                    if (nextPageCount > 70)
                    {
                        ctrl.Location = new System.Drawing.Point(left, top);
                        ctrl.Text = "-->>";
                        ctrl.Tag2 = "####";
                        ctrl.Tag = "NEXTSITE";
                        ctrl.Height = arSizeY;
                        ctrl.Width = arSizeX;
                        ctrl.Font = arFont;
                        ctrl.BackColor = Color.Red;
                        abortFlag = true;
                    }
                    else
                    {
                        string artFormatStampData = string.Empty;
                        // Second text line: the unit from einheit when tiFassung is set, otherwise
                        // the formatted price at pgmCount if it is above 0.
                        if (tiFassung)
                        {
                            artFormatStampData = row["einheit"].ToString();
                        }
                        else
                        {
                            if (double.Parse(liData[pgmCount]) > 0)
                                artFormatStampData = clsHelpFunc.GetFormatedDouble2(liData[pgmCount]);
                        }
                        ctrl.Location = new System.Drawing.Point(left, top);
                        string arbez = new string(' ', 34);
                        arbez = row["arbez"].ToString();

                        // arzeile2 and arzeile3 are 1-based positions in arbez where the second
                        // and third label lines start, and 0 means no break.
                        int arrow2 = int.Parse(row["arzeile2"].ToString());
                        int arrow3 = int.Parse(row["arzeile3"].ToString());

                        // A break position past the end of the text is dropped.
                        if (arbez.Length < arrow2)
                            arrow2 = 0;

                        if (arbez.Length < arrow3)
                            arrow3 = 0;

                        // A third break is kept only after a valid second break and to its right.
                        if ((arrow2 == 0 && arrow3 > 0) || arrow3 <= arrow2)
                        {
                            arrow3 = 0;
                        }

                        if (arrow2 == 0 && arrow3 == 0)
                        {
                            // Tag2 keeps the label without the price line so a cached panel can be
                            // given fresh prices.
                            ctrl.Tag2 = row["arbez"].ToString().Trim();
                            ctrl.Text = row["arbez"].ToString().Trim() + Environment.NewLine + artFormatStampData;
                        }
                        else
                        {
                            // Two lines split before position arrow2: "Wiener Schnitzel" with
                            // arrow2 8 gives "Wiener" and "Schnitzel".
                            if (arrow2 > 0 && arrow3 == 0)
                            {
                                ctrl.Tag2 = row["arbez"].ToString().Substring(0, arrow2 - 1).Trim() + Environment.NewLine + row["arbez"].ToString().Substring(arrow2 - 1).Trim();
                                ctrl.Text = row["arbez"].ToString().Substring(0, arrow2 - 1).Trim() + Environment.NewLine + row["arbez"].ToString().Substring(arrow2 - 1).Trim() + Environment.NewLine + artFormatStampData;

                            }
                            else
                            {
                                // Three lines, e.g. "Wiener Schnitzel mit Pommes" with breaks 8
                                // and 18: length1 is 10 and the lines are "Wiener", "Schnitzel"
                                // and "mit Pommes".
                                int length1 = arrow3 - arrow2;
                                string arZeile1 = (row["arbez"].ToString().Substring(0, arrow2 - 1)).Trim();
                                string arZeile2 = (row["arbez"].ToString().Substring(arrow2 - 1, length1)).Trim();
                                string arZeile3 = (row["arbez"].ToString().Substring(arrow3 - 1)).Trim();
                                ctrl.Tag2 = arZeile1.Trim() + Environment.NewLine + arZeile2.Trim() + Environment.NewLine + arZeile3.Trim();
                                ctrl.Text = arZeile1.Trim() + Environment.NewLine + arZeile2.Trim() + Environment.NewLine + arZeile3.Trim() + Environment.NewLine + artFormatStampData;
                            }
                        }
                        // Tag carries the article number that ArtikelButtonClicked books.
                        ctrl.Tag = row["arnr"].ToString();
                        ctrl.Height = arSizeY;
                        ctrl.Width = arSizeX;
                        ctrl.Font = arFont;
                        ctrl.BackColor = Color.Cyan;

                        // lastIndex follows the last article placed, and page 2 resumes after it.
                        lastIndex = int.Parse(row["index"].ToString());
                    }

                    // Colour code 0 gives a blank slot with no text, the panel's colour and no
                    // click handlers. It still takes a grid position and a price position. The
                    // forward button on such a row stays red and clickable.
                    int farb = int.Parse(row["farbe"].ToString());
                    if (farb == 0 && !abortFlag)
                        ctrl.Text = string.Empty;

                    // A forward button on a row with a non-zero colour code takes that row's
                    // colours from GetColors instead of red.
                    KassePelrivexFarben colors = (farb == 0 && abortFlag) ? new KassePelrivexFarben(Color.White, Color.Red) : GetColors(farb);

                    ctrl.BackColor = colors.BackColor;
                    ctrl.ForeColor = colors.ForeColor;

                    // Both style colours and the glow get the same colour, and mouse-over uses the
                    // same style object as the default.
                    ctrl.DefaultStyle.BackColor1 = colors.BackColor;
                    ctrl.DefaultStyle.BackColor2 = colors.BackColor;
                    ctrl.DefaultStyle.GlowColor = colors.BackColor;
                    ctrl.DefaultStyle.HightLightOpacity1 = 200;
                    ctrl.DefaultStyle.HightLightOpacity2 = 0;
                    ctrl.DefaultStyle.TextColor = colors.ForeColor;
                    ctrl.DefaultStyle.Font = arFont;
                    ctrl.MouseOverStyle = ctrl.DefaultStyle;

                    // Press events only queue the button. The booking happens later in
                    // tmClickBuffer_Tick.
                    if (farb != 0 || abortFlag)
                    {
                        ctrl.Click += new EventHandler(bArtikel_Click);
                        ctrl.DoubleClick += new EventHandler(bArtikel_DoubleClick);
                        ctrl.MouseDown += new MouseEventHandler(bArtikel_MouseDown);
                        ctrl.MouseUp += new MouseEventHandler(bArtikel_MouseUp);
                        ctrl.MouseLeave += new EventHandler(bArtikel_MouseLeave);
                    }

                    // Each button starts one pixel right of the previous one's right edge.
                    left = left + arSizeX + 1;

                    groupBuffer++;
                    nextPageCount++;
                    pgmCount++;

                    pEref.Controls.Add(ctrl);

                    if (abortFlag)
                    {
                        break;
                    }
                }

                // Page 2 ends with the back button tagged PREVIOUSSITE, placed after the last
                // button by the same row-break rule. It gets only a Click handler.
                if (nextsite)
                {
                    if (groupBuffer > groupCount)
                    {
                        top += arSizeY;
                        left = 0;
                        groupBuffer = 0;
                    }

                    SBButton nextSite = new SBButton();

                    nextSite.Location = new System.Drawing.Point(left, top);
                    nextSite.Text = "<<--";
                    nextSite.Tag2 = "####";
                    nextSite.Tag = "PREVIOUSSITE";
                    nextSite.Height = arSizeY;
                    nextSite.Width = arSizeX;
                    nextSite.Font = arFont;
                    nextSite.BackColor = Color.Red;
                    nextSite.Click += new EventHandler(bArtikel_Click);
                    abortFlag = true;

                    pEref.Controls.Add(nextSite);
                }

                // The new panel is cached under its key and replaces pnArtikel on the form.
                if (!clsVariablen.hashArtikelPanel.Contains(dispTabNr))
                {
                    this.Controls.Remove(pnArtikel);
                    clsVariablen.hashArtikelPanel.Add(dispTabNr, pEref);

                    pnArtikel = pEref;

                    int anz = pEref.Controls.Count;

                    this.Controls.Add(pnArtikel);
                    pnArtikel.Visible = true;
                }
                else
                {
                    this.Controls.Remove(pnArtikel);
                    pnArtikel = (Panel)clsVariablen.hashArtikelPanel[dispTabNr];
                    pnArtikel.Visible = true;
                    this.Controls.Add(pnArtikel);
                    int anz = pnArtikel.Controls.Count;
                    return;
                }

                pnArtikel.Visible = true;
            }
            catch (Exception e)
            {
                // Every error is logged and swallowed. The previous panel, hidden above, is shown
                // again.
                clsLogException _LogException = new clsLogException(e, clsVariablen.Workstation);

                // The cached branch may already have removed pnArtikel from the form, so it is
                // added back before being shown.
                if (!this.Controls.Contains(pnArtikel))
                    this.Controls.Add(pnArtikel);

                pnArtikel.Visible = true;
            }
        }

        /// <summary>
        /// Spartenanzeige von den Beilagenartikeln
        /// </summary>
        /// <param name="ldata"></param>
        private void DisplayFixeBeilagenArtikel(List<string> ldata)
        {
            // Each ldata entry is split at '|'. Field 0 is the article number for Tag and fields 1
            // and 2 are the first text lines. With four fields, field 3 is the price; with five or
            // more, field 3 is an optional third line, field 4 the price and field 5 an optional
            // limit quantity. An entry with fewer than four fields throws into the catch, and the
            // buttons placed so far stay.
            int left = 0;
            int top = 0;
            int sizeY = 113;
            int sizeX = 105;
            int anzArt = ldata.Count;
            Boolean abortFlag = false;

            Double fontStd = 9;

            Double fontSmall = 10;

            Double fontSmallest = 11;

            Font arFont = new Font("Sans Serif", (int)(12 * scaleFont), FontStyle.Bold);

            int groupCount = 4;

            Color backcolor = Color.LightYellow;

            // Same size tiers as DisplayArtikelNeu by entry count. abortFlag is false here, so
            // only a count above 56 selects the smallest tier.
            if (anzArt > 56 | abortFlag)
            {
                sizeX = 65;
                sizeY = 64;
                groupCount = 7;
                arFont = new Font("Sans Serif", (int)(fontStd * scaleFont), FontStyle.Regular);
            }

            if (anzArt > 36 && !(anzArt > 49))
            {
                sizeX = 75;
                sizeY = 82;
                groupCount = 6;
                arFont = new Font("Sans Serif", (int)(fontSmall * scaleFont), FontStyle.Bold);
            }

            if (anzArt > 25 && !(anzArt > 36))
            {
                sizeX = 88;
                sizeY = 96;
                groupCount = 5;
                arFont = new Font("Sans Serif", (int)(fontSmallest * scaleFont), FontStyle.Bold);
            }

            if (anzArt > 49 && !(anzArt > 56))
            {
                sizeX = 75;
                sizeY = 71;
                groupCount = 6;
                arFont = new Font("Sans Serif", (int)(fontSmall * scaleFont), FontStyle.Bold);
            }

            // Full-screen scaling applies to the sizes only, not to the buttons per row.
            if (_MKD.KasseDaten.Vollbild)
            {
                sizeY = (int)(sizeY * scaleY);
                sizeX = (int)(sizeX * scaleX);
            }

            int artCount = 0;
            int nextPageCount = 0;
            int pgmCount = 1;
            Boolean hasNegPreise = false;

            try
            {
                // A cached group panel keeps its buttons: the side dishes get a panel of their own.
                if (clsVariablen.hashArtikelPanel != null && clsVariablen.hashArtikelPanel.ContainsValue(pnArtikel))
                {
                    this.Controls.Remove(pnArtikel);

                    // Replaces a cached panel so that the Clear below cannot strip its buttons.
                    // The new panel takes the old one's place and is not added to the cache.
                    Panel pnBeil = new Panel();
                    pnBeil.Location = pnArtikel.Location;
                    pnBeil.Size = pnArtikel.Size;

                    pnArtikel = pnBeil;
                    this.Controls.Add(pnArtikel);
                }

                // Clear only reaches a panel outside the cache: either a fresh one or an earlier
                // side-dish panel.
                pnArtikel.Controls.Clear();

                foreach (string disp in ldata)
                {
                    Boolean hasMultPrice = false;
                    Boolean hasQty = false;
                    string[] liText = disp.Split('|');

                    if (liText.Length > 4) hasMultPrice = true;
                    if (liText.Length > 5) hasQty = true;

                    // Row break after groupCount + 1 buttons, as in DisplayArtikelNeu.
                    if (artCount > groupCount)
                    {
                        top += sizeY;
                        left = 0;
                        artCount = 0;
                    }

                    SBButton ctrl = new SBButton();

                    string dispPgm = string.Empty;

                    if (hasMultPrice)
                    {
                        // The price shows only when it is above 0, and a blank field 3 leaves out
                        // the third text line.
                        if (double.Parse(liText[4]) > 0)
                            dispPgm = clsHelpFunc.GetFormatedDouble2(liText[4].Trim());
                        ctrl.Location = new Point(left, top);
                        if (string.IsNullOrEmpty(liText[3].Trim()))
                        {
                            ctrl.Text = liText[1].Trim() + Environment.NewLine + liText[2].Trim() + Environment.NewLine + dispPgm;
                        }
                        else
                            ctrl.Text = liText[1].Trim() + Environment.NewLine + liText[2].Trim() + Environment.NewLine + liText[3].Trim() + Environment.NewLine + dispPgm;
                        ctrl.Tag = liText[0];
                        ctrl.Height = sizeY;
                        ctrl.Width = sizeX;
                        ctrl.Font = arFont;

                        // The limit field sets the side-dish limit for the whole form. A positive
                        // number turns FixeBeilagenAktiv on, anything else turns it off, and the
                        // running count vglMengeFixeBeilagen restarts at 0. With several such
                        // entries the last one wins.
                        if (hasQty)
                        {
                            try
                            {
                                if (!int.TryParse(liText[5].Trim(), out GrenzMengeFixeBeilagen))
                                {
                                    GrenzMengeFixeBeilagen = 0;
                                    FixeBeilagenAktiv = false;
                                }
                                if (GrenzMengeFixeBeilagen == 0)
                                {
                                    FixeBeilagenAktiv = false;
                                    vglMengeFixeBeilagen = 0;
                                }

                                if (GrenzMengeFixeBeilagen > 0)
                                    FixeBeilagenAktiv = true;

                                vglMengeFixeBeilagen = 0;
                            }
                            catch
                            { }
                        }
                    }
                    else
                    {
                        // Four-field entry: field 3 is the price.
                        if (double.Parse(liText[3]) > 0)
                            dispPgm = clsHelpFunc.GetFormatedDouble2(liText[3].Trim());
                        ctrl.Location = new Point(left, top);
                        ctrl.Text = liText[1].Trim() + Environment.NewLine + liText[2].Trim() + Environment.NewLine + dispPgm;
                        ctrl.Tag = liText[0];
                        ctrl.Height = sizeY;
                        ctrl.Width = sizeX;
                        ctrl.Font = arFont;
                    }

                    // Cyan with UseHardColor, otherwise PaleTurquoise. Side-dish buttons ignore
                    // colour codes.
                    Color farb = Color.Cyan;

                    if (!_MKD.KasseDaten.UseHardColor)
                        farb = Color.PaleTurquoise;

                    ctrl.BackColor = farb;
                    ctrl.BackColor = farb;

                    ctrl.DefaultStyle.BackColor1 = farb;
                    ctrl.DefaultStyle.BackColor2 = farb;
                    ctrl.DefaultStyle.GlowColor = farb;
                    ctrl.DefaultStyle.HightLightOpacity1 = 200;
                    ctrl.DefaultStyle.HightLightOpacity2 = 0;
                    ctrl.DefaultStyle.Font = arFont;
                    ctrl.MouseOverStyle = ctrl.DefaultStyle;
                    // Same handlers as the article buttons except DoubleClick.
                    ctrl.Click += new EventHandler(bArtikel_Click);
                    ctrl.MouseDown += new MouseEventHandler(bArtikel_MouseDown);
                    ctrl.MouseUp += new MouseEventHandler(bArtikel_MouseUp);
                    ctrl.MouseLeave += new EventHandler(bArtikel_MouseLeave);

                    left = left + sizeX + 1;

                    artCount++;
                    nextPageCount++;
                    pgmCount++;

                    pnArtikel.Controls.Add(ctrl);

                    if (hasNegPreise)
                    {
                        break;
                    }
                }
            }
            catch (Exception e)
            {
                // Errors are logged and swallowed, and the buttons added before the failing entry
                // stay on the panel.
                clsLogException _LogException = new clsLogException(e, clsVariablen.Workstation);
            }
            finally
            {
                // Set even when building failed.
                SpartenButtonBeilagePressed = true;
            }
        }

        /// <summary>
        /// Palette used when UseHardColor is set. Codes 1 to 21 each map to a colour pair, codes 10
        /// to 15 repeat codes 1 to 6, and any other code gets the default pair of white and cyan.
        /// </summary>
        private KassePelrivexFarben GetColor(int farbe)
        {
            KassePelrivexFarben retColors;
            switch (farbe)
            {
                case 1:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkBlue);
                    break;
                case 2:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkCyan);
                    break;
                case 3:
                    retColors = new KassePelrivexFarben(Color.White, Color.Gray);
                    break;
                case 4:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkGreen);
                    break;
                case 5:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkMagenta);
                    break;
                case 6:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkRed);
                    break;
                case 7:
                    retColors = new KassePelrivexFarben(Color.Black, Color.Yellow);
                    break;
                case 8:
                    retColors = new KassePelrivexFarben(Color.White, Color.Black);
                    break;
                case 9:
                    retColors = new KassePelrivexFarben(Color.White, Color.Peru);
                    break;
                case 10:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkBlue);
                    break;
                case 11:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkCyan);
                    break;
                case 12:
                    retColors = new KassePelrivexFarben(Color.White, Color.Gray);
                    break;
                case 13:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkGreen);
                    break;
                case 14:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkMagenta);
                    break;
                case 15:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkRed);
                    break;
                case 16:
                    retColors = new KassePelrivexFarben(Color.White, Color.Blue);
                    break;
                case 17:
                    retColors = new KassePelrivexFarben(Color.Black, Color.Cyan);
                    break;
                case 18:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkGray);
                    break;
                case 19:
                    retColors = new KassePelrivexFarben(Color.Black, Color.LightGreen);
                    break;
                case 20:
                    retColors = new KassePelrivexFarben(Color.White, Color.Magenta);
                    break;
                case 21:
                    retColors = new KassePelrivexFarben(Color.White, Color.Red);
                    break;
                default:
                    retColors = retColors = new KassePelrivexFarben(Color.White, Color.Cyan);
                    break;
            }
            return retColors;
        }

        /// <summary>
        /// Lighter palette used when UseHardColor is off. Codes 11 to 15 repeat codes 2 to 6, and
        /// any other code gets the default pair of black and LightSteelBlue.
        /// </summary>
        private KassePelrivexFarben GetColor2(int farbe)
        {
            KassePelrivexFarben retColors;
            switch (farbe)
            {
                case 1:
                    retColors = new KassePelrivexFarben(Color.White, Color.DodgerBlue);
                    break;
                case 2:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkTurquoise);
                    break;
                case 3:
                    retColors = new KassePelrivexFarben(Color.Black, Color.Silver);
                    break;
                case 4:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkSeaGreen);
                    break;
                case 5:
                    retColors = new KassePelrivexFarben(Color.White, Color.MediumOrchid);
                    break;
                case 6:
                    retColors = new KassePelrivexFarben(Color.White, Color.IndianRed);
                    break;
                case 7:
                    retColors = new KassePelrivexFarben(Color.Black, Color.Gold);
                    break;
                case 8:
                    retColors = new KassePelrivexFarben(Color.White, Color.Black);
                    break;
                case 9:
                    retColors = new KassePelrivexFarben(Color.White, Color.Chocolate);
                    break;
                case 10:
                    retColors = new KassePelrivexFarben(Color.White, Color.SteelBlue);
                    break;
                case 11:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkTurquoise);
                    break;
                case 12:
                    retColors = new KassePelrivexFarben(Color.Black, Color.Silver);
                    break;
                case 13:
                    retColors = new KassePelrivexFarben(Color.White, Color.DarkSeaGreen);
                    break;
                case 14:
                    retColors = new KassePelrivexFarben(Color.White, Color.MediumOrchid);
                    break;
                case 15:
                    retColors = new KassePelrivexFarben(Color.White, Color.IndianRed);
                    break;
                case 16:
                    retColors = new KassePelrivexFarben(Color.Black, Color.LightBlue);
                    break;
                case 17:
                    retColors = new KassePelrivexFarben(Color.Black, Color.PaleTurquoise);
                    break;
                case 18:
                    retColors = new KassePelrivexFarben(Color.Black, Color.Gainsboro);
                    break;
                case 19:
                    retColors = new KassePelrivexFarben(Color.Black, Color.PaleGreen);
                    break;
                case 20:
                    retColors = new KassePelrivexFarben(Color.Black, Color.Violet);
                    break;
                case 21:
                    retColors = new KassePelrivexFarben(Color.Black, Color.Salmon);
                    break;
                default:
                    retColors = retColors = new KassePelrivexFarben(Color.Black, Color.LightSteelBlue);
                    break;
            }
            return retColors;
        }

        /// <summary>
        /// Colour code 0 pairs white with the panel's own background colour. Any other code goes to
        /// the palette chosen by UseHardColor.
        /// </summary>
        private KassePelrivexFarben GetColors(int farbe)
        {
            if (farbe == 0)
            {
                return new KassePelrivexFarben(Color.White, pnArtikel.BackColor);
            }
            else if (_MKD.KasseDaten.UseHardColor) return GetColor(farbe);
            else return GetColor2(farbe);
        }

        #region buttons event handlers

        /// <summary>
        /// Click and double-click only queue the pressed button. tmClickBuffer_Tick does the work,
        /// so no booking runs inside the mouse event.
        /// </summary>
        private void bArtikel_Click(object sender, EventArgs e)
        {
            _clickBuffer.Add((SBButton)sender);
        }

        private void bArtikel_DoubleClick(object sender, EventArgs e)
        {
            _clickBuffer.Add((SBButton)sender);
        }

        /// <summary>
        /// Timer tick: refreshes the shown till date at most every 10 seconds, then hands at most
        /// one queued button to ArtikelButtonClicked.
        /// </summary>
        void tmClickBuffer_Tick(object sender, EventArgs e)
        {
            // Every 10 seconds the till settings are read again. Their first field is the till
            // date, stored in clsVariablen.Kassendatum and shown as dd.MM.yyyy. The timestamp
            // moves on even when the read returns nothing.
            if ((DateTime.Now - vglDateTimeTagDat).TotalSeconds > 10)
            {
                string ret = clsVariablen.BtrvAccess.GetKafaEinstellungenAllgemein();

                vglDateTimeTagDat = DateTime.Now;

                if (!string.IsNullOrEmpty(ret))
                {
                    string[] liData = clsHelpFunc.SplittStringData(ret);
                    clsVariablen.Kassendatum = liData[0];
                    lblTagesdatum.Text = clsHelpFunc.GetDateFromString(liData[0]).ToString("dd.MM.yyyy");
                }
            }

            // While CheckCodeMaskeFile reports true for this workstation, no button is processed
            // and the queue waits.
            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS))
                return;

            // Any busy flag, or isChipAktiv, blocks processing. The flags are all cleared once the
            // Seconds part of the time since vglDateTimeFlags exceeds 3. Because vglDateTimeFlags
            // is stamped on every idle tick, that span counts from the last tick without a flag.
            if (!(!isBonierungAktiv && !isStornoAktiv && !isUpDown && !isPreiseRefreshAktiv && !isLoading) || isChipAktiv)
            {
                if ((DateTime.Now - vglDateTimeFlags).Seconds > 3)
                {
                    isBonierungAktiv = false;
                    isStornoAktiv = false;
                    isUpDown = false;
                    isPreiseRefreshAktiv = false;
                    isLoading = false;
                    isChipAktiv = false;
                    clsVariablen.isButtonAktiv = false;
                    vglDateTimeFlags = DateTime.Now;
                }
            }
            else
            {
                vglDateTimeFlags = DateTime.Now;

                if (_clickBuffer != null)
                {
                    if (_clickBuffer.Count > 0)
                    {
                        // The newest entry is handled first, and only one per tick. Remove deletes
                        // the first equal entry, so with the same button queued twice the count
                        // still drops by one.
                        SBButton b = _clickBuffer[_clickBuffer.Count - 1];

                        if (_MKD.KasseDaten.SchlossAktiviert)
                            clsVariablen.bNoPollingKey = true;

                        ArtikelButtonClicked(b);
                        _clickBuffer.Remove(b);
                    }
                }
            }
        }

        /// <summary>
        /// Acts on a pressed button by its Tag. In add or delete mode it writes an article change,
        /// the paging tags request prices for the other page, and any other tag is booked with the
        /// quantity from txtEingabe. Errors are logged and shown in a message box.
        /// </summary>
        private void ArtikelButtonClicked(SBButton b)
        {
            try
            {
                if (isAddArtikelAktiv || _delArtikel)
                {
                    // Paging buttons carry no article number and are ignored in these modes.
                    if (b.Tag.ToString() == "NEXTSITE" || b.Tag.ToString() == "PREVIOUSSITE")
                    {
                        return;
                    }

                    // The article number is padded to 5 digits, e.g. 42 becomes 00042. A
                    // non-numeric Tag throws into the catch.
                    string tmpArnr = string.Format("{0:D5}", int.Parse(b.Tag.ToString()));

                    string param = string.Empty;

                    if (_delArtikel)
                    {
                        param = tmpArnr;
                        KassePelrivexFilePCOM.WriteKasseFile("DELARTIKEL", param, _MKD.WS);
                    }
                    else
                    {
                        param = _AddArnr + "|" + tmpArnr;
                        KassePelrivexFilePCOM.WriteKasseFile("ADDARTIKEL", param, _MKD.WS);
                    }

                    return;
                }

                // Paging does not rebuild the panel here. It stores the group and the wanted page
                // in arSparteDisp and arNextSite, sets isPreiseRefreshAktiv, which also blocks the
                // click queue, and asks for the group's prices with PREISE?.
                if (b.Tag.ToString() == "NEXTSITE")
                {
                    arSparteDisp = aktSparte;
                    arNextSite = true;
                    isPreiseRefreshAktiv = true;
                    KassePelrivexFilePCOM.WriteKasseFile("PREISE?", aktSparte, _MKD.WS);
                }
                else
                {
                    if (b.Tag.ToString() == "PREVIOUSSITE")
                    {
                        arSparteDisp = aktSparte;
                        arNextSite = false;
                        isPreiseRefreshAktiv = true;
                        KassePelrivexFilePCOM.WriteKasseFile("PREISE?", aktSparte, _MKD.WS);
                    }
                    else
                    {

                        if (bPgm)
                        {
                            btnStorePGMArtikel = b;
                        }

                        string qtyString = "1";
                        string multQtyString = "0";
                        int multQty = 0;
                        decimal testDecimal = new decimal();

                        // Input such as 3x1.5 splits at 'x' into a quantity and a second value.
                        // multQty is the second value times 100 as a positive integer, so 1.5
                        // gives 150; testDecimal still holds the second TryParse result, which is
                        // 0 when that part fails.
                        if (txtEingabe.Text.Contains("x"))
                        {
                            string[] liQty = txtEingabe.Text.Split('x');

                            if (decimal.TryParse(liQty[0], out testDecimal))
                            {
                                qtyString = liQty[0];
                            }
                            else
                            {
                                qtyString = "1";
                            }

                            if (decimal.TryParse(liQty[1], out testDecimal))
                            {
                                multQtyString = liQty[1];
                            }
                            else
                                multQtyString = "0";

                            multQty = Math.Abs((int)(testDecimal * 100));
                        }
                        else
                            qtyString = txtEingabe.Text;
                        // The quantity comes from the input and falls back to 1 when the input is
                        // empty, unparsable or 0.
                        double qty = 0;

                        try
                        {
                            if (!double.TryParse(qtyString, out qty))
                            {
                                qty = 0;
                            }
                        }
                        catch
                        {
                            qty = 1;
                        }

                        if (qty == 0)
                            qty = 1;

                        string vzString;
                        // A negative quantity becomes a "-" sign with the absolute amount, e.g. -2
                        // gives "-" and 2.
                        if (qty < 0)
                        {
                            qty = qty * -1;
                            vzString = "-";
                        }
                        else
                            vzString = "+";

                        // The article number is left-padded with zeros to 13 characters, e.g. 42
                        // becomes 0000000000042.
                        string artString = b.Tag.ToString().PadLeft(13, '0');

                        // Quantity in thousandths: 2.5 gives 2500 and 1 gives 1000.
                        int multQtyInt = Math.Abs((int)Math.Round(qty * 1000, 3));

                        // In side-dish mode bookings go to group BEIL.
                        if (isFixeBeilagen)
                            aktSparte = "BEIL";

                        // With a side-dish limit active, each press adds its quantity, rounded by
                        // Convert.ToInt32, to the running count. The press that takes the count
                        // over the limit is not booked; it switches groups via bsparte_Click and
                        // clears the limit. Example: with limit 2 and quantity 1 each, two presses
                        // are booked and the third switches back.
                        if (FixeBeilagenAktiv)
                        {
                            vglMengeFixeBeilagen = vglMengeFixeBeilagen + Convert.ToInt32(qty);

                            if (vglMengeFixeBeilagen > GrenzMengeFixeBeilagen)
                            {
                                if (FixeBeilagenSpartenButton != null)
                                    bsparte_Click(FixeBeilagenSpartenButton, new EventArgs());
                                else
                                    bsparte_Click(letzterSpartenButton, new EventArgs());
                                ResetMengenEingabe();

                                FixeBeilagenAktiv = false;
                                GrenzMengeFixeBeilagen = 0;
                                vglMengeFixeBeilagen = 0;

                                return;
                            }
                        }
                        // Books the sign, the quantity in thousandths, the padded article number,
                        // the group and the multiplier value.
                        WriteBonierungToCode(vzString, multQtyInt, artString, aktSparte, multQty);
                        ResetMengenEingabe();
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogException _LogException = new clsLogException(ex, clsVariablen.Workstation);

                MessageBox.Show("Fehler bei der Eingabe " + ex.Message);
            }
        }

        void bArtikel_MouseDown(object sender, MouseEventArgs e)
        {
        }

        void bArtikel_MouseUp(object sender, MouseEventArgs e)
        {
        }

        void bArtikel_MouseLeave(object sender, EventArgs e)
        {
        }

        #endregion //buttons event handlers
    }
}

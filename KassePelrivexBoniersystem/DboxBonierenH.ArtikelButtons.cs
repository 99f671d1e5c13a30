/*
 * Builds the article button grid for a sparte and reacts to presses on it. Each built page is kept
 * in a shared hashtable keyed by sparte, or sparte + "2" for the second page, and is swapped into
 * the form as pnArtikel. Side-dish lists get their own panel that is never cached. Prices come
 * from a pipe-separated string indexed by button position, with page 2 starting at entry 71, and
 * colours come from one of two palettes picked by the article's colour code. Button events only
 * queue the button; a timer later takes queued buttons one per tick and turns each into a booking,
 * an add/delete request or a price request written through KassePelrivexFilePCOM.
 */
#region Using

using System;
using System.Windows.Forms;
using System.Media;
using System.Drawing;
using Sysbytes.ControlLibrary;
using System.Collections.Generic;

using System.Data;

#endregion


namespace KassePelrivexBoniersystem
{
    public partial class DboxBonierenH : Form
    {

        #region Neuer Code für Sparten und Artikel

        /// <summary>
        /// Shows one article page for a sparte: page 1 when nextsite is false, page 2 when it is
        /// true. A page already in the cache only has its price lines refreshed. Otherwise rows are
        /// read from clsVariablen.tabArtikel, laid out in a grid sized by their count, stored in
        /// the cache and swapped in as pnArtikel. Any exception is logged and the current pnArtikel
        /// is put back on the form.
        /// </summary>
        private void DisplayArtikelNeu(string sparte, bool nextsite)
        {
            // aktSparte is set before anything else, so it names this sparte even if building
            // fails; ArtikelButtonClicked sends it with bookings and price requests.
            aktSparte = sparte;

            string ss = sparte;

            // Page 2 is cached under its own key, so both pages of a sparte can be held at once;
            // sparte "PIZ" gives the key "PIZ2".
            if (nextsite)
                ss = sparte + "2";

            int leftColumn = 0;
            int actRow = 0;
            // recWidth becomes each button's height and the vertical step between rows, and
            // pnWidth the button width; the size tiers below replace both.
            int recWidth = 113; // Breite Spalten dialog
            int pnWidth = 105; // Breite Buttonspalten
            string art = "V";

            // Articles are matched on column art, "V" normally and "E" when tiFassung is set;
            // tiFassung also shows the einheit column in place of a price.
            if (tiFassung) art = "E";

            int btnSpalte = 0;
            int btnzeilen = 0;
            int sz = 0;
            int p = 0;

            bool bAbbruch = false;

            Font f = new Font("Sans Serif",
                (int)(12.0 * scaleFont),
                FontStyle.Bold);
            // A row wraps only once actRow exceeds maxPerRow, so each row holds maxPerRow + 1
            // buttons: 5 with the default of 4, 8 with 7.
            int maxPerRow = 4;

            Color b = Color.LightYellow;
            try
            {
                // One price entry per button slot in display order, entries 0–70 for page 1 and 71
                // onward for page 2; an entry that does not parse as a double ends the method in
                // the catch block.
                string[] prices = _MKD.KasseDaten.Daten2.Split('|');

                // The cache lives in clsVariablen and so outlives this form; setting
                // isArtikelChanged discards every cached page, and the next display rebuilds from
                // tabArtikel.
                if (clsVariablen.hashArtikelPanel == null || clsVariablen.isArtikelChanged)
                {
                    clsVariablen.isArtikelChanged = false;
                    clsVariablen.hashArtikelPanel = new System.Collections.Hashtable();

                    clsVariablen.hashArtikelPanel.Add("PNNULL", new Panel());
                }

          
                // Cache hit: the stored panel is reused with its buttons and handlers, and only
                // the price line of each button is rewritten from the current price string.
                if (clsVariablen.hashArtikelPanel.Contains(ss))
                {
                    string pricetext = string.Empty;

                    // The form hosts one articles panel at a time; the page being left stays
                    // referenced by the cache only.
                    this.Controls.Remove(pnArtikel);

                    pnArtikel = (Panel)clsVariablen.hashArtikelPanel[ss];
                    p = nextsite ? 71 : 0;

                    foreach (Control c in pnArtikel.Controls)
                    {
                        pricetext = string.Empty;

                        if (c is SBButton)
                        {
                            SBButton btn = (SBButton)c;

                            // Prices are applied in the panel's control order, one entry per
                            // SBButton, starting at index 0, or 71 on page 2. Arrow buttons and
                            // blank placeholders also use up an entry, although their text is left
                            // alone.
                            if (p < prices.Length)
                            {
                                // A price of 0 or less gives an empty price line instead of a
                                // zero.
                                if (double.Parse(prices[p]) > 0)
                                    pricetext = clsHelpFunc.GetFormatedDouble2(prices[p]);
                                else
                                    pricetext = string.Empty;

                                p++;
                            }

                            // Tag2 holds the label without its price. Arrow buttons carry "####"
                            // and keep their fixed text, as does any button without a Tag2.
                            if (btn.Tag2 != null)
                            {
                                if (btn.Tag2.ToString() != "####")
                                    c.Text = btn.Tag2.ToString() + Environment.NewLine + pricetext;
                            }
                        }
                    }

                    this.Controls.Add(pnArtikel);

                    pnArtikel.Visible = true;

                    // Returns before the build below, so a cache hit never rereads tabArtikel and
                    // leaves lastIndex unchanged.
                    return;
                }

                // The new panel takes the place and size of the current pnArtikel and stays hidden
                // while it is filled; the current panel is hidden at once.
                var pn = new Panel();

                pn.Location = pnArtikel.Location;
                pn.Size = pnArtikel.Size;
                pn.Visible = false;

                pnArtikel.Visible = false;
                this.Controls.Add(pn);

                foreach (Control c in pn.Controls)
                {
                    pn.Controls.Remove(c);
                }

                pn.Controls.Clear();

                DataRow[] dr;

                // Page 2 takes only rows whose index is above lastIndex, the value left by the
                // last page build that placed an article.
                if (nextsite)
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                    {
                        dr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex.ToString());
                    }
                    else
                        dr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex.ToString());

                    // Page 2 prices start at entry 71, matching the 71 article slots page 1 has
                    // before its forward button.
                    p = 71;
                }
                else
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                    {
                        dr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "'");
                    }
                    else
                    {

                        dr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "'"); 
                    }
                }

                // The row count selects the layout tier below; page 2 counts one extra for its
                // back button.
                btnSpalte = dr.GetLength(0);

                double hsize = 9.0;
                double lsize = 10.0;
                double ssize = 11.0;

                if (nextsite)
                    btnSpalte++;

                // Tiers are checked in order and a later match overrides an earlier one. Up to 25
                // buttons keep 105 wide by 113 high at 12 pt bold, 5 per row; 26–36 use 88 by 96
                // at 11 pt, 6 per row; 37–49 use 75 by 82 at 10 pt, 7 per row; 50–56 use 75 by 71
                // at 10 pt, 7 per row; over 56 use 65 by 64 at 9 pt regular, 8 per row. Point
                // sizes are multiplied by scaleFont and truncated.
                if ((btnSpalte > 56) | nextsite)
                {
                    pnWidth = 65;
                    recWidth = 64;
                    maxPerRow = 7;

                    f = new Font("Sans Serif", (int)(hsize * scaleFont), FontStyle.Regular);
                }

                if (btnSpalte > 36 && btnSpalte <= 49)
                {
                    pnWidth = 75;
                    recWidth = 82;
                    maxPerRow = 6;

                    f = new Font("Sans Serif", (int)(lsize * scaleFont), FontStyle.Bold);
                }

                if (btnSpalte > 25 && btnSpalte <= 36)
                {
                    pnWidth = 88;
                    recWidth = 96;
                    maxPerRow = 5;

                    f = new Font("Sans Serif", (int)(ssize * scaleFont), FontStyle.Bold);
                }

                if (btnSpalte > 49 && btnSpalte <= 56)
                {
                    pnWidth = 75;
                    recWidth = 71;
                    maxPerRow = 6;

                    f = new Font("Sans Serif", (int)(lsize * scaleFont), FontStyle.Bold);
                }

                // Page 2 always gets the smallest tier whatever its count, with a bold font rather
                // than the regular one used for over 56 buttons.
                if (nextsite)
                {
                    pnWidth = 65;
                    recWidth = 64;
                    maxPerRow = 7;

                    f = new Font("Sans Serif", (int)(hsize * scaleFont), FontStyle.Bold);
                }

                // Full-screen scaling runs after the tier choice, height by scaleY and width by
                // scaleX; a width of 105 with scaleX 1.5 becomes 157.
                if (_MKD.KasseDaten.Vollbild)
                {
                    recWidth = (int)(recWidth * scaleY);
                    pnWidth = (int)(pnWidth * scaleX);
                }

                // Buttons go left to right one pixel apart; a new row starts recWidth lower at
                // column 0.
                foreach (DataRow item in dr)
                {
                    // Zeilenwechsel
                    if (actRow > maxPerRow)
                    {
                        btnzeilen = btnzeilen + recWidth;
                        leftColumn = 0;
                        actRow = 0;
                    }

                    // neuer Button (neue Artikel)
                    SBButton button = new SBButton();
                    button.RoundedCorners = false;
                    button.ShowFocusCue = false;
                    string artPrice = string.Empty;

                    // sz counts slots placed on this page. At the 72nd row (sz 71) the slot
                    // becomes the forward button and the loop ends after it, so a page shows at
                    // most 71 articles.
                    if (sz > 70)
                    {
                        button.Location = new Point(leftColumn, btnzeilen);

                        button.Text = "-->>";
                        button.Tag2 = "####";
                        button.Tag = "NEXTSITE";
                        button.Height = recWidth;
                        button.Width = pnWidth;
                        button.Font = f;
                        button.BackColor = System.Drawing.Color.Red;

                        bAbbruch = true;
                    }
                    else
                    {
                        // With tiFassung the einheit column is shown; otherwise prices[p] is read
                        // directly, and a p past the end of the price string raises an exception
                        // that the catch block logs, ending the build.
                        if (tiFassung)
                        {
                            artPrice = item["einheit"].ToString();
                        }
                        else
                        {
                            if (double.Parse(prices[p]) > 0)
                                artPrice = clsHelpFunc.GetFormatedDouble2(prices[p]);
                        }

                        button.Location = new Point(leftColumn, btnzeilen);

                        // arzeile2 and arzeile3 are 1-based positions where the second and third
                        // label lines begin, 0 meaning no break. A position past the label's end
                        // is dropped, and so is a third break that is not after the second, which
                        // includes a third break given without a second.
                        string pruef = item["arbez"].ToString();

                        int s2 = int.Parse(item["arzeile2"].ToString());
                        int s3 = int.Parse(item["arzeile3"].ToString());

                        if (pruef.Length < s2)
                            s2 = 0;

                        if (pruef.Length < s3)
                            s3 = 0;

                        if ((s2 == 0 && s3 > 0) || s3 <= s2)
                        {
                            s3 = 0;
                        }

                        if (s2 == 0 && s3 == 0)
                        {
                            button.Tag2 = item["arbez"].ToString().Trim();
                            button.Text = item["arbez"].ToString().Trim() + Environment.NewLine + artPrice;
                        }
                        else
                        {
                            if (s2 > 0 && s3 == 0)
                            {
                                // Two lines, cut just before position s2: "Pizza Salami" with s2 7
                                // gives "Pizza" and "Salami".
                                button.Tag2 = item["arbez"].ToString().Substring(0, (s2 - 1)).Trim() + Environment.NewLine +
                                   item["arbez"].ToString().Substring((s2 - 1)).Trim();

                                button.Text = item["arbez"].ToString().Substring(0, (s2 - 1)).Trim() + Environment.NewLine +
                                   item["arbez"].ToString().Substring((s2 - 1)).Trim() + Environment.NewLine + artPrice;
                            }
                            else
                            {
                                // Three lines, the middle one lndif characters long: "Schnitzel
                                // Wiener Art" with s2 11 and s3 18 gives "Schnitzel", "Wiener" and
                                // "Art".
                                int lndif = s3 - s2;
                                string spart1 = item["arbez"].ToString().Substring(0, (s2 - 1)).Trim();
                                string spart2 = item["arbez"].ToString().Substring((s2 - 1), lndif).Trim();
                                string spart3 = item["arbez"].ToString().Substring((s3 - 1)).Trim();

                                // Tag2 keeps the split label without price so a later cache hit
                                // can append a fresh price.
                                button.Tag2 = spart1.Trim()+ Environment.NewLine +
                                    spart2.Trim() + Environment.NewLine + 
                                    spart3.Trim();

                                button.Text = spart1.Trim() + Environment.NewLine +
                                    spart2.Trim() + Environment.NewLine +
                                    spart3.Trim() + Environment.NewLine + artPrice;
                            }
                        }

                        // Tag carries the article number that ArtikelButtonClicked pads and books;
                        // the arrow buttons use NEXTSITE and PREVIOUSSITE instead.
                        button.Tag = item["arnr"].ToString();

                        button.Height = recWidth;
                        button.Width = pnWidth;
                        button.Font = f;
                        button.BackColor = System.Drawing.Color.Cyan;


                        // After the loop lastIndex holds the index of the last article placed, the
                        // lower bound for the next page-2 build.
                        lastIndex = int.Parse(item["index"].ToString());
                    }

                    // farbe 0 marks a placeholder: its text is blanked and it gets no handlers,
                    // though its Tag, Tag2 and price slot are still assigned. The forward button
                    // reads farbe from the row whose slot it takes.
                    int farbe = int.Parse(item["farbe"].ToString());

                    // Farbe verstecken
                    if (farbe == 0 && !bAbbruch)
                        button.Text = string.Empty;

                    // This also runs for the forward button, so its colours come from the row it
                    // replaces rather than staying red, unless that row is a placeholder.
                    KassePelrivexFarben f0 = (bAbbruch && farbe == 0) ? new KassePelrivexFarben(Color.White, Color.Red) : GetColors(farbe);

                    // The chosen pair replaces the colour set above and is repeated in
                    // DefaultStyle, which MouseOverStyle is then set to.
                    button.BackColor = f0.BackColor;
                    button.ForeColor = f0.ForeColor;

                    button.DefaultStyle.BackColor1 = f0.BackColor;
                    button.DefaultStyle.BackColor2 = f0.BackColor;
                    button.DefaultStyle.GlowColor =  f0.BackColor;
                    button.DefaultStyle.HightLightOpacity1 = 200;
                    button.DefaultStyle.HightLightOpacity2 = 0;
                    button.DefaultStyle.TextColor = f0.ForeColor;
                    button.DefaultStyle.Font = f;
                    button.MouseOverStyle = button.DefaultStyle;

                    // Ereignis hinzufügen
                    if (farbe != 0 || bAbbruch)
                    {
                        // Only real articles and the forward button react, and the handlers merely
                        // queue the button for tmClickBuffer_Tick.
                        button.Click += new EventHandler(bArtikel_Click);
                        button.DoubleClick += new EventHandler(bArtikel_DoubleClick);
                        button.MouseDown += new MouseEventHandler(bArtikel_MouseDown);
                        button.MouseUp += new MouseEventHandler(bArtikel_MouseUp);
                        button.MouseLeave += new EventHandler(bArtikel_MouseLeave);
                    }

                    // p advances for every slot, placeholders included, so the price string is
                    // indexed by slot position rather than by article.
                    leftColumn = leftColumn + pnWidth + 1;
                    actRow++;
                    sz++;
                    p++;

                    pn.Controls.Add(button);

                    if (bAbbruch)
                    {
                        break;
                    }
                }

                if (nextsite)
                {
                    // back Button
                    if (actRow > maxPerRow)
                    {
                        // The back button follows the last placed button, starting a new row first
                        // if the current one is full.
                        btnzeilen = btnzeilen + recWidth;
                        leftColumn = 0;
                        actRow = 0;
                    }


                    // The back button keeps its plain red colour and gets only a Click handler.
                    SBButton button = new SBButton();

                    button.Location = new Point(leftColumn, btnzeilen);

                    button.Text = "<<--";
                    button.Tag2 = "####";
                    button.Tag = "PREVIOUSSITE";
                    button.Height = recWidth;
                    button.Width = pnWidth;
                    button.Font = f;
                    button.BackColor = System.Drawing.Color.Red;

                    button.Click += new EventHandler(bArtikel_Click);

                    bAbbruch = true;

                    pn.Controls.Add(button);
                }
                
                // Stores the new page under its key and makes it the form's articles panel; the
                // previous panel leaves the form but remains in the cache if it came from there.
                if (!clsVariablen.hashArtikelPanel.Contains(ss))
                {
                    this.Controls.Remove(pnArtikel);

                    clsVariablen.hashArtikelPanel.Add(ss, pn);

                    pnArtikel = (Panel)pn;
                    int anzPn = pn.Controls.Count;

                    this.Controls.Add(pnArtikel);

                    pnArtikel.Visible = true;
                }
                else
                {
                    // If the key is already present the stored panel is shown instead of the one
                    // just built.
                    this.Controls.Remove(pnArtikel);

                    pnArtikel = (Panel)clsVariablen.hashArtikelPanel[ss];
                    pnArtikel.Visible = true;

                    this.Controls.Add(pnArtikel);

                    int anzPn = pnArtikel.Controls.Count; 

                    return;
                }

                pnArtikel.Visible = true;

            }
            catch (Exception ex)
            {
                // A failure while building or refreshing is logged, and the previous panel is put
                // back on the form if needed and shown.
                clsLogException expLog = new clsLogException(ex, clsVariablen.Workstation);

                if (!this.Controls.Contains(pnArtikel))
                    this.Controls.Add(pnArtikel);

                pnArtikel.Visible = true;
            }
        }

        /// <summary>
        /// Fills the articles area with side-dish buttons, one per pipe-separated entry in ldata.
        /// Field 0 becomes the Tag and fields 1 and 2 the first label lines. With four fields,
        /// field 3 is the price. With five or more, field 3 is an optional third line and field 4
        /// the price, and a sixth field sets the limit for free side dishes. These panels are never
        /// stored in the cache.
        /// </summary>
        private void DisplayFixeBeilagenArtikel(List<string> ldata)
        {
            int leftColumn = 0;
            int actRow = 0;
            int recWidth = 113; // Breite Spalten dialog
            int pnWidth = 105; // Breite Buttonspalten
            int cnt = ldata.Count;
            bool bAbbruch = false;

            double hsize = 9.0;
            double lsize = 10.0;
            double ssize = 11.0;

            Font f = new Font("Sans Serif",
                (int)(12.0 * scaleFont),
                FontStyle.Bold);

            int maxPerRow = 4;

            // bAbbruch is still false here, so only a count above 56 selects the smallest tier;
            // the other tiers match DisplayArtikelNeu, without a page-2 override or arrow buttons.
            if (cnt > 56 | bAbbruch)
            {
                pnWidth = 65;
                recWidth = 64;
                maxPerRow = 7;

                f = new Font("Sans Serif", (int)(hsize * scaleFont), FontStyle.Regular);
            }

            if (cnt > 36 && cnt <= 49)
            {
                pnWidth = 75;
                recWidth = 82;
                maxPerRow = 6;

                f = new Font("Sans Serif", (int)(lsize * scaleFont), FontStyle.Bold);
            }

            if (cnt > 25 && cnt <= 36)
            {
                pnWidth = 88;
                recWidth = 96;
                maxPerRow = 5;

                f = new Font("Sans Serif", (int)(ssize * scaleFont), FontStyle.Bold);
            }

            if (cnt > 49 && cnt <= 56)
            {
                pnWidth = 75;
                recWidth = 71;
                maxPerRow = 6;

                f = new Font("Sans Serif", (int)(lsize * scaleFont), FontStyle.Bold);
            }

            if (_MKD.KasseDaten.Vollbild)
            {
                recWidth = (int)(recWidth * scaleY);
                pnWidth = (int)(pnWidth * scaleX);
            }

            int btnzeilen = 0;
            int sz = 0;
            int p = 1;

            try
            {
                    // When the current panel is a cached article page, it is taken off the form
                    // and replaced by a new empty panel in the same place, so the Clear below
                    // empties only a side-dish panel and never a cached page.
                    if (clsVariablen.hashArtikelPanel != null && clsVariablen.hashArtikelPanel.ContainsValue(pnArtikel))
                    {
                        this.Controls.Remove(pnArtikel);

                        Panel pnBeil = new Panel();
                        pnBeil.Location = pnArtikel.Location;
                        pnBeil.Size = pnArtikel.Size;

                        pnArtikel = pnBeil;
                        this.Controls.Add(pnArtikel);
                    }

                    pnArtikel.Controls.Clear();

                    foreach (string data in ldata)
                    {
                        bool isBeilFix = false;
                        bool isBeilVorgaben = false;
                        string[] zs = data.Split('|');

                        // The field count decides the entry type. An entry with fewer than four
                        // fields makes zs[3] throw; the catch logs it, and the buttons added so
                        // far stay.
                        if (zs.Length > 4) isBeilFix = true;

                        if (zs.Length > 5) isBeilVorgaben = true;

                    // Zeilenwechsel
                    if (actRow > maxPerRow)
                    {
                        btnzeilen = btnzeilen + recWidth;
                        leftColumn = 0;
                        actRow = 0;
                    }

                    // neuer Button (neue Artikel)
                    SBButton button = new SBButton();
                    string artPrice = string.Empty;

                        // The price field must parse as a double; 0 or less leaves the price line
                        // blank.
                        if (isBeilFix)
                        {
                            // Fixe Beilage mit Preis
                            if (double.Parse(zs[4]) > 0)
                                artPrice = clsHelpFunc.GetFormatedDouble2(zs[4].Trim());

                            button.Location = new Point(leftColumn, btnzeilen);

                            // An empty field 3 gives two label lines plus price, otherwise three.
                            if (string.IsNullOrEmpty(zs[3].Trim()))
                            {
                                button.Text = zs[1].Trim() + Environment.NewLine +
                                zs[2].Trim() + Environment.NewLine + 
                                artPrice; 
                            }
                            else
                                button.Text = zs[1].Trim() + Environment.NewLine +
                                zs[2].Trim() + Environment.NewLine +
                                zs[3].Trim() + Environment.NewLine +  
                                artPrice;

                            button.Tag = zs[0];

                            button.Height = recWidth;
                            button.Width = pnWidth;
                            button.Font = f;

                            // The limit fields are shared with ArtikelButtonClicked, and each
                            // six-field entry overwrites them, so the last such entry in ldata
                            // sets the limit. An unparsable or zero limit switches the limit off,
                            // a positive one switches it on, and the counter restarts at 0.
                            if (isBeilVorgaben)
                            {
                                // Limitiere Beilage
                                try
                                {
                                    if (!int.TryParse(zs[5].Trim(), out GrenzMengeFixeBeilagen))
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
                                catch { }
                            }
                        }
                        else
                        {
                            // Beilage same as Artikel
                            if (double.Parse(zs[3]) > 0)
                                artPrice = clsHelpFunc.GetFormatedDouble2(zs[3].Trim());

                            button.Location = new Point(leftColumn, btnzeilen);

                            button.Text = zs[1].Trim() + Environment.NewLine +
                            zs[2].Trim() + Environment.NewLine +
                            artPrice;

                            button.Tag = zs[0];

                            button.Height = recWidth;
                            button.Width = pnWidth;
                            button.Font = f;
                        }

                        // All side-dish buttons share one colour: Cyan with UseHardColor,
                        // PaleTurquoise otherwise.
                        Color kb = Color.Cyan;

                        if (!_MKD.KasseDaten.UseHardColor)
                            kb = Color.PaleTurquoise;

                        button.BackColor = kb;

                    button.BackColor = kb;

                    button.DefaultStyle.BackColor1 = kb;
                    button.DefaultStyle.BackColor2 = kb;
                    button.DefaultStyle.GlowColor = kb;
                    button.DefaultStyle.HightLightOpacity1 = 200;
                    button.DefaultStyle.HightLightOpacity2 = 0;
                    button.DefaultStyle.Font = f;
                    button.MouseOverStyle = button.DefaultStyle;

                    // Ereignis hinzufügen
                   
                        button.Click += new EventHandler(bArtikel_Click);
                        // Unlike article buttons, side-dish buttons get no DoubleClick handler.
                        button.MouseDown += new MouseEventHandler(bArtikel_MouseDown);
                        button.MouseUp += new MouseEventHandler(bArtikel_MouseUp);
                        button.MouseLeave += new EventHandler(bArtikel_MouseLeave);
                  
                    leftColumn = leftColumn + pnWidth + 1;
                    actRow++;
                    sz++;
                    p++;

                    pnArtikel.Controls.Add(button);

                    // bAbbruch is never set in this method, so every entry in ldata gets a button
                    // unless an exception stops the loop.
                    if (bAbbruch)
                    {
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogException expLog = new clsLogException(ex, clsVariablen.Workstation);
            }
            finally
            {
                // Set in finally, so the flag is raised even when building failed.
                SpartenButtonBeilagePressed = true;
            }
        }

        /// <summary>
        /// Colour pair for an article colour code when UseHardColor is on, white or black paired
        /// with a strong colour. Codes 10–15 give the same pairs as 1–6, and codes outside 1–21
        /// fall to the default; code 0 never reaches here from GetColors.
        /// </summary>
        private KassePelrivexFarben GetColor(int farbe)
        {
            KassePelrivexFarben f;

            switch (farbe)
            {
                case 1:
                    f = new KassePelrivexFarben(Color.White, Color.DarkBlue);
                    break;
                case 2:
                    f = new KassePelrivexFarben(Color.White, Color.DarkCyan);
                    break;
                case 3:
                    f = new KassePelrivexFarben(Color.White, Color.Gray);
                    break;
                case 4:
                    f = new KassePelrivexFarben(Color.White, Color.DarkGreen);
                    break;
                case 5:
                    f = new KassePelrivexFarben(Color.White, Color.DarkMagenta);
                    break;
                case 6:
                    f = new KassePelrivexFarben(Color.White, Color.DarkRed);
                    break;
                case 7:
                    f = new KassePelrivexFarben(Color.Black, Color.Yellow);
                    break;
                case 8:
                    f = new KassePelrivexFarben(Color.White, Color.Black);
                    break;
                case 9:
                    f = new KassePelrivexFarben(Color.White, Color.Peru);
                    break;
                case 10:
                    f = new KassePelrivexFarben(Color.White, Color.DarkBlue);
                    break;
                case 11:
                    f = new KassePelrivexFarben(Color.White, Color.DarkCyan);
                    break;
                case 12:
                    f = new KassePelrivexFarben(Color.White, Color.Gray);
                    break;
                case 13:
                    f = new KassePelrivexFarben(Color.White, Color.DarkGreen);
                    break;
                case 14:
                    f = new KassePelrivexFarben(Color.White, Color.DarkMagenta);
                    break;
                case 15:
                    f = new KassePelrivexFarben(Color.White, Color.DarkRed);
                    break;
                case 16:
                    f = new KassePelrivexFarben(Color.White, Color.Blue);
                    break;
                case 17:
                    f = new KassePelrivexFarben(Color.Black, Color.Cyan);
                    break;
                case 18:
                    f = new KassePelrivexFarben(Color.White, Color.DarkGray);
                    break;
                case 19:
                    f = new KassePelrivexFarben(Color.Black, Color.LightGreen);
                    break;
                case 20:
                    f = new KassePelrivexFarben(Color.White, Color.Magenta);
                    break;
                case 21:
                    f = new KassePelrivexFarben(Color.White, Color.Red);
                    break;
                default:
                    f = f = new KassePelrivexFarben(Color.White, Color.Cyan);
                    break;
            }

            return f;
        }

        /// <summary>
        /// Softer palette used when UseHardColor is off, over the same 1–21 codes. Codes 11–15
        /// repeat 2–6 while 10 differs from 1, and code 8 gives the same pair as in GetColor.
        /// </summary>
        private KassePelrivexFarben GetColor2(int farbe)
        {
            KassePelrivexFarben f;

            switch (farbe)
            {
                case 1:
                    f = new KassePelrivexFarben(Color.White, Color.DodgerBlue);
                    break;
                case 2:
                    f = new KassePelrivexFarben(Color.White, Color.DarkTurquoise);
                    break;
                case 3:
                    f = new KassePelrivexFarben(Color.Black, Color.Silver);
                    break;
                case 4:
                    f = new KassePelrivexFarben(Color.White, Color.DarkSeaGreen);
                    break;
                case 5:
                    f = new KassePelrivexFarben(Color.White, Color.MediumOrchid);
                    break;
                case 6:
                    f = new KassePelrivexFarben(Color.White, Color.IndianRed);
                    break;
                case 7:
                    f = new KassePelrivexFarben(Color.Black, Color.Gold);
                    break;
                case 8:
                    f = new KassePelrivexFarben(Color.White, Color.Black);
                    break;
                case 9:
                    f = new KassePelrivexFarben(Color.White, Color.Chocolate);
                    break;
                case 10:
                    f = new KassePelrivexFarben(Color.White, Color.SteelBlue);
                    break;
                case 11:
                    f = new KassePelrivexFarben(Color.White, Color.DarkTurquoise);
                    break;
                case 12:
                    f = new KassePelrivexFarben(Color.Black, Color.Silver);
                    break;
                case 13:
                    f = new KassePelrivexFarben(Color.White, Color.DarkSeaGreen);
                    break;
                case 14:
                    f = new KassePelrivexFarben(Color.White, Color.MediumOrchid);
                    break;
                case 15:
                    f = new KassePelrivexFarben(Color.White, Color.IndianRed);
                    break;
                case 16:
                    f = new KassePelrivexFarben(Color.Black, Color.LightBlue);
                    break;
                case 17:
                    f = new KassePelrivexFarben(Color.Black, Color.PaleTurquoise);
                    break;
                case 18:
                    f = new KassePelrivexFarben(Color.Black, Color.Gainsboro);
                    break;
                case 19:
                    f = new KassePelrivexFarben(Color.Black, Color.PaleGreen);
                    break;
                case 20:
                    f = new KassePelrivexFarben(Color.Black, Color.Violet);
                    break;
                case 21:
                    f = new KassePelrivexFarben(Color.Black, Color.Salmon);
                    break;
                default:
                    f = f = new KassePelrivexFarben(Color.Black, Color.LightSteelBlue);
                    break;
            }

            return f;
        }

        /// <summary>
        /// Code 0 pairs white with pnArtikel's back colour; other codes go to GetColor or GetColor2
        /// depending on UseHardColor. During a page build pnArtikel is still the panel being
        /// replaced, not the one being filled.
        /// </summary>
        private KassePelrivexFarben GetColors(int farbe)
        {
            if (farbe == 0)
            {
                return new KassePelrivexFarben(Color.White, pnArtikel.BackColor);
            }

            if (_MKD.KasseDaten.UseHardColor)
                return GetColor(farbe);
            else
                return GetColor2(farbe);
        }

        #endregion
        // neuen Code Artikelbereich Ende;

        #region NEW Events for SBButtons

        // Funktion für neuen Code, bearbeiten der Artikel
        private void bArtikel_Click(object sender, System.EventArgs e)
        {
            // Clicks are only queued here, so a press made while the form is busy waits in
            // _clickBuffer until the busy flags clear.
            _clickBuffer.Add((SBButton)sender);
        }

        private void bArtikel_DoubleClick(object sender, EventArgs e)
        {
            // A double click queues the button again, so it can be handled as a further press.
            _clickBuffer.Add((SBButton)sender);
        }

        /// <summary>
        /// Timer handler that takes at most one queued button per tick, newest first, while no busy
        /// flag is set, and rereads the cash date at most every ten seconds.
        /// </summary>
        private void tmClickBuffer_Tick(object sender, System.EventArgs e)
         {
             // Every 10 s the general settings are reread; their first field is the cash date,
             // stored in clsVariablen.Kassendatum and shown as dd.MM.yyyy.
             if ((DateTime.Now - vglDateTimeTagDat).TotalSeconds > 10)
             {
                 string datef = clsVariablen.BtrvAccess.GetKafaEinstellungenAllgemein();
                 vglDateTimeTagDat = DateTime.Now;

                 if (!string.IsNullOrEmpty(datef))
                 {
                     string[] ss = clsHelpFunc.SplittStringData(datef);

                     clsVariablen.Kassendatum = ss[0];

                     lblTagesdatum.Text = clsHelpFunc.GetDateFromString(ss[0]).ToString("dd.MM.yyyy");
                 }
             }
            
            // When CheckCodeMaskeFile is true for this workstation, no queued button is handled on
            // this tick.
            if (KassePelrivexFilePCOM.CheckCodeMaskeFile(_MKD.WS))
                return;

            // Busy flags hold back the queue. All of them are cleared together once
            // TimeSpan.Seconds, the seconds part of the elapsed time, exceeds 3: 5 s elapsed
            // clears them, but 61 s elapsed gives 1 and does not.
            if (isBonierungAktiv || isStornoAktiv || isUpDown || isPreiseRefreshAktiv || isLoading || isChipAktiv)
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
                // While idle the timestamp follows the clock, so the 3 s wait counts from the last
                // idle tick before a flag was raised.
                vglDateTimeFlags = DateTime.Now;

                if (_clickBuffer != null)
                {
                    if (_clickBuffer.Count > 0)
                    {
                        // The newest entry is handled and older ones wait for later ticks.
                        // List.Remove drops the first entry equal to this button, so if it was
                        // queued twice an earlier copy goes and one copy remains.
                        SBButton btn = _clickBuffer[_clickBuffer.Count - 1];

                        if (_MKD.KasseDaten.SchlossAktiviert) clsVariablen.bNoPollingKey = true;

                        ArtikelButtonClicked(btn);

                        _clickBuffer.Remove(btn);


                    }
                }
            }
        }

        /// <summary>
        /// Turns one queued button into an action. Add or delete mode writes an article-list
        /// request, the arrow buttons request prices for the current sparte, and any other button
        /// books the entered quantity. Errors, such as a non-numeric Tag in add or delete mode, are
        /// logged and shown in a message box.
        /// </summary>
        private void ArtikelButtonClicked(SBButton b)
        {
            try
            {
                if (isAddArtikelAktiv || _delArtikel)
                {
                    if (b.Tag.ToString() == "NEXTSITE" || b.Tag.ToString() == "PREVIOUSSITE")
                    {
                        return;
                    }

                    // Tag is reformatted to five digits, "42" giving "00042". Delete mode wins
                    // when both flags are set; add mode sends _AddArnr and the number joined by
                    // "|".
                    string ss = string.Format("{0:D5}", int.Parse(b.Tag.ToString()));
                    string arnr = string.Empty;

                    if (_delArtikel)
                    {
                        arnr = ss;
                        KassePelrivexFilePCOM.WriteKasseFile("DELARTIKEL", arnr, _MKD.WS);
                        
                        
                    }
                    else
                    {
                        arnr = _AddArnr + "|" + ss;
                        KassePelrivexFilePCOM.WriteKasseFile("ADDARTIKEL", arnr, _MKD.WS); 
                    }
                }
            
                else
                {
                    // Paging does not redraw here. It records the sparte and target page in
                    // arSparteDisp and arNextSite, raises isPreiseRefreshAktiv, which holds back
                    // the click queue, and writes a PREISE? request for aktSparte.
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

                            string value1 = "1";

                            string value2 = "0";
                            int k = 0;
                            decimal num2 = new decimal();

                            // Input "AxB" splits into quantity A and a value B, with k = |B| × 100
                            // as an integer: "2x4" gives quantity 2 and k 400. A B that does not
                            // parse leaves num2 at 0, so k is 0. Without an x the whole text is
                            // the quantity.
                            if (txtEingabe.Text.Contains("x"))
                            {
                                string[] strArray = txtEingabe.Text.Split('x');
                                if (decimal.TryParse(strArray[0], out num2))
                                {
                                    value1 = strArray[0];
                                }
                                else
                                {
                                    value1 = "1";
                                }
                                if (decimal.TryParse(strArray[1], out num2))
                                {
                                    value2 = strArray[1];
                                }
                                else
                                    value2 = "0";

                                k = Math.Abs((int)(num2 * (decimal)100));
                            }
                            else
                                value1 = txtEingabe.Text;

                            double num = 0;

                            try
                            {
                                // Input that does not parse gives a quantity of 0, booked as 1.
                                if (!double.TryParse(value1, out num))
                                {
                                    num = 0;
                                }
                            }
                            catch
                            {
                                num = 1;
                            }

                            // An explicit quantity of 0 is booked as 1 as well.
                            if (num == 0) num = 1;

                            string vorkomma;

                            // The sign is sent separately and the quantity as thousandths: -1.5
                            // gives "-" and 1500, 2 gives "+" and 2000.
                            if (num < 0)
                            {
                                num = num * -1;
                                vorkomma = "-";
                            }
                            else
                                vorkomma = "+";

                            // The article number is left-padded to 13 digits, "42" giving
                            // "0000000000042".
                            string nr = ((SBButton)b).Tag.ToString().PadLeft(13, '0');
                            
                            int value = Math.Abs((int)Math.Round((num * 1000), 3)); 

                            // In side-dish mode the sparte sent is "BEIL", and aktSparte keeps
                            // that value afterwards.
                            if (isFixeBeilagen)
                                aktSparte = "BEIL";

                            // With a side-dish limit active, each booking adds its quantity,
                            // rounded to a whole number, to the counter. The booking that pushes
                            // the counter past the limit is not sent; instead the stored or last
                            // sparte button is clicked again and the limit is switched off. With
                            // limit 2, two single bookings pass and the third is refused.
                            if (FixeBeilagenAktiv)
                            {
                                vglMengeFixeBeilagen = vglMengeFixeBeilagen + Convert.ToInt32(num);

                                if (vglMengeFixeBeilagen > GrenzMengeFixeBeilagen)
                                {
                                    // Menge der freien Beilagenartikel wurde überschritten
                                    if (FixeBeilagenSpartenButton != null)
                                        bsparte_Click(FixeBeilagenSpartenButton, new EventArgs());
                                    else
                                        bsparte_Click(letzterSpartenButton, new EventArgs());

                                    ResetMengenEingabe();

                                    // Fixe Beilagenfunktion ausschalten
                                    FixeBeilagenAktiv = false;
                                    GrenzMengeFixeBeilagen = 0;
                                    vglMengeFixeBeilagen = 0;
                                    return;
                                }
                            }

                            // function für Senden / Abspeichern der Bestellung
                            WriteBonierungToCode(vorkomma, value, nr, aktSparte, k);

                            // The input is reset only after a successful write; if
                            // WriteBonierungToCode throws, the catch shows the error and the entry
                            // stays.
                            ResetMengenEingabe();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                clsLogException expLog = new clsLogException(ex, clsVariablen.Workstation);

                MessageBox.Show("Fehler bei der Eingabe " + ex.Message);
            }
        }

        /// <summary>
        /// Attached to the article and side-dish buttons, but the body is empty, so pressing,
        /// releasing or leaving a button does nothing extra.
        /// </summary>
        private void bArtikel_MouseDown(object sender, MouseEventArgs e)
        { }

        private void bArtikel_MouseUp(object sender, MouseEventArgs e)
        { }

        private void bArtikel_MouseLeave(object sender, EventArgs e)
        { }
        #endregion

    }
}

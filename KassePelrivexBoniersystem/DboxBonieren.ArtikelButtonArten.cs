/*
 * Builds the grid of article buttons for one department in pnArtikel, in three variants that
 * differ in the control they create: SBButton, Infragistics UltraButton and the plain WinForms
 * Button. Each variant clears the panel and selects the matching rows from
 * clsVariablen.tabArtikel. It then picks a button size and column count from the number of rows
 * and places the buttons left to right, wrapping into new rows. A page holds at most 71 articles;
 * the next slot becomes a next-page button, and lastIndex keeps the index of the last article
 * shown so a call with nextsite true can continue after it and add a previous-page button. The
 * UltraButton and plain Button variants add a price or unit line under the name, with prices read
 * by position from the '|'-separated Daten2 string.
 */
#define FLICKER
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using KassePelrivexBoniersystem.Properties;
using KassenSetup;
using PelrivexKasseInformACR;
using PelrivexKasseInformACRDefinition;
using PelrivexKasseWidgets;
using NFCReader;
using Sysbytes.ControlLibrary;
using TouchscreenKeyboard;
using MaskeFunc;
using ASPEnumerator;
using MaskeArtikelabfrage;
using MaskeRabatt;
using MaskeArtikelexterneingabe;
using MaskePreisabfragezahl;
using MaskePreisabfragetext;
using MaskeEingabe;
using Tischplan;
using MaskeStopper;
using Infragistics.Win.Misc;
using ReportMRT;

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonieren
    {
        /// <summary>
        /// SBButton variant: before the rows are queried it calls LoadArtikelArButtons, and its
        /// button text holds only the article name. With nextsite false it starts at the first
        /// matching row. With nextsite true it continues after lastIndex, which the previous call
        /// left at the index of the last article it showed.
        /// </summary>
        private void DisplayArtikelArButtons(string sparte, bool nextsite)
        {
            // Set before the try, so aktSparte changes even if building the grid fails below.
            this.aktSparte = sparte;

            // xpos and ypos are the pixel position of the next button inside pnArtikel. j counts
            // the buttons in the current row, iArt counts every button placed, and myindx is the
            // position in the price list.
            int xpos = 0;
            int ypos = 0;

            // The default size is the tier for up to 25 rows, with five columns (maxW 4). The
            // tiers below may replace it.
            int height = 113;
            int width = 105;

            // The art filter is "V", or "E" when tiFassung is set. LIKE without wildcards acts as
            // an exact match on the column.
            string art = "V";
            if (this.tiFassung == true)
            {
                art = "E";
            }

            int iArt = 0;
            int anzArt = 0;
            int myindx = 0;

            int j = 0;

            bool bLast = false;

            // The cast truncates the scaled size. With scaleFont 1.25 this 12-point font becomes
            // 15, and a 9-point font would become 11.
            Font f1 = new Font("Sans Serif", (int)(12 * this.scaleFont), FontStyle.Bold);

            // maxW is the last column index, not the column count. The row wraps once j exceeds
            // it, so 4 gives five buttons per row.
            int maxW = 4;

            try
            {
                // The form's layout is suspended while the panel is rebuilt, and the finally block
                // always resumes it, even after an exception.
                this.SuspendLayout();
                // Disposing a child removes it from pnArtikel.Controls, so the loop runs from the
                // end to keep the remaining indices valid. Clear then empties anything left.
                for (int k = this.pnArtikel.Controls.Count - 1; k >= 0; k--)
                    this.pnArtikel.Controls[k].Dispose();
                this.pnArtikel.Controls.Clear();

                // The file name includes the workstation name, so each till passes its own file
                // together with the department.
                string datei = "c:\\mfserver\\kaar2-nurku-" + clsVariablen.Workstation + ".txt";
                clsHelpFunc.LoadArtikelArButtons(datei, sparte);

                DataRow[] drAr;

                // A follow-up page takes only rows whose index is greater than lastIndex. Its
                // price position starts at 71, where the first page stopped after its 71 articles
                // (positions 0 to 70). A department name containing a quote makes Select throw,
                // which ends in the catch below.
                if (nextsite)
                {
                    if (this._MKD.KasseDaten.IsEkistVk && this.tiFassung == false)
                    {
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "' AND index > " + this.lastIndex.ToString());
                    }
                    else
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "' AND index > " + this.lastIndex.ToString());

                    myindx = 71;
                }
                else
                {
                    if (this._MKD.KasseDaten.IsEkistVk && this.tiFassung == false)
                    {
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "'");
                    }
                    else
                    {
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "'");
                    }
                }

                // anzArt only decides the size tier. It does not limit how many rows are placed.
                anzArt = drAr.GetLength(0);

                double f9 = 9;
                double f10 = 10;
                double f11 = 11;

                // next site ein artikel mehr
                if (nextsite)
                    anzArt = anzArt + 1;

                // Size tiers by row count: above 56, or any follow-up page, gives 65 by 64 with
                // eight columns and a regular font. 50 to 56 gives 75 by 71 and 37 to 49 gives 75
                // by 82, both with seven columns. 26 to 36 gives 88 by 96 with six columns, and up
                // to 25 keeps the default.
                if (anzArt > 56 || nextsite == true)
                {
                    width = 65;
                    height = 64;
                    maxW = 7;
                    f1 = new Font("Sans Serif", (int)(f9 * this.scaleFont), FontStyle.Regular);
                }

                if (anzArt <= 49 && anzArt > 36)
                {
                    width = 75;
                    height = 82;
                    maxW = 6;
                    f1 = new Font("Sans Serif", (int)(f10 * this.scaleFont), FontStyle.Bold);
                }

                // Example: 30 rows land here and get six columns of 88 by 96. The buttons then
                // fill five rows, with each column starting 89 pixels after the previous one.
                if (anzArt <= 36 && anzArt > 25)
                {
                    width = 88;
                    height = 96;
                    maxW = 5;
                    f1 = new Font("Sans Serif", (int)(f11 * this.scaleFont), FontStyle.Bold);
                }

                // This range lies between the two tiers above and is tested last among the counts.
                // It keeps seven columns but lowers the buttons to 71 pixels.
                if (anzArt > 49 && anzArt <= 56)
                {
                    width = 75;
                    height = 71;
                    maxW = 6;
                    f1 = new Font("Sans Serif", (int)(f10 * this.scaleFont), FontStyle.Bold);
                }

                // A follow-up page always uses the smallest size, whatever its count, overriding
                // any tier chosen above, and it switches the font back to bold. A first page above
                // 56 rows keeps the regular font.
                if (nextsite == true)
                {
                    width = 65;
                    height = 64;
                    maxW = 7;
                    f1 = new Font("Sans Serif", (int)(f9 * this.scaleFont), FontStyle.Bold);
                }

                // In full-screen mode both sizes are multiplied by the form's scale factors and
                // truncated. For example, a width of 65 with scaleX 1.5 becomes 97.
                if (_MKD.KasseDaten.Vollbild == true)
                {
                    height = (int)(height * this.scaleY);
                    width = (int)(width * this.scaleX);
                }

                string[] p = _MKD.KasseDaten.Daten2.Split('|');

                foreach (DataRow d in drAr)
                {
                    // The wrap happens before a button is placed. Once the previous row holds maxW
                    // + 1 buttons, the next button starts at x 0, one button height lower.
                    if (j > maxW)
                    {
                        ypos = ypos + height;
                        xpos = 0;
                        j = 0;
                    }

                    SBButton b1 = new SBButton();

                    // On a weak processor the rounded corners and the focus cue are switched off.
                    if (clsVariablen.isWeakProcessor)
                    {
                        b1.RoundedCorners = false;
                        b1.ShowFocusCue = false;
                    }

                    // The 72nd row (iArt 71) is not shown as an article. Its slot becomes the
                    // next-page button, and bLast ends the loop after it is added, so lastIndex
                    // still holds the index of the 71st article.
                    if (iArt > 70)
                    {
                        b1.Location = new Point(xpos, ypos);
                        b1.Text = "-->>";
                        b1.Tag = "NEXTSITE";
                        b1.Height = height;
                        b1.Width = width;
                        b1.Font = f1;
                        b1.BackColor = Color.Red;
                        bLast = true;
                    }
                    else
                    {
                        string pice = string.Empty;

                        if (this.tiFassung == true)
                        {
                            pice = d["einheit"].ToString();
                        }
                        else
                        {
                            try
                            {
                                double preis = 0;
                                if (double.TryParse(p[myindx], out preis) == true)
                                {
                                    if (preis > 0)
                                        pice = clsHelpFunc.GetFormatedDouble2(p[myindx]);
                                }
                                else pice = "0";
                            }
                            catch
                            {
                                pice = "0";
                            }
                        }

                        b1.Location = new Point(xpos, ypos);

                        // arzeile2 and arzeile3 are 1-based character positions where the second
                        // and third lines of the name start, and 0 means no break. An empty or
                        // non-numeric value makes int.Parse throw, which stops the grid at this
                        // row through the outer catch.
                        string myArbez = d["arbez"].ToString();
                        int iArtzeile2 = int.Parse(d["arzeile2"].ToString());
                        int iArtzeile3 = int.Parse(d["arzeile3"].ToString());

                        // A break position past the end of the name is dropped. A position equal
                        // to the name's length still works and gives a one-character last line.
                        if (myArbez.Length < iArtzeile2)
                            iArtzeile2 = 0;

                        if (myArbez.Length < iArtzeile3)
                            iArtzeile3 = 0;

                        // A third break needs a second break before it. It is dropped when there
                        // is no second break or when it does not come after the second one.
                        if (iArtzeile2 == 0 && iArtzeile3 > 0 || iArtzeile3 <= iArtzeile2)
                        {
                            iArtzeile3 = 0;
                        }

                        if (iArtzeile2 == 0 && iArtzeile3 == 0)
                        {
                            b1.Text = d["arbez"].ToString().Trim();
                        }
                        else
                        {
                            // For two lines the name is cut just before position iArtzeile2. For
                            // example, "Cola Zero" with iArtzeile2 6 gives "Cola" and "Zero",
                            // while position 1 gives an empty first line.
                            if (iArtzeile2 > 0 && iArtzeile3 == 0)
                            {
                                b1.Text = d["arbez"].ToString().Substring(0, iArtzeile2 - 1).Trim() + System.Environment.NewLine + d["arbez"].ToString().Substring(iArtzeile2 - 1).Trim();
                            }
                            else
                            {
                                // For three lines the middle part starts at iArtzeile2 and is
                                // iArtzeile3 - iArtzeile2 characters long. For example,
                                // "Apfelschorle gross" with breaks 6 and 13 gives "Apfel",
                                // "schorle" and "gross".
                                int iLaengeDrei = iArtzeile3 - iArtzeile2;
                                string sZeileEins = d["arbez"].ToString().Substring(0, iArtzeile2 - 1).Trim();
                                string sZeileZwei = d["arbez"].ToString().Substring(iArtzeile2 - 1, iLaengeDrei).Trim();
                                string sZeileDrei = d["arbez"].ToString().Substring(iArtzeile3 - 1).Trim();
                                b1.Text = sZeileEins.Trim() + System.Environment.NewLine + sZeileZwei.Trim() + System.Environment.NewLine + sZeileDrei.Trim();
                            }
                        }

                        // The article number in Tag identifies the article to the shared handlers.
                        // The navigation buttons carry the fixed tags NEXTSITE and PREVIOUSSITE
                        // instead.
                        b1.Tag = d["arnr"].ToString();
                        b1.Height = height;
                        b1.Width = width;
                        b1.Font = f1;
                        // Cyan is only a first colour; the colours taken from farbe below replace
                        // it.
                        b1.BackColor = Color.Cyan;
                        // lastIndex is overwritten for each article, so after the loop it holds
                        // the index of the last article placed.
                        this.lastIndex = int.Parse(d["index"].ToString());
                    }

                    // This is read for the next-page button as well. That button therefore takes
                    // this row's colours in place of red, but when farbe is 0 it stays red, visible
                    // and clickable.
                    int farbe = int.Parse(d["farbe"].ToString());

                    // A zero colour hides an article button, but it still takes its grid slot and
                    // price entry, since the position and myindx advance below.
                    if (farbe == 0 && bLast == false)
                    {
                        b1.Visible = false;
                        b1.Text = string.Empty;
                    }

                    KassePelrivexFarben parnr = (farbe == 0 && bLast == true) ? new KassePelrivexFarben(Color.White, Color.Red) : this.GetColors(farbe);

                    b1.BackColor = parnr.BackColor;
                    b1.ForeColor = parnr.ForeColor;

                    // Both gradient colours and the glow are set to the same background, so the
                    // button is drawn in one flat colour.
                    b1.DefaultStyle.BackColor1 = parnr.BackColor;
                    b1.DefaultStyle.BackColor2 = parnr.BackColor;
                    b1.DefaultStyle.GlowColor = parnr.BackColor;

                    // The top highlight is off on a weak processor and drawn at opacity 200
                    // otherwise. The second highlight is always off.
                    if (clsVariablen.isWeakProcessor)
                        b1.DefaultStyle.HightLightOpacity1 = 0;
                    else
                        b1.DefaultStyle.HightLightOpacity1 = 200;

                    b1.DefaultStyle.HightLightOpacity2 = 0;

                    b1.DefaultStyle.TextColor = parnr.ForeColor;
                    b1.DefaultStyle.Font = f1;
                    // Hovering uses the default style's settings, so the button does not change
                    // its look under the mouse.
                    b1.MouseOverStyle = b1.DefaultStyle;

                    // Hidden colour-0 article buttons get no handlers. The next-page button is
                    // wired even when its row has colour 0.
                    if (farbe != 0 || bLast == true)
                    {
                        b1.Click += new EventHandler(this.bArtikel_Click);
                        b1.DoubleClick += new EventHandler(this.bArtikel_DoubleClick);
                        b1.MouseDown += new MouseEventHandler(this.bArtikel_MouseDown);
                        b1.MouseUp += new MouseEventHandler(this.bArtikel_MouseUp);
                        b1.MouseLeave += new EventHandler(this.bArtikel_MouseLeave);
                    }

                    // Each slot advances by the width plus a one-pixel gap. myindx also advances
                    // for hidden buttons, so price positions keep following display order.
                    xpos = xpos + width + 1;
                    j++;
                    iArt++;
                    myindx++;

                    this.pnArtikel.Controls.Add(b1);

                    // The break leaves the remaining rows for the next page.
                    if (bLast == true)
                    {
                        break;
                    }
                }

                // A follow-up page ends with a previous-page button placed after the articles, and
                // after its own next-page button if one was added. It wraps like an article and
                // only handles Click.
                if (nextsite == true)
                {
                    if (j > maxW)
                    {
                        ypos = ypos + height;
                        xpos = 0;
                        j = 0;
                    }

                    SBButton b2 = new SBButton();
                    b2.Location = new Point(xpos, ypos);
                    b2.Text = "<<--";
                    b2.Tag = "PREVIOUSSITE";
                    b2.Height = height;
                    b2.Width = width;
                    b2.Font = f1;
                    b2.BackColor = Color.Red;
                    b2.Click += new EventHandler(this.bArtikel_Click);
                    bLast = true;

                    this.pnArtikel.Controls.Add(b2);
                }
            }
            catch (Exception E)
            {
                // Any exception is logged with the workstation name and swallowed, and the panel
                // keeps the buttons added before the failure.
                clsLogException lE = new clsLogException(E, clsVariablen.Workstation);
            }
            finally
            {
                this.ResumeLayout();
                // bPgmSparteClick is set at the end of every call, whether or not the grid was
                // built completely.
                this.bPgmSparteClick = true;
            }
        }

        /// <summary>
        /// UltraButton variant: the selection, sizing and paging work as in
        /// DisplayArtikelArButtons, but without the workstation button file. Each article's text
        /// ends with a line holding its price or unit.
        /// </summary>
        private void DisplayArtikelInfra(string sparte, bool nextsite)
        {
            this.aktSparte = sparte;

            int xpos = 0;
            int ypos = 0;

            int height = 113;
            int width = 105;

            string art = "V";
            if (this.tiFassung == true)
            {
                art = "E";
            }

            int iArt = 0;
            int anzArt = 0;
            int myindx = 0;

            int j = 0;

            bool bLast = false;

            Font f1 = new Font("Sans Serif", (int)(12 * this.scaleFont), FontStyle.Bold);

            int maxW = 4;

            try
            {
                this.SuspendLayout();
                // Iterating backwards keeps the indices valid while disposed children leave the
                // collection.
                for (int k = this.pnArtikel.Controls.Count - 1; k >= 0; k--)
                    this.pnArtikel.Controls[k].Dispose();

                this.pnArtikel.Controls.Clear();

                DataRow[] drAr;

                // A follow-up page continues after lastIndex, with price positions starting at 71.
                if (nextsite)
                {
                    if (this._MKD.KasseDaten.IsEkistVk && this.tiFassung == false)
                    {
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "' AND index > " + this.lastIndex.ToString());
                    }
                    else
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "' AND index > " + this.lastIndex.ToString());

                    myindx = 71;
                }
                else
                {
                    if (this._MKD.KasseDaten.IsEkistVk && this.tiFassung == false)
                    {
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "'");
                    }
                    else
                    {
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "'");
                    }
                }

                anzArt = drAr.GetLength(0);

                double f9 = 9;
                double f10 = 10;
                double f11 = 11;

                // next site ein artikel mehr
                if (nextsite)
                    anzArt = anzArt + 1;

                // For example, 60 rows on a first page give eight columns of 65 by 64 in a regular
                // 9-point font.
                if (anzArt > 56 || nextsite == true)
                {
                    width = 65;
                    height = 64;
                    maxW = 7;
                    f1 = new Font("Sans Serif", (int)(f9 * this.scaleFont), FontStyle.Regular);
                }

                if (anzArt <= 49 && anzArt > 36)
                {
                    width = 75;
                    height = 82;
                    maxW = 6;
                    f1 = new Font("Sans Serif", (int)(f10 * this.scaleFont), FontStyle.Bold);
                }

                if (anzArt <= 36 && anzArt > 25)
                {
                    width = 88;
                    height = 96;
                    maxW = 5;
                    f1 = new Font("Sans Serif", (int)(f11 * this.scaleFont), FontStyle.Bold);
                }

                if (anzArt > 49 && anzArt <= 56)
                {
                    width = 75;
                    height = 71;
                    maxW = 6;
                    f1 = new Font("Sans Serif", (int)(f10 * this.scaleFont), FontStyle.Bold);
                }

                if (nextsite == true)
                {
                    width = 65;
                    height = 64;
                    maxW = 7;
                    f1 = new Font("Sans Serif", (int)(f9 * this.scaleFont), FontStyle.Bold);
                }

                // For example, a height of 64 with scaleY 1.2 becomes 76 after truncation.
                if (_MKD.KasseDaten.Vollbild == true)
                {
                    height = (int)(height * this.scaleY);
                    width = (int)(width * this.scaleX);
                }

                // Prices are looked up by display position (myindx), not by article number. An
                // entry past the end of the list is caught where the price is read, so it does not
                // stop the loop.
                string[] p = _MKD.KasseDaten.Daten2.Split('|');

                foreach (DataRow d in drAr)
                {
                    if (j > maxW)
                    {
                        ypos = ypos + height;
                        xpos = 0;
                        j = 0;
                    }

                    Infragistics.Win.Misc.UltraButton b1 = new Infragistics.Win.Misc.UltraButton();
                    b1.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
                    b1.ButtonStyle = Infragistics.Win.UIElementButtonStyle.WindowsXPCommandButton;

                    // The 72nd row becomes the next-page button and ends the loop after it is
                    // added.
                    if (iArt > 70)
                    {
                        b1.Location = new Point(xpos, ypos);
                        b1.Text = "-->>";
                        b1.Tag = "NEXTSITE";
                        b1.Height = height;
                        b1.Width = width;
                        b1.Font = f1;
                        b1.BackColor = Color.Red;
                        bLast = true;
                    }
                    else
                    {
                        // The unit text is used when tiFassung is set. Otherwise the price at
                        // position myindx is used: a positive value is formatted by
                        // GetFormatedDouble2, zero or a negative value leaves the line empty, and
                        // text or a missing position gives "0".
                        string pice = string.Empty;

                        if (tiFassung == true)
                        {
                            pice = d["einheit"].ToString();
                        }
                        else
                        {
                            try
                            {
                                if (double.Parse(p[myindx]) > 0)
                                    pice = clsHelpFunc.GetFormatedDouble2(p[myindx]);
                            }
                            catch
                            {
                                pice = "0";
                            }
                        }

                        b1.Location = new Point(xpos, ypos);

                        string myArbez = d["arbez"].ToString();
                        // The break positions follow the same rules as in the SBButton grid, and a
                        // non-numeric value aborts the grid through the outer catch.
                        int iArtzeile2 = int.Parse(d["arzeile2"].ToString());
                        int iArtzeile3 = int.Parse(d["arzeile3"].ToString());

                        if (myArbez.Length < iArtzeile2)
                            iArtzeile2 = 0;

                        if (myArbez.Length < iArtzeile3)
                            iArtzeile3 = 0;

                        if (iArtzeile2 == 0 && iArtzeile3 > 0 || iArtzeile3 <= iArtzeile2)
                        {
                            iArtzeile3 = 0;
                        }

                        // The price line follows the name on every article button, so a name with
                        // two breaks becomes four lines.
                        if (iArtzeile2 == 0 && iArtzeile3 == 0)
                        {
                            b1.Text = d["arbez"].ToString().Trim() + System.Environment.NewLine + pice;
                        }
                        else
                        {
                            if (iArtzeile2 > 0 && iArtzeile3 == 0)
                            {
                                b1.Text = d["arbez"].ToString().Substring(0, iArtzeile2 - 1).Trim() + System.Environment.NewLine + d["arbez"].ToString().Substring(iArtzeile2 - 1).Trim() + System.Environment.NewLine + pice;                                
                            }
                            else
                            {
                                int iLaengeDrei = iArtzeile3 - iArtzeile2;
                                string sZeileEins = d["arbez"].ToString().Substring(0, iArtzeile2 - 1).Trim();
                                string sZeileZwei = d["arbez"].ToString().Substring(iArtzeile2 - 1, iLaengeDrei).Trim();
                                string sZeileDrei = d["arbez"].ToString().Substring(iArtzeile3 - 1).Trim();
                                b1.Text = sZeileEins.Trim() + System.Environment.NewLine + sZeileZwei.Trim() + System.Environment.NewLine + sZeileDrei.Trim() + System.Environment.NewLine + pice;
                            }
                        }

                        b1.Tag = d["arnr"].ToString();
                        b1.Height = height;
                        b1.Width = width;
                        b1.Font = f1;
                        b1.BackColor = Color.Cyan;
                        // After the loop this holds the index of the last article shown, which the
                        // next-page query continues from.
                        this.lastIndex = int.Parse(d["index"].ToString());
                    }

                    int farbe = int.Parse(d["farbe"].ToString());

                    // A zero colour blanks an article button's text and leaves out the handlers,
                    // but the button stays visible as an empty cell.
                    if (farbe == 0 && bLast == false)
                        b1.Text = string.Empty;

                    KassePelrivexFarben parnr = (farbe == 0 && bLast == true) ? new KassePelrivexFarben(Color.White, Color.Red) : this.GetColors(farbe);

                    b1.BackColor = parnr.BackColor;
                    b1.ForeColor = parnr.ForeColor;

                    // BackColor2 equals BackColor, so the Appearance paints one flat colour.
                    b1.Appearance.BackColor = parnr.BackColor;
                    b1.Appearance.BackColor2 = parnr.BackColor;

                    b1.Font = f1;
                    b1.Appearance.ForeColor = parnr.ForeColor;

                    if (farbe != 0 || bLast == true)
                    {
                        b1.Click += new EventHandler(this.bArtikel_Click);
                        b1.DoubleClick += new EventHandler(this.bArtikel_DoubleClick);
                        b1.MouseDown += new MouseEventHandler(this.bArtikel_MouseDown);
                        b1.MouseUp += new MouseEventHandler(this.bArtikel_MouseUp);
                        b1.MouseLeave += new EventHandler(this.bArtikel_MouseLeave);
                    }

                    // Hidden slots still advance the position and the price index.
                    xpos = xpos + width + 1;
                    j++;
                    iArt++;
                    myindx++;

                    this.pnArtikel.Controls.Add(b1);

                    if (bLast == true)
                    {
                        break;
                    }
                }

                // The previous-page button is an SBButton here, and only Click is wired.
                if (nextsite == true)
                {
                    if (j > maxW)
                    {
                        ypos = ypos + height;
                        xpos = 0;
                        j = 0;
                    }

                    SBButton b2 = new SBButton();
                    b2.Location = new Point(xpos, ypos);
                    b2.Text = "<<--";
                    b2.Tag = "PREVIOUSSITE";
                    b2.Height = height;
                    b2.Width = width;
                    b2.Font = f1;
                    b2.BackColor = Color.Red;
                    b2.Click += new EventHandler(this.bArtikel_Click);
                    bLast = true;

                    this.pnArtikel.Controls.Add(b2);
                }
            }
            catch (Exception E)
            {
                // The exception is logged and swallowed, and whatever buttons were added stay on
                // the panel.
                clsLogException lE = new clsLogException(E, clsVariablen.Workstation);
            }
            finally
            {
                this.ResumeLayout();
            }
        }

        /// <summary>
        /// Plain WinForms Button variant in Popup style, with the same row selection, size tiers,
        /// line breaks, price line and paging as DisplayArtikelInfra. It does not suspend the
        /// form's layout while rebuilding and does not call LoadArtikelArButtons.
        /// </summary>
        private void DisplayArtikelNB(string sparte, bool nextsite)
        {
            this.aktSparte = sparte;

            int xpos = 0;
            int ypos = 0;

            int height = 113;
            int width = 105;

            string art = "V";
            if (this.tiFassung == true)
            {
                art = "E";
            }

            int iArt = 0;
            int anzArt = 0;
            int myindx = 0;

            int j = 0;

            bool bLast = false;

            Font f1 = new Font("Sans Serif", (int)(12 * this.scaleFont), FontStyle.Bold);

            int maxW = 4;

            try
            {
                // Children are disposed from the end, because each Dispose takes the control out
                // of the collection.
                for (int k = this.pnArtikel.Controls.Count - 1; k >= 0; k--)
                    this.pnArtikel.Controls[k].Dispose();

                this.pnArtikel.Controls.Clear();

                DataRow[] drAr;

                // A follow-up page continues after lastIndex, and the price lookup resumes at
                // position 71.
                if (nextsite)
                {
                    if (this._MKD.KasseDaten.IsEkistVk && this.tiFassung == false)
                    {
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "' AND index > " + this.lastIndex.ToString());
                    }
                    else
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "' AND index > " + this.lastIndex.ToString());

                    myindx = 71;
                }
                else
                {
                    if (this._MKD.KasseDaten.IsEkistVk && this.tiFassung == false)
                    {
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "'");
                    }
                    else
                    {
                        drAr = clsVariablen.tabArtikel.Select("art LIKE '" + art + "' AND sparte LIKE '" + sparte + "'");
                    }
                }

                anzArt = drAr.GetLength(0);

                double f9 = 9;
                double f10 = 10;
                double f11 = 11;

                // next site ein artikel mehr
                if (nextsite)
                    anzArt = anzArt + 1;

                // On a follow-up page with 10 remaining rows, anzArt is 11, yet the override below
                // still gives 65 by 64, eight columns and a bold 9-point font.
                if (anzArt > 56 || nextsite == true)
                {
                    width = 65;
                    height = 64;
                    maxW = 7;
                    f1 = new Font("Sans Serif", (int)(f9 * this.scaleFont), FontStyle.Regular);
                }

                if (anzArt <= 49 && anzArt > 36)
                {
                    width = 75;
                    height = 82;
                    maxW = 6;
                    f1 = new Font("Sans Serif", (int)(f10 * this.scaleFont), FontStyle.Bold);
                }

                if (anzArt <= 36 && anzArt > 25)
                {
                    width = 88;
                    height = 96;
                    maxW = 5;
                    f1 = new Font("Sans Serif", (int)(f11 * this.scaleFont), FontStyle.Bold);
                }

                if (anzArt > 49 && anzArt <= 56)
                {
                    width = 75;
                    height = 71;
                    maxW = 6;
                    f1 = new Font("Sans Serif", (int)(f10 * this.scaleFont), FontStyle.Bold);
                }

                if (nextsite == true)
                {
                    width = 65;
                    height = 64;
                    maxW = 7;
                    f1 = new Font("Sans Serif", (int)(f9 * this.scaleFont), FontStyle.Bold);
                }

                // For example, a height of 113 with scaleY 0.8 becomes 90.
                if (_MKD.KasseDaten.Vollbild == true)
                {
                    height = (int)(height * this.scaleY);
                    width = (int)(width * this.scaleX);
                }

                // Prices are read by display position from this list.
                string[] p = _MKD.KasseDaten.Daten2.Split('|');

                foreach (DataRow d in drAr)
                {
                    // With maxW 7, buttons with j from 0 to 7 share a row, and the ninth starts
                    // the next row.
                    if (j > maxW)
                    {
                        ypos = ypos + height;
                        xpos = 0;
                        j = 0;
                    }

                    System.Windows.Forms.Button b1 = new System.Windows.Forms.Button();
                    b1.FlatStyle = FlatStyle.Popup;

                    // The button in slot 72 becomes the next-page button and closes the page.
                    if (iArt > 70)
                    {
                        b1.Location = new Point(xpos, ypos);
                        b1.Text = "-->>";
                        b1.Tag = "NEXTSITE";
                        b1.Height = height;
                        b1.Width = width;
                        b1.Font = f1;
                        b1.BackColor = Color.Red;
                        bLast = true;
                    }
                    else
                    {
                        string pice = string.Empty;

                        // The unit is shown when tiFassung is set. Otherwise a positive price is
                        // formatted, and zero or a negative price leaves the last line empty.
                        if (this.tiFassung == true)
                        {
                            pice = d["einheit"].ToString();
                        }
                        else
                        {
                            // A missing or non-numeric price entry shows "0", as in the other
                            // grids.
                            try
                            {
                                if (double.Parse(p[myindx]) > 0)
                                    pice = clsHelpFunc.GetFormatedDouble2(p[myindx]);
                            }
                            catch
                            {
                                pice = "0";
                            }
                        }

                        b1.Location = new Point(xpos, ypos);

                        string myArbez = d["arbez"].ToString();
                        int iArtzeile2 = int.Parse(d["arzeile2"].ToString());
                        // A non-numeric break position throws here and ends the grid through the
                        // catch below.
                        int iArtzeile3 = int.Parse(d["arzeile3"].ToString());

                        if (myArbez.Length < iArtzeile2)
                            iArtzeile2 = 0;

                        if (myArbez.Length < iArtzeile3)
                            iArtzeile3 = 0;

                        // A third break is kept only when a second break exists before it.
                        if (iArtzeile2 == 0 && iArtzeile3 > 0 || iArtzeile3 <= iArtzeile2)
                        {
                            iArtzeile3 = 0;
                        }

                        if (iArtzeile2 == 0 && iArtzeile3 == 0)
                        {
                            // The price or unit line is always added after the name lines.
                            b1.Text = d["arbez"].ToString().Trim() + System.Environment.NewLine + pice;
                        }
                        else
                        {
                            if (iArtzeile2 > 0 && iArtzeile3 == 0)
                            {
                                b1.Text = d["arbez"].ToString().Substring(0, iArtzeile2 - 1).Trim() + System.Environment.NewLine + d["arbez"].ToString().Substring(iArtzeile2 - 1).Trim() + System.Environment.NewLine + pice;
                            }
                            else
                            {
                                int iLaengeDrei = iArtzeile3 - iArtzeile2;
                                string sZeileEins = d["arbez"].ToString().Substring(0, iArtzeile2 - 1).Trim();
                                string sZeileZwei = d["arbez"].ToString().Substring(iArtzeile2 - 1, iLaengeDrei).Trim();
                                string sZeileDrei = d["arbez"].ToString().Substring(iArtzeile3 - 1).Trim();
                                b1.Text = sZeileEins.Trim() + System.Environment.NewLine + sZeileZwei.Trim() + System.Environment.NewLine + sZeileDrei.Trim() + System.Environment.NewLine + pice;
                            }
                        }

                        // The article number in Tag identifies the article to the shared click
                        // handlers.
                        b1.Tag = d["arnr"].ToString();
                        b1.Height = height;
                        b1.Width = width;
                        b1.Font = f1;
                        b1.BackColor = Color.Cyan;
                        // lastIndex follows the last article placed, so the next page starts after
                        // it.
                        this.lastIndex = int.Parse(d["index"].ToString());
                    }

                    int farbe = int.Parse(d["farbe"].ToString());

                    // As in the Infragistics grid, the blank button stays visible and takes no
                    // clicks, and the next-page button stays red and clickable.
                    if (farbe == 0 && bLast == false)
                        b1.Text = string.Empty;

                    KassePelrivexFarben parnr = (farbe == 0 && bLast == true) ? new KassePelrivexFarben(Color.White, Color.Red) : this.GetColors(farbe);

                    // The colours come from GetColors, except for the next-page button with colour
                    // 0, which gets the fixed pair.
                    b1.BackColor = parnr.BackColor;
                    b1.ForeColor = parnr.ForeColor;

                    b1.Font = f1;

                    // Only coloured article buttons and the next-page button get the handlers.
                    if (farbe != 0 || bLast == true)
                    {
                        b1.Click += new EventHandler(this.bArtikel_Click);
                        b1.DoubleClick += new EventHandler(this.bArtikel_DoubleClick);
                        b1.MouseDown += new MouseEventHandler(this.bArtikel_MouseDown);
                        b1.MouseUp += new MouseEventHandler(this.bArtikel_MouseUp);
                        b1.MouseLeave += new EventHandler(this.bArtikel_MouseLeave);
                    }

                    // Each slot moves one width plus one pixel to the right, whether its button is
                    // blank or not.
                    xpos = xpos + width + 1;
                    j++;
                    iArt++;
                    myindx++;

                    this.pnArtikel.Controls.Add(b1);

                    if (bLast == true)
                    {
                        break;
                    }
                }

                // The closing previous-page button is a plain Button with the default flat style,
                // and only Click is wired.
                if (nextsite == true)
                {
                    if (j > maxW)
                    {
                        ypos = ypos + height;
                        xpos = 0;
                        j = 0;
                    }

                    System.Windows.Forms.Button b2 = new System.Windows.Forms.Button();
                    b2.Location = new Point(xpos, ypos);
                    b2.Text = "<<--";
                    b2.Tag = "PREVIOUSSITE";
                    b2.Height = height;
                    b2.Width = width;
                    b2.Font = f1;
                    b2.BackColor = Color.Red;
                    b2.Click += new EventHandler(this.bArtikel_Click);
                    bLast = true;

                    this.pnArtikel.Controls.Add(b2);
                }
            }
            catch (Exception E)
            {
                // Any exception is logged and swallowed, and the panel keeps the buttons built up
                // to that point.
                clsLogException lE = new clsLogException(E, clsVariablen.Workstation);
            }
        }
    }
}

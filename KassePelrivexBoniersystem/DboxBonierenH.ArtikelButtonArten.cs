/*
 * Builds the grid of article buttons in the panel pnArtikel for one sparte, in three variants:
 * SBButton, Infragistics UltraButton and plain WinForms Button. Each variant clears the panel and
 * selects rows of clsVariablen.tabArtikel by art and sparte. It picks one button size from the row
 * count and lays the buttons out left to right, row by row. After 71 article buttons the next slot
 * becomes a "-->>" button tagged NEXTSITE. A later call with nextsite true must follow the
 * first-page call, because it shows only rows whose index is above lastIndex and adds a "<<--"
 * button tagged PREVIOUSSITE. The methods write aktSparte and lastIndex, read tiFassung, the scale
 * factors and _MKD.KasseDaten, and route button events to the shared bArtikel_* handlers.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using Sysbytes.ControlLibrary;

namespace KassePelrivexBoniersystem
{
    public partial class DboxBonierenH : Form
    {
        #region DisplayArtikel VERSION 2 VOM 20.10.2007

        #region ARBUTTON
        /// <summary>
        /// SBButton variant. With nextsite false it shows the first page of the sparte. With
        /// nextsite true it shows the rows after lastIndex. Unlike the other two variants, the
        /// button text holds only the article name. Buttons with colour code 0 are hidden and get
        /// no event handlers.
        /// </summary>
        private void DisplayArtikelArButtons(String sparte, bool nextsite)
        {
            // Stored first, so aktSparte names the requested sparte even if building the buttons
            // fails later.
            aktSparte = sparte;
            // These defaults (105 x 113, five buttons per row) stay in effect only when 25 or
            // fewer buttons are shown, because every larger count matches one of the tiers below.
            int _x = 0, _y = 0; int _width = 105; int _height = 113;
            // The row filter uses art 'V', or 'E' when tiFassung is set.
            string _art = "V"; if (tiFassung) _art = "E";
            // _buttoncount decides when the 72nd slot turns into NEXTSITE. _count indexes the
            // Daten2 fields for this page. _linecount counts the buttons already in the current
            // grid row.
            int _buttoncount = 0;  int _count = 0; int _linecount = 0; int _textarraystartposition = 0;
            bool _bcounter = false;
            // The point size is truncated to an int: with scaleFont 1.3 the size is 12 * 1.3 =
            // 15.6, which becomes 15 pt.
            System.Drawing.Font _newFont = new Font("Sans Serif", (int)(12 * scaleFont), FontStyle.Bold);
            int _maxwidth = 4;
            Color _BackColor = Color.LightYellow;
            try
            {
                // Paired with ResumeLayout in the finally block, so layout resumes even when
                // building the buttons throws.
                this.SuspendLayout();
                // Alle Artikelbutton lschen 
                for (int _i = pnArtikel.Controls.Count - 1; _i >= 0; _i--)
                    pnArtikel.Controls[_i].Dispose();
                // The loop above runs from the last index down because disposing a child also
                // removes it from pnArtikel.Controls. Clear then leaves the panel empty in any
                // case.
                pnArtikel.Controls.Clear();
                string _path;
                // The file name includes clsVariablen.Workstation, so each workstation gets its
                // own file.
                _path = @"c:\mfserver\kaar2-nurku-" + clsVariablen.Workstation + ".txt";
                // Called before the rows are selected from clsVariablen.tabArtikel.
                clsHelpFunc.LoadArtikelArButtons(_path, sparte);

                DataRow[] wRows;

                // The second page continues after the last article placed on the previous page.
                // lastIndex is only written in the article branch below, so the first-page call
                // must run first.
                if (nextsite)
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                                            "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex);
                    else
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                            "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex);
                    // The first page shows 71 articles (button counts 0 to 70), so the price
                    // fields for page two start at Daten2 element 71.
                    _textarraystartposition = 71;
                }
                else
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                            "' AND sparte LIKE '" + sparte + "'");
                    else
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                            "' AND sparte LIKE '" + sparte + "'");
                }


                // Number of matching rows. It selects the size tier below.
                int maxButton = wRows.GetLength(0);
                double _25 = 9d;
                double _36 = 10d;
                double _48 = 11d;

                // Counts one extra slot for the PREVIOUSSITE button that is added after the loop.
                if (nextsite)
                    maxButton++;
                // The tiers are checked in this order and the count ranges do not overlap, so only
                // one tier applies. For example, 30 rows give 88 x 96 with six per row, 40 rows
                // give 75 x 82 with seven per row, and 60 rows give 65 x 64 with eight per row.
                if (maxButton > 56 | nextsite)
                {
                    _width = 65;
                    _height = 64;
                    _maxwidth = 7;
                    _newFont = new Font("Sans Serif", (int)(_25 * scaleFont), FontStyle.Regular);
                }
                // 37 to 49 buttons: seven per row, 10 pt bold.
                if (maxButton > 36 && maxButton <= 49)
                {
                    _width = 75;
                    _height = 82;
                    _maxwidth = 6;
                    _newFont = new Font("Sans Serif", (int)(_36 * scaleFont), FontStyle.Bold);
                }
                // 26 to 36 buttons: six per row, 11 pt bold.
                if (maxButton > 25 && maxButton <= 36)
                {
                    _width = 88;
                    _height = 96;
                    _maxwidth = 5;
                    _newFont = new Font("Sans Serif", (int)(_48 * scaleFont), FontStyle.Bold);
                }
                // 50 to 56 buttons: same width and row length as the tier for 37 to 49 buttons,
                // but shorter buttons.
                if (maxButton > 49 && maxButton <= 56)
                {
                    _width = 75;
                    _height = 71;
                    _maxwidth = 6;
                    _newFont = new Font("Sans Serif", (int)(_36 * scaleFont), FontStyle.Bold);
                }
                // On page two the count can fall into a middle tier. This block overrides it, so
                // every second page uses the smallest size, in bold.
                if (nextsite)
                { // font:11-10-9 pt fett
                    _width = 65;
                    _height = 64;
                    _maxwidth = 7;
                    _newFont = new Font("Sans Serif", (int)(_25 * scaleFont), FontStyle.Bold);
                }
                // In full-screen mode the sizes are scaled. With scaleX 1.25 and scaleY 1.2, a 65
                // x 64 button becomes 81 x 76 after truncation.
                if (_MKD.KasseDaten.Vollbild)
                {
                    _height = (int)(_height * scaleY);
                    _width = (int)(_width * scaleX);
                }
                // Pipe-separated fields, read by position: field _textarraystartposition + _count
                // belongs to the current button.
                string[] _text = _MKD.KasseDaten.Daten2.Split('|');

                foreach (DataRow row in wRows)
                {
                    // A row holds _maxwidth + 1 buttons, because the wrap happens only once
                    // _linecount exceeds _maxwidth. With _maxwidth 4 the buttons go at _linecount
                    // 0 to 4, and the sixth button starts a new row at _x 0.
                    if (_linecount > _maxwidth)
                    {
                        _y = _y + _height;
                        _x = 0;
                        _linecount = 0;
                    }

                    SBButton _newArticlebutton = new SBButton();

                    // On weak processors rounded corners and the focus cue are turned off. The
                    // highlight opacity is set to 0 further down.
                    if (clsVariablen.isWeakProcessor)
                    {
                        _newArticlebutton.RoundedCorners = false;
                        _newArticlebutton.ShowFocusCue = false;
                    }

                    // True for the 72nd row. Its name and article number are not used and
                    // lastIndex is not advanced, so the nextsite query starts again with this row.
                    if (_buttoncount > 70)
                    {
                        _newArticlebutton.Location = new Point(_x, _y);
                        _newArticlebutton.Text = "-->>";
                        _newArticlebutton.Tag = "NEXTSITE";
                        _newArticlebutton.Height = _height;
                        _newArticlebutton.Width = _width;
                        _newArticlebutton.Font = _newFont;
                        _newArticlebutton.BackColor = Color.Red;

                        // Ends the loop after this button is added. It also changes the colour and
                        // event-handler rules below.
                        _bcounter = true;
                    }
                    else
                    {

                        string _einheit = string.Empty;
                        if (tiFassung)
                        {
                            _einheit = row["einheit"].ToString();
                        }
                        else
                        {
                            try
                            {
                                double _aux = 0;

                                if (double.TryParse(_text[_textarraystartposition + _count],
                                    out _aux))
                                {
                                    if (_aux > 0)
                                        _einheit = clsHelpFunc.GetFormatedDouble2(_text[_textarraystartposition + _count]);
                                }
                                else
                                    _einheit = "0";
                            }
                            catch
                            {
                                _einheit = "0";
                            }
                        }

                        _newArticlebutton.Location = new Point(_x, _y);
                        string _aux2 = row["arbez"].ToString();
                        int _aux1 = int.Parse(row["arzeile2"].ToString());
                        // arzeile2 and arzeile3 are the 1-based positions in arbez where the
                        // second and third text lines begin. A value that int.Parse cannot read
                        // throws and ends the build in the outer catch.
                        int _aux3 = int.Parse(row["arzeile3"].ToString());

                        // A start position past the end of the name is treated as 0. A position
                        // equal to the length still counts and puts the last character on its own
                        // line.
                        if (_aux2.Length < _aux1)
                            _aux1 = 0;

                        if (_aux2.Length < _aux3)
                            _aux3 = 0;

                        // Line three is dropped when there is no line two or when it would not
                        // start after line two. The three-line branch therefore runs only with 0 <
                        // _aux1 < _aux3 <= length.
                        if ((_aux1 == 0 && _aux3 > 0) || (_aux3 <= _aux1))
                        {
                            _aux3 = 0;
                        }

                        // Zeile 2 und 3 beide 0d
                        if (_aux1 == 0 && _aux3 == 0)
                        {
                            // One line: the name as stored, trimmed.
                            _newArticlebutton.Text = row["arbez"].ToString().Trim();
                        }
                        else
                        {
                            // Zeile 2 oder 3 sind gefllt 
                            if (_aux1 > 0 && _aux3 == 0)
                            {
                                // Two lines, split before position _aux1. Example: "Apfel Schorle"
                                // with arzeile2 7 gives "Apfel" and "Schorle".
                                _newArticlebutton.Text = row["arbez"].ToString().Substring(0, _aux1 - 1).Trim() +
                                    Environment.NewLine + row["arbez"].ToString().Substring(_aux1 - 1).Trim();
                            }
                            else
                            {
                                // Example: "Cola Zero Flasche" with arzeile2 6 and arzeile3 11
                                // gives _aux4 5. The three lines are then Substring(0,5) "Cola",
                                // Substring(5,5) "Zero" and Substring(10) "Flasche", each trimmed.
                                int _aux4 = _aux3 - _aux1;
                                string _z1 = row["arbez"].ToString().Substring(0, _aux1 - 1).Trim();
                                string _z2 = row["arbez"].ToString().Substring(_aux1 - 1, _aux4).Trim();
                                string _z3 = row["arbez"].ToString().Substring(_aux3 - 1).Trim();
                                _newArticlebutton.Text = _z1.Trim() + Environment.NewLine +
                                    _z2.Trim() + Environment.NewLine + _z3.Trim();
                            }
                        }
                        // The Tag holds the article number. The NEXTSITE and PREVIOUSSITE buttons
                        // carry marker strings there instead.
                        _newArticlebutton.Tag = row["arnr"].ToString();
                        _newArticlebutton.Height = _height;
                        _newArticlebutton.Width = _width;
                        _newArticlebutton.Font = _newFont;
                        _newArticlebutton.BackColor = Color.Cyan;
                        // Advanced for every article placed, so after the loop it holds the index
                        // of the last article on this page, which the nextsite query uses.
                        lastIndex = int.Parse(row["index"].ToString());
                    }
                    //
                    // Case Farbcode=0 mache invisible
                    // 
                    int _arFarbcode = int.Parse(row["farbe"].ToString());
                    // A colour code of 0 hides an article button, but _x still advances below. The
                    // button leaves an empty slot in the grid instead of closing the gap.
                    if (_arFarbcode == 0 && !_bcounter)
                    {
                        // The text is cleared as well, so the hidden button carries no name.
                        _newArticlebutton.Visible = false;
                        _newArticlebutton.Text = string.Empty;
                    }

                    KassePelrivexFarben _newkmf;
                    // The colour table overrides the Cyan or Red set above, so the row's farbe
                    // decides the final look. For the NEXTSITE button this is the farbe of the row
                    // it replaced, or red if that row has colour 0.
                    _newkmf = (_arFarbcode == 0 && _bcounter) ? new KassePelrivexFarben(Color.White, Color.Red) : GetColors(_arFarbcode);
                    // GetColors maps the row's colour code to a colour pair, which overwrites the
                    // Cyan or Red set above.
                    _newArticlebutton.BackColor = _newkmf.BackColor;
                    _newArticlebutton.ForeColor = _newkmf.ForeColor;

                    // Both background colours and the glow colour get the same value, so the
                    // button is drawn in a single colour.
                    _newArticlebutton.DefaultStyle.BackColor1 = _newkmf.BackColor;
                    _newArticlebutton.DefaultStyle.BackColor2 = _newkmf.BackColor;
                    _newArticlebutton.DefaultStyle.GlowColor = _newkmf.BackColor;

                    // Highlight opacity 200 on normal machines, 0 on weak processors.
                    if (clsVariablen.isWeakProcessor)
                        _newArticlebutton.DefaultStyle.HightLightOpacity1 = 0;
                    else
                        _newArticlebutton.DefaultStyle.HightLightOpacity1 = 200;

                    _newArticlebutton.DefaultStyle.HightLightOpacity2 = 0;
                    _newArticlebutton.DefaultStyle.TextColor = _newkmf.ForeColor;
                    _newArticlebutton.DefaultStyle.Font = _newFont;
                    // The mouse-over style is set to the default style, so hovering does not show
                    // other colours.
                    _newArticlebutton.MouseOverStyle = _newArticlebutton.DefaultStyle;
                    //
                    // Funktionen
                    //
                    if (_arFarbcode != 0 || _bcounter)
                    {
                        // Article buttons with colour code 0 get no handlers and do not react to
                        // touches. A NEXTSITE button made from such a row still gets them.
                        _newArticlebutton.Click += new EventHandler(bArtikel_Click);
                        // All article buttons share these handlers, which get the clicked button
                        // as sender.
                        _newArticlebutton.DoubleClick += new EventHandler(bArtikel_DoubleClick);
                        _newArticlebutton.MouseDown += new MouseEventHandler(bArtikel_MouseDown);
                        _newArticlebutton.MouseUp += new MouseEventHandler(bArtikel_MouseUp);
                        _newArticlebutton.MouseLeave += new EventHandler(bArtikel_MouseLeave);
                    }

                    // Leaves a 1-pixel gap. With width 65 the columns start at 0, 66, 132 and so
                    // on.
                    _x = _x + _width + 1;
                    _linecount++;
                    _buttoncount++;
                    _count++;

                    // Added only after all properties are set.
                    pnArtikel.Controls.Add(_newArticlebutton);

                    // After NEXTSITE no further rows are shown on this page.
                    if (_bcounter)
                        break;
                }

                #region >>

                // The back button goes after the last button on page two and starts a new row
                // first when the current row is full.
                if (nextsite)
                {
                    if (_linecount > _maxwidth)
                    {
                        _y = _y + _height;
                        _x = 0;
                        _linecount = 0;
                    }

                    // It gets only a red background and a Click handler, and no colour table or
                    // style settings.
                    SBButton _button = new SBButton();
                    _button.Location = new Point(_x, _y);
                    _button.Text = "<<--";
                    _button.Tag = "PREVIOUSSITE";
                    _button.Height = _height;
                    _button.Width = _width;
                    _button.Font = _newFont;
                    _button.BackColor = Color.Red;
                    _button.Click += new EventHandler(bArtikel_Click);
                    _bcounter = true;
                    pnArtikel.Controls.Add(_button);
                }
                #endregion

            }
            catch (Exception _e)
            {
                // The error is logged and not rethrown. Buttons added before the failure stay in
                // the panel and the remaining rows are not shown.
                clsLogException _logEx = new clsLogException(_e, clsVariablen.Workstation);
            }
            finally
            {
                this.ResumeLayout();

                // Set in the finally block, so it becomes true whether or not building the buttons
                // succeeded.
                bPgmSparteClick = true;
            }
        }
        #endregion

        #region INFRAGISTICS
        /// <summary>
        /// UltraButton variant. It uses the same query, tiers and paging as DisplayArtikelArButtons
        /// but makes no LoadArtikelArButtons call. It adds a last text line with the unit or price.
        /// Buttons with colour code 0 stay visible with empty text.
        /// </summary>
        private void DisplayArtikelInfra(String sparte, bool nextsite)
        {
            // Set first, as in the SBButton variant.
            aktSparte = sparte;
            int _x = 0, _y = 0; int _width = 105; int _height = 113;
            string _art = "V"; if (tiFassung) _art = "E";
            int _buttoncount = 0; int _count = 0; int _linecount = 0; int _textarraystartposition = 0;
            bool _bcounter = false;
            System.Drawing.Font _newFont = new Font("Sans Serif", (int)(12 * scaleFont), FontStyle.Bold);
            int _maxwidth = 4;
            Color _BackColor = Color.LightYellow;
            try
            {
                // Matched by ResumeLayout in the finally block.
                this.SuspendLayout();
                // Alle Artikelbutton lschen 


                foreach (System.Windows.Forms.Control _c in new System.Collections.ArrayList(pnArtikel.Controls))
                {
                    // The loop runs over an ArrayList copy of the controls, so removing controls
                    // from pnArtikel.Controls does not disturb the enumeration.
                    pnArtikel.Controls.Remove(_c);
                    _c.Dispose();
                }
                pnArtikel.Controls.Clear();

                DataRow[] wRows;
                if (nextsite)
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                                            "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex);
                    else
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                            "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex);
                    // Offset into Daten2 equal to the 71 articles of page one.
                    _textarraystartposition = 71;
                }
                else
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                            "' AND sparte LIKE '" + sparte + "'");
                    else
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                            "' AND sparte LIKE '" + sparte + "'");
                }


                // The row count, plus one on page two, selects the size tier exactly as in
                // DisplayArtikelArButtons.
                int maxButton = wRows.GetLength(0);
                double _25 = 9d;
                double _36 = 10d;
                double _48 = 11d;

                if (nextsite)
                    maxButton++;
                // Same order of tiers: rows beyond 56, or any page two, get 65 x 64 with eight per
                // row.
                if (maxButton > 56 | nextsite)
                {
                    _width = 65;
                    _height = 64;
                    _maxwidth = 7;
                    _newFont = new Font("Sans Serif", (int)(_25 * scaleFont), FontStyle.Regular);
                }
                if (maxButton > 36 && maxButton <= 49)
                {
                    _width = 75;
                    _height = 82;
                    _maxwidth = 6;
                    _newFont = new Font("Sans Serif", (int)(_36 * scaleFont), FontStyle.Bold);
                }
                if (maxButton > 25 && maxButton <= 36)
                {
                    _width = 88;
                    _height = 96;
                    _maxwidth = 5;
                    _newFont = new Font("Sans Serif", (int)(_48 * scaleFont), FontStyle.Bold);
                }
                if (maxButton > 49 && maxButton <= 56)
                {
                    _width = 75;
                    _height = 71;
                    _maxwidth = 6;
                    _newFont = new Font("Sans Serif", (int)(_36 * scaleFont), FontStyle.Bold);
                }
                // Page two always uses the smallest tier, in bold.
                if (nextsite)
                { // font:11-10-9 pt fett
                    _width = 65;
                    _height = 64;
                    _maxwidth = 7;
                    _newFont = new Font("Sans Serif", (int)(_25 * scaleFont), FontStyle.Bold);
                }
                // Full-screen scaling, with each dimension truncated to an int.
                if (_MKD.KasseDaten.Vollbild)
                {
                    _height = (int)(_height * scaleY);
                    _width = (int)(_width * scaleX);
                }

                // Each article takes its price from the field at its position on the page.
                string[] _text = _MKD.KasseDaten.Daten2.Split('|');

                foreach (DataRow row in wRows)
                {
                    // Wraps after _maxwidth + 1 buttons, as in the other variants.
                    if (_linecount > _maxwidth)
                    {
                        _y = _y + _height;
                        _x = 0;
                        _linecount = 0;
                    }

                    Infragistics.Win.Misc.UltraButton _newInfragisticsArticlebutton =
                        new Infragistics.Win.Misc.UltraButton();
                    // OS themes are off and the Office2003 button style is set before the colours
                    // are applied below.
                    _newInfragisticsArticlebutton.UseOsThemes = Infragistics.Win.DefaultableBoolean.False;
                    _newInfragisticsArticlebutton.ButtonStyle = Infragistics.Win.UIElementButtonStyle.
                        Office2003Button;

                    // The 72nd row becomes the NEXTSITE button and is shown again first on page
                    // two.
                    if (_buttoncount > 70)
                    {
                        _newInfragisticsArticlebutton.Location = new Point(_x, _y);
                        _newInfragisticsArticlebutton.Text = "-->>";
                        _newInfragisticsArticlebutton.Tag = "NEXTSITE";
                        _newInfragisticsArticlebutton.Height = _height;
                        _newInfragisticsArticlebutton.Width = _width;
                        _newInfragisticsArticlebutton.Font = _newFont;
                        _newInfragisticsArticlebutton.BackColor = Color.Red;

                        _bcounter = true;
                    }
                    else
                    {

                        string _einheit = string.Empty;
                        // With tiFassung set, the unit comes from the row's einheit column instead
                        // of Daten2.
                        if (tiFassung)
                        {
                            _einheit = row["einheit"].ToString();
                        }
                        else
                        {
                            try
                            {
                                // Example: the third article on page two reads Daten2 element 73.
                                // A value above 0 is formatted by GetFormatedDouble2, 0 or less
                                // leaves the line empty, and a missing or unreadable field gives
                                // "0".
                                if (double.Parse(_text[_textarraystartposition + _count]) > 0)
                                    _einheit = clsHelpFunc.
                                        GetFormatedDouble2(_text[_textarraystartposition + _count]);
                            }
                            catch
                            {
                                _einheit = "0";
                            }
                        }

                        _newInfragisticsArticlebutton.Location = new Point(_x, _y);
                        string _aux2 = row["arbez"].ToString();
                        int _aux1 = int.Parse(row["arzeile2"].ToString());
                        int _aux3 = int.Parse(row["arzeile3"].ToString());

                        // Start positions beyond the name are ignored, as in
                        // DisplayArtikelArButtons.
                        if (_aux2.Length < _aux1)
                            _aux1 = 0;

                        if (_aux2.Length < _aux3)
                            _aux3 = 0;

                        // Line three is dropped unless it starts after line two.
                        if ((_aux1 == 0 && _aux3 > 0) || (_aux3 <= _aux1))
                        {
                            _aux3 = 0;
                        }

                        // Zeile 2 und 3 beide 0d
                        if (_aux1 == 0 && _aux3 == 0)
                        {
                            // The name on one line, with the unit or price on the line below.
                            _newInfragisticsArticlebutton.Text = row["arbez"].ToString().Trim() +
                                Environment.NewLine + _einheit;
                        }
                        else
                        {
                            // Zeile 2 oder 3 sind gefllt 
                            if (_aux1 > 0 && _aux3 == 0)
                            {
                                // Two name lines split before position _aux1, then the unit line.
                                _newInfragisticsArticlebutton.Text = row["arbez"].ToString().Substring(0, _aux1 - 1).Trim() +
                                    Environment.NewLine + row["arbez"].ToString().Substring(_aux1 - 1).Trim()
                                    + Environment.NewLine + _einheit;
                            }
                            else
                            {
                                // Line two runs from _aux1 up to the start of line three: for
                                // positions 6 and 11 that is five characters.
                                int _aux4 = _aux3 - _aux1;
                                string _z1 = row["arbez"].ToString().Substring(0, _aux1 - 1).Trim();
                                string _z2 = row["arbez"].ToString().Substring(_aux1 - 1, _aux4).Trim();
                                string _z3 = row["arbez"].ToString().Substring(_aux3 - 1).Trim();
                                _newInfragisticsArticlebutton.Text = _z1.Trim() + Environment.NewLine +
                                 _z2.Trim() + Environment.NewLine + _z3.Trim() + Environment.NewLine + _einheit;
                            }
                        }
                        // The article number goes into Tag.
                        _newInfragisticsArticlebutton.Tag = row["arnr"].ToString();
                        _newInfragisticsArticlebutton.Height = _height;
                        _newInfragisticsArticlebutton.Width = _width;
                        _newInfragisticsArticlebutton.Font = _newFont;
                        _newInfragisticsArticlebutton.BackColor = Color.Cyan;
                        // Records the index of the last article placed, for the nextsite query.
                        lastIndex = int.Parse(row["index"].ToString());
                    }
                    //
                    // Case Farbcode=0 Text leeren
                    // 
                    int _arFarbcode = int.Parse(row["farbe"].ToString());
                    // Unlike the SBButton variant, the button stays visible and fills its grid
                    // slot. Only its text is cleared, and the check below leaves it without
                    // handlers.
                    if (_arFarbcode == 0 && !_bcounter)
                        _newInfragisticsArticlebutton.Text = string.Empty;
                    KassePelrivexFarben _newkmf;
                    // A NEXTSITE button built from a row with colour 0 gets a fixed white and red
                    // pair instead of GetColors(0).
                    _newkmf = (_arFarbcode == 0 && _bcounter) ? new KassePelrivexFarben(Color.White, Color.Red) : GetColors(_arFarbcode);
                    // These override the Cyan or Red set above. The NEXTSITE button takes the
                    // colours of the row it replaced, or red if that row has colour 0.
                    _newInfragisticsArticlebutton.BackColor = _newkmf.BackColor;
                    _newInfragisticsArticlebutton.ForeColor = _newkmf.ForeColor;
                    // Both Appearance background colours get the same value, so the button is one
                    // colour.
                    _newInfragisticsArticlebutton.Appearance.BackColor = _newkmf.BackColor;
                    _newInfragisticsArticlebutton.Appearance.BackColor2 = _newkmf.BackColor;


                    _newInfragisticsArticlebutton.Font = _newFont;
                    _newInfragisticsArticlebutton.Appearance.ForeColor = _newkmf.ForeColor;

                    //
                    // Funktionen
                    //
                    if (_arFarbcode != 0 || _bcounter)
                    {
                        // Only buttons with a non-zero colour code, or the NEXTSITE button, react
                        // to input.
                        _newInfragisticsArticlebutton.Click += new EventHandler(bArtikel_Click);
                        _newInfragisticsArticlebutton.DoubleClick += new EventHandler(bArtikel_DoubleClick);
                        _newInfragisticsArticlebutton.MouseDown += new MouseEventHandler(bArtikel_MouseDown);
                        _newInfragisticsArticlebutton.MouseUp += new MouseEventHandler(bArtikel_MouseUp);
                        _newInfragisticsArticlebutton.MouseLeave += new EventHandler(bArtikel_MouseLeave);
                    }

                    // Next column, with a 1-pixel gap.
                    _x = _x + _width + 1;
                    _linecount++;
                    _buttoncount++;
                    _count++;

                    // The button is added to the panel before the loop can break.
                    pnArtikel.Controls.Add(_newInfragisticsArticlebutton);

                    if (_bcounter)
                        break;
                }

                #region >>

                // The back button is appended on page two, in a new row if the current one is
                // full.
                if (nextsite)
                {
                    if (_linecount > _maxwidth)
                    {
                        _y = _y + _height;
                        _x = 0;
                        _linecount = 0;
                    }

                    // The back button here is an SBButton, not an UltraButton, and gets only a red
                    // background and a Click handler.
                    SBButton _button = new SBButton();
                    _button.Location = new Point(_x, _y);
                    _button.Text = "<<--";
                    _button.Tag = "PREVIOUSSITE";
                    _button.Height = _height;
                    _button.Width = _width;
                    _button.Font = _newFont;
                    _button.BackColor = Color.Red;
                    _button.Click += new EventHandler(bArtikel_Click);
                    _bcounter = true;
                    pnArtikel.Controls.Add(_button);
                }
                #endregion

            }
            catch (Exception _e)
            {
                // The error is logged and not rethrown, so a partly built panel stays visible.
                clsLogException _logEx = new clsLogException(_e, clsVariablen.Workstation);
            }
            finally
            {
                // Unlike DisplayArtikelArButtons, this method does not set bPgmSparteClick.
                this.ResumeLayout();
            }

        }
        #endregion

        #region NATIVEBUTTON

        /// <summary>
        /// Native WinForms Button variant, with the same query, tiers, paging and text lines as
        /// DisplayArtikelInfra. It does not suspend layout while adding buttons and has no finally
        /// block.
        /// </summary>
        private void DisplayArtikelNB(String sparte, bool nextsite)
        {
            // Set before the build starts.
            aktSparte = sparte;
            int _x = 0, _y = 0; int _width = 105; int _height = 113;
            string _art = "V"; if (tiFassung) _art = "E";
            int _buttoncount = 0; int _count = 0; int _linecount = 0; int _textarraystartposition = 0;
            bool _bcounter = false;
            System.Drawing.Font _newFont = new Font("Sans Serif", (int)(12 * scaleFont), FontStyle.Bold);
            int _maxwidth = 4;
            Color _BackColor = Color.LightYellow;
            try
            {
                // Alle Artikelbutton lschen 
                foreach (System.Windows.Forms.Control _c in new System.Collections.ArrayList(pnArtikel.Controls))
                {
                    // The loop runs over an ArrayList copy, so removing controls does not disturb
                    // it.
                    pnArtikel.Controls.Remove(_c);
                    _c.Dispose();
                }
                pnArtikel.Controls.Clear();
                DataRow[] wRows;

                if (nextsite)
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                                            "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex);
                    else
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                            "' AND sparte LIKE '" + sparte + "' AND index > " + lastIndex);
                    // Page two reads its prices from Daten2 element 71 onwards.
                    _textarraystartposition = 71;
                }
                else
                {
                    if (_MKD.KasseDaten.IsEkistVk && !tiFassung)
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                            "' AND sparte LIKE '" + sparte + "'");
                    else
                        wRows = clsVariablen.tabArtikel.Select("art LIKE '" + _art +
                            "' AND sparte LIKE '" + sparte + "'");
                }

                // The row count selects the tier, as in the other two variants.
                int maxButton = wRows.GetLength(0);
                double _25 = 9d;
                double _36 = 10d;
                double _48 = 11d;

                if (nextsite)
                    maxButton++;
                // Rows beyond 56, or page two, get the smallest buttons, eight per row.
                if (maxButton > 56 | nextsite)
                {
                    _width = 65;
                    _height = 64;
                    _maxwidth = 7;
                    _newFont = new Font("Sans Serif", (int)(_25 * scaleFont), FontStyle.Regular);
                }
                if (maxButton > 36 && maxButton <= 49)
                {
                    _width = 75;
                    _height = 82;
                    _maxwidth = 6;
                    _newFont = new Font("Sans Serif", (int)(_36 * scaleFont), FontStyle.Bold);
                }
                if (maxButton > 25 && maxButton <= 36)
                {
                    _width = 88;
                    _height = 96;
                    _maxwidth = 5;
                    _newFont = new Font("Sans Serif", (int)(_48 * scaleFont), FontStyle.Bold);
                }
                if (maxButton > 49 && maxButton <= 56)
                {
                    _width = 75;
                    _height = 71;
                    _maxwidth = 6;
                    _newFont = new Font("Sans Serif", (int)(_36 * scaleFont), FontStyle.Bold);
                }
                // Page two always ends up with 65 x 64 buttons in bold, whatever its count.
                if (nextsite)
                { // font:11-10-9 pt fett
                    _width = 65;
                    _height = 64;
                    _maxwidth = 7;
                    _newFont = new Font("Sans Serif", (int)(_25 * scaleFont), FontStyle.Bold);
                }
                // Full-screen scaling, truncated to int.
                if (_MKD.KasseDaten.Vollbild)
                {
                    _height = (int)(_height * scaleY);
                    _width = (int)(_width * scaleX);
                }

                // The price field for each article is taken by its position on the page.
                string[] _text = _MKD.KasseDaten.Daten2.Split('|');



                foreach (DataRow row in wRows)
                {
                    // _maxwidth + 1 buttons fit in a row before the next row starts.
                    if (_linecount > _maxwidth)
                    {
                        _y = _y + _height;
                        _x = 0;
                        _linecount = 0;
                    }

                    System.Windows.Forms.Button _newArticlebutton =
                        new System.Windows.Forms.Button();
                    // Popup flat style. The colours are set from the colour table below.
                    _newArticlebutton.FlatStyle = FlatStyle.Popup;


                    // The 72nd row turns into NEXTSITE and is not counted in lastIndex.
                    if (_buttoncount > 70)
                    {
                        _newArticlebutton.Location = new Point(_x, _y);
                        _newArticlebutton.Text = "-->>";
                        _newArticlebutton.Tag = "NEXTSITE";
                        _newArticlebutton.Height = _height;
                        _newArticlebutton.Width = _width;
                        _newArticlebutton.Font = _newFont;
                        _newArticlebutton.BackColor = Color.Red;

                        _bcounter = true;
                    }
                    else
                    {

                        string _einheit = string.Empty;
                        if (tiFassung)
                        {
                            // With tiFassung set, the unit is read from the row and Daten2 is not
                            // used.
                            _einheit = row["einheit"].ToString();
                        }
                        else
                        {
                            // A missing or unparsable field gives "0". A price of zero or less
                            // leaves the text empty.
                            try
                            {
                                if (double.Parse(_text[_textarraystartposition + _count]) > 0)
                                    _einheit = clsHelpFunc.GetFormatedDouble2(_text[_textarraystartposition + _count]);
                            }
                            catch
                            {
                                _einheit = "0";
                            }
                        }

                        _newArticlebutton.Location = new Point(_x, _y);
                        string _aux2 = row["arbez"].ToString();
                        // 1-based start positions of text lines two and three in arbez. An
                        // unparsable value ends the build in the catch.
                        int _aux1 = int.Parse(row["arzeile2"].ToString());
                        int _aux3 = int.Parse(row["arzeile3"].ToString());

                        // Positions past the end of the name count as 0.
                        if (_aux2.Length < _aux1)
                            _aux1 = 0;

                        if (_aux2.Length < _aux3)
                            _aux3 = 0;

                        // Line three is kept only when line two exists and starts before it.
                        if ((_aux1 == 0 && _aux3 > 0) || (_aux3 <= _aux1))
                        {
                            _aux3 = 0;
                        }

                        // Zeile 2 und 3 beide 0d
                        if (_aux1 == 0 && _aux3 == 0)
                        {
                            // One name line plus the unit or price line.
                            _newArticlebutton.Text = row["arbez"].ToString().Trim() +
                                Environment.NewLine + _einheit;
                        }
                        else
                        {
                            // Zeile 2 oder 3 sind gefllt 
                            if (_aux1 > 0 && _aux3 == 0)
                            {
                                // Example: "Apfel Schorle" with arzeile2 7 gives "Apfel",
                                // "Schorle" and the unit line.
                                _newArticlebutton.Text = row["arbez"].ToString().Substring(0, _aux1 - 1).Trim() +
                                    Environment.NewLine + row["arbez"].ToString().Substring(_aux1 - 1).Trim()
                                    + Environment.NewLine + _einheit;
                            }
                            else
                            {
                                // The length of the middle line is the distance between the two
                                // start positions.
                                int _aux4 = _aux3 - _aux1;
                                string _z1 = row["arbez"].ToString().Substring(0, _aux1 - 1).Trim();
                                string _z2 = row["arbez"].ToString().Substring(_aux1 - 1, _aux4).Trim();
                                string _z3 = row["arbez"].ToString().Substring(_aux3 - 1).Trim();
                                _newArticlebutton.Text = _z1.Trim() + Environment.NewLine +
                                 _z2.Trim() + Environment.NewLine + _z3.Trim() + Environment.NewLine + _einheit;
                            }
                        }
                        // The article number goes into Tag.
                        _newArticlebutton.Tag = row["arnr"].ToString();
                        _newArticlebutton.Height = _height;
                        _newArticlebutton.Width = _width;
                        _newArticlebutton.Font = _newFont;
                        _newArticlebutton.BackColor = Color.Cyan;
                        // lastIndex follows the last article placed on this page.
                        lastIndex = int.Parse(row["index"].ToString());
                    }
                    //
                    // Case Farbcode=0 Text leeren
                    // 
                    int _arFarbcode = int.Parse(row["farbe"].ToString());
                    // The button stays visible in its slot with empty text and, through the check
                    // below, no handlers.
                    if (_arFarbcode == 0 && !_bcounter)
                        _newArticlebutton.Text = string.Empty;
                    KassePelrivexFarben _newkmf;
                    // GetColors supplies the colours, except for a NEXTSITE button built from a
                    // row with colour code 0.
                    _newkmf = (_arFarbcode == 0 && _bcounter) ? new KassePelrivexFarben(Color.White, Color.Red) : GetColors(_arFarbcode);
                    _newArticlebutton.BackColor = _newkmf.BackColor;
                    _newArticlebutton.ForeColor = _newkmf.ForeColor;

                    _newArticlebutton.Font = _newFont;

                    //
                    // Funktionen
                    //
                    if (_arFarbcode != 0 || _bcounter)
                    {
                        // Handlers are attached only to buttons with a non-zero colour code, or to
                        // NEXTSITE.
                        _newArticlebutton.Click += new EventHandler(bArtikel_Click);
                        _newArticlebutton.DoubleClick += new EventHandler(bArtikel_DoubleClick);
                        _newArticlebutton.MouseDown += new MouseEventHandler(bArtikel_MouseDown);
                        _newArticlebutton.MouseUp += new MouseEventHandler(bArtikel_MouseUp);
                        _newArticlebutton.MouseLeave += new EventHandler(bArtikel_MouseLeave);
                    }

                    // Advances to the next column with a 1-pixel gap.
                    _x = _x + _width + 1;
                    _linecount++;
                    _buttoncount++;
                    _count++;

                    pnArtikel.Controls.Add(_newArticlebutton);

                    // Stops after the NEXTSITE button.
                    if (_bcounter)
                        break;
                }

                #region >>

                // On page two the back button follows the last button shown.
                if (nextsite)
                {
                    if (_linecount > _maxwidth)
                    {
                        _y = _y + _height;
                        _x = 0;
                        _linecount = 0;
                    }

                    // A plain Button with a red background and only a Click handler.
                    System.Windows.Forms.Button _button = new System.Windows.Forms.Button();
                    _button.Location = new Point(_x, _y);
                    _button.Text = "<<--";
                    _button.Tag = "PREVIOUSSITE";
                    _button.Height = _height;
                    _button.Width = _width;
                    _button.Font = _newFont;
                    _button.BackColor = Color.Red;
                    _button.Click += new EventHandler(bArtikel_Click);
                    _bcounter = true;
                    pnArtikel.Controls.Add(_button);
                }
                #endregion

            }
            catch (Exception _e)
            {
                // The error is logged. Without a finally block, nothing else runs after it.
                clsLogException _logEx = new clsLogException(_e, clsVariablen.Workstation);
            }
        }
        #endregion
        #endregion
    }
}

/*
 * Filters each typed character of a WinForms TextBox by an input mode and, in numeric mode,
 * reformats the content when focus leaves. The KeyPress handler blocks or rewrites keystrokes. In
 * the letter modes it allows letters plus a configurable list of extra characters. In numeric mode
 * it allows digits, sign and the culture's decimal separator, and enforces digit counts before and
 * after the separator. FormateXTextBox trims over-long integer parts, truncates extra decimals and
 * rewrites the text through a .NET numeric format string, and the Leave handler calls it when
 * FormateNumericOnLeave is set. Both paths share the separators captured at construction and a few
 * scratch position fields.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace XTextBox
{
    /// <summary>
    /// TextBox whose input rules come from InsertMode, the digit limits and the flag properties,
    /// all read live on every keystroke and on every call to FormateXTextBox.
    /// </summary>
    public class XTextBox : System.Windows.Forms.TextBox
    {
        #region Enum

        /// <summary>
        /// The later members are aliases with the same underlying value, so any comparison against
        /// Numeric also matches FIX, Overwrite, Decimal and ZahlEinfügen, and one against
        /// Alphanumeric matches PreInsert.
        /// </summary>
        public enum enumInsertMode
        {
            Alphabets,
            Alphanumeric,
            Numeric,
            /// <summary>
            /// No branch of the KeyPress handler matches this mode, so every character passes
            /// unchanged.
            /// </summary>
            NoValidation,

            // Modi der Aufrufer: ganze Zahlen (Chip-, Tischnummern, Maße, Winkel, Positionen)
            // werden wie Numeric erfasst, die Postleitzahl wie Alphanumeric.
            FIX = Numeric,
            Overwrite = Numeric,
            Decimal = Numeric,
            ZahlEinfügen = Numeric,
            PreInsert = Alphanumeric
        }

        #endregion
        #region Private Variablen

        /// <summary>
        /// Maximum count of digits before the decimal separator; minus signs and group separators
        /// are not counted.
        /// </summary>
        private int iPredecimalDigits;
        /// <summary>
        /// Maximum count of digits after the decimal separator; 0 means the separator key is
        /// rejected and no fraction is kept.
        /// </summary>
        private int iDecimalDigits;
        private XTextBox.enumInsertMode _InsertMode = enumInsertMode.Alphanumeric;
        private List<String> sListAlphaNumeric;
        /// <summary>
        /// Characters accepted in numeric mode, compared against KeyChar.ToString(); anything not
        /// listed is discarded before any further checks.
        /// </summary>
        private List<String> sListNumeric;
        private bool bAcceptMinus;
        private bool bSuppress_0 = false;
        private bool bAcceptSpaces;
        private bool bNumericAcceptStringEmpty;
        private bool bShowGroupSep = true;
        /// <summary>
        /// Scratch values shared by the KeyPress handler and FormateXTextBox; each is set before
        /// use within a single call and carries no meaning between calls.
        /// </summary>
        private int iSelStart, iLength, iCount;
        private List<char> chListSonderzeichen;
        /// <summary>
        /// Both separators are read from the thread culture once, when the control is created, so a
        /// later culture change is not seen by the checks or by the separator entry in the numeric
        /// key list.
        /// </summary>
        private string sRegex, sDecSep = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator;
        private string sGroupSep = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberGroupSeparator;
        private bool bFormateNumericOnLeave;

        #endregion
        #region Public Eigenschaften

        /// <summary>
        /// Reading returns the underlying enum value, so an alias such as Overwrite reads back as
        /// equal to Numeric.
        /// </summary>
        public XTextBox.enumInsertMode InsertMode
        {
            get { return _InsertMode; }
            set
            {
                _InsertMode = value;
                // Only Alphanumeric and Numeric change the alignment; Alphabets and NoValidation
                // leave TextAlign as it was.
                if (value == enumInsertMode.Alphanumeric)
                    this.TextAlign = System.Windows.Forms.HorizontalAlignment.Left;
                if (value == enumInsertMode.Numeric)
                    this.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            }
        }

        /// <summary>
        /// The field stays 0 until this is assigned, and with 0 the numeric key checks reject every
        /// digit (e.g. empty text gives a length of 0, which already reaches the limit), so numeric
        /// callers must set it.
        /// </summary>
        public Int32 DigitsPredecimal
        {
            get { return iPredecimalDigits; }
            set
            {
                // Values below 1 are raised to 1, so at least one integer digit is always allowed
                // once the property is set.
                if (value < 1)
                    value = 1;

                iPredecimalDigits = value;
            }
        }

        public Int32 DigitsDecimal
        {
            get { return iDecimalDigits; }
            set
            {
                // Negative counts are clamped to 0, which switches the numeric checks into
                // integer-only handling.
                if (value < 0)
                    value = 0;

                iDecimalDigits = value;
            }
        }

        public Boolean AcceptMinus
        {
            get { return bAcceptMinus; }
            set { bAcceptMinus = value; }
        }

        public Boolean AcceptSpaces
        {
            get { return bAcceptSpaces; }
            set { bAcceptSpaces = value; }
        }

        public Boolean NumericAcceptStringEmpty
        {
            get { return bNumericAcceptStringEmpty; }
            set { bNumericAcceptStringEmpty = value; }
        }

        public Boolean Suppress_0_Values
        {
            get { return bSuppress_0; }
            set { bSuppress_0 = value; }
        }

        public Boolean ShowGroupSeparator
        {
            get { return bShowGroupSep; }
            set { bShowGroupSep = value; }
        }

        /// <summary>
        /// Each character is appended unescaped inside the regex bracket class of the letter modes,
        /// so characters that have a meaning there become part of the pattern syntax.
        /// </summary>
        public List<char> ErlaubteSonderzeichen
        {
            get { return chListSonderzeichen; }
            set { chListSonderzeichen = value; }
        }

        /// <summary>
        /// The constructor sets this to true, so numeric boxes reformat on Leave unless a caller
        /// turns it off.
        /// </summary>
        public Boolean FormateNumericOnLeave
        {
            get { return bFormateNumericOnLeave; }
            set { bFormateNumericOnLeave = value; }
        }
        #endregion

        public XTextBox()
        {
            sListAlphaNumeric = new List<string>();
            sListAlphaNumeric.Add("");
            sListAlphaNumeric.Add("0");
            sListAlphaNumeric.Add("1");
            sListAlphaNumeric.Add("2");
            sListAlphaNumeric.Add("3");
            sListAlphaNumeric.Add("4");
            sListAlphaNumeric.Add("5");
            sListAlphaNumeric.Add("6");
            sListAlphaNumeric.Add("7");
            sListAlphaNumeric.Add("8");
            sListAlphaNumeric.Add("9");
            sListAlphaNumeric.Add("\u0008");

            // The separator entry comes from sDecSep, which is already initialised here because
            // field initialisers run before the constructor body.
            sListNumeric = new List<string>();
            sListNumeric.Add("0");
            sListNumeric.Add("1");
            sListNumeric.Add("2");
            sListNumeric.Add("3");
            sListNumeric.Add("4");
            sListNumeric.Add("5");
            sListNumeric.Add("6");
            sListNumeric.Add("7");
            sListNumeric.Add("8");
            sListNumeric.Add("9");
            sListNumeric.Add("+");
            sListNumeric.Add("-");
            sListNumeric.Add("\u0008");
            sListNumeric.Add(sDecSep);

            chListSonderzeichen = new List<char>();
            bFormateNumericOnLeave = true;

            // The handlers are wired to the control's own events, so filtering and formatting
            // apply to every instance without any setup by the caller.
            this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(clsXtextBox_KeyPress);
            this.Leave += new EventHandler(clsXtextBox_Leave);
        }

        /// <summary>
        /// Returning true for Ctrl+V marks the key as processed, so the paste shortcut never
        /// reaches the TextBox and cannot insert text that bypasses the KeyPress filtering.
        /// </summary>
        protected override bool ProcessCmdKey(ref System.Windows.Forms.Message msg, System.Windows.Forms.Keys keyData)
        {
            if (keyData == (System.Windows.Forms.Keys.V | System.Windows.Forms.Keys.Control))
                return true;
            return base.ProcessCmdKey(ref msg, keyData);
        }

        private void clsXtextBox_Leave(object sender, EventArgs e)
        {
            // Formatting runs only in Numeric mode or its aliases; the letter modes leave the text
            // untouched on Leave.
            if (_InsertMode == enumInsertMode.Numeric && bFormateNumericOnLeave)
                FormateXTextBox();
        }

        /// <summary>
        /// Setting e.Handled discards the typed character, and leaving it false lets the TextBox
        /// insert it at the caret. Several numeric branches instead rewrite Text themselves and
        /// then discard the key.
        /// </summary>
        private void clsXtextBox_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            //Alphabets
            if (_InsertMode == enumInsertMode.Alphabets)
            {

                // The pattern is rebuilt on every keystroke, so changes to ErlaubteSonderzeichen
                // take effect immediately.
                sRegex = @"^[a-zA-Z";
                foreach (char _char in chListSonderzeichen)
                {
                    sRegex += _char;
                }
                sRegex += @"]";

                if (!Regex.IsMatch(e.KeyChar.ToString(), sRegex))
                {
                    // A character the pattern rejects is still let through when it is a backspace,
                    // or a space while AcceptSpaces is true; everything else is discarded.
                    if ((e.KeyChar != ' '
                                       && e.KeyChar != '\u0008')
                                       || (e.KeyChar == ' '
                                       && bAcceptSpaces == false))
                        e.Handled = true;
                }
            }
            //Alphanumeric
            else if (_InsertMode == enumInsertMode.Alphanumeric)
            {

                // Compared with the Alphabets pattern, this class also accepts digits and the
                // range ä-ü / Ä-Ü.
                sRegex = @"^[a-zA-Zä-üÄ-Ü0-9";

                foreach (char _char in chListSonderzeichen)
                {
                    sRegex += _char;
                }
                sRegex += @"]";
                if (!Regex.IsMatch(e.KeyChar.ToString(), sRegex))
                {
                    if ((e.KeyChar != ' '
                                        && e.KeyChar != '\u0008')
                                        || (e.KeyChar == ' '
                                        && bAcceptSpaces == false))
                        e.Handled = true;
                }
            }
            //Numeric
            else if (_InsertMode == enumInsertMode.Numeric)
            {
                if (!sListNumeric.Contains(e.KeyChar.ToString()))
                {
                    e.Handled = true;
                }
                else
                {
                    #region Entfernen des neu eingefügten Minus-Zeichens, falls bereits eins vorhanden ist
                    // Plus is treated as a request for a positive sign: any minus is removed from
                    // the text and the caret moves one step left, kept at 0 or more.
                    if (e.KeyChar == '+')
                    {
                        #region bAcceptMinus == true

                        if (bAcceptMinus == true)
                        {
                            if (this.Text.Contains("-"))
                            {
                                iSelStart = this.SelectionStart;
                                this.Text = this.Text.Replace("-", "");
                                iSelStart -= 1;
                                if (iSelStart < 0)
                                    iSelStart = 0;
                                this.SelectionStart = iSelStart;
                                e.Handled = true;
                            }
                        }
                        #endregion

                        #region bAcceptMinus == false
                        // The plus character itself is never inserted, whatever AcceptMinus holds.
                        e.Handled = true;
                        #endregion
                    }
                    #endregion
                    #region Vornehmen des Vorzeichens, falls noch kein Minus-Zeichen vorhanden ist
                    else if (e.KeyChar == '-')
                    {
                        #region bAcceptMinus == true

                        // With AcceptMinus false, the key is simply discarded by the statement
                        // after this block.
                        if (bAcceptMinus == true)
                        {
                            // This also covers empty text, because a selection length of 0 equals
                            // a text length of 0; the result is a lone "-" with the caret after
                            // it.
                            if (this.SelectionLength == this.Text.Length)
                            {
                                this.Text = "-";
                                this.SelectionStart = 1;
                                e.Handled = true;
                            }
                            else if (this.Text.Contains("-"))
                            {
                                iSelStart = this.SelectionStart;
                                this.Text = this.Text.Replace("-", "");
                                iSelStart -= 1;
                                if (iSelStart < 0)
                                    iSelStart = 0;
                                this.SelectionStart = iSelStart;
                            }
                            else
                            {
                                // The sign always goes to the front, whatever the caret position.
                                // E.g. "12" with the caret at 2 becomes "-12" with the caret at 3.
                                iSelStart = this.SelectionStart;
                                this.Text = "-" + this.Text;
                                this.SelectionStart = iSelStart + 1;
                            }
                        }
                        #endregion

                        // The typed minus is always discarded, because any sign change was already
                        // written into Text above.
                        e.Handled = true;
                    }
                    #endregion
                    #region Backspace wurde gedrückt
                    else if (e.KeyChar == '\u0008')
                    {
                        // Backspace skips all length checks, so the default deletion always
                        // happens.
                        return;
                    }
                    #endregion
                    #region Dezimaltrennzeichen wurde betätigt
                    else if (e.KeyChar == Convert.ToChar(sDecSep))
                    {
                        #region Mindestanzahl der Nachkommastellen ist 0
                        if (iDecimalDigits == 0)
                        {
                            e.Handled = true;
                        }
                        #endregion
                        #region Mindestanzahl der Nachkommastellen ist größer 0
                        else
                        {
                            #region Texteingabefeld ist leer
                            // The "0" prefix lets a small fraction start with the separator key.
                            // E.g. on empty text with "," as separator the text becomes "0," with
                            // the caret after it.
                            if (this.Text == String.Empty)
                            {
                                //Um eine Eingabe von kleinen Dezimalzahlen zu ermöglichen, wird eine "0" mit Defaultmäßig gesetzt
                                this.Text = "0" + sDecSep;
                                this.SelectionStart = 2;
                                e.Handled = true;
                            }
                            #endregion
                            #region Texteingabefeld ist nicht leer und hat bereits ein Dezimaltrennzeichen
                            else if (this.Text.Contains(sDecSep))
                            {
                                #region Nichts ist selektiert
                                // Only one separator may exist, so a second one is discarded
                                // unless it replaces a selection.
                                if (this.SelectionLength == 0)
                                {
                                    e.Handled = true;
                                }
                                #endregion
                                #region Der selectierte Teil des Strings hat bereits ein Dezimaltrennzeichen
                                else if (this.Text.Substring(this.SelectionStart, this.SelectionLength).Contains(sDecSep))
                                {
                                    // When the selection starts the text, a "0" is put in front so
                                    // the number never begins with the separator.
                                    if (this.SelectionStart == 0)
                                        this.Text = this.Text.Replace(this.Text.Substring(this.SelectionStart, this.SelectionLength), "0" + sDecSep);
                                    else
                                        this.Text = this.Text.Replace(this.Text.Substring(this.SelectionStart, this.SelectionLength), sDecSep);
                                    // Postioniere den Curser hinter das letzte Dezimaltrennzeichen
                                    this.SelectionStart = this.Text.LastIndexOf(sDecSep) + 1;
                                    this.SelectionLength = 0;
                                    e.Handled = true;
                                }
                                #endregion
                                #region Andernfalls wird das Zeichen verworfen
                                else
                                {
                                    e.Handled = true;
                                }
                                #endregion
                            }
                            #endregion
                        }
                        #endregion
                    }
                    #endregion
                    #region Ausnahmefall: 0 wird betätigt obwohl die Zahl schon eine 0 enthält
                    else if (e.KeyChar == '0'
                        && this.Text == "0")
                    {
                        e.Handled = true;
                    }
                    #endregion
                    #region Falls keine Dezimalstelle erlaubt ist
                    else if (iDecimalDigits == 0)
                    {
                        // Group separators are stripped before counting, so "1.234" (group
                        // separator ".") counts as 4 digits; a minus sign is then subtracted.
                        iLength = this.Text.Replace(sGroupSep, "").Length;

                        if (this.Text.Contains("-"))
                            iLength -= 1;

                        // At the limit a new digit only replaces the current selection. E.g. limit
                        // 3, "123" with "2" selected and "5" typed gives "153" with the caret at
                        // 2; without a selection the key is dropped.
                        if (iLength == iPredecimalDigits)
                        {
                            if (this.SelectionLength > 0)
                            {
                                // Überschreiben der aktuellen Cursorposition
                                iSelStart = this.SelectionStart;
                                this.Text = this.Text.Remove(iSelStart, this.SelectionLength).Insert(iSelStart, e.KeyChar.ToString());
                                this.SelectionStart = iSelStart + 1;
                            }

                            e.Handled = true;
                        }
                    }
                    #endregion
                    #region Fall, dass bereits ein Dezimaltrennzeichen vorhanden ist
                    else if (this.Text.Contains(sDecSep))
                    {
                        #region Falls Cursor VOR dem Dezimaltrennzeichen steht
                        // A caret on the separator itself still counts as before it, because
                        // typing there inserts into the integer part.
                        if (this.SelectionStart <= this.Text.LastIndexOf(sDecSep))
                        {
                            // Only the part before the last separator is counted, so the decimals
                            // do not use up the integer-digit limit.
                            iLength = this.Text.Substring(0, this.Text.LastIndexOf(sDecSep)).Replace(sGroupSep, "").Length;

                            if (this.Text.Contains("-"))
                                iLength -= 1;

                            //Falls TextBox bereits markiert ist und mit der neu zu schreibende Zahl überschrieben werden soll
                            if (this.SelectionLength > 0)
                            {
                                // Überschreiben der aktuellen Cursorposition
                                iSelStart = this.SelectionStart;
                                // Only the selected range is replaced by the typed character. The
                                // cursor is then placed one character past the old selection start.
                                this.Text = this.Text.Remove(iSelStart, this.SelectionLength).Insert(iSelStart, e.KeyChar.ToString());
                                this.SelectionStart = iSelStart + 1;
                                e.Handled = true;
                            }
                            else if (iLength >= iPredecimalDigits)
                            {
                                e.Handled = true;
                            }
                        }
                        #endregion
                        #region Falls Cursor HINTER Dezimaltrennzeichen steht
                        else if (this.SelectionStart > this.Text.LastIndexOf(sDecSep)
                            && this.Text.Substring(this.Text.LastIndexOf(sDecSep) + 1).Length == iDecimalDigits)
                        {
                            if (this.SelectionLength > 0)
                            {
                                // Überschreiben der aktuellen Cursorposition
                                iSelStart = this.SelectionStart;
                                this.Text = this.Text.Remove(iSelStart, this.SelectionLength).Insert(iSelStart, e.KeyChar.ToString());
                                this.SelectionStart = iSelStart + 1;
                            }

                            e.Handled = true;
                        }
                        #endregion
                    }
                    #endregion
                    #region Fall, dass noch kein Dezimaltrennzeichen vorhanden ist
                    else
                    {
                        // Without a separator the whole text (minus group separators and sign) is
                        // the integer part.
                        iLength = this.Text.Replace(sGroupSep, "").Length;

                        if (this.Text.Contains("-"))
                            iLength -= 1;


                        // With a selection the typed digit replaces it even at the limit. Below
                        // the limit the key falls through to the default insertion.
                        if (iLength >= iPredecimalDigits)
                        {
                            if (this.SelectionLength > 0)
                            {
                                // Überschreiben der aktuellen Cursorposition
                                iSelStart = this.SelectionStart;
                                this.Text = this.Text.Remove(iSelStart, this.SelectionLength).Insert(iSelStart, e.KeyChar.ToString());
                                this.SelectionStart = iSelStart + 1;
                                e.Handled = true;
                            }
                            else if (iLength >= iPredecimalDigits)
                            {
                                e.Handled = true;
                            }
                        }
                    }
                    #endregion
                }
            }
        }

        /// <summary>
        /// Normalises the numeric text: empty or sign-only input is turned into "0", too many
        /// integer digits are cut from the left, extra decimals are cut off, and the result is
        /// rewritten with the culture's separators. It can be called directly as well as from the
        /// Leave handler.
        /// </summary>
        public void FormateXTextBox()
        {
            #region Formatieren des Textboxeinhalts in ein rundes Zahlenformat
            if (this._InsertMode == enumInsertMode.Numeric)
            {
                // Empty text is left as it is when NumericAcceptStringEmpty is set.
                if (!(this._InsertMode == enumInsertMode.Numeric
                    && bNumericAcceptStringEmpty == true
                    && this.Text == System.String.Empty))
                {
                    if (this.Text == String.Empty)
                    {
                        // With Suppress_0_Values, empty text stays empty instead of becoming "0".
                        if (bSuppress_0 == true)
                        {
                            return;
                        }

                        this.Text = "0";
                    }

                    if (this.Text == "-" || this.Text == "-" + sDecSep)
                    {
                        this.Text = "0";
                    }

                    //Entfernen des Trennzeichens
                    this.Text = this.Text.Replace(sGroupSep, "");

                    // With DigitsDecimal 0 neither trimming step runs; the format string then has
                    // no decimals, so String.Format rounds any fraction away.
                    if (iDecimalDigits > 0)
                    {
                        if (this.Text.Contains(sDecSep))
                        {
                            iLength = this.Text.Substring(0, this.Text.IndexOf(sDecSep)).Length;

                            if (this.Text.Contains("-"))
                                iLength -= 1;

                            if (iLength > iPredecimalDigits)
                            {
                                iCount = 0;
                                iSelStart = this.SelectionStart;
                                // Digits are removed from the left, skipping the minus sign, until
                                // the integer part fits. E.g. limit 3 and "-12345,6" becomes
                                // "-345,6", and the caret moves left by 2, kept at 0 or more.
                                for (int i = 0; iCount < (iLength - iPredecimalDigits); i++)
                                {
                                    //ignoriere das Minuszeichen
                                    if (this.Text.Substring(i, 1) == "-")
                                    {
                                        //tue nix
                                    }
                                    else
                                    {
                                        this.Text = this.Text.Remove(i, 1);
                                        // After a removal the same index holds the next character,
                                        // so i is stepped back before the loop increments it.
                                        i -= 1;
                                        iCount += 1;
                                        iSelStart -= 1;
                                    }
                                }

                                //Für den Fall, dass Folgezahlen weniger als der Zahlenbereich vor dem Komma sind
                                //sonst würden die vorausgehendne Zahlen durch "0" ersetzt werden. Bsp. Eingabe 12345 wird 2345
                                if (this.Text.StartsWith(sGroupSep))
                                {
                                    this.Text = this.Text.Remove(0, 1);
                                }

                                //Löschen des angehängten ".", falls Zahl nicht mehr negativ ist
                                if (this.Text.StartsWith("-" + sGroupSep))
                                {
                                    this.Text = this.Text.Remove(1, 1);
                                }

                                if (iSelStart < 0)
                                    iSelStart = 0;
                                this.SelectionStart = iSelStart;
                            }

                            // Extra decimals are cut, not rounded. E.g. DigitsDecimal 2 and
                            // "1,2345" becomes "1,23".
                            if (this.Text.Substring(this.Text.IndexOf(sDecSep) + 1).Length > iDecimalDigits)
                            {
                                this.Text = this.Text.Remove(this.Text.IndexOf(sDecSep) + 1 + iDecimalDigits);
                            }
                        }
                        else
                        {
                            iLength = this.Text.Length;

                            if (this.Text.Contains("-"))
                                iLength -= 1;

                            if (iLength > iPredecimalDigits)
                            {
                                iCount = 0;
                                iSelStart = this.SelectionStart;
                                // Same left-side trimming as above, applied to a text without a
                                // separator.
                                for (int i = 0; iCount < (iLength - iPredecimalDigits); i++)
                                {
                                    //ignoriere das Minuszeichen
                                    if (this.Text.Substring(i, 1) == "-")
                                    {
                                        //tue nix
                                    }
                                    else
                                    {
                                        this.Text = this.Text.Remove(i, 1);
                                        i -= 1;
                                        iCount += 1;
                                        iSelStart -= 1;
                                    }
                                }

                                if (iSelStart < 0)
                                    iSelStart = 0;

                                this.SelectionStart = iSelStart;
                            }

                        }
                    }
                    // A leading separator gets a "0" in front, e.g. ",5" becomes "0,5", before
                    // parsing.
                    if (this.Text.StartsWith(sDecSep))
                        this.Text = "0" + this.Text;

                    double dValue;
                    // With Suppress_0_Values, any value that parses as zero (e.g. "0,00") is shown
                    // as empty text.
                    if (bSuppress_0 == true
                        && double.TryParse(this.Text, out dValue)
                        && dValue == 0)
                    {
                        this.Text = String.Empty;
                        return;
                    }
                    string sFormat = string.Empty;
                    if (bShowGroupSep == true)
                        sFormat = "{0:#,0";
                    else
                        sFormat = "{0:0";

                    if (iDecimalDigits > 0)
                    {
                        sFormat += ".";
                        for (int i = 0; i < iDecimalDigits; i++)
                        {
                            sFormat += "0";
                        }
                    }

                    sFormat += "}";
                    try
                    {
                        // decimal.Parse uses the current culture, matching the separators captured
                        // at construction only while the thread culture is unchanged.
                        this.Text = String.Format(sFormat, decimal.Parse(this.Text));
                    }
                    catch (Exception)
                    {
                        // On a parse failure the text is cleared and the method runs again. That
                        // second run either keeps the empty text (NumericAcceptStringEmpty or
                        // Suppress_0_Values) or formats "0", so the recursion ends after one
                        // level.
                        this.Text = String.Empty;
                        FormateXTextBox();
                    }
                }
            }
            #endregion
        }
    }
}

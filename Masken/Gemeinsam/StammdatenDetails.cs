/*
 * Builds an edit dialog from the column list of the owning StammdatenMaske. The constructor asks
 * the mask for each column's type and decimal places, creates a label and a matching input
 * control, fills it from the given row or from the mask's Vorgaben, and records it in Felder. On
 * Speichern every field is read back into its column type, and a new row is checked for a filled
 * key. The values then go to StammdatenMaske.Speichern, and only when that returns true are they
 * published in Gespeichert and the dialog closed. The caller reads Gespeichert after ShowDialog to
 * decide whether to reload.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;

namespace Masken.Gemeinsam
{
    /// <summary>
    /// Detaildialog einer Stammdatenmaske: ein Eingabefeld je Spalte (Kontrollkästchen für Schalter,
    /// Zahlenfeld für Zahlen, Datumsfeld für Daten, sonst Text). Der Schlüssel einer vorhandenen Zeile,
    /// die Vorgaben der Maske und Nur-Lesen-Spalten sind gesperrt. Speichern schreibt über die Maske.
    /// </summary>
    public partial class StammdatenDetails : Form
    {
        /// <summary>
        /// The owning mask supplies the columns, types, key test, Vorgaben and messages, and it
        /// performs the actual write; the dialog itself runs no statements.
        /// </summary>
        private readonly StammdatenMaske _form;
        /// <summary>
        /// True when constructed with werte null; it chooses INSERT over UPDATE in Speichern and
        /// decides which fields are locked.
        /// </summary>
        private readonly bool bNeuanlage;
        /// <summary>
        /// One control per column; the save loop walks this map and collects the values under each
        /// column's Name.
        /// </summary>
        private readonly Dictionary<StammdatenSpalte, Control> Felder = new Dictionary<StammdatenSpalte, Control>();

        /// <summary>Die gespeicherten Werte; null, solange nicht gespeichert wurde.</summary>
        internal Dictionary<string, object> Gespeichert;

        /// <summary>werte: die Zeile, die geändert wird; null für eine neue Zeile.</summary>
        public StammdatenDetails(StammdatenMaske form, Dictionary<string, object> werte)
        {
            _form = form;
            bNeuanlage = werte == null;

            InitializeComponent();

            Text = _form.Text + (bNeuanlage ? " - Neu" : " - Ändern");
            // Rows start at 10 and advance 28 pixels each, so the third field sits at y = 66; the
            // panel scrolls once the fields exceed its height.
            int y = 10;
            foreach (StammdatenSpalte sp in _form.Spalten)
            {
                // Spaltentyp answers string while the mask has no data yet, which turns the field
                // into a plain TextBox.
                Type typ = _form.Spaltentyp(sp);
                Label lbl = new Label();
                lbl.AutoSize = true;
                lbl.Location = new Point(10, y + 3);
                lbl.Text = sp.Ueberschrift;
                pnlFelder.Controls.Add(lbl);

                Control feld = Feld(sp, typ, _form.Nachkommastellen(sp, typ));
                feld.Location = new Point(200, y);
                feld.Width = 250;
                pnlFelder.Controls.Add(feld);
                Felder[sp] = feld;

                object wert = null;
                // An existing row must contain every column name, because the dictionary indexer
                // throws for a missing key.
                if (werte != null) wert = werte[sp.Name];
                else if (_form.Vorgaben.ContainsKey(sp.Name)) wert = _form.Vorgaben[sp.Name];
                WertSetzen(feld, wert);
                // Der Schlüssel einer neuen Zeile bleibt leer, bis er eingegeben ist, auch als Zahl.
                if (bNeuanlage && wert == null && _form.IstSchluessel(sp.Name) && feld is XTextBox.XTextBox)
                {
                    ((XTextBox.XTextBox)feld).NumericAcceptStringEmpty = true;
                    // WertSetzen has written "0" into a numeric field for a null value; clearing
                    // it and allowing empty text makes the user type the key instead of saving 0
                    // unnoticed.
                    feld.Text = string.Empty;
                }

                // Locked are read-only columns, columns fixed by Vorgaben and, when changing, the
                // key columns, since Speichern leaves keys out of the UPDATE and uses them only in
                // the WHERE.
                feld.Enabled = !(sp.NurLesen || _form.Vorgaben.ContainsKey(sp.Name) || (!bNeuanlage && _form.IstSchluessel(sp.Name)));
                y += 28;
            }
        }

        /// <summary>
        /// Integral and floating CLR types count as numbers; bool, DateTime and string do not.
        /// </summary>
        private static bool IstZahl(Type typ)
        {
            return typ == typeof(int) || typ == typeof(long) || typ == typeof(short) || typ == typeof(byte)
                || typ == typeof(decimal) || typ == typeof(double) || typ == typeof(float);
        }

        /// <summary>
        /// Order matters: a Schalter column becomes a check box even when its database type is
        /// numeric, because that test runs before the number test.
        /// </summary>
        private static Control Feld(StammdatenSpalte sp, Type typ, int iNachkommastellen)
        {
            if (sp.Schalter || typ == typeof(bool)) return new UltraCheckEditor();
            if (typ == typeof(DateTime)) return new UltraDateTimeEditor();
            if (IstZahl(typ))
            {
                XTextBox.XTextBox xtb = new XTextBox.XTextBox();
                xtb.InsertMode = XTextBox.XTextBox.enumInsertMode.Numeric;
                // Up to 12 digits before the separator; the decimals come from the database scale,
                // e.g. DECIMAL(10,2) gives 2.
                xtb.DigitsPredecimal = 12;
                xtb.DigitsDecimal = iNachkommastellen;
                xtb.AcceptMinus = true;
                xtb.ShowGroupSeparator = false;
                return xtb;
            }
            return new TextBox();
        }

        /// <summary>
        /// Null or DBNull becomes unchecked, an empty text, or "0" in a numeric field; a date
        /// editor keeps its current value unless wert is a DateTime; any other value is shown
        /// trimmed in the current culture.
        /// </summary>
        private static void WertSetzen(Control feld, object wert)
        {
            if (feld is UltraCheckEditor) ((UltraCheckEditor)feld).Checked = wert != null && !(wert is DBNull) && Convert.ToBoolean(wert);
            else if (feld is UltraDateTimeEditor) { if (wert is DateTime) ((UltraDateTimeEditor)feld).DateTime = (DateTime)wert; }
            else if (wert == null || wert is DBNull) feld.Text = feld is XTextBox.XTextBox ? "0" : string.Empty;
            else feld.Text = Convert.ToString(wert, CultureInfo.CurrentCulture).Trim();
        }

        /// <summary>Der Wert eines Feldes im Typ der Spalte (Schalter als bool).</summary>
        private static object WertLesen(Control feld, Type typ)
        {
            // Check box values come back as bool; Speichern turns them into 1 or 0 for Schalter
            // columns.
            if (feld is UltraCheckEditor) return ((UltraCheckEditor)feld).Checked;
            if (feld is UltraDateTimeEditor) return ((UltraDateTimeEditor)feld).DateTime;
            string sText = feld.Text.Trim();
            if (!IstZahl(typ)) return sText;
            // An empty field or a lone minus sign counts as zero.
            if (sText == string.Empty || sText == "-") sText = "0";
            // Parsed as decimal first, then converted to the column type: under a German culture
            // "12,50" gives 12.50m, while a value too large for the column type throws and the
            // caller reports it as invalid.
            return Convert.ChangeType(decimal.Parse(sText, NumberStyles.Number, CultureInfo.CurrentCulture), typ, CultureInfo.CurrentCulture);
        }

        private void uBtnSpeichern_Click(object sender, EventArgs e)
        {
            // Case-insensitive keys, like Vorgaben and ZeilenWerte, so name lookups in the mask
            // match regardless of spelling.
            Dictionary<string, object> werte = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            foreach (KeyValuePair<StammdatenSpalte, Control> f in Felder)
            {
                object wert;
                try
                {
                    // The first field that fails to convert aborts the whole save and receives the
                    // focus.
                    wert = WertLesen(f.Value, _form.Spaltentyp(f.Key));
                }
                catch (Exception)
                {
                    _form.Meldung("Ungültiger Wert: " + f.Key.Ueberschrift);
                    f.Value.Focus();
                    return;
                }
                // Eine neue Zeile braucht ihren Schlüssel (Text oder Zahl).
                if (bNeuanlage && _form.IstSchluessel(f.Key.Name) && f.Value is TextBox && f.Value.Text.Trim() == string.Empty)
                {
                    _form.Meldung("Bitte " + f.Key.Ueberschrift + " eingeben");
                    f.Value.Focus();
                    return;
                }
                werte[f.Key.Name] = wert;
            }

            // Bei einem Fehler (z. B. Schlüssel schon vorhanden) bleibt der Dialog offen.
            if (_form.Speichern(werte, bNeuanlage))
            {
                // Set only after a successful write, so the mask reloads and reactivates the row
                // only when something was stored.
                Gespeichert = werte;
                Close();
            }
        }

        private void uBtnAbbrechen_Click(object sender, EventArgs e)
        {
            // Closing without setting Gespeichert tells the caller that nothing changed.
            Close();
        }
    }
}

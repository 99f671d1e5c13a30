// Stand-in für Infragistics (Infragistics.Win.UltraWinGrid): Spaltenfilter des UltraGrid. Jede Änderung filtert die
// Zeilen von Band 0 neu; eine Zeile bleibt, wenn sie alle Spaltenfilter erfüllt.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public class FilterCondition
    {
        internal FilterCondition(FilterComparisionOperator comparisionOperator, object compareValue)
        {
            ComparisionOperator = comparisionOperator;
            CompareValue = compareValue;
        }

        public FilterComparisionOperator ComparisionOperator { get; }

        public object CompareValue { get; }

        /// <summary>Erfüllt der Zellwert die Bedingung? Texte ohne Beachtung der Groß-/Kleinschreibung,
        /// Zahlen und Datumswerte nach ihrem Wert.</summary>
        internal bool Erfuellt(object wert)
        {
            string text = wert == null || wert == DBNull.Value ? string.Empty : Convert.ToString(wert, CultureInfo.CurrentCulture);
            string vergleich = CompareValue == null || CompareValue == DBNull.Value ? string.Empty : Convert.ToString(CompareValue, CultureInfo.CurrentCulture);
            // In this stub, text operators always ignore case. Infragistics can be configured to
            // compare text case-sensitively through its filter comparison type setting.
            StringComparison sc = StringComparison.CurrentCultureIgnoreCase;
            switch (ComparisionOperator)
            {
                case FilterComparisionOperator.StartsWith: return text.StartsWith(vergleich, sc);
                case FilterComparisionOperator.DoesNotStartWith: return !text.StartsWith(vergleich, sc);
                case FilterComparisionOperator.EndsWith: return text.EndsWith(vergleich, sc);
                case FilterComparisionOperator.DoesNotEndWith: return !text.EndsWith(vergleich, sc);
                case FilterComparisionOperator.Contains: return text.IndexOf(vergleich, sc) >= 0;
                case FilterComparisionOperator.DoesNotContain: return text.IndexOf(vergleich, sc) < 0;
            }
            int c = Vergleichen(wert, text, vergleich);
            switch (ComparisionOperator)
            {
                case FilterComparisionOperator.Equals: return c == 0;
                case FilterComparisionOperator.NotEquals: return c != 0;
                case FilterComparisionOperator.LessThan: return c < 0;
                case FilterComparisionOperator.LessThanOrEqualTo: return c <= 0;
                case FilterComparisionOperator.GreaterThan: return c > 0;
                default: return c >= 0;
            }
        }

        private static int Vergleichen(object wert, string text, string vergleich)
        {
            if (wert is DateTime)
            {
                DateTime d;
                if (DateTime.TryParse(vergleich, CultureInfo.CurrentCulture, DateTimeStyles.None, out d)) return ((DateTime)wert).CompareTo(d);
            }
            else if (wert is IConvertible && !(wert is string) && !(wert is bool) && wert != DBNull.Value)
            {
                decimal z;
                if (decimal.TryParse(vergleich, NumberStyles.Any, CultureInfo.CurrentCulture, out z)
                    || decimal.TryParse(vergleich, NumberStyles.Any, CultureInfo.InvariantCulture, out z))
                {
                    try { return Convert.ToDecimal(wert).CompareTo(z); }
                    catch (Exception) { }
                }
            }
            return string.Compare(text.TrimEnd(), vergleich.TrimEnd(), StringComparison.CurrentCultureIgnoreCase);
        }

        /// <summary>Schlüssel der Spalte, zu der die Bedingung gehört.</summary>
        internal string Spalte { get; set; }

        /// <summary>Die Bedingung als Text: [Spalte] Vergleichsart 'Wert'.</summary>
        public override string ToString()
        {
            return "[" + Spalte + "] " + ComparisionOperator + " '" + Convert.ToString(CompareValue, CultureInfo.CurrentCulture) + "'";
        }
    }

    public class FilterConditionsCollection : IEnumerable
    {
        private readonly ColumnFilter _filter;
        private readonly List<FilterCondition> _liste = new List<FilterCondition>();

        internal FilterConditionsCollection(ColumnFilter filter) { _filter = filter; }

        public int Count { get { return _liste.Count; } }

        internal FilterCondition this[int index] { get { return _liste[index]; } }

        public FilterCondition Add(FilterComparisionOperator comparisionOperator, object compareValue)
        {
            FilterCondition bedingung = new FilterCondition(comparisionOperator, compareValue);
            bedingung.Spalte = _filter.Column.Key;
            _liste.Add(bedingung);
            _filter.Geaendert();
            return bedingung;
        }

        internal void Leeren()
        {
            if (_liste.Count == 0) return;
            _liste.Clear();
            _filter.Geaendert();
        }

        public IEnumerator GetEnumerator() { return _liste.GetEnumerator(); }
    }

    public class ColumnFilter
    {
        private readonly UltraGridBand _band;
        private FilterLogicalOperator _logicalOperator;

        internal ColumnFilter(UltraGridBand band, UltraGridColumn column)
        {
            _band = band;
            Column = column;
            FilterConditions = new FilterConditionsCollection(this);
        }

        internal UltraGridColumn Column { get; }

        public FilterConditionsCollection FilterConditions { get; }

        /// <summary>Verknüpfung der Bedingungen: alle (And) oder eine (Or).</summary>
        public FilterLogicalOperator LogicalOperator
        {
            get { return _logicalOperator; }
            set { _logicalOperator = value; Geaendert(); }
        }

        internal void Geaendert() { _band.Grid.FilterAnwenden(); }

        internal bool Erfuellt(object wert)
        {
            if (FilterConditions.Count == 0) return true;
            bool und = _logicalOperator == FilterLogicalOperator.And;
            foreach (FilterCondition b in FilterConditions)
            {
                bool ok = b.Erfuellt(wert);
                if (und && !ok) return false;
                if (!und && ok) return true;
            }
            return und;
        }
    }

    public class ColumnFiltersCollection : IEnumerable
    {
        private readonly UltraGridBand _band;
        private readonly List<ColumnFilter> _liste = new List<ColumnFilter>();

        internal ColumnFiltersCollection(UltraGridBand band)
        {
            _band = band;
            foreach (UltraGridColumn col in band.Columns) _liste.Add(new ColumnFilter(band, col));
        }

        /// <summary>Der Filter der Spalte mit dem Index.</summary>
        public ColumnFilter this[int index] { get { return _liste[index]; } }

        /// <summary>Entfernt alle Bedingungen aller Spalten.</summary>
        public void ClearAllFilters()
        {
            _band.Grid.FilterAussetzen(() => { foreach (ColumnFilter f in _liste) f.FilterConditions.Leeren(); });
        }

        internal bool Erfuellt(UltraGridRow row)
        {
            foreach (ColumnFilter f in _liste)
                if (f.FilterConditions.Count > 0 && !f.Erfuellt(row.Cells[f.Column.Index].Value)) return false;
            return true;
        }

        public IEnumerator GetEnumerator() { return _liste.GetEnumerator(); }
    }

    /// <summary>Dialog für eigene Filterbedingungen einer Spalte: Verknüpfung und bis zu zwei Bedingungen.</summary>
    public class CustomRowFiltersDialog : Form
    {
        private readonly ComboBox _verknuepfung = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 80 };
        private readonly ComboBox[] _operatoren = new ComboBox[2];
        private readonly TextBox[] _werte = new TextBox[2];

        internal CustomRowFiltersDialog(UltraGridColumn spalte, FilterComparisionOperator[] vorgaben)
        {
            Infragistics.Shared.ResourceCustomizer texte = Resources.Customizer;
            Text = texte.Text("FilterDialogTitle", "Filter") + ": " + spalte.Key;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;
            ClientSize = new Size(420, 160);
            _verknuepfung.Items.AddRange(new object[] { texte.Text("FilterDialogAllComboItem", "And"), texte.Text("FilterDialogAnyComboItem", "Or") });
            _verknuepfung.SelectedIndex = 0;
            _verknuepfung.Location = new Point(12, 12);
            Controls.Add(_verknuepfung);
            Controls.Add(new Label { Text = string.Format(texte.Text("FilterDialogApplyLabelText", "{0}"), string.Empty), Location = new Point(100, 15), AutoSize = true });
            for (int i = 0; i < 2; i++)
            {
                _operatoren[i] = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Location = new Point(12, 48 + i * 32), Width = 180 };
                _operatoren[i].Items.Add(string.Empty);
                foreach (FilterComparisionOperator op in Enum.GetValues(typeof(FilterComparisionOperator))) _operatoren[i].Items.Add(op);
                _operatoren[i].SelectedIndex = i < vorgaben.Length ? (int)vorgaben[i] + 1 : 0;
                _werte[i] = new TextBox { Location = new Point(200, 48 + i * 32), Width = 208 };
                Controls.Add(_operatoren[i]);
                Controls.Add(_werte[i]);
            }
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(246, 122) };
            Button abbruch = new Button { Text = "Abbrechen", DialogResult = DialogResult.Cancel, Location = new Point(330, 122) };
            Controls.Add(ok);
            Controls.Add(abbruch);
            AcceptButton = ok;
            CancelButton = abbruch;
        }

        internal FilterLogicalOperator Verknuepfung { get { return _verknuepfung.SelectedIndex == 1 ? FilterLogicalOperator.Or : FilterLogicalOperator.And; } }

        /// <summary>Die eingegebenen Bedingungen (Zeilen ohne Vergleichsart fallen weg).</summary>
        internal List<KeyValuePair<FilterComparisionOperator, string>> Bedingungen
        {
            get
            {
                List<KeyValuePair<FilterComparisionOperator, string>> liste = new List<KeyValuePair<FilterComparisionOperator, string>>();
                for (int i = 0; i < 2; i++)
                    if (_operatoren[i].SelectedIndex > 0)
                        liste.Add(new KeyValuePair<FilterComparisionOperator, string>((FilterComparisionOperator)_operatoren[i].SelectedItem, _werte[i].Text));
                return liste;
            }
        }
    }
}

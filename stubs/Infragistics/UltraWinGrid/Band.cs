// Stand-in für Infragistics (Infragistics.Win.UltraWinGrid): Bänder und Spalten des UltraGrid. Ein Band steht für
// eine Liste der Datenquelle (Band 0 die Hauptliste, weitere für die Beziehungen einer DataTable).
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public class BandsCollection : IEnumerable
    {
        private readonly List<UltraGridBand> _liste = new List<UltraGridBand>();

        public int Count { get { return _liste.Count; } }

        public UltraGridBand this[int index] { get { return _liste[index]; } }

        internal void Leeren() { _liste.Clear(); }

        internal void Hinzufuegen(UltraGridBand band) { _liste.Add(band); }

        internal UltraGridBand Suchen(string key) { return _liste.Find(b => b.Key == key); }

        public IEnumerator GetEnumerator() { return _liste.GetEnumerator(); }
    }

    public class UltraGridBand
    {
        private readonly UltraGrid _grid;

        internal UltraGridBand(UltraGrid grid, string key, PropertyDescriptorCollection eigenschaften, DataTable tabelle, int index)
        {
            _grid = grid;
            Key = key;
            Tabelle = tabelle;
            Index = index;
            Columns = new ColumnsCollection();
            foreach (PropertyDescriptor pd in eigenschaften)
            {
                // Infragistics also puts a chaptered column for each child list into Columns, but
                // this stub leaves such IList properties out entirely.
                if (typeof(IList).IsAssignableFrom(pd.PropertyType)) continue;  // Beziehungen sind eigene Bänder
                Columns.Hinzufuegen(new UltraGridColumn(this, pd, Columns.Count));
            }
            ColumnFilters = new ColumnFiltersCollection(this);
        }

        internal UltraGrid Grid { get { return _grid; } }

        internal string Key { get; }

        internal int Index { get; }

        /// <summary>Die DataTable des Bands (null, wenn die Quelle keine ist).</summary>
        internal DataTable Tabelle { get; }

        public ColumnsCollection Columns { get; }

        public ColumnFiltersCollection ColumnFilters { get; }

        /// <summary>Die sortierten Spalten (das DataGridView sortiert nach höchstens einer).</summary>
        public ColumnsCollection SortedColumns
        {
            get
            {
                ColumnsCollection sortiert = new ColumnsCollection();
                foreach (UltraGridColumn col in Columns)
                    if (col.SortIndicator != SortIndicator.None) sortiert.Hinzufuegen(col);
                return sortiert;
            }
        }

        /// <summary>Hebt die Sortierung auf; die Zeilen stehen wieder in der Reihenfolge der Datenquelle.</summary>
        public void ResetSortedColumns()
        {
            // Only band 0 has its sorting removed; on any other band the call does nothing,
            // whereas Infragistics clears the sorted columns of any band.
            if (Index == 0) _grid.SortierungAufheben();
        }
    }

    public class ColumnsCollection : IEnumerable
    {
        private readonly List<UltraGridColumn> _liste = new List<UltraGridColumn>();

        public int Count { get { return _liste.Count; } }

        public UltraGridColumn this[int index] { get { return _liste[index]; } }

        /// <summary>Spalte mit dem Schlüssel (ohne Beachtung der Groß-/Kleinschreibung); sonst eine Ausnahme.</summary>
        public UltraGridColumn this[string key]
        {
            get
            {
                UltraGridColumn col = Suchen(key);
                if (col == null) throw new ArgumentException("Spalte '" + key + "' gibt es nicht.", "key");
                return col;
            }
        }

        internal UltraGridColumn Suchen(string key)
        {
            return _liste.Find(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
        }

        internal void Hinzufuegen(UltraGridColumn col) { _liste.Add(col); }

        public IEnumerator GetEnumerator() { return _liste.GetEnumerator(); }
    }

    public class UltraGridColumn
    {
        private readonly UltraGridBand _band;
        private readonly AppearanceHalter _cellAppearance;
        private bool _hidden;
        private int _width, _minWidth, _maxWidth;
        private string _format;
        private Activation _cellActivation;
        private ColumnStyle _style;
        private SortIndicator _sortIndicator;

        internal UltraGridColumn(UltraGridBand band, PropertyDescriptor eigenschaft, int index)
        {
            _band = band;
            Eigenschaft = eigenschaft;
            Index = index;
            _cellAppearance = new AppearanceHalter(() => band.Grid.SpalteAnwenden(this));
        }

        internal PropertyDescriptor Eigenschaft { get; }

        internal UltraGridBand Band { get { return _band; } }

        public string Key { get { return Eigenschaft.Name; } }

        public int Index { get; }

        public Type DataType
        {
            get { return Nullable.GetUnderlyingType(Eigenschaft.PropertyType) ?? Eigenschaft.PropertyType; }
        }

        /// <summary>Die Spalte des DataGridView zu dieser Spalte (nur in Band 0).</summary>
        internal DataGridViewColumn GridSpalte
        {
            get { return _band.Index == 0 ? _band.Grid.GridSpalteZu(Key) : null; }
        }

        public bool Hidden
        {
            get { return _hidden; }
            set { _hidden = value; _band.Grid.SpalteAnwenden(this); }
        }

        public int Width
        {
            get
            {
                DataGridViewColumn dgc = GridSpalte;
                return dgc != null ? dgc.Width : _width;
            }
            set
            {
                _width = value;
                if (_maxWidth > 0 && _width > _maxWidth) _width = _maxWidth;
                if (_width < _minWidth) _width = _minWidth;
                _band.Grid.SpalteAnwenden(this);
            }
        }

        internal int GesetzteBreite { get { return _width; } }

        public int MinWidth
        {
            get { return _minWidth; }
            set { _minWidth = value; if (_width > 0 && _width < value) _width = value; _band.Grid.SpalteAnwenden(this); }
        }

        public int MaxWidth
        {
            get { return _maxWidth; }
            set { _maxWidth = value; if (value > 0 && _width > value) _width = value; _band.Grid.SpalteAnwenden(this); }
        }

        /// <summary>Formatzeichenfolge der Zellwerte (wie ToString(format)).</summary>
        public string Format
        {
            get { return _format; }
            set { _format = value; _band.Grid.SpalteAnwenden(this); }
        }

        public Appearance CellAppearance { get { return _cellAppearance.Wert; } set { _cellAppearance.Wert = value; } }

        internal bool CellAppearanceGesetzt { get { return _cellAppearance.IstGesetzt; } }

        public Activation CellActivation
        {
            get { return _cellActivation; }
            set { _cellActivation = value; _band.Grid.SpalteAnwenden(this); }
        }

        /// <summary>Button zeigt jede Zelle als Knopf; ein Klick löst ClickCellButton aus.</summary>
        public ColumnStyle Style
        {
            get { return _style; }
            set { _style = value; _band.Grid.Invalidate(); }
        }

        public ButtonDisplayStyle ButtonDisplayStyle { get; set; }

        public DefaultableBoolean AllowRowFiltering { get; set; }

        public FilterOperandStyle FilterOperandStyle { get; set; }

        public FilterOperatorDefaultValue FilterOperatorDefaultValue { get; set; }

        public FilterOperatorLocation FilterOperatorLocation { get; set; }

        /// <summary>Sortierrichtung; das Setzen sortiert die Zeilen danach.</summary>
        public SortIndicator SortIndicator
        {
            get { return _band.Index == 0 ? _band.Grid.SortierungVon(this) : _sortIndicator; }
            // On bands other than 0 the value is only stored and no rows get sorted, whereas
            // Infragistics also sorts child rows by the column.
            set
            {
                _sortIndicator = value;
                if (_band.Index == 0) _band.Grid.Sortieren(this, value);
            }
        }

        internal SortIndicator GesetzteSortierung { get { return _sortIndicator; } }

        /// <summary>Darf in dieser Spalte gefiltert werden.</summary>
        internal bool Filterbar
        {
            get
            {
                if (AllowRowFiltering != DefaultableBoolean.Default) return AllowRowFiltering == DefaultableBoolean.True;
                return _band.Grid.DisplayLayout.Override.AllowRowFiltering != DefaultableBoolean.False;
            }
        }

        /// <summary>Vergleichsart, die eine Eingabe in der Filterzeile bekommt.</summary>
        internal FilterComparisionOperator FilterVorgabe
        {
            get
            {
                FilterOperatorDefaultValue v = FilterOperatorDefaultValue != FilterOperatorDefaultValue.Default
                    ? FilterOperatorDefaultValue : _band.Grid.DisplayLayout.Override.FilterOperatorDefaultValue;
                switch (v)
                {
                    case FilterOperatorDefaultValue.Equals: return FilterComparisionOperator.Equals;
                    case FilterOperatorDefaultValue.Contains: return FilterComparisionOperator.Contains;
                    case FilterOperatorDefaultValue.GreaterThanOrEqualTo: return FilterComparisionOperator.GreaterThanOrEqualTo;
                    default: return FilterComparisionOperator.StartsWith;
                }
            }
        }

        public override string ToString() { return Key; }
    }
}

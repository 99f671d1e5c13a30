// Stand-in für Infragistics (Infragistics.Win.UltraWinGrid): Zeilen und Zellen des UltraGrid. Zeilen von Band 0 sind
// die Listenelemente der Datenquelle (in Anzeigereihenfolge), Zeilen der Unterbänder die Kindzeilen einer DataRelation.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;

namespace Infragistics.Win.UltraWinGrid
{
    public class RowsCollection : IEnumerable
    {
        private readonly UltraGrid _grid;
        private readonly UltraGridBand _band;
        private readonly List<UltraGridRow> _kinder;

        /// <summary>Die Zeilen von Band 0.</summary>
        internal RowsCollection(UltraGrid grid) { _grid = grid; }

        /// <summary>Kindzeilen eines Unterbands.</summary>
        internal RowsCollection(UltraGridBand band, List<UltraGridRow> kinder)
        {
            _grid = band.Grid;
            _band = band;
            _kinder = kinder;
        }

        public int Count { get { return _kinder != null ? _kinder.Count : _grid.AlleZeilen.Count; } }

        public UltraGridRow this[int index]
        {
            get { return _kinder != null ? _kinder[index] : _grid.AlleZeilen[index]; }
        }

        private UltraGridBand Band { get { return _band ?? (_grid.DisplayLayout.Bands.Count > 0 ? _grid.DisplayLayout.Bands[0] : null); } }

        public ColumnFiltersCollection ColumnFilters { get { return Band == null ? null : Band.ColumnFilters; } }

        /// <summary>Die Filterzeile von Band 0.</summary>
        public UltraGridFilterRow FilterRow { get { return _grid.FilterZeile; } }

        /// <summary>Zahl der Zeilen, die alle Spaltenfilter erfüllen.</summary>
        public int FilteredInRowCount
        {
            get
            {
                int n = 0;
                foreach (UltraGridRow row in this) if (row.ErfuelltFilter) n++;
                return n;
            }
        }

        /// <summary>Zahl der sichtbaren Zeilen, die Filterzeile eingeschlossen.</summary>
        public int VisibleRowCount
        {
            get
            {
                if (_kinder != null) return _kinder.Count;
                int n = 0;
                foreach (UltraGridRow row in _grid.SichtbareZeilen()) n++;
                return n;
            }
        }

        public IEnumerator GetEnumerator()
        {
            for (int i = 0; i < Count; i++) yield return this[i];
        }
    }

    public class UltraGridRow
    {
        private readonly UltraGridBand _band;
        private readonly object _listObjekt;
        private CellsCollection _cells;

        internal UltraGridRow(UltraGridBand band, object listObjekt, int index)
        {
            _band = band;
            _listObjekt = listObjekt;
            IndexIntern = index;
        }

        internal UltraGridBand Band { get { return _band; } }

        /// <summary>Das Listenelement der Datenquelle (bei einer DataTable die DataRowView).</summary>
        internal object ListObjekt { get { return _listObjekt; } }

        /// <summary>Position in den Zeilen des Bands (nach der Sortierung).</summary>
        internal int IndexIntern { get; set; }

        public virtual int Index { get { return IndexIntern; } }

        public virtual CellsCollection Cells { get { return _cells ?? (_cells = new CellsCollection(this)); } }

        /// <summary>
        /// In this stub, Activation is only stored and does not restrict editing. In Infragistics
        /// it decides whether the row's cells can be activated or edited.
        /// </summary>
        public Activation Activation { get; set; }

        /// <summary>Macht die Zeile zur aktiven Zeile des Rasters.</summary>
        public virtual void Activate()
        {
            // For a row of a child band, this stub does nothing. Infragistics can make a child row
            // the active row too.
            if (_band.Index == 0) _band.Grid.ZeileAktivieren(this);
        }

        /// <summary>Die Unterbänder (eine je DataRelation der Tabelle) mit den Kindzeilen dieser Zeile.</summary>
        public ChildBandsCollection ChildBands
        {
            get
            {
                List<UltraGridChildBand> liste = new List<UltraGridChildBand>();
                DataRowView drv = ListObjekt as DataRowView;
                if (drv != null)
                {
                    foreach (DataRelation rel in drv.Row.Table.ChildRelations)
                    {
                        UltraGridBand kindBand = _band.Grid.DisplayLayout.Bands.Suchen(rel.RelationName);
                        if (kindBand == null) continue;
                        List<UltraGridRow> zeilen = new List<UltraGridRow>();
                        DataView kinder = drv.CreateChildView(rel);
                        // Each read of ChildBands builds new UltraGridRow objects for the child
                        // rows, so two reads never return the same row instances. Infragistics
                        // keeps persistent row objects.
                        for (int i = 0; i < kinder.Count; i++) zeilen.Add(new UltraGridRow(kindBand, kinder[i], i));
                        liste.Add(new UltraGridChildBand(new RowsCollection(kindBand, zeilen)));
                    }
                }
                return new ChildBandsCollection(liste);
            }
        }

        /// <summary>Hat die Zeile Kindzeilen?</summary>
        public bool HasChild()
        {
            foreach (UltraGridChildBand kind in ChildBands) if (kind.Rows.Count > 0) return true;
            return false;
        }

        internal virtual bool ErfuelltFilter
        {
            get { return _band.Index != 0 || _band.ColumnFilters.Erfuellt(this); }
        }

        /// <summary>Versteckt (durch einen Filter).</summary>
        public bool HiddenResolved
        {
            get { return !ErfuelltFilter; }
        }
    }

    /// <summary>Die Filterzeile: ihre Zellen halten die Eingaben, die die Zeilen filtern.</summary>
    public class UltraGridFilterRow : UltraGridRow
    {
        private readonly UltraGrid _grid;
        private FilterCellsCollection _cells;

        internal UltraGridFilterRow(UltraGrid grid) : base(null, null, -1) { _grid = grid; }

        internal UltraGrid Grid { get { return _grid; } }

        public override int Index { get { return -1; } }

        public override CellsCollection Cells { get { return _cells ?? (_cells = new FilterCellsCollection(this)); } }

        /// <summary>Neue Zellen für neu aufgebaute Spalten.</summary>
        internal void ZellenNeu() { _cells = null; }

        public override void Activate() { _grid.FilterZeileAktivieren(null); }

        internal override bool ErfuelltFilter { get { return true; } }
    }

    public class CellsCollection : IEnumerable
    {
        private readonly UltraGridRow _row;
        private readonly Dictionary<UltraGridColumn, UltraGridCell> _zellen = new Dictionary<UltraGridColumn, UltraGridCell>();

        internal CellsCollection(UltraGridRow row) { _row = row; }

        internal UltraGridRow Row { get { return _row; } }

        internal virtual UltraGridBand Band { get { return _row.Band; } }

        public UltraGridCell this[int index] { get { return Zelle(Band.Columns[index]); } }

        public UltraGridCell this[string key] { get { return Zelle(Band.Columns[key]); } }

        internal UltraGridCell Zelle(UltraGridColumn col)
        {
            UltraGridCell zelle;
            if (!_zellen.TryGetValue(col, out zelle)) _zellen[col] = zelle = Neu(col);
            return zelle;
        }

        internal virtual UltraGridCell Neu(UltraGridColumn col) { return new UltraGridCell(_row, col); }

        public IEnumerator GetEnumerator()
        {
            foreach (UltraGridColumn col in Band.Columns) yield return Zelle(col);
        }
    }

    internal class FilterCellsCollection : CellsCollection
    {
        internal FilterCellsCollection(UltraGridFilterRow row) : base(row) { }

        internal override UltraGridBand Band { get { return ((UltraGridFilterRow)Row).Grid.DisplayLayout.Bands[0]; } }

        internal override UltraGridCell Neu(UltraGridColumn col) { return new UltraGridFilterCell((UltraGridFilterRow)Row, col); }
    }

    public class UltraGridCell
    {
        internal UltraGridCell(UltraGridRow row, UltraGridColumn column)
        {
            Row = row;
            Column = column;
        }

        public UltraGridRow Row { get; }

        internal UltraGridColumn Column { get; }

        /// <summary>Der Wert des Felds im Listenelement (DBNull für leere Datenbankfelder).</summary>
        public virtual object Value
        {
            get
            {
                object objekt = Row.ListObjekt;
                return objekt == null ? null : Column.Eigenschaft.GetValue(objekt);
            }
            set { SetValue(value, true); }
        }

        /// <summary>Schreibt den Wert in das Listenelement.</summary>
        public virtual void SetValue(object value, bool storeInUndoStatck)
        {
            // The storeInUndoStatck argument is ignored, and no undo entry is recorded. In
            // Infragistics, passing true adds the change to the grid's undo history.
            object objekt = Row.ListObjekt;
            if (objekt == null) return;
            Column.Eigenschaft.SetValue(objekt, value ?? DBNull.Value);
            IEditableObject bearbeitbar = objekt as IEditableObject;
            if (bearbeitbar != null) bearbeitbar.EndEdit();
            Column.Band.Grid.Invalidate();
        }
    }

    /// <summary>Zelle der Filterzeile; ihr Wert ist die Filtereingabe der Spalte.</summary>
    internal class UltraGridFilterCell : UltraGridCell
    {
        private string _text = string.Empty;

        internal UltraGridFilterCell(UltraGridFilterRow row, UltraGridColumn column) : base(row, column) { }

        public override object Value
        {
            get { return _text; }
            set { SetValue(value, true); }
        }

        /// <summary>Setzt die Eingabe; sie wird zur einzigen Bedingung des Spaltenfilters.</summary>
        public override void SetValue(object value, bool storeInUndoStatck)
        {
            _text = value == null || value == DBNull.Value ? string.Empty : value.ToString();
            ((UltraGridFilterRow)Row).Grid.FilterEingabe(this);
        }

        internal string Eingabe { get { return _text; } }

        internal void Zuruecksetzen() { _text = string.Empty; }
    }

    public class UltraGridChildBand
    {
        internal UltraGridChildBand(RowsCollection rows) { Rows = rows; }

        public RowsCollection Rows { get; }
    }

    public class ChildBandsCollection : IEnumerable
    {
        private readonly List<UltraGridChildBand> _liste;

        internal ChildBandsCollection(List<UltraGridChildBand> liste) { _liste = liste; }

        public UltraGridChildBand this[int index] { get { return _liste[index]; } }

        public IEnumerator GetEnumerator() { return _liste.GetEnumerator(); }
    }
}

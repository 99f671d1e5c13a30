// Stand-in für Infragistics (Infragistics.Win.UltraWinGrid.UltraGrid): ein WinForms-DataGridView (VirtualMode), das die
// Zeilen und Spalten seiner DataSource zeigt und das Layout, die aktive Zeile, die Zellwerte, Sortierung, Spaltenfilter
// (Filterzeile und Filtermenü am Spaltenkopf) und die Ereignisse des UltraGrid bietet, die die Aufrufer nutzen.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.SupportDialogs.FilterUIProvider;

namespace Infragistics.Win.UltraWinGrid
{
    public class UltraGrid : DataGridView
    {
        private readonly UltraGridLayout _layout;
        private readonly RowsCollection _rows;
        private readonly UltraGridFilterRow _filterZeile;
        private object _dataSource;
        private IList _liste;
        private IBindingList _meldendeListe;
        /// <summary>Alle Zeilen von Band 0 in Anzeigereihenfolge (sortiert), auch die weggefilterten.</summary>
        private readonly List<UltraGridRow> _alle = new List<UltraGridRow>();
        /// <summary>Die gezeigten Zeilen (die Zeilen des DataGridView).</summary>
        private readonly List<UltraGridRow> _sichtbar = new List<UltraGridRow>();
        private bool _filterAktiv;
        private UltraGridFilterCell _aktiveFilterZelle;
        private int _intern;
        private int _filterAussetzen;
        private bool _binden;
        private UltraGridColumn _sortSpalte;
        private SortIndicator _sortRichtung;

        public UltraGrid()
        {
            _layout = new UltraGridLayout(this);
            _rows = new RowsCollection(this);
            _filterZeile = new UltraGridFilterRow(this);
            VirtualMode = true;
            AutoGenerateColumns = false;
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            MultiSelect = false;
            LayoutAnwenden();
        }

        #region Öffentliche Mitglieder

        public UltraGridLayout DisplayLayout { get { return _layout; } }

        /// <summary>Die Datenquelle (DataTable, DataView oder Liste); das Setzen baut die Bänder und Zeilen
        /// und löst InitializeLayout aus.</summary>
        public new object DataSource
        {
            get { return _dataSource; }
            set
            {
                _binden = true;
                try
                {
                    _dataSource = value;
                    ListeBinden(ListeDerQuelle());
                    BaenderAufbauen();
                    ZeilenLesen();
                }
                finally { _binden = false; }
                InitializeLayout?.Invoke(this, new InitializeLayoutEventArgs(_layout));
                AllesAnwenden();
            }
        }

        public new RowsCollection Rows { get { return _rows; } }

        /// <summary>Die aktive Zeile (die Filterzeile hat Index -1); null, wenn keine aktiv ist.</summary>
        public UltraGridRow ActiveRow
        {
            get
            {
                if (_filterAktiv) return _filterZeile;
                DataGridViewCell c = CurrentCell;
                return c != null && c.RowIndex >= 0 && c.RowIndex < _sichtbar.Count ? _sichtbar[c.RowIndex] : null;
            }
            set
            {
                if (value != null) value.Activate();
                else
                {
                    _filterAktiv = false;
                    Intern(() => CurrentCell = null);
                    KopfTexteSetzen();
                }
            }
        }

        /// <summary>Die aktive Zelle (auch eine Zelle der Filterzeile).</summary>
        public UltraGridCell ActiveCell
        {
            get
            {
                if (_filterAktiv) return _aktiveFilterZelle;
                UltraGridRow row = ActiveRow;
                UltraGridColumn col = CurrentCell == null ? null : SpalteZu(CurrentCell.OwningColumn);
                return row == null || col == null ? null : row.Cells[col.Index];
            }
            set
            {
                UltraGridFilterCell filterZelle = value as UltraGridFilterCell;
                if (filterZelle != null) { FilterZeileAktivieren(filterZelle); return; }
                if (value == null) return;
                int index = _sichtbar.IndexOf(value.Row);
                DataGridViewColumn dgc = value.Column.GridSpalte;
                if (index < 0 || dgc == null || !dgc.Visible) return;
                _filterAktiv = false;
                CurrentCell = base.Rows[index].Cells[dgc.Index];
                KopfTexteSetzen();
            }
        }

        /// <summary>Führt eine Tastaturaktion aus; EnterEditMode beginnt die Bearbeitung der aktiven Zelle
        /// (in der Filterzeile nimmt das Raster die Eingabe ohnehin an).</summary>
        public bool PerformAction(UltraGridAction action, bool shift, bool control)
        {
            // Any action other than EnterEditMode returns false and does nothing in this stub,
            // unlike Infragistics, whose PerformAction carries out the many keyboard actions of
            // UltraGridAction, such as moving between rows and cells. EnterEditMode succeeds only
            // if a current cell exists, is not read-only and BeginEdit starts. In the filter row
            // it succeeds whenever a filter cell is active.
            if (action != UltraGridAction.EnterEditMode) return false;
            if (_filterAktiv) return _aktiveFilterZelle != null;
            return CurrentCell != null && !CurrentCell.ReadOnly && BeginEdit(true);
        }

        public event InitializeLayoutEventHandler InitializeLayout;
        public event DoubleClickRowEventHandler DoubleClickRow;
        public event CellEventHandler ClickCellButton;
        public event BandEventHandler AfterSortChange;
        public event AfterColPosChangedEventHandler AfterColPosChanged;
        public event AfterRowFilterChangedEventHandler AfterRowFilterChanged;
        public event BeforeColumnChooserDisplayedEventHandler BeforeColumnChooserDisplayed;
        public event BeforeCustomRowFilterDialogEventHandler BeforeCustomRowFilterDialog;

        #endregion

        #region Datenquelle, Bänder und Zeilen

        internal List<UltraGridRow> AlleZeilen { get { return _alle; } }

        internal UltraGridFilterRow FilterZeile { get { return _filterZeile; } }

        private UltraGridBand Band0 { get { return _layout.Bands.Count > 0 ? _layout.Bands[0] : null; } }

        internal DataGridViewColumn GridSpalteZu(string key)
        {
            foreach (DataGridViewColumn dgc in Columns)
                if (string.Equals(dgc.Name, key, StringComparison.OrdinalIgnoreCase)) return dgc;
            return null;
        }

        private UltraGridColumn SpalteZu(DataGridViewColumn dgc)
        {
            return dgc == null || Band0 == null ? null : Band0.Columns.Suchen(dgc.Name);
        }

        /// <summary>Die gezeigten Zeilen: die Filterzeile (wenn es eine gibt), dann die Zeilen, die die Filter durchlassen.</summary>
        internal IEnumerable<UltraGridRow> SichtbareZeilen()
        {
            if (FilterZeileGezeigt) yield return _filterZeile;
            foreach (UltraGridRow row in _sichtbar) yield return row;
        }

        private bool FilterZeileGezeigt { get { return Band0 != null && _layout.Override.FilterUIType == FilterUIType.FilterRow; } }

        /// <summary>Die Liste der Datenquelle (eine DataTable liefert ihre DefaultView).</summary>
        private IList ListeDerQuelle()
        {
            object quelle = _dataSource;
            DataSet ds = quelle as DataSet;
            if (ds != null && !string.IsNullOrEmpty(DataMember) && ds.Tables.Contains(DataMember)) return ds.Tables[DataMember].DefaultView;
            IListSource ls = quelle as IListSource;
            if (ls != null) quelle = ls.GetList();
            return quelle as IList;
        }

        /// <summary>Folgt den Änderungen der Liste (Zeilen neu, gelöscht, geändert, neu gefüllt).</summary>
        private void ListeBinden(IList liste)
        {
            if (_meldendeListe != null) _meldendeListe.ListChanged -= ListeGeaendert;
            _liste = liste;
            _meldendeListe = liste as IBindingList;
            if (_meldendeListe != null) _meldendeListe.ListChanged += ListeGeaendert;
        }

        private void ListeGeaendert(object sender, ListChangedEventArgs e)
        {
            if (_binden) return;
            if (e.ListChangedType == ListChangedType.ItemChanged) { Invalidate(); return; }
            if (e.ListChangedType == ListChangedType.PropertyDescriptorAdded || e.ListChangedType == ListChangedType.PropertyDescriptorDeleted
                || e.ListChangedType == ListChangedType.PropertyDescriptorChanged) return;
            ZeilenLesen();
            FilterAnwenden();
        }

        private static PropertyDescriptorCollection EigenschaftenDerListe(IList liste)
        {
            ITypedList typisiert = liste as ITypedList;
            if (typisiert != null) return typisiert.GetItemProperties(null);
            if (liste == null) return new PropertyDescriptorCollection(null);
            if (liste.Count > 0 && liste[0] != null) return TypeDescriptor.GetProperties(liste[0]);
            foreach (Type t in liste.GetType().GetInterfaces())
                if (t.IsGenericType && t.GetGenericTypeDefinition() == typeof(IList<>)) return TypeDescriptor.GetProperties(t.GetGenericArguments()[0]);
            return new PropertyDescriptorCollection(null);
        }

        /// <summary>Baut die Bänder aus der Datenquelle: Band 0 für die Liste, eins je DataRelation.
        /// Bleiben Tabelle und Spalten gleich (neu gefüllte Tabelle), bleiben Layout, Filter und Sortierung; eine
        /// andere Tabelle mit denselben Spalten bekommt neue Spalten (sie lesen die Felder ihrer eigenen Tabelle).</summary>
        private void BaenderAufbauen()
        {
            PropertyDescriptorCollection pds = EigenschaftenDerListe(_liste);
            DataView dv = _liste as DataView;
            DataTable tabelle = dv != null ? dv.Table : null;
            UltraGridBand alt = Band0;
            if (alt != null && alt.Tabelle == tabelle && GleicheSpalten(alt, pds)) return;
            _layout.Bands.Leeren();
            _sortSpalte = null;
            _sortRichtung = SortIndicator.None;
            _layout.Bands.Hinzufuegen(new UltraGridBand(this, tabelle != null ? tabelle.TableName : string.Empty, pds, tabelle, 0));
            if (tabelle != null) KindBaender(tabelle, 0);
            _filterZeile.ZellenNeu();
            _aktiveFilterZelle = null;
            _filterAktiv = false;
            SpaltenAnlegen();
        }

        private void KindBaender(DataTable tabelle, int tiefe)
        {
            if (tiefe > 10) return;
            foreach (DataRelation rel in tabelle.ChildRelations)
            {
                if (_layout.Bands.Suchen(rel.RelationName) != null) continue;
                PropertyDescriptorCollection pds = ((ITypedList)rel.ChildTable.DefaultView).GetItemProperties(null);
                _layout.Bands.Hinzufuegen(new UltraGridBand(this, rel.RelationName, pds, rel.ChildTable, _layout.Bands.Count));
                KindBaender(rel.ChildTable, tiefe + 1);
            }
        }

        private static bool GleicheSpalten(UltraGridBand band, PropertyDescriptorCollection pds)
        {
            int i = 0;
            foreach (PropertyDescriptor pd in pds)
            {
                if (typeof(IList).IsAssignableFrom(pd.PropertyType)) continue;
                if (i >= band.Columns.Count || band.Columns[i].Key != pd.Name || band.Columns[i].DataType != (Nullable.GetUnderlyingType(pd.PropertyType) ?? pd.PropertyType)) return false;
                i++;
            }
            return i == band.Columns.Count && i > 0;
        }

        /// <summary>Eine DataGridView-Spalte je Spalte von Band 0 (Kontrollkästchen für bool).</summary>
        private void SpaltenAnlegen()
        {
            // Only band 0 gets DataGridView columns and visible rows in this stub. The bands built
            // for DataRelations hold their columns but show no child rows, unlike Infragistics,
            // which shows child bands as expandable rows under each parent row. Rebuilding always
            // empties the grid first: RowCount goes to 0 before Columns.Clear, so no rows remain
            // to ask for values of removed columns.
            Intern(() =>
            {
                RowCount = 0;
                Columns.Clear();
                foreach (UltraGridColumn col in Band0.Columns)
                {
                    DataGridViewColumn dgc = col.DataType == typeof(bool) ? new DataGridViewCheckBoxColumn() : new DataGridViewTextBoxColumn();
                    dgc.Name = col.Key;
                    dgc.HeaderText = col.Key;
                    dgc.ValueType = col.DataType;
                    dgc.SortMode = DataGridViewColumnSortMode.Programmatic;
                    Columns.Add(dgc);
                }
            });
        }

        /// <summary>Liest die Zeilen der Liste neu (in der gewählten Sortierung); die aktive Zeile bleibt aktiv.</summary>
        private void ZeilenLesen()
        {
            _alle.Clear();
            if (_liste != null && Band0 != null)
                for (int i = 0; i < _liste.Count; i++) _alle.Add(new UltraGridRow(Band0, _liste[i], i));
            if (_sortSpalte != null) SortierungAnwenden();
        }

        internal void ZeileAktivieren(UltraGridRow row)
        {
            _filterAktiv = false;
            int index = _sichtbar.IndexOf(row);
            if (index >= 0)
            {
                foreach (DataGridViewColumn dgc in Columns)
                {
                    if (!dgc.Visible) continue;
                    CurrentCell = base.Rows[index].Cells[dgc.Index];
                    break;
                }
            }
            KopfTexteSetzen();
        }

        /// <summary>Macht die Filterzeile aktiv; Tastatureingaben gehen dann in die aktive Filterzelle.</summary>
        internal void FilterZeileAktivieren(UltraGridFilterCell zelle)
        {
            if (Band0 == null) return;
            if (zelle == null) zelle = _aktiveFilterZelle;
            if (zelle == null)
            {
                foreach (UltraGridColumn col in Band0.Columns)
                {
                    if (col.Hidden || !col.Filterbar) continue;
                    zelle = (UltraGridFilterCell)_filterZeile.Cells[col.Index];
                    break;
                }
            }
            _filterAktiv = true;
            _aktiveFilterZelle = zelle;
            Intern(() => { CurrentCell = null; ClearSelection(); });
            KopfTexteSetzen();
        }

        private void Intern(Action aktion)
        {
            _intern++;
            try { aktion(); }
            finally { _intern--; }
        }

        #endregion

        #region Sortierung

        internal SortIndicator SortierungVon(UltraGridColumn col)
        {
            return col == _sortSpalte ? _sortRichtung : SortIndicator.None;
        }

        /// <summary>Sortiert die Zeilen nach der Spalte (None hebt die Sortierung nach ihr auf).</summary>
        internal void Sortieren(UltraGridColumn col, SortIndicator richtung)
        {
            if (richtung == SortIndicator.None)
            {
                if (_sortSpalte == col) SortierungAufheben();
                return;
            }
            _sortSpalte = col;
            _sortRichtung = richtung;
            if (_binden) return;
            SortierungAnwenden();
            FilterAnwenden();
        }

        internal void SortierungAufheben()
        {
            _sortSpalte = null;
            _sortRichtung = SortIndicator.None;
            if (_binden) return;
            ZeilenLesen();
            FilterAnwenden();
        }

        /// <summary>Stabile Sortierung nach den Zellwerten (leere Werte zuerst).</summary>
        private void SortierungAnwenden()
        {
            UltraGridColumn col = _sortSpalte;
            int faktor = _sortRichtung == SortIndicator.Descending ? -1 : 1;
            List<KeyValuePair<int, UltraGridRow>> liste = new List<KeyValuePair<int, UltraGridRow>>();
            for (int i = 0; i < _alle.Count; i++) liste.Add(new KeyValuePair<int, UltraGridRow>(i, _alle[i]));
            liste.Sort((a, b) =>
            {
                int c = Vergleichen(a.Value.Cells[col.Index].Value, b.Value.Cells[col.Index].Value) * faktor;
                return c != 0 ? c : a.Key.CompareTo(b.Key);
            });
            _alle.Clear();
            foreach (KeyValuePair<int, UltraGridRow> paar in liste)
            {
                paar.Value.IndexIntern = _alle.Count;
                _alle.Add(paar.Value);
            }
        }

        private static int Vergleichen(object a, object b)
        {
            bool leerA = a == null || a == DBNull.Value, leerB = b == null || b == DBNull.Value;
            if (leerA || leerB) return leerA == leerB ? 0 : leerA ? -1 : 1;
            IComparable ca = a as IComparable;
            if (ca != null && a.GetType() == b.GetType()) return ca.CompareTo(b);
            return string.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase);
        }

        protected override void OnColumnHeaderMouseClick(DataGridViewCellMouseEventArgs e)
        {
            base.OnColumnHeaderMouseClick(e);
            UltraGridColumn col = SpalteZu(e.ColumnIndex >= 0 ? Columns[e.ColumnIndex] : null);
            if (col == null) return;
            if (e.Button == MouseButtons.Right)
            {
                if (col.Filterbar) FilterMenueZeigen(col);
                return;
            }
            if (e.Button != MouseButtons.Left || col.Style == ColumnStyle.Button) return;
            Sortieren(col, SortierungVon(col) == SortIndicator.Ascending ? SortIndicator.Descending : SortIndicator.Ascending);
            AfterSortChange?.Invoke(this, new BandEventArgs(Band0));
        }

        #endregion

        #region Filter

        /// <summary>Führt Änderungen an mehreren Filtern aus und filtert danach einmal.</summary>
        internal void FilterAussetzen(Action aktion)
        {
            _filterAussetzen++;
            try { aktion(); }
            finally { _filterAussetzen--; }
            FilterAnwenden();
        }

        /// <summary>Eine Eingabe in der Filterzeile: sie wird die einzige Bedingung ihrer Spalte.</summary>
        internal void FilterEingabe(UltraGridFilterCell zelle)
        {
            if (Band0 == null) return;
            ColumnFilter filter = Band0.ColumnFilters[zelle.Column.Index];
            FilterAussetzen(() =>
            {
                filter.FilterConditions.Leeren();
                if (zelle.Eingabe.Length > 0) filter.FilterConditions.Add(zelle.Column.FilterVorgabe, zelle.Eingabe);
            });
        }

        internal void FilterZeileLeeren()
        {
            if (Band0 == null) return;
            foreach (UltraGridFilterCell zelle in _filterZeile.Cells) zelle.Zuruecksetzen();
        }

        /// <summary>Zeigt die Zeilen, die alle Spaltenfilter erfüllen; die aktive Zeile bleibt aktiv, solange sie gezeigt wird.</summary>
        internal void FilterAnwenden()
        {
            if (_filterAussetzen > 0 || _binden || Band0 == null) return;
            UltraGridRow aktiv = _filterAktiv ? null : ActiveRow;
            int spalte = CurrentCell != null ? CurrentCell.ColumnIndex : -1;
            _sichtbar.Clear();
            for (int i = 0; i < _alle.Count; i++)
            {
                _alle[i].IndexIntern = i;
                if (Band0.ColumnFilters.Erfuellt(_alle[i])) _sichtbar.Add(_alle[i]);
            }
            Intern(() =>
            {
                CurrentCell = null;
                RowCount = Columns.Count > 0 ? _sichtbar.Count : 0;
                ClearSelection();
            });
            int index = aktiv == null ? -1 : _sichtbar.IndexOf(aktiv);
            if (index < 0 && !_filterAktiv && _sichtbar.Count > 0) index = 0;
            if (index >= 0 && RowCount > 0)
            {
                if (spalte < 0 || !Columns[spalte].Visible) spalte = -1;
                foreach (DataGridViewColumn dgc in Columns)
                    if (spalte < 0 && dgc.Visible) spalte = dgc.Index;
                if (spalte >= 0) Intern(() => CurrentCell = base.Rows[index].Cells[spalte]);
            }
            KopfTexteSetzen();
            Invalidate();
        }

        private void FilterGeaendertMelden(ColumnFilter filter)
        {
            AfterRowFilterChanged?.Invoke(this, new AfterRowFilterChangedEventArgs(filter));
        }

        /// <summary>Eine Taste, die ein KeyDown-Handler schon behandelt hat, bewegt das Raster nicht mehr.</summary>
        protected override bool ProcessDataGridViewKey(KeyEventArgs e)
        {
            if (e.Handled) return true;
            return base.ProcessDataGridViewKey(e);
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            if (_filterAktiv && _aktiveFilterZelle != null)
            {
                string text = _aktiveFilterZelle.Eingabe;
                if (e.KeyChar == '\b') text = text.Length > 0 ? text.Substring(0, text.Length - 1) : text;
                else if (e.KeyChar == (char)27) text = string.Empty;
                else if (!char.IsControl(e.KeyChar)) text += e.KeyChar;
                else { base.OnKeyPress(e); return; }
                _aktiveFilterZelle.SetValue(text, true);
                FilterGeaendertMelden(Band0.ColumnFilters[_aktiveFilterZelle.Column.Index]);
                e.Handled = true;
                return;
            }
            base.OnKeyPress(e);
        }

        /// <summary>Das Filtermenü eines Spaltenkopfs (rechte Maustaste).</summary>
        private void FilterMenueZeigen(UltraGridColumn col)
        {
            bool zahl = col.DataType != typeof(string) && col.DataType != typeof(bool) && col.DataType != typeof(object)
                        && (col.DataType.IsPrimitive || col.DataType == typeof(decimal) || col.DataType == typeof(DateTime));
            List<FilterTool> unter = new List<FilterTool>();
            FilterComparisionOperator[] ops = zahl
                ? new[] { FilterComparisionOperator.Equals, FilterComparisionOperator.NotEquals, FilterComparisionOperator.GreaterThan,
                          FilterComparisionOperator.GreaterThanOrEqualTo, FilterComparisionOperator.LessThan, FilterComparisionOperator.LessThanOrEqualTo }
                : new[] { FilterComparisionOperator.Equals, FilterComparisionOperator.NotEquals, FilterComparisionOperator.StartsWith,
                          FilterComparisionOperator.EndsWith, FilterComparisionOperator.Contains, FilterComparisionOperator.DoesNotContain };
            foreach (FilterComparisionOperator op in ops) unter.Add(new FilterTool(op.ToString()));
            if (zahl) unter.Add(new FilterTool("Between"));
            unter.Add(new FilterTool("Custom Filter"));
            List<FilterTool> menu = new List<FilterTool>
            {
                new FilterTool("Clear Filter"),
                new FilterMenuTool(col.DataType == typeof(DateTime) ? "Date Filters" : zahl ? "Number Filters" : "Text Filters", unter)
            };
            if (_layout.Override.FilterUIProvider != null) _layout.Override.FilterUIProvider.MenuGefuellt(menu);

            ContextMenuStrip cms = new ContextMenuStrip();
            foreach (FilterTool tool in menu)
            {
                ToolStripMenuItem item = new ToolStripMenuItem(tool.Id);
                FilterMenuTool untermenu = tool as FilterMenuTool;
                if (untermenu != null)
                {
                    foreach (FilterTool t in untermenu.Tools)
                    {
                        FilterTool gewaehlt = t;
                        item.DropDownItems.Add(t.Id, null, (s, e) => FilterWerkzeug(col, gewaehlt.Id));
                    }
                }
                else
                {
                    FilterTool gewaehlt = tool;
                    item.Click += (s, e) => FilterWerkzeug(col, gewaehlt.Id);
                }
                cms.Items.Add(item);
            }
            cms.Show(this, PointToClient(Cursor.Position));
        }

        private void FilterWerkzeug(UltraGridColumn col, string id)
        {
            ColumnFilter filter = Band0.ColumnFilters[col.Index];
            if (id == "Clear Filter")
            {
                ((UltraGridFilterCell)_filterZeile.Cells[col.Index]).Zuruecksetzen();
                filter.FilterConditions.Leeren();
                FilterGeaendertMelden(filter);
                return;
            }
            FilterComparisionOperator[] vorgaben;
            FilterComparisionOperator op;
            if (id == "Between") vorgaben = new[] { FilterComparisionOperator.GreaterThanOrEqualTo, FilterComparisionOperator.LessThanOrEqualTo };
            else if (Enum.TryParse(id, out op)) vorgaben = new[] { op };
            else vorgaben = new FilterComparisionOperator[0];

            using (CustomRowFiltersDialog dlg = new CustomRowFiltersDialog(col, vorgaben))
            {
                BeforeCustomRowFilterDialogEventArgs args = new BeforeCustomRowFilterDialogEventArgs(dlg);
                BeforeCustomRowFilterDialog?.Invoke(this, args);
                if (args.Cancel || dlg.ShowDialog(FindForm()) != DialogResult.OK) return;
                FilterAussetzen(() =>
                {
                    ((UltraGridFilterCell)_filterZeile.Cells[col.Index]).Zuruecksetzen();
                    filter.FilterConditions.Leeren();
                    filter.LogicalOperator = dlg.Verknuepfung;
                    foreach (KeyValuePair<FilterComparisionOperator, string> b in dlg.Bedingungen) filter.FilterConditions.Add(b.Key, b.Value);
                });
                FilterGeaendertMelden(filter);
            }
        }

        #endregion

        #region Layout anwenden

        private void AllesAnwenden()
        {
            LayoutAnwenden();
            if (Band0 == null) return;
            foreach (UltraGridColumn col in Band0.Columns) SpalteAnwenden(col);
            if (_sortSpalte != null) SortierungAnwenden();
            FilterAnwenden();
        }

        /// <summary>Überträgt Layout und Override auf die passenden Eigenschaften des DataGridView.</summary>
        internal void LayoutAnwenden()
        {
            if (_layout == null) return;
            UltraGridOverride o = _layout.Override;
            ReadOnly = o.AllowUpdate == DefaultableBoolean.False;
            AllowUserToOrderColumns = o.AllowColMoving == AllowColMoving.WithinBand;
            AllowUserToResizeRows = o.RowSizing != RowSizing.Fixed;
            RowHeadersVisible = o.RowSelectors != DefaultableBoolean.False;
            SelectionMode = o.CellClickAction == CellClickAction.RowSelect ? DataGridViewSelectionMode.FullRowSelect : DataGridViewSelectionMode.RowHeaderSelect;
            DefaultCellStyle.WrapMode = o.CellMultiLine == DefaultableBoolean.True ? DataGridViewTriState.True : DataGridViewTriState.NotSet;
            ScrollBars = _layout.Scrollbars == Scrollbars.Vertical ? System.Windows.Forms.ScrollBars.Vertical : System.Windows.Forms.ScrollBars.Both;
            AutoSizeColumnsMode = _layout.AutoFitStyle == AutoFitStyle.ResizeAllColumns ? DataGridViewAutoSizeColumnsMode.Fill : DataGridViewAutoSizeColumnsMode.None;
            TopLeftHeaderCell.Value = o.RowSelectorHeaderStyle == RowSelectorHeaderStyle.ColumnChooserButton ? "..." : null;

            if (_layout.AppearanceGesetzt)
            {
                Appearance a = _layout.Appearance;
                if (!a.BackColor.IsEmpty) BackgroundColor = a.BackColor;
                a.AnwendenAuf(DefaultCellStyle, Font);
            }
            Appearance aktiv = o.ActiveRowHalter.IstGesetzt ? o.ActiveRowAppearance : o.SelectedRowHalter.IstGesetzt ? o.SelectedRowAppearance : null;
            if (aktiv != null)
            {
                if (!aktiv.BackColor.IsEmpty) DefaultCellStyle.SelectionBackColor = aktiv.BackColor;
                DefaultCellStyle.SelectionForeColor = !aktiv.ForeColor.IsEmpty ? aktiv.ForeColor
                    : !DefaultCellStyle.ForeColor.IsEmpty ? DefaultCellStyle.ForeColor : SystemColors.ControlText;
            }
            if (o.HeaderHalter.IstGesetzt)
            {
                EnableHeadersVisualStyles = false;
                o.HeaderAppearance.AnwendenAuf(ColumnHeadersDefaultCellStyle, Font);
            }
            if (o.RowAlternateHalter.IstGesetzt && !o.RowAlternateAppearance.BackColor.IsEmpty)
                AlternatingRowsDefaultCellStyle.BackColor = o.RowAlternateAppearance.BackColor;
            if (o.RowSelectorHalter.IstGesetzt && !o.RowSelectorAppearance.BackColor.IsEmpty)
            {
                EnableHeadersVisualStyles = false;
                RowHeadersDefaultCellStyle.BackColor = o.RowSelectorAppearance.BackColor;
            }
            if (Band0 != null) FuellSpalteSetzen();
        }

        /// <summary>Überträgt die Einstellungen einer Spalte auf die DataGridView-Spalte.</summary>
        internal void SpalteAnwenden(UltraGridColumn col)
        {
            DataGridViewColumn dgc = col.GridSpalte;
            if (dgc == null) return;
            dgc.Visible = !col.Hidden;
            dgc.MinimumWidth = Math.Max(2, col.MinWidth);
            if (col.GesetzteBreite > 0)
            {
                if (AutoSizeColumnsMode == DataGridViewAutoSizeColumnsMode.Fill) dgc.FillWeight = col.GesetzteBreite;
                else if (dgc.AutoSizeMode != DataGridViewAutoSizeColumnMode.Fill) dgc.Width = Math.Max(dgc.MinimumWidth, col.GesetzteBreite);
            }
            dgc.DefaultCellStyle.Format = col.Format;
            if (col.CellAppearanceGesetzt) col.CellAppearance.AnwendenAuf(dgc.DefaultCellStyle, Font);
            dgc.ReadOnly = col.CellActivation != Activation.AllowEdit;
            KopfTextSetzen(col, dgc);
            FuellSpalteSetzen();
        }

        /// <summary>ExtendLastColumn: die letzte sichtbare Spalte füllt die Breite.</summary>
        private void FuellSpalteSetzen()
        {
            if (_layout.AutoFitStyle != AutoFitStyle.ExtendLastColumn) return;
            DataGridViewColumn letzte = null;
            foreach (DataGridViewColumn dgc in Columns)
                if (dgc.Visible && (letzte == null || dgc.DisplayIndex > letzte.DisplayIndex)) letzte = dgc;
            foreach (DataGridViewColumn dgc in Columns)
            {
                DataGridViewAutoSizeColumnMode modus = dgc == letzte ? DataGridViewAutoSizeColumnMode.Fill : DataGridViewAutoSizeColumnMode.NotSet;
                if (dgc.AutoSizeMode != modus) dgc.AutoSizeMode = modus;
            }
        }

        /// <summary>Der Spaltenkopf zeigt die Eingabe der Filterzeile (und einen Strich in der aktiven Filterzelle)
        /// und die Sortierrichtung.</summary>
        private void KopfTextSetzen(UltraGridColumn col, DataGridViewColumn dgc)
        {
            string text = col.Key;
            if (FilterZeileGezeigt)
            {
                UltraGridFilterCell zelle = (UltraGridFilterCell)_filterZeile.Cells[col.Index];
                bool aktiv = _filterAktiv && zelle == _aktiveFilterZelle;
                // The filter row is not a row of its own in this stub. Its input appears in
                // brackets after the column key in the header, with a trailing underscore in the
                // active filter cell: typing "ab" into the column Name shows "Name [ab_]".
                // Infragistics instead draws the filter row as a separate editable row under the
                // column headers.
                if (aktiv || zelle.Eingabe.Length > 0) text += " [" + zelle.Eingabe + (aktiv ? "_" : string.Empty) + "]";
            }
            if (dgc.HeaderText != text) dgc.HeaderText = text;
            SortOrder glyphe = SortierungVon(col) == SortIndicator.Ascending ? SortOrder.Ascending
                             : SortierungVon(col) == SortIndicator.Descending ? SortOrder.Descending : SortOrder.None;
            if (dgc.HeaderCell.SortGlyphDirection != glyphe) dgc.HeaderCell.SortGlyphDirection = glyphe;
        }

        private void KopfTexteSetzen()
        {
            if (Band0 == null) return;
            foreach (UltraGridColumn col in Band0.Columns)
            {
                DataGridViewColumn dgc = col.GridSpalte;
                if (dgc != null) KopfTextSetzen(col, dgc);
            }
        }

        #endregion

        #region Ereignisse des DataGridView

        protected override void OnCellValueNeeded(DataGridViewCellValueEventArgs e)
        {
            base.OnCellValueNeeded(e);
            UltraGridColumn col = e.ColumnIndex >= 0 ? SpalteZu(Columns[e.ColumnIndex]) : null;
            if (col != null && e.RowIndex >= 0 && e.RowIndex < _sichtbar.Count) e.Value = _sichtbar[e.RowIndex].Cells[col.Index].Value;
        }

        protected override void OnCellValuePushed(DataGridViewCellValueEventArgs e)
        {
            base.OnCellValuePushed(e);
            UltraGridColumn col = e.ColumnIndex >= 0 ? SpalteZu(Columns[e.ColumnIndex]) : null;
            if (col != null && e.RowIndex >= 0 && e.RowIndex < _sichtbar.Count) _sichtbar[e.RowIndex].Cells[col.Index].SetValue(e.Value, true);
        }

        protected override void OnCurrentCellChanged(EventArgs e)
        {
            if (_intern == 0 && CurrentCell != null && _filterAktiv)
            {
                _filterAktiv = false;
                KopfTexteSetzen();
            }
            base.OnCurrentCellChanged(e);
        }

        /// <summary>Mono's DataGridView bindet sich neu, wenn sein Fenster entsteht oder der BindingContext wechselt, und
        /// macht dabei die erste Zelle aktuell; das UltraGrid wählt dabei keine Zeile, die aktive bleibt, wie sie war.</summary>
        protected override void OnHandleCreated(EventArgs e) { AktiveZeileHalten(() => base.OnHandleCreated(e)); }

        protected override void OnBindingContextChanged(EventArgs e) { AktiveZeileHalten(() => base.OnBindingContextChanged(e)); }

        private void AktiveZeileHalten(Action aktion)
        {
            Point zelle = CurrentCellAddress;
            _halten++;
            try
            {
                Intern(aktion);
                Intern(() => CurrentCell = zelle.Y < 0 || zelle.Y >= base.Rows.Count ? null : base.Rows[zelle.Y].Cells[zelle.X]);
            }
            finally { _halten--; }
        }

        protected override void OnCellDoubleClick(DataGridViewCellEventArgs e)
        {
            base.OnCellDoubleClick(e);
            // The row area is always Cell in this stub, even for a double-click on a row header.
            // That click arrives with column index -1 and a valid row index. Infragistics instead
            // reports the part of the row that was double-clicked, such as the row selector.
            if (e.RowIndex >= 0 && e.RowIndex < _sichtbar.Count)
                DoubleClickRow?.Invoke(this, new DoubleClickRowEventArgs(_sichtbar[e.RowIndex], RowArea.Cell));
        }

        protected override void OnCellClick(DataGridViewCellEventArgs e)
        {
            base.OnCellClick(e);
            if (e.RowIndex < 0 || e.RowIndex >= _sichtbar.Count || e.ColumnIndex < 0) return;
            UltraGridColumn col = SpalteZu(Columns[e.ColumnIndex]);
            if (col != null && col.Style == ColumnStyle.Button)
                ClickCellButton?.Invoke(this, new CellEventArgs(_sichtbar[e.RowIndex].Cells[col.Index]));
        }

        protected override void OnCellMouseClick(DataGridViewCellMouseEventArgs e)
        {
            base.OnCellMouseClick(e);
            if (e.RowIndex == -1 && e.ColumnIndex == -1 && e.Button == MouseButtons.Left
                && _layout.Override.RowSelectorHeaderStyle == RowSelectorHeaderStyle.ColumnChooserButton)
            {
                // This stub only raises the event and then shows no column chooser, unlike
                // Infragistics, which opens its column chooser after BeforeColumnChooserDisplayed
                // unless a handler cancels it. The event fires only for a left click on the
                // top-left header cell, row and column -1, and only while that cell is set up as
                // the column chooser button.
                BeforeColumnChooserDisplayed?.Invoke(this, new BeforeColumnChooserDisplayedEventArgs());
            }
        }

        protected override void OnColumnDisplayIndexChanged(DataGridViewColumnEventArgs e)
        {
            base.OnColumnDisplayIndexChanged(e);
            if (_intern == 0 && !_binden && AllowUserToOrderColumns) AfterColPosChanged?.Invoke(this, new AfterColPosChangedEventArgs(PosChanged.Moved));
        }

        /// <summary>Zellen einer Button-Spalte werden als Knopf gezeichnet.</summary>
        protected override void OnCellPainting(DataGridViewCellPaintingEventArgs e)
        {
            base.OnCellPainting(e);
            if (e.Handled || e.RowIndex < 0 || e.ColumnIndex < 0) return;
            UltraGridColumn col = SpalteZu(Columns[e.ColumnIndex]);
            if (col == null || col.Style != ColumnStyle.Button) return;
            e.PaintBackground(e.CellBounds, (e.State & DataGridViewElementStates.Selected) != 0);
            Rectangle r = Rectangle.Inflate(e.CellBounds, -2, -2);
            ControlPaint.DrawButton(e.Graphics, r, ButtonState.Normal);
            TextRenderer.DrawText(e.Graphics, Convert.ToString(e.FormattedValue), e.CellStyle.Font ?? Font, r, SystemColors.ControlText,
                                  TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            e.Handled = true;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) ListeBinden(null);
            base.Dispose(disposing);
        }

        #endregion

        private EventHandler _afterRowActivate;
        private UltraGridRow _zuletztAktiv;
        private int _halten;

        /// <summary>Eine andere Zeile ist aktiv geworden (durch Klick, Tastatur, Activate oder das Binden einer Datenquelle).</summary>
        public event EventHandler AfterRowActivate
        {
            add
            {
                if (_afterRowActivate == null) CurrentCellChanged += AktiveZeileGewechselt;
                _afterRowActivate += value;
            }
            remove { _afterRowActivate -= value; }
        }

        private void AktiveZeileGewechselt(object sender, EventArgs e)
        {
            if (_halten > 0) return;
            UltraGridRow row = _filterAktiv ? null : ActiveRow;
            // Ohne aktive Zeile wird die nächste wieder aktiviert, auch wenn es dieselbe ist
            if (row == null) _zuletztAktiv = null;
            if (row == null || row == _zuletztAktiv) return;
            _zuletztAktiv = row;
            _afterRowActivate?.Invoke(this, EventArgs.Empty);
        }
    }
}

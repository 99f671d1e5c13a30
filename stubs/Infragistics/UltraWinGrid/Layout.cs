// Stand-in für Infragistics (Infragistics.Win.UltraWinGrid): Layout und Override des UltraGrid. Werte mit einer
// passenden DataGridView-Eigenschaft wirken über UltraGrid.LayoutAnwenden, die übrigen behalten nur ihren Wert.
using System;
using System.Collections;
using System.Collections.Generic;
using Infragistics.Shared;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinGrid
{
    public static class Resources
    {
        public static ResourceCustomizer Customizer { get; } = new ResourceCustomizer();
    }

    public class GroupByBox
    {
        public bool Hidden { get; set; }
    }

    public class UltraGridLayout
    {
        private readonly UltraGrid _grid;
        private readonly AppearanceHalter _appearance;
        private readonly UltraGridOverride _override;
        private readonly RowScrollRegionsCollection _rowScrollRegions;
        private AutoFitStyle _autoFitStyle;
        private Scrollbars _scrollbars;

        internal UltraGridLayout(UltraGrid grid)
        {
            _grid = grid;
            _appearance = new AppearanceHalter(grid.LayoutAnwenden);
            _override = new UltraGridOverride(grid);
            _rowScrollRegions = new RowScrollRegionsCollection(grid);
            Bands = new BandsCollection();
        }

        internal UltraGrid Grid { get { return _grid; } }

        public Appearance Appearance { get { return _appearance.Wert; } set { _appearance.Wert = value; } }

        internal bool AppearanceGesetzt { get { return _appearance.IstGesetzt; } }

        public UltraGridOverride Override { get { return _override; } }

        public BandsCollection Bands { get; }

        public GroupByBox GroupByBox { get; } = new GroupByBox();

        public AutoFitStyle AutoFitStyle
        {
            get { return _autoFitStyle; }
            set { _autoFitStyle = value; _grid.LayoutAnwenden(); }
        }

        public Scrollbars Scrollbars
        {
            get { return _scrollbars; }
            set { _scrollbars = value; _grid.LayoutAnwenden(); }
        }

        /// <summary>
        /// In this stub, ColumnChooserEnabled only stores its value. In Infragistics it decides
        /// whether the user can open the column chooser.
        /// </summary>
        public DefaultableBoolean ColumnChooserEnabled { get; set; }

        /// <summary>
        /// In this stub, MaxColScrollRegions and MaxRowScrollRegions only store their values. In
        /// Infragistics they limit how many scroll regions the user can split the grid into. Here
        /// RowScrollRegions always holds the single region created in the constructor.
        /// </summary>
        public int MaxColScrollRegions { get; set; }

        public int MaxRowScrollRegions { get; set; }

        public ScrollBarLook ScrollBarLook { get; set; } = new ScrollBarLook();

        public ScrollBounds ScrollBounds { get; set; }

        public ScrollStyle ScrollStyle { get; set; }

        public ViewStyleBand ViewStyleBand { get; set; }

        public RowScrollRegionsCollection RowScrollRegions { get { return _rowScrollRegions; } }

        /// <summary>Passt die Spaltenbreiten an den Inhalt der sichtbaren Zeilen an.</summary>
        public void PerformAutoResizeColumns(bool sizeHiddenColumns, PerformAutoSizeType autoSizeType, bool includeHeader)
        {
            // The sizeHiddenColumns and autoSizeType arguments are ignored, and the stub always
            // measures the displayed cells. In Infragistics, sizeHiddenColumns decides whether
            // hidden columns are resized, and autoSizeType chooses which rows are measured.
            _grid.AutoResizeColumns(includeHeader ? System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
                                                  : System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCellsExceptHeader);
        }
    }

    public class UltraGridOverride
    {
        private readonly UltraGrid _grid;
        private readonly AppearanceHalter _activeRow, _header, _rowAlternate, _rowSelector, _selectedRow;
        private AllowAddNew _allowAddNew;
        private AllowColMoving _allowColMoving;
        private DefaultableBoolean _allowDelete, _allowUpdate, _cellMultiLine, _rowSelectors, _allowRowFiltering;
        private CellClickAction _cellClickAction;
        private HeaderClickAction _headerClickAction;
        private RowSizing _rowSizing;
        private FilterUIType _filterUIType;
        private RowSelectorHeaderStyle _rowSelectorHeaderStyle;

        internal UltraGridOverride(UltraGrid grid)
        {
            _grid = grid;
            _activeRow = new AppearanceHalter(grid.LayoutAnwenden);
            _header = new AppearanceHalter(grid.LayoutAnwenden);
            _rowAlternate = new AppearanceHalter(grid.LayoutAnwenden);
            _rowSelector = new AppearanceHalter(grid.LayoutAnwenden);
            _selectedRow = new AppearanceHalter(grid.LayoutAnwenden);
        }

        public Appearance ActiveRowAppearance { get { return _activeRow.Wert; } set { _activeRow.Wert = value; } }
        public Appearance HeaderAppearance { get { return _header.Wert; } set { _header.Wert = value; } }
        public Appearance RowAlternateAppearance { get { return _rowAlternate.Wert; } set { _rowAlternate.Wert = value; } }
        public Appearance RowSelectorAppearance { get { return _rowSelector.Wert; } set { _rowSelector.Wert = value; } }
        public Appearance SelectedRowAppearance { get { return _selectedRow.Wert; } set { _selectedRow.Wert = value; } }

        internal AppearanceHalter ActiveRowHalter { get { return _activeRow; } }
        internal AppearanceHalter HeaderHalter { get { return _header; } }
        internal AppearanceHalter RowAlternateHalter { get { return _rowAlternate; } }
        internal AppearanceHalter RowSelectorHalter { get { return _rowSelector; } }
        internal AppearanceHalter SelectedRowHalter { get { return _selectedRow; } }

        public AllowAddNew AllowAddNew { get { return _allowAddNew; } set { _allowAddNew = value; _grid.LayoutAnwenden(); } }
        public AllowColMoving AllowColMoving { get { return _allowColMoving; } set { _allowColMoving = value; _grid.LayoutAnwenden(); } }
        public AllowColSwapping AllowColSwapping { get; set; }
        public DefaultableBoolean AllowDelete { get { return _allowDelete; } set { _allowDelete = value; _grid.LayoutAnwenden(); } }
        public DefaultableBoolean AllowUpdate { get { return _allowUpdate; } set { _allowUpdate = value; _grid.LayoutAnwenden(); } }
        public DefaultableBoolean AllowRowFiltering { get { return _allowRowFiltering; } set { _allowRowFiltering = value; _grid.LayoutAnwenden(); } }
        public CellClickAction CellClickAction { get { return _cellClickAction; } set { _cellClickAction = value; _grid.LayoutAnwenden(); } }
        public DefaultableBoolean CellMultiLine { get { return _cellMultiLine; } set { _cellMultiLine = value; _grid.LayoutAnwenden(); } }
        public HeaderClickAction HeaderClickAction { get { return _headerClickAction; } set { _headerClickAction = value; _grid.LayoutAnwenden(); } }
        public DefaultableBoolean RowSelectors { get { return _rowSelectors; } set { _rowSelectors = value; _grid.LayoutAnwenden(); } }
        public RowSizing RowSizing { get { return _rowSizing; } set { _rowSizing = value; _grid.LayoutAnwenden(); } }
        public FilterUIType FilterUIType { get { return _filterUIType; } set { _filterUIType = value; _grid.LayoutAnwenden(); } }
        public RowSelectorHeaderStyle RowSelectorHeaderStyle { get { return _rowSelectorHeaderStyle; } set { _rowSelectorHeaderStyle = value; _grid.LayoutAnwenden(); } }

        public FilterOperandDropDownItems FilterOperandDropDownItems { get; set; }
        public FilterOperandStyle FilterOperandStyle { get; set; }
        public FilterOperatorDefaultValue FilterOperatorDefaultValue { get; set; }
        public FilterOperatorDropDownItems FilterOperatorDropDownItems { get; set; }
        public FilterOperatorLocation FilterOperatorLocation { get; set; }
        /// <summary>Liefert das Filtermenü der Spaltenköpfe.</summary>
        public Infragistics.Win.SupportDialogs.FilterUIProvider.UltraGridFilterUIProvider FilterUIProvider { get; set; }
        public RowFilterAction RowFilterAction { get; set; }
        /// <summary>
        /// In this stub, the SelectType properties only store their values. In Infragistics they
        /// control whether cells, columns and rows can be selected singly, extended or not at all.
        /// </summary>
        public SelectType SelectTypeCell { get; set; }
        public SelectType SelectTypeCol { get; set; }
        public SelectType SelectTypeRow { get; set; }
    }

    /// <summary>Eine sichtbare Zeile eines Bildlaufbereichs.</summary>
    public class VisibleRow
    {
        internal VisibleRow(UltraGridRow row) { Row = row; }

        public UltraGridRow Row { get; }
    }

    public class VisibleRowsCollection : IEnumerable
    {
        private readonly List<VisibleRow> _liste;

        internal VisibleRowsCollection(List<VisibleRow> liste) { _liste = liste; }

        public VisibleRow this[int index] { get { return _liste[index]; } }

        public IEnumerator GetEnumerator() { return _liste.GetEnumerator(); }
    }

    /// <summary>Der Bildlaufbereich der Zeilen; hier einer für das ganze Raster.</summary>
    public class RowScrollRegion
    {
        private readonly UltraGrid _grid;

        internal RowScrollRegion(UltraGrid grid) { _grid = grid; }

        /// <summary>Die sichtbaren Zeilen in Anzeigereihenfolge, die Filterzeile (falls gezeigt) zuerst.</summary>
        public VisibleRowsCollection VisibleRows
        {
            get
            {
                List<VisibleRow> liste = new List<VisibleRow>();
                foreach (UltraGridRow row in _grid.SichtbareZeilen()) liste.Add(new VisibleRow(row));
                return new VisibleRowsCollection(liste);
            }
        }
    }

    public class RowScrollRegionsCollection : IEnumerable
    {
        private readonly List<RowScrollRegion> _liste = new List<RowScrollRegion>();

        internal RowScrollRegionsCollection(UltraGrid grid) { _liste.Add(new RowScrollRegion(grid)); }

        public RowScrollRegion this[int index] { get { return _liste[index]; } }

        public IEnumerator GetEnumerator() { return _liste.GetEnumerator(); }
    }
}

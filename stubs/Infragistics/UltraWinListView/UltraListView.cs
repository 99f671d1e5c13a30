// Stand-in für Infragistics (Infragistics.Win.UltraWinListView): UltraListView ist ein WinForms-ListView mit
// Kontrollkästchen, UltraListViewItem ein ListViewItem mit Schlüssel (Name) und Appearance.
using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinListView
{
    public enum UltraListViewStyle { Default, List, Tile }

    public enum CheckBoxStyle { Default, CheckBox }

    public enum SelectionType { Default, Single }

    public delegate void ItemActivatingEventHandler(object sender, ItemActivatingEventArgs e);

    public delegate void ItemCheckStateChangedEventHandler(object sender, ItemCheckStateChangedEventArgs e);

    /// <summary>Ein Eintrag wird gleich aktiv; Cancel verhindert es.</summary>
    public class ItemActivatingEventArgs : System.ComponentModel.CancelEventArgs
    {
        public ItemActivatingEventArgs(UltraListViewItem item) { Item = item; }

        public UltraListViewItem Item { get; }
    }

    public class ItemCheckStateChangedEventArgs : EventArgs
    {
        public ItemCheckStateChangedEventArgs(UltraListViewItem item) { Item = item; }

        public UltraListViewItem Item { get; }
    }

    public class UltraListViewItem : ListViewItem
    {
        private readonly AppearanceHalter _appearance;

        public UltraListViewItem(object value, object[] subItemValues, Appearance appearance)
            : base(value == null ? string.Empty : value.ToString())
        {
            _appearance = new AppearanceHalter(AppearanceAnwenden);
            if (subItemValues != null)
                foreach (object wert in subItemValues) SubItems.Add(wert == null ? string.Empty : wert.ToString());
            if (appearance != null) Appearance = appearance;
        }

        public string Key { get { return Name; } internal set { Name = value ?? string.Empty; } }

        public CheckState CheckState
        {
            get { return Checked ? CheckState.Checked : CheckState.Unchecked; }
            // Setting Indeterminate stores Unchecked here, because the check box is the two-state
            // ListViewItem.Checked; the Infragistics item keeps an Indeterminate state.
            set { Checked = value == CheckState.Checked; }
        }

        public Appearance Appearance { get { return _appearance.Wert; } set { _appearance.Wert = value; } }

        /// <summary>Macht den Eintrag zum aktiven (fokussiert und gewählt).</summary>
        public void Activate()
        {
            Selected = true;
            Focused = true;
        }

        /// <summary>
        /// Only the back color, fore color and font reach the item here; the appearance's Image and
        /// alignment stay unused, whereas Infragistics draws an item's image and aligns its text.
        /// </summary>
        internal void AppearanceAnwenden()
        {
            Appearance a = _appearance.Wert;
            if (!a.BackColor.IsEmpty) BackColor = a.BackColor;
            if (!a.ForeColor.IsEmpty) ForeColor = a.ForeColor;
            Font basis = ListView != null ? ListView.Font : Font;
            if (a.FontData.IstGesetzt && basis != null) Font = a.FontData.Schrift(basis);
        }
    }

    /// <summary>Die Einträge einer UltraListView (über dem ListView.Items der Basisklasse).</summary>
    public class UltraListViewItemsCollection : IEnumerable
    {
        private readonly UltraListView _besitzer;

        internal UltraListViewItemsCollection(UltraListView besitzer) { _besitzer = besitzer; }

        private ListView.ListViewItemCollection Basis { get { return ((ListView)_besitzer).Items; } }

        public int Count { get { return Basis.Count; } }

        public UltraListViewItem this[int index] { get { return (UltraListViewItem)Basis[index]; } }

        /// <summary>Eintrag mit dem Schlüssel; null, wenn es keinen gibt (ein Eintrag ohne Schlüssel hat keinen, auch nicht "").</summary>
        public UltraListViewItem this[string key]
        {
            get
            {
                if (string.IsNullOrEmpty(key)) return null;
                foreach (UltraListViewItem item in Basis) if (item.Key == key) return item;
                return null;
            }
        }

        /// <summary>Neuer Eintrag mit Schlüssel; der Wert ist sein Text.</summary>
        public UltraListViewItem Add(string key, object value)
        {
            UltraListViewItem item = new UltraListViewItem(value, null, null) { Key = key };
            Basis.Add(item);
            item.AppearanceAnwenden();
            return item;
        }

        public void AddRange(UltraListViewItem[] items)
        {
            Basis.AddRange(items);
            foreach (UltraListViewItem item in items) item.AppearanceAnwenden();
        }

        public void Clear() { Basis.Clear(); }

        /// <summary>Setzt alle Einträge auf den Zustand.</summary>
        public void SetCheckState(CheckState checkState)
        {
            foreach (UltraListViewItem item in Basis) item.CheckState = checkState;
        }

        public IEnumerator GetEnumerator() { return Basis.GetEnumerator(); }
    }

    public class UltraListViewItemSettings
    {
        private readonly UltraListView _besitzer;
        private DefaultableBoolean _allowEdit;
        private SelectionType _selectionType;

        internal UltraListViewItemSettings(UltraListView besitzer) { _besitzer = besitzer; }

        /// <summary>
        /// ActiveAppearance and SelectedAppearance are only stored; no item is painted with them,
        /// whereas Infragistics draws the active and selected items with these appearances.
        /// </summary>
        public Appearance ActiveAppearance { get; set; }

        public Appearance SelectedAppearance { get; set; }

        public DefaultableBoolean AllowEdit
        {
            get { return _allowEdit; }
            set { _allowEdit = value; _besitzer.LabelEdit = value == DefaultableBoolean.True; }
        }

        public SelectionType SelectionType
        {
            get { return _selectionType; }
            set { _selectionType = value; _besitzer.MultiSelect = value != SelectionType.Single; }
        }
    }

    public class UltraListViewListSettings
    {
        private readonly UltraListView _besitzer;
        private CheckBoxStyle _checkBoxStyle;
        private bool _multiColumn = true;

        internal UltraListViewListSettings(UltraListView besitzer) { _besitzer = besitzer; }

        public CheckBoxStyle CheckBoxStyle
        {
            get { return _checkBoxStyle; }
            set { _checkBoxStyle = value; _besitzer.CheckBoxes = value == CheckBoxStyle.CheckBox; }
        }

        /// <summary>
        /// Only stored; item images are never sized by it here, unlike in the Infragistics list.
        /// </summary>
        public Size ImageSize { get; set; }

        /// <summary>Einträge in mehreren Spalten (sonst untereinander in einer Spalte).</summary>
        public bool MultiColumn
        {
            get { return _multiColumn; }
            set { _multiColumn = value; _besitzer.AnsichtSetzen(); }
        }
    }

    public class UltraListView : ListView, System.ComponentModel.ISupportInitialize
    {
        private readonly AppearanceHalter _appearance;
        private readonly UltraListViewItemsCollection _items;
        private readonly UltraListViewItemSettings _itemSettings;
        private readonly UltraListViewListSettings _viewSettingsList;
        private readonly ScrollBarLook _scrollBarLook = new ScrollBarLook();
        private UltraListViewStyle _view;
        private bool _zuruecknehmen;

        public UltraListView()
        {
            _appearance = new AppearanceHalter(() => _appearance.Wert.AnwendenAuf(this, null));
            _items = new UltraListViewItemsCollection(this);
            _itemSettings = new UltraListViewItemSettings(this);
            _viewSettingsList = new UltraListViewListSettings(this);
            HideSelection = false;
            AnsichtSetzen();
        }

        /// <summary>Mehrspaltig als Liste, sonst als eine Spalte ohne Kopf (Details).</summary>
        internal void AnsichtSetzen()
        {
            if (_viewSettingsList == null) return;
            if (_viewSettingsList.MultiColumn)
            {
                base.View = System.Windows.Forms.View.List;
                return;
            }
            if (Columns.Count == 0) Columns.Add(string.Empty);
            HeaderStyle = ColumnHeaderStyle.None;
            base.View = System.Windows.Forms.View.Details;
            Columns[0].Width = Math.Max(20, ClientSize.Width - SystemInformation.VerticalScrollBarWidth - 4);
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            if (_viewSettingsList != null && !_viewSettingsList.MultiColumn && Columns.Count > 0) Columns[0].Width = Math.Max(20, ClientSize.Width - SystemInformation.VerticalScrollBarWidth - 4);
        }

        public Appearance Appearance { get { return _appearance.Wert; } set { _appearance.Wert = value; } }

        public new UltraListViewItemsCollection Items { get { return _items; } }

        public UltraListViewItemSettings ItemSettings { get { return _itemSettings; } }

        public UltraListViewListSettings ViewSettingsList { get { return _viewSettingsList; } }

        public ScrollBarLook ScrollBarLook { get { return _scrollBarLook; } }

        /// <summary>Ansicht; beide Arten zeigen hier die Einträge als Liste.</summary>
        public new UltraListViewStyle View
        {
            get { return _view; }
            // Only stored: setting Tile changes no layout, while the Infragistics control lays the
            // items out as tiles.
            set { _view = value; }
        }

        /// <summary>Der aktive (fokussierte oder sonst gewählte) Eintrag.</summary>
        public UltraListViewItem ActiveItem
        {
            get
            {
                if (FocusedItem != null && FocusedItem.Selected) return (UltraListViewItem)FocusedItem;
                return SelectedItems.Count > 0 ? (UltraListViewItem)SelectedItems[0] : null;
            }
        }

        public event ItemActivatingEventHandler ItemActivating;

        public event ItemCheckStateChangedEventHandler ItemCheckStateChanged;

        /// <summary>Ein neu gewählter Eintrag wird aktiv, wenn ItemActivating es nicht abbricht.</summary>
        protected override void OnItemSelectionChanged(ListViewItemSelectionChangedEventArgs e)
        {
            // Raised for each item that becomes selected, not only when the active item changes as
            // in Infragistics; on Cancel the item is deselected again and the base selection event
            // is not raised.
            if (!_zuruecknehmen && e.IsSelected && e.Item is UltraListViewItem)
            {
                ItemActivatingEventArgs args = new ItemActivatingEventArgs((UltraListViewItem)e.Item);
                ItemActivating?.Invoke(this, args);
                if (args.Cancel)
                {
                    _zuruecknehmen = true;
                    try { e.Item.Selected = false; }
                    finally { _zuruecknehmen = false; }
                    return;
                }
            }
            base.OnItemSelectionChanged(e);
        }

        protected override void OnItemChecked(ItemCheckedEventArgs e)
        {
            base.OnItemChecked(e);
            if (e.Item is UltraListViewItem)
                ItemCheckStateChanged?.Invoke(this, new ItemCheckStateChangedEventArgs((UltraListViewItem)e.Item));
        }

        void System.ComponentModel.ISupportInitialize.BeginInit() { }

        void System.ComponentModel.ISupportInitialize.EndInit() { }
    }
}

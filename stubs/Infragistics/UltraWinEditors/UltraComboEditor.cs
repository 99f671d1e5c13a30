// Stand-in für Infragistics (Infragistics.Win.UltraWinEditors.UltraComboEditor): eine WinForms-ComboBox,
// deren Einträge ValueListItems (Datenwert + Anzeigetext) sind; Value ist der Datenwert des gewählten Eintrags.
using System;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraComboEditor : ComboBox, System.ComponentModel.ISupportInitialize
    {
        private readonly AppearanceHalter _appearance;
        private readonly ValueList _valueList = new ValueList();
        private DropDownStyle _dropDownStyle;
        private int _dropDownListWidth;

        public UltraComboEditor()
        {
            _appearance = new AppearanceHalter(() => _appearance.Wert.AnwendenAuf(this, null));
            _valueList.ValueListItems.Geaendert += (s, e) => EintraegeUebernehmen();
        }

        public Appearance Appearance { get { return _appearance.Wert; } set { _appearance.Wert = value; } }

        /// <summary>Darstellung der Einträge der Liste (ohne sichtbare Wirkung hier).</summary>
        public Appearance ItemAppearance { get; set; }

        /// <summary>
        /// DisplayStyle is only stored, and the box keeps the plain ComboBox look, whereas
        /// Infragistics picks its drawing style from it.
        /// </summary>
        public EmbeddableElementDisplayStyle DisplayStyle { get; set; }

        public new ValueListItemsCollection Items { get { return _valueList.ValueListItems; } }

        public ValueList ValueList { get { return _valueList; } }

        /// <summary>Der gewählte Eintrag.</summary>
        public new ValueListItem SelectedItem
        {
            get { return base.SelectedItem as ValueListItem; }
            set { base.SelectedItem = value; }
        }

        public new DropDownStyle DropDownStyle
        {
            get { return _dropDownStyle; }
            set
            {
                _dropDownStyle = value;
                base.DropDownStyle = value == DropDownStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
            }
        }

        /// <summary>Breite der aufgeklappten Liste (0: so breit wie das Feld).</summary>
        public int DropDownListWidth
        {
            get { return _dropDownListWidth; }
            set
            {
                _dropDownListWidth = value;
                if (value > 0) DropDownWidth = value;
            }
        }

        /// <summary>Datenwert des gewählten Eintrags; ein Wert ohne passenden Eintrag wählt keinen (Value ist dann null).</summary>
        public object Value
        {
            get
            {
                ValueListItem item = SelectedItem;
                return item != null ? item.DataValue : null;
            }
            set
            {
                int index = -1;
                for (int i = 0; i < Items.Count && value != null; i++)
                {
                    if (Gleich(Items[i].DataValue, value)) { index = i; break; }
                }
                SelectedIndex = index;
            }
        }

        /// <summary>Vergleicht Datenwerte auch über Typgrenzen (int aus dem Designer, decimal aus der Datenbank).</summary>
        private static bool Gleich(object a, object b)
        {
            if (a == null || b == null) return a == b;
            if (a.Equals(b)) return true;
            if (a is IConvertible && b is IConvertible && !(a is string) && !(b is string))
            {
                try { return Convert.ToDecimal(a) == Convert.ToDecimal(b); }
                catch (Exception) { return false; }
            }
            return string.Equals(a.ToString().Trim(), b.ToString().Trim(), StringComparison.Ordinal);
        }

        private void EintraegeUebernehmen()
        {
            object gewaehlt = SelectedItem;
            BeginUpdate();
            base.Items.Clear();
            foreach (ValueListItem item in _valueList.ValueListItems) base.Items.Add(item);
            EndUpdate();
            int index = gewaehlt == null ? -1 : base.Items.IndexOf(gewaehlt);
            if (index >= 0) SelectedIndex = index;
        }

        void System.ComponentModel.ISupportInitialize.BeginInit() { }

        void System.ComponentModel.ISupportInitialize.EndInit() { }
    }
}

// Stand-in für Infragistics (Infragistics.Win.UltraWinEditors.UltraOptionSet): ein WinForms-FlowLayoutPanel
// mit einem RadioButton je Eintrag; Value ist der Datenwert des gewählten Eintrags.
using System;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraOptionSet : FlowLayoutPanel, System.ComponentModel.ISupportInitialize
    {
        private readonly ValueListItemsCollection _items = new ValueListItemsCollection();
        private int _checkedIndex = -1;

        public UltraOptionSet()
        {
            _items.Geaendert += (s, e) => KnoepfeAnlegen();
        }

        public ValueListItemsCollection Items { get { return _items; } }

        /// <summary>Gewählter Eintrag (-1: keiner).</summary>
        public int CheckedIndex
        {
            get { return _checkedIndex; }
            set
            {
                int neu = value >= 0 && value < _items.Count ? value : -1;
                if (neu == _checkedIndex) return;
                _checkedIndex = neu;
                for (int i = 0; i < Controls.Count; i++) ((RadioButton)Controls[i]).Checked = i == neu;
                ValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public ValueListItem CheckedItem { get { return _checkedIndex < 0 ? null : _items[_checkedIndex]; } }

        /// <summary>Datenwert des gewählten Eintrags; ein Wert ohne passenden Eintrag wählt keinen.</summary>
        public object Value
        {
            get { return CheckedItem == null ? null : CheckedItem.DataValue; }
            set
            {
                int index = -1;
                for (int i = 0; i < _items.Count && value != null; i++)
                {
                    object daten = _items[i].DataValue;
                    if (daten != null && (daten.Equals(value) || daten.ToString().Trim() == value.ToString().Trim())) { index = i; break; }
                }
                CheckedIndex = index;
            }
        }

        public event EventHandler ValueChanged;

        private void KnoepfeAnlegen()
        {
            SuspendLayout();
            Controls.Clear();
            for (int i = 0; i < _items.Count; i++)
            {
                int index = i;
                RadioButton rb = new RadioButton { Text = _items[i].DisplayText, AutoSize = true, Checked = i == _checkedIndex };
                rb.CheckedChanged += (s, e) => { if (rb.Checked) CheckedIndex = index; };
                Controls.Add(rb);
            }
            if (_checkedIndex >= _items.Count) _checkedIndex = -1;
            ResumeLayout();
        }

        void System.ComponentModel.ISupportInitialize.BeginInit() { }

        void System.ComponentModel.ISupportInitialize.EndInit() { }
    }
}

// Stand-in für Infragistics (Infragistics.Win: ValueList, ValueListItem, ValueListItemsCollection).
// Eigener Code aus den Aufrufern geschrieben: die Einträge eines Auswahlfelds mit Datenwert und Anzeigetext.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Infragistics.Win
{
    public enum ValueListDisplayStyle { Default, DisplayTextAndDataValue, DisplayTextAndPicture }

    /// <summary>Ein Eintrag: Datenwert und Anzeigetext (ohne Text wird der Datenwert gezeigt).</summary>
    public class ValueListItem
    {
        private object _dataValue;
        private string _displayText;

        public ValueListItem() { }

        internal ValueListItem(object dataValue, string displayText)
        {
            _dataValue = dataValue;
            _displayText = displayText;
        }

        public object DataValue { get { return _dataValue; } set { _dataValue = value; } }

        public string DisplayText
        {
            get { return _displayText ?? (_dataValue == null ? string.Empty : _dataValue.ToString()); }
            set { _displayText = value; }
        }

        public override string ToString() { return DisplayText; }
    }

    /// <summary>Die Einträge einer ValueList; jede Änderung wird dem Besitzer gemeldet.</summary>
    public class ValueListItemsCollection : IEnumerable
    {
        private readonly List<ValueListItem> _liste = new List<ValueListItem>();

        internal event EventHandler Geaendert;

        private void Melden() { Geaendert?.Invoke(this, EventArgs.Empty); }

        public int Count { get { return _liste.Count; } }

        internal ValueListItem this[int index] { get { return _liste[index]; } }

        public ValueListItem Add(object dataValue)
        {
            return Add(dataValue, null);
        }

        public ValueListItem Add(object dataValue, string displayText)
        {
            ValueListItem item = new ValueListItem(dataValue, displayText);
            _liste.Add(item);
            Melden();
            return item;
        }

        public void AddRange(ValueListItem[] items)
        {
            _liste.AddRange(items);
            Melden();
        }

        public void Clear()
        {
            _liste.Clear();
            Melden();
        }

        public IEnumerator GetEnumerator() { return _liste.GetEnumerator(); }
    }

    /// <summary>Liste der Einträge eines Auswahlfelds mit ihrer Anzeigeart.</summary>
    public class ValueList
    {
        private readonly ValueListItemsCollection _items;

        /// <summary>
        /// The parameterless constructor is internal here, unlike Infragistics, where new
        /// ValueList() is public.
        /// </summary>
        internal ValueList() : this(new ValueListItemsCollection()) { }

        internal ValueList(ValueListItemsCollection items) { _items = items; }

        /// <summary>
        /// ValueListItems is internal in this stub, so only code in the same assembly can reach the
        /// items, whereas Infragistics exposes it as a public property.
        /// </summary>
        internal ValueListItemsCollection ValueListItems { get { return _items; } }

        public ValueListDisplayStyle DisplayStyle { get; set; }
    }
}

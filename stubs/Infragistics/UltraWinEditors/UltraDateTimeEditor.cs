// Stand-in für Infragistics (Infragistics.Win.UltraWinEditors.UltraDateTimeEditor): ein WinForms-DateTimePicker,
// der auch leer sein kann (Value = null zeigt ein leeres Feld).
using System;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraDateTimeEditor : DateTimePicker
    {
        private bool _leer;
        private bool _setzt;
        private DateTimePickerFormat _format = DateTimePickerFormat.Short;
        private string _customFormat;

        /// <summary>Das Datum (auch wenn das Feld leer gezeigt wird).</summary>
        public DateTime DateTime
        {
            get { return base.Value; }
            set { Value = value; }
        }

        /// <summary>Das Datum als Objekt; null (oder DBNull) leert das Feld.</summary>
        public new object Value
        {
            get { return _leer ? null : base.Value; }
            set
            {
                _setzt = true;
                try
                {
                    if (value == null || value == DBNull.Value)
                    {
                        if (!_leer)
                        {
                            _format = Format;
                            _customFormat = CustomFormat;
                            _leer = true;
                            Format = DateTimePickerFormat.Custom;
                            CustomFormat = " ";
                        }
                        return;
                    }
                    Fuellen();
                    base.Value = Convert.ToDateTime(value);
                }
                finally { _setzt = false; }
            }
        }

        private void Fuellen()
        {
            if (!_leer) return;
            _leer = false;
            CustomFormat = _customFormat;
            Format = _format;
        }

        /// <summary>Eine Eingabe des Benutzers füllt ein leeres Feld wieder.</summary>
        protected override void OnValueChanged(EventArgs eventargs)
        {
            if (!_setzt) Fuellen();
            base.OnValueChanged(eventargs);
        }

        /// <summary>Der DateTimePicker markiert seine Teile selbst; es gibt keine Textauswahl.</summary>
        public void SelectAll() { }

        /// <summary>Länge der Textauswahl: ein DateTimePicker hat keine.</summary>
        public int SelectionLength { get { return 0; } }
    }
}

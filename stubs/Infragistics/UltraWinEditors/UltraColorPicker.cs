// Stand-in für Infragistics (Infragistics.Win.UltraWinEditors.UltraColorPicker): ein WinForms-Button, der die
// gewählte Farbe zeigt und beim Klick einen ColorDialog öffnet; Value ist die Farbe (oder null).
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraColorPicker : Button
    {
        private object _value;

        /// <summary>Die gewählte Farbe (Color) oder null.</summary>
        public object Value
        {
            get { return _value; }
            set
            {
                _value = value;
                if (value is Color)
                {
                    Color farbe = (Color)value;
                    BackColor = farbe.A < 255 ? Color.FromArgb(255, farbe) : farbe;
                    Text = farbe.IsNamedColor ? farbe.Name : farbe.R + "; " + farbe.G + "; " + farbe.B;
                }
                else
                {
                    BackColor = SystemColors.Control;
                    Text = string.Empty;
                }
            }
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            using (ColorDialog dlg = new ColorDialog())
            {
                if (_value is Color) dlg.Color = (Color)_value;
                if (dlg.ShowDialog(FindForm()) == DialogResult.OK) Value = dlg.Color;
            }
        }
    }
}

// Stand-in für Infragistics (Infragistics.Win.UltraWinEditors.UltraCheckEditor): eine WinForms-CheckBox mit Appearance.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraCheckEditor : CheckBox, System.ComponentModel.ISupportInitialize
    {
        private readonly AppearanceHalter _appearance;

        public UltraCheckEditor()
        {
            _appearance = new AppearanceHalter(() => _appearance.Wert.AnwendenAuf(this, null));
        }

        public Appearance Appearance { get { return _appearance.Wert; } set { _appearance.Wert = value; } }

        /// <summary>Hintergrundfarbe des Editors; hier die des Kästchens.</summary>
        public Color BackColorInternal
        {
            get { return BackColor; }
            set { Infragistics.Win.Appearance.HintergrundSetzen(this, value); }
        }

        /// <summary>Art des Häkchens (ohne sichtbare Wirkung hier).</summary>
        public CheckBoxGlyphInfo GlyphInfo { get; set; }

        /// <summary>Der Wert als bool (null gilt als nicht angekreuzt).</summary>
        public object Value
        {
            get { return Checked; }
            set { Checked = value != null && value != DBNull.Value && Convert.ToBoolean(value); }
        }

        void System.ComponentModel.ISupportInitialize.BeginInit() { }

        void System.ComponentModel.ISupportInitialize.EndInit() { }
    }
}

// Stand-in für Infragistics (Infragistics.Win.Misc.UltraGroupBox): eine WinForms-GroupBox mit Appearance.
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public enum GroupBoxBorderStyle { Default, HeaderSolid }

    public enum GroupBoxViewStyle { Default, Office2003, Office2007, VisualStudio2005 }

    public class UltraGroupBox : GroupBox, ISupportInitialize
    {
        private readonly AppearanceHalter _appearance;

        public UltraGroupBox()
        {
            _appearance = new AppearanceHalter(() => _appearance.Wert.AnwendenAuf(this, null));
        }

        public Appearance Appearance { get { return _appearance.Wert; } set { _appearance.Wert = value; } }

        /// <summary>
        /// BorderStyle is only stored, and the stub always draws a plain GroupBox, whereas
        /// Infragistics draws the border by this style.
        /// </summary>
        public GroupBoxBorderStyle BorderStyle { get; set; }

        public GroupBoxViewStyle ViewStyle { get; set; }

        void ISupportInitialize.BeginInit() { }

        void ISupportInitialize.EndInit() { }
    }
}

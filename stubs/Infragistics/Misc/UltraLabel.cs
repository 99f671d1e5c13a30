// Stand-in für Infragistics (Infragistics.Win.Misc.UltraLabel): ein WinForms-Label mit Appearance.
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public class UltraLabel : Label
    {
        private readonly AppearanceHalter _appearance;
        private UIElementBorderStyle _rahmenAussen;

        public UltraLabel()
        {
            _appearance = new AppearanceHalter(() => _appearance.Wert.AnwendenAuf(this, null));
        }

        public Appearance Appearance { get { return _appearance.Wert; } set { _appearance.Wert = value; } }

        /// <summary>Zeilenumbruch; ein WinForms-Label bricht ohne AutoSize ohnehin um.</summary>
        public bool WrapText { get; set; }

        public UIElementBorderStyle BorderStyleOuter
        {
            get { return _rahmenAussen; }
            set
            {
                _rahmenAussen = value;
                BorderStyle = value == UIElementBorderStyle.Solid ? System.Windows.Forms.BorderStyle.FixedSingle
                            : value == UIElementBorderStyle.Default ? System.Windows.Forms.BorderStyle.None
                            : System.Windows.Forms.BorderStyle.Fixed3D;
            }
        }

        /// <summary>
        /// BorderStyleInner is only stored and has no visible effect, whereas Infragistics draws an
        /// inner border by it.
        /// </summary>
        public UIElementBorderStyle BorderStyleInner { get; set; }
    }
}

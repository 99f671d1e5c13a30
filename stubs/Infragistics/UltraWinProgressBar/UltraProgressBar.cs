// Stand-in für Infragistics (Infragistics.Win.UltraWinProgressBar.UltraProgressBar): eine WinForms-ProgressBar.
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinProgressBar
{
    public enum ProgressBarStyle { Default, Continuous }

    public class UltraProgressBar : ProgressBar
    {
        private ProgressBarStyle _style;

        /// <summary>
        /// Only stored; unlike Infragistics, the border drawn never changes.
        /// </summary>
        public UIElementBorderStyle BorderStyle { get; set; }

        public new ProgressBarStyle Style
        {
            get { return _style; }
            set
            {
                _style = value;
                base.Style = value == ProgressBarStyle.Continuous ? System.Windows.Forms.ProgressBarStyle.Continuous : System.Windows.Forms.ProgressBarStyle.Blocks;
            }
        }

        /// <summary>Zeigt den Fortschritt als Text; eine WinForms-ProgressBar zeigt keinen.</summary>
        public bool TextVisible { get; set; }
    }
}

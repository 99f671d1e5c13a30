// Stand-in für Infragistics (Infragistics.Win.UltraWinEditors.UltraTextEditor): eine WinForms-TextBox.
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public class UltraTextEditor : TextBox
    {
    }
}

using System.Windows.Forms;

namespace ZENLAVIO
{
    /// <summary>
    /// Hinweis zum Eingabeformat der Filterfelder.
    /// </summary>
    public partial class formZENLAVIOinfoFormat : Form
    {
        public formZENLAVIOinfoFormat()
        {
            InitializeComponent();
        }
    }
}

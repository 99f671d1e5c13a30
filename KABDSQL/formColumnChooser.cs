using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinListView;

namespace KABDSQL
{
    /// <summary>
    /// Spalten-Auswahl der Bedienerliste, die formKABDSQL statt der des Grids öffnet: eine Zeile je
    /// Spalte, angehakt heißt sichtbar. Jede Änderung blendet die Spalte in der Liste sofort ein oder aus.
    /// </summary>
    public partial class formColumnChooser : Form
    {
        private formKABDSQL _form;

        /// <param name="GridVisible">je Spalte des Grids: [i, 0] Schlüssel, [i, 1] ausgeblendet</param>
        public formColumnChooser(object[,] GridVisible, formKABDSQL form)
        {
            _form = form;
            InitializeComponent();

            for (int i = 0; i < GridVisible.GetLength(0); i++)
            {
                UltraListViewItem item = ulvSpalten.Items.Add(GridVisible[i, 0].ToString(), GridVisible[i, 0]);
                item.CheckState = Convert.ToBoolean(GridVisible[i, 1]) ? CheckState.Unchecked : CheckState.Checked;
            }
        }

        private void ulvSpalten_ItemCheckStateChanged(object sender, ItemCheckStateChangedEventArgs e)
        {
            _form.ultraGrid1.DisplayLayout.Bands[0].Columns[e.Item.Key].Hidden = e.Item.CheckState != CheckState.Checked;
        }

        private void ubtnOK_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}

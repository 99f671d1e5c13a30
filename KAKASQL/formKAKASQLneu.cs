/*
 * Collects the short name, description and second line for a copied card in a modal form. After
 * the form closes, the caller reads sKurzbez, sBezeichnung and sZeile2, and an empty sKurzbez
 * means the copy was cancelled.
 */
using System;
using System.Windows.Forms;
using kalog;

namespace KAKASQL
{
    /// <summary>
    /// Neue Karte beim Duplizieren: Kurzbezeichnung, Bezeichnung und Zeile 2 der Kopie. Abbrechen
    /// gibt eine leere Kurzbezeichnung zurück.
    /// </summary>
    public partial class formKAKASQLneu : Form
    {
        public string sKurzbez;
        public string sBezeichnung = string.Empty;
        public string sZeile2 = string.Empty;
        public bool bRefresh = false;

        public formKAKASQLneu(string Kurzbez)
        {
            InitializeComponent();
            lblKurzbezAlt.Text = "Kopie von Karte " + Kurzbez;
            // sKurzbez starts empty, so closing the window any way other than OK also reads as a
            // cancel to the caller.
            sKurzbez = string.Empty;
        }

        private void ubtnOK_Click(object sender, EventArgs e)
        {
            if (xtbKurzbez.Text.Trim() == string.Empty)
            {
                formKAKASQL.help.log.Show_MessageBox(clsKalog.enumTabellen.kakasql, "Bitte Kurzbezeichnung eingeben", MessageBoxButtons.OK);
                xtbKurzbez.Focus();
                return;
            }
            sKurzbez = xtbKurzbez.Text.Trim();
            sBezeichnung = tbBezeichnung.Text;
            sZeile2 = xtbZeile2.Text;
            Close();
        }

        private void ubtnAbbrechen_Click(object sender, EventArgs e)
        {
            sKurzbez = string.Empty;
            Close();
        }
    }
}

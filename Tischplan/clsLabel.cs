/*
 * An auto-sizing, transparent label that adds itself to a room's panel on construction and
 * remembers the owning clsRaum. Bold switches between regular and bold at the same font and size.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Tischplan
{
    class clsLabel : Label
    {
        private int iID;
        private clsRaum raum;
        private clsRaumPanel _panelTisch;
        /// <summary>
        /// Starts false, which matches the regular font set in the constructor.
        /// </summary>
        private bool bBold;

        public clsLabel(int ID, clsRaumPanel panelTisch)
        {
            this.iID = ID;
            this.raum = panelTisch.Raum;
            this.AutoSize = true;
            this.Font = new Font("Microsoft Sans Serif", 10f);
            this.BackColor = Color.Transparent;
            this._panelTisch = panelTisch;
            this._panelTisch.Controls.Add(this);
        }

        public int ID
        {
            get
            {
                return iID;
            }
        }

        public clsRaum Raum
        {
            get
            {
                return raum;
            }
        }

        public bool Bold
        {
            get
            {
                return bBold;
            }
            set
            {
                // Builds a new Font only when the value actually changes, so repeated assignments
                // of the same value do nothing.
                if (bBold != value)
                {
                    this.Font = new Font("Microsoft Sans Serif", 10f, value ? FontStyle.Bold : FontStyle.Regular);
                    bBold = value;
                }
            }
        }
    }
}

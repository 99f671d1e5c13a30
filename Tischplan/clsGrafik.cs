/*
 * A picture placed on a room's panel. The constructor sizes the control to the image and adds it
 * to the panel's Controls, so creating one is enough to show it. The image's starting size is kept
 * separately in sizeOrig, and the Bearbeiten flag switches the border on or off.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Tischplan
{
    class clsGrafik: PictureBox
    {
        private int iID;
        private clsRaum raum;
        private clsRaumPanel _panelTisch;
        private Size sizeOrig;
        private string sFileName;
        private bool bBearbeiten;

        public clsGrafik(int ID, clsRaumPanel panelTisch, Image img, string FileName)
        {
            this.iID = ID;
            // Raum is taken from the panel, so panelTisch must not be null and should belong to a
            // clsRaum.
            this.raum = panelTisch.Raum;
            this._panelTisch = panelTisch;
            this.Image = img;
            this.sFileName = FileName;
            // Size is a struct, so this is a copy; later resizing of the control leaves SizeOrig
            // at the image's size.
            this.sizeOrig = img.Size;
            this.Size = img.Size;
            this.BackColor = Color.Transparent;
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

        public string FileName
        {
            get
            {
                return sFileName;
            }
        }

        public Size SizeOrig
        {
            get
            {
                return sizeOrig;
            }
        }

        public bool Bearbeiten
        {
            get
            {
                return bBearbeiten;
            }
            set
            {
                bBearbeiten = value;
                // A FixedSingle border marks the edit state. Leaving it also resets the cursor to
                // Default, but entering it does not set a cursor.
                if (bBearbeiten)
                {
                    this.BorderStyle = BorderStyle.FixedSingle;
                }
                else
                {
                    this.BorderStyle = BorderStyle.None;
                    this.Cursor = Cursors.Default;
                }
            }
        }
    }
}

/*
 * Builds and manages the controls for one entry of the plan. Every clsRaum gets a panel on the
 * form and a clsRaumButton; depending on its RaumArt it also gets either a second panel or a
 * hidden extra button in panelZiGaBelTi. The constructor creates, styles, positions and parents
 * all of these in one pass, scaling sizes by formTischplan.dblWidthFaktor and dblHeightFaktor.
 * Afterwards ChangeRaumButtonColors switches the buttons between the active and normal look. The
 * two color properties change the normal colors, and both paths share the bBtnAktiv flag. The
 * three small subclasses at the end keep a back-reference to their clsRaum, so code that holds
 * only the control can reach it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Tischplan
{
    /// <summary>
    /// Holds one entry's identity (Index, RaumNr, RaumArt) and the controls it owns. The controls
    /// are created only in the constructor and never replaced, so the properties return the same
    /// instances for the object's lifetime.
    /// </summary>
    class clsRaum
    {
        private int iIndex;
        private int iRaumNr;
        private RaumArt raumart;
        private bool bIstZiGaBelTiHauptbutton;
        private clsRaumButton btn;
        /// <summary>
        /// Created only for Zimmer, Gaeste and BelegteTische and stays null for Raum, which is why
        /// the color code checks it against null.
        /// </summary>
        private clsZimmerGastButton btnZiGaBelTi;
        /// <summary>
        /// True after ChangeRaumButtonColors was last called with AlsAktivAnzeigen set; the color
        /// setters read it so they do not overwrite the active look.
        /// </summary>
        private bool bBtnAktiv;
        private clsRaumPanel panel;
        /// <summary>
        /// Created only for RaumArt.Raum and null for the other three kinds, so users of
        /// TischPanelZusammengelegt must allow for null.
        /// </summary>
        private clsRaumPanel panelTiZu;
        /// <summary>
        /// Normal colors as passed in by the caller, restored when an entry is shown as inactive;
        /// the Aktiv pair below holds the fixed active colors, White on Black.
        /// </summary>
        private Color colBtnBackcolorOrig;
        private Color colBtnForecolorOrig;
        private Color colBtnBackcolorAktiv;
        private Color colBtnForecolorAktiv;

        public clsRaum(int Index, int RaumNr, RaumArt Art, bool IstZiGaBelTiHauptbutton, formTischplan form, Size panelLeftSize, Panel panelZiGaBelTi, Panel panelRight, Color RaumButtonBackcolor, Color RaumButtonForecolor)
        {
            this.iIndex = Index;
            this.iRaumNr = RaumNr;
            this.raumart = Art;
            this.bIstZiGaBelTiHauptbutton = IstZiGaBelTiHauptbutton;
            this.colBtnBackcolorOrig = RaumButtonBackcolor;
            this.colBtnForecolorOrig = RaumButtonForecolor;
            this.colBtnBackcolorAktiv = Color.White;
            this.colBtnForecolorAktiv = Color.Black;
            // The button is created for every kind, but the condition below gives it a parent only
            // for Raum entries or for the main button of the other three kinds; a non-main Zimmer,
            // Gaeste or BelegteTische entry keeps a button that sits on no control.
            this.btn = new clsRaumButton(this);
            if (((Art != clsRaum.RaumArt.Zimmer) && (Art != clsRaum.RaumArt.Gaeste) && (Art != clsRaum.RaumArt.BelegteTische)) || (IstZiGaBelTiHauptbutton))
            {
                this.btn.FlatStyle = FlatStyle.Flat;
                this.btn.BackColor = RaumButtonBackcolor;
                this.btn.ForeColor = RaumButtonForecolor;
                panelRight.Controls.Add(this.btn);
            }
            // Every entry gets a panel at the form origin with the size of the left area, so the
            // panels of all entries share the same spot and size.
            this.panel = new clsRaumPanel(this);
            this.panel.Location = new Point(0, 0);
            this.panel.Size = panelLeftSize;
            this.panel.BackColor = Color.FromArgb(231, 235, 239);
            this.panel.ForeColor = Color.FromArgb(53, 79, 112);
            form.Controls.Add(this.panel);
            if (Art == clsRaum.RaumArt.Raum)
            {
                this.panelTiZu = new clsRaumPanel(this);
                this.panelTiZu.Location = new Point(0, 0);
                this.panelTiZu.Size = panelLeftSize;
                this.panelTiZu.BackColor = Color.FromArgb(231, 235, 239);
                this.panelTiZu.ForeColor = Color.FromArgb(53, 79, 112);
                form.Controls.Add(this.panelTiZu);
            }
            // The extra button starts hidden and spans the full width of panelZiGaBelTi; its
            // height, top, font and text color are set per kind below.
            if ((Art == clsRaum.RaumArt.Zimmer) || (Art == clsRaum.RaumArt.Gaeste) || (Art == clsRaum.RaumArt.BelegteTische))
            {
                this.btnZiGaBelTi = new clsZimmerGastButton(this);
                this.btnZiGaBelTi.Visible = false;
                this.btnZiGaBelTi.FlatStyle = FlatStyle.Flat;
                this.btnZiGaBelTi.BackColor = Color.White;
                panelZiGaBelTi.Controls.Add(this.btnZiGaBelTi);
            }
            if (Art == clsRaum.RaumArt.Zimmer)
            {
                // The main button's BackColor is forced to White here, replacing the
                // RaumButtonBackcolor applied above; the kind is marked by a two-pixel colored
                // border instead.
                if (this.IstZimmerGastBelTischeHauptbutton)
                {
                    this.btn.Width = (int)(88 * formTischplan.dblWidthFaktor);
                    this.btn.Height = (int)(60 * formTischplan.dblHeightFaktor);
                    // With dblWidthFaktor 1.5 and dblHeightFaktor 1.25, the button is
                    // (int)(88*1.5)=132 wide and (int)(60*1.25)=75 high, and its top is
                    // form.BtnBelTiTop minus 75 minus 3, which leaves it ending 3 pixels above
                    // that position.
                    this.btn.Top = form.BtnBelTiTop - this.btn.Height - 3;
                    this.btn.Left = form.BtnBelTiLeft;
                    this.btn.Font = new Font("Microsoft Sans Serif", 11f, FontStyle.Bold);
                    this.btn.Text = "Zimmer";
                    this.btn.TextAlign = ContentAlignment.BottomRight;
                    this.btn.BackColor = Color.White;
                    this.btn.ImageAlign = ContentAlignment.TopCenter;
                    this.btn.Image = Tischplan.Properties.Resources.hotel_bed;
                    this.btn.FlatAppearance.BorderColor = Color.Green;
                    this.btn.FlatAppearance.BorderSize = 2;
                }
                this.btnZiGaBelTi.Width = panelZiGaBelTi.Width;
                this.btnZiGaBelTi.Height = (int)(60 * formTischplan.dblHeightFaktor);
                this.btnZiGaBelTi.Top = form.BtnBelTiTop - this.btnZiGaBelTi.Height - 3;
                this.btnZiGaBelTi.Left = 0;
                this.btnZiGaBelTi.Font = new Font("Microsoft Sans Serif", 10f);
                this.btnZiGaBelTi.ForeColor = Color.Green;
            }
            if (Art == clsRaum.RaumArt.Gaeste)
            {
                if (this.IstZimmerGastBelTischeHauptbutton)
                {
                    this.btn.Width = (int)(88 * formTischplan.dblWidthFaktor);
                    this.btn.Height = (int)(60 * formTischplan.dblHeightFaktor);
                    this.btn.Top = form.BtnBelTiTop - this.btn.Height - 3;
                    // Right-aligns this button to the end of the BtnBelTi span: with BtnBelTiLeft
                    // 5, BtnBelTiWidth 179 and width 88, Left is 5+179-88=96, while the Zimmer
                    // button starts at 5 on the same row.
                    this.btn.Left = form.BtnBelTiLeft + form.BtnBelTiWidth - this.btn.Width;
                    this.btn.Font = new Font("Microsoft Sans Serif", 10f, FontStyle.Bold);
                    // Non-empty help text wins; otherwise bSB_Modus picks the label. The leading
                    // newline puts the single word on the second line, so with BottomRight
                    // alignment it sits where the two-line text ends.
                    this.btn.Text = !string.IsNullOrEmpty(formTischplan.help.TelveVexStammgaesteText) ? formTischplan.help.TelveVexStammgaesteText : (formTischplan.bSB_Modus ? "\nKunden" : "Stamm\ngäste");
                    this.btn.TextAlign = ContentAlignment.BottomRight;
                    this.btn.BackColor = Color.White;
                    this.btn.ImageAlign = ContentAlignment.TopLeft;
                    this.btn.Image = Tischplan.Properties.Resources.people;
                    this.btn.FlatAppearance.BorderColor = Color.Blue;
                    this.btn.FlatAppearance.BorderSize = 2;
                }
                this.btnZiGaBelTi.Width = panelZiGaBelTi.Width;
                this.btnZiGaBelTi.Height = (int)(60 * formTischplan.dblHeightFaktor);
                this.btnZiGaBelTi.Top = form.BtnBelTiTop - this.btnZiGaBelTi.Height - 3;
                this.btnZiGaBelTi.Left = 0;
                this.btnZiGaBelTi.Font = new Font("Microsoft Sans Serif", 10f);
                this.btnZiGaBelTi.ForeColor = Color.Blue;
            }
            if (Art == clsRaum.RaumArt.BelegteTische)
            {
                if (this.IstZimmerGastBelTischeHauptbutton)
                {
                    this.btn.Width = (int)(179 * formTischplan.dblWidthFaktor);
                    this.btn.Height = (int)(60 * formTischplan.dblHeightFaktor);
                    // Unlike the other two kinds, this button gets a fixed scaled position (top
                    // 300 * dblHeightFaktor, left 5) rather than one relative to form.BtnBelTiTop.
                    this.btn.Top = (int)(300 * formTischplan.dblHeightFaktor);
                    this.btn.Left = 5;
                    this.btn.Font = new Font("Microsoft Sans Serif", 11f, FontStyle.Bold);
                    this.btn.Text = "Belegte\nTische";
                    this.btn.TextAlign = ContentAlignment.MiddleRight;
                    this.btn.BackColor = Color.White;
                    this.btn.ImageAlign = ContentAlignment.TopLeft;
                    this.btn.Image = Tischplan.Properties.Resources.table;
                    this.btn.FlatAppearance.BorderColor = Color.Tomato;
                    this.btn.FlatAppearance.BorderSize = 2;
                }
                this.btnZiGaBelTi.Width = panelZiGaBelTi.Width;
                this.btnZiGaBelTi.Height = (int)(60 * formTischplan.dblHeightFaktor);
                // The extra button uses the same scaled top as the main BelegteTische button.
                this.btnZiGaBelTi.Top = (int)(300 * formTischplan.dblHeightFaktor);
                this.btnZiGaBelTi.Left = 0;
                this.btnZiGaBelTi.Font = new Font("Microsoft Sans Serif", 10f);
                this.btnZiGaBelTi.ForeColor = Color.Tomato;
            }
        }

        /// <summary>
        /// Raum is the only kind that gets TischPanelZusammengelegt and shows activity by swapping
        /// colors. The other three kinds get btnZiGaBelTi and show activity by border width.
        /// </summary>
        public enum RaumArt
        {
            Raum, Zimmer, Gaeste, BelegteTische
        }

        /// <summary>
        /// Index and RaumNr can be changed after construction, but changing them touches no
        /// control.
        /// </summary>
        public int Index
        {
            get
            {
                return iIndex;
            }
            set
            {
                this.iIndex = value;
            }
        }

        public int RaumNr
        {
            get
            {
                return iRaumNr;
            }
            set
            {
                iRaumNr = value;
            }
        }

        /// <summary>
        /// Read-only because the constructor built the controls for this kind; changing it later
        /// would leave them mismatched.
        /// </summary>
        public RaumArt Raumart
        {
            get
            {
                return raumart;
            }
        }

        public bool IstZimmerGastBelTischeHauptbutton
        {
            get
            {
                return bIstZiGaBelTiHauptbutton;
            }
        }

        /// <summary>
        /// Returned as Button; cast to clsRaumButton to get back to the owning clsRaum.
        /// </summary>
        public Button RaumButton
        {
            get
            {
                return btn;
            }
        }

        public Button ZimmerGastBelTischeButton
        {
            get
            {
                return btnZiGaBelTi;
            }
        }

        public clsRaumPanel TischPanel
        {
            get
            {
                return panel;
            }
        }

        public clsRaumPanel TischPanelZusammengelegt
        {
            get
            {
                return panelTiZu;
            }
        }

        public Color RaumButtonBackcolorOrig
        {
            get
            {
                return colBtnBackcolorOrig;
            }
            // Stores the new normal color, but applies it to the buttons only while the entry is
            // not active; otherwise it takes effect on the next ChangeRaumButtonColors(false,
            // ...). On Zimmer, Gaeste or BelegteTische main buttons it also replaces the White set
            // in the constructor.
            set
            {
                colBtnBackcolorOrig = value;
                if (!bBtnAktiv)
                {
                    this.btn.BackColor = colBtnBackcolorOrig;
                    if (btnZiGaBelTi != null) btnZiGaBelTi.BackColor = colBtnBackcolorOrig;
                }
            }
        }

        public Color RaumButtonForecolorOrig
        {
            get
            {
                return colBtnForecolorOrig;
            }
            // Same rule as RaumButtonBackcolorOrig: the color is always stored, and applied only
            // while bBtnAktiv is false.
            set
            {
                colBtnForecolorOrig = value;
                if (!bBtnAktiv)
                {
                    this.btn.ForeColor = colBtnForecolorOrig;
                    if (btnZiGaBelTi != null) btnZiGaBelTi.ForeColor = colBtnForecolorOrig;
                }
            }
        }

        /// <summary>
        /// Switches between the active and normal look. NurZimmerGastButton leaves btn untouched
        /// and changes only btnZiGaBelTi. Zimmer, Gaeste and BelegteTische change border width and
        /// keep their colors; Raum swaps to or back from the Aktiv colors.
        /// </summary>
        public void ChangeRaumButtonColors(bool AlsAktivAnzeigen, bool NurZimmerGastButton)
        {
            // Recorded even when NurZimmerGastButton is set, so the color setters afterwards hold
            // back changes for both buttons.
            this.bBtnAktiv = AlsAktivAnzeigen;
            if (AlsAktivAnzeigen)
            {
                if (!NurZimmerGastButton)
                {
                    if ((this.raumart == clsRaum.RaumArt.Zimmer) || (this.raumart == clsRaum.RaumArt.Gaeste) || (this.raumart == clsRaum.RaumArt.BelegteTische))
                    {
                        // Thickens the border from the 2 set in the constructor to 5; the colored
                        // border stays, so only its weight marks the active state.
                        this.btn.FlatAppearance.BorderSize = 5;
                    }
                    else
                    {
                        this.btn.BackColor = this.colBtnBackcolorAktiv;
                        this.btn.ForeColor = this.colBtnForecolorAktiv;
                    }
                }
                if (btnZiGaBelTi != null)
                {
                    if ((this.raumart == clsRaum.RaumArt.Zimmer) || (this.raumart == clsRaum.RaumArt.Gaeste) || (this.raumart == clsRaum.RaumArt.BelegteTische))
                    {
                        // The extra button goes from its default border width of 1 to 4 when
                        // active.
                        this.btnZiGaBelTi.FlatAppearance.BorderSize = 4;
                    }
                    else
                    {
                        this.btnZiGaBelTi.BackColor = this.colBtnBackcolorAktiv;
                        this.btnZiGaBelTi.ForeColor = this.colBtnForecolorAktiv;
                    }
                }
            }
            else
            {
                if (!NurZimmerGastButton)
                {
                    if ((this.raumart == clsRaum.RaumArt.Zimmer) || (this.raumart == clsRaum.RaumArt.Gaeste) || (this.raumart == clsRaum.RaumArt.BelegteTische))
                    {
                        // Back to 2, the width the constructor gave the main buttons.
                        this.btn.FlatAppearance.BorderSize = 2;
                    }
                    else
                    {
                        this.btn.BackColor = this.colBtnBackcolorOrig;
                        this.btn.ForeColor = this.colBtnForecolorOrig;
                    }
                }
                if (this.btnZiGaBelTi != null)
                {
                    if ((this.raumart == clsRaum.RaumArt.Zimmer) || (this.raumart == clsRaum.RaumArt.Gaeste) || (this.raumart == clsRaum.RaumArt.BelegteTische))
                    {
                        // Back to 1, the default FlatAppearance border width the extra button
                        // started with.
                        this.btnZiGaBelTi.FlatAppearance.BorderSize = 1;
                    }
                    else
                    {
                        this.btnZiGaBelTi.BackColor = this.colBtnBackcolorOrig;
                        this.btnZiGaBelTi.ForeColor = this.colBtnForecolorOrig;
                    }
                }
            }
        }
    }

    /// <summary>
    /// Button subclass whose only addition is the owning clsRaum, fixed at construction.
    /// </summary>
    class clsRaumButton : Button
    {
        private clsRaum raum;
        public clsRaumButton(clsRaum Raum)
        {
            raum = Raum;
        }
        public clsRaum Raum
        {
            get
            {
                return raum;
            }
        }
    }

    /// <summary>
    /// Same pattern as clsRaumButton, used for btnZiGaBelTi.
    /// </summary>
    class clsZimmerGastButton : Button
    {
        private clsRaum raum;
        public clsZimmerGastButton(clsRaum Raum)
        {
            raum = Raum;
        }
        public clsRaum Raum
        {
            get
            {
                return raum;
            }
        }
    }

    /// <summary>
    /// Panel subclass carrying its owning clsRaum; clsGrafik and clsLabel read it through this
    /// property.
    /// </summary>
    class clsRaumPanel : Panel
    {
        private clsRaum raum;
        public clsRaumPanel(clsRaum Raum)
        {
            raum = Raum;
        }
        public clsRaum Raum
        {
            get
            {
                return raum;
            }
        }
    }
}

// Stand-in für Infragistics (Infragistics.Win.Misc.UltraButton): ein WinForms-Button mit Appearance.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public class UltraButton : Button
    {
        private readonly AppearanceHalter _appearance;
        private readonly AppearanceHalter _hotTrack;
        private Font _grundSchrift;
        private bool _maus;
        private Color _transparent;
        private Image _durchsichtig;

        public UltraButton()
        {
            _appearance = new AppearanceHalter(Anwenden);
            _hotTrack = new AppearanceHalter(Anwenden);
        }

        public Appearance Appearance { get { return _appearance.Wert; } set { _appearance.Wert = value; } }

        /// <summary>Darstellung, solange die Maus über dem Knopf steht.</summary>
        public Appearance HotTrackAppearance { get { return _hotTrack.Wert; } set { _hotTrack.Wert = value; } }

        /// <summary>
        /// In this stub ButtonStyle and UseOsThemes are only stored and never read, whereas in
        /// Infragistics they change how the button is drawn.
        /// </summary>
        public UIElementButtonStyle ButtonStyle { get; set; }

        public DefaultableBoolean UseOsThemes { get; set; }

        /// <summary>Farbe, die im Bild der Appearance durchsichtig gezeigt wird.</summary>
        public Color ImageTransparentColor
        {
            get { return _transparent; }
            set { _transparent = value; Anwenden(); }
        }


        private void Anwenden()
        {
            if (_grundSchrift == null) _grundSchrift = Font;
            if (_appearance.IstGesetzt) _appearance.Wert.AnwendenAuf(this, _grundSchrift);
            if (_maus && _hotTrack.IstGesetzt) _hotTrack.Wert.AnwendenAuf(this, _grundSchrift);
            if (!_transparent.IsEmpty && Image != null && Image != _durchsichtig)
            {
                Bitmap bild = new Bitmap(Image);
                bild.MakeTransparent(_transparent);
                _durchsichtig = bild;
                Image = bild;
            }
        }

        protected override void OnMouseEnter(EventArgs e)
        {
            _maus = true;
            if (_hotTrack.IstGesetzt) Anwenden();
            base.OnMouseEnter(e);
        }

        protected override void OnMouseLeave(EventArgs e)
        {
            _maus = false;
            if (_hotTrack.IstGesetzt) Anwenden();
            base.OnMouseLeave(e);
        }
    }
}

// Stand-in für Infragistics (Infragistics.Win: Appearance, FontData und die Aufzählungen der Darstellung).
// Eigener Code aus den Aufrufern geschrieben; wendet Farben und Schrift auf die WinForms-Steuerelemente an.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default, True, False }

    public enum Alpha { Default, UseAlphaLevel, Transparent }

    public enum GradientStyle { Default, None, Vertical }

    public enum HAlign { Default, Center, Right }

    internal enum VAlign { Default, Top, Middle, Bottom }

    public enum ImageBackgroundStyle { Default, Stretched }

    public enum UIElementBorderStyle { Default, Solid, InsetSoft, Etched, WindowsVista }

    public enum UIElementButtonStyle
    {
        Default, ButtonSoft, FlatBorderless, Office2007RibbonButton, WindowsVistaButton, WindowsXPCommandButton, Office2010Button
    }

    public enum EmbeddableElementDisplayStyle { Default, Office2007 }

    public enum DropDownStyle { Default, DropDownList }

    public enum ToolTipImage { Default, Info }

    /// <summary>Schriftangaben einer Appearance; leere Werte lassen die Schrift des Steuerelements stehen.</summary>
    public class FontData
    {
        private DefaultableBoolean _bold;
        private string _name;
        private float _sizeInPoints;

        internal event EventHandler Geaendert;

        public DefaultableBoolean Bold
        {
            get { return _bold; }
            set { _bold = value; Geaendert?.Invoke(this, EventArgs.Empty); }
        }

        public string BoldAsString
        {
            get { return _bold.ToString(); }
            set { Bold = (DefaultableBoolean)Enum.Parse(typeof(DefaultableBoolean), value, true); }
        }

        public string Name
        {
            get { return _name; }
            set { _name = value; Geaendert?.Invoke(this, EventArgs.Empty); }
        }

        public float SizeInPoints
        {
            get { return _sizeInPoints; }
            set { _sizeInPoints = value; Geaendert?.Invoke(this, EventArgs.Empty); }
        }

        internal bool IstGesetzt
        {
            get { return _bold != DefaultableBoolean.Default || !string.IsNullOrEmpty(_name) || _sizeInPoints > 0; }
        }

        /// <summary>Schrift aus der Grundschrift und den gesetzten Angaben.</summary>
        internal Font Schrift(Font basis)
        {
            if (!IstGesetzt || basis == null) return basis;
            FontStyle stil = basis.Style;
            if (_bold == DefaultableBoolean.True) stil |= FontStyle.Bold;
            if (_bold == DefaultableBoolean.False) stil &= ~FontStyle.Bold;
            return new Font(string.IsNullOrEmpty(_name) ? basis.FontFamily.Name : _name,
                            _sizeInPoints > 0 ? _sizeInPoints : basis.SizeInPoints, stil, GraphicsUnit.Point);
        }
    }

    /// <summary>Darstellung (Farben, Schrift, Bild, Ausrichtung) eines Elements.</summary>
    public class Appearance
    {
        private Color _backColor, _backColor2, _backColorDisabled, _backColorDisabled2, _borderColor, _borderColor2, _foreColor;
        private GradientStyle _backGradientStyle;
        private Alpha _themedElementAlpha, _backColorAlpha;
        private HAlign _textHAlign;
        private VAlign _textVAlign;
        private Image _image, _imageBackground;
        private ImageBackgroundStyle _imageBackgroundStyle;
        private readonly FontData _fontData = new FontData();

        /// <summary>Meldet jede Änderung, damit der Besitzer sie gleich anwendet.</summary>
        internal event EventHandler Geaendert;

        public Appearance()
        {
            _fontData.Geaendert += (s, e) => Melden();
        }

        private void Melden() { Geaendert?.Invoke(this, EventArgs.Empty); }

        public Color BackColor { get { return _backColor; } set { _backColor = value; Melden(); } }
        /// <summary>
        /// BackColor2, the disabled colors, BackGradientStyle and both border colors are stored and
        /// reported but never applied, so no gradient or border color shows, unlike Infragistics,
        /// which paints them.
        /// </summary>
        public Color BackColor2 { get { return _backColor2; } set { _backColor2 = value; Melden(); } }
        public Color BackColorDisabled { get { return _backColorDisabled; } set { _backColorDisabled = value; Melden(); } }
        public Color BackColorDisabled2 { get { return _backColorDisabled2; } set { _backColorDisabled2 = value; Melden(); } }
        public Alpha BackColorAlpha { get { return _backColorAlpha; } set { _backColorAlpha = value; Melden(); } }
        public GradientStyle BackGradientStyle { get { return _backGradientStyle; } set { _backGradientStyle = value; Melden(); } }
        public Color BorderColor { get { return _borderColor; } set { _borderColor = value; Melden(); } }
        public Color BorderColor2 { get { return _borderColor2; } set { _borderColor2 = value; Melden(); } }
        public Color ForeColor { get { return _foreColor; } set { _foreColor = value; Melden(); } }
        public FontData FontData { get { return _fontData; } }
        /// <summary>
        /// Put only on buttons and labels, and never into grid cell styles, whereas Infragistics
        /// controls draw the appearance image themselves.
        /// </summary>
        public Image Image { get { return _image; } set { _image = value; Melden(); } }
        public Image ImageBackground { get { return _imageBackground; } set { _imageBackground = value; Melden(); } }
        public ImageBackgroundStyle ImageBackgroundStyle { get { return _imageBackgroundStyle; } set { _imageBackgroundStyle = value; Melden(); } }
        public Alpha ThemedElementAlpha { get { return _themedElementAlpha; } set { _themedElementAlpha = value; Melden(); } }
        public HAlign TextHAlign { get { return _textHAlign; } set { _textHAlign = value; Melden(); } }
        internal VAlign TextVAlign { get { return _textVAlign; } set { _textVAlign = value; Melden(); } }

        public string TextHAlignAsString
        {
            get { return _textHAlign.ToString(); }
            set { TextHAlign = (HAlign)Enum.Parse(typeof(HAlign), value, true); }
        }

        public string TextVAlignAsString
        {
            get { return _textVAlign.ToString(); }
            set { TextVAlign = (VAlign)Enum.Parse(typeof(VAlign), value, true); }
        }

        /// <summary>Die WinForms-Ausrichtung aus TextHAlign/TextVAlign (ungesetzte Teile aus der Vorgabe).</summary>
        internal ContentAlignment Ausrichtung(ContentAlignment vorgabe)
        {
            int spalte = ((int)vorgabe & 0x111) != 0 ? 0 : ((int)vorgabe & 0x222) != 0 ? 1 : 2;
            int zeile = (int)vorgabe <= 0x4 ? 0 : (int)vorgabe <= 0x40 ? 1 : 2;
            if (_textHAlign == HAlign.Center) spalte = 1;
            if (_textHAlign == HAlign.Right) spalte = 2;
            if (_textVAlign == VAlign.Top) zeile = 0;
            if (_textVAlign == VAlign.Middle) zeile = 1;
            if (_textVAlign == VAlign.Bottom) zeile = 2;
            return (ContentAlignment)((1 << spalte) << (4 * zeile));
        }

        internal DataGridViewContentAlignment ZellAusrichtung(DataGridViewContentAlignment vorgabe)
        {
            if (_textHAlign == HAlign.Default && _textVAlign == VAlign.Default) return vorgabe;
            // DataGridViewContentAlignment hat dieselben Bitwerte wie ContentAlignment
            ContentAlignment basis = vorgabe == DataGridViewContentAlignment.NotSet ? ContentAlignment.MiddleLeft : (ContentAlignment)(int)vorgabe;
            return (DataGridViewContentAlignment)(int)Ausrichtung(basis);
        }

        /// <summary>Setzt die Hintergrundfarbe; Steuerelemente ohne transparenten Hintergrund behalten ihre.</summary>
        internal static void HintergrundSetzen(Control ctl, Color farbe)
        {
            if (farbe.IsEmpty) return;
            try { ctl.BackColor = farbe; }
            catch (ArgumentException) { }
        }

        /// <summary>Wendet die gesetzten Werte auf ein Steuerelement an, wo eine WinForms-Eigenschaft passt.</summary>
        internal void AnwendenAuf(Control ctl, Font grundSchrift)
        {
            if (_backColorAlpha == Alpha.Transparent) HintergrundSetzen(ctl, Color.Transparent);
            else HintergrundSetzen(ctl, _backColor);
            if (!_foreColor.IsEmpty) ctl.ForeColor = _foreColor;
            if (_fontData.IstGesetzt) ctl.Font = _fontData.Schrift(grundSchrift ?? ctl.Font);
            if (_imageBackground != null)
            {
                ctl.BackgroundImage = _imageBackground;
                ctl.BackgroundImageLayout = _imageBackgroundStyle == ImageBackgroundStyle.Stretched ? ImageLayout.Stretch : ImageLayout.Center;
            }
            ButtonBase btn = ctl as ButtonBase;
            if (btn != null)
            {
                if (_image != null) btn.Image = _image;
                btn.TextAlign = Ausrichtung(btn.TextAlign);
            }
            Label lbl = ctl as Label;
            if (lbl != null)
            {
                if (_image != null) lbl.Image = _image;
                lbl.TextAlign = Ausrichtung(lbl.TextAlign);
            }
        }

        /// <summary>Überträgt die Werte auf einen Zellstil des Rasters.</summary>
        internal void AnwendenAuf(DataGridViewCellStyle stil, Font grundSchrift)
        {
            if (!_backColor.IsEmpty) stil.BackColor = _backColor;
            if (!_foreColor.IsEmpty) stil.ForeColor = _foreColor;
            if (_fontData.IstGesetzt) stil.Font = _fontData.Schrift(stil.Font ?? grundSchrift);
            stil.Alignment = ZellAusrichtung(stil.Alignment);
        }
    }

    /// <summary>Hält eine Appearance und meldet ihre Änderungen an den Besitzer (auch nach dem Austausch).</summary>
    internal class AppearanceHalter
    {
        private Appearance _wert;
        private readonly Action _geaendert;

        internal AppearanceHalter(Action geaendert) { _geaendert = geaendert; }

        internal bool IstGesetzt { get { return _wert != null; } }

        internal Appearance Wert
        {
            get
            {
                if (_wert == null) Setzen(new Appearance(), false);
                return _wert;
            }
            set { Setzen(value, true); }
        }

        private void Setzen(Appearance neu, bool melden)
        {
            if (_wert != null) _wert.Geaendert -= Weiter;
            _wert = neu;
            if (_wert != null) _wert.Geaendert += Weiter;
            if (melden) _geaendert();
        }

        private void Weiter(object sender, EventArgs e) { _geaendert(); }
    }

    /// <summary>Zeichenangaben; hier nur die Häkchen-Darstellung, die die Aufrufer zuweisen.</summary>
    public static class UIElementDrawParams
    {
        public static CheckBoxGlyphInfo Office2010CheckBoxGlyphInfo { get; } = new CheckBoxGlyphInfo("Office2010");
    }

    /// <summary>Art des Häkchens eines Kontrollkästchens (hier ohne sichtbare Wirkung).</summary>
    public class CheckBoxGlyphInfo
    {
        internal CheckBoxGlyphInfo(string name) { Name = name; }
        internal string Name { get; }
        public override string ToString() { return Name; }
    }

    /// <summary>Liefert ein Steuerelement, das ein Aufklapp-Knopf als Popup zeigt.</summary>
    public interface IPopupItemProvider
    {
    }
}

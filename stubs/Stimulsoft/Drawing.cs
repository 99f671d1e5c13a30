// Stand-in für Stimulsoft.Base.Drawing (Stimulsoft Reports): Rahmen, Pinsel, Ausrichtungen und
// Rechtecke, so wie die Berichte sie setzen. Die Textausgabe liest davon nur Lage und Ausrichtung.
using System.Drawing;
using System.Drawing.Text;

namespace Stimulsoft.Base.Drawing
{
    public enum StiTextHorAlignment { Left, Center, Right }

    public enum StiVertAlignment { Top, Center }

    [System.Flags]
    public enum StiBorderSides { None = 0, All = 15 }

    public enum StiPenStyle { Solid }

    public enum StiCapStyle { None }

    /// <summary>Rechteck in Berichtseinheiten (hier Zentimeter).</summary>
    public struct RectangleD
    {
        public double Left, Top, Width, Height;

        public RectangleD(double x, double y, double width, double height)
        {
            Left = x; Top = y; Width = width; Height = height;
        }
    }

    public abstract class StiBrush
    {
    }

    public class StiSolidBrush : StiBrush
    {
        /// <summary>
        /// In this stub the color is dropped. In Stimulsoft a solid brush keeps it in its Color
        /// property.
        /// </summary>
        public StiSolidBrush(Color color)
        {
        }
    }

    public class StiBorder
    {
        public StiBorderSides Side { get; set; }

        public StiBorder()
        {
        }

        public StiBorder(StiBorderSides side, Color color, double size, StiPenStyle style, bool dropShadow, int shadowSize, StiBrush shadowBrush, bool topmost)
        {
            Side = side;
        }
    }

    public class StiTextOptions
    {
        public StiTextOptions(bool rightToLeft, bool lineLimit, bool wordWrap, float angle, HotkeyPrefix hotkeyPrefix, StringTrimming trimming)
        {
        }
    }

    public class StiCap
    {
        public StiCap(int width, StiCapStyle style, int height, bool fill, Color color)
        {
        }
    }
}

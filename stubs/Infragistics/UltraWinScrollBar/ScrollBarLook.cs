// Stand-in für Infragistics (Infragistics.Win.UltraWinScrollBar): Aussehen der Bildlaufleisten (ohne sichtbare Wirkung).
namespace Infragistics.Win.UltraWinScrollBar
{
    public enum ScrollBarViewStyle { Default, Office2007 }

    public class ScrollBarLook
    {
        public DefaultableBoolean ShowMinMaxButtons { get; set; }

        public ScrollBarViewStyle ViewStyle { get; set; }
    }
}

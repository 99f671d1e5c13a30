/*
 * Declares a delegate taking a sender and a KasseDisplayEvents argument, plus the public enums
 * ResArt and ResStatus.
 */
using Infragistics.Win.UltraWinGrid;
using Pelrivex.Kasse.Display.ControlsBon;

namespace Pelrivex.Kasse.Display
{
    #region Delegates

    internal delegate void KasseDisplayEventHandler(object o, KasseDisplayEvents e);

    #endregion

    public enum ResArt
    {
        Reservierung,
        Anfrage
    }

    /// <summary>
    /// Values count from zero in declaration order, so Erledigt is 3.
    /// </summary>
    public enum ResStatus
    {
        Aktiv,
        Verspaetet,
        Ueberfallig,
        Erledigt,
        Angekommen
    }
    
}

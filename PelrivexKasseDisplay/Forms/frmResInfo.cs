using Reservierung;

namespace Pelrivex.Kasse.Display.Forms
{
    /// <summary>
    /// Reservierung des Tisches einer Kachel: das Reservierungsinfo-Fenster der Reservierung (TiReservationHandler.frmResInfo)
    /// mit dieser einen Reservierung
    /// </summary>
    public class frmResInfo : TiReservationHandler.frmResInfo
    {
        public frmResInfo(ReservationData rData)
            : base(rData.Table, rData.DateFrom)
        {
            SetText(rData.ToString());
        }
    }
}

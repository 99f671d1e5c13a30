/*
 * Declares the reservation kind and status enums and the delegate signature for reservation
 * handler events.
 */
using System.Windows.Forms;
using Pervasive.Data.SqlClient;

namespace Reservierung
{
    public enum ResArt
    {
        Reservierung,
        Anfrage
    }

    public enum ResStatus
    {
        Aktiv,
        Verspaetet,
        Ueberfallig,
        Erledigt,
        Angekommen
    }

    public delegate void ReservationHandlerEventHandler(ReservationEventArgs e);
}

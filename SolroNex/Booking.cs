using System;
using System.Collections.Generic;

namespace SolroNex
{
    /// <summary>
    /// Eine Buchung aus der Gästedatei des Hotels (HogatexGuestFile), eine Zeile je Buchung:
    /// Buchungsnummer,Zimmer,Name1[,Name2,...]; Felder dürfen in Anführungszeichen stehen.
    /// Für die Kasse (hozi.lim, hobu&lt;Zimmer&gt;.lim) wird das Zimmer 4-stellig und die
    /// Buchungsnummer 10-stellig mit führenden Nullen geschrieben, so breit wie die Spalten Zimmer
    /// und Buchung der hole.lim; der Name steht 30 Zeichen breit.
    /// </summary>
    public class Booking
    {
        private string bookingnumber = string.Empty;
        private string room = string.Empty;
        private List<string> guestname = new List<string>();

        public Booking(string[] guestdata)
        {
            // Eine Zeile ohne Zimmer wirft; HogaBookFile fängt und protokolliert (hogatex.log).
            bookingnumber = Feld(guestdata[0]);
            room = Feld(guestdata[1]);
            for (int i = 2; i < guestdata.Length; i++)
            {
                if (Feld(guestdata[i]) != string.Empty) guestname.Add(Feld(guestdata[i]));
            }
        }

        public IEnumerable<string> GuestName { get { return guestname; } }

        public string GetBookingRoomToLim() { return room.PadLeft(4, '0'); }

        public string GetBookingNumberToLim() { return bookingnumber.PadLeft(10, '0'); }

        public string GetBookingNameToLim(string name) { return name.PadRight(30).Substring(0, 30); }

        private static string Feld(string wert) { return wert.Trim().Trim('"').Trim(); }
    }
}

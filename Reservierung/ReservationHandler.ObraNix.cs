using System;
using System.Collections.Generic;
using System.Data;
using Pervasive.Data.SqlClient;

namespace Reservierung
{
    // Was der Tischplan ObraNix von der Reservierung aufruft.
    public partial class ReservationHandler
    {
        /// <summary>
        /// Die Reservierungen des Tages als Tabelle wie GetExistingReservations(Tag, useGrid). Eine eigene
        /// Reservierung (die gerade bearbeitete) gibt es im Tischplan nicht; includeOwn lässt daher nichts weg.
        /// </summary>
        public DataTable GetExistingReservations(DateTime dtDateFrom, bool useGrid, bool includeOwn)
        {
            return GetExistingReservations(dtDateFrom, useGrid);
        }

        /// <summary>Die Reservierungen des Tages ohne die mit einer ID aus ausgenommen.</summary>
        public List<ReservationData> GetExistingReservations(DateTime dtDateFrom, List<string> ausgenommen)
        {
            List<ReservationData> liste = new List<ReservationData>();
            PsqlDataReader pDR = null;
            try
            {
                pCmd = new ReservationSearch(dtDateFrom, RSearchOptions.GrGl, dtDateFrom, RSearchOptions.KlGl, RSearchAndOrNone.AND, RSearchSqlCommand.All).GetSearchCommand(pCon);
                pDR = pCmd.ExecuteReader();
                while (pDR.Read())
                {
                    ReservationData rd = new ReservationData(pDR);
                    if (!ausgenommen.Contains(rd.GetIDSqlParameter().Value.ToString())) liste.Add(rd);
                }
                pDR.Close();
            }
            catch (PsqlException)
            {
                if (pDR != null && !pDR.IsClosed) pDR.Close();
            }
            return liste;
        }

        /// <summary>Zeigt die Reservierungen des Tisches am Tag (useZimmer: die Nummer ist ein Zimmer).</summary>
        public void ShowReservierungDetails(DateTime datum, long nummer, bool useZimmer)
        {
            GetResFromTableNr(datum, nummer.ToString());
        }

        public void CloseDatabaseObjects()
        {
            if (pDa != null) pDa.Dispose();
            if (pCmd != null) pCmd.Dispose();
            if (pCon != null) pCon.Close();
        }
    }

    public partial class ReservationData
    {
        /// <summary>Reservierung einer Gruppe (alle Tische mit derselben GesRaumID).</summary>
        public bool Gruppe { get; set; }

        /// <summary>Reservierung eines Hotelgastes (aus der Hotelsoftware).</summary>
        public bool Hotelgast { get; set; }

        /// <summary>Kennung der Gruppe.</summary>
        public string GesRaumID { get; set; }

        /// <summary>Ein Gast ohne Karteikarte.</summary>
        public bool IsNormalerGast()
        {
            return string.IsNullOrEmpty(GuestID1);
        }

        /// <summary>Eine Zeile für den Tooltip des Tisches.</summary>
        public string GetToolTipText()
        {
            return Environment.NewLine + ToString();
        }
    }
}

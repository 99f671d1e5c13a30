/*
 * Models one reservation as a set of properties whose Status setter also chooses the icon that a
 * table button draws. For Offen the icon depends on Hotelgast and HotelKurgast, but it is chosen
 * only when Status is assigned, so changing those flags afterwards leaves the old icon until
 * Status is set again. The constructor starts each reservation as Offen with neither flag set,
 * which gives the plain open icon.
 */
using System;
using System.Drawing;

namespace Tischplan
{
    public class clsReservierung
    {
        private string sGUID;
        private string sAnrede;
        private string sTitel;
        private string sVorname;
        private string sNachname;
        private string sStatusBez;
        private DateTime dtVon;
        private DateTime dtBis;
        private Int32 iPersonen;
        private Int32 iKinder;
        private Int32 iKleinkinder;
        private string sBemerkung;
        private string sBemerkungIntern;
        private bool bHotelgast;
        private bool bHotelKurgast;
        private object[,] HotelgaesteInfo;
        private Icon resIcon;
        private enumStatus status;

        /// <summary>
        /// clsTischButton skips Erledigt entries when it picks which reservation's icon to show.
        /// </summary>
        public enum enumStatus
        {
            Offen, Verspaetet, Ueberfaellig, Angekommen, Erledigt
        }
        public clsReservierung(string GUID)
        {
            sGUID = GUID;
            Status = enumStatus.Offen;
        }

        public enumStatus Status
        {
            get { return status; }
            // The state is stored first and then mapped to an icon resource, and every value
            // except Erledigt assigns a non-null icon.
            set
            {
                status = value;
                switch (value)
                {
                    case enumStatus.Offen:
                        if (bHotelgast)
                        {
                            if (bHotelKurgast) resIcon = Properties.Resources.res_offen_kur_small;
                            else resIcon = Properties.Resources.res_offen_privat_small;
                        }
                        else
                        {
                            resIcon = Properties.Resources.res_offen_small;
                        }
                        break;
                    case enumStatus.Verspaetet:
                        resIcon = Properties.Resources.res_versp_small;
                        break;
                    case enumStatus.Ueberfaellig:
                        resIcon = Properties.Resources.res_ueberf_small;
                        break;
                    case enumStatus.Angekommen:
                        resIcon = Properties.Resources.res_angek_small;
                        break;
                    case enumStatus.Erledigt:
                        // Icon stays null while the reservation is Erledigt.
                        resIcon = null;
                        break;
                }
            }
        }

        public Icon Icon { get { return resIcon; } }
        public string GUID { get { return sGUID; } }
        public string Anrede { get { return sAnrede; } set { sAnrede = value; } }
        public string Titel { get { return sTitel; } set { sTitel = value; } }
        public string Vorname { get { return sVorname; } set { sVorname = value; } }
        public string Nachname { get { return sNachname; } set { sNachname = value; } }
        public string StatusBezeichnung { get { return sStatusBez; } set { sStatusBez = value; } }
        public DateTime ZeitVon { get { return dtVon; } set { dtVon = value; } }
        public DateTime ZeitBis { get { return dtBis; } set { dtBis = value; } }
        public int Personen { get { return iPersonen; } set { iPersonen = value; } }
        public int Kinder { get { return iKinder; } set { iKinder = value; } }
        public int Kleinkinder { get { return iKleinkinder; } set { iKleinkinder = value; } }
        public string Bemerkung { get { return sBemerkung; } set { sBemerkung = value; } }
        public string BemerkungIntern { get { return sBemerkungIntern; } set { sBemerkungIntern = value; } }
        public bool Hotelgast { get { return bHotelgast; } set { bHotelgast = value; } }
        /// <summary>
        /// This property is read-only, and only the HotelGaesteInfo setter changes the flag behind
        /// it.
        /// </summary>
        public bool HotelKurgast { get { return bHotelKurgast; } }
        /// <summary>
        /// The setter scans column 3 of each row as text, and the flag stays true only if no row
        /// starts with "Privat". For example, with two rows where the second reads "PrivatU18", the
        /// loop stops at that row and sets false. An array with zero rows leaves the flag true.
        /// Each scanned row must have a non-null value in column 3, the array needs at least four
        /// columns, and assigning null throws at GetLength.
        /// </summary>
        public object[,] HotelGaesteInfo { get { return HotelgaesteInfo; } 
            set 
            {
                HotelgaesteInfo = value;
                bHotelKurgast = true;
                for (int i = 0; i < HotelgaesteInfo.GetLength(0); i++)
                {
                    if (HotelgaesteInfo[i, 3].ToString().StartsWith("Privat")) //Privat oder PrivatU18
                    {
                        bHotelKurgast = false;
                        break;
                    }
                }
            }
        }

        
    }
}

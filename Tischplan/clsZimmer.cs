/*
 * Plain data holder for one room entry: a fixed integer room number, a separate fractional number,
 * guest name, salutation, dates, guest number, arrangement, the assigned table number and a link
 * to its clsTischButton.
 */
using System;

namespace Tischplan
{
    class clsZimmer
    {
        private int iZimmerNr;
        /// <summary>
        /// This is independent of iZimmerNr, and TischBeschriften shows this value after "ZI " in
        /// BelegteTische rooms.
        /// </summary>
        private double dblZimmerNr;
        private string sName;
        private string sAnrede;
        /// <summary>
        /// TischBeschriften shows " Ti: " with this value only when it is greater than 0.
        /// </summary>
        private double dblTischNr;
        private string sGastinfo;
        private DateTime dtAnkunft;
        private DateTime dtAbreise;
        private string sGastNr;
        private string sArrangement;
        /// <summary>
        /// clsTischButton.Zimmer links the other way, and nothing here keeps the two links in step.
        /// </summary>
        private clsTischButton tisch;

        /// <summary>
        /// ZimmerNr has no setter, so the integer number is fixed by this constructor.
        /// </summary>
        public clsZimmer(int ZimmerNr)
        {
            iZimmerNr = ZimmerNr;
        }

        public int ZimmerNr
        {
            get { return iZimmerNr; }
        }

        public double ZimmerNrNachkomma
        {
            get { return dblZimmerNr; }
            set { dblZimmerNr = value; }
        }

        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }

        public string Anrede
        {
            get { return sAnrede; }
            set { sAnrede = value; }
        }

        public double TischNr
        {
            get { return dblTischNr; }
            set { dblTischNr = value; }
        }

        public string Gastinfo
        {
            get { return sGastinfo; }
            set { sGastinfo = value; }
        }

        public DateTime Ankunft
        {
            get { return dtAnkunft; }
            set { dtAnkunft = value; }
        }

        public DateTime Abreise
        {
            get { return dtAbreise; }
            set { dtAbreise = value; }
        }

        public string GastNr
        {
            get { return sGastNr; }
            set { sGastNr = value; }
        }

        public string Arrangement
        {
            get { return sArrangement; }
            set { sArrangement = value; }
        }

        public clsTischButton TischButton
        {
            get { return tisch; }
            set { tisch = value; }
        }
    }
}

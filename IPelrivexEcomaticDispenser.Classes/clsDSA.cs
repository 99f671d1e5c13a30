using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace IPelrivexEcomaticDispenser.Classes
{
    /// <summary>
    /// One tap's block in a DSA message: 1 + 4 + 3 + 3 + 3 = 14 characters.
    /// </summary>
    struct TabMap
    {
        public string _tabBottlePres;

        public string _tabRemainVol;

        public string _tabBT1;

        public string _tabBT2;

        public string _tabBT3;
    }

    class clsDSA
    {
        private string _messagename;
        /// <summary>
        /// CH 001 Nachrichtenkennung „DSA“
        /// </summary>
        public string Messagename
        {
            get { return _messagename; }
            set { _messagename = value; }
        }

        private string _auditnumber;
        /// <summary>
        /// ZF 002 Fortlaufende Nummerierung (wie DIM)
        /// </summary>
        public string Auditnumber
        {
            get { return _auditnumber; }
            set { _auditnumber = value; }
        }

        private string _timestamp;
        /// <summary>
        /// ZF 014 tttt MM TT hh mm ss
        /// </summary>
        public string Timestamp
        {
            get { return _timestamp; }
            set { _timestamp = value; }
        }

        private string _dsaversion;

        /// <summary>
        /// ZF 003 Version der DSA (derzeit 000)
        /// </summary>
        public string Dsaversion
        {
            get { return _dsaversion; }
            set { _dsaversion = value; }
        }

        private List<TabMap> _tabList;

        /// <summary>
        /// Tab Information. Jeder Tab [ 9 Bytes ] (TAP ‘Flasche Vorhanden’ NUM 1 (1-Flasche angeschlossen, 0-Flasche nicht angeschlossen) groesse TAP ‘Restvolumen’ NUM 4 (in ml) BT1 Parameter des Knopf 1 FIX ZF 3 (‚   ‘ wenn nicht programmiert) BT2 Parameter des Knopf 2 FIX ZF 3 (‚   ‘ wenn nicht programmiert) BT3 Parameter des Knopf 3 FIX ZF 3 (‚   ‘ wenn nicht programmiert) TAP
        /// </summary>
        private List<TabMap> TabList
        {
            get { return _tabList; }
            set { _tabList = value; }
        }

        /// <summary>
        /// Parses a DSA message; any exception, such as data that is too short, is swallowed,
        /// leaving the fields read so far and a partial tab list.
        /// </summary>
        public clsDSA(string data)
        {
            try
            {
                this._messagename = data.Substring(0, 3);
                this._timestamp = data.Substring(3, 14);
                this._auditnumber = data.Substring(17, 2);
                this._dsaversion = data.Substring(19, 3);

                // Tab blocks start after name (3), timestamp (14), audit number (2) and version
                // (3): 3 + 14 + 2 + 3 = 22.
                int index = 22;
                this._tabList = new List<TabMap>();
                // Starts at 22, 36, ... 134 give nine blocks of 14, so the last ends at 148 and
                // data needs at least 148 characters to fill the list.
                while (index <= 134)
                {
                    TabMap tm = new TabMap();

                    tm._tabBottlePres = data.Substring(index, 1);
                    index += 1;
                    tm._tabRemainVol = data.Substring(index,4);
                    index += 4;
                    tm._tabBT1 = data.Substring(index, 3);
                    index += 3;
                    tm._tabBT2 = data.Substring(index, 3);
                    index += 3;
                    tm._tabBT3 = data.Substring(index, 3);
                    index += 3;
                    this._tabList.Add(tm);
                }

            }
            catch (Exception)
            {

            }


        }
    }
}

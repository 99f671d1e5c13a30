using System;
using System.Windows.Forms;

namespace IPelrivexEcomaticDispenser.Classes
{
    /// <summary>
    /// Nachrichtenkennung	CH	001	N	3	"PVR"
    //Fortlaufende Nummerierung: (01...99, dann wieder 01) Die Antwort muss dieselbe Zahl wie die Anfrage haben.	ZF	002	N	2
    /// </summary>
    class clsPVR
    {
        private string _messagename;
        /// <summary>
        /// CH 001 N 3 0 Nachrichtenkennung”PVR”
        /// </summary>
        public string Messagename
        {
            get { return _messagename; }
            set { _messagename = value; }
        }

        private string _auditnumber;
        /// <summary>
        /// ZF 002 Fortlaufende Nummerierung:(01...99, dann wieder 01) Antwort-Schluesselwort - Bei jedem Senden einer Nachricht erhoeht die sendende Seite die Zahl um +1. Die Antwort muss die gleiche Nummer wie die Anfrage haben.besonders bei Quittierungen muss die Nummer exakt uebereinstimmen.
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

        private string _pvrversion;

        /// <summary>
        /// ZF 003 Version der PVR
        /// </summary>
        public string PVRversion
        {
            get { return _pvrversion; }
            set { _pvrversion = value; }
        }

        private string _tab;
        /// <summary>
        /// ZF 002 1-6 Zapfstelle
        /// </summary>
        public string Tab
        {
            get { return _tab; }
            set { _tab = value; }
        }

        private string _button;
        /// <summary>
        /// ZF 002 1-4 Kanalnummer
        /// </summary>
        public string Button
        {
            get { return _button; }
            set { _button = value; }
        }

        private string _volume;
        /// <summary>
        /// ZF 002 +100,50,20,10,5,CAL,ERR,PRM,MAX
        /// </summary>
        public string Volume
        {
            get { return _volume; }
            set { _volume = value; }
        }
        

        /// <summary>
        /// Same offsets as clsDPN, but Volume is 3 characters, so data must be at least 27
        /// characters long or Substring throws; nothing is caught here.
        /// </summary>
        public clsPVR(string data)
        {
            this._messagename = data.Substring(0, 3);
            this._timestamp = data.Substring(3,14);
            this._auditnumber = data.Substring(17, 2);
            this._pvrversion = data.Substring(19, 3);
            // Tab and Button follow the version read from 19..21, and Volume starts at 24.
            this._tab = data.Substring(22, 1);
            this._button = data.Substring(23, 1);
            this._volume = data.Substring(24, 3);
        }
    }
}

using System;
using System.Windows.Forms;

namespace IPelrivexEcomaticDispenser.Classes
{
    class clsDPN
    {
        private string _messagename;
        /// <summary>
        /// CH 001 Nachrichtenkennung „DPN“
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
        /// NUM 001 1-6 Zapfstelle
        /// </summary>
        public string Tab
        {
            get { return _tab; }
            set { _tab = value; }
        }

        private string _button;
        /// <summary>
        /// NUM 001 1-4 Kanalnummer
        /// </summary>
        public string Button
        {
            get { return _button; }
            set { _button = value; }
        }

        private string _volume;
        /// <summary>
        /// ZF 004 +100,50,20,10,5,CAL,ERR,PRM,MAX
        /// </summary>
        public string Volume
        {
            get { return _volume; }
            set { _volume = value; }
        }
        private string _button1;

        private string _button2;

        private string _button3;

        public clsDPN(string data)
        {
            // Fixed-width layout: 3-char name, 14-char timestamp, 2-digit audit number, then
            // version from index 19; data shorter than 37 characters makes Substring throw, and
            // nothing here catches it.
            this._messagename = data.Substring(0, 3);
            this._timestamp = data.Substring(3,14);
            this._auditnumber = data.Substring(17, 2);
            this._pvrversion = data.Substring(19, 3);
            // Tab and Button follow the version read from 19..21.
            this._tab = data.Substring(22, 1);
            this._button = data.Substring(23, 1);
            // Volume takes 4 characters here, while clsPVR takes 3 from the same offset; the three
            // button fields then follow at 28, 31 and 34.
            this._volume = data.Substring(24, 4);
            // The three button fields are kept only privately and no member exposes them.
            this._button1 = data.Substring(28, 3);
            this._button2 = data.Substring(31, 3);
            this._button3 = data.Substring(34, 3);
       }
    }
}

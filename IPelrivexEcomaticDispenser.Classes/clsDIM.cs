using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Management;

namespace IPelrivexEcomaticDispenser.Classes
{
    //CH 001 N 3 0 Nachrichtenkennung”DIM”
    //ZF 002 Fortlaufende Nummerierung:(01...99, dann wieder 01) Antwort-Schluesselwort - Bei jedem Senden einer Nachricht erhoeht die sendende Seite die Zahl um +1. Die Antwort muss die gleiche Nummer wie die Anfrage haben.besonders bei Quittierungen muss die Nummer exakt uebereinstimmen.
    //ZF 003 Version der DIM aktuell 001
    //ZF 003 Dispenser ID(Maschinennummer 001 - 255, 000 ist ungültig)!Wichtig!Die Zapfstellennummerierung der MFM in der CCM-Software muss der ID in ecomatic entsprechen!
    //ZF 018 Geraetetyp 18 Zeichen mit ‚_‚(HEX 2D) als Entfueller 
    //ZF 009 Serial Number
    //ZF 010 Firmware Version ddd.ddd.dd.dd Strom-Maschine 
    //FIX 1 ‚D‘ oder ‚U‘oder‚M‘ Aktueller Betriebszustand

    class clsDIM
    {
        private string _messagename;
        /// <summary>
        /// CH 001 N 3 0 Nachrichtenkennung”DIM”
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

        private string _dimversion;

        /// <summary>
        /// ZF 003 Version der DIM aktuell 001
        /// </summary>
        public string Dimversion
        {
            get { return _dimversion; }
            set { _dimversion = value; }
        }

        private string _dispenserID;

        /// <summary>
        /// ZF 003 Dispenser ID(Maschinennummer 001 - 255, 000 ist ungültig)!Wichtig!Die Zapfstellennummerierung der MFM in der CCM-Software muss der ID in ecomatic entsprechen!
        /// </summary>
        public string DispenserID
        {
            get { return _dispenserID; }
            set { _dispenserID = value; }
        }

        private string _maschinetype;

        /// <summary>
        /// ZF 018 Geraetetyp 18 Zeichen mit ‚_‚(HEX 2D) als Entfueller 
        /// </summary>
        public string Maschinetype
        {
            get { return _maschinetype; }
            set { _maschinetype = value; }
        }

        private string _serial;

        /// <summary>
        /// ZF 009 Serial Number
        /// </summary>
        public string Serial
        {
            get { return _serial; }
            set { _serial = value; }
        }

        private string _firmware;

        /// <summary>
        /// ZF 010 Firmware Version ddd.ddd.dd.dd Strom-Maschine 
        /// </summary>
        public string Firmware
        {
            get { return _firmware; }
            set { _firmware = value; }
        }

        private string _status;

        /// <summary>
        /// FIX 1 ‚D‘ oder ‚U‘oder‚M‘ Aktueller Betriebszustand
        /// </summary>
        public string Status
        {
            // The getter returns a readable text, not the raw code, so reading and writing Status
            // do not round-trip: setting "U" reads back "Dispenser UP".
            get 
            {
                if (_status == "U")
                    return "Dispenser UP";
                else if (_status == "D")
                    return "Dispenser DOWN";
                else if (_status == "M")
                    return "Dispenser Maintenance";
                else
                    return "kein Status";
            }
            set { _status = value; }
        }

        public clsDIM(string data)
        {
            try
            {
                // 63 = 3 + 14 + 2 + 3 + 3 + 18 + 9 + 10 + 1, the sum of all field widths; shorter
                // data leaves every field null.
                if (data.Length >= 63)
                {
                    this._messagename = data.Substring(0, 3);
                    this._timestamp = data.Substring(3, 14);
                    this._auditnumber = data.Substring(17, 2);
                    this._dimversion = data.Substring(19, 3);
                    // Dispenser ID stays as text; the 001-255 range is not checked here.
                    this._dispenserID = data.Substring(22, 3);
                    this._maschinetype = data.Substring(25, 18);
                    this._serial = data.Substring(43, 9);
                    this._firmware = data.Substring(52, 10);
                    this._status = data.Substring(62, 1);
                }
            }
            catch (Exception)
            {
            }
        }
    }
}

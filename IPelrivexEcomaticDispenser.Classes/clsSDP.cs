using System;
using System.Windows.Forms;

namespace IPelrivexEcomaticDispenser.Classes
{
    /// <summary>


    //Request_Dosing_Permission
    //FORMAT 36 ZFs +
    //Nachrichtenkennung ” SDP“
    //Fortlaufende Nummerierung (01...99)
    //Version der SDP
    //Zapfstelle (1-6)
    //Parameter Button 1 (siehe config)
    //Parameter Button 2 (siehe config)
    //Parameter Button 3 (siehe config)

    /// </summary>
    class clsSDP
    {
        private string _messagename;
        //ZF 003 Nachrichtenkennung “SDP”
        private string _timestamp;

        private string _auditnumber;
        //ZF 002 Fortlaufende Nummerierung (01...99)
        private string _tap;
        //ZF 001 Zapfstelle (1-6)
        private string _button1;
        //Parameter Button 1 (siehe config)
        private string _button2;
        //Parameter Button 2 (siehe config)
        private string _button3;
        //Parameter Button 3 (siehe config)
        private string _sdpversion = "000";
        //ZF 003 Version der SDP

        public clsSDP(string tap, int button, string vorz, int menge)
        {
            this._messagename = "SDP";
            this._timestamp = clsHelp.GetTimeStampFormated();
            this._auditnumber = clsHelp.GetAuditnumber();
            this._sdpversion = "000";
            this._tap = tap;
            this._button1 = "+00";
            this._button2 = "+00";
            this._button3 = "+00";

            switch (button)
            {
                case 1:
                    {
                        // D2 pads to at least two digits, e.g. "+" and 5 -> "+05"; 100 gives
                        // "+100" and makes the field 4 wide, shifting what follows.
                        this._button1 = vorz + string.Format("{0:D2}", menge);
                        break;
                    }
                case 2:
                    {
                        this._button2 = vorz + string.Format("{0:D2}", menge);
                        break;
                    }
                case 3:
                    {
                        this._button3 = vorz + string.Format("{0:D2}", menge);
                        break;
                    }

            }


        }

        public override string ToString()
        {
            // Field order: name, timestamp, audit number, version, tap, buttons 1-3, e.g. 3 + 14 +
            // 2 + 3 + 1 + 9 = 32 characters for a one-character tap.
            return this._messagename + this._timestamp + this._auditnumber + this._sdpversion + this._tap + this._button1 + this._button2 + this._button3;
        }
    }
}

/*
 * Builds the PVA reply to a PVR. ToString joins the name, a fresh timestamp, the caller's audit
 * number, version 000 and a validation string in that order.
 */
using System.Windows.Forms;

namespace IPelrivexEcomaticDispenser.Classes
{
    class clsPVA
    {
        private string _messagename;
        private string _timestamp;
        private string _auditnumber;
        private string _pvaversion = "000";
        private string _validation = "";

        public clsPVA(string auditnumber, string val)
        {
            this._messagename = "PVA";
            this._timestamp = clsHelp.GetTimeStampFormated();
            // The acknowledgement carries the number of the PVR it acknowledges.
            this._auditnumber = auditnumber;
            this._pvaversion = "000";
            // Appended last and unpadded, so its length alone sets how far the message runs past
            // 22 characters.
            this._validation = val;
        }

        public override string ToString()
        {
            return this._messagename + this._timestamp + this._auditnumber + this._pvaversion + this._validation;
        }
    }
}

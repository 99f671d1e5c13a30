/*
 * Builds an outgoing DSR request from the current time, the next shared audit number and version
 * 000; ToString joins them into one 22-character message.
 */
namespace IPelrivexEcomaticDispenser.Classes
{
    class clsDSR
    {
        private string _messagename;
        private string _timestamp;
        private string _auditnumber;
        private string _dsrversion = "000";

        public clsDSR()
        {
            this._messagename = "DSR";
            this._timestamp = clsHelp.GetTimeStampFormated();
            // Each new instance advances the shared audit counter.
            this._auditnumber = clsHelp.GetAuditnumber();
            this._dsrversion = "000";
        }

        public override string ToString()
        {
            return this._messagename + this._timestamp + this._auditnumber + this._dsrversion;
        }
    }
}

/*
 * Event arguments carrying a status code, a user number and a handover string, plus a numeric copy
 * of the user number that is 0 when it does not parse as a long; _saldo is the only writable field
 * and the constructor leaves it at 0.
 */
using System;
using System.IO.Ports;

namespace KassePelrivexBoniersystem.Classes
{
    public class KassePelrivexInformACRArgs : EventArgs
    {

        public  readonly string _benutzernummer;
        public  readonly string _uebergabe;
        public  readonly int _status;
        public  readonly long _lbenutzernummer;
        public int _saldo;
        public KassePelrivexInformACRArgs(int status, string benutzernummer, string uebergabe)
        {
            _status = status;
            _benutzernummer = benutzernummer;
            _uebergabe = uebergabe;
            if (!long.TryParse(benutzernummer, out _lbenutzernummer))
            {
                _lbenutzernummer = 0;
            }
        }
    }
}

// Stand-in für BtLib.Exception: Btrieve-Fehler mit Statuscode.
namespace BtLib
{
    public class Exception : System.Exception
    {
        readonly int _errorCode;

        public Exception(int errorCode, string message) : base(message)
        {
            _errorCode = errorCode;
        }

        public Exception(int errorCode, string message, System.Exception inner) : base(message, inner)
        {
            _errorCode = errorCode;
        }

        /// <summary>Btrieve-Status (3 Datei nicht offen, 12 Datei nicht gefunden, ...).</summary>
        public int ErrorCode
        {
            get { return _errorCode; }
        }
    }
}

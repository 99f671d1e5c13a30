// Stand-in für System.IO.Ports.SerialPort, soweit KassePelrivexBoniersystem (die Schlosstreiber und
// clsKabaBenzing) ihn benutzt: derselbe Port wie für GALVONIA.OrdercardLibrary (SerialPort.cs), hier im
// Namensraum KassePelrivexBoniersystem, damit dessen "SerialPort" ohne geänderte Zeile auf ihn zeigt
// (auch aus den Unter-Namensräumen .Schloesser und .Classes).
namespace KassePelrivexBoniersystem
{
    public class SerialPort : GALVONIA.OrdercardLibrary.SerialPort
    {
        public SerialPort(string portName, int baudRate) : base(portName)
        {
            BaudRate = baudRate;
        }
    }
}

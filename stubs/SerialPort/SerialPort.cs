// Stand-in für System.IO.Ports.SerialPort, soweit OrdercardDriverNFC2 (GALVONIA.OrdercardLibrary) ihn benutzt.
// Unter Mono (Debian mono 6.8) öffnet SerialPort kein Pseudo-Terminal (TIOCMGET liefert dort
// ENOTTY und Open bricht ab) und löst DataReceived nie aus. Die Klasse steht im Namensraum des
// Treibers, damit dessen "SerialPort" ohne geänderte Zeile auf sie zeigt. Unter .NET Framework
// (Windows) reicht sie alles an den echten SerialPort weiter; unter Mono öffnet sie den Portnamen
// als Gerätedatei (z.B. den Link, den socat anlegt), liest in einem Hintergrund-Thread und
// meldet empfangene Zeichen über DataReceived. Leitungen (DTR/RTS) und Baudrate hat ein
// Pseudo-Terminal nicht: sie bleiben nur gespeichert.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Ports;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;

namespace GALVONIA.OrdercardLibrary
{
    /// <summary>
    /// Every member here is declared with new, so the Mono paths run only when the object is used
    /// through this type. Through a reference of type System.IO.Ports.SerialPort, the framework's
    /// own Open, Read, Write and DataReceived are reached instead.
    /// </summary>
    public class SerialPort : System.IO.Ports.SerialPort
    {
        private static readonly bool istMono = Type.GetType("Mono.Runtime") != null;

        private int _fd = -1;
        private object _sitzung;
        private readonly List<byte> _eingang = new List<byte>();
        private SerialDataReceivedEventHandler _datenEmpfangen;

        public SerialPort(string portName) : base(portName)
        {
        }

        public new event SerialDataReceivedEventHandler DataReceived
        {
            add { if (istMono) _datenEmpfangen += value; else base.DataReceived += value; }
            remove { if (istMono) _datenEmpfangen -= value; else base.DataReceived -= value; }
        }

        public new bool IsOpen
        {
            get { return istMono ? _fd >= 0 : base.IsOpen; }
        }

        public new void Open()
        {
            if (!istMono) { base.Open(); return; }
            if (_fd >= 0) throw new InvalidOperationException("Port ist bereits offen.");

            int fd = open(PortName, O_RDWR | O_NOCTTY | O_NONBLOCK);
            if (fd < 0) throw new IOException("Port " + PortName + " lässt sich nicht öffnen (errno " + Marshal.GetLastWin32Error() + ").");
            _fd = fd;

            // Jede Öffnung hat ihren eigenen Lese-Thread; er endet, sobald die Sitzung wechselt.
            object sitzung = new object();
            _sitzung = sitzung;
            Thread leser = new Thread(() => Lesen(fd, sitzung));
            leser.IsBackground = true;
            leser.Start();
        }

        public new void WriteLine(string text)
        {
            if (!istMono) { base.WriteLine(text); return; }
            if (_fd < 0) throw new InvalidOperationException("Port ist nicht offen.");

            byte[] daten = Encoding.GetBytes(text + NewLine);
            int gesendet = 0;
            // On Mono, here and in Write, WriteTimeout is not used. The device is opened with
            // O_NONBLOCK, so a device that cannot take the bytes at once makes write return -1,
            // and an IOException follows immediately. System.IO.Ports.SerialPort instead waits up
            // to WriteTimeout and then throws TimeoutException.
            while (gesendet < daten.Length)
            {
                byte[] rest = new byte[daten.Length - gesendet];
                Array.Copy(daten, gesendet, rest, 0, rest.Length);
                int n = write(_fd, rest, rest.Length);
                if (n < 0) throw new IOException("Schreiben auf " + PortName + " fehlgeschlagen (errno " + Marshal.GetLastWin32Error() + ").");
                gesendet += n;
            }
        }

        public new string ReadExisting()
        {
            if (!istMono) return base.ReadExisting();
            // System.IO.Ports.SerialPort throws InvalidOperationException when ReadExisting is
            // called on a closed port. The Mono path does not check the port: it returns whatever
            // the reader thread has buffered, or an empty string.
            lock (_eingang)
            {
                string text = Encoding.GetString(_eingang.ToArray());
                _eingang.Clear();
                return text;
            }
        }

        public new void DiscardInBuffer()
        {
            if (!istMono) { base.DiscardInBuffer(); return; }
            if (_fd < 0) throw new InvalidOperationException("Port ist nicht offen.");
            tcflush(_fd, TCIFLUSH);
            lock (_eingang) _eingang.Clear();
        }

        public new void DiscardOutBuffer()
        {
            // Unter Mono wird sofort geschrieben; es bleibt nichts zu verwerfen.
            if (!istMono) base.DiscardOutBuffer();
            else if (_fd < 0) throw new InvalidOperationException("Port ist nicht offen.");
        }

        public new void Close()
        {
            if (!istMono) { base.Close(); return; }
            int fd = _fd;
            _fd = -1;
            _sitzung = null;
            if (fd >= 0) close(fd);
        }

        public new void Dispose()
        {
            if (istMono) Close();
            base.Dispose();
        }

        private void Lesen(int fd, object sitzung)
        {
            byte[] puffer = new byte[256];
            while (_sitzung == sitzung)
            {
                int n = read(fd, puffer, puffer.Length);
                if (n <= 0)
                {
                    Thread.Sleep(10);
                    continue;
                }
                lock (_eingang)
                {
                    for (int i = 0; i < n; i++) _eingang.Add(puffer[i]);
                }
                SerialDataReceivedEventHandler handler = _datenEmpfangen;
                if (handler != null && _sitzung == sitzung) handler(this, NeueDatenArgs());
            }
        }

        private static SerialDataReceivedEventArgs NeueDatenArgs()
        {
            // Der Konstruktor ist im Framework nicht öffentlich.
            return (SerialDataReceivedEventArgs)Activator.CreateInstance(typeof(SerialDataReceivedEventArgs),
                BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public, null, new object[] { SerialData.Chars }, null);
        }

        private const int O_RDWR = 0x2, O_NOCTTY = 0x100, O_NONBLOCK = 0x800, TCIFLUSH = 0;

        [DllImport("libc", SetLastError = true)]
        private static extern int open(string pfad, int flags);
        [DllImport("libc", SetLastError = true)]
        private static extern int read(int fd, byte[] puffer, int anzahl);
        [DllImport("libc", SetLastError = true)]
        private static extern int write(int fd, byte[] puffer, int anzahl);
        [DllImport("libc", SetLastError = true)]
        private static extern int close(int fd);
        [DllImport("libc", SetLastError = true)]
        private static extern int tcflush(int fd, int queue);

        // Für die Schlosstreiber von KassePelrivexBoniersystem (KassePelrivexBoniersystem.SerialPort, SerialPort.KassePelrivexBoniersystem.cs):
        public new int BytesToRead
        {
            get
            {
                if (!istMono) return base.BytesToRead;
                if (_fd < 0) throw new InvalidOperationException("Port ist nicht offen.");
                lock (_eingang) return _eingang.Count;
            }
        }

        public new int Read(byte[] puffer, int offset, int anzahl)
        {
            if (!istMono) return base.Read(puffer, offset, anzahl);
            if (_fd < 0) throw new InvalidOperationException("Port ist nicht offen.");
            // Wie der echte Port: warten, bis Daten da sind, höchstens ReadTimeout Millisekunden.
            DateTime ende = ReadTimeout == InfiniteTimeout ? DateTime.MaxValue : DateTime.Now.AddMilliseconds(ReadTimeout);
            while (true)
            {
                lock (_eingang)
                {
                    int n = Math.Min(anzahl, _eingang.Count);
                    if (n > 0)
                    {
                        _eingang.CopyTo(0, puffer, offset, n);
                        _eingang.RemoveRange(0, n);
                        return n;
                    }
                }
                if (DateTime.Now >= ende) throw new TimeoutException("Keine Daten an " + PortName + ".");
                Thread.Sleep(10);
            }
        }

        public new void Write(string text)
        {
            if (!istMono) { base.Write(text); return; }
            if (_fd < 0) throw new InvalidOperationException("Port ist nicht offen.");

            byte[] daten = Encoding.GetBytes(text);
            int gesendet = 0;
            while (gesendet < daten.Length)
            {
                byte[] rest = new byte[daten.Length - gesendet];
                Array.Copy(daten, gesendet, rest, 0, rest.Length);
                int n = write(_fd, rest, rest.Length);
                if (n < 0) throw new IOException("Schreiben auf " + PortName + " fehlgeschlagen (errno " + Marshal.GetLastWin32Error() + ").");
                gesendet += n;
            }
        }

        // Mono kennt die Schwelle nicht (NotImplementedException); sie bleibt nur gespeichert.
        private int _schwelle = 1;
        public new int ReceivedBytesThreshold
        {
            get { return istMono ? _schwelle : base.ReceivedBytesThreshold; }
            set
            {
                if (!istMono) base.ReceivedBytesThreshold = value;
                else if (value <= 0) throw new ArgumentOutOfRangeException("value");
                else _schwelle = value;
            }
        }
    }
}

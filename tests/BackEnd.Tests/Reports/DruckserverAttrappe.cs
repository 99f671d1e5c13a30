/*
 * Serves IPP over HTTP on a loopback port chosen by the system and lists one printer for the
 * default-printer, printer-list and printer-attribute operations, so printer lookups through CUPS
 * find a default. The constructor starts the listener, points CUPS_SERVER at its port and starts a
 * background accept thread. Each connection is handled on the thread pool: read the header, read
 * the body by length or in chunks, write one reply. Dispose restores the previous CUPS_SERVER,
 * stops the listener, which ends the accept loop, and clears Mono's cached printer data when that
 * type exists.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Reflection;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace BackEnd.Tests.Reports
{
    /// <summary>
    /// Stand-in für einen Druckserver (CUPS) auf dieser Maschine mit genau einem Drucker, damit
    /// System.Drawing.Printing unter Mono einen Standarddrucker findet (clsReportMRT gibt ohne ihn 2
    /// zurück). Beantwortet die IPP-Anfragen nach Standarddrucker und Druckerliste mit diesem Drucker.
    /// Mono/libcups finden ihn über CUPS_SERVER, das für die Lebensdauer des Objekts gesetzt ist.
    /// </summary>
    internal sealed class DruckserverAttrappe : IDisposable
    {
        /// <summary>
        /// Port 0 lets the system pick a free port; the actual port is read from LocalEndpoint once
        /// the listener has started.
        /// </summary>
        private readonly TcpListener _listener = new TcpListener(IPAddress.Loopback, 0);
        private readonly string _drucker;
        /// <summary>
        /// This is captured before the constructor overwrites the variable, so Dispose can put back
        /// the earlier value; a null value removes the variable.
        /// </summary>
        private readonly string _cupsServerVorher = Environment.GetEnvironmentVariable("CUPS_SERVER");

        public DruckserverAttrappe(string drucker)
        {
            _drucker = drucker;
            _listener.Start();
            Environment.SetEnvironmentVariable("CUPS_SERVER", "127.0.0.1:" + ((IPEndPoint)_listener.LocalEndpoint).Port);
            // A background thread does not keep the process alive while it is blocked in
            // AcceptTcpClient.
            new Thread(Annehmen) { IsBackground = true }.Start();
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("CUPS_SERVER", _cupsServerVorher);
            // Stopping the listener makes the pending AcceptTcpClient throw, and the catch in
            // Annehmen turns that into the end of the accept loop.
            _listener.Stop();
            // Mono merkt sich die Drucker des ersten Abrufs für den ganzen Prozess: die der Attrappe vergessen.
            Type druckdienst = typeof(System.Drawing.Printing.PrinterSettings).Assembly.GetType("System.Drawing.Printing.PrintingServicesUnix");
            // If the runtime has no such type, there is no cache to reset and Dispose ends here.
            if (druckdienst == null) return;
            ((System.Collections.Hashtable)druckdienst.GetField("installed_printers", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null)).Clear();
            // Both the cached printer table and the default printer name are reset, so a later
            // lookup asks the print server again.
            druckdienst.GetField("default_printer", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, string.Empty);
        }

        private void Annehmen()
        {
            try
            {
                // The loop accepts connections until the listener stops; each connection goes to
                // the thread pool, so a slow client does not hold up the next one.
                while (true)
                {
                    TcpClient verbindung = _listener.AcceptTcpClient();
                    ThreadPool.QueueUserWorkItem(_ => Bedienen(verbindung));
                }
            }
            catch (Exception) { }
        }

        private void Bedienen(TcpClient verbindung)
        {
            try
            {
                using (verbindung)
                using (NetworkStream strom = verbindung.GetStream())
                {
                    string kopf = KopfLesen(strom);
                    // A client that sends Expect: 100-continue waits for this interim reply before
                    // it sends the body, so the reply must go out before RumpfLesen reads.
                    if (kopf.IndexOf("100-continue", StringComparison.OrdinalIgnoreCase) >= 0) Senden(strom, "HTTP/1.1 100 Continue\r\n\r\n", null);
                    byte[] anfrage = RumpfLesen(strom, kopf);
                    // Anything that is not a POST with at least the 8 header bytes read below
                    // (version, operation, request id) gets 404.
                    if (!kopf.StartsWith("POST") || anfrage.Length < 8)
                    {
                        Senden(strom, "HTTP/1.1 404 Not Found\r\nContent-Length: 0\r\nConnection: close\r\n\r\n", null);
                        return;
                    }
                    // Bytes 2 and 3 hold the operation big-endian, so 0x40 and 0x01 give 0x4001.
                    int operation = (anfrage[2] << 8) | anfrage[3];
                    // The reply starts with version bytes 2, 0 and a zero status, then the four
                    // request-id bytes copied from the request so the client can match the reply.
                    List<byte> antwort = new List<byte> { 2, 0, 0, 0 };
                    for (int i = 4; i < 8; i++) antwort.Add(anfrage[i]);
                    antwort.Add(0x01);
                    Attribut(antwort, 0x47, "attributes-charset", "utf-8");
                    // Operations not listed below still get a success reply carrying only charset
                    // and language.
                    Attribut(antwort, 0x48, "attributes-natural-language", "en");
                    // 0x4001 CUPS-Get-Default, 0x4002 CUPS-Get-Printers, 0x000B Get-Printer-Attributes
                    if (operation == 0x4001 || operation == 0x4002 || operation == 0x000B)
                    {
                        antwort.Add(0x04);
                        Attribut(antwort, 0x42, "printer-name", _drucker);
                        Attribut(antwort, 0x45, "printer-uri-supported", "ipp://127.0.0.1/printers/" + _drucker);
                        Attribut(antwort, 0x23, "printer-state", new byte[] { 0, 0, 0, 3 });
                        Attribut(antwort, 0x22, "printer-is-accepting-jobs", new byte[] { 1 });
                    }
                    antwort.Add(0x03);
                    // Content-Length is the byte count of the IPP body, and Connection: close
                    // matches the single request served per connection.
                    Senden(strom, "HTTP/1.1 200 OK\r\nContent-Type: application/ipp\r\nContent-Length: " + antwort.Count + "\r\nConnection: close\r\n\r\n", antwort.ToArray());
                }
            }
            catch (Exception) { }
        }

        private static string KopfLesen(Stream strom)
        {
            StringBuilder kopf = new StringBuilder();
            int b;
            while (!kopf.ToString().EndsWith("\r\n\r\n") && (b = strom.ReadByte()) >= 0) kopf.Append((char)b);
            return kopf.ToString();
        }

        private static byte[] RumpfLesen(Stream strom, string kopf)
        {
            MemoryStream rumpf = new MemoryStream();
            foreach (string zeile in kopf.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries))
            {
                // A Content-Length line returns at once with exactly that many bytes.
                if (zeile.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase))
                {
                    // Substring(15) skips the 15 characters of "Content-Length:". The loop fills
                    // the buffer across partial reads and stops early at the end of the stream.
                    byte[] puffer = new byte[int.Parse(zeile.Substring(15).Trim())];
                    for (int gelesen = 0, n; gelesen < puffer.Length && (n = strom.Read(puffer, gelesen, puffer.Length - gelesen)) > 0; gelesen += n) { }
                    return puffer;
                }
                // A chunked body sends each size in hex, so "1a" means 26 bytes. The CRLF after
                // each chunk is consumed, a size of 0 ends the loop, and the line that ends the
                // trailer is read last.
                if (zeile.IndexOf("chunked", StringComparison.OrdinalIgnoreCase) >= 0)
                {
                    int laenge;
                    while ((laenge = Convert.ToInt32(KopfZeile(strom), 16)) > 0)
                    {
                        for (int i = 0; i < laenge; i++) rumpf.WriteByte((byte)strom.ReadByte());
                        KopfZeile(strom);
                    }
                    KopfZeile(strom);
                }
            }
            // With neither header the body is empty, which the caller answers with 404.
            return rumpf.ToArray();
        }

        private static string KopfZeile(Stream strom)
        {
            StringBuilder zeile = new StringBuilder();
            int b;
            while ((b = strom.ReadByte()) >= 0 && b != '\n') if (b != '\r') zeile.Append((char)b);
            // The line is read up to LF with CR dropped, and chunk extensions after ';' are cut
            // off, so "1a;x=y" yields "1a".
            return zeile.ToString().Split(';')[0].Trim();
        }

        private static void Attribut(List<byte> ziel, byte typ, string name, string wert)
        {
            Attribut(ziel, typ, name, Encoding.UTF8.GetBytes(wert));
        }

        /// <summary>
        /// Each attribute is written as value tag, two-byte big-endian name length, name, two-byte
        /// value length and value; "printer-name", for example, adds 0x00, 0x0C before its 12
        /// bytes.
        /// </summary>
        private static void Attribut(List<byte> ziel, byte typ, string name, byte[] wert)
        {
            byte[] n = Encoding.ASCII.GetBytes(name);
            ziel.Add(typ);
            ziel.Add((byte)(n.Length >> 8)); ziel.Add((byte)n.Length);
            ziel.AddRange(n);
            ziel.Add((byte)(wert.Length >> 8)); ziel.Add((byte)wert.Length);
            ziel.AddRange(wert);
        }

        /// <summary>
        /// The header is written as ASCII, then the optional body, and the stream is flushed so the
        /// reply leaves before the connection is disposed.
        /// </summary>
        private static void Senden(Stream strom, string kopf, byte[] rumpf)
        {
            byte[] k = Encoding.ASCII.GetBytes(kopf);
            strom.Write(k, 0, k.Length);
            if (rumpf != null) strom.Write(rumpf, 0, rumpf.Length);
            strom.Flush();
        }
    }
}

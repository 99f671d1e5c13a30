/*
 * Tests InterfaceSchloss drivers over a socat pseudo-terminal pair. The driver works on the "COM1"
 * end through a SerialPort, while the test writes lock frames into the "geraet" end and reads back
 * what the driver sends. HandleIncomingData returns the key for a complete frame, "0" for a frame
 * without a key, and "KE0" or "KE" when it reports nothing yet. The tests fix, per driver, which
 * frames, queries and sequences lead to each answer. Each Treiber call opens a new pair, so loops
 * must call Schliessen first; Dispose closes whatever is still open.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using BackEnd.Tests.Devices;
using KassePelrivexBoniersystem;
using Xunit;

namespace BackEnd.Tests.Kasse
{
    // KassePelrivexBoniersystem: die Schlosstreiber (InterfaceSchloss) am Pseudo-Terminal-Paar von socat; am anderen Ende
    // schickt der Test den Rahmen des Schlosses oder der Stand-in stubs/Kellnerschloss.
    [Collection("Geraete-Arbeitsverzeichnis")]
    public class KellnerschlossTests : MitTempOrdner, IDisposable
    {
        private Process _socat;
        private SerialPort _port, _geraet;

        private InterfaceSchloss Treiber(string klasse)
        {
            // Das Paar COM1 (Kasse) / geraet (Schloss), beide über den Stand-in-Port geöffnet.
            _socat = Starte("socat", "pty,raw,echo=0,link=COM1 pty,raw,echo=0,link=geraet");
            WarteBis(() => File.Exists(Path.Combine(Ordner, "COM1")) && File.Exists(Path.Combine(Ordner, "geraet")), "Pseudo-Terminal-Paar");
            _port = new SerialPort(Path.Combine(Ordner, "COM1"), 9600);
            // With code page 1252, each character of a frame is written as one byte, which the
            // byte-count wait in Lies relies on.
            _geraet = new SerialPort(Path.Combine(Ordner, "geraet"), 9600) { Encoding = Encoding.GetEncoding(1252) };
            _port.Open();
            _geraet.Open();
            // Resolves the driver class by name inside the driver assembly, with "Schloesser." in
            // the name for the classes in that namespace. throwOnError makes a wrong name fail at
            // once; the constructor receives the open COM1 port.
            Type typ = typeof(InterfaceSchloss).Assembly.GetType("KassePelrivexBoniersystem." + klasse, true);
            return (InterfaceSchloss)Activator.CreateInstance(typ, _port);
        }

        // Das Schloss sendet den Rahmen; der Treiber liest, sobald er ganz angekommen ist.
        private string Lies(InterfaceSchloss treiber, string rahmen)
        {
            _geraet.Write(rahmen);
            // Waits until the whole frame is in the port buffer, so HandleIncomingData sees it
            // complete; partial frames are tested separately.
            WarteBis(() => _port.BytesToRead >= rahmen.Length, "Rahmen am Port");
            return treiber.HandleIncomingData();
        }

        private void Schliessen()
        {
            _port?.Close();
            _geraet?.Close();
            if (_socat != null) Beende(_socat);
            // Nulling the fields makes a second call, such as the one from Dispose, do nothing.
            _port = _geraet = null;
            _socat = null;
        }

        /// <summary>
        /// Because the class itself lists IDisposable, the interface maps to this method. It closes
        /// the ports and socat before the base cleanup runs.
        /// </summary>
        public new void Dispose()
        {
            Schliessen();
            base.Dispose();
        }

        [Theory]
        [InlineData("clsSchlossAddimatAssi", "\u0002\0\0\u0004\u0007\u0001\u0001\u0003\u0003", "0000004711", "\u0002\0\0\0\0\0\0\u0003\0")]
        [InlineData("clsSchlossAds", "\u001ba 123456789012", "123456789012", "\u001ba 000000000000")]
        [InlineData("clsSchlossWMFneu", "\u0002042\u0004", "042", "\u0002000\u0004")]
        [InlineData("Schloesser.ClsSchlossWmFneu", "\u0002042\u0004", "042", "\u0002000\u0004")]
        [InlineData("Schloesser.ClsSchlossWmFneu2", "\u0002042\u0004", "042", "\u0002000\u0004")]
        [InlineData("clsSchlossAustromat", "W007", "07", "W000")]
        [InlineData("Schloesser.ClsSchlossAustromat", "W007", "07", "W000")]
        [InlineData("clsSchlossTagKey", "g12\r\n", "12", "gFF\r\n")]
        [InlineData("Schloesser.ClsSchlossTagKey", "g12\r\n", "12", "gFF\r\n")]
        [InlineData("Schloesser.clsSchlossDialock", "12345678\u0008\r", "12345678", "00000000\0\r")]
        [InlineData("Schloesser.ClsSchlossTmr900", "1A2B3C4D5E6F7081\r\n", "1A2B3C4D5E6F7081", "0000000000000000\r\n")]
        public void Treiber_macht_aus_dem_Rahmen_den_Schluessel_und_0_ohne_Schluessel(string klasse, string rahmen, string schluessel, string ohne)
        {
            // Each case sends a frame with a key and then the same frame without one.
            InterfaceSchloss treiber = Treiber(klasse);
            Assert.Equal(schluessel, Lies(treiber, rahmen));

            // Addimat, Ads und Dialock melden "kein Schlüssel" erst, wenn er zweimal hintereinander kam.
            string antwort = Lies(treiber, ohne);
            // Retries once, so the same assertion covers drivers that confirm "no key" immediately
            // and those that need it twice.
            if (antwort == "KE0") antwort = Lies(treiber, ohne);
            Assert.Equal("0", antwort);
        }

        [Fact]
        public void Schloesser_werden_abgefragt()
        {
            // Was der Treiber zum Schloss schickt, damit es antwortet (WMF alt/neu: nur die Abfrage).
            var abfragen = new[] {
                new[] { "clsSchlossAddimatAssi", "1" }, new[] { "clsSchlossAds", "\r" }, new[] { "clsSchlossTagKey", "I\r\n" },
                new[] { "Schloesser.ClsSchlossTagKey", "I\r\n" }, new[] { "Schloesser.clsSchlossDialock", "?\r" },
                new[] { "clsSchlossWmfneu", "\r" }, new[] { "Schloesser.ClsSchlossWmfalt", "a" } };
            foreach (string[] a in abfragen)
            {
                // HandleOutgoingData returns "" and writes the query to COM1, which the test then
                // reads from the device end.
                InterfaceSchloss treiber = Treiber(a[0]);
                Assert.Equal("", treiber.HandleOutgoingData());
                WarteBis(() => _geraet.BytesToRead >= a[1].Length, "Abfrage von " + a[0]);
                Assert.Equal(a[1], _geraet.ReadExisting());
                // Closes the pair inside the loop so the next Treiber call can create new links
                // with the same names.
                Schliessen();
            }
        }

        [Fact]
        public void Falsche_Pruefsumme_gibt_KE0()
        {
            // Each frame differs from the valid frame in the theory only by its checksum byte: the
            // last byte for the first driver, the second-to-last for the second.
            Assert.Equal("KE0", Lies(Treiber("clsSchlossAddimatAssi"), "\u0002\0\0\u0004\u0007\u0001\u0001\u0003\u0004"));
            Schliessen();
            Assert.Equal("KE0", Lies(Treiber("Schloesser.clsSchlossDialock"), "12345678\u0009\r"));
        }

        [Fact]
        public void Nach_einem_Schluessel_gibt_der_erste_Rahmen_ohne_Schluessel_KE0()
        {
            foreach (string[] a in new[] {
                new[] { "clsSchlossAds", "\u001ba 123456789012", "\u001ba 000000000000" },
                new[] { "Schloesser.clsSchlossDialock", "12345678\u0008\r", "00000000\0\r" } })
            {
                InterfaceSchloss treiber = Treiber(a[0]);
                Assert.NotEqual("KE0", Lies(treiber, a[1]));
                // Right after a key, the first frame without a key gives "KE0" and only the second
                // gives "0".
                Assert.Equal("KE0", Lies(treiber, a[2]));
                Assert.Equal("0", Lies(treiber, a[2]));
                Schliessen();
            }
        }

        [Fact]
        public void Tmr900_ohne_Polling_liefert_den_Schluessel_beim_naechsten_Aufruf()
        {
            // The flag is static, so the finally block resets it for the other tests.
            clsVariablen.bNoPollingKey = true;
            try
            {
                InterfaceSchloss treiber = Treiber("Schloesser.ClsSchlossTmr900");
                // Without polling, the first read answers "KE0" but keeps the key, and the next
                // call returns it without any new bytes.
                Assert.Equal("KE0", Lies(treiber, "1A2B3C4D5E6F7081\r\n"));
                Assert.Equal("1A2B3C4D5E6F7081", treiber.HandleIncomingData());
            }
            finally
            {
                clsVariablen.bNoPollingKey = false;
            }
        }

        [Fact]
        public void Unvollstaendiger_Rahmen_wird_nachgelesen()
        {
            // Weniger Bytes als ein Rahmen: "KE0", die Bytes bleiben und der Rest vervollständigt ihn.
            InterfaceSchloss wmf = Treiber("Schloesser.ClsSchlossWmFneu");
            _geraet.Write("\u000204");
            // Three bytes are the start byte plus two digits, one short of the complete five-byte
            // frame.
            WarteBis(() => _port.BytesToRead == 3, "halber Rahmen");
            // The driver leaves the partial bytes in the buffer, so the two bytes written next
            // complete the same frame.
            Assert.Equal("KE0", wmf.HandleIncomingData());
            _geraet.Write("2\u0004");
            WarteBis(() => _port.BytesToRead == 5, "ganzer Rahmen");
            Assert.Equal("042", wmf.HandleIncomingData());
            Schliessen();

            // Tag-Key: ein einzelnes Zeichen heißt "KE", die Antwort kommt noch.
            Assert.Equal("KE", Lies(Treiber("clsSchlossTagKey"), "g"));
        }

        [Fact]
        public void Addimat_liest_den_Schluessel_vom_Stand_in_Schloss()
        {
            // The script is given a port name, a lock type and the key 4711, and creates COM3 in
            // the working folder.
            Process schloss = Starte("bash", "\"" + Path.Combine(Wurzel(), "stubs", "Kellnerschloss", "kellnerschloss.sh") + "\" COM3 addimat 4711");
            try
            {
                WarteBis(() => File.Exists(Path.Combine(Ordner, "COM3")), "Port des Stand-in-Schlosses");
                _port = new SerialPort(Path.Combine(Ordner, "COM3"), 9600);
                _port.Open();
                InterfaceSchloss treiber = new clsSchlossAddimatAssi(_port);

                Assert.Equal("", treiber.HandleOutgoingData());
                // Waits for 9 bytes, the same length as this driver's frame in the theory; the key
                // comes back zero-padded to ten digits.
                WarteBis(() => _port.BytesToRead >= 9, "Antwort des Schlosses");
                Assert.Equal("0000004711", treiber.HandleIncomingData());
            }
            finally
            {
                // Only the script process is ended here; _port is closed later by Dispose through
                // Schliessen.
                Beende(schloss);
            }
        }
    }
}

/*
 * Runs the NFC card driver OrdercardDriverNFC2 and the NFCReader dialog against a serial port
 * given as a file path in Ordner. The first two tests start the reader script, which opens the
 * named port and sends one card number after the given delay. The third test links two
 * pseudo-terminals with socat and writes raw frames itself. It sends a bad checksum, then a frame
 * with no checksum, then a valid frame. Every test waits for the driver's events with WarteBis.
 * The started process is ended in finally even when an assertion fails.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Text;
using GALVONIA.OrdercardLibrary;
using Xunit;

namespace BackEnd.Tests.Devices
{
    // NFC-Ordercard-Leser (GALVONIA.OrdercardLibrary) und NFC-Dialog (NFCReader) über ein Pseudo-Terminal-Paar von socat,
    // am anderen Ende der Stand-in-Leser stubs/OrdercardReader oder der Test selbst.
    [Collection("Geraete-Arbeitsverzeichnis")]
    public class OrdercardLeserTests : MitTempOrdner
    {
        /// <summary>
        /// The script gets the port, the card number and the delay in seconds. It returns only once
        /// the port file exists in Ordner, so the driver never opens a path that is not there yet.
        /// </summary>
        private Process StarteLeser(string port, string karte, string sekunden)
        {
            Process leser = Starte("bash", "\"" + Path.Combine(Wurzel(), "stubs", "OrdercardReader", "ordercardreader.sh") + "\" " + port + " " + karte + " " + sekunden);
            WarteBis(() => File.Exists(Path.Combine(Ordner, port)), "Port des Stand-in-Lesers");
            return leser;
        }

        [Fact]
        public void Treiber_liest_Karte_vom_Leser()
        {
            Process leser = StarteLeser("COM5", "04A1B2C3D4E5F6", "0.3");
            try
            {
                string karte = null;
                // OrdercardRead fires on the driver's reading side, so the test polls the captured
                // number with WarteBis instead of asserting right away.
                var treiber = new OrdercardDriverNFC2(Path.Combine(Ordner, "COM5"), false);
                treiber.OrdercardRead += (s, e) => karte = e.CardNumber;

                WarteBis(() => karte != null, "Kartenlesung");
                Assert.Equal("04A1B2C3D4E5F6", karte);
            }
            finally
            {
                Beende(leser);
            }
        }

        [Fact]
        public void Dialog_liefert_Kartennummer_und_schliesst_sich()
        {
            // Der Dialog macht aus "7" den Port "COM7" im Arbeitsverzeichnis, wie beim Aufruf aus dem Tischplan.
            Process leser = StarteLeser("COM7", "0004A1B2C3D4E5", "0.5");
            try
            {
                NFCReader.NFCReader.CustomEventArgs karte = null;
                var dialog = new NFCReader.NFCReader("7");
                dialog.GetCardnumberEvent += (s, e) => karte = e;
                // A WinForms timer closes the dialog after 10 s, so ShowDialog cannot block the
                // test if no card arrives. It only starts once the dialog is shown, so that time
                // counts from the moment the dialog is visible.
                var notbremse = new System.Windows.Forms.Timer { Interval = 10000 };
                notbremse.Tick += (s, e) => dialog.Close();
                dialog.Shown += (s, e) => notbremse.Start();

                dialog.ShowDialog();
                notbremse.Stop();

                // The event may arrive just before the dialog closes itself, so the test polls for
                // it rather than assuming it is already set.
                WarteBis(() => karte != null, "Kartennummer aus dem Dialog");
                Assert.Equal("4A1B2C3D4E5", karte.Cardnumber);
                Assert.True(karte.IsOrdercard);
                // Retval "C" is the value the dialog holds after it closed itself following a card
                // read.
                Assert.Equal("C", dialog.Retval);
            }
            finally
            {
                Beende(leser);
            }
        }

        [Fact]
        public void Pruefsummenfehler_und_kaputter_Rahmen_vom_Geraet()
        {
            // socat creates the links COM9 and geraet relative to its working directory, and the
            // test looks for both in Ordner. Whatever is written to geraet comes out at COM9,
            // where the driver reads.
            Process socat = Starte("socat", "pty,raw,echo=0,link=COM9 pty,raw,echo=0,link=geraet");
            try
            {
                WarteBis(() => File.Exists(Path.Combine(Ordner, "COM9")) && File.Exists(Path.Combine(Ordner, "geraet")), "Pseudo-Terminal-Paar");
                int pruefsummenfehler = 0;
                var fehler = new List<string>();
                var gelesen = new List<string>();
                // This driver is built with true as its second argument, while the earlier test
                // used false. The meaning of that argument is not shown here.
                var treiber = new OrdercardDriverNFC2(Path.Combine(Ordner, "COM9"), true);
                treiber.ChecksumError += (s, e) => pruefsummenfehler++;
                treiber.Error += (s, e) => fehler.Add(e.ErrorMessage);
                treiber.OrdercardRead += (s, e) => gelesen.Add(e.CardNumber);

                using (var geraet = new FileStream(Path.Combine(Ordner, "geraet"), FileMode.Open, FileAccess.Write))
                {
                    // Each frame ends with "\n" and is flushed at once, so the driver sees it as
                    // one complete line before the next one is sent.
                    Action<string> sende = z => { byte[] b = Encoding.ASCII.GetBytes(z + "\n"); geraet.Write(b, 0, b.Length); geraet.Flush(); };

                    // 01+02 = 03: gesendet wird die Summe mit vertauschten Halbbytes ("30"), nicht "03".
                    sende("EVT_OC_READ_0102_03");
                    // The test waits after each frame, so each counter can be tied to the frame
                    // that caused it.
                    WarteBis(() => pruefsummenfehler == 1, "Prüfsummenfehler");

                    // Rahmen ohne Prüfsummenteil: Fehler statt Lesung.
                    sende("EVT_OC_READ_0102");
                    WarteBis(() => fehler.Count == 1, "Rahmenfehler");

                    // Same payload "0102" with the swapped-nibble checksum "30": this frame is the
                    // only one that leads to a read.
                    sende("EVT_OC_READ_0102_30");
                    WarteBis(() => gelesen.Count == 1, "gültige Lesung");
                }
                // Only "0102" was read and only one checksum error was counted, so neither faulty
                // frame produced a read or a second error.
                Assert.Equal(new[] { "0102" }, gelesen);
                Assert.Equal(1, pruefsummenfehler);
                // The reader is stopped while socat is still running, so the driver does not lose
                // its port while it is still reading.
                treiber.StopReader();
            }
            finally
            {
                Beende(socat);
            }
        }
    }
}

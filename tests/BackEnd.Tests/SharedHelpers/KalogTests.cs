/*
 * Checks that clsKalog writes each log line to both log files, and that a message box with a
 * timeout is answered and logged. Each test instance uses its own temporary folder and its own
 * workstation number, and Dispose removes only that number's file from the shared c:/mfserver
 * folder.
 */
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using kalog;
using Xunit;

namespace BackEnd.Tests.SharedHelpers
{
    // Logbuch der Arbeitsplätze (kalog): Zeilen in KALOG<ws>.LOG im Arbeitsverzeichnis und in der
    // lokalen Kopie c:\mfserver\KALOG<ws>.LOG (mit MONO_IOMAP=all: c:/mfserver im aktuellen Verzeichnis).
    public class KalogTests : IDisposable
    {
        private readonly string sOrdner = Path.Combine(Path.GetTempPath(), "kalog-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Next(100, 999) yields 100 to 998. The suffix T sets these numbers apart from real
        /// workstation numbers, so log files from different runs do not collide.
        /// </summary>
        private readonly string sWSNR = new Random().Next(100, 999).ToString() + "T";

        public KalogTests()
        {
            Directory.CreateDirectory(sOrdner);
            // Path.Combine gives a relative c:/mfserver on Unix, which matches where the mapped
            // c:\mfserver path ends up.
            Directory.CreateDirectory(Path.Combine("c:", "mfserver"));
        }

        public void Dispose()
        {
            Directory.Delete(sOrdner, true);
            File.Delete(Path.Combine("c:", "mfserver", "KALOG" + sWSNR + ".LOG"));
        }

        private string[] Zeilen(string datei)
        {
            // The log is read as code page 1252 so that "geändert" matches.
            return File.ReadAllLines(datei, Encoding.GetEncoding(1252));
        }

        [Fact]
        public void Logzeile_landet_in_beiden_Logdateien()
        {
            var log = new clsKalog(sWSNR, sOrdner);
            log.Logfiles_write(clsKalog.enumTabellen.Artikel, "Artikel 42 geändert");

            // The backslash paths work here only through the same path mapping the program uses.
            foreach (string datei in new[] { sOrdner + @"\KALOG" + sWSNR + ".LOG", @"c:\mfserver\KALOG" + sWSNR + ".LOG" })
            {
                string zeile = Assert.Single(Zeilen(datei));
                // A line starts with the current date as dd.MM.yy after CD:, followed by KD: and
                // blanks.
                Assert.StartsWith("CD:" + DateTime.Now.ToString("dd.MM.yy") + " KD:        ", zeile);
                // The table name appears in upper case in front of the text, so Artikel becomes
                // ARTIKELSTAMM.
                Assert.EndsWith("ARTIKELSTAMM Artikel 42 geändert", zeile);
            }
        }

        [Fact]
        public void Meldung_mit_Timeout_schliesst_mit_Vorgabeantwort_und_wird_protokolliert()
        {
            var log = new clsKalog(sWSNR, sOrdner);
            DialogResult antwort = log.Show_MessageBox(clsKalog.enumTabellen.Tagesabschluss, "Tagesabschluss starten?", MessageBoxButtons.YesNo, 2, 300);

            // No one answers, so the box closes by its timeout with No.
            Assert.Equal(DialogResult.No, antwort);
            string[] zeilen = Zeilen(sOrdner + @"\KALOG" + sWSNR + ".LOG");
            // Two lines are written, first the question and then the answer.
            Assert.Equal(2, zeilen.Length);
            Assert.EndsWith("Messagebox: TAGESABSCHLUSS Tagesabschluss starten?", zeilen[0]);
            Assert.EndsWith("Messagebox: TAGESABSCHLUSS Antwort: No", zeilen[1]);
        }
    }
}

/*
 * Checks that the report refresher rewrites the data dictionaries of .mrt templates in WS folders
 * from WS/DCT/BonRg.dct. The constructor builds a temporary root that holds that three-column
 * dictionary. Vorlage copies the shipped template into a subfolder, and the test makes the root
 * the working directory before it constructs Form1. Dispose goes back to the working directory
 * captured at construction and deletes the root.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Xunit;

namespace BackEnd.Tests.Reports
{
    /// <summary>ReportsAktualisieren: lädt die Datenwörterbücher der .mrt-Dateien in den WSnnn-Ordnern neu.</summary>
    [Collection("Arbeitsverzeichnis")]
    public class ReportsAktualisierenTests : IDisposable
    {
        private readonly string _wurzel = Path.Combine(Path.GetTempPath(), "RepAkt_" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Captured before any test changes directory, so Vorlage can still find Reports/BON.MRT
        /// and Dispose can switch back.
        /// </summary>
        private readonly string _vorher = Directory.GetCurrentDirectory();

        public ReportsAktualisierenTests()
        {
            // Form1 setzt die Pfade mit '\' zusammen; ohne MONO_IOMAP fände es BonRg.dct nicht und bliebe in einer MessageBox stehen.
            Assert.Equal("all", Environment.GetEnvironmentVariable("MONO_IOMAP"));
            Directory.CreateDirectory(Path.Combine(_wurzel, "WS", "DCT"));
            File.WriteAllText(Path.Combine(_wurzel, "WS", "DCT", "BonRg.dct"),
                "<Dictionary><DataSource Name=\"BonRg\" Type=\"Csv\" CodePage=\"1252\">" +
                "<Column Name=\"Bonnummer\" /><Column Name=\"ArtikelBezeichnung\" /><Column Name=\"Zahlungsaufstellung_Zahlungsart_1\" />" +
                "</DataSource></Dictionary>");
        }

        public void Dispose()
        {
            Directory.SetCurrentDirectory(_vorher);
            // Errors while deleting the temporary root are swallowed so that cleanup cannot fail a
            // test.
            try { Directory.Delete(_wurzel, true); } catch { }
        }

        private string Vorlage(string ordner, string datei)
        {
            Directory.CreateDirectory(Path.Combine(_wurzel, ordner));
            string pfad = Path.Combine(_wurzel, ordner, datei);
            // die ausgelieferte Bonvorlage run/BON.MRT (im Testordner unter Reports)
            File.Copy(Path.Combine(_vorher, "Reports", "BON.MRT"), pfad);
            return pfad;
        }

        private static int Spalten(string pfad)
        {
            // Counts the Column elements under Dictionary/DataSource. A refreshed file should show
            // the three columns of BonRg.dct.
            return XDocument.Load(pfad).Root.Element("Dictionary").Element("DataSource").Elements("Column").Count();
        }

        [Fact]
        public void Starten_schreibt_die_mrt_Dateien_der_WS_Ordner_mit_dem_neuen_Woerterbuch()
        {
            string bon1 = Vorlage("WS001", "Bon.mrt");
            string bon2 = Vorlage("WS002", "Rechnung.mrt");
            string fremd = Vorlage("WSABC", "Bon.mrt");
            Directory.SetCurrentDirectory(_wurzel);

            // The refresh runs while the form is constructed with false; the form is disposed at
            // once and never shown.
            using (new global::ReportsAktualisieren.Form1(false)) { }

            Assert.Equal(3, Spalten(bon1));
            Assert.Equal(3, Spalten(bon2));
            // The copy in WSABC keeps the template's empty column list, so only the WS folders
            // with numbers after WS are rewritten.
            Assert.Equal(0, Spalten(fremd));
            // Page1 is still present, so only the dictionary is replaced and the report body stays
            // as it was.
            Assert.Equal("Page1", (string)XDocument.Load(bon1).Root.Element("Page").Attribute("Name"));
        }
    }
}

using System;
using System.IO;
using System.Text;
using System.Threading;
using ReportMRT;
using Xunit;

namespace BackEnd.Tests.Reports
{
    /// <summary>ReportMRT.clsReportMRT: Ausgabe von Bon/Rechnung aus einer .mrt-Vorlage und der CSV-Datei C:\elvorix\MRT&lt;ws&gt;.BEW.</summary>
    [Collection("Arbeitsverzeichnis")]
    public class ReportMRTTests : IDisposable
    {
        private readonly string _ordner = Path.Combine(Path.GetTempPath(), "ReportMRT_" + Guid.NewGuid().ToString("N"));
        private readonly string _vorher = Directory.GetCurrentDirectory();

        public ReportMRTTests()
        {
            // kalog schreibt auch nach c:\mfserver\ (unter Mono relativ zum Arbeitsverzeichnis); ohne den
            // Ordner bliebe es nach 100 Schreibversuchen in einer MessageBox stehen.
            Directory.CreateDirectory(Path.Combine(_ordner, "c:", "mfserver"));
            // Ausgabe schreibt den Vorlagennamen groß und sucht die Daten unter C:\elvorix\ (unter Mono relativ zum Arbeitsverzeichnis).
            Directory.SetCurrentDirectory(_ordner);
        }

        public void Dispose()
        {
            Directory.SetCurrentDirectory(_vorher);
            try { Directory.Delete(_ordner, true); } catch { }
        }

        /// <summary>Kopiert eine ausgelieferte Vorlage (run/BON.MRT, run/Reports; im Testordner unter Reports) in den Ordner.</summary>
        private void Vorlage(string ausgeliefert, string datei)
        {
            File.Copy(Path.Combine(_vorher, "Reports", ausgeliefert), Path.Combine(_ordner, datei));
        }

        /// <summary>Konstruktor und Ausgabe auf einem eigenen Thread: libcups liest CUPS_SERVER je Thread.</summary>
        private int Ausgabe(string vorlage, string art, string datei)
        {
            int ergebnis = -1;
            Thread t = new Thread(() => ergebnis = new clsReportMRT("01", _ordner).Ausgabe(vorlage, 1, art, datei, "", 1, "240305", 0));
            t.Start();
            t.Join();
            return ergebnis;
        }

        [Fact]
        public void Ausgabe_a_exportiert_die_Daten_der_CSV_Datei_als_Text()
        {
            Directory.CreateDirectory(Path.Combine(_ordner, "C:", "elvorix"));
            File.WriteAllText(Path.Combine(_ordner, "C:", "elvorix", "MRT01.BEW"),
                "Bonnummer;ArtikelBezeichnung;Zahlungsaufstellung_Zahlungsart_1\r\n000123;Cola 0,3;\r\n000123;Käse;\r\n",
                Encoding.GetEncoding(1252));
            Vorlage("BON.MRT", "BON.MRT");
            string export = Path.Combine(_ordner, "bon.txt");

            int ergebnis;
            using (new DruckserverAttrappe("Bon"))
                ergebnis = Ausgabe("bon.mrt", "a", export);

            Assert.Equal(0, ergebnis);
            string text = File.ReadAllText(export);
            Assert.Contains("000123", text);
            Assert.Contains("Cola 0,3", text);
            Assert.Contains("Käse", text);
        }

        [Fact]
        public void Ausgabe_mit_fehlender_Vorlage_gibt_1()
        {
            Assert.Equal(1, Ausgabe("FEHLT.MRT", "a", Path.Combine(_ordner, "bon.txt")));
        }

        [Fact]
        public void Ausgabe_mit_Vorlage_ohne_Datenquelle_BonRg_gibt_3()
        {
            Vorlage("DA4_Bediener.mrt", "RECHNUNG.MRT");

            Assert.Equal(3, Ausgabe("RECHNUNG.MRT", "a", Path.Combine(_ordner, "bon.txt")));
        }
    }
}

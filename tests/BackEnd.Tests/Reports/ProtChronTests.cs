/*
 * Renders the ProtChron report from a hand-built two-row protocol table, exports it as text into a
 * per-instance temp folder and checks the output lines by substring. The table is registered with
 * RegData; Ausgeben renders, exports to a fresh file and reads it back, and Zeile finds the first
 * line containing a given text. One test checks the order of title, rows, sums and page footer,
 * plus the values in each row. The other renders the same report twice and expects the same sums.
 */
using System;
using System.Data;
using System.IO;
using Stimulsoft.Report;
using Xunit;

namespace BackEnd.Tests.Reports
{
    /// <summary>Reports.ProtChron: Protokollauswertung aus der als "zenlavio" angemeldeten Protokolltabelle.</summary>
    public class ProtChronTests : IDisposable
    {
        /// <summary>
        /// A GUID-named folder per test instance keeps the export files of separate tests apart.
        /// </summary>
        private readonly string _ordner = Path.Combine(Path.GetTempPath(), "ProtChron_" + Guid.NewGuid().ToString("N"));

        public ProtChronTests()
        {
            Directory.CreateDirectory(_ordner);
        }

        public void Dispose()
        {
            // Any error during cleanup is ignored.
            try { Directory.Delete(_ordner, true); } catch { }
        }

        private static DataTable Protokoll()
        {
            DataTable t = new DataTable("zenlavio");
            foreach (string s in new[] { "Datum", "Uhrzeit" }) t.Columns.Add(s, typeof(DateTime));
            foreach (string s in new[] { "Sort", "Art", "Satzart", "Passwortebene", "WSNR", "LaufendeNr", "Tisch", "RgNr", "ZimmerNr", "BonNr", "Menge", "Preis", "Rabatt" }) t.Columns.Add(s, typeof(decimal));
            foreach (string s in new[] { "Bediener", "Bediener2", "Gastkurzbez", "ArtikelBez", "InternesKonto", "LagerVon", "LagerNach", "GrafBeilage" }) t.Columns.Add(s, typeof(string));
            foreach (string s in new[] { "ArtikelNr", "Gramm", "Tara" }) t.Columns.Add(s, typeof(int));
            t.Columns.Add("Übung", typeof(bool));

            // First row: Lager 1 to 2, 250 Gramm and room 0, Menge 2.5 at 3.40, so Brutto is 8.5.
            DataRow r = t.NewRow();
            r["Datum"] = new DateTime(2024, 3, 5); r["Uhrzeit"] = new DateTime(2024, 3, 5, 16, 28, 0);
            r["Tisch"] = 12m; r["WSNR"] = 3m; r["Bediener"] = "7"; r["Bediener2"] = "9";
            r["ArtikelNr"] = 4711; r["ArtikelBez"] = "Cola 0,3"; r["LagerVon"] = "1"; r["LagerNach"] = "2";
            r["ZimmerNr"] = 0m; r["Gramm"] = 250; r["Menge"] = 2.5m; r["Preis"] = 3.40m;
            t.Rows.Add(r);

            // Second row: empty LagerNach, room 104 and 0 Gramm, Menge 1 at 12.90, so Brutto is
            // 12.9; the sums are Menge 3.5 and Brutto 21.4.
            r = t.NewRow();
            r["Datum"] = new DateTime(2024, 3, 6); r["Uhrzeit"] = new DateTime(2024, 3, 6, 9, 5, 0);
            r["Tisch"] = 4m; r["WSNR"] = 3m; r["Bediener"] = "7"; r["Bediener2"] = "";
            r["ArtikelNr"] = 815; r["ArtikelBez"] = "Schnitzel"; r["LagerVon"] = "1"; r["LagerNach"] = "";
            r["ZimmerNr"] = 104m; r["Gramm"] = 0; r["Menge"] = 1m; r["Preis"] = 12.90m;
            t.Rows.Add(r);
            return t;
        }

        private string Ausgeben(global::Reports.ProtChron bericht)
        {
            // Each call uses a new file name, so a second export of the same report never reads
            // the first file.
            string datei = Path.Combine(_ordner, Guid.NewGuid().ToString("N") + ".txt");
            bericht.Render(false);
            bericht.ExportDocument(StiExportFormat.Text, datei);
            return File.ReadAllText(datei);
        }

        private static int Zeile(string[] zeilen, string text)
        {
            // Returns -1 when no line matches, which fails the ordering check in the caller
            // because titel must be at least 0.
            return Array.FindIndex(zeilen, z => z.Contains(text));
        }

        [Fact]
        public void Zwei_Protokollzeilen_ergeben_beide_Zeilen_mit_den_Texten_der_GetValue_Handler_und_die_Summen()
        {
            global::Reports.ProtChron bericht = new global::Reports.ProtChron();
            bericht.RegData(Protokoll());

            string[] zeilen = Ausgeben(bericht).Split(new[] { Environment.NewLine }, StringSplitOptions.None);

            int titel = Zeile(zeilen, "Protokollauswertung");
            int cola = Zeile(zeilen, "Cola 0,3");
            int schnitzel = Zeile(zeilen, "Schnitzel");
            int summen = Zeile(zeilen, "Summen:");
            int seite = Zeile(zeilen, "Seite 1 von 1");
            // Checks the order title < Cola < Schnitzel < Summen < page footer; on failure the
            // whole export becomes the message.
            Assert.True(titel >= 0 && titel < cola && cola < schnitzel && schnitzel < summen && summen < seite,
                string.Join(Environment.NewLine, zeilen));

            // Datum/Uhrzeit, Lager von>nach, Zimmer oder Gramm, Menge und Brutto = Menge * Preis
            Assert.Contains("05.03.24", zeilen[cola]);
            Assert.Contains("16:28", zeilen[cola]);
            Assert.Contains("1>2", zeilen[cola]);
            // The appended space lets " 250 " match even at the end of the line without matching
            // inside a longer number.
            Assert.Contains(" 250 ", zeilen[cola] + " ");
            // These expected numbers are built with string.Format in the current culture, so they
            // follow the same culture-dependent separators as the export.
            Assert.Contains(string.Format("{0:#0.000}", 2.5m), zeilen[cola]);
            Assert.Contains(string.Format("{0:#,0.000}", 8.5m), zeilen[cola]);
            // The second row has an empty LagerNach, so no '>' is printed for it.
            Assert.DoesNotContain(">", zeilen[schnitzel]);
            // Room 104 appears in the place where the first row shows its 250 Gramm.
            Assert.Contains(" 104 ", zeilen[schnitzel] + " ");
            Assert.Contains(string.Format("{0:#,0.000}", 12.9m), zeilen[schnitzel]);

            // Summen: Menge 2,5 + 1 (Zahlenformat des Feldes), Brutto 8,5 + 12,9
            Assert.Contains("3,500", zeilen[summen]);
            Assert.Contains(string.Format("{0:#,0.000}", 21.4m), zeilen[summen]);
            Assert.DoesNotContain("#%#", string.Join("", zeilen));
        }

        [Fact]
        public void Zweite_Ausgabe_desselben_Berichts_zaehlt_die_Summen_nicht_weiter()
        {
            global::Reports.ProtChron bericht = new global::Reports.ProtChron();
            bericht.RegData(Protokoll());
            // The first export is only rendered and discarded; the assertions look at the second
            // one.
            Ausgeben(bericht);

            string[] zeilen = Ausgeben(bericht).Split(new[] { Environment.NewLine }, StringSplitOptions.None);

            string summen = zeilen[Zeile(zeilen, "Summen:")];
            // 3,500 rather than 7,000 shows that the sums start again at each render.
            Assert.Contains("3,500", summen);
            Assert.Contains(string.Format("{0:#,0.000}", 21.4m), summen);
        }
    }
}
